/*
 * Turns the device's comma-separated identity reply into typed values, parsing lazily: every
 * public getter calls Parse first, which splits the reply text and fills the private fields. Parse
 * runs the text through CResponseHelper.ModifyStringsInResponse before splitting on commas, and
 * passes each quoted field back through GetUnmodifiedString. The flag m_fParsed is set only after
 * every field has converted, so a good reply is parsed once; a short or malformed reply goes to
 * ParseErrorHandler instead.
 */
using System;
using System.Globalization;
using Jalvanor.Constants;

namespace Jalvanor.DeviceCommunication.NBM
{
    /// <summary>
    /// Reply layout: "product","serial","part number",device type,firmware version,calibration date,
    /// calibration due date, then one quoted field per option. Dates are dd.MM.yy.
    /// </summary>
    public class CDeviceInfoRespRM2 : CResponse
    {
        #region Constructor
        public CDeviceInfoRespRM2(ResponseHandlerDelegate ResponseHandler, CCommand Cmd) : base(ResponseHandler, Cmd)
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
                // Seven fixed fields must come before the options; a reply with exactly seven
                // yields an empty Options array, and one with nine yields two options taken from
                // indexes 7 and 8.
                if (astrResp.Length < 7)
                {
                    ParseErrorHandler();
                    return;
                }
                m_strProductName = CResponseHelper.GetUnmodifiedString(astrResp[0]);
                m_strSerialNumber = CResponseHelper.GetUnmodifiedString(astrResp[1]);
                m_strPartNumber = CResponseHelper.GetUnmodifiedString(astrResp[2]);
                // Enum.Parse is case-sensitive and also accepts a numeric string, so a digit field
                // maps to that enum value even if no named member has it.
                m_eDeviceType = (EnumDeviceTypes)Enum.Parse(typeof(EnumDeviceTypes), astrResp[3].Trim());
                // Version needs at least a major and a minor part, so "2.1" parses but a bare "2"
                // throws and ends in the catch.
                m_FirmwareVersion = new Version(astrResp[4].Trim());
                m_CalibrationDate = DateTime.ParseExact(astrResp[5].Trim(), "dd.MM.yy", DateTimeFormatInfo.InvariantInfo);
                m_CalibrationDueDate = DateTime.ParseExact(astrResp[6].Trim(), "dd.MM.yy", DateTimeFormatInfo.InvariantInfo);
                m_astrOptions = new string[astrResp.Length - 7];
                for (int i = 0; i < m_astrOptions.Length; i++)
                    m_astrOptions[i] = CResponseHelper.GetUnmodifiedString(astrResp[i + 7]);
            }
            catch
            {
                // Fields assigned before the failing conversion keep their new values; a bad
                // device type, for example, leaves product, serial and part number filled while
                // the rest keep their earlier values.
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

        public Version FirmwareVersionDevice
        {
            get { Parse(); return m_FirmwareVersion; }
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

        public string ProductName
        {
            get { Parse(); return m_strProductName; }
        }

        public EnumDeviceTypes DeviceType
        {
            get { Parse(); return m_eDeviceType; }
        }

        public string PartNumber
        {
            get { Parse(); return m_strPartNumber; }
        }

        public string[] Options
        {
            get { Parse(); return m_astrOptions; }
        }
        #endregion

        #region Private member
        private Version m_FirmwareVersion;
        private string m_strSerialNumber;
        private DateTime m_CalibrationDate;
        private DateTime m_CalibrationDueDate;
        private string m_strProductName;
        private EnumDeviceTypes m_eDeviceType;
        private string m_strPartNumber;
        private string[] m_astrOptions = new string[0];
        #endregion
    }
}
