/*
 * Builds the SPATIAL_AVG_MODE command line from the mode text set through SpatialAvgMode, and
 * turns the reply into a CErrorCodeResp that carries this command and its ResponseHandler.
 */
namespace Jalvanor.DeviceCommunication.NBM
{
    /// <summary>
    /// Sets the spatial averaging mode by its teNBM name.
    /// </summary>
    public class CSetSpatialAvgModeCmd : CCommand
    {
        private string m_strValue;

        public override string TxString
        {
            // The text goes out exactly as given; if it is null, only "SPATIAL_AVG_MODE " with a
            // trailing space is sent.
            get { return "SPATIAL_AVG_MODE " + m_strValue; }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public string SpatialAvgMode
        {
            set { m_strValue = value; }
        }

        public override CResponse GetNewResponse()
        {
            return new CErrorCodeResp(ResponseHandler, this);
        }
    }
}
