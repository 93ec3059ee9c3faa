using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Printing;
using Jalvanor.Constants;
using Jalvanor.Constants.NBM;
using Jalvanor.Datasets.NBM;
using Xunit;

namespace Jalvanor.CYTANIX.Tests
{
	public class PrintReportTests
	{
		/// <summary>
		/// Renders the pages to bitmaps and notes, at the start of each page, its settings and how many
		/// datasets the report had taken so far.
		/// </summary>
		class CPageController : PreviewPrintController
		{
			public List<PageSettings> Pages = new List<PageSettings>();
			public List<int> DatasetsTaken = new List<int>();
			public Func<int> Taken;

			public override Graphics OnStartPage(PrintDocument document, PrintPageEventArgs e)
			{
				Pages.Add(e.PageSettings);
				DatasetsTaken.Add(Taken());
				return base.OnStartPage(document, e);
			}
		}

		/// <summary>
		/// RM2 history of Rows slots of 30 s of the fine type from the device with serial number Serial.
		/// </summary>
		static CDataset Rm2History(string Serial, int Rows, teNBM FineType = teNBM.HRM)
		{
			CDatasetHeaderHST_RM2 dsh = new CDatasetHeaderHST_RM2 { DatasetFineType = FineType, DeviceType = EnumDeviceTypes.XT, HistoryTimeScale = 60, SampleRate = 1,
				TimeProgressCurrentSegment = 1, Unit = teNBM.Nbm_V2_m2, FirstDisplayUnit = teNBM.Nbm_V2_m2, ProbeEmaxA = 20, DeviceProductName = "RADMAN2", DeviceSerialNumber = Serial };
			List<CSubDataset> subs = new List<CSubDataset>();
			for (int i = 0; i < Rows; i++)
				subs.Add(new CSubDatasetHST_RM2 { TimeStamp = new DateTime(2021, 3, 5, 14, 0, 0).AddSeconds(30 * i), OverloadE = teNBM.OVL_Not_Loaded, OverloadH = teNBM.OVL_Not_Loaded,
					RssE_Max = 3, RssE_Avg = 1.5f, RssE_Min = 0.25f, RssH_Max = 1, RssH_Avg = 0.5f, RssH_Min = 0.05f });
			CDataset ds = new CDataset(dsh, subs);
			CValuesChartHelpers.ResetTempValues(dsh);
			CValuesChartHelpers.AssignDatasetZoom100Percent(ds);
			return ds;
		}

		/// <summary>
		/// Runs the report on the datasets into bitmaps; returns the controller.
		/// </summary>
		static CPageController PrintReport(params CDataset[] Datasets)
		{
			MainForm.InitSharedObjects();
			int n = 0;
			CPrintReport Report = new CPrintReport(Reset => { n = Reset ? 0 : n; return n < Datasets.Length ? Datasets[n++] : null; });
			CPageController Controller = new CPageController { Taken = () => n };
			Report.Document.PrintController = Controller;
			Report.Document.Print();
			return Controller;
		}

		/// <summary>
		/// Lowest row of the page (in 1/100 inch) that has ink, -1 for a blank page.
		/// </summary>
		static int LowestInk(Image Page)
		{
			Bitmap bmp = (Bitmap)Page;
			for (int y = bmp.Height - 1; y >= 0; y--)
				for (int x = 0; x < bmp.Width; x += 2)
					if (bmp.GetPixel(x, y).R < 128)
						return y;
			return -1;
		}

		[Fact]
		public void TheValuesTablesOfTwoDatasetsArePagedOnLandscapePages()
		{
			CPageController pages = PrintReport(Rm2History("A-0001", 3), Rm2History("B-0002", 60));

			// Page 1 holds the short table and the start of the long one; the long one goes on from page 2.
			Assert.Equal(new[] { 1, 2 }, pages.DatasetsTaken.GetRange(0, 2));
			Assert.All(pages.DatasetsTaken.GetRange(1, pages.DatasetsTaken.Count - 1), taken => Assert.Equal(2, taken));
			Assert.All(pages.Pages, p => Assert.True(p.Landscape));
			Assert.All(pages.GetPreviewPageInfo(), p => Assert.True(LowestInk(p.Image) > 0));
		}

		[Theory]
		[InlineData(teNBM.NO)]
		[InlineData(teNBM.R1)]
		[InlineData(teNBM.R2)]
		[InlineData(teNBM.HRM)]
		public void TheRm2HistoryTableIsPrintedForEachFineTypeOfItsHeader(teNBM FineType)
		{
			PreviewPageInfo page = Assert.Single(PrintReport(Rm2History("A-0001", 5, FineType)).GetPreviewPageInfo());
			// The page header ends about 1.6 inch down; the table's rows go below 2.5 inch.
			Assert.True(LowestInk(page.Image) > 250);
		}

		[Fact]
		public void ASwitchedOffSectionIsNotPrinted()
		{
			CApplicationSettings.PrintReportTableValues = false;
			try
			{
				PreviewPageInfo[] pages = PrintReport(Rm2History("A-0001", 3), Rm2History("B-0002", 60)).GetPreviewPageInfo();
				Assert.Equal(-1, LowestInk(Assert.Single(pages).Image));
			}
			finally
			{
				CApplicationSettings.PrintReportTableValues = true;
			}
		}
	}
}
