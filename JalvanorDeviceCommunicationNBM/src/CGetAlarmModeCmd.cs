namespace Jalvanor.DeviceCommunication.NBM
{
    /// <summary>
    /// Queries the alarm mode; the reply is NONE, AUDIO, VIBE or BOTH.
    /// </summary>
    public class CGetAlarmModeCmd : CCommand
    {
        public override string TxString
        {
            get { return "ALARM_MODE?"; }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public override CResponse GetNewResponse()
        {
            return new CStringResp(ResponseHandler, this);
        }
    }
}
