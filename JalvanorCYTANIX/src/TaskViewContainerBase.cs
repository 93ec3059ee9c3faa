/*
 * Shows several task views as tabs of a DevComponents tab control, and each tab's Tag holds its
 * view. A subclass passes its views to CreateTabsAndShowTabControl, which builds the tabs and
 * reveals the hidden control. From then on, the tab events and BecomeActive/BecomeInactive pass
 * activation to the selected tab's view. A view that returns false from BecomeInactive blocks the
 * switch. SelectedTabChanging and SelectedTabChanged are hooks that subclasses get after this
 * handling. The container can also copy the selected view's screen area to the clipboard and print
 * that snapshot in landscape, shrunk to fit the page.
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
/// Summary description for TaskViewContainerBase.
/// </summary>
public class TaskViewContainerBase : System.Windows.Forms.UserControl
{
	private System.ComponentModel.IContainer components;
	private DevComponents.DotNetBar.TabControl tabControl;
	
	public TaskViewContainerBase()
	{
		InitializeComponent();
	}
	public virtual String Caption
	{
		get
		{	return String.Empty; }
	}
	
	public virtual int Identifier
	{
		get
		{	return 0; }
	}
	
	/// <summary>
	/// The getter gives null when no tab is selected or the tab's Tag is not a TaskViewBase. The
	/// setter selects the first tab whose Tag is that same reference. If none matches, the
	/// selection is left unchanged.
	/// </summary>
	protected TaskViewBase SelectedTaskView
	{
		get
		{
			if (tabControl.SelectedTab != null)
				return tabControl.SelectedTab.Tag as TaskViewBase;
			return null;
		}
		
		set
		{
			for (int iIndex = 0; iIndex < tabControl.Tabs.Count; iIndex++)
			{
				if (tabControl.Tabs[iIndex].Tag == value)
				{
					tabControl.SelectedTab = tabControl.Tabs[iIndex];
					return;
				}
			}
		}
	}

	public virtual System.Windows.Forms.UserControl DockWindowIndexContent
	{
		get
		{ return null; }
	}
	
	public virtual System.Windows.Forms.UserControl DockWindowViewOptionsContent
	{
		get
		{ return null; }
	}
	
	public virtual System.Windows.Forms.UserControl DockWindowMeasParamsContent
	{
		get
		{ return null; }
	}
	
	public virtual ItemContainer[] ToolBarGroups
	{
		get
		{
			return null;
		}
	}

	public virtual void BecomeActive()
	{
		if (tabControl.SelectedTab != null)
		{
			TaskViewBase taskViewBase = tabControl.SelectedTab.Tag as TaskViewBase;
			if (taskViewBase != null)
				taskViewBase.BecomeActive();
		}
	}
	
	public virtual bool BecomeInactive()
	{
		
		if (tabControl.SelectedTab != null)
		{
			TaskViewBase taskViewBase = tabControl.SelectedTab.Tag as TaskViewBase;
			// A selected tab that carries no view never blocks deactivation.
			return taskViewBase == null ? true : taskViewBase.BecomeInactive();
		}
		return true;
	}

	public virtual bool ProcessStartArg(String StartArg)
	{
		return false;
	}
	
	/// <summary>
	/// A null array returns at once, and the tab control stays hidden.
	/// </summary>
	protected void CreateTabsAndShowTabControl(TaskViewBase[] TaskViews)
	{	
		if (TaskViews == null)
			return;
		TabItem tabItem;
		for (int iIndex = 0; iIndex < TaskViews.Length; iIndex++)
		{
			tabItem = tabControl.CreateTab(TaskViews[iIndex].Caption);
			tabItem.Tag = TaskViews[iIndex];
			TaskViews[iIndex].Dock = DockStyle.Fill;
			tabItem.AttachedControl.Controls.Add(TaskViews[iIndex]);

			// Only views with a non-default colour recolour their tab. The panel style is then
			// reapplied so that the panel matches the new tab colour.
			if (TaskViews[iIndex].TabItemColor != DevComponents.DotNetBar.eTabItemColor.Default)
			{
				tabItem.PredefinedColor = TaskViews[iIndex].TabItemColor;
				tabControl.ApplyDefaultPanelStyle((TabControlPanel)tabItem.AttachedControl);
			}
		}
		tabControl.Dock = DockStyle.Fill;
		tabControl.Visible = true;

		// Only the subclass hook runs here, with no old tab and the first tab as the new one. The
		// private handler does not run, so this call does not call BecomeActive on the first view.
		TabStripTabChangedEventArgs e = new TabStripTabChangedEventArgs(null, tabControl.Tabs[0], eEventSource.Code);
		SelectedTabChanged(e);
	}
	
	protected virtual void SelectedTabChanging(DevComponents.DotNetBar.TabStripTabChangingEventArgs e)
	{
	}
	
	protected virtual void SelectedTabChanged(TabStripTabChangedEventArgs e)
	{
	}
	
	//local ~VARS for print screen
	private System.Drawing.Image m_ImgPrintScreen;
	/// <summary>
	/// Created on the first print and reused afterwards. Its PrintPage handler draws
	/// m_ImgPrintScreen.
	/// </summary>
	private System.Drawing.Printing.PrintDocument m_PDPrintScreen;

	protected void CopyScreenToClipboard()
	{
		// The selected view's area of the screen is copied into a bitmap of the view's size,
		// which goes to the clipboard and is kept for printing.
		TaskViewBase MyTaskView = this.SelectedTaskView; 
		System.Drawing.Bitmap bmpScreenSnap = new System.Drawing.Bitmap(MyTaskView.Width, MyTaskView.Height);
		// The bitmap takes the view's screen DPI, so PrintScreen_PrintPage can turn pixels into
		// hundredths of an inch with the right ratio.
		using (System.Drawing.Graphics gr = MyTaskView.CreateGraphics())
			bmpScreenSnap.SetResolution(gr.DpiX, gr.DpiY);
		using (System.Drawing.Graphics gr = System.Drawing.Graphics.FromImage(bmpScreenSnap))
			gr.CopyFromScreen(MyTaskView.GetUpperLeftLocationPointToScreen(), System.Drawing.Point.Empty, bmpScreenSnap.Size);
		m_ImgPrintScreen = bmpScreenSnap;
		// With copy set to false, the image is not kept on the clipboard after the application
		// exits.
		System.Windows.Forms.Clipboard.SetDataObject( bmpScreenSnap, false );
	}
	
	protected void CopyScreenToPrinter()
	{
		if (m_PDPrintScreen == null)
		{
			m_PDPrintScreen = new System.Drawing.Printing.PrintDocument();
			// StandardPrintController prints without the progress dialog that the default
			// controller shows.
			m_PDPrintScreen.PrintController = new System.Drawing.Printing.StandardPrintController();
			m_PDPrintScreen.PrintPage += new System.Drawing.Printing.PrintPageEventHandler(this.PrintScreen_PrintPage);
			m_PDPrintScreen.DocumentName = "Snapshot";
		}
		m_PDPrintScreen.PrinterSettings = CSharedObjects.PrinterSettings;
		m_PDPrintScreen.PrinterSettings.DefaultPageSettings.Landscape = true;
		System.Drawing.Printing.PageSettings ps = m_PDPrintScreen.PrinterSettings.DefaultPageSettings;
		 
		 
		int iRight, iLeft, iBottom, iTop;
		// Each margin is 59 minus the unprintable gap on one side of the paper. The side that maps
		// to each margin depends on the direction in which the printer rotates for landscape. For
		// example, take paper 850 x 1100 with printable area X=20, Y=15, Right=830, Bottom=1085,
		// at angle 90. Then left = 59-15 = 44, right = 59-15 = 44, top = 59-20 = 39 and bottom =
		// 59-20 = 39. Where no printable area is reported, every gap is 0 and every margin is 59.
		if (m_PDPrintScreen.PrinterSettings.LandscapeAngle == 90)
		{
			iLeft = 59 - (int)(ps.PaperSize.Height - GetPrintableArea(ps).Bottom);
			iRight = 59 - (int)(GetPrintableArea(ps).Y);
			iTop = 59 - (int)(GetPrintableArea(ps).X);
			iBottom = 59 - (int)(ps.PaperSize.Width - GetPrintableArea(ps).Right);
		}
		else
		{
			iLeft = 59 - (int)(GetPrintableArea(ps).Y);
			iRight = 59 - (int)(ps.PaperSize.Height - GetPrintableArea(ps).Bottom);
			iTop = 59 - (int)(ps.PaperSize.Width - GetPrintableArea(ps).Right);
			iBottom = 59 - (int)(GetPrintableArea(ps).X);
		}
		m_PDPrintScreen.PrinterSettings.DefaultPageSettings.Margins = new System.Drawing.Printing.Margins(iLeft, iRight, iTop, iBottom);
		
		// The page gets the view's image that CopyScreenToClipboard keeps.
		CopyScreenToClipboard();
		m_PDPrintScreen.Print();
	}
	
	/// <summary>
	/// The printable area of the page; the whole paper where the printer driver reports none (Mono).
	/// </summary>
	private static System.Drawing.RectangleF GetPrintableArea(System.Drawing.Printing.PageSettings ps)
	{
		return ps.PrintableArea.IsEmpty ? new System.Drawing.RectangleF(0, 0, ps.PaperSize.Width, ps.PaperSize.Height) : ps.PrintableArea;
	}

	/// <summary>
	/// Converts the snapshot to hundredths of an inch (pixels × 100 / DPI). It then scales it by
	/// the smaller of the two per-axis factors, each capped at 1, so the image only shrinks and
	/// keeps its aspect ratio. For example, 790 × 510 pixels at 96 DPI become 822.9 × 531.25. With
	/// 600 × 700 available, the scale is 600/822.9 ≈ 0.729, so the image is drawn at 600 × 387.3
	/// from the top-left margin.
	/// </summary>
	private void PrintScreen_PrintPage(object sender, System.Drawing.Printing.PrintPageEventArgs e)
	{
		float fWidthOriginal = m_ImgPrintScreen.Width * 100F;
		fWidthOriginal /= m_ImgPrintScreen.HorizontalResolution;
		
		float fHeightOriginal = m_ImgPrintScreen.Height * 100F;
		fHeightOriginal /= m_ImgPrintScreen.VerticalResolution;
		 
		float fWidth, fHeight;
		if (e.PageSettings.Landscape)
		{
			// The landscape branch swaps the printable area's height and width, so it treats that
			// area as given in portrait orientation.
			fWidth = GetPrintableArea(e.PageSettings).Height - e.PageSettings.Margins.Left - e.PageSettings.Margins.Right;
			fHeight = GetPrintableArea(e.PageSettings).Width - e.PageSettings.Margins.Top - e.PageSettings.Margins.Bottom;
		}
		else
		{
			fWidth = GetPrintableArea(e.PageSettings).Width - e.PageSettings.Margins.Left - e.PageSettings.Margins.Right;
			fHeight = GetPrintableArea(e.PageSettings).Height - e.PageSettings.Margins.Top - e.PageSettings.Margins.Bottom;
		}
		
		float fScaleWidth, fScaleHeight;
		float fScale = 1.0F;
		if (fWidthOriginal > fWidth)
			fScaleWidth = fWidth / fWidthOriginal;
		else 
			fScaleWidth = 1.0F;
		if (fHeightOriginal > fHeight)
			fScaleHeight = fHeight / fHeightOriginal;
		else 
			fScaleHeight = 1.0F;
		
		if (fScaleWidth < fScaleHeight)
			fScale = fScaleWidth;
		else fScale = fScaleHeight;
		 
		e.Graphics.DrawImage(m_ImgPrintScreen, (float)e.PageSettings.Margins.Left, (float)e.PageSettings.Margins.Top, fWidthOriginal * fScale, fHeightOriginal * fScale);
		e.HasMorePages = false;
	}

#region Event Handler's
	/// <summary>
	/// A change with no old tab passes without calling the hook. When the old view refuses
	/// BecomeInactive, the change is cancelled and the subclass hook is skipped too.
	/// </summary>
	private void tabControl_SelectedTabChanging(object sender, DevComponents.DotNetBar.TabStripTabChangingEventArgs e)
	{
		if (e.OldTab == null)
			return;
		TaskViewBase taskViewBase = e.OldTab.Tag as TaskViewBase;
		if (taskViewBase != null && !taskViewBase.BecomeInactive())
		{
			e.Cancel = true;
			return;
		}
		SelectedTabChanging(e);
	}

	private void tabControl_SelectedTabChanged(object sender, DevComponents.DotNetBar.TabStripTabChangedEventArgs e)
	{
		if (e.NewTab == null)
			return;

		TaskViewBase taskViewBase = e.NewTab.Tag as TaskViewBase;
		if (taskViewBase != null)
		{
			// The tab strip is redrawn before the view's activation work runs.
			this.tabControl.Refresh();
			taskViewBase.BecomeActive();
		}
		SelectedTabChanged(e);
	}
#endregion
	
	#region Vom Designer erzeugter Code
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

	/// <summary>
	/// Erforderliche Methode für die Designerunterstützung. 
	/// Der Inhalt der Methode darf nicht mit dem Code-Editor geändert werden.
	/// </summary>
	private void InitializeComponent()
	{
		this.tabControl = new DevComponents.DotNetBar.TabControl();
		((System.ComponentModel.ISupportInitialize)(this.tabControl)).BeginInit();
		this.SuspendLayout();
		// 
		// tabControl
		// 
		this.tabControl.BackColor = System.Drawing.Color.Transparent;
		this.tabControl.CanReorderTabs = false;
		// 
		// tabControl.ColorScheme
		// 
		this.tabControl.ColorScheme.TabBackground = System.Drawing.Color.LightGray;
		this.tabControl.ColorScheme.TabBackground2 = System.Drawing.Color.White;
		this.tabControl.ColorScheme.TabItemBackground = System.Drawing.Color.Empty;
		this.tabControl.ColorScheme.TabItemBackground2 = System.Drawing.Color.Transparent;
		this.tabControl.ColorScheme.TabItemHotBackground = System.Drawing.Color.Gold;
		this.tabControl.ColorScheme.TabItemHotBackground2 = System.Drawing.Color.White;
		this.tabControl.ColorScheme.TabItemSelectedBackground = System.Drawing.Color.Orange;
		this.tabControl.ColorScheme.TabItemSelectedBackground2 = System.Drawing.Color.White;
		this.tabControl.ColorScheme.TabPanelBackground = System.Drawing.Color.White;
		this.tabControl.ColorScheme.TabPanelBackground2 = System.Drawing.Color.LightGray;
		this.tabControl.Location = new System.Drawing.Point(660, 470);
		this.tabControl.Name = "tabControl";
		this.tabControl.SelectedTabFont = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold);
		this.tabControl.SelectedTabIndex = -1;
		this.tabControl.Size = new System.Drawing.Size(107, 43);
		this.tabControl.TabIndex = 0;
		this.tabControl.TabLayoutType = DevComponents.DotNetBar.eTabLayoutType.FixedWithNavigationBox;
		this.tabControl.Text = "tabControl";
		this.tabControl.Visible = false;
		this.tabControl.SelectedTabChanging += new DevComponents.DotNetBar.TabStrip.SelectedTabChangingEventHandler(this.tabControl_SelectedTabChanging);
		this.tabControl.SelectedTabChanged += new DevComponents.DotNetBar.TabStrip.SelectedTabChangedEventHandler(this.tabControl_SelectedTabChanged);
		// 
		// TaskViewContainerBase
		// 
		this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
		this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
		this.BackColor = System.Drawing.SystemColors.Control;
		this.Controls.Add(this.tabControl);
		this.ForeColor = System.Drawing.Color.Black;
		this.Name = "TaskViewContainerBase";
		this.Size = new System.Drawing.Size(800, 540);
		((System.ComponentModel.ISupportInitialize)(this.tabControl)).EndInit();
		this.ResumeLayout(false);

	}
	#endregion
}
}
