namespace Jalvanor.DeviceCommunication.NBM
{
    /// <summary>
    /// Requests one live sample: three results, stop flag, zero flag and battery capacity.
    /// </summary>
    public class CGetMeasurementCIBCmd : CCommand
    {
        public override string TxString
        {
            get { return "MEAS?"; }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public override CResponse GetNewResponse()
        {
            return new CMeasurementCIBResp(ResponseHandler, this);
        }
    }
}
