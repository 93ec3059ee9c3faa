using System;
using System.Collections.Generic;
using System.IO.Ports;
using System.Text;
using System.Threading;
using Jalvanor.Constants.NBM;

namespace Jalvanor.DeviceCommunication.NBM
{
    /// <summary>
    /// Talks to the meter over a serial port. A command goes out as its TxString ended by CR LF; its
    /// reply is the text up to the next LF, less the CR before it (bare CRs may occur inside). Commands
    /// run one at a time in their order on a worker thread. Events and response handlers run through the
    /// SynchronizationContext current at construction (the UI thread), or on the worker if there was none.
    /// </summary>
    public class CCommunicationManager
    {
        #region Private member
        private const int m_nBaudRate = 115200;
        private const int m_nScanTimeout = 1000;
        private const int m_nPollTime = 100;
        private const string m_strDeviceLeftRemote = "412";

        private readonly SynchronizationContext m_SyncContext;
        private readonly object m_oLock = new object();
        private readonly Queue<CCommand> m_CmdQueue = new Queue<CCommand>();
        private SerialPort m_Port;
        private Thread m_Worker;
        private bool m_fConnecting;
        private bool m_fQueueLocked;
        private int m_nLockedGroup;
        #endregion

        #region Events
        public event ConnectingDelegate Connecting;
        public event ConnectedDelegate Connected;
        public event DisconnectedDelegate Disconnected;
        public event ReadTimeoutDelegate ReadTimeout;
        public event PortInUseDelegate PortInUse;
        public event PortErrorDelegate PortError;
        public event NoDeviceFoundDelegate NoDeviceFound;
        public event ReadParseErrorDelegate ReadParseError;
        #endregion

        public CCommunicationManager()
        {
            m_SyncContext = SynchronizationContext.Current;
        }

        #region Public methods
        /// <summary>Firmware version of the connected device, set once its device info has been read.</summary>
        public Version FirmwareVersion { get; set; }

        public bool IsConnected
        {
            get { return m_Port != null; }
        }

        /// <summary>Name of the port of the connection, null when not connected.</summary>
        public string PortName
        {
            get { SerialPort port = m_Port; return port == null ? null : port.PortName; }
        }

        public bool IsConnecting
        {
            get { return m_fConnecting; }
        }

        public bool IsCmdQueueLocked
        {
            get { return m_fQueueLocked; }
        }

        public string[] GetPortNames()
        {
            return SerialPort.GetPortNames();
        }

        /// <summary>
        /// Opens the port on a worker thread and switches the device to remote mode; a device that
        /// acknowledges it is connected. With autoScan every port is tried, strPortName (the last
        /// successful one) first. Raises Connected, or an error event followed by Disconnected.
        /// </summary>
        public void Connect(string strPortName, bool fAutoScan)
        {
            if (m_fConnecting || IsConnected)
                return;
            m_fConnecting = true;
            Raise(() => Connecting?.Invoke(this, EventArgs.Empty));
            Thread previous = m_Worker;
            m_Worker = new Thread(() => Run(previous, strPortName, fAutoScan)) { IsBackground = true, Name = "CCommunicationManager" };
            m_Worker.Start();
        }

        /// <summary>Closes the connection, drops the queued commands and the queue lock and raises Disconnected at once.</summary>
        public void Disconnect()
        {
            if (DropConnection(m_Port))
                Disconnected?.Invoke(this, new DisconnectedEventArgs());
        }

        /// <summary>Queues a command; refused (false) when not connected or when another group holds the queue lock.</summary>
        public bool EnqueueCmd(int nGroupId, CCommand cmd)
        {
            lock (m_oLock)
            {
                if (m_Port == null || (m_fQueueLocked && nGroupId != m_nLockedGroup))
                    return false;
                m_CmdQueue.Enqueue(cmd);
                Monitor.PulseAll(m_oLock);
                return true;
            }
        }

        /// <summary>Reserves the queue for one group; false if another group holds it.</summary>
        public bool LockCmdQueue(int nGroupId)
        {
            lock (m_oLock)
            {
                if (m_fQueueLocked && nGroupId != m_nLockedGroup)
                    return false;
                m_fQueueLocked = true;
                m_nLockedGroup = nGroupId;
                return true;
            }
        }

        public void UnlockCmdQueue(int nGroupId)
        {
            lock (m_oLock)
            {
                if (nGroupId == m_nLockedGroup)
                    m_fQueueLocked = false;
            }
        }
        #endregion

        #region Private methods
        private void Raise(Action action)
        {
            if (m_SyncContext != null)
                m_SyncContext.Post(o => action(), null);
            else
                action();
        }

        /// <summary>Forgets the port if it is still the current one; the worker closes it.</summary>
        private bool DropConnection(SerialPort port)
        {
            lock (m_oLock)
            {
                if (port == null || m_Port != port)
                    return false;
                m_Port = null;
                m_CmdQueue.Clear();
                m_fQueueLocked = false;
                Monitor.PulseAll(m_oLock);
                return true;
            }
        }

        private void Run(Thread previous, string strPortName, bool fAutoScan)
        {
            if (previous != null)
                previous.Join();
            List<string> lstPorts = new List<string>();
            if (fAutoScan)
            {
                lstPorts.AddRange(GetPortNames());
                if (lstPorts.Remove(strPortName))
                    lstPorts.Insert(0, strPortName);
            }
            else
                lstPorts.Add(strPortName);

            SerialPort port = null;
            Action failure = () => NoDeviceFound?.Invoke(this, EventArgs.Empty);
            foreach (string strName in lstPorts)
            {
                port = new SerialPort(strName, m_nBaudRate);
                try
                {
                    port.Open();
                    if (Transfer(port, new CSetRemoteCmd { RemoteState = teNBM.LD }.TxString, m_nScanTimeout, false).Trim() == "0")
                        break;
                }
                catch (UnauthorizedAccessException)
                {
                    if (!fAutoScan)
                        failure = () => PortInUse?.Invoke(this, EventArgs.Empty);
                }
                catch (TimeoutException)
                {
                }
                catch (Exception)
                {
                    if (!fAutoScan)
                        failure = () => PortError?.Invoke(this, EventArgs.Empty);
                }
                port.Close();
                port = null;
            }

            lock (m_oLock)
            {
                m_Port = port;
                m_fConnecting = false;
            }
            if (port == null)
            {
                Raise(failure);
                Raise(() => Disconnected?.Invoke(this, new DisconnectedEventArgs()));
                return;
            }
            Raise(() => Connected?.Invoke(this, new ConnectedEventArgs()));
            try
            {
                Serve(port);
            }
            finally
            {
                port.Close();
            }
        }

        /// <summary>Sends the queued commands one by one and hands on their replies until the connection ends.</summary>
        private void Serve(SerialPort port)
        {
            while (true)
            {
                CCommand cmd;
                lock (m_oLock)
                {
                    while (m_Port == port && m_CmdQueue.Count == 0)
                        Monitor.Wait(m_oLock);
                    if (m_Port != port)
                        return;
                    cmd = m_CmdQueue.Dequeue();
                }

                string strResp;
                Action failure = () => PortError?.Invoke(this, EventArgs.Empty);
                try
                {
                    strResp = Transfer(port, cmd.TxString, cmd.CmdRespGroup == teCmdRespGroup.WITHOUT_RESP ? 0 : cmd.ReadTimeout, true);
                }
                catch (TimeoutException)
                {
                    failure = () => ReadTimeout?.Invoke(this, EventArgs.Empty);
                    strResp = null;
                }
                catch (Exception)
                {
                    strResp = null;
                }
                if (strResp == null || strResp.Trim() == m_strDeviceLeftRemote)
                {
                    if (DropConnection(port))
                    {
                        if (strResp == null)
                            Raise(failure);
                        Raise(() => Disconnected?.Invoke(this, new DisconnectedEventArgs { DeviceLeftRemote = strResp != null }));
                    }
                    return;
                }
                if (cmd.CmdRespGroup == teCmdRespGroup.WITHOUT_RESP)
                    continue;

                CResponse resp = cmd.GetNewResponse();
                resp.RespString = strResp;
                ParseErrorDelegate onParseError = null;
                onParseError = () =>
                {
                    resp.ParseError -= onParseError;
                    ReadParseError?.Invoke(this, EventArgs.Empty);
                };
                resp.ParseError += onParseError;
                Raise(() => resp.ResponseHandler?.Invoke(resp));
            }
        }

        /// <summary>
        /// Writes one command line and reads its reply within nTimeout ms (none if 0). Reads in short
        /// slices, so that a dropped connection ends the wait; throws TimeoutException when no reply came.
        /// </summary>
        private string Transfer(SerialPort port, string strCmd, int nTimeout, bool fConnected)
        {
            port.DiscardInBuffer();
            port.Write(strCmd + "\r\n");
            if (nTimeout == 0)
                return string.Empty;
            StringBuilder sbResp = new StringBuilder();
            byte[] abBuffer = new byte[4096];
            DateTime dtEnd = DateTime.Now.AddMilliseconds(nTimeout);
            port.ReadTimeout = m_nPollTime;
            while (true)
            {
                int nRead = 0;
                try
                {
                    nRead = port.Read(abBuffer, 0, abBuffer.Length);
                }
                catch (TimeoutException)
                {
                    if (DateTime.Now > dtEnd || (fConnected && m_Port != port))
                        throw;
                }
                for (int i = 0; i < nRead; i++)
                {
                    if (abBuffer[i] == '\n')
                        return sbResp.ToString().TrimEnd('\r');
                    sbResp.Append((char)abBuffer[i]);
                }
            }
        }
        #endregion
    }
}
