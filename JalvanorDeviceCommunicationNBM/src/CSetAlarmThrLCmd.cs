/*
 * Sends the low alarm threshold index stored through AlarmThrL and reads the device's reply as an
 * error code.
 */
namespace Jalvanor.DeviceCommunication.NBM
{
    /// <summary>
    /// Sets the low alarm threshold index.
    /// </summary>
    public class CSetAlarmThrLCmd : CCommand
    {
        /// <summary>
        /// Starts at 0, so without a prior AlarmThrL assignment the text sent is "ALARM_THR_L 0";
        /// the value is not range-checked here.
        /// </summary>
        private int m_nValue;

        public override string TxString
        {
            get { return "ALARM_THR_L " + m_nValue.ToString(); }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public int AlarmThrL
        {
            set { m_nValue = value; }
        }

        public override CResponse GetNewResponse()
        {
            return new CErrorCodeResp(ResponseHandler, this);
        }
    }
}
