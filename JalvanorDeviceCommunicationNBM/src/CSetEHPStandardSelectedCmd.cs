/*
 * Selects a standard by index with "EHP_STND_SEL <index>", so Index = 2 sends "EHP_STND_SEL 2" and
 * an unset index sends 0. The reply is read as a CErrorCodeResp.
 */
using System;

namespace Jalvanor.DeviceCommunication.NBM
{
	public class CSetEHPStandardSelectedCmd : CCommand
	{
		private int m_nIndex;

	    public override string TxString
	    {
	        get { return "EHP_STND_SEL " + m_nIndex.ToString(); }
	    }

	    public override teCmdRespGroup CmdRespGroup
		{
			get {return teCmdRespGroup.NORMAL_RESP;}
		}

		public int Index
		{
			set {m_nIndex = value;}
		}

		public override CResponse GetNewResponse()
		{
			return new CErrorCodeResp(ResponseHandler, this);
		}
	} 
}
