Imports System.Diagnostics
Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.UI
Imports Microsoft.CodeAnalysis
Imports Microsoft.CodeAnalysis.CSharp
Imports Microsoft.CodeAnalysis.Emit
Imports System.Net.Mail
Imports Microsoft.Win32
Imports System.Security.Permissions
Imports System.Security.Policy
Imports System.Security
Imports System.Windows

''' <summary>
''' Lets a user load or type C# in a runner form. That text is compiled in memory with Roslyn,
''' against every file-backed assembly already loaded in the process, and then runs an Execute
''' method on a class named RFToolsAutomation. Both entry points show the form modally and then
''' pass it to CSRunnerNextTasks, which acts only if the form closed with ReadyToRunCode set.
''' Empty or missing code is logged to a monthly file during automation runs and reported in a
''' message box otherwise. Compile and run failures are shown in a message box.
''' CompileAndSaveCSharpCode performs the same build but writes the DLL to disk instead of
''' running it.
''' </summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.[Manual])>
<Journaling(JournalingMode.UsingCommandData)>
Public Class CSRunner : Implements Autodesk.Revit.UI.IExternalCommand
    Public Function Execute(revit As ExternalCommandData,
                     ByRef message As String,
                     elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result _
                     Implements IExternalCommand.Execute

        ' Focus is put on the open-path button before the form is shown modally.
        Dim MyCSRunnerForm As New CSharpRunner(revit, "RFProjects")
        MyCSRunnerForm.OpenCSPathButton.Select()
        MyCSRunnerForm.ShowDialog()
        ' Runs only after ShowDialog returns, so it reads the form's fields once the user has
        ' closed it.
        Call CSRunnerNextTasks(MyCSRunnerForm, revit.Application)
        Return Result.Succeeded

    End Function

    ''' <summary>
    ''' Uses the same gate as the other toolbox entries: the keyword and this process's id must
    ''' both appear in the message.
    ''' </summary>
    Public Sub ExecuteCustomToolbox(ByVal Message As String, ByVal revitUIApp As UIApplication)
        If Message.Contains("RFCustomToolbox") Then
            If Message.Contains(Process.GetCurrentProcess.Id.ToString()) Then
                Dim MyCSRunnerForm As New CSharpRunner(revitUIApp, "RFProjects")
                MyCSRunnerForm.OpenCSPathButton.Select()
                MyCSRunnerForm.ShowDialog()
                Call CSRunnerNextTasks(MyCSRunnerForm, revitUIApp)
            Else
                System.Windows.Forms.MessageBox.Show("Revit Call Error", "Revit Call Error")
            End If
        Else
            System.Windows.Forms.MessageBox.Show("Error in Tool Request", "Error in Tool Request")
        End If

    End Sub

    ''' <summary>
    ''' Does nothing unless the form set ReadyToRunCode. The log folder under My Documents is
    ''' created only on that path.
    ''' </summary>
    Public Sub CSRunnerNextTasks(ByVal MyCSRunnerForm As CSharpRunner, ByVal MyUIApp As UIApplication)
        If MyCSRunnerForm.ReadyToRunCode = True Then
            Dim mydocs As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)

            Dim LogPath As String = mydocs + "\RFTools Files\JalbeNix\Logs\"
            FileIO.FileSystem.CreateDirectory(LogPath)
            ' The month is not zero-padded, so each month gets its own file named year, dash,
            ' month, for example "YYYY-3_JalbeNixLog.txt". WriteorCreateLog writes each
            ' entry into that file.
            Dim FullLogFilePath = LogPath + DateTime.Now.Year.ToString + "-" + DateTime.Now.Month.ToString + "_JalbeNixLog.txt"


            'Other Errors
            If MyCSRunnerForm.CodeRichTextBox.Text = "File not found: " & MyCSRunnerForm.CSFilePathTextBox.Text Or MyCSRunnerForm.CodeRichTextBox.Text = "" Then
                ' Code counts as absent when the box is empty or holds exactly "File not
                ' found: " followed by the chosen path. In an automation run this is logged
                ' with the host version number and the method returns silently.
                If MyCSRunnerForm.RunningAutomation Then
                    FileRoutines.WriteorCreateLog(FullLogFilePath, "[Revit " & MyUIApp.Application.VersionNumber & ": C# File Missing]" & vbTab & MyCSRunnerForm.CSFilePathTextBox.Text & " does not exist.")
                    Exit Sub
                Else
                    MsgBox("Please select or write code to run.", MsgBoxStyle.OkOnly, "No Code Selected")
                    Exit Sub
                End If
            End If

            ' Compile and run C# code
            Try
                ' The returned string is always empty on success. Every failure, whether a
                ' compile error, a missing class or method, or an exception raised while
                ' invoking, ends in the message box below.
                CompilerRunner.CompileAndRunCSharpCode(MyCSRunnerForm.CodeRichTextBox.Text, MyUIApp)


            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.OkOnly, "Error")

            End Try

        End If


    End Sub
End Class

Public Class CompilerRunner
    ''' <summary>
    ''' Parses the code, compiles it as a library against GetReferencedAssemblies, and emits it
    ''' to memory. On failure, only errors and warnings promoted to errors are gathered, one
    ''' "Id: message" line each, into the thrown exception's text.
    ''' </summary>
    Public Shared Function CompileAndRunCSharpCode(ByVal code As String, ByVal MyUIApp As UIApplication) As String
        Dim options As CSharpCompilationOptions = New CSharpCompilationOptions(OutputKind.DynamicallyLinkedLibrary)
        Dim tree As SyntaxTree = CSharpSyntaxTree.ParseText(code)
        Dim dynamicCompilation As Compilation = CSharpCompilation.Create("DynamicAssembly",
            syntaxTrees:=New SyntaxTree() {tree},
            references:=GetReferencedAssemblies(),
            options:=options)

        Dim assemblyStream As MemoryStream = New MemoryStream()
        Dim emitResult As EmitResult = dynamicCompilation.Emit(assemblyStream)

        If Not emitResult.Success Then
            Dim failures As IEnumerable(Of Diagnostic) = emitResult.Diagnostics.Where(Function(diag) diag.IsWarningAsError Or diag.Severity = DiagnosticSeverity.[Error])
            Dim message = ""

            For Each diag As Diagnostic In failures
                message += $"{diag.Id}: {diag.GetMessage()} {vbCrLf}"
            Next

            Throw New Exception($"Compilation failed:{vbCrLf}{message}")
        End If

        assemblyStream.Seek(0, SeekOrigin.Begin)
        ' Each call loads a fresh assembly from the emitted bytes, so running the same code
        ' twice loads two separate assemblies.
        Dim loadedAssembly As Assembly = Assembly.Load(assemblyStream.ToArray())
        ' A bare type name is looked up, so the class is found only if it is declared outside
        ' any namespace.
        Dim automationType As Type = loadedAssembly.GetType("RFToolsAutomation")

        If automationType IsNot Nothing Then
            Dim obj As Object = Activator.CreateInstance(automationType)
            ' The method is looked up by name alone, so it must be public. If Execute is
            ' overloaded, reflection throws an ambiguity exception.
            Dim executeMethod As MethodInfo = automationType.GetMethod("Execute")

            If executeMethod IsNot Nothing Then
                ' The script's Execute must take a string and a UIApplication in that order;
                ' it receives the literal "Built" and the host UI application, and its return
                ' value is discarded.
                Dim parameters As Object() = {"Built", MyUIApp}
                Dim resultObject As Object = executeMethod.Invoke(obj, parameters)
                Return ""
            Else
                Throw New Exception("Unable to find or start method 'Execute' in the provided code.")
            End If
        Else
            Throw New Exception("Unable to find or start class 'RFToolsAutomation' in the provided code.")
        End If

    End Function

    ''' <summary>
    ''' Builds exactly as CompileAndRunCSharpCode does, but emits into a file at outputPath.
    ''' FileMode.Create replaces any existing file there, and a build failure throws with the
    ''' error lines joined by newlines.
    ''' </summary>
    Public Shared Sub CompileAndSaveCSharpCode(ByVal code As String, ByVal MyUIApp As UIApplication, ByVal outputPath As String)
        ' Parse the C# code into a syntax tree
        Dim options As CSharpCompilationOptions = New CSharpCompilationOptions(OutputKind.DynamicallyLinkedLibrary)
        Dim tree As SyntaxTree = CSharpSyntaxTree.ParseText(code)

        ' Create a compilation object with the syntax tree and reference the Revit API
        Dim dynamicCompilation As Compilation = CSharpCompilation.Create(
            "DynamicAssembly",
            syntaxTrees:=New SyntaxTree() {tree},
            references:=GetReferencedAssemblies(),
            options:=options
        )

        ' Compile the code into a DLL file and save it to the specified output path
        Using assemblyStream As New MemoryStream()
            Dim emitResult As Emit.EmitResult = dynamicCompilation.Emit(assemblyStream)

            If Not emitResult.Success Then
                Dim failures = emitResult.Diagnostics.Where(Function(diag) diag.IsWarningAsError OrElse diag.Severity = DiagnosticSeverity.[Error])
                Dim errorMessages = String.Join(Environment.NewLine, failures.Select(Function(failure) $"{failure.Id}: {failure.GetMessage()}"))
                Throw New Exception($"DLL Compilation Failed:{Environment.NewLine}{errorMessages}")

            End If

            assemblyStream.Seek(0, SeekOrigin.Begin)
            Using outputStream As New FileStream(outputPath, FileMode.Create, FileAccess.Write)
                assemblyStream.CopyTo(outputStream)
            End Using
        End Using

    End Sub

    ''' <summary>
    ''' References come from every assembly in the current AppDomain that is not dynamic and has
    ''' a file location. Assemblies loaded from bytes, such as earlier scripts, have no location
    ''' and are skipped, so a script cannot reference another script.
    ''' </summary>
    Private Shared Function GetReferencedAssemblies() As IEnumerable(Of MetadataReference)
        ' Create a list of metadata references for the compilation
        Dim references = New List(Of MetadataReference)()

        ' Add references to assemblies that the compiled code depends on
        Dim assemblies As Assembly() = AppDomain.CurrentDomain.GetAssemblies()
        Dim assemblyNames As List(Of String) = New List(Of String)()

        For Each currentAssembly As Assembly In assemblies

            If (Not currentAssembly.IsDynamic) AndAlso (Not String.IsNullOrWhiteSpace(currentAssembly.Location)) Then
                Dim name = currentAssembly.GetName().Name

                ' Deduplicates by simple name. If two versions of one assembly are loaded,
                ' only the first one returned by GetAssemblies is referenced.
                If Not assemblyNames.Contains(name) Then
                    references.Add(
                        MetadataReference.CreateFromFile(currentAssembly.Location))
                    assemblyNames.Add(name)
                End If
            End If
        Next

        Return references
    End Function


End Class
