/*
 * Base for the record classes: it keeps one GPS fix per record and stores it as the common part,
 * which CDatasetHeaderSubBase writes and reads before each subclass's special part. Subclasses
 * supply only that special part.
 */
using System;
using System.IO;
using Jalvanor.Constants.NBM;

namespace Jalvanor.Datasets.NBM
{
    /// <summary>
    /// Base of all sub-datasets (records). The common part is the record's GPS position:
    /// GPSFlag name, latitude, longitude, altitude.
    /// </summary>
    public abstract class CSubDataset : CDatasetHeaderSubBase
    {
        #region Protected Variables
        /// <summary>
        /// Version of the header the record belongs to; set before the stream is read.
        /// </summary>
        protected int m_nVersion;
        protected teNBM m_eGPSFlag;
        protected double m_dGPSLatitude;
        protected double m_dGPSLongitude;
        protected float m_rGPSAltitude;
        #endregion

        #region Protected Constructors
        protected CSubDataset() : base()
        {
        }
        #endregion

        #region Public Properties
        public teNBM GPSFlag
        {
            get { return m_eGPSFlag; }
            set { SetEnum(ref m_eGPSFlag, value); }
        }

        public double GPSLatitude
        {
            get { return m_dGPSLatitude; }
            set { SetDouble(ref m_dGPSLatitude, value); }
        }

        public double GPSLongitude
        {
            get { return m_dGPSLongitude; }
            set { SetDouble(ref m_dGPSLongitude, value); }
        }

        public float GPSAltitude
        {
            get { return m_rGPSAltitude; }
            set { SetSingle(ref m_rGPSAltitude, value); }
        }
        #endregion

        #region Protected Methods
        /// <summary>
        /// Writes the flag as its enum name string, then latitude and longitude as 8-byte doubles
        /// and altitude as a 4-byte float. DeserializeCommonPart reads them back in this order.
        /// </summary>
        protected override void SerializeCommonPart(BinaryWriter bw)
        {
            bw.Write(m_eGPSFlag.ToString());
            bw.Write(m_dGPSLatitude);
            bw.Write(m_dGPSLongitude);
            bw.Write(m_rGPSAltitude);
        }

        protected override void DeserializeCommonPart(BinaryReader br)
        {
            // Enum.Parse without an ignoreCase argument is case-sensitive and throws on a name
            // outside teNBM, the same rule the header readers get by passing false.
            m_eGPSFlag = (teNBM)Enum.Parse(typeof(teNBM), br.ReadString());
            m_dGPSLatitude = br.ReadDouble();
            m_dGPSLongitude = br.ReadDouble();
            m_rGPSAltitude = br.ReadSingle();
        }
        #endregion
    }
}
