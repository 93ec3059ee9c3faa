/*
 * Declares the callback signatures for the communication manager's events and the event data types
 * they use. Every delegate passes the CCommunicationManager as sender, and all but
 * ResponseQueueOverflowDelegate also pass an argument object, mostly plain EventArgs. Of the
 * argument classes, only DisconnectedEventArgs carries a value.
 */
using System;
using Jalvanor.DeviceCommunication.Serial;
using System.IO.Ports;
using Jalvanor.Constants.NBM;

namespace Jalvanor.DeviceCommunication.NBM
{
    public delegate void ReadTimeoutDelegate(CCommunicationManager sender, EventArgs e);
    public delegate void ResponseQueueOverflowDelegate(CCommunicationManager sender);
    public delegate void PortInUseDelegate(CCommunicationManager sender, EventArgs e);
    public delegate void NoDeviceFoundDelegate(CCommunicationManager sender, EventArgs e);
    public delegate void PortErrorDelegate(CCommunicationManager sender, EventArgs e);
    public delegate void ReadParseErrorDelegate(CCommunicationManager sender, EventArgs e);
    public delegate void DataReceivedDelegate(CCommunicationManager sender, EventArgs e);

    /// <summary>
    /// Command-sent, block-sent, connected and firmware updater handlers get their own argument
    /// types, but those types add no members.
    /// </summary>
    public delegate void CommandSentDelegate(CCommunicationManager sender, CommandSentEventArgs e);

    public delegate void StreamTransferUserAbortedDelegate(CCommunicationManager sender, EventArgs e);
    public delegate void StreamTransferReceiverAbortedDelegate(CCommunicationManager sender, EventArgs e);
    public delegate void StreamTransferFinishedDelegate(CCommunicationManager sender, EventArgs e);
    public delegate void StreamTransferBlockSentDelegate(CCommunicationManager sender, BlockSentEventArgs e);
    
    public delegate void ConnectingDelegate(CCommunicationManager sender, EventArgs e);
    public delegate void ConnectedDelegate(CCommunicationManager sender, ConnectedEventArgs e);
    public delegate void DisconnectedDelegate(CCommunicationManager sender, DisconnectedEventArgs e);
    public delegate void FirmwareUpdaterDetectedDelegate(CCommunicationManager sender, FirmwareUpdaterDetectedEventArgs e);
}

namespace Jalvanor.DeviceCommunication.NBM
{
    /// <summary>
    /// Event data of the manager's events; no handler reads more than EventArgs carries.
    /// </summary>
    public class ConnectedEventArgs : EventArgs { }
    public class DisconnectedEventArgs : EventArgs
    {
        /// <summary>True when the device answered 412: it left remote mode.</summary>
        public bool DeviceLeftRemote;
    }
    public class CommandSentEventArgs : EventArgs { }
    public class BlockSentEventArgs : EventArgs { }
    public class FirmwareUpdaterDetectedEventArgs : EventArgs { }
}
