/*
 * Turns measurement dataset headers, and for series kinds their lists of sub-datasets, into the
 * strings of a values table: table captions, column captions and text rows. It also fills a
 * matching grid of signal-status bytes that flags values above a limit. Each dataset kind has a
 * caption builder and two value builders. The overload with `out byte[][] SignalStatus` fills the
 * flags first and then returns the rows built by the plain overload. Labels come from CDictionary,
 * and numbers are converted and formatted through CSharedObjects. Time-series and spectrum kinds
 * keep only the rows whose axis position falls inside TempXMin..TempXMax. Their status and value
 * builders apply the same test in the same order, so status row k belongs to value row k.
 */
using System;
using System.Collections.Generic;
using Jalvanor.Datasets;
using Jalvanor.Datasets.NBM;
using Jalvanor.Constants.NBM;

namespace Jalvanor.CYTANIX
{
    /// <summary>
    /// Has no fields apart from constants, so the builders can be called in any order. A caption
    /// builder and its matching value builder must receive the same GPSDataVisible flag, so that
    /// the caption array is as wide as each row.
    /// </summary>
    public static class CValuesHelpers
    {
        /// <summary>
        /// Flag written into a status cell whose value is above its limit. Status cells are freshly
        /// allocated bytes, so any cell not set keeps the default 0, which the code uses as "within
        /// limit". SignalStatusForValueEHPLimit returns exactly these two values.
        /// </summary>
        public const byte SignalOD = 2;

        #region N1

        /// <summary>
        /// Two leading columns. In the HST and CON rows they are the index and the date/time; in
        /// the N1 captions the same count covers the type-of-result caption and the result-type
        /// caption.
        /// </summary>
        private const int NrColumnsIdxAndDate = 2;
        /// <summary>
        /// Width of one field block in the HST E/H view: overload marker, maximum, average and
        /// minimum. The block appears once for E and once for H, giving eight value columns.
        /// </summary>
        private const int NrColumnsValuesHST_RM2 = 4;
        /// <summary>
        /// Latitude, longitude and altitude. The HST, TIM, CON, LF*, WPH and N1-caption arrays are
        /// sized with this constant, while the XYZ, MON, S1 and WPV arrays hard-code their widths.
        /// </summary>
        private const int NrColumnsGpsHST = 3;

        public static string[] GetColumnCaptionStringsN1(CDatasetHeaderNOR dshNor)
        {
            // Caption set without the GPS block; the same as passing false.
            return GetColumnCaptionStringsN1(dshNor, false);
        }
        public static string[] GetColumnCaptionStringsN1(CDatasetHeaderNOR dshNor, bool GPSDataVisible)
        {
            // Two captions, or five when the three GPS captions are appended; the N1 value rows
            // use the same widths.
            string[] strColumns = GPSDataVisible ? new string[NrColumnsIdxAndDate + NrColumnsGpsHST]
                : new string[NrColumnsIdxAndDate];

            strColumns[0] = CDictionary.GetDictionaryEntry("ColumnDSValuesTypeOfResult");
            // The second caption is looked up by the enum member name of the dataset's result
            // type, so the dictionary needs an entry with exactly that name.
            strColumns[1] = CDictionary.GetDictionaryEntry(dshNor.ResultType.ToString());
            if (GPSDataVisible)
            {
                strColumns[2] = CDictionary.GetDictionaryEntry("ColumnDSValuesLatitude");
                strColumns[3] = CDictionary.GetDictionaryEntry("ColumnDSValuesLongitude");
                strColumns[4] = CDictionary.GetDictionaryEntry("ColumnDSValuesAltitude");
            }
            return strColumns;
        }
        public static string[][] GetColumnValueStringsN1(CDatasetHeaderNOR dshNor)
        {
            // Rows without GPS columns.
            return GetColumnValueStringsN1(dshNor, false);
        }
        /// <summary>
        /// Status companion to the N1 value builder. It has one row, or two when IsApplyStandard is
        /// set, mirroring the value table. Each row holds a single flag for the RssRT cell.
        /// </summary>
        public static string[][] GetColumnValueStringsN1(CDatasetHeaderNOR dshNor, out byte[][] SignalStatus)
        {
            bool isDoubleRow = dshNor.IsApplyStandard;
            // RowsPerContentValues2Rows and RowsPerContentValues must be constants equal to the
            // initializer counts (2 and 1) for these array expressions to compile, so the row
            // counts are fixed.
            if (isDoubleRow)
                SignalStatus = new byte[CVHConst.RowsPerContentValues2Rows][] 
                {            
                    new byte[1], 
                    new byte[1]
                };
            else
                SignalStatus = new byte[CVHConst.RowsPerContentValues][] 
                {            
                    new byte[1]
                };

            // Shaped probes report percentages, so no field-strength limit is applied and every
            // flag stays 0.
            if (false == dshNor.IsShapedProbe)
            {
                // ProbeEmaxA is held in Nbm_V2_m2 and is converted into the dataset's stored Unit,
                // the unit RssRT is kept in, so the comparison below uses one unit. The display
                // unit TempUnit plays no part in the flag.
                double dLimitValue = CSharedObjects.UnitConversion(dshNor.ProbeEmaxA, teNBM.Nbm_V2_m2, dshNor.Unit);
            
                // Strictly greater: a reading exactly at the limit is not flagged.
                if (dshNor.RssRT > dLimitValue)
                {
                    SignalStatus[0][0] = SignalOD;
                    // In the two-row layout the limit row receives the same flag as the
                    // measurement row, so both cells are highlighted together.
                    if (isDoubleRow)
                        SignalStatus[1][0] = SignalOD;
                }
            }
            // The text rows are built with GPS columns off; the flags above depend only on the
            // header and not on that flag.
            return GetColumnValueStringsN1(dshNor, false);
        }
        /// <summary>
        /// Value rows for one N1 result. IsShapedProbe and IsApplyStandard give four layouts, each
        /// row 2 cells wide or 5 with GPS; IsApplyStandard adds a second limit row. For shaped
        /// probes row 0 holds the standard name and a percentage, and row 1 the field type and a
        /// field strength. For other probes the roles of the two rows are swapped.
        /// </summary>
        public static string[][] GetColumnValueStringsN1(CDatasetHeaderNOR dshNor, bool GPSDataVisible)
        {
            string[][] strRows;
            double val;

            if (dshNor.IsShapedProbe)
            {
                if (dshNor.IsApplyStandard)
                {
                    strRows = GPSDataVisible ? new string[CVHConst.RowsPerContentValues2Rows][] 
                    { 
                        new string[5], 
                        new string[5] 
                    }
                    : new string[CVHConst.RowsPerContentValues2Rows][] 
                    { 
                        new string[2], 
                        new string[2]
                    };
                    // Limit
                    strRows[1][CVHConst.ColumnIndex0] = CDictionary.GetDictionaryEntry(dshNor.ProbeFieldType.ToString());
                    // Turns the percentage RssRT back into a field strength using the E and H
                    // reference values and the probe field type, formatted in the display unit.
                    strRows[1][CVHConst.ColumnIndex1] = CSharedObjects.GetFieldStrengthFromPercentString(dshNor.RssRT,
                        dshNor.ErefE, dshNor.ErefH, dshNor.ProbeFieldType, dshNor.TempUnit, dshNor.TempResultsFormat);
                    if (GPSDataVisible)
                    {
                        // Only row 0 receives coordinates, after the branches. The limit row's GPS
                        // cells get empty strings so that none of them stays null.
                        strRows[1][CVHConst.ColumnIndex2] = String.Empty;
                        strRows[1][CVHConst.ColumnIndex3] = String.Empty;
                        strRows[1][CVHConst.ColumnIndex4] = String.Empty;
                    }
                }
                else
                {
                    // Single-row layout: only the measurement row exists.
                    strRows = GPSDataVisible ? new string[CVHConst.RowsPerContentValues][] 
                    { 
                        new string[5]
                    }
                    : new string[CVHConst.RowsPerContentValues][] 
                    { 
                        new string[2] 
                    };
                }
                // Row 0 is filled after the inner branch because both allocation paths create it.
                // For shaped probes it holds the standard name and RssRT as a percentage.
                strRows[0][CVHConst.ColumnIndex0] = dshNor.StandardName;
                strRows[0][CVHConst.ColumnIndex1] = CSharedObjects.PercentValueToString(dshNor.RssRT);
            }
            else
            {
                if (dshNor.IsApplyStandard)
                {
                    strRows = GPSDataVisible ? new string[CVHConst.RowsPerContentValues2Rows][] 
                    { 
                        new string[5], 
                        new string[5] 
                    }
                    : new string[CVHConst.RowsPerContentValues2Rows][] 
                    { 
                        new string[2], 
                        new string[2]
                    };
                    // Limit
                    strRows[1][CVHConst.ColumnIndex0] = dshNor.StandardName;
                    // Expresses RssRT, held in the stored Unit, as a percentage of the standard's
                    // reference value for this field type.
                    strRows[1][CVHConst.ColumnIndex1] = CSharedObjects.GetPercentOfStndString(dshNor.RssRT,
                        dshNor.ErefE, dshNor.ErefH, dshNor.Unit, dshNor.ProbeFieldType);
                    if (GPSDataVisible)
                    {
                        strRows[1][CVHConst.ColumnIndex2] = String.Empty;
                        strRows[1][CVHConst.ColumnIndex3] = String.Empty;
                        strRows[1][CVHConst.ColumnIndex4] = String.Empty;
                    }
                }
                else
                {
                    strRows = GPSDataVisible ? new string[CVHConst.RowsPerContentValues][] 
                    { 
                        new string[5]
                    }
                    : new string[CVHConst.RowsPerContentValues][] 
                    { 
                        new string[2] 
                    };
                }
                // Row 0 for non-shaped probes: the localized field type, then RssRT converted from
                // the stored Unit to TempUnit before it is formatted with TempResultsFormat.
                strRows[0][CVHConst.ColumnIndex0] = CDictionary.GetDictionaryEntry(dshNor.ProbeFieldType.ToString());
                val = CSharedObjects.UnitConversion(dshNor.RssRT, dshNor.Unit, dshNor.TempUnit);
                strRows[0][CVHConst.ColumnIndex1] = CSharedObjects.TriadValueToString(val, dshNor.TempUnit, dshNor.TempResultsFormat);
            }
            // Coordinates come from the header and go into ColumnIndex2 to ColumnIndex4 of row 0
            // only, formatted with the application-wide GPS format and altitude unit.
            if (GPSDataVisible)
            {
                strRows[0][CVHConst.ColumnIndex2] = CSharedObjects.LatitudeValueToString(dshNor.GPSLatitude, CApplicationSettings.GPSFormat);
                strRows[0][CVHConst.ColumnIndex3] = CSharedObjects.LongitudeValueToString(dshNor.GPSLongitude, CApplicationSettings.GPSFormat);
                strRows[0][CVHConst.ColumnIndex4] = CSharedObjects.GPSAltitudeToString(dshNor.GPSAltitude, CApplicationSettings.GPSAltitudeUnit);
            }
            return strRows;
        }
        #endregion N1


        #region XYZ
        public static string[] GetColumnCaptionStringsXYZ(CDatasetHeaderXYZ dshXYZ)
        {
            return GetColumnCaptionStringsXYZ(dshXYZ, false);
        }
        public static string[] GetColumnCaptionStringsXYZ(CDatasetHeaderXYZ dshXYZ, bool GPSDataVisible)
        {
            // Six captions: type of result, result type, and the X, Y, Z and RSS actual values;
            // nine with GPS.
            string[] strColumns = GPSDataVisible ? new string[9]
                : new string[6];

            strColumns[0] = CDictionary.GetDictionaryEntry("ColumnDSValuesTypeOfResult");
            strColumns[1] = CDictionary.GetDictionaryEntry(dshXYZ.ResultType.ToString());
            // The axis captions are fixed text, not CDictionary lookups.
            strColumns[2] = "Actual X";
            strColumns[3] = "Actual Y";
            strColumns[4] = "Actual Z";
            strColumns[5] = "Actual RSS";
            if (GPSDataVisible)
            {
                strColumns[6] = CDictionary.GetDictionaryEntry("ColumnDSValuesLatitude");
                strColumns[7] = CDictionary.GetDictionaryEntry("ColumnDSValuesLongitude");
                strColumns[8] = CDictionary.GetDictionaryEntry("ColumnDSValuesAltitude");
            }
            return strColumns;
        }
        public static string[][] GetColumnValueStringsXYZ(CDatasetHeaderXYZ dshXYZ)
        {
            return GetColumnValueStringsXYZ(dshXYZ, false);
        }

        /// <summary>
        /// Status for the XYZ table: one row of five flags. Slot 0 belongs to RssRT, and slots 1 to
        /// 4 to XAct, YAct, ZAct and RssAct, the same order as the value cells after the
        /// type-of-result cell. All five comparisons run whatever the probe kind, against
        /// ProbeEmaxA converted to the stored Unit.
        /// </summary>
        public static string[][] GetColumnValueStringsXYZ(CDatasetHeaderXYZ dshXYZ, out byte[][] SignalStatus)
        {
            SignalStatus = new byte[CVHConst.RowsPerContentValues][] 
            {            
                new byte[5],
            };

            double dLimitValue = CSharedObjects.UnitConversion(dshXYZ.ProbeEmaxA, teNBM.Nbm_V2_m2, dshXYZ.Unit);

            // Each check is independent and strict. With a limit of 20, an X of 25 and a Y of
            // exactly 20, only slot 1 is set.
            if (dshXYZ.RssRT > dLimitValue)
            {
                SignalStatus[0][0] = SignalOD;
            }
            if (dshXYZ.XAct > dLimitValue)
            {
                SignalStatus[0][1] = SignalOD;
            }
            if (dshXYZ.YAct > dLimitValue)
            {
                SignalStatus[0][2] = SignalOD;
            }
            if (dshXYZ.ZAct > dLimitValue)
            {
                SignalStatus[0][3] = SignalOD;
            }
            if (dshXYZ.RssAct > dLimitValue)
            {
                SignalStatus[0][4] = SignalOD;
            }

            // Rows without GPS columns.
            return GetColumnValueStringsXYZ(dshXYZ, false);
        }

        /// <summary>
        /// One row. Each of the five numeric cells converts its value from the stored Unit to
        /// TempUnit and uses the same result format, so all of them share the display unit.
        /// </summary>
        public static string[][] GetColumnValueStringsXYZ(CDatasetHeaderXYZ dshXYZ, bool GPSDataVisible)
        {
            string[][] strRows;
            strRows = GPSDataVisible ? new string[CVHConst.RowsPerContentValues][] 
                    { 
                        new string[9]
                    }
                    : new string[CVHConst.RowsPerContentValues][] 
                    { 
                        new string[6] 
                    };
            // The first cell is the localized name of the probe field type.
            strRows[0][CVHConst.ColumnIndex0] = CDictionary.GetDictionaryEntry(dshXYZ.ProbeFieldType.ToString());

            double dVal;
            dVal = CSharedObjects.UnitConversion(dshXYZ.RssRT, dshXYZ.Unit, dshXYZ.TempUnit);
            // The real-time RSS value comes first, ahead of the per-axis actual values and the
            // actual RSS.
            strRows[0][CVHConst.ColumnIndex1] = CSharedObjects.TriadValueToString(dVal, dshXYZ.TempUnit, dshXYZ.TempResultsFormat);

            dVal = CSharedObjects.UnitConversion(dshXYZ.XAct, dshXYZ.Unit, dshXYZ.TempUnit);
            strRows[0][CVHConst.ColumnIndex2] = CSharedObjects.TriadValueToString(dVal, dshXYZ.TempUnit, dshXYZ.TempResultsFormat);

            dVal = CSharedObjects.UnitConversion(dshXYZ.YAct, dshXYZ.Unit, dshXYZ.TempUnit);
            strRows[0][CVHConst.ColumnIndex3] = CSharedObjects.TriadValueToString(dVal, dshXYZ.TempUnit, dshXYZ.TempResultsFormat);

            dVal = CSharedObjects.UnitConversion(dshXYZ.ZAct, dshXYZ.Unit, dshXYZ.TempUnit);
            strRows[0][CVHConst.ColumnIndex4] = CSharedObjects.TriadValueToString(dVal, dshXYZ.TempUnit, dshXYZ.TempResultsFormat);

            dVal = CSharedObjects.UnitConversion(dshXYZ.RssAct, dshXYZ.Unit, dshXYZ.TempUnit);
            strRows[0][CVHConst.ColumnIndex5] = CSharedObjects.TriadValueToString(dVal, dshXYZ.TempUnit, dshXYZ.TempResultsFormat);
            if (GPSDataVisible)
            {
                strRows[0][CVHConst.ColumnIndex6] = CSharedObjects.LatitudeValueToString(dshXYZ.GPSLatitude, CApplicationSettings.GPSFormat);
                strRows[0][CVHConst.ColumnIndex7] = CSharedObjects.LongitudeValueToString(dshXYZ.GPSLongitude, CApplicationSettings.GPSFormat);
                strRows[0][CVHConst.ColumnIndex8] = CSharedObjects.GPSAltitudeToString(dshXYZ.GPSAltitude, CApplicationSettings.GPSAltitudeUnit);
            }
            return strRows;
        }
        #endregion XYZ


        #region MON
        /// <summary>
        /// MON captions without GPS.
        /// </summary>
        public static string[] GetColumnCaptionStringsMON()
        {
            return GetColumnCaptionStringsMON(false);
        }
        /// <summary>
        /// Five captions: type of result, then the fixed texts Actual, Maximum, Average and Minimum
        /// in the order of the value cells; eight with GPS.
        /// </summary>
        public static string[] GetColumnCaptionStringsMON(bool GPSDataVisible)
        {
            string[] strColumns = GPSDataVisible ? new string[8]
                : new string[5];

            strColumns[0] = CDictionary.GetDictionaryEntry("ColumnDSValuesTypeOfResult");
            strColumns[1] = "Actual";
            strColumns[2] = "Maximum";
            strColumns[3] = "Average";
            strColumns[4] = "Minimum";
            if (GPSDataVisible)
            {
                strColumns[5] = CDictionary.GetDictionaryEntry("ColumnDSValuesLatitude");
                strColumns[6] = CDictionary.GetDictionaryEntry("ColumnDSValuesLongitude");
                strColumns[7] = CDictionary.GetDictionaryEntry("ColumnDSValuesAltitude");
            }
            return strColumns;
        }
        public static string[][] GetColumnValueStringsMON(CDatasetHeaderMON dshMON)
        {
            return GetColumnValueStringsMON(dshMON, false);
        }

        /// <summary>
        /// Status for MON: one row, or two when IsApplyStandard is set, of four flags for Act, Max,
        /// Avg and Min in that order. Shaped probes leave every flag at 0, and in two-row mode each
        /// flag is copied to the limit row.
        /// </summary>
        public static string[][] GetColumnValueStringsMON(CDatasetHeaderMON dshMON, out byte[][] SignalStatus)
        {
            bool isDoubleRow = dshMON.IsApplyStandard;
            if (isDoubleRow)
                SignalStatus = new byte[CVHConst.RowsPerContentValues2Rows][] 
                {            
                    new byte[4], 
                    new byte[4]
                };
            else
                SignalStatus = new byte[CVHConst.RowsPerContentValues][] 
                {            
                    new byte[4]
                };
            
            if (false == dshMON.IsShapedProbe)
            {
                // One limit serves all four statistics. With a limit of 10 and Act 8, Max 12, Avg
                // 9, Min 3, only slot 1 (Max) is flagged.
                double dLimitValue = CSharedObjects.UnitConversion(dshMON.ProbeEmaxA, teNBM.Nbm_V2_m2, dshMON.Unit);

                if (dshMON.RssAct > dLimitValue)
                {
                    SignalStatus[0][0] = SignalOD;
                    if (isDoubleRow)
                        SignalStatus[1][0] = SignalOD;
                }
                if (dshMON.RssMax > dLimitValue)
                {
                    SignalStatus[0][1] = SignalOD;
                    if (isDoubleRow)
                        SignalStatus[1][1] = SignalOD;
                }
                if (dshMON.RssAvg > dLimitValue)
                {
                    SignalStatus[0][2] = SignalOD;
                    if (isDoubleRow)
                        SignalStatus[1][2] = SignalOD;
                }
                if (dshMON.RssMin > dLimitValue)
                {
                    SignalStatus[0][3] = SignalOD;
                    if (isDoubleRow)
                        SignalStatus[1][3] = SignalOD;
                }
            }
            // Rows without GPS columns.
            return GetColumnValueStringsMON(dshMON, false);
        }

        /// <summary>
        /// Same four layouts as the N1 builder, with four statistic cells instead of one: 5 cells
        /// per row, 8 with GPS. Shaped probes show percentages in row 0 and the field strengths
        /// derived from them in the limit row. Other probes show converted field strengths in row 0
        /// and percentages of the standard in the limit row.
        /// </summary>
        public static string[][] GetColumnValueStringsMON(CDatasetHeaderMON dshMON, bool GPSDataVisible)
        {
            string[][] strRows;
            double val;

            if (dshMON.IsShapedProbe)
            {
                if (dshMON.IsApplyStandard)
                {
                    strRows = GPSDataVisible ? new string[CVHConst.RowsPerContentValues2Rows][] 
                    { 
                        new string[8], 
                        new string[8]
                    }
                    : new string[CVHConst.RowsPerContentValues2Rows][] 
                    { 
                        new string[5], 
                        new string[5]
                    };
                    // Limit
                    strRows[1][CVHConst.ColumnIndex0] = CDictionary.GetDictionaryEntry(dshMON.ProbeFieldType.ToString());
                    // Each statistic is converted back from its percentage with the same
                    // references, so the limit row lines up cell by cell with row 0.
                    strRows[1][CVHConst.ColumnIndex1] = CSharedObjects.GetFieldStrengthFromPercentString(dshMON.RssAct,
                        dshMON.ErefE, dshMON.ErefH, dshMON.ProbeFieldType, dshMON.TempUnit, dshMON.TempResultsFormat);
                    strRows[1][CVHConst.ColumnIndex2] = CSharedObjects.GetFieldStrengthFromPercentString(dshMON.RssMax,
                        dshMON.ErefE, dshMON.ErefH, dshMON.ProbeFieldType, dshMON.TempUnit, dshMON.TempResultsFormat);
                    strRows[1][CVHConst.ColumnIndex3] = CSharedObjects.GetFieldStrengthFromPercentString(dshMON.RssAvg,
                        dshMON.ErefE, dshMON.ErefH, dshMON.ProbeFieldType, dshMON.TempUnit, dshMON.TempResultsFormat);
                    strRows[1][CVHConst.ColumnIndex4] = CSharedObjects.GetFieldStrengthFromPercentString(dshMON.RssMin,
                        dshMON.ErefE, dshMON.ErefH, dshMON.ProbeFieldType, dshMON.TempUnit, dshMON.TempResultsFormat);
                    if (GPSDataVisible)
                    {
                        // The limit row gets empty GPS cells; only row 0 holds the coordinates.
                        strRows[1][CVHConst.ColumnIndex5] = String.Empty;
                        strRows[1][CVHConst.ColumnIndex6] = String.Empty;
                        strRows[1][CVHConst.ColumnIndex7] = String.Empty;
                    }
                }
                else
                {
                    strRows = GPSDataVisible ? new string[CVHConst.RowsPerContentValues][] 
                    { 
                        new string[8]
                    }
                    : new string[CVHConst.RowsPerContentValues][] 
                    { 
                        new string[5] 
                    };
                }
                // Row 0 for shaped probes: the standard name and the four statistics as
                // percentages.
                strRows[0][CVHConst.ColumnIndex0] = dshMON.StandardName;
                strRows[0][CVHConst.ColumnIndex1] = CSharedObjects.PercentValueToString(dshMON.RssAct);
                strRows[0][CVHConst.ColumnIndex2] = CSharedObjects.PercentValueToString(dshMON.RssMax);
                strRows[0][CVHConst.ColumnIndex3] = CSharedObjects.PercentValueToString(dshMON.RssAvg);
                strRows[0][CVHConst.ColumnIndex4] = CSharedObjects.PercentValueToString(dshMON.RssMin);
            }
            else
            {
                if (dshMON.IsApplyStandard)
                {
                    strRows = GPSDataVisible ? new string[CVHConst.RowsPerContentValues2Rows][] 
                    { 
                        new string[8], 
                        new string[8]
                    }
                    : new string[CVHConst.RowsPerContentValues2Rows][] 
                    { 
                        new string[5], 
                        new string[5]
                    };
                    // Limit
                    strRows[1][CVHConst.ColumnIndex0] = dshMON.StandardName;
                    // Each statistic, held in the stored Unit, is expressed as a percentage of the
                    // standard for this field type.
                    strRows[1][CVHConst.ColumnIndex1] = CSharedObjects.GetPercentOfStndString(dshMON.RssAct,
                        dshMON.ErefE, dshMON.ErefH, dshMON.Unit, dshMON.ProbeFieldType);
                    strRows[1][CVHConst.ColumnIndex2] = CSharedObjects.GetPercentOfStndString(dshMON.RssMax,
                        dshMON.ErefE, dshMON.ErefH, dshMON.Unit, dshMON.ProbeFieldType);
                    strRows[1][CVHConst.ColumnIndex3] = CSharedObjects.GetPercentOfStndString(dshMON.RssAvg,
                        dshMON.ErefE, dshMON.ErefH, dshMON.Unit, dshMON.ProbeFieldType);
                    strRows[1][CVHConst.ColumnIndex4] = CSharedObjects.GetPercentOfStndString(dshMON.RssMin,
                        dshMON.ErefE, dshMON.ErefH, dshMON.Unit, dshMON.ProbeFieldType);
                    if (GPSDataVisible)
                    {
                        strRows[1][CVHConst.ColumnIndex5] = String.Empty;
                        strRows[1][CVHConst.ColumnIndex6] = String.Empty;
                        strRows[1][CVHConst.ColumnIndex7] = String.Empty;
                    }
                }
                else
                {
                    strRows = GPSDataVisible ? new string[CVHConst.RowsPerContentValues][] 
                    { 
                        new string[8]
                    }
                    : new string[CVHConst.RowsPerContentValues][] 
                    { 
                        new string[5] 
                    };
                }
                // Row 0 for non-shaped probes: each statistic is converted from the stored Unit to
                // TempUnit separately and formatted in the same result format.
                strRows[0][CVHConst.ColumnIndex0] = CDictionary.GetDictionaryEntry(dshMON.ProbeFieldType.ToString());
                val = CSharedObjects.UnitConversion(dshMON.RssAct, dshMON.Unit, dshMON.TempUnit);
                strRows[0][CVHConst.ColumnIndex1] = CSharedObjects.TriadValueToString(val, dshMON.TempUnit, dshMON.TempResultsFormat);
                val = CSharedObjects.UnitConversion(dshMON.RssMax, dshMON.Unit, dshMON.TempUnit);
                strRows[0][CVHConst.ColumnIndex2] = CSharedObjects.TriadValueToString(val, dshMON.TempUnit, dshMON.TempResultsFormat);
                val = CSharedObjects.UnitConversion(dshMON.RssAvg, dshMON.Unit, dshMON.TempUnit);
                strRows[0][CVHConst.ColumnIndex3] = CSharedObjects.TriadValueToString(val, dshMON.TempUnit, dshMON.TempResultsFormat);
                val = CSharedObjects.UnitConversion(dshMON.RssMin, dshMON.Unit, dshMON.TempUnit);
                strRows[0][CVHConst.ColumnIndex4] = CSharedObjects.TriadValueToString(val, dshMON.TempUnit, dshMON.TempResultsFormat);
            }
            // The header coordinates go into ColumnIndex5 to ColumnIndex7 of row 0.
            if (GPSDataVisible)
            {
                strRows[0][CVHConst.ColumnIndex5] = CSharedObjects.LatitudeValueToString(dshMON.GPSLatitude, CApplicationSettings.GPSFormat);
                strRows[0][CVHConst.ColumnIndex6] = CSharedObjects.LongitudeValueToString(dshMON.GPSLongitude, CApplicationSettings.GPSFormat);
                strRows[0][CVHConst.ColumnIndex7] = CSharedObjects.GPSAltitudeToString(dshMON.GPSAltitude, CApplicationSettings.GPSAltitudeUnit);
            }
            return strRows;
        }
        #endregion MON


        #region HST
        /// <summary>
        /// Fills the template labelDSValuesHST: $01$ to $04$ become hours, minutes, seconds and the
        /// interval. The period from GetPeriod is first rounded to whole seconds with midpoints
        /// away from zero, so 12.5 s becomes 13 s.
        /// </summary>
        public static string GetTableCaptionHST(CDatasetHeaderHST_RM2 dshHST, int CountSubDSs)
        {
            string strTableCaption;
            TimeSpan tSpan;
            int hours;
            double interval;
            tSpan = TimeSpan.FromSeconds(Math.Round(dshHST.GetPeriod(CountSubDSs), 0, MidpointRounding.AwayFromZero));
            // Whole days are folded into the hours so long recordings do not wrap. 90061 s is 1
            // day, 1 h, 1 min and 1 s, shown as 25 hours, 1 minute and 1 second.
            hours = tSpan.Days * 24 + tSpan.Hours;
            interval = dshHST.Interval;

            strTableCaption = CDictionary.GetDictionaryEntry("labelDSValuesHST");
            strTableCaption = strTableCaption.Replace("$01$", hours.ToString());
            strTableCaption = strTableCaption.Replace("$02$", tSpan.Minutes.ToString());
            strTableCaption = strTableCaption.Replace("$03$", tSpan.Seconds.ToString());
            // The interval is formatted with the shared NumberFormatInfo, so its decimal separator
            // follows that object rather than the thread culture.
            strTableCaption = strTableCaption.Replace("$04$", interval.ToString(CSharedObjects.NumberFormatInfo));

            // The post-average view appends a second line whose template reuses $01$ and $02$.
            // This works because the first line's placeholders were already replaced above, so
            // these Replace calls reach only the appended text.
            if (dshHST.TempGraphResultsDisplay == teNBM.Logging_RMS_Values)
            {
                // The averaging time is split with integer division into whole minutes and
                // remaining seconds. 125 gives 2 and 5, written as "02" and "05".
                int minpa = dshHST.TempPostAvgTime / 60;
                int secpa = dshHST.TempPostAvgTime - (minpa * 60);
                strTableCaption += "\n" + CDictionary.GetDictionaryEntry("labelDSPostAvg");
                strTableCaption = strTableCaption.Replace("$01$", minpa.ToString("00"));
                strTableCaption = strTableCaption.Replace("$02$", secpa.ToString("00"));
            }
            return strTableCaption;
        }

        /// <summary>
        /// Header width: 2 leading columns, then 2 columns for the post-average view or 8 (E and H
        /// blocks) for the other view, plus 3 for GPS. For example, the E/H view with GPS has 2 + 8
        /// + 3 = 13 columns.
        /// </summary>
        public static string[] GetColumnCaptionStringsHST(CDatasetHeaderHST_RM2 dshHST, bool GPSDataVisible)
        {
            string strTOR;
            // The width starts with the two leading columns and adds the block for the display
            // mode. The value builder repeats the same arithmetic for each row, so the two must
            // change together.
            int CountResultValuesPerMode = NrColumnsIdxAndDate;
            if (dshHST.TempGraphResultsDisplay == teNBM.Logging_RMS_Values)
                CountResultValuesPerMode += 2;
            else
                CountResultValuesPerMode += (NrColumnsValuesHST_RM2 * 2);
            if (GPSDataVisible)
                CountResultValuesPerMode += NrColumnsGpsHST;
            string[] strColumns = new string[CountResultValuesPerMode];

            int index = 0;
            // The Post-Avg caption uses the dictionary entry named after teNBM.Result_Type itself,
            // not the dataset's own result type.
            strTOR = CDictionary.GetDictionaryEntry(teNBM.Result_Type.ToString());

            strColumns[index++] = "Index";
            strColumns[index++] = CDictionary.GetDictionaryEntry("ColumnDSValuesDateTime");

            if (dshHST.TempGraphResultsDisplay == teNBM.Logging_RMS_Values)
            {
                // Peak view: one overload marker covering E and H, then the post-average value.
                strColumns[index++] = "OVL (E,H)";
                strColumns[index++] = "Post-Avg " + strTOR;
            }
            else
            {
                // E/H view: two blocks of overload marker, Max, Avg and Min, first E then H,
                // matching the eight value cells of each row.
                strColumns[index++] = "ovlE";
                strColumns[index++] = "MaxE";
                strColumns[index++] = "AvgE";
                strColumns[index++] = "MinE";
                strColumns[index++] = "ovlH";
                strColumns[index++] = "MaxH";
                strColumns[index++] = "AvgH";
                strColumns[index++] = "MinH";
            }
            if (GPSDataVisible)
            {
                strColumns[index++] = CDictionary.GetDictionaryEntry("ColumnDSValuesLatitude");
                strColumns[index++] = CDictionary.GetDictionaryEntry("ColumnDSValuesLongitude");
                strColumns[index++] = CDictionary.GetDictionaryEntry("ColumnDSValuesAltitude");
            }
            return strColumns;
        }

        #region Find Zoom Index

        /// <summary>
        /// Maps a list position to seconds on the zoom axis and keeps it when it lies in [XMin,
        /// XMax]. Index 0 maps to 0, and other indices map to (Count − Index) × Interval −
        /// Duration. With Count 10, Interval 2 and Duration 20, index 1 gives −2, index 5 gives −10
        /// and index 9 gives −18. Callers pair index i with sub-dataset Count − i − 1, so index 0
        /// is the last stored sample.
        /// </summary>
        static bool InsideZoomRangeHST(int Count, int Index, double Interval, double Duration, float XMin, float XMax, out double dSeconds)
        {
            if (Index == 0)
                dSeconds = 0;
            else
                dSeconds = -Duration + (Count - Index) * Interval;//0 <-> end
            // Both bounds are inclusive: a value equal to XMin or XMax counts as inside.
            if ((dSeconds < XMin) || (dSeconds > XMax))
                return false;
            return true;
        }
        #endregion
        /// <summary>
        /// Status for HST rows: one byte array for each sub-dataset inside the zoom range, in the
        /// same reversed order as the value rows. The peak view uses one flag for the post-average
        /// value. The E/H view uses eight slots, of which those at ColumnIndex0 and ColumnIndex4,
        /// the overload-marker positions, stay 0. Shaped probes get arrays of zeros.
        /// </summary>
        public static string[][] GetColumnValueStringsHST(CDatasetHeaderHST_RM2 dshHST, List<CSubDataset> SubDatasets, out byte[][] SignalStatus, bool GPSDataVisible)
        {
            bool eProbe;
            double limitVal;
            byte[] bytes;
            bool isPeakDisplay;

            eProbe = dshHST.IsShapedProbe;
            isPeakDisplay = dshHST.TempGraphResultsDisplay == teNBM.Logging_RMS_Values;

            int nsds = SubDatasets.Count;
            List<byte[]> statusList = new List<byte[]>(nsds);
            double hstSecs;
            CSubDatasetHST_RM2 subds;

            // Shaped probes get double.MaxValue, and their comparisons are skipped by the !eProbe
            // test anyway. In the peak view the limit stays in Nbm_V2_m2, the unit the
            // post-average values are compared in. The E/H statistics are compared in the stored
            // Unit.
            if (eProbe)
                limitVal = double.MaxValue;
            else
                if (isPeakDisplay)
                    limitVal = CSharedObjects.UnitConversion(dshHST.ProbeEmaxA, teNBM.Nbm_V2_m2, teNBM.Nbm_V2_m2);
                else
                    limitVal = CSharedObjects.UnitConversion(dshHST.ProbeEmaxA, teNBM.Nbm_V2_m2, dshHST.Unit);

            // XMax,XMin checked for inside
            double Interval = dshHST.Interval;
            // Duration and interval are read once before the loop; the value builder computes them
            // the same way, so both select the same rows.
            double dDuration = dshHST.GetPeriod(nsds);

            for (int i = 0; i < nsds; i++)
            {
                if (InsideZoomRangeHST(nsds, i, Interval, dDuration, dshHST.TempXMin, dshHST.TempXMax, out hstSecs))
                {
                    if (isPeakDisplay)
                        bytes = new byte[1];
                    else
                        bytes = new byte[8];
                    if (!eProbe)
                    {
                        if (isPeakDisplay)
                        {
                            // TempPostAvgValues is read at the reversed position nsds − i − 1, so
                            // it needs at least as many entries as SubDatasets.
                            if (dshHST.TempPostAvgValues[nsds - i - 1] > limitVal)
                            {
                                bytes[CVHConst.ColumnIndex0] = SignalOD;
                            }
                        }
                        else
                        {
                            // The cast needs every element to be a CSubDatasetHST_RM2; any other
                            // type throws InvalidCastException.
                            subds = (CSubDatasetHST_RM2)SubDatasets[nsds - i - 1];
                            if (subds.RssE_Max > limitVal)
                                bytes[CVHConst.ColumnIndex1] = SignalOD;
                            if (subds.RssE_Avg > limitVal)
                                bytes[CVHConst.ColumnIndex2] = SignalOD;
                            if (subds.RssE_Min > limitVal)
                                bytes[CVHConst.ColumnIndex3] = SignalOD;
                            if (subds.RssH_Max > limitVal)
                                bytes[CVHConst.ColumnIndex5] = SignalOD;
                            if (subds.RssH_Avg > limitVal)
                                bytes[CVHConst.ColumnIndex6] = SignalOD;
                            if (subds.RssH_Min > limitVal)
                                bytes[CVHConst.ColumnIndex7] = SignalOD;
                        }
                    }
                    statusList.Add(bytes);
                }
            }
            // The array has one entry for each value row returned below, in the same order.
            SignalStatus = statusList.ToArray();
            return GetColumnValueStringsHST(dshHST, SubDatasets, GPSDataVisible);
        }

        /// <summary>
        /// One text row for each in-range sub-dataset, newest first. Each row has the index and
        /// date, then either the overload marker and post-average value (peak view) or eight E/H
        /// cells, then optional GPS taken from that sub-dataset. Shaped probes show percentages;
        /// other probes show converted field strengths.
        /// </summary>
        public static string[][] GetColumnValueStringsHST(CDatasetHeaderHST_RM2 dshHST, List<CSubDataset> SubDatasets, bool GPSDataVisible)
        {
            bool eProbe, resAsPeak;
            double dVal;
            CSubDatasetHST_RM2 subds;
            DateTime dtW;
            int nResultColumns;
            string[] strColumns;
            List<string[]> cValueList;
            int nsds = SubDatasets.Count;
            double hstSecs;

            eProbe = dshHST.IsShapedProbe;
            resAsPeak = dshHST.TempGraphResultsDisplay == teNBM.Logging_RMS_Values;

            // XMax,XMin checked for inside
            cValueList = new List<string[]>(nsds);
            double Interval = dshHST.Interval;
            double dDuration = dshHST.GetPeriod(nsds);
            for (int i = 0; i < nsds; i++)
            {
                if (InsideZoomRangeHST(nsds, i, Interval, dDuration, dshHST.TempXMin, dshHST.TempXMax, out hstSecs))
                {
                    // The width is recomputed for each row but depends only on the display mode
                    // and the GPS flag, so every row is as long as the caption array from
                    // GetColumnCaptionStringsHST.
                    nResultColumns = NrColumnsIdxAndDate;
                    if (resAsPeak)
                        nResultColumns += 2;
                    else
                        nResultColumns += (NrColumnsValuesHST_RM2 * 2);
                    if (GPSDataVisible)
                        nResultColumns += NrColumnsGpsHST;
                    strColumns = new string[nResultColumns];

                    subds = (CSubDatasetHST_RM2)SubDatasets[nsds - i - 1];

                    nResultColumns = 0;
                    // Numbers count down: with 5 sub-datasets, i = 0 shows "5" for SubDatasets[4]
                    // and i = 4 shows "1". Rows outside the zoom range leave gaps in the
                    // numbering.
                    strColumns[nResultColumns++] = (nsds - i).ToString();
                    dtW = subds.TimeStamp;
                    // Each row uses its own sub-dataset's time stamp, formatted with the
                    // application date/time format and the shared DateTimeFormatInfo.
                    strColumns[nResultColumns++] = dtW.ToString(CApplicationSettings.DateAndTimeFormat, CSharedObjects.DateTimeFormatInfo);

                    // Overload cells show "!" when the relevant overload constant is set, nothing
                    // for OVL_Not_Loaded, and the enum member name for any other value. The peak
                    // view tests OVL_Over_Loaded, and the E/H view tests OVL_E_Over_Loaded and
                    // OVL_H_Over_Loaded. Shaped-probe values are rounded to two decimals (12.3456
                    // becomes 12.35) and narrowed to float before formatting.
                    if (eProbe)
                    {
                        if (resAsPeak)
                        {
                            // OVL
                            if (subds.OverloadE == teNBM.OVL_Over_Loaded)
                                strColumns[nResultColumns++] = "!";
                            else if (subds.OverloadE == teNBM.OVL_Not_Loaded)
                                strColumns[nResultColumns++] = "";
                            else
                                strColumns[nResultColumns++] = Enum.GetName(typeof(teNBM), subds.OverloadE);
                            // Peak
                            strColumns[nResultColumns++] = CSharedObjects.PercentValueToString(
                                (float)Math.Round(dshHST.TempPostAvgValues[nsds - i - 1], 2));
                        }
                        else
                        {
                            // OVL
                            if (subds.OverloadE == teNBM.OVL_E_Over_Loaded)
                                strColumns[nResultColumns++] = "!";
                            else if (subds.OverloadE == teNBM.OVL_Not_Loaded)
                                strColumns[nResultColumns++] = "";
                            else
                                strColumns[nResultColumns++] = Enum.GetName(typeof(teNBM), subds.OverloadE);
                            // Max
                            strColumns[nResultColumns++] = CSharedObjects.PercentValueToString(
                                (float)Math.Round(subds.RssE_Max, 2));
                            // Avg
                            strColumns[nResultColumns++] = CSharedObjects.PercentValueToString(
                                (float)Math.Round(subds.RssE_Avg, 2));
                            // Min
                            strColumns[nResultColumns++] = CSharedObjects.PercentValueToString(
                                (float)Math.Round(subds.RssE_Min, 2));
                            // OVL
                            if (subds.OverloadH == teNBM.OVL_H_Over_Loaded)
                                strColumns[nResultColumns++] = "!";
                            else if (subds.OverloadH == teNBM.OVL_Not_Loaded)
                                strColumns[nResultColumns++] = "";
                            else
                                strColumns[nResultColumns++] = Enum.GetName(typeof(teNBM), subds.OverloadH);
                            // Max
                            strColumns[nResultColumns++] = CSharedObjects.PercentValueToString(
                                (float)Math.Round(subds.RssH_Max, 2));
                            // Avg
                            strColumns[nResultColumns++] = CSharedObjects.PercentValueToString(
                                (float)Math.Round(subds.RssH_Avg, 2));
                            // Min
                            strColumns[nResultColumns++] = CSharedObjects.PercentValueToString(
                                (float)Math.Round(subds.RssH_Min, 2));
                        }
                    }
                    else
                    {
                        // Non-shaped probes show field strengths, converted to the display unit.
                        if (resAsPeak)
                        {
                            // OVL
                            if (subds.OverloadE == teNBM.OVL_Over_Loaded)
                                strColumns[nResultColumns++] = "!";
                            else if (subds.OverloadE == teNBM.OVL_Not_Loaded)
                                strColumns[nResultColumns++] = "";
                            else
                                strColumns[nResultColumns++] = Enum.GetName(typeof(teNBM), subds.OverloadE);
                            // Peak
                            dVal = CSharedObjects.UnitConversion(
                                dshHST.TempPostAvgValues[nsds - i - 1], teNBM.Nbm_V2_m2, dshHST.TempUnit);
                            // The post-average value is converted from Nbm_V2_m2, not from the
                            // stored Unit, and is not rounded first.
                            strColumns[nResultColumns++] = CSharedObjects.TriadValueToString(
                                dVal, dshHST.TempUnit, dshHST.TempResultsFormat);
                        }
                        else
                        {
                            // OVL
                            if (subds.OverloadE == teNBM.OVL_E_Over_Loaded)
                                strColumns[nResultColumns++] = "!";
                            else if (subds.OverloadE == teNBM.OVL_Not_Loaded)
                                strColumns[nResultColumns++] = "";
                            else
                                strColumns[nResultColumns++] = Enum.GetName(typeof(teNBM), subds.OverloadE);
                            // Max
                            dVal = CSharedObjects.UnitConversion((float)Math.Round(subds.RssE_Max, 2),
                                dshHST.Unit, dshHST.TempUnit);
                            // E/H statistics are rounded to two decimals in the stored Unit and
                            // only then converted. A value of 0.004 therefore becomes 0 before any
                            // unit change.
                            strColumns[nResultColumns++] = CSharedObjects.TriadValueToString(
                                dVal, dshHST.TempUnit, dshHST.TempResultsFormat);
                            // Avg
                            dVal = CSharedObjects.UnitConversion((float)Math.Round(subds.RssE_Avg, 2),
                                dshHST.Unit, dshHST.TempUnit);
                            strColumns[nResultColumns++] = CSharedObjects.TriadValueToString(
                                dVal, dshHST.TempUnit, dshHST.TempResultsFormat);
                            // Min
                            dVal = CSharedObjects.UnitConversion((float)Math.Round(subds.RssE_Min, 2),
                                dshHST.Unit, dshHST.TempUnit);
                            strColumns[nResultColumns++] = CSharedObjects.TriadValueToString(
                                dVal, dshHST.TempUnit, dshHST.TempResultsFormat);
                            // OVL
                            if (subds.OverloadH == teNBM.OVL_H_Over_Loaded)
                                strColumns[nResultColumns++] = "!";
                            else if (subds.OverloadH == teNBM.OVL_Not_Loaded)
                                strColumns[nResultColumns++] = "";
                            else
                                strColumns[nResultColumns++] = Enum.GetName(typeof(teNBM), subds.OverloadH);
                            // Max
                            dVal = CSharedObjects.UnitConversion((float)Math.Round(subds.RssH_Max, 2),
                                dshHST.Unit, dshHST.TempUnit);
                            strColumns[nResultColumns++] = CSharedObjects.TriadValueToString(
                                dVal, dshHST.TempUnit, dshHST.TempResultsFormat);
                            // Avg
                            dVal = CSharedObjects.UnitConversion((float)Math.Round(subds.RssH_Avg, 2),
                                dshHST.Unit, dshHST.TempUnit);
                            strColumns[nResultColumns++] = CSharedObjects.TriadValueToString(
                                dVal, dshHST.TempUnit, dshHST.TempResultsFormat);
                            // Min
                            dVal = CSharedObjects.UnitConversion((float)Math.Round(subds.RssH_Min, 2),
                                dshHST.Unit, dshHST.TempUnit);
                            strColumns[nResultColumns++] = CSharedObjects.TriadValueToString(
                                dVal, dshHST.TempUnit, dshHST.TempResultsFormat);
                        }
                    }

                    if (GPSDataVisible)
                    {
                        // Each row carries the position recorded with its own sub-dataset.
                        strColumns[nResultColumns++] = CSharedObjects.LatitudeValueToString(subds.GPSLatitude, CApplicationSettings.GPSFormat);
                        strColumns[nResultColumns++] = CSharedObjects.LongitudeValueToString(subds.GPSLongitude, CApplicationSettings.GPSFormat);
                        strColumns[nResultColumns++] = CSharedObjects.GPSAltitudeToString(subds.GPSAltitude, CApplicationSettings.GPSAltitudeUnit);
                    }

                    cValueList.Add(strColumns);
                }
            }
            return cValueList.ToArray();
        }
        #endregion HST


        #region S1
        /// <summary>
        /// Picks one of two caption keys depending on whether more than one position was measured.
        /// </summary>
        public static string GetTableCaptionS1_1(bool MoreThanOnePosition)
        {
            if (MoreThanOnePosition)
                return CDictionary.GetDictionaryEntry("labelDSValuesSpatialAvg2");
            else
                return CDictionary.GetDictionaryEntry("labelDSValuesSpatialAvg1");
        }

        /// <summary>
        /// Fixed caption from the dictionary entry labelDSValuesSpatialAvg3.
        /// </summary>
        public static string GetTableCaptionS1_2()
        {
            return CDictionary.GetDictionaryEntry("labelDSValuesSpatialAvg3");
        }
        public static string[] GetColumnCaptionStringsS1(CDatasetHeaderSPA dshSPA, bool GPSDataVisible)
        {
            // Three captions (position, date/time, field type), six with GPS. The field-type
            // caption is the dictionary entry named after the ProbeFieldType enum member.
            string[] strColumns = GPSDataVisible ? new string[6] : new string[3];

            strColumns[CVHConst.ColumnIndex0] = "Pos";
            strColumns[CVHConst.ColumnIndex1] = CDictionary.GetDictionaryEntry("ColumnDSValuesDateTime");
            strColumns[CVHConst.ColumnIndex2] = CDictionary.GetDictionaryEntry(dshSPA.ProbeFieldType.ToString());
            if (GPSDataVisible)
            {
                strColumns[CVHConst.ColumnIndex3] = CDictionary.GetDictionaryEntry("ColumnDSValuesLatitude");
                strColumns[CVHConst.ColumnIndex4] = CDictionary.GetDictionaryEntry("ColumnDSValuesLongitude");
                strColumns[CVHConst.ColumnIndex5] = CDictionary.GetDictionaryEntry("ColumnDSValuesAltitude");
            }
            return strColumns;
        }

        /// <summary>
        /// Status rows follow the S1 value rows exactly. There is one row for an empty list (the
        /// error row) or a single position; otherwise there are nsds + 1 rows, with row 0 reserved
        /// for the spatial average. Each row holds one flag, row 0 of the multi-position case is
        /// never flagged, and shaped probes never flag.
        /// </summary>
        public static string[][] GetColumnValueStringsS1(CDatasetHeaderSPA dshSPA, List<CSubDataset> SubDatasets, out byte[][] SignalStatus, bool GPSDataVisible)
        {
            bool eProbe = dshSPA.IsShapedProbe;
            int nsds = SubDatasets.Count;
            double limitVal;
            if (eProbe)
                limitVal = double.MaxValue;
            else
                limitVal = CSharedObjects.UnitConversion(dshSPA.ProbeEmaxA, teNBM.Nbm_V2_m2, dshSPA.Unit);

            if (nsds < 1)
            {
                SignalStatus = new byte[1][] { new byte[1] };
            }
            else if (nsds == 1)
            {
                SignalStatus = new byte[1][] { new byte[1] };
                CSubDatasetS1 subds1 = (CSubDatasetS1)SubDatasets[0];
                // A single position compares its Rss in the stored Unit with the converted limit.
                if (false == eProbe
                    && subds1.Rss > limitVal)
                    SignalStatus[0][0] = SignalOD;
            }
            else
            {
                SignalStatus = new byte[nsds + 1][]; //+1 overall rss for spatial average
                SignalStatus[0] = new byte[1];
                // Row i belongs to SubDatasets[i − 1], shifted by one because row 0 is the average
                // row.
                for (int i = 1; i <= nsds; i++)
                {
                    SignalStatus[i] = new byte[1];
                    CSubDatasetS1 subds1 = (CSubDatasetS1)SubDatasets[i - 1];
                    if (false == eProbe
                        && subds1.Rss > limitVal)
                        SignalStatus[i][0] = SignalOD;
                }
            }
            return GetColumnValueStringsS1(dshSPA, SubDatasets, GPSDataVisible);
        }

        /// <summary>
        /// An empty list yields one placeholder row "1", "Error", "Error" of three cells, whatever
        /// GPSDataVisible is. One sub-dataset yields one row timed at the header's StoringDateTime.
        /// More yields an average row 0 followed by one row per position.
        /// </summary>
        public static string[][] GetColumnValueStringsS1(CDatasetHeaderSPA dshSPA, List<CSubDataset> SubDatasets, bool GPSDataVisible)
        {
            string[][] cValues;
            int nsds = SubDatasets.Count;
            if (nsds < 1)
            {
                cValues = new string[1][];
                cValues[0] = new string[] { "1", "Error", "Error" };
            }
            else if (nsds == 1)
            {
                cValues = new string[1][];
                if (GPSDataVisible)
                    cValues[0] = new string[6];
                else
                    cValues[0] = new string[3];
                CSubDatasetS1 subds1 = (CSubDatasetS1)SubDatasets[0];
                cValues[0][CVHConst.ColumnIndex0] = "1";
                cValues[0][CVHConst.ColumnIndex1] = dshSPA.StoringDateTime.ToString(CApplicationSettings.DateAndTimeFormat,
                    CSharedObjects.DateTimeFormatInfo);
                if (dshSPA.IsShapedProbe)
                {
                    cValues[0][CVHConst.ColumnIndex2] = CSharedObjects.PercentValueToString(subds1.Rss);
                }
                else
                {
                    double dOutVal;
                    dOutVal = CSharedObjects.UnitConversion(subds1.Rss, dshSPA.Unit, dshSPA.TempUnit);
                    cValues[0][CVHConst.ColumnIndex2] = CSharedObjects.TriadValueToString(dOutVal, dshSPA.TempUnit, dshSPA.TempResultsFormat);
                }
                if (GPSDataVisible)
                {
                    cValues[0][CVHConst.ColumnIndex3] = CSharedObjects.LatitudeValueToString(subds1.GPSLatitude, CApplicationSettings.GPSFormat);
                    cValues[0][CVHConst.ColumnIndex4] = CSharedObjects.LongitudeValueToString(subds1.GPSLongitude, CApplicationSettings.GPSFormat);
                    cValues[0][CVHConst.ColumnIndex5] = CSharedObjects.GPSAltitudeToString(subds1.GPSAltitude, CApplicationSettings.GPSAltitudeUnit);
                }
            }
            else
            {
                double sum = 0;
                // The average row 0 is allocated with the others but filled after the loop, once
                // the sum is complete.
                cValues = new string[nsds + 1][];
                for (int i = 0; i < nsds + 1; i++)
                {
                    if (GPSDataVisible)
                        cValues[i] = new string[6];
                    else
                        cValues[i] = new string[3];
                }
                // For field-strength probes, each reading is converted to V/m (Nbm_V2_m2) before it
                // is added, so all positions are averaged in one unit. The mean is converted to
                // the display unit only once, afterwards. Two readings of 2 and 4 V/m average to 3
                // V/m. Shaped-probe percentages are averaged as they are.
                for (int i = 1; i <= nsds; i++)
                {
                    CSubDatasetS1 subds1 = (CSubDatasetS1)SubDatasets[i - 1];
                    if (dshSPA.IsShapedProbe)
                    {
                        sum += subds1.Rss;
                    }
                    else
                    {
                        double d = CSharedObjects.UnitConversion(subds1.Rss, dshSPA.Unit, teNBM.Nbm_V2_m2);
                        sum += d;
                    }
                    cValues[i][CVHConst.ColumnIndex0] = i.ToString();
                    // Each position's time is the header time plus StoringTime / SampleRate
                    // seconds, computed in milliseconds. StoringTime 50 at SampleRate 10 gives
                    // 5000 ms, 5 s after StoringDateTime.
                    DateTime dt = dshSPA.StoringDateTime.AddMilliseconds(subds1.StoringTime * 1000d / dshSPA.SampleRate);
                    cValues[i][CVHConst.ColumnIndex1] = dt.ToString(CApplicationSettings.DateAndTimeFormat,
                        CSharedObjects.DateTimeFormatInfo);
                    if (dshSPA.IsShapedProbe)
                    {
                        cValues[i][CVHConst.ColumnIndex2] = CSharedObjects.PercentValueToString(subds1.Rss);
                    }
                    else
                    {
                        double dOutVal;
                        dOutVal = CSharedObjects.UnitConversion(subds1.Rss, dshSPA.Unit, dshSPA.TempUnit);
                        cValues[i][CVHConst.ColumnIndex2] = CSharedObjects.TriadValueToString(dOutVal, dshSPA.TempUnit, dshSPA.TempResultsFormat);
                    }
                    if (GPSDataVisible)
                    {
                        cValues[i][CVHConst.ColumnIndex3] = CSharedObjects.LatitudeValueToString(subds1.GPSLatitude, CApplicationSettings.GPSFormat);
                        cValues[i][CVHConst.ColumnIndex4] = CSharedObjects.LongitudeValueToString(subds1.GPSLongitude, CApplicationSettings.GPSFormat);
                        cValues[i][CVHConst.ColumnIndex5] = CSharedObjects.GPSAltitudeToString(subds1.GPSAltitude, CApplicationSettings.GPSAltitudeUnit);
                    }
                }
                // Both branches divide by the count, so shaped readings of 40 % and 60 % average
                // to 50 %. nsds is at least 2 here, so the divisor is never zero.
                if (dshSPA.IsShapedProbe)
                {
                    sum /= nsds;
                }
                else
                {
                    sum /= nsds;
                }
                // The average row is labeled with the position range, "1-3" for three positions,
                // and carries the header time.
                cValues[0][0] = "1-" + nsds.ToString();
                cValues[0][1] = dshSPA.StoringDateTime.ToString(CApplicationSettings.DateAndTimeFormat,
                    CSharedObjects.DateTimeFormatInfo);
                if (dshSPA.IsShapedProbe)
                {
                    cValues[0][2] = CSharedObjects.PercentValueToString(sum);
                }
                else
                {
                    double dOutVal;
                    // The mean is still in Nbm_V2_m2 after the loop, so it is converted from that
                    // unit, not from the stored Unit.
                    dOutVal = CSharedObjects.UnitConversion(sum, teNBM.Nbm_V2_m2, dshSPA.TempUnit);
                    cValues[0][2] = CSharedObjects.TriadValueToString(dOutVal, dshSPA.TempUnit, dshSPA.TempResultsFormat);
                }
                // The average has no single position, so its GPS cells are empty.
                if (GPSDataVisible)
                    cValues[0][3] = cValues[0][4] = cValues[0][5] = string.Empty;
            }
            return cValues;
        }
        #endregion S1


        #region TIM
        /// <summary>
        /// Duration is CountSubDSs × TimerInterval seconds: 120 samples at 30 s give 3600 s, shown
        /// as 1 hour, 0 minutes and 0 seconds. $01$ to $05$ take the start time, hours, minutes,
        /// seconds and interval.
        /// </summary>
        public static string GetTableCaptionTIM(CDatasetHeaderTIM dshTIM, int CountSubDSs)
        {
            string strTableCaption;
            TimeSpan tSpan;
            int hours;
            tSpan = TimeSpan.FromSeconds(CountSubDSs * dshTIM.TimerInterval);
            hours = tSpan.Days * 24 + tSpan.Hours;

            strTableCaption = CDictionary.GetDictionaryEntry("labelDSValuesTimer");
            strTableCaption = strTableCaption.Replace("$01$", dshTIM.StoringDateTime.ToString(CApplicationSettings.TimeFormat, CSharedObjects.DateTimeFormatInfo));
            strTableCaption = strTableCaption.Replace("$02$", hours.ToString());
            strTableCaption = strTableCaption.Replace("$03$", tSpan.Minutes.ToString());
            strTableCaption = strTableCaption.Replace("$04$", tSpan.Seconds.ToString());
            strTableCaption = strTableCaption.Replace("$05$", dshTIM.TimerInterval.ToString());

            // Same placeholder order as the HST caption: the appended line's $01$ and $02$ are
            // replaced only after the main template's.
            if (dshTIM.TempGraphResultsDisplay == teNBM.Logging_RMS_Values)
            {
                int minpa = dshTIM.TempPostAvgTime / 60;
                int secpa = dshTIM.TempPostAvgTime - (minpa * 60);
                strTableCaption += "\n" + CDictionary.GetDictionaryEntry("labelDSPostAvg");
                strTableCaption = strTableCaption.Replace("$01$", minpa.ToString("00"));
                strTableCaption = strTableCaption.Replace("$02$", secpa.ToString("00"));
            }
            return strTableCaption;
        }

        public static string[] GetColumnCaptionStringsT1(CDatasetHeaderTIM dshTIM, bool GPSDataVisible)
        {
            string strTOR;
            // Three leading columns (index, date/time, zeroing marker), then 1 post-average or 3
            // statistic columns, then 3 GPS columns: 4, 6, 7 or 9 captions.
            int CountResultValuesPerMode = NrColumnsIdxAndDate + 1;
            if (dshTIM.TempGraphResultsDisplay == teNBM.Logging_RMS_Values)
                CountResultValuesPerMode++;
            else
                CountResultValuesPerMode += 3;
            if (GPSDataVisible)
                CountResultValuesPerMode += NrColumnsGpsHST;
            string[] strColumns = new string[CountResultValuesPerMode];

            int index = 0;
            // strTOR appends the localized probe field type in parentheses to each value caption.
            strTOR = " (" + CDictionary.GetDictionaryEntry(dshTIM.ProbeFieldType.ToString()) + ")";

            strColumns[index++] = "Index";
            strColumns[index++] = CDictionary.GetDictionaryEntry("ColumnDSValuesDateTime");
            strColumns[index++] = "Zero";

            if (dshTIM.TempGraphResultsDisplay == teNBM.Logging_RMS_Values)
                strColumns[index++] = "Post-Avg" + strTOR;
            else
            {
                strColumns[index++] = "Max" + strTOR;
                strColumns[index++] = "Avg" + strTOR;
                strColumns[index++] = "Min" + strTOR;
            }
            if (GPSDataVisible)
            {
                strColumns[index++] = CDictionary.GetDictionaryEntry("ColumnDSValuesLatitude");
                strColumns[index++] = CDictionary.GetDictionaryEntry("ColumnDSValuesLongitude");
                strColumns[index++] = CDictionary.GetDictionaryEntry("ColumnDSValuesAltitude");
            }
            return strColumns;
        }

        #region Find Zoom Index

        /// <summary>
        /// Timer samples sit at (Index + 1) × TimerInterval seconds, so the first one is one
        /// interval after the start. With a 2 s interval, index 0 is at 2 s and index 4 at 10 s.
        /// Both bounds are inclusive.
        /// </summary>
        static bool InsideZoomRangeTIM(int Count, int Index, float TimerInterval, float XMin, float XMax, out float rSeconds)
        {
            rSeconds = (Index + 1) * TimerInterval;
            if ((rSeconds < XMin) || (rSeconds > XMax))
                return false;
            return true;
        }
        #endregion

        /// <summary>
        /// Status for timer rows: one array for each in-range sample in list order, matching the
        /// value rows. The peak view has one flag from TempPostAvgValuesE[i]; otherwise there are
        /// three flags for Max, Avg and Min. Shaped probes leave every flag at 0.
        /// </summary>
        public static string[][] GetColumnValueStringsT1(CDatasetHeaderTIM dshTIM, List<CSubDataset> SubDatasets, out byte[][] SignalStatus, bool GPSDataVisible)
        {
            bool isPeakDisplay = dshTIM.TempGraphResultsDisplay == teNBM.Logging_RMS_Values;
            bool eProbe = dshTIM.IsShapedProbe;
            int nsds = SubDatasets.Count;
            float rsec;
            double limitVal;
            byte[] bytes;
            List<byte[]> statusList = new List<byte[]>(nsds);
            if (eProbe)
                limitVal = double.MaxValue;
            else
            {
                // Post-average values are compared in V/m (Nbm_V2_m2), the unit they are converted
                // from when displayed. The statistics stored with each sample are compared in the
                // stored unit.
                if (isPeakDisplay)
                    limitVal = CSharedObjects.UnitConversion(dshTIM.ProbeEmaxA, teNBM.Nbm_V2_m2, teNBM.Nbm_V2_m2);
                else
                    limitVal = CSharedObjects.UnitConversion(dshTIM.ProbeEmaxA, teNBM.Nbm_V2_m2, dshTIM.Unit);
            }
            for (int i = 0; i < nsds; i++)
            {
                if (InsideZoomRangeTIM(nsds, i, dshTIM.TimerInterval, dshTIM.TempXMin, dshTIM.TempXMax, out rsec))
                {
                    if (isPeakDisplay)
                        bytes = new byte[1];
                    else
                        bytes = new byte[3];
                    if (!eProbe)
                    {
                        if (isPeakDisplay)
                        {
                            // TempPostAvgValuesE is read at the sample index, so it needs at least
                            // as many entries as SubDatasets.
                            if (dshTIM.TempPostAvgValuesE[i] > limitVal)
                            {
                                bytes[CVHConst.ColumnIndex0] = SignalOD;
                            }
                        }
                        else
                        {
                            // The cast needs CSubDatasetT1 elements; each statistic is compared in
                            // the stored Unit.
                            CSubDatasetT1 subds = (CSubDatasetT1)SubDatasets[i];
                            if (subds.RssMax > limitVal)
                                bytes[CVHConst.ColumnIndex0] = SignalOD;
                            if (subds.RssAvg > limitVal)
                                bytes[CVHConst.ColumnIndex1] = SignalOD;
                            if (subds.RssMin > limitVal)
                                bytes[CVHConst.ColumnIndex2] = SignalOD;
                        }
                    }
                    statusList.Add(bytes);
                }
            }
            SignalStatus = statusList.ToArray();
            return GetColumnValueStringsT1(dshTIM, SubDatasets, GPSDataVisible);
        }

        /// <summary>
        /// One text row for each in-range timer sample: number, time, zeroing marker, then the
        /// post-average value or Max/Avg/Min, then that sample's GPS position.
        /// </summary>
        public static string[][] GetColumnValueStringsT1(CDatasetHeaderTIM dshTIM, List<CSubDataset> SubDatasets, bool GPSDataVisible)
        {
            bool eProbe = dshTIM.IsShapedProbe;
            bool resAsPeak = dshTIM.TempGraphResultsDisplay == teNBM.Logging_RMS_Values;
            double dVal;
            int nsds = SubDatasets.Count;
            int nResultColumns;
            float rsec;
            CSubDatasetT1 subds;
            string[] strColumns;
            List<string[]> cValueList = new List<string[]>(nsds);
            for (int i = 0; i < nsds; i++)
            {
                if (InsideZoomRangeTIM(nsds, i, dshTIM.TimerInterval, dshTIM.TempXMin, dshTIM.TempXMax, out rsec))
                {
                    // Three leading cells plus 1 or 3 value cells plus GPS, the same counts as
                    // GetColumnCaptionStringsT1.
                    nResultColumns = 3;
                    if (resAsPeak)
                        nResultColumns++;
                    else
                        nResultColumns += 3;
                    if (GPSDataVisible)
                        nResultColumns += NrColumnsGpsHST;
                    strColumns = new string[nResultColumns];

                    subds = (CSubDatasetT1)SubDatasets[i];

                    nResultColumns = 0;
                    // Numbers are positions in the full list, so a zoomed view may start at "7".
                    strColumns[nResultColumns++] = (i + 1).ToString();
                    // The time is the start time plus rsec from the range test, so the first
                    // sample is shown one interval after StoringDateTime.
                    DateTime dt = dshTIM.StoringDateTime.AddSeconds(rsec);
                    strColumns[nResultColumns++] = dt.ToString(CApplicationSettings.DateAndTimeFormat, CSharedObjects.DateTimeFormatInfo);
                    // "!" marks samples whose ZeroingFlag is Zeroing_makes_no_sense; any other
                    // flag leaves the cell empty.
                    if (subds.ZeroingFlag == teNBM.Zeroing_makes_no_sense)
                        strColumns[nResultColumns++] = "!";
                    else
                        strColumns[nResultColumns++] = string.Empty;
                    if (eProbe)
                    {
                        if (resAsPeak)
                        {
                            strColumns[nResultColumns++] = CSharedObjects.PercentValueToString(
                             dshTIM.TempPostAvgValuesE[i]);
                        }
                        else
                        {
                            // Shaped-probe percentages are formatted as stored, without the
                            // two-decimal rounding of the HST table.
                            strColumns[nResultColumns++] = CSharedObjects.PercentValueToString(
                             subds.RssMax);
                            strColumns[nResultColumns++] = CSharedObjects.PercentValueToString(
                             subds.RssAvg);
                            strColumns[nResultColumns++] = CSharedObjects.PercentValueToString(
                             subds.RssMin);
                        }
                    }
                    else
                    {
                        if (resAsPeak)
                        {
                            // Post-average values are held in V/m (Nbm_V2_m2), so they are converted
                            // from that unit and not from the stored unit.
                            dVal = CSharedObjects.UnitConversion(dshTIM.TempPostAvgValuesE[i],
                                 teNBM.Nbm_V2_m2, dshTIM.TempUnit);
                            strColumns[nResultColumns++] = CSharedObjects.TriadValueToString(
                                dVal, dshTIM.TempUnit, dshTIM.TempResultsFormat);
                        }
                        else
                        {
                            // Statistics are held in the dataset's Unit and converted to the
                            // display unit one by one.
                            dVal = CSharedObjects.UnitConversion(subds.RssMax,
                                dshTIM.Unit, dshTIM.TempUnit);
                            strColumns[nResultColumns++] = CSharedObjects.TriadValueToString(
                                dVal, dshTIM.TempUnit, dshTIM.TempResultsFormat);
                            dVal = CSharedObjects.UnitConversion(subds.RssAvg,
                                dshTIM.Unit, dshTIM.TempUnit);
                            strColumns[nResultColumns++] = CSharedObjects.TriadValueToString(
                                dVal, dshTIM.TempUnit, dshTIM.TempResultsFormat);
                            dVal = CSharedObjects.UnitConversion(subds.RssMin,
                                dshTIM.Unit, dshTIM.TempUnit);
                            strColumns[nResultColumns++] = CSharedObjects.TriadValueToString(
                                dVal, dshTIM.TempUnit, dshTIM.TempResultsFormat);
                        }
                    }
                    if (GPSDataVisible)
                    {
                        strColumns[nResultColumns++] = CSharedObjects.LatitudeValueToString(subds.GPSLatitude, CApplicationSettings.GPSFormat);
                        strColumns[nResultColumns++] = CSharedObjects.LongitudeValueToString(subds.GPSLongitude, CApplicationSettings.GPSFormat);
                        strColumns[nResultColumns++] = CSharedObjects.GPSAltitudeToString(subds.GPSAltitude, CApplicationSettings.GPSAltitudeUnit);
                    }

                    cValueList.Add(strColumns);
                }
            }
            return cValueList.ToArray();
        }
        #endregion TIM


        #region CON
        /// <summary>
        /// Threshold text is a percentage for shaped probes, or a field strength formatted in the
        /// stored Unit without conversion to TempUnit. With Store_on_condition,
        /// labelDSValuesCond1_1 gets the upper threshold in $01$ and the lower in $02$. Otherwise
        /// the upper threshold is appended to labelDSValuesCond1.
        /// </summary>
        public static string GetTableCaptionC1(CDatasetHeaderCON dshCON)
        {
            string strTableCaption, strHelp;
            if (dshCON.IsShapedProbe)
            {
                strTableCaption = CSharedObjects.PercentValueToString(dshCON.UpperThreshold);
            }
            else
            {
                strTableCaption = CSharedObjects.TriadValueToString(
                    dshCON.UpperThreshold, dshCON.Unit, dshCON.TempResultsFormat);
            }
            if (dshCON.StoreCondition == teNBM.Store_on_condition)
            {
                strHelp = CDictionary.GetDictionaryEntry("labelDSValuesCond1_1");
                strHelp = strHelp.Replace("$01$", strTableCaption);
                // strTableCaption is reused as scratch space for the formatted lower threshold.
                if (dshCON.IsShapedProbe)
                {
                    strTableCaption = CSharedObjects.PercentValueToString(dshCON.LowerThreshold);
                }
                else
                {
                    strTableCaption = CSharedObjects.TriadValueToString(
                        dshCON.LowerThreshold, dshCON.Unit, dshCON.TempResultsFormat);
                }
                strHelp = strHelp.Replace("$02$", strTableCaption);
            }
            else
            {
                strHelp = CDictionary.GetDictionaryEntry("labelDSValuesCond1");
                strHelp += strTableCaption;
            }
            return strHelp;
        }

        /// <summary>
        /// Fixed caption from the dictionary entry labelDSValuesCond2.
        /// </summary>
        public static string GetTableCaptionC1a()
        {
            return CDictionary.GetDictionaryEntry("labelDSValuesCond2");
        }
        /// <summary>
        /// Index, date/time and field-type captions, plus an optional status caption and an
        /// optional GPS block: 3, 4 (status), 6 (GPS) or 7 (both) captions.
        /// </summary>
        public static string[] GetColumnCaptionStringsC1(CDatasetHeaderCON dshCON, bool StatusVisible, bool GPSDataVisible)
        {
            int index;
            string[] strColumns;
            // & on two bools evaluates both operands and gives the same result as &&.
            if (StatusVisible & GPSDataVisible)
                strColumns = new string[7];
            else if (StatusVisible)
                strColumns = new string[4];
            else if (GPSDataVisible)
                strColumns = new string[6];
            else
                strColumns = new string[3];

            strColumns[CVHConst.ColumnIndex0] = "Index";
            strColumns[CVHConst.ColumnIndex1] = CDictionary.GetDictionaryEntry("ColumnDSValuesDateTime");
            strColumns[CVHConst.ColumnIndex2] = CDictionary.GetDictionaryEntry(dshCON.ProbeFieldType.ToString());
            if (StatusVisible)
            {
                // The status caption uses the raw enum name of ProbeFieldType, not its dictionary
                // entry.
                strColumns[CVHConst.ColumnIndex3] = "Status" + " [" + dshCON.ProbeFieldType.ToString() + "]";
            }
            if (GPSDataVisible)
            {
                // GPS captions start right after the status column, at 4, when it is shown, and
                // otherwise at 3.
                index = 3;
                if (StatusVisible)
                    index++;
                strColumns[index++] = CDictionary.GetDictionaryEntry("ColumnDSValuesLatitude");
                strColumns[index++] = CDictionary.GetDictionaryEntry("ColumnDSValuesLongitude");
                strColumns[index] = CDictionary.GetDictionaryEntry("ColumnDSValuesAltitude");
            }
            return strColumns;
        }
        #region Find Zoom Index
        /// <summary>
        /// Converts the StoringTime counter to seconds (25 at a rate of 5 gives 5 s) and tests it
        /// inclusively. With SampleRate 0 the float quotient is infinite, or NaN when StoringTime
        /// is also 0; NaN fails both comparisons and so counts as inside.
        /// </summary>
        static bool InsideZoomRangeCON(float StoringTime, float SampleRate, float XMin, float XMax, out float rSeconds)
        {
            rSeconds = StoringTime / SampleRate;
            if ((rSeconds < XMin) || (rSeconds > XMax))
                return false;
            return true;
        }
        #endregion

        /// <summary>
        /// One flag for each sub-dataset inside the zoom range, in list order. Rss in the stored
        /// Unit is compared with ProbeEmaxA converted to that unit, and shaped probes keep 0.
        /// StatusVisible is only passed on to the value builder.
        /// </summary>
        public static string[][] GetColumnValueStringsC1(CDatasetHeaderCON dshCON, List<CSubDataset> SubDatasets, bool StatusVisible, out byte[][] SignalStatus, bool GPSDataVisible)
        {
            bool eProbe = dshCON.IsShapedProbe;
            int nsds = SubDatasets.Count;
            CSubDatasetC1 subds;
            float rsec;
            float samplerate = dshCON.SampleRate;
            double limitVal;
            byte[] bytes;
            List<byte[]> statusList = new List<byte[]>(nsds);
            
            if (eProbe)
                limitVal = double.MaxValue;
            else
                limitVal = CSharedObjects.UnitConversion(dshCON.ProbeEmaxA, teNBM.Nbm_V2_m2, dshCON.Unit);
            
            // StoringTime - first value is 1
            for (int i = 0; i < nsds; i++)
            {
                // The cast needs CSubDatasetC1 elements; each element's own StoringTime decides
                // whether it is in range.
                subds = (CSubDatasetC1)SubDatasets[i];
                if (InsideZoomRangeCON(subds.StoringTime, samplerate, dshCON.TempXMin, dshCON.TempXMax, out rsec))
                {
                    // One flag per row, even when the status column is shown.
                    bytes = new byte[1];
                    if (!eProbe)
                    {
                        if (subds.Rss > limitVal)
                            bytes[CVHConst.ColumnIndex0] = SignalOD;
                    }
                    statusList.Add(bytes);
                }
            }
            SignalStatus = statusList.ToArray();
            return GetColumnValueStringsC1(dshCON, SubDatasets, StatusVisible, GPSDataVisible);
        }

        /// <summary>
        /// Row for each in-range sample: number, time, value, optional F/L/- status, optional GPS.
        /// The time is StoringDateTime plus rsec, the StoringTime / SampleRate seconds from the
        /// range test.
        /// </summary>
        public static string[][] GetColumnValueStringsC1(CDatasetHeaderCON dshCON, List<CSubDataset> SubDatasets, bool StatusVisible, bool GPSDataVisible)
        {
            bool eProbe = dshCON.IsShapedProbe;
            int nsds = SubDatasets.Count;
            CSubDatasetC1 subds;
            double dVal;
            int nResultColumns;
            float rsec;
            float samplerate = dshCON.SampleRate;
            DateTime dt;
            string[] strColumns;
            List<string[]> cValueList = new List<string[]>(nsds);
            // StoringTime - first value is 1
            for (int i = 0; i < nsds; i++)
            {
                subds = (CSubDatasetC1)SubDatasets[i];
                if (InsideZoomRangeCON(subds.StoringTime, samplerate, dshCON.TempXMin, dshCON.TempXMax, out rsec))
                {
                    nResultColumns = NrColumnsIdxAndDate;
                    nResultColumns += 1;
                    if (StatusVisible)
                        nResultColumns += 1;
                    if (GPSDataVisible)
                        nResultColumns += NrColumnsGpsHST;
                    strColumns = new string[nResultColumns];

                    nResultColumns = 0;
                    // The number is the position in the full list (i + 1), so filtered-out samples
                    // leave gaps.
                    strColumns[nResultColumns++] = (i + 1).ToString();
                    dt = dshCON.StoringDateTime.AddSeconds(rsec);
                    strColumns[nResultColumns++] = dt.ToString(CApplicationSettings.DateAndTimeFormat, CSharedObjects.DateTimeFormatInfo);
                    if (eProbe)
                    {
                        strColumns[nResultColumns++] = CSharedObjects.PercentValueToString(subds.Rss);
                    }
                    else
                    {
                        dVal = CSharedObjects.UnitConversion(subds.Rss, dshCON.Unit, dshCON.TempUnit);
                        strColumns[nResultColumns++] = CSharedObjects.TriadValueToString(
                            dVal, dshCON.TempUnit, dshCON.TempResultsFormat);
                    }
                    if (StatusVisible)
                    {
                        // "F" for CO_First_Value_In_View, "L" for CO_Last_Value_In_View, "-" for
                        // any other flag.
                        if (subds.ConditionFlag == teNBM.CO_First_Value_In_View)
                            strColumns[nResultColumns++] = "F";
                        else if (subds.ConditionFlag == teNBM.CO_Last_Value_In_View)
                            strColumns[nResultColumns++] = "L";
                        else
                            strColumns[nResultColumns++] = "-";
                    }
                    if (GPSDataVisible)
                    {
                        strColumns[nResultColumns++] = CSharedObjects.LatitudeValueToString(subds.GPSLatitude, CApplicationSettings.GPSFormat);
                        strColumns[nResultColumns++] = CSharedObjects.LongitudeValueToString(subds.GPSLongitude, CApplicationSettings.GPSFormat);
                        // The last GPS cell is written without advancing the counter, since
                        // nothing follows it.
                        strColumns[nResultColumns] = CSharedObjects.GPSAltitudeToString(subds.GPSAltitude, CApplicationSettings.GPSAltitudeUnit);
                    }

                    cValueList.Add(strColumns);
                }
            }
            return cValueList.ToArray();
        }
        #endregion CON


        #region EHP, LFM, LFT, LFS

        /// <summary>
        /// Per-unit upper bound used by the LF*, WPV and WPH status checks, which compare in the
        /// stored unit. Units not listed return 0, so any positive reading in such a unit is
        /// flagged. ResultUnit_Log_W_per_m2 and ResultUnit_UnityA_per_m return Single.MaxValue, so
        /// readings in them are in effect never flagged.
        /// </summary>
        public static double SignalMaxForValueEHPLimit(teNBM Unit)
        {
            switch (Unit)
            {
                case teNBM.ResultUnit_mW_per_m2:
                    return 1000;
                case teNBM.ResultUnit_W_per_m2:
                    return 100;
                case teNBM.ResultUnit_A_per_m:
                    return 100;
                case teNBM.ResultUnit_uT:
                    return 10;
                case teNBM.ResultUnit_mA_per_m:
                    return 1000;
                case teNBM.ResultUnit_T:
                    return 100;
                case teNBM.ResultUnit_G:
                    return 7957.747155;
                case teNBM.ResultUnit_mG:
                    return 79.57747155;
                case teNBM.ResultUnit_Log_W_per_m2:
                case teNBM.ResultUnit_UnityA_per_m:
                    return Single.MaxValue;
                default:
                    return 0;
            }
        }
        /// <summary>
        /// Returns SignalOD when dVal is strictly above the unit's bound, otherwise 0. For
        /// ResultUnit_uT the bound is 10, so 10 gives 0 and 10.5 gives SignalOD.
        /// </summary>
        public static byte SignalStatusForValueEHPLimit(teNBM Unit, double dVal)
        {
            double valMax = SignalMaxForValueEHPLimit(Unit);
            if (dVal > valMax)
                return SignalOD;
            return 0;
        }

        public static string[] GetColumnCaptionStringsLFM(CDatasetHeaderLFM dshLFM)
        {
            return GetColumnCaptionStringsLFM(dshLFM, false);
        }
        public static string[] GetColumnCaptionStringsLFM(CDatasetHeaderLFM dshLFM, bool GPSDataVisible)
        {
            string[] strColumns;
            // Seven captions: type of result, Actual, Maximum, Average, Minimum, frequency and
            // span; ten with GPS.
            int CountResultValuesPerMode = 7;
            if (GPSDataVisible)
                CountResultValuesPerMode += NrColumnsGpsHST;
            strColumns = new string[CountResultValuesPerMode];

            int index = 0;
            strColumns[index++] = CDictionary.GetDictionaryEntry("ColumnDSValuesTypeOfResult");
            strColumns[index++] = "Actual";
            strColumns[index++] = "Maximum";
            strColumns[index++] = "Average";
            strColumns[index++] = "Minimum";
            strColumns[index++] = CDictionary.GetDictionaryEntry("labelFrequency");
            strColumns[index++] = CDictionary.GetDictionaryEntry("ColumnDSValuesSpan");
            if (GPSDataVisible)
            {
                strColumns[index++] = CDictionary.GetDictionaryEntry("ColumnDSValuesLatitude");
                strColumns[index++] = CDictionary.GetDictionaryEntry("ColumnDSValuesLongitude");
                strColumns[index++] = CDictionary.GetDictionaryEntry("ColumnDSValuesAltitude");
            }
            return strColumns;
        }

        /// <summary>
        /// Row without GPS columns.
        /// </summary>
        public static string[][] GetColumnValueStringsLFM(CDatasetHeaderLFM dshLFM)
        {
            return GetColumnValueStringsLFM(dshLFM, false);
        }
        /// <summary>
        /// Four flags for Act, Max, Avg and Min, each from the per-unit bound for the stored Unit;
        /// the probe kind is not checked.
        /// </summary>
        public static string[][] GetColumnValueStringsLFM(CDatasetHeaderLFM dshLFM, out byte[][] SignalStatus)
        {
            SignalStatus = new byte[CVHConst.RowsPerContentValues][] 
            { 
                new byte[4]
            };
            SignalStatus[0][0] = SignalStatusForValueEHPLimit(dshLFM.Unit, dshLFM.RssAct);
            SignalStatus[0][1] = SignalStatusForValueEHPLimit(dshLFM.Unit, dshLFM.RssMax);
            SignalStatus[0][2] = SignalStatusForValueEHPLimit(dshLFM.Unit, dshLFM.RssAvg);
            SignalStatus[0][3] = SignalStatusForValueEHPLimit(dshLFM.Unit, dshLFM.RssMin);
            return GetColumnValueStringsLFM(dshLFM, false);
        }

        /// <summary>
        /// One row: the result type derived from FieldTyp, the four statistics converted with
        /// UnitConversionEHP from the stored Unit to TempUnit, the frequency cell, the span and
        /// optional GPS.
        /// </summary>
        public static string[][] GetColumnValueStringsLFM(CDatasetHeaderLFM dshLFM, bool GPSDataVisible)
        {
            string[][] cValues;
            int nColumnValues = 7;
            if (GPSDataVisible)
                nColumnValues += NrColumnsGpsHST;
            cValues = new string[CVHConst.RowsPerContentValues][] { new string[nColumnValues] };

            // The result-type label comes from the field type via GetEHPResultTyp, not from a
            // stored result type.
            teNBM resultTyp = CSharedObjects.GetEHPResultTyp(dshLFM.FieldTyp);
            cValues[0][CVHConst.ColumnIndex0] = CDictionary.GetDictionaryEntry(resultTyp.ToString());

            double dVal;
            dVal = CSharedObjects.UnitConversionEHP(dshLFM.RssAct, dshLFM.Unit, dshLFM.TempUnit);
            cValues[0][CVHConst.ColumnIndex1] = CSharedObjects.TriadValueToString(dVal, dshLFM.TempUnit, dshLFM.TempResultsFormat);
            dVal = CSharedObjects.UnitConversionEHP(dshLFM.RssMax, dshLFM.Unit, dshLFM.TempUnit);
            cValues[0][CVHConst.ColumnIndex2] = CSharedObjects.TriadValueToString(dVal, dshLFM.TempUnit, dshLFM.TempResultsFormat);
            dVal = CSharedObjects.UnitConversionEHP(dshLFM.RssAvg, dshLFM.Unit, dshLFM.TempUnit);
            cValues[0][CVHConst.ColumnIndex3] = CSharedObjects.TriadValueToString(dVal, dshLFM.TempUnit, dshLFM.TempResultsFormat);
            dVal = CSharedObjects.UnitConversionEHP(dshLFM.RssMin, dshLFM.Unit, dshLFM.TempUnit);
            cValues[0][CVHConst.ColumnIndex4] = CSharedObjects.TriadValueToString(dVal, dshLFM.TempUnit, dshLFM.TempResultsFormat);
            // In Spectrum mode the frequency cell shows the peak frequency scaled to the span; any
            // other mode shows the dictionary text for wideband.
            if (dshLFM.FreqMode == teNBM.Spectrum)
            {
                cValues[0][CVHConst.ColumnIndex5] = CSharedObjects.FreqToVariableTriadStringEHP(dshLFM.Span, dshLFM.PeakFreq);
            }
            else
            {
                cValues[0][CVHConst.ColumnIndex5] = CDictionary.GetDictionaryEntry("ColumnDSValuesWideband");
            }
            // The span text is shown in both frequency modes.
            cValues[0][CVHConst.ColumnIndex6] = CSharedObjects.EHPSpanToString(dshLFM.Span);

            if (GPSDataVisible)
            {
                // When the Act cell reads exactly "--", the GPS cells show "--" as well instead of
                // coordinates.
                if (cValues[0][CVHConst.ColumnIndex1] == "--")
                    cValues[0][CVHConst.ColumnIndex7] = cValues[0][CVHConst.ColumnIndex8] = cValues[0][CVHConst.ColumnIndex9] = "--";
                else
                {
                    cValues[0][CVHConst.ColumnIndex7] = CSharedObjects.LatitudeValueToString(dshLFM.GPSLatitude, CApplicationSettings.GPSFormat);
                    cValues[0][CVHConst.ColumnIndex8] = CSharedObjects.LongitudeValueToString(dshLFM.GPSLongitude, CApplicationSettings.GPSFormat);
                    cValues[0][CVHConst.ColumnIndex9] = CSharedObjects.GPSAltitudeToString(dshLFM.GPSAltitude, CApplicationSettings.GPSAltitudeUnit);
                }
            }

            return cValues;
        }



        public static string[] GetColumnCaptionStringsLF3(CDatasetHeaderLF3 dshLF3)
        {
            return GetColumnCaptionStringsLF3(dshLF3, false);
        }
        public static string[] GetColumnCaptionStringsLF3(CDatasetHeaderLF3 dshLF3, bool GPSDataVisible)
        {
            string[] strColumns;
            // Same width as LFM: type, Act, X, Y, Z, frequency and span, plus GPS.
            int CountResultValuesPerMode = 7;
            if (GPSDataVisible)
                CountResultValuesPerMode += NrColumnsGpsHST;
            strColumns = new string[CountResultValuesPerMode];

            int index = 0;
            strColumns[index++] = CDictionary.GetDictionaryEntry("ColumnDSValuesTypeOfResult");
            strColumns[index++] = "Actual";
            strColumns[index++] = "Actual X";
            strColumns[index++] = "Actual Y";
            strColumns[index++] = "Actual Z";
            strColumns[index++] = CDictionary.GetDictionaryEntry("labelFrequency");
            strColumns[index++] = CDictionary.GetDictionaryEntry("ColumnDSValuesSpan");
            if (GPSDataVisible)
            {
                strColumns[index++] = CDictionary.GetDictionaryEntry("ColumnDSValuesLatitude");
                strColumns[index++] = CDictionary.GetDictionaryEntry("ColumnDSValuesLongitude");
                strColumns[index++] = CDictionary.GetDictionaryEntry("ColumnDSValuesAltitude");
            }
            return strColumns;
        }
        public static string[][] GetColumnValueStringsLF3(CDatasetHeaderLF3 dshLF3)
        {
            return GetColumnValueStringsLF3(dshLF3, false);
        }
        /// <summary>
        /// Four flags in the order Act, X, Y, Z, each against the bound for the stored Unit.
        /// </summary>
        public static string[][] GetColumnValueStringsLF3(CDatasetHeaderLF3 dshLF3, out byte[][] SignalStatus)
        {
            SignalStatus = new byte[CVHConst.RowsPerContentValues][] 
            { 
                new byte[4]
            };
            SignalStatus[0][0] = SignalStatusForValueEHPLimit(dshLF3.Unit, dshLF3.RssAct);
            SignalStatus[0][1] = SignalStatusForValueEHPLimit(dshLF3.Unit, dshLF3.XAct);
            SignalStatus[0][2] = SignalStatusForValueEHPLimit(dshLF3.Unit, dshLF3.YAct);
            SignalStatus[0][3] = SignalStatusForValueEHPLimit(dshLF3.Unit, dshLF3.ZAct);

            return GetColumnValueStringsLF3(dshLF3, false);
        }
        public static string[][] GetColumnValueStringsLF3(CDatasetHeaderLF3 dshLF3, bool GPSDataVisible)
        {
            string[][] cValues;
            int nColumnValues = 7;
            if (GPSDataVisible)
                nColumnValues += NrColumnsGpsHST;
            cValues = new string[CVHConst.RowsPerContentValues][] { new string[nColumnValues] };

            // The result type again comes from FieldTyp; the four numeric cells below convert with
            // UnitConversionEHP.
            teNBM resultTyp = CSharedObjects.GetEHPResultTyp(dshLF3.FieldTyp);
            cValues[0][CVHConst.ColumnIndex0] = CDictionary.GetDictionaryEntry(resultTyp.ToString());

            double dVal;
            dVal = CSharedObjects.UnitConversionEHP(dshLF3.RssAct, dshLF3.Unit, dshLF3.TempUnit);
            cValues[0][CVHConst.ColumnIndex1] = CSharedObjects.TriadValueToString(dVal, dshLF3.TempUnit, dshLF3.TempResultsFormat);
            dVal = CSharedObjects.UnitConversionEHP(dshLF3.XAct, dshLF3.Unit, dshLF3.TempUnit);
            cValues[0][CVHConst.ColumnIndex2] = CSharedObjects.TriadValueToString(dVal, dshLF3.TempUnit, dshLF3.TempResultsFormat);
            dVal = CSharedObjects.UnitConversionEHP(dshLF3.YAct, dshLF3.Unit, dshLF3.TempUnit);
            cValues[0][CVHConst.ColumnIndex3] = CSharedObjects.TriadValueToString(dVal, dshLF3.TempUnit, dshLF3.TempResultsFormat);
            dVal = CSharedObjects.UnitConversionEHP(dshLF3.ZAct, dshLF3.Unit, dshLF3.TempUnit);
            cValues[0][CVHConst.ColumnIndex4] = CSharedObjects.TriadValueToString(dVal, dshLF3.TempUnit, dshLF3.TempResultsFormat);
            if (dshLF3.FreqMode == teNBM.Spectrum)
            {
                cValues[0][CVHConst.ColumnIndex5] = CSharedObjects.FreqToVariableTriadStringEHP(dshLF3.Span, dshLF3.PeakFreq);
            }
            else
            {
                cValues[0][CVHConst.ColumnIndex5] = CDictionary.GetDictionaryEntry("ColumnDSValuesWideband");
            }
            cValues[0][CVHConst.ColumnIndex6] = CSharedObjects.EHPSpanToString(dshLF3.Span);

            if (GPSDataVisible)
            {
                // string.CompareTo compares by the current culture; a result of 0 means the Act
                // cell reads "--", and the GPS cells then echo "--".
                if (cValues[0][CVHConst.ColumnIndex1].CompareTo("--") == 0)
                    cValues[0][CVHConst.ColumnIndex7] = cValues[0][CVHConst.ColumnIndex8] = cValues[0][CVHConst.ColumnIndex9] = "--";
                else
                {
                    cValues[0][CVHConst.ColumnIndex7] = CSharedObjects.LatitudeValueToString(dshLF3.GPSLatitude, CApplicationSettings.GPSFormat);
                    cValues[0][CVHConst.ColumnIndex8] = CSharedObjects.LongitudeValueToString(dshLF3.GPSLongitude, CApplicationSettings.GPSFormat);
                    cValues[0][CVHConst.ColumnIndex9] = CSharedObjects.GPSAltitudeToString(dshLF3.GPSAltitude, CApplicationSettings.GPSAltitudeUnit);
                }
            }
            return cValues;
        }


        /// <summary>
        /// Appends the span, the averaging count (only for Result_Min_Max_Avg), then either the
        /// highest peak with its frequency in Spectrum mode or the wideband value in any other
        /// mode. RssRT is converted from the stored Unit to TempUnit before formatting.
        /// </summary>
        public static string GetTableCaptionLFS(CDatasetHeaderLFS dshLFS, int CountSubDSs)
        {
            string tableCaption, sKey, value;
            double dVal;
            int averages = dshLFS.AvgSamples;
            tableCaption = CDictionary.GetDictionaryEntry("label1DSValuesLFS");

            tableCaption += ": " + CDictionary.GetDictionaryEntry("ColumnDSValuesSpan") + " " +
                            CSharedObjects.EHPSpanToString(dshLFS.Span) + ", ";

            // The averaging count is shown only when the result is the min/max/avg kind.
            if (dshLFS.ResultType == teNBM.Result_Min_Max_Avg)
            {
                tableCaption += CDictionary.GetDictionaryEntry("label2DSValuesAvg");
                tableCaption += " " + averages.ToString() + ", ";
            }

            // The result as the one from the task overview
            dVal = CSharedObjects.UnitConversionEHP(dshLFS.RssRT, dshLFS.Unit, dshLFS.TempUnit);
            value = CSharedObjects.TriadValueToString(dVal, dshLFS.TempUnit, dshLFS.TempResultsFormat);
            if (dshLFS.FreqMode == teNBM.Spectrum)
            {
                tableCaption += CDictionary.GetDictionaryEntry("ColumnDSValuesHighestPeak");
                sKey = " " + value + " (" +
                     CSharedObjects.FreqToVariableTriadStringEHP(dshLFS.Span, dshLFS.PeakFreq) + ")";
                tableCaption += sKey;
            }
            else
            {
                tableCaption += CDictionary.GetDictionaryEntry("ColumnDSValuesWideband");
                tableCaption += " " + value;
            }
            return tableCaption;
        }



        /// <summary>
        /// Six strings for a summary grid: [0] wideband label with unit, [1] its value, [2]
        /// highest-peak label with unit, [3] its value, [4] peak-frequency label with its unit, [5]
        /// the peak frequency. The converted RssRT goes into [1] when FreqMode is WIDEBAND and into
        /// [3] for any other mode; the other slot shows "-".
        /// </summary>
        public static string[] GetTableCaptionStringsLFS(CDatasetHeaderLFS dshLFS, int CountSubDSs)
        {
            string sKey, u;
            double dVal;
            string[] tableCaption = new string[6];

            u = CSharedObjects.GetUnitString(dshLFS.TempUnit);
            sKey = CDictionary.GetDictionaryEntry("ColumnDSValuesWideband");
            tableCaption[0] = sKey + " [" + u + "] ";
            sKey = CDictionary.GetDictionaryEntry("ColumnDSValuesHighestPeak");
            tableCaption[2] = sKey + " [" + u + "] ";

            dVal = CSharedObjects.UnitConversionEHP(dshLFS.RssRT, dshLFS.Unit, dshLFS.TempUnit);
            sKey = CSharedObjects.TriadValueToString(dVal, dshLFS.TempUnit, dshLFS.TempResultsFormat);
            // This test is against WIDEBAND, while the caption builder above tests Spectrum, so a
            // mode that is neither lands in the peak slot here.
            if (dshLFS.FreqMode == teNBM.WIDEBAND)
            {
                tableCaption[1] = sKey;
                tableCaption[3] = "-";
            }
            else
            {
                tableCaption[1] = "-";
                tableCaption[3] = sKey;
            }

            sKey = CDictionary.GetDictionaryEntry("ColumnDSValuesPeakFrequency");
            string us = CSharedObjects.GetUnitStringForFreqEHP(dshLFS.Span);
            tableCaption[4] = sKey + " [" + us + "]";
            tableCaption[5] = CSharedObjects.FreqToVariableTriadStringEHP(dshLFS.Span, dshLFS.PeakFreq);
            return tableCaption;
        }

        public static string[] GetColumnCaptionStringsLFS(CDatasetHeaderLFS dshLFS, bool GPSDataVisible)
        {
            string strTOR;
            // Three captions (index, frequency, one result column) plus GPS. The result caption
            // follows ResultType: Avg, Max or Act, and an empty caption for any other type.
            int CountResultValuesPerMode = 3;
            if (GPSDataVisible)
                CountResultValuesPerMode += NrColumnsGpsHST;
            string[] strColumns = new string[CountResultValuesPerMode];

            int index = 0;
            teNBM resultTyp = CSharedObjects.GetEHPResultTyp(dshLFS.FieldTyp);
            strTOR = " (" + CDictionary.GetDictionaryEntry(resultTyp.ToString()) + ")";

            strColumns[index++] = "Index";
            strColumns[index++] = CDictionary.GetDictionaryEntry("labelFrequency");
            switch (dshLFS.ResultType)
            {
                case teNBM.Result_Min_Max_Avg:
                    strColumns[index++] = "Avg" + strTOR;
                    break;
                case teNBM.Result_IntMax:
                    strColumns[index++] = "Max" + strTOR;
                    break;
                case teNBM.Result_Act:
                    strColumns[index++] = "Act" + strTOR;
                    break;
                default:
                    strColumns[index++] = string.Empty;
                    break;
            }
            if (GPSDataVisible)
            {
                strColumns[index++] = CDictionary.GetDictionaryEntry("ColumnDSValuesLatitude");
                strColumns[index++] = CDictionary.GetDictionaryEntry("ColumnDSValuesLongitude");
                strColumns[index++] = CDictionary.GetDictionaryEntry("ColumnDSValuesAltitude");
            }
            return strColumns;
        }
        #region Find Zoom Index
        /// <summary>
        /// A bin's frequency is Index × FreqResolution, computed in double and narrowed to float,
        /// so index 40 at 2.5 gives 100. Bins are kept when the frequency lies inclusively inside
        /// [XMin, XMax].
        /// </summary>
        private static bool InsideZoomRangeLFS(int Count, int Index, double FreqResolution, float XMin, float XMax, out float rdFrequency)
        {
            rdFrequency = (float)((double)Index * FreqResolution);
            if ((rdFrequency < XMin) || (rdFrequency > XMax))
                return false;
            return true;
        }
        #endregion

        /// <summary>
        /// One single-flag status array per bin that passes the zoom filter, starting from bin
        /// FirstValidBinOfSpectrum - 1 as the value rows do. Each bin's spectrum value is checked
        /// against the per-unit limit in the stored unit.
        /// </summary>
        public static string[][] GetColumnValueStringsLFS(CDatasetHeaderLFS dshLFS, List<CSubDataset> SubDatasets, out byte[][] SignalStatus, bool GPSDataVisible)
        {
            int nsds = SubDatasets.Count;
            CSubDatasetLFS subds;
            float freq;
            byte[] bytes;
            double freqRes = dshLFS.FrequResolution;
            List<byte[]> statusList = new List<byte[]>(nsds);
            
            // FirstValidBinOfSpectrum is used as a one-based bin number; a value below 1 would
            // make the first index negative.
            for (int i = dshLFS.FirstValidBinOfSpectrum - 1; i < nsds; i++)
            {
                if (InsideZoomRangeLFS(nsds, i, freqRes, dshLFS.TempXMin, dshLFS.TempXMax, out freq))
                {
                    bytes = new byte[1];
                    subds = (CSubDatasetLFS)SubDatasets[i];
                    // Each bin is checked against the bound for the stored Unit, before any
                    // display conversion.
                    bytes[0] = SignalStatusForValueEHPLimit(dshLFS.Unit, subds.Spectrum);
                    statusList.Add(bytes);
                }
            }
            SignalStatus = statusList.ToArray();
            return GetColumnValueStringsLFS(dshLFS, SubDatasets, GPSDataVisible);
        }

        /// <summary>
        /// One row for each valid bin inside the zoom range: number, frequency, spectrum value
        /// converted from the stored Unit to TempUnit, and GPS. The position comes from the header,
        /// so only the first emitted row shows it and later rows get empty cells.
        /// </summary>
        public static string[][] GetColumnValueStringsLFS(CDatasetHeaderLFS dshLFS, List<CSubDataset> SubDatasets, bool GPSDataVisible)
        {
            bool gpsFound = false;
            float freq;
            double dVal;
            int nsds = SubDatasets.Count;
            int nResultColumns;
            string[] strColumns;
            List<string[]> cValueList = new List<string[]>(nsds);
            double freqRes = dshLFS.FrequResolution;
            int firstValidIndex = dshLFS.FirstValidBinOfSpectrum;
            for (int i = firstValidIndex - 1; i < nsds; i++)
            {
                if (InsideZoomRangeLFS(nsds, i, freqRes, dshLFS.TempXMin, dshLFS.TempXMax, out freq))
                {
                    nResultColumns = 3;
                    if (GPSDataVisible)
                        nResultColumns += NrColumnsGpsHST;
                    strColumns = new string[nResultColumns];

                    CSubDatasetLFS subds = (CSubDatasetLFS)SubDatasets[i];

                    nResultColumns = 0;
                    // Numbering restarts at 1 for the first valid bin. With
                    // FirstValidBinOfSpectrum 3, the loop starts at i = 2 and that bin is labeled
                    // 2 + 1 − 3 + 1 = 1.
                    strColumns[nResultColumns++] = (i + 1 - firstValidIndex + 1).ToString();
                    // The frequency cell shows the frequency computed by the range test, scaled
                    // for the span.
                    strColumns[nResultColumns++] = CSharedObjects.FreqToVariableTriadStringEHP(dshLFS.Span, freq);
                    dVal = CSharedObjects.UnitConversionEHP(subds.Spectrum, dshLFS.Unit, dshLFS.TempUnit);
                    strColumns[nResultColumns++] = CSharedObjects.TriadValueToString(
                        dVal, dshLFS.TempUnit, dshLFS.TempResultsFormat);

                    if (GPSDataVisible)
                    {
                        // gpsFound flips on the first emitted row, which need not be the first
                        // valid bin when the zoom range starts higher.
                        if (!gpsFound)
                        {
                            gpsFound = true;
                            strColumns[nResultColumns++] = CSharedObjects.LatitudeValueToString(dshLFS.GPSLatitude, CApplicationSettings.GPSFormat);
                            strColumns[nResultColumns++] = CSharedObjects.LongitudeValueToString(dshLFS.GPSLongitude, CApplicationSettings.GPSFormat);
                            strColumns[nResultColumns++] = CSharedObjects.GPSAltitudeToString(dshLFS.GPSAltitude, CApplicationSettings.GPSAltitudeUnit);
                        }
                        else
                        {
                            strColumns[nResultColumns++] = string.Empty;
                            strColumns[nResultColumns++] = string.Empty;
                            strColumns[nResultColumns++] = string.Empty;
                        }
                    }

                    cValueList.Add(strColumns);
                }
            }
            return cValueList.ToArray();
        }


        /// <summary>
        /// Like the LFS caption, but the quoted standard name follows the label, and RssRT is
        /// formatted in TempUnit as stored, without a unit conversion.
        /// </summary>
        public static string GetTableCaptionLFST(CDatasetHeaderLFST dshLFST, int CountSubDSs)
        {
            string tableCaption, sKey, value;
            int averages = dshLFST.AvgSamples;
            tableCaption = CDictionary.GetDictionaryEntry("label1DSValuesLFST");
            tableCaption += " \"" + dshLFST.StandardName + "\"";

            tableCaption += ": " + CDictionary.GetDictionaryEntry("ColumnDSValuesSpan") + " " +
                            CSharedObjects.EHPSpanToString(dshLFST.Span) + ", ";

            if (dshLFST.ResultType == teNBM.Result_Min_Max_Avg)
            {
                tableCaption += CDictionary.GetDictionaryEntry("label2DSValuesAvg");
                tableCaption += " " + averages.ToString() + ", ";
            }

            value = CSharedObjects.TriadValueToString(dshLFST.RssRT, dshLFST.TempUnit, dshLFST.TempResultsFormat);
            if (dshLFST.FreqMode == teNBM.Spectrum)
            {
                tableCaption += CDictionary.GetDictionaryEntry("ColumnDSValuesHighestPeak");
                sKey = " " + value + " (" +
                     CSharedObjects.FreqToVariableTriadStringEHP(dshLFST.Span, dshLFST.PeakFreq) + ")";
                tableCaption += sKey;
            }
            else
            {
                tableCaption += CDictionary.GetDictionaryEntry("ColumnDSValuesWideband");
                tableCaption += " " + value;
            }
            return tableCaption;
        }

        /// <summary>
        /// Same six-slot layout and WIDEBAND test as the LFS summary; here RssRT is converted with
        /// UnitConversionEHP before formatting.
        /// </summary>
        public static string[] GetTableCaptionStringsLFST(CDatasetHeaderLFST dshLFST, int CountSubDSs)
        {
            string sKey, u;
            double dVal;
            string[] tableCaption = new string[6];

            u = CSharedObjects.GetUnitString(dshLFST.TempUnit);
            sKey = CDictionary.GetDictionaryEntry("ColumnDSValuesWideband");
            tableCaption[0] = sKey + " [" + u + "] ";
            sKey = CDictionary.GetDictionaryEntry("ColumnDSValuesHighestPeak");
            tableCaption[2] = sKey + " [" + u + "] ";

            dVal = CSharedObjects.UnitConversionEHP(dshLFST.RssRT, dshLFST.Unit, dshLFST.TempUnit);
            sKey = CSharedObjects.TriadValueToString(dVal, dshLFST.TempUnit, dshLFST.TempResultsFormat);
            if (dshLFST.FreqMode == teNBM.WIDEBAND)
            {
                tableCaption[1] = sKey;
                tableCaption[3] = "-";
            }
            else
            {
                tableCaption[1] = "-";
                tableCaption[3] = sKey;
            }

            sKey = CDictionary.GetDictionaryEntry("ColumnDSValuesPeakFrequency");
            string us = CSharedObjects.GetUnitStringForFreqEHP(dshLFST.Span);
            tableCaption[4] = sKey + " [" + us + "]";
            tableCaption[5] = CSharedObjects.FreqToVariableTriadStringEHP(dshLFST.Span, dshLFST.PeakFreq);
            return tableCaption;
        }

        /// <summary>
        /// Same three-plus-GPS layout and ResultType switch as the LFS captions, with the result
        /// type taken from FieldTyp.
        /// </summary>
        public static string[] GetColumnCaptionStringsLFST(CDatasetHeaderLFST dshLFST, bool GPSDataVisible)
        {
            string strTOR;
            int CountResultValuesPerMode = 3;
            if (GPSDataVisible)
                CountResultValuesPerMode += NrColumnsGpsHST;
            string[] strColumns = new string[CountResultValuesPerMode];

            int index = 0;
            teNBM resultTyp = CSharedObjects.GetEHPResultTyp(dshLFST.FieldTyp);
            strTOR = " (" + CDictionary.GetDictionaryEntry(resultTyp.ToString()) + ")";

            strColumns[index++] = "Index";
            strColumns[index++] = CDictionary.GetDictionaryEntry("labelFrequency");
            switch (dshLFST.ResultType)
            {
                case teNBM.Result_Min_Max_Avg:
                    strColumns[index++] = "Avg" + strTOR;
                    break;
                case teNBM.Result_IntMax:
                    strColumns[index++] = "Max" + strTOR;
                    break;
                case teNBM.Result_Act:
                    strColumns[index++] = "Act" + strTOR;
                    break;
                default:
                    strColumns[index++] = string.Empty;
                    break;
            }
            if (GPSDataVisible)
            {
                strColumns[index++] = CDictionary.GetDictionaryEntry("ColumnDSValuesLatitude");
                strColumns[index++] = CDictionary.GetDictionaryEntry("ColumnDSValuesLongitude");
                strColumns[index++] = CDictionary.GetDictionaryEntry("ColumnDSValuesAltitude");
            }
            return strColumns;
        }

        /// <summary>
        /// One single-flag status array per bin in the zoom range, starting at bin
        /// FirstValidBinOfSpectrum - 1 as the value rows do, checked against the per-unit limit.
        /// </summary>
        public static string[][] GetColumnValueStringsLFST(CDatasetHeaderLFST dshLFST, List<CSubDataset> SubDatasets, out byte[][] SignalStatus, bool GPSDataVisible)
        {
            int nsds = SubDatasets.Count;
            CSubDatasetLFST subds;
            float freq;
            byte[] bytes;
            double freqRes = dshLFST.FrequResolution;
            List<byte[]> statusList = new List<byte[]>(nsds);

            // Same start bin, zoom test and per-unit check as the LFS status, with CSubDatasetLFST
            // elements.
            for (int i = dshLFST.FirstValidBinOfSpectrum - 1; i < nsds; i++)
            {
                if (InsideZoomRangeLFS(nsds, i, freqRes, dshLFST.TempXMin, dshLFST.TempXMax, out freq))
                {
                    bytes = new byte[1];
                    subds = (CSubDatasetLFST)SubDatasets[i];
                    bytes[0] = SignalStatusForValueEHPLimit(dshLFST.Unit, subds.Spectrum);
                    statusList.Add(bytes);
                }
            }
            SignalStatus = statusList.ToArray();
            return GetColumnValueStringsLFST(dshLFST, SubDatasets, GPSDataVisible);
        }

        /// <summary>
        /// Rows mirror the LFS rows, except that the spectrum value is formatted in TempUnit
        /// directly, without conversion from the stored Unit.
        /// </summary>
        public static string[][] GetColumnValueStringsLFST(CDatasetHeaderLFST dshLFST, List<CSubDataset> SubDatasets, bool GPSDataVisible)
        {
            bool gpsFound = false;
            float freq;
            CSubDatasetLFST subds;
            int nsds = SubDatasets.Count;
            int nResultColumns;
            string[] strColumns;
            List<string[]> cValueList = new List<string[]>(nsds);
            double freqRes = dshLFST.FrequResolution;
            int firstValidIndex = dshLFST.FirstValidBinOfSpectrum;
            for (int i = firstValidIndex - 1; i < nsds; i++)
            {
                if (InsideZoomRangeLFS(nsds, i, freqRes, dshLFST.TempXMin, dshLFST.TempXMax, out freq))
                {
                    nResultColumns = 3;
                    if (GPSDataVisible)
                        nResultColumns += NrColumnsGpsHST;
                    strColumns = new string[nResultColumns];

                    subds = (CSubDatasetLFST)SubDatasets[i];

                    nResultColumns = 0;
                    // Numbered from 1 at the first valid bin, as in the LFS table.
                    strColumns[nResultColumns++] = (i + 1 - firstValidIndex + 1).ToString();
                    strColumns[nResultColumns++] = CSharedObjects.FreqToVariableTriadStringEHP(dshLFST.Span, freq);
                    strColumns[nResultColumns++] = CSharedObjects.TriadValueToString(
                        subds.Spectrum, dshLFST.TempUnit, dshLFST.TempResultsFormat);

                    if (GPSDataVisible)
                    {
                        if (!gpsFound)
                        {
                            gpsFound = true;
                            strColumns[nResultColumns++] = CSharedObjects.LatitudeValueToString(dshLFST.GPSLatitude, CApplicationSettings.GPSFormat);
                            strColumns[nResultColumns++] = CSharedObjects.LongitudeValueToString(dshLFST.GPSLongitude, CApplicationSettings.GPSFormat);
                            strColumns[nResultColumns++] = CSharedObjects.GPSAltitudeToString(dshLFST.GPSAltitude, CApplicationSettings.GPSAltitudeUnit);
                        }
                        else
                        {
                            strColumns[nResultColumns++] = string.Empty;
                            strColumns[nResultColumns++] = string.Empty;
                            strColumns[nResultColumns++] = string.Empty;
                        }
                    }

                    cValueList.Add(strColumns);
                }
            }
            return cValueList.ToArray();
        }


        /// <summary>
        /// $01$ to $06$ take the start time, hours, minutes, seconds, timer interval and span, with
        /// duration CountSubDSs × TimerInterval seconds. LFT_Act appends the median actual value on
        /// the same line. The two post-average modes append a line with their averaging time.
        /// </summary>
        public static string GetTableCaptionLFT(CDatasetHeaderLFT dshLFT, int CountSubDSs)
        {
            string strTableCaption;
            TimeSpan tSpan;
            int hours;
            tSpan = TimeSpan.FromSeconds(CountSubDSs * dshLFT.TimerInterval);
            hours = tSpan.Days * 24 + tSpan.Hours;

            strTableCaption = CDictionary.GetDictionaryEntry("label1DSValuesLFT");
            strTableCaption = strTableCaption.Replace("$01$", dshLFT.StoringDateTime.ToString(CApplicationSettings.TimeFormat, CSharedObjects.DateTimeFormatInfo));
            strTableCaption = strTableCaption.Replace("$02$", hours.ToString());
            strTableCaption = strTableCaption.Replace("$03$", tSpan.Minutes.ToString());
            strTableCaption = strTableCaption.Replace("$04$", tSpan.Seconds.ToString());
            strTableCaption = strTableCaption.Replace("$05$", dshLFT.TimerInterval.ToString());
            strTableCaption = strTableCaption.Replace("$06$", CSharedObjects.EHPSpanToString(dshLFT.Span));

            if (dshLFT.TempGraphResultsDisplay == teNBM.LFT_Act)
            {
                strTableCaption += ", ";
                strTableCaption += CDictionary.GetDictionaryEntry("label2DSValuesLFT");
                strTableCaption += " ";
                string medianValue = GetTableCaptionLFT_StringMedianVal(dshLFT);
                strTableCaption += medianValue;
            }
            // The RMS and MEAN branches differ only in which averaging time they read; each is
            // split into minutes and seconds, so 90 gives "01" and "30".
            if (dshLFT.TempGraphResultsDisplay == teNBM.LFT_PostAvg_RMS)
            {
                int minpa = dshLFT.TempPostAvgRmsTime / 60;
                int secpa = dshLFT.TempPostAvgRmsTime - (minpa * 60);
                strTableCaption += "\n" + CDictionary.GetDictionaryEntry("labelDSPostAvg");
                strTableCaption = strTableCaption.Replace("$01$", minpa.ToString("00"));
                strTableCaption = strTableCaption.Replace("$02$", secpa.ToString("00"));
            }
            if (dshLFT.TempGraphResultsDisplay == teNBM.LFT_PostAvg_Mean)
            {
                int minpa = dshLFT.TempPostAvgMeanTime / 60;
                int secpa = dshLFT.TempPostAvgMeanTime - (minpa * 60);
                strTableCaption += "\n" + CDictionary.GetDictionaryEntry("labelDSPostAvg");
                strTableCaption = strTableCaption.Replace("$01$", minpa.ToString("00"));
                strTableCaption = strTableCaption.Replace("$02$", secpa.ToString("00"));
            }
            return strTableCaption;
        }

        /// <summary>
        /// Converts TempActMedianValue from the stored Unit to TempUnit and formats it with the
        /// graph formatter, not the table formatter.
        /// </summary>
        public static string GetTableCaptionLFT_StringMedianVal(CDatasetHeaderLFT dshLFT)
        {
            return CSharedObjects.TriadValueGraphToString(
                CSharedObjects.UnitConversionEHP(dshLFT.TempActMedianValue, dshLFT.Unit, dshLFT.TempUnit),
                dshLFT.TempUnit, dshLFT.TempResultsFormat);
        }

        public static string[] GetColumnCaptionStringsLFT(CDatasetHeaderLFT dshLFT, bool GPSDataVisible)
        {
            string strTOR;
            // Four captions: index, date/time, the value column named after the display mode, and
            // frequency; seven with GPS. LFT_Act and any unlisted mode both get the "Act" caption.
            int CountResultValuesPerMode = 4;
            if (GPSDataVisible)
                CountResultValuesPerMode += NrColumnsGpsHST;
            string[] strColumns = new string[CountResultValuesPerMode];

            int index = 0;
            teNBM resultTyp = CSharedObjects.GetEHPResultTyp(dshLFT.FieldTyp);
            strTOR = " (" + CDictionary.GetDictionaryEntry(resultTyp.ToString()) + ")";

            strColumns[index++] = "Index";
            strColumns[index++] = CDictionary.GetDictionaryEntry("ColumnDSValuesDateTime");
            switch (dshLFT.TempGraphResultsDisplay)
            {
                case teNBM.LFT_PostAvg_RMS:
                    strColumns[index++] = "Post-Avg RMS" + strTOR;
                    break;
                case teNBM.LFT_PostAvg_Mean:
                    strColumns[index++] = "Post-Avg MEAN" + strTOR;
                    break;
                case teNBM.LFT_Act:
                    strColumns[index++] = "Act" + strTOR;
                    break;
                default:
                    strColumns[index++] = "Act" + strTOR;
                    break;
            }
            strColumns[index++] = CDictionary.GetDictionaryEntry("labelFrequency");
            if (GPSDataVisible)
            {
                strColumns[index++] = CDictionary.GetDictionaryEntry("ColumnDSValuesLatitude");
                strColumns[index++] = CDictionary.GetDictionaryEntry("ColumnDSValuesLongitude");
                strColumns[index++] = CDictionary.GetDictionaryEntry("ColumnDSValuesAltitude");
            }
            return strColumns;
        }

        /// <summary>
        /// One flag for each in-range timer sample in list order. The value checked follows the
        /// display mode: the post-average RMS array, the post-average MEAN array, or the sample's
        /// Rss. Each is compared in the stored Unit against the per-unit bound.
        /// </summary>
        public static string[][] GetColumnValueStringsLFT(CDatasetHeaderLFT dshLFT, List<CSubDataset> SubDatasets, out byte[][] SignalStatus, bool GPSDataVisible)
        {
            bool isPostAvgRms = dshLFT.TempGraphResultsDisplay == teNBM.LFT_PostAvg_RMS;
            bool isPostAvgMean = dshLFT.TempGraphResultsDisplay == teNBM.LFT_PostAvg_Mean;
            int nsds = SubDatasets.Count;
            float rsec;
            double limitVal;
            byte[] bytes;
            List<byte[]> statusList = new List<byte[]>(nsds);
            // No probe-kind test here: the bound for the stored Unit is used for every sample.
            limitVal = SignalMaxForValueEHPLimit(dshLFT.Unit);
            for (int i = 0; i < nsds; i++)
            {
                if (InsideZoomRangeTIM(nsds, i, dshLFT.TimerInterval, dshLFT.TempXMin, dshLFT.TempXMax, out rsec))
                {
                    bytes = new byte[1];
                    // The post-average arrays are read at the sample index, so they need at least
                    // as many entries as SubDatasets when their mode is active.
                    if (isPostAvgRms)
                    {
                        if (dshLFT.TempPostAvgRmsValues[i] > limitVal)
                            bytes[0] = SignalOD;
                    }
                    else if (isPostAvgMean)
                    {
                        if (dshLFT.TempPostAvgMeanValues[i] > limitVal)
                            bytes[0] = SignalOD;
                    }
                    else if (((CSubDatasetLFT)SubDatasets[i]).Rss > limitVal)
                    {
                        bytes[0] = SignalOD;
                    }
                    statusList.Add(bytes);
                }
            }
            SignalStatus = statusList.ToArray();
            return GetColumnValueStringsLFT(dshLFT, SubDatasets, GPSDataVisible);
        }

        /// <summary>
        /// Rows: number, time, value for the display mode converted from the stored Unit, frequency
        /// (wideband text or the sample's peak frequency) and GPS from the sample.
        /// </summary>
        public static string[][] GetColumnValueStringsLFT(CDatasetHeaderLFT dshLFT, List<CSubDataset> SubDatasets, bool GPSDataVisible)
        {
            bool isPostAvgRms = dshLFT.TempGraphResultsDisplay == teNBM.LFT_PostAvg_RMS;
            bool isPostAvgMean = dshLFT.TempGraphResultsDisplay == teNBM.LFT_PostAvg_Mean;
            double dVal;
            CSubDatasetLFT subds;
            int nsds = SubDatasets.Count;
            int nResultColumns;
            float rsec;
            DateTime dt;
            string[] strColumns;
            List<string[]> cValueList = new List<string[]>(nsds);
            for (int i = 0; i < nsds; i++)
            {
                if (InsideZoomRangeTIM(nsds, i, dshLFT.TimerInterval, dshLFT.TempXMin, dshLFT.TempXMax, out rsec))
                {
                    nResultColumns = 4;
                    if (GPSDataVisible)
                        nResultColumns += NrColumnsGpsHST;
                    strColumns = new string[nResultColumns];

                    subds = (CSubDatasetLFT)SubDatasets[i];

                    nResultColumns = 0;
                    strColumns[nResultColumns++] = (i + 1).ToString();
                    dt = dshLFT.StoringDateTime.AddSeconds(rsec);
                    strColumns[nResultColumns++] = dt.ToString(CApplicationSettings.DateAndTimeFormat, CSharedObjects.DateTimeFormatInfo);
                    // Post-average values are converted from the stored Unit here, whereas the TIM
                    // table converts its post-average values from Nbm_V2_m2.
                    if (isPostAvgRms)
                        dVal = CSharedObjects.UnitConversionEHP(dshLFT.TempPostAvgRmsValues[i], dshLFT.Unit, dshLFT.TempUnit);
                    else if (isPostAvgMean)
                        dVal = CSharedObjects.UnitConversionEHP(dshLFT.TempPostAvgMeanValues[i], dshLFT.Unit, dshLFT.TempUnit);
                    else
                        dVal = CSharedObjects.UnitConversionEHP(subds.Rss, dshLFT.Unit, dshLFT.TempUnit);
                    strColumns[nResultColumns++] = CSharedObjects.TriadValueToString(
                        dVal, dshLFT.TempUnit, dshLFT.TempResultsFormat);
                    // In WIDEBAND mode the frequency cell shows the wideband text; any other mode
                    // shows the sample's own peak frequency.
                    if (dshLFT.FreqMode == teNBM.WIDEBAND)
                        strColumns[nResultColumns++] = CDictionary.GetDictionaryEntry("ColumnDSValuesWideband");
                    else
                        strColumns[nResultColumns++] = CSharedObjects.FreqToVariableTriadStringEHP(dshLFT.Span, subds.PeakFreq);

                    if (GPSDataVisible)
                    {
                        // nResultColumns is 4 here, so nResultColumns − 2 is the value cell; when
                        // it reads "--", the GPS cells show "--" too.
                        if (strColumns[nResultColumns - 2].CompareTo("--") == 0)
                        {
                            strColumns[nResultColumns++] = "--";
                            strColumns[nResultColumns++] = "--";
                            strColumns[nResultColumns++] = "--";
                        }
                        else
                        {
                            strColumns[nResultColumns++] = CSharedObjects.LatitudeValueToString(subds.GPSLatitude, CApplicationSettings.GPSFormat);
                            strColumns[nResultColumns++] = CSharedObjects.LongitudeValueToString(subds.GPSLongitude, CApplicationSettings.GPSFormat);
                            strColumns[nResultColumns++] = CSharedObjects.GPSAltitudeToString(subds.GPSAltitude, CApplicationSettings.GPSAltitudeUnit);
                        }
                    }

                    cValueList.Add(strColumns);
                }
            }
            return cValueList.ToArray();
        }
        #endregion


        #region WPV, WPH
        /// <summary>
        /// Fills labelDSValuesWPV: $01$ is the quoted standard name, $02$ the localized result type
        /// derived from FieldTyp, and $03$ the field-type text.
        /// </summary>
        public static string GetTableCaptionWPV(CDatasetHeaderWPV dshWPV)
        {
            teNBM resultTyp;
            string standardName = "\"" + dshWPV.StandardName + "\"";
            string strTableCaption = CDictionary.GetDictionaryEntry("labelDSValuesWPV").Replace("$01$", standardName);
            resultTyp = CSharedObjects.GetEHPResultTyp(dshWPV.FieldTyp);
            return strTableCaption.Replace("$02$", CDictionary.GetDictionaryEntry(resultTyp.ToString()))
                .Replace("$03$", CSharedObjects.EHPFieldTypToString(dshWPV.FieldTyp));
        }

        /// <summary>
        /// Uses the same labelDSValuesWPV template as the WPV caption, filled from the WPH header.
        /// </summary>
        public static string GetTableCaptionWPH(CDatasetHeaderWPH dshWPH, int CountSubDSs)
        {
            teNBM resultTyp;
            string standardName = "\"" + dshWPH.StandardName + "\"";
            string strTableCaption = CDictionary.GetDictionaryEntry("labelDSValuesWPV").Replace("$01$", standardName);
            resultTyp = CSharedObjects.GetEHPResultTyp(dshWPH.FieldTyp);
            return strTableCaption.Replace("$02$", CDictionary.GetDictionaryEntry(resultTyp.ToString()))
                .Replace("$03$", CSharedObjects.EHPFieldTypToString(dshWPH.FieldTyp));
        }

        public static string[] GetColumnCaptionStringsWPV(CDatasetHeaderWPV dshWPV)
        {
            return GetColumnCaptionStringsWPV(dshWPV, false);
        }
        public static string[] GetColumnCaptionStringsWPV(CDatasetHeaderWPV dshWPV, bool GPSDataVisible)
        {
            // Four captions (type of result, date/time, result type, notice); seven with GPS.
            string[] strColumns = GPSDataVisible ? new string[7]
                : new string[4];

            strColumns[0] = CDictionary.GetDictionaryEntry("ColumnDSValuesTypeOfResult");
            strColumns[1] = CDictionary.GetDictionaryEntry("ColumnDSValuesDateTime");
            strColumns[2] = CDictionary.GetDictionaryEntry(dshWPV.ResultType.ToString());
            strColumns[3] = CDictionary.GetDictionaryEntry("ColumnDSValuesNotice");
            if (GPSDataVisible)
            {
                strColumns[4] = CDictionary.GetDictionaryEntry("ColumnDSValuesLatitude");
                strColumns[5] = CDictionary.GetDictionaryEntry("ColumnDSValuesLongitude");
                strColumns[6] = CDictionary.GetDictionaryEntry("ColumnDSValuesAltitude");
            }
            return strColumns;
        }
        public static string[][] GetColumnValueStringsWPV(CDatasetHeaderWPV dshWPV)
        {
            return GetColumnValueStringsWPV(dshWPV, false);
        }
        /// <summary>
        /// One flag for RssRT against the bound for the stored Unit.
        /// </summary>
        public static string[][] GetColumnValueStringsWPV(CDatasetHeaderWPV dshWPV, out byte[][] SignalStatus)
        {
            SignalStatus = new byte[CVHConst.RowsPerContentValues][]
            {
                new byte[1]
            };
            SignalStatus[0][0] = SignalStatusForValueEHPLimit(dshWPV.Unit, dshWPV.RssRT);
            return GetColumnValueStringsWPV(dshWPV, false);
        }
        /// <summary>
        /// One row: the W-Peak label with the result type, the storing time, RssRT formatted in
        /// TempUnit as stored, and the overdriven state.
        /// </summary>
        public static string[][] GetColumnValueStringsWPV(CDatasetHeaderWPV dshWPV, bool GPSDataVisible)
        {
            string[][] strRows;
            strRows = GPSDataVisible ? new string[CVHConst.RowsPerContentValues][]
                    {
                        new string[7]
                    }
                    : new string[CVHConst.RowsPerContentValues][]
                    {
                        new string[4]
                    };
            teNBM resultTyp = CSharedObjects.GetEHPResultTyp(dshWPV.FieldTyp);
            strRows[0][0] = CDictionary.GetDictionaryEntry("labelW-Peak") + " (" + CDictionary.GetDictionaryEntry(resultTyp.ToString()) + ")";
            strRows[0][1] = dshWPV.StoringDateTime.ToString(CApplicationSettings.DateAndTimeFormat, CSharedObjects.DateTimeFormatInfo);
            strRows[0][2] = CSharedObjects.TriadValueToString(dshWPV.RssRT, dshWPV.TempUnit, dshWPV.TempResultsFormat);
            teNBM overdriven;
            // The notice follows the result type: OverdrivenMax for Result_IntMax, OverdrivenAct
            // for any other type. The chosen value is looked up in the dictionary by its enum
            // name.
            if (dshWPV.ResultType == teNBM.Result_IntMax)
                overdriven = dshWPV.OverdrivenMax;
            else
                overdriven = dshWPV.OverdrivenAct;
            strRows[0][3] = CDictionary.GetDictionaryEntry(overdriven.ToString());
            if (GPSDataVisible)
            {
                strRows[0][4] = CSharedObjects.LatitudeValueToString(dshWPV.GPSLatitude, CApplicationSettings.GPSFormat);
                strRows[0][5] = CSharedObjects.LongitudeValueToString(dshWPV.GPSLongitude, CApplicationSettings.GPSFormat);
                strRows[0][6] = CSharedObjects.GPSAltitudeToString(dshWPV.GPSAltitude, CApplicationSettings.GPSAltitudeUnit);
            }
            return strRows;
        }

        /// <summary>
        /// Index, date/time, W-Peak value and notice; seven with GPS.
        /// </summary>
        public static string[] GetColumnCaptionStringsWPH(CDatasetHeaderWPH dshWPH, bool GPSDataVisible)
        {
            int CountResultValuesPerMode = 4;
            if (GPSDataVisible)
                CountResultValuesPerMode += NrColumnsGpsHST;
            string[] strColumns = new string[CountResultValuesPerMode];

            int index = 0;
            teNBM resultTyp = CSharedObjects.GetEHPResultTyp(dshWPH.FieldTyp);
            strColumns[index++] = "Index";
            strColumns[index++] = CDictionary.GetDictionaryEntry("ColumnDSValuesDateTime");
            strColumns[index++] = CDictionary.GetDictionaryEntry("labelW-Peak") + " (" + CDictionary.GetDictionaryEntry(resultTyp.ToString()) + ")";
            strColumns[index++] = CDictionary.GetDictionaryEntry("ColumnDSValuesNotice");
            if (GPSDataVisible)
            {
                strColumns[index++] = CDictionary.GetDictionaryEntry("ColumnDSValuesLatitude");
                strColumns[index++] = CDictionary.GetDictionaryEntry("ColumnDSValuesLongitude");
                strColumns[index++] = CDictionary.GetDictionaryEntry("ColumnDSValuesAltitude");
            }
            return strColumns;
        }

        /// <summary>
        /// Uses the HST zoom mapping with GetDuration and the reversed index nsds − i − 1, so
        /// status rows line up with the value rows. Each flag checks RssMax against the bound for
        /// the stored Unit.
        /// </summary>
        public static string[][] GetColumnValueStringsWPH(CDatasetHeaderWPH dshWPH, List<CSubDataset> SubDatasets, out byte[][] SignalStatus, bool GPSDataVisible)
        {
            int nsds = SubDatasets.Count;
            double hstSecs;
            CSubDatasetWPH subds;
            byte[] bytes;
            List<byte[]> statusList = new List<byte[]>(nsds);
            double Interval = dshWPH.Interval;
            double dDuration = dshWPH.GetDuration(nsds);
            for (int i = 0; i < nsds; i++)
            {
                if (InsideZoomRangeHST(nsds, i, Interval, dDuration, dshWPH.TempXMin, dshWPH.TempXMax, out hstSecs))
                {
                    bytes = new byte[1];
                    subds = (CSubDatasetWPH)SubDatasets[nsds - i - 1];
                    bytes[0] = SignalStatusForValueEHPLimit(dshWPH.Unit, subds.RssMax);
                    statusList.Add(bytes);
                }
            }
            SignalStatus = statusList.ToArray();
            return GetColumnValueStringsWPH(dshWPH, SubDatasets, GPSDataVisible);
        }

        /// <summary>
        /// Rows newest first, numbered nsds − i as in the HST table. Values are RssMax formatted in
        /// TempUnit as stored, and the OverdrivenMax state. GPS comes from the header and appears
        /// on the first emitted row only.
        /// </summary>
        public static string[][] GetColumnValueStringsWPH(CDatasetHeaderWPH dshWPH, List<CSubDataset> SubDatasets, bool GPSDataVisible)
        {
            bool gpsFound = false;
            double hstSecs;
            CSubDatasetWPH subds;
            DateTime dtW;
            int nsds = SubDatasets.Count;
            int nResultColumns;
            string[] strColumns;
            List<string[]> cValueList = new List<string[]>(nsds);
            double Interval = dshWPH.Interval;
            double dDuration = dshWPH.GetDuration(nsds);
            for (int i = 0; i < nsds; i++)
            {
                if (InsideZoomRangeHST(nsds, i, Interval, dDuration, dshWPH.TempXMin, dshWPH.TempXMax, out hstSecs))
                {
                    nResultColumns = 4;
                    if (GPSDataVisible)
                        nResultColumns += NrColumnsGpsHST;
                    strColumns = new string[nResultColumns];

                    subds = (CSubDatasetWPH)SubDatasets[nsds - i - 1];

                    nResultColumns = 0;
                    strColumns[nResultColumns++] = (nsds - i).ToString();
                    // The row time is StoringDateTime shifted by the zoom-axis seconds, truncated
                    // toward zero by the int cast. −3.7 s becomes −3 s, and index 0 (0 s) shows
                    // StoringDateTime itself.
                    dtW = dshWPH.StoringDateTime.AddSeconds((int)hstSecs);
                    strColumns[nResultColumns++] = dtW.ToString(CApplicationSettings.DateAndTimeFormat, CSharedObjects.DateTimeFormatInfo);
                    strColumns[nResultColumns++] = CSharedObjects.TriadValueToString(
                        subds.RssMax, dshWPH.TempUnit, dshWPH.TempResultsFormat);
                    // The notice text is the dictionary entry named after the sub-dataset's
                    // OverdrivenMax value.
                    strColumns[nResultColumns++] = CDictionary.GetDictionaryEntry(subds.OverdrivenMax.ToString());

                    if (GPSDataVisible)
                    {
                        if (!gpsFound)
                        {
                            gpsFound = true;
                            strColumns[nResultColumns++] = CSharedObjects.LatitudeValueToString(dshWPH.GPSLatitude, CApplicationSettings.GPSFormat);
                            strColumns[nResultColumns++] = CSharedObjects.LongitudeValueToString(dshWPH.GPSLongitude, CApplicationSettings.GPSFormat);
                            strColumns[nResultColumns++] = CSharedObjects.GPSAltitudeToString(dshWPH.GPSAltitude, CApplicationSettings.GPSAltitudeUnit);
                        }
                        else
                        {
                            strColumns[nResultColumns++] = string.Empty;
                            strColumns[nResultColumns++] = string.Empty;
                            strColumns[nResultColumns++] = string.Empty;
                        }
                    }

                    cValueList.Add(strColumns);
                }
            }
            return cValueList.ToArray();
        }
        #endregion WPV, WPH
    }
}
