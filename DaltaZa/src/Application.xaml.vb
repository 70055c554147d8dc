''' <summary>The updater starts with its one window, MainWindow (StartupUri), which checks for updates from its constructor;
''' the libraries it needs come from its own resources (EmbeddedLibraries).</summary>
Class Application
    Shared Sub New()
        EmbeddedLibraries.Load()
    End Sub
End Class
