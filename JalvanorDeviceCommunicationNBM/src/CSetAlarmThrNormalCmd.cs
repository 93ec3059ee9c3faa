/*
 * Sends the normal alarm threshold index stored through AlarmThreshold and reads the device's
 * reply as an error code.
 */
namespace Jalvanor.DeviceCommunication.NBM
{
    /// <summary>
    /// Sets the normal alarm threshold index.
    /// </summary>
    public class CSetAlarmThrNormalCmd : CCommand
    {
        /// <summary>
        /// Starts at 0, so without a prior AlarmThreshold assignment the text sent is
        /// "ALARM_THR_NORMAL 0"; the value is not range-checked here.
        /// </summary>
        private int m_nValue;

        public override string TxString
        {
            get { return "ALARM_THR_NORMAL " + m_nValue.ToString(); }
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
