using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Jalvanor.Datasets.NBM;

namespace Jalvanor.DatasetArchive.NBM
{
	/// <summary>The archive was opened.</summary>
	public delegate void DatasetArchiveOpenedDelegate(CDatasetArchive sender, EventArgs e);
	/// <summary>The archive was closed.</summary>
	public delegate void DatasetArchiveClosedDelegate(CDatasetArchive sender, EventArgs e);

	/// <summary>
	/// Archive of stored datasets, told apart by their MD5 hash: one file (*.rmd) holding the datasets one after
	/// the other as CDataset.WriteToStream writes them.
	/// </summary>
	public class CDatasetArchive
	{
		#region Members

		private bool m_fOpened;
		/// <summary>The archive file.</summary>
		private string m_strFileName;
		/// <summary>The stored datasets as read from the file, in the order stored.</summary>
		private List<CDataset> m_lstDatasets = new List<CDataset>();
		/// <summary>The MD5 hashes of the stored datasets.</summary>
		private HashSet<string> m_MD5Hashes = new HashSet<string>();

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

		/// <summary>The stored datasets, in the order stored.</summary>
		public IList<CDataset> Datasets
		{
			get { return m_lstDatasets.AsReadOnly(); }
		}

		/// <summary>
		/// Opens the archive file, creating it (and its folder) when missing, and reads its datasets.
		/// </summary>
		public void Open(string FileName)
		{
			m_strFileName = Path.GetFullPath(FileName);
			Directory.CreateDirectory(Path.GetDirectoryName(m_strFileName));
			m_lstDatasets.Clear();
			using (FileStream fs = new FileStream(m_strFileName, FileMode.OpenOrCreate))
			{
				BinaryReader br = new BinaryReader(fs);
				while (fs.Position < fs.Length)
					m_lstDatasets.Add(CDataset.ReadFromStream(br));
			}
			m_MD5Hashes = new HashSet<string>(m_lstDatasets.Select(ds => ds.MD5Hash128Bit));
			m_fOpened = true;
			if (DatasetArchiveOpened != null)
				DatasetArchiveOpened(this, EventArgs.Empty);
		}

		public bool DatasetExists(string MD5Hash128Bit)
		{
			return m_MD5Hashes.Contains(MD5Hash128Bit);
		}

		/// <summary>
		/// Appends the whole dataset (comment, address, voice and images included) to the file and lists it as
		/// read back from what was written.
		/// </summary>
		public void StoreDataset(CDataset Dataset)
		{
			MemoryStream ms = new MemoryStream();
			Dataset.WriteToStream(new BinaryWriter(ms));
			using (FileStream fs = new FileStream(m_strFileName, FileMode.Append))
				ms.WriteTo(fs);
			ms.Position = 0;
			m_lstDatasets.Add(CDataset.ReadFromStream(new BinaryReader(ms)));
			m_MD5Hashes.Add(Dataset.MD5Hash128Bit);
		}

		/// <summary>
		/// Removes the given stored datasets (all: Datasets) and writes the file anew with the others.
		/// </summary>
		public void DeleteDatasets(IEnumerable<CDataset> Datasets)
		{
			HashSet<CDataset> toDelete = new HashSet<CDataset>(Datasets);
			m_lstDatasets.RemoveAll(toDelete.Contains);
			using (BinaryWriter bw = new BinaryWriter(new FileStream(m_strFileName, FileMode.Create)))
				foreach (CDataset ds in m_lstDatasets)
					ds.WriteToStream(bw);
			m_MD5Hashes = new HashSet<string>(m_lstDatasets.Select(ds => ds.MD5Hash128Bit));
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
