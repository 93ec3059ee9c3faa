namespace Jalvanor.DeviceCommunication.NBM
{
    /// <summary>
    /// Sets the display light time in seconds; -1 is off and Int32.MaxValue always on.
    /// </summary>
    public class CSetAutoLightCmd : CCommand
    {
        private bool m_fEnumIntMode;
        private int m_nValue;

        public override string TxString
        {
            // With EnumIntMode, -1 goes out as OFF and Int32.MaxValue as PERMANENT, as CEnumIntResp reads them.
            get { return "AUTO_LIGHT " + (m_fEnumIntMode && m_nValue == -1 ? "OFF" : m_fEnumIntMode && m_nValue == System.Int32.MaxValue ? "PERMANENT" : m_nValue.ToString()); }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public bool EnumIntMode
        {
            set { m_fEnumIntMode = value; }
        }

        public int nAutoLight
        {
            set { m_nValue = value; }
        }

        public override CResponse GetNewResponse()
        {
            return new CErrorCodeResp(ResponseHandler, this);
        }
    }
}
