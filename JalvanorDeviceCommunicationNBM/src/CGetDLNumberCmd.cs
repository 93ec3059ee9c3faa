/*
 * Sends the dataset count query, which takes no argument, and has the reply parsed as an integer.
 */
namespace Jalvanor.DeviceCommunication.NBM
{
    /// <summary>
    /// Queries how many datasets the datalogger holds.
    /// </summary>
    public class CGetDLNumberCmd : CCommand
    {
        public override string TxString
        {
            get { return "DL_NUMBER?"; }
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
