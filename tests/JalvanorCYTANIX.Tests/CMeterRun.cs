/*
 * Connects the tests to a simulated meter. It finds the stubs/Meter directory by walking up from
 * the test binaries, builds the meter, and links a free /dev/ttyUSB path to a second pty with
 * socat. It then runs Meter.exe under mono on the far end. After the meter prints "ready", a
 * CCommunicationManager connects to the near path. Send blocks until a command's response handler
 * has run, and Dispose disconnects and stops both processes.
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
    /// <summary>A started stand-in (RM2, NBM-520 or NBM-550) and a manager connected to it; handlers run on the manager's worker.</summary>
    internal sealed class CMeterRun : IDisposable
    {
        public readonly string Port;
        public readonly Process Socat, Meter;
        public readonly CCommunicationManager Manager;
        /// <summary>
        /// Set by the manager's Disconnected event. Connect resets it, so it only reports
        /// disconnects after the latest connect.
        /// </summary>
        public readonly ManualResetEvent Disconnected = new ManualResetEvent(false);

        public CMeterRun(string strDevice = "RM2")
        {
            // The pty links are only usable when the libptyshim library is preloaded.
            Assert.True((Environment.GetEnvironmentVariable("LD_PRELOAD") ?? "").Contains("libptyshim"), "run the tests with LD_PRELOAD=stubs/Meter/bin/libptyshim.so");
            string strDir = AppDomain.CurrentDomain.BaseDirectory;
            while (!Directory.Exists(Path.Combine(strDir, "stubs", "Meter")))
                strDir = Path.GetDirectoryName(strDir.TrimEnd('/'));
            strDir = Path.Combine(strDir, "stubs", "Meter");
            Start("sh", "\"" + strDir + "/start-meter.sh\" build").WaitForExit();
            // The first unused number from 40 upward becomes the port.
            int n = 40;
            while (File.Exists("/dev/ttyUSB" + n))
                n++;
            Port = "/dev/ttyUSB" + n;
            string strFar = "/tmp/cytanix-meter" + n;
            File.Delete(Port);
            Socat = Start("socat", "pty,raw,echo=0,link=" + Port + " pty,raw,echo=0,link=" + strFar);
            // Waits up to 50 × 100 ms = 5 s for socat to create both links.
            for (int i = 0; i < 50 && !(File.Exists(Port) && File.Exists(strFar)); i++)
                Thread.Sleep(100);
            ManualResetEventSlim ready = new ManualResetEventSlim();
            Meter = new Process { StartInfo = new ProcessStartInfo("mono", "\"" + strDir + "/bin/Meter.exe\" " + strDevice + " " + strFar + " \"" + strDir + "/rm2-memory.txt\"")
                { UseShellExecute = false, RedirectStandardInput = true, RedirectStandardOutput = true } };
            Meter.OutputDataReceived += (s, e) => { if (e.Data != null && e.Data.Contains("ready")) ready.Set(); };
            Meter.Start();
            Meter.BeginOutputReadLine();
            // The manager is created with no synchronization context current, so its handlers run
            // on its worker. ConfigurationTests installs a WinForms context before creating its
            // own manager so that its replies land on the test thread.
            SynchronizationContext.SetSynchronizationContext(null);
            Manager = new CCommunicationManager();
            Manager.Disconnected += (s, e) => Disconnected.Set();
            // Waits up to 20 s for the meter's "ready" line before connecting. On failure, both
            // processes are stopped before the test fails.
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
            // WaitAny returns 0 only if Connected fires first. A disconnect gives 1 and a 20 s
            // timeout gives WaitHandle.WaitTimeout, and both count as failure.
            return WaitHandle.WaitAny(new WaitHandle[] { connected, Disconnected }, 20000) == 0;
        }

        public CResponse Send(CCommand cmd)
        {
            CResponse resp = null;
            ManualResetEventSlim done = new ManualResetEventSlim();
            // The handler stores the response and releases the wait. The command is queued with a
            // first argument of 0, and the test fails if it is not accepted or if no reply arrives
            // within 25 s.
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
            // socat is stopped through the kill command, and the call waits until kill has exited.
            Start("kill", Socat.Id.ToString()).WaitForExit();
        }
}
}
