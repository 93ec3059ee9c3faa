/*
 * Holds the special part of a WPV header and moves it to and from a binary stream, after the
 * common part handled through CDatasetHeaderSubBase. The stream constructor fills every field at
 * once by calling DeserializeFromStream, and SerializeToStream writes the same layout back.
 */
namespace Jalvanor.Datasets.NBM
{
	using System.IO;
	using Jalvanor.Constants.NBM;

	// Please refer to the base class CDatasetHeader to get an overview about the stream structure.

	/// <summary>
	/// Header of a weighted peak value dataset: result type, axis, RT value and the overdriven
	/// flags (O_NO / O_YES). It has no sub-datasets.
	/// </summary>
	public class CDatasetHeaderWPV : CDatasetHeader
	{
		private teNBM	m_eResultType;
		private teNBM	m_eAxisWPeakMethod;
		private float	m_rRssRT;
		private teNBM	m_eOverdrivenAct;
		private teNBM	m_eOverdrivenMax;

		public CDatasetHeaderWPV()
		{
		}
		public CDatasetHeaderWPV(BinaryReader SourceStream)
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
		public float RssRT
		{
			get {return(m_rRssRT);}
			set {SetSingle(ref m_rRssRT, value);}
		}
		public teNBM OverdrivenAct
		{
			get {return(m_eOverdrivenAct);}
			set {SetEnum(ref m_eOverdrivenAct, value);}
		}
		public teNBM OverdrivenMax
		{
			get {return(m_eOverdrivenMax);}
			set {SetEnum(ref m_eOverdrivenMax, value);}
		}

		/// <summary>
		/// Only one layout exists, so DeserializeSpecialPart has no Version branch. A change to the
		/// field order would need one, as the MON header has.
		/// </summary>
		protected override int CurrentVersion { get {return(1);} }
		public override teNBM DatasetType { get {return(teNBM.WPV);} }
		protected override teNBM[] eAllowedDatasetFineTypes { get {return(new teNBM[] {teNBM.WPV});} }
		public override System.Type AllowedDatasetFineType { get {return(null);} }

		/// <summary>
		/// Each enum is written by name as a length-prefixed string, and the RT value as a 4-byte
		/// float. DeserializeSpecialPart must read these five items in this same order, or every
		/// later value shifts.
		/// </summary>
		protected override void SerializeSpecialPart(BinaryWriter bw)
		{
			bw.Write(m_eResultType.ToString());
			bw.Write(m_eAxisWPeakMethod.ToString());
			bw.Write(m_rRssRT);
			bw.Write(m_eOverdrivenAct.ToString());
			bw.Write(m_eOverdrivenMax.ToString());
		}
		protected override void DeserializeSpecialPart(BinaryReader br)
		{
			// This parse is case-sensitive and throws on a name that is not a teNBM member, so
			// renaming an enum member makes streams written before the rename unreadable.
			m_eResultType = (teNBM) System.Enum.Parse(typeof(teNBM), br.ReadString(), false);
			m_eAxisWPeakMethod = (teNBM) System.Enum.Parse(typeof(teNBM), br.ReadString(), false);
			m_rRssRT = br.ReadSingle();
			m_eOverdrivenAct = (teNBM) System.Enum.Parse(typeof(teNBM), br.ReadString(), false);
			m_eOverdrivenMax = (teNBM) System.Enum.Parse(typeof(teNBM), br.ReadString(), false);
		}
	}
}
