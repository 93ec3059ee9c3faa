namespace Jalvanor.DeviceCommunication.NBM
{
    /// <summary>
    /// Queries the auto power-off time in minutes or OFF.
    /// </summary>
    public class CGetAutoPowerOffCmd : CCommand
    {
        private bool m_fEnumIntMode;

        public override string TxString
        {
            get { return "AUTO_POWER_OFF?"; }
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
