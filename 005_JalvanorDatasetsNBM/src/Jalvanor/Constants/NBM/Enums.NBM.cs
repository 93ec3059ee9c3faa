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
        NO_ENUM_VALUE
    }
}
