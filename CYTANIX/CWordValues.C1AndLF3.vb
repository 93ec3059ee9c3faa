' Writes the value tables for two dataset header kinds, CON and LF3, into a Word document through
' late-bound Word objects. Each routine casts the dataset header to its concrete type and asks
' CValuesHelpers for column captions and value strings, sharing a SignalStatus array that starts
' as Nothing. It then formats the document's last paragraph and sets tab stops that position the
' tab-separated columns. Finally it hands the strings to the shared column-writing helpers, so the
' tab stops must already be in place when those helpers insert the rows.
Imports Jalvanor.Constants
Imports Jalvanor.Constants.NBM
Imports Jalvanor.Constants.NBM.LogFileConstants
Imports Jalvanor.Constants.NBM.MSWordConstants
Imports Jalvanor.Datasets.NBM
Imports Word = Microsoft.Office.Interop.Word

Partial Class CWordValues
    Inherits CWordBase


#Region "Word - Device header section CON"

    ''' <summary>
    ''' Hilfsroutine,
    ''' um Daten für CFC dieser Dateiserie in das Word Dokument zu schreiben.
    ''' </summary>
    ''' <param name="Dataset">CDataset</param>
    ''' <param name="objApp">Application</param>
    ''' <param name="objDoc">Document</param>
    Private Sub ValuesC1(ByRef Dataset As CDataset, _
                         ByRef objApp As Object, _
                         ByRef objDoc As Object)

        ' Starts empty; it is passed to the value-string helper and then on to the writing helper
        ' along with the values.
        Dim SignalStatus()() As Byte = Nothing

        ' CType throws InvalidCastException if the header is not a CDatasetHeaderCON, so only CON
        ' datasets may reach this routine.
        Dim DeviceHeader As CDatasetHeaderCON = CType(Dataset.DatasetHeader, CDatasetHeaderCON)

        ' GPS columns appear only when the application setting and the header both allow them;
        ' this one flag drives the captions, the values, two or three extra tab stops and the
        ' writing helper's GPS arguments, keeping column counts in step.
        Dim withGPSDatasets As Boolean = CApplicationSettings.GPSDataSubDatasetsVisible And _
                                         DeviceHeader.HasGPS
        ' Ranged mode adds a second caption part and a centered tab stop for the extra value
        ' column.
        Dim isRanged As Boolean = (DeviceHeader.StoreRange = teNBM.CConstStoreMode_Range)

        ' Captions and values are built with the same flags so their column counts agree with the
        ' tab stops set below.
        Dim ColumnCaptions() As String = CValuesHelpers.GetColumnCaptionStringsC1(DeviceHeader, isRanged, withGPSDatasets)
        Dim ColumnValues()() As String = CValuesHelpers.GetColumnValueStringsC1(DeviceHeader, Dataset.SubDatasets, isRanged, SignalStatus, withGPSDatasets)

        '------------------------------------
        'query: paragraph count as new starting point
        Dim iParagraphIndex As Integer = objDoc.Paragraphs.Count
        '------------------------------------
        '... with bold setting for MdD and MU
        objDoc.Paragraphs(iParagraphIndex).Range.Font.Bold = True
        ' The red zoom label gets its own paragraph, so the index moves to the new empty paragraph
        ' that receives the caption.
        If DeviceHeader.TempZoomed Then
            'Insert the zoomed info into document.
            With objDoc.Paragraphs(iParagraphIndex).Range
                .Font.Color = Word.WdColor.wdColorRed
                .InsertAfter(CDictionary.GetDictionaryEntry("labelDSZoomed"))
                .InsertParagraphAfter()
            End With
            iParagraphIndex += 1
        End If

        ' Two paragraph marks follow the caption, leaving a blank line and a fresh last paragraph
        ' that becomes the table's start.
        With objDoc.Paragraphs(iParagraphIndex).Range
            '------------------------------------------------------------------------
            Dim sTableCaption As String = CValuesHelpers.GetTableCaptionC1(DeviceHeader)
            If isRanged Then
                ' The second caption part follows a tab, and the 8.8 cm left tab stop lines it up
                ' above the ranged value column.
                sTableCaption &= vbTab & CValuesHelpers.GetTableCaptionC1a()
                .ParagraphFormat.TabStops.Add(Position:=objApp.CentimetersToPoints(8.8), Alignment:=Microsoft.Office.Interop.Word.WdTabAlignment.wdAlignTabLeft)
            End If
            With .Font
                .Color = Word.WdColor.wdColorGray40
            End With
            .InsertAfter(sTableCaption)
            .InsertParagraphAfter()
            .InsertParagraphAfter()
        End With


        '------------------------------------
        'query: paragraph count as new starting point
        iParagraphIndex = objDoc.Paragraphs.Count
        '------------------------------------

        With objDoc.Paragraphs(iParagraphIndex).Range
            '------------------------------------
            'Werte einfügen
            .ParagraphFormat.TabStops.ClearAll()
            ' The gray caption color and its 8.8 cm tab stop would carry into the table paragraph,
            ' so both are reset here.
            .Font.Color = Word.WdColor.wdColorAutomatic
            '------------------------------------
            .Font.Bold = True
        End With
        '------------------------------------------------------------------------
        'Setze Tabulatoren für Tabelle gemäß Muster, plus individuelle Zeit/Datum/AL
        With objDoc.Paragraphs(iParagraphIndex).Range.ParagraphFormat
            Dim fTabPos As Single
            ' Tab positions accumulate; without ranged mode but with GPS and altitude they land at
            ' 1.2, 7.8, 11.2, 13.7 and 16.2 cm, and with ranged mode at 1.2, 7.8, 8.8, 12.2, 14.7
            ' and 17.2 cm.
            fTabPos = objApp.CentimetersToPoints(1.2)
            .TabStops.Add(Position:=fTabPos, Alignment:=Word.WdTabAlignment.wdAlignTabLeft)
            'several values: right alignment for the same spacing
            fTabPos += objApp.CentimetersToPoints(6.6)
            .TabStops.Add(Position:=fTabPos, Alignment:=Word.WdTabAlignment.wdAlignTabRight)
            'one value: indented centered for last value column
            If isRanged Then
                fTabPos += objApp.CentimetersToPoints(1)
                .TabStops.Add(Position:=fTabPos, Alignment:=Word.WdTabAlignment.wdAlignTabCenter)
            End If
            If withGPSDatasets Then
                fTabPos += objApp.CentimetersToPoints(3.4)
                .TabStops.Add(Position:=fTabPos, Alignment:=Word.WdTabAlignment.wdAlignTabRight)
                fTabPos += objApp.CentimetersToPoints(2.5)
                .TabStops.Add(Position:=fTabPos, Alignment:=Word.WdTabAlignment.wdAlignTabRight)
                ' The altitude column exists only for a valid altitude, and the same flag goes to
                ' the writing helper so the rows have exactly one column per stop.
                If DeviceHeader.HasValidGPSAltitude Then
                    fTabPos += objApp.CentimetersToPoints(2.5)
                    .TabStops.Add(Position:=fTabPos, Alignment:=Word.WdTabAlignment.wdAlignTabRight)
                End If
            End If

        End With

        ' The branches differ only in the GPS flags; without GPS the altitude flag is forced False
        ' even if the header reports a valid altitude.
        If withGPSDatasets Then
            ColumnValuesHelperWithCaption(objApp, objDoc, ColumnCaptions, ColumnValues, _
                                          True, DeviceHeader.HasValidGPSAltitude, _
                                          Dataset.CountSubDataset, SignalStatus, 2)
        Else
            ColumnValuesHelperWithCaption(objApp, objDoc, ColumnCaptions, ColumnValues, _
                                          False, False, _
                                          Dataset.CountSubDataset, SignalStatus, 2)
        End If
    End Sub
#End Region


#Region "Word - Device header section LF3"
    ''' <summary>
    ''' Writes the LF3 table with a fixed layout: no zoom label, caption line, ranged column or GPS
    ''' columns, and the values come from the header alone rather than from the sub-datasets.
    ''' </summary>
    Private Sub ValuesLF3(ByRef Dataset As CDataset, ByRef objApp As Object, ByRef objDoc As Object)
        Dim SignalStatus()() As Byte = Nothing

        ' CType throws InvalidCastException unless the header is a CDatasetHeaderLF3.
        Dim DeviceHeader As CDatasetHeaderLF3 = CType(Dataset.DatasetHeader, CDatasetHeaderLF3)

        Dim ColumnCaptions() As String = CValuesHelpers.GetColumnCaptionStringsLF3(DeviceHeader)
        Dim ColumnValues()() As String = CValuesHelpers.GetColumnValueStringsLF3(DeviceHeader, SignalStatus)
        '------------------------------------
        'query: paragraph count as new starting point
        Dim iParagraphIndex As Integer = objDoc.Paragraphs.Count
        '------------------------------------
        With objDoc.Paragraphs(iParagraphIndex).Range
            '------------------------------------
            'Measuring Mode invisible
            .Font.Bold = True
            With .ParagraphFormat
                Dim fTabPos As Single
                ' Six right-aligned stops at 4.4, 6.9, 9.4, 11.9, 14.4 and 16.9 cm.
                fTabPos = objApp.CentimetersToPoints(4.4)
                .TabStops.Add(Position:=fTabPos, Alignment:=Word.WdTabAlignment.wdAlignTabRight)
                'several values: right alignment for the same spacing
                fTabPos += objApp.CentimetersToPoints(2.5)
                .TabStops.Add(Position:=fTabPos, Alignment:=Word.WdTabAlignment.wdAlignTabRight)
                fTabPos += objApp.CentimetersToPoints(2.5)
                .TabStops.Add(Position:=fTabPos, Alignment:=Word.WdTabAlignment.wdAlignTabRight)
                fTabPos += objApp.CentimetersToPoints(2.5)
                .TabStops.Add(Position:=fTabPos, Alignment:=Word.WdTabAlignment.wdAlignTabRight)
                fTabPos += objApp.CentimetersToPoints(2.5)
                .TabStops.Add(Position:=fTabPos, Alignment:=Word.WdTabAlignment.wdAlignTabRight)
                fTabPos += objApp.CentimetersToPoints(2.5)
                .TabStops.Add(Position:=fTabPos, Alignment:=Word.WdTabAlignment.wdAlignTabRight)
            End With
        End With


        '------------------------------------------------------------------------
        'Werte einfügen
        ColumnCaptionsHelper(objDoc, ColumnCaptions, False, False)
        ' Captions are written first by their own helper, then the rows follow, using the tab
        ' stops set on the last paragraph.
        ColumnValuesHelper(objDoc, ColumnValues, False, False, Dataset.CountSubDataset, SignalStatus, 1)
    End Sub
#End Region


End Class
