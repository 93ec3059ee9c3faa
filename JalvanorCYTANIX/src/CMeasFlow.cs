/*
 * Turns a stream of probe records into live values, a running minimum and maximum, a sliding time
 * average, timer-interval datasets and history datasets, and decides when to ask for a zeroing. A
 * caller first sets the probe with SetProbeData, then the frequency correction, sample rate,
 * averaging time and history time scale. Each record then enters through GetMeasDataCIB, which
 * queues it and drains the queue through CalcMeas. For each record CalcMeas advances the auto-zero
 * timer, applies the correction factor, updates statistics and the average, builds the timer
 * interval while the timer runs, builds the history interval, checks for a pending zeroing and
 * then restarts any finished interval. All state lives in one instance and is guarded by a
 * reentrant monitor on it; the events are raised while that lock is held.
 */
using System;
using System.Windows.Forms;
using Jalvanor;
using Jalvanor.Datasets.NBM;
using Jalvanor.Constants.NBM;
using Jalvanor.Communication;
using Jalvanor.DeviceCommunication.NBM;

namespace Jalvanor.CYTANIX
{
    /// <summary>
    /// SetProbeData, SetFreqCorr, the Set members and GetMeasDataCIB take the instance lock. The
    /// timer, zeroing and dataset-getter members read and write the same state without it.
    /// </summary>
    public class CMeasFlow
    {
        /// <summary>
        /// Pending zero request: none, wait for the current history interval to close, or wait for
        /// the current timer interval to close.
        /// </summary>
        public enum teCIB_ZERO_FLAG { NO_ZERO = 0, DO_ZERO_WAIT_FOR_HISTORY_INTERVAL_FINISH = 1, DO_ZERO_WAIT_FOR_TCS_INTERVAL_FINISH = 2 };
        #region "struct"
        // für LiveMeas-Ergebnisse 
        private struct sVALUE_SENS_RES
        {
            /// <summary>
            /// Per-axis values after the correction factor; only the three-axis connection types
            /// write them.
            /// </summary>
            public double rdResultX;
            public double rdResultY;
            public double rdResultZ;
            /// <summary>
            /// For the three-axis types NormalMeasurement sets this to X + Y + Z; for the
            /// single-sensor types it is the corrected sensor value; Poynting probes leave it
            /// untouched.
            /// </summary>
            public double rdResultRSS;
            /// <summary>
            /// Poynting result, the square root of E times H.
            /// </summary>
            public double rdResultRSS_S;
            // Poynting
            public double rdResultRSS_E;
            public double rdResultRSS_H;
        }
        /// <summary>
        /// The same results without the axes, used for minimum, maximum, presums, running sums,
        /// averages and interval statistics. Non-Poynting paths use RSS, E and H; Poynting paths
        /// use S, E and H.
        /// </summary>
        private struct sVALUE_CALC_RES
        {
            public double rdResultRSS;
            public double rdResultRSS_S;
            public double rdResultRSS_E;
            public double rdResultRSS_H;
        }
        private struct sAVG_RESULT
        {
            /// <summary>
            /// Samples added to the current presum block, from 0 up to m_nPRESUM_QUANTITY; reaching
            /// that count closes the block.
            /// </summary>
            public int nPresumCount;
            /// <summary>
            /// Averaging window in seconds, as passed to Set_AvgTime.
            /// </summary>
            public int nTavg;
            /// <summary>
            /// Number of presum blocks that fit in the window; the sliding sum drops its oldest
            /// block once the queue holds more.
            /// </summary>
            public int nAvgSpan;
            /// <summary>
            /// Seconds of data averaged since the last reset, grown by one block step per block and
            /// held at m_nMaxAvgTime.
            /// </summary>
            public int nTreset;
            /// <summary>
            /// Divisor for the average: the smaller of nTreset and nTavg, so until the window is
            /// full the average covers only the time already measured.
            /// </summary>
            public int nTProgress;
            /// <summary>
            /// Latest sliding average; sMaxAvg holds the largest one seen since the last reset.
            /// </summary>
            public sVALUE_CALC_RES sAvg;
            public sVALUE_CALC_RES sMaxAvg;
        }
        /// <summary>
        /// Raw record handed in by the caller; NewMeasDataCIB maps its three results by connection
        /// type.
        /// </summary>
        public struct sFLOW_VALUE_CIB
        {
            /// <summary>
            /// Three-axis types read results 1 to 3 as X, Y and Z, and also pass 1 and 2 on as E
            /// and H. Single-sensor types read only result 1; Poynting reads 1 as E and 2 as H.
            /// </summary>
            public double rdResult1;
            public double rdResult2;
            public double rdResult3;
            /// <summary>
            /// NBM_TIMER_AUTO_STOP makes GetMeasDataCIB stop the timer and drop the record.
            /// </summary>
            public teNBM eStopFlag;
            /// <summary>
            /// NBM_ZERO_FINISHED marks records whose values are not used for the live values.
            /// </summary>
            public teNBM eZeroFlag;
            /// <summary>
            /// Copied into m_fTimerRunning before the record is processed; it decides whether the
            /// timer interval is built.
            /// </summary>
            public bool fTimerRunning;
        }
        /// <summary>
        /// Working state for the latest record: its corrected values plus the running minimum and
        /// maximum since the last ResetMinMax.
        /// </summary>
        private struct sFLOW_VALUE_INT
        {
            public sVALUE_SENS_RES sSensorResults;
            public sVALUE_CALC_RES sMin;
            public sVALUE_CALC_RES sMax;
            /// <summary>
            /// Zero flag of the latest record, read by the timer and history builders.
            /// </summary>
            public teNBM eZeroFlag;
        }
        private void MeasInit()
        {

        }
        // AVG ist bei POYNTING immer über das gesamte E- und gesamte H-Feld.

        // Parameter
        private int m_nSampleRateLiveMeas_ms;
        /// <summary>
        /// Sample rate in Hz from SetSampleRate; its period in milliseconds is kept beside it for
        /// the auto-zero counter. Both stay 0 until SetSampleRate runs.
        /// </summary>
        private int m_nSampleRateLiveMeas_Hz;
        /// <summary>
        /// Number of queued records that triggers processing; at 1 every record is processed on
        /// arrival.
        /// </summary>
        private const int m_nDATA_PROCESS = 1;
        /// <summary>
        /// Countdown to the next CalcMeas call, restarted at m_nDATA_PROCESS each time.
        /// </summary>
        private int m_nDataInd = m_nDATA_PROCESS;
        /// <summary>
        /// Samples summed into one presum block before the sliding average moves on.
        /// </summary>
        private const int m_nPRESUM_QUANTITY = 10;
        /// <summary>
        /// Seconds one presum block covers, truncated to whole seconds: 10 times the sample period,
        /// so 1 Hz gives 10 and 2 Hz gives 5.
        /// </summary>
        private int m_nTimeStepForAvg;
        /// <summary>
        /// Capacity of the block queue, so the longest average spans 900 blocks.
        /// </summary>
        private const int m_nMAX_AVG_BUFFER_SIZE = 900;
        /// <summary>
        /// Longest time the average can cover: the buffer size times the block step, for example
        /// 9000 s at 1 Hz.
        /// </summary>
        private int m_nMaxAvgTime;
        // Korrekturfaktoren und und Dummyfaktoren
        private double m_rdCIBCyclusTime;
        // Messsdaten
        private teNBM m_eResultTyp;
        /// <summary>
        /// Whether the timer measurement runs, taken from the latest record; chooses whether a zero
        /// request waits for the timer or the history interval.
        /// </summary>
        private bool m_fTimerRunning;
        /// <summary>
        /// Probe description set by SetProbeData. Its ConnectionType steers every calculation, so
        /// it must be set before records arrive or SetFreqCorr is called.
        /// </summary>
        private CProbeDataRespRM2 m_CProbeDataResp;
        /// <summary>
        /// Multiplier applied to every raw result, 1 without frequency correction. The field starts
        /// at 0, so SetFreqCorr must run before records arrive.
        /// </summary>
        private double m_rdKorrFact;
        /// <summary>
        /// Scale applied to values written to datasets and to the header: 100 divided by the
        /// squared reference field strength for shaped probes, otherwise 1.
        /// </summary>
        private float m_rfExposureFact;
        private sFLOW_VALUE_INT m_sMeasData = new sFLOW_VALUE_INT();
        /// <summary>
        /// Holds up to 25 records between GetMeasDataCIB and CalcMeas.
        /// </summary>
        private CRingQueue<sFLOW_VALUE_CIB> m_ValCIBQueue = new CRingQueue<sFLOW_VALUE_CIB>(25);
        /// <summary>
        /// Sum of the samples in the current presum block, cleared when the block closes.
        /// </summary>
        private sVALUE_CALC_RES m_sPreSum;
        /// <summary>
        /// Sum of all presum blocks inside the averaging window, kept current by adding each new
        /// block and subtracting the one dropped.
        /// </summary>
        private sVALUE_CALC_RES m_sAddedPreSum;
        /// <summary>
        /// Presum blocks in arrival order; the oldest is dequeued when it leaves the window.
        /// </summary>
        private CRingQueue<sVALUE_CALC_RES> m_ValAvgQueue = new CRingQueue<sVALUE_CALC_RES>(m_nMAX_AVG_BUFFER_SIZE);
        private sAVG_RESULT m_sAvgResults;
        /// <summary>
        /// Written only through the private Data_ZeroTime setter.
        /// </summary>
        private int m_nData_ZeroTime;

        /// <summary>
        /// Raised when a timer interval closes, after m_CSubT1 holds the new dataset; handlers run
        /// with the instance lock held.
        /// </summary>
        public event MeasFlowNewTimerDataDelegate MeasFlowNewTimerData;
        /// <summary>
        /// Raised when a history interval closes; GetSubDataSetHST_RM2 then returns the completed
        /// dataset.
        /// </summary>
        public event MeasFlowNewHistoryDataDelegate MeasFlowNewHistoryData;
        /// <summary>
        /// Raised for each processed record with the header's rfRssAct value.
        /// </summary>
        public event MeasFlowNewActDataDelegate MeasFlowNewActData;

        public CMeasFlow()
        {
        }
        /// <summary>
        /// Clears queues, averages, minimum, maximum and the timer flag before taking the new
        /// probe, then restarts history from its first entry so no values of the old probe mix in.
        /// </summary>
        public void SetProbeData(CProbeDataRespRM2 CProbeDataResp)
        {
            LockMeas();
            ResetAll();
            m_CProbeDataResp = CProbeDataResp;
            if (m_CProbeDataResp.IsShapedProbe)
            {
                // Example: a reference field strength of 5 gives 100 / 25 = 4.
                m_rfExposureFact = 100f / (m_CProbeDataResp.RefEFieldStrength * m_CProbeDataResp.RefEFieldStrength);
            }
            else
            {
                m_rfExposureFact = 1;
            }
            StartHistoryMeas();
            UnlockMeas();
        }
        /// <summary>
        /// Recomputes m_rdKorrFact for the current probe and restarts history, so one history
        /// interval does not mix factors. SetProbeData must come first. Poynting probes keep a
        /// factor of 1.
        /// </summary>
        public void SetFreqCorr(teNBM eFreqCorr, double rdFreq)
        {
            LockMeas();

            m_rdKorrFact = 1;
            if (m_CProbeDataResp.ConnectionType != teNBM.NBM_POYNTING_VECTOR)
            {
                // Only probe part A supplies the calibration table.
                CProbeDataRespRM2.CProbePart Sensor = m_CProbeDataResp.ProbePartA;
                CalcCorrectionFact(eFreqCorr, rdFreq, ref Sensor, ref m_rdKorrFact);
                StartHistoryMeas();
            }
            StartHistoryMeas();
            UnlockMeas();

        }
        /// <summary>
        /// Interpolates the calibration table linearly at rdFreq, clamping to the first or last
        /// factor outside the table, then squares the result and divides by kAvg squared. The
        /// search expects CalibrationFreqs in ascending order with at least one entry. Example:
        /// frequencies 100 and 200 with factors 1.0 and 1.2, kAvg 1 and rdFreq 150 give 1.1, then
        /// 1.21.
        /// </summary>
        private void CalcCorrectionFact(teNBM eFreqCorr, double rdFreq, ref CProbeDataRespRM2.CProbePart CProbePart, ref double rdKorrFact)
        {
            double rdFreqLow;
            double rdFreqHigh;
            double rdCorrFactorLow;
            double rdCorrFactorHigh;
            int i;

            int n = CProbePart.CalibrationFreqs.Length;
            if (eFreqCorr == teNBM.NBM_FREQ_CORR_ON)
            {
                // Below the first point and above the last, the end factors apply unchanged; this
                // also covers a table with a single entry.
                if (rdFreq <= CProbePart.CalibrationFreqs[0])
                {
                    rdKorrFact = CProbePart.CorrectionFactors[0];
                }
                else if (rdFreq >= CProbePart.CalibrationFreqs[n - 1])
                {
                    rdKorrFact = CProbePart.CorrectionFactors[n - 1];
                }
                else
                {
                    // Scans adjacent pairs and stops at the first exact match or the first point
                    // above rdFreq; the clamps above guarantee that one is found.
                    for (i = 0; i < n - 1; i++)
                    {
                        if (rdFreq == CProbePart.CalibrationFreqs[i])
                        {
                            rdKorrFact = CProbePart.CorrectionFactors[i];
                            break;
                        }
                        else if (CProbePart.CalibrationFreqs[i + 1] > rdFreq)
                        {
                            rdFreqLow = CProbePart.CalibrationFreqs[i];
                            rdFreqHigh = CProbePart.CalibrationFreqs[i + 1];
                            rdCorrFactorLow = CProbePart.CorrectionFactors[i];
                            rdCorrFactorHigh = CProbePart.CorrectionFactors[i + 1];
                            // Straight-line interpolation between the two neighbouring calibration
                            // points.
                            rdKorrFact = (((rdCorrFactorHigh - rdCorrFactorLow) / (rdFreqHigh - rdFreqLow)) * (rdFreq - rdFreqLow)) + rdCorrFactorLow;
                            break;
                        }
                    }
                }
                // Applied after every branch above, so exact and clamped factors are squared and
                // divided by kAvg squared as well.
                rdKorrFact = (rdKorrFact * rdKorrFact) / (CProbePart.kAvg * CProbePart.kAvg);

            }
            else
            {
                rdKorrFact = 1;
            }
        }
        /// <summary>
        /// Write-only property that derives the sample period, the presum block step, the longest
        /// average time and the period in milliseconds from the rate in Hz. Example at 2 Hz: period
        /// 0.5 s, block step 5 s, maximum 4500 s, 500 ms. Through truncation, rates above 10 Hz
        /// give a block step of 0. nAvgSpan is recomputed only by Set_AvgTime.
        /// </summary>
        public int SetSampleRate
        {
            set
            {
                LockMeas();
                m_nSampleRateLiveMeas_Hz = value;
                double rdCycl = 1 / (double)m_nSampleRateLiveMeas_Hz;
                m_rdCIBCyclusTime = rdCycl;
                m_nTimeStepForAvg = (int)(((double)m_nPRESUM_QUANTITY) * m_rdCIBCyclusTime);
                m_nMaxAvgTime = m_nMAX_AVG_BUFFER_SIZE * m_nTimeStepForAvg;
                // Truncated, so 3 Hz gives 333 ms per sample.
                SetSampleRate_ms = (int)(rdCycl * 1000);
                UnlockMeas();
            }
        }
        private int SetSampleRate_ms
        {
            set { m_nSampleRateLiveMeas_ms = value; }
        }
        /// <summary>
        /// Sets the averaging window in seconds and restarts the average. The span in blocks uses
        /// the block step from SetSampleRate, so the rate must already be set.
        /// </summary>
        public void Set_AvgTime(int nAvgSec)
        {
            LockMeas();
            InitAvg(nAvgSec);
            UnlockMeas();
        }
        /// <summary>
        /// Sets how many samples form one history entry, so that m_nMAX_HISTORY_BUFFER_SIZE entries
        /// cover nTimeScale seconds. Example: 3600 s at 1 Hz gives 30 samples per entry. Through
        /// integer division any product under 120 gives 0, and a count of 0 or 1 closes an entry on
        /// every sample. History restarts from its first entry.
        /// </summary>
        public void SetHistory_TimeScale(int nTimeScale)
        {
            LockMeas();
            m_History_Value.nIntervalCount = (nTimeScale * m_nSampleRateLiveMeas_Hz) / m_nMAX_HISTORY_BUFFER_SIZE;
            StartHistoryMeas();
            UnlockMeas();
        }
        public void Set_ResultTyp(teNBM eResultTyp)
        {
            LockMeas();
            m_eResultTyp = eResultTyp;
            UnlockMeas();
        }
        /// <summary>
        /// Clears all derived state but keeps the probe, correction, rate and averaging settings.
        /// </summary>
        private void ResetAll()
        {
            m_ValCIBQueue.Clear();
            m_ValAvgQueue.Clear();
            ResetAvg();
            ResetMinMax();
            m_fTimerRunning = false;
        }
        /// <summary>
        /// Waits until no other thread holds the lock, then claims it; the holding thread may claim
        /// it again, so an event handler may call the setters. Every caller must release it with
        /// UnlockMeas on all paths.
        /// </summary>
        private void LockMeas()
        {
            System.Threading.Monitor.Enter(this);
        }
        private void UnlockMeas()
        {
            System.Threading.Monitor.Exit(this);
        }
        /// <summary>
        /// An auto-stop record only ends the timer and is not queued. bFirstMeas clears every
        /// statistic before the first sample is queued. It holds the lock, so a setter on another
        /// thread waits until the sample is processed.
        /// </summary>
        public void GetMeasDataCIB(ref sFLOW_VALUE_CIB sFlowVal, bool bFirstMeas)
        {
            LockMeas();
            if (sFlowVal.eStopFlag == teNBM.NBM_TIMER_AUTO_STOP)
            {
                m_fTimerRunning = false;
            }
            else
            {
                if (bFirstMeas)
                {
                    ResetAll();
                }
                m_ValCIBQueue.EnqueueNoException(sFlowVal);

                // With m_nDATA_PROCESS at 1 this reaches 0 for every queued record, so each call
                // drains the queue at once.
                m_nDataInd--;
                if (m_nDataInd <= 0)
                {
                    CalcMeas();
                    m_nDataInd = m_nDATA_PROCESS;
                }
            }
            UnlockMeas();
        }
        /// <summary>
        /// Drains the record queue in arrival order and takes the lock again for each record; the
        /// monitor is reentrant, so this works inside GetMeasDataCIB. The order matters:
        /// ZeroingCheck must see the fIntervalFinish flags set by the builders before the resets
        /// below clear them, or a pending zeroing would never fire.
        /// </summary>
        private void CalcMeas()
        {
            while (m_ValCIBQueue.Count > 0)
            {
                sFLOW_VALUE_CIB sCIB_Results = m_ValCIBQueue.Dequeue();
                LockMeas();
                // Taken before ZeroingCalc, so an auto-zero request waits for the interval kind
                // that matches this record.
                m_fTimerRunning = sCIB_Results.fTimerRunning;
                ZeroingCalc();
                NewMeasDataCIB(sCIB_Results);
                if (m_fTimerRunning)
                {
                    // Timer intervals advance only while the record says the timer runs; history
                    // advances for every record.
                    TCS_Building(m_sMeasData);
                }
                History_Building(m_sMeasData);
                ZeroingCheck();
                // Finished intervals restart only after ZeroingCheck, which reads their finish
                // flags.
                if (m_History_Value.fIntervalFinish)
                {
                    HistoryResetInterval();
                }
                if (m_TCS_Value.fIntervalFinish)
                {
                    TCS_ResetValue();
                }


                UnlockMeas();
            }
        }
        /// <summary>
        /// Each event helper raises its event only when a handler is attached.
        /// </summary>
        private void OnMeasFlowNewTimerData()
        {
            if (MeasFlowNewTimerData != null)
            {
                MeasFlowNewTimerData(EventArgs.Empty);
            }
        }
        private void OnMeasFlowNewHistoryData()
        {
            if (MeasFlowNewHistoryData != null)
            {
                MeasFlowNewHistoryData(EventArgs.Empty);
            }
        }
        private void OnMeasCmdZeroing()
        {
            if (MeasFlowCmdZeroing != null)
            {
                MeasFlowCmdZeroing(EventArgs.Empty);
            }
        }
        private void OnMeasFlowNewActData(float rfActValue)
        {
            if (MeasFlowNewActData != null)
            {
                MeasFlowNewActData(rfActValue);
            }
        }
        /// <summary>
        /// Stores the record's zero flag. For every record not flagged NBM_ZERO_FINISHED, it writes
        /// the corrected values for the probe's connection type and runs NormalMeasurement. Flagged
        /// records leave the previous sensor values in m_sMeasData, so minimum, maximum and average
        /// skip them.
        /// </summary>
        private void NewMeasDataCIB(sFLOW_VALUE_CIB sCIB_Results)
        {
            System.Diagnostics.Trace.WriteLine("NewMeasDataCIB.Result1 " + sCIB_Results.rdResult1.ToString());
            System.Diagnostics.Trace.WriteLine("NewMeasDataCIB.Result2 " + sCIB_Results.rdResult2.ToString());
            m_sMeasData.eZeroFlag = sCIB_Results.eZeroFlag;
            if (sCIB_Results.eZeroFlag != teNBM.NBM_ZERO_FINISHED) // Bei auto-Zero gehen noch Nachlaufdaten ein.  nach Zero werden die Daten nicht genutzt
            {
                // Other connection types write no values here but still pass through
                // NormalMeasurement.
                switch (m_CProbeDataResp.ConnectionType)
                {
                    // Three-axis types keep each axis and also pass results 1 and 2 on as the E
                    // and H values.
                    case teNBM.USB:
                    case teNBM.NBM_C2_ELECTRIC_WITH_PED:
                        m_sMeasData.sSensorResults.rdResultX = sCIB_Results.rdResult1 * m_rdKorrFact;
                        m_sMeasData.sSensorResults.rdResultY = sCIB_Results.rdResult2 * m_rdKorrFact;
                        m_sMeasData.sSensorResults.rdResultZ = sCIB_Results.rdResult3 * m_rdKorrFact;
                        m_sMeasData.sSensorResults.rdResultRSS_E = sCIB_Results.rdResult1 * m_rdKorrFact;
                        m_sMeasData.sSensorResults.rdResultRSS_H = sCIB_Results.rdResult2 * m_rdKorrFact;
                        break;
                    case teNBM.NBM_C2_ELECTRIC_WITHOUT_PED:
                    case teNBM.NBM_C2_MAGNETIC:
                        m_sMeasData.sSensorResults.rdResultRSS = sCIB_Results.rdResult1 * m_rdKorrFact;
                        // The one sensor gives its field's value too, so the live value and the history show it.
                        m_sMeasData.sSensorResults.rdResultRSS_E = m_CProbeDataResp.ConnectionType == teNBM.NBM_C2_MAGNETIC ? 0 : m_sMeasData.sSensorResults.rdResultRSS;
                        m_sMeasData.sSensorResults.rdResultRSS_H = m_CProbeDataResp.ConnectionType == teNBM.NBM_C2_MAGNETIC ? m_sMeasData.sSensorResults.rdResultRSS : 0;
                        break;
                    // Poynting probes deliver E and H separately; NormalMeasurement derives S from
                    // them.
                    case teNBM.NBM_POYNTING_VECTOR:
                        m_sMeasData.sSensorResults.rdResultRSS_E = sCIB_Results.rdResult1 * m_rdKorrFact;
                        m_sMeasData.sSensorResults.rdResultRSS_H = sCIB_Results.rdResult2 * m_rdKorrFact;
                        break;
                }
                System.Diagnostics.Trace.WriteLine("m_sMeasData.sSensorResults.rdResultX " + m_sMeasData.sSensorResults.rdResultX.ToString());
                System.Diagnostics.Trace.WriteLine("m_sMeasData.sSensorResults.rdResultY " + m_sMeasData.sSensorResults.rdResultY.ToString());
                System.Diagnostics.Trace.WriteLine("m_sMeasData.sSensorResults.rdResultZ " + m_sMeasData.sSensorResults.rdResultZ.ToString());
                System.Diagnostics.Trace.WriteLine("m_sMeasData.sSensorResults.rdResult_E" + m_sMeasData.sSensorResults.rdResultRSS_E.ToString());
                System.Diagnostics.Trace.WriteLine("m_sMeasData.sSensorResults.rdResult_H " + m_sMeasData.sSensorResults.rdResultRSS_H.ToString());
                NormalMeasurement();

            }
        }
        /// <summary>
        /// Derives the combined values, folds them into the running minimum and maximum, then adds
        /// the sample to the sliding average.
        /// </summary>
        private void NormalMeasurement()
        {
            switch (m_CProbeDataResp.ConnectionType)
            {
                case teNBM.USB:
                case teNBM.NBM_C2_ELECTRIC_WITH_PED:
                    // The three corrected axis values are added; for example X = 1, Y = 2 and Z =
                    // 3 give 6.
                    m_sMeasData.sSensorResults.rdResultRSS = m_sMeasData.sSensorResults.rdResultX + m_sMeasData.sSensorResults.rdResultY + m_sMeasData.sSensorResults.rdResultZ;
                    CalcMin(m_sMeasData.sSensorResults.rdResultRSS, ref m_sMeasData.sMin.rdResultRSS);
                    CalcMax(m_sMeasData.sSensorResults.rdResultRSS, ref m_sMeasData.sMax.rdResultRSS);
                    CalcMin(m_sMeasData.sSensorResults.rdResultRSS_E, ref m_sMeasData.sMin.rdResultRSS_E);
                    CalcMin(m_sMeasData.sSensorResults.rdResultRSS_H, ref m_sMeasData.sMin.rdResultRSS_H);
                    CalcMax(m_sMeasData.sSensorResults.rdResultRSS_E, ref m_sMeasData.sMax.rdResultRSS_E);
                    CalcMax(m_sMeasData.sSensorResults.rdResultRSS_H, ref m_sMeasData.sMax.rdResultRSS_H);
                    break;
                case teNBM.NBM_C2_ELECTRIC_WITHOUT_PED:
                case teNBM.NBM_C2_MAGNETIC:
                    // Single-sensor types track only RSS here; their E and H copies still reach
                    // the average and the history.
                    CalcMin(m_sMeasData.sSensorResults.rdResultRSS, ref m_sMeasData.sMin.rdResultRSS);
                    CalcMax(m_sMeasData.sSensorResults.rdResultRSS, ref m_sMeasData.sMax.rdResultRSS);
                    break;
                case teNBM.NBM_POYNTING_VECTOR:
                    // Geometric mean of E and H; for example E = 4 and H = 9 give 6.
                    m_sMeasData.sSensorResults.rdResultRSS_S = System.Math.Sqrt(m_sMeasData.sSensorResults.rdResultRSS_E * m_sMeasData.sSensorResults.rdResultRSS_H);
                    CalcMin(m_sMeasData.sSensorResults.rdResultRSS_E, ref m_sMeasData.sMin.rdResultRSS_E);
                    CalcMin(m_sMeasData.sSensorResults.rdResultRSS_H, ref m_sMeasData.sMin.rdResultRSS_H);
                    CalcMin(m_sMeasData.sSensorResults.rdResultRSS_S, ref m_sMeasData.sMin.rdResultRSS_S);
                    CalcMax(m_sMeasData.sSensorResults.rdResultRSS_E, ref m_sMeasData.sMax.rdResultRSS_E);
                    CalcMax(m_sMeasData.sSensorResults.rdResultRSS_H, ref m_sMeasData.sMax.rdResultRSS_H);
                    CalcMax(m_sMeasData.sSensorResults.rdResultRSS_S, ref m_sMeasData.sMax.rdResultRSS_S);
                    break;
            }
            System.Diagnostics.Trace.WriteLine("m_sMeasData.sMax.rdResultRSS " + m_sMeasData.sMax.rdResultRSS.ToString());
            System.Diagnostics.Trace.WriteLine("m_sMeasData.sMax.rdResultRSS_E " + m_sMeasData.sMax.rdResultRSS_E.ToString());
            System.Diagnostics.Trace.WriteLine("m_sMeasData.sMax.rdResultRSS_H " + m_sMeasData.sMax.rdResultRSS_H.ToString());
            CalcGeneralAvg();

        }
        private void MeasZero()
        {

        }
        private void CalcRss_SensorA()
        {

        }
        private void CalcRss_SensorD()
        {

        }
        /// <summary>
        /// Keeps the smaller of the new value and the stored minimum. Because ResetMinMax starts
        /// the minimum at 99999, larger values never show up as the minimum.
        /// </summary>
        private void CalcMin(double rdActualRSS, ref double rdRssTyp)
        {
            rdRssTyp = System.Math.Min(rdActualRSS, rdRssTyp);

        }
        /// <summary>
        /// Keeps the larger value; the maximums start at 0, so negative values never register.
        /// </summary>
        private void CalcMax(double rdActualRSS, ref double rdRssTyp)
        {

            rdRssTyp = System.Math.Max(rdActualRSS, rdRssTyp);
        }
        /// <summary>
        /// Running mean over nActIntervalCount samples: the old mean is weighted by count - 1 and
        /// the new value is added. Example: old mean 4 at count 3 and value 10 give (8 + 10) / 3 =
        /// 6. At count 1 the value replaces the mean; the interval resets start the count at 1.
        /// </summary>
        private void CalcAvg(double rdVal, ref double rdValAvg, int nActIntervalCount)
        {
            double rdValAvgPred = rdValAvg;
            rdValAvg = (rdValAvgPred * ((double)nActIntervalCount - 1)) + rdVal;
            rdValAvg = rdValAvg / nActIntervalCount;
        }
        /// <summary>
        /// The minimum starts at 99999 rather than at the largest double used by the interval
        /// statistics.
        /// </summary>
        private void ResetMinMax()
        {
            m_sMeasData.sMin.rdResultRSS = 99999;
            m_sMeasData.sMin.rdResultRSS_S = 99999;
            m_sMeasData.sMin.rdResultRSS_E = 99999;
            m_sMeasData.sMin.rdResultRSS_H = 99999;

            m_sMeasData.sMax.rdResultRSS = 0;
            m_sMeasData.sMax.rdResultRSS_S = 0;
            m_sMeasData.sMax.rdResultRSS_E = 0;
            m_sMeasData.sMax.rdResultRSS_H = 0;
        }
        /// <summary>
        /// Sliding average built from blocks of m_nPRESUM_QUANTITY samples. Each sample adds to the
        /// current block; a full block is queued, the oldest block leaves once the window is full,
        /// and the running sum is divided by the time measured so far. Example at 1 Hz with a 60 s
        /// window: span 6, step 10 s. After the first block, the sum of 10 samples times 1 / 10 is
        /// their mean; from the seventh block on, the oldest block leaves and the sum of 60 samples
        /// is divided by 60.
        /// </summary>
        private void CalcGeneralAvg()
        {
            if (m_CProbeDataResp.ConnectionType != teNBM.NBM_POYNTING_VECTOR)
            {
                // Non-Poynting probes sum RSS, E and H; Poynting probes sum S, E and H.
                m_sPreSum.rdResultRSS = m_sPreSum.rdResultRSS + m_sMeasData.sSensorResults.rdResultRSS;
                m_sPreSum.rdResultRSS_E = m_sPreSum.rdResultRSS_E + m_sMeasData.sSensorResults.rdResultRSS_E;
                m_sPreSum.rdResultRSS_H = m_sPreSum.rdResultRSS_H + m_sMeasData.sSensorResults.rdResultRSS_H;
            }
            else
            {
                m_sPreSum.rdResultRSS_S = m_sPreSum.rdResultRSS_S + m_sMeasData.sSensorResults.rdResultRSS_S;
                m_sPreSum.rdResultRSS_E = m_sPreSum.rdResultRSS_E + m_sMeasData.sSensorResults.rdResultRSS_E;
                m_sPreSum.rdResultRSS_H = m_sPreSum.rdResultRSS_H + m_sMeasData.sSensorResults.rdResultRSS_H;
            }
            m_sAvgResults.nPresumCount++;
            if (m_sAvgResults.nPresumCount == m_nPRESUM_QUANTITY)
            {
                // Elapsed time grows by one block step per block until it reaches m_nMaxAvgTime.
                if (m_sAvgResults.nTreset < m_nMaxAvgTime)
                {
                    m_sAvgResults.nTreset = m_sAvgResults.nTreset + m_nTimeStepForAvg;
                }
                else
                {
                    m_sAvgResults.nTreset = m_nMaxAvgTime;
                }
                // The divisor is the elapsed time until the window is full, then the window
                // length.
                if (m_sAvgResults.nTreset < m_sAvgResults.nTavg)
                {
                    m_sAvgResults.nTProgress = m_sAvgResults.nTreset;
                }
                else
                {
                    m_sAvgResults.nTProgress = m_sAvgResults.nTavg;
                }

                m_ValAvgQueue.EnqueueNoException(m_sPreSum);
                sVALUE_CALC_RES sRemovePreSum;
                // No block is removed while the queue still fits in the window and the longest
                // average time is not reached. From then on the oldest block leaves with each new
                // one, which keeps the queue length constant.
                if (m_ValAvgQueue.Count <= m_sAvgResults.nAvgSpan && m_sAvgResults.nTreset < m_nMaxAvgTime)
                {
                    // A zero block leaves the running sum unchanged.
                    sRemovePreSum.rdResultRSS = 0;
                    sRemovePreSum.rdResultRSS_S = 0;

                    sRemovePreSum.rdResultRSS_E = 0;
                    sRemovePreSum.rdResultRSS_H = 0;
                }
                else
                {
                    sRemovePreSum = m_ValAvgQueue.Dequeue();
                }
                if (m_CProbeDataResp.ConnectionType != teNBM.NBM_POYNTING_VECTOR)
                {
                    m_sAddedPreSum.rdResultRSS = m_sAddedPreSum.rdResultRSS + m_sPreSum.rdResultRSS - sRemovePreSum.rdResultRSS;
                    // Multiplying the sum by the sample period over the divisor turns it into a
                    // mean per sample.
                    m_sAvgResults.sAvg.rdResultRSS = m_sAddedPreSum.rdResultRSS * (m_rdCIBCyclusTime / m_sAvgResults.nTProgress);
                    m_sAddedPreSum.rdResultRSS_E = m_sAddedPreSum.rdResultRSS_E + m_sPreSum.rdResultRSS_E - sRemovePreSum.rdResultRSS_E;
                    m_sAvgResults.sAvg.rdResultRSS_E = m_sAddedPreSum.rdResultRSS_E * (m_rdCIBCyclusTime / m_sAvgResults.nTProgress);
                    m_sAddedPreSum.rdResultRSS_H = m_sAddedPreSum.rdResultRSS_H + m_sPreSum.rdResultRSS_H - sRemovePreSum.rdResultRSS_H;
                    m_sAvgResults.sAvg.rdResultRSS_H = m_sAddedPreSum.rdResultRSS_H * (m_rdCIBCyclusTime / m_sAvgResults.nTProgress);
                }
                else
                {
                    m_sAddedPreSum.rdResultRSS_S = m_sAddedPreSum.rdResultRSS_S + m_sPreSum.rdResultRSS_S - sRemovePreSum.rdResultRSS_S;
                    m_sAvgResults.sAvg.rdResultRSS_S = m_sAddedPreSum.rdResultRSS_S * (m_rdCIBCyclusTime / m_sAvgResults.nTProgress);
                    m_sAddedPreSum.rdResultRSS_E = m_sAddedPreSum.rdResultRSS_E + m_sPreSum.rdResultRSS_E - sRemovePreSum.rdResultRSS_E;
                    m_sAvgResults.sAvg.rdResultRSS_E = m_sAddedPreSum.rdResultRSS_E * (m_rdCIBCyclusTime / m_sAvgResults.nTProgress);
                    m_sAddedPreSum.rdResultRSS_H = m_sAddedPreSum.rdResultRSS_H + m_sPreSum.rdResultRSS_H - sRemovePreSum.rdResultRSS_H;
                    m_sAvgResults.sAvg.rdResultRSS_H = m_sAddedPreSum.rdResultRSS_H * (m_rdCIBCyclusTime / m_sAvgResults.nTProgress);
                }
                if (m_CProbeDataResp.ConnectionType != teNBM.NBM_POYNTING_VECTOR)
                {
                    // The largest average is updated only when a block closes.
                    CalcMax(m_sAvgResults.sAvg.rdResultRSS, ref m_sAvgResults.sMaxAvg.rdResultRSS);
                    CalcMax(m_sAvgResults.sAvg.rdResultRSS_E, ref m_sAvgResults.sMaxAvg.rdResultRSS_E);
                    CalcMax(m_sAvgResults.sAvg.rdResultRSS_H, ref m_sAvgResults.sMaxAvg.rdResultRSS_H);
                }
                else
                {
                    CalcMax(m_sAvgResults.sAvg.rdResultRSS_S, ref m_sAvgResults.sMaxAvg.rdResultRSS_S);
                    CalcMax(m_sAvgResults.sAvg.rdResultRSS_E, ref m_sAvgResults.sMaxAvg.rdResultRSS_E);
                    CalcMax(m_sAvgResults.sAvg.rdResultRSS_H, ref m_sAvgResults.sMaxAvg.rdResultRSS_H);
                }
                // Starts the next block.
                m_sAvgResults.nPresumCount = 0;
                if (m_CProbeDataResp.ConnectionType != teNBM.NBM_POYNTING_VECTOR)
                {
                    m_sPreSum.rdResultRSS = 0;
                    m_sPreSum.rdResultRSS_E = 0;
                    m_sPreSum.rdResultRSS_H = 0;
                }
                else
                {
                    m_sPreSum.rdResultRSS_S = 0;
                    m_sPreSum.rdResultRSS_E = 0;
                    m_sPreSum.rdResultRSS_H = 0;

                }

            }
            // This trace output runs for every sample, not only when a block closes.
            System.Diagnostics.Trace.WriteLine("m_sAvgResults.sMaxAvg.rdResultRSS " + m_sAvgResults.sMaxAvg.rdResultRSS.ToString());
            System.Diagnostics.Trace.WriteLine("m_sAvgResults.sMaxAvg.rdResultRSS_E " + m_sAvgResults.sMaxAvg.rdResultRSS_E.ToString());
            System.Diagnostics.Trace.WriteLine("m_sAvgResults.sMaxAvg.rdResultRSS_H " + m_sAvgResults.sMaxAvg.rdResultRSS_H.ToString());
        }
        /// <summary>
        /// Stores the window and restarts the average. SetSampleRate does not call this, so a later
        /// rate change keeps the old span.
        /// </summary>
        private void InitAvg(int nTAvg)
        {
            m_sAvgResults.nTavg = nTAvg;
            // The number of presum blocks in the averaging window. Example: 60 s with 10 s blocks
            // gives 6. The step is 0 above 10 Hz or before SetSampleRate; it then counts as 1.
            m_sAvgResults.nAvgSpan = m_sAvgResults.nTavg / System.Math.Max(1, m_nTimeStepForAvg);
            ResetAvg();
        }
        /// <summary>
        /// Clears the block queue, both sums, the elapsed time, the average and the largest
        /// average; the window and span stay.
        /// </summary>
        private void ResetAvg()
        {
            m_ValAvgQueue.Clear();
            m_sAvgResults.nPresumCount = 0;
            m_sAvgResults.nTreset = 0;
            m_sPreSum.rdResultRSS = 0;
            m_sPreSum.rdResultRSS_S = 0;
            m_sPreSum.rdResultRSS_E = 0;
            m_sPreSum.rdResultRSS_H = 0;
            m_sAddedPreSum.rdResultRSS = 0;
            m_sAddedPreSum.rdResultRSS_S = 0;
            m_sAddedPreSum.rdResultRSS_E = 0;
            m_sAddedPreSum.rdResultRSS_H = 0;
            m_sAvgResults.nTProgress = 0;
            m_sAvgResults.sAvg.rdResultRSS = 0;
            m_sAvgResults.sAvg.rdResultRSS_S = 0;
            m_sAvgResults.sAvg.rdResultRSS_E = 0;
            m_sAvgResults.sAvg.rdResultRSS_H = 0;
            m_sAvgResults.sMaxAvg.rdResultRSS = 0;
            m_sAvgResults.sMaxAvg.rdResultRSS_S = 0;
            m_sAvgResults.sMaxAvg.rdResultRSS_E = 0;
            m_sAvgResults.sMaxAvg.rdResultRSS_H = 0;
        }
        private int Data_ZeroTime
        {
            set { m_nData_ZeroTime = value; }
        }
        /// <summary>
        /// Statistics of one open interval, shared by the timer (TCS) and history paths: minimum,
        /// maximum and running mean of the samples so far, plus whether a zeroing touched the
        /// interval.
        /// </summary>
        private struct sTCS_VALUE
        {
            public sVALUE_CALC_RES sValMin;
            public sVALUE_CALC_RES sValMax;
            public sVALUE_CALC_RES sValAvg;
            public teNBM eZeroFlag;
            /// <summary>
            /// Samples per interval; 0 or 1 close the interval on every sample.
            /// </summary>
            public int nIntervalCount;
            /// <summary>
            /// Position of the current sample, counted from 1 and set back to 1 by the reset.
            /// </summary>
            public int nActIntervalCount;
            /// <summary>
            /// Number of closed intervals since the start; 0 tells the reset to clear the held-over
            /// value.
            /// </summary>
            public int nActSubInd;
            /// <summary>
            /// Set when an interval closes and cleared by the reset that CalcMeas runs right after
            /// ZeroingCheck.
            /// </summary>
            public bool fIntervalFinish;
        }
        private int m_nTimerSubInd;
        private sTCS_VALUE m_TCS_Value;
        /// <summary>
        /// Dataset of the last closed timer interval; null until the first one closes, and replaced
        /// by a new object each time.
        /// </summary>
        private CSubDatasetT1 m_CSubT1;
        // ist weitegehend das selbe wie Results2 "alte" History
        private sFLOW_VALUE_INT m_TCS_OldValidValue;

        /// <summary>
        /// Hands out the last closed timer dataset and the number of timer intervals closed so far.
        /// Each interval creates a new object, so a reference already handed out keeps its values
        /// when later intervals close.
        /// </summary>
        public void GetSubDataSetT1(ref CSubDatasetT1 subT1, out int nTimerSubInd)
        {
            nTimerSubInd = m_TCS_Value.nActSubInd;
            subT1 = m_CSubT1;
        }

        /// <summary>
        /// Sets the samples per timer interval; the open interval keeps its position.
        /// </summary>
        public void TCSParam_Set(int nIntervalCount)
        {
            m_TCS_Value.nIntervalCount = nIntervalCount;
        }
        /// <summary>
        /// Starts a fresh timer run; with the closed-interval count at 0, the reset also clears the
        /// held-over value.
        /// </summary>
        public void StartTimerMeas()
        {
            m_TCS_Value.nActSubInd = 0;
            TCS_ResetValue();
        }
        public void StopTimerMeas()
        {
            // A stop while zeroing waits on the TCS interval moves the wait to the history interval
            // instead, as no TCS interval finishes once the timer is stopped.
            if (m_sZeroingVal.eZeroFlag == teCIB_ZERO_FLAG.DO_ZERO_WAIT_FOR_TCS_INTERVAL_FINISH)
            {
                m_sZeroingVal.eZeroFlag = teCIB_ZERO_FLAG.DO_ZERO_WAIT_FOR_HISTORY_INTERVAL_FINISH;
            }
        }
        /// <summary>
        /// Prepares the next timer interval. The held-over value survives between intervals of one
        /// run, so a zeroing at the start of an interval can still be bridged. The minimum starts
        /// at the largest double, maximum and mean start at 0, and the zeroing mark is cleared.
        /// </summary>
        private void TCS_ResetValue()
        {
            if (m_TCS_Value.nActSubInd == 0)
            {
                m_TCS_OldValidValue.sSensorResults.rdResultRSS = 0;
                m_TCS_OldValidValue.sSensorResults.rdResultRSS_E = 0;
                m_TCS_OldValidValue.sSensorResults.rdResultRSS_H = 0;
                m_TCS_OldValidValue.sSensorResults.rdResultRSS_S = 0;
            }
            m_TCS_Value.sValMin.rdResultRSS = double.MaxValue;
            m_TCS_Value.sValMin.rdResultRSS_S = double.MaxValue;
            m_TCS_Value.sValMin.rdResultRSS_E = double.MaxValue;
            m_TCS_Value.sValMin.rdResultRSS_H = double.MaxValue;
            m_TCS_Value.sValMax.rdResultRSS = 0;
            m_TCS_Value.sValMax.rdResultRSS_S = 0;
            m_TCS_Value.sValMax.rdResultRSS_E = 0;
            m_TCS_Value.sValMax.rdResultRSS_H = 0;
            m_TCS_Value.sValAvg.rdResultRSS = 0;
            m_TCS_Value.sValAvg.rdResultRSS_S = 0;
            m_TCS_Value.sValAvg.rdResultRSS_E = 0;
            m_TCS_Value.sValAvg.rdResultRSS_H = 0;
            m_TCS_Value.fIntervalFinish = false;
            m_TCS_Value.nActIntervalCount = 1;
            m_sZeroingVal.fZeroInterval_TCS = false;
        }
        /// <summary>
        /// sMeasData is a copy of the struct, so substituting the held-over values changes only
        /// this interval's statistics and leaves m_sMeasData as it is. A zeroing sample marks the
        /// whole interval as zeroed until the next reset. Poynting probes add no statistics but
        /// still count samples.
        /// </summary>
        private void TCS_Building(sFLOW_VALUE_INT sMeasData)
        {
            if (sMeasData.eZeroFlag == teNBM.NBM_ZERO_FINISHED)
            {
                sMeasData.sSensorResults.rdResultRSS = m_TCS_OldValidValue.sSensorResults.rdResultRSS;
                sMeasData.sSensorResults.rdResultRSS_S = m_TCS_OldValidValue.sSensorResults.rdResultRSS_S;
                sMeasData.sSensorResults.rdResultRSS_E = m_TCS_OldValidValue.sSensorResults.rdResultRSS_E;
                sMeasData.sSensorResults.rdResultRSS_H = m_TCS_OldValidValue.sSensorResults.rdResultRSS_H;
                m_sZeroingVal.fZeroInterval_TCS = true;
            }
            else
            {
                m_TCS_OldValidValue.sSensorResults.rdResultRSS = sMeasData.sSensorResults.rdResultRSS;
                m_TCS_OldValidValue.sSensorResults.rdResultRSS_S = sMeasData.sSensorResults.rdResultRSS_S;
                m_TCS_OldValidValue.sSensorResults.rdResultRSS_E = sMeasData.sSensorResults.rdResultRSS_E;
                m_TCS_OldValidValue.sSensorResults.rdResultRSS_H = sMeasData.sSensorResults.rdResultRSS_H;
            }
            if (m_sZeroingVal.fZeroInterval_TCS)
            {
                m_TCS_Value.eZeroFlag = teNBM.NBM_ZERO_FINISHED;
            }
            else
            {
                m_TCS_Value.eZeroFlag = teNBM.NBM_ZERO_NO;
            }

            if (m_CProbeDataResp.ConnectionType != teNBM.NBM_POYNTING_VECTOR)
            {
                CalcMin(sMeasData.sSensorResults.rdResultRSS, ref m_TCS_Value.sValMin.rdResultRSS);
                CalcMax(sMeasData.sSensorResults.rdResultRSS, ref m_TCS_Value.sValMax.rdResultRSS);
                CalcAvg(sMeasData.sSensorResults.rdResultRSS, ref m_TCS_Value.sValAvg.rdResultRSS, m_TCS_Value.nActIntervalCount);
            }
            // Example with nIntervalCount 5: samples 1 to 4 advance the position, and the fifth
            // writes the dataset, sets fIntervalFinish and raises MeasFlowNewTimerData.
            if (m_TCS_Value.nActIntervalCount < m_TCS_Value.nIntervalCount)
            {
                m_TCS_Value.nActIntervalCount = m_TCS_Value.nActIntervalCount + 1;
            }
            else
            {
                TCS_SetNewData();
                OnMeasFlowNewTimerData();
            }

        }

        /// <summary>
        /// Publishes the interval as a new dataset with empty position data, applying the exposure
        /// factor to minimum, maximum and mean. For Poynting probes those three fields keep their
        /// defaults. Values are narrowed to float before scaling.
        /// </summary>
        private void TCS_SetNewData()
        {
            m_CSubT1 = new CSubDatasetT1();
            m_CSubT1.ZeroingFlag = m_TCS_Value.eZeroFlag;
            m_CSubT1.GPSFlag = teNBM.NBM_GPS_NULL_DATA;
            m_CSubT1.GPSLatitude = 0;
            m_CSubT1.GPSLongitude = 0;
            m_CSubT1.GPSAltitude = 0;
            if (m_CProbeDataResp.ConnectionType != teNBM.NBM_POYNTING_VECTOR)
            {
                m_CSubT1.RssMin = (float)m_TCS_Value.sValMin.rdResultRSS * m_rfExposureFact;
                m_CSubT1.RssMax = (float)m_TCS_Value.sValMax.rdResultRSS * m_rfExposureFact;
                m_CSubT1.RssAvg = (float)m_TCS_Value.sValAvg.rdResultRSS * m_rfExposureFact;
            }
            // laufenden Interval zaehlen
            m_TCS_Value.nActSubInd++;
            m_TCS_Value.fIntervalFinish = true;
            if (m_TCS_Value.eZeroFlag == teNBM.NBM_ZERO_FINISHED)
            {
                m_CSubT1.GPSAltitude = m_CSubT1.GPSAltitude;
            }
        }
        /// <summary>
        /// Per-sample header for the history display: time of the last update, position in the
        /// history entry, elapsed average time in seconds, the larger of scaled E and H, and the
        /// value chosen by the result type.
        /// </summary>
        public struct sDATA_HISTORY_HEADER_TEMP
        {
            public DateTime StoringDateTime;
            public int nCurrentSegment;
            public int nAvgProgress;
            public float rfRssAct;
            public float rfRssRT;
        }
        /// <summary>
        /// Number of entries one history time scale is split into; also the point at which the
        /// closed-entry count stops growing.
        /// </summary>
        public const int m_nMAX_HISTORY_BUFFER_SIZE = 120;
        private sDATA_HISTORY_HEADER_TEMP m_sHST_DATA;
        /// <summary>
        /// History uses the same interval statistics as the timer.
        /// </summary>
        private sTCS_VALUE m_History_Value;
        private sFLOW_VALUE_INT m_History_OldValidValue;
        /// <summary>
        /// Dataset for the current history entry, rebuilt after every sample; null until the first
        /// sample is processed.
        /// </summary>
        private CSubDatasetHST_RM2 m_CSubHST_RM2;
        #region "new History"
        /// <summary>
        /// Returns the latest history dataset and a copy of the header. Mid-entry the dataset holds
        /// the statistics so far; after MeasFlowNewHistoryData it holds the closed entry.
        /// </summary>
        public void GetSubDataSetHST_RM2(ref CSubDatasetHST_RM2 subHST, out sDATA_HISTORY_HEADER_TEMP sHST_DATA)
        {
            subHST = m_CSubHST_RM2;
            sHST_DATA = m_sHST_DATA;
        }
        /// <summary>
        /// Restarts history at entry 0, which also makes the reset clear the held-over value.
        /// </summary>
        private void StartHistoryMeas()
        {
            m_History_Value.nActSubInd = 0;
            HistoryResetInterval();

        }
        /// <summary>
        /// Mirrors TCS_ResetValue for the history interval.
        /// </summary>
        private void HistoryResetInterval()
        {

            if (m_History_Value.nActSubInd == 0)
            {
                m_History_OldValidValue.sSensorResults.rdResultRSS = 0;
                m_History_OldValidValue.sSensorResults.rdResultRSS_E = 0;
                m_History_OldValidValue.sSensorResults.rdResultRSS_H = 0;
                m_History_OldValidValue.sSensorResults.rdResultRSS_S = 0;
            }
            m_History_Value.sValMin.rdResultRSS = double.MaxValue;
            m_History_Value.sValMin.rdResultRSS_S = double.MaxValue;
            m_History_Value.sValMin.rdResultRSS_E = double.MaxValue;
            m_History_Value.sValMin.rdResultRSS_H = double.MaxValue;
            m_History_Value.sValMax.rdResultRSS = 0;
            m_History_Value.sValMax.rdResultRSS_S = 0;
            m_History_Value.sValMax.rdResultRSS_E = 0;
            m_History_Value.sValMax.rdResultRSS_H = 0;
            m_History_Value.sValAvg.rdResultRSS = 0;
            m_History_Value.sValAvg.rdResultRSS_S = 0;
            m_History_Value.sValAvg.rdResultRSS_E = 0;
            m_History_Value.sValAvg.rdResultRSS_H = 0;
            m_History_Value.fIntervalFinish = false;
            m_History_Value.nActIntervalCount = 1;
            m_sZeroingVal.fZeroInterval_History = false;

        }

        /// <summary>
        /// Same substitution and counting as TCS_Building, but for non-Poynting probes it tracks E
        /// and H beside RSS. Mid-entry it refreshes the dataset and the header; at the last sample
        /// it closes the entry and raises MeasFlowNewHistoryData. MeasFlowNewActData follows for
        /// every sample, after the header is refreshed.
        /// </summary>
        private void History_Building(sFLOW_VALUE_INT sMeasData)
        {

            if (sMeasData.eZeroFlag == teNBM.NBM_ZERO_FINISHED)
            {
                sMeasData.sSensorResults.rdResultRSS = m_History_OldValidValue.sSensorResults.rdResultRSS;
                sMeasData.sSensorResults.rdResultRSS_S = m_History_OldValidValue.sSensorResults.rdResultRSS_S;
                sMeasData.sSensorResults.rdResultRSS_E = m_History_OldValidValue.sSensorResults.rdResultRSS_E;
                sMeasData.sSensorResults.rdResultRSS_H = m_History_OldValidValue.sSensorResults.rdResultRSS_H;
                m_sZeroingVal.fZeroInterval_History = true;
            }
            else
            {
                m_History_OldValidValue.sSensorResults.rdResultRSS = sMeasData.sSensorResults.rdResultRSS;
                m_History_OldValidValue.sSensorResults.rdResultRSS_S = sMeasData.sSensorResults.rdResultRSS_S;
                m_History_OldValidValue.sSensorResults.rdResultRSS_E = sMeasData.sSensorResults.rdResultRSS_E;
                m_History_OldValidValue.sSensorResults.rdResultRSS_H = sMeasData.sSensorResults.rdResultRSS_H;
            }
            if (m_sZeroingVal.fZeroInterval_History)
            {
                m_History_Value.eZeroFlag = teNBM.NBM_ZERO_FINISHED;
            }
            else
            {
                m_History_Value.eZeroFlag = teNBM.NBM_ZERO_NO;
            }

            if (m_CProbeDataResp.ConnectionType != teNBM.NBM_POYNTING_VECTOR)
            {
                CalcMin(sMeasData.sSensorResults.rdResultRSS, ref m_History_Value.sValMin.rdResultRSS);
                CalcMax(sMeasData.sSensorResults.rdResultRSS, ref m_History_Value.sValMax.rdResultRSS);
                CalcAvg(sMeasData.sSensorResults.rdResultRSS, ref m_History_Value.sValAvg.rdResultRSS, m_History_Value.nActIntervalCount);
                CalcMin(sMeasData.sSensorResults.rdResultRSS_E, ref m_History_Value.sValMin.rdResultRSS_E);
                CalcMax(sMeasData.sSensorResults.rdResultRSS_E, ref m_History_Value.sValMax.rdResultRSS_E);
                CalcAvg(sMeasData.sSensorResults.rdResultRSS_E, ref m_History_Value.sValAvg.rdResultRSS_E, m_History_Value.nActIntervalCount);
                CalcMin(sMeasData.sSensorResults.rdResultRSS_H, ref m_History_Value.sValMin.rdResultRSS_H);
                CalcMax(sMeasData.sSensorResults.rdResultRSS_H, ref m_History_Value.sValMax.rdResultRSS_H);
                CalcAvg(sMeasData.sSensorResults.rdResultRSS_H, ref m_History_Value.sValAvg.rdResultRSS_H, m_History_Value.nActIntervalCount);
            }
            if (m_History_Value.nActIntervalCount < m_History_Value.nIntervalCount)
            {
                m_History_Value.nActIntervalCount = m_History_Value.nActIntervalCount + 1;
                History_SetNewDataTemp_RM2();
            }
            else
            {
                History_SetNewData();
                OnMeasFlowNewHistoryData();
            }
            // rfRssAct is written only for non-Poynting probes; otherwise this passes the header's
            // current value.
            OnMeasFlowNewActData(m_sHST_DATA.rfRssAct);
        }

        /// <summary>
        /// Rebuilds the history dataset from the interval statistics so far and refreshes the
        /// header. For Poynting probes only the position data, time and average progress change.
        /// </summary>
        private void History_SetNewDataTemp_RM2()
        {
            m_CSubHST_RM2 = new CSubDatasetHST_RM2();
            m_CSubHST_RM2.GPSFlag = teNBM.NBM_GPS_NULL_DATA;
            m_CSubHST_RM2.GPSLatitude = 0;
            m_CSubHST_RM2.GPSLongitude = 0;
            m_CSubHST_RM2.GPSAltitude = 0;

            // Elapsed average time, capped at m_nMaxAvgTime.
            m_sHST_DATA.nAvgProgress = m_sAvgResults.nTreset;
            m_sHST_DATA.StoringDateTime = System.DateTime.Now;
            if (m_CProbeDataResp.ConnectionType != teNBM.NBM_POYNTING_VECTOR)
            {
                // The result type picks the live, average, maximum or largest-average RSS, scaled
                // by the exposure factor; any other type gives 0.
                switch (m_eResultTyp)
                {
                    case teNBM.NBM_LIVE_MEAS_RMS: m_sHST_DATA.rfRssRT = (float)(m_sMeasData.sSensorResults.rdResultRSS * m_rfExposureFact); break;
                    case teNBM.NBM_LIVE_MEAS_AVG: m_sHST_DATA.rfRssRT = (float)(m_sAvgResults.sAvg.rdResultRSS * m_rfExposureFact); break;
                    case teNBM.NBM_LIVE_MEAS_MAX: m_sHST_DATA.rfRssRT = (float)(m_sMeasData.sMax.rdResultRSS * m_rfExposureFact); break;
                    case teNBM.NBM_LIVE_MEAS_MAXAVG: m_sHST_DATA.rfRssRT = (float)(m_sAvgResults.sMaxAvg.rdResultRSS * m_rfExposureFact); break;
                    default: m_sHST_DATA.rfRssRT = (float)0; break;
                }

                // Example: E = 2, H = 3 and factor 4 give 12.
                m_sHST_DATA.rfRssAct = System.Math.Max((float)(m_sMeasData.sSensorResults.rdResultRSS_E * m_rfExposureFact), (float)(m_sMeasData.sSensorResults.rdResultRSS_H * m_rfExposureFact));
                // Read after History_Building has advanced the position, so with 3 samples per
                // entry the first sample reports 2 and the second and third report 3.
                m_sHST_DATA.nCurrentSegment = m_History_Value.nActIntervalCount;
                System.Diagnostics.Trace.WriteLine("m_History_Value.sValMin.rdResultRSS " + m_History_Value.sValMin.rdResultRSS.ToString());
                System.Diagnostics.Trace.WriteLine("m_History_Value.sValMax.rdResultRSS " + m_History_Value.sValMax.rdResultRSS.ToString());
                System.Diagnostics.Trace.WriteLine("m_History_Value.sValAvg.rdResultRSS " + m_History_Value.sValAvg.rdResultRSS.ToString());
                System.Diagnostics.Trace.WriteLine("m_History_Value.sValMin.rdResultRSS_E " + m_History_Value.sValMin.rdResultRSS_E.ToString());
                System.Diagnostics.Trace.WriteLine("m_History_Value.sValMax.rdResultRSS_E " + m_History_Value.sValMax.rdResultRSS_E.ToString());
                System.Diagnostics.Trace.WriteLine("m_History_Value.sValAvg.rdResultRSS_E " + m_History_Value.sValAvg.rdResultRSS_E.ToString());
                System.Diagnostics.Trace.WriteLine("m_History_Value.sValMin.rdResultRSS_H " + m_History_Value.sValMin.rdResultRSS_H.ToString());
                System.Diagnostics.Trace.WriteLine("m_History_Value.sValMax.rdResultRSS_H " + m_History_Value.sValMax.rdResultRSS_H.ToString());
                System.Diagnostics.Trace.WriteLine("m_History_Value.sValAvg.rdResultRSS_H " + m_History_Value.sValAvg.rdResultRSS_H.ToString());

                m_CSubHST_RM2.RssE_Min = (float)m_History_Value.sValMin.rdResultRSS_E * m_rfExposureFact;
                m_CSubHST_RM2.RssE_Max = (float)m_History_Value.sValMax.rdResultRSS_E * m_rfExposureFact;
                m_CSubHST_RM2.RssE_Avg = (float)m_History_Value.sValAvg.rdResultRSS_E * m_rfExposureFact;
                m_CSubHST_RM2.RssH_Min = (float)m_History_Value.sValMin.rdResultRSS_H * m_rfExposureFact;
                m_CSubHST_RM2.RssH_Max = (float)m_History_Value.sValMax.rdResultRSS_H * m_rfExposureFact;
                m_CSubHST_RM2.RssH_Avg = (float)m_History_Value.sValAvg.rdResultRSS_H * m_rfExposureFact;
                System.Diagnostics.Trace.WriteLine("m_CSubHST_RM2.RssE_Min " + m_CSubHST_RM2.RssE_Min.ToString());
                System.Diagnostics.Trace.WriteLine("m_CSubHST_RM2.RssE_Max " + m_CSubHST_RM2.RssE_Max.ToString());
                System.Diagnostics.Trace.WriteLine("m_CSubHST_RM2.RssE_Avg " + m_CSubHST_RM2.RssE_Avg.ToString());
                System.Diagnostics.Trace.WriteLine("m_CSubHST_RM2.RssH_Min " + m_CSubHST_RM2.RssH_Min.ToString());
                System.Diagnostics.Trace.WriteLine("m_CSubHST_RM2.RssH_Max " + m_CSubHST_RM2.RssH_Max.ToString());
                System.Diagnostics.Trace.WriteLine("m_CSubHST_RM2.RssH_Avg " + m_CSubHST_RM2.RssH_Avg.ToString());
            }
        }
        /// <summary>
        /// Closes the history entry: writes the final dataset, counts the entry and sets the finish
        /// flag that makes CalcMeas reset the interval.
        /// </summary>
        private void History_SetNewData()
        {
            History_SetNewDataTemp_RM2();
            // laufenden Interval zaehlen
            m_History_Value.nActSubInd++;
            // After m_nMAX_HISTORY_BUFFER_SIZE entries, the count is pinned at one past the limit,
            // 121, and stays there for later entries.
            if (m_History_Value.nActSubInd >= m_nMAX_HISTORY_BUFFER_SIZE)
            {
                m_History_Value.nActSubInd = m_nMAX_HISTORY_BUFFER_SIZE + 1;  // Speicher für Puffer ist voll
            }
            m_History_Value.fIntervalFinish = true;

        }
        #endregion
        #region "Zeroing"
        /// <summary>
        /// Auto-zero period and its accumulated time in milliseconds, the pending zero request,
        /// whether auto-zero is on, and whether the open timer or history interval contained a
        /// zeroing sample.
        /// </summary>
        private struct sZEROING_VAL
        {
            public int nZeroInterval_ms;
            public int nActZeroInterval_ms;
            public teCIB_ZERO_FLAG eZeroFlag;
            public bool fAutoZero;
            public bool fZeroInterval_TCS;
            public bool fZeroInterval_History;
        }
        private sZEROING_VAL m_sZeroingVal;

        /// <summary>
        /// Reads the auto-zero period in seconds from the application settings; 0 or less turns
        /// auto-zero off. fChangeParam requests a zeroing at the end of the current interval, timer
        /// or history depending on m_fTimerRunning; without it any pending request is dropped. The
        /// accumulated auto-zero time restarts in both cases.
        /// </summary>
        public void ZeroingIni(bool fChangeParam)
        {

            m_sZeroingVal.fZeroInterval_TCS = false;
            if (CApplicationSettings.LiveMeasAutoZeroInterval > 0)
            {
                m_sZeroingVal.nZeroInterval_ms = CApplicationSettings.LiveMeasAutoZeroInterval * 1000;
                m_sZeroingVal.nActZeroInterval_ms = 0;
                m_sZeroingVal.fAutoZero = true;
            }
            else
            {
                m_sZeroingVal.nActZeroInterval_ms = 0;
                m_sZeroingVal.fAutoZero = false;
            }
            if (fChangeParam)
            {
                if (m_fTimerRunning)
                {
                    m_sZeroingVal.eZeroFlag = teCIB_ZERO_FLAG.DO_ZERO_WAIT_FOR_TCS_INTERVAL_FINISH;
                }
                else
                {
                    m_sZeroingVal.eZeroFlag = teCIB_ZERO_FLAG.DO_ZERO_WAIT_FOR_HISTORY_INTERVAL_FINISH;
                }
            }
            else
            {
                m_sZeroingVal.eZeroFlag = teCIB_ZERO_FLAG.NO_ZERO;
            }
        }
        /// <summary>
        /// Requests a zeroing at the end of the current timer interval while the timer runs,
        /// otherwise at the end of the current history interval; ZeroingCheck raises the command.
        /// </summary>
        public void ZeroingManSet()
        {
            if (m_fTimerRunning)
            {
                m_sZeroingVal.eZeroFlag = teCIB_ZERO_FLAG.DO_ZERO_WAIT_FOR_TCS_INTERVAL_FINISH;
            }
            else
            {
                m_sZeroingVal.eZeroFlag = teCIB_ZERO_FLAG.DO_ZERO_WAIT_FOR_HISTORY_INTERVAL_FINISH;
            }
        }

        /// <summary>
        /// Runs once per processed record before its values are used, so a request raised here can
        /// be met at once if this record closes an interval. With a period of 0 ms the counter
        /// never advances.
        /// </summary>
        private void ZeroingCalc()
        {
            if (m_sZeroingVal.fAutoZero)
            {
                // Adds one sample period per sample and fires once the interval is reached. Example:
                // 60000 ms at 1000 ms fires every 60 samples.
                m_sZeroingVal.nActZeroInterval_ms = m_sZeroingVal.nActZeroInterval_ms + m_nSampleRateLiveMeas_ms;
                if (m_sZeroingVal.nActZeroInterval_ms >= m_sZeroingVal.nZeroInterval_ms)
                {
                    m_sZeroingVal.nActZeroInterval_ms = 0;
                    if (m_fTimerRunning)
                    {
                        m_sZeroingVal.eZeroFlag = teCIB_ZERO_FLAG.DO_ZERO_WAIT_FOR_TCS_INTERVAL_FINISH;
                    }
                    else
                    {
                        m_sZeroingVal.eZeroFlag = teCIB_ZERO_FLAG.DO_ZERO_WAIT_FOR_HISTORY_INTERVAL_FINISH;
                    }
                }
            }
        }
        /// <summary>
        /// Raises MeasFlowCmdZeroing once when the interval a request waits for has just closed,
        /// and clears the request. The first branch sets NO_ZERO, so at most one command goes out
        /// per record.
        /// </summary>
        private void ZeroingCheck()
        {
            if (m_sZeroingVal.eZeroFlag == teCIB_ZERO_FLAG.DO_ZERO_WAIT_FOR_HISTORY_INTERVAL_FINISH && m_History_Value.fIntervalFinish == true)
            {
                m_sZeroingVal.eZeroFlag = teCIB_ZERO_FLAG.NO_ZERO;
                OnMeasCmdZeroing();
            }
            if (m_sZeroingVal.eZeroFlag == teCIB_ZERO_FLAG.DO_ZERO_WAIT_FOR_TCS_INTERVAL_FINISH && m_TCS_Value.fIntervalFinish == true)
            {
                m_sZeroingVal.eZeroFlag = teCIB_ZERO_FLAG.NO_ZERO;
                OnMeasCmdZeroing();
            }
        }
        /// <summary>
        /// Raised by ZeroingCheck with the instance lock held.
        /// </summary>
        public event MeasFlowCmdZeroingDelegate MeasFlowCmdZeroing;

        #endregion
    }
    #endregion
}
