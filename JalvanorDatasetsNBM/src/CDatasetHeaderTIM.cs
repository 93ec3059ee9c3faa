namespace Jalvanor.Datasets.NBM
{
	using System.IO;
	using Jalvanor.Constants.NBM;

	// Please refer to the base class CDatasetHeader to get an overview about the stream structure.

	/// <summary>
	/// Header of a timer dataset; its records are T1 or T2 sub-datasets. The Temp members hold
	/// post-averaging working data and are not serialized.
	/// </summary>
	public class CDatasetHeaderTIM : CDatasetHeader
	{
		private int					m_nTimerInterval;
		private System.TimeSpan		m_TimerDuration;
		private int[]				m_anTempValidPostAvgTimes;
		private int					m_nTempPostAvgTime;
		private double[]			m_adPostAvgValuesE;
		private double[]			m_adPostAvgValuesH;

		public CDatasetHeaderTIM()
		{
		}
		public CDatasetHeaderTIM(BinaryReader SourceStream)
		{
			DeserializeFromStream(SourceStream);
		}

		/// <summary>
		/// Seconds between two records.
		/// </summary>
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
		public int[] TempValidPostAvgTimes
		{
			get {return(m_anTempValidPostAvgTimes);}
			set {m_anTempValidPostAvgTimes = value;}
		}
		public int TempPostAvgTime
		{
			get {return(m_nTempPostAvgTime);}
			set {m_nTempPostAvgTime = value;}
		}
		public double[] TempPostAvgValuesE
		{
			get {return(m_adPostAvgValuesE);}
			set {m_adPostAvgValuesE = value;}
		}
		public double[] TempPostAvgValuesH
		{
			get {return(m_adPostAvgValuesH);}
			set {m_adPostAvgValuesH = value;}
		}

		protected override int CurrentVersion { get {return(3);} }
		public override teNBM DatasetType { get {return(teNBM.TIM);} }
		protected override teNBM[] eAllowedDatasetFineTypes { get {return(new teNBM[] {teNBM.T1, teNBM.T2});} }
		public override System.Type AllowedDatasetFineType
		{
			get
			{
				if (m_eDatasetFineType == teNBM.T1)
					return(typeof(CSubDatasetT1));
				else
					return(typeof(CSubDatasetT2));
			}
		}

		protected override void SerializeSpecialPart(BinaryWriter bw)
		{
			bw.Write(m_nTimerInterval);
			bw.Write(m_TimerDuration.Ticks);
		}
		protected override void DeserializeSpecialPart(BinaryReader br)
		{
			m_nTimerInterval = br.ReadInt32();
			m_TimerDuration = new System.TimeSpan(br.ReadInt64());
		}
	}
}
