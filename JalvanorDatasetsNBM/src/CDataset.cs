using System;
using System.Collections.Generic;
using System.IO;
using System.Security.Cryptography;
using Jalvanor.Constants.NBM;

namespace Jalvanor.Datasets.NBM
{
    /// <summary>
    /// One dataset: its header, its sub-datasets (records) and what the user attaches to it
    /// (text comment, address, voice comment, images).
    /// </summary>
    public class CDataset
    {
        #region Private Variables
        private CDatasetHeader m_DatasetHeader;
        private List<CSubDataset> m_lstSubDatasets;
        private int m_nIndex;
        private string m_strAddress = String.Empty;
        private string m_strTextComment = String.Empty;
        private MemoryStream m_VoiceComment;
        private List<byte[]> m_lstImages = new List<byte[]>();
        #endregion

        #region Public Events
        public event AddressChangedDelegate AddressChanged;
        public event TextCommentChangedDelegate TextCommentChanged;
        public event ImageChangedDelegate ImageChanged;
        #endregion

        #region Constructors
        public CDataset(CDatasetHeader DatasetHeader, List<CSubDataset> SubDatasets)
        {
            m_DatasetHeader = DatasetHeader;
            m_lstSubDatasets = SubDatasets;
        }
        #endregion

        #region Public Properties
        public CDatasetHeader DatasetHeader
        {
            get { return m_DatasetHeader; }
        }

        public List<CSubDataset> SubDatasets
        {
            get { return m_lstSubDatasets; }
        }

        public int CountSubDataset
        {
            get { return m_lstSubDatasets.Count; }
        }

        /// <summary>
        /// 0-based slot of the dataset in the device memory, set by OverwriteIndex.
        /// </summary>
        public int Index
        {
            get { return m_nIndex; }
        }

        public string Address
        {
            get { return m_strAddress; }
            set
            {
                if (m_strAddress == value)
                    return;
                m_strAddress = value;
                if (AddressChanged != null)
                    AddressChanged(this);
            }
        }

        public string TextComment
        {
            get { return m_strTextComment; }
            set
            {
                if (m_strTextComment == value)
                    return;
                m_strTextComment = value;
                if (TextCommentChanged != null)
                    TextCommentChanged(this);
            }
        }

        /// <summary>
        /// The voice comment as a WAV stream, null if the dataset has none.
        /// </summary>
        public MemoryStream VoiceComment
        {
            get { return m_VoiceComment; }
            set { m_VoiceComment = value; }
        }

        /// <summary>
        /// The attached images, each as the bytes of its image file.
        /// </summary>
        public IList<byte[]> Images
        {
            get { return m_lstImages.AsReadOnly(); }
        }

        public bool HasImages
        {
            get { return m_lstImages.Count > 0; }
        }

        /// <summary>
        /// MD5 over the header and the sub-datasets as hex string: the same device dataset read
        /// twice gives the same hash, whatever was attached to it.
        /// </summary>
        public string MD5Hash128Bit
        {
            get
            {
                MemoryStream ms = new MemoryStream();
                WriteContent(new BinaryWriter(ms));
                using (MD5 md5 = MD5.Create())
                    return BitConverter.ToString(md5.ComputeHash(ms.ToArray())).Replace("-", "");
            }
        }
        #endregion

        #region Public Methods
        public void AddImage(byte[] ImageFile)
        {
            m_lstImages.Add(ImageFile);
            if (ImageChanged != null)
                ImageChanged(this, new ImageChangedEventArgs());
        }

        /// <summary>
        /// Count of sub-datasets that a dataset of the given type announced with RawCount holds.
        /// </summary>
        public static int GetCountSubDatasets(int RawCount, teNBM DatasetType)
        {
            return RawCount;
        }

        /// <summary>
        /// Sets the 0-based slot of Dataset and returns it.
        /// </summary>
        public static CDataset OverwriteIndex(CDataset Dataset, int Index)
        {
            Dataset.m_nIndex = Index;
            return Dataset;
        }

        /// <summary>
        /// Writes the dataset: header type name, header, count and sub-datasets, then text
        /// comment, address, voice comment (length, -1 for none, and bytes) and images.
        /// </summary>
        public void WriteToStream(BinaryWriter bw)
        {
            WriteContent(bw);
            bw.Write(m_strTextComment);
            bw.Write(m_strAddress);
            if (m_VoiceComment == null)
                bw.Write(-1);
            else
            {
                byte[] abVoice = m_VoiceComment.ToArray();
                bw.Write(abVoice.Length);
                bw.Write(abVoice);
            }
            bw.Write(m_lstImages.Count);
            foreach (byte[] abImage in m_lstImages)
            {
                bw.Write(abImage.Length);
                bw.Write(abImage);
            }
        }

        /// <summary>
        /// Reads a dataset written by WriteToStream; sub-datasets are created as the type the
        /// header allows, with the header's version.
        /// </summary>
        public static CDataset ReadFromStream(BinaryReader br)
        {
            teNBM eType = (teNBM)Enum.Parse(typeof(teNBM), br.ReadString());
            CDatasetHeader dsh = CDatasetHeader.NewDatasetHeader(eType, br);
            if (dsh == null)
                throw new InvalidDataException("Dataset header of type " + eType + " not readable");
            int nCount = br.ReadInt32();
            List<CSubDataset> lstSubs = new List<CSubDataset>(nCount);
            for (int i = 0; i < nCount; i++)
                lstSubs.Add((CSubDataset)Activator.CreateInstance(dsh.AllowedDatasetFineType, br, dsh.Version));
            CDataset ds = new CDataset(dsh, lstSubs);
            ds.m_strTextComment = br.ReadString();
            ds.m_strAddress = br.ReadString();
            int nLength = br.ReadInt32();
            if (nLength >= 0)
                ds.m_VoiceComment = new MemoryStream(br.ReadBytes(nLength));
            int nImages = br.ReadInt32();
            for (int i = 0; i < nImages; i++)
                ds.m_lstImages.Add(br.ReadBytes(br.ReadInt32()));
            return ds;
        }
        #endregion

        #region Private Methods
        private void WriteContent(BinaryWriter bw)
        {
            bw.Write(m_DatasetHeader.DatasetType.ToString());
            m_DatasetHeader.SerializeToStream(bw);
            bw.Write(m_lstSubDatasets.Count);
            foreach (CSubDataset sds in m_lstSubDatasets)
                sds.SerializeToStream(bw);
            bw.Flush();
        }
        #endregion
    }
}
