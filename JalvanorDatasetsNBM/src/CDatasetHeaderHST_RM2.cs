namespace Jalvanor.Datasets.NBM
{
	using System.IO;
	using Jalvanor.Constants;
	using Jalvanor.Constants.NBM;

	// Please refer to the base class CDatasetHeader to get an overview about the stream structure.


	public class CDatasetHeaderHST_RM2 : CDatasetHeader
	{
		/// <summary>
		/// Copies the base header, then the RM2 settings. The Temp post-averaging buffers are not
		/// copied.
		/// </summary>
		public static void CopyDatasetHeader(CDatasetHeaderHST_RM2 Source, CDatasetHeaderHST_RM2 Destination)
		{
			CDatasetHeader.CopyDatasetHeader(Source, Destination);
			Destination.m_deviceType = Source.m_deviceType;
			Destination.m_nSampleRate = Source.m_nSampleRate;
			Destination.m_nAvgTime = Source.m_nAvgTime;
			Destination.m_nAvgProgress = Source.m_nAvgProgress;
			Destination.m_nHistoryTimeScale = Source.m_nHistoryTimeScale;
			Destination.m_nTimeProgressCurrentSegment = Source.m_nTimeProgressCurrentSegment;
		}

		// Constructor
		public CDatasetHeaderHST_RM2()
		{
		}
		public CDatasetHeaderHST_RM2(BinaryReader SourceStream)
		{
			// Constructor using a stream as source
			DeserializeFromStream(SourceStream);
		}


		// ***************************************************************************************
		// Temporary member variables
		// ***************************************************************************************
		private EnumDeviceTypes	m_deviceType;

		/// <summary>
		/// These five integers are serialized in exactly this order after the device type.
		/// </summary>
		private int				m_nSampleRate;
		private int				m_nAvgTime;
		private int				m_nAvgProgress;
		private int				m_nHistoryTimeScale;
		private int				m_nTimeProgressCurrentSegment;


		/// <summary>
		/// The Temp members are never serialized. They hold working data for post-averaging only
		/// and are lost after a write and read.
		/// </summary>
		private int[]			m_anTempValidPostAvgTimes;
		private int				m_nTempPostAvgTime;

		private double[]		m_adPostAvgValues;

		/// <summary>
		/// Assigns the field directly, unlike the other properties, which go through the base Set
		/// helpers.
		/// </summary>
		public EnumDeviceTypes DeviceType
		{
			get {return(m_deviceType);}
			set {m_deviceType = value;}
		}


		public int SampleRate
		{
			get {return(m_nSampleRate);}
			set {SetInt32(ref m_nSampleRate, value);}
		}
		public int AvgTime
		{
			get {return(m_nAvgTime);}
			set {SetInt32(ref m_nAvgTime, value);}
		}
		public int AvgProgress
		{
			get {return(m_nAvgProgress);}
			set {SetInt32(ref m_nAvgProgress, value);}
		}
		public int HistoryTimeScale
		{
			get {return(m_nHistoryTimeScale);}
			set {SetInt32(ref m_nHistoryTimeScale, value);}
		}

		/// <summary>
		/// Intervall of the history plot in seconds.
		/// </summary>
		public double Interval
		{
			// The history scale is taken as minutes spread over 120 points. For example, a scale
			// of 10 gives 10 * 60 / 120 = 5 seconds per point.
			get {return((m_nHistoryTimeScale * 60.0d) / 120);}
		}

		/// <summary>
		/// Gets the time in sec of the sample Count.
		/// </summary>
		/// <param name="Count">Sample count.</param>
		/// <returns>Time within the sample.</returns>
		public double GetPeriod(int Count)
		{
			// A count of zero or below gives no elapsed time.
			if (Count <= 0)
				return(0.0);
			else
			{
				// The part of the current segment already done, in seconds. With a SampleRate of 0
				// the double division yields infinity or NaN rather than throwing.
				double dRemainder = (double) this.TimeProgressCurrentSegment / (double) this.SampleRate;
				// Full intervals before the last sample plus the partial segment. For example,
				// Count 3, Interval 5 s, 250 progress at rate 500 gives 2 * 5 + 0.5 = 10.5 s.
				return(this.Interval * (Count-1) + dRemainder);
			}
		}

		public int TimeProgressCurrentSegment
		{
			get {return(m_nTimeProgressCurrentSegment);}
			set {SetInt32(ref m_nTimeProgressCurrentSegment, value);}
		}


		// Container for the postavg values
		public int[] TempValidPostAvgTimes
		{
			// Returns and stores the array reference itself, so callers share the array with the
			// header.
			get {return(m_anTempValidPostAvgTimes);}
			set {m_anTempValidPostAvgTimes = value;}
		}
		public int TempPostAvgTime
		{
			get {return(m_nTempPostAvgTime);}
			set {m_nTempPostAvgTime = value;}
		}
		public double[] TempPostAvgValues
		{
			get {return(m_adPostAvgValues);}
			set {m_adPostAvgValues = value;}
		}



		// abstract functions of the base class CDatasetHeader
		protected override int CurrentVersion
		{
			// Attention: After updating this number the deserialization must be checked in more details!
			// A general backward serialization is not supported!
			get {return(3);}
		}
		public override teNBM DatasetType
		{
			get {return(teNBM.HRM);}
		}
		protected override teNBM[] eAllowedDatasetFineTypes
		{
			// NO, R1, R2 and HRM are all accepted as fine types for this header, and all map to
			// the same sub-dataset type.
			get {return(new teNBM[] {teNBM.NO, teNBM.R1, teNBM.R2, teNBM.HRM});}
		}
		public override System.Type AllowedDatasetFineType
		{
			get {return(typeof(CSubDatasetHST_RM2));}
		}
		protected override void SerializeSpecialPart(BinaryWriter bw)
		{
			// Dataset related RM2 specific member variables
			// Write it in the same order as it is read in DeserializeSpecialPart(BinaryReader br)
			bw.Write(m_deviceType.ToString());
			// The device type is written first, as its enum name. The reader parses it before any
			// integer.
			bw.Write(m_nSampleRate);
			bw.Write(m_nAvgTime);
			bw.Write(m_nAvgProgress);
			bw.Write(m_nHistoryTimeScale);
			bw.Write(m_nTimeProgressCurrentSegment);
		}
		protected override void DeserializeSpecialPart(BinaryReader br)
		{
			// Dataset related RM2 specific member variables
			// Read them in the same order as it is written in SerializeSpecialPart(BinaryWriter bw)

			// Explicit check for Version after updating CurrentVersion is necessary (see also base class)
			string	sEnumParsable = br.ReadString();
			// Case-sensitive parse. It throws if the stored name is not an EnumDeviceTypes member.
			m_deviceType = (EnumDeviceTypes) System.Enum.Parse(typeof(EnumDeviceTypes), sEnumParsable, false);
			m_nSampleRate = br.ReadInt32();
			m_nAvgTime = br.ReadInt32();
			m_nAvgProgress = br.ReadInt32();
			m_nHistoryTimeScale = br.ReadInt32();
			m_nTimeProgressCurrentSegment = br.ReadInt32();
		}
	}
}
