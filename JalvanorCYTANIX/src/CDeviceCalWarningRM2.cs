using System;
using System.Collections.Generic;
using System.Linq;
using Jalvanor.DeviceCommunication.NBM;

namespace Jalvanor.CYTANIX
{
    /// <summary>
    /// Static helper that records the connected meter in CSharedObjects and shows the calibration
    /// warning at most once per serial number for the life of the process.
    /// </summary>
    public static class CDeviceCalWarningRM2
    {
        #region Device Cal Warning
        /// <summary>
        /// this function stores the all device calibration information in the global CSharedObjects
        /// information and gives a message box about the upcoming calibration due date
        /// </summary>
        /// <param name="devInfoResp"></param>
        public static bool DeviceCalWarning(CDeviceInfoRespRM2 devInfoResp)
        {
            // update CommManager about connected Device
            CSharedObjects.CommManager.FirmwareVersion = devInfoResp.FirmwareVersionDevice;
            // store the device information in the shared objects
            CSharedObjects.ConnectedDeviceFWVersion = devInfoResp.FirmwareVersionDevice;
            CSharedObjects.ConnectedDeviceSerialNumber = devInfoResp.SerialNumber;
            CSharedObjects.ConnectedDeviceCalibrationDate = devInfoResp.CalibrationDate;
            CSharedObjects.ConnectedDeviceCalDueDate = devInfoResp.CalibrationDueDate;
            CSharedObjects.ConnectedDeviceProductName = devInfoResp.ProductName;
            CSharedObjects.ConnectedDeviceType = devInfoResp.DeviceType;
            CSharedObjects.ConnectedDevicePartNumber = devInfoResp.PartNumber;
            CSharedObjects.ConnectedDeviceOptions = devInfoResp.Options;

            // warn the user if calibration is due
            if (!m_AlreadyConnectedDevices.Contains(devInfoResp.SerialNumber))
            {
                // The serial is added before the check on WarnCalibration, so a unit first seen
                // while warnings are off is never warned about later in the same session, even if
                // the setting is turned on.
                m_AlreadyConnectedDevices.Add(devInfoResp.SerialNumber);

                if (CApplicationSettings.WarnCalibration)
                {
                    // With WarnDaysBeforeCal = 30 and a due date of 1 March, the warning date is
                    // 30 January, and every first connection after that shows the box, including
                    // once the due date has passed.
                    TimeSpan tsSpan = new TimeSpan(CApplicationSettings.WarnDaysBeforeCal, 0, 0, 0);
                    DateTime dtCalWarnDate = devInfoResp.CalibrationDueDate.Subtract(tsSpan);
                    if (dtCalWarnDate < DateTime.Now)
                        OKBox.ShowDialog(CDictionary.GetDictionaryEntry("CalWarningTextDevice"),
                                        CDictionary.GetDictionaryEntry("MainFormTitle"),
                                        OKBox.teIcon.INFORMATION);
                }
                // false means this serial was seen for the first time in this call; true means it
                // was already known and no warning was considered.
                return false;
            }

            return true;
        } 
        #endregion Device Cal Warning

        #region Private Attributes

        /// <summary>
        /// Holds every serial seen since start-up and never shrinks; duplicates are never added
        /// because of the Contains check.
        /// </summary>
        private static List<string> m_AlreadyConnectedDevices = new List<string>();

        #endregion Private Attributes
    }
}
