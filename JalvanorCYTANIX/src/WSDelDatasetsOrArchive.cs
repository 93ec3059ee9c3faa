/*
 * Wizard step with two radio buttons: delete the selected datasets or delete the whole archive.
 * BecomeActive reads the owner's first start parameter to choose which option is enabled and
 * checked. OnNextClicked then writes the matching constant into the owner's ReturnValues and calls
 * ChangeState(null).
 */
namespace Jalvanor.CYTANIX
{
  /// <summary>
  /// Wizard step choosing between deleting the selected datasets and deleting the whole archive;
  /// the choice is returned through WizardOwner.ReturnValues.
  /// </summary>
  public class WSDelDatasetsOrArchive : WizardStateBase
  {
    /// <summary>
    /// Disabled and Enabled are start-parameter values; SelDatasetsChecked and ArchiveChecked are
    /// the two values this step can return.
    /// </summary>
    public const int RadioButtonSelDatasetsDisabled = 0x00;
    public const int RadioButtonSelDatasetsEnabled = 0x01;
    public const int RadioButtonSelDatasetsChecked = 0x02;
    public const int RadioButtonArchiveChecked = 0x04;

    private System.ComponentModel.IContainer components;
    private System.Windows.Forms.RadioButton radioButtonWSDelDatasets;
    private System.Windows.Forms.RadioButton radioButtonWSDelArchive;

    public WSDelDatasetsOrArchive()
      : base()
    {
      InitializeComponent();
      // Back is disabled at construction, and BecomeActive does not re-enable it.
      ButtonBackEnabled = false;
    }

    public override void BecomeActive()
    {
      int iEnableSelDatasets = WSDelDatasetsOrArchive.RadioButtonSelDatasetsDisabled;

      // StartParameters[0] must be a boxed int; any value other than RadioButtonSelDatasetsEnabled
      // disables the selected datasets option and preselects the whole archive.
      if ((this.WizardOwner.StartParameters != null) && (this.WizardOwner.StartParameters.Length > 0))
        iEnableSelDatasets = (int)this.WizardOwner.StartParameters[0];

      // Example: StartParameters {1} enables and checks the selected-datasets option, while {0} or
      // an empty array grey it out and check the archive option.
      if (iEnableSelDatasets == WSDelDatasetsOrArchive.RadioButtonSelDatasetsEnabled)
      {
        radioButtonWSDelDatasets.Enabled = true;
        radioButtonWSDelDatasets.Checked = true;
      }
      else
      {
        radioButtonWSDelDatasets.Enabled = false;
        radioButtonWSDelArchive.Checked = true;
      }

      // Cancel gets the focus so the default keyboard action does not start a deletion.
      this.ButtonCancelFocus();
    }
    protected override void AssignMultilingualTexts()
    {
      base.AssignMultilingualTexts();

      HeaderText1 = CDictionary.GetDictionaryEntry("WSDelDatasetsOrArchiveHeader1");
      HeaderText2 = CDictionary.GetDictionaryEntry("WSDelDatasetsOrArchiveHeader2");
      // Radio button texts are looked up by control Name, so renaming a control also changes its
      // dictionary key.
      radioButtonWSDelDatasets.Text = CDictionary.GetDictionaryEntry(radioButtonWSDelDatasets.Name);
      radioButtonWSDelArchive.Text = CDictionary.GetDictionaryEntry(radioButtonWSDelArchive.Name);
      ButtonNextText = CDictionary.GetDictionaryEntry("buttonWSDelDatasets");
    }
    protected override void OnNextClicked()
    {
      // If neither option is checked, ReturnValues stays unchanged.
      if (radioButtonWSDelDatasets.Checked)
        WizardOwner.ReturnValues = new object[] { WSDelDatasetsOrArchive.RadioButtonSelDatasetsChecked };
      else if (radioButtonWSDelArchive.Checked)
        WizardOwner.ReturnValues = new object[] { WSDelDatasetsOrArchive.RadioButtonArchiveChecked };

      // Runs whether or not ReturnValues was set, and passes no next state.
      WizardOwner.ChangeState(null);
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
    /// Both radio buttons sit in panelMain, so checking one automatically unchecks the other.
    /// </summary>
    private void InitializeComponent()
    {
      this.radioButtonWSDelDatasets = new System.Windows.Forms.RadioButton();
      this.radioButtonWSDelArchive = new System.Windows.Forms.RadioButton();
      this.panelMain.SuspendLayout();
      this.SuspendLayout();
      // 
      // panelMain
      // 
      this.panelMain.Controls.Add(this.radioButtonWSDelArchive);
      this.panelMain.Controls.Add(this.radioButtonWSDelDatasets);
      // 
      // radioButtonWSDelDatasets
      // 
      this.radioButtonWSDelDatasets.AutoSize = true;
      this.radioButtonWSDelDatasets.Location = new System.Drawing.Point(18, 15);
      this.radioButtonWSDelDatasets.Name = "radioButtonWSDelDatasets";
      this.radioButtonWSDelDatasets.Size = new System.Drawing.Size(155, 17);
      this.radioButtonWSDelDatasets.TabIndex = 0;
      this.radioButtonWSDelDatasets.TabStop = true;
      this.radioButtonWSDelDatasets.Text = "radioButtonWSDelDatasets";
      this.radioButtonWSDelDatasets.UseVisualStyleBackColor = true;
      // 
      // radioButtonWSDelArchive
      // 
      this.radioButtonWSDelArchive.AutoSize = true;
      this.radioButtonWSDelArchive.Location = new System.Drawing.Point(18, 38);
      this.radioButtonWSDelArchive.Name = "radioButtonWSDelArchive";
      this.radioButtonWSDelArchive.Size = new System.Drawing.Size(149, 17);
      this.radioButtonWSDelArchive.TabIndex = 1;
      this.radioButtonWSDelArchive.TabStop = true;
      this.radioButtonWSDelArchive.Text = "radioButtonWSDelArchive";
      this.radioButtonWSDelArchive.UseVisualStyleBackColor = true;
      // 
      // WSDelDatasetsOrArchive
      // 
      this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
      this.Name = "WSDelDatasetsOrArchive";
      this.panelMain.ResumeLayout(false);
      this.panelMain.PerformLayout();
      this.ResumeLayout(false);
    }
  }
}
