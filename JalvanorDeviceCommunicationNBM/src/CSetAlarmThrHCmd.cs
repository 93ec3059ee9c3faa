/*
 * Sends the high alarm threshold index stored through AlarmThrH and reads the device's reply as an
 * error code.
 */
namespace Jalvanor.DeviceCommunication.NBM
{
    /// <summary>
    /// Sets the high alarm threshold index.
    /// </summary>
    public class CSetAlarmThrHCmd : CCommand
    {
        /// <summary>
        /// Starts at 0, so without a prior AlarmThrH assignment the text sent is "ALARM_THR_H 0";
        /// the value is not range-checked here.
        /// </summary>
        private int m_nValue;

        public override string TxString
        {
            get { return "ALARM_THR_H " + m_nValue.ToString(); }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public int AlarmThrH
        {
            set { m_nValue = value; }
        }

        public override CResponse GetNewResponse()
        {
            return new CErrorCodeResp(ResponseHandler, this);
        }
    }
}
