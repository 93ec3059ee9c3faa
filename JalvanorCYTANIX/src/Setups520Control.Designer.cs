namespace Jalvanor.CYTANIX
{
    partial class Setups520Control
    {
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.Panel panelRight;
        private System.Windows.Forms.Panel panelLeft;
        private LabelWithBorders labelDeviceSetupAvgTime;
        private LabelWithBorders labelDeviceSetupUnit;
        private LabelWithBorders labelDeviceSetupAlarmFct;
        private LabelWithBorders labelDeviceSetupAlarmN;
        private LabelWithBorders labelDeviceSetupAlarmS;
        private LabelWithBorders labelDeviceSetupBacklight;
        private LabelWithBorders labelDeviceSetupAutoPower;
        private LabelWithBorders labelDeviceSetupAutoZero;
        private LabelWithBorders labelDeviceSetupSpatialMode;
        private Combobox comboboxUnit;
        private Combobox comboboxAlarmFunction;
        private Combobox comboboxAvgTime;
        private Combobox comboboxAlarmThrN;
        private Combobox comboboxAlarmThrS;
        private Combobox comboboxAutoLight;
        private Combobox comboboxAutoPower;
        private Combobox comboboxSpatialMode;
        private Combobox comboboxAutoZero;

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
            this.panelRight = new System.Windows.Forms.Panel();
            this.comboboxSpatialMode = new Combobox();
            this.comboboxAutoZero = new Combobox();
            this.comboboxAutoPower = new Combobox();
            this.comboboxAutoLight = new Combobox();
            this.comboboxAlarmThrS = new Combobox();
            this.comboboxAlarmThrN = new Combobox();
            this.comboboxAlarmFunction = new Combobox();
            this.comboboxUnit = new Combobox();
            this.comboboxAvgTime = new Combobox();
            this.panelLeft = new System.Windows.Forms.Panel();
            this.labelDeviceSetupSpatialMode = new LabelWithBorders();
            this.labelDeviceSetupAutoZero = new LabelWithBorders();
            this.labelDeviceSetupAutoPower = new LabelWithBorders();
            this.labelDeviceSetupBacklight = new LabelWithBorders();
            this.labelDeviceSetupAlarmS = new LabelWithBorders();
            this.labelDeviceSetupAlarmN = new LabelWithBorders();
            this.labelDeviceSetupAlarmFct = new LabelWithBorders();
            this.labelDeviceSetupUnit = new LabelWithBorders();
            this.labelDeviceSetupAvgTime = new LabelWithBorders();
            this.panelRight.SuspendLayout();
            this.panelLeft.SuspendLayout();
            this.SuspendLayout();
            // 
            // panelRight
            // 
            this.panelRight.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.panelRight.Controls.Add(this.comboboxSpatialMode);
            this.panelRight.Controls.Add(this.comboboxAutoZero);
            this.panelRight.Controls.Add(this.comboboxAutoPower);
            this.panelRight.Controls.Add(this.comboboxAutoLight);
            this.panelRight.Controls.Add(this.comboboxAlarmThrS);
            this.panelRight.Controls.Add(this.comboboxAlarmThrN);
            this.panelRight.Controls.Add(this.comboboxAlarmFunction);
            this.panelRight.Controls.Add(this.comboboxUnit);
            this.panelRight.Controls.Add(this.comboboxAvgTime);
            this.panelRight.Location = new System.Drawing.Point(253, 0);
            this.panelRight.Name = "panelRight";
            this.panelRight.Size = new System.Drawing.Size(517, 178);
            this.panelRight.TabIndex = 3;
            // 
            // comboboxSpatialMode
            // 
            this.comboboxSpatialMode.BorderBottom = false;
            this.comboboxSpatialMode.BorderBottomLineColor = System.Drawing.Color.White;
            this.comboboxSpatialMode.Dock = System.Windows.Forms.DockStyle.Top;
            this.comboboxSpatialMode.Location = new System.Drawing.Point(0, 128);
            this.comboboxSpatialMode.Name = "comboboxSpatialMode";
            this.comboboxSpatialMode.SelectedValue = null;
            this.comboboxSpatialMode.Size = new System.Drawing.Size(517, 16);
            this.comboboxSpatialMode.TabIndex = 9;
            // 
            // comboboxAutoZero
            // 
            this.comboboxAutoZero.BorderBottom = false;
            this.comboboxAutoZero.BorderBottomLineColor = System.Drawing.Color.White;
            this.comboboxAutoZero.Dock = System.Windows.Forms.DockStyle.Top;
            this.comboboxAutoZero.Location = new System.Drawing.Point(0, 112);
            this.comboboxAutoZero.Name = "comboboxAutoZero";
            this.comboboxAutoZero.SelectedValue = null;
            this.comboboxAutoZero.Size = new System.Drawing.Size(517, 16);
            this.comboboxAutoZero.TabIndex = 8;
            // 
            // comboboxAutoPower
            // 
            this.comboboxAutoPower.BorderBottom = false;
            this.comboboxAutoPower.BorderBottomLineColor = System.Drawing.Color.White;
            this.comboboxAutoPower.Dock = System.Windows.Forms.DockStyle.Top;
            this.comboboxAutoPower.Location = new System.Drawing.Point(0, 96);
            this.comboboxAutoPower.Name = "comboboxAutoPower";
            this.comboboxAutoPower.SelectedValue = null;
            this.comboboxAutoPower.Size = new System.Drawing.Size(517, 16);
            this.comboboxAutoPower.TabIndex = 7;
            // 
            // comboboxAutoLight
            // 
            this.comboboxAutoLight.BorderBottom = false;
            this.comboboxAutoLight.BorderBottomLineColor = System.Drawing.Color.White;
            this.comboboxAutoLight.Dock = System.Windows.Forms.DockStyle.Top;
            this.comboboxAutoLight.Location = new System.Drawing.Point(0, 80);
            this.comboboxAutoLight.Name = "comboboxAutoLight";
            this.comboboxAutoLight.SelectedValue = null;
            this.comboboxAutoLight.Size = new System.Drawing.Size(517, 16);
            this.comboboxAutoLight.TabIndex = 6;
            // 
            // comboboxAlarmThrS
            // 
            this.comboboxAlarmThrS.BorderBottom = false;
            this.comboboxAlarmThrS.BorderBottomLineColor = System.Drawing.Color.White;
            this.comboboxAlarmThrS.Dock = System.Windows.Forms.DockStyle.Top;
            this.comboboxAlarmThrS.Location = new System.Drawing.Point(0, 64);
            this.comboboxAlarmThrS.Name = "comboboxAlarmThrS";
            this.comboboxAlarmThrS.SelectedValue = null;
            this.comboboxAlarmThrS.Size = new System.Drawing.Size(517, 16);
            this.comboboxAlarmThrS.TabIndex = 5;
            // 
            // comboboxAlarmThrN
            // 
            this.comboboxAlarmThrN.BorderBottom = false;
            this.comboboxAlarmThrN.BorderBottomLineColor = System.Drawing.Color.White;
            this.comboboxAlarmThrN.Dock = System.Windows.Forms.DockStyle.Top;
            this.comboboxAlarmThrN.Location = new System.Drawing.Point(0, 48);
            this.comboboxAlarmThrN.Name = "comboboxAlarmThrN";
            this.comboboxAlarmThrN.SelectedValue = null;
            this.comboboxAlarmThrN.Size = new System.Drawing.Size(517, 16);
            this.comboboxAlarmThrN.TabIndex = 4;
            // 
            // comboboxAlarmFunction
            // 
            this.comboboxAlarmFunction.BorderBottom = false;
            this.comboboxAlarmFunction.BorderBottomLineColor = System.Drawing.Color.White;
            this.comboboxAlarmFunction.Dock = System.Windows.Forms.DockStyle.Top;
            this.comboboxAlarmFunction.Location = new System.Drawing.Point(0, 32);
            this.comboboxAlarmFunction.Name = "comboboxAlarmFunction";
            this.comboboxAlarmFunction.SelectedValue = null;
            this.comboboxAlarmFunction.Size = new System.Drawing.Size(517, 16);
            this.comboboxAlarmFunction.TabIndex = 3;
            // 
            // comboboxUnit
            // 
            this.comboboxUnit.BorderBottom = false;
            this.comboboxUnit.BorderBottomLineColor = System.Drawing.Color.White;
            this.comboboxUnit.Dock = System.Windows.Forms.DockStyle.Top;
            this.comboboxUnit.Location = new System.Drawing.Point(0, 16);
            this.comboboxUnit.Name = "comboboxUnit";
            this.comboboxUnit.SelectedValue = null;
            this.comboboxUnit.Size = new System.Drawing.Size(517, 16);
            this.comboboxUnit.TabIndex = 2;
            // 
            // comboboxAvgTime
            // 
            this.comboboxAvgTime.BorderBottom = false;
            this.comboboxAvgTime.BorderBottomLineColor = System.Drawing.Color.White;
            this.comboboxAvgTime.Dock = System.Windows.Forms.DockStyle.Top;
            this.comboboxAvgTime.Location = new System.Drawing.Point(0, 0);
            this.comboboxAvgTime.Name = "comboboxAvgTime";
            this.comboboxAvgTime.SelectedValue = null;
            this.comboboxAvgTime.Size = new System.Drawing.Size(517, 16);
            this.comboboxAvgTime.TabIndex = 0;
            // 
            // panelLeft
            // 
            this.panelLeft.Controls.Add(this.labelDeviceSetupSpatialMode);
            this.panelLeft.Controls.Add(this.labelDeviceSetupAutoZero);
            this.panelLeft.Controls.Add(this.labelDeviceSetupAutoPower);
            this.panelLeft.Controls.Add(this.labelDeviceSetupBacklight);
            this.panelLeft.Controls.Add(this.labelDeviceSetupAlarmS);
            this.panelLeft.Controls.Add(this.labelDeviceSetupAlarmN);
            this.panelLeft.Controls.Add(this.labelDeviceSetupAlarmFct);
            this.panelLeft.Controls.Add(this.labelDeviceSetupUnit);
            this.panelLeft.Controls.Add(this.labelDeviceSetupAvgTime);
            this.panelLeft.Location = new System.Drawing.Point(0, 0);
            this.panelLeft.Name = "panelLeft";
            this.panelLeft.Size = new System.Drawing.Size(253, 178);
            this.panelLeft.TabIndex = 2;
            // 
            // labelDeviceSetupSpatialMode
            // 
            this.labelDeviceSetupSpatialMode.AutoSize = true;
            this.labelDeviceSetupSpatialMode.BorderBottom = false;
            this.labelDeviceSetupSpatialMode.BorderBottomLineColor = System.Drawing.Color.White;
            this.labelDeviceSetupSpatialMode.BorderRight = false;
            this.labelDeviceSetupSpatialMode.BorderRightLineColor = System.Drawing.Color.White;
            this.labelDeviceSetupSpatialMode.Dock = System.Windows.Forms.DockStyle.Top;
            this.labelDeviceSetupSpatialMode.Location = new System.Drawing.Point(0, 104);
            this.labelDeviceSetupSpatialMode.Name = "labelDeviceSetupSpatialMode";
            this.labelDeviceSetupSpatialMode.Size = new System.Drawing.Size(150, 13);
            this.labelDeviceSetupSpatialMode.TabIndex = 9;
            this.labelDeviceSetupSpatialMode.Text = "labelDeviceSetupSpatialMode";
            // 
            // labelDeviceSetupAutoZero
            // 
            this.labelDeviceSetupAutoZero.AutoSize = true;
            this.labelDeviceSetupAutoZero.BorderBottom = false;
            this.labelDeviceSetupAutoZero.BorderBottomLineColor = System.Drawing.Color.White;
            this.labelDeviceSetupAutoZero.BorderRight = false;
            this.labelDeviceSetupAutoZero.BorderRightLineColor = System.Drawing.Color.White;
            this.labelDeviceSetupAutoZero.Dock = System.Windows.Forms.DockStyle.Top;
            this.labelDeviceSetupAutoZero.Location = new System.Drawing.Point(0, 91);
            this.labelDeviceSetupAutoZero.Name = "labelDeviceSetupAutoZero";
            this.labelDeviceSetupAutoZero.Size = new System.Drawing.Size(135, 13);
            this.labelDeviceSetupAutoZero.TabIndex = 8;
            this.labelDeviceSetupAutoZero.Text = "labelDeviceSetupAutoZero";
            // 
            // labelDeviceSetupAutoPower
            // 
            this.labelDeviceSetupAutoPower.AutoSize = true;
            this.labelDeviceSetupAutoPower.BorderBottom = false;
            this.labelDeviceSetupAutoPower.BorderBottomLineColor = System.Drawing.Color.White;
            this.labelDeviceSetupAutoPower.BorderRight = false;
            this.labelDeviceSetupAutoPower.BorderRightLineColor = System.Drawing.Color.White;
            this.labelDeviceSetupAutoPower.Dock = System.Windows.Forms.DockStyle.Top;
            this.labelDeviceSetupAutoPower.Location = new System.Drawing.Point(0, 78);
            this.labelDeviceSetupAutoPower.Name = "labelDeviceSetupAutoPower";
            this.labelDeviceSetupAutoPower.Size = new System.Drawing.Size(143, 13);
            this.labelDeviceSetupAutoPower.TabIndex = 7;
            this.labelDeviceSetupAutoPower.Text = "labelDeviceSetupAutoPower";
            // 
            // labelDeviceSetupBacklight
            // 
            this.labelDeviceSetupBacklight.AutoSize = true;
            this.labelDeviceSetupBacklight.BorderBottom = false;
            this.labelDeviceSetupBacklight.BorderBottomLineColor = System.Drawing.Color.White;
            this.labelDeviceSetupBacklight.BorderRight = false;
            this.labelDeviceSetupBacklight.BorderRightLineColor = System.Drawing.Color.White;
            this.labelDeviceSetupBacklight.Dock = System.Windows.Forms.DockStyle.Top;
            this.labelDeviceSetupBacklight.Location = new System.Drawing.Point(0, 65);
            this.labelDeviceSetupBacklight.Name = "labelDeviceSetupBacklight";
            this.labelDeviceSetupBacklight.Size = new System.Drawing.Size(135, 13);
            this.labelDeviceSetupBacklight.TabIndex = 6;
            this.labelDeviceSetupBacklight.Text = "labelDeviceSetupBacklight";
            // 
            // labelDeviceSetupAlarmS
            // 
            this.labelDeviceSetupAlarmS.AutoSize = true;
            this.labelDeviceSetupAlarmS.BorderBottom = false;
            this.labelDeviceSetupAlarmS.BorderBottomLineColor = System.Drawing.Color.White;
            this.labelDeviceSetupAlarmS.BorderRight = false;
            this.labelDeviceSetupAlarmS.BorderRightLineColor = System.Drawing.Color.White;
            this.labelDeviceSetupAlarmS.Dock = System.Windows.Forms.DockStyle.Top;
            this.labelDeviceSetupAlarmS.Location = new System.Drawing.Point(0, 52);
            this.labelDeviceSetupAlarmS.Name = "labelDeviceSetupAlarmS";
            this.labelDeviceSetupAlarmS.Size = new System.Drawing.Size(124, 13);
            this.labelDeviceSetupAlarmS.TabIndex = 5;
            this.labelDeviceSetupAlarmS.Text = "labelDeviceSetupAlarmS";
            // 
            // labelDeviceSetupAlarmN
            // 
            this.labelDeviceSetupAlarmN.AutoSize = true;
            this.labelDeviceSetupAlarmN.BorderBottom = false;
            this.labelDeviceSetupAlarmN.BorderBottomLineColor = System.Drawing.Color.White;
            this.labelDeviceSetupAlarmN.BorderRight = false;
            this.labelDeviceSetupAlarmN.BorderRightLineColor = System.Drawing.Color.White;
            this.labelDeviceSetupAlarmN.Dock = System.Windows.Forms.DockStyle.Top;
            this.labelDeviceSetupAlarmN.Location = new System.Drawing.Point(0, 39);
            this.labelDeviceSetupAlarmN.Name = "labelDeviceSetupAlarmN";
            this.labelDeviceSetupAlarmN.Size = new System.Drawing.Size(125, 13);
            this.labelDeviceSetupAlarmN.TabIndex = 4;
            this.labelDeviceSetupAlarmN.Text = "labelDeviceSetupAlarmN";
            // 
            // labelDeviceSetupAlarmFct
            // 
            this.labelDeviceSetupAlarmFct.AutoSize = true;
            this.labelDeviceSetupAlarmFct.BorderBottom = false;
            this.labelDeviceSetupAlarmFct.BorderBottomLineColor = System.Drawing.Color.White;
            this.labelDeviceSetupAlarmFct.BorderRight = false;
            this.labelDeviceSetupAlarmFct.BorderRightLineColor = System.Drawing.Color.White;
            this.labelDeviceSetupAlarmFct.Dock = System.Windows.Forms.DockStyle.Top;
            this.labelDeviceSetupAlarmFct.Location = new System.Drawing.Point(0, 26);
            this.labelDeviceSetupAlarmFct.Name = "labelDeviceSetupAlarmFct";
            this.labelDeviceSetupAlarmFct.Size = new System.Drawing.Size(132, 13);
            this.labelDeviceSetupAlarmFct.TabIndex = 3;
            this.labelDeviceSetupAlarmFct.Text = "labelDeviceSetupAlarmFct";
            // 
            // labelDeviceSetupUnit
            // 
            this.labelDeviceSetupUnit.AutoSize = true;
            this.labelDeviceSetupUnit.BorderBottom = false;
            this.labelDeviceSetupUnit.BorderBottomLineColor = System.Drawing.Color.White;
            this.labelDeviceSetupUnit.BorderRight = false;
            this.labelDeviceSetupUnit.BorderRightLineColor = System.Drawing.Color.White;
            this.labelDeviceSetupUnit.Dock = System.Windows.Forms.DockStyle.Top;
            this.labelDeviceSetupUnit.Location = new System.Drawing.Point(0, 13);
            this.labelDeviceSetupUnit.Name = "labelDeviceSetupUnit";
            this.labelDeviceSetupUnit.Size = new System.Drawing.Size(110, 13);
            this.labelDeviceSetupUnit.TabIndex = 2;
            this.labelDeviceSetupUnit.Text = "labelDeviceSetupUnit";
            // 
            // labelDeviceSetupAvgTime
            // 
            this.labelDeviceSetupAvgTime.AutoSize = true;
            this.labelDeviceSetupAvgTime.BorderBottom = false;
            this.labelDeviceSetupAvgTime.BorderBottomLineColor = System.Drawing.Color.White;
            this.labelDeviceSetupAvgTime.BorderRight = false;
            this.labelDeviceSetupAvgTime.BorderRightLineColor = System.Drawing.Color.White;
            this.labelDeviceSetupAvgTime.Dock = System.Windows.Forms.DockStyle.Top;
            this.labelDeviceSetupAvgTime.Location = new System.Drawing.Point(0, 0);
            this.labelDeviceSetupAvgTime.Name = "labelDeviceSetupAvgTime";
            this.labelDeviceSetupAvgTime.Size = new System.Drawing.Size(133, 13);
            this.labelDeviceSetupAvgTime.TabIndex = 0;
            this.labelDeviceSetupAvgTime.Text = "labelDeviceSetupAvgTime";
            // 
            // Setups520Control
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.White;
            this.Controls.Add(this.panelRight);
            this.Controls.Add(this.panelLeft);
            this.ForeColor = System.Drawing.Color.Black;
            this.Name = "Setups520Control";
            this.Size = new System.Drawing.Size(770, 223);
            this.Load += new System.EventHandler(this.Setups520Control_Load);
            this.panelRight.ResumeLayout(false);
            this.panelLeft.ResumeLayout(false);
            this.panelLeft.PerformLayout();
            this.ResumeLayout(false);
        }
    }
}
