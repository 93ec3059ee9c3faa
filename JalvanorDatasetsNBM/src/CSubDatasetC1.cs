/*
 * Holds one float value, two teNBM flags and an Int32 storing time, and writes and reads them as
 * one fixed binary sequence through the two overrides; the reading constructor fills the record
 * straight from a stream.
 */
using System;
using System.IO;
using Jalvanor.Constants.NBM;

namespace Jalvanor.Datasets.NBM
{
    /// <summary>
    /// Conditional record with one value, its zeroing and condition flags and a storing time.
    /// </summary>
    public class CSubDatasetC1 : CSubDataset
    {
        private float m_rRss;
        private teNBM m_eZeroingFlag;
        private teNBM m_eConditionFlag;
        private int m_nStoringTime;

        public CSubDatasetC1()
            : base()
        {
        }

        public CSubDatasetC1(BinaryReader SourceStream, int Version)
        {
            // The version is stored before DeserializeFromStream runs, so the read that follows
            // sees the given value.
            m_nVersion = Version;
            DeserializeFromStream(SourceStream);
        }

        public float Rss
        {
            set { SetSingle(ref m_rRss, value); }
            get { return m_rRss; }
        }

        public teNBM ZeroingFlag
        {
            set { SetEnum(ref m_eZeroingFlag, value); }
            get { return m_eZeroingFlag; }
        }

        public teNBM ConditionFlag
        {
            set { SetEnum(ref m_eConditionFlag, value); }
            get { return m_eConditionFlag; }
        }

        public int StoringTime
        {
            set { SetInt32(ref m_nStoringTime, value); }
            get { return m_nStoringTime; }
        }

        /// <summary>
        /// Float, two flag names, Int32; order must match the reader.
        /// </summary>
        protected override void SerializeSpecialPart(BinaryWriter bw)
        {
            bw.Write(m_rRss);
            // Flags go out as member names in BinaryWriter's length-prefixed strings, so renaming
            // a teNBM member makes stored records unreadable, while reordering members does not.
            bw.Write(m_eZeroingFlag.ToString());
            bw.Write(m_eConditionFlag.ToString());
            bw.Write(m_nStoringTime);
        }

        protected override void DeserializeSpecialPart(BinaryReader br)
        {
            m_rRss = br.ReadSingle();
            // Enum.Parse throws ArgumentException when the stored name is not a teNBM member, and
            // the fields after it stay unread.
            m_eZeroingFlag = (teNBM)Enum.Parse(typeof(teNBM), br.ReadString());
            m_eConditionFlag = (teNBM)Enum.Parse(typeof(teNBM), br.ReadString());
            m_nStoringTime = br.ReadInt32();
        }
    }
}
