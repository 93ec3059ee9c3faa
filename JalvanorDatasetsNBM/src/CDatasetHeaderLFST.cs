namespace Jalvanor.Datasets.NBM
{
	using System.IO;
	using Jalvanor.Constants.NBM;

	// Please refer to the base class CDatasetHeader to get an overview about the stream structure.


	public class CDatasetHeaderLFST : CDatasetHeader
	{
		/// <summary>
		/// Same copy steps as the LFS header, the frequency resolution among them.
		/// </summary>
		public static void CopyDatasetHeader(CDatasetHeaderLFST Source, CDatasetHeaderLFST Destination)
		{
			CDatasetHeader.CopyDatasetHeader(Source, Destination);
			CDatasetHeader.CopyDatasetHeaderForEHP(Source, Destination);
			Destination.m_eResultType = Source.m_eResultType;
			Destination.m_nAvgSamples = Source.m_nAvgSamples;
			Destination.m_nAvgSamplesProgress = Source.m_nAvgSamplesProgress;
			Destination.m_rRssRT = Source.m_rRssRT;
			Destination.m_rRssAct = Source.m_rRssAct;
			Destination.m_rRssMax = Source.m_rRssMax;
			Destination.m_rPeakFreq = Source.m_rPeakFreq;
			Destination.m_nFirstValidBinOfSpectrum = Source.m_nFirstValidBinOfSpectrum;
			Destination.m_dFreqResolution = Source.m_dFreqResolution;
		}

		// Constructor
		public CDatasetHeaderLFST()
		{
		}
		public CDatasetHeaderLFST(BinaryReader SourceStream)
		{
			// Constructor using a stream as source
			DeserializeFromStream(SourceStream);
		}


		// ***************************************************************************************
		// Temporary member variables
		// ***************************************************************************************
		private teNBM				m_eResultType;
		private int					m_nAvgSamples;
		private int					m_nAvgSamplesProgress;

		/// <summary>
		/// The RSS values and PeakFreq are serialized in the order declared here.
		/// </summary>
		private float				m_rRssRT;			// Real time RSS result (formerly HHh)
		private float				m_rRssAct;			// (old PeakHold)
		private float				m_rRssMax;
		private float				m_rPeakFreq;

		/// <summary>
		/// In the stream this comes after the frequency resolution.
		/// </summary>
		private int					m_nFirstValidBinOfSpectrum;
		private double				m_dFreqResolution;

		public teNBM ResultType
		{
			get {return(m_eResultType);}
			set {SetEnum(ref m_eResultType, value);}
		}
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

		public float RssRT
		{
			get {return(m_rRssRT);}
			set {SetSingle(ref m_rRssRT, value);}
		}
		public float RssAct
		{
			get {return(m_rRssAct);}
			set {SetSingle(ref m_rRssAct, value);}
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


		public int FirstValidBinOfSpectrum
		{
			get {return(m_nFirstValidBinOfSpectrum);}
			set {SetInt32(ref m_nFirstValidBinOfSpectrum, value);}
		}
		public double FrequResolution
		{
			get {return(m_dFreqResolution);}
			set {SetDouble(ref m_dFreqResolution, value);}
		}



		// abstract functions of the base class CDatasetHeader
		protected override int CurrentVersion
		{
			get {return(1);}
		}
		public override teNBM DatasetType
		{
			// The dataset type is LFP, not a type named after the class. The allowed fine type
			// matches it.
			get {return(teNBM.LFP);}
		}
		protected override teNBM[] eAllowedDatasetFineTypes
		{
			get {return(new teNBM[] {teNBM.LFP});}
		}
		public override System.Type AllowedDatasetFineType
		{
			get {return(typeof(CSubDatasetLFST));}
		}
		protected override void SerializeSpecialPart(BinaryWriter bw)
		{
			// Dataset related LFST specific member variables
			// Write it in the same order as it is read in DeserializeSpecialPart(BinaryReader br)
			bw.Write(m_eResultType.ToString());
			bw.Write(m_nAvgSamples);
			bw.Write(m_nAvgSamplesProgress);
			bw.Write(m_rRssRT);
			bw.Write(m_rRssAct);
			bw.Write(m_rRssMax);
			bw.Write(m_rPeakFreq);
			bw.Write(m_dFreqResolution);
			bw.Write(m_nFirstValidBinOfSpectrum);
		}
		protected override void DeserializeSpecialPart(BinaryReader br)
		{
			// Dataset related LFST specific member variables
			// Read them in the same order as it is written in SerializeSpecialPart(BinaryWriter bw)

			// Explicit check for Version after updating CurrentVersion is necessary (see also base class)
			string	sEnumParsable = br.ReadString();
			// Case-sensitive parse. It throws if the name is not a teNBM member.
			m_eResultType = (teNBM) System.Enum.Parse(typeof(teNBM), sEnumParsable, false);
			m_nAvgSamples = br.ReadInt32();
			m_nAvgSamplesProgress = br.ReadInt32();
			m_rRssRT = br.ReadSingle();
			m_rRssAct = br.ReadSingle();
			m_rRssMax = br.ReadSingle();
			m_rPeakFreq = br.ReadSingle();
			// The double comes before the Int32, matching SerializeSpecialPart.
			m_dFreqResolution = br.ReadDouble();
			m_nFirstValidBinOfSpectrum = br.ReadInt32();
		}
	}
}
