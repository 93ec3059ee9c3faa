/*
 * Holds an RSS value and a peak frequency for one sub-dataset and stores them as an 8-byte record,
 * Rss first then PeakFreq, written and read in the same order.
 */
using System;
using System.IO;

namespace Jalvanor.Datasets.NBM
{
    public class CSubDatasetLFT : CSubDataset
    {
        private float m_rRss;
        private float m_rPeakFreq;

        public CSubDatasetLFT()
            : base()
        { 
        }
        
        public CSubDatasetLFT(BinaryReader SourceStream, int Version)
        {
            m_nVersion = Version;
            DeserializeFromStream(SourceStream);
        }

        public float Rss
        {
            set
            {
                SetSingle(ref m_rRss, value);
            }
            get { return m_rRss; }
        }

        public float PeakFreq
        {
            set
            {
                SetSingle(ref m_rPeakFreq, value);
            }
            get { return m_rPeakFreq; }
        }

        protected override void SerializeSpecialPart(BinaryWriter bw)
        {
            bw.Write(m_rRss);
            bw.Write(m_rPeakFreq);
        }

        /// <summary>
        /// Swapping these two reads against the write order would exchange the values without any
        /// error, since both are 4-byte floats.
        /// </summary>
        protected override void DeserializeSpecialPart(BinaryReader br)
        {
            m_rRss = br.ReadSingle();
            m_rPeakFreq = br.ReadSingle();
        }
    }
}
