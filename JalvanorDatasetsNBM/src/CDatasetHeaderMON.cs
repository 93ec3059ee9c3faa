namespace Jalvanor.Datasets.NBM
{
	using System.IO;
	using Jalvanor.Constants.NBM;

	// Please refer to the base class CDatasetHeader to get an overview about the stream structure.


	public class CDatasetHeaderMON : CDatasetHeader
	{
		// Constructor
		public CDatasetHeaderMON()
		{
		}
		public CDatasetHeaderMON(BinaryReader SourceStream)
		{
			// Constructor using a stream as source
			DeserializeFromStream(SourceStream);
		}


		// ***************************************************************************************
		// Temporary member variables
		// ***************************************************************************************
		private int					m_nAvgTime;
		private int					m_nAvgProgress;

		/// <summary>
		/// RssEAct and RssHAct exist in the stream only from version 2 on.
		/// </summary>
		private float				m_rRssAct;         // real time electric field 
		private float				m_rRssEAct;        // actually determined  electric field 
		private float				m_rRssHAct;        // actually determined magnetic field 
		private float				m_rRssMin;
		private float				m_rRssAvg;
		private float				m_rRssMax;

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

		public float RssAct
		{
			get {return(m_rRssAct);}
			set {SetSingle(ref m_rRssAct, value);}
		}
		public float RssEAct
		{
			get {return(m_rRssEAct);}
			set {SetSingle(ref m_rRssEAct, value);}
		}
		public float RssHAct
		{
			get {return(m_rRssHAct);}
			set {SetSingle(ref m_rRssHAct, value);}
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



		// abstract functions of the base class CDatasetHeader
		protected override int CurrentVersion
		{
			// Version 2 added the E and H fields after RssAct. A further layout change needs
			// another Version branch when reading.
			get {return(3);}
		}
		public override teNBM DatasetType
		{
			get {return(teNBM.MON);}
		}
		protected override teNBM[] eAllowedDatasetFineTypes
		{
			get {return(new teNBM[] {teNBM.MON});}
		}
		public override System.Type AllowedDatasetFineType
		{
			// MON has no sub-dataset type.
			get {return(null);}
		}
		protected override void SerializeSpecialPart(BinaryWriter bw)
		{
			// Dataset related MON specific member variables
			// Write it in the same order as it is read in DeserializeSpecialPart(BinaryReader br)
			bw.Write(m_nAvgTime);
			bw.Write(m_nAvgProgress);
			bw.Write(m_rRssAct);
			// Always written, since the writer produces the current version only.
			bw.Write(m_rRssEAct);
			bw.Write(m_rRssHAct);
			bw.Write(m_rRssMin);
			bw.Write(m_rRssAvg);
			bw.Write(m_rRssMax);
		}
		protected override void DeserializeSpecialPart(BinaryReader br)
		{
			// Dataset related MON specific member variables
			// Read them in the same order as it is written in SerializeSpecialPart(BinaryWriter bw)

			// Explicit check for Version after updating CurrentVersion is necessary (see also base class)
			m_nAvgTime = br.ReadInt32();
			m_nAvgProgress = br.ReadInt32();
			m_rRssAct = br.ReadSingle();
			// Version 1 streams have RssMin directly after RssAct. Reading two more floats here
			// would shift every later value.
			if (this.Version < 2)
			{
				// Older streams carry no E or H values, so they default to zero.
				m_rRssEAct = 0.0f;
				m_rRssHAct = 0.0f;
			}
			else
			{
				m_rRssEAct = br.ReadSingle();
				m_rRssHAct = br.ReadSingle();
			}
			m_rRssMin = br.ReadSingle();
			m_rRssAvg = br.ReadSingle();
			m_rRssMax = br.ReadSingle();
		}
	}
}
