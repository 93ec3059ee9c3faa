/*
 * Holds an RSS reading and an integer storing time for one sub-dataset and stores them as an
 * 8-byte record: a float followed by an Int32.
 */
using System;
using System.IO;

namespace Jalvanor.Datasets.NBM
{
    public class CSubDatasetS1 : CSubDataset
    {
        private float m_rRss;
        private int m_nStoringTime;
        
        public CSubDatasetS1()
            : base()
        { 
        }
        
        public CSubDatasetS1(BinaryReader SourceStream, int Version)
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

        public int StoringTime
        {
            set
            {
                SetInt32(ref m_nStoringTime, value);
            }
            get { return m_nStoringTime; }
        }

        protected override void SerializeSpecialPart(BinaryWriter bw)
        {
            bw.Write(m_rRss);
            bw.Write(m_nStoringTime);
        }

        /// <summary>
        /// Reads must follow the write order; the float and the int are both 4 bytes, so a swap
        /// would misread the bits without raising an exception.
        /// </summary>
        protected override void DeserializeSpecialPart(BinaryReader br)
        {
            m_rRss = br.ReadSingle();
            m_nStoringTime = br.ReadInt32();
        }
   }
}
