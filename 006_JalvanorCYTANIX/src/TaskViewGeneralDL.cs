namespace Jalvanor.CYTANIX
{
	/// <summary>
	/// General view of the datalogger task: shows the parameters of the dataset.
	/// </summary>
	public class TaskViewGeneralDL : TaskViewDatasetBase
	{
		public override string Caption
		{
			get { return CDictionary.GetDictionaryEntry("TVGeneralCaption"); }
		}
	}
}
