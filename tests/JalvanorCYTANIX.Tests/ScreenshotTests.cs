/*
 * For each device type, connects a new CCommunicationManager to a meter run and opens the wizard
 * on the bitmap download step. A WinForms timer then watches the wizard's picture box until a BMP
 * of the device's display size appears, and closes the wizard. Afterwards the test checks that the
 * command queue is unlocked and that another command still gets its reply. Pump drives the message
 * loop for every wait.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using Jalvanor.DeviceCommunication.NBM;
using Xunit;

namespace Jalvanor.CYTANIX.Tests
{
	/// <summary>
	/// The screenshot wizard step in the wizard against the NBM stand-ins; replies are handled on the test thread.
	/// </summary>
	public class ScreenshotTests
	{
		/// <summary>
		/// At most 2000 rounds of 10 ms, about 20 s, and the final assertion turns a timeout into a
		/// failure.
		/// </summary>
		private static void Pump(Func<bool> Done)
		{
			for (int i = 0; i < 2000 && !Done(); i++)
			{
				Application.DoEvents();
				Thread.Sleep(10);
			}
			Assert.True(Done());
		}

		private static IEnumerable<Control> All(Control Parent)
		{
			return Parent.Controls.Cast<Control>().SelectMany(c => new[] { c }.Concat(All(c)));
		}

		/// <summary>The first Get shows the display; closing the window waits for remote on, then frees the queue.</summary>
		[Theory]
		[InlineData("NBM-520", 128, 64)]
		[InlineData("NBM-550", 320, 256)]
		public void WizardShowsTheDisplayAndLeavesTheMeterInRemote(string strDevice, int nWidth, int nHeight)
		{
			using (CMeterRun run = new CMeterRun(strDevice))
			using (System.Windows.Forms.Timer timer = new System.Windows.Forms.Timer { Interval = 200 })
			{
				MainForm.InitSharedObjects();
				// The run's own manager is disconnected before cm connects to the same port, and
				// cm is made the shared manager the wizard uses.
				run.Manager.Disconnect();
				SynchronizationContext.SetSynchronizationContext(new WindowsFormsSynchronizationContext());
				CCommunicationManager cm = CSharedObjects.CommManager = new CCommunicationManager();
				cm.Connect(run.Port, false);
				Pump(() => cm.IsConnected);
				CSharedObjects.ConnectedDeviceProductName = strDevice;
				Size shown = Size.Empty;
				bool fStayedOpen = false;
				DateTime dtEnd = DateTime.Now.AddSeconds(20);
				timer.Tick += (s, e) =>
				{
					foreach (Wizard wizard in Application.OpenForms.OfType<Wizard>().ToArray())
					{
						Image image = All(wizard).OfType<PictureBox>().Single().Image;
						// shown.IsEmpty makes the wizard close only once. After dtEnd an image of
						// any size is taken, so the size assertion reports what was shown instead
						// of waiting.
						if (shown.IsEmpty && image != null && image.RawFormat.Guid == System.Drawing.Imaging.ImageFormat.Bmp.Guid
							&& (image.Size == new Size(nWidth, nHeight) || DateTime.Now > dtEnd))
						{
							shown = image.Size;
							wizard.Close();
							// Read right after Close: the wizard is expected to stay visible while
							// it waits for remote mode.
							fStayedOpen = wizard.Visible;
						}
					}
					// Five seconds past dtEnd the connection is dropped.
					if (DateTime.Now > dtEnd.AddSeconds(5))
						cm.Disconnect();
				};
				timer.Start();
				Wizard.ShowWizard("", new WSBmpDownloadGetBmp());
				// These read values the timer set while ShowWizard ran.
				Assert.Equal(new Size(nWidth, nHeight), shown);
				Assert.True(fStayedOpen);
				Assert.False(cm.IsCmdQueueLocked);
				int nAvgTime = -1;
				// A further command must still get its reply after the wizard closed; 30 is the
				// averaging time the meter is expected to report.
				cm.EnqueueCmd(0, new CGetAveragingTimeCmd { ResponseHandler = r => nAvgTime = ((CIntegerResp)r).nParam01 });
				Pump(() => nAvgTime >= 0);
				Assert.Equal(30, nAvgTime);
				cm.Disconnect();
				// Shared state is put back so later tests do not see this device or context.
				CSharedObjects.ConnectedDeviceProductName = string.Empty;
				SynchronizationContext.SetSynchronizationContext(null);
			}
		}
	}
}
