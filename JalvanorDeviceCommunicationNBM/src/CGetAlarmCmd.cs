namespace Jalvanor.DeviceCommunication.NBM
{
    /// <summary>
    /// Queries the alarm function as a teNBM name (ALARM_NORMAL or ALARM_SHAPED).
    /// </summary>
    public class CGetAlarmCmd : CCommand
    {
        public override string TxString
        {
            get { return "ALARM?"; }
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
