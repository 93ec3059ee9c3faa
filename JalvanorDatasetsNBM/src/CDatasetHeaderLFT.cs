namespace Jalvanor.Datasets.NBM
{
	using System.IO;
	using Jalvanor.Constants.NBM;

	// Please refer to the base class CDatasetHeader to get an overview about the stream structure.


	public class CDatasetHeaderLFT : CDatasetHeader
	{
		/// <summary>
		/// Copies the base header and the EHP part, plus the timer settings. The averaging and
		/// median buffers are not copied.
		/// </summary>
		public static void CopyDatasetHeader(CDatasetHeaderLFT Source, CDatasetHeaderLFT Destination)
		{
			CDatasetHeader.CopyDatasetHeader(Source, Destination);
			CDatasetHeader.CopyDatasetHeaderForEHP(Source, Destination);
			Destination.m_nTimerInterval = Source.m_nTimerInterval;
			Destination.m_TimerDuration = Source.m_TimerDuration;
		}

		// Constructor
		public CDatasetHeaderLFT()
		{
		}
		public CDatasetHeaderLFT(BinaryReader SourceStream)
		{
			// Constructor using a stream as source
			DeserializeFromStream(SourceStream);
		}


		// ***************************************************************************************
		// Temporary member variables
		// ***************************************************************************************
		private int					m_nTimerInterval;
		/// <summary>
		/// Stored in the stream as a 64-bit tick count.
		/// </summary>
		private System.TimeSpan		m_TimerDuration;


		// For averaging
		private int[]				m_anTempValidPostAvgTimes;
		private int					m_nTempPostAvgRmsTime;
		private int					m_nTempPostAvgMeanTime;

		private double[]			m_adPostAvgRmsValues;
		private double[]			m_adPostAvgMeanValues;

		// For median
		private double				m_dActMedianValue;

		public int TimerInterval
		{
			get {return(m_nTimerInterval);}
			set {SetInt32(ref m_nTimerInterval, value);}
		}
		public System.TimeSpan TimerDuration
		{
			get {return(m_TimerDuration);}
			set {SetTimeSpan(ref m_TimerDuration, value);}
		}


		// Container for the postavg values
		public int[] TempValidPostAvgTimes
		{
			// Returns and stores the array reference itself, so callers share the array with the
			// header.
			get {return(m_anTempValidPostAvgTimes);}
			set {m_anTempValidPostAvgTimes = value;}
		}
		public int TempPostAvgRmsTime
		{
			get {return(m_nTempPostAvgRmsTime);}
			set {m_nTempPostAvgRmsTime = value;}
		}
		public int TempPostAvgMeanTime
		{
			get {return(m_nTempPostAvgMeanTime);}
			set {m_nTempPostAvgMeanTime = value;}
		}

		public double[] TempPostAvgRmsValues
		{
			get {return(m_adPostAvgRmsValues);}
			set {m_adPostAvgRmsValues = value;}
		}
		public double[] TempPostAvgMeanValues
		{
			get {return(m_adPostAvgMeanValues);}
			set {m_adPostAvgMeanValues = value;}
		}


		// median
		public double TempActMedianValue
		{
			// Not serialized; it resets to 0.0 in a header built from a stream.
			get {return(m_dActMedianValue);}
			set {m_dActMedianValue = value;}
		}



		// abstract functions of the base class CDatasetHeader
		protected override int CurrentVersion
		{
			get {return(1);}
		}
		public override teNBM DatasetType
		{
			get {return(teNBM.LFT);}
		}
		protected override teNBM[] eAllowedDatasetFineTypes
		{
			// LFT accepts only its own type as fine type.
			get {return(new teNBM[] {teNBM.LFT});}
		}
		public override System.Type AllowedDatasetFineType
		{
			get {return(typeof(CSubDatasetLFT));}
		}
		protected override void SerializeSpecialPart(BinaryWriter bw)
		{
			// Dataset related LFT specific member variables
			// Write it in the same order as it is read in DeserializeSpecialPart(BinaryReader br)
			bw.Write(m_nTimerInterval);
			// Ticks keep the full TimeSpan precision. FromTicks restores it exactly.
			bw.Write(m_TimerDuration.Ticks);
		}
		protected override void DeserializeSpecialPart(BinaryReader br)
		{
			// Dataset related LFT specific member variables
			// Read them in the same order as it is written in SerializeSpecialPart(BinaryWriter bw)

			// Explicit check for Version after updating CurrentVersion is necessary (see also base class)
			m_nTimerInterval = br.ReadInt32();
			// Must be read as Int64 to match the Ticks write.
			long	TimerDurationAsLong = br.ReadInt64();
			m_TimerDuration = System.TimeSpan.FromTicks(TimerDurationAsLong);
		}
	}
}
