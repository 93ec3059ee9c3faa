''' <summary>
''' One section of the Word report. CWord runs the sections in ExportOrder for every dataset; each appends
''' its part at the end of the open document through late binding.
''' </summary>
Friend MustInherit Class CWordBase

    ''' <summary>Position of the section in the report (from the application settings).</summary>
    Public MustOverride ReadOnly Property ExportOrder() As Integer

    ''' <summary>Appends the section for Dataset at the end of objDoc, if its settings enable it.</summary>
    Public MustOverride Sub OpenDataset(ByRef Dataset As Datasets.NBM.CDataset, ByRef objApp As Object, ByRef objDoc As Object)

    ''' <summary>
    ''' Starts a section: a section break (next page) when NewPage is set and the document holds text, the
    ''' orientation of the section, the bold caption, then an empty last paragraph with plain format and no tab stops.
    ''' </summary>
    Protected Sub SectionHeader(ByRef objApp As Object, ByRef objDoc As Object, ByVal Caption As String, ByVal NewPage As Boolean, ByVal Landscape As Boolean)
        Dim DocEnd As Integer = objDoc.Content.End - 1
        If NewPage And DocEnd > 0 Then
            objDoc.Range(DocEnd, DocEnd).InsertBreak(2) 'wdSectionBreakNextPage
        End If
        objDoc.Sections(objDoc.Sections.Count).PageSetup.Orientation = IIf(Landscape, 1, 0) 'wdOrientLandscape, wdOrientPortrait
        With objDoc.Paragraphs(objDoc.Paragraphs.Count).Range
            .Font.Bold = True
            .Font.Size = 14
            .InsertAfter(Caption)
            .InsertParagraphAfter()
        End With
        With objDoc.Paragraphs(objDoc.Paragraphs.Count).Range
            .Font.Bold = False
            .Font.Underline = False
            .Font.Size = 10
            .Font.Color = -16777216 'wdColorAutomatic
            .ParagraphFormat.TabStops.ClearAll()
        End With
    End Sub

End Class
