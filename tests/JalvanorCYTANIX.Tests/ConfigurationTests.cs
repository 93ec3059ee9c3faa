/*
 * Tests for the Configuration task's setups view through its RM2, NBM-520 and NBM-550 controls.
 * Device tests start a CMeterRun, then move the connection to a manager built on the test thread
 * under a WinForms synchronization context. Pump runs the message loop until replies are handled.
 * A 100 ms WinForms timer closes every message box as it opens and records its text, and Send
 * waits on those texts. File tests open, save and load .nbc setup files in a per-instance temp
 * directory. Each control's Save prefixes the file name with its device prefix, for example
 * "550_".
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using Jalvanor.Constants.NBM;
using Jalvanor.DeviceCommunication.NBM;
using Jalvanor.Setup.NBM;
using Xunit;

namespace Jalvanor.CYTANIX.Tests
{
	/// <summary>
	/// The Configuration task's setups view: read, send, save and open of RM2, NBM-520 and NBM-550 setups.
	/// Replies are handled on the test thread, and its message boxes are closed as they open.
	/// </summary>
	public class ConfigurationTests : IDisposable
	{
		/// <summary>The view with its setup controls in reach.</summary>
		private class CSetupsView : TaskViewSetups
		{
			/// <summary>
			/// Exposes the base view's setup controls so tests can drive and inspect them.
			/// </summary>
			public SetupsRM2Control RM2 { get { return m_RM2Control; } }
			public Setups520Control N520 { get { return m_520Control; } }
			public Setups550Control N550 { get { return m_550Control; } }
		}

		private readonly Form m_Form = new Form();
		private readonly CSetupsView m_View = new CSetupsView();
		private readonly System.Windows.Forms.Timer m_BoxCloser = new System.Windows.Forms.Timer { Interval = 100 };
		private readonly string m_strDir = Path.Combine(Path.GetTempPath(), "CYTANIX-cfg-" + Guid.NewGuid().ToString("N"));
		private int m_nBoxes;
		private readonly List<string> m_lstBoxTexts = new List<string>();

		public ConfigurationTests()
		{
			MainForm.InitSharedObjects();
			Directory.CreateDirectory(m_strDir);
			// Read and send are always enabled, so the view never gates them on its own state.
			m_View.IsReadFromDeviceControlEnabled = m_View.IsSendToDeviceControlEnabled = () => true;
			m_Form.Controls.Add(m_View);
			m_Form.Show();
			m_BoxCloser.Tick += (s, e) =>
			{
				// Boxes are found by type name and only on this thread, and their text is read
				// from a non-public field by reflection. A WinForms timer ticks only while
				// messages are pumped, including inside a modal box's own loop.
				foreach (Form f in Application.OpenForms.Cast<Form>().Where(f => f.GetType().Name == "MessageBoxForm" && !f.InvokeRequired).ToArray())
				{
					m_nBoxes++;
					m_lstBoxTexts.Add((string)f.GetType().GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(f));
					f.Close();
				}
			};
			m_BoxCloser.Start();
		}

		public void Dispose()
		{
			m_BoxCloser.Stop();
			m_Form.Dispose();
			// The shared manager and product name are global, so they are reset for the next test.
			CSharedObjects.CommManager.Disconnect();
			CSharedObjects.ConnectedDeviceProductName = string.Empty;
			SynchronizationContext.SetSynchronizationContext(null);
			Directory.Delete(m_strDir, true);
		}

		private static void Pump(Func<bool> Done)
		{
			// Runs at most 2000 × 10 ms, about 20 s. DoEvents lets posted replies and timer ticks
			// run, and the final assert fails the test if the condition never became true.
			for (int i = 0; i < 2000 && !Done(); i++)
			{
				Application.DoEvents();
				Thread.Sleep(10);
			}
			Assert.True(Done());
		}

		private static string Beside(string strFile)
		{
			return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, strFile);
		}

		/// <summary>Connects a manager on this thread to the stand-in and takes its device info, as the main window does.</summary>
		private static void Connect(CMeterRun Run, string strProductName)
		{
			// The run's own manager is disconnected first so the port is free for the shared
			// manager that the view uses.
			Run.Manager.Disconnect();
			// The context is installed before the manager is created, so its events and responses
			// are handled through Pump on this thread.
			SynchronizationContext.SetSynchronizationContext(new WindowsFormsSynchronizationContext());
			CSharedObjects.CommManager = new CCommunicationManager();
			bool fConnected = false;
			CSharedObjects.CommManager.Connected += (s, e) => fConnected = true;
			CSharedObjects.CommManager.Connect(Run.Port, false);
			Pump(() => fConnected);
			// The device info reply goes to DeviceCalWarning, and the wait ends once
			// ConnectedDeviceProductName equals the expected name.
			CSharedObjects.CommManager.EnqueueCmd(0, new CGetDeviceInfoCmdRM2 { ResponseHandler = r => CDeviceCalWarningRM2.DeviceCalWarning((CDeviceInfoRespRM2)r) });
			Pump(() => CSharedObjects.ConnectedDeviceProductName == strProductName);
		}

		/// <summary>Reads the setup through the view, then saves it through the control and loads the file.</summary>
		private CSetup ReadSaveAndLoad(Func<TaskViewSetups.teSetupsDisplayState> State, Action<string> Save, string strPrefix)
		{
			m_View.ReadFromDevice();
			Pump(() => State() == TaskViewSetups.teSetupsDisplayState.READ_OUT_SETUP);
			// Saved as "read.nbc" but loaded with the device prefix, because Save adds it to the
			// file name.
			Save(Path.Combine(m_strDir, "read.nbc"));
			Version fw;
			string strDevice;
			return CSetupSet.LoadSetups(Path.Combine(m_strDir, strPrefix + "read.nbc"), out fw, out strDevice)[0];
		}

		/// <summary>Sends the shown setup; the chain ends with the "sent" message box, or the box that starts with strLastBox.</summary>
		private void Send(string strLastBox = null)
		{
			// Clears old texts first, so only boxes from this send can end the wait. The default
			// wait text is the dictionary's "SetupsSentText".
			m_lstBoxTexts.Clear();
			m_View.SendToDevice();
			Pump(() => m_lstBoxTexts.Any(t => t.StartsWith(strLastBox ?? CDictionary.GetDictionaryEntry("SetupsSentText"))));
		}

		[Fact]
		public void Rm2SetupIsReadSentAndReadBack()
		{
			using (CMeterRun run = new CMeterRun("RM2"))
			{
				Connect(run, "RADMAN2");
				CSetupRM2 setup = (CSetupRM2)ReadSaveAndLoad(() => m_View.RM2.SetupsDisplayState, m_View.RM2.Save, "RM2_");
				Assert.Equal(new[] { 10, 40, 3, 30, 0 }, new[] { setup.AlarmThrL, setup.AlarmThrH, setup.AlarmMode, setup.LogRate, setup.SensorIntegrationTime });

				// The changed values are opened into the control, sent, and read back from the
				// device to check that they were written.
				setup.AlarmMode = 1;
				setup.LogRate = 360;
				m_View.RM2.Open(new[] { setup }, CSharedObjects.ConnectedDeviceFWVersion);
				Send();
				setup = (CSetupRM2)ReadSaveAndLoad(() => m_View.RM2.SetupsDisplayState, m_View.RM2.Save, "RM2_");
				Assert.Equal(new[] { 10, 40, 1, 360, 0 }, new[] { setup.AlarmThrL, setup.AlarmThrH, setup.AlarmMode, setup.LogRate, setup.SensorIntegrationTime });

				// An alarm mode the program did not recognise (-1) is not written: the device keeps its own, the rest is sent.
				setup.AlarmMode = -1;
				setup.LogRate = 60;
				m_View.RM2.Open(new[] { setup }, CSharedObjects.ConnectedDeviceFWVersion);
				Send();
				setup = (CSetupRM2)ReadSaveAndLoad(() => m_View.RM2.SetupsDisplayState, m_View.RM2.Save, "RM2_");
				Assert.Equal(new[] { 1, 60 }, new[] { setup.AlarmMode, setup.LogRate });

				// A write the device rejects (an integration time with no keyword goes out empty) is reported, not the "sent" box.
				setup.SensorIntegrationTime = 2;
				m_View.RM2.Open(new[] { setup }, CSharedObjects.ConnectedDeviceFWVersion);
				Send("Setups not overwritten: device error 400");
				Assert.DoesNotContain(CDictionary.GetDictionaryEntry("SetupsSentText"), m_lstBoxTexts);
			}
		}

		[Fact]
		public void Nbm520SetupIsReadSentAndReadBack()
		{
			using (CMeterRun run = new CMeterRun("NBM-520"))
			{
				Connect(run, "NBM-520");
				CSetup520 setup = (CSetup520)ReadSaveAndLoad(() => m_View.N520.SetupsDisplayState, m_View.N520.Save, "520_");
				Assert.Equal(30, setup.AveragingTime);
				Assert.Equal(teNBM.V_m, setup.Unit);
				Assert.Equal(-1, setup.AutoZeroInterval);

				setup.AveragingTime = 360;
				setup.Unit = teNBM.A_m;
				m_View.N520.Open(new[] { setup }, CSharedObjects.ConnectedDeviceFWVersion);
				Send();
				setup = (CSetup520)ReadSaveAndLoad(() => m_View.N520.SetupsDisplayState, m_View.N520.Save, "520_");
				Assert.Equal(360, setup.AveragingTime);
				Assert.Equal(teNBM.A_m, setup.Unit);
			}
		}

		[Fact]
		public void SetupOfAnotherDeviceTypeIsNotSent()
		{
			Assert.True(m_View.ProcessStartArg(Beside("RM2_FactorySetup.nbc")));
			CSharedObjects.ConnectedDeviceProductName = "NBM-520";
			// No Pump is needed: the refusal box is modal, and the timer closes it from within the
			// box's own loop before SendToDevice returns.
			m_View.SendToDevice();
			Assert.Equal(1, m_nBoxes);
		}

		[Theory]
		[InlineData("520_FactorySetup.nbc", true)]
		[InlineData("missing.nbc", false)]
		public void StartArgumentOpensTheSetupFileInItsControl(string strFile, bool fOpened)
		{
			Assert.True(m_View.ProcessStartArg(Beside("RM2_FactorySetup.nbc")));
			// A valid 520 file replaces the shown RM2 setup and switches the visible control. A
			// missing file returns false and leaves RM2 visible.
			Assert.Equal(fOpened, m_View.ProcessStartArg(Beside(strFile)));
			Assert.Equal(fOpened, m_View.N520.Visible);
			Assert.Equal(!fOpened, m_View.RM2.Visible);
		}

		[Fact]
		public void Nbm550SetupFileIsShownAndSavedAgain()
		{
			CSetup550 setup = new CSetup550 { SetupAssignment = teNBM.csSetupFree };
			setup.SetValue("AVG_TIME", "360");
			CSetupSet.SaveSetups(Path.Combine(m_strDir, "550_a.nbc"), new[] { setup }, false, new Version(3, 1, 2));
			Assert.True(m_View.ProcessStartArg(Path.Combine(m_strDir, "550_a.nbc")));
			Assert.True(m_View.N550.Visible);

			m_View.N550.Save(Path.Combine(m_strDir, "b.nbc"));
			// Unlike the archive, Save does not create a missing directory and throws instead.
			Assert.Throws<DirectoryNotFoundException>(() => m_View.N550.Save(Path.Combine(m_strDir, "missing", "c.nbc")));
			Version fw;
			string strDevice, strCmd, strValue;
			((CSetup550)CSetupSet.LoadSetups(Path.Combine(m_strDir, "550_b.nbc"), out fw, out strDevice)[0]).GetValue(0, out strCmd, out strValue);
			// The device name comes back as "NBM-550" from the file, along with the firmware
			// version given on save and the one setup entry.
			Assert.Equal(new[] { "NBM-550", "3.1.2.0", "AVG_TIME", "360" }, new[] { strDevice, fw.ToString(), strCmd, strValue });
		}

		[Fact]
		public void SetupWithoutFirmwareVersionIsSavedAsVersion0_1()
		{
			// Saving with a null firmware version writes a file that loads back as version
			// 0.1.0.0.
			CSetupSet.SaveSetups(Path.Combine(m_strDir, "520_a.nbc"), new[] { new CSetup520 { SetupAssignment = teNBM.csSetupFree } }, false, null);
			Version fw;
			string strDevice;
			Assert.NotNull(CSetupSet.LoadSetups(Path.Combine(m_strDir, "520_a.nbc"), out fw, out strDevice));
			Assert.Equal(new Version(0, 1, 0, 0), fw);
		}
	}
}
