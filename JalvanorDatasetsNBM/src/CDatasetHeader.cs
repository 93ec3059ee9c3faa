/*
 * Holds the common header values of a measurement dataset and reads and writes them as one binary
 * block. Most setters pass values through the SetString, SetEnum, SetSingle, SetDouble, SetInt32
 * and SetDateTime helpers, and the temperature display setters also raise change events.
 * NewDatasetHeader picks a subclass from a dataset type and builds it from a reader.
 * SerializeCommonPart and DeserializeCommonPart must read and write fields in exactly the same
 * order, and both choose a shorter layout for the LF and WP fine types. CopyDatasetHeader copies
 * all fields by reflection, while CopyDatasetHeaderForEHP copies only the four shared settings.
 */
using System;
using System.IO;

using Jalvanor.Constants.NBM;

namespace Jalvanor.Datasets.NBM
{
	/// <summary>
	/// This class is the base class for all dataset headers
	/// </summary>
	public abstract class CDatasetHeader: CDatasetHeaderSubBase
	{
		#region Datatypes

		#endregion

		#region Protected Variables
#region Variables that are part of the serialization
		/// <summary>
		/// Starts at -1, meaning no version has been read yet; Version then reports CurrentVersion
		/// instead, so a newly built header claims the current layout.
		/// </summary>
		protected int m_nVersion = -1;
		protected string m_strPartNumber;
		protected string m_strDeviceProductName;
        protected string m_strDeviceSerialNumber;
        protected DateTime m_DeviceCalDueDate;
        protected DateTime m_StoringDateTime;
        protected teNBM m_eDatasetFineType;
		protected teNBM m_eGPSFlag;
		protected double m_dGPSLatitude;
		protected double m_dGPSLongitude;
		protected float m_rGPSAltitude;
		protected string m_strProbeProductName;
		protected string m_strProbeSerialNumber;
		protected DateTime m_ProbeCalDueDate;
		protected DateTime m_ProbeCalDate;
		protected double m_rDuration;
		protected double m_rInterval;
		protected teNBM m_eProbeFieldType;
		protected teNBM m_eProbeConnectionType;
		protected float m_rProbeLowerFreqLimitA;
		protected float m_rProbeUpperFreqLimitA;
		protected float m_rProbeLowerFreqLimitB;
		protected float m_rProbeUpperFreqLimitB;
		protected float m_rProbeEminA;
		protected float m_rProbeEmaxA;
		protected float m_rProbeEminB;
		protected float m_rProbeEmaxB;
		protected teNBM m_eShapedProbe;
		protected String m_strProbeStandardName;
		protected int m_nStandardID;
		protected String m_strStandardName;
		protected teNBM m_eApplyStandard;
		protected double m_dFrequency;
		protected teNBM m_eFrequencyCorrection;
		protected float m_rErefE;
		protected float m_rErefH;
		protected teNBM m_eCombiProbeUse;
		protected teNBM m_eUnit;
		protected teNBM m_eFirstDisplayUnit;
		protected teNBM m_eResultsFormat;
		protected String m_strAutoZeroInterval;
		protected teNBM m_eTempUnit;
		protected teNBM m_eTempResultsFormat;
		protected teNBM m_eTempGraphResultsDisplay;
		protected float m_rTempXMin;
		protected float m_rTempXMax;
		protected float m_rTempYMin;
		protected float m_rTempYMax;
		protected int m_nTempMarker1SubIndex;
		protected float m_rTempMarker1X;
		protected float m_rTempMarker1Y;
		protected bool m_fTempLimitVisible;
		protected float m_rTempLimitY;
		protected bool m_fTempZoomed;

        /// <summary>
        /// These four settings are private and are written only in the LF/WP branch of the
        /// serializer; CopyDatasetHeaderForEHP copies just these between headers.
        /// </summary>
        private teNBM m_eFreqMode;		//Geteilt mit CSettingsItem
        private teNBM m_eSpan;			//Geteilt mit CSettingsItem
        private teNBM m_eFieldTyp;		//Geteilt mit CSettingsItem
        private teNBM m_eMagneticUnit;	//Geteilt mit CSettingsItem
        
        // Benötigt um EHP-Modus zu unterscheiden
        private teNBM m_eEHPModeFlag;
        #endregion
#region Variables that are NOT serialized
		
		#endregion
        #endregion

		#region Protected Constructors
		protected CDatasetHeader() : base()
		{
		}
		#endregion

		#region Public Properties
        /// <summary>
        /// Implemented by each subclass to name the kind of dataset it describes.
        /// </summary>
        abstract public teNBM DatasetType { get; }

        /// <summary>
        /// Returns the version read by DeserializeCommonPart; before any read, or if a negative
        /// number was stored, it falls back to CurrentVersion.
        /// </summary>
        public int Version
        {
            get
            {
                if (this.m_nVersion < 0)
                    return this.CurrentVersion;
                else
                    return this.m_nVersion;
            }
        }
		
        public String DeviceProductName
        {
            get
            {
                return this.m_strDeviceProductName;
            }
            set
            {
                SetString(ref this.m_strDeviceProductName, value);
            }
        }
        
        public String PartNumber
        {
            get
            {
                return this.m_strPartNumber;
            }
            set
            {
                SetString(ref this.m_strPartNumber, value);
            }
        }
		public String DeviceSerialNumber
		{
			get
			{
				return this.m_strDeviceSerialNumber;
			}
			set
			{
                SetString(ref this.m_strDeviceSerialNumber, value);
			}
		}
        public DateTime DeviceCalDueDate
        {
            get
            {
                return this.m_DeviceCalDueDate;
            }
            set
            {
                SetDateTime(ref this.m_DeviceCalDueDate, value);
            }
        }

        public DateTime StoringDateTime
        {
            get
            {
                return this.m_StoringDateTime;
            }
            set
            {
                SetDateTime(ref this.m_StoringDateTime, value);
            }
        }
        /// <summary>
        /// Only fine types listed by the subclass in eAllowedDatasetFineTypes are accepted.
        /// </summary>
        public teNBM DatasetFineType
        {
            get
            {
                return this.m_eDatasetFineType;
            }
            set
            {
                // Scans the whole allowed list, so duplicates in it do no harm; for example, with
                // allowed {LFS, LFP} a value of LF3 leaves fAllowed false, the field stays
                // unchanged, and a plain Exception is thrown.
                bool fAllowed = false;
                foreach (teNBM t in eAllowedDatasetFineTypes)
                {
                    if (value == t)
                        fAllowed = true;
                }
                if (fAllowed == true)
                    SetEnum(ref this.m_eDatasetFineType, value);
                else
                    throw new Exception("Fine type not allowed");
            }
        }
        public teNBM GPSFlag
		{
			get
			{
				return this.m_eGPSFlag;
			}
			set
			{
                SetEnum(ref this.m_eGPSFlag, value);
			}
		}
		/// <summary>
		/// True if the GPSFlag is set to an appropriate Value
		/// </summary>
		public bool HasGPS
		{
			get
			{
				// Only NORMAL, FROZEN and DIFF count as a usable GPS position; any other flag
				// value reports no GPS.
				return (m_eGPSFlag == teNBM.NORMAL) 
					|| (m_eGPSFlag == teNBM.FROZEN) 
					|| (m_eGPSFlag == teNBM.DIFF);
			}
		}
		/// <summary>
		/// Returns the duration of the measurement in s
		/// </summary>
		public double Duration
		{
			get
			{
				return this.m_rDuration;
			}
			set
			{
				// Stored directly without a Set helper, and the common serialized block does not
				// include it.
				this.m_rDuration = value;
			}
		}

		public bool HasValidGPSAltitude
		{
			get
			{
                // Reports false for every header, whatever GPSAltitude holds.
                return (false);
			}
		}
		public double GPSLatitude
		{
			get
			{
				return this.m_dGPSLatitude;
			}
			set
			{
                SetDouble(ref this.m_dGPSLatitude, value);
			}
		}
		public double GPSLongitude
		{
			get
			{
				return this.m_dGPSLongitude;
			}
			set
			{
                SetDouble(ref this.m_dGPSLongitude, value);
			}
		}
		public float GPSAltitude
		{
			get
			{
				return this.m_rGPSAltitude;
			}
			set
			{
                SetSingle(ref this.m_rGPSAltitude, value);
			}
		}
        public String ProbeProductName
        {
            get
            {
                return this.m_strProbeProductName;
            }
            set
            {
                SetString(ref this.m_strProbeProductName, value);
            }
        }
		public String ProbeSerialNumber
		{
			get
			{
				return this.m_strProbeSerialNumber;
			}
			set
			{
                SetString(ref this.m_strProbeSerialNumber, value);
			}
		}
        public DateTime ProbeCalDueDate
        {
            get
            {
                return this.m_ProbeCalDueDate;
            }
            set
            {
                SetDateTime(ref this.m_ProbeCalDueDate, value);
            }
        }
		public DateTime ProbeCalDate
		{
			get
			{
				return this.m_ProbeCalDate;
			}
			set
			{
                SetDateTime(ref this.m_ProbeCalDate, value);
			}
		}
		public teNBM ProbeFieldType
		{
			get
			{
				return this.m_eProbeFieldType;
			}
			set
			{
                SetEnum(ref this.m_eProbeFieldType, value);
			}
		}
		public teNBM ProbeConnectionType
		{
			get
			{
				return this.m_eProbeConnectionType;
			}
			set
			{
                SetEnum(ref this.m_eProbeConnectionType, value);
			}
		}
		public float ProbeLowerFreqLimitA
		{
			get
			{
				return this.m_rProbeLowerFreqLimitA;
			}
			set
			{
                SetSingle(ref this.m_rProbeLowerFreqLimitA, value);
			}
		}
		public float ProbeUpperFreqLimitA
		{
			get
			{
				return this.m_rProbeUpperFreqLimitA;
			}
			set
			{
                SetSingle(ref this.m_rProbeUpperFreqLimitA, value);
			}
		}
		public float ProbeLowerFreqLimitB
		{
			get
			{
				return this.m_rProbeLowerFreqLimitB;
			}
			set
			{
                SetSingle(ref this.m_rProbeLowerFreqLimitB, value);
			}
		}
		public float ProbeUpperFreqLimitB
		{
			get
			{
				return this.m_rProbeUpperFreqLimitB;
			}
			set
			{
                SetSingle(ref this.m_rProbeUpperFreqLimitB, value);
			}
		}
		public float ProbeEminA
		{
			get
			{
				return this.m_rProbeEminA;
			}
			set
			{
                SetSingle(ref this.m_rProbeEminA, value);
			}
		}
		public float ProbeEmaxA
		{
			get
			{
				return this.m_rProbeEmaxA;
			}
			set
			{
                SetSingle(ref this.m_rProbeEmaxA, value);
			}
		}
		public float ProbeEminB
		{
			get
			{
				return this.m_rProbeEminB;
			}
			set
			{
                SetSingle(ref this.m_rProbeEminB, value);
			}
		}
		public float ProbeEmaxB
		{
			get
			{
				return this.m_rProbeEmaxB;
			}
			set
			{
                SetSingle(ref this.m_rProbeEmaxB, value);
			}
		}
		public teNBM ShapedProbe
		{
			get
			{
				return this.m_eShapedProbe;
			}
			set
			{
                SetEnum(ref this.m_eShapedProbe, value);
			}
		}
		public bool IsShapedProbe
		{                       
			get
			{
				// Only YES counts as shaped; any other value, including an unset default, reads as
				// false.
				return (this.m_eShapedProbe == teNBM.YES);
			}
		}
		public String ProbeStandardName
		{
			get
			{
				return this.m_strProbeStandardName;
			}
			set
			{
                SetString(ref this.m_strProbeStandardName, value);
			}
		}
        public int StandardID
        {
            get
            {
                return this.m_nStandardID;
            }
            set
            {
                SetInt32(ref this.m_nStandardID, value);
            }
        }
		public String StandardName
		{
			get
			{
				return this.m_strStandardName;
			}
			set
			{
                SetString(ref this.m_strStandardName, value);
			}
		}
		public teNBM ApplyStandard
		{
			get
			{
				return this.m_eApplyStandard;
			}
			set
			{
                SetEnum(ref this.m_eApplyStandard, value);
			}
		}
		public bool IsApplyStandard
		{
			get
			{
				// True only when ApplyStandard is ON.
				return (this.m_eApplyStandard == teNBM.ON);
			}
		}
		public double Frequency
		{
			get
			{
				return this.m_dFrequency;
			}
			set
			{
                SetDouble(ref this.m_dFrequency, value);
			}
		}
		public teNBM FrequencyCorrection
		{
			get
			{
				return this.m_eFrequencyCorrection;
			}
			set
			{
                SetEnum(ref this.m_eFrequencyCorrection, value);
			}
		}
		public bool IsFrequencyCorrection
		{
			get
			{
				// True only when FrequencyCorrection is ON.
				return (this.m_eFrequencyCorrection == teNBM.ON);
			}
		}
		public float ErefE
		{
			get
			{
				return this.m_rErefE;
			}
			set
			{
                SetSingle(ref this.m_rErefE, value);
			}
		}
		public float ErefH
		{
			get
			{
				return this.m_rErefH;
			}
			set
			{
                SetSingle(ref this.m_rErefH, value);
			}
		}
		public teNBM CombiProbeUse
		{
			get
			{
				return this.m_eCombiProbeUse;
			}
			set
			{
                SetEnum(ref this.m_eCombiProbeUse, value);
			}
		}
		public teNBM Unit
		{
			get
			{
				return this.m_eUnit;
			}
			set
			{
                SetEnum(ref this.m_eUnit, value);
			}
		}
		public teNBM FirstDisplayUnit
		{
			get
			{
				return this.m_eFirstDisplayUnit;
			}
			set
			{
                SetEnum(ref this.m_eFirstDisplayUnit, value);
			}
		}
		public teNBM TempUnit
		{
			get
			{
				return this.m_eTempUnit;
			}
			set
			{
                SetEnum(ref this.m_eTempUnit, value);

                // Raised after every assignment, even when the value did not change; the null
                // check is needed because the event field stays null while nobody subscribes.
                if (TempUnitChanged != null)
					TempUnitChanged(System.EventArgs.Empty);
			}
		}
		public teNBM ResultsFormat
		{
			get
			{
				return this.m_eResultsFormat;
			}
			set
			{
                SetEnum(ref this.m_eResultsFormat, value);
			}
		}
		public teNBM TempResultsFormat
		{
			get
			{
				return this.m_eTempResultsFormat;
			}
			set
			{
                SetEnum(ref this.m_eTempResultsFormat, value);

                // Raised on each assignment after the new format is stored, with no comparison to
                // the old value.
                if (TempResultsFormatChanged != null)
					TempResultsFormatChanged(System.EventArgs.Empty);
			}
		}
		/// <summary>
		/// Listeners get Changing while the old value is still stored and Changed after the new one
		/// is in place, so they can drop state tied to the old display mode first and rebuild
		/// afterwards.
		/// </summary>
		public teNBM TempGraphResultsDisplay
		{
			get
			{
				return this.m_eTempGraphResultsDisplay;
			}
			set
			{
				// Invalidieren
				if(TempGraphResultsDisplayChanging != null)
					TempGraphResultsDisplayChanging(System.EventArgs.Empty);

				// Wert setzen
				SetEnum(ref this.m_eTempGraphResultsDisplay, value);

				// Revalidieren
				if(TempGraphResultsDisplayChanged != null)
					TempGraphResultsDisplayChanged(System.EventArgs.Empty);
			}
		}
		public float TempXMin
		{
			get
			{
				return this.m_rTempXMin;
			}
			set
			{
				// The event fires only on a real change; since NaN never equals itself, assigning
				// NaN raises the event every time.
				if (value != this.m_rTempXMin) 
				{
                    SetSingle(ref this.m_rTempXMin, value);
					// XMin and XMax share one event, so a listener cannot tell which bound moved
					// and should read both.
					if (TempXMinMaxChanged != null)
						TempXMinMaxChanged(System.EventArgs.Empty);
				}
			}
		}
		public float TempXMax
		{
            get
            {
                return this.m_rTempXMax;
            }
            set
            {
                if (value != this.m_rTempXMax)
                {
                    SetSingle(ref this.m_rTempXMax, value);
                    if (TempXMinMaxChanged != null)
                        TempXMinMaxChanged(System.EventArgs.Empty);
                }
            }
		}
        public float TempYMin
		{
			get
			{
				return this.m_rTempYMin;
			}
			set
			{
                // Same change-only rule as the X bounds, with both Y bounds sharing
                // TempYMinMaxChanged.
                if (value != this.m_rTempYMin)
				{
                    SetSingle(ref this.m_rTempYMin, value);
					if (TempYMinMaxChanged != null)
						TempYMinMaxChanged(System.EventArgs.Empty);
				}
			}
		}
        public float TempYMax
		{
            get
            {
                return this.m_rTempYMax;
            }
            set
            {
                if (value != this.m_rTempYMax)
                {
                    SetSingle(ref this.m_rTempYMax, value);
                    if (TempYMinMaxChanged != null)
                        TempYMinMaxChanged(System.EventArgs.Empty);
                }
            }
		}
		public int TempMarker1SubIndex
		{
			get
			{
				return this.m_nTempMarker1SubIndex;
			}
			set
			{
                SetInt32(ref this.m_nTempMarker1SubIndex, value);
			}
		}
		public float TempMarker1X
		{
            get
            {
                return this.m_rTempMarker1X;
            }
            set
            {
                SetSingle(ref this.m_rTempMarker1X, value);
            }
		}
		public float TempMarker1Y
		{
            get
            {
                return this.m_rTempMarker1Y;
            }
            set
            {
                SetSingle(ref this.m_rTempMarker1Y, value);
            }
		}
		public bool TempLimitVisible
		{
			get
			{
				return this.m_fTempLimitVisible;
			}
			set
			{
				// Stored directly, without a Set helper and without raising any event.
				this.m_fTempLimitVisible = value;
			}
		}
		public float TempLimitY
		{
            get
            {
                return this.m_rTempLimitY;
            }
            set
            {
                SetSingle(ref this.m_rTempLimitY, value);
            }
		}
		public bool TempZoomed
		{
			get
			{
				return this.m_fTempZoomed;
			}
			set
			{
				// Stored directly like TempLimitVisible; no event tells listeners that the zoom
				// state changed.
				this.m_fTempZoomed = value;
			}
		}
		public String AutoZeroInterval
		{
			get
			{
				return this.m_strAutoZeroInterval;
			}
            set
            {
                SetString(ref this.m_strAutoZeroInterval, value);
            }
        }

        // Geteilte Einstellungen
        public teNBM FreqMode
        {
            get
            {
                return this.m_eFreqMode;
            }
            set
            {
                SetEnum(ref this.m_eFreqMode, value);
            }
        }
        public teNBM Span
        {
            get
            {
                return this.m_eSpan;
            }
            set
            {
                SetEnum(ref this.m_eSpan, value);
            }
        }
        public teNBM FieldTyp
        {
            get
            {
                return this.m_eFieldTyp;
            }
            set
            {
                SetEnum(ref this.m_eFieldTyp, value);
            }
        }
        public teNBM MagneticUnit
        {
            get
            {
                return this.m_eMagneticUnit;
            }
            set
            {
                SetEnum(ref this.m_eMagneticUnit, value);
            }
        }
        public teNBM EHPMode
        {
            get
            {
                return this.m_eEHPModeFlag;
            }
            set
            {
                // The EHP mode flag is not copied by CopyDatasetHeaderForEHP, which moves only the
                // four shared settings.
                SetEnum(ref this.m_eEHPModeFlag, value);
            }
        }
  		#endregion

		#region protected abstract Properties
        /// <summary>
        /// Read by the DatasetFineType setter to decide which fine types a subclass accepts.
        /// </summary>
        abstract protected teNBM[] eAllowedDatasetFineTypes { get; }
		abstract public Type AllowedDatasetFineType { get; }
        /// <summary>
        /// Written as the first value by SerializeCommonPart and used by Version when no stored
        /// version is present.
        /// </summary>
        abstract protected int CurrentVersion { get; }
		#endregion

		#region Public Events
		/// <summary>
		/// Each event field stays null until a handler is added, which is why every raise is
		/// preceded by a null check.
		/// </summary>
		public event TempValueChangedDelegate TempUnitChanged = null;
		public event TempValueChangedDelegate TempResultsFormatChanged = null;
		public event TempValueChangedDelegate TempXMinMaxChanged = null;
		public event TempValueChangedDelegate TempYMinMaxChanged = null;
		public event TempValueChangedDelegate TempGraphResultsDisplayChanging = null;
		public event TempValueChangedDelegate TempGraphResultsDisplayChanged = null;
		#endregion

		#region Public Methods
        /// <summary>
        /// Creates a new subclass instance of CDatasetHeader 
        /// The Class is initialized using the contents of the BinaryReader
        /// </summary>
        /// <param name="DatasetType">
        /// </param>
        /// <param name="SourceStream">
        /// The properties are initialized from the given BinaryReader, it is assumed that 
        /// the BinaryReader is positioned at the correct reading position
        /// </param>
        /// <returns></returns>
		public static CDatasetHeader NewDatasetHeader(teNBM DatasetType, BinaryReader SourceStream)
		{
			// Stays null when DatasetType matches no case, so callers must check for null.
			CDatasetHeader Header = null;
			try
			{
				switch (DatasetType)
				{
					// Each case hands the reader to the matching subclass constructor; the reader
					// must already point at that header's data.
					case teNBM.XYZ:
						Header = new CDatasetHeaderXYZ(SourceStream);
						break;
                    case teNBM.NOR:
                        Header = new CDatasetHeaderNOR(SourceStream);
                        break;
                    case teNBM.HRM:
                        // The mapping is not always name for name: HRM builds
                        // CDatasetHeaderHST_RM2 and LFP builds CDatasetHeaderLFST.
                        Header = new CDatasetHeaderHST_RM2(SourceStream);
                        break;
                    case teNBM.MON:
                        Header = new CDatasetHeaderMON(SourceStream);
                        break;
                    case teNBM.SPA:
                        Header = new CDatasetHeaderSPA(SourceStream);
                        break;
                    case teNBM.CON:
                        Header = new CDatasetHeaderCON(SourceStream);
                        break;
                    case teNBM.TIM:
                        Header = new CDatasetHeaderTIM(SourceStream);
                        break;
                    case teNBM.LFM:
                        Header = new CDatasetHeaderLFM(SourceStream);
                        break;
                    case teNBM.LF3:
                        Header = new CDatasetHeaderLF3(SourceStream);
                        break;
                    case teNBM.LFS:
                        Header = new CDatasetHeaderLFS(SourceStream);
                        break;
                    case teNBM.LFP:
                        Header = new CDatasetHeaderLFST(SourceStream);
                        break;
                    case teNBM.LFT:
                        Header = new CDatasetHeaderLFT(SourceStream);
                        break;
                    case teNBM.WPH:
                        Header = new CDatasetHeaderWPH(SourceStream);
                        break;
                    case teNBM.WPV:
                        Header = new CDatasetHeaderWPV(SourceStream);
                        break;
				}
			}
			catch{}

			// Any exception thrown in a constructor is swallowed by the empty catch and null is
			// returned, so the reader may already have been advanced partway through the header.
			return Header;
		}

		/// <summary>
		/// Copies field by field between two existing headers, without going through any setter,
		/// fine-type check or event.
		/// </summary>
		public static void CopyDatasetHeader(CDatasetHeader Source, CDatasetHeader Destination)
		{
			// Enumerates the non-public instance fields that reflection reports for
			// CDatasetHeader, including its own private ones and the compiler-made backing fields
			// of its events; fields declared only in a subclass are left alone because the type is
			// fixed to CDatasetHeader.
			foreach (System.Reflection.FieldInfo memberInfo in typeof(CDatasetHeader).GetFields(System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance))
			{
                // Reference-typed values are shared rather than cloned, which is harmless for the
                // string fields because strings are immutable.
                memberInfo.SetValue(Destination, memberInfo.GetValue(Source));
            }
            // The reflection loop also copied Source's event subscriber lists; clearing them keeps
            // Source's listeners from being notified by changes made to Destination.
            Destination.TempUnitChanged = null;
            Destination.TempResultsFormatChanged = null;
            Destination.TempXMinMaxChanged = null;
            Destination.TempYMinMaxChanged = null;
            Destination.TempGraphResultsDisplayChanging = null;
            Destination.TempGraphResultsDisplayChanged = null;
		}

		/// <summary>
		/// Copies only the four shared settings, leaving every other field of Destination
		/// unchanged.
		/// </summary>
		public static void CopyDatasetHeaderForEHP(CDatasetHeader Source, CDatasetHeader Destination)
		{
			Destination.m_eFreqMode = Source.m_eFreqMode;
			Destination.m_eSpan = Source.m_eSpan;
			Destination.m_eFieldTyp = Source.m_eFieldTyp;
			Destination.m_eMagneticUnit = Source.m_eMagneticUnit;
		}
		#endregion

		#region Public Methods
		/// <summary>
		/// Adds a handler to the event named by EventName unless an equal delegate is already
		/// registered; for example, adding the same handler twice to TempXMinMaxChanged leaves one
		/// entry, so it runs once per change.
		/// </summary>
		public void AddEventHandlerIfNotInList(String EventName, TempValueChangedDelegate Handler)
		{
			// Names are matched as exact, case-sensitive strings; an unknown name falls through
			// every branch and the handler is silently dropped.
			if (EventName == "TempUnitChanged") 
			{
				if (TempUnitChanged == null)
					TempUnitChanged += Handler;
				else if (Array.IndexOf(TempUnitChanged.GetInvocationList(), Handler) < 0)
					TempUnitChanged += Handler;
				
			} 
			else if (EventName == "TempResultsFormatChanged") 
			{
				if (TempResultsFormatChanged == null)
					TempResultsFormatChanged += Handler;
				else if (Array.IndexOf(TempResultsFormatChanged.GetInvocationList(), Handler) < 0)
					TempResultsFormatChanged += Handler;

			} 
			else if (EventName == "TempXMinMaxChanged") 
			{
				if (TempXMinMaxChanged == null)
					TempXMinMaxChanged += Handler;
				else if (Array.IndexOf(TempXMinMaxChanged.GetInvocationList(), Handler) < 0)
					TempXMinMaxChanged += Handler;

			} 
			else if (EventName == "TempYMinMaxChanged") 
			{
				if (TempYMinMaxChanged == null)
					TempYMinMaxChanged += Handler;
				else if (Array.IndexOf(TempYMinMaxChanged.GetInvocationList(), Handler) < 0)
					TempYMinMaxChanged += Handler;

			} 
			else if (EventName == "TempGraphResultsDisplayChanging") 
			{
				if (TempGraphResultsDisplayChanging == null)
					TempGraphResultsDisplayChanging += Handler;
				else if (Array.IndexOf(TempGraphResultsDisplayChanging.GetInvocationList(), Handler) < 0)
					TempGraphResultsDisplayChanging += Handler;

			}
			else if (EventName == "TempGraphResultsDisplayChanged") 
			{
				if (TempGraphResultsDisplayChanged == null)
					TempGraphResultsDisplayChanged += Handler;
				else if (Array.IndexOf(TempGraphResultsDisplayChanged.GetInvocationList(), Handler) < 0)
					TempGraphResultsDisplayChanged += Handler;

			}
		}
		#endregion
		#region protected Methods
		/// <summary>
		/// The write order here is the file format and must match DeserializeCommonPart step for
		/// step; moving, adding or dropping a write shifts every later read.
		/// </summary>
		protected override void  SerializeCommonPart(BinaryWriter bw)
		{
			// Writes CurrentVersion rather than m_nVersion, so a header loaded from an older file
			// is written back with the current version number and layout.
			bw.Write(this.CurrentVersion);

			// Enums are stored by their names and restored with Enum.Parse, so renaming an enum
			// member makes older files unreadable, while changing its numeric value does not.
			bw.Write(this.m_eDatasetFineType.ToString());

			// BinaryWriter.Write(string) throws on null, so every string field written here must
			// be set before serializing.
			bw.Write(this.m_strDeviceProductName);
			bw.Write(this.m_strPartNumber);
			bw.Write(this.m_strDeviceSerialNumber);
			// DateTime.ToBinary keeps the Kind along with the ticks, and DateTime.FromBinary
			// restores both on reading.
			bw.Write(this.m_DeviceCalDueDate.ToBinary());
			bw.Write(this.m_StoringDateTime.ToBinary());

			bw.Write(this.m_eGPSFlag.ToString());
			bw.Write(this.m_dGPSLatitude);
			bw.Write(this.m_dGPSLongitude);
			bw.Write(this.m_rGPSAltitude);

			bw.Write(this.m_strProbeProductName);
			bw.Write(this.m_strProbeSerialNumber);
			bw.Write(this.ProbeCalDueDate.ToBinary());

			// This fine-type list must stay identical to the one in DeserializeCommonPart, because
			// the reader decides which layout follows from the fine type it has just read.
			if (
				this.m_eDatasetFineType == teNBM.LFS 
				|| this.m_eDatasetFineType == teNBM.LFP
				|| this.m_eDatasetFineType == teNBM.LF3
				|| this.m_eDatasetFineType == teNBM.LFM
				|| this.m_eDatasetFineType == teNBM.LFT
				|| this.m_eDatasetFineType == teNBM.WPV
				|| this.m_eDatasetFineType == teNBM.WPH
				)
			{
				// The LF/WP layout leaves out probe field type, frequency and E limits, shaped
				// probe, apply standard, frequency, correction, Eref values, combi use and
				// auto-zero interval, and adds the four shared settings at the end.
				bw.Write(this.m_eProbeConnectionType.ToString());
				bw.Write(this.m_nStandardID);
				bw.Write(this.m_strStandardName);
				bw.Write(this.m_eUnit.ToString());
				bw.Write(this.m_eFirstDisplayUnit.ToString());
				bw.Write(this.m_eResultsFormat.ToString());

				bw.Write(this.m_eFreqMode.ToString());
				bw.Write(this.m_eSpan.ToString());
				bw.Write(this.m_eFieldTyp.ToString());
				bw.Write(this.m_eMagneticUnit.ToString());
            
			}
			else
			{
				// Layout for every other fine type; the reader expects FirstDisplayUnit here only
				// for stored versions 3 and above, so this block matches the reader only when
				// CurrentVersion is at least 3.
				bw.Write(this.m_eProbeFieldType.ToString());
				bw.Write(this.m_eProbeConnectionType.ToString());
				bw.Write(this.m_rProbeLowerFreqLimitA);
				bw.Write(this.m_rProbeUpperFreqLimitA);
				bw.Write(this.m_rProbeLowerFreqLimitB);
				bw.Write(this.m_rProbeUpperFreqLimitB);
				bw.Write(this.m_rProbeEminA);
				bw.Write(this.m_rProbeEmaxA);
				bw.Write(this.m_rProbeEminB);
				bw.Write(this.m_rProbeEmaxB);
				bw.Write(this.m_eShapedProbe.ToString());
				bw.Write(this.m_nStandardID);
				bw.Write(this.m_strStandardName);
				bw.Write(this.m_eApplyStandard.ToString());
				bw.Write(this.m_dFrequency);
				bw.Write(this.m_eFrequencyCorrection.ToString());
				bw.Write(this.m_rErefE);
				bw.Write(this.m_rErefH);
				bw.Write(this.m_eCombiProbeUse.ToString());
				bw.Write(this.m_eUnit.ToString());
				bw.Write(this.m_eFirstDisplayUnit.ToString());
				bw.Write(this.m_eResultsFormat.ToString());

				bw.Write(this.m_strAutoZeroInterval);

			}
		}
		protected override void  DeserializeCommonPart(BinaryReader br)
		{
			// Stored so that Version afterwards reports the file's version and the
			// version-dependent read below can use it.
			this.m_nVersion = br.ReadInt32();

			String buffer = br.ReadString();
			// Assigned directly, bypassing the allowed-type check of the setter; Enum.Parse throws
			// ArgumentException for an unknown name, and nothing here catches it.
			this.m_eDatasetFineType = (teNBM) Enum.Parse(typeof(teNBM), buffer);
			this.m_strDeviceProductName = br.ReadString();
			this.m_strPartNumber = br.ReadString();
			this.m_strDeviceSerialNumber = br.ReadString();
			long i64Buffer = br.ReadInt64();
			this.m_DeviceCalDueDate = DateTime.FromBinary(i64Buffer);
			i64Buffer = br.ReadInt64();
			this.m_StoringDateTime = DateTime.FromBinary(i64Buffer);
    
			buffer = br.ReadString();
			this.m_eGPSFlag = (teNBM) Enum.Parse(typeof(teNBM), buffer);
			this.m_dGPSLatitude = br.ReadDouble();
			this.m_dGPSLongitude = br.ReadDouble();
			this.m_rGPSAltitude = br.ReadSingle();

			this.m_strProbeProductName = br.ReadString();
			this.m_strProbeSerialNumber = br.ReadString();
			i64Buffer = br.ReadInt64();
			this.m_ProbeCalDueDate = DateTime.FromBinary(i64Buffer);
            
			// Chooses the layout from the fine type just read; this list must mirror the one in
			// SerializeCommonPart.
			if (
				this.m_eDatasetFineType == teNBM.LFS 
				|| this.m_eDatasetFineType == teNBM.LFP
				|| this.m_eDatasetFineType == teNBM.LF3
				|| this.m_eDatasetFineType == teNBM.LFM
				|| this.m_eDatasetFineType == teNBM.LFT
				|| this.m_eDatasetFineType == teNBM.WPV
				|| this.m_eDatasetFineType == teNBM.WPH
				)
			{
				// Fields that this branch does not read keep whatever values they held before the
				// call.
				buffer = br.ReadString();
				this.m_eProbeConnectionType = (teNBM) Enum.Parse(typeof(teNBM), buffer);

				this.m_nStandardID = br.ReadInt32();
				this.m_strStandardName = br.ReadString();

				buffer = br.ReadString();
				this.m_eUnit = (teNBM) Enum.Parse(typeof(teNBM), buffer);

				buffer = br.ReadString();
				this.m_eFirstDisplayUnit = (teNBM) Enum.Parse(typeof(teNBM), buffer);

				buffer = br.ReadString();
				this.m_eResultsFormat = (teNBM) Enum.Parse(typeof(teNBM), buffer);

				// The four shared settings come last in this layout and exist only in this branch.
				buffer = br.ReadString();
				this.m_eFreqMode = (teNBM)Enum.Parse(typeof(teNBM), buffer);

				buffer = br.ReadString();
				this.m_eSpan = (teNBM)Enum.Parse(typeof(teNBM), buffer);

				buffer = br.ReadString();
				this.m_eFieldTyp = (teNBM)Enum.Parse(typeof(teNBM), buffer);

				buffer = br.ReadString();
				this.m_eMagneticUnit = (teNBM)Enum.Parse(typeof(teNBM), buffer);

			}
			else
			{
				// Fields specific to the LF/WP layout, including the four shared settings, are not
				// read here and keep their earlier values.
				buffer = br.ReadString();
				this.m_eProbeFieldType = (teNBM) Enum.Parse(typeof(teNBM), buffer);

				buffer = br.ReadString();
				this.m_eProbeConnectionType = (teNBM) Enum.Parse(typeof(teNBM), buffer);

				this.m_rProbeLowerFreqLimitA = br.ReadSingle();
				this.m_rProbeUpperFreqLimitA = br.ReadSingle();
				this.m_rProbeLowerFreqLimitB = br.ReadSingle();
				this.m_rProbeUpperFreqLimitB = br.ReadSingle();
				this.m_rProbeEminA = br.ReadSingle();
				this.m_rProbeEmaxA = br.ReadSingle();
				this.m_rProbeEminB = br.ReadSingle();
				this.m_rProbeEmaxB = br.ReadSingle();

				buffer = br.ReadString();
				this.m_eShapedProbe = (teNBM) Enum.Parse(typeof(teNBM), buffer);
				this.m_nStandardID = br.ReadInt32();
				this.m_strStandardName= br.ReadString();

				buffer = br.ReadString();
				this.m_eApplyStandard = (teNBM) Enum.Parse(typeof(teNBM), buffer);
				this.m_dFrequency = br.ReadDouble();

				buffer = br.ReadString();
				this.m_eFrequencyCorrection = (teNBM) Enum.Parse(typeof(teNBM), buffer);

				this.m_rErefE = br.ReadSingle();
				this.m_rErefH = br.ReadSingle();

				buffer = br.ReadString();
				this.m_eCombiProbeUse = (teNBM) Enum.Parse(typeof(teNBM), buffer);

				buffer = br.ReadString();
				this.m_eUnit = (teNBM) Enum.Parse(typeof(teNBM), buffer);

				// Files older than version 3 store no FirstDisplayUnit, so it copies Unit and no
				// string is consumed; for example, with version 2 the next string read is already
				// ResultsFormat.
				if (this.Version < 3)
					this.m_eFirstDisplayUnit = this.m_eUnit;
				else
				{
					buffer = br.ReadString();
					this.m_eFirstDisplayUnit = (teNBM) Enum.Parse(typeof(teNBM), buffer);
				}

				buffer = br.ReadString();
				this.m_eResultsFormat = (teNBM) Enum.Parse(typeof(teNBM), buffer);

				// Read last, matching the final write of the non-LF/WP layout in
				// SerializeCommonPart.
				this.m_strAutoZeroInterval = br.ReadString();
			}
		}
		#endregion
	}
}
