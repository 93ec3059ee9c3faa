/*
 * Sends the parameterless query DEVICE_INFO? and parses the normal reply with CDeviceInfoRespRM2;
 * ReadTimeout is left as CCommand sets it.
 */
namespace Jalvanor.DeviceCommunication.NBM
{
    public class CGetDeviceInfoCmdRM2 : CCommand
    {
        public override string TxString
        {
            get { return "DEVICE_INFO?"; }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public override CResponse GetNewResponse()
        {
            return new CDeviceInfoRespRM2(ResponseHandler, this);
        }

    }
}
