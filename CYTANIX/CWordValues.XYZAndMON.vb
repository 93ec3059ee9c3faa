' Writes a values table into a Word document for two dataset header kinds, XYZ and MON. Option
' Strict Off allows the late-bound calls on the Object parameters. Each method gets caption
' strings and per-row value strings from CValuesHelpers, along with a signal-status array. It then
' bolds the document's last paragraph and gives it right-aligned tab stops. Finally it passes the
' captions and values to the column helpers.
Option Strict Off
Option Explicit On

Imports Jalvanor.Datasets.NBM

Partial Friend Class CWordValues
    Inherits CWordBase

#Region "Methods (1)"

#Region "Members (1)"

#Region "Private members (1)"

    Private Sub ValuesXYZ(ByRef Dataset As CDataset, ByRef objApp As Object, ByRef objDoc As Object)

        Dim ColumnCaptions() As String
        Dim ColumnValues()() As String
        Dim SignalStatus()() As Byte = Nothing


        ' The cast throws if the header is not a CDatasetHeaderXYZ, so this method must only be
        ' called for XYZ datasets.
        With CType(Dataset.DatasetHeader, CDatasetHeaderXYZ)
            ColumnCaptions = CValuesHelpers.GetColumnCaptionStringsXYZ(CType(Dataset.DatasetHeader, CDatasetHeaderXYZ))
            ' SignalStatus starts as Nothing, goes to the value-string helper, and is later passed
            ' on with the values.
            ColumnValues = CValuesHelpers.GetColumnValueStringsXYZ(CType(Dataset.DatasetHeader, CDatasetHeaderXYZ), SignalStatus)

        End With

        Dim m As Integer
        Dim n As Single
        ' Word's Paragraphs collection is 1-based, so Count selects the final paragraph.
        m = objDoc.Paragraphs.Count
        With objDoc.Paragraphs(m).Range
            .Font.Bold = True
            With .ParagraphFormat
                ' Tab alignment 2 is right-aligned. The stops accumulate from 4.4 cm and then
                ' every 2.9 cm, giving 4.4, 7.3, 10.2, 13.1 and 16.0 cm.
                n = objApp.CentimetersToPoints(4.4)
                .TabStops.Add(n, 2)
                n = n + objApp.CentimetersToPoints(2.9)
                .TabStops.Add(n, 2)
                n = n + objApp.CentimetersToPoints(2.9)
                .TabStops.Add(n, 2)
                n = n + objApp.CentimetersToPoints(2.9)
                .TabStops.Add(n, 2)
                n = n + objApp.CentimetersToPoints(2.9)
                .TabStops.Add(n, 2)
            End With
        End With

        ColumnCaptionsHelper(objDoc, ColumnCaptions, False, False)

        ColumnValuesHelper(objDoc, ColumnValues, False, False, Dataset.CountSubDataset, SignalStatus, 1)
    End Sub

    Private Sub ValuesMON(ByRef Dataset As CDataset, ByRef objApp As Object, ByRef objDoc As Object)


        Dim ColumnCaptions() As String
        Dim ColumnValues()() As String
        Dim SignalStatusMON()() As Byte = Nothing

        ' The cast throws unless the header is a CDatasetHeaderMON. The MON captions need no
        ' header.
        With CType(Dataset.DatasetHeader, CDatasetHeaderMON)
            ColumnCaptions = CValuesHelpers.GetColumnCaptionStringsMON()
            ColumnValues = CValuesHelpers.GetColumnValueStringsMON(CType(Dataset.DatasetHeader, CDatasetHeaderMON), SignalStatusMON)
        End With

        Dim m As Integer
        Dim n As Single
        m = objDoc.Paragraphs.Count
        With objDoc.Paragraphs(m).Range
            .Font.Bold = True
            With .ParagraphFormat
                ' The four right-aligned stops accumulate from 7 cm in 3 cm steps, giving 7, 10,
                ' 13 and 16 cm.
                n = objApp.CentimetersToPoints(7.0)
                .TabStops.Add(n, 2)
                n = n + objApp.CentimetersToPoints(3.0)
                .TabStops.Add(n, 2)
                n = n + objApp.CentimetersToPoints(3.0)
                .TabStops.Add(n, 2)
                n = n + objApp.CentimetersToPoints(3.0)
                .TabStops.Add(n, 2)
            End With
        End With

        ColumnCaptionsHelper(objDoc, ColumnCaptions, False, False)

        ColumnValuesHelper(objDoc, ColumnValues, False, False, Dataset.CountSubDataset, SignalStatusMON, 1)
    End Sub

#End Region

#End Region

#End Region

End Class
