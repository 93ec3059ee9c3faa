using System;

namespace Jalvanor.Datasets.NBM
{
    /// <summary>
    /// Raised with CDataset.ImageChanged when an image was added to the dataset.
    /// </summary>
    public class ImageChangedEventArgs : EventArgs
    {
    }

    /// <summary>
    /// Argument of SubDatasetAddedDelegate.
    /// </summary>
    public class SubDatasetAddedEventArgs : EventArgs
    {
    }
}
