namespace Jalvanor.DeviceCommunication
{
    /// <summary>
    /// Base of every device command. The manager sends TxString (one line, without terminator) when
    /// the command's turn comes, waits up to ReadTimeout ms for the reply (none for WITHOUT_RESP) and
    /// hands each reply to a new object from GetNewResponse. A command may be enqueued again.
    /// </summary>
    public abstract class CCommand
    {
        #region Fields
        private int m_nReadTimeout = 3000;
        private ResponseHandlerDelegate m_ResponseHandler;
        #endregion

        #region Public members
        /// <summary>The command line as sent, without the line terminator.</summary>
        public abstract string TxString { get; }

        /// <summary>How the reply is framed and awaited.</summary>
        public abstract teCmdRespGroup CmdRespGroup { get; }

        /// <summary>A fresh response object for one reply; it carries ResponseHandler and this command.</summary>
        public abstract CResponse GetNewResponse();

        /// <summary>Reply timeout in ms (default 3 s).</summary>
        public int ReadTimeout
        {
            get { return m_nReadTimeout; }
            set { m_nReadTimeout = value; }
        }

        /// <summary>Called with the response once the reply has arrived (on the UI thread).</summary>
        public ResponseHandlerDelegate ResponseHandler
        {
            get { return m_ResponseHandler; }
            set { m_ResponseHandler = value; }
        }
        #endregion
    }
}
