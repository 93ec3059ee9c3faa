/*
 * Sets the sensor integration time by sending "SENSOR_INTEGRATION_TIME " plus the string given to
 * SENSOR_INTEGRATION_TIME, exactly as given. An unset value concatenates as empty and leaves only
 * the trailing space. The device's reply is read as a CErrorCodeResp.
 */
namespace Jalvanor.DeviceCommunication.NBM
{
    public class CSet_SENSOR_INTEGRATION_TIME_RM2 : CCommand
    {
        private string m_strValue;

        public override string TxString
        {
            get {return "SENSOR_INTEGRATION_TIME " +  m_strValue; }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get {return teCmdRespGroup.NORMAL_RESP;}
        }

        public string SENSOR_INTEGRATION_TIME
        {
            set {m_strValue = value; }
        }

        public override CResponse GetNewResponse()
        {
            return new CErrorCodeResp(ResponseHandler, this);
        }

    }
}
