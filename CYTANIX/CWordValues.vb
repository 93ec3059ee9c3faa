' Writes the table-of-values section of a Word report for one dataset through late-bound Word
' automation objects. OpenDataset checks the report setting and opens a section whose orientation
' comes from IsLandscape. It then hands the dataset to a writer chosen by fine type. Writers build
' caption and value string arrays and pass them to the helpers. The helpers append tab-separated
' rows after the document's last paragraph, underline the caption row, colour red-status cells and
' advance the shared progress counter. Because each helper finds its insertion point from the
' current paragraph count, calls must run in order, and each one writes after the previous one's
' output.
Imports Jalvanor.Constants.NBM

Partial Friend Class CWordValues
    Inherits CWordBase

  ''' <summary>
  ''' Read from application settings on every access rather than stored in the class.
  ''' </summary>
  Public Overrides ReadOnly Property ExportOrder() As Integer
    Get
      Return CApplicationSettings.PrintReportTableValuesOrder
    End Get
  End Property
#Region "Open Dataset"

  ''' <summary>
  ''' Landscape for LF3, HRM and LFM, and for HRM, TIM or SPA with GPS when GPS
  ''' sub-datasets are shown.
  ''' </summary>
  Private Function IsLandscape(ByRef Dataset As Datasets.NBM.CDataset) As Boolean

    Dim Landscape As Object = False

    ' Or evaluates all three type comparisons. HRM is also landscape through the next check, so
    ' this GPS test only changes the result for TIM and SPA.
    If (CApplicationSettings.GPSDataSubDatasetsVisible) AndAlso (Dataset.DatasetHeader.DatasetType = teNBM.HRM Or Dataset.DatasetHeader.DatasetType = teNBM.TIM Or Dataset.DatasetHeader.DatasetType = teNBM.SPA) AndAlso (Dataset.DatasetHeader.HasGPS) Then
      Landscape = True
    End If

    If Dataset.DatasetHeader.DatasetType = teNBM.LF3 Or Dataset.DatasetHeader.DatasetType = teNBM.HRM Or Dataset.DatasetHeader.DatasetType = teNBM.LFM Then
      Landscape = True
    End If

    Return Landscape

  End Function


  Public Overrides Sub OpenDataset(ByRef Dataset As Datasets.NBM.CDataset, ByRef objApp As Object, ByRef objDoc As Object)

    ' With table values switched off, nothing is written, not even the section header.
    If CApplicationSettings.PrintReportTableValues Then

      Dim Landscape
      Landscape = IsLandscape(Dataset)

      Dim Caption
      Caption = CDictionary.GetDictionaryEntry("TVValuesReportCaption")
      ' The flag from IsLandscape goes to SectionHeader together with the caption, so orientation
      ' is fixed before any rows are added.
      SectionHeader(objApp, objDoc, Caption, True, Landscape)

      ' The layout follows DatasetFineType; the RM2 history fine types (HRM, NO, R1, R2) share the
      ' HST layout, and other types get only the section header.
      Select Case Dataset.DatasetHeader.DatasetFineType
        Case teNBM.N1
          ValuesN1(Dataset, objApp, objDoc)
        Case teNBM.XYZ
          ValuesXYZ(Dataset, objApp, objDoc)
        Case teNBM.MON
          ValuesMON(Dataset, objApp, objDoc)
        Case teNBM.HRM
          ValuesHST(Dataset, objApp, objDoc)
        Case teNBM.R1, teNBM.R2
          ValuesHST(Dataset, objApp, objDoc)
        Case teNBM.NO
          ValuesHST(Dataset, objApp, objDoc)
        Case teNBM.S1
          ValuesS1(Dataset, objApp, objDoc)
        Case teNBM.T1
          ValuesT1(Dataset, objApp, objDoc)
        Case teNBM.C1
          ValuesC1(Dataset, objApp, objDoc)
        Case teNBM.LF3
          ValuesLF3(Dataset, objApp, objDoc)
        Case teNBM.LFM
          ValuesLFM(Dataset, objApp, objDoc)
        Case teNBM.LFS
          ValuesLFS(Dataset, objApp, objDoc)
        Case teNBM.LFP
          ValuesLFST(Dataset, objApp, objDoc)
        Case teNBM.LFT
          ValuesLFT(Dataset, objApp, objDoc)
        Case teNBM.WPH
          ValuesWPH(Dataset, objApp, objDoc)
        Case teNBM.WPV
          ValuesWPV(Dataset, objApp, objDoc)
        Case Else
      End Select

    End If

  End Sub
#End Region
#Region "HELPERS"
  Private Sub ColumnCaptionsHelper(ByRef objDoc As Object, ByRef Captions() As String, ByVal GPSData As Boolean, ByVal ValidGPSHeight As Boolean)

    Dim ParagraphsCounted As Integer
    Dim ColumnNum As Integer
    Dim LastColumn As Integer

    LastColumn = Captions.Length - 1
    ' The final column is dropped for GPS data without a valid height. With 6 captions LastColumn
    ' is 5, and GPSData True with ValidGPSHeight False makes it 4, so caption 5 is never written.
    If GPSData And ValidGPSHeight = False Then
      LastColumn -= 1
    End If

    'Spalteneinheiten als erstes:
    ParagraphsCounted = objDoc.paragraphs.Count
    Dim ValueRange
    ' ValueRange starts as the last paragraph, and each InsertAfter extends it. Captions are
    ' therefore appended in order, tab-separated, with no tab after the last one.
    ValueRange = objDoc.Paragraphs(ParagraphsCounted).Range
    For ColumnNum = 0 To LastColumn
      ValueRange.InsertAfter(Captions(ColumnNum))
      If ColumnNum < LastColumn Then
        ValueRange.InsertAfter(vbTab) 'ok
      End If
    Next ColumnNum
    ValueRange.InsertParagraphAfter()
    ValueRange = Nothing
    'Underline the caption row
    objDoc.Paragraphs(ParagraphsCounted).Range.Font.Underline = True

  End Sub
  Private Sub ColumnValuesHelper(ByRef objDoc As Object, ByRef Values()() As String, ByVal GPSData As Boolean, ByVal ValidGPSHeight As Boolean, ByVal NoSubs As Integer, ByRef SignalStatus()() As Byte, ByVal SSOffset As Integer)

    ' An empty Values array writes nothing and leaves progress untouched. LastColumn is taken from
    ' row 0, so every row needs at least that many entries.
    If Values.Length <> 0 Then

      Dim ParagraphsCounted As Integer
      Dim SubDatasetNum As Integer
      Dim ColumnNum As Integer
      Dim Value As String
      Dim LastColumn As Integer

      LastColumn = Values(0).Length - 1
      If GPSData And ValidGPSHeight = False Then
        LastColumn -= 1
      End If
      ' Rows not present are counted up front, so the counter still advances by NoSubs in total.
      ' With NoSubs 10 and 8 rows, this adds 2 and the loop adds 8.
      CWord.ProgressBox.ExportedImportedItems += (NoSubs - Values.Length)
      ParagraphsCounted = objDoc.paragraphs.Count
      'Values
      Dim ValueRange
      ' Rows are appended after the caption paragraph written just before, which is the last
      ' paragraph at this point.
      ValueRange = objDoc.Paragraphs(ParagraphsCounted).Range
      For SubDatasetNum = 0 To Values.Length - 1
        For ColumnNum = 0 To LastColumn
          Value = Values(SubDatasetNum)(ColumnNum)
          If ColumnNum < LastColumn Then
            Value += vbTab 'ok
          End If
          ValueRange.InsertAfter(Value)
          'SignalStatus
          Dim ValueToSelect As Object
          ' Status entries are shifted by SSOffset: with SSOffset 1, column 3 uses
          ' SignalStatus(row)(2), columns below the offset are never coloured, and columns past
          ' the status array's length are skipped.
          If (SignalStatus IsNot Nothing) AndAlso (ColumnNum >= SSOffset) And (ColumnNum - SSOffset < SignalStatus(SubDatasetNum).Length) AndAlso (SignalStatus(SubDatasetNum)(ColumnNum - SSOffset) = CStatusProperties.teStatusInteger.Red) Then
            If ColumnNum < LastColumn Then
              ' The range now ends after the inserted text plus one more character. For "12.5"
              ' plus a tab (length 5), the span End-6 to End-2 covers exactly "12.5" and leaves
              ' out the tab. The last column has no tab, so its span ends at End-1.
              ValueToSelect = objDoc.Range(ValueRange.End - 1 - Value.Length, ValueRange.End - 2)
            Else
              ValueToSelect = objDoc.Range(ValueRange.End - 1 - Value.Length, ValueRange.End - 1)
            End If
            ' 255 in Word's RGB colour value is pure red.
            ValueToSelect.Font.Color = 255
            ValueToSelect = Nothing
          End If
        Next ColumnNum
        ValueRange.InsertParagraphAfter()
        CWord.ProgressBox.ExportedImportedItems += 1
      Next SubDatasetNum
      ValueRange = Nothing

    End If

  End Sub

  Private Sub ColumnValuesHelperWithCaption(ByRef objApp As Object, ByRef objDoc As Object, ByRef Captions() As String, ByRef Values()() As String, ByVal GPSData As Boolean, ByVal ValidGPSHeight As Boolean, ByVal NoSubs As Integer, ByRef SignalStatus()() As Byte, ByVal SSOffset As Integer)

    If Values.Length <> 0 Then

      Dim SelectionStart As Integer
      Dim SelectionEnd As Integer
      Dim SubDatasetNum As Integer
      Dim ColumnNum As Integer
      Dim Value As String
      Dim LastColumn As Integer

      LastColumn = Values(0).Length - 1
      If GPSData And ValidGPSHeight = False Then
        LastColumn -= 1
      End If
      CWord.ProgressBox.ExportedImportedItems += (NoSubs - Values.Length)
      ' The caption row is written once before the first value row. SelectionStart is then reused
      ' here as the paragraph index of the insertion point.
      ColumnCaptionsHelper(objDoc, Captions, GPSData, ValidGPSHeight)
      SelectionStart = objDoc.paragraphs.Count
      'Values
      Dim ValueRange
      ValueRange = objDoc.Paragraphs(SelectionStart).Range
      For SubDatasetNum = 0 To Values.Length - 1
        For ColumnNum = 0 To LastColumn

          Value = Values(SubDatasetNum)(ColumnNum)
          If ColumnNum < LastColumn Then
            ' Columns 1, 2 and 6 get a space before the tab. Since the highlight range is computed
            ' from Value.Length, a red cell in these columns also colours that space.
            If ColumnNum = 1 Then
              Value += " " + vbTab
            ElseIf ColumnNum = 2 Or ColumnNum = 6 Then
              Value += " " + vbTab
            Else
              Value += vbTab
            End If

          End If
          ValueRange.InsertAfter(Value)
          'SignalStatus
          Dim ValueToSelect As Object
          If (SignalStatus IsNot Nothing) AndAlso (ColumnNum >= SSOffset) And (ColumnNum - SSOffset < SignalStatus(SubDatasetNum).Length) AndAlso (SignalStatus(SubDatasetNum)(ColumnNum - SSOffset) = CStatusProperties.teStatusInteger.Red) Then
            If ColumnNum < LastColumn Then
              ValueToSelect = objDoc.Range(ValueRange.End - 1 - Value.Length, ValueRange.End - 2)
            Else
              ValueToSelect = objDoc.Range(ValueRange.End - 1 - Value.Length, ValueRange.End - 1)
            End If
            ValueToSelect.Font.Color = 255
            ValueToSelect = Nothing
          End If

        Next ColumnNum
        ' Information(4) is read before and after the paragraph break. A changed value is treated
        ' as a page break, so the captions are repeated on the new page unless the row just
        ' written was the last.
        SelectionStart = objApp.Selection.Information(4)
        ValueRange.InsertParagraphAfter()
        SelectionEnd = objApp.Selection.Information(4)
        If SelectionStart <> SelectionEnd Then 'repetition of the table header only if there is a page break
          If SubDatasetNum < Values.Length - 1 Then 'no header at the end of the table
            ColumnCaptionsHelper(objDoc, Captions, GPSData, ValidGPSHeight)
          End If
        End If
        CWord.ProgressBox.ExportedImportedItems += 1

      Next SubDatasetNum
      ValueRange = Nothing

    End If

  End Sub
#End Region
#Region "1 Dimensional Dataset"
  Private Sub ValuesN1(ByRef Dataset As Datasets.NBM.CDataset, ByRef objApp As Object, ByRef objDoc As Object)

    Dim CaptionArr() As String
    Dim SignalStatus()() As Byte = Nothing
    Dim ValueArr()() As String
    ' CType throws if the header is not a CDatasetHeaderNOR, so only N1 datasets may reach this
    ' method.
    Dim NORHeader As Datasets.NBM.CDatasetHeaderNOR = CType(Dataset.DatasetHeader, Datasets.NBM.CDatasetHeaderNOR)
    CaptionArr = CValuesHelpers.GetColumnCaptionStringsN1(NORHeader)
    ValueArr = CValuesHelpers.GetColumnValueStringsN1(NORHeader, SignalStatus)

    Dim ParagraphsCounted As Integer
    ParagraphsCounted = objDoc.paragraphs.Count

    Dim MeasurementDescription
    MeasurementDescription = objDoc.Paragraphs(ParagraphsCounted).Range
    MeasurementDescription.Font.Bold = True
    ' The last paragraph is made bold and given a tab stop at 7 cm, converted to points because
    ' Word measures tab positions in points.
    MeasurementDescription.ParagraphFormat.TabStops.Add(Position:=objApp.CentimetersToPoints(7), Alignment:=2)
    MeasurementDescription = Nothing
    'Values
    ColumnCaptionsHelper(objDoc, CaptionArr, False, False)
    ' GPS flags are False, so every caption and value column is written. SSOffset 1 makes status
    ' entry 0 apply to column 1 and leaves column 0 uncoloured.
    ColumnValuesHelper(objDoc, ValueArr, False, False, Dataset.CountSubDataset, SignalStatus, 1)

  End Sub
#End Region

End Class
