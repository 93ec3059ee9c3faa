/*
 * Queries EHP_WP_HISTORY_TIME? with no parameters and keeps the normal reply as text in a
 * CStringResp.
 */
namespace Jalvanor.DeviceCommunication.NBM
{
	public class CGetEHPWPHistoryTimeCmd : CCommand
	{

	    public override string TxString
		{
	        get { return "EHP_WP_HISTORY_TIME?"; }
		}

		public override teCmdRespGroup CmdRespGroup
		{
			get {return teCmdRespGroup.NORMAL_RESP;}
		}
        public override CResponse GetNewResponse()
		{
			return new CStringResp(ResponseHandler, this);
		}
	} 
}
