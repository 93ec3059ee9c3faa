// Stand-in for the commercial DotNetBar WinForms control suite: tab control with a strip of tab buttons
// over one panel per tab.
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace DevComponents.DotNetBar
{
	#region TabControl

	/// <summary>
	/// Tab control: a strip of tab buttons on top, the selected tab's panel below.
	/// </summary>
	public class TabControl : Control, ISupportInitialize
	{
		#region Members
		private readonly TabStrip m_TabStrip = new TabStrip();
		private readonly List<TabItem> m_Tabs = new List<TabItem>();
		private TabItem m_SelectedTab;
		#endregion

		public TabControl()
		{
			SetStyle(ControlStyles.SupportsTransparentBackColor, true);
			m_TabStrip.Dock = DockStyle.Top;
			m_TabStrip.AutoSize = true;
			Controls.Add(m_TabStrip);
			Tabs = m_Tabs.AsReadOnly();
		}

		#region Properties
		/// <summary>Tabs in display order.</summary>
		public ReadOnlyCollection<TabItem> Tabs { get; private set; }
		/// <summary>Colours of the tabs (only TabPanelBackground is used).</summary>
		public ColorScheme ColorScheme { get; } = new ColorScheme();
		/// <summary>Whether the user may drag tabs (no effect).</summary>
		public bool CanReorderTabs { get; set; }
		/// <summary>Layout of the strip (no effect).</summary>
		public eTabLayoutType TabLayoutType { get; set; }
		/// <summary>Font of the selected tab's button.</summary>
		public Font SelectedTabFont { get; set; }

		/// <summary>Index of the selected tab, -1 for none.</summary>
		public int SelectedTabIndex
		{
			get { return m_Tabs.IndexOf(m_SelectedTab); }
			set { SelectedTab = (value >= 0 && value < m_Tabs.Count) ? m_Tabs[value] : null; }
		}

		/// <summary>
		/// Selected tab. Setting it raises SelectedTabChanging (which may cancel) and then SelectedTabChanged.
		/// </summary>
		public TabItem SelectedTab
		{
			get { return m_SelectedTab; }
			set
			{
				if (value == m_SelectedTab)
					return;
				TabItem oldTab = m_SelectedTab;
				TabStripTabChangingEventArgs eChanging = new TabStripTabChangingEventArgs(oldTab);
				if (SelectedTabChanging != null)
					SelectedTabChanging(this, eChanging);
				if (eChanging.Cancel)
					return;
				ShowTab(value);
				if (SelectedTabChanged != null)
					SelectedTabChanged(this, new TabStripTabChangedEventArgs(oldTab, value, eEventSource.Code));
			}
		}
		#endregion

		#region Events
		/// <summary>Raised before the selected tab changes.</summary>
		public event TabStrip.SelectedTabChangingEventHandler SelectedTabChanging;
		/// <summary>Raised after the selected tab changed.</summary>
		public event TabStrip.SelectedTabChangedEventHandler SelectedTabChanged;
		#endregion

		#region Methods
		/// <summary>
		/// Adds a tab with its own panel. The first tab is selected without raising events.
		/// </summary>
		public TabItem CreateTab(string text)
		{
			TabControlPanel panel = new TabControlPanel();
			panel.Dock = DockStyle.Fill;
			ApplyDefaultPanelStyle(panel);
			TabItem tab = new TabItem(panel, text);
			tab.m_Button.Click += delegate { SelectedTab = tab; };
			m_Tabs.Add(tab);
			m_TabStrip.Controls.Add(tab.m_Button);
			Controls.Add(panel);
			panel.BringToFront();
			ShowTab(m_SelectedTab ?? tab);
			return tab;
		}

		/// <summary>Gives the panel the scheme's panel colour.</summary>
		public void ApplyDefaultPanelStyle(TabControlPanel panel)
		{
			panel.BackColor = ColorScheme.TabPanelBackground;
		}

		void ISupportInitialize.BeginInit() { SuspendLayout(); }
		void ISupportInitialize.EndInit() { ResumeLayout(); }

		private void ShowTab(TabItem tab)
		{
			m_SelectedTab = tab;
			foreach (TabItem item in m_Tabs)
			{
				item.m_Button.Checked = item == tab;
				item.m_Button.Font = item == tab ? SelectedTabFont : null;
				item.AttachedControl.Visible = item == tab;
			}
		}
		#endregion
	}

	/// <summary>
	/// Strip of tab buttons; holds the tab event handler types.
	/// </summary>
	public class TabStrip : FlowLayoutPanel
	{
		public delegate void SelectedTabChangingEventHandler(object sender, TabStripTabChangingEventArgs e);
		public delegate void SelectedTabChangedEventHandler(object sender, TabStripTabChangedEventArgs e);
	}

	/// <summary>
	/// One tab: its button in the strip and its panel.
	/// </summary>
	public class TabItem : Component
	{
		/// <summary>Button of the tab in the strip.</summary>
		internal readonly RadioButton m_Button = new RadioButton { Appearance = Appearance.Button, AutoCheck = false, AutoSize = true };

		internal TabItem(TabControlPanel panel, string text)
		{
			AttachedControl = panel;
			m_Button.Text = text;
		}

		/// <summary>User data of the tab.</summary>
		public object Tag { get; set; }
		/// <summary>Panel shown while the tab is selected.</summary>
		public Control AttachedControl { get; private set; }
		/// <summary>Colour of the tab (no visible effect).</summary>
		public eTabItemColor PredefinedColor { get; set; }
	}

	/// <summary>Panel of a tab.</summary>
	public class TabControlPanel : Panel
	{
	}

	#endregion

	#region Event args and colours

	/// <summary>Data of SelectedTabChanging; set Cancel to keep the old tab.</summary>
	public class TabStripTabChangingEventArgs : CancelEventArgs
	{
		public TabStripTabChangingEventArgs(TabItem oldTab) { OldTab = oldTab; }

		/// <summary>Tab selected so far, null if none.</summary>
		public TabItem OldTab { get; private set; }
	}

	/// <summary>Data of SelectedTabChanged.</summary>
	public class TabStripTabChangedEventArgs : System.EventArgs
	{
		/// <summary>The source is not kept.</summary>
		public TabStripTabChangedEventArgs(TabItem oldTab, TabItem newTab, eEventSource eventSource)
		{
			OldTab = oldTab;
			NewTab = newTab;
		}

		/// <summary>Tab selected before, null if none.</summary>
		public TabItem OldTab { get; private set; }
		/// <summary>Tab selected now.</summary>
		public TabItem NewTab { get; private set; }
	}

	/// <summary>
	/// Colours set by the designer (only TabPanelBackground has an effect).
	/// </summary>
	public class ColorScheme
	{
		public Color TabBackground { get; set; }
		public Color TabBackground2 { get; set; }
		public Color TabItemBackground { get; set; }
		public Color TabItemBackground2 { get; set; }
		public Color TabItemHotBackground { get; set; }
		public Color TabItemHotBackground2 { get; set; }
		public Color TabItemSelectedBackground { get; set; }
		public Color TabItemSelectedBackground2 { get; set; }
		public Color TabPanelBackground { get; set; } = SystemColors.Control;
		public Color TabPanelBackground2 { get; set; }
		public int DockSiteBackColorGradientAngle { get; set; }
	}

	#endregion
}
