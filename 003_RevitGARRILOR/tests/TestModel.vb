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
End Module
