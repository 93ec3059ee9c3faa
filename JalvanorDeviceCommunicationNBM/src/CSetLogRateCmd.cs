/*
 * Builds the LOG_RATE command line from the interval set through LogRate, and turns the reply into
 * a CErrorCodeResp that carries this command and its ResponseHandler.
 */
namespace Jalvanor.DeviceCommunication.NBM
{
    /// <summary>
    /// Sets the logging interval in seconds (0 = off).
    /// </summary>
    public class CSetLogRateCmd : CCommand
    {
        private int m_nValue;

        public override string TxString
        {
            // No range check is made: 0 sends "LOG_RATE 0", which the summary gives as off.
            get { return "LOG_RATE " + m_nValue.ToString(); }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public int LogRate
        {
            set { m_nValue = value; }
        }

        public override CResponse GetNewResponse()
        {
            return new CErrorCodeResp(ResponseHandler, this);
        }
    }
}
