namespace Jalvanor.CYTANIX
{
	/// <summary>
	/// Chart view of the datalogger task: shows the dataset's values over time.
	/// </summary>
	public class TaskViewChartDL : TaskViewDatasetBase
	{
		public override string Caption
		{
			get { return CDictionary.GetDictionaryEntry("TVChartCaption"); }
		}
	}
}
