namespace Jalvanor.Datasets.NBM
{
	using System.IO;
	using Jalvanor.Constants.NBM;

	// Please refer to the base class CDatasetHeader to get an overview about the stream structure.



	public class CDatasetHeaderLF3 : CDatasetHeader
	{
		// Constructor
		public CDatasetHeaderLF3()
		{
		}
		public CDatasetHeaderLF3(BinaryReader SourceStream)
		{
			// Constructor using a stream as source
			DeserializeFromStream(SourceStream);
		}


		// ***************************************************************************************
		// Temporary member variables
		// ***************************************************************************************
		private float		m_rRssAct;
		/// <summary>
		/// The per-axis values sit between RssAct and PeakFreq in the stream; keep this order in
		/// both directions.
		/// </summary>
		private float		m_rXAct;
		private float		m_rYAct;
		private float		m_rZAct;
		private float		m_rPeakFreq;

		public float RssAct
		{
			get {return(m_rRssAct);}
			set {SetSingle(ref m_rRssAct, value);}
		}
		public float XAct
		{
			get {return(m_rXAct);}
			set {SetSingle(ref m_rXAct, value);}
		}
		public float YAct
		{
			get {return(m_rYAct);}
			set {SetSingle(ref m_rYAct, value);}
		}
		public float ZAct
		{
			get {return(m_rZAct);}
			set {SetSingle(ref m_rZAct, value);}
		}
		public float PeakFreq
		{
			get {return(m_rPeakFreq);}
			set {SetSingle(ref m_rPeakFreq, value);}
		}



		// abstract functions of the base class CDatasetHeader
		protected override int CurrentVersion
		{
			// Version 1 has no version branches in DeserializeSpecialPart. A layout change must
			// add one.
			get {return(1);}
		}
		public override teNBM DatasetType
		{
			get {return(teNBM.LF3);}
		}
		protected override teNBM[] eAllowedDatasetFineTypes
		{
			// LF3 accepts only its own type as fine type.
			get {return(new teNBM[] {teNBM.LF3});}
		}
		public override System.Type AllowedDatasetFineType
		{
			// LF3 has no sub-dataset type.
			get {return(null);}
		}
		protected override void SerializeSpecialPart(BinaryWriter bw)
		{
			// Dataset related LF3 specific member variables
			// Write it in the same order as it is read in DeserializeSpecialPart(BinaryReader br)
			bw.Write(m_rRssAct);
			// Five 4-byte floats, 20 bytes in all for the LF3 part.
			bw.Write(m_rXAct);
			bw.Write(m_rYAct);
			bw.Write(m_rZAct);
			bw.Write(m_rPeakFreq);
		}
		protected override void DeserializeSpecialPart(BinaryReader br)
		{
			// Dataset related LF3 specific member variables
			// Read them in the same order as it is written in SerializeSpecialPart(BinaryWriter bw)

			// Explicit check for Version after updating CurrentVersion is necessary (see also base class)
			m_rRssAct = br.ReadSingle();
			// Order must match SerializeSpecialPart one to one, since the stream carries no field
			// tags.
			m_rXAct = br.ReadSingle();
			m_rYAct = br.ReadSingle();
			m_rZAct = br.ReadSingle();
			m_rPeakFreq = br.ReadSingle();
		}
	}
}
