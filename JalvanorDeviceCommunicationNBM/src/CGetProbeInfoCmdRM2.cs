/*
 * Queries probe information with PROBE_INFO? and parses the normal reply with CProbeInfoRespRM2.
 * It takes no parameters and keeps CCommand's ReadTimeout.
 */
namespace Jalvanor.DeviceCommunication.NBM
{
    public class CGetProbeInfoCmdRM2 : CCommand
    {
        public override string TxString
        {
            get { return "PROBE_INFO?"; }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public override CResponse GetNewResponse()
        {
            return new CProbeInfoRespRM2(ResponseHandler, this);
        }

    }
}
