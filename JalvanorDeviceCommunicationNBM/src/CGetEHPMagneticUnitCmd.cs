/*
 * Queries EHP_MAGNUNIT? with no parameters and keeps the normal reply as text in a CStringResp.
 */
namespace Jalvanor.DeviceCommunication.NBM
{
	public class CGetEHPMagneticUnitCmd : CCommand
    {
        public override string TxString
        {
	        get { return "EHP_MAGNUNIT?";}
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
