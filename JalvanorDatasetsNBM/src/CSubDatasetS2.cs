/*
 * Holds the total RSS, its E and H components and an integer storing time for one sub-dataset,
 * serialized as a 16-byte record after the base part. Instances are built empty and filled through
 * the properties, or read straight from a stream with a format version.
 */
using System;
using System.IO;

namespace Jalvanor.Datasets.NBM
{
    public class CSubDatasetS2 : CSubDataset
    {
        private float m_rRss;
        private float m_rRssE;
        private float m_rRssH;
        private int m_nStoringTime;
        
        public CSubDatasetS2()
            : base()
        { 
        }
        
        /// <summary>
        /// The version goes in before DeserializeFromStream so the instance carries it during the
        /// read.
        /// </summary>
        public CSubDatasetS2(BinaryReader SourceStream, int Version)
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
            get{return m_rRss;}
        }
        public float RssE
        {
            set
            {
                SetSingle(ref m_rRssE, value);
            }
            get { return m_rRssE; }
        }
        public float RssH
        {
            set
            {
                SetSingle(ref m_rRssH, value);
            }
            get { return m_rRssH; }
        }

        public int StoringTime
        {
            set
            {
                SetInt32(ref m_nStoringTime, value);
            }
            get { return m_nStoringTime; }
        }

        /// <summary>
        /// Fixed order: Rss, RssE and RssH as 4-byte floats (12 bytes), then StoringTime as 4
        /// bytes, 16 bytes in total.
        /// </summary>
        protected override void SerializeSpecialPart(BinaryWriter bw)
        {
            bw.Write(m_rRss);
            bw.Write(m_rRssE);
            bw.Write(m_rRssH);
            bw.Write(m_nStoringTime);
        }

        protected override void DeserializeSpecialPart(BinaryReader br)
        {
            m_rRss = br.ReadSingle();
            m_rRssE = br.ReadSingle();
            m_rRssH = br.ReadSingle();
            m_nStoringTime = br.ReadInt32();
        }
    }
}
