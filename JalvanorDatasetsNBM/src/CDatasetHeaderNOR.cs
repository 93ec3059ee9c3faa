namespace Jalvanor.Datasets.NBM
{
	using System.IO;
	using Jalvanor.Constants.NBM;

	// Please refer to the base class CDatasetHeader to get an overview about the stream structure.

	/// <summary>
	/// Header of a normal (single value) dataset: the result type and the RT value. It has no
	/// sub-datasets.
	/// </summary>
	public class CDatasetHeaderNOR : CDatasetHeader
	{
		private teNBM	m_eResultType;
		private float	m_rRssRT;

		public CDatasetHeaderNOR()
		{
		}
		public CDatasetHeaderNOR(BinaryReader SourceStream)
		{
			DeserializeFromStream(SourceStream);
		}

		public teNBM ResultType
		{
			get {return(m_eResultType);}
			set {SetEnum(ref m_eResultType, value);}
		}
		public float RssRT
		{
			get {return(m_rRssRT);}
			set {SetSingle(ref m_rRssRT, value);}
		}

		protected override int CurrentVersion { get {return(3);} }
		public override teNBM DatasetType { get {return(teNBM.NOR);} }
		protected override teNBM[] eAllowedDatasetFineTypes { get {return(new teNBM[] {teNBM.N1, teNBM.N2});} }
		public override System.Type AllowedDatasetFineType { get {return(null);} }

		protected override void SerializeSpecialPart(BinaryWriter bw)
		{
			bw.Write(m_eResultType.ToString());
			bw.Write(m_rRssRT);
		}
		protected override void DeserializeSpecialPart(BinaryReader br)
		{
			m_eResultType = (teNBM) System.Enum.Parse(typeof(teNBM), br.ReadString(), false);
			m_rRssRT = br.ReadSingle();
		}
	}
}
