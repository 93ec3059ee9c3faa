using System.Drawing;
using System.Windows.Forms;

namespace Jalvanor.CYTANIX
{
	/// <summary>
	/// Label that draws a line along its bottom and/or right edge.
	/// </summary>
	public class LabelWithBorders : Label
	{
		#region Properties

		/// <summary>Draw the bottom line.</summary>
		public bool BorderBottom { get; set; }
		/// <summary>Colour of the bottom line.</summary>
		public Color BorderBottomLineColor { get; set; } = Color.Black;
		/// <summary>Draw the right line.</summary>
		public bool BorderRight { get; set; }
		/// <summary>Colour of the right line.</summary>
		public Color BorderRightLineColor { get; set; } = Color.Black;

		#endregion

		#region Painting

		/// <summary>
		/// Paints the label, then the chosen lines.
		/// </summary>
		protected override void OnPaint(PaintEventArgs e)
		{
			base.OnPaint(e);
			if (BorderBottom)
				using (Pen pen = new Pen(BorderBottomLineColor))
					e.Graphics.DrawLine(pen, 0, Height - 1, Width - 1, Height - 1);
			if (BorderRight)
				using (Pen pen = new Pen(BorderRightLineColor))
					e.Graphics.DrawLine(pen, Width - 1, 0, Width - 1, Height - 1);
		}

		#endregion
	}
}
