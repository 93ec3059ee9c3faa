/*
 * Sends "EHP_MAGNUNIT " followed by the string given to EHPMagneticUnit, exactly as given. If it
 * is never set, the null field concatenates as empty and leaves a trailing space. The reply is
 * read as a CErrorCodeResp.
 */
namespace Jalvanor.DeviceCommunication.NBM
{
	public class CSetEHPMagneticUnitCmd : CCommand
	{
		private string m_strMagneticUnit;

	    public override string TxString
	    {
            get { return "EHP_MAGNUNIT " + m_strMagneticUnit; }
        }

		public override teCmdRespGroup CmdRespGroup
		{
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

		public string EHPMagneticUnit
		{
			set {m_strMagneticUnit = value;}
		}

		public override CResponse GetNewResponse()
		{
			return new CErrorCodeResp(ResponseHandler, this);
		}
	} 
}
