using System;
using System.Windows.Forms;

namespace Jalvanor.CYTANIX
{
	#region Index events

	/// <summary>Another row of the index was marked.</summary>
	public delegate void MarkedDatasetChangedDelegate(IndexBase sender, IndexEventArgs e);
	/// <summary>The Selected cell of a row was clicked.</summary>
	public delegate void ColumnSelectedClickedDelegate(IndexBase sender, IndexEventArgs e);
	/// <summary>The play button was clicked for the marked row.</summary>
	public delegate void PlayInfoButtonClickedDelegate(IndexBase sender, IndexEventArgs e);
	/// <summary>The stop button was clicked.</summary>
	public delegate void StopInfoButtonClickedDelegate(IndexBase sender, EventArgs e);

	/// <summary>
	/// Event data of the index: the 1-based dataset index of the row, -1 for no row.
	/// </summary>
	public class IndexEventArgs : EventArgs
	{
		private int m_nDatasetIndex;

		public IndexEventArgs(int DatasetIndex)
		{
			m_nDatasetIndex = DatasetIndex;
			Handled = true;
		}

		/// <summary>1-based dataset index of the row, -1 if no row.</summary>
		public int DatasetIndex
		{
			get { return m_nDatasetIndex; }
		}

		/// <summary>False if the receiver could not act on the event.</summary>
		public bool Handled { get; set; }
	}

	#endregion

	/// <summary>
	/// Base of the index controls shown in the index dock window of a task.
	/// </summary>
	public class IndexBase : UserControl
	{
	}
}
