using System;
using System.Collections.Generic;
using Jalvanor.Datasets.NBM;

namespace Jalvanor.DatasetArchive.NBM
{
	/// <summary>The archive was opened.</summary>
	public delegate void DatasetArchiveOpenedDelegate(CDatasetArchive sender, EventArgs e);
	/// <summary>The archive was closed.</summary>
	public delegate void DatasetArchiveClosedDelegate(CDatasetArchive sender, EventArgs e);

	/// <summary>
	/// Archive of stored datasets, told apart by their MD5 hash.
	/// </summary>
	public class CDatasetArchive
	{
		#region Members

		private bool m_fOpened;
		/// <summary>The stored datasets by MD5 hash.</summary>
		private Dictionary<string, CDataset> m_Datasets = new Dictionary<string, CDataset>();

		public event DatasetArchiveOpenedDelegate DatasetArchiveOpened;
		public event DatasetArchiveClosedDelegate DatasetArchiveClosed;
		/// <summary>Datasets were added to or removed from the archive.</summary>
		public event EventHandler DatasetArchiveModified;

		#endregion

		#region Properties and methods

		public bool IsOpened
		{
			get { return m_fOpened; }
		}

		public bool DatasetExists(string MD5Hash128Bit)
		{
			return m_Datasets.ContainsKey(MD5Hash128Bit);
		}

		public void StoreDataset(CDataset Dataset)
		{
			m_Datasets[Dataset.MD5Hash128Bit] = Dataset;
		}

		/// <summary>
		/// Tells the listeners that the archive's datasets changed.
		/// </summary>
		public void OnDatasetArchiveModified()
		{
			if (DatasetArchiveModified != null)
				DatasetArchiveModified(this, EventArgs.Empty);
		}

		#endregion
	}
}
