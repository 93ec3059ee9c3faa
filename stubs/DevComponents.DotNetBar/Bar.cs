// Stand-in for the commercial DotNetBar WinForms control suite: toolbar, item containers and items,
// each item shown by a plain WinForms control named as the item.
using System;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace DevComponents.DotNetBar
{
	#region Bar

	/// <summary>
	/// Toolbar: a flow panel that shows the controls of its items side by side.
	/// </summary>
	public class Bar : FlowLayoutPanel, ISupportInitialize
	{
		public Bar()
		{
			Items = new BaseItemCollection(this);
		}

		/// <summary>Items shown on the bar.</summary>
		public BaseItemCollection Items { get; private set; }
		/// <summary>Drawing style (no visible effect).</summary>
		public eDotNetBarStyle Style { get; set; }

		void ISupportInitialize.BeginInit() { SuspendLayout(); }
		void ISupportInitialize.EndInit() { ResumeLayout(); }
	}

	/// <summary>
	/// Items of a bar or container. Adding an item puts its control on the host; an item shows on one host at a time.
	/// </summary>
	public class BaseItemCollection : Collection<BaseItem>
	{
		private readonly Control m_Host;

		internal BaseItemCollection(Control host) { m_Host = host; }

		public void AddRange(BaseItem[] items)
		{
			foreach (BaseItem item in items)
				Add(item);
		}

		protected override void InsertItem(int index, BaseItem item)
		{
			base.InsertItem(index, item);
			m_Host.Controls.Add(item.m_Control);
			m_Host.Controls.SetChildIndex(item.m_Control, Math.Min(index, m_Host.Controls.Count - 1));
		}

		protected override void RemoveItem(int index)
		{
			Detach(this[index]);
			base.RemoveItem(index);
		}

		protected override void ClearItems()
		{
			foreach (BaseItem item in this)
				Detach(item);
			base.ClearItems();
		}

		private void Detach(BaseItem item)
		{
			if (item.m_Control.Parent == m_Host)
				m_Host.Controls.Remove(item.m_Control);
		}
	}

	#endregion

	#region Items

	/// <summary>
	/// Base of the items; each item is shown by one control.
	/// </summary>
	public abstract class BaseItem : Component
	{
		/// <summary>Control that shows the item.</summary>
		internal readonly Control m_Control;
		private bool m_fEnabled = true;

		protected BaseItem(Control control) { m_Control = control; }

		/// <summary>Name of the item and of its control.</summary>
		public string Name { get { return m_Control.Name; } set { m_Control.Name = value; } }
		/// <summary>Text shown by the item.</summary>
		public virtual string Text { get { return m_Control.Text; } set { m_Control.Text = value; } }
		/// <summary>Whether the item can be used.</summary>
		public bool Enabled { get { return m_fEnabled; } set { m_fEnabled = value; m_Control.Enabled = value; } }

		protected override void Dispose(bool disposing)
		{
			if (disposing)
				m_Control.Dispose();
			base.Dispose(disposing);
		}
	}

	/// <summary>
	/// Container of items laid out in a row or a column.
	/// </summary>
	public class ItemContainer : BaseItem
	{
		public ItemContainer() : base(new FlowLayoutPanel { AutoSize = true, AutoSizeMode = AutoSizeMode.GrowAndShrink, WrapContents = false, Margin = new Padding(0) })
		{
			SubItems = new BaseItemCollection(m_Control);
		}

		/// <summary>Items in the container.</summary>
		public BaseItemCollection SubItems { get; private set; }
		/// <summary>Whether a group starts here (no visible effect).</summary>
		public bool BeginGroup { get; set; }
		/// <summary>Horizontal alignment of the items (no visible effect).</summary>
		public eHorizontalItemsAlignment HorizontalItemAlignment { get; set; }
		/// <summary>Smallest size of the container.</summary>
		public Size MinimumSize { get { return m_Control.MinimumSize; } set { m_Control.MinimumSize = value; } }

		/// <summary>Row (horizontal) or column (vertical) layout.</summary>
		public eOrientation LayoutOrientation
		{
			get { return ((FlowLayoutPanel)m_Control).FlowDirection == FlowDirection.TopDown ? eOrientation.Vertical : eOrientation.Horizontal; }
			set { ((FlowLayoutPanel)m_Control).FlowDirection = value == eOrientation.Vertical ? FlowDirection.TopDown : FlowDirection.LeftToRight; }
		}
	}

	/// <summary>
	/// Push button item; raises Click when its button is clicked.
	/// </summary>
	public class ButtonItem : BaseItem
	{
		private static ToolTip s_ToolTip;
		private string m_strTooltip;

		public ButtonItem() : base(new Button { AutoSize = true, AutoSizeMode = AutoSizeMode.GrowAndShrink, TextImageRelation = TextImageRelation.ImageAboveText })
		{
			m_Control.Click += delegate(object sender, EventArgs e) { if (Click != null) Click(this, e); };
		}

		/// <summary>Raised when the button is clicked.</summary>
		public event EventHandler Click;

		/// <summary>Image on the button.</summary>
		public Image Image { get { return ((Button)m_Control).Image; } set { ((Button)m_Control).Image = value; } }

		/// <summary>Tooltip text of the button.</summary>
		public string Tooltip
		{
			get { return m_strTooltip; }
			set
			{
				m_strTooltip = value;
				if (s_ToolTip == null)
					s_ToolTip = new ToolTip();
				s_ToolTip.SetToolTip(m_Control, value);
			}
		}
	}

	/// <summary>
	/// Text label item.
	/// </summary>
	public class LabelItem : BaseItem
	{
		public LabelItem() : base(new Label { AutoSize = true }) { }

		/// <summary>Text colour.</summary>
		public Color ForeColor { get { return m_Control.ForeColor; } set { m_Control.ForeColor = value; } }

		/// <summary>Border around the text.</summary>
		public eBorderType BorderType
		{
			get { return ((Label)m_Control).BorderStyle == BorderStyle.FixedSingle ? eBorderType.SingleLine : eBorderType.None; }
			set { ((Label)m_Control).BorderStyle = value == eBorderType.SingleLine ? BorderStyle.FixedSingle : BorderStyle.None; }
		}
	}

	/// <summary>
	/// Drop-down list item.
	/// </summary>
	public class ComboBoxItem : BaseItem
	{
		private string m_strText;

		public ComboBoxItem() : base(new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList }) { }

		/// <summary>Caption of the item; the list shows only its entries.</summary>
		public override string Text { get { return m_strText; } set { m_strText = value; } }
		/// <summary>Entries of the list.</summary>
		public ComboBox.ObjectCollection Items { get { return ((ComboBox)m_Control).Items; } }
		/// <summary>Selected entry, null for none.</summary>
		public object SelectedItem { get { return ((ComboBox)m_Control).SelectedItem; } set { ((ComboBox)m_Control).SelectedItem = value; } }
		/// <summary>Width of the list.</summary>
		public int ComboWidth { get { return m_Control.Width; } set { m_Control.Width = value; } }
		/// <summary>Height of an entry.</summary>
		public int ItemHeight { get { return ((ComboBox)m_Control).ItemHeight; } set { ((ComboBox)m_Control).ItemHeight = value; } }
	}

	#endregion

	#region ButtonX

	/// <summary>
	/// Push button with colour settings (no visible effect).
	/// </summary>
	public class ButtonX : Button
	{
		/// <summary>Colours of the button.</summary>
		public ColorScheme ColorScheme { get; } = new ColorScheme();
		/// <summary>Colour table of the button.</summary>
		public eButtonColor ColorTable { get; set; }
		/// <summary>Raises Click, also while the button is disabled.</summary>
		public new void PerformClick() { OnClick(EventArgs.Empty); }
	}

	#endregion
}
