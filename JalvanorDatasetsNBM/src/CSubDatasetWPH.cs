/*
 * Holds a maximum RSS and an overdriven flag for one sub-dataset, stored as a 4-byte float
 * followed by the flag's name as a length-prefixed string.
 */
using Jalvanor.Constants.NBM;
using System;
using System.IO;

namespace Jalvanor.Datasets.NBM
{
    public class CSubDatasetWPH : CSubDataset
    {
        private float m_rRssMax;
        private teNBM m_eSubOverdrivenMax;
        
        public CSubDatasetWPH()
            : base()
        {
        }

        public CSubDatasetWPH(BinaryReader SourceStream, int Version)
        {
            m_nVersion = Version;
            DeserializeFromStream(SourceStream);
        }

        public float RssMax
        {
            set
            {
                SetSingle(ref m_rRssMax, value);
            }
            get{return m_rRssMax;}
        }
        public teNBM OverdrivenMax
        {
            set
            {
                SetEnum(ref m_eSubOverdrivenMax, value);
            }
            get { return m_eSubOverdrivenMax; }
        }
        protected override void SerializeSpecialPart(BinaryWriter bw)
        {
            bw.Write(m_rRssMax);

            // Writing the name rather than the number ties stored data to teNBM member names;
            // Enum.Parse below throws ArgumentException on a name it cannot match.
            bw.Write(m_eSubOverdrivenMax.ToString());
        }

        protected override void DeserializeSpecialPart(BinaryReader br)
        {
            m_rRssMax = br.ReadSingle();
            m_eSubOverdrivenMax = (teNBM)Enum.Parse(typeof(teNBM), br.ReadString());
        }
    }
}
