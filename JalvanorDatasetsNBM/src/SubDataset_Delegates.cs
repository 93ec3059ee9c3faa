using Jalvanor.Constants;
using System;

namespace Jalvanor.Datasets.NBM
{
    // A delegate type for the CDatasetHeader Temp value notifications
    public delegate void TempValueChangedDelegate(EventArgs e);
}
