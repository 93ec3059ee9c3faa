/*
 * Sends "EHP_WP_HISTORY_TIME " followed by the string given to EHPWPHistoryTime, exactly as given.
 * An unset value concatenates as empty and leaves a trailing space. The reply is read as a
 * CErrorCodeResp.
 */
namespace Jalvanor.DeviceCommunication.NBM
{
	public class CSetEHPWPHistoryTimeCmd : CCommand
	{
		private string m_strWPHistoryTime;

	    public override string TxString
	    {
			get {return "EHP_WP_HISTORY_TIME " + m_strWPHistoryTime;}
		}

		public override teCmdRespGroup CmdRespGroup
		{
			get {return teCmdRespGroup.NORMAL_RESP;}
		}

		public string EHPWPHistoryTime
		{
			set {m_strWPHistoryTime = value;}
		}

		public override CResponse GetNewResponse()
		{
			return new CErrorCodeResp(ResponseHandler, this);
		}
	} 
}
