namespace Jalvanor.DeviceCommunication.NBM
{
    /// <summary>
    /// Reads the voice comment of the dataset chosen by Index (1-based) as hex text.
    /// </summary>
    public class CGetDLVoiceCmd : CCommand
    {
        public CGetDLVoiceCmd()
        {
            ReadTimeout = 20000;
        }

        private int m_nIndex;

        public override string TxString
        {
            get { return "DL_VOICE? " + m_nIndex.ToString(); }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.LONG_RESP; }
        }

        public int Index
        {
            set { m_nIndex = value; }
        }

        public override CResponse GetNewResponse()
        {
            return new CDLVoiceResp(ResponseHandler, this);
        }
    }
}
