/*
 * Wizard page that takes the connected device out of remote mode, downloads a screenshot bitmap
 * and shows it zoomed in a picture box, where the user can save it or fetch it again once or on a
 * timer. Every device command goes through the shared communication manager under one command
 * group; BecomeActive locks that group and only a successful remote-on response unlocks it.
 * Control moves through response handlers: remote-off success clicks the get button, each
 * screenshot response either re-enables the controls or restarts the timer, and Cancel sends
 * remote-on, whose success closes the page. A disconnect event or exhausted retries end the page.
 */
using System;

using Jalvanor.DeviceCommunication;

using DevComponents.DotNetBar;

using Jalvanor.DeviceCommunication.NBM;
using System.Windows.Forms;

using Jalvanor.Constants.NBM;

using Jalvanor.Constants;

using System.Drawing;
using System.Drawing.Imaging;

namespace Jalvanor.CYTANIX
{
  public class WSBmpDownloadGetBmp : WizardStateBase
  {
    private enum CMD_GROUPS
    {
      /// <summary>
      /// Group id given to LockCmdQueue, EnqueueCmd and UnlockCmdQueue, so every command of this
      /// page runs in the same locked queue.
      /// </summary>
      CmdGroup_BmpDownloadGetBmp = 84631
    }


    
    /// <summary>
    /// One command instance is reused for every screenshot request, and its response handler is set
    /// once in the constructor.
    /// </summary>
    private  CGetScreenshotCmd m_ScreenCmd;
    /// <summary>
    /// Set before each screenshot enqueue and cleared first in HandleGetScreenShot; while it is
    /// true, unchecking the cyclic box leaves the controls alone, because the pending response will
    /// re-enable them.
    /// </summary>
    private  bool m_fScreenCmdSent;
    /// <summary>
    /// Retry counter shared by the remote off and remote on handlers; reset to 0 before the remote
    /// off and the remote on sequence start.
    /// </summary>
    private int m_nRemoteRetries;

    /// <summary>
    /// Kept in a field so that _Close can remove the same delegate instance that BecomeActive
    /// added.
    /// </summary>
    private DisconnectedDelegate disconn;

    /// <summary>
    /// Chooses which placeholder to restore when a screenshot response carries no stream.
    /// </summary>
    private bool m_fConnectedDeviceIs520;

    /// <summary>
    /// The placeholders are compared by reference elsewhere, so they are never disposed and never
    /// enable saving.
    /// </summary>
    private Image m_EmptyImage550 = global::Jalvanor.Properties.Resources.EmptyDownloadImage;
    private Image m_EmptyImage520 = global::Jalvanor.Properties.Resources.EmptyDownloadImage520;

    /// <summary>
    /// Captured in BecomeActive before any resize; ModifyWizardSize grows the wizard relative to
    /// these sizes.
    /// </summary>
    private Size m_WizardOrgSize;
    private Size m_PanelMainOrgSize;
    /// <summary>
    /// Picture box size at 100 % zoom, taken after the placeholder autosized it; every zoom factor
    /// multiplies this size.
    /// </summary>
    private Size m_PictBoxOrgSize;

    private System.ComponentModel.IContainer components;
    private System.Windows.Forms.PictureBox pictureBox;
    private DevComponents.DotNetBar.ButtonX buttonWSBmpDownloadGet;
    private System.Windows.Forms.SaveFileDialog saveFileDialog;
    private System.Windows.Forms.CheckBox checkBoxWSBmpDownloadCyclic;
    private System.Windows.Forms.Timer timerCyclic;
    private Combobox comboboxZoom;



    public WSBmpDownloadGetBmp()
      : base()
    {
      InitializeComponent();
      this.ButtonBackEnabled = false;
      this.ButtonBackVisible = false;

      disconn = new DisconnectedDelegate(this.OnDisconnected);

      m_ScreenCmd = new CGetScreenshotCmd();
      m_ScreenCmd.ResponseHandler = new Jalvanor.DeviceCommunication.ResponseHandlerDelegate(this.HandleGetScreenShot);

      saveFileDialog.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal);
      
      //Zoomfaktoren
      comboboxZoom.DataSource = new CValueDisplayPair[] {
       new CValueDisplayPair(1f,"100 %"),
       new CValueDisplayPair(1.25f,"125 %"),
       new CValueDisplayPair(1.5f,"150 %"),
       new CValueDisplayPair(1.75f,"175 %"),
       new CValueDisplayPair(2f,"200 %"),
       new CValueDisplayPair(2.25f,"225 %"),
       new CValueDisplayPair(2.5f,"250 %"),
       new CValueDisplayPair(2.75f,"275 %"),
       new CValueDisplayPair(3f,"300 %"),
      };

    }
    protected override void AssignMultilingualTexts()
    {
      base.AssignMultilingualTexts();

      this.HeaderText1 = CDictionary.GetDictionaryEntry("WSBmpDownloadGetBmpHeader1");
      this.HeaderText2 = CDictionary.GetDictionaryEntry("WSBmpDownloadGetBmpHeader2");

      //Button next= Save
      this.ButtonNextText = CDictionary.GetDictionaryEntry("buttonWSBmpDownloadSave");
      //Button get Screenshot
      this.buttonWSBmpDownloadGet.Text = CDictionary.GetDictionaryEntry(this.buttonWSBmpDownloadGet.Name);
      //Button close
      this.ButtonCancelText = CDictionary.GetDictionaryEntry("buttonWSBmpDownloadClose");

      this.checkBoxWSBmpDownloadCyclic .Text = CDictionary.GetDictionaryEntry(this.checkBoxWSBmpDownloadCyclic .Name);

    }

    /// <summary>
    /// Requests remote state teNBM.LC; the answer arrives in HandleSetRemoteOFF, which retries or
    /// starts the first download.
    /// </summary>
    private void SetRemoteOFF()
    {
      CSetRemoteCmd cmd = new CSetRemoteCmd();
      cmd.RemoteState = teNBM.LC;
      cmd.ResponseHandler = new ResponseHandlerDelegate(this.HandleSetRemoteOFF);
      CSharedObjects.CommManager.EnqueueCmd((int) CMD_GROUPS.CmdGroup_BmpDownloadGetBmp, cmd);
    }
    /// <summary>
    /// Requests remote state teNBM.LD; the answer arrives in HandleSetRemoteON, which unlocks the
    /// queue and closes the page.
    /// </summary>
    private void SetRemoteON()
    {
      CSetRemoteCmd cmd = new CSetRemoteCmd();
      cmd.RemoteState = teNBM.LD;
      cmd.ResponseHandler = new ResponseHandlerDelegate(this.HandleSetRemoteON);
      CSharedObjects.CommManager.EnqueueCmd((int)CMD_GROUPS.CmdGroup_BmpDownloadGetBmp, cmd);
    }

    /// <summary>
    /// Grows the wizard by exactly the amount that the picture box's far edge plus a 10 px margin
    /// overruns the original panel, and otherwise restores the original size. Example: Y=29 and
    /// height 160 give 199; with a panel height of 150 the wizard grows by 49.
    /// </summary>
    private void ModifyWizardSize()
    {
      int nChanging = pictureBox.Height + pictureBox.Location.Y + 10;
      nChanging -= m_PanelMainOrgSize.Height;
      if (nChanging > 0)
      { //change height of wizard
          WizardOwner.Height = m_WizardOrgSize.Height + nChanging;
      }
      else
      {
          WizardOwner.Height = m_WizardOrgSize.Height;
      }

      nChanging = pictureBox.Width + pictureBox.Location.X + 10;
      nChanging -= m_PanelMainOrgSize.Width;
      if (nChanging > 0)
      { //change width of wizard
          WizardOwner.Width = m_WizardOrgSize.Width + nChanging;
      }
      else
      {
          WizardOwner.Width = m_WizardOrgSize.Width;
      }
    }

    public override void BecomeActive()
    {
        //Default-Zoomfaktor
        comboboxZoom.SelectedValue = 1f;

      // These stay disabled until the first screenshot response re-enables them.
      this.buttonWSBmpDownloadGet.Enabled = false;
      this.ButtonNextEnabled = false;
      this.ButtonCancelEnabled = false;
      checkBoxWSBmpDownloadCyclic.Enabled = false;
      
      // Lets pending window messages, such as repaints of the disabled controls, run before the
      // device work starts.
      Application.DoEvents();

      m_WizardOrgSize = this.WizardOwner.Size;
      m_PanelMainOrgSize = panelMain.Size;

      if (!CSharedObjects.CommManager.IsConnected)
      {
        WizardOwner.ChangeState(null);
        return;
      }

      //show the default pictures for 520 or 550 before switching off remote

      //remote pictures are autosized, if needed show them automatically in the pictureBox
      pictureBox.SizeMode = PictureBoxSizeMode.AutoSize;

      // A 510 device is handled like a 520: bordered frame and the 520 placeholder.
      if (CSharedObjects.ConnectedDeviceIs520 || CSharedObjects.ConnectedDeviceIs510)
      { //with border
        m_fConnectedDeviceIs520 = true;
        pictureBox.BorderStyle = BorderStyle.FixedSingle;
        pictureBox.Image = m_EmptyImage520;
      }
      else
      {
        m_fConnectedDeviceIs520 = false;
        pictureBox.BorderStyle = BorderStyle.None; 
        pictureBox.Image = m_EmptyImage550;
      }

        // AutoSize has just sized the box to the placeholder. Record that size as 100 %, then
        // switch to StretchImage so that later zoom changes can set Size by hand.
        ModifyWizardSize();
        m_PictBoxOrgSize = pictureBox.Size; //original size of picturebox
        pictureBox.SizeMode = PictureBoxSizeMode.StretchImage;  //manually change the size -> use Zoom
        pictureBox.Size = m_PictBoxOrgSize;


      // If the group cannot be locked the page leaves at once. The disconnect handler is only
      // attached after the lock succeeds.
      if (CSharedObjects.CommManager.LockCmdQueue((int) CMD_GROUPS.CmdGroup_BmpDownloadGetBmp))
      {
        CSharedObjects.CommManager.Disconnected += disconn;
        //if remote then switch off the remote lamp
        m_nRemoteRetries = 0;
        SetRemoteOFF();
      }
      else
      {
        WizardOwner.ChangeState(null);
        return;
      }
    }
    /// <summary>
    /// Always returns false. While a request is pending, Cancel is disabled, so a close request is
    /// ignored.
    /// </summary>
    public override bool OnWizardClosing()
    {
      //close button enabled -> not during waiting for a response
      if( this.ButtonCancelEnabled)
        this.ButtonCancelPerformClick();
      // The window stays open; HandleSetRemoteON closes it once remote is on again.
      return false;
    }
    /// <summary>
    /// Disabling Cancel first prevents a second remote-on sequence, and the retry counter restarts
    /// for that sequence.
    /// </summary>
    protected override void OnCancelClicked()
    {
      this.ButtonCancelEnabled = false;
      m_nRemoteRetries = 0;
      SetRemoteON();
    }
    /// <summary>
    /// Save exceptions, such as a bad path, are traced and shown in a message box instead of
    /// escaping.
    /// </summary>
    protected override void OnNextClicked()
    {
      if (pictureBox.Image != null)
      {
        try
        {
          if (saveFileDialog.ShowDialog() == DialogResult.OK)
            pictureBox.Image.Save(saveFileDialog.FileName);
        }
        catch (Exception e)
        {
          //catch Exception from wrong file name etc
          System.Diagnostics.Trace.WriteLine("0134\t" + e.GetType().ToString());
          System.Diagnostics.Trace.Flush();
          OKBox.ShowDialog(e.Message, CDictionary.GetDictionaryEntry("MainFormTitle"), OKBox.teIcon.Error);
        }
      }
    }
    /// <summary>
    /// Shared exit for normal close, disconnect and lost connection; it detaches the disconnect
    /// handler before leaving the page.
    /// </summary>
    private void _Close()
    {
      CSharedObjects.CommManager.Disconnected -= disconn;
      WizardOwner.ChangeState(null);
    }
    private void OnDisconnected(CCommunicationManager sender, EventArgs e)
    {
      _Close();
    }

    /// <summary>
    /// Allows three attempts in total: the counter goes 1 and 2 with a retry each time, and the
    /// third failure (counter 3) traces and disconnects.
    /// </summary>
    private void HandleSetRemoteON(Jalvanor.DeviceCommunication.CResponse Resp)
    {
      if (((CErrorCodeResp)Resp).ErrorCode == (int)EnumDevice.EErrors.EM_NO_ERROR)
      {
        CSharedObjects.CommManager.UnlockCmdQueue((int)CMD_GROUPS.CmdGroup_BmpDownloadGetBmp);
        _Close();
      }
      else
      {
        m_nRemoteRetries++;
        if (m_nRemoteRetries < 3)
        { //retry max 2 times
          SetRemoteON();
        }
        else
        {
          System.Diagnostics.Trace.WriteLine("0136");
          System.Diagnostics.Trace.Flush();
          CSharedObjects.CommManager.Disconnect();
        }
      }
    }
    /// <summary>
    /// Same three-attempt rule as remote-on. On success it waits 200 ms, then clicks the get button
    /// to start the first download.
    /// </summary>
    private void HandleSetRemoteOFF(Jalvanor.DeviceCommunication.CResponse Resp)
    {
      if (((CErrorCodeResp)Resp).ErrorCode == (int)EnumDevice.EErrors.EM_NO_ERROR)
      { //remote is off
        //wait for clearing the buffer
        System.Threading.Thread.Sleep(200);
        //download the bitmap from the device
        buttonWSBmpDownloadGet.PerformClick();
      }
      else
      {
        m_nRemoteRetries++;
        if (m_nRemoteRetries < 3)
        { //retry max 2 times
          SetRemoteOFF();
        }
        else
        {
          System.Diagnostics.Trace.WriteLine("0135");
          System.Diagnostics.Trace.Flush();
          CSharedObjects.CommManager.Disconnect();
        }
      }
    }

    /// <summary>
    /// The screenshot flag is cleared before anything else, so a later uncheck of the cyclic box
    /// can re-enable controls directly.
    /// </summary>
    private void HandleGetScreenShot(Jalvanor.DeviceCommunication.CResponse Resp)
    {
      m_fScreenCmdSent = false;
      CScreenshotResp rsp = (CScreenshotResp)Resp;
      // The screenshot shown so far is released once replaced; the placeholders are kept.
      Image OldImage = pictureBox.Image;
      if (rsp.BitmapStream != null)
      {
          // Image.FromStream reads from the stream lazily, so rsp.BitmapStream must stay open
          // while the image is shown.
          pictureBox.Image = System.Drawing.Image.FromStream(rsp.BitmapStream);
        //create image and show it
        //enable button for saving the stream
        this.ButtonNextEnabled = !checkBoxWSBmpDownloadCyclic.Checked;
      }
      else
      {
        if (m_fConnectedDeviceIs520) { pictureBox.Image = m_EmptyImage520; } else { pictureBox.Image = m_EmptyImage550; };
      }
      // Only a real screenshot is disposed; the shared placeholders must survive for reuse.
      if (OldImage != m_EmptyImage520 && OldImage != m_EmptyImage550)
        OldImage.Dispose();

      // In cyclic mode the timer restarts and the controls stay disabled. Otherwise this response
      // is where the controls come back on.
      if (checkBoxWSBmpDownloadCyclic.Checked)
      { //new screenshot after delay
        timerCyclic.Enabled = true;
      }
      else
      { //zyklic off
        this.checkBoxWSBmpDownloadCyclic.Enabled = true;
        this.buttonWSBmpDownloadGet.Enabled = true;
        this.ButtonCancelEnabled = true;
      }
    }

    /// <summary>
    /// Disables every control until HandleGetScreenShot answers, and closes the page if the link is
    /// gone.
    /// </summary>
    private void buttonWSBmpDownloadGet_Click(object sender, EventArgs e)
    {
      //send the command for downloading the bitmap with screenshot
      this.buttonWSBmpDownloadGet.Enabled = false;
      this.ButtonNextEnabled = false;
      this.ButtonCancelEnabled = false;
      this.checkBoxWSBmpDownloadCyclic.Enabled = false;
      if (CSharedObjects.CommManager.IsConnected)
      {
        m_fScreenCmdSent = true;
        CSharedObjects.CommManager.EnqueueCmd((int)CMD_GROUPS.CmdGroup_BmpDownloadGetBmp, m_ScreenCmd);
      }
      else
        _Close();
    }

    /// <summary>
    /// cyclic update
    /// </summary>
    private void checkBoxWSBmpDownloadCyclic_CheckedChanged(object sender, EventArgs e)
    {
      // Checking starts the same request as the get button; the checkbox stays enabled so the user
      // can stop the loop.
      if (checkBoxWSBmpDownloadCyclic.Checked)
      { //start transmission
        this.buttonWSBmpDownloadGet.Enabled = false;
        this.ButtonNextEnabled = false;
        this.ButtonCancelEnabled = false;
        if (CSharedObjects.CommManager.IsConnected)
        {
          m_fScreenCmdSent = true;
          CSharedObjects.CommManager.EnqueueCmd((int)CMD_GROUPS.CmdGroup_BmpDownloadGetBmp, m_ScreenCmd);
        }
        else
          _Close();
      }
      else
      { //only disable if no screenshot command is sent
        // With no pending response the loop is only waiting on the timer, so stopping it here is
        // enough. Save is offered only for a real screenshot.
        if (!m_fScreenCmdSent)
        {
          timerCyclic.Enabled = false;
          this.buttonWSBmpDownloadGet.Enabled = true;
          this.ButtonCancelEnabled = true;
          //if missing image or default images the save should be disabled
          if (pictureBox.Image != m_EmptyImage550 && pictureBox.Image != m_EmptyImage520)
            this.ButtonNextEnabled = true;
        }
      }
    }

    /// <summary>
    /// The timer is disabled on every tick, so the next 2200 ms wait only starts after the next
    /// response arrives.
    /// </summary>
    private void timerCyclic_Tick(object sender, EventArgs e)
    {
      //send the command for downloading the bitmap with screenshot
      timerCyclic.Enabled = false;
      if (CSharedObjects.CommManager.IsConnected)
      {
        m_fScreenCmdSent = true;
        CSharedObjects.CommManager.EnqueueCmd((int)CMD_GROUPS.CmdGroup_BmpDownloadGetBmp, m_ScreenCmd);
      }
      else
        _Close();
    }

    /// <summary>
    /// Anderer Zoomfaktor wurde ausgewählt
    /// </summary>
    private void comboboxZoom_SelectedComboboxItemChanged(object sender, EventArgs e)
    {
        // The data source holds floats, so the cast matches. Sizes are truncated: width 200 at
        // 1.75 gives 350, and height 81 at 1.25 gives 101.
        float factor = (float)comboboxZoom.SelectedValue;
        pictureBox.Size = new Size((int)(factor * m_PictBoxOrgSize.Width), (int)(factor * m_PictBoxOrgSize.Height));
        ModifyWizardSize();
    }

    protected override void Dispose(bool disposing)
    {
      if (disposing && (components != null))
      {
        components.Dispose();
      }
      base.Dispose(disposing);
    }

    /// <summary>
    /// Designer layout: the save dialog is filtered to .bmp and the cyclic timer interval is 2200
    /// ms.
    /// </summary>
    private void InitializeComponent()
    {
      this.components = new System.ComponentModel.Container();
      this.pictureBox = new System.Windows.Forms.PictureBox();
      this.buttonWSBmpDownloadGet = new DevComponents.DotNetBar.ButtonX();
      this.saveFileDialog = new System.Windows.Forms.SaveFileDialog();
      this.checkBoxWSBmpDownloadCyclic = new System.Windows.Forms.CheckBox();
      this.timerCyclic = new System.Windows.Forms.Timer(this.components);
      this.comboboxZoom = new Combobox();
      this.panelMain.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)(this.pictureBox)).BeginInit();
      this.SuspendLayout();
      // 
      // panelMain
      // 
      this.panelMain.Controls.Add(this.comboboxZoom);
      this.panelMain.Controls.Add(this.pictureBox);
      this.panelMain.Controls.Add(this.checkBoxWSBmpDownloadCyclic);
      this.panelMain.Controls.Add(this.buttonWSBmpDownloadGet);
      // 
      // pictureBox
      // 
      this.pictureBox.Location = new System.Drawing.Point(190, 29);
      this.pictureBox.Name = "pictureBox";
      this.pictureBox.Size = new System.Drawing.Size(127, 80);
      this.pictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize;
      this.pictureBox.TabIndex = 0;
      this.pictureBox.TabStop = false;
      // 
      // buttonWSBmpDownloadGet
      // 
      this.buttonWSBmpDownloadGet.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
      this.buttonWSBmpDownloadGet.ColorScheme.DockSiteBackColorGradientAngle = 0;
      this.buttonWSBmpDownloadGet.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
      this.buttonWSBmpDownloadGet.Location = new System.Drawing.Point(18, 15);
      this.buttonWSBmpDownloadGet.Name = "buttonWSBmpDownloadGet";
      this.buttonWSBmpDownloadGet.Size = new System.Drawing.Size(93, 23);
      this.buttonWSBmpDownloadGet.TabIndex = 1;
      this.buttonWSBmpDownloadGet.Text = "buttonGet";
      this.buttonWSBmpDownloadGet.Click += new System.EventHandler(this.buttonWSBmpDownloadGet_Click);
      // 
      // saveFileDialog
      // 
      this.saveFileDialog.Filter = "*.bmp|*.bmp";
      // 
      // checkBoxWSBmpDownloadCyclic
      // 
      this.checkBoxWSBmpDownloadCyclic.AutoSize = true;
      this.checkBoxWSBmpDownloadCyclic.Location = new System.Drawing.Point(18, 44);
      this.checkBoxWSBmpDownloadCyclic.Name = "checkBoxWSBmpDownloadCyclic";
      this.checkBoxWSBmpDownloadCyclic.Size = new System.Drawing.Size(189, 17);
      this.checkBoxWSBmpDownloadCyclic.TabIndex = 2;
      this.checkBoxWSBmpDownloadCyclic.Text = "checkBoxWSBmpDownloadCyclic";
      this.checkBoxWSBmpDownloadCyclic.UseVisualStyleBackColor = true;
      this.checkBoxWSBmpDownloadCyclic.CheckedChanged += new System.EventHandler(this.checkBoxWSBmpDownloadCyclic_CheckedChanged);
      // 
      // timerCyclic
      // 
      this.timerCyclic.Interval = 2200;
      this.timerCyclic.Tick += new System.EventHandler(this.timerCyclic_Tick);
      // 
      // comboboxZoom
      // 
      this.comboboxZoom.BorderBottom = false;
      this.comboboxZoom.BorderBottomLineColor = System.Drawing.Color.White;
      this.comboboxZoom.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
      this.comboboxZoom.Location = new System.Drawing.Point(18, 86);
      this.comboboxZoom.Name = "comboboxZoom";
      this.comboboxZoom.SelectedValue = null;
      this.comboboxZoom.Size = new System.Drawing.Size(93, 16);
      this.comboboxZoom.TabIndex = 3;
      this.comboboxZoom.SelectedComboboxItemChanged += new SelectedComboboxItemChangedDelegate(this.comboboxZoom_SelectedComboboxItemChanged);
      // 
      // WSBmpDownloadGetBmp
      // 
      this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
      this.Name = "WSBmpDownloadGetBmp";
      this.panelMain.ResumeLayout(false);
      this.panelMain.PerformLayout();
      ((System.ComponentModel.ISupportInitialize)(this.pictureBox)).EndInit();
      this.ResumeLayout(false);
    }
  }
}
