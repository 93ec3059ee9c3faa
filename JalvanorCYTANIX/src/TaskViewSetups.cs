/*
 * Shows device setups in one of three child controls, one per device family, stacked in a single
 * panel with at most one visible at a time. Setups reach a child control either by reading them
 * from the connected device or by loading a setup file, and DisplayingSetup, given the control as
 * sender, makes that control the visible one. Connection events from the shared communication
 * manager drive OnConnecting, OnConnected and OnDisconnected, which enable or disable the read,
 * send, open and save commands of the base view. Those handlers act only while the view is active,
 * so BecomeActive replays the current connection state when the view is shown.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using System.IO;
using Jalvanor.Setup.NBM;
using Jalvanor.DeviceCommunication.NBM;
using Jalvanor.Constants;

namespace Jalvanor.CYTANIX
{
  public class TaskViewSetups : TaskViewConfigBase
  {
    /// <summary>
    /// Tells whether a child control holds nothing, setups read from the device, or setups loaded
    /// from a file; the view compares each child's state with NO_SETUP to decide whether save and
    /// send are offered.
    /// </summary>
    public enum teSetupsDisplayState
    {NO_SETUP,
     READ_OUT_SETUP,
     LOADED_SETUP }

    /// <summary>
    /// Set by BecomeActive and cleared by BecomeInactive; the connection handlers change commands
    /// and messages only while it is true.
    /// </summary>
    private bool m_fActive;
    /// <summary>
    /// Written by OpenHelper from the loaded file and by ReadFromDevice from the connected device's
    /// product name.
    /// </summary>
    private string m_strDeviceTypeFromActSetup;
    /// <summary>
    /// Mark that factory setup files were copied during this session, but BecomeActive copies again
    /// whenever the matching control is not visible.
    /// </summary>
    private bool m_f520SetupCopied = false;
    private bool m_fRM2SetupCopied = false;

    protected Setups550Control    m_550Control  = new Setups550Control();
    protected Setups520Control    m_520Control = new Setups520Control();
    protected SetupsRM2Control    m_RM2Control = new SetupsRM2Control();

    private System.ComponentModel.IContainer components;
    private System.Windows.Forms.Panel panelMain;
    private LabelWithBorders labelReadOutSetups;

    private System.Windows.Forms.SaveFileDialog saveFileDialog;
    private System.Windows.Forms.OpenFileDialog openFileDialog;

    public TaskViewSetups()
    {
      InitializeComponent();

      // All three controls fill the same panel and start hidden; DisplayingSetup later makes one
      // of them visible.
      m_550Control.Owner = this;
      m_550Control.Dock = DockStyle.Fill;
      m_550Control.Visible = false;

      m_520Control.Owner = this;
      m_520Control.Dock = DockStyle.Fill;
      m_520Control.Visible = false;

      m_RM2Control.Owner = this;
      m_RM2Control.Dock = DockStyle.Fill;
      m_RM2Control.Visible = false;

      // Re-adding the label after the child controls puts it last in the collection, so it is
      // docked first and keeps its strip at the top while the filled controls take the rest.
      panelMain.Controls.Remove(labelReadOutSetups);
      panelMain.Controls.Add(m_550Control);
      panelMain.Controls.Add(m_520Control);
      panelMain.Controls.Add(m_RM2Control);

      panelMain.Controls.Add(labelReadOutSetups);
    }

    public override string Caption
    {
      get {return CDictionary.GetDictionaryEntry("TVSetupsCaption");}
    }

    public override DevComponents.DotNetBar.eTabItemColor TabItemColor
    {
      get{return DevComponents.DotNetBar.eTabItemColor.Teal;}
    }

    private void AssignMultilingualTexts()
    {
      saveFileDialog.Title = CDictionary.GetDictionaryEntry("SFDSetups");
      saveFileDialog.Filter = CDictionary.GetDictionaryEntry("SFDSetupsFilter");

      openFileDialog.Title = CDictionary.GetDictionaryEntry("OFDSetups");
      openFileDialog.Filter = CDictionary.GetDictionaryEntry("OFDSetupsFilter");

      // The label stays empty until a read or a file load fills it.
      labelReadOutSetups.Text = string.Empty;
    }

    public override void BecomeActive()
    {
      // Set before the connection handlers are called below, since they do nothing while the view
      // is inactive.
      m_fActive = true;

      if(CSharedObjects.ConnectedDeviceIs520)
      {
        //--- Einmalig die Setups "520_FactorySetup.nbc" in das Setup-Verzeichnis kopieren:
        if((!m_f520SetupCopied) || (!m_520Control.Visible))
        {
          m_f520SetupCopied = true;

          // Copy failures are swallowed so activation continues with the commands and connection
          // state below.
          try
          {
            string FilenameSource = Application.StartupPath + @"\520_FactorySetup.nbc";
            string FilenameDest = CApplicationSettings.DirectoryDeviceSetups;
            FilenameDest += @"\520_FactorySetup.nbc";
            if(File.Exists(FilenameSource))
              File.Copy(FilenameSource, FilenameDest, true);

            FilenameSource = Application.StartupPath + @"\510_FactorySetup.nbc";
            FilenameDest = CApplicationSettings.DirectoryDeviceSetups;
            FilenameDest += @"\510_FactorySetup.nbc";
            if(File.Exists(FilenameSource))
              File.Copy(FilenameSource, FilenameDest, true);
          }
          catch{}
        }
      }
      else if(CSharedObjects.ConnectedDeviceIsRM2)
      {
        if((!m_fRM2SetupCopied) || (!m_RM2Control.Visible))
        {
          m_fRM2SetupCopied = true;

          try
          {
            string FilenameSource = Application.StartupPath + @"\RM2_FactorySetup.nbc";
            string FilenameDest = CApplicationSettings.DirectoryDeviceSetups;
            FilenameDest += @"\RM2_FactorySetup.nbc";
            if(File.Exists(FilenameSource))
              File.Copy(FilenameSource, FilenameDest, true);
          }
          catch{}
        }
      }

      // For the BroadbandServer device type, open and save are disabled outright; otherwise save
      // is enabled only if some child holds a setup, e.g. all three at NO_SETUP gives false.
      if(CSharedObjects.ConnectedDeviceType == EnumDeviceTypes.BroadbandServer)
      {//--- Siehe Ticket 1110: 
        base.OpenControlEnabled = false;
        base.SaveControlEnabled = false;
      }
      else
      {
        base.OpenControlEnabled = true;
        base.SaveControlEnabled = ((m_550Control.SetupsDisplayState == teSetupsDisplayState.NO_SETUP) &&
                      (m_520Control.SetupsDisplayState == teSetupsDisplayState.NO_SETUP) &&
                      (m_RM2Control.SetupsDisplayState == teSetupsDisplayState.NO_SETUP)) ? false : true;
      }

      // Replays the current connection state through the same handlers the events use, because
      // events raised while the view was inactive changed nothing.
      if(CSharedObjects.CommManager.IsConnecting)
      {
        OnConnecting();
      }
      else if(CSharedObjects.CommManager.IsConnected)
      {
        OnConnected();
      }
      else
      {
        OnDisconnected();
      }
    }

    public override bool BecomeInactive()
    {
      m_fActive = false;

      return true;
    }

    public override bool ProcessStartArg(String StartArg)
    {
      // Only an existing file whose name ends in .nbc is tried; the comparison is case-sensitive,
      // so a name ending in .NBC returns false.
      if(StartArg.EndsWith(".nbc"))
      {
        if(File.Exists(StartArg))
        {
          if(OpenHelper(StartArg))
          {
            return true;
          }
        }
      }

      return false;
    }

    public override void ReadFromDevice()
    {
      // Returns early only when reading is disabled and the device is not BroadbandServer; for
      // BroadbandServer the read goes ahead even though OnConnected disables the read command.
      if(!base.ReadFromDeviceControlEnabled &&
          (CSharedObjects.ConnectedDeviceType != EnumDeviceTypes.BroadbandServer))
      {//--- Siehe auch: TaskViewRemMeas.RealizeNextState():
        return;
      }

      // The label text is looked up under the label's own name as the dictionary key.
      labelReadOutSetups.Text = CDictionary.GetDictionaryEntry(labelReadOutSetups.Name);

      if(CSharedObjects.ConnectedDeviceIsRM2)
      {
        m_RM2Control.ReadFromDevice();
      }
      else
      {//--- NBM-550 und NBM-520:
        // Every device that is not RM2 is read through the 520 control; the 550 control is not
        // used for reading.
        m_520Control.ReadFromDevice();

        //--- Für COnly-WarningBox:
        m_strDeviceTypeFromActSetup = CSharedObjects.ConnectedDeviceProductName;
      }
    }

    public override void SendToDevice()
    {
      if(!base.SendToDeviceControlEnabled)
        return;

      // Stays false when neither the RM2 nor the 520 control is visible, so nothing is sent and no
      // warning appears.
      bool fNoDevice = false;

      // The shown setup is sent to a connected device of its type. Otherwise the user is warned.
      if(m_RM2Control.Visible)
      {
        if(CSharedObjects.ConnectedDeviceIsRM2)
        {
          m_RM2Control.SendToDevice();
        }
        else
          fNoDevice = true;
      }
      else if(m_520Control.Visible)
      {
        // The 520 control also sends to a connected 510 device.
        if(CSharedObjects.ConnectedDeviceIs520 || CSharedObjects.ConnectedDeviceIs510)
          m_520Control.SendToDevice();
        else
          fNoDevice = true;
      }

      if(fNoDevice)
      {
        OKBox.ShowDialog(CDictionary.GetDictionaryEntry("SetupNotForDeviceText"),
                          CDictionary.GetDictionaryEntry("MainFormTitle"),
                          OKBox.teIcon.Hand);
      }
    }

    public override void Save()
    {
      // Saving needs the panel shown and one child visible; the dialog starts with an empty name
      // in the setups directory each time.
      if(panelMain.Visible)
      {
        if(m_550Control.Visible || m_520Control.Visible || m_RM2Control.Visible)
        {
          saveFileDialog.FileName = string.Empty;
          saveFileDialog.InitialDirectory = CApplicationSettings.DirectoryDeviceSetups;

          if(saveFileDialog.ShowDialog() == DialogResult.OK)
          {
            // The 550 control is checked first, then RM2. The 520 control gets the save when
            // neither of those is shown. A file that could not be written is reported.
            try
            {
              if(m_550Control.Visible)
                m_550Control.Save(saveFileDialog.FileName);
              else if(m_RM2Control.Visible)
                m_RM2Control.Save(saveFileDialog.FileName);
              else
                m_520Control.Save(saveFileDialog.FileName);
            }
            catch(Exception e)
            {
              OKBox.ShowDialog(e.Message, CDictionary.GetDictionaryEntry("MainFormTitle"), OKBox.teIcon.Hand);
            }
          }
        }
      }
    }

    private bool OpenHelper(string FileName)
    {
      Version   setupVersion;

      CSetup[] rgSetups;
      // The runtime type of the returned array picks the receiving control; the version and device
      // type come back through out parameters, the latter stored in the field.
      rgSetups = CSetupSet.LoadSetups(FileName,
                                      out setupVersion,
                                      out m_strDeviceTypeFromActSetup);
      if(rgSetups != null)
      {
        // The type comparison is exact, so an array of any other setup type takes the false branch
        // and leaves the label unchanged.
        if(rgSetups.GetType() == typeof(CSetup550[]))
        {
          m_550Control.Open((CSetup550[])rgSetups, setupVersion);
        }
        else if(rgSetups.GetType() == typeof(CSetupRM2[]))
        {
          m_RM2Control.Open((CSetupRM2[])rgSetups, setupVersion);
        }
        else if(rgSetups.GetType() == typeof(CSetup520[]))
        {
          m_520Control.Open((CSetup520[])rgSetups, setupVersion);
        }
        else
        {
          return false;
        }

        // The label shows the loaded file's path in place of the read-out caption.
        labelReadOutSetups.Text = FileName;

        return true;
      }

      return false;
    }

    public override void Open()
    {
      openFileDialog.FileName = string.Empty;
      openFileDialog.InitialDirectory = CApplicationSettings.DirectoryDeviceSetups;

      if(this.openFileDialog.ShowDialog() == DialogResult.OK)
      {
        // The result is ignored, so a file of unknown type is dropped without a message.
        OpenHelper(openFileDialog.FileName);
      }
    }

    /// <summary>
    /// Hides all three controls first so at most one is shown; a sender matching none leaves the
    /// panel visible but empty.
    /// </summary>
    public void DisplayingSetup(Object sender)
    {
      if(CSharedObjects.ConnectedDeviceType == EnumDeviceTypes.BroadbandServer)
      {//--- Siehe Ticket 1110: 
        base.OpenControlEnabled = false;
        base.SaveControlEnabled = false;
        base.SendToDeviceControlEnabled = false;
      }
      else
      {
        base.SaveControlEnabled = true;
        // Sending is offered only while connected; the open command is left as it was outside the
        // BroadbandServer case.
        base.SendToDeviceControlEnabled = CSharedObjects.CommManager.IsConnected;
      }

      panelMain.Visible = true;

      m_550Control.Visible = false;
      m_520Control.Visible = false;
      m_RM2Control.Visible = false;

      if(sender == m_550Control)
      {
        m_550Control.Visible = true;
      }
      else if(sender == m_RM2Control)
      {
        m_RM2Control.Visible = true;
      }
      else if(sender == m_520Control)
      {
        m_520Control.Visible = true;
      }
    }

    private void RegisterToEvents()
    {
      // The end of the main form's initial commands counts as connected, so OnConnected runs then
      // rather than on a connect event.
      CSharedObjects.MainFormInitialCmdsFinished += new MainFormInitialCmdsFinishedDelegate(MainForm_InitialCmdsFinished);
      CSharedObjects.CommManager.Disconnected    += new DisconnectedDelegate(CommManager_Disconnected);
      CSharedObjects.CommManager.Connecting      += new ConnectingDelegate(CommManager_Connecting);
    }

    private void MainForm_InitialCmdsFinished(System.EventArgs e)
    {
      OnConnected();
    }

    private void CommManager_Disconnected(CCommunicationManager sender, System.EventArgs e)
    {
      OnDisconnected();
    }

    private void CommManager_Connecting(CCommunicationManager sender, System.EventArgs e)
    {
      OnConnecting();
    }

    private void OnConnecting()
    {
      if(m_fActive)
      {
        // Reading and sending are blocked while a connection is in progress.
        base.ReadFromDeviceControlEnabled = false;
        base.SendToDeviceControlEnabled = false;

        base.LabelMsgsText = CDictionary.GetDictionaryEntry("labelMsgsConnecting");
        base.LabelMsgsVisible = true;
      }
    }

    private void OnConnected()
    {
      if(m_fActive)
      {
        if(CSharedObjects.ConnectedDeviceType == EnumDeviceTypes.BroadbandServer)
        {//--- Siehe Ticket 1110: 
          base.ReadFromDeviceControlEnabled = false;
          base.SendToDeviceControlEnabled = false;
      }
      else
      {
          base.ReadFromDeviceControlEnabled = true;
          // Sending is enabled only when some child holds a setup.
          base.SendToDeviceControlEnabled =
                ((m_550Control.SetupsDisplayState == teSetupsDisplayState.NO_SETUP) &&
                  (m_RM2Control.SetupsDisplayState == teSetupsDisplayState.NO_SETUP) &&
                  (m_520Control.SetupsDisplayState == teSetupsDisplayState.NO_SETUP)) ? false : true;
      }
        base.LabelMsgsVisible = false;

        // With no setup anywhere the panel is hidden and a read starts at once, so a freshly
        // connected device fills the view; the read passes ReadFromDevice's guard because reading
        // was just enabled, or because the device is BroadbandServer.
        if((m_550Control.SetupsDisplayState == teSetupsDisplayState.NO_SETUP) &&
          (m_520Control.SetupsDisplayState == teSetupsDisplayState.NO_SETUP) &&
          (m_RM2Control.SetupsDisplayState == teSetupsDisplayState.NO_SETUP))
      {
        panelMain.Visible = false;

        ReadFromDevice();
      }
      else
        panelMain.Visible = true;
    }
    }

    private void OnDisconnected()
    {
      if(m_fActive)
      {
        base.ReadFromDeviceControlEnabled = false;
        base.SendToDeviceControlEnabled = false;

        // A visible read-out setup no longer belongs to a connected device, so the panel is hidden
        // and saving disabled; a setup loaded from a file stays shown and can still be saved.
        if(m_550Control.Visible)
        {
          if(m_550Control.SetupsDisplayState == teSetupsDisplayState.READ_OUT_SETUP)
          {
            base.SaveControlEnabled = false;
            
            panelMain.Visible = false;
          }
        }

        if(m_RM2Control.Visible)
        {
          if(m_RM2Control.SetupsDisplayState == teSetupsDisplayState.READ_OUT_SETUP)
          {
            base.SaveControlEnabled = false;
            
            panelMain.Visible = false;
          }
        }
        else
        {
          // The 520 control is checked only when the RM2 control is not visible.
          if(m_520Control.Visible)
          {
            if(m_520Control.SetupsDisplayState == teSetupsDisplayState.READ_OUT_SETUP)
            {
              base.SaveControlEnabled = false;
              
              panelMain.Visible = false;
            }
          }
        }

        base.LabelMsgsText = CDictionary.GetDictionaryEntry("labelMsgsDisconnected");
        base.LabelMsgsVisible = true;
      }

      // Runs even while the view is inactive, so read-out setups are dropped on every disconnect.
      m_550Control.ClearReadOutSetups();
      m_520Control.ClearReadOutSetups();
      m_RM2Control.ClearReadOutSetups();
    }

    /// <summary>
    /// Texts are assigned and events subscribed when the view loads, not in the constructor.
    /// </summary>
    private void TaskViewSetups_Load(object sender, System.EventArgs e)
    {
      AssignMultilingualTexts();
      RegisterToEvents();
    }

    #region Windows Form Designer generated code
    /// <summary>
    /// Clean up any resources being used.
    /// </summary>
    protected override void Dispose( bool disposing )
    {
      if(disposing && (components != null))
      {
        components.Dispose();
      }
      base.Dispose( disposing );
    }
		
    /// <summary>
    /// panelMain starts hidden and is shown later by DisplayingSetup or OnConnected; its minimum
    /// scroll width of 500 pixels brings up a horizontal scroll bar when the view is narrower.
    /// </summary>
    private void InitializeComponent()
    {
      this.panelMain = new System.Windows.Forms.Panel();
      this.labelReadOutSetups = new LabelWithBorders();
      this.saveFileDialog = new System.Windows.Forms.SaveFileDialog();
      this.openFileDialog = new System.Windows.Forms.OpenFileDialog();
      this.panelWhiteBG.SuspendLayout();
      this.panelMain.SuspendLayout();
      this.SuspendLayout();
      // 
      // panelWhiteBG
      // 
      this.panelWhiteBG.Controls.Add(this.panelMain);
      this.panelWhiteBG.Controls.SetChildIndex(this.panelMain, 0);
      // 
      // panelMain
      // 
      this.panelMain.AutoScroll = true;
      this.panelMain.AutoScrollMinSize = new System.Drawing.Size(500, 0);
      this.panelMain.BackColor = System.Drawing.Color.White;
      this.panelMain.Controls.Add(this.labelReadOutSetups);
      this.panelMain.Dock = System.Windows.Forms.DockStyle.Fill;
      this.panelMain.Location = new System.Drawing.Point(0, 23);
      this.panelMain.Name = "panelMain";
      this.panelMain.Size = new System.Drawing.Size(770, 457);
      this.panelMain.TabIndex = 1;
      this.panelMain.Visible = false;
      // 
      // labelReadOutSetups
      // 
      this.labelReadOutSetups.BorderBottom = true;
      this.labelReadOutSetups.BorderBottomLineColor = System.Drawing.Color.Gray;
      this.labelReadOutSetups.BorderRight = false;
      this.labelReadOutSetups.BorderRightLineColor = System.Drawing.Color.White;
      this.labelReadOutSetups.Dock = System.Windows.Forms.DockStyle.Top;
      this.labelReadOutSetups.Location = new System.Drawing.Point(0, 0);
      this.labelReadOutSetups.Margin = new System.Windows.Forms.Padding(0);
      this.labelReadOutSetups.Name = "labelReadOutSetups";
      this.labelReadOutSetups.Padding = new System.Windows.Forms.Padding(10, 10, 0, 0);
      this.labelReadOutSetups.Size = new System.Drawing.Size(770, 30);
      this.labelReadOutSetups.TabIndex = 0;
      this.labelReadOutSetups.Text = "labelReadOutSetups";
      // 
      // TaskViewSetups
      // 
      this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
      this.Name = "TaskViewSetups";
      this.Load += new System.EventHandler(this.TaskViewSetups_Load);
      this.panelWhiteBG.ResumeLayout(false);
      this.panelWhiteBG.PerformLayout();
      this.panelMain.ResumeLayout(false);
      this.ResumeLayout(false);

    }
    #endregion
	}
}
