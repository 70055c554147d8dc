''' <summary>
''' Starts the installer window. In quiet mode MainWindow installs and closes itself in its constructor (which also
''' ends the application), so only a window still open is shown. The libraries it needs come from its own resources
''' (EmbeddedLibraries).
''' </summary>
Class Application
    Shared Sub New()
        EmbeddedLibraries.Load()
    End Sub

    Private Sub Application_Startup(sender As Object, e As System.Windows.StartupEventArgs) Handles Me.Startup
        Dim Installer As New MainWindow
        If Windows.Count > 0 Then Installer.Show() Else Shutdown()
    End Sub
End Class
