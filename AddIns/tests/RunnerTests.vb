Imports Xunit

''' <summary>The C# runner ("Run C#"): outside the company's domain its form stops before it is filled.</summary>
Public Class RunnerTests
    <Fact>
    Public Sub RunCSharpStopsAtUnableToInitializeFormOutsideTheDomain()
        Dim Model = CopyModels("Tower.rvt", "Arch.rvt")
        Dim Examples As Integer = -1
        Dim Output = Drive(Model, "Run C#", Sub(F) Examples = CType(F.Controls.Find("ExamplesComboBox", True)(0), Windows.Forms.ComboBox).Items.Count)
        Assert.Contains("[ERROR CODE: ID-10-T] Unable to initialize form.", Output)
        Assert.Equal(0, Examples)
    End Sub

    ''' <summary>Compile to DLL: code that does not build leaves the DLL saved before as it was.</summary>
    <Fact>
    Public Sub CompileToDllKeepsTheSavedDllWhenTheCodeDoesNotBuild()
        Dim Dll = IO.Path.GetTempFileName()
        Revit.GARRILOR.CompilerRunner.CompileAndSaveCSharpCode("public class RFToolsAutomation { }", Nothing, Dll)
        Dim Saved = IO.File.ReadAllBytes(Dll)
        Assert.ThrowsAny(Of Exception)(Sub() Revit.GARRILOR.CompilerRunner.CompileAndSaveCSharpCode("public class RFToolsAutomation { int x = ; }", Nothing, Dll))
        Assert.Equal(Saved, IO.File.ReadAllBytes(Dll))
    End Sub
End Class
