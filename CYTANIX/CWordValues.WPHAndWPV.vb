' Writes two kinds of dataset value tables, WPH and WPV, into a Word document by late-bound calls
' on the Application and Document objects, which is why Option Strict is off. Each method gets
' column captions, per-row value strings and a per-cell state table from CValuesHelpers. It then
' appends a caption paragraph at the end of the document and sets tab stops on the new last
' paragraph. Finally it hands the strings to the class's column output helpers, so the table text
' picks up those tab stops.
Option Strict Off
Option Explicit On

Imports Jalvanor.Datasets.NBM
Imports Jalvanor.Datasets

Partial Friend Class CWordValues
    Inherits CWordBase

#Region " Internal methods "

    Private Sub ValuesWPH(ByRef Dataset As CDataset, ByRef objApp As Object, ByRef objDoc As Object)

        Dim strColumnCaptions() As String
        Dim strColumnValues()() As String
        ' Starts as Nothing and is passed to the value-string helper and then to the output helper
        ' as the per-cell state table.
        Dim bteStates()() As Byte = Nothing

        'Output of table headers
        Dim Header As CDatasetHeaderWPH = CType(Dataset.DatasetHeader, CDatasetHeaderWPH)
        ' Starts False; the later tab-stop and output branches read whatever value it holds after
        ' the two helper calls.
        Dim boolGPSHeights As Boolean = False

        'get captions for scan table
        strColumnCaptions = CValuesHelpers.GetColumnCaptionStringsWPH(Header, boolGPSHeights)
        'get values for scan table
        strColumnValues = CValuesHelpers.GetColumnValueStringsWPH(Header, Dataset.SubDatasets, bteStates, boolGPSHeights)

        ' Word's Paragraphs collection is 1-based, so Count indexes the last paragraph, where all
        ' text is appended.
        Dim intParagraphsCount As Integer = objDoc.Paragraphs.Count

        objDoc.Paragraphs(intParagraphsCount).Range.Font.Bold = True

        ' Adds a red notice (Word colour 255) for a zoomed dataset; the increment moves the index
        ' onto the paragraph created by InsertParagraphAfter.
        If Header.TempZoomed Then
            With objDoc.Paragraphs(intParagraphsCount).Range
                .Font.Color = 255
                .InsertAfter(CDictionary.GetDictionaryEntry("labelDSZoomed"))
                .InsertParagraphAfter()
            End With
            intParagraphsCount += 1
        End If

        With objDoc.Paragraphs(intParagraphsCount).Range
            .Font.Color = 10066329
            .InsertAfter(CValuesHelpers.GetTableCaptionWPH(Header, Dataset.SubDatasets.Count))
            .InsertParagraphAfter()
            ' Two paragraph marks leave an empty line after the caption and a fresh last paragraph
            ' for the table.
            .InsertParagraphAfter()
        End With

        ' Re-read because the inserts above added paragraphs; the font and tab settings must land
        ' on the new last paragraph.
        intParagraphsCount = objDoc.Paragraphs.Count
        With objDoc.Paragraphs(intParagraphsCount).Range.Font
            ' -16777216 is Word's automatic colour, which resets the grey used for the caption.
            .Color = -16777216
            .Bold = True
        End With

        ' Positions add up: 1.2 cm left-aligned (0), then right-aligned (2) at 8.2 cm and 11.8 cm.
        ' GPS heights add 14.3 cm and 16.8 cm, and a valid GPS altitude adds 19.3 cm.
        With objDoc.Paragraphs(intParagraphsCount).Range.ParagraphFormat
            'Calculate Tabulating
            Dim sngTabpos As Single
            'Tabulating first column
            sngTabpos = objApp.CentimetersToPoints(1.2)
            .TabStops.Add(Position:=sngTabpos, Alignment:=0)
            'Tabulating second column
            sngTabpos = sngTabpos + objApp.CentimetersToPoints(7.0)
            .TabStops.Add(Position:=sngTabpos, Alignment:=2)
            'Tabulating third column and other columns
            sngTabpos = sngTabpos + objApp.CentimetersToPoints(3.6)
            .TabStops.Add(Position:=sngTabpos, Alignment:=2)

            ' Adding these stops only with GPS heights keeps the tab count equal to the number of
            ' columns written below.
            If boolGPSHeights = True Then
                sngTabpos = sngTabpos + objApp.CentimetersToPoints(2.5)
                .TabStops.Add(Position:=sngTabpos, Alignment:=2)
                sngTabpos = sngTabpos + objApp.CentimetersToPoints(2.5)
                .TabStops.Add(Position:=sngTabpos, Alignment:=2)
                If Header.HasValidGPSAltitude Then
                    sngTabpos = sngTabpos + objApp.CentimetersToPoints(2.5)
                    .TabStops.Add(Position:=sngTabpos, Alignment:=2)
                End If
            End If
        End With

        If boolGPSHeights = True Then
            ' The two calls differ only in the flags; the altitude flag is forwarded only when GPS
            ' heights are shown.
            ColumnValuesHelperWithCaption(objApp, objDoc, strColumnCaptions, strColumnValues, True, Header.HasValidGPSAltitude, Dataset.CountSubDataset, bteStates, 3)
        Else
            ColumnValuesHelperWithCaption(objApp, objDoc, strColumnCaptions, strColumnValues, False, False, Dataset.CountSubDataset, bteStates, 3)
        End If

    End Sub

    Private Sub ValuesWPV(ByRef Dataset As CDataset, ByRef objApp As Object, ByRef objDoc As Object)

        Dim strColumnCaptions() As String
        Dim strColumnValues()() As String
        Dim bteStates()() As Byte = Nothing

        Dim Header As CDatasetHeaderWPV = CType(Dataset.DatasetHeader, CDatasetHeaderWPV)
        'get captions for scan table
        strColumnCaptions = CValuesHelpers.GetColumnCaptionStringsWPV(Header)
        'get values for scan table
        strColumnValues = CValuesHelpers.GetColumnValueStringsWPV(Header, bteStates)

        'Output of table headers
        Dim strTableCaption As String = CValuesHelpers.GetTableCaptionWPV(Header)

        Dim intParagraphsCount As Integer = objDoc.Paragraphs.Count

        ' Bold is set on the last paragraph before the caption is appended, so the inserted
        ' caption text is bold too.
        objDoc.Paragraphs(intParagraphsCount).Range.Font.Bold = True
        With objDoc.Paragraphs(intParagraphsCount).Range
            .Font.Color = 10066329
            .InsertAfter(strTableCaption)
            .InsertParagraphAfter()
            .InsertParagraphAfter()
        End With

        intParagraphsCount = objDoc.Paragraphs.Count
        With objDoc.Paragraphs(intParagraphsCount).Range.Font
            .Color = -16777216
            .Bold = True
        End With
        With objDoc.Paragraphs(intParagraphsCount).Range
            .Font.Bold = True
            With .ParagraphFormat
                'Calculate parameters of Tabulating
                Dim sngTabpos As Single
                'Tabulating first column
                sngTabpos = objApp.CentimetersToPoints(4.2)
                .TabStops.Add(Position:=sngTabpos, Alignment:=0)
                'Tabulating second column
                sngTabpos = sngTabpos + objApp.CentimetersToPoints(7.6)
                .TabStops.Add(Position:=sngTabpos, Alignment:=2)
                'Tabulating third column and other columns
                sngTabpos = sngTabpos + objApp.CentimetersToPoints(4.1)
                .TabStops.Add(Position:=sngTabpos, Alignment:=2)
            End With
        End With

        ' Captions and values are written by separate helpers here, both with the two flags False,
        ' and the value rows use start argument 1 rather than 3.
        ColumnCaptionsHelper(objDoc, strColumnCaptions, False, False)
        ColumnValuesHelper(objDoc, strColumnValues, False, False, Dataset.CountSubDataset, bteStates, 1)

    End Sub

#End Region

End Class
