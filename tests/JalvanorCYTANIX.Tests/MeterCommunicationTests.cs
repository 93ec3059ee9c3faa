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
        /// <summary>A started stand-in and a manager connected to it; handlers run on the manager's worker.</summary>
        private sealed class CMeterRun : IDisposable
        {
            public readonly string Port;
            public readonly Process Socat, Meter;
            public readonly CCommunicationManager Manager;
            public readonly ManualResetEvent Disconnected = new ManualResetEvent(false);

            public CMeterRun()
            {
                Assert.True((Environment.GetEnvironmentVariable("LD_PRELOAD") ?? "").Contains("libptyshim"), "run the tests with LD_PRELOAD=stubs/Meter/bin/libptyshim.so");
                string strDir = AppDomain.CurrentDomain.BaseDirectory;
                while (!Directory.Exists(Path.Combine(strDir, "stubs", "Meter")))
                    strDir = Path.GetDirectoryName(strDir.TrimEnd('/'));
                strDir = Path.Combine(strDir, "stubs", "Meter");
                Start("sh", "\"" + strDir + "/start-meter.sh\" build").WaitForExit();
                int n = 40;
                while (File.Exists("/dev/ttyUSB" + n))
                    n++;
                Port = "/dev/ttyUSB" + n;
                string strFar = "/tmp/cytanix-meter" + n;
                File.Delete(Port);
                Socat = Start("socat", "pty,raw,echo=0,link=" + Port + " pty,raw,echo=0,link=" + strFar);
                for (int i = 0; i < 50 && !(File.Exists(Port) && File.Exists(strFar)); i++)
                    Thread.Sleep(100);
                ManualResetEventSlim ready = new ManualResetEventSlim();
                Meter = new Process { StartInfo = new ProcessStartInfo("mono", "\"" + strDir + "/bin/Meter.exe\" RM2 " + strFar + " \"" + strDir + "/rm2-memory.txt\"")
                    { UseShellExecute = false, RedirectStandardInput = true, RedirectStandardOutput = true } };
                Meter.OutputDataReceived += (s, e) => { if (e.Data != null && e.Data.Contains("ready")) ready.Set(); };
                Meter.Start();
                Meter.BeginOutputReadLine();
                SynchronizationContext.SetSynchronizationContext(null);
                Manager = new CCommunicationManager();
                Manager.Disconnected += (s, e) => Disconnected.Set();
                if (!ready.Wait(20000) || !Connect(Port, false))
                {
                    Dispose();
                    Assert.Fail("the stand-in did not start or answer on " + Port);
                }
            }

            private static Process Start(string strFile, string strArgs)
            {
                return Process.Start(new ProcessStartInfo(strFile, strArgs) { UseShellExecute = false });
            }

            public bool Connect(string strPort, bool fAutoScan)
            {
                ManualResetEvent connected = new ManualResetEvent(false);
                Manager.Connected += (s, e) => connected.Set();
                Disconnected.Reset();
                Manager.Connect(strPort, fAutoScan);
                return WaitHandle.WaitAny(new WaitHandle[] { connected, Disconnected }, 20000) == 0;
            }

            public CResponse Send(CCommand cmd)
            {
                CResponse resp = null;
                ManualResetEventSlim done = new ManualResetEventSlim();
                cmd.ResponseHandler = r => { resp = r; done.Set(); };
                Assert.True(Manager.EnqueueCmd(0, cmd));
                Assert.True(done.Wait(25000), "no reply to " + cmd.TxString);
                return resp;
            }

            public void Dispose()
            {
                Manager.Disconnect();
                if (!Meter.HasExited)
                    Meter.Kill();
                Start("kill", Socat.Id.ToString()).WaitForExit();
            }
        }

        [Fact]
        public void DatasetIsReadFromTheMeter()
        {
            using (CMeterRun run = new CMeterRun())
            {
                CDLInfoResp info = (CDLInfoResp)run.Send(new CGetDLInfoCmdRM2 { Index = 2 });
                Assert.True(info.SuccessfullyParsed);
                Assert.Equal(7, info.NoOfSubDatasets);
                Assert.Equal(new DateTime(2024, 3, 14, 13, 40, 10), info.StoringDateTime);

                CDLDatasetRespRM2 data = (CDLDatasetRespRM2)run.Send(new CGetDLDataCmdRM2 { Index = 2 });
                Assert.True(data.SuccessfullyParsed);
                Assert.Equal(7, data.Dataset.CountSubDataset);
                CSubDatasetHST_RM2 third = (CSubDatasetHST_RM2)data.Dataset.SubDatasets[2];
                Assert.Equal(1500 * 5f / 512, third.RssE_Avg, 3);
                Assert.Equal(new DateTime(2024, 3, 14, 13, 42, 10), third.TimeStamp);
            }
        }

        [Fact]
        public void SetCommandChangesWhatGetReturnsAndDeleteAllEmptiesMemory()
        {
            using (CMeterRun run = new CMeterRun())
            {
                Assert.Equal(10, ((CIntegerResp)run.Send(new CGetAlarmThrLCmd())).nParam01);
                Assert.Equal(0, ((CErrorCodeResp)run.Send(new CSetAlarmThrLCmd { AlarmThrL = 25 })).ErrorCode);
                Assert.Equal(25, ((CIntegerResp)run.Send(new CGetAlarmThrLCmd())).nParam01);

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
                Assert.True(run.Manager.LockCmdQueue(49128));
                Assert.False(run.Manager.LockCmdQueue(84631));
                Assert.False(run.Manager.EnqueueCmd(0, new CGetDLNumberCmd()));
                Assert.True(run.Manager.EnqueueCmd(49128, new CGetDLNumberCmd()));
                run.Manager.UnlockCmdQueue(49128);
                Assert.False(run.Manager.IsCmdQueueLocked);
                Assert.True(run.Manager.EnqueueCmd(0, new CGetDLNumberCmd()));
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
                run.Meter.Kill();
                run.Meter.WaitForExit();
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
                bool fHandled = false;
                run.Meter.StandardInput.WriteLine("local");
                run.Meter.StandardInput.Flush();
                Thread.Sleep(300);
                Assert.True(run.Manager.EnqueueCmd(0, new CGetDLNumberCmd { ResponseHandler = r => fHandled = true }));
                Assert.True(run.Disconnected.WaitOne(10000));
                Assert.False(fHandled);
                // Auto Scan starts at the last successful port and puts the meter back into remote mode.
                Assert.True(run.Connect(run.Port, true));
                Assert.Equal(3, ((CIntegerResp)run.Send(new CGetDLNumberCmd())).nParam01);
            }
        }

        [Fact]
        public void ConnectToMissingPortRaisesPortErrorAndDisconnected()
        {
            SynchronizationContext.SetSynchronizationContext(null);
            CCommunicationManager manager = new CCommunicationManager();
            ManualResetEventSlim disconnected = new ManualResetEventSlim();
            bool fPortError = false;
            manager.PortError += (s, e) => fPortError = true;
            manager.Disconnected += (s, e) => disconnected.Set();
            manager.Connect("/dev/ttyUSB-none", false);
            Assert.True(disconnected.Wait(10000));
            Assert.True(fPortError);
            Assert.False(manager.IsConnected || manager.IsConnecting);
        }
    }
}
