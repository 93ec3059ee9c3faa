using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using Jalvanor.DatasetArchive.NBM;
using Xunit;

namespace Jalvanor.CYTANIX.Tests
{
	/// <summary>
	/// The Database task, the real container and its index in a window, over an archive of three RM2 histories.
	/// </summary>
	public class DatabaseTests : IDisposable
	{
		private readonly string m_strFile = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
		private readonly CDatasetArchive m_Archive = CSharedObjects.DatasetArchive;
		private readonly Form m_Form = new Form { Size = new System.Drawing.Size(1200, 800) };
		private readonly TaskViewContainerDatabase m_Task;
		private readonly DataGridView m_Index;
		private readonly DataGridView m_Values;
		private int m_nMarks;

		public DatabaseTests()
		{
			MainForm.InitSharedObjects();
			CSharedObjects.DatasetArchive = new CDatasetArchive();
			CSharedObjects.DatasetArchive.Open(m_strFile);
			foreach (int n in new[] { 4, 7, 12 })
				CSharedObjects.DatasetArchive.StoreDataset(ArchiveExportTests.Rm2History("A-" + n, n));
			m_Task = new TaskViewContainerDatabase { Dock = DockStyle.Fill };
			m_Task.DockWindowIndexContent.Dock = DockStyle.Left;
			m_Form.Controls.AddRange(new Control[] { m_Task, m_Task.DockWindowIndexContent });
			m_Form.Show();
			m_Task.BecomeActive();
			Pump();
			m_Index = DeviceMemoryTests.All(m_Task.DockWindowIndexContent).OfType<DataGridView>().Single();
			m_Values = DeviceMemoryTests.All(m_Task).OfType<DataGridView>().First(g => g.Name == "dataGridView1");
			((IndexDatabase)m_Task.DockWindowIndexContent).MarkedDatasetChanged += (s, e) => m_nMarks++;
		}

		public void Dispose()
		{
			m_Form.Dispose();
			CSharedObjects.DatasetArchive = m_Archive;
			File.Delete(m_strFile);
		}

		private static void Pump()
		{
			for (int i = 0; i < 30; i++)
			{
				Application.DoEvents();
				Thread.Sleep(10);
			}
		}

		/// <summary>A mouse click on the row's Index cell, as the user clicks it.</summary>
		private void Click(int Row)
		{
			System.Drawing.Rectangle rect = m_Index.GetCellDisplayRectangle(1, Row, false);
			object[] aArgs = { new MouseEventArgs(MouseButtons.Left, 1, rect.X + 5, rect.Y + 5, 0) };
			m_nMarks = 0;
			typeof(Control).GetMethod("OnMouseDown", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(m_Index, aArgs);
			typeof(Control).GetMethod("OnMouseUp", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(m_Index, aArgs);
			Pump();
		}

		/// <summary>Whether the Values table draws itself: a table that says it is visible but whose window is not shown does not.</summary>
		private bool ValuesPainted()
		{
			bool fPainted = false;
			PaintEventHandler handler = (s, e) => fPainted = true;
			m_Values.Paint += handler;
			m_Values.Invalidate();
			Pump();
			m_Values.Paint -= handler;
			return fPainted;
		}

		/// <summary>Each click on another row hands its mark on once and the Values table shows all that dataset's records in full;
		/// a delete refills the index and clears the view, and the next clicks show the datasets again, the one with as many
		/// records as the table had before it was cleared too.</summary>
		[Fact]
		public void MarkingARowShowsItsDatasetOnceAndADeleteClearsTheView()
		{
			foreach (int[] aRowRecords in new[] { new[] { 1, 7 }, new[] { 2, 12 }, new[] { 0, 4 } })
			{
				Click(aRowRecords[0]);
				Assert.Equal(1, m_nMarks);
				Assert.True(m_Values.Visible);
				Assert.Equal(aRowRecords[1], m_Values.Rows.Count);
				Assert.Equal(aRowRecords[1], m_Values.DisplayedRowCount(false));
				Assert.True(ValuesPainted());
			}
			CSharedObjects.DatasetArchive.DeleteDatasets(new[] { CSharedObjects.DatasetArchive.Datasets[1] });
			CSharedObjects.DatasetArchive.OnDatasetArchiveModified();
			Pump();
			Assert.Equal(2, m_Index.Rows.Count);
			Assert.False(m_Values.Visible);
			foreach (int[] aRowRecords in new[] { new[] { 0, 4 }, new[] { 1, 12 } })
			{
				Click(aRowRecords[0]);
				Assert.Equal(aRowRecords[1], m_Values.Rows.Count);
				Assert.True(m_Values.Visible);
				Assert.True(ValuesPainted());
			}
		}
	}
}
