' Writes an information section into a document through the late-bound Word object model: a
' heading, then up to three bordered tables for device, location and comment data taken from the
' dataset and its header. OpenDataset is the entry point; it picks the tables from the
' application's print settings. Each helper builds its table on the document's last paragraph and
' finishes by inserting a new paragraph after the new last one. The next table or section
' therefore starts below the previous one. The helpers must run in this sequence because each
' relies on the paragraph the previous step left at the end.
Imports Jalvanor.MeasurementShared
Imports System.Drawing.Printing
Friend Class CWordInfo
    Inherits CWordBase

    '================================================================================================
    'functions
    '================================================================================================

    Public Overrides ReadOnly Property ExportOrder() As Integer
        Get
            ' The order is read from the settings on every access, so a changed setting takes
            ' effect without recreating this object.
            Return CApplicationSettings.PrintReportInfoOrder
        End Get
    End Property

    Public Overrides Sub OpenDataset(ByRef Dataset As Datasets.NBM.CDataset, ByRef objApp As Object, ByRef objDoc As Object)
        ' When all four info options are off, the method returns before the heading is written, so
        ' no empty caption is left in the document.
        If CApplicationSettings.PrintReportDeviceInfo = False And CApplicationSettings.PrintReportCalDueDate = False And _
           CApplicationSettings.PrintReportLocation = False And CApplicationSettings.PrintReportComment = False Then Return
        Dim DocText As Object
        'Main form caption
        DocText = CDictionary.GetDictionaryEntry("TVInfoReportCaption")
        SectionHeader(objApp, objDoc, DocText, True, False)

        ' With only the due-date option on, the device table is still built, but only its caption
        ' row is filled.
        If CApplicationSettings.PrintReportDeviceInfo = True Or CApplicationSettings.PrintReportCalDueDate = True Then
            InfoDevice(Dataset, objApp, objDoc)
        End If

        If CApplicationSettings.PrintReportLocation = True Then
            InfoLocation(Dataset, objApp, objDoc)
        End If

        If CApplicationSettings.PrintReportComment = True Then
            InfoComment(Dataset, objApp, objDoc)
        End If

    End Sub

    Private Sub InfoDevice(ByRef Dataset As Datasets.NBM.CDataset, ByRef objApp As Object, ByRef objDoc As Object)
        Dim TextLine As String, TextCaption As String, DevModelSN As String
        Dim RowNo As Integer, RowLast As Integer, iColumnWidth As Integer
        Dim Header As Datasets.NBM.CDatasetHeader = Dataset.DatasetHeader

        Const WIDTH_NAME = 1.5

        If CApplicationSettings.PrintReportDeviceInfo And CApplicationSettings.PrintReportCalDueDate Then
            'not implemented yet
            RowLast = 2
        Else
            RowLast = 2
        End If

        ' The table is placed over the range of the last paragraph, so it lands at the end of the
        ' document, on the paragraph left by the previous step.
        RowNo = objDoc.Paragraphs.Count()
        'add table after last paragraph containing device info
        Dim RangeDeviceInfo As Object = objDoc.Paragraphs(RowNo).Range
        ' Row 1 holds the caption and row 2 the data; the third column is never written here.
        Dim TableDeviceInfo As Object = RangeDeviceInfo.Tables.Add(Range:=RangeDeviceInfo, NumRows:=RowLast, NumColumns:=3)

        iColumnWidth = TableDeviceInfo.Columns(1).Width
        iColumnWidth = iColumnWidth - objApp.CentimetersToPoints(WIDTH_NAME)

        ' Bold is set through the application's selection over the whole table before any cell is
        ' filled.
        TableDeviceInfo.Select()
        objApp.Selection.Font.Bold = True
        With TableDeviceInfo.Borders
            ' Line style 1 is a single line, and width 4 is the half-point line width in the Word
            ' enumerations.
            .InsideLineStyle = 1
            .InsideLineWidth = 4
            .OutsideLineStyle = 1
            .OutsideLineWidth = 4
        End With
        '-------------------------------------------------------------------------
        'cell caption
        '-------------------------------------------------------------------------
        RowNo = 1
        TextLine = CDictionary.GetDictionaryEntry("labelDSHeaderDevice")
        TableDeviceInfo.Cell(RowNo, 1).Range.InsertAfter(TextLine)

        If CApplicationSettings.PrintReportDeviceInfo = True Then
            'create string with serial number for device and module
            RowNo = RowNo + 1
            TextLine = CDictionary.GetDictionaryEntry("labelDSHeaderModel")
            TextCaption = CDictionary.GetDictionaryEntry("labelDSHeaderSN")
            ' RM2 headers name the model with their device type; other headers by their product name.
            If TypeOf Header Is Datasets.NBM.CDatasetHeaderHST_RM2 Then
                ' The device type text is appended straight after the fixed prefix, with no
                ' separator in between.
                DevModelSN = "RadMan 2" + CType(Header, Datasets.NBM.CDatasetHeaderHST_RM2).DeviceType.ToString()
            Else
                DevModelSN = Header.DeviceProductName
            End If
            ' Cell (2,1) gets two lines, each laid out as label, tab, value: model first, then
            ' serial number.
            TextLine = TextLine + vbTab + DevModelSN + vbCrLf
            TextLine = TextLine & TextCaption & vbTab & Header.DeviceSerialNumber
            TableDeviceInfo.Cell(RowNo, 1).Range.InsertAfter(TextLine)
            'add standard and part #
            TextLine = Header.StandardName & vbCrLf
            TextLine = TextLine & CDictionary.GetDictionaryEntry("labelPartNumber") & vbTab & Header.PartNumber
            ' Cell (2,2) holds the standard name on its first line and the labelled part number on
            ' its second.
            TableDeviceInfo.Cell(RowNo, 2).Range.InsertAfter(TextLine)
        End If

        'show next paragraph in TextFrame object
        RowNo = objDoc.Paragraphs.Count()
        ' A fresh paragraph after the table gives the next section its own paragraph to build on
        ' instead of the table cell area.
        objDoc.Paragraphs(RowNo).Range.InsertParagraphAfter()
    End Sub

    Private Sub InfoLocation(ByRef Dataset As Datasets.NBM.CDataset, ByRef objApp As Object, ByRef objDoc As Object)
        Dim TextLine As String
        Dim RowNo As Integer, iColumnWidth As Integer
        Dim Header As Datasets.NBM.CDatasetHeader = Dataset.DatasetHeader
        Const WIDTH_NAME = 2.7
        ' The flag is kept as Object and later used directly in the If conditions, where it is
        ' converted to Boolean.
        Dim hasGPS As Object = Header.HasGPS

        RowNo = objDoc.Paragraphs.Count()

        'add table after last paragraph containing device info
        Dim RangeLocationInfo As Object = objDoc.Paragraphs(RowNo).Range
        Dim TableLocationInfo As Object = RangeLocationInfo.Tables.Add(Range:=RangeLocationInfo, NumRows:=2, NumColumns:=2)

        iColumnWidth = TableLocationInfo.Columns(1).Width
        ' The tab stop sits 2.7 cm (about 76.5 points) short of the column width. For a 150-point
        ' column: 150 - 76.5 = 73.5, stored in the Integer as 73.
        iColumnWidth = iColumnWidth - objApp.CentimetersToPoints(WIDTH_NAME)

        TableLocationInfo.Select()
        objApp.Selection.Font.Bold = True
        With TableLocationInfo
            .Borders.InsideLineStyle = 1
            .Borders.InsideLineWidth = 4
            .Borders.OutsideLineStyle = 1
            .Borders.OutsideLineWidth = 4
            '
            'start filling table beginning with location
            '
            'cell caption
            '-------------------------------------------------------------------------
            TextLine = CDictionary.GetDictionaryEntry("labelDSInfoLocation")
            .Cell(1, 1).Range.InsertAfter(TextLine)
            TextLine = CDictionary.GetDictionaryEntry("labelDSHeaderLocation")
            ' The altitude value, in the unit chosen in the settings, is added only when GPS data
            ' exists and the header marks the altitude as valid. Its label text follows the value.
            If hasGPS And Header.HasValidGPSAltitude Then
                'only if we have a valid altitude
                TextLine = TextLine & vbTab & CSharedObjects.GPSAltitudeToString(Header.GPSAltitude, CApplicationSettings.GPSAltitudeUnit)
                TextLine = TextLine & CDictionary.GetDictionaryEntry("labelDSHeaderAltitude")
            End If

            'Set tablestops for cell content alignment
            .Cell(1, 2).Range.ParagraphFormat.TabStops.Add(Position:=iColumnWidth, Alignment:=2)
            .Cell(1, 2).Range.InsertAfter(TextLine)

            If Dataset.Address <> String.Empty Then
                .Cell(2, 1).Range.InsertAfter(Dataset.Address)
                .Cell(2, 1).Range.Select()
                ' Moving the selection end back by one leaves out the end-of-cell marker, so only
                ' the address text is measured.
                objApp.Selection.End -= 1
                ' Statistic 1 counts lines. A one-line address gives 1 and gets an extra line
                ' break, so the cell is always at least two lines tall and matches the GPS cell
                ' beside it.
                If objApp.Selection.Range.ComputeStatistics(1) < 2 Then
                    .Cell(2, 1).Range.InsertAfter(vbCrLf)
                End If
            Else
                ' Without an address, a blank line keeps the same two-line height.
                .Cell(2, 1).Range.InsertAfter(vbCrLf)
            End If

            ' Without GPS, cell (2,2) stays empty and gets no tab stop.
            If hasGPS Then
                TextLine = CDictionary.GetDictionaryEntry("labelDSHeaderLatitude")
                ' The line break vbCr + vbLf is the same as the vbCrLf used elsewhere.
                TextLine = TextLine + vbTab + CSharedObjects.LatitudeValueToString(Header.GPSLatitude, CApplicationSettings.GPSFormat) + vbCr + vbLf
                TextLine = TextLine + CDictionary.GetDictionaryEntry("labelDSHeaderLongitude")
                TextLine = TextLine + vbTab + CSharedObjects.LongitudeValueToString(Header.GPSLongitude, CApplicationSettings.GPSFormat)
                'Set tablestops for cell content alignment
                .Cell(2, 2).Range.ParagraphFormat.TabStops.Add(Position:=iColumnWidth, Alignment:=2)

                .Cell(2, 2).Range.InsertAfter(TextLine)
            End If
        End With
        '-------------------------------------------------------------------------------

        'show next paragraph in TextFrame object
        RowNo = objDoc.Paragraphs.Count()
        objDoc.Paragraphs(RowNo).Range.InsertParagraphAfter()
    End Sub

    Private Sub InfoComment(ByRef Dataset As Datasets.NBM.CDataset, ByRef objApp As Object, ByRef objDoc As Object)
        Dim TextLine As String
        Dim RowNo As Integer
        Const RowLast As Integer = 2

        RowNo = objDoc.Paragraphs.Count()

        'add table with two rows after last paragraph containing text string/date/limits table
        Dim RangeComment As Object = objDoc.Paragraphs(RowNo).Range
        ' The caption goes in row 1 and the comment text in row 2.
        Dim TableComment As Object = RangeComment.Tables.Add(Range:=RangeComment, NumRows:=RowLast, NumColumns:=1)

        TableComment.Select()
        objApp.Selection.Font.Bold = True
        With TableComment
            .Borders.InsideLineStyle = 1
            .Borders.InsideLineWidth = 4
            .Borders.OutsideLineStyle = 1
            .Borders.OutsideLineWidth = 4

            TextLine = CDictionary.GetDictionaryEntry("labelDSInfoComment")
            .Cell(1, 1).Range.InsertAfter(TextLine)
            If Dataset.TextComment <> String.Empty Then
                '0002202: if the textcomment contains xml or html tags, they are not shown (word interpretes these
                'tags). 
                'there seems to be no simple way to overcome this (keyhandler, add msview object, etc.) so that it is simply not printed.
                .Cell(2, 1).Range.InsertAfter(Dataset.TextComment)
                ' The comment cell is measured the same way as the address cell. A one-line
                ' comment is padded to two lines.
                .Cell(2, 1).Range.Select()
                objApp.Selection.End -= 1

                If objApp.Selection.Range.ComputeStatistics(1) < 2 Then
                    .Cell(2, 1).Range.InsertAfter(vbCrLf)
                End If
            Else
                'empty line if no comment text
                .Cell(2, 1).Range.InsertAfter(vbCrLf)
            End If
        End With

        '-------------------------------------------------------------------------------

        'show next paragraph in TextFrame object
        RowNo = objDoc.Paragraphs.Count()
        ' The closing paragraph leaves room after the comment table for whatever the caller writes
        ' next.
        objDoc.Paragraphs(RowNo).Range.InsertParagraphAfter()
    End Sub
End Class
