namespace Jalvanor.DeviceCommunication.NBM
{
    /// <summary>
    /// Queries the normal alarm threshold as an index into the threshold table.
    /// </summary>
    public class CGetAlarmThrNormalCmd : CCommand
    {
        public override string TxString
        {
            get { return "ALARM_THR_NORMAL?"; }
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
