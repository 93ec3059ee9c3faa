/*
 * Holds one history entry: a timestamp and, for the E and H channels each, an overload flag with
 * minimum, average and maximum readings, stored as a binary record after the base part. The record
 * is either built empty and filled through the properties or read straight from a stream with a
 * format version. Writing and reading keep the same field order, with the E channel before the H
 * channel.
 */
using Jalvanor.Constants.NBM;
using System;
using System.IO;

namespace Jalvanor.Datasets.NBM
{
    public class CSubDatasetHST_RM2 : CSubDataset
    {
        private DateTime m_timestamp;
        private teNBM m_overloadE;
        private float m_rRssE_Min;
        private float m_rRssE_Avg;
        private float m_rRssE_Max;
        private teNBM m_overloadH;
        private float m_rRssH_Min;
        private float m_rRssH_Avg;
        private float m_rRssH_Max;

        public CSubDatasetHST_RM2()
            : base()
        {
        }

        /// <summary>
        /// The version is set ahead of the read so it is in place when DeserializeFromStream runs.
        /// </summary>
        public CSubDatasetHST_RM2(BinaryReader SourceStream, int Version)
        {
            m_nVersion = Version;
            DeserializeFromStream(SourceStream);
        }

        public DateTime TimeStamp
        {
            set
            {
                SetDateTime(ref m_timestamp, value);
            }
            get{return(m_timestamp);}
        }
        public teNBM OverloadE
        {
            set
            {
                SetEnum(ref m_overloadE, value);
            }
            get { return m_overloadE; }
        }
        public float RssE_Min
        {
            set
            {
                SetSingle(ref m_rRssE_Min, value);
            }
            get { return m_rRssE_Min; }
        }
        public float RssE_Avg
        {
            set
            {
                SetSingle(ref m_rRssE_Avg, value);
            }
            get { return m_rRssE_Avg; }
        }
        public float RssE_Max
        {
            set
            {
                SetSingle(ref m_rRssE_Max, value);
            }
            get { return m_rRssE_Max; }
        }

        public teNBM OverloadH
        {
            set
            {
                SetEnum(ref m_overloadH, value);
            }
            get { return m_overloadH; }
        }
        public float RssH_Min
        {
            set
            {
                SetSingle(ref m_rRssH_Min, value);
            }
            get { return m_rRssH_Min; }
        }
        public float RssH_Avg
        {
            set
            {
                SetSingle(ref m_rRssH_Avg, value);
            }
            get { return m_rRssH_Avg; }
        }
        public float RssH_Max
        {
            set
            {
                SetSingle(ref m_rRssH_Max, value);
            }
            get { return m_rRssH_Max; }
        }

        protected override void SerializeSpecialPart(BinaryWriter bw)
        {
            // ToBinary packs the ticks and the DateTimeKind into one 8-byte Int64; a Local value
            // comes back from FromBinary converted to the reading machine's time zone.
            bw.Write(m_timestamp.ToBinary());
            // Enum.GetName returns null for a value that is no defined teNBM member, and
            // BinaryWriter.Write then throws ArgumentNullException, so only named flags can be
            // written.
            bw.Write(Enum.GetName(typeof(teNBM), m_overloadE));
            bw.Write(m_rRssE_Min);
            bw.Write(m_rRssE_Avg);
            bw.Write(m_rRssE_Max);
            bw.Write(Enum.GetName(typeof(teNBM), m_overloadH));
            bw.Write(m_rRssH_Min);
            bw.Write(m_rRssH_Avg);
            bw.Write(m_rRssH_Max);
        }

        protected override void DeserializeSpecialPart(BinaryReader br)
        {
            // Read order mirrors SerializeSpecialPart exactly: 8 bytes, a string, 12 bytes, a
            // string, 12 bytes; a mismatch shifts every later field.
            m_timestamp = DateTime.FromBinary(br.ReadInt64());

            string sValue;
            sValue = br.ReadString();
            m_overloadE = (teNBM)Enum.Parse(typeof(teNBM), sValue);
            m_rRssE_Min = br.ReadSingle();
            m_rRssE_Avg = br.ReadSingle();
            m_rRssE_Max = br.ReadSingle();
            sValue = br.ReadString();
            m_overloadH = (teNBM)Enum.Parse(typeof(teNBM), sValue);
            m_rRssH_Min = br.ReadSingle();
            m_rRssH_Avg = br.ReadSingle();
            m_rRssH_Max = br.ReadSingle();
        }
    }
}
