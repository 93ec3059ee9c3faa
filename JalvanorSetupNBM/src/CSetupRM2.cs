namespace Jalvanor.Setup.NBM
{
    /// <summary>
    /// Setup of a RadMan 2 (and the devices sharing its setup page).
    /// </summary>
    public class CSetupRM2 : CSetup
    {
        #region Public Properties
        public int AlarmThrL { get; set; }
        public int AlarmThrH { get; set; }
        /// <summary>0 to 3, -1 unknown.</summary>
        public int AlarmMode { get; set; }
        public int LogRate { get; set; }
        /// <summary>0 or 1.</summary>
        public int SensorIntegrationTime { get; set; }
        public int RestoreDefaults { get; set; }
        #endregion
    }
}
