/*
 * Sets the averaging sample count by sending "EHP_AVGSAMPLES <n>" and reads the device's reply
 * into a CErrorCodeResp.
 */
namespace Jalvanor.DeviceCommunication.NBM
{
    public class CSetEHPAvgSamplesCmd : CCommand
    {
        public override string TxString
        {
            get { return "EHP_AVGSAMPLES " + m_nAvgSamples.ToString();}
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        /// <summary>
        /// Defaults to 16, so a command sent without setting EHPAvgSamples transmits
        /// "EHP_AVGSAMPLES 16".
        /// </summary>
        private int m_nAvgSamples = 16;

        public int EHPAvgSamples
        {
            set { m_nAvgSamples = value; }
        }

        public override CResponse GetNewResponse()
        {
            return new CErrorCodeResp(ResponseHandler, this);
        }
    }
}
