/*
 * Runs the real CCommunicationManager against a meter process, with one CMeterRun per test
 * disposed at the end. Commands go through run.Send or EnqueueCmd, and responses are cast to the
 * type each command yields. The tests cover reading a stored dataset, set/get round trips,
 * deleting memory and command queue locking by group. They also cover a read timeout after the
 * meter process is killed, a disconnect when the meter leaves remote mode followed by
 * reconnecting, and a connect to a port that does not exist.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Threading;
using Jalvanor.Datasets.NBM;
using Jalvanor.DeviceCommunication;
using Jalvanor.DeviceCommunication.NBM;
using Xunit;

namespace Jalvanor.CYTANIX.Tests
{
    /// <summary>
    /// The real CCommunicationManager against the RM2 stand-in (stubs/Meter) on a socat pty pair.
    /// The test run needs LD_PRELOAD=stubs/Meter/bin/libptyshim.so (built by stubs/Meter/start-meter.sh build).
    /// </summary>
    public class MeterCommunicationTests
    {
        [Fact]
        public void DatasetIsReadFromTheMeter()
        {
            using (CMeterRun run = new CMeterRun())
            {
                // The same Index is used for info and data, so both describe one stored dataset.
                CDLInfoResp info = (CDLInfoResp)run.Send(new CGetDLInfoCmdRM2 { Index = 2 });
                Assert.True(info.SuccessfullyParsed);
                Assert.Equal(7, info.NoOfSubDatasets);
                Assert.Equal(new DateTime(2024, 3, 14, 13, 40, 10), info.StoringDateTime);

                CDLDatasetRespRM2 data = (CDLDatasetRespRM2)run.Send(new CGetDLDataCmdRM2 { Index = 2 });
                Assert.True(data.SuccessfullyParsed);
                Assert.Equal(7, data.Dataset.CountSubDataset);
                // Index 2 is the third of the seven sub-datasets.
                CSubDatasetHST_RM2 third = (CSubDatasetHST_RM2)data.Dataset.SubDatasets[2];
                // 1500 * 5 / 512 = 14.6484…, compared to three decimals.
                Assert.Equal(1500 * 5f / 512, third.RssE_Avg, 3);
                Assert.Equal(new DateTime(2024, 3, 14, 13, 42, 10), third.TimeStamp);
            }
        }

        [Fact]
        public void SetCommandChangesWhatGetReturnsAndDeleteAllEmptiesMemory()
        {
            using (CMeterRun run = new CMeterRun())
            {
                // Reading before and after the set shows the set changed the meter's state; error
                // code 0 is what the test takes as accepted.
                Assert.Equal(10, ((CIntegerResp)run.Send(new CGetAlarmThrLCmd())).nParam01);
                Assert.Equal(0, ((CErrorCodeResp)run.Send(new CSetAlarmThrLCmd { AlarmThrL = 25 })).ErrorCode);
                Assert.Equal(25, ((CIntegerResp)run.Send(new CGetAlarmThrLCmd())).nParam01);

                // Three datasets before the delete, none after.
                Assert.Equal(3, ((CIntegerResp)run.Send(new CGetDLNumberCmd())).nParam01);
                Assert.Equal(0, ((CErrorCodeResp)run.Send(new CDL_DEL_ALLCmdRM2())).ErrorCode);
                Assert.Equal(0, ((CIntegerResp)run.Send(new CGetDLNumberCmd())).nParam01);
            }
        }

        [Fact]
        public void LockedQueueAcceptsOnlyItsGroup()
        {
            using (CMeterRun run = new CMeterRun())
            {
                // While locked with one group, a second lock is refused, group 0 cannot enqueue
                // and only the owning group can.
                Assert.True(run.Manager.LockCmdQueue(49128));
                Assert.False(run.Manager.LockCmdQueue(84631));
                Assert.False(run.Manager.EnqueueCmd(0, new CGetDLNumberCmd()));
                Assert.True(run.Manager.EnqueueCmd(49128, new CGetDLNumberCmd()));
                run.Manager.UnlockCmdQueue(49128);
                Assert.False(run.Manager.IsCmdQueueLocked);
                Assert.True(run.Manager.EnqueueCmd(0, new CGetDLNumberCmd()));
                // Once disconnected, enqueueing fails even with the queue unlocked.
                run.Manager.Disconnect();
                Assert.False(run.Manager.EnqueueCmd(0, new CGetDLNumberCmd()));
            }
        }

        [Fact]
        public void StoppedMeterGivesReadTimeoutAndDisconnect()
        {
            using (CMeterRun run = new CMeterRun())
            {
                bool fTimeout = false;
                run.Manager.ReadTimeout += (s, e) => fTimeout = true;
                // The process has fully exited before the command is sent; enqueueing still
                // succeeds because the manager is connected at that moment.
                run.Meter.Kill();
                run.Meter.WaitForExit();
                // A 500 ms read timeout keeps the wait for the timeout and the disconnect that
                // follows short.
                Assert.True(run.Manager.EnqueueCmd(0, new CGetDLNumberCmd { ReadTimeout = 500 }));
                Assert.True(run.Disconnected.WaitOne(10000));
                Assert.True(fTimeout);
                Assert.False(run.Manager.IsConnected);
            }
        }

        [Fact]
        public void MeterLeavingRemoteModeDisconnects()
        {
            using (CMeterRun run = new CMeterRun())
            {
                bool fHandled = false, fLeftRemote = false;
                run.Manager.Disconnected += (s, e) => fLeftRemote = e.DeviceLeftRemote;
                // Written to the meter process's standard input; the sleep gives it time to act
                // before the next command.
                run.Meter.StandardInput.WriteLine("local");
                run.Meter.StandardInput.Flush();
                Thread.Sleep(300);
                Assert.True(run.Manager.EnqueueCmd(0, new CGetDLNumberCmd { ResponseHandler = r => fHandled = true }));
                Assert.True(run.Disconnected.WaitOne(10000));
                // Polled for up to 2 s because this flag is set by a separate handler from the one
                // that signals run.Disconnected.
                Assert.True(SpinWait.SpinUntil(() => fLeftRemote, 2000));
                // The command that ran into the disconnect never reaches its response handler.
                Assert.False(fHandled);
                // Auto Scan starts at the last successful port and puts the meter back into remote mode.
                Assert.True(run.Connect(run.Port, true));
                // Still three datasets after reconnecting.
                Assert.Equal(3, ((CIntegerResp)run.Send(new CGetDLNumberCmd())).nParam01);
            }
        }

        [Fact]
        public void ConnectToMissingPortRaisesPortErrorAndDisconnected()
        {
            // Clears any SynchronizationContext left by another test before the manager is
            // created.
            SynchronizationContext.SetSynchronizationContext(null);
            CCommunicationManager manager = new CCommunicationManager();
            ManualResetEventSlim disconnected = new ManualResetEventSlim();
            bool fPortError = false;
            manager.PortError += (s, e) => fPortError = true;
            manager.Disconnected += (s, e) => disconnected.Set();
            // The port does not exist, so the test expects PortError followed by Disconnected,
            // with the manager neither connected nor connecting.
            manager.Connect("/dev/ttyUSB-none", false);
            Assert.True(disconnected.Wait(10000));
            Assert.True(fPortError);
            Assert.False(manager.IsConnected || manager.IsConnecting);
        }
    }
}
