' Stand-in for Visual Basic's Shell (Interaction.Shell) where Mono's own fails: it refuses a command line whose quote
' is left open, as in Shell("C:\WINDOWS\explorer.exe """ & Folder), and there is no C:\WINDOWS here. As on Windows, an
' open quote runs to the line's end, and a program of C:\WINDOWS is the one of that name on PATH (stubs/Shell).
' Everything else goes to Mono's Shell unchanged. Built into 2027AddIns, whose calls it answers before the import's.
Friend Module VisualBasicShell
    Function Shell(ByVal PathName As String, Optional ByVal Style As AppWinStyle = AppWinStyle.MinimizedFocus, Optional ByVal Wait As Boolean = False, Optional ByVal Timeout As Integer = -1) As Integer
        If PathName.Count(Function(c) c = """"c) Mod 2 = 1 Then PathName &= """"
        If PathName.StartsWith("C:\WINDOWS\", StringComparison.OrdinalIgnoreCase) Then PathName = PathName.Substring(11)
        Return Interaction.Shell(PathName, Style, Wait, Timeout)
    End Function
End Module
