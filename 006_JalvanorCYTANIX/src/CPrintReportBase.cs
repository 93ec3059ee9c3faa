using System.Drawing;
using System.Drawing.Printing;
using Jalvanor.Datasets.NBM;

namespace Jalvanor.CYTANIX
{
	/// <summary>
	/// Base of the report sections. The report engine asks each desired section, in PrintOrder, to
	/// print a dataset page by page; y is the vertical print position in 1/100 inch.
	/// </summary>
	public abstract class CPrintReportBase
	{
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
		/// On a new page prints the dataset's device, serial number and storing time as the page
		/// header, and moves y below it.
		/// </summary>
		protected void PrintPageHeader(CDataset Dataset, PrintPageEventArgs e, ref float y, bool IsNewPage)
		{
			if (!IsNewPage)
				return;
			CDatasetHeader dsh = Dataset.DatasetHeader;
			string strHeader = dsh.DeviceProductName + "  " + dsh.DeviceSerialNumber + "  " + dsh.StoringDateTime.ToString(CApplicationSettings.DateAndTimeFormat, CSharedObjects.DateTimeFormatInfo);
			using (Font font = new Font("Arial", 8))
			{
				e.Graphics.DrawString(strHeader, font, Brushes.Black, e.PageSettings.Margins.Left, y);
				y += font.GetHeight(e.Graphics) + mmTo1_100inch(1);
			}
			e.Graphics.DrawLine(Pens.Black, e.PageSettings.Margins.Left, y, e.PageBounds.Width - e.PageSettings.Margins.Right, y);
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
}
