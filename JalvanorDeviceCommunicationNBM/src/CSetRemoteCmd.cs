using Jalvanor.Constants.NBM;

namespace Jalvanor.DeviceCommunication.NBM
{
    /// <summary>
    /// Switches remote mode: LC leaves it for local control, LD returns to it.
    /// </summary>
    public class CSetRemoteCmd : CCommand
    {
        private teNBM m_eValue;

        public override string TxString
        {
            get { return "REMOTE " + m_eValue.ToString(); }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public teNBM RemoteState
        {
            set { m_eValue = value; }
        }

        public override CResponse GetNewResponse()
        {
            return new CErrorCodeResp(ResponseHandler, this);
        }
    }
}
