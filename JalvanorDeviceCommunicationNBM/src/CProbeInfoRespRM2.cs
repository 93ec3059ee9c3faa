/*
 * Parses the probe identity reply in the same lazy way: each getter calls Parse, which modifies
 * and comma-splits the reply text, converts eleven fields into typed members and sets m_fParsed
 * only when all of them succeed. Quoted text fields go back through
 * CResponseHelper.GetUnmodifiedString, both dates use the invariant dd.MM.yy format, and the two
 * teNBM fields go through Enum.Parse. A short reply or any conversion exception is handed to
 * ParseErrorHandler.
 */
using System;
using System.Globalization;
using Jalvanor.Constants.NBM;

namespace Jalvanor.DeviceCommunication.NBM
{
    /// <summary>
    /// Reply layout: "product","serial",calibration date,calibration due date,field type,lower and
    /// upper frequency limit of part A, the same of part B,shaped flag,"standard name". The product
    /// name "---" means that no probe is attached.
    /// </summary>
    public class CProbeInfoRespRM2 : CResponse
    {
        #region Constructor
        public CProbeInfoRespRM2(ResponseHandlerDelegate ResponseHandler, CCommand Cmd) : base(ResponseHandler, Cmd)
        {
        }
        #endregion

        #region Private methods
        private void Parse()
        {
            if (m_fParsed)
                return;

            try
            {
                string[] astrResp = CResponseHelper.ModifyStringsInResponse(m_strResp).Split(',');
                // Indexes 0 through 10 are read below, so fewer than eleven fields cannot be
                // parsed; any fields past index 10 are ignored.
                if (astrResp.Length < 11)
                {
                    ParseErrorHandler();
                    return;
                }
                m_strProductName = CResponseHelper.GetUnmodifiedString(astrResp[0]);
                m_strSerialNumber = CResponseHelper.GetUnmodifiedString(astrResp[1]);
                m_CalibrationDate = DateTime.ParseExact(astrResp[2].Trim(), "dd.MM.yy", DateTimeFormatInfo.InvariantInfo);
                m_CalibrationDueDate = DateTime.ParseExact(astrResp[3].Trim(), "dd.MM.yy", DateTimeFormatInfo.InvariantInfo);
                m_eFieldType = (teNBM)Enum.Parse(typeof(teNBM), astrResp[4].Trim());
                // A fresh array replaces the old one before the loop, so a failure partway through
                // leaves the limits already parsed in it and zeros after them.
                m_arFreqLimits = new float[4];
                for (int i = 0; i < 4; i++)
                    m_arFreqLimits[i] = float.Parse(astrResp[5 + i], NumberFormatInfo.InvariantInfo);
                m_eShaped = (teNBM)Enum.Parse(typeof(teNBM), astrResp[9].Trim());
                m_strStandardName = CResponseHelper.GetUnmodifiedString(astrResp[10]);
            }
            catch
            {
                ParseErrorHandler();
                return;
            }
            m_fParsed = true;
        }
        #endregion

        #region Public methods
        public bool SuccessfullyParsed
        {
            get { Parse(); return m_fParsed; }
        }

        public string ProductName
        {
            get { Parse(); return m_strProductName; }
        }

        public string SerialNumber
        {
            get { Parse(); return m_strSerialNumber; }
        }

        public DateTime CalibrationDate
        {
            get { Parse(); return m_CalibrationDate; }
        }

        public DateTime CalibrationDueDate
        {
            get { Parse(); return m_CalibrationDueDate; }
        }

        public teNBM FieldType
        {
            get { Parse(); return m_eFieldType; }
        }

        public float LowerFrequencyLimitA
        {
            get { Parse(); return m_arFreqLimits[0]; }
        }

        public float UpperFrequencyLimitA
        {
            get { Parse(); return m_arFreqLimits[1]; }
        }

        public float LowerFrequencyLimitB
        {
            get { Parse(); return m_arFreqLimits[2]; }
        }

        public float UpperFrequencyLimitB
        {
            get { Parse(); return m_arFreqLimits[3]; }
        }

        public teNBM Shaped
        {
            get { Parse(); return m_eShaped; }
        }

        public string StandardName
        {
            get { Parse(); return m_strStandardName; }
        }
        #endregion

        #region Private member
        private string m_strProductName;
        private string m_strSerialNumber;
        private DateTime m_CalibrationDate;
        private DateTime m_CalibrationDueDate;
        private teNBM m_eFieldType;
        /// <summary>
        /// Allocated up front so the four limit getters index a real array even when parsing has
        /// failed, returning 0 instead of throwing.
        /// </summary>
        private float[] m_arFreqLimits = new float[4];
        private teNBM m_eShaped;
        private string m_strStandardName;
        #endregion
    }
}
