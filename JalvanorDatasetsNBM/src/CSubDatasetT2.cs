/*
 * Holds minimum, average and maximum readings for the total RSS and for its E and H components,
 * plus a zeroing flag, for one sub-dataset. The nine floats are stored in groups of three (total,
 * then E, then H), each group ordered min, avg, max, followed by the flag's name; the read method
 * walks the same sequence. Instances come empty from the default constructor and are filled
 * through the properties, or are read straight from a stream with a format version.
 */
using Jalvanor.Constants.NBM;
using System;
using System.IO;

namespace Jalvanor.Datasets.NBM
{
    public class CSubDatasetT2 : CSubDataset
    {
        private float m_rRssMin;
        private float m_rRssAvg;
        private float m_rRssMax;
        private float m_rRssEMin;
        private float m_rRssEAvg;
        private float m_rRssEMax;
        private float m_rRssHMin;
        private float m_rRssHAvg;
        private float m_rRssHMax;
        private teNBM m_eZeroingFlag;
        
        public CSubDatasetT2()
            : base()
        {
        }

        /// <summary>
        /// The version is set before the read so it is on the instance during
        /// DeserializeFromStream.
        /// </summary>
        public CSubDatasetT2(BinaryReader SourceStream, int Version)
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
            get {return m_rRssMin;}
        }

        public float RssAvg 
        {
            set
            {
                SetSingle(ref m_rRssAvg, value);
            }
            get{return m_rRssAvg;}
        }

        public float RssMax 
        {
            set
            {
                SetSingle(ref m_rRssMax, value);
            }
            get{return m_rRssMax;}
        }
        public float RssEMin
        {
            set
            {
                SetSingle(ref m_rRssEMin, value);
            }
            get { return m_rRssEMin; }
        }
        public float RssEAvg
        {
            set
            {
                SetSingle(ref m_rRssEAvg, value);
            }
            get { return m_rRssEAvg; }
        }
        public float RssEMax 
        {
            set
            {
                SetSingle(ref m_rRssEMax, value);
            }
            get { return m_rRssEMax; }
        }
        public float RssHMin
        {
            set
            {
                SetSingle(ref m_rRssHMin, value);
            }
            get { return m_rRssHMin; }
        }
        public float RssHAvg
        {
            set
            {
                SetSingle(ref m_rRssHAvg, value);
            }
            get { return m_rRssHAvg; }
        }
        public float RssHMax
        {
            set
            {
                SetSingle(ref m_rRssHMax, value);
            }
            get { return m_rRssHMax; }
        }

        public teNBM ZeroingFlag 
        {
            set
            {
                SetEnum(ref m_eZeroingFlag, value);
            }
            get{return m_eZeroingFlag;}
        }

        /// <summary>
        /// Nine floats give 36 bytes, then the flag follows as a length-prefixed string; with
        /// ZeroingFlag = NO that adds 3 bytes (one length byte, two characters), 39 in all.
        /// </summary>
        protected override void SerializeSpecialPart(BinaryWriter bw)
        {
            bw.Write(m_rRssMin);

            bw.Write(m_rRssAvg);

            bw.Write(m_rRssMax);

            bw.Write(m_rRssEMin);
            bw.Write(m_rRssEAvg);
            bw.Write(m_rRssEMax);
            bw.Write(m_rRssHMin);
            bw.Write(m_rRssHAvg);
            bw.Write(m_rRssHMax);

            bw.Write(m_eZeroingFlag.ToString());

        }

        /// <summary>
        /// Any change to the write order has to be mirrored here; the floats carry no tags, so a
        /// mismatch misassigns values rather than failing.
        /// </summary>
        protected override void DeserializeSpecialPart(BinaryReader br)
        {
            m_rRssMin = br.ReadSingle();

            m_rRssAvg = br.ReadSingle();

            m_rRssMax = br.ReadSingle();

            m_rRssEMin = br.ReadSingle();
            m_rRssEAvg = br.ReadSingle();
            m_rRssEMax = br.ReadSingle();
            m_rRssHMin = br.ReadSingle();
            m_rRssHAvg = br.ReadSingle();
            m_rRssHMax = br.ReadSingle();

            // Enum.Parse is case-sensitive here and throws ArgumentException for a name that is no
            // teNBM member.
            m_eZeroingFlag = (teNBM)Enum.Parse(typeof(teNBM), br.ReadString());
        }
    }
}
