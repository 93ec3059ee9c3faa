/*
 * Builds the ALARM_THR_SHAPED command line from the index set through AlarmThreshold, and turns
 * the device's reply into a CErrorCodeResp that carries this command and its ResponseHandler.
 */
namespace Jalvanor.DeviceCommunication.NBM
{
    /// <summary>
    /// Sets the shaped alarm threshold index.
    /// </summary>
    public class CSetAlarmThrShapedCmd : CCommand
    {
        private int m_nValue;

        public override string TxString
        {
            // If the index is never set, 0 goes out, as "ALARM_THR_SHAPED 0".
            get { return "ALARM_THR_SHAPED " + m_nValue.ToString(); }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public int AlarmThreshold
        {
            set { m_nValue = value; }
        }

        public override CResponse GetNewResponse()
        {
            return new CErrorCodeResp(ResponseHandler, this);
        }
    }
}
