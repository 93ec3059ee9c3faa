/*
 * Parses a device reply that holds a stored HST-type dataset into a CDataset of timed E and H
 * records. Parse splits the comma-separated reply, trims each field, checks the type field and
 * hands the fields to ParseHST. ParseHST reads the header through ParseCommonHeaderPart and then
 * reads the records. ParseCommonHeaderPart stores the announced record count in m_countSubs, and
 * ParseHST later compares it with the number of records it read.
 */
using System;
using System.Collections.Generic;
using Jalvanor.Constants.NBM;
using Jalvanor.Datasets.NBM;
using System.Globalization;
using System.Diagnostics;

namespace Jalvanor.DeviceCommunication.NBM
{
    public class CDLDatasetRespRM2 : CResponse
    {
        private CDataset m_Dataset;
        /// <summary>
        /// Record count from the first reply field. ParseCommonHeaderPart sets it and ParseHST
        /// reads it, so the header must be parsed first.
        /// </summary>
        private int m_countSubs;
        private const int m_IdxDatasetType = 3;
        public CDLDatasetRespRM2(ResponseHandlerDelegate ResponseHandler, CCommand Cmd)
            : base(ResponseHandler, Cmd)
        {
        }

        /// <summary>
        /// Reads the header fields at indexes 0 to 6 and returns 7, the index of the first record
        /// field. Field 3, which Parse checks for the dataset type, is skipped here.
        /// </summary>
        private int ParseCommonHeaderPart(string[] astrValues,
            ref CDatasetHeaderHST_RM2 DSHeader)
        {
            int idx = 0;
            m_countSubs = Int32.Parse(astrValues[idx++]);
            // Date and time arrive as two fields and are joined with a space to match the fixed
            // pattern. The invariant culture keeps the result independent of the machine's locale,
            // and a mismatch throws, which the catch in Parse reports.
            DSHeader.StoringDateTime =
                        DateTime.ParseExact((astrValues[idx++] + " " + astrValues[idx++]),
                                    "dd.MM.yy HH:mm:ss", DateTimeFormatInfo.InvariantInfo);
            idx++; //Dump time not used any more
            DSHeader.DatasetFineType = (teNBM)Enum.Parse(typeof(teNBM), astrValues[idx++]);
            DSHeader.StandardName = CResponseHelper.GetUnmodifiedString(astrValues[idx++]);
            // The records are field strengths in V/m (E) and A/m (H).
            DSHeader.Unit = DSHeader.FirstDisplayUnit = teNBM.Nbm_V2_m2;
            DSHeader.AutoZeroInterval = "";

            int avgTime = Convert.ToInt32(astrValues[idx++]);
            DSHeader.AvgTime = avgTime;
            // Integer arithmetic: an average time of 6 gives 6 * 120 / 60 = 12, so the scale is
            // twice the average time.
            DSHeader.HistoryTimeScale = avgTime * 120 / 60;

            return idx;
        }

        /// <summary>
        /// After the header, records of eight fields each are read until the fields run out. A
        /// partial last record indexes past the array and throws, which Parse turns into a parse
        /// error.
        /// </summary>
        private CDataset ParseHST(string[] astrValues)
        {
            CDatasetHeaderHST_RM2 DSHeader = new CDatasetHeaderHST_RM2();
            int idx = ParseCommonHeaderPart(astrValues, ref DSHeader);
            DSHeader.SampleRate = 1;

            int iLength = astrValues.Length;

            CSubDatasetHST_RM2 SubDS;
            List<CSubDataset> lstSubDatasets = new List<CSubDataset>();

            // Records are read only when more than one is announced. With a count of 0 or 1 any
            // trailing fields are ignored and the dataset has no records.
            if (m_countSubs > 1)
            {
                while (idx < iLength)
                {
                    SubDS = new CSubDatasetHST_RM2();
                    long Time1970 = 0;
                    Time1970 = Convert.ToInt64(astrValues[idx++]);

                    DateTime dtStart = new DateTime(1970, 1, 1, 0, 0, 0, 0);
                    dtStart = dtStart.AddSeconds(Time1970);
                    SubDS.TimeStamp = dtStart;

                    SubDS.OverloadE = (teNBM)Enum.Parse(typeof(teNBM), astrValues[idx++]);


                    // Raw readings are scaled by 5/512, so a raw 1024 becomes 1024 * 5 / 512 = 10.
                    // The float multiply comes first, so no integer division truncates the value.
                    SubDS.RssE_Min = Single.Parse(astrValues[idx++], NumberFormatInfo.InvariantInfo) * 5f / 512;
                    SubDS.RssE_Avg = Single.Parse(astrValues[idx++], NumberFormatInfo.InvariantInfo) * 5f / 512;
                    SubDS.RssE_Max = Single.Parse(astrValues[idx++], NumberFormatInfo.InvariantInfo) * 5f / 512;

                    SubDS.OverloadH = (teNBM)Enum.Parse(typeof(teNBM), astrValues[idx++]);

                    SubDS.RssH_Min = Single.Parse(astrValues[idx++], NumberFormatInfo.InvariantInfo) * 5f / 512;
                    SubDS.RssH_Avg = Single.Parse(astrValues[idx++], NumberFormatInfo.InvariantInfo) * 5f / 512;
                    SubDS.RssH_Max = Single.Parse(astrValues[idx++], NumberFormatInfo.InvariantInfo) * 5f / 512;

                    lstSubDatasets.Add(SubDS);
                }
            }

            // Duration runs from the first to the last timestamp. With records at 0, 60 and 90
            // seconds it is 90, and the gap between the last two records, 30, becomes
            // TimeProgressCurrentSegment, truncated to whole seconds.
            if (lstSubDatasets.Count > 0)
            {

                DateTime dtEnd = (lstSubDatasets[0] as CSubDatasetHST_RM2).TimeStamp;
                TimeSpan spanDuration =
                    (lstSubDatasets[lstSubDatasets.Count - 1] as CSubDatasetHST_RM2).TimeStamp -
                    dtEnd;

                DSHeader.Duration = spanDuration.TotalSeconds;

                if (lstSubDatasets.Count > 1)
                {
                    dtEnd = (lstSubDatasets[lstSubDatasets.Count - 2] as CSubDatasetHST_RM2).TimeStamp;
                    spanDuration =
                        (lstSubDatasets[lstSubDatasets.Count - 1] as CSubDatasetHST_RM2).TimeStamp -
                        dtEnd;

                    DSHeader.TimeProgressCurrentSegment = (Int32)spanDuration.TotalSeconds;
                }

            }

            // A record count that differs from the announced one yields null, and Parse checks for
            // that null.
            if (m_countSubs > 1 && lstSubDatasets.Count != m_countSubs)
            {
                Trace.WriteLine("0118");
                Trace.Flush();
                ParseErrorHandler();
                return null;
            }

            return new CDataset(DSHeader, lstSubDatasets);
        }

         /// <summary>
         /// Needs at least nine fields. A type field without HST leaves the type at NO_COMMENT and
         /// fails, and any exception thrown while parsing is reported through ParseErrorHandler.
         /// </summary>
         private void Parse()
        {
            if (m_fParsed)
                return;

            string[] sValues = CResponseHelper.ModifyStringsInResponse(m_strResp).Split(new char[] { ',' });
            for (int idx = 0; idx < sValues.Length; ++idx)
                sValues[idx] = sValues[idx].Trim();
            if (sValues.Length >= 9)
            {
                try
                {
                    teNBM eDatasetType = teNBM.NO_COMMENT;
                    if (sValues[m_IdxDatasetType].Trim().Contains("HST")) // ={HST_RM2}
                    {
                        sValues[m_IdxDatasetType] = teNBM.HRM.ToString();
                        eDatasetType = (teNBM)Enum.Parse(typeof(teNBM), sValues[m_IdxDatasetType]);
                    }
                    if (eDatasetType == teNBM.HRM)
                    {
                        m_Dataset = ParseHST(sValues);
                        // A record-count mismatch gave no dataset and was already reported.
                        if (m_Dataset == null)
                            return;
                    }
                    else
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

                // Set only after a dataset was built. On failure the flag stays false, so each
                // later property read parses again and reports the error again.
                m_fParsed = true;
                return;
            }

            ParseErrorHandler();
        }

        #region properties
        public Boolean IsDatasetCorrupt
        {
            get { return ((m_strResp.Trim()).EndsWith("\r408")); }
        }

        public Boolean SuccessfullyParsed
        {
            get
            {
                Parse();
                return m_fParsed;
            }
        }

        public CDataset Dataset
        {
            get
            {
                Parse();
                return m_Dataset;
            }
        }
        #endregion
    }

}
