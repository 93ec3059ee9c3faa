using System;
using System.Data;
using System.Windows.Forms;

namespace Jalvanor.CYTANIX
{
	/// <summary>
	/// Index of the datasets in device memory: a header with the device's data, one row per dataset
	/// and the play and stop buttons of the voice comments.
	/// </summary>
	public class IndexDatalogger : IndexBase
	{
		#region Members

		/// <summary>Set by the container when the index is cleared.</summary>
		public bool m_fDeSelectAll;
		private DataGridView m_Grid = new DataGridView();
		private Label m_labelHeader = new Label();
		private Button m_buttonPlay = new Button();
		private Button m_buttonStop = new Button();
		/// <summary>Header values in the order of the labelIndexInfoA1DL..A5DL captions.</summary>
		private string[] m_astrHeader = new string[] { "", "", "", "", "" };
		/// <summary>True while the index itself moves the marked row.</summary>
		private bool m_fMarking;

		#endregion

		#region Events

		public event MarkedDatasetChangedDelegate MarkedDatasetChanged;
		public event ColumnSelectedClickedDelegate ColumnSelectedClicked;
		public event PlayInfoButtonClickedDelegate PlayInfoClicked;
		public event StopInfoButtonClickedDelegate StopInfoClicked;

		#endregion

		#region Construction

		public IndexDatalogger()
		{
			m_Grid.Dock = DockStyle.Fill;
			m_Grid.ReadOnly = true;
			m_Grid.AllowUserToAddRows = false;
			m_Grid.AllowUserToDeleteRows = false;
			m_Grid.RowHeadersVisible = false;
			m_Grid.MultiSelect = false;
			m_Grid.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
			m_Grid.BackgroundColor = System.Drawing.Color.White;
			m_Grid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells;
			m_Grid.SelectionChanged += new EventHandler(Grid_SelectionChanged);
			m_Grid.CellClick += new DataGridViewCellEventHandler(Grid_CellClick);
			m_Grid.DataBindingComplete += new DataGridViewBindingCompleteEventHandler(Grid_DataBindingComplete);
			// An emptied index has no marked row any more.
			m_Grid.RowsRemoved += delegate { if (m_Grid.Rows.Count == 0) OnMarkedDatasetChanged(); };
			m_labelHeader.Dock = DockStyle.Top;
			m_labelHeader.Height = 75;
			m_buttonPlay.Dock = DockStyle.Left;
			m_buttonStop.Dock = DockStyle.Left;
			m_buttonPlay.Enabled = m_buttonStop.Enabled = false;
			m_buttonPlay.Click += delegate { if (PlayInfoClicked != null) PlayInfoClicked(this, new IndexEventArgs(MarkedDatasetIndex)); };
			m_buttonStop.Click += delegate { if (StopInfoClicked != null) StopInfoClicked(this, EventArgs.Empty); };
			Panel panelButtons = new Panel();
			panelButtons.Dock = DockStyle.Bottom;
			panelButtons.Height = 28;
			panelButtons.Controls.Add(m_buttonStop);
			panelButtons.Controls.Add(m_buttonPlay);
			this.Controls.Add(m_Grid);
			this.Controls.Add(panelButtons);
			this.Controls.Add(m_labelHeader);
			this.BackColor = System.Drawing.Color.White;
		}

		#endregion

		#region Properties

		public string DevicePN { set { SetHeader(0, value); } }
		public string DeviceSN { set { SetHeader(1, value); } }
		public string CalibrationDate { set { SetHeader(2, value); } }
		public string FreeMemory { set { SetHeader(3, value); } }
		public string NoOfIndices { set { SetHeader(4, value); } }
		public bool ButtonPlayEnabled { set { m_buttonPlay.Enabled = value; } }
		public bool ButtonStopEnabled { set { m_buttonStop.Enabled = value; } }

		/// <summary>1-based dataset index of the marked row, -1 if none.</summary>
		private int MarkedDatasetIndex
		{
			get { return m_Grid.CurrentRow == null ? -1 : m_Grid.CurrentRow.Index + 1; }
		}

		#endregion

		#region Methods

		/// <summary>
		/// Shows the rows of the given table (built by CTVCDataBaseLoggerHelper.InitDataTable).
		/// </summary>
		public void AssignDataSource(DataTable Table)
		{
			m_Grid.DataSource = Table;
		}

		/// <summary>
		/// Marks the first row and reports it as marked.
		/// </summary>
		public void MarkFirstRowInTable()
		{
			if (m_Grid.Rows.Count == 0)
				return;
			m_fMarking = true;
			m_Grid.CurrentCell = m_Grid.Rows[0].Cells[0];
			m_fMarking = false;
			OnMarkedDatasetChanged();
		}

		public void SetFocusToIndex()
		{
			m_Grid.Focus();
		}

		private void SetHeader(int nLine, string strValue)
		{
			m_astrHeader[nLine] = strValue;
			string strText = "";
			for (int i = 0; i < m_astrHeader.Length; i++)
				strText += CDictionary.GetDictionaryEntry("labelIndexInfoA" + (i + 1) + "DL") + ": " + m_astrHeader[i] + "\n";
			m_labelHeader.Text = strText;
		}

		private void OnMarkedDatasetChanged()
		{
			if (MarkedDatasetChanged != null)
				MarkedDatasetChanged(this, new IndexEventArgs(MarkedDatasetIndex));
		}

		#endregion

		#region Event handling

		private void Grid_SelectionChanged(object sender, EventArgs e)
		{
			if (!m_fMarking)
				OnMarkedDatasetChanged();
		}

		private void Grid_CellClick(object sender, DataGridViewCellEventArgs e)
		{
			if (e.RowIndex >= 0 && e.ColumnIndex >= 0 && m_Grid.Columns[e.ColumnIndex].Name == "Selected" && ColumnSelectedClicked != null)
				ColumnSelectedClicked(this, new IndexEventArgs(e.RowIndex + 1));
		}

		/// <summary>
		/// Captions the columns from the dictionary and keeps the rows in device order.
		/// </summary>
		private void Grid_DataBindingComplete(object sender, DataGridViewBindingCompleteEventArgs e)
		{
			m_buttonPlay.Text = CDictionary.GetDictionaryEntry("buttonIndexPlay");
			m_buttonStop.Text = CDictionary.GetDictionaryEntry("buttonIndexStop");
			foreach (DataGridViewColumn col in m_Grid.Columns)
			{
				col.SortMode = DataGridViewColumnSortMode.NotSortable;
				col.HeaderText = CDictionary.GetDictionaryEntry("ColumnIndex" + (col.Name == "Selected" ? "Sel" : col.Name));
				if (col.Name == "DateTime")
					col.DefaultCellStyle.Format = CApplicationSettings.DateAndTimeFormat;
			}
		}

		#endregion
	}
}
