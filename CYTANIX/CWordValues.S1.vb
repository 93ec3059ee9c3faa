' Writes the S1 value section into a Word document through late-bound automation objects.
' CValuesHelpers supplies the caption strings, the value rows and a parallel array of level bytes.
' The code first appends a grey bold caption and a black bold paragraph with tab stops, then a
' one-row table built from three values of row 0. If more rows exist, rows 1 onward go under a
' second caption, with extra GPS columns when sub-datasets are shown. Every step writes at the
' document's last paragraph, so the order of the inserts matters.
Option Strict Off
Option Explicit On

Imports TorraDor
Imports Jalvanor.Datasets.NBM
Imports Jalvanor.GUIShared
Imports System.Drawing
Imports Jalvanor.GUIShared.ConstantsNBM

Partial Friend Class CWordValues
  Inherits CWordBase

#Region "S1"

  Private Sub ValuesS1(ByRef Dataset As CDataset, ByRef objApp As Object, ByRef objDoc As Object)

    Dim sColumnCaption() As String
    Dim sColumnCaptionTable() As String
    Dim sColumnValue()() As String
    Dim bSignalStatus()() As Byte = Nothing
    Dim sColumnValueTable()() As String
    Dim bLevelsTable()() As Byte
    Dim hilf As Integer
    Dim sTableCaption As String
    Dim Header As CDatasetHeaderSPA
    Dim bNeedsSubDatasets As Boolean
    Dim fInterval As Single

    Header = CType(Dataset.DatasetHeader, CDatasetHeaderSPA)
    ' True only when the setting is on, the header has GPS and there is more than one sub-dataset,
    ' so a single sub-dataset never gets the extra columns.
    bNeedsSubDatasets = (CApplicationSettings.GPSDataSubDatasetsVisible And Header.HasGPS) And Dataset.SubDatasets.Count > 1
    sColumnCaption = CValuesHelpers.GetColumnCaptionStringsS1(Header, bNeedsSubDatasets)
    ' The helper fills bSignalStatus by reference, one row per value row; the level copies below
    ' index it with the same row numbers.
    sColumnValue = CValuesHelpers.GetColumnValueStringsS1(Header, Dataset.SubDatasets, bSignalStatus, bNeedsSubDatasets)
    If sColumnValue.Length = 1 Then
      sTableCaption = CValuesHelpers.GetTableCaptionS1_1(False)
    Else
      sTableCaption = CValuesHelpers.GetTableCaptionS1_1(True)
    End If
    ' Appends the caption to the last paragraph and adds two paragraph marks, so the new last
    ' paragraph is where the table text starts.
    hilf = objDoc.Paragraphs.Count
    objDoc.Paragraphs(hilf).Range.Font.Bold = True
    With objDoc.Paragraphs(hilf).Range
      .Font.Color = RGB(153, 153, 153)
      .InsertAfter(sTableCaption)
      .InsertParagraphAfter()
      .InsertParagraphAfter()
    End With
    hilf = objDoc.Paragraphs.Count
    With objDoc.Paragraphs(hilf).Range.Font
      .Color = -16777216
      .Bold = True
    End With
    With objDoc.Paragraphs(hilf).Range.ParagraphFormat
      ' Tab stops add up from the margin: 1.2 cm (left), then 1.2+6.6=7.8 cm (right), and with
      ' sub-datasets 10.3 and 12.8 cm, plus 15.3 cm when GPS altitude is valid.
      fInterval = objApp.CentimetersToPoints(1.2)
      .TabStops.Add(Position:=fInterval, Alignment:=0)
      fInterval = fInterval + objApp.CentimetersToPoints(6.6)
      .TabStops.Add(Position:=fInterval, Alignment:=2)
      If bNeedsSubDatasets = True Then
        fInterval = fInterval + objApp.CentimetersToPoints(2.5)
        .TabStops.Add(Position:=fInterval, Alignment:=2)
        fInterval = fInterval + objApp.CentimetersToPoints(2.5)
        .TabStops.Add(Position:=fInterval, Alignment:=2)
        If Header.HasValidGPSAltitude = True Then
          fInterval = fInterval + objApp.CentimetersToPoints(2.5)
          .TabStops.Add(Position:=fInterval, Alignment:=2)
        End If
      End If
    End With

    ' The first table holds only the first three values of row 0 and one level byte, so row 0
    ' needs at least three values and bSignalStatus a row 0.
    ReDim sColumnCaptionTable(2)
    ReDim sColumnValueTable(0)
    ReDim sColumnValueTable(0)(2)
    For hilf = 0 To 2
      sColumnCaptionTable(hilf) = sColumnCaption(hilf)
      sColumnValueTable(0)(hilf) = sColumnValue(0)(hilf)
    Next hilf
    ReDim bLevelsTable(0)
    ReDim bLevelsTable(0)(0)
    bLevelsTable(0)(0) = bSignalStatus(0)(0)

    ColumnCaptionsHelper(objDoc, sColumnCaptionTable, False, False)
    ColumnValuesHelper(objDoc, sColumnValueTable, False, False, 1, bLevelsTable, 2)

    ' ***** combine the new Columns
    If sColumnValue.Length > 1 Then
      Dim CountColumns As Object
      Dim j As Integer

      ' Every copied row takes its column count from row 1, so rows are assumed to be the same
      ' length.
      CountColumns = sColumnValue(1).Length - 1
      ' Drops row 0, which is already in the first table; for example, four value rows give
      ' indices 0 to 2, holding rows 1 to 3.
      ReDim sColumnValueTable(sColumnValue.Length - 1 - 1)
      For hilf = 0 To sColumnValueTable.Length - 1
        ReDim sColumnValueTable(hilf)(CountColumns)
        For j = 0 To CountColumns
          sColumnValueTable(hilf)(j) = sColumnValue(hilf + 1)(j)
        Next j
      Next hilf
      CountColumns = bSignalStatus(1).Length - 1
      ReDim bLevelsTable(bSignalStatus.Length - 1 - 1)
      For hilf = 0 To bLevelsTable.Length - 1
        ReDim bLevelsTable(hilf)(CountColumns)
        For j = 0 To CountColumns
          bLevelsTable(hilf)(j) = bSignalStatus(hilf + 1)(j)
        Next j
      Next hilf
      sTableCaption = CValuesHelpers.GetTableCaptionS1_2()
      hilf = objDoc.Paragraphs.Count
      objDoc.Paragraphs(hilf).Range.InsertParagraphAfter()
      objDoc.Paragraphs(hilf).Range.InsertParagraphAfter()
      ' Two paragraph marks were added after paragraph hilf, so hilf+2 is the new last paragraph,
      ' where the second caption goes.
      hilf = hilf + 2
      objDoc.Paragraphs(hilf).Range.Font.Bold = True
      With objDoc.Paragraphs(hilf).Range
        .Font.Color = RGB(153, 153, 153)
        .InsertAfter(sTableCaption)
        .InsertParagraphAfter()
        .InsertParagraphAfter()
      End With
      hilf = objDoc.Paragraphs.Count
      With objDoc.Paragraphs(hilf).Range.Font
        .Color = -16777216
        .Bold = True
      End With

      If bNeedsSubDatasets = True Then
        ' The return keeps the non-GPS call below from also writing the table; the two calls
        ' differ only in the GPS and altitude flags.
        ColumnValuesHelperWithCaption(objApp, objDoc, sColumnCaption, sColumnValueTable, True, Header.HasValidGPSAltitude, Dataset.CountSubDataset - 1, bLevelsTable, 2)
        Return
      End If
      ColumnValuesHelperWithCaption(objApp, objDoc, sColumnCaption, sColumnValueTable, False, False, Dataset.CountSubDataset - 1, bLevelsTable, 2)
    End If

  End Sub

#End Region

End Class
