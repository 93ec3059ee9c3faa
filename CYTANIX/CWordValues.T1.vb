' Writes one dataset's measured values into a late-bound document. Caption and value strings come
' from CValuesHelpers, a title block is added, tab stops are set for the column layout, and the
' result goes to ColumnValuesHelperWithCaption. The GPS and RMS-display flags are worked out once
' and must match between the tab stops and the final helper call, because together they decide how
' many columns there are.
Imports Jalvanor.Constants.NBM
Imports Jalvanor.Datasets.NBM
Imports Jalvanor.GUIClasses.NBM

Partial Friend Class CWordValues
    Inherits CWordBase

    Private Sub ValuesT1(ByRef Dataset As CDataset, ByRef objApp As Object, ByRef objDoc As Object)
        Dim ColumnCaptionStrings() As String
        Dim ColumnValueStrings()() As String
        ' Starts as Nothing and is passed to GetColumnValueStringsT1 before being handed on to the
        ' table helper.
        Dim ColumnSignalStatus()() As Byte = Nothing
        Dim myParagIndex As Integer
        Dim tempGPSData As Boolean
        Dim tempGraphResultsDisplay As Boolean
        Dim DatasetHeaderTIM As CDatasetHeaderTIM = CType(Dataset.DatasetHeader, CDatasetHeaderTIM)
        '.. temporary setting zum Anzeigen der GPS Daten
        tempGPSData = CApplicationSettings.GPSDataSubDatasetsVisible And DatasetHeaderTIM.HasGPS
        '.. temporary flag for display of the FS and PA/P/T
        tempGraphResultsDisplay = DatasetHeaderTIM.TempGraphResultsDisplay = teNBM.Logging_RMS_Values

        ColumnCaptionStrings = CValuesHelpers.GetColumnCaptionStringsT1(DatasetHeaderTIM, tempGPSData)
        ColumnValueStrings = CValuesHelpers.GetColumnValueStringsT1(DatasetHeaderTIM, Dataset.SubDatasets, ColumnSignalStatus, tempGPSData)

        '.. key, label, tablecaption
        myParagIndex = objDoc.Paragraphs.Count
        ' The last paragraph of the document is where all the following text is inserted.
        objDoc.Paragraphs(myParagIndex).Range.Font.Bold = True

        ' add the new text DS zommed
        If DatasetHeaderTIM.TempZoomed Then
            With objDoc.Paragraphs(myParagIndex).Range
                .Font.Color = 255
                .InsertAfter(CDictionary.GetDictionaryEntry("labelDSZoomed"))
                .InsertParagraphAfter()
            End With
            ' The zoom label was followed by a paragraph break, so the index moves on and the
            ' caption goes into the new paragraph.
            myParagIndex += 1
        End If

        With objDoc.Paragraphs(myParagIndex).Range
            .Font.Color = RGB(153, 153, 153)
            .InsertAfter(CValuesHelpers.GetTableCaptionTIM(DatasetHeaderTIM, Dataset.SubDatasets.Count))
            .InsertParagraphAfter()
            ' Two breaks leave an empty line under the caption, and the index is then counted
            ' again so it points to the fresh last paragraph that takes the table.
            .InsertParagraphAfter()
        End With
        myParagIndex = objDoc.Paragraphs.Count

        '.. formatting table 
        With objDoc.Paragraphs(myParagIndex).Range.Font
            .Color = -16777216
            .Bold = True
        End With

        With objDoc.Paragraphs(myParagIndex).Range.ParagraphFormat
            Dim myInc As Single
            '.. tab stops are seperated by distance according to layout
            myInc = objApp.CentimetersToPoints(1.2)
            .TabStops.Add(Position:=myInc, Alignment:=0)
            myInc = myInc + objApp.CentimetersToPoints(4.0)
            .TabStops.Add(Position:=myInc, Alignment:=1)
            If tempGraphResultsDisplay = True Then
                myInc = myInc + objApp.CentimetersToPoints(4.0)
                .TabStops.Add(Position:=myInc, Alignment:=2)
            Else
                myInc = myInc + objApp.CentimetersToPoints(3.4)
                .TabStops.Add(Position:=myInc, Alignment:=2)
                myInc = myInc + objApp.CentimetersToPoints(3.1)
                .TabStops.Add(Position:=myInc, Alignment:=2)
                myInc = myInc + objApp.CentimetersToPoints(3.1)
                .TabStops.Add(Position:=myInc, Alignment:=2)
            End If

            ' With GPS, 2.5 cm steps are added: two always, and a third only when the altitude is
            ' valid. This matches the altitude flag passed to the helper below.
            If tempGPSData Then
                myInc = myInc + objApp.CentimetersToPoints(2.5)
                .TabStops.Add(Position:=myInc, Alignment:=2)
                myInc = myInc + objApp.CentimetersToPoints(2.5)
                .TabStops.Add(Position:=myInc, Alignment:=2)
                If DatasetHeaderTIM.HasValidGPSAltitude Then
                    myInc = myInc + objApp.CentimetersToPoints(2.5)
                    .TabStops.Add(Position:=myInc, Alignment:=2)
                End If
            End If

        End With

        If tempGPSData Then
            ColumnValuesHelperWithCaption(objApp, objDoc, ColumnCaptionStrings, ColumnValueStrings, True, DatasetHeaderTIM.HasValidGPSAltitude, Dataset.CountSubDataset, ColumnSignalStatus, 3)
        Else
            ' Without GPS both GPS flags are False, so no altitude column is ever asked for.
            ColumnValuesHelperWithCaption(objApp, objDoc, ColumnCaptionStrings, ColumnValueStrings, False, False, Dataset.CountSubDataset, ColumnSignalStatus, 3)
        End If

    End Sub

End Class
