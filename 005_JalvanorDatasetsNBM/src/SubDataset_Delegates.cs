using Jalvanor.Constants;
using Jalvanor.Framework.Lib;
using Jalvanor.Framework.Types;
using System;

namespace Jalvanor.Datasets.NBM
{
    // A delegate type for CDataset Notification
    public delegate void TempValueChangedDelegate(EventArgs e);
}
