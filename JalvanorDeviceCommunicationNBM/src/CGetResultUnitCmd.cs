namespace Jalvanor.DeviceCommunication.NBM
{
    /// <summary>
    /// Queries the result unit; the reply is unit text (V/m, A/m, mW/cm^2, W/m^2), which CEnumResp maps.
    /// </summary>
    public class CGetResultUnitCmd : CCommand
    {
        private bool m_fEnumMode;

        public override string TxString
        {
            get { return "RESULT_UNIT?"; }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public bool EnumMode
        {
            set { m_fEnumMode = value; }
        }

        public override CResponse GetNewResponse()
        {
            if (m_fEnumMode)
                return new CEnumResp(ResponseHandler, this);
            return new CStringResp(ResponseHandler, this);
        }
    }
}
