using Jalvanor.Constants;
using System;

namespace Jalvanor.Datasets.NBM
{
    // A delegate type for CDataset Notification
    public delegate void TempValueChangedDelegate(EventArgs e);
}
