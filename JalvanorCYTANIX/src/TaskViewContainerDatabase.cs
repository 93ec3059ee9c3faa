using System;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using DevComponents.DotNetBar;
using Jalvanor.Datasets.NBM;

namespace Jalvanor.CYTANIX
{
	/// <summary>
	/// Database task: the index of the datasets in the open archive (it follows the archive's changes), the marked
	/// dataset shown in the Values view, and Delete (the selected datasets or the whole archive).
	/// </summary>
	public class TaskViewContainerDatabase : TaskViewContainerBase
	{
		#region Members

		private IndexDatabase m_Index = new IndexDatabase();
		private DataTable m_DataTableIndex;
		private TaskViewDatasetBase[] m_aTaskViews = { new TaskViewValuesDB() };
		private ItemContainer ribbonBarDatabase = new ItemContainer { Name = "ribbonBarDatabase" };
		private ButtonItem buttonItemDelete = new ButtonItem { Name = "buttonItemDelete" };

		#endregion

		#region Construction

		public TaskViewContainerDatabase()
		{
			buttonItemDelete.Text = CDictionary.GetDictionaryEntry(buttonItemDelete.Name);
			buttonItemDelete.Click += new EventHandler(buttonItemDelete_Click);
			ribbonBarDatabase.SubItems.AddRange(new BaseItem[] { buttonItemDelete });
			CTVCDataBaseLoggerHelper.InitDataTable(ref m_DataTableIndex);
			m_Index.AssignDataSource(m_DataTableIndex);
			m_Index.MarkedDatasetChanged += new MarkedDatasetChangedDelegate(Index_MarkedDatasetChanged);
			m_Index.ColumnSelectedClicked += (s, e) => m_DataTableIndex.Rows[e.DatasetIndex - 1]["Selected"] = !(bool)m_DataTableIndex.Rows[e.DatasetIndex - 1]["Selected"];
			CSharedObjects.DatasetArchive.DatasetArchiveModified += (s, e) => FillIndex();
			Load += (s, e) => CreateTabsAndShowTabControl(m_aTaskViews);
			FillIndex();
		}

		#endregion

		#region Properties

		public override string Caption
		{
			get { return CDictionary.GetDictionaryEntry("TVCDatabaseCaption"); }
		}

		public override UserControl DockWindowIndexContent
		{
			get { return m_Index; }
		}

		public override UserControl DockWindowViewOptionsContent
		{
			get { return m_aTaskViews[0].DockWindowViewOptionsContent; }
		}

		public override ItemContainer[] ToolBarGroups
		{
			get { return new ItemContainer[] { ribbonBarDatabase }; }
		}

		#endregion

		#region Methods

		/// <summary>
		/// One index row per archive dataset: sub-dataset count, type, period, storing time and the first 20
		/// characters of the comment.
		/// </summary>
		private void FillIndex()
		{
			m_DataTableIndex.Rows.Clear();
			foreach (CDataset ds in CSharedObjects.DatasetArchive.Datasets)
				m_DataTableIndex.Rows.Add(false, m_DataTableIndex.Rows.Count + 1, ds.CountSubDataset, CDictionary.GetDictionaryEntry(ds.DatasetHeader.DatasetType.ToString()),
					CGeneralHelpers.FillArrayParamValues(ds)[8], ds.DatasetHeader.StoringDateTime, ds.TextComment.Length > 20 ? ds.TextComment.Substring(0, 20) : ds.TextComment);
			Index_MarkedDatasetChanged(m_Index, new IndexEventArgs(m_Index.MarkedDatasetIndex));
		}

		/// <summary>
		/// Shows the marked archive dataset (none for -1, or for a row the archive no longer has while the index refills).
		/// </summary>
		private void Index_MarkedDatasetChanged(IndexBase sender, IndexEventArgs e)
		{
			CDataset ds = e.DatasetIndex < 1 || e.DatasetIndex > CSharedObjects.DatasetArchive.Datasets.Count ? null : CSharedObjects.DatasetArchive.Datasets[e.DatasetIndex - 1];
			if (ds != null)
			{
				CValuesChartHelpers.AssignDatasetZoom100Percent(ds);
				CValuesChartHelpers.ResetTempValues(ds.DatasetHeader);
			}
			foreach (TaskViewDatasetBase tView in m_aTaskViews)
				tView.DatasetToDisplayChanged(ds);
		}

		/// <summary>
		/// Asks through the wizard whether to delete the selected datasets (offered only if there are) or the
		/// whole archive, and does it.
		/// </summary>
		private void buttonItemDelete_Click(object sender, EventArgs e)
		{
			CDataset[] aSelected = m_DataTableIndex.Rows.Cast<DataRow>().Where(r => (bool)r["Selected"]).Select(r => CSharedObjects.DatasetArchive.Datasets[(int)r["Index"] - 1]).ToArray();
			object[] aWizResult = Wizard.ShowWizard(CDictionary.GetDictionaryEntry("WizardDelDatasetsCaption"), new WSDelDatasetsOrArchive(),
				aSelected.Length > 0 ? WSDelDatasetsOrArchive.RadioButtonSelDatasetsEnabled : WSDelDatasetsOrArchive.RadioButtonSelDatasetsDisabled);
			if (aWizResult == null)
				return;
			CSharedObjects.DatasetArchive.DeleteDatasets((int)aWizResult[0] == WSDelDatasetsOrArchive.RadioButtonSelDatasetsChecked ? aSelected : CSharedObjects.DatasetArchive.Datasets);
			CSharedObjects.DatasetArchive.OnDatasetArchiveModified();
		}

		#endregion
	}

	/// <summary>
	/// Index of the archive datasets: one row per dataset with its Selected check.
	/// </summary>
	public class IndexDatabase : IndexBase
	{
		private DataGridView m_Grid = new DataGridView { Dock = DockStyle.Fill, ReadOnly = true, AllowUserToAddRows = false, RowHeadersVisible = false,
			MultiSelect = false, SelectionMode = DataGridViewSelectionMode.FullRowSelect, BackgroundColor = System.Drawing.Color.White };
		/// <summary>Marked dataset last handed on: the grid reports one click on a new row more than once.</summary>
		private int m_nMarkedDatasetIndex = -1;

		public event MarkedDatasetChangedDelegate MarkedDatasetChanged;
		public event ColumnSelectedClickedDelegate ColumnSelectedClicked;

		public IndexDatabase()
		{
			m_Grid.SelectionChanged += (s, e) =>
			{
				if (MarkedDatasetIndex == m_nMarkedDatasetIndex)
					return;
				m_nMarkedDatasetIndex = MarkedDatasetIndex;
				if (MarkedDatasetChanged != null)
					MarkedDatasetChanged(this, new IndexEventArgs(m_nMarkedDatasetIndex));
			};
			m_Grid.CellClick += (s, e) =>
			{
				if (e.RowIndex >= 0 && e.ColumnIndex >= 0 && m_Grid.Columns[e.ColumnIndex].Name == "Selected" && ColumnSelectedClicked != null)
					ColumnSelectedClicked(this, new IndexEventArgs(e.RowIndex + 1));
			};
			m_Grid.DataBindingComplete += (s, e) =>
			{
				foreach (DataGridViewColumn col in m_Grid.Columns)
					col.HeaderText = CDictionary.GetDictionaryEntry("ColumnIndex" + (col.Name == "Selected" ? "Sel" : col.Name));
				m_Grid.Columns["DateTime"].DefaultCellStyle.Format = CApplicationSettings.DateAndTimeFormat;
			};
			this.Controls.Add(m_Grid);
		}

		/// <summary>1-based dataset index of the marked row, -1 if none.</summary>
		public int MarkedDatasetIndex
		{
			get { return m_Grid.CurrentRow == null ? -1 : m_Grid.CurrentRow.Index + 1; }
		}

		public void AssignDataSource(DataTable Table)
		{
			m_Grid.DataSource = Table;
		}
	}
}
