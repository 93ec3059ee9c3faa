namespace Jalvanor.Datasets.NBM
{
	using System.IO;
	using Jalvanor.Constants.NBM;

	// Please refer to the base class CDatasetHeader to get an overview about the stream structure.


	public class CDatasetHeaderLFM : CDatasetHeader
	{
		// Constructor
		public CDatasetHeaderLFM()
		{
		}
		public CDatasetHeaderLFM(BinaryReader SourceStream)
		{
			// Constructor using a stream as source
			DeserializeFromStream(SourceStream);
		}


		// ***************************************************************************************
		// Temporary member variables
		// ***************************************************************************************
		private int					m_nAvgSamples;
		/// <summary>
		/// The averaging counters come before the RSS floats in the stream.
		/// </summary>
		private int					m_nAvgSamplesProgress;

		private float				m_rRssAct;
		private float				m_rRssMin;
		private float				m_rRssAvg;
		private float				m_rRssMax;
		private float				m_rPeakFreq;

		public int AvgSamples
		{
			get {return(m_nAvgSamples);}
			set {SetInt32(ref m_nAvgSamples, value);}
		}
		public int AvgSamplesProgress
		{
			get {return(m_nAvgSamplesProgress);}
			set {SetInt32(ref m_nAvgSamplesProgress, value);}
		}

		public float RssAct
		{
			get {return(m_rRssAct);}
			set {SetSingle(ref m_rRssAct, value);}
		}
		public float RssMin
		{
			get {return(m_rRssMin);}
			set {SetSingle(ref m_rRssMin, value);}
		}
		public float RssAvg
		{
			get {return(m_rRssAvg);}
			set {SetSingle(ref m_rRssAvg, value);}
		}
		public float RssMax
		{
			get {return(m_rRssMax);}
			set {SetSingle(ref m_rRssMax, value);}
		}
		public float PeakFreq
		{
			get {return(m_rPeakFreq);}
			set {SetSingle(ref m_rPeakFreq, value);}
		}



		// abstract functions of the base class CDatasetHeader
		protected override int CurrentVersion
		{
			// Still version 1, so there is no branching on Version when reading.
			get {return(1);}
		}
		public override teNBM DatasetType
		{
			get {return(teNBM.LFM);}
		}
		protected override teNBM[] eAllowedDatasetFineTypes
		{
			// LFM accepts only its own type as fine type.
			get {return(new teNBM[] {teNBM.LFM});}
		}
		public override System.Type AllowedDatasetFineType
		{
			// LFM has no sub-dataset type.
			get {return(null);}
		}
		protected override void SerializeSpecialPart(BinaryWriter bw)
		{
			// Dataset related LFM specific member variables
			// Write it in the same order as it is read in DeserializeSpecialPart(BinaryReader br)
			bw.Write(m_nAvgSamples);
			// Two Int32 values followed by five floats make 28 bytes for the LFM part.
			bw.Write(m_nAvgSamplesProgress);
			bw.Write(m_rRssAct);
			bw.Write(m_rRssMin);
			bw.Write(m_rRssAvg);
			bw.Write(m_rRssMax);
			bw.Write(m_rPeakFreq);
		}
		protected override void DeserializeSpecialPart(BinaryReader br)
		{
			// Dataset related LFM specific member variables
			// Read them in the same order as it is written in SerializeSpecialPart(BinaryWriter bw)

			// Explicit check for Version after updating CurrentVersion is necessary (see also base class)
			m_nAvgSamples = br.ReadInt32();
			// Must stay in step with SerializeSpecialPart; a mismatch silently misreads every
			// later field.
			m_nAvgSamplesProgress = br.ReadInt32();
			m_rRssAct = br.ReadSingle();
			m_rRssMin = br.ReadSingle();
			m_rRssAvg = br.ReadSingle();
			m_rRssMax = br.ReadSingle();
			m_rPeakFreq = br.ReadSingle();
		}
	}
}
