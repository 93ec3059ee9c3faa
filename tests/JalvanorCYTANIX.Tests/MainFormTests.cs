using System.Threading;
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
                run.Manager.Disconnect();
                CSharedObjects.CommManager = run.Manager;
                CApplicationSettings.WarnCalibration = false;
                ManualResetEventSlim finished = new ManualResetEventSlim();
                MainFormInitialCmdsFinishedDelegate onFinished = e => finished.Set();
                CSharedObjects.MainFormInitialCmdsFinished += onFinished;
                using (new MainForm(new string[0]))
                {
                    Assert.True(run.Connect(run.Port, false));
                    Assert.True(finished.Wait(20000));
                }
                CSharedObjects.MainFormInitialCmdsFinished -= onFinished;
                Assert.Equal("A-0012", CSharedObjects.ConnectedDeviceSerialNumber);
                Assert.Equal("B-0345", CSharedObjects.ConnectedProbeSerialNumber);
                Assert.True(CSharedObjects.ConnectedDeviceIsRM2);
                Assert.Equal(run.Port, CApplicationSettings.LastSuccessfulCOMPort);
                Assert.False(CSharedObjects.CommSequenceStarted);
            }
        }
    }
}
