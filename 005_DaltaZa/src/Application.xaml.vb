''' <summary>The updater starts with its one window, MainWindow (StartupUri), which checks for updates from its constructor.</summary>
Class Application
End Class
