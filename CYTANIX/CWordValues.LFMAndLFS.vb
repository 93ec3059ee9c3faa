' Writes LFM and LFS data sets into a Word document through late-bound Word objects, always
' working on the document's last paragraph. Each method gets caption strings, per-column value
' strings and colour bytes from CValuesHelpers. It then makes the last paragraph bold and adds tab
' stops so that the tab-separated columns line up. Finally it hands the strings to the class's
' column helpers, which write the table text. LFS also writes an optional red zoomed note and a
' grey table caption, and its tab layout depends on a GPS-altitude flag that comes back from the
' caption call.
Imports Jalvanor.GUI.Grid
Imports Jalvanor.GUI.Chart
Imports Jalvanor.Measure
Imports Jalvanor.GUI
Imports Jalvanor.GUI.DataView
Imports Jalvanor.GUI.Enums
Imports Jalvanor.Language
Imports Jalvanor.NBM
Imports Jalvanor.NBM.Language
Imports Jalvanor.Datasets.NBM
Imports Jalvanor.Measure.Base
Imports Jalvanor.Datasets.Base
Imports Jalvanor.GUI.Enums.Measure.Abbreviation
Imports Jalvanor.Tools
Imports Jalvanor.Tools.Log
Imports Jalvanor.Language.GUIShared
Imports Jalvanor.Datasets
Imports Jalvanor
Imports Jalvanor.Devices.DeviceInstrument.Devices
Imports Word = Microsoft.Office.Interop.Word

Partial Friend Class CWordValues
    Inherits CWordBase

#Region "Member functions"

    ''' <summary>
    ''' Write an LFM data set to the word document.
    ''' </summary>
    ''' <param name="Dataset">Data set to be written to the word document</param>
    ''' <param name="objApp"></param>
    ''' <param name="objDoc"></param>
    ''' <remarks></remarks>
    Private Sub ValuesLFM(ByRef Dataset As CDataset, ByRef objApp As Object, ByRef objDoc As Object)
        'Fill value table
        'EMC1,EMC8-12            Value[0..8]
        'DMA1,DMA2               Value[0..2]
        'E1,E9,E13,E14..18       Value[0]
        'E2..7                   Value[0..5]
        'PSM                     GetPulseDescriptionTemplate(CPulseSettings.Voltage | CPulseSettings.Frequency | CPulseSettings.PulseWidth)
        Dim DatasetHeader As CDatasetHeaderLFM = Dataset.DatasetHeader
        Dim ColumnCaptionSets As String()
        Dim ColumnValueSets As String()()
        ' This starts as Nothing and goes to GetColumnValueStringsLFM together with the header,
        ' and whatever it holds afterwards is given to ColumnValuesHelper as the value colours.
        Dim ColValueColors()() As Byte = Nothing
        '
        'main table
        '
        ColumnCaptionSets = CValuesHelpers.GetColumnCaptionStringsLFM(DatasetHeader)
        ColumnValueSets = CValuesHelpers.GetColumnValueStringsLFM(DatasetHeader, ColValueColors)
        ' Word paragraph collections are 1-based, so the count is the index of the last paragraph,
        ' which is where the table is appended.
        Dim ParaIndex As Integer = objDoc.Paragraphs.Count()
        Dim objRange As Object
        objRange = objDoc.Paragraphs(ParaIndex).Range()

        ' Bold is set before the helpers write, so the caption and value text take it up.
        objRange.Font.Bold = True
        With objRange.ParagraphFormat
            Dim TabPos As Single
            ' This adds five right-aligned stops, at 4.4, 6.9, 9.4, 11.9 and 14.4 cm, converted to
            ' points by Word, so that each value column ends on the same edge.
            TabPos = objApp.CentimetersToPoints(4.4)
            .TabStops.Add(Position:=TabPos, Alignment:=Word.WdTabAlignment.wdAlignTabRight)
            TabPos += objApp.CentimetersToPoints(2.5)
            .TabStops.Add(Position:=TabPos, Alignment:=Word.WdTabAlignment.wdAlignTabRight)
            TabPos += objApp.CentimetersToPoints(2.5)
            .TabStops.Add(Position:=TabPos, Alignment:=Word.WdTabAlignment.wdAlignTabRight)
            TabPos += objApp.CentimetersToPoints(2.5)
            .TabStops.Add(Position:=TabPos, Alignment:=Word.WdTabAlignment.wdAlignTabRight)
            TabPos += objApp.CentimetersToPoints(2.5)
            .TabStops.Add(Position:=TabPos, Alignment:=Word.WdTabAlignment.wdAlignTabRight)
        End With

        Me.ColumnCaptionsHelper(objDoc, ColumnCaptionSets, False, False)
        Me.ColumnValuesHelper(objDoc, ColumnValueSets, False, False, Dataset.CountSubDataset, ColValueColors, 1)
    End Sub

    ''' <summary>
    ''' Write an LFS data set to the word document.
    ''' </summary>
    ''' <param name="Dataset">Data set to be written to the word document</param>
    ''' <param name="objApp"></param>
    ''' <param name="objDoc"></param>
    ''' <remarks></remarks>
    Private Sub ValuesLFS(ByRef Dataset As CDataset, ByRef objApp As Object, ByRef objDoc As Object)
        Dim DatasetHeader As CDatasetHeaderLFS = DirectCast(Dataset.DatasetHeader, CDatasetHeaderLFS)
        Dim ColumnCaptionSets() As String
        Dim ColumnValueSets()() As String
        Dim ColorSets()() As Byte = Nothing
        Dim ParaIndex As Integer
        Dim ColumnHasGPSAltitude As Boolean

        ' The flag starts False, and the caption call receives it. Its value afterwards is passed
        ' to the value call and chooses the tab layout and the helper arguments below.
        ColumnHasGPSAltitude = False

        ColumnCaptionSets = CValuesHelpers.GetColumnCaptionStringsLFS(DatasetHeader, ColumnHasGPSAltitude)
        ColumnValueSets = CValuesHelpers.GetColumnValueStringsLFS(DatasetHeader, Dataset.SubDatasets, ColorSets, ColumnHasGPSAltitude)

        '
        'main table
        '

        ParaIndex = objDoc.Paragraphs.Count()
        objDoc.Paragraphs(ParaIndex).Range.Font.Bold = True
        ' When the header is temporarily zoomed, a red note goes in its own paragraph. The index
        ' is then moved on by one, so that the caption is written after the note and not into it.
        If DatasetHeader.TempZoomed Then
            With objDoc.Paragraphs(ParaIndex).Range
                .Font.Color = Word.WdColor.wdColorRed
                .InsertAfter(CDictionary.GetDictionaryEntry("labelDSZoomed"))
                .InsertParagraphAfter()
            End With
            ParaIndex += 1
        End If
        ' The caption is grey. Its two paragraph marks end the caption and leave an empty
        ' paragraph before the table.
        With objDoc.Paragraphs(ParaIndex).Range
            .Font.Color = Word.WdColor.wdColorGray40
            .InsertAfter(CValuesHelpers.GetTableCaptionLFS(DatasetHeader, Dataset.SubDatasets.Count))
            .InsertParagraphAfter()
            .InsertParagraphAfter()
        End With

        ' The paragraphs were counted again because the inserts above added new ones. Without the
        ' recount, the tab stops would land on the caption.
        ParaIndex = objDoc.Paragraphs.Count()
        With objDoc.Paragraphs(ParaIndex).Range.Font
            ' The table text drops the grey of the caption and the red of the zoomed note.
            .Color = Word.WdColor.wdColorAutomatic
            .Bold = True
        End With
        With objDoc.Paragraphs(ParaIndex).Range.ParagraphFormat
            Dim TabPos As Single
            ' There is a left stop at 1.2 cm and a right stop at 5.2 cm. With the GPS-altitude
            ' column, right stops are added at 7.7 and 10.2 cm, and a valid altitude adds one more
            ' at 12.7 cm.
            TabPos = objApp.CentimetersToPoints(1.2)
            .TabStops.Add(Position:=TabPos, Alignment:=Word.WdTabAlignment.wdAlignTabLeft)
            TabPos += objApp.CentimetersToPoints(4.0)
            .TabStops.Add(Position:=TabPos, Alignment:=Word.WdTabAlignment.wdAlignTabRight)

            If ColumnHasGPSAltitude Then
                TabPos += objApp.CentimetersToPoints(2.5)
                .TabStops.Add(Position:=TabPos, Alignment:=Word.WdTabAlignment.wdAlignTabRight)
                TabPos += objApp.CentimetersToPoints(2.5)
                .TabStops.Add(Position:=TabPos, Alignment:=Word.WdTabAlignment.wdAlignTabRight)
                If DatasetHeader.HasValidGPSAltitude Then
                    TabPos += objApp.CentimetersToPoints(2.5)
                    .TabStops.Add(Position:=TabPos, Alignment:=Word.WdTabAlignment.wdAlignTabRight)
                End If
            End If
        End With

        ' Both calls differ only in the two flags. Without the GPS-altitude column, both flags are
        ' False whatever HasValidGPSAltitude says.
        If (ColumnHasGPSAltitude) Then
            Me.ColumnValuesHelperWithCaption(objApp, objDoc, ColumnCaptionSets, ColumnValueSets, True, DatasetHeader.HasValidGPSAltitude, Dataset.CountSubDataset, ColorSets, 3)
        Else
            Me.ColumnValuesHelperWithCaption(objApp, objDoc, ColumnCaptionSets, ColumnValueSets, False, False, Dataset.CountSubDataset, ColorSets, 3)
        End If

    End Sub

#End Region

End Class
