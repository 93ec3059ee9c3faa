Imports Jalvanor.CYTANIX

''' <summary>
''' Start of the program: loads the settings, shows the main window and saves the settings on exit.
''' </summary>
Public Module Program

    <STAThread()> _
    Public Sub Main()
        Application.EnableVisualStyles()
        CApplicationSettings.Load()
        CSharedObjects.IsWordAvailable = CanCreate("Word.Application")
        CSharedObjects.IsExcelAvailable = CanCreate("Excel.Application")
        CTVCDataBaseLoggerHelper.WordExport = AddressOf CWord.OpenDatasetsInWord
        Application.Run(New MainForm(Environment.GetCommandLineArgs().Skip(1).ToArray()))
        CApplicationSettings.Save()
    End Sub

    ''' <summary>
    ''' True if an object of the given ProgID can be created.
    ''' </summary>
    Private Function CanCreate(ByVal strProgID As String) As Boolean
        Try
            Return CreateObject(strProgID) IsNot Nothing
        Catch
            Return False
        End Try
    End Function

End Module
