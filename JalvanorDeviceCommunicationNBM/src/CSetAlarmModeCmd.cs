/*
 * Builds the ALARM_MODE command from the text stored through AlarmMode and reads the device's
 * reply as an error code.
 */
namespace Jalvanor.DeviceCommunication.NBM
{
    /// <summary>
    /// Sets the alarm mode (NONE, AUDIO, VIBE or BOTH).
    /// </summary>
    public class CSetAlarmModeCmd : CCommand
    {
        private string m_strValue;

        public override string TxString
        {
            // Concatenating a null string gives an empty one, so if AlarmMode was never set, the
            // text sent is "ALARM_MODE " with nothing after the space.
            get { return "ALARM_MODE " + m_strValue; }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public string AlarmMode
        {
            set { m_strValue = value; }
        }

        public override CResponse GetNewResponse()
        {
            return new CErrorCodeResp(ResponseHandler, this);
        }
    }
}
