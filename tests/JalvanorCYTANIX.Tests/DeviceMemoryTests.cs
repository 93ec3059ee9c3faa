/*
 * UI tests of the Device Memory task, run against a simulated meter. The constructor connects a
 * shared CCommunicationManager to CMeterRun's port and queues a device-info command, then waits
 * until the connected device counts as RM2. It then shows the task with its toolbar and waits
 * until the index header reports three datasets, so every test starts from that state. Pump runs
 * the message loop in 10 ms steps until a condition holds, which lets queued replies reach the
 * controls, and fails the test if the condition never holds. Dispose takes down timer, task, form,
 * connection and meter, then resets the shared product name and synchronization context.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using DevComponents.DotNetBar;
using Jalvanor.DeviceCommunication.NBM;
using Xunit;

namespace Jalvanor.CYTANIX.Tests
{
	/// <summary>
	/// The Device Memory task, the real container in a window, against the RM2 stand-in: the index read-out and
	/// Delete All. Replies are handled on the test thread; the wizard is answered as it opens.
	/// </summary>
	public class DeviceMemoryTests : IDisposable
	{
		private readonly CMeterRun m_Run = new CMeterRun();
		private readonly Form m_Form = new Form();
		private readonly TaskViewContainerDatalogger m_Task = new TaskViewContainerDatalogger();
		private readonly System.Windows.Forms.Timer m_WizardAnswer = new System.Windows.Forms.Timer { Interval = 200 };

		public DeviceMemoryTests()
		{
			MainForm.InitSharedObjects();
			// Turned off, presumably so a calibration warning cannot open while the device-info
			// reply is handled.
			CApplicationSettings.WarnCalibration = false;
			m_Run.Manager.Disconnect();
			SynchronizationContext.SetSynchronizationContext(new WindowsFormsSynchronizationContext());
			CSharedObjects.CommManager = new CCommunicationManager();
			CSharedObjects.CommManager.Connect(m_Run.Port, false);
			Pump(() => CSharedObjects.CommManager.IsConnected);
			CSharedObjects.CommManager.EnqueueCmd(0, new CGetDeviceInfoCmdRM2 { ResponseHandler = r => CDeviceCalWarningRM2.DeviceCalWarning((CDeviceInfoRespRM2)r) });
			Pump(() => CSharedObjects.ConnectedDeviceIsRM2);
			Bar bar = new Bar { Dock = DockStyle.Top };
			bar.Items.AddRange(m_Task.ToolBarGroups);
			m_Task.Dock = DockStyle.Fill;
			m_Form.Controls.AddRange(new Control[] { m_Task, bar });
			m_Form.Show();
			m_Task.BecomeActive();
			// The header label carries the dataset count as ": n" followed by a line break. Three
			// is the number the meter holds at the start.
			Pump(() => Header.Contains(": 3\n"));
		}

		public void Dispose()
		{
			m_WizardAnswer.Stop();
			m_Task.BecomeInactive();
			m_Form.Dispose();
			CSharedObjects.CommManager.Disconnect();
			m_Run.Dispose();
			CSharedObjects.ConnectedDeviceProductName = string.Empty;
			SynchronizationContext.SetSynchronizationContext(null);
		}

		private static void Pump(Func<bool> Done)
		{
			// Gives up after 2000 steps of 10 ms, about 20 seconds.
			for (int i = 0; i < 2000 && !Done(); i++)
			{
				Application.DoEvents();
				Thread.Sleep(10);
			}
			Assert.True(Done());
		}

		internal static IEnumerable<Control> All(Control Parent)
		{
			// Lists each child control followed by all its descendants, depth first. DatabaseTests
			// uses the same helper.
			return Parent.Controls.Cast<Control>().SelectMany(c => new[] { c }.Concat(All(c)));
		}

		private DataTable Index
		{
			get { return (DataTable)All(m_Task.DockWindowIndexContent).OfType<DataGridView>().Single().DataSource; }
		}

		private string Header
		{
			get { return All(m_Task.DockWindowIndexContent).OfType<Label>().First().Text; }
		}

		[Fact]
		public void IndexShowsTheDatasetsInDeviceMemory()
		{
			Assert.Equal(new[] { "1 4 History 00:04:00 2024-03-12 09:15", "2 7 History 00:07:00 2024-03-14 13:40", "3 12 History 00:06:00 2024-03-20 08:00" },
				Index.Rows.Cast<DataRow>().Select(r => string.Join(" ", r["Index"], r["Sub"], r["Mode"], r["Info"], ((DateTime)r["DateTime"]).ToString("yyyy-MM-dd HH:mm"))));
			Assert.Contains("S/N: A-0012\n", Header);
			Assert.All(Index.Rows.Cast<DataRow>(), r => Assert.False((bool)r["Selected"]));
		}

		/// <summary>Play is offered for a marked dataset with a voice comment (DL_INFO? says COMMENT), not for the first, which has none.</summary>
		[Fact]
		public void PlayIsOfferedForTheDatasetWithAVoiceComment()
		{
			DataGridView grid = All(m_Task.DockWindowIndexContent).OfType<DataGridView>().Single();
			Button play = All(m_Task.DockWindowIndexContent).OfType<Button>().Single(b => b.Text == CDictionary.GetDictionaryEntry("buttonIndexPlay"));
			Assert.False(play.Enabled);
			grid.CurrentCell = grid.Rows[1].Cells[1];
			Pump(() => play.Enabled);
		}

		/// <summary>Delete All: the wizard's delete button empties the stand-in and the index read again; Cancel or closing the wizard keeps all.</summary>
		[Theory]
		[InlineData("buttonWSDelAllDevMem", 0)]
		[InlineData("buttonWizardCancel", 3)]
		[InlineData(null, 3)]
		public void DeleteAllAsksTheWizardThenEmptiesTheMemory(string strButton, int nLeft)
		{
			// Every 200 ms, answers any open Wizard: clicks the named button, or closes the wizard
			// when no name is given. It is started before the toolbar click, because that click is
			// what opens the wizard.
			m_WizardAnswer.Tick += (s, e) =>
			{
				foreach (Wizard wizard in Application.OpenForms.OfType<Wizard>().ToArray())
					if (strButton == null)
						wizard.Close();
					else
						All(wizard).OfType<Button>().Single(b => b.Text == CDictionary.GetDictionaryEntry(strButton)).PerformClick();
			};
			m_WizardAnswer.Start();
			((Button)m_Form.Controls.Find("buttonItemDelAllDevMem", true).Single()).PerformClick();
			Pump(() => Header.Contains(": " + nLeft + "\n") && Index.Rows.Count == nLeft);
			int nInMeter = -1;
			// Asks the meter itself for its dataset count, so the check covers the device memory
			// and not only the index view.
			CSharedObjects.CommManager.EnqueueCmd(0, new CGetDLNumberCmd { ResponseHandler = r => nInMeter = ((CIntegerResp)r).nParam01 });
			Pump(() => nInMeter >= 0);
			Assert.Equal(nLeft, nInMeter);
		}
	}
}
