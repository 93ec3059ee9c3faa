using System;
using System.IO;
using Jalvanor.Constants.NBM;

namespace Jalvanor.Datasets.NBM
{
    /// <summary>
    /// Common base of the dataset headers and the sub-datasets: the property setters and the
    /// stream layout, which is the common part followed by the special part.
    /// </summary>
    public abstract class CDatasetHeaderSubBase
    {
        #region Protected Constructors
        protected CDatasetHeaderSubBase()
        {
        }
        #endregion

        #region Public Methods
        /// <summary>
        /// Writes the common part, then the special part, as DeserializeFromStream reads them.
        /// </summary>
        public void SerializeToStream(BinaryWriter bw)
        {
            SerializeCommonPart(bw);
            SerializeSpecialPart(bw);
        }
        #endregion

        #region Protected Methods
        /// <summary>
        /// The common part comes first, because special parts may depend on the Version it reads.
        /// </summary>
        protected void DeserializeFromStream(BinaryReader br)
        {
            DeserializeCommonPart(br);
            DeserializeSpecialPart(br);
        }

        protected void SetString(ref string Field, string Value) { Field = Value; }
        protected void SetDateTime(ref DateTime Field, DateTime Value) { Field = Value; }
        protected void SetTimeSpan(ref TimeSpan Field, TimeSpan Value) { Field = Value; }
        protected void SetEnum(ref teNBM Field, teNBM Value) { Field = Value; }
        protected void SetDouble(ref double Field, double Value) { Field = Value; }
        protected void SetSingle(ref float Field, float Value) { Field = Value; }
        protected void SetInt32(ref int Field, int Value) { Field = Value; }

        protected abstract void SerializeCommonPart(BinaryWriter bw);
        protected abstract void DeserializeCommonPart(BinaryReader br);
        protected abstract void SerializeSpecialPart(BinaryWriter bw);
        protected abstract void DeserializeSpecialPart(BinaryReader br);
        #endregion
    }
}
