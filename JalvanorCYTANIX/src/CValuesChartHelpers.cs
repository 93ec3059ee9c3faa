/*
 * Prepares chart state on dataset headers. It resets the Temp* display and averaging settings,
 * sets the full-range X and Y axes for each dataset type, and computes sliding-window
 * post-averages and a median over the sub-dataset series. ResetTempValues fills
 * TempValidPostAvgTimes and takes its first entry as the default averaging time. The CalcPostAvg*
 * methods turn that time into a window size in samples, so for TIM, HRM and LFT headers that time
 * must be set before they run. AssignDatasetZoom100Percent applies the Y range first and then the
 * X range. Results are written back into the header objects rather than returned, except for the
 * three value-returning helpers.
 */
using System;
using System.Collections.Generic;
using Jalvanor.Constants.NBM;
using Jalvanor.Datasets.NBM;


namespace Jalvanor.CYTANIX
{
    public static class CValuesChartHelpers
    {
        /// <summary>
        /// For a CON dataset with at least one sub-dataset, the header's storing time is moved
        /// forward by the first sub-dataset's StoringTime, converted from samples to milliseconds
        /// through SampleRate. For example, StoringTime 500 at SampleRate 100 adds 5000 ms. A CON
        /// fine type other than C1 or C2 leaves the offset at 0. Every other case returns
        /// StoringDateTime unchanged.
        /// </summary>
        public static DateTime CalcCorrectedDateTime(CDataset Dataset)
        {
            DateTime ValueStoringTime;

            if ((Dataset.DatasetHeader.DatasetType == teNBM.CON) && (Dataset.SubDatasets.Count > 0))
            {
                int StoringTimeSubDataset = 0;
                CDatasetHeaderCON dshCON = (CDatasetHeaderCON)Dataset.DatasetHeader;
                if (Dataset.DatasetHeader.DatasetFineType == teNBM.C1)
                {
                    StoringTimeSubDataset = ((CSubDatasetC1)Dataset.SubDatasets[0]).StoringTime;
                }
                else if (Dataset.DatasetHeader.DatasetFineType == teNBM.C2)
                {
                    StoringTimeSubDataset = ((CSubDatasetC2)Dataset.SubDatasets[0]).StoringTime;
                }
                // Multiplying by 1000.0 before dividing keeps the division in double precision, so
                // fractional milliseconds are not truncated.
                ValueStoringTime = Dataset.DatasetHeader.StoringDateTime.AddMilliseconds(StoringTimeSubDataset * 1000.0 / dshCON.SampleRate);
            }
            else
            {
                ValueStoringTime = Dataset.DatasetHeader.StoringDateTime;
            }

            return ValueStoringTime;
        }     
    
        /// <summary>
        /// Returns the measurement length in seconds, measured from StoringDateTime to StopTime's
        /// clock time on the same calendar day, plus a margin. Only the hour, minute and second of
        /// StopTime are used. For example, start 23:59:00 and stop 00:01:00 first gives -1438
        /// minutes. The end is then moved to the next day, giving 120 s, so 123 is returned.
        /// </summary>
        public static float GetXConditional100Percent(CDatasetHeaderCON dshCON)
        {
            DateTime MeasEnd = new DateTime(dshCON.StoringDateTime.Year, dshCON.StoringDateTime.Month, dshCON.StoringDateTime.Day,
                                    dshCON.StopTime.Hour, dshCON.StopTime.Minute, dshCON.StopTime.Second);
            TimeSpan ts = MeasEnd - dshCON.StoringDateTime;
            if (ts.TotalMinutes < 0)
            {
                MeasEnd = MeasEnd.AddDays(1); // Measurement exeeded midnight
                ts = MeasEnd - dshCON.StoringDateTime;
            }
            return ((float)ts.TotalSeconds) + 3.0F; // 3 seconds margin to contain end-of-measurement point
        }

        /// <summary>
        /// Builds the selectable averaging times in seconds for a sampling Interval. It steps
        /// through multiples of Interval from 2×Interval up to the first multiple at or above 1800,
        /// keeping a value only when it is an even whole number, and stops once 255 entries exist.
        /// For example, Interval 1.5 tests 3, 4.5, 6 and so on, and keeps 6, 12, 18 and onward. An
        /// Interval of 1800 or more never enters the loop and returns an empty array.
        /// </summary>
        public static int[] CalcValidPostAvgTimes(double Interval)
        {
            List<int> valTimes = new List<Int32>(225);
            double pat = Interval;
            while ((valTimes.Count < (3 * 85)) && (pat < (1800)))
            {
                pat += Interval;
                // Rounding half the value to two decimals absorbs the drift from repeated
                // floating-point addition, such as 2.9999999, before the whole-number test.
                double patMean = Math.Round(pat / 2, 2);
                double patRound = Math.Floor(patMean);
                if (patRound == patMean)
                {
                    // The cast applies to patRound before doubling, so the stored value is the
                    // even integer the test accepted.
                    valTimes.Add((int)patRound * 2);
                }
            }
            return valTimes.ToArray();
        }

        /// <summary>
        /// Restores a header's Temp* chart settings to their defaults. Unit and format are copied
        /// from the stored ones, and the graph result mode is chosen by dataset type and result
        /// type. The limit line is hidden, and TIM, HRM and LFT get the smallest valid
        /// post-averaging time.
        /// </summary>
        public static void ResetTempValues(CDatasetHeader dsh)
        {
            dsh.TempUnit = dsh.FirstDisplayUnit;
            dsh.TempResultsFormat = dsh.ResultsFormat;
            switch (dsh.DatasetType)
            {
                case teNBM.LFT:
                    dsh.TempGraphResultsDisplay = teNBM.AvgMax;
                    break;
                case teNBM.LFS:
                    switch (((CDatasetHeaderLFS)dsh).ResultType)
                    {
                        case teNBM.MattBufferIndex1: // maximum hold
                            dsh.TempGraphResultsDisplay = teNBM.MAX;
                            break;
                        case teNBM.MattBufferIndex2: // minimum hold
                            dsh.TempGraphResultsDisplay = teNBM.MIN;
                            break;
                        case teNBM.MattBufferIndex0: // one dataset
                            dsh.TempGraphResultsDisplay = teNBM.AvgMax;
                            break;
                        default: // average
                            dsh.TempGraphResultsDisplay = teNBM.AVG;
                            break;
                    }
                    break;
                case teNBM.LFP:
                    // LFP headers are read through CDatasetHeaderLFST, the same type
                    // AssignDatasetZoom100Percent uses for their frequency resolution, and they
                    // map ResultType exactly as LFS does.
                    switch (((CDatasetHeaderLFST)dsh).ResultType)
                    {
                        case teNBM.MattBufferIndex1: // maximum hold
                            dsh.TempGraphResultsDisplay = teNBM.MAX;
                            break;
                        case teNBM.MattBufferIndex2: // minimum hold
                            dsh.TempGraphResultsDisplay = teNBM.MIN;
                            break;
                        case teNBM.MattBufferIndex0: // one dataset
                            dsh.TempGraphResultsDisplay = teNBM.AvgMax;
                            break;
                        default: // average
                            dsh.TempGraphResultsDisplay = teNBM.AVG;
                            break;
                    }
                    break;
                case teNBM.WPH:
                    dsh.TempGraphResultsDisplay = teNBM.MIN;
                    break;
                default:
                    dsh.TempGraphResultsDisplay = teNBM.AVG;
                    break;
            }
            // TempXMin is read here, not set, so marker 1 sits one unit left of whatever X range
            // is current. Running AssignDatasetZoom100Percent first places it just left of the
            // full-range axis.
            dsh.TempMarker1X = dsh.TempXMin - 1;
            dsh.TempLimitVisible = false;
            dsh.TempLimitY = 61.3996F;
            if (dsh.DatasetType == teNBM.TIM)
            {
                CDatasetHeaderTIM dshTIM = (CDatasetHeaderTIM)dsh;
                dshTIM.TempValidPostAvgTimes = CValuesChartHelpers.CalcValidPostAvgTimes((double)dshTIM.TimerInterval);
                // Index 0 is the smallest valid time, because CalcValidPostAvgTimes adds values in
                // increasing order. An empty list, which happens when the interval is 1800 or
                // more, makes this read throw.
                dshTIM.TempPostAvgTime = dshTIM.TempValidPostAvgTimes[0];
            }
            else if (dsh.DatasetType == teNBM.HRM)
            {
                CDatasetHeaderHST_RM2 dshHST = (CDatasetHeaderHST_RM2)dsh;
                dshHST.TempValidPostAvgTimes = CValuesChartHelpers.CalcValidPostAvgTimes(dshHST.Interval);
                dshHST.TempPostAvgTime = dshHST.TempValidPostAvgTimes[0];
            }
            else if (dsh.DatasetType == teNBM.LFT)
            {
                CDatasetHeaderLFT dshLFT = (CDatasetHeaderLFT)dsh;
                dshLFT.TempValidPostAvgTimes = CValuesChartHelpers.CalcValidPostAvgTimes((double)dshLFT.TimerInterval);
                // LFT keeps separate RMS and mean averaging times, and both start at the same
                // smallest valid value.
                dshLFT.TempPostAvgRmsTime = dshLFT.TempValidPostAvgTimes[0];
                dshLFT.TempPostAvgMeanTime = dshLFT.TempValidPostAvgTimes[0];
            }
        }

        /// <summary>
        /// Sets the full-scale Y range. Shaped probes get 0.1 to 1000, and other probes use
        /// ProbeEminA to ProbeEmaxA. When that range is empty or inverted, the maximum becomes 100
        /// × the minimum, so a minimum of 0.5 gives 50, while a minimum of 0 still gives 0.
        /// </summary>
        public static void AssignDatasetZoomY100Percent(CDatasetHeader dsh)
        {
            if (dsh.IsShapedProbe)
            {
                dsh.TempYMin = 0.1F;
                dsh.TempYMax = 1000.0F;
            }
            else
            {
                dsh.TempYMin = dsh.ProbeEminA;
                dsh.TempYMax = dsh.ProbeEmaxA;
                if (dsh.TempYMax <= dsh.TempYMin)
                {
                    dsh.TempYMax = dsh.TempYMin * 100.0F;
                }
            }

            // For LFS, LFP and LFT, a field type not listed below keeps the probe-based range set
            // above.
            if ((dsh.DatasetType == teNBM.LFS) || (dsh.DatasetType == teNBM.LFP) || (dsh.DatasetType == teNBM.LFT))
            {
                switch (dsh.FieldTyp)
                {
                    case teNBM.LFESpectrum:
                        dsh.TempYMin = 0.001F;
                        dsh.TempYMax = 2000.0F;
                        break;
                    case teNBM.LFHSpectrum:
                        dsh.TempYMin = 0.1F;
                        dsh.TempYMax = 200000.0F;
                        break;
                    case teNBM.LFELowSpectrum:
                        dsh.TempYMin = 0.00007957747F;
                        dsh.TempYMax = 159.15494F;
                        break;
                    case teNBM.LFELowSpectrumMeaning:
                        dsh.TempYMin = 0.007957747F;
                        dsh.TempYMax = 15915.494F;
                        break;
                    case teNBM.LFHLowSpectrum:
                        dsh.TempYMin = 0.00007957747F;
                        dsh.TempYMax = 159.15494F;
                        break;
                    case teNBM.LFHLowSpectrumMeaning:
                        dsh.TempYMin = 0.007957747F;
                        dsh.TempYMax = 15915.494F;
                        break;
                }
            }
            else if (dsh.DatasetType == teNBM.WPH)
            {
                // For WPH, unlisted field types reset both limits to 0 instead of keeping the
                // probe range.
                switch (dsh.FieldTyp)
                {
                    case teNBM.LFESpectrum:
                        dsh.TempYMin = 0.1F;
                        dsh.TempYMax = 1000.0F;
                        break;
                    case teNBM.LFHSpectrum:
                        dsh.TempYMin = 5F;     // 5 V/m
                        dsh.TempYMax = 10000.0F;  // 10,000 V/m 
                        break;
                    case teNBM.LFELowSpectrum:
                        dsh.TempYMin = 0.01F;
                        dsh.TempYMax = 1000.0F;
                        break;
                    case teNBM.LFELowSpectrumMeaning:
                        dsh.TempYMin = 1;       // 1 mA/m
                        dsh.TempYMax = 10000.0F;  // 10,000 mA/m
                        break;
                    default:
                        dsh.TempYMin = 0;
                        dsh.TempYMax = 0;
                        break;
                }
            }
          
            // Applied last, so for LFP this range replaces whatever the probe and field-type steps
            // set.
            if (dsh.DatasetType == teNBM.LFP)
            {
                dsh.TempYMin = 0.001F;
                dsh.TempYMax = 2000.0F;
            }
        }

        /// <summary>
        /// Uses stored-data mode, so the X range comes from the saved sub-datasets rather than the
        /// live timer settings.
        /// </summary>
        public static void AssignDatasetZoom100Percent(CDataset Dataset)
        {
            AssignDatasetZoom100Percent(Dataset, false);
        }

        /// <summary>
        /// Clears the zoom flag, then sets Y and X for the seven chartable types. Other types keep
        /// their axes. TIM and LFT run from 0 to the sample count × TimerInterval, so 30
        /// sub-datasets at 2 s give 60, or to 60 when there are no samples. HRM and WPH are history
        /// charts that end at 0 and reach back over the stored period, or 60 s without samples.
        /// </summary>
        public static void AssignDatasetZoom100Percent(CDataset Dataset, bool LiveMeasMode)
        {
            CDatasetHeader dsh = Dataset.DatasetHeader;
            dsh.TempZoomed = false;

            if ((dsh.DatasetType != teNBM.TIM) && (dsh.DatasetType != teNBM.HRM) && (dsh.DatasetType != teNBM.CON) &&
                (dsh.DatasetType != teNBM.LFS) && (dsh.DatasetType != teNBM.LFP) && (dsh.DatasetType != teNBM.LFT) && (dsh.DatasetType != teNBM.WPH))
            {
                return;
            }

            AssignDatasetZoomY100Percent(dsh);

            if (dsh.DatasetType == teNBM.TIM)
            {
                dsh.TempXMin = 0;
                if (LiveMeasMode)
                {
                    // In live mode, TIM uses the planned TimerDuration so the axis stays fixed
                    // while samples arrive.
                    dsh.TempXMax = (int)((CDatasetHeaderTIM)dsh).TimerDuration.TotalSeconds;
                }
                else if (Dataset.SubDatasets.Count > 0)
                {
                    dsh.TempXMax = (Dataset.SubDatasets.Count * ((CDatasetHeaderTIM)dsh).TimerInterval);
                }
                else
                {
                    dsh.TempXMax = 60;
                }
            }
            else if (dsh.DatasetType == teNBM.HRM)
            {
                if (LiveMeasMode)
                {
                    dsh.TempXMin = -60;  // history time back: 60 s
                }
                else if (Dataset.SubDatasets.Count > 0)
                {
                    // The back-reach is the period the header reports for this many samples,
                    // negated so that the newest sample sits at 0.
                    float MeasPeriod = (float)((CDatasetHeaderHST_RM2)dsh).GetPeriod(Dataset.SubDatasets.Count);
                    dsh.TempXMin = - MeasPeriod;
                }
                else
                {
                    dsh.TempXMin = -60;  // history time back: 60 s
                }
                dsh.TempXMax = 0;
            }
            else if (dsh.DatasetType == teNBM.CON)
            {
                CDatasetHeaderCON dshCON = (CDatasetHeaderCON)dsh;
                dsh.TempXMin = 0;
                dsh.TempXMax = CValuesChartHelpers.GetXConditional100Percent(dshCON);
            }
            else if ((dsh.DatasetType == teNBM.LFS) || (dsh.DatasetType == teNBM.LFP))
            {
                dsh.TempXMin = 0;
                double FreqRes;
                if (dsh.DatasetType == teNBM.LFS)
                {
                    FreqRes = ((CDatasetHeaderLFS)dsh).FrequResolution;
                }
                else
                {
                    FreqRes = ((CDatasetHeaderLFST)dsh).FrequResolution;
                }
                // For example, a frequency resolution of 5 gives an upper bound of 2060.
                dsh.TempXMax = (float)(412 * FreqRes); // End frequency not set in hardware
            }
            else if (dsh.DatasetType == teNBM.LFT)
            {
                dsh.TempXMin = 0;
                if (Dataset.SubDatasets.Count > 0)
                {
                    dsh.TempXMax = (Dataset.SubDatasets.Count * ((CDatasetHeaderLFT)dsh).TimerInterval);
                }
                else
                {
                    dsh.TempXMax = 60;
                }
            }
            else if (dsh.DatasetType == teNBM.WPH)
            {
                if (Dataset.SubDatasets.Count > 0)
                {
                    float MeasPeriod = (float)((CDatasetHeaderWPH)dsh).GetDuration(Dataset.SubDatasets.Count);
                    dsh.TempXMin = -MeasPeriod;
                }
                else
                {
                    dsh.TempXMin = -60;  // history time back: 60 s
                }
                dsh.TempXMax = 0;
            }
        }

        /// <summary>
        /// Computes a sliding-window mean over the per-sample maximum of RssE_Avg and RssH_Avg.
        /// oldestIndex starts at -windowSize, so the leaving sample is subtracted only once
        /// windowSize samples have been summed. Until then valueCount follows i, giving the mean of
        /// what has arrived so far. For example, window 3 and values 3, 6, 9, 12 give 3, 4.5, 6, 9.
        /// </summary>
        public static void CalcPostAvgValuesHST(CDatasetHeaderHST_RM2 dshHST, List<CSubDataset> SubDatasets)
        {
            int DataCount = SubDatasets.Count;
            double[] resultsPostAvg = new double[DataCount];
            bool isShapedProbe = dshHST.IsShapedProbe;
            // Rounding to one decimal absorbs floating-point error such as 2.9999 before the cast
            // truncates, while 2.94 still becomes 2. A window of 0 leaves valueCount at 0, so
            // every output is 0/0, which is NaN.
            int windowSize = (int)Math.Round(dshHST.TempPostAvgTime / dshHST.Interval, 1);
            int oldestIndex = -windowSize;
            int valueCount = 0;
            double sum = 0.0;
            for (int i = 0; i < DataCount; ++i)
            {
                CSubDatasetHST_RM2 ssds = (CSubDatasetHST_RM2)SubDatasets[i];
                if (valueCount < windowSize)
                    ++valueCount;
                if (isShapedProbe)
                {
                    sum += Math.Max(ssds.RssE_Avg, ssds.RssH_Avg);
                    if (oldestIndex >= 0)
                        sum -= Math.Max(((CSubDatasetHST_RM2)SubDatasets[oldestIndex]).RssE_Avg, ((CSubDatasetHST_RM2)SubDatasets[oldestIndex]).RssH_Avg);
                }
                else
                {
                    // Non-shaped-probe values are converted from the header unit to NativeBase
                    // before the max and sum, so the averages are in that base unit. Shaped-probe
                    // values are used as stored.
                    sum += Math.Max(CSharedObjects.UnitConversion(ssds.RssE_Avg, dshHST.Unit, teNBM.NativeBase),
                        CSharedObjects.UnitConversion(ssds.RssH_Avg, dshHST.Unit, teNBM.NativeBase));
                    if (oldestIndex >= 0)
                        sum -= Math.Max(CSharedObjects.UnitConversion(((CSubDatasetHST_RM2)SubDatasets[oldestIndex]).RssE_Avg, dshHST.Unit, teNBM.NativeBase),
                            CSharedObjects.UnitConversion(((CSubDatasetHST_RM2)SubDatasets[oldestIndex]).RssH_Avg, dshHST.Unit, teNBM.NativeBase));
                }
                ++oldestIndex;
                resultsPostAvg[i] = sum / (double)valueCount;
            }
            dshHST.TempPostAvgValues = resultsPostAvg;
        }

        /// <summary>
        /// Uses the same growing-then-sliding window mean as the HST version, but over the single
        /// RssAvg value of each sample.
        /// </summary>
        public static void CalcPostAvgValuesT1(CDatasetHeaderTIM dshTIM, List<CSubDataset> SubDatasets)
        {
            int DataCount = SubDatasets.Count;
            double[] resultsPostAvgE = new double[DataCount];
            bool isShapedProbe = dshTIM.IsShapedProbe;
            // Integer division, e.g. 45 / 10 gives a window of 4 samples. A TimerInterval of 0
            // throws a division by zero here.
            int windowSize = dshTIM.TempPostAvgTime / dshTIM.TimerInterval;
            int oldestIndex = -windowSize;
            int valueCount = 0;
            double sum = 0.0;
            for (int i = 0; i < DataCount; ++i)
            {
                CSubDatasetT1 ssds = (CSubDatasetT1)SubDatasets[i];
                if (valueCount < windowSize)
                    ++valueCount;
                if (isShapedProbe)
                {
                    sum += ssds.RssAvg;
                    if (oldestIndex >= 0)
                        sum -= ((CSubDatasetT1)SubDatasets[oldestIndex]).RssAvg;
                }
                else
                {
                    sum += CSharedObjects.UnitConversion(ssds.RssAvg, dshTIM.Unit, teNBM.NativeBase);
                    if (oldestIndex >= 0)
                        sum -= CSharedObjects.UnitConversion(((CSubDatasetT1)SubDatasets[oldestIndex]).RssAvg, dshTIM.Unit, teNBM.NativeBase);
                }
                ++oldestIndex;
                resultsPostAvgE[i] = sum / (double)valueCount;
            }
            dshTIM.TempPostAvgValuesE = resultsPostAvgE;
            // Both fields receive the same array instance, so a change made through one is visible
            // through the other.
            dshTIM.TempPostAvgValuesH = resultsPostAvgE;
        }

        /// <summary>
        /// Computes a sliding-window RMS over Rss, where -1.0 marks a gap. After a gap, gapCount
        /// counts down from windowSize. While it is positive, the mean square is divided by
        /// validCount, the number of real samples still in the window, and -1.0 is output when none
        /// remain. For example, window 3 and Rss 2, -1, 4 give 2, 2, √10 ≈ 3.16.
        /// </summary>
        public static void CalcPostAvgRmsValuesLFT(CDatasetHeaderLFT dshLFT, List<CSubDataset> SubDatasets)
        {
            int DataCount = SubDatasets.Count;
            double[] resultsPostAvg = new double[DataCount];
            // Integer division of the RMS averaging time by the interval. A TimerInterval of 0
            // throws.
            int windowSize = dshLFT.TempPostAvgRmsTime / dshLFT.TimerInterval;
            int oldestIndex = -windowSize;
            int valueCount = 0;
            int validCount = 0;
            double sum = 0.0;
            int gapCount = 0;
            for(int i = 0; i < DataCount; ++i)
            {
                CSubDatasetLFT ssds = (CSubDatasetLFT)SubDatasets[i];
                // Each gap sample restarts the countdown. Each valid sample lowers it by one,
                // clamped at 0, so it reaches 0 exactly when the gap leaves the window.
                if (ssds.Rss == -1.0) // respect gaps, leave N datasets after gap blank
                    gapCount = windowSize;
                else
                {
                    --gapCount;
                    if (gapCount < 0)
                        gapCount = 0;
                }
                if (valueCount < windowSize)
                {
                    ++valueCount;
                    ++validCount;
                }
                if (ssds.Rss == -1.0)
                    --validCount;
                else
                    sum += ssds.Rss * ssds.Rss;

                // When a gap sample leaves the window it adds back to validCount, because it was
                // subtracted from validCount when it entered.
                if (oldestIndex >= 0)
                {
                    if (((CSubDatasetLFT)SubDatasets[oldestIndex]).Rss == -1.0)
                        ++validCount;
                    else
                        sum -= ((CSubDatasetLFT)SubDatasets[oldestIndex]).Rss * ((CSubDatasetLFT)SubDatasets[oldestIndex]).Rss;
                }
                ++oldestIndex;

                if(gapCount > 0) // First N values after gap missing
                {
                    if (validCount == 0)
                        resultsPostAvg[i] = -1.0;
                    else
                    {
                        resultsPostAvg[i] = sum / (double)validCount;
                        resultsPostAvg[i] = Math.Sqrt(resultsPostAvg[i]);
                    }
                }
                else
                {
                    // With no gap in the window, validCount equals valueCount, so this is the
                    // plain windowed mean square.
                    resultsPostAvg[i] = sum / (double)valueCount;
                    resultsPostAvg[i] = Math.Sqrt(resultsPostAvg[i]);
                }
            }
            dshLFT.TempPostAvgRmsValues = resultsPostAvg;
        }

        /// <summary>
        /// Uses the same gap-aware window as the RMS version, but sums raw Rss values, so the
        /// result is an arithmetic mean. The output is -1.0 while the window holds only gaps.
        /// </summary>
        public static void CalcPostAvgMeanValuesLFT(CDatasetHeaderLFT dshLFT, List<CSubDataset> SubDatasets)
        {
            int DataCount = SubDatasets.Count;
            double[] resultsPost = new double[DataCount];
            // Integer division, like the RMS window, so a mean time of 45 with a 10 s interval
            // gives a 4-sample window.
            int windowSize = dshLFT.TempPostAvgMeanTime / dshLFT.TimerInterval;
            int oldestIndex = -windowSize;
            int valueCount = 0;
            int validCount = 0;
            double sum = 0.0;
            int gapCount = 0;
            for (int i = 0; i < DataCount; ++i)
            {
                CSubDatasetLFT ssds = (CSubDatasetLFT)SubDatasets[i];
                if (ssds.Rss == -1.0) // respect gaps, leave N datasets after gap blank
                    gapCount = windowSize;
                else
                {
                    --gapCount;
                    if (gapCount < 0)
                        gapCount = 0;
                }
                if (valueCount < windowSize)
                {
                    ++valueCount;
                    ++validCount;
                }
                if (ssds.Rss == -1.0)
                    --validCount;
                else
                    sum += ssds.Rss;

                if (oldestIndex >= 0)
                {
                    if (((CSubDatasetLFT)SubDatasets[oldestIndex]).Rss == -1.0)
                        ++validCount;
                    else
                        sum -= ((CSubDatasetLFT)SubDatasets[oldestIndex]).Rss;
                }
                ++oldestIndex;

                if (gapCount > 0) // First N values after gap missing
                {
                    if (validCount == 0)
                        resultsPost[i] = -1.0;
                    else
                        resultsPost[i] = sum / (double)validCount;
                }
                else
                    resultsPost[i] = sum / (double)valueCount;
            }
            dshLFT.TempPostAvgMeanValues = resultsPost;
        }

        /// <summary>
        /// Writes the median of all non-gap Rss values (gaps are -1.0) to TempActMedianValue, or
        /// 0.0 when there are no samples or every sample is a gap.
        /// </summary>
        public static void CalcActMedianValuesLFT(CDatasetHeaderLFT dshLFT, List<CSubDataset> SubDatasets)
        {
            // Step 1 - collect actual values
            int datasCount = SubDatasets.Count;
            double[] results = new double[datasCount];
            bool sorted = true;
            int newCount = 0;
            for(int i = 0; i < datasCount; ++i)
            {
                if ( ((CSubDatasetLFT)SubDatasets[i]).Rss != -1.0)
                {
                    // Valid values are packed at the front of results, and only the first newCount
                    // entries are sorted or read.
                    results[newCount] = ((CSubDatasetLFT)SubDatasets[i]).Rss;
                    ++newCount;
                }
            }

            // Bubble sort: passes repeat until one makes no swap. With newCount of 0 or 1, the
            // first pass compares nothing and ends the loop.
            do
            {
                sorted = true;
                for (int i = 0; i < (newCount - 1); ++i)
                {
                    if (results[i] > results[i + 1])
                    {
                        double temp = results[i];
                        results[i] = results[i + 1];
                        results[i + 1] = temp;
                        sorted = false;
                    }
                }
            }
            while (!sorted);

            if (newCount == 0)
            {
                dshLFT.TempActMedianValue = 0.0;
                return;
            }

            // For an even count, the two middle values are averaged, so 1, 2, 3, 4 gives 2.5. For
            // an odd count, middle is one-based, so 3 values read results[1].
            int remainder = newCount % 2;
            int middle = 0;
            if (remainder == 0)
            {
                middle = newCount / 2;
                dshLFT.TempActMedianValue = 0.5 * (results[middle - 1] + results[middle]);
            }
            else
            {
                middle = (newCount + 1) / 2;
                dshLFT.TempActMedianValue = results[middle - 1];
            }
        }
    }
}
