Imports System.IO
Imports System.Windows.Forms
Imports Xunit

''' <summary>The C# runner ("Run C#"): its examples and files, compiled with Roslyn and run on Tower.</summary>
Public Class RunnerTests
    Private Shared Sub LoadExample(F As Form, Example As String)
        Click(F, "LoadExampleCodeRadioButton")
        CType(F.Controls.Find("ExamplesComboBox", True)(0), ComboBox).SelectedItem = Example
    End Sub

    <Fact>
    Public Sub TheDeleteInPlaceFamiliesExampleDeletesThemFromTheModel()
        Dim Model = CopyModels("Tower.rvt", "Arch.rvt")
        Dim Output = Drive(Model, "Run C#", Sub(F)
                                                LoadExample(F, "Delete In-Place Families")
                                                Click(F, "RunCodeButton")
                                            End Sub)
        Assert.Contains("[Finished Deleting] Deleted 1 In-Place Families.", Output)
        Assert.Contains("deleted 70 Family 'Reception Desk'", Output)
        Assert.Contains("deleted 72 FamilyInstance 'Reception Desk'", Output)
    End Sub

    <Fact>
    Public Sub CompileToDllWritesTheAssembly()
        Dim Dll = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".dll")
        Dim Output = Drive(CopyModels("Tower.rvt", "Arch.rvt"), "Run C#", Sub(F)
                                                                              LoadExample(F, "Concatenate Parameters")
                                                                              Click(F, "CompileToDllButton")
                                                                          End Sub, Sub(D) PLinkTests.ChooseFile(D, Dll))
        Assert.Contains("[DLL Saved] File saved to: " & Dll, Output)
        Assert.NotNull(Reflection.Assembly.LoadFile(Dll).GetType("RFToolsAutomation"))
    End Sub

    <Fact>
    Public Sub AScriptFileIsSavedAsAnAutomationTask()
        Dim Script = Path.Combine(Path.GetDirectoryName(GetType(RunnerTests).Assembly.Location), "../007_part/src/RFToolsAutomation.cs")
        Dim Output = Drive(CopyModels("Tower.rvt", "Arch.rvt"), "Run C#", Sub(F) Click(F, "OpenCSPathButton"), Sub(D) PLinkTests.ChooseFile(D, Path.GetFullPath(Script)),
                           Sub(F) TaggerExportTests.ClickLink(F, "AutomateThisLinkLabel"), Sub(D) TaggerExportTests.SaveTask(D, "Nightly Script"))
        Assert.Contains("Updates/CyneVan.exe", Output)
        Assert.Matches("Nightly Script\t[^\r\n]*RFToolsAutomation\.cs", File.ReadAllText(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "RFTools Files", "JalbeNix", "JalbeNixPresets.txt")))
    End Sub
End Class
