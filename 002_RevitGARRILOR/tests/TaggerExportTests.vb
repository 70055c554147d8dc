Imports System.IO
Imports System.Windows.Forms
Imports Xunit

''' <summary>Element Tagger, Model Export and the ray-cast tools, run from their buttons on Tower (which links Arch).</summary>
Public Class TaggerExportTests
    Private Shared Function Run(Button As String, ByRef Model As String, ParamArray Steps() As Action(Of Form)) As String
        Model = CopyModels("Tower.rvt", "Arch.rvt")
        Return Drive(Model, Button, Steps)
    End Function

    ''' <summary>Answers the automation task dialog: saves the task as a preset of this name.</summary>
    Friend Shared Sub SaveTask(Dialog As Form, Name As String)
        Dialog.Controls.Find("TemplateNameTextBox", True)(0).Text = Name
        Click(Dialog, "SaveButton")
    End Sub

    Friend Shared Sub ClickLink(Window As Form, Name As String)
        Dim Link = CType(Window.Controls.Find(Name, True)(0), LinkLabel)
        GetType(LinkLabel).GetMethod("OnLinkClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Link, {New LinkLabelLinkClickedEventArgs(Link.Links(0))})
    End Sub

    <Fact>
    Public Sub MoveDownDropsTheSelectionOntoTheFloor()
        Dim Model As String = Nothing
        Dim Output = Run("Move Down", Model, Sub(F) Click(F, "SelectDocButton"))
        Assert.Contains("[Raytrace Move] Done moving elements.", Output)
        Assert.Contains("<point xyz=""5,2,0"" />", File.ReadAllText(Model))
    End Sub

    <Fact>
    Public Sub MoveToClosestWallSnapsTheSelectionToTheWallFace()
        Dim Model As String = Nothing
        Dim Output = Run("Move To Closest Wall", Model, Sub(F) Click(F, "SelectDocButton"))
        Assert.Contains("<point xyz=""5,0.33,1.5"" />", File.ReadAllText(Model))
    End Sub

    <Fact>
    Public Sub RoomTaggerTagsTheRoomsOfTheLink()
        Dim Model As String = Nothing
        Dim Output = Run("Room Tagger", Model, Sub(F)
                                                   CType(F.Controls.Find("DocumentListBox", True)(0), ListBox).SelectedItem = "Arch.rvt"
                                                   Click(F, "SelectDocButton")
                                               End Sub)
        Assert.Contains("[Room Tagger] Done tagging elements.", Output)
        Assert.Matches("class=""Architecture.RoomTag""[^>]*view=""20""", File.ReadAllText(Model))
    End Sub

    <Fact>
    Public Sub RaytraceCopyWindowsPutsTheLinksWindowsIntoTheHostWall()
        Dim Model As String = Nothing
        Dim Output = Run("Raytrace Copy Windows", Model, Sub(F) Click(F, "SelectDocButton"))
        Assert.Matches("class=""FamilyInstance"" category=""OST_Windows"" name=""Fixed"" type=""48""[^>]*host=""31""", File.ReadAllText(Model))
    End Sub

    <Fact>
    Public Sub ElementTaggerTagsTheSelectionInTheView()
        Dim Model As String = Nothing
        Dim Output = Run("Element Tagger", Model, Sub(F)
                                                      F.Controls.Find("ComboBoxCategory", True)(0).Text = "Electrical Fixture Tags"
                                                      Click(F, "ButtonApplyTags")
                                                  End Sub)
        Assert.Matches("class=""IndependentTag"" category=""OST_ElectricalFixtureTags"" name=""Standard"" type=""46"" view=""20""[^>]*tagged=""51""", File.ReadAllText(Model))
    End Sub

    <Fact>
    Public Sub ElementTaggerSavesTheSettingsAsAPresetTag()
        Dim Model As String = Nothing, Presets As String = Nothing
        Dim Output = Run("Element Tagger", Model,
                         Sub(F)
                             Presets = F.Controls.Find("CurrentTemplateFileBox", True)(0).Text
                             Click(F, "ButtonSaveToPreset")
                         End Sub,
                         Sub(D)
                             D.Controls.Find("ComboBoxPreset", True)(0).Text = "Office"
                             D.Controls.Find("TextBoxTagDescription", True)(0).Text = "Receptacles"
                             Click(D, "OKButton")
                         End Sub)
        Assert.Contains("TagPreset" & vbTab & "Office" & vbTab & "Receptacles" & vbTab & "Electrical Fixture Tags", File.ReadAllText(Presets))
    End Sub

    <Fact>
    Public Sub ElementTaggerReplacesTheOldTagsOfTheView()
        Dim Model = CopyModels("Tower.rvt", "Arch.rvt")
        File.WriteAllText(Model, File.ReadAllText(Model).Replace("</model>", "<element id=""93"" class=""IndependentTag"" category=""OST_ElectricalFixtureTags"" name=""Standard"" type=""46"" view=""20"" tagged=""51""><point xyz=""9,9,0"" /></element></model>"))
        Dim Output = Drive(Model, "Element Tagger", Sub(F)
                                                        F.Controls.Find("ComboBoxCategory", True)(0).Text = "Electrical Fixture Tags"
                                                        Click(F, "RadioButtonAllElements", "CheckBoxDeleteExistingTags", "ButtonApplyTags")
                                                    End Sub)
        Assert.Contains("deleted 93 IndependentTag", Output)
        Assert.Contains("added 94 IndependentTag 'Standard'", Output)
    End Sub

    <Fact>
    Public Sub ModelExportWritesDetachedCopiesAndNwcFilesOfTheModelAndItsLink()
        Dim Model As String = Nothing, Target = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(Target)
        Dim Output = Run("Model Export", Model, Sub(F)
                                                    F.Controls.Find("SaveLocationComboBox", True)(0).Text = Target
                                                    Click(F, "ExportNWCCheckBox", "RemoveCADLinksCheckBox", "CreateLinksSubfolderCheckBox", "ExportButton")
                                                End Sub)
        Assert.Contains("[Process Completed] Process Completed.", Output)
        Assert.DoesNotContain("Survey.dwg", File.ReadAllText(Path.Combine(Target, "Tower.rvt")))
        Assert.Contains("NWC export of Tower" & vbLf & "scope: Model", File.ReadAllText(Path.Combine(Target, "Tower.nwc")))
        Assert.True(File.Exists(Path.Combine(Target, "Linked Files", "Arch.nwc")))
    End Sub

    <Fact>
    Public Sub ModelExportSavesItsSettingsAsAnAutomationTask()
        Dim Model As String = Nothing
        Dim Output = Run("Model Export", Model, Sub(F) ClickLink(F, "AutomateThisLinkLabel"), Sub(D) SaveTask(D, "Nightly"))
        Assert.Matches("Nightly\t[^\r\n]*Tower\.rvt", File.ReadAllText(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "RFTools Files", "JalbeNix", "JalbeNixPresets.txt")))
        Assert.Contains("Updates/RFAutomator.exe", Output)
    End Sub

    ''' <summary>The clash report's button prints its sheets to one PDF (the HTML itself needs a browser engine, which Mono lacks).</summary>
    <Fact>
    Public Sub ReportViewerPrintsTheClashSheetsToOnePdf()
        Dim UI As New Autodesk.Revit.UI.UIApplication(New Autodesk.Revit.ApplicationServices.Application())
        Dim Doc = UI.OpenAndActivateDocument(CopyModels("Tower.rvt", "Arch.rvt")).Document
        Dim Pdf = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".pdf")
        Dim Answer As New Timer With {.Interval = 300}
        AddHandler Answer.Tick, Sub()
                                    Dim Top = Application.OpenForms.Cast(Of Form)().LastOrDefault()
                                    If Top IsNot Nothing AndAlso Top.Controls.OfType(Of Button)().Any(Function(B) B.Text = "Save") Then PLinkTests.ChooseFile(Top, Pdf) Else Top?.Close()
                                End Sub
        Using Viewer As New Revit.GARRILOR.ReportViewer("<html></html>", UI) With {.MyDoc = Doc, .MyListOfSheets = New List(Of Autodesk.Revit.DB.ElementId) From {New Autodesk.Revit.DB.ElementId(25)}}
            Answer.Start()
            Click(Viewer, "PrintClashSheetsButton")
            Answer.Stop()
        End Using
        Assert.Contains("Power Plan", File.ReadAllText(Pdf))
    End Sub
End Class
