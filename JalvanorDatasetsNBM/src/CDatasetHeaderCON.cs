namespace Jalvanor.Datasets.NBM
{
	using System.IO;
	using Jalvanor.Constants.NBM;

	// Please refer to the base class CDatasetHeader to get an overview about the stream structure.

	public class CDatasetHeaderCON : CDatasetHeader
	{
		// Constructor
		public CDatasetHeaderCON()
		{
		}
		/// <summary>
		/// Reads the whole header, base part and the CON part, from the current stream position.
		/// </summary>
		public CDatasetHeaderCON(BinaryReader SourceStream)
		{
			// Constructor using a stream as source
			DeserializeFromStream(SourceStream);
		}

		// ***************************************************************************************
		// Temporary member variables
		// ***************************************************************************************
		private int						m_nSampleRate;



		/// <summary>
		/// Written as the enum member name, not the number, so renaming a teNBM member makes older
		/// streams unreadable.
		/// </summary>
		private teNBM					m_eStoreCondition;
		private teNBM					m_eStoreRange;
		private float					m_rUpperThreshold;
		private float					m_rLowerThreshold;
		/// <summary>
		/// Stored with ToBinary, which keeps the DateTime Kind (UTC, local or unspecified) along
		/// with the ticks.
		/// </summary>
		private System.DateTime			m_StopTime;
		private teNBM					m_eStopGPSFlag;
		private double					m_dStopGPSLatitude;
		private double					m_dStopGPSLongitude;
		private float					m_rStopGPSAltitude;


		/// <summary>
		/// Setters go through the base Set helpers rather than assigning the field, so all changes
		/// follow the base class's handling.
		/// </summary>
		public int SampleRate
		{
			get {return(m_nSampleRate);}
			set {SetInt32(ref m_nSampleRate, value);}
		}
		public teNBM StoreCondition
		{
			get {return(m_eStoreCondition);}
			set {SetEnum(ref m_eStoreCondition, value);}
		}
		public teNBM StoreRange
		{
			get {return(m_eStoreRange);}
			set {SetEnum(ref m_eStoreRange, value);}
		}
		public float UpperThreshold
		{
			get {return(m_rUpperThreshold);}
			set {SetSingle(ref m_rUpperThreshold, value);}
		}
		public float LowerThreshold
		{
			get {return(m_rLowerThreshold);}
			set {SetSingle(ref m_rLowerThreshold, value);}
		}
		public System.DateTime StopTime
		{
			get {return(m_StopTime);}
			set {SetDateTime(ref m_StopTime, value);}
		}
		public teNBM StopGPSFlag
		{
			get {return(m_eStopGPSFlag);}
			set {SetEnum(ref m_eStopGPSFlag, value);}
		}
		public double StopGPSLatitude
		{
			get {return(m_dStopGPSLatitude);}
			set {SetDouble(ref m_dStopGPSLatitude, value);}
		}
		public double StopGPSLongitude
		{
			get {return(m_dStopGPSLongitude);}
			set {SetDouble(ref m_dStopGPSLongitude, value);}
		}
		public float StopGPSAltitude
		{
			get {return(m_rStopGPSAltitude);}
			set {SetSingle(ref m_rStopGPSAltitude, value);}
		}

		// abstract functions of the base class CDatasetHeader
		protected override int CurrentVersion
		{
			// Attention: After updating this number the deserialization must be checked in more details!
			// A general backward serialization is not supported!
			get {return(3);}
		}
		public override teNBM DatasetType
		{
			get {return(teNBM.CON);}
		}
		protected override teNBM[] eAllowedDatasetFineTypes
		{
			// Only C1 and C2 are accepted as fine types for a CON dataset.
			get {return(new teNBM[] {teNBM.C1, teNBM.C2});}
		}
		public override System.Type AllowedDatasetFineType
		{
			get
			{
				// Any fine type other than C1 maps to the C2 sub-dataset. Extending the allowed
				// list means this mapping must be extended too.
				if (m_eDatasetFineType == teNBM.C1)
					return(typeof(CSubDatasetC1));
				else
					return(typeof(CSubDatasetC2));
			}
		}
		/// <summary>
		/// Field order and encodings here define the CON stream layout for version 3. Insert,
		/// remove or reorder nothing without raising CurrentVersion and branching on it in
		/// DeserializeSpecialPart.
		/// </summary>
		protected override void SerializeSpecialPart(BinaryWriter bw)
		{
			// Dataset related CON specific member variables
			// Write it in the same order as it is read in DeserializeSpecialPart(BinaryReader br)
			bw.Write(m_nSampleRate);
			// Enums are written as strings (a length-prefixed name), so the stream does not depend
			// on the numeric values of teNBM.
			bw.Write(m_eStoreCondition.ToString());
			bw.Write(m_eStoreRange.ToString());
			bw.Write(m_rUpperThreshold);
			bw.Write(m_rLowerThreshold);
			// A 64-bit value that holds both the ticks and the Kind; FromBinary reverses it.
			bw.Write(m_StopTime.ToBinary());
			bw.Write(m_eStopGPSFlag.ToString());
			bw.Write(m_dStopGPSLatitude);
			bw.Write(m_dStopGPSLongitude);
			bw.Write(m_rStopGPSAltitude);
		}
		protected override void DeserializeSpecialPart(BinaryReader br)
		{
			// Dataset related CON specific member variables
			// Read them in the same order as it is written in SerializeSpecialPart(BinaryWriter bw)

			// Explicit check for Version after updating CurrentVersion is necessary (see also base class)
			m_nSampleRate = br.ReadInt32();
			// Enum.Parse is case-sensitive here and throws for a name that teNBM no longer
			// defines.
			string	sEnumParsable = br.ReadString();
			m_eStoreCondition = (teNBM) System.Enum.Parse(typeof(teNBM), sEnumParsable, false);
			sEnumParsable = br.ReadString();
			m_eStoreRange = (teNBM) System.Enum.Parse(typeof(teNBM), sEnumParsable, false);
			m_rUpperThreshold = br.ReadSingle();
			m_rLowerThreshold = br.ReadSingle();
			// Must stay ReadInt64 to match ToBinary; reading any other width shifts every later
			// field.
			long	StopTimeAsLong = br.ReadInt64();
			m_StopTime = System.DateTime.FromBinary(StopTimeAsLong);
			sEnumParsable = br.ReadString();
			m_eStopGPSFlag = (teNBM) System.Enum.Parse(typeof(teNBM), sEnumParsable, false);
			m_dStopGPSLatitude = br.ReadDouble();
			m_dStopGPSLongitude = br.ReadDouble();
			m_rStopGPSAltitude = br.ReadSingle();
		}
	}
}
