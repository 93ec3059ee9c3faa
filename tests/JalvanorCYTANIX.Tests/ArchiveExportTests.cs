/*
 * Tests for the dataset archive file and for the CSV and Excel exports of RM2 history datasets.
 * Each instance works in its own random temp directory with invariant culture, and restores the
 * culture and deletes the directory on Dispose. Datasets come from Rm2History, which differs only
 * by serial number and record count, so those two decide whether content hashes match. The exports
 * pull datasets one at a time through a getter delegate that returns null after the last one.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using Jalvanor.Constants;
using Jalvanor.Constants.NBM;
using Jalvanor.DatasetArchive.NBM;
using Jalvanor.Datasets.NBM;
using Xunit;

namespace Jalvanor.CYTANIX.Tests
{
	/// <summary>
	/// The dataset archive file (store, exists, read back, list, delete) and the CSV and Excel exports.
	/// </summary>
	public class ArchiveExportTests : IDisposable
	{
		/// <summary>
		/// The random directory name keeps parallel or repeated runs from sharing files.
		/// </summary>
		private readonly string m_strDir = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
		private readonly CultureInfo m_Culture = CultureInfo.CurrentCulture;

		public ArchiveExportTests()
		{
			Directory.CreateDirectory(m_strDir);
			// Current culture and the shared formats are both set to invariant, so separators and
			// dates in written files do not depend on the machine.
			CultureInfo.CurrentCulture = CultureInfo.InvariantCulture;
			CSharedObjects.NumberFormatInfo = NumberFormatInfo.InvariantInfo;
			CSharedObjects.DateTimeFormatInfo = DateTimeFormatInfo.InvariantInfo;
			CDictionary.CreateDefaultDictionary();
		}

		public void Dispose()
		{
			Directory.Delete(m_strDir, true);
			CultureInfo.CurrentCulture = m_Culture;
		}

		/// <summary>RM2 history of Count 30 s records (E max 15 V/m) from the meter with the given serial number.</summary>
		internal static CDataset Rm2History(string Serial, int Count)
		{
			CDatasetHeaderHST_RM2 dsh = new CDatasetHeaderHST_RM2 { DeviceProductName = "RADMAN2", PartNumber = "2280/01", DeviceSerialNumber = Serial,
				ProbeProductName = "RM2", ProbeSerialNumber = "P-1", StandardName = "ICNIRP, 1998", AutoZeroInterval = "", DeviceType = EnumDeviceTypes.XT,
				SampleRate = 1, AvgTime = 30, HistoryTimeScale = 60, TimeProgressCurrentSegment = 30, Unit = teNBM.Nbm_V2_m2, FirstDisplayUnit = teNBM.Nbm_V2_m2,
				ProbeEmaxA = 20, StoringDateTime = new DateTime(2021, 3, 5, 14, 7, 30) };
			dsh.DatasetFineType = teNBM.HRM;
			List<CSubDataset> subs = new List<CSubDataset>();
			// Records are 30 s apart, and record i has an E average of 10 + i. For example, the
			// second record (index 2 in the tables) shows 11.00 V/m.
			for (int i = 0; i < Count; i++)
				subs.Add(new CSubDatasetHST_RM2 { TimeStamp = dsh.StoringDateTime.AddSeconds(30 * i), OverloadE = teNBM.OVL_Not_Loaded, OverloadH = teNBM.OVL_Not_Loaded,
					RssE_Min = 5, RssE_Avg = 10 + i, RssE_Max = 15, RssH_Min = 0.5f, RssH_Avg = 1, RssH_Max = 1.5f });
			CDataset ds = new CDataset(dsh, subs);
			CValuesChartHelpers.ResetTempValues(dsh);
			CValuesChartHelpers.AssignDatasetZoom100Percent(ds);
			return ds;
		}

		/// <summary>A getter handing out the datasets as the Device Memory task does.</summary>
		static CTVCDataBaseLoggerHelper.GetNextDatasetForExportDelegate Getter(params CDataset[] Datasets)
		{
			int n = 0;
			// The closure's counter advances on each call, and Reset starts again at the first
			// dataset. Null after the last dataset ends the export loop.
			return Reset => { if (Reset) n = 0; return n < Datasets.Length ? Datasets[n++] : null; };
		}

		CDatasetArchive Open(string File)
		{
			CDatasetArchive archive = new CDatasetArchive();
			archive.Open(File);
			return archive;
		}

		[Fact]
		public void StoredDatasetsAreReadBackFromTheFileWithCommentAndVoice()
		{
			// The file lies in a "new" directory that has not been created, so Open has to handle
			// a missing directory.
			string file = Path.Combine(m_strDir, "new", "Datasets.rmd");
			CDatasetArchive archive = Open(file);
			CDataset ds = Rm2History("A-1", 2);
			ds.TextComment = "roof";
			ds.VoiceComment = new MemoryStream(new byte[] { 1, 2, 3 });
			archive.StoreDataset(ds);
			archive.StoreDataset(Rm2History("A-2", 3));

			CDatasetArchive reopened = Open(file);
			Assert.True(reopened.IsOpened);
			Assert.Equal(new[] { "A-1", "A-2" }, reopened.Datasets.Select(d => d.DatasetHeader.DeviceSerialNumber));
			Assert.Equal(new[] { 2, 3 }, reopened.Datasets.Select(d => d.CountSubDataset));
			Assert.Equal("roof", reopened.Datasets[0].TextComment);
			Assert.Equal(new byte[] { 1, 2, 3 }, reopened.Datasets[0].VoiceComment.ToArray());
			// The same device data read again is known, whatever was attached; other data is not.
			Assert.True(reopened.DatasetExists(Rm2History("A-1", 2).MD5Hash128Bit));
			// A dataset with the same serial but a third record has a different hash, so it is not
			// found.
			Assert.False(reopened.DatasetExists(Rm2History("A-1", 3).MD5Hash128Bit));
		}

		[Fact]
		public void DeletingTheSelectedThenAllDatasetsRewritesTheFile()
		{
			string file = Path.Combine(m_strDir, "Datasets.rmd");
			CDatasetArchive archive = Open(file);
			archive.StoreDataset(Rm2History("A-1", 2));
			archive.StoreDataset(Rm2History("A-2", 2));

			// Deleting rewrites the file at once: a fresh Open sees only the remaining dataset,
			// and deleting every dataset leaves a zero-length file.
			archive.DeleteDatasets(new[] { archive.Datasets[0] });
			Assert.False(archive.DatasetExists(Rm2History("A-1", 2).MD5Hash128Bit));
			Assert.Equal(new[] { "A-2" }, Open(file).Datasets.Select(d => d.DatasetHeader.DeviceSerialNumber));

			archive.DeleteDatasets(archive.Datasets);
			Assert.Empty(Open(file).Datasets);
			Assert.Equal(0, new FileInfo(file).Length);
		}

		[Fact]
		public void CsvHoldsTheHeaderLinesAndTheValuesTableOfTheDataset()
		{
			string file = Path.Combine(m_strDir, "export.csv");
			CTVCDataBaseLoggerHelper.WriteDatasetsToCSV(file, Getter(Rm2History("A-1", 2)));
			string[] astrLines = File.ReadAllLines(file);

			// Header lines are written as key,value pairs.
			Assert.Equal(new[] { "Number of Sub Indices,2", "Storing Date,2021-03-05", "Storing Time,14:07:30", "Model,RadMan 2XT", "Part Number,2280/01" }, astrLines.Take(5));
			// The value is quoted because it contains the separator comma.
			Assert.Equal("Standard,\"ICNIRP, 1998\"", astrLines[7]);
			// Period = (2 − 1) × 30 s + 30 s of the current segment = 60 s, which is 0h 1' 0''.
			Assert.Equal("\"History: Period 0h 1' 0'', Interval 30s\"", astrLines[9]);
			Assert.Equal("Index,Date/Time,ovlE,MaxE,AvgE,MinE,ovlH,MaxH,AvgH,MinH", astrLines[10]);
			// The newest record comes first, so index 2 at 14:08:00 with an average of 11 opens
			// the table.
			Assert.Equal("2,2021-03-05 14:08:00,,15.00 V/m,11.00 V/m,5.000 V/m,,1.500 V/m,1.000 V/m,500.0 mV/m", astrLines[11]);
			Assert.Equal(new[] { "1", "" }, new[] { astrLines[12].Split(',')[0], astrLines[13] });
			// The file ends with an empty line after the two value rows, making 14 lines in all.
			Assert.Equal(14, astrLines.Length);
		}

		[Fact]
		public void ExcelWorkbookHasOneSheetPerDataset()
		{
			// The workbook text is expected under m_strDir, as Book1.txt, once the environment
			// variable names that directory. Sheets are then split at each "[Sheet" marker.
			Environment.SetEnvironmentVariable("OFFICE_STANDIN_DIR", m_strDir);
			CTVCDataBaseLoggerHelper.OpenDatasetsInExcel(Getter(Rm2History("A-1", 2), Rm2History("A-2", 3)));
			string[] astrSheets = File.ReadAllText(Path.Combine(m_strDir, "Book1.txt")).Split(new[] { "[Sheet" }, StringSplitOptions.RemoveEmptyEntries);

			Assert.Equal(2, astrSheets.Length);
			Assert.StartsWith("1]\nNumber of Sub Indices\t2\n", astrSheets[0]);
			Assert.Contains("\n2\t2021-03-05 14:08:00\t\t15.00 V/m\t", astrSheets[0]);
			Assert.StartsWith("2]\nNumber of Sub Indices\t3\n", astrSheets[1]);
			Assert.Contains("\n3\t2021-03-05 14:08:30\t\t15.00 V/m\t12.00 V/m\t", astrSheets[1]);
		}
	}
}
