namespace Jalvanor.Datasets.NBM
{
	using System.IO;
	using Jalvanor.Constants.NBM;

	// Please refer to the base class CDatasetHeader to get an overview about the stream structure.

	/// <summary>
	/// Header of a spatial average dataset; its records are S1 or S2 sub-datasets.
	/// </summary>
	public class CDatasetHeaderSPA : CDatasetHeader
	{
		private int		m_nSampleRate;

		public CDatasetHeaderSPA()
		{
		}
		public CDatasetHeaderSPA(BinaryReader SourceStream)
		{
			DeserializeFromStream(SourceStream);
		}

		public int SampleRate
		{
			get {return(m_nSampleRate);}
			set {SetInt32(ref m_nSampleRate, value);}
		}

		protected override int CurrentVersion { get {return(3);} }
		public override teNBM DatasetType { get {return(teNBM.SPA);} }
		protected override teNBM[] eAllowedDatasetFineTypes { get {return(new teNBM[] {teNBM.S1, teNBM.S2});} }
		public override System.Type AllowedDatasetFineType
		{
			get
			{
				if (m_eDatasetFineType == teNBM.S1)
					return(typeof(CSubDatasetS1));
				else
					return(typeof(CSubDatasetS2));
			}
		}

		protected override void SerializeSpecialPart(BinaryWriter bw)
		{
			bw.Write(m_nSampleRate);
		}
		protected override void DeserializeSpecialPart(BinaryReader br)
		{
			m_nSampleRate = br.ReadInt32();
		}
	}
}
