/*
 * Builds the AVG_TIME command line from the seconds set through AveragingTime, and turns the reply
 * into a CErrorCodeResp that is awaited for the base's default 3 s timeout.
 */
namespace Jalvanor.DeviceCommunication.NBM
{
    /// <summary>
    /// Sets the averaging time in seconds.
    /// </summary>
    public class CSetAveragingTimeCmd : CCommand
    {
        private int m_nValue;

        public override string TxString
        {
            // Setting 30 sends "AVG_TIME 30"; if the value is never set, 0 goes out.
            get { return "AVG_TIME " + m_nValue.ToString(); }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public int AveragingTime
        {
            set { m_nValue = value; }
        }

        public override CResponse GetNewResponse()
        {
            return new CErrorCodeResp(ResponseHandler, this);
        }
    }
}
