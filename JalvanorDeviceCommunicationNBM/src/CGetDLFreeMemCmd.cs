namespace Jalvanor.DeviceCommunication.NBM
{
    /// <summary>
    /// Queries the free datalogger memory; the reply is one float, in percent.
    /// </summary>
    public class CGetDLFreeMemCmd : CCommand
    {
        public override string TxString
        {
            get { return "DL_FREE_MEM?"; }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public override CResponse GetNewResponse()
        {
            return new CSingleResp(ResponseHandler, this);
        }
    }
}
