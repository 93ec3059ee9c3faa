namespace Jalvanor.Constants.NBM
{
    /// <summary>
    /// Namespace JALVANOR.Constants.NBM: 
    ///		describes all enums and constants for the NBM radiation meter specially 
    /// </summary>
    public enum teNBM
    {
        /// <summary>
        /// Records store these members by name, so renaming one breaks reading stored data while
        /// adding or reordering members does not.
        /// </summary>
        OK,
        YES,
        NO,
        ON,
        OFF,
        PERMANENT,
        ZERO,
        NOT_READY,
        CONTINUOUS,
        DISCRETE,
        NOR,
        XYZ,
        HRM,
        MON,
        SPA,
        CON,
        TIM,
        N1,
        N2,
        S1,
        S2,
        T1,
        T2,
        C1,
        C2,
        E,
        H,
        S,
        E_H,		
        A,
        B,
        C,
        D,
        FROZEN,
        NORMAL,
        DIFF,
        DMS,
        MINDEC,
        DEGDEC,
        ACT,
        AVG,
        MAX,
        MAX_AVG,
        /// <summary>
        /// The GRAPH_ members select how a value is drawn rather than a measured state.
        /// </summary>
        GRAPH_MAX,		// graphical representation	
        GRAPH_MIN,		// graphical representation	
        GRAPH_AVG,		// graphical representation	
        GRAPH_MAX_AVG_MIN,		// graphical representation	
        GRAPH_POSTAVG,	// representation (without plus MAX) 
        /// <summary>
        /// Unit members are named with underscores for symbols, so V2_m2 is the unit V²/m² and
        /// mW_cm2 is mW/cm².
        /// </summary>
        V2_m2,
        V_m,
        A_m,
        mW_cm2,
        W_m2,
        Percent,
        UPPER_THRHLD,
        OUT_OF_GAP,
        FIRST,
        LAST,
        ALL,
        FIRST_AND_LAST,
        FIXED_COMBI,
        SELECTED,
        FIXED_TRIAD,
        VARIABLE,
        BIG,
        SMALL,
        FACTORY,
        USER,
        OVERDRIVE,
        LOW_LEVEL,
        STOP,
        SWITCH,
        NO_SWITCH,
        PWR_LINE,
        BATTERY,
        LFS,
        LFP,
        LF3,
        LFM,
        LFT,
        EHP,
        WIDEBAND,
        HIGHESTPEAK,
        GRAPH_POSTAVG_RMS,	// representation for RMS of POSTAVG 
        GRAPH_POSTAVG_MEAN,	// representation for MEAN of POSTAVG 
        GRAPH_ACT_MEDIAN,		// representation for MEDIAN of ACT 
        GRAPH_ACT,
        /// <summary>
        /// A leading underscore is needed because a C# identifier cannot start with a digit.
        /// </summary>
        _100Hz, // enum values for frequencies 
        _200Hz,
        _500Hz,
        _1kHz,
        _2kHz,
        _10kHz,
        _100kHz,
        /// <summary>
        /// Range members follow the same underscore rule as the frequency members.
        /// </summary>
        _1kV_m,
        _100kV_m,
        _100uT,
        _10mT,
        _1G,
        _100G,
        EHP_V_m,
        EHP_kV_m,
        EHP_uT,
        EHP_mT,
        EHP_mG,
        EHP_G,
        EHP_A_m_mGList,
        EHP_A_m_GList,
        EHP_Percent,
        EHP_V2_m2,
        EHP_A2_m2,
        TESLA,
        GAUSS,
        WPV,
        WPH,
        MAX_HOLD,
        _400kHz,
        ISOTROPIC,
        X,
        Y,
        Z,
        O_NO,
        O_YES,
        EHP_WP_Percent,
        R1,
        R2,
        EXPOSURE,
        OVERLOAD,
        MAXRM2,
        MIN,
        OVERLOAD_E,
        MAX_E,
        AVG_E,
        MIN_E,
        OVERLOAD_H,
        MAX_H,
        AVG_H,
        MIN_H,
        /// <summary>
        /// OV and OVERLOAD are separate members and parse as different values.
        /// </summary>
        OV, //overload
        AlarmMode_NONE,
        AlarmMode_AUDIO,
        AlarmMode_VIBE,
        AlarmMode_BOTH,
        /// <summary>
        /// Last member, usable as a marker for no valid value; members added after it take higher
        /// numbers.
        /// </summary>
        NO_ENUM_VALUE,
        // dataset types and comment flags of the device's DL_INFO? replies, and other device tokens
        PDV, DUAL_OVERFIELD, RFMapping_Default, MM, MinMax, DETECTORMINMAX, LiveMode, LF_SWEPT_MOD,
        LF_SWEPT_EXT, HFSCANNER_RM2, HFSCANNER_RM2Map, LiveModeSession, LiveModeSessionRM2,
        COMMENT, NO_COMMENT, USB, UNDEFINED, BB50, LC, LD,
        OVL_Not_Loaded, OVL_Over_Loaded, OVL_E_Over_Loaded, OVL_H_Over_Loaded,
        ALARM_NORMAL, ALARM_SHAPED, SPHERICAL, PEAK,
        NBM_C2_ELECTRIC_WITH_PED, NBM_C2_ELECTRIC_WITHOUT_PED, NBM_C2_MAGNETIC, NBM_FREQ_CORR_ON,
        NBM_GPS_NULL_DATA, NBM_LIVE_MEAS_AVG, NBM_LIVE_MEAS_MAX, NBM_LIVE_MEAS_MAXAVG,
        NBM_LIVE_MEAS_RMS, NBM_POYNTING_VECTOR, NBM_TIMER_AUTO_STOP, NBM_ZERO_FINISHED, NBM_ZERO_NO,
        // setup slot assignment
        csSetupFree, csNoSetup,
        // display choices, table flags and dictionary keys of the application
        NONE, Dummy, Overdriven, Vm_Am, FixedNotation, EngineeringNotation, Maximum, Minimum,
        IntervalAVG, MaxAvgMin, OvlE, MaxE, AvgE, MinE, OvlH, MaxH, AvgH, MinH,
        PostAverage, PostAvgRMS, PostAvgMean, ActualMedian, EHP_SPECTRUM, EHP_STANDARD, EHP_XYZ,
        EHP_MONITOR, EHP_TIME, EHP_WPM, EHP_WPM_HIST,
        AvgMax, Logging_RMS_Values, Minute, Mean, CTemperaturePrintDisplay_ExpValSigma,
        GPSDataVisible, GPSDataInvisible, LFT_Act, LFT_PostAvg_RMS, LFT_PostAvg_Mean,
        Result_Act, Result_IntMax, Result_Min_Max_Avg, Result_Type, Spectrum, NativeBase,
        LFESpectrum, LFHSpectrum, LFELowSpectrum, LFHLowSpectrum, LFELowSpectrumMeaning,
        LFHLowSpectrumMeaning, MattBufferIndex0, MattBufferIndex1, MattBufferIndex2,
        eHST4_STND, eHST4_SCAN, not_available, CO_First_Value_In_View, CO_Last_Value_In_View,
        Store_on_condition, Zeroing_makes_no_sense, CConstStoreMode_Range,
        // display units of the EHP headers and units of the table limits
        Volt, Volt_per_m, AV_per_m, Ampere, dBuV, dBuV_per_m, dBA_per_m, LFMode,
        ResultUnit_mW_per_m2, ResultUnit_W_per_m2, ResultUnit_A_per_m, ResultUnit_uT,
        ResultUnit_mA_per_m, ResultUnit_T, ResultUnit_G, ResultUnit_mG, ResultUnit_Log_W_per_m2,
        ResultUnit_UnityA_per_m,
        // unit codes of the unit conversion (CSharedObjects); their names follow the device's coding
        Nbm_V_m, Nbm_V2_m2, Nbm_A_m, Nbm_A2_m2, Nbm_APerM2, Nbm_W_m2, Nbm_H, Nbm_EsqOrHsq,
        Nbm_kV_m, Nbm_uT, Nbm_mT, Nbm_mG, Nbm_G, Nbm_percent, Nbm_Unitless, Nbm_speech,
        Nbm_FixedView, Nbm_EHP_CurTperMontSqrRooted_IOT_APerM, Nbm_EHP_CurTsqvPerMsq_IOT_APerM
    }
}
