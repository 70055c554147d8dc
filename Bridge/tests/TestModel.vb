Imports System.IO

<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Runs the host program on a copy of the sample model, as a user would from the command line.</summary>
Public Module TestModel
    Public Function Copy(Optional source As String = Nothing) As String
        Dim outDir = Path.GetDirectoryName(GetType(TestModel).Assembly.Location)
        Dim file = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".xml")
        IO.File.Copy(If(source, Path.Combine(outDir, "../stubs/RevitHost/Sample.xml")), file)
        Return file
    End Function

    Public Function RunHost(model As String, button As String) As String
        Dim writer As New StringWriter()
        Dim previous = Console.Out
        Console.SetOut(writer)
        Try
            RevitHost.Program.AutoClose = True
            RevitHost.Program.Run(model, button)
        Finally
            Console.SetOut(previous)
        End Try
        Return writer.ToString()
    End Function

    ''' <summary>Runs a button with the shell stand-ins (stubs/Shell) on the path; gives what they were asked to open.</summary>
    Public Function RunHostOpening(model As String, button As String) As String
        Dim opened = Path.GetTempFileName(), before = Environment.GetEnvironmentVariable("PATH")
        Environment.SetEnvironmentVariable("RFHOST_OPENED", opened)
        Environment.SetEnvironmentVariable("PATH", Path.GetFullPath(Path.Combine(Path.GetDirectoryName(GetType(TestModel).Assembly.Location), "../stubs/Shell")) & ":" & before)
        Try
            RunHost(model, button)
            ' The opener runs as a process of its own: wait for what it writes.
            For i = 1 To 50
                If New FileInfo(opened).Length > 0 Then Exit For
                Threading.Thread.Sleep(100)
            Next
        Finally
            Environment.SetEnvironmentVariable("PATH", before)
            Environment.SetEnvironmentVariable("RFHOST_OPENED", Nothing)
        End Try
        Return IO.File.ReadAllText(opened)
    End Function
End Module
