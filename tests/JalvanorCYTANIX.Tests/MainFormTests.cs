/*
 * Tests MainForm against shared static state in CSharedObjects and CApplicationSettings, so each
 * test sets that state before building the form. The first connects through the meter in CMeterRun
 * and waits for the form's initial command sequence to end. It then checks what that sequence
 * wrote into shared state. The second starts the form with a file argument and pumps the message
 * loop until the configuration view has opened.
 */
using System;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using Xunit;

namespace Jalvanor.CYTANIX.Tests
{
    public class MainFormTests
    {
        [Fact]
        public void ConnectSequenceReadsDeviceAndProbeInfoThenTellsTheTasks()
        {
            using (CMeterRun run = new CMeterRun())
            {
                // The run's manager starts out disconnected and is made the shared one, so the
                // connect below goes through the same manager the form uses.
                run.Manager.Disconnect();
                CSharedObjects.CommManager = run.Manager;
                CApplicationSettings.WarnCalibration = false;
                ManualResetEventSlim finished = new ManualResetEventSlim();
                // Subscribed before the form is built so the signal cannot come before anyone
                // listens; it is removed afterwards because the event lives on a static type and
                // would outlive this test.
                MainFormInitialCmdsFinishedDelegate onFinished = e => finished.Set();
                CSharedObjects.MainFormInitialCmdsFinished += onFinished;
                using (new MainForm(new string[0]))
                {
                    Assert.True(run.Connect(run.Port, false));
                    // Waits up to 20 s; on timeout Wait returns false and the assertion fails
                    // instead of hanging the run.
                    Assert.True(finished.Wait(20000));
                }
                CSharedObjects.MainFormInitialCmdsFinished -= onFinished;
                // Checked after the form is disposed, so these values must stay in shared state
                // beyond the form's lifetime.
                Assert.Equal("A-0012", CSharedObjects.ConnectedDeviceSerialNumber);
                Assert.Equal("B-0345", CSharedObjects.ConnectedProbeSerialNumber);
                Assert.True(CSharedObjects.ConnectedDeviceIsRM2);
                Assert.Equal(run.Port, CApplicationSettings.LastSuccessfulCOMPort);
                Assert.False(CSharedObjects.CommSequenceStarted);
            }
        }

        [Fact]
        public void NbcStartArgumentOpensThatFileInConfiguration()
        {
            string strFile = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "RM2_FactorySetup.nbc");
            using (MainForm form = new MainForm(new[] { strFile }))
            {
                form.Show();
                // Pumps messages for at most 100 rounds of 20 ms, about 2 s, then asserts whatever
                // state has been reached.
                for (int i = 0; i < 100 && !All(form).OfType<SetupsRM2Control>().Any(c => c.Visible); i++)
                {
                    Application.DoEvents();
                    Thread.Sleep(20);
                }
                Assert.True(All(form).OfType<TaskViewContainerConfig>().Single().Visible);
                Assert.True(All(form).OfType<SetupsRM2Control>().Single().Visible);
                // Opening a file at start must not begin a connection.
                Assert.False(CSharedObjects.CommManager.IsConnecting || CSharedObjects.CommManager.IsConnected);
            }
        }

        /// <summary>
        /// Depth-first: each child comes before its own descendants, and Parent itself is not in
        /// the result.
        /// </summary>
        private static System.Collections.Generic.IEnumerable<Control> All(Control Parent)
        {
            return Parent.Controls.Cast<Control>().SelectMany(c => new[] { c }.Concat(All(c)));
        }
    }
}
