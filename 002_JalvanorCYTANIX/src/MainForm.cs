using System;
using System.Drawing;
using System.Windows.Forms;

namespace Jalvanor.CYTANIX
{
	/// <summary>
	/// The main window: hosts the active task container, its toolbar groups, the dock windows and the status line.
	/// </summary>
	public class MainForm : Form
	{
		#region Members

		/// <summary>
		/// Bar showing the task selection and the active task's toolbar groups.
		/// </summary>
		protected FlowLayoutPanel m_PanelToolBar = new FlowLayoutPanel();
		/// <summary>
		/// Area of the active task.
		/// </summary>
		protected Panel m_PanelTask = new Panel();
		/// <summary>
		/// Side panels: index, view options, measurement parameters.
		/// </summary>
		protected GroupBox m_DockWindowIndex = new GroupBox(), m_DockWindowViewOptions = new GroupBox(), m_DockWindowMeasParams = new GroupBox();
		/// <summary>
		/// Status line.
		/// </summary>
		protected StatusStrip m_StatusStrip = new StatusStrip();
		/// <summary>
		/// Text of the status line.
		/// </summary>
		protected ToolStripStatusLabel m_StatusLabel = new ToolStripStatusLabel();

		#endregion

		#region Construction

		/// <summary>
		/// Builds the window frame.
		/// </summary>
		public MainForm()
		{
			Text = "CYTANIX";
			Size = new Size(1280, 800);
			StartPosition = FormStartPosition.CenterScreen;

			FlowLayoutPanel panelDock = new FlowLayoutPanel { Dock = DockStyle.Left, Width = 260, FlowDirection = FlowDirection.TopDown, WrapContents = false, AutoScroll = true };
			foreach (GroupBox gb in new GroupBox[] { m_DockWindowIndex, m_DockWindowViewOptions, m_DockWindowMeasParams })
			{
				gb.Size = new Size(250, 240);
				panelDock.Controls.Add(gb);
			}
			m_PanelTask.Dock = DockStyle.Fill;
			m_PanelToolBar.Dock = DockStyle.Top;
			m_PanelToolBar.AutoSize = true;
			m_StatusStrip.Items.Add(m_StatusLabel);
			Controls.AddRange(new Control[] { m_PanelTask, panelDock, m_PanelToolBar, m_StatusStrip });
		}

		#endregion
	}
}
