' Appends an LFT dataset's measured values to the end of a Word document, driving Word late-bound
' through objApp and objDoc. CValuesHelpers first builds the column captions, the row value
' strings and the signal-status arrays. Text is then added in order at the last paragraph: an
' optional red zoom notice, a grey table caption, and tab stops on the new last paragraph. Finally
' ColumnValuesHelperWithCaption writes the rows. The number of GPS columns and tab stops depends
' on both the GPS visibility setting and the header's altitude validity.
Option Explicit On

Imports Jalvanor.CGlobals
Imports Jalvanor.CLanguage
Imports Jalvanor.CRuntimeSettings
Imports Jalvanor.CYTANIX.Constants

' verantwortlich für Auffüllen eines Word-Dokumentes mit Werten aus dem Datensatz
Partial Friend Class CWordValues
    Inherits CWordBase

#Region "LFT"
    Private Sub ValuesLFT(ByRef Dataset As Jalvanor.Datasets.NBM.CDataset, ByRef objApp As Object, ByRef objDoc As Object)
        Dim arrArrColumnCaptionStringsValues() As String  ' bezeichnung der Spalten 
        Dim arrRowValues()() As String ' für jeden Messwert ein Feld für alle Werte 
        Dim arrArrSignalStatus()() As Byte = Nothing
        Dim intParagraphIndex As Integer
        Dim fGPSSubDatasetExists As Boolean
        Dim datasetheaderLFT As Jalvanor.Datasets.NBM.CDatasetHeaderLFT
        ' CType throws if the dataset header is not an LFT header, so this method suits only LFT
        ' datasets.
        datasetheaderLFT = CType(Dataset.DatasetHeader, Jalvanor.Datasets.NBM.CDatasetHeaderLFT)

        ' GPS columns appear only when the application setting and the header's HasGPS are both
        ' true; Boolean And evaluates both sides.
        fGPSSubDatasetExists = (CApplicationSettings.GPSDataSubDatasetsVisible And datasetheaderLFT.HasGPS)


        arrArrColumnCaptionStringsValues = CValuesHelpers.GetColumnCaptionStringsLFT(datasetheaderLFT, fGPSSubDatasetExists)
        ' arrArrSignalStatus starts as Nothing and is passed here before being handed on to the
        ' row writer.
        arrRowValues = CValuesHelpers.GetColumnValueStringsLFT(datasetheaderLFT, Dataset.SubDatasets, arrArrSignalStatus, fGPSSubDatasetExists)

        ' Word paragraph collections are one-based, so Count addresses the last paragraph, where
        ' all new content is appended.
        intParagraphIndex = CInt(objDoc.Paragraphs.Count)

        ' Am Ende des Dokuments eine neue Tabelle einfügen 
        With objDoc.Paragraphs(intParagraphIndex).Range.Font
            .Bold = True
        End With

        If datasetheaderLFT.TempZoomed Then
            ' Wenn wir mit Zoomfaktor archiviert haben, dann einen Hinweis auf diesen Zoomfaktor sowie die Zoomstufe einfügen

            With objDoc.Paragraphs(intParagraphIndex).Range
                With .Font
                    .Color = 255 'Red
                End With

                .InsertAfter(CDictionary.GetDictionaryEntry("labelDSZoomed"))
                .InsertParagraphAfter()

            End With
            ' InsertParagraphAfter created a new paragraph, so the index moves to it and the
            ' caption lands below the zoom notice.
            intParagraphIndex = intParagraphIndex + 1
        End If

        ' Tabellenname: "Table"
        With objDoc.Paragraphs(intParagraphIndex).Range
            With .Font
                .Color = RGB(153, 153, 153)
            End With
            .InsertAfter(CValuesHelpers.GetTableCaptionLFT(datasetheaderLFT, Dataset.SubDatasets.Count))
            .InsertParagraphAfter()
            ' The second paragraph mark leaves an empty line between the caption and the table
            ' rows.
            .InsertParagraphAfter()
        End With

        ' Count is re-read rather than incremented because the caption step added two paragraphs.
        intParagraphIndex = CInt(objDoc.Paragraphs.Count)
        With objDoc.Paragraphs(intParagraphIndex).Range.Font
            .Color = -16777216 ' automatic
            .Bold = True
        End With

        'Tabulator-Positioninen einstellen
        With objDoc.Paragraphs(intParagraphIndex).Range.ParagraphFormat
            Dim fltTabPos As Single
            fltTabPos = objApp.CentimetersToPoints(1.2)
            .TabStops.Add(Position:=fltTabPos, Alignment:=0) 'Frequency
            ' Positions accumulate from the left margin. Without GPS the stops fall at 1.2, 7.7
            ' and 10.9 cm. With GPS they continue at 13.4 and 15.9 cm, and at 18.4 cm when the
            ' altitude is valid.
            fltTabPos = fltTabPos + objApp.CentimetersToPoints(6.5)
            .TabStops.Add(Position:=fltTabPos, Alignment:=2) 'rightBand
            fltTabPos = fltTabPos + objApp.CentimetersToPoints(3.2)
            .TabStops.Add(Position:=fltTabPos, Alignment:=2) ' Bandwidth

            ' These extra stops must match the extra GPS columns: two for GPS, plus one only with
            ' valid altitude.
            If fGPSSubDatasetExists Then
                fltTabPos = fltTabPos + objApp.CentimetersToPoints(2.5)
                .TabStops.Add(Position:=fltTabPos, Alignment:=2) 'top octave
                fltTabPos = fltTabPos + objApp.CentimetersToPoints(2.5)
                .TabStops.Add(Position:=fltTabPos, Alignment:=2) ' level +
                If datasetheaderLFT.HasValidGPSAltitude Then
                    fltTabPos = fltTabPos + objApp.CentimetersToPoints(2.5)
                    .TabStops.Add(Position:=fltTabPos, Alignment:=2) ' level -
                End If
            End If
        End With

        ' ---------------------------------------------------------
        '  Tabellenzeileninhalte  einfügen
        ' ---------------------------------------------------------
        If fGPSSubDatasetExists Then
            ' für jede Zeile ein Feld besetzen 
            ColumnValuesHelperWithCaption(objApp, objDoc, arrArrColumnCaptionStringsValues, arrRowValues,
                                          True, datasetheaderLFT.HasValidGPSAltitude, Dataset.CountSubDataset, arrArrSignalStatus, 2)
        Else
            ' für jede Zeile ein Feld besetzen 
            ColumnValuesHelperWithCaption(objApp, objDoc, arrArrColumnCaptionStringsValues, arrRowValues,
                                          False, False, Dataset.CountSubDataset, arrArrSignalStatus, 2)
        End If
    End Sub

#End Region
End Class
