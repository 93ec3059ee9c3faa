/*
 * Sends "EHP_SPAN " followed by the string given to EHPSpan, exactly as given. An unset value
 * concatenates as empty and leaves a trailing space. The reply is read as a CErrorCodeResp.
 */
namespace Jalvanor.DeviceCommunication.NBM
{
	public class CSetEHPSpanCmd : CCommand
	{
		private string m_strSpan;

	    public override string TxString
	    {
	        get { return "EHP_SPAN " + m_strSpan; }
	    }

	    public override teCmdRespGroup CmdRespGroup
		{
			get {return teCmdRespGroup.NORMAL_RESP;}
		}

		public string EHPSpan
		{
			set {m_strSpan = value;}
		}

		public override CResponse GetNewResponse()
		{
			return new CErrorCodeResp(ResponseHandler, this);
		}
	} 
}
