/*
 * Builds the ALARM command from the name stored through AlarmFunction and reads the device's reply
 * as an error code.
 */
namespace Jalvanor.DeviceCommunication.NBM
{
    /// <summary>
    /// Sets the alarm function by its teNBM name.
    /// </summary>
    public class CSetAlarmCmd : CCommand
    {
        private string m_strValue;

        public override string TxString
        {
            // Concatenating a null string gives an empty one, so if AlarmFunction was never set,
            // the text sent is "ALARM " with nothing after the space.
            get { return "ALARM " + m_strValue; }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public string AlarmFunction
        {
            set { m_strValue = value; }
        }

        public override CResponse GetNewResponse()
        {
            return new CErrorCodeResp(ResponseHandler, this);
        }
    }
}
