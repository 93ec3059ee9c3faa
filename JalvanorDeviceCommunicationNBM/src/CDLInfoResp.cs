/*
 * Parses a dataset info reply of at least five comma-separated fields: record count, storing date,
 * storing time, dataset type and a voice comment flag. Every property runs Parse lazily, and only
 * success is cached in m_fParsed. On failure ParseErrorHandler is called, and the properties
 * return the fields' defaults or whatever values were set before the failing field.
 */
using System;
using System.IO.Ports;
using Jalvanor.Constants.NBM;
using Jalvanor.Datasets.NBM;
using System.Globalization;

namespace Jalvanor.DeviceCommunication.NBM
{
    public class CDLInfoResp : CResponse
    {
        int m_nNoOfSubDatasets;

        DateTime m_StoringDateTime;

        teNBM m_eDatasetType;

        teNBM m_eVoiceCommentAvailable;
        public float ftest;

        public CDLInfoResp(ResponseHandlerDelegate ResponseHandler, CCommand Cmd)
            : base(ResponseHandler, Cmd)
        {
        }

        private void Parse()
        {
            if (m_fParsed)
                return;

            char[] sep = new char[] { ',' };

            try
            {
                string[] InfoStrings = m_strResp.Split(sep);
                if (InfoStrings.Length < 5)
                {
                    ParseErrorHandler();
                    return;
                }

                // Int32.Parse accepts surrounding whitespace, so this field needs no Trim.
                m_nNoOfSubDatasets = Int32.Parse(InfoStrings[0]);

                string sDateTime = InfoStrings[1].Trim() + " " + InfoStrings[2].Trim();
                m_StoringDateTime =
                     DateTime.ParseExact(sDateTime, "dd.MM.yy HH:mm:ss",
                                         DateTimeFormatInfo.InvariantInfo);
                string sType = InfoStrings[3].Trim();
                // Type text containing LF% maps to LF_SWEPT_MOD and text containing HST maps to
                // HRM. Any other text goes to Enum.Parse, which throws on an unknown name, and the
                // catch reports that.
                if (sType.Contains("LF%"))// = {LF%Swept}
                    m_eDatasetType = teNBM.LF_SWEPT_MOD;
                else if (sType.Contains("HST"))// = {HST_RM2}
                {
                    sType = teNBM.HRM.ToString();
                    m_eDatasetType = (teNBM)Enum.Parse(typeof(teNBM), sType);
                }
                else
                {
                    m_eDatasetType = (teNBM)Enum.Parse(
                    typeof(teNBM),
                    InfoStrings[3].Trim());
                }

                // Only these fourteen types pass. Any other value, including an undefined number
                // that Enum.Parse accepts, is reported as a parse error.
                if (m_eDatasetType != teNBM.PDV &&
                    m_eDatasetType != teNBM.DUAL_OVERFIELD &&
                    m_eDatasetType != teNBM.HRM &&
                    m_eDatasetType != teNBM.RFMapping_Default &&
                    m_eDatasetType != teNBM.MM &&
                    m_eDatasetType != teNBM.MinMax &&
                    m_eDatasetType != teNBM.DETECTORMINMAX &&
                    m_eDatasetType != teNBM.LiveMode &&
                    m_eDatasetType != teNBM.LF_SWEPT_MOD &&
                    m_eDatasetType != teNBM.HFSCANNER_RM2 &&

                    m_eDatasetType != teNBM.LF_SWEPT_EXT &&
                    m_eDatasetType != teNBM.HFSCANNER_RM2Map &&

                     m_eDatasetType != teNBM.LiveModeSession &&
                    m_eDatasetType != teNBM.LiveModeSessionRM2)
                {
                    ParseErrorHandler();
                    return;
                }

                m_eVoiceCommentAvailable = (teNBM)Enum.Parse(
                     typeof(teNBM),
                     InfoStrings[4].Trim());

                if (m_eVoiceCommentAvailable != teNBM.COMMENT &&
                    m_eVoiceCommentAvailable != teNBM.NO_COMMENT)
                {
                    ParseErrorHandler();
                    return;
                }

            }
            catch
            {
                ParseErrorHandler();
                return;
            }

            m_fParsed = true;
        }

        public Boolean IsDatasetCorrupt
        {
            get { return ((m_strResp.Trim()).EndsWith("408")); }
        }

        #region properties
        public Boolean SuccessfullyParsed
        {
            get
            {
                Parse();
                return m_fParsed;
            }
        }

        public int NoOfSubDatasets
        {
            get
            {
                Parse();
                // The raw count is not returned as is: it passes through
                // CDataset.GetCountSubDatasets together with the parsed type.
                return CDataset.GetCountSubDatasets(m_nNoOfSubDatasets, m_eDatasetType);
            }
        }

        public DateTime StoringDateTime
        {
            get
            {
                Parse();
                return m_StoringDateTime;
            }
        }

        public teNBM DatasetType
        {
            get
            {
                Parse();
                return m_eDatasetType;
            }
        }

        public teNBM VoiceCommentAvailable
        {
            get
            {
                Parse();
                return m_eVoiceCommentAvailable;
            }
        }
        #endregion
    }
}
