/*
 * Adds a communication toolbar group to the tab container, with a connect/disconnect button and a
 * serial port list, all bound to the shared communication manager. On load, outside the designer,
 * it assigns localized texts and subscribes to the manager's Connected and Disconnected events.
 * Each activation refills the port list and aligns the button with the manager's current state.
 * The button's current image is the connection state: the connect image means a click connects,
 * and any other image means it disconnects. Subclasses can add their own buttons to the group.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

using Jalvanor;
using DevComponents.DotNetBar;

namespace Jalvanor.CYTANIX
{
/// <summary>
/// Zusammenfassung für TaskViewContainerCommBase.
/// </summary>
public class TaskViewContainerCommBase : TaskViewContainerBase
{
	/// <summary>
	/// These images are compared by reference in OnButtonItemConnectClick, so the button must only
	/// ever show these two instances.
	/// </summary>
	private System.Drawing.Image					m_ImgConnect;
	private System.Drawing.Image					m_ImgDisconnect;
	private string									m_strButtonItemConnect;
	private string									m_strButtonItemDisconnect;


	private System.ComponentModel.IContainer components;
	private DevComponents.DotNetBar.Bar toolbar;
	protected ItemContainer ribbonBarCommunication;
	private ItemContainer itemContainerCommunication1;
	private DevComponents.DotNetBar.LabelItem labelItemCommunication;
	private ItemContainer itemContainerCommunication2;
	private DevComponents.DotNetBar.ButtonItem buttonItemConnect;
	private DevComponents.DotNetBar.ComboBoxItem comboBoxItemCOMPorts;
	
	public TaskViewContainerCommBase() : base()
	{
		//
		// Erforderlich für die Unterstützung des Windows Forms-Designers
		//
		InitializeComponent();
	
		System.Drawing.Icon icon = Jalvanor.Properties.Resources.connect_32;
		m_ImgConnect = icon.ToBitmap();
		icon = Jalvanor.Properties.Resources.disconn_32;
		m_ImgDisconnect = icon.ToBitmap();
		// The text is cleared so that the button shows only its image. The tooltip carries its
		// label instead.
		this.buttonItemConnect.Text = String.Empty;
		this.buttonItemConnect.Image = m_ImgConnect;
	}
	
	//Bezeichnungstexte zuweisen
	protected virtual void AssignMultilingualTexts()
	{
		this.labelItemCommunication.Text		= CDictionary.GetDictionaryEntry(this.ribbonBarCommunication.Name);
		m_strButtonItemConnect					= CDictionary.GetDictionaryEntry(this.buttonItemConnect.Name);
		m_strButtonItemDisconnect				= CDictionary.GetDictionaryEntry("buttonItemDisconnect");
		this.buttonItemConnect.Tooltip			= m_strButtonItemConnect;
	}
	
	protected virtual void RegisterToEvents()
	{
		CSharedObjects.CommManager.Connected		+= new Jalvanor.DeviceCommunication.NBM.ConnectedDelegate(CommManager_Connected);
		CSharedObjects.CommManager.Disconnected	+= new Jalvanor.DeviceCommunication.NBM.DisconnectedDelegate(CommManager_Disconnected);
	}
	
	protected override void OnLoad( EventArgs e )
	{
		// In the designer, the shared dictionary and communication manager are not touched.
		if (this.DesignMode)
			return;

		this.AssignMultilingualTexts();
		this.RegisterToEvents();

		base.OnLoad( e );
	}
	
	protected void AddButtonItemToComm( ButtonItem buttonItem )
	{
		this.itemContainerCommunication2.SubItems.Add(buttonItem);
	}
	
	public override void BecomeActive()
	{
		base.BecomeActive();

		if (CSharedObjects.CommManager.IsConnecting)
			ItemsStateConnecting();
		
		string[] astrCOMPorts = CSharedObjects.CommManager.GetPortNames();

		// Index 0 is reserved for the auto-scan entry. For example, ports COM1 and COM3 give
		// [auto-scan, COM1, COM3].
		string[] astrComboEntries = new string[astrCOMPorts.Length + 1];
		astrComboEntries[0]	   = CSharedObjects.AutoScanString;
		
		for( int iIndex = 0; iIndex < astrCOMPorts.Length; iIndex++ )
		{
			astrComboEntries[iIndex + 1] = astrCOMPorts[iIndex];
		}
		
		this.comboBoxItemCOMPorts.Items.Clear();
		this.comboBoxItemCOMPorts.Items.AddRange(astrComboEntries);
		comboBoxItemCOMPorts.SelectedItem = CApplicationSettings.SelectedCOMPort;

		// If the saved port is not in the list, or none was saved, and no item ends up selected,
		// auto-scan is chosen instead.
		if( comboBoxItemCOMPorts.SelectedItem == null )
			comboBoxItemCOMPorts.SelectedItem = CSharedObjects.AutoScanString;

		// A connection made before this page loaded shows as connected here too.
		if (CSharedObjects.CommManager.IsConnected)
			CommManager_Connected(CSharedObjects.CommManager, null);
	}
	
#region INSTRUMENT-EVENTS
	/// <summary>
	/// The sender and arguments are ignored, so BecomeActive can call this with a null argument.
	/// </summary>
	private void CommManager_Connected(Jalvanor.DeviceCommunication.NBM.CCommunicationManager sender, Jalvanor.DeviceCommunication.NBM.ConnectedEventArgs e)
	{
		this.buttonItemConnect.Image		= m_ImgDisconnect;
		this.buttonItemConnect.Tooltip	= m_strButtonItemDisconnect;
		this.buttonItemConnect.Enabled	= true;
		this.comboBoxItemCOMPorts.Enabled	= false;
	}

	private void ItemsStateDisconnected()
	{
		this.buttonItemConnect.Image		= m_ImgConnect;
		this.buttonItemConnect.Tooltip	= m_strButtonItemConnect;
		this.buttonItemConnect.Enabled	= true;
		this.comboBoxItemCOMPorts.Enabled	= true;
	}
	
	private void CommManager_Disconnected(Jalvanor.DeviceCommunication.NBM.CCommunicationManager sender, System.EventArgs e)
	{
		ItemsStateDisconnected();
	}
#endregion INSTRUMENT-EVENTS

	private void ItemsStateConnecting()
	{
		this.buttonItemConnect.Enabled		= false;
		this.comboBoxItemCOMPorts.Enabled	= false;
	}
#region EVENT HANDLER'S
	private void OnButtonItemConnectClick()
	{
		// Both branches depend on the Connected or Disconnected events to restore the button.
		// Connecting leaves the button and the port list disabled until one of those events
		// arrives.
		if (this.buttonItemConnect.Image == m_ImgConnect)
		{
			CApplicationSettings.SelectedCOMPort = comboBoxItemCOMPorts.SelectedItem as string;
			ItemsStateConnecting();
			// The second argument is true only for the auto-scan choice, which starts from the
			// last port that connected successfully.
			if( CApplicationSettings.SelectedCOMPort == CSharedObjects.AutoScanString )
				CSharedObjects.CommManager.Connect(CApplicationSettings.LastSuccessfulCOMPort, true);
			else
				CSharedObjects.CommManager.Connect(CApplicationSettings.SelectedCOMPort
				 , false);
		}
		else
		{
			CSharedObjects.CommManager.Disconnect();
		}
	}
	
	private void buttonItemConnect_Click(object sender, System.EventArgs e)
	{
		OnButtonItemConnectClick();
	}
#endregion
	
	/// <summary>
	/// Connects with the selected port, as the connect button does.
	/// </summary>
	protected void AutoConnect()
	{
		OnButtonItemConnectClick();
	}
	
	/// <summary>
	/// Die verwendeten Ressourcen bereinigen.
	/// </summary>
	protected override void Dispose( bool disposing )
	{
		if( disposing )
		{
			if (components != null) 
			{
				components.Dispose();
			}
			// Removing a newly created delegate works because delegate removal matches on the
			// target object and method, not on the instance.
			if (CSharedObjects.CommManager != null)
			{
				CSharedObjects.CommManager.Connected		-= new Jalvanor.DeviceCommunication.NBM.ConnectedDelegate(CommManager_Connected);
				CSharedObjects.CommManager.Disconnected	-= new Jalvanor.DeviceCommunication.NBM.DisconnectedDelegate(CommManager_Disconnected);
			}
			m_ImgConnect.Dispose();
			m_ImgDisconnect.Dispose();
		}
		base.Dispose( disposing );
	}

	#region Vom Komponenten-Designer generierter Code
	/// <summary>
	/// Erforderliche Methode für die Designerunterstützung. 
	/// Der Inhalt der Methode darf nicht mit dem Code-Editor geändert werden.
	/// </summary>
	private void InitializeComponent()
	{
			this.toolbar = new DevComponents.DotNetBar.Bar();
			this.ribbonBarCommunication = new DevComponents.DotNetBar.ItemContainer();
			this.itemContainerCommunication1 = new DevComponents.DotNetBar.ItemContainer();
			this.labelItemCommunication = new DevComponents.DotNetBar.LabelItem();
			this.itemContainerCommunication2 = new DevComponents.DotNetBar.ItemContainer();
			this.buttonItemConnect = new DevComponents.DotNetBar.ButtonItem();
			this.comboBoxItemCOMPorts = new DevComponents.DotNetBar.ComboBoxItem();
			((System.ComponentModel.ISupportInitialize)(this.toolbar)).BeginInit();
			this.SuspendLayout();
			// 
			// toolbar
			// 
			this.toolbar.Items.AddRange(new DevComponents.DotNetBar.BaseItem[] {
            this.ribbonBarCommunication});
			this.toolbar.Location = new System.Drawing.Point(540, 370);
			this.toolbar.Name = "toolbar";
			this.toolbar.Size = new System.Drawing.Size(227, 40);
			this.toolbar.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2003;
			this.toolbar.TabIndex = 2;
			this.toolbar.TabStop = false;
			this.toolbar.Visible = false;
			// 
			// ribbonBarCommunication
			// 
			this.ribbonBarCommunication.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical;
			this.ribbonBarCommunication.MinimumSize = new System.Drawing.Size(0, 0);
			this.ribbonBarCommunication.Name = "ribbonBarCommunication";
			this.ribbonBarCommunication.SubItems.AddRange(new DevComponents.DotNetBar.BaseItem[] {
            this.itemContainerCommunication1,
            this.itemContainerCommunication2});
			// 
			// itemContainerCommunication1
			// 
			this.itemContainerCommunication1.BeginGroup = true;
			this.itemContainerCommunication1.HorizontalItemAlignment = DevComponents.DotNetBar.eHorizontalItemsAlignment.Center;
			this.itemContainerCommunication1.MinimumSize = new System.Drawing.Size(0, 0);
			this.itemContainerCommunication1.Name = "itemContainerCommunication1";
			this.itemContainerCommunication1.SubItems.AddRange(new DevComponents.DotNetBar.BaseItem[] {
            this.labelItemCommunication});
			// 
			// labelItemCommunication
			// 
			this.labelItemCommunication.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine;
			this.labelItemCommunication.ForeColor = System.Drawing.Color.Gray;
			this.labelItemCommunication.Name = "labelItemCommunication";
			this.labelItemCommunication.Text = "ribbonBarCommmunication";
			// 
			// itemContainerCommunication2
			// 
			this.itemContainerCommunication2.MinimumSize = new System.Drawing.Size(0, 0);
			this.itemContainerCommunication2.Name = "itemContainerCommunication2";
			this.itemContainerCommunication2.SubItems.AddRange(new DevComponents.DotNetBar.BaseItem[] {
            this.buttonItemConnect,
            this.comboBoxItemCOMPorts});
			// 
			// buttonItemConnect
			// 
			this.buttonItemConnect.Name = "buttonItemConnect";
			this.buttonItemConnect.Text = "Conn";
			this.buttonItemConnect.Click += new System.EventHandler(this.buttonItemConnect_Click);
			// 
			// comboBoxItemCOMPorts
			// 
			this.comboBoxItemCOMPorts.ComboWidth = 90;
			this.comboBoxItemCOMPorts.ItemHeight = 14;
			this.comboBoxItemCOMPorts.Name = "comboBoxItemCOMPorts";
			this.comboBoxItemCOMPorts.Text = "comboBoxItem1";
			// 
			// TaskViewContainerCommBase
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.Controls.Add(this.toolbar);
			this.Name = "TaskViewContainerCommBase";
			this.Controls.SetChildIndex(this.toolbar, 0);
			((System.ComponentModel.ISupportInitialize)(this.toolbar)).EndInit();
			this.ResumeLayout(false);

	}
	#endregion
}
}
