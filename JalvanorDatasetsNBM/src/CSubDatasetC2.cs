/*
 * Holds three float readings, four teNBM flags and an integer storing time for one sub-dataset,
 * and writes and reads them as a fixed-order binary record after the base class's part. An
 * instance is either built empty with the default constructor and filled through the properties,
 * or built straight from a reader with a format version. SerializeSpecialPart and
 * DeserializeSpecialPart must list the fields in the same order, or every later field is misread.
 */
using Jalvanor.Constants.NBM;
using System;
using System.IO;

namespace Jalvanor.Datasets.NBM
{
    public class CSubDatasetC2 : CSubDataset
    {
        private float m_rRss;
        private float m_rRssE;
        private float m_rRssH;
        private teNBM m_eZeroingFlag;
        private teNBM m_eConditionFlag;
        private teNBM m_eConditionFlagE;
        private teNBM m_eConditionFlagH;
        private int m_nStoringTime;

        public CSubDatasetC2()
            : base()
        {
        }

        /// <summary>
        /// The version is stored before DeserializeFromStream runs, so it is already on the
        /// instance when the read takes place.
        /// </summary>
        public CSubDatasetC2(BinaryReader SourceStream, int Version)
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

        public teNBM ZeroingFlag
        {
            set
            {
                SetEnum(ref m_eZeroingFlag, value);
            }
            get { return m_eZeroingFlag; }
        }

        public teNBM ConditionFlag
        {
            set
            {
                SetEnum(ref m_eConditionFlag, value);
            }
            get { return m_eConditionFlag; }
        }
        public teNBM ConditionFlagE
        {
            set
            {
                SetEnum(ref m_eConditionFlagE, value);
            }
            get { return m_eConditionFlagE; }
        }
        public teNBM ConditionFlagH
        {
            set
            {
                SetEnum(ref m_eConditionFlagH, value);
            }
            get { return m_eConditionFlagH; }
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
        /// Layout is Rss, RssE and RssH as 4-byte floats, then the four flags as length-prefixed
        /// strings, then StoringTime as a 4-byte int; a flag of OFF takes 4 bytes (one length byte
        /// plus three characters), so the record length varies with the flag names.
        /// </summary>
        protected override void SerializeSpecialPart(BinaryWriter bw)
        {
            bw.Write(m_rRss);

            bw.Write(m_rRssE);
            bw.Write(m_rRssH);

            // Flags are stored by name, not number, so reordering teNBM members keeps stored data
            // readable but renaming one does not.
            bw.Write(m_eZeroingFlag.ToString());
            bw.Write(m_eConditionFlag.ToString());
            bw.Write(m_eConditionFlagE.ToString());
            bw.Write(m_eConditionFlagH.ToString());

            bw.Write(m_nStoringTime);
        }

        protected override void DeserializeSpecialPart(BinaryReader br)
        {
            m_rRss = br.ReadSingle();

            string sValue;

            m_rRssE = br.ReadSingle();
            m_rRssH = br.ReadSingle();

            sValue = br.ReadString();
            // Enum.Parse is case-sensitive here and throws ArgumentException when the stored name
            // matches no teNBM member.
            m_eZeroingFlag = (teNBM)Enum.Parse(typeof(teNBM), sValue);
            sValue = br.ReadString();
            m_eConditionFlag = (teNBM)Enum.Parse(typeof(teNBM), sValue);
            sValue = br.ReadString();
            m_eConditionFlagE = (teNBM)Enum.Parse(typeof(teNBM), sValue);
            sValue = br.ReadString();
            m_eConditionFlagH = (teNBM)Enum.Parse(typeof(teNBM), sValue);

            m_nStoringTime = br.ReadInt32();
        }
    }
}
