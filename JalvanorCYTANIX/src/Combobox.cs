using System;
using System.Drawing;
using System.Windows.Forms;

namespace Jalvanor.CYTANIX
{
	/// <summary>The user picked another item of a Combobox.</summary>
	public delegate void SelectedComboboxItemChangedDelegate(object sender, EventArgs e);

	/// <summary>
	/// Drop-down list of value/display pairs, with an optional line along its bottom edge.
	/// </summary>
	public class Combobox : UserControl
	{
		#region Members

		private ComboBox m_ComboBox = new ComboBox();

		#endregion

		#region Construction

		/// <summary>
		/// Creates an empty list filling the control.
		/// </summary>
		public Combobox()
		{
			m_ComboBox.DropDownStyle = ComboBoxStyle.DropDownList;
			m_ComboBox.FlatStyle = FlatStyle.Flat;
			m_ComboBox.Dock = DockStyle.Fill;
			m_ComboBox.SelectionChangeCommitted += (s, e) => SelectedComboboxItemChanged?.Invoke(this, EventArgs.Empty);
			Controls.Add(m_ComboBox);
		}

		#endregion

		#region Properties and events

		/// <summary>Raised when the user picks another item (not when code sets the selection).</summary>
		public event SelectedComboboxItemChangedDelegate SelectedComboboxItemChanged;

		/// <summary>Draw the bottom line.</summary>
		public bool BorderBottom { get; set; }
		/// <summary>Colour of the bottom line.</summary>
		public Color BorderBottomLineColor { get; set; } = Color.Black;

		/// <summary>
		/// The items: an array of CValueDisplayPair, or null for none.
		/// </summary>
		public object DataSource
		{
			set
			{
				m_ComboBox.Items.Clear();
				if (value is CValueDisplayPair[] aPairs)
					m_ComboBox.Items.AddRange(aPairs);
			}
		}

		/// <summary>
		/// Value of the selected pair (null if none); setting a value no pair holds clears the selection.
		/// </summary>
		public object SelectedValue
		{
			get { return (m_ComboBox.SelectedItem as CValueDisplayPair)?.Value; }
			set
			{
				int iIndex = -1;
				for (int i = 0; i < m_ComboBox.Items.Count && iIndex < 0; i++)
					if (Equals(((CValueDisplayPair)m_ComboBox.Items[i]).Value, value))
						iIndex = i;
				m_ComboBox.SelectedIndex = iIndex;
			}
		}

		/// <summary>
		/// Removes all items.
		/// </summary>
		public void Clear()
		{
			m_ComboBox.Items.Clear();
		}

		#endregion

		#region Painting

		/// <summary>
		/// Paints the control, then the bottom line if chosen.
		/// </summary>
		protected override void OnPaint(PaintEventArgs e)
		{
			base.OnPaint(e);
			if (BorderBottom)
				using (Pen pen = new Pen(BorderBottomLineColor))
					e.Graphics.DrawLine(pen, 0, Height - 1, Width - 1, Height - 1);
		}

		#endregion
	}
}
