/*
 * Reads the sensor integration time with SENSOR_INTEGRATION_TIME?. The normal reply is kept as
 * text in a CStringResp, matching the string value that CSet_SENSOR_INTEGRATION_TIME_RM2 sends.
 */
namespace Jalvanor.DeviceCommunication.NBM
{
    public class CGet_SENSOR_INTEGRATION_TIME_RM2 : CCommand
    {
        public override string TxString
        {
            get { return "SENSOR_INTEGRATION_TIME?"; }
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
