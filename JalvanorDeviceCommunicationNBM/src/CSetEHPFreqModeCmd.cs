/*
 * Sends "EHP_FREQMODE " followed by the string given to EHPFreqMode, exactly as given. If it is
 * never set, the null field concatenates as empty and leaves only a trailing space. The reply goes
 * to a CErrorCodeResp.
 */
namespace Jalvanor.DeviceCommunication.NBM
{
	public class CSetEHPFreqModeCmd : CCommand
	{
		private string m_strFreqMode;

	    public override string TxString
	    {
			get {return "EHP_FREQMODE " + m_strFreqMode;}
		}

		public override teCmdRespGroup CmdRespGroup
		{
			get {return teCmdRespGroup.NORMAL_RESP;}
		}

		public string EHPFreqMode
		{
			set {m_strFreqMode = value;}
		}

		public override CResponse GetNewResponse()
		{
			return new CErrorCodeResp(ResponseHandler, this);
		}
	} 
}
