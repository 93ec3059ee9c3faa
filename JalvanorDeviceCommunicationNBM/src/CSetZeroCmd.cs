namespace Jalvanor.DeviceCommunication.NBM
{
    /// <summary>
    /// Starts a zeroing of the probe; the following samples carry the zero flag.
    /// </summary>
    public class CSetZeroCmd : CCommand
    {
        public CSetZeroCmd()
        {
            ReadTimeout = 8000;
        }

        public override string TxString
        {
            get { return "ZERO"; }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public override CResponse GetNewResponse()
        {
            return new CErrorCodeResp(ResponseHandler, this);
        }
    }
}
