/*
 * Queries the probe data set with PROBE_DS? and parses the normal reply with CProbeDataRespRM2. It
 * takes no parameters and keeps CCommand's ReadTimeout.
 */
namespace Jalvanor.DeviceCommunication.NBM
{
    public class CGetProbeDataCmdRM2 : CCommand
    {
        public override string TxString
        {
            get { return "PROBE_DS?"; }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public override CResponse GetNewResponse()
        {
            return new CProbeDataRespRM2(ResponseHandler, this);
        }

    }
}
