using System;
using System.Data;
using System.IO;
using System.Media;
using Jalvanor.Datasets.NBM;

namespace Jalvanor.CYTANIX
{
	/// <summary>
	/// Jobs of the dataset tasks on the datasets a getter hands out one by one: the index table,
	/// voice comment playback, export and report.
	/// </summary>
	public static class CTVCDataBaseLoggerHelper
	{
		#region Members

		/// <summary>
		/// Getter of the datasets to export: Reset starts over; null means no more datasets.
		/// </summary>
		public delegate CDataset GetNextDatasetForExportDelegate(bool Reset);

		private static SoundPlayer m_SoundPlayer;

		#endregion

		#region Index

		/// <summary>
		/// Creates the index table: the Selected check (false by default), Index and Sub counts,
		/// Mode, Info, DateTime and Comment.
		/// </summary>
		public static void InitDataTable(ref DataTable Table)
		{
			Table = new DataTable("Index");
			Table.Columns.Add("Selected", typeof(bool)).DefaultValue = false;
			Table.Columns.Add("Index", typeof(int));
			Table.Columns.Add("Sub", typeof(int));
			Table.Columns.Add("Mode", typeof(string));
			Table.Columns.Add("Info", typeof(string));
			Table.Columns.Add("DateTime", typeof(DateTime));
			Table.Columns.Add("Comment", typeof(string));
		}

		#endregion

		#region Voice comment

		/// <summary>
		/// Writes the WAV stream to CSharedObjects.TempSoundPath and plays it; returns its length
		/// in ms (data bytes over the byte rate of the WAV header), at least 1.
		/// </summary>
		public static int PlayWaveStream(MemoryStream Wave)
		{
			StopWaveStream();
			byte[] abWave = Wave.ToArray();
			File.WriteAllBytes(CSharedObjects.TempSoundPath, abWave);
			m_SoundPlayer = new SoundPlayer(CSharedObjects.TempSoundPath);
			m_SoundPlayer.Play();
			int nByteRate = BitConverter.ToInt32(abWave, 28);
			return (int)Math.Max(1, (abWave.Length - 44) * 1000L / nByteRate);
		}

		public static void StopWaveStream()
		{
			if (m_SoundPlayer != null)
				m_SoundPlayer.Stop();
		}

		#endregion

		#region Export and report (filled by the export issues)

		public static void ExportDatasetsToCSV(GetNextDatasetForExportDelegate GetNextDataset)
		{
		}

		public static void OpenDatasetsInWord(GetNextDatasetForExportDelegate GetNextDataset)
		{
		}

		public static void OpenDatasetsInExcel(GetNextDatasetForExportDelegate GetNextDataset)
		{
		}

		public static void PrintReport(GetNextDatasetForExportDelegate GetNextDataset, bool Preview)
		{
		}

		#endregion
	}
}
