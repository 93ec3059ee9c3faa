using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Media;
using System.Text;
using System.Windows.Forms;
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
		/// <summary>
		/// An export of the datasets a getter hands out.
		/// </summary>
		public delegate void ExportDatasetsDelegate(GetNextDatasetForExportDelegate GetNextDataset);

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

		#region Export and report

		/// <summary>
		/// Asks for the file and writes each dataset the getter hands out to it.
		/// </summary>
		public static void ExportDatasetsToCSV(GetNextDatasetForExportDelegate GetNextDataset)
		{
			SaveFileDialog sfd = new SaveFileDialog();
			sfd.Title = CDictionary.GetDictionaryEntry("buttonItemExportCSV");
			sfd.Filter = "CSV (*.csv)|*.csv";
			if (sfd.ShowDialog() != DialogResult.OK)
				return;
			WriteDatasetsToCSV(sfd.FileName, GetNextDataset);
			OKBox.ShowDialog(CDictionary.GetDictionaryEntry("DatasetsExportedText"), CDictionary.GetDictionaryEntry("MainFormTitle"), OKBox.teIcon.Info);
		}

		/// <summary>
		/// Writes the export rows of each dataset, separated by the culture's list separator (cells holding it
		/// are quoted), with an empty line after each dataset.
		/// </summary>
		public static void WriteDatasetsToCSV(string FileName, GetNextDatasetForExportDelegate GetNextDataset)
		{
			string strSep = CultureInfo.CurrentCulture.TextInfo.ListSeparator;
			Func<string, string> Cell = s => s != null && (s.Contains(strSep) || s.Contains("\"")) ? "\"" + s.Replace("\"", "\"\"") + "\"" : s;
			using (StreamWriter sw = new StreamWriter(FileName, false, Encoding.UTF8))
				for (CDataset ds = GetNextDataset(true); ds != null; ds = GetNextDataset(false))
				{
					foreach (string[] astrRow in GetExportRows(ds))
						sw.WriteLine(string.Join(strSep, astrRow.Select(Cell)));
					sw.WriteLine();
				}
		}

		/// <summary>
		/// The Word export; the program sets it at start (it is written in VB).
		/// </summary>
		public static ExportDatasetsDelegate WordExport;

		public static void OpenDatasetsInWord(GetNextDatasetForExportDelegate GetNextDataset)
		{
			WordExport(GetNextDataset);
		}

		/// <summary>
		/// Opens the datasets in a new Excel workbook, one worksheet per dataset holding its export rows, and
		/// shows Excel.
		/// </summary>
		public static void OpenDatasetsInExcel(GetNextDatasetForExportDelegate GetNextDataset)
		{
			// Visual Basic's CreateObject finds the application by its ProgID (also under Mono).
			dynamic objApp = Microsoft.VisualBasic.Interaction.CreateObject("Excel.Application");
			dynamic objWorkbook = objApp.Workbooks.Add();
			int nSheets = 0;
			for (CDataset ds = GetNextDataset(true); ds != null; ds = GetNextDataset(false))
			{
				dynamic objSheet = ++nSheets == 1 ? objWorkbook.Worksheets[1] : objWorkbook.Worksheets.Add();
				List<string[]> lstRows = GetExportRows(ds);
				for (int r = 0; r < lstRows.Count; r++)
					for (int c = 0; c < lstRows[r].Length; c++)
						objSheet.Cells[r + 1, c + 1].Value = lstRows[r][c];
			}
			objApp.Visible = true;
		}

		/// <summary>
		/// Rows of a dataset (RM2 history) as exported: its header lines (parameter name, value), then the table
		/// caption, column captions and value strings the Values tab shows.
		/// </summary>
		private static List<string[]> GetExportRows(CDataset Dataset)
		{
			List<string[]> lstRows = new List<string[]>();
			CGeneralHelpers.FillArrayParamNames(Dataset);
			string[] astrValues = CGeneralHelpers.FillArrayParamValues(Dataset);
			for (int i = 0; i < astrValues.Length; i++)
				lstRows.Add(new string[] { CGeneralHelpers.astrParamNames[i], astrValues[i] });
			CDatasetHeaderHST_RM2 dsh = (CDatasetHeaderHST_RM2)Dataset.DatasetHeader;
			bool fGPSDataVisible = CApplicationSettings.GPSDataSubDatasetsVisible && dsh.HasGPS;
			foreach (string strLine in CValuesHelpers.GetTableCaptionHST(dsh, Dataset.CountSubDataset).Split('\n'))
				lstRows.Add(new string[] { strLine });
			lstRows.Add(CValuesHelpers.GetColumnCaptionStringsHST(dsh, fGPSDataVisible));
			lstRows.AddRange(CValuesHelpers.GetColumnValueStringsHST(dsh, Dataset.SubDatasets, fGPSDataVisible));
			return lstRows;
		}

		public static void PrintReport(GetNextDatasetForExportDelegate GetNextDataset, bool Preview)
		{
			CPrintReport Report = new CPrintReport(GetNextDataset);
			try
			{
				if (!Preview)
					Report.Document.Print();
				else
					using (PrintPreviewDialog Dialog = new PrintPreviewDialog())
					{
						Dialog.Document = Report.Document;
						Dialog.ShowDialog();
					}
			}
			catch (Exception)
			{
				OKBox.ShowDialog(CDictionary.GetDictionaryEntry("PrintReportError"), CDictionary.GetDictionaryEntry("MainFormTitle"), OKBox.teIcon.Error);
			}
		}

		#endregion
	}
}
