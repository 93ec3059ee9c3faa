/*
 * Lists the displayed dataset's parameters in a read-only two-column grid, one row per parameter,
 * with the name first and the value second. Each dataset switch clears the grid and refills it
 * from CGeneralHelpers. Without a dataset the grid stays empty and the message label shows.
 */
using System.Windows.Forms;
using Jalvanor.Datasets.NBM;

namespace Jalvanor.CYTANIX
{
	/// <summary>
	/// General view of the datalogger task: shows the parameters of the dataset, named by
	/// CGeneralHelpers.FillArrayParamNames and valued by CGeneralHelpers.FillArrayParamValues.
	/// </summary>
	public class TaskViewGeneralDL : TaskViewDatasetBase
	{
		#region Members

		/// <summary>One row per parameter: name and value.</summary>
		private DataGridView m_Grid = new DataGridView();

		#endregion

		#region Construction

		public TaskViewGeneralDL()
		{
			m_Grid.Dock = DockStyle.Fill;
			m_Grid.ReadOnly = true;
			m_Grid.AllowUserToAddRows = false;
			m_Grid.RowHeadersVisible = false;
			m_Grid.BackgroundColor = System.Drawing.Color.White;
			m_Grid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells;
			m_Grid.ColumnCount = 2;
			this.Controls.Add(m_Grid);
			// Brought to the front so that, docked Fill, it takes only the space left by other
			// docked controls of the base view.
			m_Grid.BringToFront();
		}

		#endregion

		#region Properties

		public override string Caption
		{
			get { return CDictionary.GetDictionaryEntry("TVGeneralCaption"); }
		}

		#endregion

		#region Methods

		public override void DatasetToDisplayChanged(CDataset Dataset)
		{
			base.DatasetToDisplayChanged(Dataset);
			// Without a dataset only the message shows.
			LabelMsgsText = CDictionary.GetDictionaryEntry("labelMsgsNoDataset");
			LabelMsgsVisible = Dataset == null;
			DatasetHeaderVisible = Dataset != null;
			// Rows are cleared before the null check, so switching to no dataset leaves the grid
			// empty.
			m_Grid.Rows.Clear();
			if (Dataset == null)
				return;
			// Fills CGeneralHelpers.astrParamNames, which the loop reads at the same index as each
			// value, so it must run before the loop.
			CGeneralHelpers.FillArrayParamNames(Dataset);
			string[] astrValues = CGeneralHelpers.FillArrayParamValues(Dataset);
			for (int i = 0; i < astrValues.Length; i++)
				m_Grid.Rows.Add(CGeneralHelpers.astrParamNames[i], astrValues[i]);
		}

		protected override void AssignMultilingualTexts()
		{
			base.AssignMultilingualTexts();
			m_Grid.Columns[0].HeaderText = CDictionary.GetDictionaryEntry("labelDSGeneralPara");
			m_Grid.Columns[1].HeaderText = string.Empty;
		}

		#endregion
	}
}
