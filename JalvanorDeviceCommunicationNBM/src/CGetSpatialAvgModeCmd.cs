namespace Jalvanor.DeviceCommunication.NBM
{
    /// <summary>
    /// Queries the spatial averaging mode as a teNBM name (SPHERICAL or PEAK).
    /// </summary>
    public class CGetSpatialAvgModeCmd : CCommand
    {
        public override string TxString
        {
            get { return "SPATIAL_AVG_MODE?"; }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public override CResponse GetNewResponse()
        {
            return new CStringResp(ResponseHandler, this);
        }
    }
}
