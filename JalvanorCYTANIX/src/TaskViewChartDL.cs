using System;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using Jalvanor.Datasets.NBM;

namespace Jalvanor.CYTANIX
{
	/// <summary>
	/// Chart view of the datalogger task: draws the E and H averages of the dataset's records over
	/// time, in the X/Y range that CValuesChartHelpers keeps in the header. Dragging across the chart
	/// zooms to the dragged time span, a double click goes back to 100 %.
	/// </summary>
	public class TaskViewChartDL : TaskViewDatasetBase
	{
		#region Members

		/// <summary>The drawing area.</summary>
		private PictureBox m_Chart = new PictureBox();
		/// <summary>Redraws on a change of the header's zoom state.</summary>
		private TempValueChangedDelegate m_TempMinMaxChanged;
		/// <summary>X pixel where a zoom drag started, -1 if none.</summary>
		private int m_nDragStartX = -1;

		#endregion

		#region Construction

		public TaskViewChartDL()
		{
			m_Chart.Dock = DockStyle.Fill;
			m_Chart.BackColor = Color.White;
			m_Chart.Paint += new PaintEventHandler(Chart_Paint);
			m_Chart.MouseDown += delegate(object s, MouseEventArgs e) { m_nDragStartX = e.X; };
			m_Chart.MouseUp += new MouseEventHandler(Chart_MouseUp);
			m_Chart.DoubleClick += delegate { if (m_DatasetToDisplay != null) CValuesChartHelpers.AssignDatasetZoom100Percent(m_DatasetToDisplay); };
			this.Controls.Add(m_Chart);
			m_Chart.BringToFront();
			m_TempMinMaxChanged = new TempValueChangedDelegate(delegate(EventArgs e) { m_Chart.Invalidate(); });
		}

		#endregion

		#region Properties

		public override string Caption
		{
			get { return CDictionary.GetDictionaryEntry("TVChartCaption"); }
		}

		#endregion

		#region Methods

		public override void DatasetToDisplayChanged(CDataset Dataset)
		{
			base.DatasetToDisplayChanged(Dataset);
			// Without a dataset only the message shows.
			LabelMsgsText = CDictionary.GetDictionaryEntry("labelMsgsNoDataset");
			LabelMsgsVisible = Dataset == null;
			DatasetHeaderVisible = Dataset != null;
			if (Dataset != null)
			{
				Dataset.DatasetHeader.AddEventHandlerIfNotInList("TempXMinMaxChanged", m_TempMinMaxChanged);
				Dataset.DatasetHeader.AddEventHandlerIfNotInList("TempYMinMaxChanged", m_TempMinMaxChanged);
			}
			m_Chart.Invalidate();
		}

		/// <summary>
		/// Seconds of record i before the end of the measurement, as the header's period counts them.
		/// </summary>
		private float GetX(int i)
		{
			return -(float)((CDatasetHeaderHST_RM2)m_DatasetToDisplay.DatasetHeader).GetPeriod(m_DatasetToDisplay.SubDatasets.Count - i);
		}

		/// <summary>
		/// The plot area inside the chart, leaving room for the axis texts.
		/// </summary>
		private Rectangle PlotArea
		{
			get { return Rectangle.FromLTRB(70, 30, m_Chart.Width - 20, m_Chart.Height - 40); }
		}

		#endregion

		#region Event handling

		private void Chart_Paint(object sender, PaintEventArgs e)
		{
			if (m_DatasetToDisplay == null || m_DatasetToDisplay.SubDatasets.Count < 2)
				return;
			CDatasetHeader dsh = m_DatasetToDisplay.DatasetHeader;
			int nCount = m_DatasetToDisplay.SubDatasets.Count;
			float[][] arValues = new float[][] { new float[nCount], new float[nCount] };
			for (int i = 0; i < nCount; i++)
			{
				arValues[0][i] = ((CSubDatasetHST_RM2)m_DatasetToDisplay.SubDatasets[i]).RssE_Avg;
				arValues[1][i] = ((CSubDatasetHST_RM2)m_DatasetToDisplay.SubDatasets[i]).RssH_Avg;
			}
			// Without a probe range in the header, the Y axis spans the values.
			float rYMin = dsh.TempYMin, rYMax = dsh.TempYMax;
			if (rYMax <= rYMin)
			{
				rYMin = 0;
				rYMax = Math.Max(Math.Max(arValues[0].Max(), arValues[1].Max()) * 1.1F, 0.001F);
			}
			Rectangle r = PlotArea;
			Graphics g = e.Graphics;
			g.DrawRectangle(Pens.Gray, r);
			for (int nTick = 0; nTick <= 5; nTick++)
			{
				float rX = dsh.TempXMin + (dsh.TempXMax - dsh.TempXMin) * nTick / 5, rY = rYMin + (rYMax - rYMin) * nTick / 5;
				int nPx = r.Left + r.Width * nTick / 5, nPy = r.Bottom - r.Height * nTick / 5;
				g.DrawLine(Pens.LightGray, nPx, r.Top, nPx, r.Bottom);
				g.DrawLine(Pens.LightGray, r.Left, nPy, r.Right, nPy);
				g.DrawString((rX < 0 ? "-" : "") + CGeneralHelpers.GetDoubleSecondsAsString(Math.Abs(rX)), Font, Brushes.Black, nPx - 25, r.Bottom + 5);
				g.DrawString(rY.ToString("0.###", CSharedObjects.NumberFormatInfo), Font, Brushes.Black, 5, nPy - 7);
			}
			g.DrawString(CDictionary.GetDictionaryEntry("labelDSGraphHistory1").Replace("$01$", ((CDatasetHeaderHST_RM2)dsh).Interval.ToString()).Trim().Replace("\n", ", ")
				+ (dsh.TempZoomed ? ", " + CDictionary.GetDictionaryEntry("labelDSZoomed") : ""), Font, Brushes.Black, r.Left, 8);
			g.SetClip(r);
			Pen[] aPens = new Pen[] { Pens.Red, Pens.Blue };
			Brush[] aBrushes = new Brush[] { Brushes.Red, Brushes.Blue };
			for (int nSeries = 0; nSeries < 2; nSeries++)
			{
				PointF[] aPoints = new PointF[nCount];
				for (int i = 0; i < nCount; i++)
					aPoints[i] = new PointF(r.Left + (GetX(i) - dsh.TempXMin) * r.Width / (dsh.TempXMax - dsh.TempXMin),
						r.Bottom - (arValues[nSeries][i] - rYMin) * r.Height / (rYMax - rYMin));
				g.DrawLines(aPens[nSeries], aPoints);
				g.DrawString(nSeries == 0 ? "E" : "H", Font, aBrushes[nSeries], r.Right - 20, r.Top + 5 + 15 * nSeries);
			}
		}

		/// <summary>
		/// A drag of more than a few pixels zooms the X axis to the dragged span.
		/// </summary>
		private void Chart_MouseUp(object sender, MouseEventArgs e)
		{
			Rectangle r = PlotArea;
			if (m_DatasetToDisplay != null && m_nDragStartX >= 0 && Math.Abs(e.X - m_nDragStartX) > 5)
			{
				CDatasetHeader dsh = m_DatasetToDisplay.DatasetHeader;
				float rXMin = dsh.TempXMin, rXPerPixel = (dsh.TempXMax - dsh.TempXMin) / r.Width;
				dsh.TempZoomed = true;
				dsh.TempXMin = rXMin + (Math.Min(e.X, m_nDragStartX) - r.Left) * rXPerPixel;
				dsh.TempXMax = rXMin + (Math.Max(e.X, m_nDragStartX) - r.Left) * rXPerPixel;
			}
			m_nDragStartX = -1;
		}

		#endregion
	}
}
