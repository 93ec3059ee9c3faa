namespace Jalvanor.DeviceCommunication.NBM
{
    /// <summary>
    /// Queries the display light time in seconds, OFF or PERMANENT.
    /// </summary>
    public class CGetAutoLightCmd : CCommand
    {
        private bool m_fEnumIntMode;

        public override string TxString
        {
            get { return "AUTO_LIGHT?"; }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public bool EnumIntMode
        {
            set { m_fEnumIntMode = value; }
        }

        public override CResponse GetNewResponse()
        {
            // OFF and PERMANENT only parse with CEnumIntResp.
            if (m_fEnumIntMode)
                return new CEnumIntResp(ResponseHandler, this);
            return new CIntegerResp(ResponseHandler, this);
        }
    }
}
