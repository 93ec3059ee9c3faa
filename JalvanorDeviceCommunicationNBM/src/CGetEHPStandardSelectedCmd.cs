/*
 * Queries EHP_STND_SEL? and parses the normal reply with CStandardSelectedResp, the same response
 * type the EHP_WP_STND_SEL? query uses.
 */
namespace Jalvanor.DeviceCommunication.NBM
{
	public class CGetEHPStandardSelectedCmd : CCommand
	{
	    public override string TxString
	    {
			get {return "EHP_STND_SEL?";}
		}

		public override teCmdRespGroup CmdRespGroup
		{
			get {return teCmdRespGroup.NORMAL_RESP;}
		}

		public override CResponse GetNewResponse()
		{
			return new CStandardSelectedResp(ResponseHandler, this);
		}
	} 
}
