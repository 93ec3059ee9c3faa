namespace Jalvanor.DeviceCommunication.NBM
{
    /// <summary>
    /// Reads the display as a bitmap file in hex text, hence the long reply.
    /// </summary>
    public class CGetScreenshotCmd : CCommand
    {
        public CGetScreenshotCmd()
        {
            ReadTimeout = 10000;
        }

        public override string TxString
        {
            get { return "SCREEN?"; }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.LONG_RESP; }
        }

        public override CResponse GetNewResponse()
        {
            return new CScreenshotResp(ResponseHandler, this);
        }
    }
}
