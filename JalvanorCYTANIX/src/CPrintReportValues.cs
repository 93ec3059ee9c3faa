/*
 * Prints the values-table section of a report, one dataset per call, and picks a table layout by
 * the dataset's fine type. PrintReportPage draws the page header, checks orientation and the room
 * left on the page, and prints the section caption when a table is starting. It then hands off to
 * one PrintReportDataset* method, which measures text, lays out column x positions, and draws the
 * caption, column headers, rule and rows. The paginating layouts keep the row to resume at in
 * m_nPrintReportTableRowIndex between calls, so the caller keeps supplying pages while true comes
 * back; the field returns to 0 when a table finishes.
 */
using System;
using System.Drawing;
using System.Drawing.Printing;
using System.Windows.Forms;

using Jalvanor.Constants;
using Jalvanor.Constants.NBM;
using Jalvanor.Setup;
using Jalvanor.Datasets.NBM;

namespace Jalvanor.CYTANIX
{
	/// <summary>
	/// Keeps a single field across print-page callbacks. Everything else, including fonts, string
	/// formats and column positions, is rebuilt on each call from the dataset header, the page
	/// settings and the string tables returned by CValuesHelpers, and each table method disposes
	/// its font and format at its end.
	/// </summary>
	public class CPrintReportValues : CPrintReportBase
	{
        /// <summary>
        /// Resume position inside a paginated table. A value of 0 means the current dataset's table
        /// has not started, so the caption block and section header are drawn; any other value is
        /// the first row the next call draws. HST, S1, T1, C1, LFS, LFST, LFT and WPH set it to i +
        /// 1 on a page break and back to 0 after their last row, so the next dataset starts fresh.
        /// As an instance field it starts at 0.
        /// </summary>
        int m_nPrintReportTableRowIndex;

		/// <summary>
		/// Read from the application settings on every access rather than cached, so a changed
		/// setting is seen the next time this is asked.
		/// </summary>
		public override bool IsPrintReportDesired
		{
			get
			{
				return CApplicationSettings.PrintReportTableValues;
			}
		}

		/// <summary>
		/// Taken straight from the settings each time it is read.
		/// </summary>
		public override int PrintOrder
		{
			get
			{
                return CApplicationSettings.PrintReportTableValuesOrder;
			}
		}

		/// <summary>
		/// Decides orientation from the coarse DatasetType only. HRM, LF3 and LFM are always
		/// landscape. TIM and SPA are landscape only when GPS sub-dataset columns are enabled in
		/// the settings and the header reports GPS. Every other type is portrait. HRM appears in
		/// both tests, so its GPS state never changes the answer.
		/// </summary>
		public override bool IsPrintReportLandscape(CDataset Dataset)
		{

            //GPS Daten eingeschlossen, immer lang

            if (CApplicationSettings.GPSDataSubDatasetsVisible)
            {
                // Tables for these types can gain latitude, longitude and optional altitude
                // columns whenever GPS is shown, so the GPS case is tested first and returns early
                // before the fixed list below.
                if ((Dataset.DatasetHeader.DatasetType == teNBM.HRM || Dataset.DatasetHeader.DatasetType == teNBM.TIM || Dataset.DatasetHeader.DatasetType == teNBM.SPA))
                    if (Dataset.DatasetHeader.HasGPS)
                        return true;
            }

			//immer lang

			if(Dataset.DatasetHeader.DatasetType == teNBM.LF3
				|| Dataset.DatasetHeader.DatasetType == teNBM.LFM
                || Dataset.DatasetHeader.DatasetType == teNBM.HRM) 
				return true;

			return false;

		}
		/// <summary>
		/// Called once per printed page. Returns true when the caller must supply another page for
		/// this dataset, and false when the dataset's table is finished or the fine type has no
		/// layout here. It can return true without drawing any table: when a landscape dataset
		/// meets a portrait page, or when less than the minimum block height is left below y.
		/// </summary>
		public override bool PrintReportPage(CDataset Dataset, PrintPageEventArgs e, ref float y, ref bool IsNewPage)
		{
			// The page header is drawn before any of the early returns below, so it is output even
			// when the method then returns without a table.
			PrintPageHeader(Dataset, e, ref y, IsNewPage);

			bool result = false;

            // A dataset that needs landscape is not started on a portrait page. Returning true
            // without drawing asks for another page, and progress depends on a following page
            // having Landscape set, since this test repeats on every call.
            if (IsPrintReportLandscape(Dataset))
            {
                //keine BIs auf Tabellenseite 1
                if (!e.PageSettings.Landscape)
                    return true;
            }

			RectangleF rect;
			//jeder Dataset hat mind. 35 mm Höhe
			if(e.PageSettings.Landscape)
            {
				rect = e.PageSettings.PrintableArea;
				// Minimum-room check. The page length along the printing direction is
				// PrintableArea.Width in landscape and Height in portrait. If that length minus y
				// minus the bottom margin is below mmTo1_100inch(35) plus the fixed 39.37, nothing
				// more is drawn and true moves the dataset on. The check runs on continuation
				// pages of a split table as well.
				if(rect.Width - y - e.PageSettings.Margins.Bottom < mmTo1_100inch(35) + 39.37f)
					return true; // Platz reicht nicht aus
			}
			else
            {
                rect = e.PageSettings.PrintableArea;
				if(rect.Height - y - e.PageSettings.Margins.Bottom < mmTo1_100inch(35) + 39.37f)
					return true; // Platz reicht nicht aus
			}

            // The section caption belongs to the start of a table. On continuation pages of a
            // split table the resume index is non-zero, so the caption is not repeated. Layouts
            // that do not paginate leave the index unchanged.
            if(m_nPrintReportTableRowIndex == 0)
    			PrintReportSectionHeader(CDictionary.GetDictionaryEntry("TVValuesReportCaption"), e, ref y); 


            // Dispatches on the fine type, while the landscape decision uses the coarse
            // DatasetType. The RM2 history (fine types NO, R1, R2, HRM) has the HST layout.
            switch (Dataset.DatasetHeader.DatasetFineType)
            {
                case teNBM.N1: 
                    result = PrintReportDatasetN1(Dataset, e, ref y);
                    break;
                case teNBM.XYZ: 
                    result = PrintReportDatasetXYZ(Dataset, e, ref y);
                    break;
                case teNBM.MON:
                    result = PrintReportDatasetMON(Dataset, e, ref y);
                    break;
                case teNBM.NO: case teNBM.R1: case teNBM.R2:
                case teNBM.HRM: 
                    result = PrintReportDatasetHST(Dataset, e, ref y);
                    break;
                case teNBM.S1:
                    result = PrintReportDatasetS1(Dataset, e, ref y);
                    break;
                case teNBM.T1:
                    result = PrintReportDatasetT1(Dataset, e, ref y);
                    break;
                case teNBM.C1: 
                    result = PrintReportDatasetC1(Dataset, e, ref y);
                    break;
                case teNBM.LF3: 
                    result = PrintReportDatasetLF3(Dataset, e, ref y);
                    break;
                case teNBM.LFM: 
                    result = PrintReportDatasetLFM(Dataset, e, ref y);
                    break;
                case teNBM.LFS:
                    result = PrintReportDatasetLFS(Dataset, e, ref y);
                    break;
                // Fine type LFP is printed by the LFST layout.
                case teNBM.LFP: 
                    result = PrintReportDatasetLFST(Dataset, e, ref y);
                    break;
                case teNBM.LFT: 
                    result = PrintReportDatasetLFT(Dataset, e, ref y);
                    break;
                case teNBM.WPV: 
                    result = PrintReportDatasetWPV(Dataset, e, ref y);
                    break;
                case teNBM.WPH: 
                    result = PrintReportDatasetWPH(Dataset, e, ref y);
                    break;
            }

            // Cleared once the switch has run, including for fine types with no case, where result
            // stays false and only the section caption was drawn. The early returns above leave
            // the flag untouched.
            IsNewPage = false;

			return result; //weitere Seiten
		}

		/// <summary>
		/// Two-column key/value table drawn in one call, always returning false. The left column
		/// holds wrapped text, and the right column is right-aligned so its text ends at x[1], 70
		/// mm past the left margin. Colour flags are read at index 0 of each row.
		/// </summary>
		private bool PrintReportDatasetN1(CDataset Dataset, PrintPageEventArgs e, ref float y)
		{
			// Each table method casts the header to its own class, so the fine type chosen by the
			// dispatch must match the header object, or the cast throws InvalidCastException.
			CDatasetHeaderNOR DatasetHeader = (CDatasetHeaderNOR)(Dataset.DatasetHeader);

			SizeF size;
			Font HeaderFont = new Font("Arial", 9, FontStyle.Bold);
			StringFormat right = new StringFormat();
			right.Alignment = StringAlignment.Far;

			//3.klappen, da: linker Rand mind. = Schriftheight, rechter Rand mind. Abstand zu ZweiterSpalte=0,25"
			float[] x = new float[] {e.PageSettings.Margins.Left,
										e.PageSettings.Margins.Left + mmTo1_100inch(70)}; 

			string[] sColumnHeaders;
			sColumnHeaders = CValuesHelpers.GetColumnCaptionStringsN1(DatasetHeader);

			//Column Header in Normalschrift
			size = e.Graphics.MeasureString(sColumnHeaders[0], HeaderFont);
			// The first caption's measured height becomes the line step for the header and for
			// every value row below.
			e.Graphics.DrawString(sColumnHeaders[0], HeaderFont, Brushes.Black, x[0], y); //Tabellenkopf: Anzahl Datens., Messzeit
			e.Graphics.DrawString(sColumnHeaders[1], HeaderFont, Brushes.Black, x[1], y, right); //Tabellenkopf: Anzahl Datens., Messzeit
			y += size.Height;
			e.Graphics.DrawLine(Pens.Black, x[0], y, x[1], y);

			Brush SolidBrush = null;
			byte[][] Colors = null;
			string[][] sColumnValues;
			sColumnValues = CValuesHelpers.GetColumnValueStringsN1(DatasetHeader, out Colors);
			for (int i=0; i<sColumnValues.Length; i++)
			{
				// Only the value column is coloured: Colors[i][0] belongs to it, and the label
				// text is always black.
				if(Colors[i][0] == CValuesHelpers.SignalOD) 
					SolidBrush = Brushes.Red; //alter Tabellabschnitt
				else
					SolidBrush = Brushes.Black; 
				// The label is laid into a rectangle ending 25 mm before the value column's right
				// edge and two lines tall, so long labels wrap onto a second line. y still
				// advances by a single size.Height per row.
				e.Graphics.DrawString(sColumnValues[i][0], HeaderFont, Brushes.Black, new RectangleF(x[0], y, x[1] - x[0] - mmTo1_100inch(25), 2*size.Height));
				e.Graphics.DrawString(sColumnValues[i][1], HeaderFont, SolidBrush, x[1], y, right);	
				y += size.Height;
			}

			HeaderFont.Dispose();
			right.Dispose();

			// Every layout adds the same 30 mm below a finished table, so tables stacked on one
			// page keep equal spacing.
			y += mmTo1_100inch(30); 
			return false;

		}

		/// <summary>
		/// Six-column table drawn in one call, always returning false. A left-aligned label column
		/// is followed by five right-aligned value columns whose right edges sit 44, 73, 102, 131
		/// and 160 mm past the left margin.
		/// </summary>
		private bool PrintReportDatasetXYZ(CDataset Dataset, PrintPageEventArgs e, ref float y)
		{
			CDatasetHeaderXYZ DatasetHeader = (CDatasetHeaderXYZ)(Dataset.DatasetHeader);

			SizeF size;
			Font HeaderFont = new Font("Arial", 9, FontStyle.Bold);
			StringFormat right = new StringFormat();
            right.Alignment = StringAlignment.Far;

			//3.klappen, da: linker Rand mind. = Schriftheight, rechter Rand mind. Abstand zu ZweiterSpalte=0,25"
			float[] x = new float[] {e.PageSettings.Margins.Left,
										e.PageSettings.Margins.Left + mmTo1_100inch(44),
										e.PageSettings.Margins.Left + mmTo1_100inch(44+29),
										e.PageSettings.Margins.Left + mmTo1_100inch(44+29+29),
										e.PageSettings.Margins.Left + mmTo1_100inch(44+29+29+29),
										e.PageSettings.Margins.Left + mmTo1_100inch(44+29+29+29+29)}; 

			string[] sColumnHeaders;
			sColumnHeaders = CValuesHelpers.GetColumnCaptionStringsXYZ(DatasetHeader);

			size = e.Graphics.MeasureString(sColumnHeaders[0], HeaderFont);
			Brush SolidBrush = null;
			byte[][] Colors = null;
			string[][] sColumnValues;

			// Caption 0 starts at the left margin. Captions 1 to 5 use Far alignment at a point,
			// which makes their text end at that x, matching the right-aligned cells below.
			for(int i=0; i<x.Length; i++)
			{
				if(i == 0)
					e.Graphics.DrawString(sColumnHeaders[i], HeaderFont, Brushes.Black, x[i], y); 
				else
					e.Graphics.DrawString(sColumnHeaders[i], HeaderFont, Brushes.Black, x[i], y, right); 
			}
			y += size.Height;
			// The rule runs from the left margin to the right edge of the last column, directly
			// under the caption line.
			e.Graphics.DrawLine(Pens.Black, x[0], y, x[x.Length-1], y);

			sColumnValues = CValuesHelpers.GetColumnValueStringsXYZ(DatasetHeader, out Colors);
			for (int i=0; i<sColumnValues.Length; i++)
			{
				for(int j=0; j<x.Length; j++)
				{
					if(j == 0)
						e.Graphics.DrawString(sColumnValues[i][j], HeaderFont, Brushes.Black, x[j], y);
					else
					{
						// Colour flags skip the label column, so cell j takes Colors[i][j - 1]:
						// column 1 maps to flag 0 and column 5 to flag 4.
						if(Colors[i][j-1] == CValuesHelpers.SignalOD) 
							SolidBrush = Brushes.Red; //alter Tabellabschnitt
						else
							SolidBrush = Brushes.Black; 
						e.Graphics.DrawString(sColumnValues[i][j], HeaderFont, SolidBrush, x[j], y, right);
					}
				}
				y += size.Height;
			}

			HeaderFont.Dispose();
			right.Dispose();

			y += mmTo1_100inch(30); 
			return false;

		}

		/// <summary>
		/// Five-column table drawn in one call, always returning false, with right edges at 70,
		/// 100, 130 and 160 mm past the left margin. The captions come from a helper that takes no
		/// header, while the values and flags come from the MON header. Flags map to Colors[i][j -
		/// 1].
		/// </summary>
		private bool PrintReportDatasetMON(CDataset Dataset, PrintPageEventArgs e, ref float y)
		{

			CDatasetHeaderMON DatasetHeader = (CDatasetHeaderMON)(Dataset.DatasetHeader);

			SizeF size;
			Font HeaderFont = new Font("Arial", 9, FontStyle.Bold);
			StringFormat right = new StringFormat();
			right.Alignment = StringAlignment.Far;

			//5.klappen, da: linker Rand mind. = Schriftheight, rechter Rand mind. Abstand zu ZweiterSpalte=0,25"
			float[] x = new float[] {e.PageSettings.Margins.Left,
										e.PageSettings.Margins.Left + mmTo1_100inch(70),
										e.PageSettings.Margins.Left + mmTo1_100inch(100),
										e.PageSettings.Margins.Left + mmTo1_100inch(70+30+30),
										e.PageSettings.Margins.Left + mmTo1_100inch(70+30+30+30)}; 

			string[] sColumnHeaders;
			sColumnHeaders = CValuesHelpers.GetColumnCaptionStringsMON();

			size = e.Graphics.MeasureString(sColumnHeaders[0], HeaderFont);
			Brush SolidBrush = null;
			byte[][] Colors = null;
			string[][] sColumnValues;

			for(int i=0; i<x.Length; i++)
			{
				if(i == 0)
					e.Graphics.DrawString(sColumnHeaders[i], HeaderFont, Brushes.Black, x[i], y); 
				else
					e.Graphics.DrawString(sColumnHeaders[i], HeaderFont, Brushes.Black, x[i], y, right); 
			}
			y += size.Height;
			e.Graphics.DrawLine(Pens.Black, x[0], y, x[x.Length-1], y);

			sColumnValues = CValuesHelpers.GetColumnValueStringsMON(DatasetHeader, out Colors);
			for (int i=0; i<sColumnValues.Length; i++)
			{
				for(int j=0; j<x.Length; j++)
				{
					// The label cell is a rectangle from the margin to 25 mm before the first
					// value edge, two lines tall. Long labels wrap inside it, while the
					// right-aligned values stay on the row's first line.
					if(j == 0)
						e.Graphics.DrawString(sColumnValues[i][0], HeaderFont, Brushes.Black, 
							new RectangleF(x[0], y, x[1]-x[0]-mmTo1_100inch(25), 2*size.Height));
					else
					{
						if(Colors[i][j-1] == CValuesHelpers.SignalOD) 
							SolidBrush = Brushes.Red; //alter Tabellabschnitt
						else
							SolidBrush = Brushes.Black; 
						e.Graphics.DrawString(sColumnValues[i][j], HeaderFont, SolidBrush, x[j], y, right);
					}
				}
				y += size.Height;
			}

			HeaderFont.Dispose();
			right.Dispose();

			y += mmTo1_100inch(30); 
			return false;
		}


		/// <summary>
		/// Paginated table with one row per sub-dataset. When the header asks for
		/// Logging_RMS_Values there is one expectation-value column; otherwise there are seven
		/// statistic columns. When GPS is shown, latitude, longitude and, if valid, altitude are
		/// added. Rows start at m_nPrintReportTableRowIndex. When y passes the bottom limit after a
		/// row that is not the last, the next row index is stored and true is returned, so the
		/// caller prints the rest on a new page with the column header repeated.
		/// </summary>
		private bool PrintReportDatasetHST(CDataset Dataset, PrintPageEventArgs e, ref float y)
		{
            // GPS columns need both the global setting and GPS in this dataset. The same flag goes
            // to the caption and value helpers, and because the drawing loops index headers and
            // cells up to x.Length - 1, those arrays must have at least that many entries.
            bool bWithGPS = CApplicationSettings.GPSDataSubDatasetsVisible && Dataset.DatasetHeader.HasGPS;
            bool bWithExpValue = Dataset.DatasetHeader.TempGraphResultsDisplay == teNBM.Logging_RMS_Values;

            // Seitenlänge
            float fHeight;
            // fHeight is the page length along the printing direction. The rows' bottom limit is
            // fHeight minus the bottom margin.
            if (e.PageSettings.Landscape)
                fHeight = e.PageSettings.PrintableArea.Width; 
            else
                fHeight = e.PageSettings.PrintableArea.Height; 


            CDatasetHeaderHST_RM2 DatasetHeader = (CDatasetHeaderHST_RM2)(Dataset.DatasetHeader);

			SizeF size;
			Font HeaderFont = new Font("Arial", 9, FontStyle.Bold);
			StringFormat right = new StringFormat();
			right.Alignment = StringAlignment.Far;

			//Nr Erlaubt ist auch ohne Momentanwerte;
            int nArrayLength = 3;
			// Worked count: without expectation values and with GPS plus a valid altitude the
			// table has 3 + 7 + 2 + 1 = 13 columns; with expectation values and no GPS it has 3 +
			// 1 = 4.
			nArrayLength += bWithExpValue ? 1 : 7; //AM oder RMS,Max,RMSWert,RMSZeit,Min,MinWert,MinZeit
			if (bWithGPS)
			{
				nArrayLength += 2; //lat+lon
				if (DatasetHeader.HasValidGPSAltitude)
					nArrayLength += 1; //alt
			}

			//1.Nr klappt
			//2.Nr klappt
			//3.spalte ist rechtsbuendig

			int i = 0;
			// x[k] anchors column k: it is the left edge for columns 0 and 1, the centre for
			// column 2 and the right edge for the rest. Positions are cumulative. For 13 columns
			// the steps 12, 42, 31, 31, 31, 12, 31, 31, 31, 25, 25, 25 mm put the last edge 327 mm
			// past the left margin.
			float[] x = new float[nArrayLength]; 
			x[i] = e.PageSettings.Margins.Left;
			i += 1;
			x[i] = x[i-1] + mmTo1_100inch(12);
			i += 1;
			x[i] = x[i - 1] + mmTo1_100inch(42);
			i += 1;
            if (bWithExpValue)
            {
                x[i] = x[i - 1] + mmTo1_100inch(40); //E-Wert-Sigma
                i += 1;
            }
            else
            {
                x[i] = x[i - 1] + mmTo1_100inch(31); //rms
                i += 1;
                x[i] = x[i - 1] + mmTo1_100inch(31); //max
                i += 1;
                x[i] = x[i - 1] + mmTo1_100inch(31); //rmswert+zeit
                i += 1;
                x[i] = x[i - 1] + mmTo1_100inch(12);
                i += 1;
                x[i] = x[i - 1] + mmTo1_100inch(31); //min
                i += 1;
                x[i] = x[i - 1] + mmTo1_100inch(31); //minwert+zeit
                i += 1;
                x[i] = x[i - 1] + mmTo1_100inch(31); //AM / AM-Sigma
                i += 1;
            }
			// i is not advanced after the altitude column; the header loop below reassigns it.
			if (bWithGPS)
			{
				x[i] = x[i - 1] + mmTo1_100inch(25);
				i += 1;
				x[i] = x[i - 1] + mmTo1_100inch(25);
				i += 1;
				if (DatasetHeader.HasValidGPSAltitude)
				{
					x[i] = x[i - 1] + mmTo1_100inch(25);
				}
			}

            string[] sColumnHeaders = CValuesHelpers.GetColumnCaptionStringsHST(DatasetHeader, bWithGPS);

			Brush SolidBrush = null;
			byte[][] Colors = null;
			string[][] sColumnValues;

			//Tabelle in zwei Tabellenseiten: 

            if (m_nPrintReportTableRowIndex == 0)
            {
                // Caption block, drawn only on the table's first page: an optional red zoom note,
                // then the grey table caption built from the header and the sub-dataset count.
                // Each advances y by its own measured height.
                if (DatasetHeader.TempZoomed)
                {
                    string sZoomed = CDictionary.GetDictionaryEntry("labelDSZoomed");
                    size = e.Graphics.MeasureString(sZoomed, HeaderFont);
                    e.Graphics.DrawString(sZoomed, HeaderFont, Brushes.Red, e.PageSettings.Margins.Left, y);
                    y = y + size.Height;
                }

                string sColumnHeader = CValuesHelpers.GetTableCaptionHST(DatasetHeader, Dataset.SubDatasets.Count);
                size = e.Graphics.MeasureString(sColumnHeader, HeaderFont);
                e.Graphics.DrawString(sColumnHeader, HeaderFont, Brushes.Gray, e.PageSettings.Margins.Left, y);
                y += size.Height + mmTo1_100inch(1.5f); //nach Ueberschrift
            }

			// Re-measured after the caption block, so the line step for headers and rows is the
			// column-caption height and not the caption's or zoom note's height.
			size = e.Graphics.MeasureString(sColumnHeaders[0], HeaderFont);

            for (i = 0; i < x.Length; i++)
            {
                if (i == 0 || i == 1)
                    e.Graphics.DrawString(sColumnHeaders[i], HeaderFont, Brushes.Black, x[i], y);
                else if (i == 2)
                {
                    // Column 2 is centred on x[2]. The shared StringFormat is switched back to Far
                    // straight after, because every later column relies on it being Far.
                    right.Alignment = StringAlignment.Center;
                    e.Graphics.DrawString(sColumnHeaders[i], HeaderFont, Brushes.Black, x[i], y, right);
                    right.Alignment = StringAlignment.Far;
                }
                else
                    e.Graphics.DrawString(sColumnHeaders[i], HeaderFont, Brushes.Black, x[i], y, right);
            }

			y += size.Height;
			e.Graphics.DrawLine(Pens.Black, x[0], y, x[x.Length-1], y);

            // Cell strings and colour flags are rebuilt in full on every call, even on
            // continuation pages. Rows already printed are skipped only through the start index of
            // the loop below.
            sColumnValues = CValuesHelpers.GetColumnValueStringsHST(DatasetHeader, Dataset.SubDatasets, out Colors, bWithGPS);

            bool bResult = true;
			// Pagination example with 50 rows and room for 30 on the first page. Row 29 pushes y
			// past the limit, the loop breaks with i = 29, the index becomes 30 and true is
			// returned. The next call skips the caption, redraws the column header and prints rows
			// 30 to 49, then resets the index to 0.
			for(i = m_nPrintReportTableRowIndex; i < sColumnValues.Length; i++)
			{
                string[] subDataSetTable = sColumnValues[i];
                int j;
				for(j=0; j<x.Length; j++)
				{
                    if (j == 0 || j == 1)
                        e.Graphics.DrawString(subDataSetTable[j], HeaderFont, Brushes.Black, x[j], y);
                    else if (j == 2)
                    {
                        right.Alignment = StringAlignment.Center;
                        e.Graphics.DrawString(subDataSetTable[j], HeaderFont, Brushes.Black, x[j], y, right);
                        right.Alignment = StringAlignment.Far;
                    }
                    else
					{
						// Flags start at column 3, so cell j uses Colors[i][j - 3]. The length
						// check lets a row carry fewer flags than coloured columns; the extra
						// cells are drawn black.
						if(((j - 3) < Colors[i].Length) && (Colors[i][j - 3] == CValuesHelpers.SignalOD)) 
							SolidBrush = Brushes.Red; //alter Tabellabschnitt
						else
							SolidBrush = Brushes.Black; 
						e.Graphics.DrawString(subDataSetTable[j], HeaderFont, SolidBrush, x[j], y, right);
					}
				}
				y += size.Height;
                // The limit is tested after a row is drawn, so the row that crosses it is still
                // printed. The last row never breaks, so a table whose final row crosses the limit
                // still ends in this call.
                if ((i < sColumnValues.Length - 1) && y > (fHeight - e.PageSettings.Margins.Bottom))
                {
                    bResult = false;
                    break;
                }

			}


			HeaderFont.Dispose();
			right.Dispose();

            // Finished: the index goes back to 0 so the next dataset starts with its caption, and
            // the 30 mm gap follows the table.
            if (bResult)
            {
                m_nPrintReportTableRowIndex = 0; //beim naechsten DIN A4
                y += mmTo1_100inch(30);
                return false;
            }
            // A break needs i < Length - 1, so i + 1 is always below the row count here and the
            // return below is true whenever the loop broke.
            m_nPrintReportTableRowIndex = i + 1;

            return m_nPrintReportTableRowIndex < sColumnValues.Length;
		}

		/// <summary>
		/// Paginated table in two parts. The first sub-dataset row is printed alone, as a
		/// three-column table under its own caption. If more rows exist, a second caption follows,
		/// and the remaining rows are printed with the full column set, including GPS columns when
		/// enabled, paginating like the HST table. Continuation pages draw only the second part's
		/// column header and the remaining rows.
		/// </summary>
		private bool PrintReportDatasetS1(CDataset Dataset, PrintPageEventArgs e, ref float y)
		{
            // Here GPS columns also need more than one sub-dataset, since only the second part
            // draws beyond x[2]. The value helper gets the same flag so that its row arrays match
            // x.
            bool bWithGPS = CApplicationSettings.GPSDataSubDatasetsVisible && Dataset.DatasetHeader.HasGPS && Dataset.SubDatasets.Count > 1;

            // Seitenlänge
            float fHeight;
            if (e.PageSettings.Landscape)
                fHeight = e.PageSettings.PrintableArea.Width; 
            else
                fHeight = e.PageSettings.PrintableArea.Height; 


			CDatasetHeaderSPA DatasetHeader = (CDatasetHeaderSPA)(Dataset.DatasetHeader);

			Font HeaderFont = new Font("Arial", 9, FontStyle.Bold);
			StringFormat right = new StringFormat();
			right.Alignment = StringAlignment.Far;

			//Nr.Erlaubt ist auch ohne Momentanwerte;

			//1.spalte einrückung
			//2.spalte Tabelle bleibt klein, da nichts drin steht
			//3.spalte ist rechtsbuendig

            float[] x;
            // Column count: 3, or 5 with GPS, or 6 with GPS and a valid altitude. The first part
            // always uses only x[0] to x[2].
            if (bWithGPS)
            {
                if (DatasetHeader.HasValidGPSAltitude)
                    x = new float[6];
                else
                    x = new float[5];
            }
            else
                x = new float[3];

			x[0] = e.PageSettings.Margins.Left;
			x[1] = x[0] + mmTo1_100inch(12);
			x[2] = x[1] + mmTo1_100inch(66);

            if (bWithGPS)
            {
                x[3] = x[2] + mmTo1_100inch(25);
                x[4] = x[3] + mmTo1_100inch(25);
                if (DatasetHeader.HasValidGPSAltitude)
                    x[5] = x[4] + mmTo1_100inch(25);
            }

            string[] sColumnHeaders = CValuesHelpers.GetColumnCaptionStringsS1(DatasetHeader, bWithGPS);

			Brush SolidBrush = null;
			byte[][] Colors = null;
			string[][] sColumnValues;
            sColumnValues = CValuesHelpers.GetColumnValueStringsS1(DatasetHeader, Dataset.SubDatasets, out Colors, bWithGPS);

            // Measured once from the first column caption. This single height steps every line in
            // both parts and also sizes the space after each caption.
            SizeF size = e.Graphics.MeasureString(sColumnHeaders[0], HeaderFont);

			//Tabelle in zwei Tabellenseiten: 
            if (m_nPrintReportTableRowIndex == 0)
            {

	            // The caption helper is told whether more than one row exists.
	            e.Graphics.DrawString(CValuesHelpers.GetTableCaptionS1_1(sColumnValues.Length != 1),
		                                HeaderFont, Brushes.Gray, e.PageSettings.Margins.Left, y);

                y += size.Height + mmTo1_100inch(1.5f); //nach Ueberschrift

                e.Graphics.DrawString(sColumnHeaders[0], HeaderFont, Brushes.Black, x[0], y);
                e.Graphics.DrawString(sColumnHeaders[1], HeaderFont, Brushes.Black, x[1], y);
                e.Graphics.DrawString(sColumnHeaders[2], HeaderFont, Brushes.Black, x[2], y, right);
                y += size.Height;
                e.Graphics.DrawLine(Pens.Black, x[0], y, x[2], y);

                // Colors[0] may be empty, so its length is checked before flag 0 of the first row
                // is read.
                if ((Colors[0].Length > 0) && (Colors[0][0] == CValuesHelpers.SignalOD))
                    SolidBrush = Brushes.Red; //alter Tabellabschnitt
                else
                    SolidBrush = Brushes.Black;
                e.Graphics.DrawString(sColumnValues[0][0], HeaderFont, Brushes.Black, x[0], y);
                e.Graphics.DrawString(sColumnValues[0][1], HeaderFont, Brushes.Black, x[1], y);
                e.Graphics.DrawString(sColumnValues[0][2], HeaderFont, SolidBrush, x[2], y, right);

                // Row 0 is now printed. Setting the index to 1 makes the row loop below skip it,
                // and keeps the caption block from running again on a continuation page.
                m_nPrintReportTableRowIndex = 1; //naechste Zeile

                if (sColumnValues.Length > 1)
                {
                    // y still points at the top of row 0, so the three-line jump moves past that
                    // row and leaves blank space before the second caption.
                    y = y + 3*size.Height; //insgesamt drei Leerzeilen unter dieser Zeile

		            e.Graphics.DrawString(CValuesHelpers.GetTableCaptionS1_2(),
			                                HeaderFont, Brushes.Gray, e.PageSettings.Margins.Left, y);

                    y += size.Height + mmTo1_100inch(1.5f); //nach Ueberschrift
                }
            }


            //Tabellenheader fuer die weiteren Zeilen
            if(sColumnValues.Length > 1)
            {
                // The second part's column header is drawn on its first page and again on every
                // continuation page. With a single row nothing follows, so it is skipped.
                for (int j = 0; j < x.Length; j++)
                {
                    if (j == 0 || j == 1)
                        e.Graphics.DrawString(sColumnHeaders[j], HeaderFont, Brushes.Black, x[j], y);
                    else
                        e.Graphics.DrawString(sColumnHeaders[j], HeaderFont, Brushes.Black, x[j], y, right);
                }
                y += size.Height;
                e.Graphics.DrawLine(Pens.Black, x[0], y, x[x.Length - 1], y);
            }

            bool bResult = true;
            int i;
            // Starts at 1 on the first page. With one row the loop does not run, bResult stays
            // true and the index returns to 0.
            for (i = m_nPrintReportTableRowIndex; i < sColumnValues.Length; i++)
            {
                string[] subDataSetTable = sColumnValues[i];
                for (int j = 0; j < x.Length; j++)
                {
                    if (j == 0 || j == 1)
                        e.Graphics.DrawString(subDataSetTable[j], HeaderFont, Brushes.Black, x[j], y);
                    else
                    {
                        // Flags start at column 2, so cell j uses Colors[i][j - 2]. The length
                        // check leaves cells without a flag black.
                        if ((j-2) < Colors[i].Length && (Colors[i][j - 2] == CValuesHelpers.SignalOD))
                            SolidBrush = Brushes.Red; //alter Tabellabschnitt
                        else
                            SolidBrush = Brushes.Black;
                        e.Graphics.DrawString(subDataSetTable[j], HeaderFont, SolidBrush, x[j], y, right);
                    }
                }
                y += size.Height;
                if((i < sColumnValues.Length - 1) && y > (fHeight - e.PageSettings.Margins.Bottom))
                {
                    bResult = false;
                    break;
                }
            }

            HeaderFont.Dispose();
            right.Dispose();

            if (bResult)
            {
                m_nPrintReportTableRowIndex = 0; //beim naechsten DIN A4
                y = y + mmTo1_100inch(30);
                return false;
            }

            m_nPrintReportTableRowIndex = i + 1;
            return m_nPrintReportTableRowIndex < sColumnValues.Length;
        }

		/// <summary>
		/// Paginated per-sub-dataset table with the same structure as the HST layout: caption block
		/// on the first page, column header on every page, rows from the resume index, column 2
		/// centred, and flags from column 3 on. After the 3 base columns come either one
		/// expectation-value column or three moment columns, then GPS latitude, longitude and
		/// optional altitude.
		/// </summary>
		private bool PrintReportDatasetT1(CDataset Dataset, PrintPageEventArgs e, ref float y)
		{

            // Seitenlänge
            float fHeight;
            if (e.PageSettings.Landscape)
                fHeight = e.PageSettings.PrintableArea.Width;
            else
                fHeight = e.PageSettings.PrintableArea.Height;

            bool bWithGPS = CApplicationSettings.GPSDataSubDatasetsVisible && Dataset.DatasetHeader.HasGPS;
            bool bWithExpValue = Dataset.DatasetHeader.TempGraphResultsDisplay == teNBM.Logging_RMS_Values;

			CDatasetHeaderTIM DatasetHeader = (CDatasetHeaderTIM)(Dataset.DatasetHeader);

			SizeF size;
			Font HeaderFont = new Font("Arial", 9, FontStyle.Bold);
			StringFormat right = new StringFormat();
			right.Alignment = StringAlignment.Far;

			//Nr.Erlaubt ist auch ohne Momentanwerte;
			int nArrayLength = 3; //X__CENTRAL +2*(MIN, MAX)
            // Worked count: no expectation values and no GPS give 6 columns. The cumulative steps
            // 12, 42, 34, 31, 31 mm put the last right edge 150 mm past the left margin.
            nArrayLength += bWithExpValue ? 1 : 3; //MOMENT Min, Max und Centralwert || Exp.Value
			if(bWithGPS) 
			{
				nArrayLength += 2; //lat+lon
				if(DatasetHeader.HasValidGPSAltitude)
					nArrayLength += 1; //alt
			};

			//1.Nr klappt
			//2.Nr klappt
			//3.spalte ist rechtsbuendig

			int i=0;
			float[] x = new float[nArrayLength]; 
			x[i] = e.PageSettings.Margins.Left;
			i += 1;
			x[i] = x[i-1] + mmTo1_100inch(12);
			i += 1;
			x[i] = x[i-1] + mmTo1_100inch(42);
			i += 1;
            if (bWithExpValue)
            {
                x[i] = x[i - 1] + mmTo1_100inch(40);
                i += 1;
            }
            else
            {
                x[i] = x[i - 1] + mmTo1_100inch(34);
                i += 1;
                x[i] = x[i - 1] + mmTo1_100inch(31);
                i += 1;
                x[i] = x[i - 1] + mmTo1_100inch(31);
                i += 1;
            }
			if(bWithGPS)
			{
				x[i] = x[i-1] + mmTo1_100inch(25);
				i += 1;
				x[i] = x[i-1] + mmTo1_100inch(25);
				i += 1;
				if(DatasetHeader.HasValidGPSAltitude)
				{
					x[i] = x[i-1] + mmTo1_100inch(25);
				}
			}

            // Captions and cell values both receive bWithGPS, so their arrays match the columns
            // laid out above; the loops read up to index x.Length - 1.
            string[] sColumnHeaders = CValuesHelpers.GetColumnCaptionStringsT1(DatasetHeader, bWithGPS);

			Brush SolidBrush = null;
			byte[][] Colors = null;
			string[][] sColumnValues;

			//Tabelle in zwei Tabellenseiten: 

            if (m_nPrintReportTableRowIndex == 0)
            {
                if (DatasetHeader.TempZoomed)
                {
                    string sZoomed = CDictionary.GetDictionaryEntry("labelDSZoomed");
                    size = e.Graphics.MeasureString(sZoomed, HeaderFont);
                    e.Graphics.DrawString(sZoomed, HeaderFont, Brushes.Red, e.PageSettings.Margins.Left, y);
                    y = y + size.Height;
                }

                string sColumnHeader = CValuesHelpers.GetTableCaptionTIM(DatasetHeader, Dataset.SubDatasets.Count);
                size = e.Graphics.MeasureString(sColumnHeader, HeaderFont);

                e.Graphics.DrawString(sColumnHeader, HeaderFont, Brushes.Gray, e.PageSettings.Margins.Left, y);

                y = y + (size.Height + mmTo1_100inch(1.5f)); //nach Ueberschrift
            }

            size = e.Graphics.MeasureString(sColumnHeaders[0], HeaderFont);

            for (i = 0; i < x.Length; i++)
            {
                if (i == 0 || i == 1)
                    e.Graphics.DrawString(sColumnHeaders[i], HeaderFont, Brushes.Black, x[i], y);
                else if (i == 2)
                {
                    right.Alignment = StringAlignment.Center;
                    e.Graphics.DrawString(sColumnHeaders[i], HeaderFont, Brushes.Black, x[i], y, right);
                    right.Alignment = StringAlignment.Far;
                }
                else
                    e.Graphics.DrawString(sColumnHeaders[i], HeaderFont, Brushes.Black, x[i], y, right);
            }

            y += size.Height;
            e.Graphics.DrawLine(Pens.Black, x[0], y, x[x.Length - 1], y);

            // Rebuilt in full on each call. Rows before m_nPrintReportTableRowIndex were drawn on
            // earlier pages and are skipped by the loop's start value.
            sColumnValues = CValuesHelpers.GetColumnValueStringsT1(DatasetHeader, Dataset.SubDatasets, out Colors, bWithGPS);

            bool bResult = true;
            for (i = m_nPrintReportTableRowIndex; i < sColumnValues.Length; i++)
            {
                string[] subDataSetTable = sColumnValues[i];
                for (int j = 0; j < x.Length; j++)
                {
                    if (j == 0 || j == 1)
                        e.Graphics.DrawString(subDataSetTable[j], HeaderFont, Brushes.Black, x[j], y);
                    else if (j == 2)
                    {
                        right.Alignment = StringAlignment.Center;
                        e.Graphics.DrawString(subDataSetTable[j], HeaderFont, Brushes.Black, x[j], y, right);
                        right.Alignment = StringAlignment.Far;
                    }
                    else
                    {
                        // Same colour mapping as the HST table: flag j - 3, with a bounds check.
                        if (((j - 3) < Colors[i].Length) && (Colors[i][j - 3] == CValuesHelpers.SignalOD))
                            SolidBrush = Brushes.Red; //alter Tabellabschnitt
                        else
                            SolidBrush = Brushes.Black;
                        e.Graphics.DrawString(subDataSetTable[j], HeaderFont, SolidBrush, x[j], y, right);
                    }
                }
                y += size.Height;
                if ((i < sColumnValues.Length - 1) && y > (fHeight - e.PageSettings.Margins.Bottom))
                {
                    bResult = false;
                    break;
                }
            }

			HeaderFont.Dispose();
			right.Dispose();

            if (bResult)
            {
                m_nPrintReportTableRowIndex = 0; //beim naechsten DIN A4
                y = y + mmTo1_100inch(30);
                return false;
            }
            // The row after the break is where the next page starts. True follows, because a break
            // never happens on the last row.
            m_nPrintReportTableRowIndex = i + 1;


            return m_nPrintReportTableRowIndex < sColumnValues.Length;
		}

		/// <summary>
		/// Paginated table for CON headers. In store-range mode a narrow source column sits at
		/// index 3, centred and never coloured, with its own grey sub-caption on the caption line.
		/// GPS columns follow when enabled. Colour flags are indexed from column 2, and paging
		/// works as in the HST table.
		/// </summary>
		private bool PrintReportDatasetC1(CDataset Dataset, PrintPageEventArgs e, ref float y)
		{
            bool bWithGPS = CApplicationSettings.GPSDataSubDatasetsVisible && Dataset.DatasetHeader.HasGPS;

            // Seitenlänge
            float fHeight;
            if (e.PageSettings.Landscape)
                fHeight = e.PageSettings.PrintableArea.Width;
            else
                fHeight = e.PageSettings.PrintableArea.Height;

            bool bStoreRange;
            CDatasetHeaderCON DatasetHeader = (CDatasetHeaderCON)(Dataset.DatasetHeader);
            // bStoreRange decides both the extra column and the sub-caption. It is passed to both
            // helpers so that their arrays include the source column.
            bStoreRange = (DatasetHeader.StoreRange == teNBM.CConstStoreMode_Range); //kann bspw. bei Citizen weg sein

			SizeF size;
			Font HeaderFont = new Font("Arial", 9, FontStyle.Bold);
			StringFormat right = new StringFormat();
			right.Alignment = StringAlignment.Far;

			//1.spalte einrückung
			//2.spalte Tabelle bleibt klein, da nichts drin steht
			//3.spalte ist rechtsbuendig

			int i = 0;
			int nArrayLength = 3; 
			// Worked count: store range plus GPS with altitude gives 3 + 1 + 3 = 7 columns, with
			// steps 12, 66, 10, 34, 25, 25 mm. The first GPS step is 34 mm whether or not the
			// source column precedes it.
			if(bStoreRange)
				nArrayLength++; //nSource in 1.Tabelle
			if(bWithGPS) 
			{
				nArrayLength += 2; //lat + lon
				if(DatasetHeader.HasValidGPSAltitude)
					nArrayLength += 1; //alt
			};
			float[] x = new float[nArrayLength]; 
			x[i] = e.PageSettings.Margins.Left;
			i += 1;
			x[i] = x[i-1] + mmTo1_100inch(12);
			i += 1;
			x[i] = x[i-1] + mmTo1_100inch(66);
			i += 1;
			if(bStoreRange)
			{
				x[i] = x[i-1] + mmTo1_100inch(10); //kleine XSource (1..16)
				i += 1;
			}
			if(bWithGPS) 
			{
				x[i] = x[i-1] + mmTo1_100inch(34);
				i += 1;
				x[i] = x[i-1] + mmTo1_100inch(25);
				i += 1;
				if(DatasetHeader.HasValidGPSAltitude)
				{
					x[i] = x[i-1] + mmTo1_100inch(25);
				}
			};

            string[] sColumnHeaders = CValuesHelpers.GetColumnCaptionStringsC1(DatasetHeader, bStoreRange, bWithGPS);

            // Measured from the first column caption before the caption block, so the zoom note
            // below advances y by this height rather than by its own.
            size = e.Graphics.MeasureString(sColumnHeaders[0], HeaderFont);
            Brush SolidBrush = null;
            byte[][] Colors = null;
            string[][] sColumnValues;

            //Tabelle in zwei Tabellenseiten: 
            if (m_nPrintReportTableRowIndex == 0)
            {
                if (DatasetHeader.TempZoomed)
                {
                    e.Graphics.DrawString(CDictionary.GetDictionaryEntry("labelDSZoomed"), HeaderFont, Brushes.Red, e.PageSettings.Margins.Left, y);
                    y = y + size.Height;
                }

                string sColumnHeader = CValuesHelpers.GetTableCaptionC1(DatasetHeader);
                SizeF size_tableCaption = e.Graphics.MeasureString(sColumnHeader, HeaderFont);
                e.Graphics.DrawString(sColumnHeader, HeaderFont, Brushes.Gray, e.PageSettings.Margins.Left, y);
                //gibts evtl. keine Source (dann ists min==max)
                if (bStoreRange)
                {
                    // The source sub-caption starts at x[3], the source column's anchor, on the
                    // same line as the main caption.
                    e.Graphics.DrawString(CValuesHelpers.GetTableCaptionC1a(), HeaderFont, Brushes.Gray, x[3], y);
                }

                // The caption line's height comes from the main caption's own measurement, while
                // size keeps the column-caption height for the rows.
                y += size_tableCaption.Height + mmTo1_100inch(1.5f); //nach Ueberschrift
            }


            for (i = 0; i < x.Length; i++)
            {
                if (i == 0 || i == 1)
                    e.Graphics.DrawString(sColumnHeaders[i], HeaderFont, Brushes.Black, x[i], y);
                else if (bStoreRange && i == 3)
                {
                    // Only the source column is centred. Without store range, column 3 is the
                    // first GPS column and stays right-aligned.
                    right.Alignment = StringAlignment.Center;
                    e.Graphics.DrawString(sColumnHeaders[i], HeaderFont, Brushes.Black, x[i], y, right);
                    right.Alignment = StringAlignment.Far;
                }
                else
                    e.Graphics.DrawString(sColumnHeaders[i], HeaderFont, Brushes.Black, x[i], y, right);
            }


            y += size.Height;
            e.Graphics.DrawLine(Pens.Black, x[0], y, x[x.Length - 1], y);

            sColumnValues = CValuesHelpers.GetColumnValueStringsC1(DatasetHeader, Dataset.SubDatasets, bStoreRange, out Colors, bWithGPS);

            bool bResult = true;
            for (i = m_nPrintReportTableRowIndex; i < sColumnValues.Length; i++)
            {
                string[] subDataSetTable = sColumnValues[i];
                for (int j = 0; j < x.Length; j++)
                {
                    if (j == 0 || j == 1)
                        e.Graphics.DrawString(subDataSetTable[j], HeaderFont, Brushes.Black, x[j], y);
                    else if (bStoreRange && j == 3)
                    {
                        right.Alignment = StringAlignment.Center;
                        e.Graphics.DrawString(subDataSetTable[j], HeaderFont, Brushes.Black, x[j], y, right);
                        right.Alignment = StringAlignment.Far;
                    }
                    else
                    {
                        // Flags are indexed from column 2, so Colors[i][0] colours the value
                        // column. In store-range mode the centred source column at index 3 never
                        // reads its flag Colors[i][1], and later columns keep their j - 2
                        // positions.
                        if ((j - 2) < Colors[i].Length && (Colors[i][j - 2] == CValuesHelpers.SignalOD))
                            SolidBrush = Brushes.Red; //alter Tabellabschnitt
                        else
                            SolidBrush = Brushes.Black;
                        e.Graphics.DrawString(subDataSetTable[j], HeaderFont, SolidBrush, x[j], y, right);
                    }
                }
                y += size.Height;
                // Same break rule as the other paginated layouts: tested after each row, and never
                // after the last row.
                if ((i < sColumnValues.Length - 1) && y > (fHeight - e.PageSettings.Margins.Bottom))
                {
                    bResult = false;
                    break;
                }
            }

            HeaderFont.Dispose();
            right.Dispose();

            if (bResult)
            {
                m_nPrintReportTableRowIndex = 0; //beim naechsten DIN A4
                y = y + mmTo1_100inch(30);
                return false;
            }
            m_nPrintReportTableRowIndex = i + 1;


            return m_nPrintReportTableRowIndex < sColumnValues.Length;
		}

		/// <summary>
		/// Seven-column table drawn in one call, always returning false. A left-aligned label
		/// column is followed by six right-aligned value columns whose right edges lie 39, 66, 93,
		/// 120, 147 and 174 mm past the left margin. Flags map to Colors[i][j - 1] with a bounds
		/// check, so short flag rows leave the remaining cells black.
		/// </summary>
		private bool PrintReportDatasetLF3(CDataset Dataset, PrintPageEventArgs e, ref float y)
		{

			CDatasetHeaderLF3 DatasetHeader = (CDatasetHeaderLF3)(Dataset.DatasetHeader);

			SizeF size;
			Font HeaderFont = new Font("Arial", 9, FontStyle.Bold);
			StringFormat right = new StringFormat();
			right.Alignment = StringAlignment.Far;

			//5mm Klappen, da: linker Rand mind. = Schriftheight, rechter Rand mind. Abstand zu ZweiterSpalte=0,25"
			float[] x = new float[] {e.PageSettings.Margins.Left,
										e.PageSettings.Margins.Left + mmTo1_100inch(39),
										e.PageSettings.Margins.Left + mmTo1_100inch(39+27),
										e.PageSettings.Margins.Left + mmTo1_100inch(39+27+27),
										e.PageSettings.Margins.Left + mmTo1_100inch(39+27+27+27),
										e.PageSettings.Margins.Left + mmTo1_100inch(39+27+27+27+27),
										e.PageSettings.Margins.Left + mmTo1_100inch(39+27+27+27+27+27)}; 

			string[] sColumnHeaders;
			sColumnHeaders = CValuesHelpers.GetColumnCaptionStringsLF3(DatasetHeader);

			int i;

			size = e.Graphics.MeasureString(sColumnHeaders[0], HeaderFont);
			//Column Header in Normalschrift
			for(i=0; i<x.Length; i++)
			{
				if(i==0)
					e.Graphics.DrawString(sColumnHeaders[i], HeaderFont, Brushes.Black, x[i], y);
				else
					e.Graphics.DrawString(sColumnHeaders[i], HeaderFont, Brushes.Black, x[i], y, right);
			}

			y = y + size.Height;

			e.Graphics.DrawLine(Pens.Black, x[0], y, x[x.Length-1], y);

			Brush SolidBrush = null;
			byte[][] Colors = null;
			string[][] sColumnValues;
			sColumnValues = CValuesHelpers.GetColumnValueStringsLF3(DatasetHeader, out Colors);
			for (i=0; i<sColumnValues.Length; i++)
			{
				for(int j=0; j<x.Length; j++)
				{
					if(j == 0)
						e.Graphics.DrawString(sColumnValues[i][j], HeaderFont, Brushes.Black, x[j], y);
					else
					{
						if((j-1) < Colors[i].Length && Colors[i][j-1] == CValuesHelpers.SignalOD) 
							SolidBrush = Brushes.Red; //alter Tabellabschnitt
						else
							SolidBrush = Brushes.Black; 
						e.Graphics.DrawString(sColumnValues[i][j], HeaderFont, SolidBrush, x[j], y, right);
					}
				}
				y = y + size.Height;
			}

			HeaderFont.Dispose();
			right.Dispose();
			
			// No pagination: the whole table is on this page, and the gap is added for whatever
			// follows.
			y += mmTo1_100inch(30); 
			return false;

		}

		/// <summary>
		/// Same geometry, colour mapping and single-call behaviour as the LF3 table, with captions
		/// and values taken from the LFM helpers for an LFM header.
		/// </summary>
		private bool PrintReportDatasetLFM(CDataset Dataset, PrintPageEventArgs e, ref float y)
		{

			CDatasetHeaderLFM DatasetHeader = (CDatasetHeaderLFM)(Dataset.DatasetHeader);

			SizeF size;
			Font HeaderFont = new Font("Arial", 9, FontStyle.Bold);
			StringFormat right = new StringFormat();
			right.Alignment = StringAlignment.Far;

			//5mm Klappen, da: linker Rand mind. = Schriftheight, rechter Rand mind. Abstand zu ZweiterSpalte=0,25"
			float[] x = new float[] {e.PageSettings.Margins.Left,
										e.PageSettings.Margins.Left + mmTo1_100inch(39),
										e.PageSettings.Margins.Left + mmTo1_100inch(39+27),
										e.PageSettings.Margins.Left + mmTo1_100inch(39+27+27),
										e.PageSettings.Margins.Left + mmTo1_100inch(39+27+27+27),
										e.PageSettings.Margins.Left + mmTo1_100inch(39+27+27+27+27),
										e.PageSettings.Margins.Left + mmTo1_100inch(39+27+27+27+27+27)}; 

			string[] sColumnHeaders;
			sColumnHeaders = CValuesHelpers.GetColumnCaptionStringsLFM(DatasetHeader);

			int i;

			size = e.Graphics.MeasureString(sColumnHeaders[0], HeaderFont);
			//Column Header in Normalschrift
			for(i=0; i<x.Length; i++)
			{
				if(i==0)
					e.Graphics.DrawString(sColumnHeaders[i], HeaderFont, Brushes.Black, x[i], y);
				else
					e.Graphics.DrawString(sColumnHeaders[i], HeaderFont, Brushes.Black, x[i], y, right);
			}

			y = y + size.Height;

			e.Graphics.DrawLine(Pens.Black, x[0], y, x[x.Length-1], y);

			Brush SolidBrush = null;
			byte[][] Colors = null;
			string[][] sColumnValues;
			sColumnValues = CValuesHelpers.GetColumnValueStringsLFM(DatasetHeader, out Colors);
			for (i=0; i<sColumnValues.Length; i++)
			{
				for(int j=0; j<x.Length; j++)
				{
					if(j == 0)
						e.Graphics.DrawString(sColumnValues[i][j], HeaderFont, Brushes.Black, x[j], y);
					else
					{
						if(((j-1) < Colors[i].Length) && (Colors[i][j-1] == CValuesHelpers.SignalOD)) 
							SolidBrush = Brushes.Red; //alter Tabellabschnitt
						else
							SolidBrush = Brushes.Black; 
						e.Graphics.DrawString(sColumnValues[i][j], HeaderFont, SolidBrush, x[j], y, right);
					}
				}
				y = y + size.Height;
			}

			HeaderFont.Dispose();
			right.Dispose();
			
			y += mmTo1_100inch(30); 
			return false;

		}

		/// <summary>
		/// Paginated table with two left-aligned columns and a right-aligned column whose edge lies
		/// 56 mm (12 + 44) past the left margin. The caption block appears on the first page, the
		/// column header on every page, and rows resume from the stored index as in the other
		/// paginated layouts.
		/// </summary>
		private bool PrintReportDatasetLFS(CDataset Dataset, PrintPageEventArgs e, ref float y)
		{

            // Seitenlänge
            float fHeight;
            if (e.PageSettings.Landscape)
                fHeight = e.PageSettings.PrintableArea.Width;
            else
                fHeight = e.PageSettings.PrintableArea.Height;

            //isGPS, so lang; sonst kurz

            bool bWithGPS = false;

			CDatasetHeaderLFS DatasetHeader = (CDatasetHeaderLFS)(Dataset.DatasetHeader);

			SizeF size;
			Font HeaderFont = new Font("Arial", 9, FontStyle.Bold);
			StringFormat right = new StringFormat();
			right.Alignment = StringAlignment.Far;

			//Nr.Erlaubt ist auch ohne Momentanwerte;
			int nArrayLength = 3;

			if(bWithGPS) 
			{
				nArrayLength += 2; //lat+lon
				if(DatasetHeader.HasValidGPSAltitude)
					nArrayLength += 1; //alt
			};

			//1.Nr klappt
			//2.Nr klappt
			//3.spalte ist rechtsbuendig

			int i=0;
			float[] x = new float[nArrayLength]; 
			x[i] = e.PageSettings.Margins.Left;
			i += 1;
			x[i] = x[i-1] + mmTo1_100inch(12);
			i += 1;
			x[i] = x[i-1] + mmTo1_100inch(44);
			i += 1;
			if(bWithGPS)
			{
				x[i] = x[i-1] + mmTo1_100inch(25);
				i += 1;
				x[i] = x[i-1] + mmTo1_100inch(25);
				i += 1;
				if(DatasetHeader.HasValidGPSAltitude)
				{
					x[i] = x[i-1] + mmTo1_100inch(25);
				}
			}

			string[] sColumnHeaders = CValuesHelpers.GetColumnCaptionStringsLFS(DatasetHeader, bWithGPS);

			Brush SolidBrush = null;
			byte[][] Colors = null;
			string[][] sColumnValues;

			//Tabelle in zwei Tabellenseiten: 

            if (m_nPrintReportTableRowIndex == 0)
            {

                if (DatasetHeader.TempZoomed)
                {
                    string sZoomed = CDictionary.GetDictionaryEntry("labelDSZoomed");
                    size = e.Graphics.MeasureString(sZoomed, HeaderFont);
                    e.Graphics.DrawString(sZoomed, HeaderFont, Brushes.Red, e.PageSettings.Margins.Left, y);
                    y = y + size.Height;
                }

                // The caption helper receives the sub-dataset count. The zoom note appears only
                // for zoomed headers, and both appear only on the table's first page.
                string sColumnHeader = CValuesHelpers.GetTableCaptionLFS(DatasetHeader, Dataset.SubDatasets.Count);
                size = e.Graphics.MeasureString(sColumnHeader, HeaderFont);
                e.Graphics.DrawString(sColumnHeader, HeaderFont, Brushes.Gray, e.PageSettings.Margins.Left, y);
                y = y + (size.Height + mmTo1_100inch(1.5f)); //nach Ueberschrift
            }


			// Re-measured after the caption block, so the row step is the column-caption height.
			size = e.Graphics.MeasureString(sColumnHeaders[0], HeaderFont);

			for(i=0; i<x.Length; i++)
			{
				if(i == 0 || i == 1)
					e.Graphics.DrawString(sColumnHeaders[i], HeaderFont, Brushes.Black, x[i], y);
				else if(i == 2)
					e.Graphics.DrawString(sColumnHeaders[i], HeaderFont, Brushes.Black, x[i], y, right);
				else
					e.Graphics.DrawString(sColumnHeaders[i], HeaderFont, Brushes.Black, x[i], y, right);
			}

			y = y + size.Height;
			e.Graphics.DrawLine(Pens.Black, x[0], y, x[x.Length-1], y);

			sColumnValues = CValuesHelpers.GetColumnValueStringsLFS(DatasetHeader, Dataset.SubDatasets, out Colors, bWithGPS);

            bool bResult = true;
			// Rows resume at the stored index. Column 2 is right-aligned in black, and rows are
			// checked against the bottom limit after each one is drawn.
			for(i=m_nPrintReportTableRowIndex; i<sColumnValues.Length; i++)
			{
				for(int j=0; j<x.Length; j++)
				{
					if(j == 0 || j == 1)
						e.Graphics.DrawString(sColumnValues[i][j], HeaderFont, Brushes.Black, x[j], y);
					else if(j == 2)
						e.Graphics.DrawString(sColumnValues[i][j], HeaderFont, Brushes.Black, x[j], y, right);
					else
					{
						if((j-3) < Colors[i].Length && (Colors[i][j-3] == CValuesHelpers.SignalOD)) 
							SolidBrush = Brushes.Red; //alter Tabellabschnitt
						else
							SolidBrush = Brushes.Black; 
						e.Graphics.DrawString(sColumnValues[i][j], HeaderFont, SolidBrush, x[j], y, right);
					}
				}
				y = y + size.Height;

                if ((i < sColumnValues.Length - 1) && y > (fHeight - e.PageSettings.Margins.Bottom))
                {
                    bResult = false;
                    break;
                }
			}

			HeaderFont.Dispose();
			right.Dispose();
			
            if (bResult)
            {
                m_nPrintReportTableRowIndex = 0; //beim naechsten DIN A4
                y = y + mmTo1_100inch(30);
                return false;
            }
            // A break never happens on the last row, so the next call always has rows left to
            // print.
            m_nPrintReportTableRowIndex = i + 1;


            return m_nPrintReportTableRowIndex < sColumnValues.Length;
		}


		/// <summary>
		/// Same three-column geometry and paging as the LFS table, built from the LFST helpers for
		/// an LFST header.
		/// </summary>
		private bool PrintReportDatasetLFST(CDataset Dataset, PrintPageEventArgs e, ref float y)
		{
			// Seitenlänge
            float fHeight;
			if(e.PageSettings.Landscape)
				fHeight = e.PageSettings.PrintableArea.Width;
            else
				fHeight = e.PageSettings.PrintableArea.Height;

			//isGPS, so lang; sonst kurz

			bool bWithGPS = false;

			CDatasetHeaderLFST DatasetHeader = (CDatasetHeaderLFST)(Dataset.DatasetHeader);

			SizeF size;
			Font HeaderFont = new Font("Arial", 9, FontStyle.Bold);
			StringFormat right = new StringFormat();
			right.Alignment = StringAlignment.Far;

			//Nr.Erlaubt ist auch ohne Momentanwerte;
			int nArrayLength = 3; //nur Momentanwert
		
			if(bWithGPS) 
			{
				nArrayLength += 2; //lat+lon
				if(DatasetHeader.HasValidGPSAltitude)
					nArrayLength += 1; //alt
			};

			//1.Nr klappt
			//2.Nr klappt
			//3.spalte ist rechtsbuendig

			int i=0;
			float[] x = new float[nArrayLength]; 
			x[i] = e.PageSettings.Margins.Left;
			i += 1;
			x[i] = x[i-1] + mmTo1_100inch(12);
			i += 1;
			x[i] = x[i-1] + mmTo1_100inch(44);
			i += 1;
			if(bWithGPS)
			{
				x[i] = x[i-1] + mmTo1_100inch(25);
				i += 1;
				x[i] = x[i-1] + mmTo1_100inch(25);
				i += 1;
				if(DatasetHeader.HasValidGPSAltitude)
				{
					x[i] = x[i-1] + mmTo1_100inch(25);
				}
			}

			string[] sColumnHeaders = CValuesHelpers.GetColumnCaptionStringsLFST(DatasetHeader, bWithGPS);

			Brush SolidBrush = null;
			byte[][] Colors = null;
			string[][] sColumnValues;

			//Tabelle in zwei Tabellenseiten: 

            if (m_nPrintReportTableRowIndex == 0)
            {

                if (DatasetHeader.TempZoomed)
                {
                    string sZoomed = CDictionary.GetDictionaryEntry("labelDSZoomed");
                    size = e.Graphics.MeasureString(sZoomed, HeaderFont);
                    e.Graphics.DrawString(sZoomed, HeaderFont, Brushes.Red, e.PageSettings.Margins.Left, y);
                    y = y + size.Height;
                }

                // Caption built from the header and the sub-dataset count, drawn only while the
                // resume index is 0.
                string sColumnHeader = CValuesHelpers.GetTableCaptionLFST(DatasetHeader, Dataset.SubDatasets.Count);
                size = e.Graphics.MeasureString(sColumnHeader, HeaderFont);
                e.Graphics.DrawString(sColumnHeader, HeaderFont, Brushes.Gray, e.PageSettings.Margins.Left, y);
                y = y + (size.Height + mmTo1_100inch(1.5f)); //nach Ueberschrift
            }

			size = e.Graphics.MeasureString(sColumnHeaders[0], HeaderFont);

			for(i=0; i<x.Length; i++)
			{
				if(i == 0 || i == 1)
					e.Graphics.DrawString(sColumnHeaders[i], HeaderFont, Brushes.Black, x[i], y);
				else if(i == 2)
				{
					e.Graphics.DrawString(sColumnHeaders[i], HeaderFont, Brushes.Black, x[i], y, right);
				}
				else
				{
					e.Graphics.DrawString(sColumnHeaders[i], HeaderFont, Brushes.Black, x[i], y, right);
				}
			}

			y = y + size.Height;
			e.Graphics.DrawLine(Pens.Black, x[0], y, x[x.Length-1], y);

			sColumnValues = CValuesHelpers.GetColumnValueStringsLFST(DatasetHeader, Dataset.SubDatasets, out Colors, bWithGPS);

            bool bResult = true;
			// Continues from the stored row. Columns 0 and 1 are left-aligned and column 2 is
			// right-aligned at its anchor.
			for(i=m_nPrintReportTableRowIndex; i<sColumnValues.Length; i++)
			{
				for(int j=0; j<x.Length; j++)
				{
					if(j == 0 || j == 1)
						e.Graphics.DrawString(sColumnValues[i][j], HeaderFont, Brushes.Black, x[j], y);
					else if(j == 2)
						e.Graphics.DrawString(sColumnValues[i][j], HeaderFont, Brushes.Black, x[j], y, right);
					else
					{
						SolidBrush = Brushes.Red; //Momentanwertspalte ist immer Rot
						e.Graphics.DrawString(sColumnValues[i][j], HeaderFont, SolidBrush, x[j], y, right);
					}
				}
				y = y + size.Height;

                if ((i < sColumnValues.Length - 1) && y > (fHeight - e.PageSettings.Margins.Bottom))
                {
                    bResult = false;
                    break;
                }

			}

			HeaderFont.Dispose();
			right.Dispose();

            if (bResult)
            {
                m_nPrintReportTableRowIndex = 0; //beim naechsten DIN A4
                y = y + mmTo1_100inch(30);
                return false;
            }
            m_nPrintReportTableRowIndex = i + 1;


            return m_nPrintReportTableRowIndex < sColumnValues.Length;
		}

		/// <summary>
		/// Paginated four-column table: two left-aligned columns, then two right-aligned ones
		/// ending 74 and 108 mm past the left margin (steps 12, 62, 34), plus GPS columns when
		/// enabled. Column 2 is always black; flags start at column 3 and use Colors[i][j - 3].
		/// Paging follows the HST pattern.
		/// </summary>
		private bool PrintReportDatasetLFT(CDataset Dataset, PrintPageEventArgs e, ref float y)
		{

            // Seitenlänge
            float fHeight;
            if (e.PageSettings.Landscape)
                fHeight = e.PageSettings.PrintableArea.Width;
            else
                fHeight = e.PageSettings.PrintableArea.Height;

            bool bWithGPS = CApplicationSettings.GPSDataSubDatasetsVisible && Dataset.DatasetHeader.HasGPS;
 
            CDatasetHeaderLFT DatasetHeader = (CDatasetHeaderLFT)(Dataset.DatasetHeader);

			SizeF size;
			Font HeaderFont = new Font("Arial", 9, FontStyle.Bold);
			StringFormat right = new StringFormat();
			right.Alignment = StringAlignment.Far;

			// Worked count: with GPS and a valid altitude the table has 4 + 2 + 1 = 7 columns,
			// each GPS step being 25 mm, for a last edge 183 mm past the left margin.
			int nArrayLength = 4; //Moment+Max+Minwert+DatetimeCentral
			if(bWithGPS) 
			{
				nArrayLength += 2; //lat+lon
				if(DatasetHeader.HasValidGPSAltitude)
					nArrayLength += 1; //alt
			};

			//1.Nr klappt
			//2.Nr klappt
			//3.spalte ist rechtsbuendig

			int i=0;
			float[] x = new float[nArrayLength]; 
			x[i] = e.PageSettings.Margins.Left;
			i += 1;
			x[i] = x[i-1] + mmTo1_100inch(12);
			i += 1;
			x[i] = x[i-1] + mmTo1_100inch(62); 
			i += 1;
			x[i] = x[i-1] + mmTo1_100inch(34); //Minwert
			i += 1;
			if(bWithGPS)
			{
				x[i] = x[i-1] + mmTo1_100inch(25);
				i += 1;
				x[i] = x[i-1] + mmTo1_100inch(25);
				i += 1;
				if(DatasetHeader.HasValidGPSAltitude)
				{
					x[i] = x[i-1] + mmTo1_100inch(25);
				}
			}

            string[] sColumnHeaders = CValuesHelpers.GetColumnCaptionStringsLFT(DatasetHeader, bWithGPS);

			Brush SolidBrush = null;
			byte[][] Colors = null;
			string[][] sColumnValues;

			//Tabelle in zwei Tabellenseiten: 
            if (m_nPrintReportTableRowIndex == 0)
            {

                if (DatasetHeader.TempZoomed)
                {
                    string sZoomed = CDictionary.GetDictionaryEntry("labelDSZoomed");
                    size = e.Graphics.MeasureString(sZoomed, HeaderFont);
                    // The zoom note in this layout is drawn in black.
                    e.Graphics.DrawString(sZoomed, HeaderFont, Brushes.Black, e.PageSettings.Margins.Left, y);
                    y = y + size.Height;
                }

                string sColumnHeader = CValuesHelpers.GetTableCaptionLFT(DatasetHeader, Dataset.SubDatasets.Count);
                size = e.Graphics.MeasureString(sColumnHeader, HeaderFont);
                e.Graphics.DrawString(sColumnHeader, HeaderFont, Brushes.Gray, e.PageSettings.Margins.Left, y);

                y = y + (size.Height + mmTo1_100inch(1.5f)); //nach Ueberschrift
            }

			size = e.Graphics.MeasureString(sColumnHeaders[0], HeaderFont);

			for(i=0; i<x.Length; i++)
			{
				if(i == 0 || i == 1)
					e.Graphics.DrawString(sColumnHeaders[i], HeaderFont, Brushes.Black, x[i], y);
				else if(i == 2)
				{
					e.Graphics.DrawString(sColumnHeaders[i], HeaderFont, Brushes.Black, x[i], y, right);
				}
				else
				{
					e.Graphics.DrawString(sColumnHeaders[i], HeaderFont, Brushes.Black, x[i], y, right);
				}
			}

			y = y + size.Height;
			e.Graphics.DrawLine(Pens.Black, x[0], y, x[x.Length-1], y);

			sColumnValues = CValuesHelpers.GetColumnValueStringsLFT(DatasetHeader, Dataset.SubDatasets, out Colors, bWithGPS);

            bool bResult = true;
			for(i=m_nPrintReportTableRowIndex; i<sColumnValues.Length; i++)
			{
				for(int j=0; j<x.Length; j++)
				{
					if(j == 0 || j == 1)
						e.Graphics.DrawString(sColumnValues[i][j], HeaderFont, Brushes.Black, x[j], y);
					else if(j == 2)
					{
						e.Graphics.DrawString(sColumnValues[i][j], HeaderFont, Brushes.Black, x[j], y, right);
					}
					else
					{
						// When GPS columns are shown, they read flags 1 to 3 where the row has
						// that many; otherwise they are drawn black.
						if((j-3) < Colors[i].Length && (Colors[i][j-3] == CValuesHelpers.SignalOD)) 
							SolidBrush = Brushes.Red; //alter Tabellabschnitt
						else
							SolidBrush = Brushes.Black; 
 						e.Graphics.DrawString(sColumnValues[i][j], HeaderFont, SolidBrush, x[j], y, right);
					}
				}
				y = y + size.Height;
                if ((i < sColumnValues.Length - 1) && y > (fHeight - e.PageSettings.Margins.Bottom))
                {
                    bResult = false;
                    break;
                }
			}

			HeaderFont.Dispose();
			right.Dispose();
			
            if (bResult)
            {
                m_nPrintReportTableRowIndex = 0; //beim naechsten DIN A4
                y = y + mmTo1_100inch(30);
                return false;
            }
            m_nPrintReportTableRowIndex = i + 1;


            return m_nPrintReportTableRowIndex < sColumnValues.Length;
		}

		/// <summary>
		/// Paginated four-column table without colouring: two left-aligned columns and two
		/// right-aligned ones whose edges lie 86 and 116 mm past the left margin. It pages like the
		/// other paginated layouts and draws the caption block only while the resume index is 0.
		/// </summary>
		private bool PrintReportDatasetWPH(CDataset Dataset, PrintPageEventArgs e, ref float y)
		{

            // Seitenlänge
            float fHeight;
            if (e.PageSettings.Landscape)
                fHeight = e.PageSettings.PrintableArea.Width;
            else
                fHeight = e.PageSettings.PrintableArea.Height;

            //isGPS, so lang; sonst kurz

            bool bWithGPS = false;

			CDatasetHeaderWPH DatasetHeader = (CDatasetHeaderWPH)(Dataset.DatasetHeader);

			SizeF size;
			Font HeaderFont = new Font("Arial", 9, FontStyle.Bold);
			StringFormat right = new StringFormat();
			right.Alignment = StringAlignment.Far;

			//Nr.Erlaubt ist auch ohne Momentanwerte;
			int nArrayLength = 4; //Nr,Offset,x,y
		
			// nArrayLength sizes the array and is then reused as the write position, counting back
			// up to 4.
			float[] x = new float[nArrayLength]; 
			nArrayLength = 0;
			x[nArrayLength] = e.PageSettings.Margins.Left;
			nArrayLength += 1;
			x[nArrayLength] = x[nArrayLength-1] + mmTo1_100inch(12);
			nArrayLength += 1;
			x[nArrayLength] = x[nArrayLength-1] + mmTo1_100inch(74);
			nArrayLength += 1;
			x[nArrayLength] = x[nArrayLength-1] + mmTo1_100inch(30);
			nArrayLength += 1;

            string[] sColumnHeaders = CValuesHelpers.GetColumnCaptionStringsWPH(DatasetHeader, bWithGPS);

			byte[][] Colors = null;
			string[][] sColumnValues;

			//Tabelle in zwei Tabellenseiten: 

            if (m_nPrintReportTableRowIndex == 0)
            {

                if (DatasetHeader.TempZoomed)
                {
                    string sZoomed = CDictionary.GetDictionaryEntry("labelDSZoomed");
                    size = e.Graphics.MeasureString(sZoomed, HeaderFont);
                    e.Graphics.DrawString(sZoomed, HeaderFont, Brushes.Red, e.PageSettings.Margins.Left, y);
                    y = y + size.Height;
                }

                string sColumnHeader = CValuesHelpers.GetTableCaptionWPH(DatasetHeader, Dataset.SubDatasets.Count);
                size = e.Graphics.MeasureString(sColumnHeader, HeaderFont);
                e.Graphics.DrawString(sColumnHeader, HeaderFont, Brushes.Gray, e.PageSettings.Margins.Left, y);
                y = y + (size.Height + mmTo1_100inch(1.5f)); //nach Ueberschrift
            }

            // Measured after the caption block, so header and rows step by the column-caption
            // height.
            size = e.Graphics.MeasureString(sColumnHeaders[0], HeaderFont);

			int i;
			for(i=0; i<x.Length; i++)
			{
				if(i == 0 || i == 1)
					e.Graphics.DrawString(sColumnHeaders[i], HeaderFont, Brushes.Black, x[i], y);
				else
				{
					right.Alignment = StringAlignment.Far;
					e.Graphics.DrawString(sColumnHeaders[i], HeaderFont, Brushes.Black, x[i], y, right);
				}
			}

			right.Alignment = StringAlignment.Far;

			y = y + size.Height;
			// The rule extends 50 units beyond the last right edge.
			e.Graphics.DrawLine(Pens.Black, x[0], y, x[x.Length-1] + 50, y);

			sColumnValues = CValuesHelpers.GetColumnValueStringsWPH(DatasetHeader, Dataset.SubDatasets, out Colors, bWithGPS);

            bool bResult = true;
			for(i=m_nPrintReportTableRowIndex; i<sColumnValues.Length; i++)
			{
				for(int j=0; j<x.Length; j++)
				{
					if(j == 0 || j == 1)
						e.Graphics.DrawString(sColumnValues[i][j], HeaderFont, Brushes.Black, x[j], y);
					else
					{
						right.Alignment = StringAlignment.Far;
						e.Graphics.DrawString(sColumnValues[i][j], HeaderFont, Brushes.Black, x[j], y, right);
					}
				}
				y = y + size.Height;

                // The break is tested after each drawn row and never after the last, so the stored
                // index always points at a row still to print.
                if ((i < sColumnValues.Length - 1) && y > (fHeight - e.PageSettings.Margins.Bottom))
                {
                    bResult = false;
                    break;
                }
			}

			HeaderFont.Dispose();
			right.Dispose();
			
            if (bResult)
            {
                m_nPrintReportTableRowIndex = 0; //beim naechsten DIN A4
                y = y + mmTo1_100inch(30);
                return false;
            }
            m_nPrintReportTableRowIndex = i + 1;


            return m_nPrintReportTableRowIndex < sColumnValues.Length;
		}

		/// <summary>
		/// Four-column table drawn in one call, always returning false. It has a wrapping label
		/// column, a left-aligned column starting 50 mm in, and two right-aligned columns ending
		/// 126 and 156 mm past the left margin. The grey caption is drawn on every call, since this
		/// layout does not read the resume index.
		/// </summary>
		private bool PrintReportDatasetWPV(CDataset Dataset, PrintPageEventArgs e, ref float y)
		{

			CDatasetHeaderWPV DatasetHeader = (CDatasetHeaderWPV)(Dataset.DatasetHeader);

			SizeF size;
			Font HeaderFont = new Font("Arial", 9, FontStyle.Bold);
			StringFormat right = new StringFormat();
			right.Alignment = StringAlignment.Far;

			//5mm Klappen, da: linker Rand mind. = Schriftheight, rechter Rand mind. Abstand zu ZweiterSpalte=0,25"
			float[] x = new float[] {e.PageSettings.Margins.Left,
										e.PageSettings.Margins.Left + mmTo1_100inch(50),
										e.PageSettings.Margins.Left + mmTo1_100inch(50+76),
										e.PageSettings.Margins.Left + mmTo1_100inch(50+76+30)}; 

			string[] sColumnHeaders;
			sColumnHeaders = CValuesHelpers.GetColumnCaptionStringsWPV(DatasetHeader);

			size = e.Graphics.MeasureString(sColumnHeaders[0], HeaderFont);

            // The caption's advance uses the column-caption height measured just above, not the
            // caption's own height.
            string sColumnHeader = CValuesHelpers.GetTableCaptionWPV(DatasetHeader);
            e.Graphics.DrawString(sColumnHeader, HeaderFont, Brushes.Gray, e.PageSettings.Margins.Left, y);
            y += size.Height + mmTo1_100inch(1.5f); //nach Ueberschrift

	        e.Graphics.DrawString(sColumnHeaders[0], HeaderFont, Brushes.Black, x[0], y);
			// Column 1 uses Near alignment, so its text starts at x[1] rather than ending there.
			// The format is set back to Far for columns 2 and 3.
			right.Alignment = StringAlignment.Near;
			e.Graphics.DrawString(sColumnHeaders[1], HeaderFont, Brushes.Black, x[1], y, right);
			right.Alignment = StringAlignment.Far;
			e.Graphics.DrawString(sColumnHeaders[2], HeaderFont, Brushes.Black, x[2], y, right);
			right.Alignment = StringAlignment.Far;
			e.Graphics.DrawString(sColumnHeaders[3], HeaderFont, Brushes.Black, x[3], y, right);
			
			y = y + size.Height;
			// The rule runs 23 units (15 + 8) past the last right edge.
			e.Graphics.DrawLine(Pens.Black, x[0], y, x[3]+15+8, y);

			Brush SolidBrush = null;
			byte[][] Colors = null;
			string[][] sColumnValues;
			sColumnValues = CValuesHelpers.GetColumnValueStringsWPV(DatasetHeader, out Colors);
			for (int k=0; k<sColumnValues.Length; k++)
			{
				for(int l=0; l<x.Length; l++)
				{
					if(l == 0)
						//erste Spalte ist zweizeilig; Ende 25mm "Platz"
						e.Graphics.DrawString(sColumnValues[k][0], HeaderFont, Brushes.Black, 
							new RectangleF(x[0], y, x[1]-x[0]-mmTo1_100inch(25), 2 * size.Height));
					else
					{
						// The alignment is switched per column inside the row loop: Near for
						// column 1, and Far from column 2 on, with column 3 keeping the Far set
						// for column 2.
						if(l == 1)
						{
							right.Alignment = StringAlignment.Near;
						}
						if(l == 2)
						{
							right.Alignment = StringAlignment.Far;
						}
							SolidBrush = Brushes.Black; 
						e.Graphics.DrawString(sColumnValues[k][l], HeaderFont, SolidBrush, x[l], y, right);
					}
				}
				y += size.Height;
			}

			HeaderFont.Dispose();
			right.Dispose();
			
			// Same 30 mm gap as the other finished tables.
			y += mmTo1_100inch(30); 
			return false;
		}

        /// <summary>
        /// No setup is needed: the only state, the resume index, starts at 0 as a field default.
        /// </summary>
        public CPrintReportValues()
        {
        }
    } // class CPrintReportValues
} // namespace Jalvanor.CYTANIX
