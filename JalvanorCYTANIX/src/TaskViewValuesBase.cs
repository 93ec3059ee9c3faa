/*
 * Shows the measured values of one dataset as text tables. Most dataset types use one grid; an S1
 * dataset with subdatasets also uses a second grid. When the dataset, its display settings or the
 * shared date, time or GPS formats change, most handlers only set m_fSomethingHasChanged, and
 * DisplayDataset rebuilds the tables later, and only when that flag is set. View-option changes
 * rebuild at once through DisplayDatasetHelper, which clears both grids and dispatches on the
 * dataset's fine type to a per-type method that fills headers and rows from CValuesHelpers, colors
 * flagged cells red and sums a preferred grid height. SetDGV1ToMaxPossibleHeight and
 * SetDGV2ToMaxPossibleHeightLocation fit that height into the control, and the scroll-bar and size
 * handlers keep the grids fitted afterwards.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Jalvanor.Constants.NBM;
using Jalvanor.Datasets.NBM;
using Jalvanor.Constants;


namespace Jalvanor.CYTANIX
{
	/// <summary>
	/// m_DatasetToDisplay, LabelMsgsVisible and DatasetHeaderVisible are used throughout but are
	/// not declared in this class; they come from TaskViewDatasetBase.
	/// </summary>
	public class TaskViewValuesBase : TaskViewDatasetBase
	{
		IContainer components;
		/// <summary>
		/// The options panel handed out through DockWindowViewOptionsContent. DisplayDataset copies
		/// Unit, NumberFormat and GPSData from the dataset header into it, and the ViewOptions
		/// handlers copy user changes back into the header.
		/// </summary>
		protected ViewOptionsValues m_ViewOptions = new ViewOptionsValues();
		/// <summary>
		/// While false, DatasetToDisplayChanged and the unit and number-format handlers leave the
		/// tables as they are. Pending changes then stay recorded in m_fSomethingHasChanged for a
		/// later DisplayDataset call.
		/// </summary>
		protected bool m_fActive = false;
		/// <summary>
		/// Starts true, so the first DisplayDataset call builds the tables even if no change event
		/// has fired yet.
		/// </summary>
		bool m_fSomethingHasChanged = true;
		/// <summary>
		/// These are the heights each grid would need to show all rows without a vertical scroll
		/// bar (headers plus rows). They are stored so the size handler can fit them again, and
		/// they are raised or lowered by the height of a horizontal scroll bar as it appears or
		/// disappears.
		/// </summary>
		int m_nPreferredDGV1Height;
		int m_nPreferredDGV2Height;
		/// <summary>
		/// One flag shared by both grids. It is set by HScrollBar_VisibleChanged and cleared by
		/// whichever height setter next fits a grid at its preferred height.
		/// </summary>
		bool m_fHScrollBarHasModifiedHeight;
		/// <summary>
		/// Each delegate is created once and kept, so every DatasetToDisplayChanged call passes the
		/// same instance to AddEventHandlerIfNotInList for the same header event.
		/// </summary>
		TempValueChangedDelegate m_TempUnitChangedDel;
		TempValueChangedDelegate m_TempResultsFormatChangedDel;
		TempValueChangedDelegate m_TempXMinMaxChangedDel;
		TempValueChangedDelegate m_TempYMinMaxChangedDel;
		TempValueChangedDelegate m_TempGraphResultsDisplayChangingDel;
		TempValueChangedDelegate m_TempGraphResultsDisplayChangedDel;
		/// <summary>
		/// Grid 1's thirteen data columns in display order, without the trailing ColumnEmpty1.
		/// Layouts with a variable number of columns address them by a running index.
		/// </summary>
		DataGridViewTextBoxColumn[] m_aDGV1Columns;

		//--------------------
		//constructor
		//--------------------
		public TaskViewValuesBase()
		{
			// Must run before everything below, because the array, the scroll-bar hooks and the
			// grids are all designer-created objects that are null until then.
			InitializeComponent();

			// The designer adds Column101 to Column113 to dataGridView1 in this same order, so
			// index k here is also grid column k.
			m_aDGV1Columns = new DataGridViewTextBoxColumn[]
			{Column101, Column102, Column103, Column104, Column105, Column106, Column107,
			Column108, Column109, Column110, Column111, Column112, Column113 };

			//handling visibility changed of horz. scroll bars of the datagridviews
			//to be able to adjust the size of the datagridviews so, that only
			//one scrollbar is visible.
			foreach (Control ctrl in dataGridView1.Controls)
				if (ctrl.GetType() == typeof(HScrollBar))
					ctrl.VisibleChanged += new EventHandler(HScrollBar_VisibleChanged);
			// The same handler serves both grids; it tells them apart by the scroll bar's Parent.
			// The exact type test (GetType() == typeof) matches only plain HScrollBar children.
			foreach (Control ctrl in dataGridView2.Controls)
				if (ctrl.GetType() == typeof(HScrollBar))
					ctrl.VisibleChanged += new EventHandler(HScrollBar_VisibleChanged);

			// Fills whatever dock window hosts it as view-options content.
			m_ViewOptions.Dock = DockStyle.Fill;

			// Nothing is shown until a dataset is displayed; DisplayDataset then switches either
			// the dataset header or the message label on.
			LabelMsgsVisible = false;
			DatasetHeaderVisible = false;

			// Unit, results-format and X-range changes all mark the table for rebuild through the
			// same handler. A Y-range change only updates the zoom label, and the two
			// graph-results-display handlers mark a rebuild only for certain display modes.
			m_TempUnitChangedDel = new TempValueChangedDelegate(HandleMeasValuesChanges);
			m_TempResultsFormatChangedDel = new TempValueChangedDelegate(HandleMeasValuesChanges);
			m_TempXMinMaxChangedDel = new TempValueChangedDelegate(HandleMeasValuesChanges);
			m_TempYMinMaxChangedDel = new TempValueChangedDelegate(HandleYMinMaxChanged);
			m_TempGraphResultsDisplayChangingDel = new TempValueChangedDelegate(HandleGraphResultsDisplayChanging);
			m_TempGraphResultsDisplayChangedDel = new TempValueChangedDelegate(HandleGraphResultsDisplayChanged);
		}

		#region properties

		//--------------------
		//property Caption
		//--------------------
		public override string Caption
		{
			get
			{
				// The caption text is looked up in the dictionary by key on each read, not cached.
				return CDictionary.GetDictionaryEntry("TVValuesCaption");
			}
		}

		//--------------------
		//property DockWindowViewOptionsContent
		//--------------------
		public override System.Windows.Forms.UserControl DockWindowViewOptionsContent
		{
			get
			{
				// Always the same panel instance, created with the field.
				return m_ViewOptions;
			}
		}

		#endregion properties

		#region methods

		protected override void OnLoad(EventArgs e)
		{
			base.OnLoad(e);
			// The rest uses dictionary lookups and a Graphics object, so it is skipped while the
			// control is shown in the designer.
			if (DesignMode)
				return;

			//get the height of the column headers
			dataGridView1.ColumnHeadersDefaultCellStyle.Font =
				new System.Drawing.Font(Font.Name, 8, System.Drawing.FontStyle.Bold);
			// Both grids get the same bold 8-point header font in the control's font family, so
			// one measurement below serves both.
			dataGridView2.ColumnHeadersDefaultCellStyle.Font =
				new System.Drawing.Font(Font.Name, 8, System.Drawing.FontStyle.Bold);
			System.Drawing.Graphics graphics = CreateGraphics();
			// The header height is derived from the height of Column101's header text in that
			// font. The width is not used.
			System.Drawing.SizeF szf = graphics.MeasureString(Column101.HeaderText, dataGridView1.ColumnHeadersDefaultCellStyle.Font);
			// The height is 1.5 times the measured text height, cut to an integer. For example, a
			// 13.6-pixel text height gives 20.4 and a header height of 20. The per-type layouts
			// start their height sums from this value.
			dataGridView1.ColumnHeadersHeight = (int)(szf.Height * 1.5f);
			dataGridView2.ColumnHeadersHeight = (int)(szf.Height * 1.5f);
			// Graphics objects hold native resources, so this one is released as soon as the
			// measurement is done.
			graphics.Dispose();

			//set dictionary texts
			labelDSZoomed.Text = CDictionary.GetDictionaryEntry(labelDSZoomed.Text);
		}

		//------------------------------
		//method RegisterToEvents
		//------------------------
		protected override void RegisterToEvents()
		{
			// The base registration runs first; the handlers below are added on top of it.
			base.RegisterToEvents();
			m_ViewOptions.UnitChanged += new EventHandler(ViewOptions_UnitChanged);
			m_ViewOptions.NumberFormatChanged += new EventHandler(ViewOptions_NumberFormatChanged);
			m_ViewOptions.GPSDataChanged += new EventHandler(ViewOptions_GPSDataChanged);
			// These are static events on CSharedObjects, so this control stays referenced until
			// Dispose removes them. Time and date formats share one handler, and GPS format and
			// height share another.
			CSharedObjects.TimeFormatChanged += new TimeFormatChangedDelegate(HandleDateTimeChanges);
			CSharedObjects.DateFormatChanged += new DateFormatChangedDelegate(HandleDateTimeChanges);
			CSharedObjects.GPSFormatChanged += new GPSFormatChangedDelegate(HandleGPSValuesChanges);
            CSharedObjects.GPSHeightChanged += new GPSHeightChangedDelegate(HandleGPSValuesChanges);
		}


		//------------------------------
		//method DatasetToDisplayChanged
		//------------------------
		public override void DatasetToDisplayChanged(Jalvanor.Datasets.NBM.CDataset Dataset)
		{
			// After the base call, the header is read from m_DatasetToDisplay rather than from the
			// argument.
			base.DatasetToDisplayChanged(Dataset);
			if (Dataset != null)
			{
				CDatasetHeader dshTmp = m_DatasetToDisplay.DatasetHeader;
				// Each handler is registered by the name of the header's event, so the header can
				// call back when its temporary display settings change.
				dshTmp.AddEventHandlerIfNotInList("TempUnitChanged", m_TempUnitChangedDel);
				dshTmp.AddEventHandlerIfNotInList("TempResultsFormatChanged", m_TempResultsFormatChangedDel);
				dshTmp.AddEventHandlerIfNotInList("TempXMinMaxChanged", m_TempXMinMaxChangedDel);
				dshTmp.AddEventHandlerIfNotInList("TempYMinMaxChanged", m_TempYMinMaxChangedDel);
				dshTmp.AddEventHandlerIfNotInList("TempGraphResultsDisplayChanging", m_TempGraphResultsDisplayChangingDel);
				dshTmp.AddEventHandlerIfNotInList("TempGraphResultsDisplayChanged", m_TempGraphResultsDisplayChangedDel);
				
				// For the units listed here, the number-format option is hidden in the options
				// panel; for every other first display unit it is offered.
				if (dshTmp.FirstDisplayUnit == teNBM.Volt ||
					dshTmp.FirstDisplayUnit == teNBM.Volt_per_m ||
					dshTmp.FirstDisplayUnit == teNBM.AV_per_m ||
					dshTmp.FirstDisplayUnit == teNBM.Ampere ||
					dshTmp.FirstDisplayUnit == teNBM.dBuV ||
					dshTmp.FirstDisplayUnit == teNBM.dBuV_per_m ||
					dshTmp.FirstDisplayUnit == teNBM.dBA_per_m ||
					dshTmp.FirstDisplayUnit == teNBM.LFMode )
					m_ViewOptions.NumberFormatVisible = false;
				else
					m_ViewOptions.NumberFormatVisible = true;
				// The combi-probe unit and GPS options are hidden in the panel. The GPSData value
				// still decides the GPS columns in DisplayDataset.
				m_ViewOptions.CombiProbeUnitVisible = false;
				m_ViewOptions.GPSDataVisible = false;
			}

			// The flag is set even when Dataset is null, so the next DisplayDataset switches to
			// the no-dataset state. While the view is inactive, that call is deferred.
			m_fSomethingHasChanged = true;
			if (m_fActive)
				DisplayDataset();
		}


		//****************************
		//dataGridView
		//****************************

		//-----------------------------------
		//method DoColumnHeader
		//----------------------------
		void DoColumnHeader(ref DataGridViewTextBoxColumn Column, string HeaderText,
			int Width, DataGridViewContentAlignment Alignment)
		{
			// Makes a column visible and gives its header and cells the same alignment. Because
			// AutoSizeMode is set to AllCells last, the grid may resize the column to fit its
			// header and cells, so the Width given works as a starting width.
			Column.Width = Width;
			Column.DefaultCellStyle.Alignment = Alignment;
			Column.HeaderCell.Style.Alignment = Alignment;
			Column.HeaderText = HeaderText;
			Column.Visible = true;
			Column.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells;
		}

		//--------------------
		//method SetDGV1ToMaxPossibleHeight
		//--------------------
		void SetDGV1ToMaxPossibleHeight(int Height)
		{
			// Fits grid 1 into the space below it, leaving a 25-pixel bottom margin, and never
			// uses less than 30 pixels. For example, with a control height of 600 and the grid at
			// Y 171, MaxHeight is 404. A preferred height of 300 gets horizontal scrolling only
			// and height 300; a preferred height of 500 gets both scroll bars and height 404.
			int MaxHeight = this.Height - dataGridView1.Location.Y - 25;
			if (MaxHeight < 30)
				MaxHeight = 30;

			// The unclamped request is stored first, so the size handler can fit it again later
			// when the control grows.
			m_nPreferredDGV1Height = Height;
			// Strictly less than: a preferred height equal to MaxHeight takes the branch with both
			// scroll bars.
			if (Height < MaxHeight)
			{//no vertical scroll bar needed, set preferred height
				dataGridView1.ScrollBars = ScrollBars.Horizontal;
				dataGridView1.Height = m_nPreferredDGV1Height;
				// If the height assignment above made the horizontal bar appear,
				// HScrollBar_VisibleChanged has already added the bar's height to
				// m_nPreferredDGV1Height and set the flag. The grid is then set again to the
				// adjusted value (for example 300 plus a 17-pixel bar gives 317), so the bar does
				// not cover the last row.
				if (m_fHScrollBarHasModifiedHeight)
				{//a horz. scroll bar was inserted whose height has to be substracted
				 //from the preferred height
					m_fHScrollBarHasModifiedHeight = false;
					dataGridView1.Height = m_nPreferredDGV1Height;
				}

			}
			else
			{//vertical scroll bar needed, set maximal height
				// Both scroll bars are allowed here. The height scroll-bar flag stays as it is for
				// the next fit.
				dataGridView1.ScrollBars = ScrollBars.Both;
				dataGridView1.Height = MaxHeight;
			}
		}

		//--------------------
		//method SetDGV2ToMaxPossibleHeightLocation
		//--------------------
		void SetDGV2ToMaxPossibleHeightLocation(int Height)
		{
			// Grid 2 is placed relative to grid 1's current bottom: its caption 30 pixels below,
			// and the grid 3 pixels below the caption. With grid 1 at Y 171 and 100 high, the
			// caption goes to 301 and, with a 13-pixel label, the grid goes to 317. Grid 1 must be
			// fitted before this is called.
			labelCaptionDGV2.Location = new System.Drawing.Point(
				labelCaptionDGV2.Location.X, dataGridView1.Location.Y + dataGridView1.Height + 30);
			dataGridView2.Location = new System.Drawing.Point(
				dataGridView2.Location.X, labelCaptionDGV2.Location.Y + labelCaptionDGV2.Height + 3);
			// The same 25-pixel margin and 30-pixel floor as grid 1, measured from grid 2's new
			// position.
			int MaxHeight = this.Height - dataGridView2.Location.Y - 25;
			if (MaxHeight < 30)
				MaxHeight = 30;

			// Stored unclamped for the size handler, just as for grid 1.
			m_nPreferredDGV2Height = Height;
			if (Height < MaxHeight)
			{//no vertical scroll bar needed, set preferred height
				dataGridView2.ScrollBars = ScrollBars.Horizontal;
				dataGridView2.Height = m_nPreferredDGV2Height;
				// This mirrors grid 1. The flag is shared, so a bar change on either grid can
				// trigger this second assignment.
				if (m_fHScrollBarHasModifiedHeight)
				{//a horz. scroll bar was inserted whose height has to be substracted
				 //from the preferred height
					m_fHScrollBarHasModifiedHeight = false;
					dataGridView2.Height = m_nPreferredDGV2Height;
				}

			}
			else
			{//vertical scroll bar needed, set maximal height
				dataGridView2.ScrollBars = ScrollBars.Both;
				dataGridView2.Height = MaxHeight;
			}
		}

		//--------------------
		//method HideLabelCaptionDGV1
		//--------------------
		void HideLabelCaptionDGV1()
		{
			// The Visible guard makes repeated calls harmless: the grid moves up by the label
			// height plus 3 pixels only when the caption is actually shown.
			if (labelCaptionDGV1.Visible)
			{
				dataGridView1.Location = new System.Drawing.Point(
				dataGridView1.Location.X, dataGridView1.Location.Y - labelCaptionDGV1.Height - 3);
				labelCaptionDGV1.Visible = false;
			}
		}

		//--------------------
		//method ShowLabelCaptionDGV1
		//--------------------
		void ShowLabelCaptionDGV1()
		{
			// This is the inverse of HideLabelCaptionDGV1. The grid moves down by the label height
			// plus 3 pixels only once, so Show and Hide calls must stay paired through these two
			// methods.
			if (!labelCaptionDGV1.Visible)
			{
				labelCaptionDGV1.Visible = true;
				dataGridView1.Location = new System.Drawing.Point(
					dataGridView1.Location.X,
					dataGridView1.Location.Y + labelCaptionDGV1.Height + 3);
			}
		}

		//--------------------
		//method AutoRowHeightHelper
		//--------------------
		int AutoRowHeightHelper(int RowIndex, DataGridView dgv)
		{
			// Fits one row to its content and copies its height into RowTemplate, so rows added
			// afterwards through Rows.Add start at that height. Callers use the returned value as
			// the height of every row, which spares fitting each row one by one.
			dgv.AutoResizeRow(RowIndex);
			int height = dgv.Rows[RowIndex].Height;
			dgv.RowTemplate.Height = height;
			return height;
		}

		//------------------------------
		//method DisplayDataset
		//------------------
		protected void DisplayDataset()
		{
			// With no dataset, every table part is hidden and only the message label stays
			// visible. The flag is left as it is.
			if (m_DatasetToDisplay == null)
			{//no dataset so quit
				//hide controls
				DatasetHeaderVisible = false;
				dataGridView1.Visible = false;
				dataGridView2.Visible = false;
				HideLabelCaptionDGV1();
				labelCaptionDGV2.Visible = false;
				labelCaptionDGV1a.Visible = false;
				//show label and exit
				LabelMsgsVisible = true;
				m_ViewOptions.Visible = false;
				return;
			}

			// All work below is skipped unless a change was recorded since the last build.
			// Clearing the flag at the end keeps a repeated call cheap.
			if (m_fSomethingHasChanged)
			{
				CDatasetHeader dshTmp = m_DatasetToDisplay.DatasetHeader;

				// For shaped probes the unit shown in the options is always Percent, whatever
				// TempUnit holds.
				if( dshTmp.IsShapedProbe)
					m_ViewOptions.Unit = teNBM.Percent;
				else
					m_ViewOptions.Unit = dshTmp.TempUnit;
				m_ViewOptions.NumberFormat = dshTmp.TempResultsFormat;
				// GPS columns are offered only when the application-wide setting is on and the
				// dataset actually carries GPS data.
				if ((CApplicationSettings.GPSDataSubDatasetsVisible) && dshTmp.HasGPS)
					m_ViewOptions.GPSData = teNBM.GPSDataVisible;
				else
					m_ViewOptions.GPSData = teNBM.GPSDataInvisible;

				DatasetHeaderVisible = true;
				LabelMsgsVisible = false;
				m_ViewOptions.Visible = true;
				// The zoom notice follows the header's TempZoomed state.
				labelDSZoomed.Visible = dshTmp.TempZoomed;

				DisplayDatasetHelper();

				m_fSomethingHasChanged = false;
			}
		}


		//--------------------
		//method DisplayDatasetHelper
		//--------------------
		void DisplayDatasetHelper()
		{
			// Both tables start with no rows, table 2 at zero height. Table 1 keeps its height
			// until its layout fits it: set to zero while hidden, it would stay unshown under Mono
			// once shown again and fitted to its old height. Only table 1 is shown by default;
			// only the S1 layout turns on table 2 and its caption.
			dataGridView2.Height = 0;
			dataGridView1.Rows.Clear();
			dataGridView2.Rows.Clear();
			dataGridView1.Visible = true;
			dataGridView2.Visible = false;
			HideLabelCaptionDGV1();
			labelCaptionDGV2.Visible = false;
			labelCaptionDGV1a.Visible = false;

			// Each fine type has its own column set. A fine type not listed here hides grid 1,
			// leaving only the dataset header visible.
			switch (m_DatasetToDisplay.DatasetHeader.DatasetFineType)
			{
				case teNBM.XYZ:
					DisplayDatasetXYZ();
					break;
				// The RM2 history (fine types HRM, NO, R1, R2) is read through the HST_RM2 header type.
				case teNBM.HRM:
				case teNBM.NO:
				case teNBM.R1:
				case teNBM.R2:
					DisplayDatasetHST();
					break;
				case teNBM.N1:
					DisplayDatasetN1();
					break;
				case teNBM.MON:
					DisplayDatasetMON();
					break;
				case teNBM.S1:
					DisplayDatasetS1();
					break;
				case teNBM.T1:
					DisplayDatasetT1();
					break;
				case teNBM.C1:
					DisplayDatasetC1();
					break;
				case teNBM.LFM:
					DisplayDatasetLFM();
					break;
				case teNBM.LF3:
					DisplayDatasetLF3();
					break;
				case teNBM.LFS:
					DisplayDatasetLFS();
					break;
				// Fine type LFP is shown with the LFST layout.
				case teNBM.LFP:
					DisplayDatasetLFST();
					break;
				case teNBM.LFT:
					DisplayDatasetLFT();
					break;
				case teNBM.WPH:
					DisplayDatasetWPH();
					break;
				case teNBM.WPV:
					DisplayDatasetWPV();
					break;
				default:
					dataGridView1.Visible = false;
					break;
			}
		}


		//--------------------
		//method DisplayDatasetN1
		//--------------------
		void DisplayDatasetN1()
		{
			// The height sum starts with the header row; each row added below adds its own height.
			int nHeight = dataGridView1.ColumnHeadersHeight;

			int i, n;
			CDatasetHeaderNOR dshNOR = (CDatasetHeaderNOR)m_DatasetToDisplay.DatasetHeader;
			//set column headers
			string[] asCaptions = CValuesHelpers.GetColumnCaptionStringsN1(dshNOR);
			DoColumnHeader(ref Column101, asCaptions[0], 100, DataGridViewContentAlignment.MiddleLeft);
			DoColumnHeader(ref Column102, asCaptions[1], 110, DataGridViewContentAlignment.MiddleRight);
			//this dataset doesn't need columns no more
			n = dataGridView1.ColumnCount - 1;
			// Hides columns 2 up to ColumnCount minus 2. With 14 columns that is 2 to 12, so the
			// last column, ColumnEmpty1, always stays visible as filler.
			for (i = 2; i < n; i++) dataGridView1.Columns[i].Visible = false;

			//set rows
			byte[][] byColor;
			// byColor runs parallel to sValues, one flag array per row. Flag i belongs to grid
			// column i+1, because column 0 holds the row label.
			string[][] sValues = CValuesHelpers.GetColumnValueStringsN1(dshNOR, out byColor);
			int nRow;
			for (int j = 0; j < sValues.Length; j++)
			{
				nRow = dataGridView1.Rows.Add(sValues[j]);
				dataGridView1.AutoResizeRow(nRow);
				// Each row is first fitted to its content and then doubled. A row fitted to 22
				// pixels becomes 44, and the doubled value goes into the height sum.
				dataGridView1.Rows[nRow].Height = 2 * dataGridView1.Rows[nRow].Height;
				nHeight += dataGridView1.Rows[nRow].Height;
				for (i = 0; i < byColor[j].Length; i++)
					if (byColor[j][i] == CValuesHelpers.SignalOD)
						dataGridView1[i + 1, nRow].Style.ForeColor = System.Drawing.Color.Red;
			}
			// The summed height of headers plus rows becomes grid 1's preferred height.
			SetDGV1ToMaxPossibleHeight(nHeight);
		}

		//--------------------
		//method DisplayDatasetXYZ
		//--------------------
		void DisplayDatasetXYZ()
		{
			// The same pattern as N1, with six visible data columns.
			int nHeight = dataGridView1.ColumnHeadersHeight;

			int i, n;
			CDatasetHeaderXYZ dshXYZ = (CDatasetHeaderXYZ)m_DatasetToDisplay.DatasetHeader;
			//set column headers
			string[] asCaptions = CValuesHelpers.GetColumnCaptionStringsXYZ(dshXYZ);
			DoColumnHeader(ref Column101, asCaptions[0], 100, DataGridViewContentAlignment.MiddleLeft);
			DoColumnHeader(ref Column102, asCaptions[1], 110, DataGridViewContentAlignment.MiddleRight);
			DoColumnHeader(ref Column103, asCaptions[2], 110, DataGridViewContentAlignment.MiddleRight);
			DoColumnHeader(ref Column104, asCaptions[3], 110, DataGridViewContentAlignment.MiddleRight);
			DoColumnHeader(ref Column105, asCaptions[4], 110, DataGridViewContentAlignment.MiddleRight);
			DoColumnHeader(ref Column106, asCaptions[5], 110, DataGridViewContentAlignment.MiddleRight);
			//this dataset doesn't need columns no more
			n = dataGridView1.ColumnCount - 1;
			// Hides columns 6 to 12, leaving the filler column visible.
			for (i = 6; i < n; i++) dataGridView1.Columns[i].Visible = false;

			//set rows
			byte[][] byColor;
			string[][] sValues = CValuesHelpers.GetColumnValueStringsXYZ(dshXYZ, out byColor);
			int nRow;
			for (int j = 0; j < sValues.Length; j++)
			{
				nRow = dataGridView1.Rows.Add(sValues[j]);
				dataGridView1.AutoResizeRow(nRow);
				dataGridView1.Rows[nRow].Height = 2 * dataGridView1.Rows[nRow].Height;
				nHeight += dataGridView1.Rows[nRow].Height;
				for (i = 0; i < byColor[j].Length; i++)
					if (byColor[j][i] == CValuesHelpers.SignalOD)
						dataGridView1[i + 1, nRow].Style.ForeColor = System.Drawing.Color.Red;
			}
			SetDGV1ToMaxPossibleHeight(nHeight);
		}

		//--------------------
		//method DisplayDatasetMON
		//--------------------
		void DisplayDatasetMON()
		{
			int nHeight = dataGridView1.ColumnHeadersHeight;

			int i, n;
			// The header is needed for the values only; the column captions for this type do not
			// depend on it.
			CDatasetHeaderMON dshMON = (CDatasetHeaderMON)m_DatasetToDisplay.DatasetHeader;
			//set column headers
			string[] asCaptions = CValuesHelpers.GetColumnCaptionStringsMON();
			DoColumnHeader(ref Column101, asCaptions[0], 100, DataGridViewContentAlignment.MiddleLeft);
			DoColumnHeader(ref Column102, asCaptions[1], 110, DataGridViewContentAlignment.MiddleRight);
			DoColumnHeader(ref Column103, asCaptions[2], 110, DataGridViewContentAlignment.MiddleRight);
			DoColumnHeader(ref Column104, asCaptions[3], 110, DataGridViewContentAlignment.MiddleRight);
			DoColumnHeader(ref Column105, asCaptions[4], 110, DataGridViewContentAlignment.MiddleRight);
			//this dataset doesn't need columns no more
			n = dataGridView1.ColumnCount - 1;
			// Hides columns 5 to 12.
			for (i = 5; i < n; i++) dataGridView1.Columns[i].Visible = false;

			//set rows
			byte[][] byColor;
			string[][] sValues = CValuesHelpers.GetColumnValueStringsMON(dshMON, out byColor);
			int nRow;
			for (int j = 0; j < sValues.Length; j++)
			{
				nRow = dataGridView1.Rows.Add(sValues[j]);
				dataGridView1.AutoResizeRow(nRow);
				dataGridView1.Rows[nRow].Height = 2 * dataGridView1.Rows[nRow].Height;
				nHeight += dataGridView1.Rows[nRow].Height;
				for (i = 0; i < byColor[j].Length; i++)
					if (byColor[j][i] == CValuesHelpers.SignalOD)
						dataGridView1[i + 1, nRow].Style.ForeColor = System.Drawing.Color.Red;
			}
			SetDGV1ToMaxPossibleHeight(nHeight);
		}

		
		//--------------------
		//method DisplayDatasetHST
		//--------------------
		void DisplayDatasetHST()
		{
			int nHeight = dataGridView1.ColumnHeadersHeight;

			int i, n, nRow;
			// The GPS columns follow the options panel, which DisplayDataset set from the
			// application setting and the dataset's GPS flag.
			bool fGPSDataVisible = m_ViewOptions.GPSData == teNBM.GPSDataVisible ? true : false;
			//prepare data
			CDatasetHeaderHST_RM2 dshHST_RM2 = (CDatasetHeaderHST_RM2)m_DatasetToDisplay.DatasetHeader;
			// The caption above the table is built from the header and the number of subdatasets.
			labelCaptionDGV1.Text = CValuesHelpers.GetTableCaptionHST(dshHST_RM2, m_DatasetToDisplay.SubDatasets.Count);
			ShowLabelCaptionDGV1();

			// C# evaluates arguments left to right, so in each call below m_aDGV1Columns[ccol] and
			// asCaptions[ccol++] use the same index before it moves on. The first call sets up
			// column 0 with caption 0 and leaves ccol at 1.
			int ccol = 0;
			string[] asCaptions = CValuesHelpers.GetColumnCaptionStringsHST(
				dshHST_RM2, fGPSDataVisible);
			//set column headers
			DoColumnHeader(ref m_aDGV1Columns[ccol], asCaptions[ccol++], 50, DataGridViewContentAlignment.MiddleLeft);
			DoColumnHeader(ref m_aDGV1Columns[ccol], asCaptions[ccol++], 160, DataGridViewContentAlignment.MiddleLeft);

			// Logging_RMS_Values adds two columns (2 and 3). Every other display mode adds eight
			// (2 to 9).
			if (dshHST_RM2.TempGraphResultsDisplay == teNBM.Logging_RMS_Values)
			{
				DoColumnHeader(ref m_aDGV1Columns[ccol], asCaptions[ccol++], 40, DataGridViewContentAlignment.MiddleCenter);
				DoColumnHeader(ref m_aDGV1Columns[ccol], asCaptions[ccol++], 130, DataGridViewContentAlignment.MiddleRight);
			}
			else
			{
				DoColumnHeader(ref m_aDGV1Columns[ccol], asCaptions[ccol++], 40, DataGridViewContentAlignment.MiddleCenter);
				// Here ccol already points at the next column, so "N2" is set on a column before
				// DoColumnHeader sets it up. In this branch, columns 3, 4, 5, 7, 8 and 9 get the
				// format and column 6 does not.
				m_aDGV1Columns[ccol].DefaultCellStyle.Format = "N2";
				DoColumnHeader(ref m_aDGV1Columns[ccol], asCaptions[ccol++], 110, DataGridViewContentAlignment.MiddleCenter);
				m_aDGV1Columns[ccol].DefaultCellStyle.Format = "N2";
				DoColumnHeader(ref m_aDGV1Columns[ccol], asCaptions[ccol++], 110, DataGridViewContentAlignment.MiddleCenter);
				m_aDGV1Columns[ccol].DefaultCellStyle.Format = "N2";
				DoColumnHeader(ref m_aDGV1Columns[ccol], asCaptions[ccol++], 110, DataGridViewContentAlignment.MiddleCenter);
				DoColumnHeader(ref m_aDGV1Columns[ccol], asCaptions[ccol++], 110, DataGridViewContentAlignment.MiddleCenter);
				m_aDGV1Columns[ccol].DefaultCellStyle.Format = "N2";
				DoColumnHeader(ref m_aDGV1Columns[ccol], asCaptions[ccol++], 110, DataGridViewContentAlignment.MiddleCenter);
				m_aDGV1Columns[ccol].DefaultCellStyle.Format = "N2";
				DoColumnHeader(ref m_aDGV1Columns[ccol], asCaptions[ccol++], 110, DataGridViewContentAlignment.MiddleCenter);
				m_aDGV1Columns[ccol].DefaultCellStyle.Format = "N2";
				DoColumnHeader(ref m_aDGV1Columns[ccol], asCaptions[ccol++], 110, DataGridViewContentAlignment.MiddleCenter);
			}
			// Two GPS position columns, plus a third when the altitude is valid. After eight value
			// columns that is at most 13, which fills the array.
			if (fGPSDataVisible)
			{
				DoColumnHeader(ref m_aDGV1Columns[ccol], asCaptions[ccol++], 95, DataGridViewContentAlignment.MiddleRight);
				DoColumnHeader(ref m_aDGV1Columns[ccol], asCaptions[ccol++], 95, DataGridViewContentAlignment.MiddleRight);

				if (dshHST_RM2.HasValidGPSAltitude)
					DoColumnHeader(ref m_aDGV1Columns[ccol], asCaptions[ccol++], 95, DataGridViewContentAlignment.MiddleRight);
			}
			//this dataset doesn't need columns no more
			n = dataGridView1.ColumnCount - 1;
			// Everything from the first unused index up to just before ColumnEmpty1 is hidden.
			for (i = ccol; i < n; i++) dataGridView1.Columns[i].Visible = false;

			//set rows
			byte[][] byColor;
			string[][] sValues = CValuesHelpers.GetColumnValueStringsHST(
				dshHST_RM2, m_DatasetToDisplay.SubDatasets,
				out byColor, fGPSDataVisible);
			//1st let message queue process all messages pending, so that
			//e.g. all paint messages are handled before a new paint begins
			Application.DoEvents();
			// Rows are built off-grid and added in one AddRange call instead of one Add per row.
			List<DataGridViewRow> newRows = new List<DataGridViewRow>();
			for (int j = 0; j < sValues.Length; j++)
			{
				nRow = dataGridView1.Rows.Count + j;
				DataGridViewRow r = new DataGridViewRow();
				r.CreateCells(dataGridView1);
				for (int c = 0; c < sValues[j].Length; c++)
				{
					r.Cells[c].Value = sValues[j][c];
				}
				newRows.Add(r);
				// Flags here start at grid column 3, after the three leading columns.
				for (i = 0; i < byColor[j].Length; i++)
					if (byColor[j][i] == CValuesHelpers.SignalOD)
						r.Cells[i + 3].Style.ForeColor = System.Drawing.Color.Red;
			}
			dataGridView1.Rows.AddRange(newRows.ToArray());


			// Every row is counted at the first row's fitted height. For example, a header of 20,
			// a first row of 22 and 100 rows give 2220. An empty table keeps just the header
			// height.
			if (dataGridView1.Rows.Count > 0)
				nHeight += AutoRowHeightHelper(0, dataGridView1) * dataGridView1.Rows.Count;

			SetDGV1ToMaxPossibleHeight(nHeight);
			// After the table height is set, every row is fitted to its content, so each takes the
			// first row's height that the table was fitted to.
			dataGridView1.AutoResizeRows(DataGridViewAutoSizeRowsMode.AllCells);
		}

		//--------------------
		//method DisplayDatasetS1ColumnHeadersHelper
		//--------------------
		void DisplayDatasetS1ColumnHeadersHelper(CDatasetHeaderSPA dshSPA,
			ref DataGridView dgv, ref DataGridViewTextBoxColumn col1,
			ref DataGridViewTextBoxColumn col2, ref DataGridViewTextBoxColumn col3,
			ref DataGridViewTextBoxColumn col4, ref DataGridViewTextBoxColumn col5,
			ref DataGridViewTextBoxColumn col6, bool GPSDataVisible, ref int height)
		{
			// The caption set depends on whether GPS is shown. Columns 0 to 2 are always used.
			string[] asCaptions = CValuesHelpers.GetColumnCaptionStringsS1(dshSPA, GPSDataVisible);
			DoColumnHeader(ref col1, asCaptions[0], 50, DataGridViewContentAlignment.MiddleLeft);
			DoColumnHeader(ref col2, asCaptions[1], 160, DataGridViewContentAlignment.MiddleLeft);
			DoColumnHeader(ref col3, asCaptions[2], 110, DataGridViewContentAlignment.MiddleRight);
			// nCol counts the columns used: 3 without GPS, 5 with GPS, 6 with a valid altitude.
			// Grid 1 is called with GPS off and so always gets 3.
			int nCol = 3;
			if (GPSDataVisible)
			{
				DoColumnHeader(ref col4, asCaptions[3], 95, DataGridViewContentAlignment.MiddleRight);
				DoColumnHeader(ref col5, asCaptions[4], 95, DataGridViewContentAlignment.MiddleRight);
				nCol = 5;
				if (dshSPA.HasValidGPSAltitude)
				{
					DoColumnHeader(ref col6, asCaptions[5], 95, DataGridViewContentAlignment.MiddleRight);
					nCol = 6;
				}
			}
			//this dataset doesn't need columns no more
			int n = dgv.ColumnCount - 1;
			// For grid 2, ColumnCount is 7 and the last column is ColumnEmpty2, so with 6 used
			// columns nothing is hidden.
			for (int i = nCol; i < n; i++) dgv.Columns[i].Visible = false;
			// The header height is added through the ref parameter, which is why DisplayDatasetS1
			// starts its sums at zero.
			height += dgv.ColumnHeadersHeight;
		}

		//--------------------
		//method DisplayDatasetS1
		//--------------------
		void DisplayDatasetS1()
		{
			// Both sums start at zero because DisplayDatasetS1ColumnHeadersHelper adds the header
			// height itself.
			int nHeight = 0, nHeight2 = 0;
			int i, nRow;
			bool fGPSDataVisible = m_ViewOptions.GPSData == teNBM.GPSDataVisible ? true : false;
			//prepare data
			CDatasetHeaderSPA dshSPA = (CDatasetHeaderSPA)m_DatasetToDisplay.DatasetHeader;
			//get value rows of all datasets
			byte[][] byColor;
			// sValues[0] is the master dataset's row and the rows after it are the subdatasets.
			// The GPS columns requested here apply to grid 2 only.
			string[][] sValues = CValuesHelpers.GetColumnValueStringsS1(
				dshSPA, m_DatasetToDisplay.SubDatasets, out byColor, fGPSDataVisible);

			//set column headers of dataGridView1
			DisplayDatasetS1ColumnHeadersHelper(dshSPA, ref dataGridView1,
				ref Column101, ref Column102, ref Column103,
				ref Column104, ref Column105, ref Column106, false, ref nHeight);
			//set row of dataGridView1 (always the master dataset)
			nRow = dataGridView1.Rows.Add(sValues[0]);
			// This single row is fitted to its content but, unlike N1 or XYZ, not doubled.
			dataGridView1.AutoResizeRow(nRow);
			nHeight += dataGridView1.Rows[nRow].Height;
			// Only the first color flag of the main row is checked, and it colors the value column
			// (grid column 2), as in the subdataset table below.
			if (byColor[0][0] == CValuesHelpers.SignalOD)
				dataGridView1[2, nRow].Style.ForeColor = System.Drawing.Color.Red;

			//set caption of dataGridView1
			ShowLabelCaptionDGV1();
			//resize dataGridView1
			SetDGV1ToMaxPossibleHeight(nHeight);

			// With only the master row, grid 2 and its caption stay hidden as DisplayDatasetHelper
			// left them, and the caption variant without subdatasets is shown.
			if (sValues.Length == 1)
			{//if no subdatasets
				labelCaptionDGV1.Text = CValuesHelpers.GetTableCaptionS1_1(false);
				return;
			}

			//now set column headers of dataGridView2 (visible)
			labelCaptionDGV1.Text = CValuesHelpers.GetTableCaptionS1_1(true);
			// Both captions are set before grid 2 is filled. Grid 2 is shown only after its rows
			// are in.
			labelCaptionDGV2.Text = CValuesHelpers.GetTableCaptionS1_2();
			// Grid 2 uses its own columns (Column201 to Column206) and the GPS setting from the
			// options panel.
			DisplayDatasetS1ColumnHeadersHelper(dshSPA, ref dataGridView2,
				ref Column201, ref Column202, ref Column203,
				ref Column204, ref Column205, ref Column206,
				fGPSDataVisible, ref nHeight2);
			//set rows of dataGridView2 (always the subdatasets)
			int nRowHeight = -1;
			// This loop starts at 1 to skip the master row already shown in grid 1. Every row is
			// counted at the first added row's fitted height.
			for (int j = 1; j < sValues.Length; j++)
			{
				nRow = dataGridView2.Rows.Add(sValues[j]);
				if (nRowHeight < 0)
					nRowHeight = AutoRowHeightHelper(nRow, dataGridView2);
				nHeight2 += nRowHeight;

				// In grid 2, flag i colors grid column i+2.
				for (i = 0; i < byColor[j].Length; i++)
					if (byColor[j][i] == CValuesHelpers.SignalOD)
						dataGridView2[i + 2, nRow].Style.ForeColor = System.Drawing.Color.Red;
			}
			//set caption & visibility of dataGridView2
			dataGridView2.Visible = true;
			// Grid 2 is placed and fitted only after grid 1 is fitted above, because its position
			// is taken from grid 1's bottom.
			labelCaptionDGV2.Visible = true;
			//resize & relocate dataGridView2
			SetDGV2ToMaxPossibleHeightLocation(nHeight2);
		}

		//--------------------
		//method DisplayDatasetT1
		//--------------------
		void DisplayDatasetT1()
		{
			// The table follows the same column plan as HST, but with one column fewer for
			// Logging_RMS_Values and three value columns otherwise.
			int nHeight = dataGridView1.ColumnHeadersHeight;

			int i, n, nRow;
			bool fGPSDataVisible = m_ViewOptions.GPSData == teNBM.GPSDataVisible ? true : false;
			//prepare data
			CDatasetHeaderTIM dshTIM = (CDatasetHeaderTIM)m_DatasetToDisplay.DatasetHeader;
			// The caption counts the subdatasets, one table row per entry returned below.
			labelCaptionDGV1.Text = CValuesHelpers.GetTableCaptionTIM(dshTIM, m_DatasetToDisplay.SubDatasets.Count);
			ShowLabelCaptionDGV1();

			int ccol = 0;
			string[] asCaptions = CValuesHelpers.GetColumnCaptionStringsT1(
				dshTIM, fGPSDataVisible);
			//set column headers
			DoColumnHeader(ref m_aDGV1Columns[ccol], asCaptions[ccol++], 50, DataGridViewContentAlignment.MiddleLeft);
			DoColumnHeader(ref m_aDGV1Columns[ccol], asCaptions[ccol++], 160, DataGridViewContentAlignment.MiddleLeft);
			DoColumnHeader(ref m_aDGV1Columns[ccol], asCaptions[ccol++], 40, DataGridViewContentAlignment.MiddleCenter);
			// Logging_RMS_Values uses one wide value column (130). Every other mode uses three of
			// 110.
			if (dshTIM.TempGraphResultsDisplay == teNBM.Logging_RMS_Values)
				DoColumnHeader(ref m_aDGV1Columns[ccol], asCaptions[ccol++], 130, DataGridViewContentAlignment.MiddleRight);
			else
			{
				DoColumnHeader(ref m_aDGV1Columns[ccol], asCaptions[ccol++], 110, DataGridViewContentAlignment.MiddleRight);
				DoColumnHeader(ref m_aDGV1Columns[ccol], asCaptions[ccol++], 110, DataGridViewContentAlignment.MiddleRight);
				DoColumnHeader(ref m_aDGV1Columns[ccol], asCaptions[ccol++], 110, DataGridViewContentAlignment.MiddleRight);
			}
			if (fGPSDataVisible)
			{
				DoColumnHeader(ref m_aDGV1Columns[ccol], asCaptions[ccol++], 95, DataGridViewContentAlignment.MiddleRight);
				DoColumnHeader(ref m_aDGV1Columns[ccol], asCaptions[ccol++], 95, DataGridViewContentAlignment.MiddleRight);

				if (dshTIM.HasValidGPSAltitude)
					DoColumnHeader(ref m_aDGV1Columns[ccol], asCaptions[ccol++], 95, DataGridViewContentAlignment.MiddleRight);
			}
			//this dataset doesn't need columns no more
			n = dataGridView1.ColumnCount - 1;
			// Hides from the first unused index up to just before ColumnEmpty1.
			for (i = ccol; i < n; i++)
				dataGridView1.Columns[i].Visible = false;

			// Repaints the control with the new captions and columns before the possibly long
			// value build and row loop.
			Refresh();
			//set rows
			byte[][] byColor;
			string[][] sValues = CValuesHelpers.GetColumnValueStringsT1(
				dshTIM, m_DatasetToDisplay.SubDatasets,
				out byColor, fGPSDataVisible);

			// -1 means no row has been fitted yet. Only the first row is fitted, and its height is
			// used for every row.
			int nRowHeight = -1;
			for (int j = 0; j < sValues.Length; j++)
			{
				nRow = dataGridView1.Rows.Add(sValues[j]);
				//time measurement lets try to get only the right row.
				if (nRowHeight < 0)
					nRowHeight = AutoRowHeightHelper(nRow, dataGridView1);
				nHeight += nRowHeight;
				for (i = 0; i < byColor[j].Length; i++)
					if (byColor[j][i] == CValuesHelpers.SignalOD)
						dataGridView1[i + 3, nRow].Style.ForeColor = System.Drawing.Color.Red;
				// After the 301st row (j == 300), the grid is fitted and repainted once, so part
				// of a long table appears while the remaining rows are still being added. The
				// final fit below covers all rows.
				if (j == 300)
				{//make window visible time measurement lets try to get only the right row.
					SetDGV1ToMaxPossibleHeight(nHeight);
					dataGridView1.Refresh();
				}

			}
			SetDGV1ToMaxPossibleHeight(nHeight);
		}

		//--------------------
		//method DisplayDatasetC1
		//--------------------
		void DisplayDatasetC1()
		{
			// The layout depends on whether the dataset stores a range (a log dataset, which gets
			// an extra column and a second caption) and on GPS.
			int nHeight = dataGridView1.ColumnHeadersHeight;

			int i, j, n, nRow;
			bool fLogValues;
			bool fGPSDataVisible = m_ViewOptions.GPSData == teNBM.GPSDataVisible ? true : false;
			//prepare data
			CDatasetHeaderCON dshCON = (CDatasetHeaderCON)m_DatasetToDisplay.DatasetHeader;
			// Only the CConstStoreMode_Range store mode counts as a log dataset here.
			fLogValues = dshCON.StoreRange == teNBM.CConstStoreMode_Range ? true : false;
			labelCaptionDGV1.Text = CValuesHelpers.GetTableCaptionC1(dshCON);
			ShowLabelCaptionDGV1();
			// This second caption gets its text now but is placed and shown only for log datasets,
			// further down.
			labelCaptionDGV1a.Text = CValuesHelpers.GetTableCaptionC1a();

			// j first holds the number of used columns: 3 by default, 4 for a log dataset, and up
			// to 2 or 3 more for GPS. It is reused later as the row index.
			j = 3;
			string[] asCaptions = CValuesHelpers.GetColumnCaptionStringsC1(
				dshCON, fLogValues, fGPSDataVisible);
			//set column headers
			DoColumnHeader(ref Column101, asCaptions[0], 50, DataGridViewContentAlignment.MiddleLeft);
			DoColumnHeader(ref Column102, asCaptions[1], 160, DataGridViewContentAlignment.MiddleLeft);
			DoColumnHeader(ref Column103, asCaptions[2], 110, DataGridViewContentAlignment.MiddleRight);

			// A log dataset has one extra 70-pixel column at index 3, which moves the GPS columns
			// to indexes 4 to 6. Otherwise the GPS columns are 3 to 5.
			if (fLogValues)
			{//log dataset
				DoColumnHeader(ref Column104, asCaptions[3], 70, DataGridViewContentAlignment.MiddleCenter);
				j = 4;
				//GPS data position
				if (fGPSDataVisible)
				{
					DoColumnHeader(ref Column105, asCaptions[4], 95, DataGridViewContentAlignment.MiddleRight);
					DoColumnHeader(ref Column106, asCaptions[5], 95, DataGridViewContentAlignment.MiddleRight);
					j = 6;
					if (dshCON.HasValidGPSAltitude)
					{
						DoColumnHeader(ref Column107, asCaptions[6], 95, DataGridViewContentAlignment.MiddleRight);
						j = 7;
					}
				}
			}
			else
			{//lin dataset
				//GPS data position
				if (fGPSDataVisible)
				{
					DoColumnHeader(ref Column104, asCaptions[3], 95, DataGridViewContentAlignment.MiddleRight);
					DoColumnHeader(ref Column105, asCaptions[4], 95, DataGridViewContentAlignment.MiddleRight);
					j = 5;
					if (dshCON.HasValidGPSAltitude)
					{
						DoColumnHeader(ref Column106, asCaptions[5], 95, DataGridViewContentAlignment.MiddleRight);
						j = 6;
					}
				}
			}
			//this dataset doesn't need columns no more
			n = dataGridView1.ColumnCount - 1;
			// Hides everything from the first unused index up to just before ColumnEmpty1.
			for (i = j; i < n; i++)
				dataGridView1.Columns[i].Visible = false;

			if (fLogValues)
			{
				// The extra caption starts where column 3 begins: the grid's left edge plus the
				// widths of the first three columns. With the grid at X 18 and widths 50, 160 and
				// 110, that is 338.
				int nX = dataGridView1.Location.X + Column101.Width + Column102.Width + Column103.Width;
				labelCaptionDGV1a.Location = new System.Drawing.Point(nX, labelCaptionDGV1a.Location.Y);
				labelCaptionDGV1a.Visible = true;
			}

			// Repaints with the new layout before the values are built and the rows added.
			Refresh();
			//set rows
			byte[][] byColor;
			string[][] sValues = CValuesHelpers.GetColumnValueStringsC1(
				dshCON, m_DatasetToDisplay.SubDatasets, fLogValues,
				out byColor, fGPSDataVisible);
			// i counts the rows added, so it reaches 300 right after the 300th row (j == 299). At
			// that point the grid is fitted and repainted once.
			i = 0;
			int nRowHeight = -1;
			for (j = 0; j < sValues.Length; j++)
			{
				nRow = dataGridView1.Rows.Add(sValues[j]);
				//time measurement lets try to get only the right row.
				if (nRowHeight < 0)
					nRowHeight = AutoRowHeightHelper(nRow, dataGridView1);
				nHeight += nRowHeight;
				// Flags here start at grid column 2.
				for (int c = 0; c < byColor[j].Length; c++)
					if (byColor[j][c] == CValuesHelpers.SignalOD)
						dataGridView1[c + 2, nRow].Style.ForeColor = System.Drawing.Color.Red;
				i++;
				if (i == 300)
				{
					//make window visible time measurement lets try to get only the right row.
					SetDGV1ToMaxPossibleHeight(nHeight);
					dataGridView1.Refresh();
				}
			}
			// The final fit includes all rows, whatever was shown at the 300-row point.
			SetDGV1ToMaxPossibleHeight(nHeight);
		}


		//--------------------
		//method DisplayDatasetLFM
		//--------------------
		void DisplayDatasetLFM()
		{
			// This dataset type has seven fixed columns and doubled rows, as in N1.
			int nHeight = dataGridView1.ColumnHeadersHeight;

			int i, n, nRow;
			//prepare data
			CDatasetHeaderLFM dshLFM = (CDatasetHeaderLFM)m_DatasetToDisplay.DatasetHeader;

			i = 0;
			string[] asCaptions = CValuesHelpers.GetColumnCaptionStringsLFM(dshLFM);
			//set column headers
			DoColumnHeader(ref Column101, asCaptions[i++], 100, DataGridViewContentAlignment.MiddleLeft);
			DoColumnHeader(ref Column102, asCaptions[i++], 110, DataGridViewContentAlignment.MiddleRight);
			DoColumnHeader(ref Column103, asCaptions[i++], 110, DataGridViewContentAlignment.MiddleRight);
			DoColumnHeader(ref Column104, asCaptions[i++], 110, DataGridViewContentAlignment.MiddleRight);
			DoColumnHeader(ref Column105, asCaptions[i++], 110, DataGridViewContentAlignment.MiddleRight);
			DoColumnHeader(ref Column106, asCaptions[i++], 110, DataGridViewContentAlignment.MiddleRight);
			DoColumnHeader(ref Column107, asCaptions[i++], 110, DataGridViewContentAlignment.MiddleRight);
			//this dataset doesn't need columns no more
			n = dataGridView1.ColumnCount - 1;
			// The loop continues from i = 7, left there by the headers, and hides columns 7 to 12.
			for (; i < n; i++)
				dataGridView1.Columns[i].Visible = false;

			//set rows
			byte[][] byColor;
			string[][] sValues = CValuesHelpers.GetColumnValueStringsLFM(
				dshLFM, out byColor);
			for (int j = 0; j < sValues.Length; j++)
			{
				nRow = dataGridView1.Rows.Add(sValues[j]);
				dataGridView1.AutoResizeRow(nRow);
				dataGridView1.Rows[nRow].Height = 2 * dataGridView1.Rows[nRow].Height;
				nHeight += dataGridView1.Rows[nRow].Height;
				// Flag i colors grid column i+1, after the label column.
				for (i = 0; i < byColor[j].Length; i++)
					if (byColor[j][i] == CValuesHelpers.SignalOD)
						dataGridView1[i + 1, nRow].Style.ForeColor = System.Drawing.Color.Red;
			}
			SetDGV1ToMaxPossibleHeight(nHeight);
		}


		//--------------------
		//method DisplayDatasetLF3
		//--------------------
		void DisplayDatasetLF3()
		{
			// Same as LFM, with this type's own captions and values.
			int nHeight = dataGridView1.ColumnHeadersHeight;

			int i, n, nRow;
			//prepare data
			CDatasetHeaderLF3 dshLF3 = (CDatasetHeaderLF3)m_DatasetToDisplay.DatasetHeader;

			i = 0;
			string[] asCaptions = CValuesHelpers.GetColumnCaptionStringsLF3(dshLF3);
			//set column headers
			DoColumnHeader(ref Column101, asCaptions[i++], 100, DataGridViewContentAlignment.MiddleLeft);
			DoColumnHeader(ref Column102, asCaptions[i++], 110, DataGridViewContentAlignment.MiddleRight);
			DoColumnHeader(ref Column103, asCaptions[i++], 110, DataGridViewContentAlignment.MiddleRight);
			DoColumnHeader(ref Column104, asCaptions[i++], 110, DataGridViewContentAlignment.MiddleRight);
			DoColumnHeader(ref Column105, asCaptions[i++], 110, DataGridViewContentAlignment.MiddleRight);
			DoColumnHeader(ref Column106, asCaptions[i++], 110, DataGridViewContentAlignment.MiddleRight);
			DoColumnHeader(ref Column107, asCaptions[i++], 110, DataGridViewContentAlignment.MiddleRight);
			//this dataset doesn't need columns no more
			n = dataGridView1.ColumnCount - 1;
			// This loop also continues from i = 7.
			for (; i < n; i++)
				dataGridView1.Columns[i].Visible = false;

			//set rows
			byte[][] byColor;
			string[][] sValues = CValuesHelpers.GetColumnValueStringsLF3(
				dshLF3, out byColor);
			for (int j = 0; j < sValues.Length; j++)
			{
				nRow = dataGridView1.Rows.Add(sValues[j]);
				dataGridView1.AutoResizeRow(nRow);
				dataGridView1.Rows[nRow].Height = 2 * dataGridView1.Rows[nRow].Height;
				nHeight += dataGridView1.Rows[nRow].Height;
				for (i = 0; i < byColor[j].Length; i++)
					if (byColor[j][i] == CValuesHelpers.SignalOD)
						dataGridView1[i + 1, nRow].Style.ForeColor = System.Drawing.Color.Red;
			}
			SetDGV1ToMaxPossibleHeight(nHeight);
		}

		//--------------------
		//method DisplayDatasetLFS
		//--------------------
		void DisplayDatasetLFS()
		{
			// The layout follows T1, except that columns 1 and 2 are right-aligned.
			int nHeight = dataGridView1.ColumnHeadersHeight;

			int i, n;
			bool fGPSDataVisible = false;
			//prepare data
			CDatasetHeaderLFS dshLFS = (CDatasetHeaderLFS)m_DatasetToDisplay.DatasetHeader;
			// The caption counts the subdatasets of this dataset.
			labelCaptionDGV1.Text = CValuesHelpers.GetTableCaptionLFS(dshLFS, m_DatasetToDisplay.SubDatasets.Count);
			ShowLabelCaptionDGV1();

			int ccol = 0;
			string[] asCaptions = CValuesHelpers.GetColumnCaptionStringsLFS(
				dshLFS, fGPSDataVisible);
			//set column headers
			DoColumnHeader(ref m_aDGV1Columns[ccol], asCaptions[ccol++], 50, DataGridViewContentAlignment.MiddleLeft);
			DoColumnHeader(ref m_aDGV1Columns[ccol], asCaptions[ccol++], 160, DataGridViewContentAlignment.MiddleRight);
			DoColumnHeader(ref m_aDGV1Columns[ccol], asCaptions[ccol++], 110, DataGridViewContentAlignment.MiddleRight);
			if (fGPSDataVisible)
			{
				DoColumnHeader(ref m_aDGV1Columns[ccol], asCaptions[ccol++], 95, DataGridViewContentAlignment.MiddleRight);
				DoColumnHeader(ref m_aDGV1Columns[ccol], asCaptions[ccol++], 95, DataGridViewContentAlignment.MiddleRight);

				if (dshLFS.HasValidGPSAltitude)
					DoColumnHeader(ref m_aDGV1Columns[ccol], asCaptions[ccol++], 95, DataGridViewContentAlignment.MiddleRight);
			}
			//this dataset doesn't need columns no more
			n = dataGridView1.ColumnCount - 1;
			for (i = ccol; i < n; i++)
				dataGridView1.Columns[i].Visible = false;

			//set rows
			byte[][] byColor;
			string[][] sValues = CValuesHelpers.GetColumnValueStringsLFS(
				dshLFS, m_DatasetToDisplay.SubDatasets,
				out byColor, fGPSDataVisible);
			int nRow, nRowHeight = -1;
			for (int j = 0; j < sValues.Length; j++)
			{
				nRow = dataGridView1.Rows.Add(sValues[j]);
				// Only the first row is fitted; its height is used for every row.
				if (nRowHeight < 0)
					nRowHeight = AutoRowHeightHelper(nRow, dataGridView1);
				nHeight += nRowHeight;
				// Flags here start at grid column 3.
				for (i = 0; i < byColor[j].Length; i++)
					if (byColor[j][i] == CValuesHelpers.SignalOD)
						dataGridView1[i + 3, nRow].Style.ForeColor = System.Drawing.Color.Red;
			}
			SetDGV1ToMaxPossibleHeight(nHeight);
		}

		//--------------------
		//method DisplayDatasetLFST
		//--------------------
		void DisplayDatasetLFST()
		{
			// The same column layout as LFS, used for fine type LFP.
			int nHeight = dataGridView1.ColumnHeadersHeight;

			int i, n;
			bool fGPSDataVisible = false;
			//prepare data
			CDatasetHeaderLFST dshLFST = (CDatasetHeaderLFST)m_DatasetToDisplay.DatasetHeader;
			labelCaptionDGV1.Text = CValuesHelpers.GetTableCaptionLFST(dshLFST, m_DatasetToDisplay.SubDatasets.Count);
			ShowLabelCaptionDGV1();

			int ccol = 0;
			string[] asCaptions = CValuesHelpers.GetColumnCaptionStringsLFST(
				dshLFST, fGPSDataVisible);
			//set column headers
			DoColumnHeader(ref m_aDGV1Columns[ccol], asCaptions[ccol++], 50, DataGridViewContentAlignment.MiddleLeft);
			DoColumnHeader(ref m_aDGV1Columns[ccol], asCaptions[ccol++], 160, DataGridViewContentAlignment.MiddleRight);
			DoColumnHeader(ref m_aDGV1Columns[ccol], asCaptions[ccol++], 110, DataGridViewContentAlignment.MiddleRight);
			if (fGPSDataVisible)
			{
				DoColumnHeader(ref m_aDGV1Columns[ccol], asCaptions[ccol++], 95, DataGridViewContentAlignment.MiddleRight);
				DoColumnHeader(ref m_aDGV1Columns[ccol], asCaptions[ccol++], 95, DataGridViewContentAlignment.MiddleRight);

				if (dshLFST.HasValidGPSAltitude)
					DoColumnHeader(ref m_aDGV1Columns[ccol], asCaptions[ccol++], 95, DataGridViewContentAlignment.MiddleRight);
			}
			//this dataset doesn't need columns no more
			n = dataGridView1.ColumnCount - 1;
			for (i = ccol; i < n; i++)
				dataGridView1.Columns[i].Visible = false;

			//set rows
			byte[][] byColor;
			string[][] sValues = CValuesHelpers.GetColumnValueStringsLFST(
				dshLFST, m_DatasetToDisplay.SubDatasets,
				out byColor, fGPSDataVisible);

			// Only the first row is fitted. No cells are colored in this layout.
			int nRow, nRowHeight = -1;
			for (int j = 0; j < sValues.Length; j++)
			{
				nRow = dataGridView1.Rows.Add(sValues[j]);
				if (nRowHeight < 0)
					nRowHeight = AutoRowHeightHelper(nRow, dataGridView1);
				nHeight += nRowHeight;
			}
			SetDGV1ToMaxPossibleHeight(nHeight);
		}

		//--------------------
		//method DisplayDatasetLFT
		//--------------------
		void DisplayDatasetLFT()
		{
			// Four fixed columns, followed by the GPS columns when the options panel shows GPS.
			int nHeight = dataGridView1.ColumnHeadersHeight;

			int i, n, nRow;
			bool fGPSDataVisible = m_ViewOptions.GPSData == teNBM.GPSDataVisible ? true : false;
			//prepare data
			CDatasetHeaderLFT dshLFT = (CDatasetHeaderLFT)m_DatasetToDisplay.DatasetHeader;
			// The caption counts the subdatasets of this dataset.
			labelCaptionDGV1.Text = CValuesHelpers.GetTableCaptionLFT(dshLFT, m_DatasetToDisplay.SubDatasets.Count);
			ShowLabelCaptionDGV1();

			int ccol = 0;
			string[] asCaptions = CValuesHelpers.GetColumnCaptionStringsLFT(
				dshLFT, fGPSDataVisible);
			//set column headers
			DoColumnHeader(ref m_aDGV1Columns[ccol], asCaptions[ccol++], 50, DataGridViewContentAlignment.MiddleLeft);
			DoColumnHeader(ref m_aDGV1Columns[ccol], asCaptions[ccol++], 160, DataGridViewContentAlignment.MiddleRight);
			DoColumnHeader(ref m_aDGV1Columns[ccol], asCaptions[ccol++], 110, DataGridViewContentAlignment.MiddleRight);
			DoColumnHeader(ref m_aDGV1Columns[ccol], asCaptions[ccol++], 110, DataGridViewContentAlignment.MiddleRight);
			if (fGPSDataVisible)
			{
				DoColumnHeader(ref m_aDGV1Columns[ccol], asCaptions[ccol++], 95, DataGridViewContentAlignment.MiddleRight);
				DoColumnHeader(ref m_aDGV1Columns[ccol], asCaptions[ccol++], 95, DataGridViewContentAlignment.MiddleRight);

				if (dshLFT.HasValidGPSAltitude)
					DoColumnHeader(ref m_aDGV1Columns[ccol], asCaptions[ccol++], 95, DataGridViewContentAlignment.MiddleRight);
			}
			//this dataset doesn't need columns no more
			n = dataGridView1.ColumnCount - 1;
			for (i = ccol; i < n; i++)
				dataGridView1.Columns[i].Visible = false;

			//set rows
			byte[][] byColor;
			string[][] sValues = CValuesHelpers.GetColumnValueStringsLFT(
				dshLFT, m_DatasetToDisplay.SubDatasets,
				out byColor, fGPSDataVisible);

			int nRowHeight = -1;
			for (int j = 0; j < sValues.Length; j++)
			{
				nRow = dataGridView1.Rows.Add(sValues[j]);
				if (nRowHeight < 0)
					nRowHeight = AutoRowHeightHelper(nRow, dataGridView1);
				nHeight += nRowHeight;
				// Flags here start at grid column 2.
				for (i = 0; i < byColor[j].Length; i++)
					if (byColor[j][i] == CValuesHelpers.SignalOD)
						dataGridView1[i + 2, nRow].Style.ForeColor = System.Drawing.Color.Red;
			}
			SetDGV1ToMaxPossibleHeight(nHeight);
		}


		//--------------------
		//method DisplayDatasetWPV
		//--------------------
		void DisplayDatasetWPV()
		{
			// Four fixed columns with doubled rows, as in N1. Column 1 is left-aligned here.
			int nHeight = dataGridView1.ColumnHeadersHeight;

			int i, n, nRow;
			//prepare data
			CDatasetHeaderWPV dshWPV = (CDatasetHeaderWPV)m_DatasetToDisplay.DatasetHeader;
			// This caption is built from the header alone, without a subdataset count.
			labelCaptionDGV1.Text = CValuesHelpers.GetTableCaptionWPV(dshWPV);
			ShowLabelCaptionDGV1();

			string[] asCaptions = CValuesHelpers.GetColumnCaptionStringsWPV(dshWPV);
			//set column headers
			DoColumnHeader(ref Column101, asCaptions[0], 100, DataGridViewContentAlignment.MiddleLeft);
			DoColumnHeader(ref Column102, asCaptions[1], 110, DataGridViewContentAlignment.MiddleLeft);
			DoColumnHeader(ref Column103, asCaptions[2], 110, DataGridViewContentAlignment.MiddleRight);
			DoColumnHeader(ref Column104, asCaptions[3], 110, DataGridViewContentAlignment.MiddleRight);
			//this dataset doesn't need columns no more
			n = dataGridView1.ColumnCount - 1;
			// Hides columns 4 to 12.
			for (i = 4; i < n; i++)
				dataGridView1.Columns[i].Visible = false;

			//set rows
			byte[][] byColor;
			string[][] sValues = CValuesHelpers.GetColumnValueStringsWPV(
				dshWPV, out byColor);

			for (int j = 0; j < sValues.Length; j++)
			{
				nRow = dataGridView1.Rows.Add(sValues[j]);
				dataGridView1.AutoResizeRow(nRow);
				// Each row is fitted and then doubled, and the doubled height goes into the sum.
				dataGridView1.Rows[nRow].Height = 2 * dataGridView1.Rows[nRow].Height;
				nHeight += dataGridView1.Rows[nRow].Height;
				for (i = 0; i < byColor[j].Length; i++)
					if (byColor[j][i] == CValuesHelpers.SignalOD)
						dataGridView1[i + 1, nRow].Style.ForeColor = System.Drawing.Color.Red;
			}
			SetDGV1ToMaxPossibleHeight(nHeight);
		}

		//--------------------
		//method DisplayDatasetWPH
		//--------------------
		void DisplayDatasetWPH()
		{
			// Four fixed columns, one row per subdataset, each counted at the first row's height.
			int nHeight = dataGridView1.ColumnHeadersHeight;

			int i, n, nRow;
			bool fGPSDataVisible = false;
			//prepare data
			CDatasetHeaderWPH dshWPH = (CDatasetHeaderWPH)m_DatasetToDisplay.DatasetHeader;
			labelCaptionDGV1.Text = CValuesHelpers.GetTableCaptionWPH(dshWPH, m_DatasetToDisplay.SubDatasets.Count);
			ShowLabelCaptionDGV1();

			int ccol = 0;
			string[] asCaptions = CValuesHelpers.GetColumnCaptionStringsWPH(
				dshWPH, fGPSDataVisible);
			//set column headers
			DoColumnHeader(ref m_aDGV1Columns[ccol], asCaptions[ccol++], 50, DataGridViewContentAlignment.MiddleLeft);
			DoColumnHeader(ref m_aDGV1Columns[ccol], asCaptions[ccol++], 160, DataGridViewContentAlignment.MiddleLeft);
			DoColumnHeader(ref m_aDGV1Columns[ccol], asCaptions[ccol++], 110, DataGridViewContentAlignment.MiddleRight);
			DoColumnHeader(ref m_aDGV1Columns[ccol], asCaptions[ccol++], 110, DataGridViewContentAlignment.MiddleRight);
			//this dataset doesn't need columns no more
			n = dataGridView1.ColumnCount - 1;
			// Hides columns 4 to 12.
			for (i = ccol; i < n; i++)
				dataGridView1.Columns[i].Visible = false;

			//set rows
			byte[][] byColor;
			string[][] sValues = CValuesHelpers.GetColumnValueStringsWPH(
				dshWPH, m_DatasetToDisplay.SubDatasets,
				out byColor, fGPSDataVisible);

			int nRowHeight = -1;
			for (int j = 0; j < sValues.Length; j++)
			{
				nRow = dataGridView1.Rows.Add(sValues[j]);
				if (nRowHeight < 0)
					nRowHeight = AutoRowHeightHelper(nRow, dataGridView1);
				nHeight += nRowHeight;
				// Flags here start at grid column 3.
				for (i = 0; i < byColor[j].Length; i++)
					if (byColor[j][i] == CValuesHelpers.SignalOD)
						dataGridView1[i + 3, nRow].Style.ForeColor = System.Drawing.Color.Red;
			}
			SetDGV1ToMaxPossibleHeight(nHeight);
		}

		#endregion methods

		#region eventhandlers

		//--------------------
		//method ViewOptions_UnitChanged
		//--------------------
		void ViewOptions_UnitChanged(Object sender, EventArgs e)
		{
			// Ignored while the view is inactive or empty. The header is not updated then either,
			// so a change made meanwhile is not carried over.
			if (m_fActive && m_DatasetToDisplay != null)
			{
				// The new unit goes into the header first, so CValuesHelpers formats the rebuilt
				// values with it.
				m_DatasetToDisplay.DatasetHeader.TempUnit = m_ViewOptions.Unit;
				// This calls DisplayDatasetHelper directly, skipping DisplayDataset's copying of
				// header settings into the options panel that has just been edited.
				DisplayDatasetHelper();
				// The tables now reflect the header, so no further rebuild is pending.
				m_fSomethingHasChanged = false;
			}
		}

		//--------------------
		//method ViewOptions_NumberFormatChanged
		//--------------------
		void ViewOptions_NumberFormatChanged(Object sender, EventArgs e)
		{
			// Works like the unit handler, but for the results number format.
			if (m_fActive && m_DatasetToDisplay != null)
			{
				m_DatasetToDisplay.DatasetHeader.TempResultsFormat = m_ViewOptions.NumberFormat;
				DisplayDatasetHelper();
				m_fSomethingHasChanged = false;
			}
		}

		//--------------------
		//method ViewOptions_GPSDataChanged
		//--------------------
		void ViewOptions_GPSDataChanged(Object sender, EventArgs e)
		{
			// The choice is stored in the application-wide setting even when the view is inactive,
			// so DisplayDataset picks it up later.
			if (m_ViewOptions.GPSData == teNBM.GPSDataVisible)
				CApplicationSettings.GPSDataSubDatasetsVisible = true;
			else
				CApplicationSettings.GPSDataSubDatasetsVisible = false;

			// This rebuilds at once when active, but leaves m_fSomethingHasChanged as it is.
			if (m_fActive && m_DatasetToDisplay != null)
				DisplayDatasetHelper();
		}

		//--------------------
		//method HandleMeasValuesChanges
		//--------------------
		void HandleMeasValuesChanges(EventArgs e)
		{
			// The zoom notice is updated at once; the table itself waits for the next
			// DisplayDataset.
			if (m_DatasetToDisplay != null)
				labelDSZoomed.Visible = m_DatasetToDisplay.DatasetHeader.TempZoomed;
			m_fSomethingHasChanged = true;
		}

		//--------------------
		//method HandleYMinMaxChanged
		//--------------------
		void HandleYMinMaxChanged(EventArgs e)
		{
			// Only the zoom notice changes; the table is not marked for rebuild.
			if (m_DatasetToDisplay != null)
				labelDSZoomed.Visible = m_DatasetToDisplay.DatasetHeader.TempZoomed;
		}

		//--------------------
		//method HandleGraphResultsDisplayChanging
		//--------------------
		void HandleGraphResultsDisplayChanging(EventArgs e)
		{
			// Together with HandleGraphResultsDisplayChanged, this marks a rebuild whenever the
			// header's TempGraphResultsDisplay is Logging_RMS_Values, Mean, Maximum or Minimum at
			// the time either event fires.
			if (m_DatasetToDisplay != null)
				if (m_DatasetToDisplay.DatasetHeader.TempGraphResultsDisplay == teNBM.Logging_RMS_Values ||
					m_DatasetToDisplay.DatasetHeader.TempGraphResultsDisplay == teNBM.Mean ||
					m_DatasetToDisplay.DatasetHeader.TempGraphResultsDisplay == teNBM.Maximum ||
					m_DatasetToDisplay.DatasetHeader.TempGraphResultsDisplay == teNBM.Minimum)
					m_fSomethingHasChanged = true;

		}

		//--------------------
		//method HandleGraphResultsDisplayChanged
		//--------------------
		void HandleGraphResultsDisplayChanged(EventArgs e)
		{
			// This runs the same four-mode test as the Changing handler, against the header's
			// value at this event.
			if (m_DatasetToDisplay != null)
				if (m_DatasetToDisplay.DatasetHeader.TempGraphResultsDisplay == teNBM.Logging_RMS_Values ||
					m_DatasetToDisplay.DatasetHeader.TempGraphResultsDisplay == teNBM.Mean ||
					m_DatasetToDisplay.DatasetHeader.TempGraphResultsDisplay == teNBM.Maximum ||
					m_DatasetToDisplay.DatasetHeader.TempGraphResultsDisplay == teNBM.Minimum)
					m_fSomethingHasChanged = true;

		}

		//--------------------
		//method HandleDateTimeChanges
		//--------------------
		void HandleDateTimeChanges(EventArgs e)
		{
			if (m_DatasetToDisplay != null)
			{
				// Date and time formats mark a rebuild only for datasets with subdatasets, or for
				// a header whose DatasetType is HRM.
				if (m_DatasetToDisplay.SubDatasets.Count > 0 ||
				    m_DatasetToDisplay.DatasetHeader.DatasetType == teNBM.HRM)
					m_fSomethingHasChanged = true;
			}
		}

		//--------------------
		//method HandleGPSValuesChanges
		//--------------------
        void HandleGPSValuesChanges(EventArgs e)
		{
			// GPS format or height changes matter only when there are subdatasets and the GPS
			// columns are shown.
			if (m_DatasetToDisplay != null)
				if (m_DatasetToDisplay.SubDatasets.Count > 0 &&
					m_ViewOptions.GPSData == teNBM.GPSDataVisible)
					m_fSomethingHasChanged = true;
		}

		//--------------------
		//method HScrollBar_VisibleChanged
		//--------------------
		void HScrollBar_VisibleChanged(object sender, EventArgs e)
		{
			// Registered in the constructor for the HScrollBar children of both grids; any other
			// sender is ignored.
			HScrollBar hsb = sender as HScrollBar;
			if (hsb == null)
				return;

			// When a horizontal bar appears, the grid's preferred height grows by the bar's height
			// so its rows stay visible without a vertical bar. When it hides, the same amount is
			// taken off again.
			if (hsb.Visible)
			{//avoid vertical scroll bar because of scroll bar
			 //modify preferred height
				if (hsb.Parent == dataGridView1)
					m_nPreferredDGV1Height += hsb.Height;
				else
					m_nPreferredDGV2Height += hsb.Height;
			}
			else
			{
				if (hsb.Parent == dataGridView1)
					m_nPreferredDGV1Height -= hsb.Height;
				else
					m_nPreferredDGV2Height -= hsb.Height;
			}
			// The next height fit at preferred size sees this flag, assigns the adjusted height
			// and clears it.
			m_fHScrollBarHasModifiedHeight = true;
		}

		//--------------------
		//method dataGridView_SizeChanged
		//--------------------
		void dataGridView_SizeChanged(object sender, EventArgs e)
		{
			// Both grids share this handler. It keeps the last column as a filler that spans the
			// width left over after the other visible columns.
			DataGridView dgv = sender as DataGridView;
			if (dgv == null)
				return;

			// Hidden grids are skipped, and their filler width is set the next time they resize
			// while visible.
			if (!dgv.Visible)
				return;

			DataGridViewTextBoxColumn dgvColumnEmpty;
			if (dgv == dataGridView1)
				dgvColumnEmpty = ColumnEmpty1;
			else
				dgvColumnEmpty = ColumnEmpty2;

			//determine width of all visible columns but the ColumnEmpty
			int nVisibleColsWidth = 0;
			// The sum includes the filler itself, which is then taken off again.
			int n = dgv.ColumnCount;
			for (int j = 0; j < n; j++)
				if (dgv.Columns[j].Visible)
					nVisibleColsWidth += dgv.Columns[j].Width;
			nVisibleColsWidth -= dgvColumnEmpty.Width;
			//determine new width for ColumnEmpty
			int nWidth = dgv.Width - nVisibleColsWidth - 3;
			// The new width is the grid width minus the other visible columns minus 3 pixels. For
			// example, a 760-pixel grid with 50, 160 and 110 visible gives 437. If nothing is
			// left, the filler falls back to its MinimumWidth.
			if (nWidth > 0)
				dgvColumnEmpty.Width = nWidth;
			else
				dgvColumnEmpty.Width = dgvColumnEmpty.MinimumWidth;
		}

		//--------------------
		//method TaskViewValuesBase_SizeChanged
		//--------------------
		private void TaskViewValuesBase_SizeChanged(object sender, EventArgs e)
		{
			// On each resize the stored preferred heights are fitted again. Grid 1 goes first
			// because grid 2's position depends on grid 1's bottom.
			if (dataGridView1.Visible)
				SetDGV1ToMaxPossibleHeight(m_nPreferredDGV1Height);
			if (dataGridView2.Visible)
				SetDGV2ToMaxPossibleHeightLocation(m_nPreferredDGV2Height);
		}

		#endregion eventhandlers

		#region designer

		#region Component Designer generated code

		/// <summary> 
		/// Clean up any resources being used. 
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			// components is disposed only when this call comes from Dispose(), not from a
			// finalizer.
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			if (disposing)
			{
				// These static CSharedObjects events would otherwise keep this control referenced
				// after disposal. They mirror the registrations in RegisterToEvents.
				CSharedObjects.TimeFormatChanged -= HandleDateTimeChanges;
				CSharedObjects.DateFormatChanged -= HandleDateTimeChanges;
				CSharedObjects.GPSFormatChanged -= HandleGPSValuesChanges;
				CSharedObjects.GPSHeightChanged -= HandleGPSValuesChanges;
			}
			// The base cleanup runs last, after this class has released its own subscriptions.
			base.Dispose(disposing);
		}

		#region Windows Form Designer generated code
		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			DataGridViewCellStyle dataGridViewCellStyle1 = new DataGridViewCellStyle();
			DataGridViewCellStyle dataGridViewCellStyle2 = new DataGridViewCellStyle();
			DataGridViewCellStyle dataGridViewCellStyle3 = new DataGridViewCellStyle();
			DataGridViewCellStyle dataGridViewCellStyle4 = new DataGridViewCellStyle();
			this.dataGridView1 = new System.Windows.Forms.DataGridView();
			this.dataGridView2 = new System.Windows.Forms.DataGridView();
			this.Column201 = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.Column202 = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.Column203 = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.Column204 = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.Column205 = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.Column206 = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.ColumnEmpty2 = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.labelCaptionDGV1 = new System.Windows.Forms.Label();
			this.labelCaptionDGV2 = new System.Windows.Forms.Label();
			this.labelCaptionDGV1a = new System.Windows.Forms.Label();
			this.labelDSZoomed = new System.Windows.Forms.Label();
			this.Column101 = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.Column102 = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.Column103 = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.Column104 = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.Column105 = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.Column106 = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.Column107 = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.Column108 = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.Column109 = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.Column110 = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.Column111 = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.Column112 = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.Column113 = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.ColumnEmpty1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
			((System.ComponentModel.ISupportInitialize)(this.dataGridView1)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.dataGridView2)).BeginInit();
			this.SuspendLayout();
			// 
			// dataGridView1
			// 
			this.dataGridView1.AllowUserToAddRows = false;
			this.dataGridView1.AllowUserToDeleteRows = false;
			this.dataGridView1.AllowUserToResizeRows = false;
			this.dataGridView1.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
			this.dataGridView1.BackgroundColor = System.Drawing.Color.White;
			dataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
			dataGridViewCellStyle1.BackColor = System.Drawing.Color.LightGray;
			dataGridViewCellStyle1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			dataGridViewCellStyle1.ForeColor = System.Drawing.Color.Black;
			dataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.LightGray;
			dataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.Black;
			dataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
			this.dataGridView1.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle1;
			this.dataGridView1.ColumnHeadersHeight = 24;
			this.dataGridView1.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.Column101,
            this.Column102,
            this.Column103,
            this.Column104,
            this.Column105,
            this.Column106,
            this.Column107,
            this.Column108,
            this.Column109,
            this.Column110,
            this.Column111,
            this.Column112,
            this.Column113,
            this.ColumnEmpty1});
			dataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
			dataGridViewCellStyle2.BackColor = System.Drawing.Color.White;
			dataGridViewCellStyle2.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			dataGridViewCellStyle2.ForeColor = System.Drawing.Color.Black;
			dataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.White;
			dataGridViewCellStyle2.SelectionForeColor = System.Drawing.Color.Black;
			dataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
			this.dataGridView1.DefaultCellStyle = dataGridViewCellStyle2;
			this.dataGridView1.EnableHeadersVisualStyles = false;
			this.dataGridView1.GridColor = System.Drawing.Color.DarkGray;
			this.dataGridView1.Location = new System.Drawing.Point(18, 155);
			this.dataGridView1.Name = "dataGridView1";
			this.dataGridView1.ReadOnly = true;
			this.dataGridView1.RowHeadersVisible = false;
			this.dataGridView1.RowTemplate.Height = 34;
			this.dataGridView1.ScrollBars = System.Windows.Forms.ScrollBars.None;
			this.dataGridView1.Size = new System.Drawing.Size(760, 150);
			this.dataGridView1.TabIndex = 4;
			this.dataGridView1.Visible = false;
			this.dataGridView1.SizeChanged += new System.EventHandler(this.dataGridView_SizeChanged);
			// 
			// dataGridView2
			// 
			this.dataGridView2.AllowUserToAddRows = false;
			this.dataGridView2.AllowUserToDeleteRows = false;
			this.dataGridView2.AllowUserToResizeRows = false;
			this.dataGridView2.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
			this.dataGridView2.BackgroundColor = System.Drawing.Color.White;
			dataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
			dataGridViewCellStyle3.BackColor = System.Drawing.Color.LightGray;
			dataGridViewCellStyle3.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			dataGridViewCellStyle3.ForeColor = System.Drawing.Color.Black;
			dataGridViewCellStyle3.SelectionBackColor = System.Drawing.Color.LightGray;
			dataGridViewCellStyle3.SelectionForeColor = System.Drawing.Color.Black;
			dataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
			this.dataGridView2.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle3;
			this.dataGridView2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing;
			this.dataGridView2.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.Column201,
            this.Column202,
            this.Column203,
            this.Column204,
            this.Column205,
            this.Column206,
            this.ColumnEmpty2});
			dataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
			dataGridViewCellStyle4.BackColor = System.Drawing.Color.White;
			dataGridViewCellStyle4.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			dataGridViewCellStyle4.ForeColor = System.Drawing.Color.Black;
			dataGridViewCellStyle4.SelectionBackColor = System.Drawing.Color.White;
			dataGridViewCellStyle4.SelectionForeColor = System.Drawing.Color.Black;
			dataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
			this.dataGridView2.DefaultCellStyle = dataGridViewCellStyle4;
			this.dataGridView2.EnableHeadersVisualStyles = false;
			this.dataGridView2.GridColor = System.Drawing.Color.DarkGray;
			this.dataGridView2.Location = new System.Drawing.Point(18, 358);
			this.dataGridView2.Name = "dataGridView2";
			this.dataGridView2.ReadOnly = true;
			this.dataGridView2.RowHeadersVisible = false;
			this.dataGridView2.RowTemplate.Height = 24;
			this.dataGridView2.ScrollBars = System.Windows.Forms.ScrollBars.None;
			this.dataGridView2.Size = new System.Drawing.Size(760, 119);
			this.dataGridView2.TabIndex = 5;
			this.dataGridView2.Visible = false;
			this.dataGridView2.SizeChanged += new System.EventHandler(this.dataGridView_SizeChanged);
			// 
			// Column201
			// 
			this.Column201.HeaderText = "Column201";
			this.Column201.Name = "Column201";
			this.Column201.ReadOnly = true;
			this.Column201.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
			// 
			// Column202
			// 
			this.Column202.HeaderText = "Column202";
			this.Column202.Name = "Column202";
			this.Column202.ReadOnly = true;
			this.Column202.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
			// 
			// Column203
			// 
			this.Column203.HeaderText = "Column203";
			this.Column203.Name = "Column203";
			this.Column203.ReadOnly = true;
			this.Column203.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
			// 
			// Column204
			// 
			this.Column204.HeaderText = "Column204";
			this.Column204.Name = "Column204";
			this.Column204.ReadOnly = true;
			this.Column204.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
			// 
			// Column205
			// 
			this.Column205.HeaderText = "Column205";
			this.Column205.Name = "Column205";
			this.Column205.ReadOnly = true;
			this.Column205.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
			// 
			// Column206
			// 
			this.Column206.HeaderText = "Column206";
			this.Column206.Name = "Column206";
			this.Column206.ReadOnly = true;
			this.Column206.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
			// 
			// ColumnEmpty2
			// 
			this.ColumnEmpty2.HeaderText = "";
			this.ColumnEmpty2.Name = "ColumnEmpty2";
			this.ColumnEmpty2.ReadOnly = true;
			this.ColumnEmpty2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
			// 
			// labelCaptionDGV1
			// 
			this.labelCaptionDGV1.AutoSize = true;
			this.labelCaptionDGV1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.labelCaptionDGV1.Location = new System.Drawing.Point(15, 155);
			this.labelCaptionDGV1.Name = "labelCaptionDGV1";
			this.labelCaptionDGV1.Size = new System.Drawing.Size(110, 13);
			this.labelCaptionDGV1.TabIndex = 6;
			this.labelCaptionDGV1.Text = "labelCaptionDGV1";
			this.labelCaptionDGV1.Visible = false;
			// 
			// labelCaptionDGV2
			// 
			this.labelCaptionDGV2.AutoSize = true;
			this.labelCaptionDGV2.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.labelCaptionDGV2.Location = new System.Drawing.Point(15, 342);
			this.labelCaptionDGV2.Name = "labelCaptionDGV2";
			this.labelCaptionDGV2.Size = new System.Drawing.Size(110, 13);
			this.labelCaptionDGV2.TabIndex = 7;
			this.labelCaptionDGV2.Text = "labelCaptionDGV2";
			this.labelCaptionDGV2.Visible = false;
			// 
			// labelCaptionDGV1a
			// 
			this.labelCaptionDGV1a.AutoSize = true;
			this.labelCaptionDGV1a.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.labelCaptionDGV1a.Location = new System.Drawing.Point(194, 155);
			this.labelCaptionDGV1a.Name = "labelCaptionDGV1a";
			this.labelCaptionDGV1a.Size = new System.Drawing.Size(117, 13);
			this.labelCaptionDGV1a.TabIndex = 8;
			this.labelCaptionDGV1a.Text = "labelCaptionDGV1a";
			this.labelCaptionDGV1a.Visible = false;
			// 
			// labelDSZoomed
			// 
			this.labelDSZoomed.AutoSize = true;
			this.labelDSZoomed.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.labelDSZoomed.ForeColor = System.Drawing.Color.Red;
			this.labelDSZoomed.Location = new System.Drawing.Point(15, 134);
			this.labelDSZoomed.Name = "labelDSZoomed";
			this.labelDSZoomed.Size = new System.Drawing.Size(96, 13);
			this.labelDSZoomed.TabIndex = 9;
			this.labelDSZoomed.Text = "labelDSZoomed";
			this.labelDSZoomed.Visible = false;
			// 
			// Column101
			// 
			this.Column101.HeaderText = "Column101";
			this.Column101.Name = "Column101";
			this.Column101.ReadOnly = true;
			this.Column101.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
			// 
			// Column102
			// 
			this.Column102.HeaderText = "Column102";
			this.Column102.Name = "Column102";
			this.Column102.ReadOnly = true;
			this.Column102.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
			// 
			// Column103
			// 
			this.Column103.HeaderText = "Column103";
			this.Column103.Name = "Column103";
			this.Column103.ReadOnly = true;
			this.Column103.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
			// 
			// Column104
			// 
			this.Column104.HeaderText = "Column104";
			this.Column104.Name = "Column104";
			this.Column104.ReadOnly = true;
			this.Column104.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
			// 
			// Column105
			// 
			this.Column105.HeaderText = "Column105";
			this.Column105.Name = "Column105";
			this.Column105.ReadOnly = true;
			this.Column105.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
			// 
			// Column106
			// 
			this.Column106.HeaderText = "Column106";
			this.Column106.Name = "Column106";
			this.Column106.ReadOnly = true;
			this.Column106.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
			// 
			// Column107
			// 
			this.Column107.HeaderText = "Column107";
			this.Column107.Name = "Column107";
			this.Column107.ReadOnly = true;
			this.Column107.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
			// 
			// Column108
			// 
			this.Column108.HeaderText = "Column108";
			this.Column108.Name = "Column108";
			this.Column108.ReadOnly = true;
			this.Column108.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
			// 
			// Column109
			// 
			this.Column109.HeaderText = "Column109";
			this.Column109.Name = "Column109";
			this.Column109.ReadOnly = true;
			this.Column109.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
			// 
			// Column110
			// 
			this.Column110.HeaderText = "Column110";
			this.Column110.Name = "Column110";
			this.Column110.ReadOnly = true;
			this.Column110.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
			// 
			// Column111
			// 
			this.Column111.HeaderText = "Column111";
			this.Column111.Name = "Column111";
			this.Column111.ReadOnly = true;
			this.Column111.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
			// 
			// Column112
			// 
			this.Column112.HeaderText = "Column112";
			this.Column112.Name = "Column112";
			this.Column112.ReadOnly = true;
			this.Column112.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
			// 
			// Column113
			// 
			this.Column113.HeaderText = "Column113";
			this.Column113.Name = "Column113";
			this.Column113.ReadOnly = true;
			this.Column113.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
			// 
			// ColumnEmpty1
			// 
			this.ColumnEmpty1.HeaderText = "";
			this.ColumnEmpty1.Name = "ColumnEmpty1";
			this.ColumnEmpty1.ReadOnly = true;
			this.ColumnEmpty1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
			// 
			// TaskViewValuesBase
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.BackColor = System.Drawing.Color.Transparent;
			this.Controls.Add(this.labelDSZoomed);
			this.Controls.Add(this.labelCaptionDGV1a);
			this.Controls.Add(this.labelCaptionDGV2);
			this.Controls.Add(this.labelCaptionDGV1);
			this.Controls.Add(this.dataGridView2);
			this.Controls.Add(this.dataGridView1);
			this.Margin = new System.Windows.Forms.Padding(4);
			this.Name = "TaskViewValuesBase";
			this.SizeChanged += new System.EventHandler(this.TaskViewValuesBase_SizeChanged);
			this.Controls.SetChildIndex(this.dataGridView1, 0);
			this.Controls.SetChildIndex(this.dataGridView2, 0);
			this.Controls.SetChildIndex(this.labelCaptionDGV1, 0);
			this.Controls.SetChildIndex(this.labelCaptionDGV2, 0);
			this.Controls.SetChildIndex(this.labelCaptionDGV1a, 0);
			this.Controls.SetChildIndex(this.labelDSZoomed, 0);
			((System.ComponentModel.ISupportInitialize)(this.dataGridView1)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.dataGridView2)).EndInit();
			this.ResumeLayout(false);
			this.PerformLayout();

		}
		#endregion Windows Form Designer generated code

		#endregion Component Designer generated code

		/// <summary>
		/// dataGridView1 serves every dataset type. dataGridView2 is used only by the S1 layout,
		/// for subdatasets, and is positioned below grid 1 at run time.
		/// </summary>
		DataGridView dataGridView1;
		DataGridView dataGridView2;
		/// <summary>
		/// labelCaptionDGV1 sits above grid 1. Showing or hiding it through ShowLabelCaptionDGV1
		/// and HideLabelCaptionDGV1 moves the grid by the label height plus 3 pixels.
		/// </summary>
		Label labelCaptionDGV1;
		Label labelCaptionDGV2;
		/// <summary>
		/// labelCaptionDGV1a is a second caption above grid 1, used by C1 log datasets and placed
		/// at the start of column 3.
		/// </summary>
		Label labelCaptionDGV1a;
		/// <summary>
		/// Column201 to Column206 are grid 2's data columns, filled by the S1 layout's header
		/// helper.
		/// </summary>
		DataGridViewTextBoxColumn Column201;
		DataGridViewTextBoxColumn Column202;
		DataGridViewTextBoxColumn Column203;
		DataGridViewTextBoxColumn Column204;
		DataGridViewTextBoxColumn Column205;
		DataGridViewTextBoxColumn Column206;
		/// <summary>
		/// ColumnEmpty2 is grid 2's last column, which dataGridView_SizeChanged widens to fill the
		/// leftover width.
		/// </summary>
		DataGridViewTextBoxColumn ColumnEmpty2;
		/// <summary>
		/// labelDSZoomed is the red notice shown when the header reports TempZoomed. Its text is
		/// replaced in OnLoad by the dictionary entry found under its designer text.
		/// </summary>
		Label labelDSZoomed;
		/// <summary>
		/// Column101 to Column113 are grid 1's data columns, also reachable by index through
		/// m_aDGV1Columns.
		/// </summary>
		DataGridViewTextBoxColumn Column101;
		DataGridViewTextBoxColumn Column102;
		DataGridViewTextBoxColumn Column103;
		DataGridViewTextBoxColumn Column104;
		DataGridViewTextBoxColumn Column105;
		DataGridViewTextBoxColumn Column106;
		DataGridViewTextBoxColumn Column107;
		DataGridViewTextBoxColumn Column108;
		DataGridViewTextBoxColumn Column109;
		DataGridViewTextBoxColumn Column110;
		DataGridViewTextBoxColumn Column111;
		DataGridViewTextBoxColumn Column112;
		DataGridViewTextBoxColumn Column113;
		/// <summary>
		/// ColumnEmpty1 is grid 1's last column. No layout hides it, and dataGridView_SizeChanged
		/// stretches it over the remaining width.
		/// </summary>
		DataGridViewTextBoxColumn ColumnEmpty1;

		#endregion designer
	}
}
