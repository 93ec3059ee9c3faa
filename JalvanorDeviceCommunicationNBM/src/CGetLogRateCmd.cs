/*
 * Queries the logging interval and chooses the reply parser by a flag: CEnumIntResp when
 * EnumIntMode was set to true, otherwise CIntegerResp.
 */
namespace Jalvanor.DeviceCommunication.NBM
{
    /// <summary>
    /// Queries the logging interval in seconds.
    /// </summary>
    public class CGetLogRateCmd : CCommand
    {
        private bool m_fEnumIntMode;

        public override string TxString
        {
            get { return "LOG_RATE?"; }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        /// <summary>
        /// Write-only and false by default; it must be set before GetNewResponse is called, because
        /// the parser is chosen there.
        /// </summary>
        public bool EnumIntMode
        {
            set { m_fEnumIntMode = value; }
        }

        public override CResponse GetNewResponse()
        {
            // OFF and PERMANENT only parse with CEnumIntResp.
            if (m_fEnumIntMode)
                return new CEnumIntResp(ResponseHandler, this);
            return new CIntegerResp(ResponseHandler, this);
        }
    }
}
