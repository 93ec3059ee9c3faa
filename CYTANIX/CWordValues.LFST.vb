' Writes the sub-dataset values of a dataset into a Word document through late-bound Word objects.
' Column captions and value strings come from CValuesHelpers. The method then appends an optional
' zoom note and a gray table caption at the document end, sets tab stops on a fresh last
' paragraph, and passes the strings to ColumnValuesHelperWithCaption.
Imports Jalvanor.Datasets.NBM
Imports Jalvanor.GUIShared
Partial Class CWordValues
    Inherits CWordBase

#Region "ExportMenu: SubDatasets(LF, ST)"

    Private Sub ValuesLFST(ByRef Dataset As CDataset, ByRef objApp As Object, ByRef objDoc As Object)

        Dim DataHeader As CDatasetHeaderLFST = CType(Dataset.DatasetHeader, CDatasetHeaderLFST)
        Dim withGPSDatasets As Boolean = False
        ' Starts as Nothing and is passed to the value helper before ColumnValuesHelperWithCaption
        ' receives it.
        Dim SignalStatus As Byte()() = Nothing
        Dim TabPosition As Single

        'Caption
        Dim ArrColumnCaption As String() = CValuesHelpers.GetColumnCaptionStringsLFST(DataHeader, withGPSDatasets)

        'Value
        Dim ArrColumnValue As String()() = CValuesHelpers.GetColumnValueStringsLFST(DataHeader, Dataset.SubDatasets, SignalStatus, withGPSDatasets)

        'Einfügepunkt finden
        Dim CaptionPosition As Integer = CType(objDoc.Paragraphs.Count, Integer)

        ' Word collections are 1-based, so Paragraphs.Count indexes the last paragraph, and all
        ' output is appended at the document end.
        objDoc.Paragraphs(CaptionPosition).Range.Font.Bold = True

        If DataHeader.TempZoomed Then

            'Zoombereich beschriften, Caption in Word einfügen
            With objDoc.Paragraphs(CaptionPosition).Range
                ' Word colors are R + G*256 + B*65536, so 255 is pure red for the zoom note.
                .Font.Color = 255
                .InsertAfter(CDictionary.GetDictionaryEntry("labelDSZoomed"))
                .InsertParagraphAfter()
            End With
            CaptionPosition = CaptionPosition + 1

        End If

        ' In the zoomed case this is the paragraph created by the InsertParagraphAfter above.
        With objDoc.Paragraphs(CaptionPosition).Range

            'Tabelle beschriften:
            .Font.Color = 153 * 65536 + 153 * 256 + 153

            'Caption in Word einfügen
            .InsertAfter(CValuesHelpers.GetTableCaptionLFST(DataHeader, Dataset.SubDatasets.Count))
            .InsertParagraphAfter()
            ' Two paragraph marks leave an empty line and then a new last paragraph, which is
            ' looked up again below to hold the table.
            .InsertParagraphAfter()

        End With

        'Einfügepunkt finden
        CaptionPosition = CType(objDoc.Paragraphs.Count, Integer)

        '---------------

        'Tabelle beschriften
        With objDoc.Paragraphs(CaptionPosition).Range.Font
            ' -16777216 is Word's automatic color, which replaces the gray caption color for the
            ' table text.
            .Color = -16777216
            .Bold = True
        End With

        'Die Tabulatorpositionen sind vorausgefüllt
        With objDoc.Paragraphs(CaptionPosition).Range.ParagraphFormat

            ' Stops add up in points: a left stop at 1.2 cm, right stops at 5.2 cm and 8.3 cm, and
            ' with GPS further stops at 10.8 cm, 13.3 cm and, with altitude, 15.8 cm.
            TabPosition = CSng(objApp.CentimetersToPoints(1.2))
            .TabStops.Add(Position:=TabPosition, Alignment:=0)
            TabPosition = TabPosition + objApp.CentimetersToPoints(4.0)
            .TabStops.Add(Position:=TabPosition, Alignment:=2)
            TabPosition = TabPosition + objApp.CentimetersToPoints(3.1)
            .TabStops.Add(Position:=TabPosition, Alignment:=2)

            If withGPSDatasets Then

                TabPosition = TabPosition + objApp.CentimetersToPoints(2.5)
                .TabStops.Add(Position:=TabPosition, Alignment:=2)
                TabPosition = TabPosition + objApp.CentimetersToPoints(2.5)
                .TabStops.Add(Position:=TabPosition, Alignment:=2)
                ' The altitude tab stop is only added with GPS columns, matching the flags
                ' passed below.
                If DataHeader.HasValidGPSAltitude Then
                    TabPosition = TabPosition + objApp.CentimetersToPoints(2.5)
                    .TabStops.Add(Position:=TabPosition, Alignment:=2)
                End If
            End If

        End With
        '---------------

        If withGPSDatasets Then
            ColumnValuesHelperWithCaption(objApp, objDoc, ArrColumnCaption, ArrColumnValue, True, DataHeader.HasValidGPSAltitude, Dataset.CountSubDataset, SignalStatus, 3)
        Else
            ColumnValuesHelperWithCaption(objApp, objDoc, ArrColumnCaption, ArrColumnValue, False, False, Dataset.CountSubDataset, SignalStatus, 3)
        End If

    End Sub

#End Region

End Class
