namespace Jalvanor.DeviceCommunication
{
    /// <summary>
    /// Base of every device reply. The manager takes the response from CCommand.GetNewResponse, stores
    /// the reply text (terminator stripped, inner lines joined by '\r') in RespString, subscribes to
    /// ParseError and then calls ResponseHandler(response) on the UI thread. The derived classes parse
    /// m_strResp lazily when the handler reads their properties; a parse failure calls ParseErrorHandler.
    /// </summary>
    public abstract class CResponse
    {
        #region Fields
        protected string m_strResp;
        protected bool m_fParsed;
        private ResponseHandlerDelegate m_ResponseHandler;
        private CCommand m_Command;
        #endregion

        protected CResponse(ResponseHandlerDelegate ResponseHandler, CCommand Cmd)
        {
            m_ResponseHandler = ResponseHandler;
            m_Command = Cmd;
        }

        #region Public members
        /// <summary>Raised when the reply cannot be parsed.</summary>
        public event ParseErrorDelegate ParseError;

        /// <summary>The raw reply; setting it clears the parsed state.</summary>
        public string RespString
        {
            get { return m_strResp; }
            set { m_strResp = value; m_fParsed = false; }
        }

        /// <summary>The command this reply answers.</summary>
        public CCommand Command
        {
            get { return m_Command; }
        }

        /// <summary>The handler the command carried when the response was made (may be null).</summary>
        public ResponseHandlerDelegate ResponseHandler
        {
            get { return m_ResponseHandler; }
        }
        #endregion

        protected void ParseErrorHandler()
        {
            if (ParseError != null)
                ParseError();
        }
    }
}
