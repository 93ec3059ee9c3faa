using Jalvanor.Constants.NBM;

namespace Jalvanor.Setup.NBM
{
    /// <summary>
    /// Setup of an NBM-520 / NIM-510.
    /// </summary>
    public class CSetup520 : CSetup
    {
        #region Public Properties
        /// <summary>Averaging time in s.</summary>
        public int AveragingTime { get; set; }
        public teNBM Unit { get; set; }
        /// <summary>ALARM_NORMAL or ALARM_SHAPED.</summary>
        public teNBM AlarmFunction { get; set; }
        /// <summary>Index into the threshold table of the unit.</summary>
        public int AlarmThresholdNormal { get; set; }
        /// <summary>Index into the shaped threshold table.</summary>
        public int AlarmThresholdShaped { get; set; }
        /// <summary>Seconds; -1 off, int.MaxValue always on.</summary>
        public int AutoLightOff { get; set; }
        /// <summary>Minutes; -1 off.</summary>
        public int AutoPowerOff { get; set; }
        public int AutoZeroInterval { get; set; }
        /// <summary>SPHERICAL or PEAK.</summary>
        public teNBM SpatialAvgMode { get; set; }
        #endregion
    }
}
