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
        Dim Model As String = Nothing, Target = Path.GetTempPath()
        Run("Model Export", Model, Sub(F)
                                       F.Controls.Find("SaveLocationComboBox", True)(0).Text = Target
                                       ClickLink(F, "AutomateThisLinkLabel")
                                   End Sub, Sub(D) SaveTask(D, "Nightly"))
        Dim Task = File.ReadAllLines(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "RFTools Files", "JalbeNix", "JalbeNixPresets.txt")).Single(Function(L) L.StartsWith("Nightly" & vbTab))
        ' The model, the tool and its settings: this model and its link, detached copies, no NWC, shared coordinates, whole project, levels split, the folder.
        Assert.Equal({"Nightly", "Tower.rvt", Model, "2027", "", "", "RVT/NWC Export", "AutomatedExport", "1,""Arch.rvt"",1,0,0,Linked Files,0,1,1,1,"""",0,""" & Target & """"}, Task.Split(ControlChars.Tab).Take(9))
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
    Private Const Receptacle2 = "<element id=""52"" class=""FamilyInstance"" category=""OST_ElectricalFixtures"" name=""Duplex Receptacle"" type=""50"" level=""10""><point xyz=""15,2,1.5"" /><box min=""14.8,1.8,1.3"" max=""15.2,2.2,1.7"" /></element>"

    ''' <summary>Element Tagger on Tower (plus these elements) with electrical fixture tags: Setup sets the form, then Apply. Gives output and model.</summary>
    Private Shared Function Tag(Extra As String, Setup As Action(Of Form), ParamArray Dialogs() As Action(Of Form)) As String
        Dim Model = CopyModels("Tower.rvt", "Arch.rvt")
        File.WriteAllText(Model, File.ReadAllText(Model).Replace("</model>", Extra & "</model>"))
        Dim First As Action(Of Form) = Sub(F)
                                            Type(F, "ComboBoxCategory", "Electrical Fixture Tags")
                                            Setup(F)
                                            Click(F, "ButtonApplyTags")
                                        End Sub
        Dim Output = Drive(Model, "Element Tagger", Dialogs.Prepend(First).ToArray())
        Return Output & File.ReadAllText(Model)
    End Function

    ''' <summary>Types into the controls: pairs of name and text.</summary>
    Private Shared Sub Type(F As Form, ParamArray Pairs() As String)
        For i = 0 To Pairs.Length - 1 Step 2
            F.Controls.Find(Pairs(i), True)(0).Text = Pairs(i + 1)
        Next
    End Sub

    <Fact>
    Public Sub ElementTaggerTagsTheElementsOfSeveralViews()
        Dim Result = Tag("", Sub(F) Click(F, "RadioButtonSelectMultipleViews", "RadioButtonAllElements"),
                         Sub(D)
                             Dim Views = CType(D.Controls.Find("ViewTemplateListBox", True)(0), ListBox)
                             Views.SelectedItems.Add("Level 1 Power Plan") : Views.SelectedItems.Add("Coordination")
                             Click(D, "OKButton")
                         End Sub)
        Assert.Matches("type=""46"" view=""20""[^>]*tagged=""51""", Result)
        Assert.Matches("type=""46"" view=""22""[^>]*tagged=""51""", Result)
    End Sub

    <Fact>
    Public Sub ElementTaggerTagsTheWindowsOfTheLink()
        Dim Result = Tag("<element id=""94"" class=""Family"" category=""OST_WindowTags"" name=""Window Tag"" /><element id=""95"" class=""FamilySymbol"" category=""OST_WindowTags"" name=""Standard"" familyName=""Window Tag"" />",
                         Sub(F)
                             Type(F, "ComboBoxCategory", "Window Tags")
                             Click(F, "RadioButtonAllInView", "RadioButtonAllElements", "CheckBoxIncludeLinks")
                         End Sub)
        Assert.Matches("category=""OST_WindowTags"" name=""Standard"" type=""95"" view=""20""[^>]*tagged=""91:55""", Result)
    End Sub

    <Fact>
    Public Sub ElementTaggerTagsTheElementsWithAMultiCategoryTag()
        Dim Result = Tag("<element id=""94"" class=""Family"" category=""OST_MultiCategoryTags"" name=""Multi Tag"" /><element id=""95"" class=""FamilySymbol"" category=""OST_MultiCategoryTags"" name=""Mark Only"" familyName=""Multi Tag"" />",
                         Sub(F)
                             Type(F, "ComboBoxCategory", "Multi-Category Tags")
                             Click(F, "RadioButtonAllInView", "RadioButtonAllElements")
                         End Sub)
        Assert.Matches("category=""OST_MultiCategoryTags"" name=""Mark Only"" type=""95"" view=""20""[^>]*tagged=""51""", Result)
    End Sub

    <Fact>
    Public Sub ElementTaggerTagsOnlyTheUntaggedElements()
        Dim Result = Tag(Receptacle2 & "<element id=""96"" class=""FamilySymbol"" category=""OST_ElectricalFixtureTags"" name=""Wide"" familyName=""Electrical Fixture Tag"" /><element id=""93"" class=""IndependentTag"" category=""OST_ElectricalFixtureTags"" name=""Wide"" type=""96"" view=""20"" tagged=""51""><point xyz=""9,9,0"" /></element>",
                         Sub(F) Click(F, "RadioButtonAllElements", "CheckBoxOnlyUntagged"))
        Assert.Matches("type=""46""[^>]*tagged=""52""", Result)
        Assert.DoesNotMatch("type=""46""[^>]*tagged=""51""", Result)
        Assert.DoesNotContain("[Tag Creation Errors]", Result)
    End Sub

    <Fact>
    Public Sub ElementTaggerScalesTheOffsetByTheViewScale()
        Dim Result = Tag("", Sub(F)
                                 Type(F, "ComboBoxOffsetFrom", "Family Insertion", "ComboBoxUnits", "ft", "TextBoxOffsetX", "4")
                                 Click(F, "CheckBoxScale")
                                 Type(F, "TextBoxBaseScale", "96")
                             End Sub)
        Assert.Matches("tagged=""51""[^>]*>\s*<point xyz=""7,2,", Result)
    End Sub

    <Fact>
    Public Sub ElementTaggerGivesTheTagAFreeEndLeader()
        Dim Result = Tag("", Sub(F) Click(F, "CheckBoxLeader", "RadioButtonFreeEnd"))
        Assert.Matches("tagged=""51""[^>]*leader=""true""[^>]*leaderEnd=""Free""", Result)
    End Sub

    <Fact>
    Public Sub ElementTaggerTagsOnlyTheElementsMeetingTheCondition()
        Dim Result = Tag(Receptacle2, Sub(F)
                                          Click(F, "RadioButtonAllElements", "CheckBoxOnlyTagIf")
                                          Type(F, "TextBoxParam1", "Location.X", "ComboBoxCompareOperator1", "is greater than", "TextBoxValueToCheck1", "10")
                                      End Sub)
        Assert.Matches("type=""46""[^>]*tagged=""52""", Result)
        Assert.DoesNotMatch("type=""46""[^>]*tagged=""51""", Result)
    End Sub

    <Fact>
    Public Sub ElementTaggerRenamesAndDeletesAPresetTag()
        Dim Model As String = Nothing, Presets As String = Nothing, Renamed As String = Nothing
        Run("Element Tagger", Model,
            Sub(F)
                Presets = F.Controls.Find("CurrentTemplateFileBox", True)(0).Text
                Dim List = CType(F.Controls.Find("ListBoxPresets", True)(0), ListBox)
                List.ClearSelected() : List.SelectedItem = "Electrical Fixtures"
                Click(F, "RenameButton")
            End Sub,
            Sub(D)
                Type(D, "ComboBoxPreset", "Renamed", "TextBoxTagDescription", "Right")
                Click(D, "OKButton")
            End Sub,
            Sub(F)
                Renamed = File.ReadAllText(Presets)
                Click(F, "DeleteFromSourceButton")
            End Sub)
        Assert.Contains("TagPreset" & vbTab & "Renamed" & vbTab & "Right" & vbTab, Renamed)
        Assert.DoesNotContain("Renamed", File.ReadAllText(Presets))
    End Sub

    <Fact>
    Public Sub ElementTaggerBrowsesToAnotherPresetsFile()
        Dim Model As String = Nothing, Other = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".txt")
        Run("Element Tagger", Model, Sub(F) Click(F, "TemplateBrowseButton"), Sub(D) PLinkTests.ChooseFile(D, Other))
        Assert.True(File.Exists(Other))
        Assert.Contains(Other, File.ReadAllText(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "RFTools Files", "RFSettings.ini")))
    End Sub

    <Fact>
    Public Sub ElementTaggerKeepsTheOffsetWhenDividedByAZeroParameter()
        Dim Result = Tag(Receptacle2.Replace("</element>", "<param name=""Gap"" storage=""Double"">0</param></element>"),
                         Sub(F)
                             Click(F, "RadioButtonAllElements")
                             Type(F, "ComboBoxOffsetFrom", "Family Insertion", "ComboBoxUnits", "ft", "TextBoxOffsetX", "2", "TextBoxOffsetXParameter", "Gap", "ComboBoxOffsetXOperation", "Divided By")
                         End Sub)
        Assert.Matches("tagged=""52""[^>]*>\s*<point xyz=""17,2,", Result)
    End Sub

    <Fact>
    Public Sub ModelExportOfNwcFilesOnlyKeepsTheUsersModelOpen()
        Dim Target = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()), Tower = CopyModels("Tower.rvt", "Arch.rvt")
        Dim Model = Path.Combine(Path.GetDirectoryName(Tower), "Carvtown.rvt")
        Directory.CreateDirectory(Target)
        File.Move(Tower, Model)
        Drive(Model, "Model Export", Sub(F)
                                         F.Controls.Find("SaveLocationComboBox", True)(0).Text = Target
                                         CType(F.Controls.Find("ExportRVTCheckBox", True)(0), CheckBox).Checked = False
                                         Click(F, "ExportNWCCheckBox", "ExportButton")
                                     End Sub)
        ' Opening the link's copy closes no model of the user's: the export folder it records in the model is saved.
        Assert.Contains(Target, File.ReadAllText(Model))
        Assert.True(File.Exists(Path.Combine(Target, "Carvtown.nwc")))
        Assert.True(File.Exists(Path.Combine(Target, "Arch.nwc")))
    End Sub
End Class
