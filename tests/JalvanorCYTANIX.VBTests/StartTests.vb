Imports System.IO
Imports System.Threading
Imports System.Windows.Forms
Imports Jalvanor.CYTANIX
Imports Xunit

Public Class StartTests

    <Fact>
    Public Sub StartReadsSettingsAndWritesThemBackOnExit()
        ' Points the settings at a temp file, so the test controls the XML that Load reads and can
        ' inspect what Save writes.
        CApplicationSettings.SettingsFile = Path.Combine(Path.GetTempPath(), "CYTANIX_StartTest.xml")
        File.WriteAllText(CApplicationSettings.SettingsFile, "<Settings><GPSFormat>DMS</GPSFormat><SelectedCOMPort>/dev/ttyUSB99</SelectedCOMPort></Settings>")
        Dim strFormatSeen As String = Nothing
        ' Main runs on its own STA thread because Windows Forms needs a single-threaded apartment
        ' and Application.Run blocks the thread until the message loop ends.
        Dim t As New Thread(Sub() Program.Main())
        t.SetApartmentState(ApartmentState.STA)
        t.Start()
        ' Polls up to 100 times at 200 ms, about 20 seconds, for the main window to open.
        For i As Integer = 1 To 100
            If Application.OpenForms.Count > 0 Then Exit For
            Thread.Sleep(200)
        Next
        Dim f As Form = Application.OpenForms(0)
        ' Reading and changing the setting on the form's own thread avoids cross-thread access;
        ' Application.Exit ends Application.Run, so Main goes on to Save.
        f.Invoke(Sub()
                     strFormatSeen = CApplicationSettings.GPSFormat
                     CApplicationSettings.GPSFormat = "MINDEC"
                     Application.Exit()
                 End Sub)
        Assert.True(t.Join(30000))
        Assert.Equal("DMS", strFormatSeen)
        ' The file holding MINDEC shows that the exit path wrote back the value changed while
        ' running.
        Assert.Contains("<GPSFormat>MINDEC</GPSFormat>", File.ReadAllText(CApplicationSettings.SettingsFile))
    End Sub

End Class
