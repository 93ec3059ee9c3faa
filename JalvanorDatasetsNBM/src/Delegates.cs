/*
 * Declares the callback signatures for dataset change notifications; each receives the CDataset
 * that changed, and two also receive event arguments.
 */
using System;

namespace Jalvanor.Datasets.NBM
{
    #region Delegate

    // A delegate type for CDataset Notification
    public delegate void ImageChangedDelegate(CDataset Dataset, ImageChangedEventArgs e);
    public delegate void AddressChangedDelegate(CDataset Dataset);
    public delegate void TextCommentChangedDelegate(CDataset Dataset);
    public delegate void SubDatasetAddedDelegate(CDataset Dataset, SubDatasetAddedEventArgs e);

    #endregion
}
