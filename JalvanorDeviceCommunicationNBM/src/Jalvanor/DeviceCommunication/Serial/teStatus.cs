/*
 * Lists eleven serial-layer status values, covering port opening and use, reads, I/O errors, block
 * transfer steps and queue overflow.
 */
namespace Jalvanor.DeviceCommunication.Serial
{
    public enum teStatus
    {
        PORT_OPEN_ERROR,
        PORT_OPENED,
        PORT_IN_USE,
        READ_TIMEOUT,
        DATA_RECEIVED,
        PORT_IO_ERROR,
        XMODEM1K_BLOCK_SENT,
        XMODEM1K_USER_ABORT,
        XMODEM1K_RECEIVER_ABORT,
        XMODEM1K_FINISHED,
        RESP_QUEUE_OVERFLOW
    };
}
