' Writes an HST dataset into a Word document through late-bound automation objects. It first
' builds the column captions, values and marks with CValuesHelpers. It then appends paragraphs at
' the end of the document: an optional red zoom notice, a grey table caption, and a bold header
' paragraph whose tab stops match the columns. ColumnValuesHelperWithCaption writes the table text
' last. The GPS flag controls both the extra tab stops and the extra columns, so the two must stay
' in step.
Imports CJalvanorDictionary

Imports NBMAlarmLevels = Jalvanor.Constants.NBM.AlarmLevels
Imports NBMFieldAntenna = Jalvanor.Constants.NBM.FieldAntenna
Imports NBMOperatingMode = Jalvanor.Constants.NBM.OperatingMode
Imports teNBM = Jalvanor.Constants.NBM.teNBM
Imports NBMWord = Jalvanor.Constants.Word
Imports NBMWordBookmarks = Jalvanor.Constants.Word.Bookmarks
Imports NBMScanSignal = Jalvanor.Constants.NBM.ScanSignal

Imports NBMDatasetHeaderHST = Jalvanor.Datasets.NBM.CDatasetHeaderHST
Imports NBMDatasetHeaderHST_RM2 = Jalvanor.Datasets.NBM.CDatasetHeaderHST_RM2
Imports NBMDatasetHeaderHST_RM4 = Jalvanor.Datasets.NBM.CDatasetHeaderHST_RM4
Imports NBMSubDatasetHST = Jalvanor.Datasets.NBM.CSubDatasetHST
Imports NBMSubDatasetHST_RM2 = Jalvanor.Datasets.NBM.CSubDatasetHST_RM2
Imports NBMSubDatasetHST_RM4 = Jalvanor.Datasets.NBM.CSubDatasetHST_RM4

Partial Friend Class CWordValues
    Inherits CWordBase
    Private Sub ValuesHST(ByRef Dataset As Datasets.NBM.CDataset, ByRef objApp As Object, ByRef objDoc As Object)
        ' Starts as Nothing and is passed first to GetColumnValueStringsHST and then to
        ' ColumnValuesHelperWithCaption.
        Dim arrColumnsMarks As Byte()() = Nothing
        ' DirectCast throws InvalidCastException if the header is not an RM2 HST header or a type
        ' derived from it.
        Dim DatasetHeader As NBMDatasetHeaderHST_RM2 = DirectCast(Dataset.DatasetHeader, NBMDatasetHeaderHST_RM2)
        ' GPS columns appear only when the application setting is on and the header reports GPS
        ' data; And evaluates both sides.
        Dim bGPSSubdatasets = CApplicationSettings.GPSDataSubDatasetsVisible And DatasetHeader.HasGPS
        ' True when RMS values are logged, which selects the short single-value column layout
        ' below.
        Dim bDrawFieldStrength = (DatasetHeader.TempGraphResultsDisplay = teNBM.Logging_RMS_Values)
        Dim arrColumnsCaptions = CValuesHelpers.GetColumnCaptionStringsHST(DatasetHeader, bGPSSubdatasets)
        Dim arrColumnsValues = CValuesHelpers.GetColumnValueStringsHST(DatasetHeader, Dataset.SubDatasets, arrColumnsMarks, bGPSSubdatasets)
        ' Points at the last paragraph, so all new text is appended at the end of the document.
        Dim CurrentParagraph As Integer = objDoc.Paragraphs.Count
        objDoc.Paragraphs(CurrentParagraph).Range.Font.Bold = True
        If DatasetHeader.TempZoomed = True Then
            With objDoc.Paragraphs(CurrentParagraph).Range
                ' Word colours are BGR values, so 255 is red.
                .Font.Color = 255
                .InsertAfter(CDictionary.GetDictionaryEntry("labelDSZoomed"))
                .InsertParagraphAfter()
            End With
            ' InsertParagraphAfter leaves a new empty paragraph after the notice, so the caption
            ' goes into that next paragraph.
            CurrentParagraph = CurrentParagraph + 1
        End If
        With objDoc.Paragraphs(CurrentParagraph).Range
            .Font.Color = &H999999
            .InsertAfter(CValuesHelpers.GetTableCaptionHST(DatasetHeader, Dataset.SubDatasets.Count))
            .InsertParagraphAfter()
            ' Two paragraph marks end the caption and leave an empty paragraph, which the count
            ' below selects for the header.
            .InsertParagraphAfter()
        End With
        CurrentParagraph = objDoc.Paragraphs.Count
        With objDoc.Paragraphs(CurrentParagraph).Range.Font
            ' &HFF000000 is Word's automatic colour, which resets the grey set for the caption.
            .Color = &HFF000000
            .Bold = True
        End With
        With objDoc.Paragraphs(CurrentParagraph).Range.ParagraphFormat
            ' Positions accumulate in points. For example, without field strength or GPS the stops
            ' fall at 1.2, 5.4, 6.4, 9.1, 11.8, 14.5, 15.5, 18.2, 20.9 and 23.6 cm. Alignment 0 is
            ' left, 1 is centre and 2 is right.
            Dim Position As Single = objApp.CentimetersToPoints(1.2)
            .TabStops.Add(Position:=Position, Alignment:=0)
            Position += objApp.CentimetersToPoints(4.2)
            .TabStops.Add(Position:=Position, Alignment:=1)
            If bDrawFieldStrength Then
                Position += objApp.CentimetersToPoints(4.0)
                .TabStops.Add(Position:=Position, Alignment:=2)
            Else
                Position += objApp.CentimetersToPoints(1.0)
                .TabStops.Add(Position:=Position, Alignment:=0)
                Position += objApp.CentimetersToPoints(2.7)
                .TabStops.Add(Position:=Position, Alignment:=0)
                Position += objApp.CentimetersToPoints(2.7)
                .TabStops.Add(Position:=Position, Alignment:=0)
                Position += objApp.CentimetersToPoints(2.7)
                .TabStops.Add(Position:=Position, Alignment:=0)
                Position += objApp.CentimetersToPoints(1.0)
                .TabStops.Add(Position:=Position, Alignment:=0)
                Position += objApp.CentimetersToPoints(2.7)
                .TabStops.Add(Position:=Position, Alignment:=0)
                Position += objApp.CentimetersToPoints(2.7)
                .TabStops.Add(Position:=Position, Alignment:=0)
                Position += objApp.CentimetersToPoints(2.7)
                .TabStops.Add(Position:=Position, Alignment:=2)
            End If
            If bGPSSubdatasets Then
                Position += objApp.CentimetersToPoints(2.5)
                .TabStops.Add(Position:=Position, Alignment:=2)
                Position += objApp.CentimetersToPoints(2.5)
                .TabStops.Add(Position:=Position, Alignment:=2)
                If DatasetHeader.HasValidGPSAltitude Then
                    Position += objApp.CentimetersToPoints(2.5)
                    .TabStops.Add(Position:=Position, Alignment:=2)
                End If
            End If
        End With
        If bGPSSubdatasets Then
            ColumnValuesHelperWithCaption(objApp, objDoc, arrColumnsCaptions, arrColumnsValues, True, DatasetHeader.HasValidGPSAltitude, Dataset.CountSubDataset, arrColumnsMarks, 3)
        Else
            ColumnValuesHelperWithCaption(objApp, objDoc, arrColumnsCaptions, arrColumnsValues, False, False, Dataset.CountSubDataset, arrColumnsMarks, 3)
        End If
    End Sub
End Class
