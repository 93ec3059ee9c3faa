using System;
using System.Windows.Forms;

namespace Jalvanor.CYTANIX
{
	/// <summary>
	/// Modal box showing the progress of an import: it runs the given work while shown and closes
	/// when the work returns. The work counts up ExportedImportedItems.
	/// </summary>
	public class ExportImportProgressBox : Form
	{
		#region Members

		private ProgressBar m_ProgressBar = new ProgressBar();
		private Label m_labelProgress = new Label();
		private MethodInvoker m_Work;
		private int m_nExportedImportedItems;

		#endregion

		#region Construction

		public ExportImportProgressBox()
		{
			this.ClientSize = new System.Drawing.Size(360, 80);
			this.FormBorderStyle = FormBorderStyle.FixedDialog;
			this.ControlBox = this.ShowInTaskbar = false;
			this.StartPosition = FormStartPosition.CenterParent;
			m_labelProgress.SetBounds(12, 10, 336, 20);
			m_ProgressBar.SetBounds(12, 40, 336, 22);
			this.Controls.Add(m_labelProgress);
			this.Controls.Add(m_ProgressBar);
		}

		#endregion

		#region Properties

		/// <summary>Number of datasets done so far.</summary>
		public int ExportedImportedItems
		{
			get { return m_nExportedImportedItems; }
			set
			{
				m_nExportedImportedItems = value;
				m_ProgressBar.Value = Math.Min(value, m_ProgressBar.Maximum);
				m_labelProgress.Text = CDictionary.GetDictionaryEntry("labelDeviceMemoryDSsImported").Replace("$01$", value.ToString()).Replace("$02$", m_ProgressBar.Maximum.ToString());
				m_labelProgress.Update();
			}
		}

		#endregion

		#region Methods

		/// <summary>
		/// Shows the box and runs Work in it; Total is the number of datasets Work handles.
		/// </summary>
		public void ShowModalImportDatasets(MethodInvoker Work, int Total)
		{
			this.Text = CDictionary.GetDictionaryEntry("WSZipImportProgressHeader1");
			m_ProgressBar.Maximum = Total;
			ExportedImportedItems = 0;
			m_Work = Work;
			this.ShowDialog();
		}

		/// <summary>
		/// Each time the box is shown (Shown is raised only the first time) the work runs once it is up, then
		/// the box closes.
		/// </summary>
		protected override void OnVisibleChanged(EventArgs e)
		{
			base.OnVisibleChanged(e);
			if (this.Visible && m_Work != null)
				this.BeginInvoke(new MethodInvoker(RunWork));
		}

		private void RunWork()
		{
			MethodInvoker work = m_Work;
			m_Work = null;
			work();
			this.Close();
		}

		#endregion
	}
}
