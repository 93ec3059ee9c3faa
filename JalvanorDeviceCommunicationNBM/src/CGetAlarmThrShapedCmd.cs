namespace Jalvanor.DeviceCommunication.NBM
{
    /// <summary>
    /// Queries the shaped alarm threshold as an index into the percent table.
    /// </summary>
    public class CGetAlarmThrShapedCmd : CCommand
    {
        public override string TxString
        {
            get { return "ALARM_THR_SHAPED?"; }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public override CResponse GetNewResponse()
        {
            return new CIntegerResp(ResponseHandler, this);
        }
    }
}
