namespace Jalvanor.Datasets.NBM
{
	using System.IO;
	using Jalvanor.Constants.NBM;

	// Please refer to the base class CDatasetHeader to get an overview about the stream structure.

	/// <summary>
	/// Header of an XYZ dataset: the result type, the RT value and the three axis values with
	/// their total. It has no sub-datasets.
	/// </summary>
	public class CDatasetHeaderXYZ : CDatasetHeader
	{
		private teNBM	m_eResultType;
		private float	m_rRssRT;
		private float	m_rXAct;
		private float	m_rYAct;
		private float	m_rZAct;
		private float	m_rRssAct;

		public CDatasetHeaderXYZ()
		{
		}
		public CDatasetHeaderXYZ(BinaryReader SourceStream)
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
		public float RssAct
		{
			get {return(m_rRssAct);}
			set {SetSingle(ref m_rRssAct, value);}
		}

		// The common part reads FirstDisplayUnit only from version 3 on, so 3 is the least version.
		protected override int CurrentVersion { get {return(3);} }
		public override teNBM DatasetType { get {return(teNBM.XYZ);} }
		protected override teNBM[] eAllowedDatasetFineTypes { get {return(new teNBM[] {teNBM.XYZ});} }
		public override System.Type AllowedDatasetFineType { get {return(null);} }

		protected override void SerializeSpecialPart(BinaryWriter bw)
		{
			bw.Write(m_eResultType.ToString());
			bw.Write(m_rRssRT);
			bw.Write(m_rXAct);
			bw.Write(m_rYAct);
			bw.Write(m_rZAct);
			bw.Write(m_rRssAct);
		}
		protected override void DeserializeSpecialPart(BinaryReader br)
		{
			m_eResultType = (teNBM) System.Enum.Parse(typeof(teNBM), br.ReadString(), false);
			m_rRssRT = br.ReadSingle();
			m_rXAct = br.ReadSingle();
			m_rYAct = br.ReadSingle();
			m_rZAct = br.ReadSingle();
			m_rRssAct = br.ReadSingle();
		}
	}
}
