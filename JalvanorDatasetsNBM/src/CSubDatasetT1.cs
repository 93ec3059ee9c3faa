/*
 * Holds a minimum, average and maximum RSS and a zeroing flag for one sub-dataset, and stores them
 * as a binary record: three 4-byte floats followed by the flag's name as a length-prefixed string.
 */
using Jalvanor.Constants.NBM;
using System;
using System.IO;

namespace Jalvanor.Datasets.NBM
{
    public class CSubDatasetT1 : CSubDataset
    {
        private float m_rRssMin;
        private float m_rRssAvg;
        private float m_rRssMax;
        private teNBM m_eZeroingFlag;

        public CSubDatasetT1()
            : base()
        {
        }

        public CSubDatasetT1(BinaryReader SourceStream, int Version)
        {
            m_nVersion = Version;
            DeserializeFromStream(SourceStream);
        }

        public float RssMin
        {
            set
            {
                SetSingle(ref m_rRssMin, value);
            }
            get { return m_rRssMin; }
        }

        public float RssAvg
        {
            set
            {
                SetSingle(ref m_rRssAvg, value);
            }
            get { return m_rRssAvg; }
        }

        public float RssMax
        {
            set
            {
                SetSingle(ref m_rRssMax, value);
            }
            get { return m_rRssMax; }
        }

        public teNBM ZeroingFlag
        {
            set
            {
                SetEnum(ref m_eZeroingFlag, value);
            }
            get { return m_eZeroingFlag; }
        }

        /// <summary>
        /// The flag is written by name, so ZERO adds 5 bytes (one length byte and four characters)
        /// to the 12 float bytes, 17 in total.
        /// </summary>
        protected override void SerializeSpecialPart(BinaryWriter bw)
        {
            bw.Write(m_rRssMin);

            bw.Write(m_rRssAvg);

            bw.Write(m_rRssMax);

            bw.Write(m_eZeroingFlag.ToString());
        }

        protected override void DeserializeSpecialPart(BinaryReader br)
        {
            m_rRssMin = br.ReadSingle();

            m_rRssAvg = br.ReadSingle();

            m_rRssMax = br.ReadSingle();

            // Enum.Parse throws ArgumentException if the read name is no teNBM member, with the
            // three floats already assigned by then.
            m_eZeroingFlag = (teNBM)Enum.Parse(typeof(teNBM), br.ReadString());
        }
    }
}
