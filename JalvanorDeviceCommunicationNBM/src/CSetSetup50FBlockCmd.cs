/*
 * Writes a setup block to the device as one PARSET_SAVE command, whose text SetupToString rebuilds
 * on each read of TxString. Index, Setup550 and SetupVersion should be set before sending.
 * Otherwise the index is 0, the block is a newly constructed CSetup550 and the version is the
 * enum's default value. The reply is read as a CErrorCodeResp, with a ReadTimeout of 8000.
 */
using System;
using System.Text;
using Jalvanor.Setup.NBM;

namespace Jalvanor.DeviceCommunication.NBM
{
	/// <summary>
	/// Class for writing a setup-50F-Block to the device.
	/// </summary>
	public class CSetSetup50FBlockCmd : CCommand
	{
		private int m_nIndex;
		private Jalvanor.Setup.NBM.CSetup550Version.teReadWritePos m_eReadWriteVersion;

		public override string TxString
		{
			get {
				return "PARSET_SAVE " + SetupToString();
			}
		}

		private CSetup550 m_CSetup550 = new CSetup550();
		public CSetSetup50FBlockCmd()
		{
			ReadTimeout = 8000;
		}

		public override teCmdRespGroup CmdRespGroup
		{
			get {return teCmdRespGroup.NORMAL_RESP;}
		}

		public override CResponse GetNewResponse()
		{
			return new CErrorCodeResp(ResponseHandler, this);
		}

		protected string SetupToString()
		{
			System.Text.StringBuilder sb = new System.Text.StringBuilder();
            string strSCPICommand;
            string strValue;

			UInt32 uiLength = (UInt32)m_CSetup550.GetSetupLength(m_eReadWriteVersion);

			sb.Append(m_nIndex.ToString());
			sb.Append(",");
			sb.Append(uiLength.ToString());
			sb.Append(",");
			// Each entry adds a quoted command name, a comma and its unquoted value, and the guard
			// adds commas only between entries. For example, index 2 with two entries gives
			// 2,2,"A",x,"B",y.
			for (int i=0; i < uiLength; i++)
			{
				m_CSetup550.GetValue(i, out strSCPICommand, out strValue);
				sb.Append("\"" + strSCPICommand + "\"");
				sb.Append(",");
				sb.Append(strValue);
				if (i < (uiLength-1)) 
					sb.Append(",");
			}
			return sb.ToString();
		}

		public int Index
		{
			set {m_nIndex = value;}
		}

		public CSetup550 Setup550
		{
			set {m_CSetup550 = value;}
		}

		public CSetup550Version.teReadWritePos SetupVersion
		{
			set {m_eReadWriteVersion = value;}
		}
	}
}
