/*
 * Sends the argument-free high alarm threshold query and has its reply read as an integer.
 */
namespace Jalvanor.DeviceCommunication.NBM
{
    /// <summary>
    /// Queries the high alarm threshold (index 1..62).
    /// </summary>
    public class CGetAlarmThrHCmd : CCommand
    {
        public override string TxString
        {
            get { return "ALARM_THR_H?"; }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public override CResponse GetNewResponse()
        {
            // Each call makes a new CIntegerResp bound to this command and its ResponseHandler.
            return new CIntegerResp(ResponseHandler, this);
        }
    }
}
