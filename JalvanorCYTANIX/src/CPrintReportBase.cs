using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Printing;
using System.Reflection;
using Jalvanor.Datasets.NBM;

namespace Jalvanor.CYTANIX
{
	/// <summary>
	/// Base of the report sections. The report engine asks each desired section, in PrintOrder, to
	/// print a dataset page by page; y is the vertical print position in 1/100 inch.
	/// </summary>
	public abstract class CPrintReportBase
	{
		#region Members

		/// <summary>Number of the page being printed, counted by CPrintReport.</summary>
		internal static int m_nPageNumber;

		#endregion

		#region Section properties

		/// <summary>True if the section is switched on in the settings.</summary>
		public abstract bool IsPrintReportDesired { get; }

		/// <summary>Position of the section in the report.</summary>
		public abstract int PrintOrder { get; }

		/// <summary>True if the section needs a landscape page for the dataset.</summary>
		public virtual bool IsPrintReportLandscape(CDataset Dataset)
		{
			return false;
		}

		/// <summary>
		/// Prints the section for the dataset from y on; returns true if another page is needed.
		/// </summary>
		public abstract bool PrintReportPage(CDataset Dataset, PrintPageEventArgs e, ref float y, ref bool IsNewPage);

		#endregion

		#region Helpers

		/// <summary>
		/// On a new page prints the report title and the page number, then the dataset's device,
		/// serial number and storing time as the page header, and moves y below it.
		/// </summary>
		protected void PrintPageHeader(CDataset Dataset, PrintPageEventArgs e, ref float y, bool IsNewPage)
		{
			if (!IsNewPage)
				return;
			CDatasetHeader dsh = Dataset.DatasetHeader;
			float fLeft = e.PageSettings.Margins.Left, fRight = (e.PageSettings.Landscape ? e.PageSettings.PrintableArea.Height : e.PageSettings.PrintableArea.Width) - e.PageSettings.Margins.Right;
			string strHeader = dsh.DeviceProductName + "  " + dsh.DeviceSerialNumber + "  " + dsh.StoringDateTime.ToString(CApplicationSettings.DateAndTimeFormat, CSharedObjects.DateTimeFormatInfo);
			using (Font TitleFont = new Font("Arial", 14, FontStyle.Bold))
			using (Font font = new Font("Arial", 8))
			using (StringFormat right = new StringFormat { Alignment = StringAlignment.Far })
			{
				e.Graphics.DrawString(CDictionary.GetDictionaryEntry("PrintReportTitle"), TitleFont, Brushes.Black, fLeft, y);
				e.Graphics.DrawString(CDictionary.GetDictionaryEntry("PrintReportPage") + " " + m_nPageNumber, font, Brushes.Black, fRight, y, right);
				y += TitleFont.GetHeight(e.Graphics) + mmTo1_100inch(1);
				e.Graphics.DrawString(strHeader, font, Brushes.Black, fLeft, y);
				y += font.GetHeight(e.Graphics) + mmTo1_100inch(1);
			}
			e.Graphics.DrawLine(Pens.Black, fLeft, y, fRight, y);
			y += mmTo1_100inch(5);
		}

		/// <summary>
		/// Prints the caption of a section and moves y below it.
		/// </summary>
		protected void PrintReportSectionHeader(string Caption, PrintPageEventArgs e, ref float y)
		{
			using (Font font = new Font("Arial", 11, FontStyle.Bold))
			{
				e.Graphics.DrawString(Caption, font, Brushes.Black, e.PageSettings.Margins.Left, y);
				y += font.GetHeight(e.Graphics) + mmTo1_100inch(3);
			}
		}

		protected float mmTo1_100inch(float mm)
		{
			return mm * 100f / 25.4f;
		}

		#endregion
	}

	/// <summary>
	/// Report engine: for each dataset the getter hands out, prints the desired sections in PrintOrder
	/// page by page through Document, on CSharedObjects.PrinterSettings or in a preview.
	/// </summary>
	public class CPrintReport
	{
		#region Members

		/// <summary>The report; print it or show it in a PrintPreviewDialog.</summary>
		public readonly PrintDocument Document = new PrintDocument();

		private CTVCDataBaseLoggerHelper.GetNextDatasetForExportDelegate m_GetNextDataset;
		private List<CPrintReportBase> m_Sections = new List<CPrintReportBase>();
		private CDataset m_Dataset;
		private int m_nSection;

		#endregion

		public CPrintReport(CTVCDataBaseLoggerHelper.GetNextDatasetForExportDelegate GetNextDataset)
		{
			m_GetNextDataset = GetNextDataset;
			foreach (CPrintReportBase Section in new CPrintReportBase[] { new CPrintReportValues() })
				if (Section.IsPrintReportDesired)
					m_Sections.Add(Section);
			m_Sections.Sort((a, b) => a.PrintOrder.CompareTo(b.PrintOrder));
			Document.DocumentName = CDictionary.GetDictionaryEntry("PrintReportTitle");
			Document.PrinterSettings = CSharedObjects.PrinterSettings;
			Document.BeginPrint += new PrintEventHandler(Document_BeginPrint);
			Document.QueryPageSettings += new QueryPageSettingsEventHandler(Document_QueryPageSettings);
			Document.PrintPage += new PrintPageEventHandler(Document_PrintPage);
		}

		#region Paging

		/// <summary>
		/// True if the section to print next needs a landscape page for its dataset.
		/// </summary>
		private bool IsLandscape()
		{
			return m_Dataset != null && m_nSection < m_Sections.Count && m_Sections[m_nSection].IsPrintReportLandscape(m_Dataset);
		}

		private void Document_BeginPrint(object sender, PrintEventArgs e)
		{
			m_Dataset = m_GetNextDataset(true);
			m_nSection = 0;
			CPrintReportBase.m_nPageNumber = 0;
			// Mono turns the whole printed job by the document's orientation.
			Document.DefaultPageSettings.Landscape = IsLandscape();
		}

		private void Document_QueryPageSettings(object sender, QueryPageSettingsEventArgs e)
		{
			PageSettings ps = e.PageSettings;
			ps.Landscape = IsLandscape();
			// Mono leaves PrintableArea empty and previews a page on the upright sheet: give the sheet in
			// portrait terms, as the sections read it, and turn the sheet of a landscape page.
			if (ps.PrintableArea.IsEmpty)
			{
				typeof(PageSettings).GetField("printableArea", BindingFlags.Instance | BindingFlags.NonPublic).SetValue(ps, new RectangleF(0, 0, ps.PaperSize.Width, ps.PaperSize.Height));
				if (ps.Landscape)
					ps.PaperSize = new PaperSize(ps.PaperSize.PaperName, ps.PaperSize.Height, ps.PaperSize.Width);
			}
		}

		/// <summary>
		/// Fills the page with the sections of the datasets from where the last page stopped.
		/// </summary>
		private void Document_PrintPage(object sender, PrintPageEventArgs e)
		{
			// Mono's printer graphics place text in points but shapes in 1/100 inch: draw both in points.
			if (Type.GetType("Mono.Runtime") != null && Document.PrintController is StandardPrintController)
			{
				e.Graphics.PageUnit = GraphicsUnit.Point;
				e.Graphics.ScaleTransform(0.72f, 0.72f);
			}
			CPrintReportBase.m_nPageNumber++;
			float y = e.PageSettings.Margins.Top;
			bool IsNewPage = true;
			while (m_Dataset != null)
			{
				if (m_nSection == m_Sections.Count)
				{
					m_Dataset = m_GetNextDataset(false);
					m_nSection = 0;
				}
				else if (m_Sections[m_nSection].PrintReportPage(m_Dataset, e, ref y, ref IsNewPage))
				{
					e.HasMorePages = true;
					return;
				}
				else
					m_nSection++;
			}
		}

		#endregion
	}
}
