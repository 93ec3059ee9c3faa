/*
 * Sends the averaging time query, which takes no argument, and has the reply parsed as an integer.
 */
namespace Jalvanor.DeviceCommunication.NBM
{
    /// <summary>
    /// Queries the averaging time in seconds.
    /// </summary>
    public class CGetAveragingTimeCmd : CCommand
    {
        public override string TxString
        {
            get { return "AVG_TIME?"; }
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
