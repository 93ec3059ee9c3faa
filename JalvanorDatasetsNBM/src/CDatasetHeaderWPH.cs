namespace Jalvanor.Datasets.NBM
{
	using System.IO;
	using Jalvanor.Constants.NBM;

	// Please refer to the base class CDatasetHeader to get an overview about the stream structure.

	/// <summary>
	/// Header of a weighted peak history dataset; its records are WPH sub-datasets, one per
	/// HistoryTimeScaleWPeakMethod seconds.
	/// </summary>
	public class CDatasetHeaderWPH : CDatasetHeader
	{
		private teNBM	m_eResultType;
		private teNBM	m_eAxisWPeakMethod;
		private int		m_nSampleRate;
		private int		m_nHistoryTimeScaleWPeakMethod;
		private int		m_nTimeProgressCurrentSegment;

		public CDatasetHeaderWPH()
		{
		}
		public CDatasetHeaderWPH(BinaryReader SourceStream)
		{
			DeserializeFromStream(SourceStream);
		}

		public teNBM ResultType
		{
			get {return(m_eResultType);}
			set {SetEnum(ref m_eResultType, value);}
		}
		public teNBM AxisWPeakMethod
		{
			get {return(m_eAxisWPeakMethod);}
			set {SetEnum(ref m_eAxisWPeakMethod, value);}
		}
		public int SampleRate
		{
			get {return(m_nSampleRate);}
			set {SetInt32(ref m_nSampleRate, value);}
		}
		/// <summary>
		/// Seconds covered by one sub-dataset.
		/// </summary>
		public int HistoryTimeScaleWPeakMethod
		{
			get {return(m_nHistoryTimeScaleWPeakMethod);}
			set {SetInt32(ref m_nHistoryTimeScaleWPeakMethod, value);}
		}
		/// <summary>
		/// Samples taken in the last, unfinished segment.
		/// </summary>
		public int TimeProgressCurrentSegment
		{
			get {return(m_nTimeProgressCurrentSegment);}
			set {SetInt32(ref m_nTimeProgressCurrentSegment, value);}
		}
		/// <summary>
		/// Interval of the history plot in seconds.
		/// </summary>
		public double Interval
		{
			get {return(m_nHistoryTimeScaleWPeakMethod);}
		}
		/// <summary>
		/// Time in seconds covered by Count sub-datasets: full intervals before the last one plus
		/// the part of the current segment, as CDatasetHeaderHST_RM2.GetPeriod.
		/// </summary>
		public double GetDuration(int Count)
		{
			if (Count <= 0)
				return(0.0);
			return(this.Interval * (Count-1) + (double) m_nTimeProgressCurrentSegment / (double) m_nSampleRate);
		}

		protected override int CurrentVersion { get {return(1);} }
		public override teNBM DatasetType { get {return(teNBM.WPH);} }
		protected override teNBM[] eAllowedDatasetFineTypes { get {return(new teNBM[] {teNBM.WPH});} }
		public override System.Type AllowedDatasetFineType { get {return(typeof(CSubDatasetWPH));} }

		protected override void SerializeSpecialPart(BinaryWriter bw)
		{
			bw.Write(m_eResultType.ToString());
			bw.Write(m_eAxisWPeakMethod.ToString());
			bw.Write(m_nSampleRate);
			bw.Write(m_nHistoryTimeScaleWPeakMethod);
			bw.Write(m_nTimeProgressCurrentSegment);
		}
		protected override void DeserializeSpecialPart(BinaryReader br)
		{
			m_eResultType = (teNBM) System.Enum.Parse(typeof(teNBM), br.ReadString(), false);
			m_eAxisWPeakMethod = (teNBM) System.Enum.Parse(typeof(teNBM), br.ReadString(), false);
			m_nSampleRate = br.ReadInt32();
			m_nHistoryTimeScaleWPeakMethod = br.ReadInt32();
			m_nTimeProgressCurrentSegment = br.ReadInt32();
		}
	}
}
