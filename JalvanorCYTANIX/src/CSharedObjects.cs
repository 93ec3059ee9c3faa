/*
 * Shared static state and conversion helpers for a field-measurement application. Fields hold the
 * connected device and probe, the loaded standards and the culture settings, and static events let
 * any caller notify subscribers through the On... methods and the write-only properties. A reading
 * is converted by UnitConversion or UnitConversionEHP through a common intermediate quantity.
 * GetPercentOfStnd then divides it by the squared reference level from GetErefStnd or GetHrefStnd,
 * and the string formatters produce the text. Three delegate fields start on the normal-view
 * formatters and can be pointed at the export variants, so the same callers produce either display
 * text with units or bare export numbers.
 */
using System;
using Jalvanor.Standard.NBM;
using Jalvanor.Constants.NBM;
using Jalvanor.DeviceCommunication.NBM;
using Jalvanor.DatasetArchive.NBM;

namespace Jalvanor.CYTANIX
{
    /// <summary>
    /// All members are static, so every value here is process-wide and shared by all callers with
    /// no locking in the shown code, and any reassignment is seen everywhere at once.
    /// </summary>
    public static class CSharedObjects
    {
        #region Delegates
        /// <summary>
        /// Signature of the EHP frequency formatter held in FreqToVariableTriadStringEHP; the span
        /// argument decides between Hz and kHz output.
        /// </summary>
        public delegate string FreqToVariableTriadStringEHPDelegate(teNBM eEHPSpan, float Freq);
        /// <summary>
        /// Signature of the value formatter held in TriadValueToString; Unit picks the layout and
        /// ResultFormat can ask for the fixed view.
        /// </summary>
        public delegate string TriadValueToStringDelegate(double Value, teNBM Unit, teNBM ResultFormat);
        public delegate string PercentValueToStringDelegate(double Value);
        #endregion Delegates
        //#####################################################################
        #region Variables
        public static System.Globalization.DateTimeFormatInfo DateTimeFormatInfo;
        /// <summary>
        /// Culture data passed to most numeric ToString calls in this class; while it is null, .NET
        /// falls back to the current culture, so decimal separators follow the machine until this
        /// is assigned.
        /// </summary>
        public static System.Globalization.NumberFormatInfo NumberFormatInfo;
        public static Version AppVersion;
        public static string AppVersionExt = string.Empty;
        public static string SafetyStandardsPath = string.Empty;
        public static byte[] SafetyStandardsMD5 = null;
        public static string FirmwarePartNumber = "Jalvanor FW P/N"; // tmp, not localized yet 
        public static string FallBackLanguage = "English";
        public static string AutoScanString = "Auto Scan";
        // max Batt capacity of connected device, 99% or 90%
        public static int BatteryCap = 99;
        // to hide excel or word in file menu
        public static bool IsExcelAvailable = false;
        public static bool IsWordAvailable = false;
        // temporary storage place for player files, to prevent a lot of file creation
        public static string TempSoundPath;
        // for accessing the print settings to use in a custom print dialog
        public static System.Drawing.Printing.PrinterSettings PrinterSettings = new System.Drawing.Printing.PrinterSettings();
        // switchable formatting functions (normal view / export view)
        public static FreqToVariableTriadStringEHPDelegate FreqToVariableTriadStringEHP = new FreqToVariableTriadStringEHPDelegate(FreqToVariableTriadStringNormalEHP);
        /// <summary>
        /// The formatter delegates start on the normal-view functions. Assigning
        /// TriadValueExportToString, PercentValueExportToString or
        /// FreqToVariableTriadStringExportEHP switches every call made through them to bare numbers
        /// without unit text, including the calls in GetPercentOfStndString and
        /// GetFieldStrengthFromPercentString.
        /// </summary>
        public static TriadValueToStringDelegate TriadValueToString = new TriadValueToStringDelegate(TriadValueNormalToString);
        public static PercentValueToStringDelegate PercentValueToString = new PercentValueToStringDelegate(PercentValueNormalToString);
        #endregion Variables
        //#####################################################################
        #region Device Properties
        public static CCommunicationManager CommManager;
        public static CDatasetArchive DatasetArchive;
        /// <summary>
        /// Starts as an empty string rather than null because the ConnectedDeviceIs... properties
        /// call Contains on it; assigning null would make those properties throw a
        /// NullReferenceException.
        /// </summary>
        public static string ConnectedDevicePartNumber = string.Empty;
        public static string ConnectedDeviceSerialNumber;
        public static string ConnectedDeviceProductName = string.Empty;
        public static teNBM ConnectedDeviceDataSetFineType;
        public static DateTime ConnectedDeviceCalibrationDate;
        public static DateTime ConnectedDeviceCalDueDate;
        public static System.Version ConnectedDeviceFWVersion;
        public static System.Version ConnectedDeviceFWUpdaterVersion;
        public static Constants.EnumDeviceTypes ConnectedDeviceType;
        public static string[] ConnectedDeviceOptions;
        public static string ConnectedProbeProductName;
        public static string ConnectedProbeSerialNumber;
        public static DateTime ConnectedProbeCalibrationDate;
        public static DateTime ConnectedProbeCalDueDate;
        public static teNBM ConnectedProbeFieldType;
        public static float ConnectedProbeLowerFreqLimitA;
        public static float ConnectedProbeUpperFreqLimitA;
        public static float ConnectedProbeLowerFreqLimitB;
        public static float ConnectedProbeUpperFreqLimitB;
        public static teNBM ConnectedProbeShaped;
        public static string ConnectedProbeStandardName;


        /// <summary>
        /// Searched before UserStandards by GetSafetyOrUserStnd, so a safety standard shadows a
        /// user standard with the same name.
        /// </summary>
        public static CStandard[] SafetyStandards;

        /// <summary>
        /// Backing store for UserStandards; assign through the property so that subscribers are
        /// notified.
        /// </summary>
        private static CStandard[] m_UserStandards;
        public static CStandard[] UserStandards
        {
            get { return m_UserStandards; }
            // Every assignment raises UserStandardsChanged with EventArgs.Empty, even when the
            // same array or null is assigned again; changing elements inside the array raises
            // nothing.
            set 
            {
                m_UserStandards = value;
                if (UserStandardsChanged != null)
                    UserStandardsChanged(EventArgs.Empty);
            }
        }

        public static string[] AvailableLanguages;

        // to control the time of communication wait cursors
        public static bool CommSequenceStarted = false;
        public static event CommSequenceStartingDelegate CommSequenceStarting;
        /// <summary>
        /// Sets CommSequenceStarted before raising the event, so handlers and any later reader
        /// already see the sequence as running.
        /// </summary>
        public static void OnCommSequenceStarting()
        {
            CommSequenceStarted = true;
            if (CommSequenceStarting != null)
                CommSequenceStarting(EventArgs.Empty);
        }

        public static event CommSequenceEndedDelegate CommSequenceEnded;
        /// <summary>
        /// Clears the flag before notifying, in the same order as OnCommSequenceStarting. Calls are
        /// not counted, so a single ended call resets the flag even after several starts.
        /// </summary>
        public static void OnCommSequenceEnded()
        {
            CommSequenceStarted = false;
            if (CommSequenceEnded != null)
                CommSequenceEnded(EventArgs.Empty);
        }


        /// <summary>
        /// Raised only from the UserStandards setter in this class.
        /// </summary>
        public static event UserStandardsChangedDelegate UserStandardsChanged;
        public static event MainFormInitialCmdsFinishedDelegate MainFormInitialCmdsFinished;
        /// <summary>
        /// Like the other On... methods below, it does nothing when no handler is attached and
        /// passes the caller's EventArgs through unchanged.
        /// </summary>
        public static void OnMainFormInitialCmdsFinished(EventArgs e)
        {
            if (MainFormInitialCmdsFinished != null)
                MainFormInitialCmdsFinished(e);
        }

        public static event ZipExportClickedDelegate ZipExportClicked;
        public static void OnZipExportClicked(EventArgs e)
        {
            if (ZipExportClicked != null)
                ZipExportClicked(e);
        }

        public static event DateFormatChangedDelegate DateFormatChanged;
        public static void OnDateFormatChanged(EventArgs e)
        {
            if (DateFormatChanged != null)
                DateFormatChanged(e);
        }
        public static event TimeFormatChangedDelegate TimeFormatChanged;
        public static void OnTimeFormatChanged(EventArgs e)
        {
            if (TimeFormatChanged != null)
                TimeFormatChanged(e);
        }
        public static event GPSFormatChangedDelegate GPSFormatChanged;
        public static void OnGPSFormatChanged(EventArgs e)
        {
            if (GPSFormatChanged != null)
                GPSFormatChanged(e);
        }
        public static event GPSHeightChangedDelegate GPSHeightChanged;
        public static void OnGPSHeightChanged(EventArgs e)
        {
            if (GPSHeightChanged != null)
                GPSHeightChanged(e);
        }
        public static event PenSettingsChangedDelegate PenSettingsChanged;
        public static void OnPenSettingsChanged(EventArgs e)
        {
            if (PenSettingsChanged != null)
                PenSettingsChanged(e);
        }

        //#####################################################################
        #region DatasetArchive related properties to trigger the gui
        public static event DatasetArchiveInUseDelegate DatasetArchiveInUseChanged;
        /// <summary>
        /// Write-only: the value is stored nowhere and is only handed to DatasetArchiveInUseChanged
        /// subscribers. Assigning it is purely a notification, and the state cannot be read back
        /// here.
        /// </summary>
        public static bool DatasetArchiveInUse
        {
            set
            {
                if (DatasetArchiveInUseChanged != null)
                    DatasetArchiveInUseChanged(value);
            }
        }
        #endregion DatasetArchive related properties to trigger the gui

        //#####################################################################
        #region StatusLine related properties to trigger the gui
        public static event StatusLineMessageDelegate StatusLineMessageChanged;
        /// <summary>
        /// Write-only like DatasetArchiveInUse; each assignment forwards the text to subscribers
        /// and is dropped when nobody is subscribed.
        /// </summary>
        public static string StatusLineMessage
        {
            set
            {
                if (StatusLineMessageChanged != null)
                    StatusLineMessageChanged(value);
            }
        }

        public static event StatusLineProgressMarqueeModeDelegate StatusLineProgressMarqueeModeChanged;
        /// <summary>
        /// Write-only notification as well; the flag is passed to subscribers and not kept.
        /// </summary>
        public static bool StatusLineProgressMarqueeMode
        {
            set
            {
                if (StatusLineProgressMarqueeModeChanged != null)
                    StatusLineProgressMarqueeModeChanged(value);
            }
        }
        #endregion StatusLine related properties to trigger the gui

        public static bool ConnectedDeviceIsRM2
        {
            get
            {
                // Model checks are case-sensitive substring tests on the product name, so any name
                // containing the marker text matches; the other three properties work the same way
                // with their own markers.
                return (ConnectedDeviceProductName.Contains("RADMAN2"));
            }
        }

        public static bool ConnectedDeviceIs550
        {
            get
            {
                return (ConnectedDeviceProductName.Contains("NBM-550"));
            }
        }

        public static bool ConnectedDeviceIs520
        {
            get
            {
                return (ConnectedDeviceProductName.Contains("NBM-520"));
            }
        }

        public static bool ConnectedDeviceIs510
        {
            get
            {
                return (ConnectedDeviceProductName.Contains("NIM-510"));
            }
        }

        #endregion Device Properties
        //#####################################################################
        #region GetSafetyOrUser Standard
        public static CStandard GetSafetyOrUserStnd(string Name)
        {
            // Linear search by exact, case-sensitive name, first through the safety standards and
            // then the user standards, returning the first match. Null arrays are skipped, and
            // null is returned when nothing matches, so callers must handle null.
            if (SafetyStandards != null)
            {
                foreach (CStandard Standard in SafetyStandards)
                    if (Standard.StandardName == Name)
                        return Standard;
            }
            if (UserStandards != null)
            {
                foreach (CStandard Standard in UserStandards)
                    if (Standard.StandardName == Name)
                        return Standard;
            }
            return null;
        }
        #endregion GetSafetyOrUser Standard

        //#####################################################################
        #region GetEref-Functions
        public static float GetErefStnd(CStandard Standard, double Frequency)
        {
            int i;
            // Returns the electric reference level at Frequency from the standard's piecewise
            // segments. Segment i covers frequencies above the previous segment's end (above
            // EStartFrequency for the first) up to its own Frequency, and yields Value times
            // Frequency raised to Steepness. Example: Value 87 and Steepness -0.5 at 1e6 give 87 *
            // 0.001 = 0.087; a Steepness of 0 makes a segment a constant level.
            int iCount = Standard.EFieldSegmentsCount;

            // With no segments it writes a trace code and returns 1, which keeps the later
            // division in GetPercentOfStnd finite.
            if (iCount == 0)
            {
                System.Diagnostics.Trace.WriteLine("0061");
                System.Diagnostics.Trace.Flush();
                return 1;
            }
            // below first Emitxx-Out --> take first segment
            if (Frequency < Standard.EStartFrequency)
            {
                // Outside the covered range the level is clamped to the raw Value of the nearest
                // end segment, without the Steepness power that in-range frequencies receive.
                System.Diagnostics.Trace.WriteLine("0062");
                System.Diagnostics.Trace.Flush();
                return Standard.GetEFieldSegment(0).Value;
            }
            // above last Emitxx-Out --> take last segment
            if (Frequency > Standard.GetEFieldSegment(iCount - 1).Frequency)
            {
                System.Diagnostics.Trace.WriteLine("0063");
                System.Diagnostics.Trace.Flush();
                return Standard.GetEFieldSegment(iCount - 1).Value;
            }
            // The search relies on segments ordered by rising Frequency; it returns on the first
            // segment whose range (previous end, own end] contains the frequency.
            for (i = 0; i < iCount; i++)
            {
                if (i == 0)
                {
                    if (Frequency > Standard.EStartFrequency && Frequency <= Standard.GetEFieldSegment(i).Frequency)
                    {
                        return (float)(Standard.GetEFieldSegment(i).Value * Math.Pow(Frequency, Standard.GetEFieldSegment(i).Steepness));
                    }
                }
                else
                {
                    if (Frequency > Standard.GetEFieldSegment(i - 1).Frequency && Frequency <= Standard.GetEFieldSegment(i).Frequency)
                    {
                        return (float)(Standard.GetEFieldSegment(i).Value * Math.Pow(Frequency, Standard.GetEFieldSegment(i).Steepness));
                    }
                }
            }
            // Reached when no segment range contains the frequency; it logs a trace code and
            // returns 1.
            System.Diagnostics.Trace.WriteLine("0064");
            System.Diagnostics.Trace.Flush();
            return 1;
        }

        public static float GetHrefStnd(CStandard Standard, double Frequency)
        {
            int i;
            // Magnetic counterpart of GetErefStnd with the same clamping and segment rules,
            // reading HStartFrequency and the H segments; keep the two in step when changing
            // either one.
            int iCount = Standard.HFieldSegmentsCount;

            if (iCount == 0)
            {
                System.Diagnostics.Trace.WriteLine("0065");
                System.Diagnostics.Trace.Flush();
                return 1;
            }
            // below first Emitxx-Out --> take first segment
            if (Frequency < Standard.HStartFrequency)
            {
                System.Diagnostics.Trace.WriteLine("0066");
                System.Diagnostics.Trace.Flush();
                return Standard.GetHFieldSegment(0).Value;
            }
            // above last Emitxx-Out --> take last segment
            if (Frequency > Standard.GetHFieldSegment(iCount - 1).Frequency)
            {
                System.Diagnostics.Trace.WriteLine("0067");
                System.Diagnostics.Trace.Flush();
                return Standard.GetHFieldSegment(iCount - 1).Value;
            }
            for (i = 0; i < iCount; i++)
            {
                if (i == 0)
                {
                    if (Frequency > Standard.HStartFrequency && Frequency <= Standard.GetHFieldSegment(i).Frequency)
                    {
                        return (float)(Standard.GetHFieldSegment(i).Value * Math.Pow(Frequency, Standard.GetHFieldSegment(i).Steepness));
                    }
                }
                else
                {
                    if (Frequency > Standard.GetHFieldSegment(i - 1).Frequency && Frequency <= Standard.GetHFieldSegment(i).Frequency)
                    {
                        return (float)(Standard.GetHFieldSegment(i).Value * Math.Pow(Frequency, Standard.GetHFieldSegment(i).Steepness));
                    }
                }
            }
            System.Diagnostics.Trace.WriteLine("0068");
            System.Diagnostics.Trace.Flush();
            return 1;
        }
        #endregion GetErefFunctions

        //#####################################################################
        #region GetPercentOfStnd
        public static double GetPercentOfStnd(double Value, CStandard Standard, double Frequency, teNBM SourceUnit, teNBM FieldType)
        {
            // Converts the reading into the squared intermediate quantity and divides by the
            // squared reference level, so the percentage is taken on squared values. Example:
            // Value 30 with SourceUnit Nbm_V2_m2 becomes 900, and with a reference of 61 the
            // result is 100 * 900 / 3721, about 24.19. Field types other than E and H give 0.
            double Eref;
            double Percentvalue;
            if (FieldType == teNBM.E)
            {
                Eref = GetErefStnd(Standard, Frequency);
                Percentvalue = UnitConversion(Value, SourceUnit, teNBM.Nbm_EsqOrHsq);
                Percentvalue = (100 * Percentvalue) / Eref / Eref;
                return Percentvalue;
            }
            else if (FieldType == teNBM.H)
            {
                Eref = GetHrefStnd(Standard, Frequency);
                Percentvalue = UnitConversion(Value, SourceUnit, teNBM.Nbm_EsqOrHsq);
                Percentvalue = (100 * Percentvalue) / Eref / Eref;
                return Percentvalue;
            }
            return 0.0;
        }

        public static string GetPercentOfStndString(double Value, CStandard Standard, double Frequency, teNBM SourceUnit, teNBM FieldType)
        {
            // Only E and H get a number; any other field type returns the placeholder "-" without
            // calling the formatter. The number goes through the PercentValueToString delegate, so
            // the current view decides whether the unit text is appended.
            if (FieldType == teNBM.E || FieldType == teNBM.H)
            {
                double PercentValue = GetPercentOfStnd(Value, Standard, Frequency, SourceUnit, FieldType);
                return PercentValueToString(PercentValue);
            }
                return "-";
        }

        public static double GetPercentOfStnd(double Value, double Eref_E, double Eref_H, teNBM SourceUnit, teNBM FieldType)
        {
            double Percentvalue;
            // Overload for callers that already hold both reference levels, which saves the
            // segment lookup for each value; only the level matching FieldType is used. A zero
            // reference gives infinity or NaN rather than an exception, because the arithmetic is
            // done in double.
            if (FieldType == teNBM.E)
            {
                Percentvalue = UnitConversion(Value, SourceUnit, teNBM.Nbm_EsqOrHsq);
                Percentvalue = (100 * Percentvalue) / Eref_E / Eref_E;
                return Percentvalue;
            }
            else if (FieldType == teNBM.H)
            {
                Percentvalue = UnitConversion(Value, SourceUnit, teNBM.Nbm_EsqOrHsq);
                Percentvalue = (100 * Percentvalue) / Eref_H / Eref_H;
                return Percentvalue;
            }
            return 0.0;
        }

        public static string GetPercentOfStndString(double Value, double Eref_E, double Eref_H, teNBM SourceUnit, teNBM FieldType)
        {
            if (FieldType == teNBM.E || FieldType == teNBM.H)
            {
                // Mirrors the standard-based string overload, including the "-" placeholder for
                // other field types.
                double PercentValue = GetPercentOfStnd(Value, Eref_E, Eref_H, SourceUnit, FieldType);
                return PercentValueToString(PercentValue);
            }
            return "-";
        }
        #endregion GetPercentOfStnd

        //#####################################################################
        //#####################################################################
        //#####################################################################
        // This is not well done and very specific --> No centralized function for similar things 
        //  GetFieldStrengthFromPercentString()
        #region GetValueFromPercentString
        public static string GetFieldStrengthFromPercentString(double Value, double Eref_E, double Eref_H, teNBM FieldType, teNBM TargetUnit, teNBM ResultFormat)
        {
            double UnitConvertedValue;
            if (FieldType == teNBM.E)
            {
                // Inverse of GetPercentOfStnd: the percentage is turned back into the squared
                // quantity, converted to TargetUnit and formatted. Example: 24.19 percent with
                // Eref_E 61 gives 24.19 / 100 * 3721, about 900, and for Nbm_V2_m2 the square
                // root, about 30. Other field types return "-".
                UnitConvertedValue = (Value / 100 * Eref_E * Eref_E);
                // UnitConversion returns 0 for negative input, so a negative percentage is
                // displayed as zero.
                UnitConvertedValue = UnitConversion(UnitConvertedValue, teNBM.Nbm_EsqOrHsq, TargetUnit);
                return TriadValueToString(UnitConvertedValue, TargetUnit, ResultFormat);
            }
            else if (FieldType == teNBM.H)
            {
                UnitConvertedValue = (Value / 100 * Eref_H * Eref_H);
                UnitConvertedValue = UnitConversion(UnitConvertedValue, teNBM.Nbm_EsqOrHsq, TargetUnit);
                return TriadValueToString(UnitConvertedValue, TargetUnit, ResultFormat);
            }
            return "-";

        }
        #endregion GetValueFromPercentString


        //#####################################################################
        // FreqToVariableTriadString
        #region FreqToVariableTriadString_EHP
        // NormalView
        public static string FreqToVariableTriadStringNormalEHP(teNBM eEHPSpan, float Freq)
        {
            // The normal view appends the unit text; the span rules are in
            // _FreqToVariableTriadStringEHP.
            return _FreqToVariableTriadStringEHP(eEHPSpan, Freq);
        }
        // ExportView
        public static string FreqToVariableTriadStringExportEHP(teNBM eEHPSpan, float Freq)
        {
            // -1 marks a missing sample and prints "--". Spans up to 2 kHz print the frequency in
            // Hz with one decimal, wider spans in kHz with three decimals, and unknown spans an
            // empty string. No unit follows, so 12345 at the 100 kHz span gives "12.345".
            if (Freq == -1)
                return "--";   // Error

            float tmpValue;
            string sEHPSpan;
            switch (eEHPSpan)
            {
                case teNBM._100Hz:
                case teNBM._200Hz:
                case teNBM._500Hz:
                case teNBM._1kHz:
                case teNBM._2kHz:
                    {
                        tmpValue = Freq;
                        sEHPSpan = tmpValue.ToString("0.0", NumberFormatInfo);
                        break;
                    }
                case teNBM._10kHz:
                case teNBM._100kHz:
                case teNBM._400kHz:
                    {
                        tmpValue = Freq / 1000;
                        sEHPSpan = tmpValue.ToString("0.000", NumberFormatInfo);
                        break;
                    }
                default:
                    sEHPSpan = "";  // error, non exist
                    break;
            }
            return sEHPSpan;
        }
        // helper
        public static string _FreqToVariableTriadStringEHP(teNBM eEHPSpan, float Freq)
        {
            // Same span rules as the export variant but with " Hz" or " kHz" appended: 12345 at
            // the 100 kHz span gives "12.345 kHz", and 250 at the 500 Hz span gives "250.0 Hz".
            if (Freq == -1)
                return "--";   // Error

            float tmpValue;
            string sEHPSpan;
            switch (eEHPSpan)
            {
                case teNBM._100Hz:
                case teNBM._200Hz:
                case teNBM._500Hz:
                case teNBM._1kHz:
                case teNBM._2kHz:
                    {
                        tmpValue = Freq;
                        sEHPSpan = tmpValue.ToString("0.0", NumberFormatInfo) + " Hz";
                        break;
                    }
                case teNBM._10kHz:
                case teNBM._100kHz:
                case teNBM._400kHz:
                    {
                        tmpValue = Freq / 1000;
                        sEHPSpan = tmpValue.ToString("0.000", NumberFormatInfo) + " kHz";
                        break;
                    }
                default:
                    sEHPSpan = "";  // error, non exist
                    break;
            }
            return sEHPSpan;
        }
        // GetUnitStringForFreq_EHP
        public static string GetUnitStringForFreqEHP(teNBM eEHPSpan)
        {
            string sEHPSpan;
            // Uses the same span groups as the two formatters above, so the unit text returned
            // here matches the scaling they apply.
            switch (eEHPSpan)
            {
                case teNBM._100Hz:
                case teNBM._200Hz:
                case teNBM._500Hz:
                case teNBM._1kHz:
                case teNBM._2kHz:
                    sEHPSpan = "Hz";
                    break;
                case teNBM._10kHz:
                case teNBM._100kHz:
                case teNBM._400kHz:
                    sEHPSpan = "kHz";
                    break;
                default:
                    sEHPSpan = "";  // error, non exist
                    break;
            }
            return sEHPSpan;
        }
        #endregion FreqToVariableTriadString

        //#####################################################################
        // FreqToVariableTriadString
        // NBM/NF/MF/
        #region FreqToVariableTriadString
        public static string FreqToVariableTriadString(float Freq)
        {
            // A negative frequency logs a trace code and shows "0 Hz". Otherwise the largest
            // prefix whose threshold the value reaches is chosen, and the value is divided by it
            // and printed with the default format: 2.5e6 gives "2.5 MHz" and 999 gives "999 Hz".
            if (Freq < 0)
            {
                System.Diagnostics.Trace.WriteLine("0069");
                System.Diagnostics.Trace.Flush();
                return "0 Hz";
            }

            if (Freq >= 1e9)
                return (Freq / 1e9f).ToString(NumberFormatInfo) + " GHz";
            else if (Freq >= 1e6)
                return (Freq / 1e6f).ToString(NumberFormatInfo) + " MHz";
            else if (Freq >= 1e3)
                return (Freq / 1e3f).ToString(NumberFormatInfo) + " kHz";
            else
                return Freq.ToString(NumberFormatInfo) + " Hz";
        }
        /// <summary>
        /// Double overload with the same thresholds; the float version divides by float constants,
        /// so its printed digits can differ slightly for the same input.
        /// </summary>
        public static string FreqToVariableTriadString(double Freq)
        {
            if (Freq < 0)
            {
                System.Diagnostics.Trace.WriteLine("0069");
                System.Diagnostics.Trace.Flush();
                return "0 Hz";
            }

            if (Freq >= 1e9)
                return (Freq / 1e9).ToString(NumberFormatInfo) + " GHz";
            else if (Freq >= 1e6)
                return (Freq / 1e6).ToString(NumberFormatInfo) + " MHz";
            else if (Freq >= 1e3)
                return (Freq / 1e3).ToString(NumberFormatInfo) + " kHz";
            else
                return Freq.ToString(NumberFormatInfo) + " Hz";
        }
        #endregion FreqToVariableTriadString
        //#####################################################################
        #region UnitConversion
        public static double UnitConversion(double Value, teNBM SourceUnit, teNBM TargetUnit)
        {
            // Converts through a squared intermediate quantity: the first switch maps the source
            // unit onto it and the second maps it onto the target. Identical units return the
            // input before the negative check, so a negative value passes through only in that
            // case; otherwise a negative input logs a trace code and gives 0.
            double RetValue = 0;

            if (SourceUnit == TargetUnit)
                return Value;

            if (Value < 0)
            {
                System.Diagnostics.Trace.WriteLine("0070");
                System.Diagnostics.Trace.Flush();
                return 0;
            }
            switch (SourceUnit)
            {
                // An unlisted source unit leaves RetValue at 0, so the result is 0 whatever the
                // target is.
                case teNBM.Nbm_EsqOrHsq:    //Me direkt mit E2 oder H2 als Ausgangswert
                    RetValue = Value;
                    break;
                case teNBM.Nbm_V2_m2:    //Me direkt mit E als Ausgangswert
                    RetValue = Value * Value;
                    break;
                case teNBM.Nbm_A2_m2:    //Me direkt mit H2 = Z0*Z0 * E2 als Ausgangswert
                    // 120 * pi is about 376.99, the familiar free-space impedance. Scaling by it
                    // and squaring puts a magnetic reading on the same squared scale as an
                    // electric one: 0.1 becomes 37.699 and then about 1421.2.
                    RetValue = Value * 120 * Math.PI;
                    RetValue = RetValue * RetValue;
                    break;
                case teNBM.Nbm_W_m2:    //Me direkt mit Mazit = /1000*Z0*Z0*E2 als Ausgangswert
                    // Value / 1000 * 10000 is a net factor of 10, so 1 becomes 10 * 376.99, about
                    // 3769.9. The matching target case divides by the same factors and multiplies
                    // by 1000 again, so a round trip returns the input.
                    Value = Value / 1000;
                    RetValue = Value * 10000 * 120 * Math.PI;
                    break;
                case teNBM.Nbm_H:    //Me direkt mit H = *Z0 * E2 als Ausgangswert
                    RetValue = Value * 120 * Math.PI;
                    break;
                default:
                    break;
            }

            // Targets that take a square root undo the squaring of the source step. For example,
            // 1421.2 converted to Nbm_A2_m2 gives 37.699, and dividing by 376.99 gives back 0.1.
            switch (TargetUnit)
            {
                case teNBM.Nbm_V2_m2:    // E
                    RetValue = Math.Sqrt(RetValue);
                    break;
                case teNBM.Nbm_A2_m2:    // H
                    RetValue = Math.Sqrt(RetValue);
                    RetValue = RetValue / 120 / Math.PI;
                    break;
                case teNBM.Nbm_W_m2:    // Mazit
                    RetValue = RetValue / 10000 / 120 / Math.PI;
                    RetValue = RetValue * 1000;
                    break;
                case teNBM.Nbm_H:    // W/m2
                    RetValue = RetValue / 120 / Math.PI;
                    break;
                // The square root is divided by a fixed 300 with no other scaling: 900 gives 30
                // and then 0.1.
                case teNBM.Nbm_uT:
                    RetValue = Math.Sqrt(RetValue);
                    RetValue /= 300;
                    break;
                // Nbm_EsqOrHsq and unlisted targets return the intermediate value itself.
                case teNBM.Nbm_EsqOrHsq:
                default:
                    break;
            }
            return RetValue;
        }

        public static double UnitConversionEHP(double Value, teNBM SourceUnit, teNBM TargetUnit)
        {
            // Conversion for the EHP units, again through an intermediate. Electric units become
            // squared V/m, flux units a scale on which G is 1 (uT times 0.01, mT times 10, mG
            // times 0.001), and the A/m units use 0.012566371, whose reciprocal 79.57747155 is
            // applied on the way back. Example: 50 uT becomes 0.5 and, as mG, 500.
            if (SourceUnit == TargetUnit)
                return Value;
            // -1 is passed through unchanged so the missing-sample marker keeps its meaning for
            // the formatters, which print "--" for it; other negative values log a trace code and
            // become 0.
            if (Value == -1)   // Speziell für Samples
                return Value;
            if (Value < 0)
            {
                System.Diagnostics.Trace.WriteLine("0156");
                System.Diagnostics.Trace.Flush();
                return 0;
            }
            double RetValue = 0;
            // Unitless and speech values are never scaled, on either side of the conversion.
            if (SourceUnit == teNBM.Nbm_Unitless || TargetUnit == teNBM.Nbm_Unitless)
                return Value;
            if (SourceUnit == teNBM.Nbm_speech || TargetUnit == teNBM.Nbm_speech)
                return Value;
            switch (SourceUnit)
            {
                case teNBM.Nbm_V_m:    // V/m
                    RetValue = Value * Value;
                    break;
                case teNBM.Nbm_kV_m:    // kV/m
                    // kV/m is scaled to V/m and then squared: 2 becomes 4,000,000, and as Nbm_V_m
                    // it becomes 2000 again.
                    RetValue = Value * 1000 * Value * 1000;
                    break;
                case teNBM.Nbm_APerM2:    // A2/m2
                    RetValue = Value;
                    break;
                case teNBM.Nbm_uT:    // uT
                    RetValue = Value * 0.01;
                    break;
                case teNBM.Nbm_mT:    // mT
                    RetValue = Value * 10;
                    break;
                case teNBM.Nbm_mG:    // mG
                    RetValue = Value * 0.001;
                    break;
                case teNBM.Nbm_G:    // G
                    RetValue = Value;
                    break;
                case teNBM.Nbm_EHP_CurTperMontSqrRooted_IOT_APerM:    // A/m
                case teNBM.Nbm_A_m:    // A/m
                    RetValue = Value * 0.012566371;
                    break;
                case teNBM.Nbm_EHP_CurTsqvPerMsq_IOT_APerM:
                    // This unit holds a squared value, so its root is taken before the A/m factor;
                    // the matching target case squares after scaling, so a round trip returns the
                    // input.
                    RetValue = Math.Sqrt(Value) * 0.012566371;
                    break;
            }

            // Unlisted target units, including Nbm_G and Nbm_APerM2, return the intermediate value
            // as it is.
            switch (TargetUnit)
            {
                case teNBM.Nbm_V_m:    // V/m
                    RetValue = Math.Sqrt(RetValue);
                    break;
                case teNBM.Nbm_kV_m:    // kV/m
                    RetValue = Math.Sqrt(RetValue) * 0.001;
                    break;
                case teNBM.Nbm_uT:    // uT
                    RetValue *= 100;
                    break;
                case teNBM.Nbm_mT:    // mT
                    RetValue *= 0.1;
                    break;
                case teNBM.Nbm_mG:    // mG
                    RetValue *= 1000;
                    break;
                case teNBM.Nbm_EHP_CurTperMontSqrRooted_IOT_APerM:    // A/m
                case teNBM.Nbm_A_m:    // A/m
                    RetValue *= 79.57747155;
                    break;
                case teNBM.Nbm_EHP_CurTsqvPerMsq_IOT_APerM:
                    RetValue *= 79.57747155;
                    RetValue *= RetValue;
                    break;
            }

            return RetValue;
        }
        #endregion UnitConversion

        //#####################################################################
        #region TriadValueToString
        // This is used for graph views, it won't show ranges below 1.
        //   -->  0.001 --> 1 m
        //  The idea is to improve the representation in narrow spaces. Where in the usual detail view ranges  
        //  less than one are not common the graph view should have no blank space and strange sizes
        //  1 0.01 are very common ranges in a graph view.
        // 	The daily detail biew has also been made a bit more readable, but there there are enough sizes available.

        // rounds to 4 significant digits
        private static double My4DigitRound(double Value)
        {
            // Rounds half away from zero, keeping the decimals that give four significant digits
            // for values of 1 and above: 123.456 gives 123.5 and 1234.5 gives 1235. Below 10 it
            // keeps three decimals, so 0.12345 gives 0.123.
            if (Value >= 1000)
                return Math.Round(Value, 0, MidpointRounding.AwayFromZero);
            else if (Value >= 100)
                return Math.Round(Value, 1, MidpointRounding.AwayFromZero);
            else if (Value >= 10)
                return Math.Round(Value, 2, MidpointRounding.AwayFromZero);
            else
                return Math.Round(Value, 3, MidpointRounding.AwayFromZero);
        }
        // 4 digits, variable decimals
        private static string Get4DigitStringVariable(double Value)
        {
            // The format strings give four significant digits from 1 to 9999, so 1234.6 gives
            // "1235" and 12.3456 gives "12.35". Values of 10000 or more print all their integer
            // digits, and anything below 10, including negatives, gets three decimals.
            if (Value >= 1000)
                return Value.ToString("####", NumberFormatInfo);
            else if (Value >= 100)
                return Value.ToString("###.0", NumberFormatInfo);
            else if (Value >= 10)
                return Value.ToString("##.00", NumberFormatInfo);
            else
                return Value.ToString("0.000", NumberFormatInfo);
        }
        // 4 digits, limited to 9999
        private static string Get4DigitStringFixed(double Value)
        {
            // Caps the text at ">9999" for 10000 and above so it fits a fixed width. Below 10 it
            // uses two decimals instead of three: 150.5 gives "150.5" and 3.14159 gives "3.14".
            if (Value >= 10000)
            {
                Value = 9999;
                return ">" + Value.ToString("####", NumberFormatInfo);
            }
            else if (Value >= 1000)
                return Value.ToString("####", NumberFormatInfo);
            else if (Value >= 100)
                return Value.ToString("###.0", NumberFormatInfo);
            else if (Value >= 10)
                return Value.ToString("##.00", NumberFormatInfo);
            else
                return Value.ToString("0.00", NumberFormatInfo);
        }

        // GraphView
        public static string TriadValueGraphToString(double Value, teNBM Unit, teNBM ResultFormat)
        {
            // Graph view passes FixedGraphMode true, so with the fixed result format large and
            // small values are written in full without a prefix; see TriadValueToStringHelper.
            return _TriadValueToString(Value, Unit, ResultFormat, true);
        }
        // NormalView
        public static string TriadValueNormalToString(double Value, teNBM Unit, teNBM ResultFormat)
        {

            // In the normal view prefixes scale the value, and the fixed result format switches to
            // per-unit fixed decimals inside _TriadValueToString.
            return _TriadValueToString(Value, Unit, ResultFormat, false);
        }
        // ExportView
        public static string TriadValueExportToString(double Value, teNBM Unit, teNBM ResultFormat)
        {
            // For the listed units -1 prints "--", and values use the same decimal counts as the
            // fixed view but no unit text. Every other unit is written with six decimals and no
            // unit, ResultFormat is ignored, and negative values are not clamped as they are in
            // the display paths.
            if (Unit == teNBM.Nbm_V_m ||
                Unit == teNBM.Nbm_A_m ||
                Unit == teNBM.Nbm_EHP_CurTperMontSqrRooted_IOT_APerM ||
                Unit == teNBM.Nbm_kV_m ||
                Unit == teNBM.Nbm_uT ||
                Unit == teNBM.Nbm_mT ||
                Unit == teNBM.Nbm_mG ||
                Unit == teNBM.Nbm_G ||
                Unit == teNBM.Nbm_Unitless ||
                Unit == teNBM.Nbm_speech
               )
            {
                if (Value == -1)
                    return "--";
                string stmp;
                switch (Unit)
                {
                    case teNBM.Nbm_V_m:
                        stmp = Value.ToString("0.000", NumberFormatInfo);
                        break;
                    case teNBM.Nbm_EHP_CurTperMontSqrRooted_IOT_APerM:
                        stmp = Value.ToString("0.00000", NumberFormatInfo);
                        break;
                    case teNBM.Nbm_A_m:
                        stmp = Value.ToString("0.000", NumberFormatInfo);
                        break;
                    case teNBM.Nbm_kV_m:
                        stmp = Value.ToString("0.0000", NumberFormatInfo);
                        break;
                    case teNBM.Nbm_uT:
                        stmp = Value.ToString("0.0000", NumberFormatInfo);
                        break;
                    case teNBM.Nbm_mT:
                        stmp = Value.ToString("0.00000", NumberFormatInfo);
                        break;
                    case teNBM.Nbm_mG:
                        stmp = Value.ToString("0.000", NumberFormatInfo);
                        break;
                    case teNBM.Nbm_G:
                        stmp = Value.ToString("0.0000", NumberFormatInfo);
                        break;
                    case teNBM.Nbm_Unitless:
                        stmp = Value.ToString("0.0000", NumberFormatInfo);
                        break;
                    case teNBM.Nbm_speech:
                        stmp = Value.ToString("0.00", NumberFormatInfo);
                        break;
                    default:
                        stmp = "";
                        break;
                }
                return stmp;
            }
            // else use the common way
            return Value.ToString("0.000000", NumberFormatInfo);
        }
        // helper
        private static string TriadValueToStringHelper(double Value, string Unit, bool FixedGraphMode)
        {
            // Picks the SI prefix from the magnitude, from G down to n. The normal view scales
            // into that prefix with four significant digits: 1234567 with "V/m" gives "1.235
            // MV/m". FixedGraphMode rounds at that scale and scales back, so the prefix
            // disappears: "1235000 V/m", and 0.0123456 gives "0.01235 V/m".
            double RetValue;

            //  G
            if (Value >= 1e9)
            {
                RetValue = Value / 1e9;
                //  FixedView
                if (FixedGraphMode)
                {
                    RetValue = My4DigitRound(RetValue);
                    RetValue *= 1e9;
                    return RetValue.ToString(NumberFormatInfo) + " " + Unit;
                }
                // NormalView
                return Get4DigitStringVariable(RetValue) + " G" + Unit;
            }

            // M
            if (Value >= 1e6)
            {
                RetValue = Value / 1e6;
                //  FixedView
                if (FixedGraphMode)
                {
                    RetValue = My4DigitRound(RetValue);
                    RetValue *= 1e6;
                    return RetValue.ToString(NumberFormatInfo) + " " + Unit;
                }
                // NormalView
                return Get4DigitStringVariable(RetValue) + " M" + Unit;
            }

            // k
            if (Value >= 1e3)
            {
                RetValue = Value / 1e3;
                //  FixedView
                if (FixedGraphMode)
                {
                    RetValue = My4DigitRound(RetValue);
                    RetValue *= 1e3;
                    return RetValue.ToString(NumberFormatInfo) + " " + Unit;
                }
                // NormalView
                return Get4DigitStringVariable(RetValue) + " k" + Unit;
            }

            // <no unit>
            if (Value >= 1)
            {
                // From 1 up to 1000 both modes print the value without a prefix and with four
                // significant digits, because no scaling is needed.
                RetValue = Value;
                return Get4DigitStringVariable(RetValue) + " " + Unit;
            }
            // m
            if (Value >= 1e-3)
            {
                // This is the new thing, to allow large values in fixed mode, 0 .001 does not work well in fixed
                RetValue = Value * 1e3;
                //  FixedView
                if (FixedGraphMode)
                {
                    // The "0.######" pattern keeps at most six decimals and drops trailing zeros,
                    // so 0.01235 stays "0.01235".
                    RetValue = My4DigitRound(RetValue);
                    RetValue /= 1e3;
                    return RetValue.ToString("0.######", NumberFormatInfo) + " " + Unit;
                }
                // NormalView
                return Get4DigitStringVariable(RetValue) + " m" + Unit;
            }

            // u
            if (Value >= 1e-6)
            {
                RetValue = Value * 1e6;
                //  FixedView
                if (FixedGraphMode)
                {
                    RetValue = My4DigitRound(RetValue);
                    RetValue /= 1e6;
                    return RetValue.ToString("0.######", NumberFormatInfo) + " " + Unit;
                }
                // NormalView
                return Get4DigitStringVariable(RetValue) + " " + "µ" + Unit;
            }
            // n
            RetValue = Value * 1e9;

            //  FixedView
            if (FixedGraphMode)
            {
                // Everything below 1e-6 lands here, including 0 after the clamp in the caller:
                // with "V/m", 0 prints as "0.000 nV/m" in the normal view and "0 V/m" in fixed
                // mode.
                RetValue = My4DigitRound(RetValue);
                RetValue /= 1e9;
                return RetValue.ToString("0.######", NumberFormatInfo) + " " + Unit;
            }
            // NormalView
            return Get4DigitStringVariable(RetValue) + " n" + Unit;

        }
        // helper
        private static string _TriadValueToString(double Value, teNBM Unit, teNBM ResultFormat, bool FixedGraphMode)
        {
            // For the listed directly displayed units, -1 marks a missing value and becomes "--".
            // The squared units are not checked, so -1 reaches the negative clamp below and prints
            // as zero.
            if (Unit == teNBM.Nbm_V_m ||
                Unit == teNBM.Nbm_A_m ||
                Unit == teNBM.Nbm_EHP_CurTperMontSqrRooted_IOT_APerM ||
                Unit == teNBM.Nbm_kV_m ||
                Unit == teNBM.Nbm_uT ||
                Unit == teNBM.Nbm_mT ||
                Unit == teNBM.Nbm_mG ||
                Unit == teNBM.Nbm_G ||
                Unit == teNBM.Nbm_Unitless ||
                Unit == teNBM.Nbm_speech)                                  // % STD
            {
                if (Value == -1)
                    return "--";
            }

            // ignore garbage here, in case of /m2 or compareValues are indicated correctly by statusFlag
            if (Value < 0)
            {
                // Negative values are logged with a trace code and displayed as 0 instead of
                // raising an error.
                System.Diagnostics.Trace.WriteLine("0071");
                System.Diagnostics.Trace.Flush();
                Value = 0;
            }

            // The per-unit fixed layouts apply only outside graph mode; in graph mode the fixed
            // view is handled by the helper's FixedGraphMode branch instead.
            bool FixedView = (ResultFormat == teNBM.Nbm_FixedView) ? true : false;
            
            if (FixedView && !FixedGraphMode)
            // This is bullshit --> if we want to do this extra fixed ranging it should be done independant of the function above
            {
                // Squared and power units use Get4DigitStringFixed, capped at ">9999", and field
                // units use a fixed number of decimals per unit. An unlisted unit returns "0.00"
                // without unit text, whatever the value is.
                switch (Unit)
                {
                    case teNBM.Nbm_V2_m2:
                        return Get4DigitStringFixed(Value) + " V/m";
                    case teNBM.Nbm_V_m:
                        return Value.ToString("0.000", NumberFormatInfo) + " V/m";
                    case teNBM.Nbm_A2_m2:
                        return Get4DigitStringFixed(Value) + " A/m";
                    case teNBM.Nbm_EHP_CurTperMontSqrRooted_IOT_APerM:
                        return Value.ToString("0.00000", NumberFormatInfo) + " A/m";
                    case teNBM.Nbm_A_m:
                        return Value.ToString("0.000", NumberFormatInfo) + " A/m";
                    case teNBM.Nbm_W_m2: // mW/cm2
                        return Get4DigitStringFixed(Value) + " mW/cm²";
                    case teNBM.Nbm_H: // W/m2
                        return Get4DigitStringFixed(Value) + " W/m²";
                    case teNBM.Nbm_kV_m:
                        return Value.ToString("0.0000", NumberFormatInfo) + " kV/m";
                    case teNBM.Nbm_uT:
                        return Value.ToString("0.0000", NumberFormatInfo) + " µT";
                    case teNBM.Nbm_mT:
                        return Value.ToString("0.00000", NumberFormatInfo) + " mT";
                    case teNBM.Nbm_mG:
                        return Value.ToString("0.000", NumberFormatInfo) + " mG";
                    case teNBM.Nbm_G:
                        return Value.ToString("0.0000", NumberFormatInfo) + " G";
                    case teNBM.Nbm_Unitless:
                        return Value.ToString("0.0000", NumberFormatInfo) + " % STD"; // shit #11674
                    case teNBM.Nbm_speech: // ExpLimit
                        return Value.ToString("0.00", NumberFormatInfo) + " % STD";
                    default: return Get4DigitStringFixed(0);
                }
            }
            else // NormalViews or GraphView
            {
                // Only the squared and power units go through the prefix helper; the directly
                // measured units print fixed decimals in both normal and graph view. An unlisted
                // unit returns "0.000" with no unit.
                switch (Unit)
                {
                    //  GraphView can sometimes do FixedValues --> see within
                    case teNBM.Nbm_V2_m2: return TriadValueToStringHelper(Value, "V/m", FixedGraphMode && FixedView);
                    case teNBM.Nbm_A2_m2: return TriadValueToStringHelper(Value, "A/m", FixedGraphMode && FixedView);
                    // Outside the fixed graph case the value is divided by 1000 and labelled
                    // W/cm², and the helper's prefix brings it back: 5 becomes 0.005 and prints as
                    // "5.000 mW/cm²", while 5000 prints as "5.000 W/cm²".
                    case teNBM.Nbm_W_m2:
                        if (FixedGraphMode && FixedView)
                            return TriadValueToStringHelper(Value, "mW/cm²", true);
                        else
                            return TriadValueToStringHelper(Value / 1000, "W/cm²", false);
                    case teNBM.Nbm_H: return TriadValueToStringHelper(Value, "W/m²", FixedGraphMode && FixedView);

                    // GraphView + NormalView
                    case teNBM.Nbm_V_m: return Value.ToString("0.000", NumberFormatInfo) + " V/m";
                    case teNBM.Nbm_A_m: return Value.ToString("0.000", NumberFormatInfo) + " A/m";
                    // [xsqrt(cont)]
                    case teNBM.Nbm_EHP_CurTperMontSqrRooted_IOT_APerM:
                        return Value.ToString("0.00000", NumberFormatInfo) + " A/m";
                    case teNBM.Nbm_kV_m: return Value.ToString("0.0000", NumberFormatInfo) + " kV/m";
                    case teNBM.Nbm_uT: return Value.ToString("0.0000", NumberFormatInfo) + " µT";
                    case teNBM.Nbm_mT: return Value.ToString("0.00000", NumberFormatInfo) + " mT";
                    case teNBM.Nbm_mG: return Value.ToString("0.000", NumberFormatInfo) + " mG";
                    case teNBM.Nbm_G: return Value.ToString("0.0000", NumberFormatInfo) + " G";
                    // Test for IS --> we have no relation to the default value so this is broken anyway
                    case teNBM.Nbm_Unitless: return Value.ToString("0.0000", NumberFormatInfo) + " % STD"; // shit #11674
                    case teNBM.Nbm_speech: return Value.ToString("0.00", NumberFormatInfo) + " % STD";
                    default: return Get4DigitStringVariable(0);
                }
            }
        }

        // GetUnitString, resolve a teNBM to a waring unit string
        public static string GetUnitString(teNBM Unit)
        {
            // Several enum members share one label, so Nbm_V2_m2, Nbm_V_m and V_m all give "V/m";
            // any unlisted unit gives an empty string.
            switch (Unit)
            {
                case teNBM.Nbm_V2_m2:
                case teNBM.Nbm_V_m:
                case teNBM.V_m:
                    return "V/m";
                case teNBM.Nbm_A2_m2:
                case teNBM.Nbm_A_m:
                case teNBM.Nbm_EHP_CurTperMontSqrRooted_IOT_APerM:
                case teNBM.A_m:
                    return "A/m";
                case teNBM.Nbm_W_m2: // mW/cm2
                case teNBM.mW_cm2:
                    return "mW/cm²";
                case teNBM.Nbm_H: // W/m2
                case teNBM.W_m2:
                    return "W/m²";
                case teNBM.Nbm_percent: // ExpLimit
                case teNBM.Nbm_Unitless:
                case teNBM.Nbm_speech: // ExpLimit
                    return "% STD";
                case teNBM.Nbm_EsqOrHsq:
                    return "V²/m²";
                case teNBM.Nbm_kV_m:
                    return "kV/m";
                case teNBM.Nbm_uT:
                    return "µT";
                case teNBM.Nbm_mT:
                    return "mT";
                case teNBM.Nbm_mG:
                    return "mG";
                case teNBM.Nbm_G:
                    return "G";
                default:
                    return string.Empty;
            }
        }

        // PercentValue Strings

        public static string PercentValueNormalToString(double Value)
        {
            // shit #11674
            return Get4DigitStringFixed(Value) + " % STD";
        }
        /// <summary>
        /// Export variant without the " % STD" suffix. Both variants use Get4DigitStringFixed, so
        /// 10000 percent or more shows as "&gt;9999" and 150.5 shows as "150.5".
        /// </summary>
        public static string PercentValueExportToString(double Value)
        {
            // shit #11674
            return Get4DigitStringFixed(Value);
        }

        // ByteValueToTriadString --> Shows the value in triads, like 549680 Bytes --> 549 KB ( Exclusive )
        public static string ByteValueToTriadString(long Value)
        {
            // Uses decimal thousands rather than 1024, with four significant digits: 549680
            // becomes 549.68 and prints "549.7 KB", and 999 prints "999.0 Bytes".
            if (Value >= 1e9)
                return Get4DigitStringVariable(Value / 1e9) + " GB";
            else if (Value >= 1e6)
                return Get4DigitStringVariable(Value / 1e6) + " MB";
            else if (Value >= 1e3)
                return Get4DigitStringVariable(Value / 1e3) + " KB";
            else
                return Get4DigitStringVariable(Value) + " Bytes";
        }
        #endregion "TriadValueToString"

        //#####################################################################
        #region GPS String Conversions
        public static string GPSAltitudeToString(double Value, string Unit)
        {
            double RoundValue;
            string RetValue = string.Empty;
            // Unit is compared as exact text, and any other spelling returns an empty string. Feet
            // use the factor 3.2808 and yards 1.0936, rounded half away from zero, so 100 gives
            // "328 ft" and "109 yd". These ToString calls pass no format provider, so they use the
            // current culture.
            if (Unit == "Meter")
            {
                RoundValue = Math.Round(Value, 0, MidpointRounding.AwayFromZero);
                RetValue = RoundValue.ToString("0") + " m";
            }
            else if (Unit == "Feet")
            {
                RoundValue = Value * 3.2808;
                RoundValue = Math.Round(RoundValue, 0, MidpointRounding.AwayFromZero);
                RetValue = RoundValue.ToString("0") + " ft";

            }
            else if (Unit == "Yard")
            {
                RoundValue = Value * 1.0936;
                RoundValue = Math.Round(RoundValue, 0, MidpointRounding.AwayFromZero);
                RetValue = RoundValue.ToString("0") + " yd";
            }
            return RetValue;
        }
        private static string GPSValueToString(double Value, string Format, bool Latitude)
        {
            string RetValue = string.Empty;
            // Exactly 0 prints "0.0" in every format, with no degree sign or hemisphere letter; an
            // unknown Format string returns an empty string.
            if (Value == 0.0)
                RetValue = "0.0";
            else if (Format == "DEGDEC")
                RetValue = Value.ToString("0.00000", NumberFormatInfo);
            else if (Format == "MINDEC")
            {
                double tmpValue;
                if (Value < 0)
                {
                    // For negative values the degrees are rounded toward zero and written after the
                    // sign (-0.5 gives "-0°30.000"), and the minutes are
                    // negated, so the minutes part is never negative. Example: -12.5 becomes
                    // "-12°" and then -60 * (-12.5 - -12) = 30, giving "-12°30.000".
                    tmpValue = Math.Ceiling(Value);
                    RetValue = "-" + (-tmpValue).ToString("0", NumberFormatInfo) + "°";

                    tmpValue = -60 * (Value - tmpValue);
                    RetValue += tmpValue.ToString("00.000", NumberFormatInfo);

                }
                else
                {
                    // Positive example: 47.25 gives "47°", then 60 * 0.25 = 15, so the result is
                    // "47°15.000".
                    tmpValue = Math.Floor(Value);
                    RetValue = tmpValue.ToString("0", NumberFormatInfo) + "°";

                    tmpValue = 60 * (Value - tmpValue);
                    RetValue += tmpValue.ToString("00.000", NumberFormatInfo);
                }
            }
            else if (Format == "DMS")
            {
                // DMS works on the absolute value and shows the sign only as a hemisphere letter.
                // Example: -122.5125 as a longitude gives 122 degrees, then 0.5125 * 60 = 30.75
                // gives 30 minutes, and 0.75 * 60 = 45 seconds, so the result is "122°30'45.0''
                // W".
                double Absolute = Math.Abs(Value);
                double tmpValue = Math.Floor(Absolute);
                RetValue = tmpValue.ToString("0", NumberFormatInfo) + "°";

                tmpValue = 60 * (Absolute - tmpValue);
                double Dezimal = Math.Floor(tmpValue);
                RetValue += Dezimal.ToString("0", NumberFormatInfo) + "'";

                Dezimal = 60 * (tmpValue - Dezimal);
                RetValue += Dezimal.ToString("00.0", NumberFormatInfo) + "'' ";

                if (Latitude)
                {
                    if (Value < 0.0)
                        RetValue += "S";
                    else
                        RetValue += "N";
                }
                else
                {
                    if (Value < 0.0)
                        RetValue += "W";
                    else
                        RetValue += "E";
                }
            }
            return RetValue;
        }
        public static string LatitudeValueToString(double Value, string Format)
        {
            // Latitude chooses the N or S letter for negative or non-negative values in DMS;
            // longitude uses W or E.
            return GPSValueToString(Value, Format, true);
        }
        public static string LongitudeValueToString(double Value, string Format)
        {
            return GPSValueToString(Value, Format, false);
        }
        #endregion "GPS String Convertions"

        //#####################################################################
        #region TickMarkValueToString
        public static string TickMarkValueToString(double Value)
        {
            // Compact axis labels. Values of 10000 and above use scientific notation, so 25000
            // gives "2.5E4". Between 1 and 10000 trailing zeros are dropped, so 12.5 gives "12.5".
            // Below 0.01, including 0 and negatives, scientific notation is used again: 0.005
            // gives "5E-3" and 0 gives "0E0".
            if (Value >= 10000)
                return Value.ToString("0.##E0", NumberFormatInfo);
            else if (Value >= 1000)
                return Value.ToString("####", NumberFormatInfo);
            else if (Value >= 100)
                return Value.ToString("###.#", NumberFormatInfo);
            else if (Value >= 10)
                return Value.ToString("##.##", NumberFormatInfo);
            else if (Value >= 1)
                return Value.ToString("#.###", NumberFormatInfo);
            else if (Value >= 0.01)
                return Value.ToString("0.###", NumberFormatInfo);
            else
                return Value.ToString("0.#E0", NumberFormatInfo);
        }
        #endregion TickMarkValueToString

        //#####################################################################
        #region EHPSpanTypToString
        public static string EHPSpanToString(teNBM eEHPSpan)
        {
            // Returns an empty string for any value that is not one of the listed spans.
            string sEHPSpan = string.Empty;

            switch (eEHPSpan)
            {
                case teNBM._100Hz: sEHPSpan = "100 Hz"; break;
                case teNBM._200Hz: sEHPSpan = "200 Hz"; break;
                case teNBM._500Hz: sEHPSpan = "500 Hz"; break;
                case teNBM._1kHz: sEHPSpan = "1 kHz"; break;
                case teNBM._2kHz: sEHPSpan = "2 kHz"; break;
                case teNBM._10kHz: sEHPSpan = "10 kHz"; break;
                case teNBM._100kHz: sEHPSpan = "100 kHz"; break;
                case teNBM._400kHz: sEHPSpan = "400 kHz"; break;
            }
            return sEHPSpan;
        }

        public static string EHPFieldTypToString(teNBM eEHPFieldTyp)
        {
            string sEHPFieldTyp = string.Empty;
            // Field types that are not listed give an empty string.
            switch (eEHPFieldTyp)
            {
                case teNBM._1kV_m: sEHPFieldTyp = "1 kV/m"; break;
                case teNBM._100kV_m: sEHPFieldTyp = "100 kV/m"; break;
                case teNBM._100uT: sEHPFieldTyp = "100 µT"; break;
                case teNBM._10mT: sEHPFieldTyp = "10 mT"; break;
                case teNBM._1G: sEHPFieldTyp = "1 G"; sEHPFieldTyp = "100 µT"; break;
                case teNBM._100G: sEHPFieldTyp = "100 G"; sEHPFieldTyp = "10 mT"; break;
            }
            return sEHPFieldTyp;
        }

        public static teNBM EHPFieldTypToUnit(teNBM eEHPFieldTyp)
        {
            // Field types that are not listed fall back to Nbm_V_m, the initial value.
            teNBM BaseUnit = teNBM.Nbm_V_m;
            switch (eEHPFieldTyp)
            {
                case teNBM._1kV_m: BaseUnit = teNBM.Nbm_V_m; break;
                case teNBM._100kV_m: BaseUnit = teNBM.Nbm_kV_m; break;
                case teNBM._100uT: BaseUnit = teNBM.Nbm_uT; break;
                case teNBM._10mT: BaseUnit = teNBM.Nbm_mT; break;
                case teNBM._1G: BaseUnit = teNBM.Nbm_mG; break;
                case teNBM._100G: BaseUnit = teNBM.Nbm_G; break;
            }
            return BaseUnit;
        }

        public static teNBM GetEHPResultTyp(teNBM eEHPFieldTyp)
        {
            teNBM BaseTyp;
            // Only the two kV/m field types count as electric; every other value, including
            // unrelated enum members, is reported as H.
            if (eEHPFieldTyp == teNBM._1kV_m || eEHPFieldTyp == teNBM._100kV_m)
            {
                BaseTyp = teNBM.E;
            }
            else
            {
                BaseTyp = teNBM.H;
            }
            return BaseTyp;
        }

        public static teNBM GetBaseUnitforEHPVal(teNBM eEHPFieldTyp)
        {
            teNBM BaseTyp;
            // Electric types use V/m as their base unit, and all others use the square-rooted A/m
            // unit, which inherits the H fallback of GetEHPResultTyp.
            if (GetEHPResultTyp(eEHPFieldTyp) == teNBM.E)
            {
                BaseTyp = teNBM.Nbm_V_m;
            }
            else
            {
                BaseTyp = teNBM.Nbm_EHP_CurTperMontSqrRooted_IOT_APerM;
            }
            return BaseTyp;
        }

        public static double EHPSpanToResolution(teNBM eEHPSpan)
        {
            // Each listed value equals the span divided by 409.6, so 100 Hz gives 0.24414 and 400
            // kHz gives 976.56; spans that are not listed return 0.
            double Aufloesung = 0;
            switch (eEHPSpan)
            {
                case teNBM._100Hz: Aufloesung = 0.24414; break;
                case teNBM._200Hz: Aufloesung = 0.48828; break;
                case teNBM._500Hz: Aufloesung = 1.22070; break;
                case teNBM._1kHz: Aufloesung = 2.4414; break;
                case teNBM._2kHz: Aufloesung = 4.8828; break;
                case teNBM._10kHz: Aufloesung = 24.414; break;
                case teNBM._100kHz: Aufloesung = 244.14; break;
                case teNBM._400kHz: Aufloesung = 976.56; break;
            }
            return Aufloesung;
        }
        #endregion EHPSpanTypToString
    }
}
