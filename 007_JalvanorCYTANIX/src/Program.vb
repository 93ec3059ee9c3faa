Imports Jalvanor.CYTANIX

''' <summary>
''' Start of the program: loads the settings, shows the main window and saves the settings on exit.
''' </summary>
Public Module Program

    <STAThread()> _
    Public Sub Main()
        Application.EnableVisualStyles()
        CApplicationSettings.Load()
        Application.Run(New MainForm())
        CApplicationSettings.Save()
    End Sub

End Module
