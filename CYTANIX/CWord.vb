''' <summary>
''' Open in Word: writes the datasets a getter hands out into a new Word document, every report section
''' (CWordInfo, CWordValues) in ExportOrder per dataset, shows the progress and then makes Word visible.
''' </summary>
Public Class CWord

    ''' <summary>Progress of the export; the sections count up ExportedImportedItems per sub-dataset.</summary>
    Friend Shared ProgressBox As ExportImportProgressBox

    Private Shared m_GetNextDataset As CTVCDataBaseLoggerHelper.GetNextDatasetForExportDelegate

    ''' <summary>
    ''' Exports every dataset GetNextDataset returns (Reset True starts over, Nothing ends) while the progress box
    ''' counts its sub-datasets.
    ''' </summary>
    Public Shared Sub OpenDatasetsInWord(ByVal GetNextDataset As CTVCDataBaseLoggerHelper.GetNextDatasetForExportDelegate)
        Dim Total As Integer = 0
        Dim Dataset As Datasets.NBM.CDataset = GetNextDataset(True)
        While Dataset IsNot Nothing
            Total += Dataset.CountSubDataset
            Dataset = GetNextDataset(False)
        End While
        m_GetNextDataset = GetNextDataset
        ProgressBox = New ExportImportProgressBox()
        ProgressBox.ShowModalImportDatasets(AddressOf Export, Total)
        ProgressBox.Dispose()
        ProgressBox = Nothing
    End Sub

    Private Shared Sub Export()
        Dim objApp As Object = CreateObject("Word.Application")
        Dim objDoc As Object = objApp.Documents.Add()
        Dim Sections As New List(Of CWordBase)
        Sections.Add(New CWordInfo())
        Sections.Add(New CWordValues())
        Sections.Sort(Function(a, b) a.ExportOrder.CompareTo(b.ExportOrder))

        Dim Dataset As Datasets.NBM.CDataset = m_GetNextDataset(True)
        While Dataset IsNot Nothing
            For Each Section As CWordBase In Sections
                Section.OpenDataset(Dataset, objApp, objDoc)
            Next
            Dataset = m_GetNextDataset(False)
        End While
        objApp.Visible = True
    End Sub

End Class
