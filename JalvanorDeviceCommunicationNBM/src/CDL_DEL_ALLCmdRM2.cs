/*
 * Sends the fixed command DL_DEL_ALL, with a ReadTimeout of 20000 set in the constructor, and
 * reads the device's normal reply into a CErrorCodeResp bound to this command.
 */
namespace Jalvanor.DeviceCommunication.NBM
{
    public class CDL_DEL_ALLCmdRM2 : CCommand
    {
        public CDL_DEL_ALLCmdRM2()
        {
            ReadTimeout = 20000;
        }
    	
	    public override string TxString
        {
            get { return "DL_DEL_ALL"; }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public override CResponse GetNewResponse()
        {
            return new CErrorCodeResp(ResponseHandler, this);
        }

    }
}
