namespace Jalvanor.CYTANIX
{
	/// <summary>
	/// Info view of the datalogger task: shows text comment, address and images of the dataset.
	/// </summary>
	public class TaskViewInfoDL : TaskViewDatasetBase
	{
		public override string Caption
		{
			get { return CDictionary.GetDictionaryEntry("TVInfoCaption"); }
		}
	}
}
