/*
 * Wizard page that asks whether to delete all datasets in device memory. The first start parameter
 * decides whether the delete option is offered and preselected; otherwise only Cancel can be
 * chosen. Next, Cancel and closing the window each store one flag in the owner's ReturnValues, and
 * Next and Cancel then end the page.
 */
using System;

namespace Jalvanor.CYTANIX
{
  public class WSDelAllDatasetsDevMem : WizardStateBase
  {
    /// <summary>radio button del all devmem is disabled</summary>
    public const int RadioButtonDelAllDevMemDisabled = 0x00;
    /// <summary>radio button del all devmem is enabled</summary>
    public const int RadioButtonDelAllDevMemEnabled = 0x01;
    /// <summary>radio button del all devmem is checked</summary>
    public const int RadioButtonDelAllDevMemChecked = 0x02;
    /// <summary>radio button del all canceled is checked</summary>
    public const int RadioButtonDelAllCancelChecked = 0x04;
    /// <summary>start parameter: warn (delete option enabled) or not</summary>
    public enum eWizAct { NoWarning = RadioButtonDelAllDevMemDisabled, Warning = RadioButtonDelAllDevMemEnabled }
    /// <summary>return value: delete chosen or cancelled</summary>
    public enum eWizRes { OKPressed = RadioButtonDelAllDevMemChecked, Cancelled = RadioButtonDelAllCancelChecked }

    private System.ComponentModel.IContainer components;
    private System.Windows.Forms.RadioButton RadioButtonWSDelAllDevMem;
    private System.Windows.Forms.RadioButton RadioButtonWSDelAllCancel;

    public WSDelAllDatasetsDevMem()
      : base()
    {
      InitializeComponent();
      this.ButtonBackVisible = false;
      this.ButtonBackEnabled = false;
    }

    public override void BecomeActive()
    {
      // With no start parameters the delete option stays disabled.
      int iEnableDevMem = WSDelAllDatasetsDevMem.RadioButtonDelAllDevMemDisabled;

      if ((this.WizardOwner.StartParameters != null) && (this.WizardOwner.StartParameters.Length > 0))
        iEnableDevMem = (int)this.WizardOwner.StartParameters[0];

      // Only exactly RadioButtonDelAllDevMemEnabled offers deletion; any other value disables it
      // and checks Cancel.
      if (iEnableDevMem == WSDelAllDatasetsDevMem.RadioButtonDelAllDevMemEnabled)
      {
        this.RadioButtonWSDelAllDevMem.Enabled = true;
        // Checking a button raises CheckedChanged, whose handler sets the Next button's state.
        this.RadioButtonWSDelAllDevMem.Checked = true;
      }
      else
      {
        this.RadioButtonWSDelAllDevMem.Enabled = false;
        this.RadioButtonWSDelAllCancel.Checked = true;
      }

      // Focus goes to Cancel even when deletion is preselected.
      this.ButtonCancelFocus();

    }
    protected override void AssignMultilingualTexts()
    {
      base.AssignMultilingualTexts();

      this.HeaderText1 = CDictionary.GetDictionaryEntry("WSDelAllDevMemHeader1");
      this.HeaderText2 = CDictionary.GetDictionaryEntry("WSDelAllDevMemHeader2");
      this.RadioButtonWSDelAllDevMem.Text = CDictionary.GetDictionaryEntry(this.RadioButtonWSDelAllDevMem.Name);
      this.RadioButtonWSDelAllCancel.Text = CDictionary.GetDictionaryEntry(this.RadioButtonWSDelAllCancel.Name);
      this.ButtonNextText = CDictionary.GetDictionaryEntry("buttonWSDelAllDevMem");
    }
    /// <summary>
    /// Stores the value shared with eWizRes.OKPressed as the single return value.
    /// </summary>
    protected override void OnNextClicked()
    {
      this.WizardOwner.ReturnValues = new object[] { WSDelAllDatasetsDevMem.RadioButtonDelAllDevMemChecked };
      this.WizardOwner.ChangeState(null);
    }
    /// <summary>
    /// Stores the value shared with eWizRes.Cancelled.
    /// </summary>
    protected override void OnCancelClicked()
    {
      this.WizardOwner.ReturnValues = new object[] { WSDelAllDatasetsDevMem.RadioButtonDelAllCancelChecked };
      this.WizardOwner.ChangeState(null);
    }

    /// <summary>
    /// Returning true lets the window close.
    /// </summary>
    public override bool OnWizardClosing()
    {
      // Closing the window answers as Cancel does.
      this.WizardOwner.ReturnValues = new object[] { WSDelAllDatasetsDevMem.RadioButtonDelAllCancelChecked };
      return true;
    }

    /// <summary>
    /// Runs on every change of this button, whether it is checked or unchecked.
    /// </summary>
    private void RadioButtonWSDelAllDevMem_CheckedChanged(object sender, EventArgs e)
    {
      this.ButtonNextEnabled = true;
    }
    /// <summary>
    /// Runs on every change of this button; it always disables Next.
    /// </summary>
    private void RadioButtonWSDelAllCancel_CheckedChanged(object sender, EventArgs e)
    {
      this.ButtonNextEnabled = false;
    }

    protected override void Dispose(bool disposing)
    {
      if (disposing && (components != null))
      {
        components.Dispose();
      }
      base.Dispose(disposing);
    }

    private void InitializeComponent()
    {
      this.RadioButtonWSDelAllDevMem = new System.Windows.Forms.RadioButton();
      this.RadioButtonWSDelAllCancel = new System.Windows.Forms.RadioButton();
      this.panelMain.SuspendLayout();
      this.SuspendLayout();
      // 
      // panelMain
      // 
      this.panelMain.Controls.Add(this.RadioButtonWSDelAllCancel);
      this.panelMain.Controls.Add(this.RadioButtonWSDelAllDevMem);
      // 
      // RadioButtonWSDelAllDevMem
      // 
      this.RadioButtonWSDelAllDevMem.AutoSize = true;
      this.RadioButtonWSDelAllDevMem.Location = new System.Drawing.Point(18, 15);
      this.RadioButtonWSDelAllDevMem.Name = "RadioButtonWSDelAllDevMem";
      this.RadioButtonWSDelAllDevMem.Size = new System.Drawing.Size(172, 17);
      this.RadioButtonWSDelAllDevMem.TabIndex = 0;
      this.RadioButtonWSDelAllDevMem.TabStop = true;
      this.RadioButtonWSDelAllDevMem.Text = "RadioButtonWSDelAllDevMem";
      this.RadioButtonWSDelAllDevMem.UseVisualStyleBackColor = true;
      this.RadioButtonWSDelAllDevMem.CheckedChanged += new System.EventHandler(this.RadioButtonWSDelAllDevMem_CheckedChanged);
      // 
      // RadioButtonWSDelAllCancel
      // 
      this.RadioButtonWSDelAllCancel.AutoSize = true;
      this.RadioButtonWSDelAllCancel.Location = new System.Drawing.Point(18, 38);
      this.RadioButtonWSDelAllCancel.Name = "RadioButtonWSDelAllCancel";
      this.RadioButtonWSDelAllCancel.Size = new System.Drawing.Size(162, 17);
      this.RadioButtonWSDelAllCancel.TabIndex = 1;
      this.RadioButtonWSDelAllCancel.TabStop = true;
      this.RadioButtonWSDelAllCancel.Text = "RadioButtonWSDelAllCancel";
      this.RadioButtonWSDelAllCancel.UseVisualStyleBackColor = true;
      this.RadioButtonWSDelAllCancel.CheckedChanged += new System.EventHandler(this.RadioButtonWSDelAllCancel_CheckedChanged);
      // 
      // WSDelAllDatasetsDevMem
      // 
      this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
      this.Name = "WSDelAllDatasetsDevMem";
      this.panelMain.ResumeLayout(false);
      this.panelMain.PerformLayout();
      this.ResumeLayout(false);
    }
  }
}
