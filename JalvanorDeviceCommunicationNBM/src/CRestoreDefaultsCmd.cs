namespace Jalvanor.DeviceCommunication.NBM
{
    /// <summary>
    /// Restores the factory setup; the reply is only an error code.
    /// </summary>
    public class CRestoreDefaultsCmd : CCommand
    {
        public CRestoreDefaultsCmd()
        {
            ReadTimeout = 8000;
        }

        public override string TxString
        {
            get { return "RESTORE_DEFAULTS"; }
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
