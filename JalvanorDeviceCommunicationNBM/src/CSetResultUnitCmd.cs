using Jalvanor.Constants.NBM;

namespace Jalvanor.DeviceCommunication.NBM
{
    /// <summary>
    /// Sets the result unit; it is sent by teNBM name, or as its number without EnumMode.
    /// </summary>
    public class CSetResultUnitCmd : CCommand
    {
        private bool m_fEnumMode;
        private teNBM m_eUnit;

        public override string TxString
        {
            get { return "RESULT_UNIT " + (m_fEnumMode ? m_eUnit.ToString() : ((int)m_eUnit).ToString()); }
        }

        public override teCmdRespGroup CmdRespGroup
        {
            get { return teCmdRespGroup.NORMAL_RESP; }
        }

        public bool EnumMode
        {
            set { m_fEnumMode = value; }
        }

        public teNBM eUnit
        {
            set { m_eUnit = value; }
        }

        public override CResponse GetNewResponse()
        {
            return new CErrorCodeResp(ResponseHandler, this);
        }
    }
}
