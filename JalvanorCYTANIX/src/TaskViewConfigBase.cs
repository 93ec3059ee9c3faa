/*
 * Adds save, open, read-from-device and send-to-device actions to a task view whose buttons live
 * outside it. The host assigns the delegate fields to enable a button or report its state, and the
 * four bool properties forward to them. With no delegate assigned, a property reads as false and
 * ignores sets. Subclasses override the four empty action methods and place their content on the
 * white background panel. A message label inside that panel is hidden until a subclass sets it
 * through the two setter-only properties.
 */
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using Jalvanor.CYTANIX;
using Jalvanor;
using DevComponents.DotNetBar;
namespace Jalvanor.CYTANIX
{
	public class TaskViewConfigBase : TaskViewBase
	{
		public EnableControlDelegate	EnableSaveControl;
		public IsControlEnabledDelegate	IsSaveControlEnabled;
		public EnableControlDelegate	EnableOpenControl;
		public IsControlEnabledDelegate	IsOpenControlEnabled;
		public EnableControlDelegate	EnableReadFromDeviceControl;
		public IsControlEnabledDelegate	IsReadFromDeviceControlEnabled;
		public EnableControlDelegate	EnableSendToDeviceControl;
		public IsControlEnabledDelegate	IsSendToDeviceControlEnabled;
		private System.ComponentModel.IContainer components;
		protected System.Windows.Forms.Panel panelWhiteBG;
		private System.Windows.Forms.Label labelMsgs;
	public TaskViewConfigBase()
	{
		InitializeComponent();
		// Docking is set after InitializeComponent, so the label spans the top of panelWhiteBG
		// instead of staying at its designer location (20, 442).
		labelMsgs.Dock = DockStyle.Top;
	}

	public bool SaveControlEnabled
	{
		get
		{
			// The same null check guards every getter and setter below, so an unwired host button
			// never throws.
			return IsSaveControlEnabled != null ? IsSaveControlEnabled() : false;
		}
		set
		{
			if (EnableSaveControl != null) EnableSaveControl(value);
		}
	}
	
	public bool ReadFromDeviceControlEnabled
	{
		get
		{
			return IsReadFromDeviceControlEnabled != null ? IsReadFromDeviceControlEnabled() : false;
		}
		set
		{
			if (EnableReadFromDeviceControl != null) EnableReadFromDeviceControl(value);
		}
	}
	
	public bool SendToDeviceControlEnabled
	{
		get
		{
			return IsSendToDeviceControlEnabled != null ? IsSendToDeviceControlEnabled() : false;
		}
		set
		{
			if (EnableSendToDeviceControl != null) EnableSendToDeviceControl(value);
		}
	}
	
	public bool OpenControlEnabled
	{
		get
		{
			return IsOpenControlEnabled != null ? IsOpenControlEnabled() : false;
		}
		set
		{
			if (EnableOpenControl != null) EnableOpenControl(value);
		}
	}
	
	protected string LabelMsgsText
	{
		set
		{
			labelMsgs.Text = value;
		}
	}
	
	protected bool LabelMsgsVisible
	{
		set
		{
			labelMsgs.Visible = value;
		}
	}

	public virtual void ReadFromDevice()
	{}
	
	public virtual void SendToDevice()
	{}
	
	public virtual void Save()
	{}
	
	public virtual void Open()
	{}
	
	protected override void Dispose( bool disposing )
	{
		if( disposing )
		{
			if(components != null)
			{
				components.Dispose();
			}
		}
		base.Dispose( disposing );
	}

	#region Vom Designer erzeugter Code
	/// <summary>
	/// Erforderliche Methode für die Designerunterstützung. 
	/// Der Inhalt der Methode darf nicht mit dem Code-Editor geändert werden.
	/// </summary>
	private void InitializeComponent()
	{
		this.labelMsgs = new System.Windows.Forms.Label();
		this.panelWhiteBG = new System.Windows.Forms.Panel();
		this.panelWhiteBG.SuspendLayout();
		this.SuspendLayout();
		// 
		// labelMsgs
		// 
		this.labelMsgs.AutoSize = true;
		this.labelMsgs.Location = new System.Drawing.Point(20, 442);
		this.labelMsgs.Name = "labelMsgs";
		this.labelMsgs.Padding = new System.Windows.Forms.Padding(10, 10, 0, 0);
		this.labelMsgs.Size = new System.Drawing.Size(64, 23);
		this.labelMsgs.TabIndex = 0;
		this.labelMsgs.Text = "labelMsgs";
		this.labelMsgs.Visible = false;
		// 
		// panelWhiteBG
		// 
		this.panelWhiteBG.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
					| System.Windows.Forms.AnchorStyles.Left)
					| System.Windows.Forms.AnchorStyles.Right)));
		this.panelWhiteBG.BackColor = System.Drawing.Color.White;
		this.panelWhiteBG.Controls.Add(this.labelMsgs);
		this.panelWhiteBG.Location = new System.Drawing.Point(10, 20);
		this.panelWhiteBG.Name = "panelWhiteBG";
		this.panelWhiteBG.Size = new System.Drawing.Size(770, 480);
		this.panelWhiteBG.TabIndex = 1;
		// 
		// TaskViewConfigBase
		// 
		this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
		this.Controls.Add(this.panelWhiteBG);
		this.Name = "TaskViewConfigBase";
		this.panelWhiteBG.ResumeLayout(false);
		this.panelWhiteBG.PerformLayout();
		this.ResumeLayout(false);

	}
	#endregion
	}
}
