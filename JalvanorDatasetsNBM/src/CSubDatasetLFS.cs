/*
 * Keeps a single spectrum float for one sub-dataset and stores it as a 4-byte record after the
 * base part, with the instance built empty or read straight from a stream with a version.
 */
using System;
using System.IO;

namespace Jalvanor.Datasets.NBM
{
    public class CSubDatasetLFS : CSubDataset
    {
        private float m_rSpectrum;

        public CSubDatasetLFS()
            : base()
        { 
        }
        
        /// <summary>
        /// The version is set first, ahead of the stream read.
        /// </summary>
        public CSubDatasetLFS(BinaryReader SourceStream, int Version)
        {
            m_nVersion = Version;
            DeserializeFromStream(SourceStream);
        }

        public float Spectrum
        {
            set
            {
                SetSingle(ref m_rSpectrum, value);
            }
            get { return m_rSpectrum; }
        }

        protected override void SerializeSpecialPart(BinaryWriter bw)
        {
            bw.Write(m_rSpectrum);
        }

        protected override void DeserializeSpecialPart(BinaryReader br)
        {
            m_rSpectrum = br.ReadSingle();
        }
    }
}
