/*
 * Copies a reported probe's identity, calibration dates, field type, frequency limits, shaping and
 * standard into shared application state on every call. Then, the first time a serial number is
 * seen in this process, it may show an information dialog when the calibration due date is near or
 * past. The seen serials live in a static list, so reconnecting the same probe later never repeats
 * the warning.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Jalvanor.DeviceCommunication.NBM;

namespace Jalvanor.CYTANIX
{
    public static class CProbeCalWarningRM2
    {
        #region Probe Cal Warning
        /// <summary>
        /// this funtion stores the all probe calibration information in the global CSharedObjects information and 
        /// gives a message box about the upcoming calibration due date
        /// </summary>
        /// <param name="probeInfoResp"></param>
        public static void ProbeCalWarning(CProbeInfoRespRM2 probeInfoResp)
        {
            // store the probe information in the shared objects

            CSharedObjects.ConnectedProbeProductName = probeInfoResp.ProductName;
            CSharedObjects.ConnectedProbeSerialNumber = probeInfoResp.SerialNumber;
            CSharedObjects.ConnectedProbeCalibrationDate = probeInfoResp.CalibrationDate;
            CSharedObjects.ConnectedProbeCalDueDate = probeInfoResp.CalibrationDueDate;
            CSharedObjects.ConnectedProbeFieldType = probeInfoResp.FieldType;
            CSharedObjects.ConnectedProbeLowerFreqLimitA = probeInfoResp.LowerFrequencyLimitA;
            CSharedObjects.ConnectedProbeUpperFreqLimitA = probeInfoResp.UpperFrequencyLimitA;
            CSharedObjects.ConnectedProbeLowerFreqLimitB = probeInfoResp.LowerFrequencyLimitB;
            CSharedObjects.ConnectedProbeUpperFreqLimitB = probeInfoResp.UpperFrequencyLimitB;
            CSharedObjects.ConnectedProbeShaped = probeInfoResp.Shaped;
            CSharedObjects.ConnectedProbeStandardName = probeInfoResp.StandardName;

            // warn the user if calibration is due
            if (!m_AlreadyConnectedProbes.Contains(probeInfoResp.SerialNumber))
            {
                // The serial is recorded before the settings check, so a probe first seen while
                // warnings are off is not warned about later.
                m_AlreadyConnectedProbes.Add(probeInfoResp.SerialNumber);

                // Probes reporting the product name "---" never trigger the dialog.
                if (CApplicationSettings.WarnCalibration && probeInfoResp.ProductName != "---")
                {
                    TimeSpan tsSpan = new TimeSpan(CApplicationSettings.WarnDaysBeforeCal, 0, 0, 0);
                    // Example: with WarnDaysBeforeCal 30, the warning date is the due date minus
                    // 30 days, so the dialog appears from 30 days before the due date onward,
                    // including after it has passed.
                    DateTime dtCalWarnDate = probeInfoResp.CalibrationDueDate.Subtract(tsSpan);
                    if (dtCalWarnDate < DateTime.Now)
                        OKBox.ShowDialog(CDictionary.GetDictionaryEntry("CalWarningTextProbe"),
                                        CDictionary.GetDictionaryEntry("MainFormTitle"),
                                        OKBox.teIcon.INFORMATION);
                }
            }
        } 
        #endregion Probe Cal Warning
    	#region Private Attributes
        /// <summary>
        /// Serial numbers already handled; it is only added to, never cleared.
        /// </summary>
        private static List<string> m_AlreadyConnectedProbes = new List<string>();
        #endregion Private Attributes
    }
}
