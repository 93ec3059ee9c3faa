/*
 * Sends "GUI_FREEZE " followed by the string given to GUIFreezeFunction, exactly as given. An
 * unset value concatenates as empty and leaves a trailing space. The reply is read as a
 * CErrorCodeResp.
 */
namespace Jalvanor.DeviceCommunication.NBM
{
	public class CSetGUIFreezeCmd : CCommand
	{
		private string m_strGuiFreeze;

	    public override string TxString
	    {
			get {return "GUI_FREEZE " + m_strGuiFreeze;}
		}

		public override teCmdRespGroup CmdRespGroup
		{
			get {return teCmdRespGroup.NORMAL_RESP;}
		}

		public string GUIFreezeFunction
		{
			set {m_strGuiFreeze = value;}
		}

		public override CResponse GetNewResponse()
		{
			return new CErrorCodeResp(ResponseHandler, this);
		}
	} 
}
