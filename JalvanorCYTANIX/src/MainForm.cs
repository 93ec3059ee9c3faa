using System;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Windows.Forms;
using DevComponents.DotNetBar;
using Jalvanor.DatasetArchive.NBM;
using Jalvanor.DeviceCommunication;
using Jalvanor.DeviceCommunication.NBM;

namespace Jalvanor.CYTANIX
{
	/// <summary>
	/// The main window: hosts the task containers, the active task's toolbar groups, the dock windows and the status line,
	/// and runs the commands sent at connect.
	/// </summary>
	public class MainForm : Form
	{
		#region Members

		/// <summary>
		/// Queue group of the commands sent at connect.
		/// </summary>
		private const int m_nCmdQueueGroupID = 10;
		/// <summary>
		/// Bar with one button per task.
		/// </summary>
		protected FlowLayoutPanel m_PanelTasks = new FlowLayoutPanel { Dock = DockStyle.Top, AutoSize = true };
		/// <summary>
		/// "Copy device display" in the task bar: the screenshot wizard, enabled while an NBM-520/510 or NBM-550 is connected.
		/// </summary>
		protected Button m_ButtonBmpDownload = new Button { Name = "buttonItemBmpDownload", AutoSize = true, Enabled = false };
		/// <summary>
		/// Bar showing the active task's toolbar groups.
		/// </summary>
		protected Bar m_BarToolBar = new Bar { Dock = DockStyle.Top, AutoSize = true };
		/// <summary>
		/// Area of the active task.
		/// </summary>
		protected Panel m_PanelTask = new Panel { Dock = DockStyle.Fill };
		/// <summary>
		/// Side panels: index, view options, measurement parameters.
		/// </summary>
		protected GroupBox m_DockWindowIndex = new GroupBox { Name = "dockwindowIndex" }, m_DockWindowViewOptions = new GroupBox { Name = "dockwindowViewOptions" },
			m_DockWindowMeasParams = new GroupBox { Name = "dockwindowMeasParams" };
		/// <summary>
		/// Status line, its text and its progress bar.
		/// </summary>
		protected StatusStrip m_StatusStrip = new StatusStrip();
		protected ToolStripStatusLabel m_StatusLabel = new ToolStripStatusLabel { Spring = true, TextAlign = ContentAlignment.MiddleLeft };
		protected ToolStripProgressBar m_StatusProgress = new ToolStripProgressBar { Style = ProgressBarStyle.Marquee, Visible = false };
		/// <summary>
		/// The tasks.
		/// </summary>
		protected TaskViewContainerBase[] m_aTasks;
		/// <summary>
		/// The active task.
		/// </summary>
		protected TaskViewContainerBase m_ActiveTask;
		/// <summary>
		/// Command-line arguments not yet passed on.
		/// </summary>
		private string[] m_astrStartArgs;
		/// <summary>
		/// Commands sent at connect.
		/// </summary>
		private CGetDeviceInfoCmdRM2 m_GetDeviceInfoCmd = new CGetDeviceInfoCmdRM2();
		private CGetProbeInfoCmdRM2 m_GetProbeInfoCmd = new CGetProbeInfoCmdRM2();

		#endregion

		#region Construction

		/// <summary>
		/// Sets up the shared objects, builds the window frame and creates the tasks.
		/// </summary>
		public MainForm(string[] StartArgs)
		{
			m_astrStartArgs = StartArgs;
			InitSharedObjects();
			Text = CDictionary.GetDictionaryEntry("MainFormTitle");
			Size = new Size(1280, 860);
			StartPosition = FormStartPosition.CenterScreen;

			FlowLayoutPanel panelDock = new FlowLayoutPanel { Dock = DockStyle.Left, Width = 300, FlowDirection = FlowDirection.TopDown, WrapContents = false, AutoScroll = true };
			foreach (GroupBox gb in new GroupBox[] { m_DockWindowIndex, m_DockWindowViewOptions, m_DockWindowMeasParams })
			{
				gb.Text = CDictionary.GetDictionaryEntry(gb.Name);
				gb.Size = new Size(290, 250);
				panelDock.Controls.Add(gb);
			}
			m_StatusStrip.Items.AddRange(new ToolStripItem[] { m_StatusLabel, m_StatusProgress });
			Controls.AddRange(new Control[] { m_PanelTask, panelDock, m_BarToolBar, m_PanelTasks, m_StatusStrip });

			m_aTasks = new TaskViewContainerBase[] { new TaskViewContainerDatalogger(), new TaskViewContainerDatabase(), new TaskViewContainerMeas(), new TaskViewContainerConfig() };
			foreach (TaskViewContainerBase task in m_aTasks)
			{
				TaskViewContainerBase taskToActivate = task;
				Button buttonTask = new Button { Text = task.Caption, AutoSize = true };
				buttonTask.Click += (s, e) => ActivateTask(taskToActivate);
				m_PanelTasks.Controls.Add(buttonTask);
			}
			m_ButtonBmpDownload.Text = CDictionary.GetDictionaryEntry(m_ButtonBmpDownload.Name);
			m_ButtonBmpDownload.Click += (s, e) => Wizard.ShowWizard(CDictionary.GetDictionaryEntry("WizardBmpDownloadCaption"), new WSBmpDownloadGetBmp());
			m_PanelTasks.Controls.Add(m_ButtonBmpDownload);
			RegisterToEvents();
		}

		/// <summary>
		/// Sets up the shared objects as the tasks read them.
		/// </summary>
		public static void InitSharedObjects()
		{
			if (CDictionary.DefaultDictionary == null)
				CDictionary.CreateDefaultDictionary();
			CSharedObjects.DateTimeFormatInfo = CultureInfo.CurrentCulture.DateTimeFormat;
			CSharedObjects.NumberFormatInfo = CultureInfo.CurrentCulture.NumberFormat;
			CSharedObjects.AppVersion = typeof(MainForm).Assembly.GetName().Version;
			CSharedObjects.TempSoundPath = Path.Combine(Path.GetTempPath(), "CYTANIX_Voice.wav");
			if (CSharedObjects.CommManager == null)
				CSharedObjects.CommManager = new CCommunicationManager();
			if (CSharedObjects.DatasetArchive == null)
				CSharedObjects.DatasetArchive = new CDatasetArchive();
			if (!CSharedObjects.DatasetArchive.IsOpened)
				CSharedObjects.DatasetArchive.Open(CApplicationSettings.DatasetArchiveFile);
		}

		#endregion

		#region Tasks

		/// <summary>
		/// Makes a task the active one, if the active task lets go; shows its toolbar groups and dock window contents.
		/// </summary>
		public void ActivateTask(TaskViewContainerBase Task)
		{
			if (m_ActiveTask == Task || (m_ActiveTask != null && !m_ActiveTask.BecomeInactive()))
				return;
			if (m_ActiveTask != null)
				m_ActiveTask.Visible = false;
			m_ActiveTask = Task;
			if (Task.Parent == null)
			{
				Task.Dock = DockStyle.Fill;
				m_PanelTask.Controls.Add(Task);
			}
			Task.Visible = true;
			m_BarToolBar.Items.Clear();
			if (Task.ToolBarGroups != null)
				m_BarToolBar.Items.AddRange(Task.ToolBarGroups);
			SetDockWindowContent(m_DockWindowIndex, Task.DockWindowIndexContent);
			SetDockWindowContent(m_DockWindowViewOptions, Task.DockWindowViewOptionsContent);
			SetDockWindowContent(m_DockWindowMeasParams, Task.DockWindowMeasParamsContent);
			Task.BecomeActive();
		}

		/// <summary>
		/// Shows a control in a dock window.
		/// </summary>
		private static void SetDockWindowContent(GroupBox DockWindow, UserControl Content)
		{
			DockWindow.Controls.Clear();
			if (Content == null)
				return;
			Content.Dock = DockStyle.Fill;
			DockWindow.Controls.Add(Content);
		}

		/// <summary>
		/// Passes each start argument to the tasks, last to first, each activated in turn until one takes it; the first
		/// task (which connects when it becomes active) is tried last, so a connection does not overwrite what an
		/// argument opened. Without arguments the first task becomes active.
		/// </summary>
		protected override void OnShown(EventArgs e)
		{
			base.OnShown(e);
			foreach (string strArg in m_astrStartArgs)
				for (int i = m_aTasks.Length - 1; i >= 0; i--)
				{
					ActivateTask(m_aTasks[i]);
					if (m_aTasks[i].ProcessStartArg(strArg))
						break;
				}
			if (m_ActiveTask == null)
				ActivateTask(m_aTasks[0]);
		}

		/// <summary>
		/// Closing: the active task may veto; otherwise the connection is closed.
		/// </summary>
		protected override void OnFormClosing(FormClosingEventArgs e)
		{
			if (m_ActiveTask != null && !m_ActiveTask.BecomeInactive())
			{
				e.Cancel = true;
				return;
			}
			CSharedObjects.CommManager.Disconnect();
			base.OnFormClosing(e);
		}

		#endregion

		#region Events

		/// <summary>
		/// Status line, wait cursor and connection events.
		/// </summary>
		private void RegisterToEvents()
		{
			CSharedObjects.StatusLineMessageChanged += s => m_StatusLabel.Text = s;
			CSharedObjects.StatusLineProgressMarqueeModeChanged += f => m_StatusProgress.Visible = f;
			CSharedObjects.DatasetArchiveInUseChanged += f => m_StatusLabel.Text = f ? CDictionary.GetDictionaryEntry("DSArchiveInUseText") : string.Empty;
			CSharedObjects.CommSequenceStarting += e => Cursor = Cursors.WaitCursor;
			CSharedObjects.CommSequenceEnded += e => Cursor = Cursors.Default;

			CCommunicationManager cm = CSharedObjects.CommManager;
			cm.Connected += CommManager_Connected;
			CSharedObjects.MainFormInitialCmdsFinished += e => m_ButtonBmpDownload.Enabled =
				CSharedObjects.ConnectedDeviceIs520 || CSharedObjects.ConnectedDeviceIs510 || CSharedObjects.ConnectedDeviceIs550;
			cm.PortInUse += (s, e) => ShowCommError("CommPortInUse");
			cm.PortError += (s, e) => ShowCommError("CommPortError");
			cm.ReadTimeout += (s, e) => ShowCommError("CommReadTimeout");
			cm.ReadParseError += (s, e) => ShowCommError("CommParseError");
			cm.NoDeviceFound += (s, e) => ShowCommError("NoDeviceFound");
			cm.Disconnected += (s, e) =>
			{
				m_ButtonBmpDownload.Enabled = false;
				if (e.DeviceLeftRemote)
					ShowCommError("CommBattery412");
			};
		}

		/// <summary>
		/// Shows the dictionary text of a communication error.
		/// </summary>
		private void ShowCommError(string Key)
		{
			OKBox.ShowDialog(CDictionary.GetDictionaryEntry(Key), CDictionary.GetDictionaryEntry("MainFormTitle"), OKBox.teIcon.Error);
		}

		/// <summary>
		/// Connected: asks for the device and probe info, shows the calibration warnings and tells the tasks that the
		/// initial commands are finished.
		/// </summary>
		private void CommManager_Connected(CCommunicationManager sender, ConnectedEventArgs e)
		{
			CApplicationSettings.LastSuccessfulCOMPort = sender.PortName;
			CSharedObjects.OnCommSequenceStarting();
			m_GetDeviceInfoCmd.ResponseHandler = r => CDeviceCalWarningRM2.DeviceCalWarning((CDeviceInfoRespRM2)r);
			m_GetProbeInfoCmd.ResponseHandler = r =>
			{
				CProbeCalWarningRM2.ProbeCalWarning((CProbeInfoRespRM2)r);
				CSharedObjects.OnCommSequenceEnded();
				CSharedObjects.OnMainFormInitialCmdsFinished(EventArgs.Empty);
			};
			sender.EnqueueCmd(m_nCmdQueueGroupID, m_GetDeviceInfoCmd);
			sender.EnqueueCmd(m_nCmdQueueGroupID, m_GetProbeInfoCmd);
		}

		#endregion
	}
}
