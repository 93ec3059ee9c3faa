using Jalvanor.DatasetArchive.NBM;
using Jalvanor.DeviceCommunication.NBM;
using Jalvanor.Datasets.NBM;
using System;
using System.Data;
using System.Windows.Forms;
using Jalvanor.Constants;
using Jalvanor.Site;
using Jalvanor.DeviceCommunication;

namespace Jalvanor.CYTANIX
{
	#region Definition of Task/TaskView Container/TaskViews

	/// <summary>
	/// Task with ID 20, showing a datalogger data base.
	/// </summary>
	public class TaskViewContainerDatalogger : TaskViewContainerCommBase
	{
		#region Members

		/// <summary>
		/// Request for reading out DL info.
		/// </summary>
		private CGetDLInfoCmdRM2 m_GetDLInfoCmd = new CGetDLInfoCmdRM2();
		/// <summary>
		/// Request for reading out DLI info.
		/// </summary>
		private CGetDLInfoExtCmdRM2 m_GetDLInfo_ExtCmd = new CGetDLInfoExtCmdRM2();
		/// <summary>
		/// Request for reading out DL dataset (single selected).
		/// </summary>
		private CGetDLDataCmdRM2 m_GetDLDataCmdMarked = new CGetDLDataCmdRM2();
		/// <summary>
		/// Request for reading out DL dataset.
		/// </summary>
		private CGetDLDataCmdRM2 m_GetDLDataCmdSelected = new CGetDLDataCmdRM2();
		/// <summary>
		/// Request for reading out Probe info.
		/// </summary>
		private CGetProbeInfoCmdRM2 m_CGetProbeInfoCmd = new CGetProbeInfoCmdRM2();
		/// <summary>
		/// Request to delete all datasets in device memory.
		/// </summary>
		private CDL_DEL_ALLCmdRM2 m_DL_DEL_ALLCmd = new CDL_DEL_ALLCmdRM2();
		/// <summary>
		/// Request for reading out DL voice (single selected).
		/// </summary>
		private CGetDLVoiceCmd m_GetDLVoiceCmdMarked = new CGetDLVoiceCmd();
		/// <summary>
		/// Request for reading out DL voice.
		/// </summary>
		private CGetDLVoiceCmd m_GetDLVoiceCmdSelected = new CGetDLVoiceCmd();
		/// <summary>
		/// Command queue group ID.
		/// </summary>
		private int m_nCmdQueueGroupID = 49128;
		/// <summary>
		/// Dataset text comment changed event handler.
		/// </summary>
		private TextCommentChangedDelegate m_TextCommentChanged = null;
		/// <summary>
		/// Dataset address changed event handler.
		/// </summary>
		private AddressChangedDelegate m_AddressChanged = null;
		/// <summary>
		/// Dataset image changed event handler.
		/// </summary>
		private ImageChangedDelegate m_ImageChanged = null;
		/// <summary>
		/// Toolbar group item containers used by this task container.
		/// </summary>
		private DevComponents.DotNetBar.ItemContainer[] m_aToolBarGroups;
		/// <summary>
		/// The container for task views.
		/// </summary>
		private TaskViewDatasetBase[] m_aTaskViews;
		/// <summary>
		/// Control hosting the view options of the current task view.
		/// </summary>
		private System.Windows.Forms.UserControl m_ViewOptionsControl;
		/// <summary>
		/// True while this task container is active.
		/// </summary>
		private bool m_fActive;
		/// <summary>
		/// Dataset currently displayed.
		/// </summary>
		private CDataset m_CurrentDataset;
		/// <summary>
		/// 1-based index of the datalogger info currently read out.
		/// </summary>
		private int m_nReadOutDLInfos;
		/// <summary>
		/// Datasets read out from the device.
		/// </summary>
		private CDataset[] m_aDatasets;
		/// <summary>
		/// Voice comment state per dataset.
		/// </summary>
		private teVoiceComment[] m_aeVoiceComments;
		/// <summary>
		/// Flags whether the address of a dataset was filled automatically.
		/// </summary>
		private bool[] m_afAddressAutoFilled;
		/// <summary>
		/// Index of the dataset currently read out.
		/// </summary>
		private int m_nSaveIndex;
		/// <summary>
		/// Index text shown for corrupt datasets.
		/// </summary>
		private string m_strIndexEntryCorrupt;
		/// <summary>
		/// True if corrupt datasets have been found.
		/// </summary>
		private bool m_fCorruptDatasets;
		/// <summary>
		/// True if voice comments of the selected datasets have to be read out too.
		/// </summary>
		private bool m_fNeedVoiceSelected;
		/// <summary>
		/// Number of datasets selected in the index.
		/// </summary>
		private int m_nCountSelected;
		/// <summary>
		/// Free device memory in percent.
		/// </summary>
		private float m_rFreeMem;
		/// <summary>
		/// Number of datasets in device memory, -1 if unknown.
		/// </summary>
		private int m_nDLNumber = -1;
		/// <summary>
		/// Progress box for storing datasets to the archive.
		/// </summary>
		private ExportImportProgressBox m_ImportBox = new ExportImportProgressBox();
				

		#endregion

		#region Construction, disposal, load

		public TaskViewContainerDatalogger()
			: base()
		{
			// This call is required by the Windows.Forms Form Designer.
            InitializeComponent();

            #region Init toolbar text

            this.buttonItemExportCSV.Text = String.Empty;
            this.buttonItemOpenInWord.Text = String.Empty;
            this.buttonItemOpenInExcel.Text = String.Empty;
            this.buttonItemSaveToDB.Text = String.Empty;
            this.buttonItemDelAllDevMem.Text = String.Empty;

            this.buttonItemCopyScreen.Text = String.Empty;
            this.buttonItemPrintScreen.Text = String.Empty;
            this.buttonItemPrintReport.Text = String.Empty;
            this.buttonItemPrintPreviewReport.Text = String.Empty;
            #endregion

            #region Init toolbar images
            this.buttonItemExportCSV.Image = Jalvanor.Properties.Resources.CSV_Export;
            this.buttonItemOpenInWord.Image = Jalvanor.Properties.Resources.Word_32;
            this.buttonItemOpenInExcel.Image = Jalvanor.Properties.Resources.Open_with_Excel;
            this.buttonItemSaveToDB.Image = Jalvanor.Properties.Resources.Save;
            this.buttonItemDelAllDevMem.Image = Jalvanor.Properties.Resources.Delete_321;
            this.buttonItemCopyScreen.Image = Jalvanor.Properties.Resources.Screen2Clip;
            this.buttonItemPrintScreen.Image = Jalvanor.Properties.Resources.Screen2Printer;
            this.buttonItemPrintReport.Image = Jalvanor.Properties.Resources.Report_Wizard;
            this.buttonItemPrintPreviewReport.Image = Jalvanor.Properties.Resources.PrintPreview;
            #endregion

            #region Init view options control
            m_ViewOptionsControl = new System.Windows.Forms.UserControl();
            m_ViewOptionsControl.Dock = System.Windows.Forms.DockStyle.Fill;
            m_ViewOptionsControl.BackColor = System.Drawing.Color.White;
            #endregion

            // Init array with group item containers regardless if they are available/displayed or not
            m_aToolBarGroups = new DevComponents.DotNetBar.ItemContainer[] { ribbonBarDataset, ribbonBarSnapshot, ribbonBarCommunication, ribbonBarReport };

         

            #region Init command requests and assign response handlers

            // Instantiate all cmds used by the datalogger task
            m_GetDLInfoCmd = new CGetDLInfoCmdRM2();
            m_GetDLInfo_ExtCmd = new CGetDLInfoExtCmdRM2();
            m_GetDLDataCmdMarked = new CGetDLDataCmdRM2();           
            m_GetDLDataCmdSelected = new CGetDLDataCmdRM2();
            m_CGetProbeInfoCmd = new CGetProbeInfoCmdRM2();
            m_DL_DEL_ALLCmd = new CDL_DEL_ALLCmdRM2();

            m_DL_DEL_ALLCmd.ResponseHandler = new ResponseHandlerDelegate(HandleCmd_DelAllDevMem);

            // assign handler to command responses
            m_GetDLInfoCmd.ResponseHandler = new ResponseHandlerDelegate(HandleGetDLInfo);
            m_GetDLInfo_ExtCmd.ResponseHandler = new ResponseHandlerDelegate(HandleGetDLInfoExt);
            m_GetDLDataCmdMarked.ResponseHandler = new ResponseHandlerDelegate(HandleGetDLDataMarked);
            m_GetDLVoiceCmdMarked = new CGetDLVoiceCmd();
            m_GetDLVoiceCmdMarked.ResponseHandler = new ResponseHandlerDelegate(HandleGetDLVoiceMarked);
            m_GetDLDataCmdSelected.ResponseHandler = new ResponseHandlerDelegate(HandleGetDLDataSelected);
            m_GetDLVoiceCmdSelected = new CGetDLVoiceCmd();
            m_GetDLVoiceCmdSelected.ResponseHandler = new ResponseHandlerDelegate(HandleGetDLVoiceSelected);

            m_TextCommentChanged = new TextCommentChangedDelegate(DS_TextCommentChanged);
            m_AddressChanged = new AddressChangedDelegate(DS_AddressChanged);
            m_ImageChanged = new ImageChangedDelegate(DS_ImageChanged);
            #endregion
        }

		#endregion

		#region Properties

		public override string Caption
		{
			get	{return CDictionary.GetDictionaryEntry("TVCDataloggerCaption");	}
		}
		/// <summary>
		/// Task number.
		/// </summary>
		public override int Identifier 
		{
			get { return 20; }
		}
		/// <summary>
		/// Gets, if defined, the control for index content of the task derived from TaskViewBase.
		/// </summary>
		public override System.Windows.Forms.UserControl DockWindowIndexContent
		{
			get	{return m_Index;}
		}
		/// <summary>
		/// Gets, if defined, the control for view options of the task derived from TaskViewBase.
		/// </summary>
		public override System.Windows.Forms.UserControl DockWindowViewOptionsContent
		{
			get { return m_ViewOptionsControl; }
		}
		/// <summary>
		/// Contains references to all toolbar group item containers used by this task container, maybe also by the task views
		/// </summary>
		public override DevComponents.DotNetBar.ItemContainer[] ToolBarGroups
		{
			get {return m_aToolBarGroups;}
		}
		#endregion

		#region Process event functions of base class

		/// <summary>
		/// Action before user switches to tab next, handling GUI things.
		/// </summary>
		/// <param name="e"></param>
		protected override void SelectedTabChanging(DevComponents.DotNetBar.TabStripTabChangingEventArgs e)
		{
		}

		/// <summary>
		/// Action after user has switched to another tab, handling GUI things.
		/// </summary>
		/// <param name="e"></param>
		protected override void SelectedTabChanged(DevComponents.DotNetBar.TabStripTabChangedEventArgs e)
		{
			// The previous tab's options are removed even when the new tab has no task view.
			m_ViewOptionsControl.Controls.Clear();
			TaskViewDatasetBase TaskView = e.NewTab.Tag as TaskViewDatasetBase;
			if (TaskView == null)
			{
				return;
			}
			if (TaskView.DockWindowViewOptionsContent != null)
			{
				m_ViewOptionsControl.Controls.Add(TaskView.DockWindowViewOptionsContent);
			}
		}

		/// <summary>
		/// Replaces all language dependent GUI elements with the corresponding language text.
		/// </summary>
		protected override void AssignMultilingualTexts()
		{
			// Let the base class do its part
			base.AssignMultilingualTexts();

			// Cached here because the dictionary is not reachable after disconnection.
			m_strIndexEntryCorrupt = CDictionary.GetDictionaryEntry("CORRUPT");

			this.labelItemDataset.Text = CDictionary.GetDictionaryEntry(this.ribbonBarDataset.Name);
			this.buttonItemExportCSV.Tooltip = CDictionary.GetDictionaryEntry(this.buttonItemExportCSV.Name);
            this.buttonItemOpenInWord.Tooltip = CDictionary.GetDictionaryEntry(this.buttonItemOpenInWord.Name);
            this.buttonItemOpenInExcel.Tooltip = CDictionary.GetDictionaryEntry(this.buttonItemOpenInExcel.Name);
            this.buttonItemSaveToDB.Tooltip = CDictionary.GetDictionaryEntry(this.buttonItemSaveToDB.Name);
            this.buttonItemDelAllDevMem.Tooltip = CDictionary.GetDictionaryEntry(this.buttonItemDelAllDevMem.Name);

			this.labelItemSnapshot.Text = CDictionary.GetDictionaryEntry(this.ribbonBarSnapshot.Name);
            this.buttonItemCopyScreen.Tooltip = CDictionary.GetDictionaryEntry(this.buttonItemCopyScreen.Name);
            this.buttonItemPrintScreen.Tooltip = CDictionary.GetDictionaryEntry(this.buttonItemPrintScreen.Name);
	
			this.labelItemReport.Text = CDictionary.GetDictionaryEntry(this.ribbonBarReport.Name);
            this.buttonItemPrintPreviewReport.Tooltip = CDictionary.GetDictionaryEntry(this.buttonItemPrintPreviewReport.Name);
            this.buttonItemPrintReport.Tooltip = CDictionary.GetDictionaryEntry(this.buttonItemPrintReport.Name);

			// separate parts of index are only changed if device is disconnected meaning corresponding controls already disabled so here no need to assign content
			// but we need to access to dictionaries here since we do not have access to thema any longer after disconnection
			m_Index.DevicePN = string.Empty;
			m_Index.DeviceSN = string.Empty;
			m_Index.CalibrationDate = string.Empty;
			m_Index.FreeMemory = string.Empty;
            m_Index.NoOfIndices = string.Empty;
		}
		/// <summary>
		/// defines and initializes the different taskviews which belongs to the actual taskcontainer and makes it accessible
		/// is called once at first loading the container
		/// </summary>
		private void LoadTaskViews()
		{
			m_aTaskViews = new TaskViewDatasetBase[] { new TaskViewChartDL(),  new TaskViewValuesDL(), new TaskViewInfoDL(), new TaskViewGeneralDL() };
		}

		/// <summary>
		/// behaviour if task container gets activ
		/// </summary>
		public override void BecomeActive()
		{
			base.BecomeActive();
			m_fActive = true;
			this.buttonItemExportCSV.Enabled = m_nCountSelected > 0;
			this.buttonItemOpenInWord.Enabled = CSharedObjects.IsWordAvailable && m_nCountSelected > 0;
			this.buttonItemOpenInExcel.Enabled = CSharedObjects.IsExcelAvailable && m_nCountSelected > 0;
			this.buttonItemPrintReport.Enabled = ( m_fPrinterAvailable && m_nCountSelected > 0);
			this.buttonItemPrintPreviewReport.Enabled = buttonItemPrintReport.Enabled;

			// When not connected, the index is cleared and a connection is attempted. The read-out
			// then starts from MainForm_InitialCmdsFinished.
			if (CSharedObjects.CommManager.IsConnected == false)
			{
				ClearIndex();
				AutoConnect();
				return;
			}
			// m_nDLNumber is -1 until a read-out has set it, so an index already read is not read
			// again on each activation.
			if (CSharedObjects.CommManager.IsConnected && m_nDLNumber < 0 && CSharedObjects.ConnectedDeviceIsRM2)
			{
				StartReadOutDSInfos();
			}
		}

		/// <summary>
		/// behaviour if task container gets inactive
		/// </summary>
		public override bool BecomeInactive()
		{
			if ( ! base.BecomeInactive() )
			{
				return false;
			}
			DialogResult result = DialogResult.Yes;
			// Leaving the task with datasets selected asks for confirmation. The second button is
			// the default.
			if (m_nCountSelected > 0)
			{
                result = YesNoBox.ShowDialog(CDictionary.GetDictionaryEntry("SelectedDSsQuestion"), CDictionary.GetDictionaryEntry("MainFormTitle"), YesNoBox.teDefaultButton.Second);
			}
			if (result == DialogResult.Yes)
			{
				// abandon request queue
				if (CSharedObjects.CommManager.IsCmdQueueLocked)
				{
					CSharedObjects.CommManager.UnlockCmdQueue(m_nCmdQueueGroupID);
				}
				m_fActive = false;
				return true;
			}
			else
			{
				return false;
			}
		}
		#endregion

		#region Event registration

		/// <summary>
		/// Register to events needed. Must be overriden.
		/// </summary>
		protected override void RegisterToEvents()
		{
			base.RegisterToEvents();

			// Event called after the main form's initial commands have finished.
			// Read out of the datalogger area, as this is a time consuming step, is started there if this container is active.
			CSharedObjects.MainFormInitialCmdsFinished += new MainFormInitialCmdsFinishedDelegate(MainForm_InitialCmdsFinished);

			CSharedObjects.CommManager.Disconnected += new Jalvanor.DeviceCommunication.NBM.DisconnectedDelegate(CommManager_Disconnected);
			// language changes will be covered already via base class because of CSharedObject events!
			CSharedObjects.DateFormatChanged += new DateFormatChangedDelegate(HandleDateFormatChanged);

			// archive changes from outside (e.g. main form)
			CSharedObjects.DatasetArchive.DatasetArchiveOpened += new DatasetArchiveOpenedDelegate(DatasetArchive_Opened);
			CSharedObjects.DatasetArchive.DatasetArchiveClosed += new DatasetArchiveClosedDelegate(DatasetArchive_Closed);

			// Handling events from subitems of this task to this ContainerTask

			// An item within the index got selected / the index control got any focus (no matter which)
			m_Index.MarkedDatasetChanged += new MarkedDatasetChangedDelegate(Index_MarkedDatasetChanged);
			// A column checker button has been clicked
			m_Index.ColumnSelectedClicked += new ColumnSelectedClickedDelegate(Index_ColumnSelectedClicked);
			// A play button has been clicked
			m_Index.PlayInfoClicked += new PlayInfoButtonClickedDelegate(Index_PlayInfoClicked);
			// stop play button has been clicked (to suppress standard index behaviour)
			m_Index.StopInfoClicked += new StopInfoButtonClickedDelegate(Index_StopInfoClicked);

			// a site has been modified
			CSiteAutoFill.SitesModified += new SitesModifiedDelegate(CSiteAutoFill_SitesModified);
		}

		private void StartReadOutDSInfos()
		{
			ClearIndex();
			// check free mem (better: connection and devicetype)
			CGetDLFreeMemCmd Cmd = new CGetDLFreeMemCmd();
			Cmd.ResponseHandler = new ResponseHandlerDelegate(HandleGetFreeMem);
			CSharedObjects.CommManager.EnqueueCmd(0, Cmd);
		}
		private void ClearIndex()
		{
			m_Index.m_fDeSelectAll = true;
			m_aDatasets = null;
			m_aeVoiceComments = null;
			m_afAddressAutoFilled = null;
			m_Index.DevicePN = string.Empty;
			m_Index.DeviceSN = string.Empty;
			m_Index.CalibrationDate = string.Empty;
			m_Index.FreeMemory = string.Empty;
			m_Index.NoOfIndices = string.Empty;
			m_nCountSelected = 0;
			this.buttonItemDelAllDevMem.Enabled = false;
			this.buttonItemExportCSV.Enabled = false;
			this.buttonItemOpenInWord.Enabled = false;
			this.buttonItemOpenInExcel.Enabled = false;
			this.buttonItemSaveToDB.Enabled = false;
			this.buttonItemPrintPreviewReport.Enabled = false;
			this.buttonItemPrintReport.Enabled = false;
			if (m_DataTableIndex != null)
			{
				m_DataTableIndex.Rows.Clear();
			}
		}
		/// <summary>
		/// Changes the Selected cell and keeps m_nCountSelected in step with it. Setting the value
		/// it already has changes nothing, so the count stays equal to the number of ticked rows.
		/// </summary>
		private void SetColSelected(int RowIndex, bool Value)
		{
			int nColIndex = m_DataTableIndex.Columns.IndexOf("Selected");
			bool fOldValue = (bool)(m_DataTableIndex.Rows[RowIndex][nColIndex]);
			if (Value != fOldValue)
			{
				m_DataTableIndex.Rows[RowIndex][nColIndex] = Value;
				if (Value == true)
				{
					m_nCountSelected++;
				}
				else
				{
					m_nCountSelected--;
				}
				// The export buttons follow the count. Save also needs an open archive, Word and
				// Excel need those programs, and reports need a printer.
				if (m_nCountSelected > 0)
				{
					this.buttonItemExportCSV.Enabled = true;
					if (CSharedObjects.IsWordAvailable)
					{
						this.buttonItemOpenInWord.Enabled = true;
					}
					if (CSharedObjects.IsExcelAvailable)
					{
						this.buttonItemOpenInExcel.Enabled = true;
					}
					if (CSharedObjects.DatasetArchive.IsOpened)
					{
						this.buttonItemSaveToDB.Enabled = true;
					}
					if (m_fPrinterAvailable)
					{
						this.buttonItemPrintReport.Enabled = true;
						this.buttonItemPrintPreviewReport.Enabled = true;
					}
				}
				else
				{
					this.buttonItemExportCSV.Enabled = false;
					this.buttonItemOpenInWord.Enabled = false;
					this.buttonItemOpenInExcel.Enabled = false;
					this.buttonItemSaveToDB.Enabled = false;
					this.buttonItemPrintReport.Enabled = false;
					this.buttonItemPrintPreviewReport.Enabled = buttonItemPrintReport.Enabled;
				}
			}
		}

		private void DatasetArchive_Opened(CDatasetArchive sender, EventArgs e)
		{
			if (m_nCountSelected > 0)
			{
				this.buttonItemSaveToDB.Enabled = true;
			}
		}
		private void DatasetArchive_Closed(CDatasetArchive sender, EventArgs e)
		{
			this.buttonItemSaveToDB.Enabled = false;
		}
		private void MainForm_InitialCmdsFinished(EventArgs e)
		{
			// The read-out starts only if this task is showing and the device is an RM2.
			if (m_fActive && ( CSharedObjects.ConnectedDeviceIsRM2 ))
			{
				StartReadOutDSInfos();
			}
		}
		private void CommManager_Disconnected(Jalvanor.DeviceCommunication.NBM.CCommunicationManager sender, EventArgs e)
		{
			// Always enable the Tabs as blocked out input could have happened
			m_ViewOptionsControl.Enabled = true;
			m_Index.Enabled = true;
			ClearIndex();
			// Resets the count so that the next activation or connection reads the index again.
			m_nDLNumber = -1;
		}
		private void HandleDateFormatChanged(EventArgs e)
		{
			// The calibration date is shown only once the index has been read.
			if (m_nDLNumber >= 0)
			{
				m_Index.CalibrationDate = CSharedObjects.ConnectedDeviceCalibrationDate.ToString(CApplicationSettings.DateFormat, CSharedObjects.DateTimeFormatInfo);
			}
		}

		#endregion

		#region command responses of RM2 
		private void HandleGetFreeMem( CResponse Resp)
		{
			CSingleResp DLFreeMemResp = (CSingleResp)Resp;
			m_rFreeMem = DLFreeMemResp.rParam01;

			CGetDLNumberCmd Cmd = new CGetDLNumberCmd();
			Cmd.ResponseHandler = new ResponseHandlerDelegate(HandleGetDLNumber);
			CSharedObjects.CommManager.EnqueueCmd(0, Cmd);
		}

		/// <summary>
		/// Datalogger number response received.
		/// </summary>
		/// <param name="Resp">Response received.</param>
		private void HandleGetDLNumber(CResponse Resp)
		{
			CIntegerResp DLNumberResp = (CIntegerResp)Resp;
			// A count of 0 skips the info passes and fills only the device fields.
			m_nDLNumber = DLNumberResp.nParam01;
			// Init reception of datalogger infos
			if (m_nDLNumber > 0)
			{
				m_aDatasets = new CDataset[m_nDLNumber];
				m_aeVoiceComments = new teVoiceComment[m_nDLNumber];
				m_afAddressAutoFilled = new bool[m_nDLNumber];

				// Locks the queue to this group for the whole index read-out. It stays locked
				// until the last extended info arrives. ReadOutSelectedDatasets and BecomeInactive
				// both check this lock.
				CSharedObjects.CommManager.LockCmdQueue(m_nCmdQueueGroupID);

				// Reads in two passes over device indices 1..m_nDLNumber. The first pass builds
				// one row per dataset from the basic info. The second pass fills the Info column
				// of those rows from the extended info. For 3 datasets the order is Info 1,2,3
				// then Ext 1,2,3.
				m_nReadOutDLInfos = 1;
				m_GetDLInfoCmd.Index = m_nReadOutDLInfos;
                CSharedObjects.CommManager.EnqueueCmd(m_nCmdQueueGroupID, m_GetDLInfoCmd);
			}
			else
			{
				FillIndexInfos();
			}
		}

		/// <summary>
		/// Datalogger info response received.
		/// </summary>
		/// <param name="Resp">Response received.</param>
		private void HandleGetDLInfo(CResponse Resp)
		{
			// The arrays are nulled by ClearIndex, for example on disconnect. A response that
			// arrives after that is dropped and not written into a cleared index.
			if (m_afAddressAutoFilled == null || m_afAddressAutoFilled.Length == 0)
			{
				return;
			}
			CDLInfoResp DLInfoResp = (CDLInfoResp)Resp;
			// m_nReadOutDLInfos is 1-based, so the current dataset's slot is one lower.
			m_afAddressAutoFilled[m_nReadOutDLInfos - 1] = false;
			DataRow row = m_DataTableIndex.NewRow();
			// A corrupt dataset still gets a row holding only the index and the corrupt text. This
			// keeps row n-1 aligned with device dataset n for the second pass.
			if (DLInfoResp.IsDatasetCorrupt == true)
			{
				m_fCorruptDatasets = true;
				row["Index"] = m_nReadOutDLInfos;
				row["Mode"] = m_strIndexEntryCorrupt;
				m_DataTableIndex.Rows.Add(row);
			}
			else if (DLInfoResp.SuccessfullyParsed == true)
			{
				row["Index"] = m_nReadOutDLInfos;
				row["Sub"] = DLInfoResp.NoOfSubDatasets;
				row["Mode"] = CDictionary.GetDictionaryEntry(DLInfoResp.DatasetType.ToString());
				row["Info"] = "";
				row["DateTime"] = DLInfoResp.StoringDateTime;
				m_DataTableIndex.Rows.Add(row);
				m_aeVoiceComments[m_nReadOutDLInfos - 1] = DLInfoResp.VoiceCommentAvailable == Constants.NBM.teNBM.COMMENT ? teVoiceComment.NOT_READ_OUT : teVoiceComment.NOT_AVAILABLE;
			}
			else
			{
				// A response that is neither corrupt nor parsed ends the read-out and releases the queue.
				CSharedObjects.CommManager.UnlockCmdQueue(m_nCmdQueueGroupID);
				return;
			}
			// Read out remaining Infos
			m_nReadOutDLInfos++;
			if (m_nReadOutDLInfos <= m_nDLNumber)
			{
				// The lock is checked again because a disconnect can unlock the queue between
				// requests. In that case the partly built index is discarded and the count is
				// marked unknown.
				if (CSharedObjects.CommManager.IsCmdQueueLocked)
				{
					m_GetDLInfoCmd.Index = m_nReadOutDLInfos;
					if (!CSharedObjects.CommManager.EnqueueCmd(m_nCmdQueueGroupID, m_GetDLInfoCmd))
					{
						ClearIndex();
						m_nDLNumber = -1;
					}
				}
				else
				{
					// command queue was unlocked meanwhile in the meantime, may be due to disconnection!
					ClearIndex();
					m_nDLNumber = -1;
				}
			}
			// infos are read out, continue
			else
			{
				if (CSharedObjects.CommManager.IsCmdQueueLocked)
				{
					// The counter restarts at 1 for the extended-info pass.
					m_nReadOutDLInfos = 1;
					m_GetDLInfo_ExtCmd.Index = m_nReadOutDLInfos;
					CSharedObjects.CommManager.EnqueueCmd(m_nCmdQueueGroupID, m_GetDLInfo_ExtCmd);
				}
				else
				{
					// command queue was unlocked meanwhile in the meantime, may be due to disconnection!
					ClearIndex();
					m_nDLNumber = -1;
				}
			}
		}

		/// <summary>
		/// Datalogger info ext. response received.
		/// </summary>
		/// <param name="Resp">Response received.</param>
		private void HandleGetDLInfoExt(CResponse Resp)
		{
			// Same guard as in HandleGetDLInfo: the response is ignored once the index has been
			// cleared.
			if (m_afAddressAutoFilled == null || m_afAddressAutoFilled.Length == 0)
			{
				return;
			}
			CDLIntervalRespRM2 DLExtInfoResp = (CDLIntervalRespRM2)Resp;
			m_afAddressAutoFilled[m_nReadOutDLInfos - 1] = false;
			if (DLExtInfoResp.IsDatasetCorrupt == true)
			{
				m_fCorruptDatasets = true;
			}
			else if (DLExtInfoResp.SuccessfullyParsed == true)
			{
				// This relies on the first pass having added exactly one row per dataset, in
				// device order.
				DataRow row = m_DataTableIndex.Rows[m_nReadOutDLInfos - 1];
				// The extended info's duration depends on the number of sub datasets stored in
				// that row. A NaN result leaves the Info column empty.
				int nSubDatasets = Convert.ToInt32(row["Sub"]);
                double dDuration = DLExtInfoResp.GetDuration(nSubDatasets);
                if (double.IsNaN(dDuration) == false)
                {
                    row["Info"] = CGeneralHelpers.GetDoubleSecondsAsString(dDuration);
                }
			}
			else
			{
				CSharedObjects.CommManager.UnlockCmdQueue(m_nCmdQueueGroupID);
				return;
			}
			// Read out remaining Infos
			m_nReadOutDLInfos++;
			if (m_nReadOutDLInfos <= m_nDLNumber)
			{
				if (CSharedObjects.CommManager.IsCmdQueueLocked)
				{
					m_GetDLInfo_ExtCmd.Index = m_nReadOutDLInfos;
					if (!CSharedObjects.CommManager.EnqueueCmd(m_nCmdQueueGroupID, m_GetDLInfo_ExtCmd))
					{
						ClearIndex();
						m_nDLNumber = -1;
					}
				}
				else
				{
					// command queue was unlocked meanwhile in the meantime, may be due to disconnection!
					ClearIndex();
					m_nDLNumber = -1;
				}
			}
			else
			{
				// The lock is released only after both passes complete. After that, selected and
				// marked datasets can be requested.
				CSharedObjects.CommManager.UnlockCmdQueue(m_nCmdQueueGroupID);
				FillIndexInfos();
				if (m_fCorruptDatasets == true)
				{
                    OKBox.ShowDialog(CDictionary.GetDictionaryEntry("CorruptDatasetsText"), CDictionary.GetDictionaryEntry("MainFormTitle"), OKBox.teIcon.Error);
					m_fCorruptDatasets = false;
				}
				//select first row automatically
				m_Index.MarkFirstRowInTable();
			}
		}
		private void FillIndexInfos()
		{
			m_Index.DeviceSN = CSharedObjects.ConnectedDeviceSerialNumber;

            string deviceProduct = "";
            if (CSharedObjects.ConnectedDeviceProductName.Contains("RADMAN2"))
            {
                deviceProduct = "RadMan 2" + CSharedObjects.ConnectedDeviceType.ToString();
            }
            m_Index.DevicePN = deviceProduct;
			m_Index.CalibrationDate = CSharedObjects.ConnectedDeviceCalibrationDate.ToString(CApplicationSettings.DateFormat, CSharedObjects.DateTimeFormatInfo);
			m_Index.NoOfIndices = m_nDLNumber.ToString();
			// Shown with at most one decimal: 42.37 becomes "42.4%" and 50 becomes "50%".
			m_Index.FreeMemory = m_rFreeMem.ToString("0.#", CSharedObjects.NumberFormatInfo) + "%";
			// Delete all is enabled only when the index has rows.
			if (m_DataTableIndex.Rows.Count > 0)
			{
				this.buttonItemDelAllDevMem.Enabled = true;
			}
		}
		private void SetGeneralRequest(params bool[] fReset)
		{
		}

		private void DoCommonDSAssignment( ref CDataset ds)
		{
			ds.DatasetHeader.DeviceProductName = CSharedObjects.ConnectedDeviceProductName;
            ((CDatasetHeaderHST_RM2)ds.DatasetHeader).DeviceType = CSharedObjects.ConnectedDeviceType;
			ds.DatasetHeader.PartNumber = CSharedObjects.ConnectedDevicePartNumber;
			ds.DatasetHeader.DeviceSerialNumber = CSharedObjects.ConnectedDeviceSerialNumber;
			ds.DatasetHeader.DeviceCalDueDate = CSharedObjects.ConnectedDeviceCalDueDate;
			ds.DatasetHeader.ProbeProductName = CSharedObjects.ConnectedProbeProductName;
			ds.DatasetHeader.ProbeSerialNumber = CSharedObjects.ConnectedProbeSerialNumber;
			ds.DatasetHeader.ProbeCalDate = CSharedObjects.ConnectedProbeCalibrationDate;
			ds.DatasetHeader.ProbeCalDueDate = CSharedObjects.ConnectedProbeCalDueDate;
			ds.DatasetHeader.ProbeFieldType = CSharedObjects.ConnectedProbeFieldType;
			ds.DatasetHeader.ProbeLowerFreqLimitA = CSharedObjects.ConnectedProbeLowerFreqLimitA;
			ds.DatasetHeader.ProbeUpperFreqLimitA = CSharedObjects.ConnectedProbeUpperFreqLimitA;
			ds.DatasetHeader.ProbeLowerFreqLimitB = CSharedObjects.ConnectedProbeLowerFreqLimitB;
			ds.DatasetHeader.ProbeUpperFreqLimitB = CSharedObjects.ConnectedProbeUpperFreqLimitB;
			ds.DatasetHeader.ShapedProbe = CSharedObjects.ConnectedProbeShaped;
			ds.DatasetHeader.ProbeStandardName = CSharedObjects.ConnectedProbeStandardName;

			CValuesChartHelpers.AssignDatasetZoom100Percent(ds);

			// Assign some useful default for some datasets
			CValuesChartHelpers.ResetTempValues(ds.DatasetHeader);

			// The auto-filled flag is set and the address assigned before the change handlers are
			// attached below. Because of this order, the automatic address does not raise
			// DS_AddressChanged, which would clear the flag and select the row.
			if (ds.DatasetHeader.HasGPS == true && CApplicationSettings.GPSSiteDataAutoFill == true)
			{
				// ds.Index is the 0-based slot set by OverwriteIndex.
				m_afAddressAutoFilled[ds.Index] = true;
				DataRow nearestSite = CSiteAutoFill.GetNearestSite(ds.DatasetHeader.GPSLatitude, ds.DatasetHeader.GPSLongitude, CApplicationSettings.GPSSiteAutoFillRadius);
				if (nearestSite != null)
				{
					ds.Address = (string)nearestSite["Site"];
				}
			}

			ds.TextCommentChanged += m_TextCommentChanged;
			ds.AddressChanged += m_AddressChanged;
			ds.ImageChanged += m_ImageChanged;
		}
		/// <summary>
		/// Handles the selected dataset request response.
		/// </summary>
		/// <param name="Resp">Response got.</param>
		private void HandleGetDLDataMarked(CResponse Resp)
		{
			CDLDatasetRespRM2 DLDataResp = (CDLDatasetRespRM2)Resp;
			m_ViewOptionsControl.Enabled = true;
			m_Index.Enabled = true;
			CSharedObjects.OnCommSequenceEnded();
			if (DLDataResp.IsDatasetCorrupt == true || DLDataResp.SuccessfullyParsed == false)
			{
				// Notify views
				foreach (TaskViewDatasetBase tView in m_aTaskViews)
				{
					tView.DatasetToDisplayChanged(null);
				}
				m_CurrentDataset = null;
				//MainFrm tryging to display corupt dataset
                if (DLDataResp.IsDatasetCorrupt == true)
                {
                    OKBox.ShowDialog(CDictionary.GetDictionaryEntry("CorruptDatasetsText"), CDictionary.GetDictionaryEntry("MainFormTitle"), OKBox.teIcon.Error);
                }
			}
			else //Datset successfully read od 
			{
				HistoryTimeScaleLocal = ((CDatasetHeaderHST_RM2)DLDataResp.Dataset.DatasetHeader).HistoryTimeScale;
				// Forces the dataset's index to its 0-based slot. The change handlers use this
				// index to address rows and arrays.
				CDataset ds = CDataset.OverwriteIndex(DLDataResp.Dataset, m_nSaveIndex);
				DoCommonDSAssignment(ref ds);
				m_aDatasets[m_nSaveIndex] = ds;
				foreach (TaskViewDatasetBase tView in m_aTaskViews)
				{
					tView.DatasetToDisplayChanged(ds);
				}
				m_CurrentDataset = ds;
				// The play button is enabled for both NOT_READ_OUT and READ_OUT. Playing a voice
				// comment that has not been read out fetches it first.
				if (m_aeVoiceComments[m_nSaveIndex] != teVoiceComment.NOT_AVAILABLE)
				{
					m_Index.ButtonPlayEnabled = true;
				}
				m_Index.SetFocusToIndex();
			}
		}

		private void HandleGetDLVoiceMarked(CResponse Resp)
		{
			CDLVoiceResp DLVoiceResp = (CDLVoiceResp)Resp;

			m_ViewOptionsControl.Enabled = true;
			m_Index.Enabled = true;
			CSharedObjects.OnCommSequenceEnded();

			if (DLVoiceResp.IsVoiceCorrupt == true)
			{
                OKBox.ShowDialog(CDictionary.GetDictionaryEntry("CorruptDatasetsText"), CDictionary.GetDictionaryEntry("MainFormTitle"), OKBox.teIcon.Error);
			}
			else if (DLVoiceResp.SuccessfullyParsed == true && m_aDatasets[m_nSaveIndex] != null)
			{
				m_aeVoiceComments[m_nSaveIndex] = teVoiceComment.READ_OUT;
				m_aDatasets[m_nSaveIndex].VoiceComment = DLVoiceResp.VoiceStream;
				// The play call returns the interval for the stop timer. When the timer fires, the
				// stop button is disabled again.
				timerVoiceStop.Interval = CTVCDataBaseLoggerHelper.PlayWaveStream(m_aDatasets[m_nSaveIndex].VoiceComment);
				timerVoiceStop.Enabled = true;
				m_Index.ButtonStopEnabled = true;
			}
		}
		/// <summary>
		/// Handles the selected dataset request response.
		/// </summary>
		/// <param name="Resp">Response got.</param>
		private void HandleGetDLDataSelected(CResponse Resp)
		{
			CDLDatasetRespRM2 DLDataResp = (CDLDatasetRespRM2)Resp;
			if (DLDataResp.IsDatasetCorrupt == true)
			{
				m_fCorruptDatasets = true;
				// A corrupt dataset is skipped and the scan moves on. It is reported once when the
				// read-out ends.
				m_nSaveIndex++;
				ReadOutSelectedDatasets();
			}
			else if (DLDataResp.SuccessfullyParsed == true)
			{
				CDataset ds = CDataset.OverwriteIndex(DLDataResp.Dataset, m_nSaveIndex);
				DoCommonDSAssignment(ref ds);
				m_aDatasets[m_nSaveIndex] = ds;
				// When voice is also needed, the index is kept so the next pass requests the voice
				// comment for the same slot.
				if (m_fNeedVoiceSelected == false)
				{
					m_nSaveIndex++;
				}
				ReadOutSelectedDatasets();
			}
			else
			{
				// An unparsable response ends the sequence and re-enables the controls. The
				// follow-up action is not run.
				m_ViewOptionsControl.Enabled = true;
				m_Index.Enabled = true;
				CSharedObjects.OnCommSequenceEnded();
			}
		}

		private void HandleGetDLVoiceSelected(CResponse Resp)
		{
			CDLVoiceResp DLVoiceResp = (CDLVoiceResp)Resp;
			if (DLVoiceResp.IsVoiceCorrupt == true)
			{
				m_fCorruptDatasets = true;
				m_nSaveIndex++;
				ReadOutSelectedDatasets();
			}
			else if (DLVoiceResp.SuccessfullyParsed == true)
			{
				// Voice is stored only if the dataset itself was read. Either way the scan
				// advances.
				if (m_aDatasets[m_nSaveIndex] != null)
				{
					m_aeVoiceComments[m_nSaveIndex] = teVoiceComment.READ_OUT;
					m_aDatasets[m_nSaveIndex].VoiceComment = DLVoiceResp.VoiceStream;
				}
				m_nSaveIndex++;
				ReadOutSelectedDatasets();
			}
			else
			{
				m_ViewOptionsControl.Enabled = true;
				m_Index.Enabled = true;
				CSharedObjects.OnCommSequenceEnded();
			}
		}

		/// <summary>
		/// handling event if response of device for delete all datasets command
		/// </summary>
		/// <param name="Resp">Response got.</param>
		private void HandleCmd_DelAllDevMem(CResponse Resp)
		{
			CErrorCodeResp RespTemp = (CErrorCodeResp)Resp;
			if (RespTemp.SuccessfullyParsed == true)
			{
				// A non-zero device error code is only traced, and the index is left as it was. A
				// zero code re-reads the emptied memory.
				if (RespTemp.ErrorCode != (int)EnumDevice.EErrors.EM_NO_ERROR)
				{
					System.Diagnostics.Trace.WriteLine("0150\t" + RespTemp.ErrorCode.ToString());
					System.Diagnostics.Trace.Flush();
				}
				else
				{
					StartReadOutDSInfos();
				}
			}

		}

		#endregion

		#region Local event handling

		private void DS_TextCommentChanged(CDataset Dataset)
		{
			// Show first 20 (or less) characters in the Index Comment column
			string sShowAsComment = Dataset.TextComment;
			// The index shows at most 20 characters; a 25-character comment shows as its first 20.
			// The full text stays in the dataset.
			if (sShowAsComment.Length > 20)
			{
				sShowAsComment = sShowAsComment.Substring(0, 20);
			}
			m_DataTableIndex.Rows[Dataset.Index]["Comment"] = sShowAsComment;
			// Adding any text selects the dataset so it is exported or saved. Clearing the text
			// does not deselect it.
			if (Dataset.TextComment != String.Empty)
			{
				SetColSelected(Dataset.Index, true);
			}
		}
		private void DS_AddressChanged(CDataset Dataset)
		{
			// An address set by the user is no longer auto-filled, so later site changes leave it
			// alone.
			m_afAddressAutoFilled[Dataset.Index] = false;
			if (Dataset.Address != String.Empty)
			{
				SetColSelected(Dataset.Index, true);
			}
		}
		private void DS_ImageChanged(CDataset Dataset, ImageChangedEventArgs e)
		{
			if (Dataset.HasImages == true)
			{
				SetColSelected(Dataset.Index, true);
			}
		}

		#endregion

		#region Generic event handling

		/// <summary>
		/// Task container got activated.
		/// </summary>
		private void TaskViewContainerDatalogger_Load(object sender, EventArgs e)
		{
			// this is needed to reset layout to stretching when docked again
			m_Index.Dock = System.Windows.Forms.DockStyle.Fill;
			LoadTaskViews();
			// This runs on Load so the task views exist before their tabs are created.
			CreateTabsAndShowTabControl(m_aTaskViews);
			m_fPrinterAvailable = (System.Drawing.Printing.PrinterSettings.InstalledPrinters.Count > 0);
			this.buttonItemPrintScreen.Enabled = m_fPrinterAvailable;
			// Build table for index
			if (m_DataTableIndex == null)
			{
				CTVCDataBaseLoggerHelper.InitDataTable(ref m_DataTableIndex);
				m_Index.AssignDataSource(m_DataTableIndex);

				this.Controls.Add(m_Index);
			}
		}

		/// <summary>
		/// Gets selected (mouse click or tab key) item in index (from view).
		/// </summary>
		/// <param name="sender">Class which sent the event</param>
		/// <param name="e">Forwarded event args</param>
		private void Index_MarkedDatasetChanged(IndexBase sender, IndexEventArgs e)
		{
			timerTimeToDisplay.Enabled = false;
			m_Index.ButtonPlayEnabled = false;
			if (e.DatasetIndex == -1)
			{
				// Notify views
				foreach (TaskViewDatasetBase tView in m_aTaskViews)
				{
					tView.DatasetToDisplayChanged(null);
				}
				m_CurrentDataset = null;
				return;
			}
			// e.DatasetIndex is 1-based and -1 means no row.
			if (m_aDatasets == null || e.DatasetIndex > m_aDatasets.Length)
			{
				e.Handled = false;
				return;
			}
            // Row is 1-based
            m_nDatasetIndexToDisplay = e.DatasetIndex - 1;

			// Maybe not read out yet because of low priority of index op compared to ReadOut; thats handled below
			// But the old dataset should also be cleared.
			if (m_aDatasets[m_nDatasetIndexToDisplay] == null && CSharedObjects.CommManager.IsCmdQueueLocked)
			{
				// Notify views
				foreach (TaskViewDatasetBase tView in m_aTaskViews)
				{
					tView.DatasetToDisplayChanged(null);
				}
				m_CurrentDataset = null;
				e.Handled = false;
				return;
			}
			// Display is deferred by timerTimeToDisplay (550 ms). Quick moves through the index
			// then draw only the last marked dataset.
			timerTimeToDisplay.Enabled = true;
		}
		/// <summary>
		/// Timer tick.
		/// </summary>
		private void ItIsTimeToDisplayTheDataset()
		{
			// m_nDatasetIndexToDisplay is 0-based here.
			int nIndex = m_nDatasetIndexToDisplay;
			if (m_aDatasets[nIndex] != null)
			{
				CDataset dsToDisplay = m_aDatasets[nIndex];
				CValuesChartHelpers.AssignDatasetZoom100Percent(dsToDisplay);
				CValuesChartHelpers.ResetTempValues(dsToDisplay.DatasetHeader);
				// Notify views
				foreach (TaskViewDatasetBase tView in m_aTaskViews)
				{
					tView.DatasetToDisplayChanged(dsToDisplay);
				}
				m_CurrentDataset = dsToDisplay;
				if (m_aeVoiceComments[nIndex] != teVoiceComment.NOT_AVAILABLE)
				{
					m_Index.ButtonPlayEnabled = true;
				}
			}
			else
			{
				// read out of dataset here.
				m_nSaveIndex = nIndex;
				// The device index is one more than the slot; the response handler stores into
				// m_nSaveIndex.
				m_GetDLDataCmdMarked.Index = nIndex + 1;
				// Controls are disabled only if the request was queued. If it was not, the index
				// stays usable.
				if (CSharedObjects.CommManager.EnqueueCmd(0, m_GetDLDataCmdMarked))
				{
					m_ViewOptionsControl.Enabled = false;
					m_Index.Enabled = false;
					CSharedObjects.OnCommSequenceStarting();
				}
			}
		}
		/// <summary>
		/// A checkbox to select the dataset for further useage (save/export) has been clicked.
		/// </summary>
		/// <param name="sender">Class which sent the event</param>
		/// <param name="e">Forwarded event args</param>
		private void Index_ColumnSelectedClicked(IndexBase sender, IndexEventArgs e)
		{
			// Rows and arrays are 0-based; e.DatasetIndex is 1-based.
			int nIndex = e.DatasetIndex - 1;
			bool fValue = (bool)m_DataTableIndex.Rows[nIndex]["Selected"];
			// Check, if there is content to be deleted

			if (fValue == true && m_aDatasets[nIndex] != null)
			{
				// Deselecting asks for confirmation only when the user added content: text,
				// images, or an address not filled automatically. An auto-filled address alone
				// does not count.
				if ((m_aDatasets[nIndex].TextComment != string.Empty) ||
					(m_aDatasets[nIndex].Address != string.Empty && m_afAddressAutoFilled[nIndex] == false) ||
					(m_aDatasets[nIndex].HasImages == true))
				{
                    if (YesNoBox.ShowDialog(CDictionary.GetDictionaryEntry("DeselectDSQuestion"), CDictionary.GetDictionaryEntry("MainFormTitle")) != DialogResult.Yes)
					{
						return;
					}
				}
			}
			SetColSelected(nIndex, !fValue);
		}
		/// <summary>
		/// Handles a click of the play button.
		/// </summary>
		/// <param name="sender">Class which sent the event</param>
		/// <param name="e">Forwarded event args</param>
		private void Index_PlayInfoClicked(IndexBase sender, IndexEventArgs e)
		{
			int nIndex = e.DatasetIndex - 1;
			if (m_aDatasets[nIndex] != null)
			{
				timerVoiceStop.Enabled = false;
				m_Index.ButtonStopEnabled = false;
				// A voice comment already read out is played from memory. One not yet read out is
				// fetched first and played by HandleGetDLVoiceMarked. NOT_AVAILABLE does nothing.
				if (m_aeVoiceComments[nIndex] == teVoiceComment.READ_OUT)
				{
					if (m_aDatasets[nIndex].VoiceComment != null)
					{
						timerVoiceStop.Interval = CTVCDataBaseLoggerHelper.PlayWaveStream(m_aDatasets[nIndex].VoiceComment);
						timerVoiceStop.Enabled = true;
						m_Index.ButtonStopEnabled = true;
					}
				}
				else if (m_aeVoiceComments[nIndex] == teVoiceComment.NOT_READ_OUT)
				{
					m_nSaveIndex = nIndex;
					// The voice request uses the 1-based device index directly.
					m_GetDLVoiceCmdMarked.Index = e.DatasetIndex;
					if (CSharedObjects.CommManager.EnqueueCmd(0, m_GetDLVoiceCmdMarked))
					{
						m_ViewOptionsControl.Enabled = false;
						m_Index.Enabled = false;
						CSharedObjects.OnCommSequenceStarting();
					}
				}
			}
		}
		/// <summary>
		/// Handles a click of the stop button.
		/// </summary>
		/// <param name="sender">Class which sent the event</param>
		/// <param name="e">Forwarded event args</param>
		private void Index_StopInfoClicked(IndexBase sender, EventArgs e)
		{
			timerVoiceStop.Enabled = false;
			m_Index.ButtonStopEnabled = false;
			CTVCDataBaseLoggerHelper.StopWaveStream();
		}
		/// <summary>
		/// Sites have been modified, so the nearest site is to be refreshed
		/// </summary>
		/// <param name="e"></param>
		private void CSiteAutoFill_SitesModified(EventArgs e)
		{
			DataRow drNearestSite;
			// Only auto-filled addresses of datasets already read are refreshed. A site beyond the
			// radius leaves the old address in place.
			for (int nIndex = 0; nIndex < m_nDLNumber; nIndex++)
			{
				if (m_afAddressAutoFilled[nIndex] == true && m_aDatasets[nIndex] != null)
				{
					// The handler is detached while the address is replaced. Otherwise
					// DS_AddressChanged would clear the auto-filled flag and select the row.
					m_aDatasets[nIndex].AddressChanged -= m_AddressChanged;
					drNearestSite = CSiteAutoFill.GetNearestSite(m_aDatasets[nIndex].DatasetHeader.GPSLatitude, m_aDatasets[nIndex].DatasetHeader.GPSLongitude, CApplicationSettings.GPSSiteAutoFillRadius);
					if (drNearestSite != null)
					{
						m_aDatasets[nIndex].Address = (string)drNearestSite["Site"];
					}
					m_aDatasets[nIndex].AddressChanged += m_AddressChanged;
				}
			}
		}

		/// <summary>
		/// Constructs the queue of cmds for reading out the selected datasets.
		/// </summary>
		private void ReadOutSelectedDatasets()
		{
			// Reads the selected datasets one at a time. Each call sends at most one request and
			// returns, and that request's response handler calls back in here. m_nSaveIndex is the
			// 0-based position the scan resumes from. Once no selected row lacks data (or voice,
			// when needed), the controls are re-enabled and AfterReadOutOfSelectedDatasets runs.
			if ( m_DataTableIndex == null )
			{
				return;
			}
			// A locked queue means the index read-out still holds the device, so no dataset
			// request is sent now.
			if ( CSharedObjects.CommManager.IsCmdQueueLocked )
			{
				return;
			}
			int nColIndex = this.m_DataTableIndex.Columns.IndexOf("Selected");
			CCommand Cmd = null;
			int nIndex;
			for ( nIndex = m_nSaveIndex; nIndex < m_nDLNumber; nIndex++ )
			{
				// The scan position is stored before any request goes out, so the response handler
				// knows which slot to fill.
				m_nSaveIndex = nIndex;
				if ( (bool)m_DataTableIndex.Rows[nIndex][nColIndex] )
				{
					// If the data is missing, it is fetched first. The voice comment for the same
					// slot is requested on a later pass, because the data handler does not advance
					// m_nSaveIndex while m_fNeedVoiceSelected is set.
					if (m_aDatasets[nIndex] == null)
					{
						// Device indices are 1-based; slot 0 is device dataset 1.
						m_GetDLDataCmdSelected.Index = nIndex + 1;
						Cmd = m_GetDLDataCmdSelected;
					}
					else if (m_fNeedVoiceSelected == true &&
                        m_aeVoiceComments[nIndex] == teVoiceComment.NOT_READ_OUT)
					{
						m_GetDLVoiceCmdSelected.Index = nIndex + 1;
						Cmd = m_GetDLVoiceCmdSelected;
					}
					if (Cmd != null)
					{
						// The comm sequence is started only once per read-out. Later passes reuse
						// the sequence that is already running.
						if (!CSharedObjects.CommSequenceStarted)
						{
							m_ViewOptionsControl.Enabled = false;
							m_Index.Enabled = false;
							CSharedObjects.OnCommSequenceStarting();
						}
						CSharedObjects.CommManager.EnqueueCmd(0, Cmd);
						return;
					}
				}
			}
			// All read out
			if (nIndex >= m_nDLNumber)
			{
				m_ViewOptionsControl.Enabled = true;
				m_Index.Enabled = true;
				CSharedObjects.OnCommSequenceEnded();
				// The corrupt flag is collected by both selected-response handlers over the whole
				// pass and reported once here.
				if (m_fCorruptDatasets == true)
				{
                    System.Media.SystemSounds.Exclamation.Play();
                    OKBox.ShowDialog(CDictionary.GetDictionaryEntry("CorruptDatasetsText"), CDictionary.GetDictionaryEntry("MainFormTitle"), OKBox.teIcon.Error);
                    m_fCorruptDatasets = false;
				}
				AfterReadOutOfSelectedDatasets();
			}
		}
        private void AfterReadOutOfSelectedDatasetsSaveToDB()
        {
            // The import box runs the store step modally, with the selected count as its total.
            m_ImportBox.ShowModalImportDatasets(AfterReadOutOfSelectedDatasetsSaveToDB_, m_nCountSelected);
        }

        /// <summary>
        /// Part of Save to archive command. Called after ReadOutSelectedDatasets was completed successfully.
        /// </summary>
        private void AfterReadOutOfSelectedDatasetsSaveToDB_()
        {
            // Stores each selected dataset that was read. A dataset whose MD5 hash is already in
            // the archive is counted as existing and not stored again.
            int nColIndex = this.m_DataTableIndex.Columns.IndexOf("Selected");
            int nCounter = 0;
            int nCounterDS = 0;
            for (int nIndex = 0; nIndex < m_nDLNumber; nIndex++)
            {
                if ((bool)m_DataTableIndex.Rows[nIndex][nColIndex])
                {
                    if (m_aDatasets[nIndex] != null)
                    {
                        if (!CSharedObjects.DatasetArchive.DatasetExists(m_aDatasets[nIndex].MD5Hash128Bit))
                        {
                            CSharedObjects.DatasetArchive.StoreDataset(m_aDatasets[nIndex]);
                            nCounter++;
                        }
                        else
                        {
                            ++nCounterDS;
                        }
                    }
                    // When dataset has been removed or modified, select it again
                    // and that has do be done AFTER it is actually sure that it has been already stored to DB, 
                    // hence no entry for dataset of the same MD5 any more
                    SetColSelected(nIndex, false);
                    m_ImportBox.ExportedImportedItems++;
                }
            }
      

          string sText = CDictionary.GetDictionaryEntry("XDatasetsImported");
        // The placeholder is replaced with the stored count; for example "$01$ datasets imported"
        // with 3 stored becomes "3 datasets imported".
        sText = sText.Replace("$01$", nCounter.ToString());
         
          if (nCounterDS > 0)
          {
            sText += "\n" +  CDictionary.GetDictionaryEntry("XDatasetsAlreadyExist");
            // The first placeholder has already been replaced, so this Replace only affects the
            // appended line.
            sText = sText.Replace("$01$", nCounterDS.ToString());

          }        
          OKBox.ShowDialog(sText, CDictionary.GetDictionaryEntry("MainFormTitle"), OKBox.teIcon.Info);
            // Raised once after the whole batch so that listeners refresh a single time.
            CSharedObjects.DatasetArchive.OnDatasetArchiveModified();
        }

		/// <summary>
		/// Dataset getter as needed by module CTVCDataBaseLoggerHelper for importing/exporting datasets
		/// </summary>
		/// <param name="Reset">True to start over.</param>
		/// <returns>Dataset to be exported or NULL if done.</returns>
		private CDataset GetNextDatasetForExportWithCurrent( bool Reset )
		{
            // Returns the selected datasets first, then the currently displayed dataset once, if
            // none of the selected ones was it.
            if (Reset == true)
            {
                m_fCurrentDSExported = false;
            }
            CDataset ds = GetNextDatasetForExport(Reset);
			if ( ds != null )
			{
				return ds;
			}
            if (m_fCurrentDSExported == false && m_CurrentDataset != null)
            {
                m_fCurrentDSExported = true;
                return m_CurrentDataset;
            }
            return null;
		}
		/// <summary>
		/// Dataset getter as needed by module CTVCDataBaseLoggerHelper for importing/exporting datasets
		/// </summary>
		/// <param name="Reset">True to start over.</param>
		/// <returns>Dataset to be exported or NULL if done.</returns>
		private CDataset GetNextDatasetForExport( bool Reset )
		{
			// m_nExportCounter is the row to resume from. Reset restarts at row 0.
			if ( Reset == true )
			{
				m_nExportCounter = 0;
			}
			int nColIndex = this.m_DataTableIndex.Columns.IndexOf("Selected");
			for ( int nIndex = m_nExportCounter; nIndex < m_DataTableIndex.Rows.Count; nIndex++ )
			{
				m_nExportCounter = nIndex;
				if ( (bool)m_DataTableIndex.Rows[nIndex][nColIndex] )
				{
					CDataset ds = m_aDatasets[nIndex];
					if ( ds != null )
					{
                        // The zoom and temporary values are reset only on datasets not on screen,
                        // so the displayed view keeps its state. Returning the displayed dataset
                        // marks it as exported.
                        if (ds != m_CurrentDataset)
						{
							CValuesChartHelpers.AssignDatasetZoom100Percent(ds); 
							CValuesChartHelpers.ResetTempValues(ds.DatasetHeader);
						}
                        else
                        {
                            m_fCurrentDSExported = true;
                        }
						// The counter is set past the returned row, so the next call continues
						// after it.
						m_nExportCounter++;
						return ds;
					}
				}
			}
			return null;
		}

		/// <summary>
		/// Part of Export CSV command. Called after ReadOutSelectedDatasets was completed successfully.
		/// </summary>
		private void AfterReadOutOfSelectedDatasetsExportCSV()
		{
			// call module to export datasets to csv
			CTVCDataBaseLoggerHelper.ExportDatasetsToCSV(new CTVCDataBaseLoggerHelper.GetNextDatasetForExportDelegate(GetNextDatasetForExport));
		}

		/// <summary>
		/// Part of Open in Word command. Called after ReadOutSelectedDatasets was completed successfully.
		/// </summary>
		private void AfterReadOutOfSelectedDatasetsOpenWord()
		{
			// call module to export datasets to Word
            CTVCDataBaseLoggerHelper.OpenDatasetsInWord(new CTVCDataBaseLoggerHelper.GetNextDatasetForExportDelegate(GetNextDatasetForExport));
        }

		/// <summary>
		/// Part of Open in Excel command. Called after ReadOutSelectedDatasets was completed successfully.
		/// </summary>
		private void AfterReadOutOfSelectedDatasetsOpenExcel()
		{
			// call module to export datasets to excel
			CTVCDataBaseLoggerHelper.OpenDatasetsInExcel(new CTVCDataBaseLoggerHelper.GetNextDatasetForExportDelegate(GetNextDatasetForExport));
		}

		/// <summary>
		/// Part of print report command. Called after ReadOutSelectedDatasets was completed successfully.
		/// </summary>
		private void AfterReadOutOfSelectedDatasetsPrintReport()
		{
			// call module to print report of datasets
			CTVCDataBaseLoggerHelper.PrintReport(new CTVCDataBaseLoggerHelper.GetNextDatasetForExportDelegate(GetNextDatasetForExport), false);
		}

		/// <summary>
		/// Part of print report preview command. Called after ReadOutSelectedDatasets was completed successfully.
		/// </summary>
		private void AfterReadOutOfSelectedDatasetsPrintReportPreview()
		{
			// call module to show report preview of datasets
			CTVCDataBaseLoggerHelper.PrintReport(new CTVCDataBaseLoggerHelper.GetNextDatasetForExportDelegate(GetNextDatasetForExport), true);
		}
		private delegate void AfterReadOutOfSelectedDatasetsDelegate();
		private AfterReadOutOfSelectedDatasetsDelegate AfterReadOutOfSelectedDatasets;

		private void buttonItemExportCSV_Click(object sender, EventArgs e)
		{
			// Each action restarts the scan at slot 0 and decides whether voice comments are
			// needed. Only Save to archive reads them. The follow-up action runs once all selected
			// data is present.
			m_nSaveIndex = 0;
			m_fNeedVoiceSelected = false;
			AfterReadOutOfSelectedDatasets = new AfterReadOutOfSelectedDatasetsDelegate(AfterReadOutOfSelectedDatasetsExportCSV);
			ReadOutSelectedDatasets();
		}
        private void buttonItemSaveToDB_Click(object sender, EventArgs e)
        {
            m_nSaveIndex = 0;
            m_fNeedVoiceSelected = true;
            AfterReadOutOfSelectedDatasets = new AfterReadOutOfSelectedDatasetsDelegate(AfterReadOutOfSelectedDatasetsSaveToDB);
            ReadOutSelectedDatasets();
        }

		private void buttonItemDelAllDevMem_Click(object sender, EventArgs e)
		{
			object[] aWizResult;
			// The wizard warns only when the index lists datasets. Deleting cannot be undone.
			if (m_DataTableIndex.Rows.Count > 0)
			{
				// there are datasets in device memory, so make first use of WS with wanring such situation is undoable
				aWizResult = Wizard.ShowWizard(CDictionary.GetDictionaryEntry("WizardDelAllDevMemCaption"), new WSDelAllDatasetsDevMem(), (int)WSDelAllDatasetsDevMem.eWizAct.Warning);
			}
			else
			{
				// there are no datasets in device memory, so make first use of WS without wanring
				aWizResult = Wizard.ShowWizard(CDictionary.GetDictionaryEntry("WizardDelAllDevMemCaption"), new WSDelAllDatasetsDevMem(), (int)WSDelAllDatasetsDevMem.eWizAct.NoWarning);
			}
			switch ((WSDelAllDatasetsDevMem.eWizRes)aWizResult[0])
			{
				case WSDelAllDatasetsDevMem.eWizRes.OKPressed:
					// The device request is sent only when the user presses OK.
					m_DL_DEL_ALLCmd.ResponseHandler = new ResponseHandlerDelegate(HandleCmd_DelAllDevMem);
					CSharedObjects.CommManager.EnqueueCmd(0, m_DL_DEL_ALLCmd);
					break;
				default:
					break;
			}
		}
		private void buttonItemOpenInWord_Click(object sender, EventArgs e)
		{
			m_nSaveIndex = 0;
			m_fNeedVoiceSelected = false;
			AfterReadOutOfSelectedDatasets = new AfterReadOutOfSelectedDatasetsDelegate(AfterReadOutOfSelectedDatasetsOpenWord);
			ReadOutSelectedDatasets();
		}

		private void buttonItemOpenInExcel_Click(object sender, EventArgs e)
		{
			m_nSaveIndex = 0;
			m_fNeedVoiceSelected = false;
			AfterReadOutOfSelectedDatasets = new AfterReadOutOfSelectedDatasetsDelegate(AfterReadOutOfSelectedDatasetsOpenExcel);
			ReadOutSelectedDatasets();
		}

		private void buttonItemCopyScreen_Click(object sender, EventArgs e)
		{
			CopyScreenToClipboard();
		}
        private void buttonItemPrintScreen_Click(object sender, EventArgs e)
        {
            CopyScreenToPrinter();
        }

		/// <summary>
		/// Fires after the playback length returned by PlayWaveStream. It only resets the stop
		/// button.
		/// </summary>
		private void timerVoiceStop_Tick(object sender, EventArgs e)
		{
			timerVoiceStop.Enabled = false;
			m_Index.ButtonStopEnabled = false;
		}

		private void buttonItemPrintReport_Click(object sender, EventArgs e)
		{
			m_nSaveIndex = 0;
			m_fNeedVoiceSelected = false;
			AfterReadOutOfSelectedDatasets = new AfterReadOutOfSelectedDatasetsDelegate(AfterReadOutOfSelectedDatasetsPrintReport);
			ReadOutSelectedDatasets();
		}

		private void buttonItemPrintPreviewReport_Click(object sender, EventArgs e)
		{
			m_nSaveIndex = 0;
			m_fNeedVoiceSelected = false;
			AfterReadOutOfSelectedDatasets = new AfterReadOutOfSelectedDatasetsDelegate(AfterReadOutOfSelectedDatasetsPrintReportPreview);
			ReadOutSelectedDatasets();
		}
		/// <summary>
		/// Timer tick, indicating that it is time to display the newly assigned dataset.
		/// This is needed to reduce the amount of charts new drawn.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void timerTimeToDisplay_Tick(object sender, EventArgs e)
		{
			// One-shot: the timer is stopped before the display so each mark triggers at most one
			// display.
			timerTimeToDisplay.Enabled = false;
			ItIsTimeToDisplayTheDataset();
		}

		#endregion

		#region Member fields

		/// <summary>
		/// The index
		/// </summary>
		private IndexDatalogger m_Index = new IndexDatalogger();
		/// <summary>
		/// Data table of the index
		/// </summary>
		private DataTable m_DataTableIndex = null;
        /// <summary>
        /// If Printer available
        /// </summary>
        private bool m_fPrinterAvailable = false;        
        /// <summary>
        /// Flag that indicates the current DS is exported already.
        /// </summary>
        private bool m_fCurrentDSExported = false;

		/// <summary>
		/// The timer
		/// </summary>
		private System.Windows.Forms.Timer timerVoiceStop;
		private System.ComponentModel.IContainer components;
		/// <summary>
		/// Index of dataset whose to be displayed from datalogger
		/// </summary>
		private int m_nDatasetIndexToDisplay;
		private int HistoryTimeScaleLocal;

		#endregion

        /// <summary>
        /// Index of last output dataset</summary>
        private int m_nExportCounter = 0;

		/// <summary>
		/// State of the voice comment of a dataset.
		/// </summary>
		private enum teVoiceComment : int
		{
			NOT_AVAILABLE = 0,
			NOT_READ_OUT = 1,
			READ_OUT = 2,
		}

        #region Designer-generated code

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        private DevComponents.DotNetBar.Bar toolbar1;
        private DevComponents.DotNetBar.ItemContainer ribbonBarDataset;
        private DevComponents.DotNetBar.ItemContainer itemContainerDataset1;
        private DevComponents.DotNetBar.LabelItem labelItemDataset;
        private DevComponents.DotNetBar.ItemContainer itemContainerDataset2;
        private DevComponents.DotNetBar.ButtonItem buttonItemExportCSV;
        private DevComponents.DotNetBar.ButtonItem buttonItemOpenInExcel;
        private DevComponents.DotNetBar.ButtonItem buttonItemSaveToDB;
        private DevComponents.DotNetBar.ItemContainer ribbonBarSnapshot;
        private DevComponents.DotNetBar.ItemContainer itemContainerSnapshot1;
        private DevComponents.DotNetBar.LabelItem labelItemSnapshot;
        private DevComponents.DotNetBar.ItemContainer itemContainerSnapshot2;
        private DevComponents.DotNetBar.ButtonItem buttonItemCopyScreen;
        private DevComponents.DotNetBar.ButtonItem buttonItemPrintScreen;
        private DevComponents.DotNetBar.ItemContainer ribbonBarReport;
        private DevComponents.DotNetBar.ItemContainer itemContainerReport1;
        private DevComponents.DotNetBar.LabelItem labelItemReport;
        private DevComponents.DotNetBar.ItemContainer itemContainerReport2;
        private DevComponents.DotNetBar.ButtonItem buttonItemPrintReport;
        private DevComponents.DotNetBar.ButtonItem buttonItemPrintPreviewReport;
        private DevComponents.DotNetBar.ButtonItem buttonItemOpenInWord;
        private System.Windows.Forms.Timer timerTimeToDisplay;
        private DevComponents.DotNetBar.ButtonItem buttonItemDelAllDevMem;

        /// <summary>
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.timerVoiceStop = new System.Windows.Forms.Timer(this.components);
            this.toolbar1 = new DevComponents.DotNetBar.Bar();
            this.ribbonBarDataset = new DevComponents.DotNetBar.ItemContainer();
            this.itemContainerDataset1 = new DevComponents.DotNetBar.ItemContainer();
            this.labelItemDataset = new DevComponents.DotNetBar.LabelItem();
            this.itemContainerDataset2 = new DevComponents.DotNetBar.ItemContainer();
            this.buttonItemExportCSV = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemOpenInExcel = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemSaveToDB = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemDelAllDevMem = new DevComponents.DotNetBar.ButtonItem();
            this.ribbonBarSnapshot = new DevComponents.DotNetBar.ItemContainer();
            this.itemContainerSnapshot1 = new DevComponents.DotNetBar.ItemContainer();
            this.labelItemSnapshot = new DevComponents.DotNetBar.LabelItem();
            this.itemContainerSnapshot2 = new DevComponents.DotNetBar.ItemContainer();
            this.buttonItemCopyScreen = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemPrintScreen = new DevComponents.DotNetBar.ButtonItem();
            this.ribbonBarReport = new DevComponents.DotNetBar.ItemContainer();
            this.itemContainerReport1 = new DevComponents.DotNetBar.ItemContainer();
            this.labelItemReport = new DevComponents.DotNetBar.LabelItem();
            this.itemContainerReport2 = new DevComponents.DotNetBar.ItemContainer();
            this.buttonItemPrintReport = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemPrintPreviewReport = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemOpenInWord = new DevComponents.DotNetBar.ButtonItem();
            this.timerTimeToDisplay = new System.Windows.Forms.Timer(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.toolbar1)).BeginInit();
            this.SuspendLayout();
            // 
            // timerVoiceStop
            // 
            this.timerVoiceStop.Tick += new System.EventHandler(this.timerVoiceStop_Tick);
            // 
            // toolbar1
            // 
            this.toolbar1.Items.AddRange(new DevComponents.DotNetBar.BaseItem[] {
            this.ribbonBarDataset,
            this.ribbonBarSnapshot,
            this.ribbonBarReport});
            this.toolbar1.Location = new System.Drawing.Point(29, 470);
            this.toolbar1.Name = "toolbar1";
            this.toolbar1.Size = new System.Drawing.Size(496, 42);
            this.toolbar1.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
            this.toolbar1.TabIndex = 5;
            this.toolbar1.TabStop = false;
            this.toolbar1.Visible = false;
            // 
            // ribbonBarDataset
            // 
            this.ribbonBarDataset.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical;
            this.ribbonBarDataset.MinimumSize = new System.Drawing.Size(0, 0);
            this.ribbonBarDataset.Name = "ribbonBarDataset";
            this.ribbonBarDataset.SubItems.AddRange(new DevComponents.DotNetBar.BaseItem[] {
            this.itemContainerDataset1,
            this.itemContainerDataset2});
            // 
            // itemContainerDataset1
            // 
            this.itemContainerDataset1.BeginGroup = true;
            this.itemContainerDataset1.HorizontalItemAlignment = DevComponents.DotNetBar.eHorizontalItemsAlignment.Center;
            this.itemContainerDataset1.MinimumSize = new System.Drawing.Size(0, 0);
            this.itemContainerDataset1.Name = "itemContainerDataset1";
            this.itemContainerDataset1.SubItems.AddRange(new DevComponents.DotNetBar.BaseItem[] {
            this.labelItemDataset});
            // 
            // labelItemDataset
            // 
            this.labelItemDataset.BorderType = DevComponents.DotNetBar.eBorderType.None;
            this.labelItemDataset.ForeColor = System.Drawing.Color.Gray;
            this.labelItemDataset.Name = "labelItemDataset";
            this.labelItemDataset.Text = "ribbonBarDataset";
            // 
            // itemContainerDataset2
            // 
            this.itemContainerDataset2.MinimumSize = new System.Drawing.Size(0, 0);
            this.itemContainerDataset2.Name = "itemContainerDataset2";
            this.itemContainerDataset2.SubItems.AddRange(new DevComponents.DotNetBar.BaseItem[] {
            this.buttonItemExportCSV,
            this.buttonItemOpenInExcel,
            this.buttonItemSaveToDB,
            this.buttonItemDelAllDevMem});
            // 
            // buttonItemExportCSV
            // 
            this.buttonItemExportCSV.Enabled = false;
            this.buttonItemExportCSV.Name = "buttonItemExportCSV";
            this.buttonItemExportCSV.Text = "CSV";
            this.buttonItemExportCSV.Click += new System.EventHandler(this.buttonItemExportCSV_Click);
            // 
            // buttonItemOpenInExcel
            // 
            this.buttonItemOpenInExcel.Enabled = false;
            this.buttonItemOpenInExcel.Name = "buttonItemOpenInExcel";
            this.buttonItemOpenInExcel.Text = "Excel";
            this.buttonItemOpenInExcel.Click += new System.EventHandler(this.buttonItemOpenInExcel_Click);
            // 
            // buttonItemSaveToDB
            // 
            this.buttonItemSaveToDB.Enabled = false;
            this.buttonItemSaveToDB.Name = "buttonItemSaveToDB";
            this.buttonItemSaveToDB.Text = "Save";
            this.buttonItemSaveToDB.Click += new System.EventHandler(this.buttonItemSaveToDB_Click);
            // 
            // buttonItemDelAllDevMem
            // 
            this.buttonItemDelAllDevMem.Enabled = false;
            this.buttonItemDelAllDevMem.Name = "buttonItemDelAllDevMem";
            this.buttonItemDelAllDevMem.Text = "DelAll";
            this.buttonItemDelAllDevMem.Click += new System.EventHandler(this.buttonItemDelAllDevMem_Click);
            // 
            // ribbonBarSnapshot
            // 
            this.ribbonBarSnapshot.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical;
            this.ribbonBarSnapshot.MinimumSize = new System.Drawing.Size(0, 0);
            this.ribbonBarSnapshot.Name = "ribbonBarSnapshot";
            this.ribbonBarSnapshot.SubItems.AddRange(new DevComponents.DotNetBar.BaseItem[] {
            this.itemContainerSnapshot1,
            this.itemContainerSnapshot2});
            // 
            // itemContainerSnapshot1
            // 
            this.itemContainerSnapshot1.BeginGroup = true;
            this.itemContainerSnapshot1.HorizontalItemAlignment = DevComponents.DotNetBar.eHorizontalItemsAlignment.Center;
            this.itemContainerSnapshot1.MinimumSize = new System.Drawing.Size(0, 0);
            this.itemContainerSnapshot1.Name = "itemContainerSnapshot1";
            this.itemContainerSnapshot1.SubItems.AddRange(new DevComponents.DotNetBar.BaseItem[] {
            this.labelItemSnapshot});
            // 
            // labelItemSnapshot
            // 
            this.labelItemSnapshot.BorderType = DevComponents.DotNetBar.eBorderType.None;
            this.labelItemSnapshot.ForeColor = System.Drawing.Color.Gray;
            this.labelItemSnapshot.Name = "labelItemSnapshot";
            this.labelItemSnapshot.Text = "ribbonBarSnapshot";
            // 
            // itemContainerSnapshot2
            // 
            this.itemContainerSnapshot2.MinimumSize = new System.Drawing.Size(0, 0);
            this.itemContainerSnapshot2.Name = "itemContainerSnapshot2";
            this.itemContainerSnapshot2.SubItems.AddRange(new DevComponents.DotNetBar.BaseItem[] {
            this.buttonItemCopyScreen,
            this.buttonItemPrintScreen});
            // 
            // buttonItemCopyScreen
            // 
            this.buttonItemCopyScreen.Name = "buttonItemCopyScreen";
            this.buttonItemCopyScreen.Text = "Copy";
            this.buttonItemCopyScreen.Click += new System.EventHandler(this.buttonItemCopyScreen_Click);
            // 
            // buttonItemPrintScreen
            // 
            this.buttonItemPrintScreen.Name = "buttonItemPrintScreen";
            this.buttonItemPrintScreen.Text = "Print";
            this.buttonItemPrintScreen.Click += new System.EventHandler(this.buttonItemPrintScreen_Click);
            // 
            // ribbonBarReport
            // 
            this.ribbonBarReport.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical;
            this.ribbonBarReport.MinimumSize = new System.Drawing.Size(0, 0);
            this.ribbonBarReport.Name = "ribbonBarReport";
            this.ribbonBarReport.SubItems.AddRange(new DevComponents.DotNetBar.BaseItem[] {
            this.itemContainerReport1,
            this.itemContainerReport2});
            // 
            // itemContainerReport1
            // 
            this.itemContainerReport1.BeginGroup = true;
            this.itemContainerReport1.HorizontalItemAlignment = DevComponents.DotNetBar.eHorizontalItemsAlignment.Center;
            this.itemContainerReport1.MinimumSize = new System.Drawing.Size(0, 0);
            this.itemContainerReport1.Name = "itemContainerReport1";
            this.itemContainerReport1.SubItems.AddRange(new DevComponents.DotNetBar.BaseItem[] {
            this.labelItemReport});
            // 
            // labelItemReport
            // 
            this.labelItemReport.BorderType = DevComponents.DotNetBar.eBorderType.None;
            this.labelItemReport.ForeColor = System.Drawing.Color.Gray;
            this.labelItemReport.Name = "labelItemReport";
            this.labelItemReport.Text = "ribbonBarReport";
            // 
            // itemContainerReport2
            // 
            this.itemContainerReport2.MinimumSize = new System.Drawing.Size(0, 0);
            this.itemContainerReport2.Name = "itemContainerReport2";
            this.itemContainerReport2.SubItems.AddRange(new DevComponents.DotNetBar.BaseItem[] {
            this.buttonItemPrintReport,
            this.buttonItemPrintPreviewReport,
            this.buttonItemOpenInWord});
            // 
            // buttonItemPrintReport
            // 
            this.buttonItemPrintReport.Enabled = false;
            this.buttonItemPrintReport.Name = "buttonItemPrintReport";
            this.buttonItemPrintReport.Text = "Report";
            this.buttonItemPrintReport.Click += new System.EventHandler(this.buttonItemPrintReport_Click);
            // 
            // buttonItemPrintPreviewReport
            // 
            this.buttonItemPrintPreviewReport.Enabled = false;
            this.buttonItemPrintPreviewReport.Name = "buttonItemPrintPreviewReport";
            this.buttonItemPrintPreviewReport.Text = "Prev";
            this.buttonItemPrintPreviewReport.Click += new System.EventHandler(this.buttonItemPrintPreviewReport_Click);
            // 
            // buttonItemOpenInWord
            // 
            this.buttonItemOpenInWord.Enabled = false;
            this.buttonItemOpenInWord.Name = "buttonItemOpenInWord";
            this.buttonItemOpenInWord.Text = "Word";
            this.buttonItemOpenInWord.Click += new System.EventHandler(this.buttonItemOpenInWord_Click);
            // 
            // timerTimeToDisplay
            // 
            this.timerTimeToDisplay.Interval = 550;
            this.timerTimeToDisplay.Tick += new System.EventHandler(this.timerTimeToDisplay_Tick);
            // 
            // TaskViewContainerDatalogger
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.Controls.Add(this.toolbar1);
            this.Name = "TaskViewContainerDatalogger";
            this.Load += new System.EventHandler(this.TaskViewContainerDatalogger_Load);
            this.Controls.SetChildIndex(this.toolbar1, 0);
            ((System.ComponentModel.ISupportInitialize)(this.toolbar1)).EndInit();
            this.ResumeLayout(false);

		}

		#endregion
		#endregion

	}
	#endregion
}
