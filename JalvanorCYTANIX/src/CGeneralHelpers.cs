using System;
using System.Linq;
using Jalvanor.Constants.NBM;
using Jalvanor.Datasets.NBM;

namespace Jalvanor.CYTANIX
{
    /// <summary>
    /// Builds display text for stored measurement-record headers: parameter names, parameter values
    /// and durations as hh:mm:ss.
    /// </summary>
    public static class CGeneralHelpers
    {
        #region Fill Array of Header Parameter Names

        /// <summary>
        /// this Method fills the Header Parameter Names Array from the default array strings
        /// </summary>
        public static void FillArrayParamNames()
        {
            // The out value is not used here; teNBM.NONE is passed because the type does not
            // change which names are filled.
            bool bChange;
            FillArrayParamNames(teNBM.NONE, out bChange);
        }

        /// <summary>
        /// this Method fills the Header Parameter Names Array from the dataset strings, if this arrays are null
        /// </summary>
        /// <param name="Dataset">teNBM.HST</param>
        public static void FillArrayParamNames(CDataset Dataset)
        {
            bool bChange;
            FillArrayParamNames(Dataset.DatasetHeader.DatasetType, out bChange);
        }

        /// <summary>
        /// this Method fills the Header Parameter Names Array from the Dataset strings, if this arrays are null
        /// </summary>
        /// <param name="Dataset">teNBM.HST</param>
        public static void FillArrayParamNames(CDataset Dataset, out bool bChange)
        {
            FillArrayParamNames(Dataset.DatasetHeader.DatasetType, out bChange);
        }

        /// <summary>
        /// this Method fills the Header Parameter Names Array from the Dataset strings, if this arrays are null
        /// </summary>
        /// <param name="eDatasetType">teNBM.HST, teNBM.PRX, teNBM.PSP</param>
        public static void FillArrayParamNames(teNBM eDatasetType, out bool bChange)
        {
            // bChange is always true, whatever the dataset type and whether or not the names were
            // already filled.
            bChange = true;
            // The names are built only once; later calls leave both arrays as they are, so an edit
            // to the list only takes effect after a restart.
            if (astrParamNames == null)
            {
                // Nine names, in the same order as the nine entries FillArrayParamValues returns,
                // so index i of one labels index i of the other.
                astrParamNamesRM2 = new string[] {   "Number of Sub Indices",
                                                      "Storing Date",
                                                      "Storing Time",
                                                      "Model",
                                                      "Part Number",
                                                      "Serial Number",
                                                      "Cal Date",
                                                      "Standard",
                                                      "Period [hh:mm:ss]"};
                // Both fields refer to the same array instance, so a change through one shows
                // through the other.
                astrParamNames = astrParamNamesRM2;
            }
        }

        /// <summary>
        /// This method fills the dataset Header Parameters in a string array.
        /// </summary>
        /// <param name="Dataset">CDataset</param>
        /// <returns>string[]</returns>
        /// <example>string[] = CGeneralHelpers.FillArrayParamValues(Dataset);</example>
        public static string[] FillArrayParamValues(CDataset Dataset)
        {
            CDatasetHeader DHeader = Dataset.DatasetHeader;
            // A direct cast, so a header that is not a CDatasetHeaderHST_RM2 throws
            // InvalidCastException before any value is filled.
            var dh = (CDatasetHeaderHST_RM2)DHeader;
            // default product name
            string sProductName = "RadMan 2";
            // string section
            string[] ret = new string[9];
            // Fill Output string array
            ret[0] = Dataset.CountSubDataset.ToString();
            ret[1] = DHeader.StoringDateTime.ToString(CApplicationSettings.DateFormat, CSharedObjects.DateTimeFormatInfo);
            ret[2] = DHeader.StoringDateTime.ToString(CApplicationSettings.TimeFormat, CSharedObjects.DateTimeFormatInfo);
            ret[3] = sProductName;
            ret[4] = DHeader.PartNumber;
            ret[5] = DHeader.ProbeSerialNumber;
            ret[6] = DHeader.DeviceCalDueDate.ToString(CApplicationSettings.DateFormat, CSharedObjects.DateTimeFormatInfo);
            ret[7] = DHeader.StandardName;
            ret[8] = "";

            // Only RadMan 2 headers get the device type suffix and a period; for any other header
            // ret[3] stays "RadMan 2" and ret[8] stays empty.
            if (DHeader.DeviceProductName.Contains("RADMAN2"))
            {
                // A stored type whose name contains "None" is replaced by the type of the meter
                // now connected, so the text depends on the live connection and not only on the
                // record.
                if (dh.DeviceType.ToString().Contains("None"))
                    sProductName += CSharedObjects.ConnectedDeviceType;
                else
                    sProductName += dh.DeviceType.ToString();
                ret[3] = sProductName;

                // The result is in seconds. With 300 progress ticks at a SampleRate of 2, it gives
                // 150 s. A zero SampleRate with zero progress gives NaN, which GetPeriodAsString
                // treats as 0.
                double dTimeSinceLastSubDataset = (double)dh.TimeProgressCurrentSegment / (double)dh.SampleRate;

                ret[8] = GetPeriodAsString(dh.HistoryTimeScale, Dataset.CountSubDataset, dTimeSinceLastSubDataset);
            }

            // When the data comes from a live measurement, the current date and time replace the
            // stored storing time.
            if (DataSource.Contains("Measurement"))
            {
                ret[1] = DateTime.Today.Date.ToShortDateString();
                ret[2] = DateTime.Now.ToLongTimeString();
            }

            // This check runs last, so it overrides the values set above. Slot 5, labelled as the
            // serial number, receives the meter's calibration date, and the standard and period
            // slots are set to a single space.
            if (ret[7].Contains("SensorSN"))
            {
                ret[5] = CSharedObjects.ConnectedDeviceCalibrationDate.ToString(CApplicationSettings.DateFormat, CSharedObjects.DateTimeFormatInfo);
                ret[7] = " ";
                ret[8] = " ";
            }

            return ret;
        }

        /// <summary>
        /// This method adds the History TimeScale to the stop time and return this value in a string.
        /// </summary>
        /// <param name="HistoryTimeScale">int</param>
        /// <param name="CountSubDataset">int</param>
        /// <param name="Offset">double</param>
        /// <returns>string</returns>
        public static string GetPeriodAsString(int HistoryTimeScale, int CountSubDataset, double Offset)
        {
            if (Double.IsNaN(Offset)) Offset = 0;
            // Each step beyond the first counts HistoryTimeScale/120 minutes, and Offset is added
            // in seconds. For example, scale 60, 11 sub-datasets and an offset of 15 give
            // 60*60*10/120 + 15 = 315 s, shown as 00:05:15. With CountSubDataset = 0 the result
            // can be negative.
            int iSeconds = Convert.ToInt32(HistoryTimeScale * 60d * (CountSubDataset - 1) / 120d + Offset);
            int iHours = iSeconds / 3600;
            iSeconds %= 3600;
            int iMins = iSeconds / 60;
            iSeconds %= 60;

            string ss = iSeconds.ToString();
            string mm = iMins.ToString();
            string hh = iHours.ToString();

            // Each field is padded to at least two digits, while hours can grow past two digits. A
            // negative total gives texts such as "0-1" because the minus value is below 10.
            if (iHours < 10) hh = hh.Insert(0, "0");
            if (iMins < 10) mm = mm.Insert(0, "0");
            if (iSeconds < 10) ss = ss.Insert(0, "0");

            return hh + ":" + mm + ":" + ss;
        }

        /// <summary>
        /// This method changes the double Time in a string.
        /// </summary>
        /// <param name="timeSeconds">double</param>
        /// <returns>string</returns>
        public static string GetDoubleSecondsAsString(double timeSeconds)
        {
            // Convert.ToInt32 rounds to the nearest even number at .5, so 2.5 s becomes 2, and it
            // throws for NaN or values beyond the int range.
            int iSeconds = Convert.ToInt32(timeSeconds);
            int iHours = iSeconds / 3600;
            iSeconds %= 3600;
            int iMins = iSeconds / 60;
            iSeconds %= 60;

            string ss = iSeconds.ToString();
            string mm = iMins.ToString();
            string hh = iHours.ToString();

            if (iHours < 10) hh = hh.Insert(0, "0");
            if (iMins < 10) mm = mm.Insert(0, "0");
            if (iSeconds < 10) ss = ss.Insert(0, "0");

            return hh + ":" + mm + ":" + ss;
        }

        /// <summary>
        /// This method fills the dataset Header Parameters in a string array.
        /// </summary>
        /// <param name="Dataset">CDataset</param>
        /// <returns>string[]</returns>
        /// <example>string[] = CGeneralHelpers.FillArrayParamValuesForEHP(Dataset);</example>
        public static string[] FillArrayParamValuesForEHP(CDataset Dataset)
        {
            #region define header string array
            // The 28 slots follow the column keys written beside each entry; slots that do not
            // apply to the dataset type keep "-".
            CDatasetHeader DHeader = Dataset.DatasetHeader;
            string[] ret = new string[]{  "LOW FREQUENCY (EHP-50)", // D_Unit
											 Dataset.CountSubDataset.ToString(), // PD_SubDatasetNr
											 DHeader.StoringDateTime.ToString(CApplicationSettings.DateFormat, CSharedObjects.DateTimeFormatInfo), // M_DateBegin
											 DHeader.StoringDateTime.ToString(CApplicationSettings.TimeFormat, CSharedObjects.DateTimeFormatInfo), // M_TimeBegin
											 DHeader.DatasetType.ToString(), // M_Type
											 string.Empty, // PD_CommentType
											 DHeader.DatasetFineType.ToString(), // DF_Type
											 DHeader.GPSFlag.ToString(),  // GPS_Flag
											 DHeader.DeviceProductName, // D_Name
											 DHeader.DeviceSerialNumber, // D_SerialNumber
											 DHeader.DeviceCalDueDate.ToString(CApplicationSettings.DateFormat, CSharedObjects.DateTimeFormatInfo), // D_CalibrationDate
											 DHeader.ProbeProductName, // P_Name
											 DHeader.ProbeSerialNumber, // P_SerialNumber
											 DHeader.ProbeCalDueDate.ToString(CApplicationSettings.DateFormat, CSharedObjects.DateTimeFormatInfo), // P_CalibrationDate
											 DHeader.ProbeConnectionType.ToString(), // P_ConnectionType   						 
											 DHeader.StandardID.ToString(), // S_ID   						 
											 DHeader.StandardName, // S_name   						 
											 "-", // RS_ResultType   						 
											 "-", // LFT_TimerInterval   						 
											 "-", // LFT_TimerDuration   						 
											 "-", // history time scale
											 "-", // history timer duration
											 "-", // AvgSamples   						 
											 "-", // AvgSamplesProgress 
											 "-", // wideband / highest peak
											 "-", // EHPSpanSetting
											 "-", // EHPFieldType
											 "-"}; // WPK_AxisWPeakMethod

            // don't translate
            if (Dataset.VoiceComment == null)
                ret[5] = teNBM.NO.ToString(); // PD_CommentType
            else
                ret[5] = teNBM.YES.ToString();  // PD_CommentType


            // Slot 24 is translated display text, unlike the untranslated yes/no in slot 5.
            if (DHeader.FreqMode == teNBM.HIGHESTPEAK)
                ret[24] = CDictionary.GetDictionaryEntry("ColumnDSValuesHighestPeak"); // Wideband
            else
                ret[24] = CDictionary.GetDictionaryEntry("ColumnDSValuesWideband"); // Wideband

            ret[25] = CSharedObjects.EHPSpanToString(DHeader.Span);
            ret[26] = CSharedObjects.EHPFieldTypToString(DHeader.FieldTyp);

            #endregion define header string array

            // Only the single-shot types LFS and LST force the sub-dataset count to "1".
            if (DHeader.DatasetType == teNBM.LFS)
            {	// LFS
                CDatasetHeaderLFS DHeaderLFS = (CDatasetHeaderLFS)DHeader;
                ret[1] = "1";
                ret[17] = DHeaderLFS.ResultType.ToString(); // value for LFS,LFT
                ret[22] = DHeaderLFS.AvgSamples.ToString();
                ret[23] = DHeaderLFS.AvgSamplesProgress.ToString();
            }
            else if (DHeader.DatasetType == teNBM.LFP)
            {	// LFST
                CDatasetHeaderLFST DHeaderLFST = (CDatasetHeaderLFST)DHeader;				
                ret[1] = "1";
                ret[17] = DHeaderLFST.ResultType.ToString(); // value for LFS,LFT
                ret[22] = DHeaderLFST.AvgSamples.ToString();
                ret[23] = DHeaderLFST.AvgSamplesProgress.ToString();
            }
            else if (DHeader.DatasetType == teNBM.LFM)
            {	// LFM
                CDatasetHeaderLFM DHeaderLFM = (CDatasetHeaderLFM)DHeader;
                ret[22] = DHeaderLFM.AvgSamples.ToString();
                ret[23] = DHeaderLFM.AvgSamplesProgress.ToString();
            }
            else if (DHeader.DatasetType == teNBM.LFT)
            {	// LFT
                CDatasetHeaderLFT DHeaderLFT = (CDatasetHeaderLFT)DHeader;
                ret[18] = DHeaderLFT.TimerInterval.ToString() + " sec";
				// Days are folded into hours so that durations of 24 h or more keep their length,
				// for example 1 day 2 h 5 min is shown as 26:05:00.
				int iHour = DHeaderLFT.TimerDuration.Days*24;
                iHour += DHeaderLFT.TimerDuration.Hours;
                ret[19] = String.Format("{0:D2}:{1:D2}:{2:D2}", iHour, DHeaderLFT.TimerDuration.Minutes, DHeaderLFT.TimerDuration.Seconds);
            }
            // wideband power RM2
            if (DHeader.DatasetType == teNBM.WPV)
            {
                // WPV and WPH are checked in a separate chain from the LF types, so every non-WP
                // type, LF types included, ends with slot 27 set to not_available.
                CDatasetHeaderWPV DHeaderWPV = (CDatasetHeaderWPV)DHeader;
                ret[17] = DHeaderWPV.ResultType.ToString();
                ret[27] = DHeaderWPV.AxisWPeakMethod.ToString();
            }
            // wideband history RM2
            else if (DHeader.DatasetType == teNBM.WPH)
            {
                CDatasetHeaderWPH DHeaderWPH = (CDatasetHeaderWPH)DHeader;
                ret[17] = DHeaderWPH.ResultType.ToString();
                ret[20] = DHeaderWPH.HistoryTimeScaleWPeakMethod + " s"; // time of 1 SubDataset
                // Shows progress ticks times seconds per tick, for example 300 * 0.5 sec at a
                // SampleRate of 2.
                ret[21] = string.Format(CSharedObjects.NumberFormatInfo, "{0:D} * {1:0.##} sec",
                    DHeaderWPH.TimeProgressCurrentSegment, 1.0f / DHeaderWPH.SampleRate); // timer duration 
                ret[27] = DHeaderWPH.AxisWPeakMethod.ToString();
            }
            else
            {    // defaul not avalaible
                ret[27] = teNBM.not_available.ToString();
            }

            return ret;
        } 
        #endregion Fill Array of Header Parameter Names

        #region Field member

        // default array for dataset Header Parameter Names
        public static string[] astrParamNames = null;
        public static string[] astrParamNamesRM2 = null;

        /// <summary>
        /// Read by FillArrayParamValues; any value containing "Measurement" switches the shown date
        /// and time to now.
        /// </summary>
        public static string DataSource = " ";

        #endregion Field member

    }
}
