Imports System.IO
Imports Jalvanor.Constants
Imports Jalvanor.Constants.NBM
Imports Jalvanor.CYTANIX
Imports Jalvanor.Datasets.NBM
Imports Xunit

' Windows Forms under Mono takes one message loop at a time: the tests (the start, the export's progress box) run one by one.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Open in Word through the Word stand-in: the document file it writes when Word is made visible.
''' </summary>
Public Class WordExportTests

    ''' <summary>
    ''' xUnit builds a new instance for each fact, so the default dictionary is created before every
    ''' test.
    ''' </summary>
    Public Sub New()
        CDictionary.CreateDefaultDictionary()
    End Sub

    ''' <summary>
    ''' Sub-datasets are 30 seconds apart from the storing time and differ only in RssE_Avg = 10 +
    ''' i, so Count 3 gives averages 10, 11 and 12.
    ''' </summary>
    Private Shared Function Rm2History(Serial As String, Comment As String, Count As Integer) As CDataset
        Dim dsh As New CDatasetHeaderHST_RM2()
        dsh.DatasetFineType = teNBM.R1
        dsh.DeviceProductName = "RADMAN2" : dsh.PartNumber = "2280/01" : dsh.DeviceSerialNumber = Serial
        dsh.StandardName = "ICNIRP, 1998" : dsh.AutoZeroInterval = "" : dsh.DeviceType = EnumDeviceTypes.XT
        dsh.SampleRate = 1 : dsh.AvgTime = 30 : dsh.HistoryTimeScale = 60 : dsh.Unit = teNBM.Nbm_V2_m2 : dsh.FirstDisplayUnit = teNBM.Nbm_V2_m2 : dsh.ProbeEmaxA = 20
        dsh.StoringDateTime = New DateTime(2021, 3, 5, 14, 7, 30)
        Dim Subs As New List(Of CSubDataset)
        For i As Integer = 0 To Count - 1
            Subs.Add(New CSubDatasetHST_RM2 With {.TimeStamp = dsh.StoringDateTime.AddSeconds(30 * i), .OverloadE = teNBM.OVL_Not_Loaded,
                     .OverloadH = teNBM.OVL_Not_Loaded, .RssE_Min = 5, .RssE_Avg = 10 + i, .RssE_Max = 15, .RssH_Min = 0.5, .RssH_Avg = 1, .RssH_Max = 1.5})
        Next
        Return New CDataset(dsh, Subs) With {.TextComment = Comment, .Address = "Main St 1"}
    End Function

    ''' <summary>Runs the export of the datasets (as the Device Memory getter hands them out) and returns the file's text.</summary>
    Private Shared Function Export(ParamArray Datasets() As CDataset) As String
        ' A fresh random directory per export keeps a Document1.txt from another test from being
        ' read.
        Dim Dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(Dir)
        ' The environment variable names the directory in which the export's document file
        ' appears; the read at the end looks there.
        Environment.SetEnvironmentVariable("OFFICE_STANDIN_DIR", Dir)
        Dim Index As Integer
        ' The getter rewinds when Reset is True, then hands out one dataset per call after
        ' resetting its temp values and setting 100% zoom. With two datasets the calls return
        ' First, Second, then Nothing.
        CWord.OpenDatasetsInWord(Function(Reset As Boolean)
                                     If Reset Then Index = 0
                                     If Index = Datasets.Length Then Return Nothing
                                     CValuesChartHelpers.ResetTempValues(Datasets(Index).DatasetHeader)
                                     CValuesChartHelpers.AssignDatasetZoom100Percent(Datasets(Index))
                                     Index += 1
                                     Return Datasets(Index - 1)
                                 End Function)
        Return File.ReadAllText(Path.Combine(Dir, "Document1.txt"))
    End Function

    ''' <summary>A row as the Word table writes it: tab-separated, a space after columns 1, 2 and 6.</summary>
    Private Shared Function Row(Values() As String) As String
        ' Only zero-based positions 1, 2 and 6 get a trailing space: {"a","b","c"} becomes "a",
        ' tab, "b ", tab, "c " and a line feed, with no tab after the last value.
        Return String.Join(vbTab, Values.Select(Function(v, i) If(i = 1 Or i = 2 Or i = 6, v + " ", v)).ToArray()) + vbLf
    End Function

    <Fact>
    Public Sub TwoDatasetsGiveTheInstrumentSectionAndBothValuesTables()
        ' Different serials, comments and row counts (3 and 2) let each dataset's section and
        ' table be told apart.
        Dim First As CDataset = Rm2History("A-0001", "kitchen", 3), Second As CDataset = Rm2History("A-0002", "garden", 2)

        Dim Text As String = Export(First, Second)

        Assert.Contains("| Personal Monitor |  |  |" & vbLf & "| Model:" & vbTab & "RadMan 2XT / S/N:" & vbTab & "A-0001 | ICNIRP, 1998 / P/N:" & vbTab & "2280/01 |  |", Text)
        Assert.Contains("| Comment |" & vbLf & "| garden /  |", Text)
        ' Splitting on "Instrument" plus a line feed yields one more piece than there are matches,
        ' so subtracting one counts the sections: one per dataset.
        Assert.Equal(2, Text.Split({"Instrument" & vbLf}, StringSplitOptions.None).Length - 1)
        For Each ds As CDataset In {First, Second}
            Dim dsh As CDatasetHeaderHST_RM2 = ds.DatasetHeader
            Dim Status()() As Byte = Nothing
            ' The expected table is rebuilt from CValuesHelpers: the caption, an empty line, the
            ' tab-joined column captions, then one Row per sub-dataset.
            Dim Values()() As String = CValuesHelpers.GetColumnValueStringsHST(dsh, ds.SubDatasets, Status, False)
            Dim Table As String = CValuesHelpers.GetTableCaptionHST(dsh, ds.CountSubDataset) & vbLf & vbLf &
                String.Join(vbTab, CValuesHelpers.GetColumnCaptionStringsHST(dsh, False)) & vbLf & String.Concat(Values.Select(AddressOf Row))
            Assert.Contains("Measured Values" & vbLf & Table, Text)
        Next
    End Sub

    <Fact>
    Public Sub ValuesTableRepeatsItsCaptionsOnANewPage()
        ' Sixty sub-datasets are enough rows for the values table to run onto a second page.
        Dim Text As String = Export(Rm2History("A-0001", "kitchen", 60))

        ' Counting "Index" plus a tab this way finds the caption row twice, once per page.
        Assert.Equal(2, Text.Split({"Index" & vbTab}, StringSplitOptions.None).Length - 1)
    End Sub

End Class
