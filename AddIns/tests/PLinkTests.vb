Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports System.Xml.Linq
Imports Xunit

''' <summary>
''' The Parameter Linker (the "Parameter Linker" button: PLinker opening PLink) run through the host on Models\PLink:
''' AHUs (Mark, Voltage) and disconnects (Equipment Served, Voltage), and the maps file with the set "Power".
''' </summary>
Public Class PLinkTests
    ''' <summary>A copy of a folder of Models in a new temp folder.</summary>
    Friend Shared Function CopyFolder(Name As String) As String
        Dim Source = Path.Combine(Path.GetDirectoryName(GetType(PLinkTests).Assembly.Location), "../AddIns/tests/Models", Name)
        Dim Target = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        For Each Item In Directory.GetFiles(Source, "*", SearchOption.AllDirectories)
            Directory.CreateDirectory(Path.GetDirectoryName(Target & Item.Substring(Source.Length)))
            File.Copy(Item, Target & Item.Substring(Source.Length))
        Next
        Return Target
    End Function

    ''' <summary>Answers an open or save dialog with this file.</summary>
    Friend Shared Sub ChooseFile(Dialog As Form, Name As String)
        Dialog.Controls.OfType(Of ComboBox)().First(Function(C) C.GetType() Is GetType(ComboBox) AndAlso C.DropDownStyle = ComboBoxStyle.DropDown).Text = Name
        Dialog.Controls.OfType(Of Button)().First(Function(B) B.Text = "Open" OrElse B.Text = "Save").PerformClick()
    End Sub

    ''' <summary>Answers an input box with this text.</summary>
    Friend Shared Sub Answer(Box As Form, Text As String)
        Dim All As Func(Of Control, IEnumerable(Of Control)) = Function(C) C.Controls.Cast(Of Control)().SelectMany(Function(K) All(K).Prepend(K))
        All(Box).OfType(Of TextBox)().First().Text = Text
        Box.AcceptButton.PerformClick()
    End Sub

    Friend Shared Function Find(Window As Form, Name As String) As Object
        Return Window.Controls.Find(Name, True).First()
    End Function

    ''' <summary>
    ''' Runs the linker on a copy of the project, with these pick answers and lines added to its maps file; each step
    ''' waits for a timer tick outside a window's Load (the linker's Load lets ticks through while it fills the window).
    ''' Gives the host's output, the saved model and the maps file.
    ''' </summary>
    Private Shared Function Run(Picks As XElement(), MapLines As String, ParamArray Steps() As Action(Of Form)) As String
        Dim Folder = CopyFolder("PLink"), Model = Path.Combine(Folder, "Project.xml"), Maps = Path.Combine(Folder, "ParameterLinkerMaps_Project.txt")
        Dim Root = XElement.Load(Model)
        Root.Add(Picks)
        Root.Save(Model)
        File.AppendAllText(Maps, MapLines.Replace("|", vbTab))
        Dim Pending As New Queue(Of Action(Of Form))(Steps)
        Dim Pump As Action(Of Form) = Sub(F) If Pending.Count > 0 AndAlso Not Environment.StackTrace.Contains("_Load") Then Pending.Dequeue()(F)
        Dim Output = Drive(Model, "Parameter Linker", Enumerable.Repeat(Pump, Steps.Length * 3 + 2).ToArray())
        Return Output & File.ReadAllText(Model) & File.ReadAllText(Maps).Replace(vbTab, "|")
    End Function

    Private Const Link71To81 As String = "ElementMap|rf-71|71|Project.xml|Power-[Element1]|rf-81|81|Project.xml|Power-[Element2]" & vbCrLf

    ''' <summary>Picks the AHUs by Mark and the disconnects by Equipment Served in the trees of the match view.</summary>
    Private Shared Sub MatchMarks(F As Form)
        Find(F, "TreeView1").SelectedNode = Find(F, "TreeView1").Nodes("Mechanical Equipment")
        Find(F, "TreeView2").SelectedNode = Find(F, "TreeView2").Nodes("Electrical Equipment")
        Find(F, "Elem1ParameterComboBox").Text = "Mark"
        Find(F, "Elem2ParameterCombobox").Text = "Equipment Served"
    End Sub

    <Fact>
    Public Sub LinksTwoPickedElementsWithAParameterSet()
        Dim Output = Run({<pick type="element" id="71"/>, <pick type="linkedElement" link="90" id="11"/>}, "",
                         Sub(F) Click(F, "CreateByPickRadioButton", "SelectFirstElementButton"), Sub(F) Click(F, "PickedLinkedElements2CheckBox", "SelectSecondElementButton"),
                         Sub(F)
                             Find(F, "CurrentParamSetComboBox").Text = "Power"
                             Click(F, "AddPairAndAssignSetButton")
                         End Sub)
        Assert.Contains("ElementMap|rf-71|71|Project.xml|Power-[Element1]|rf-11|11|Linked.xml|Power-[Element2]", Output)
    End Sub

    <Fact>
    Public Sub LinksTheElementsWhoseValuesMatch()
        Dim Output = Run({}, "",
                         Sub(F)
                             MatchMarks(F)
                             Find(F, "ParameterMatchesDataGridView").SelectAll()
                             Find(F, "CurrentParamSetComboBox").Text = "Power"
                             Click(F, "AcceptPairsAndParamSetButton")
                         End Sub)
        Assert.Contains("[Element Links Created] 2 New Element Links Created.", Output)
        Assert.Contains(Link71To81.Trim(), Output)
        Assert.Contains("ElementMap|rf-72|72|Project.xml|Power-[Element1]|rf-82|82", Output)
    End Sub

    <Fact>
    Public Sub CreatesAParameterSetAndAddsAPairToIt()
        Dim Output = Run({}, "",
                         Sub(F) Click(F, "CreateAndSetCurrentButton"), Sub(Box) Answer(Box, "Fire"),
                         Sub(F)
                             Find(F, "Link1TextBox").Text = "Mark"
                             Find(F, "Link2TextBox").Text = "Equipment Served"
                             Click(F, "AddParamsToSetButton")
                         End Sub)
        Assert.Contains("ParameterMap|Fire|Mark|Equipment Served", Output)
    End Sub

    <Fact>
    Public Sub RenamesASetKeepingTheDirectionOfItsLinks()
        Dim Output = Run({}, "ParameterMap|Element1 Feeds|Voltage|Voltage" & vbCrLf & "ElementMap|rf-81|81|Project.xml|Element1 Feeds-[Element2]|rf-71|71|Project.xml|Element1 Feeds-[Element1]" & vbCrLf,
                         Sub(F)
                             Find(F, "CurrentParamSetComboBox").Text = "Element1 Feeds"
                             Click(F, "SaveAsNewSetButton")
                         End Sub,
                         Sub(Box) Answer(Box, "Feeds"))
        Assert.Contains("ElementMap|rf-81|81|Project.xml|Feeds-[Element2]|rf-71|71|Project.xml|Feeds-[Element1]", Output)
    End Sub

    <Fact>
    Public Sub PushesTheValuesOfAllLinks()
        Dim Output = Run({}, Link71To81, Sub(F) Click(F, "UpdateAllElementMapsButton"))
        Assert.Contains("[Parameter Linker] Done Updating Values", Output)
        Assert.Contains("changed 81 FamilyInstance", Output)
        Assert.Matches("id=""81""[^$]*?name=""Voltage"" storage=""String"">480<", Output)
    End Sub

    <Fact>
    Public Sub AutoUpdatesCopyAnEditedSourceValue()
        Dim Output = Run({}, Link71To81,
                         Sub(F) Click(F, "ToggleAutoUpdatesButton"),
                         Sub(F)
                             ' The user edits the AHU's voltage while the tool is open.
                             Dim Doc As Object = F.GetType().GetField("MyDoc", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(F)
                             Using Edit As New Autodesk.Revit.DB.Transaction(Doc, "Edit")
                                 Edit.Start()
                                 Doc.GetElement(New Autodesk.Revit.DB.ElementId(71)).LookupParameter("Voltage").Set("600")
                                 Edit.Commit()
                             End Using
                         End Sub,
                         Sub(F) Click(F, "ToggleAutoUpdatesButton"))
        Assert.Contains("[Auto-Update Enabled]", Output)
        Assert.Matches("id=""81""[^$]*?name=""Voltage"" storage=""String"">600<", Output)
    End Sub

    <Fact>
    Public Sub SavesAMatchRuleThatLinksOnOpening()
        Dim Output = Run({}, "",
                         Sub(F)
                             MatchMarks(F)
                             Find(F, "CurrentParamSetComboBox").Text = "Power"
                             Click(F, "ApplyRuleButton")
                         End Sub,
                         Sub(Box) Answer(Box, "AHU Disconnects"))
        Assert.Contains("MatchElementsRule|Project.xml|Mechanical Equipment|||Mark|Equals|Project.xml|Electrical Equipment|||Equipment Served|AHU Disconnects|Power", Output)
        Dim Again = Run({}, Output.Substring(Output.IndexOf("MatchElementsRule|")).Split(vbLf)(0) & vbCrLf)
        Assert.Contains("2 new element pairs were created using your saved rules.", Again)
        Assert.Contains(Link71To81.Trim(), Again)
    End Sub

    <Fact>
    Public Sub ImportsSetsAndRulesFromAFile()
        Dim Other = Path.Combine(CopyFolder("PLink"), "Standards.txt")
        File.WriteAllText(Other, "ParameterMap|Lighting|Mark|Equipment Served||||".Replace("|", vbTab))
        Dim Output = Run({}, "", Sub(F) Click(F, "ImportParamSetsButton"), Sub(D) ChooseFile(D, Other))
        Assert.Contains("[Import Parameter Sets and Rules] Finished merging", Output)
        Assert.Contains("ParameterMap|Lighting|Mark|Equipment Served", Output)
    End Sub

    <Fact>
    Public Sub KeepsImportedRulesOnceWhenAnotherUserSavesMeanwhile()
        Dim Other = Path.Combine(CopyFolder("PLink"), "Standards.txt")
        File.WriteAllText(Other, "MatchElementsRule|Project.xml|Mechanical Equipment|||Mark|Equals|Project.xml|Electrical Equipment|||Equipment Served|AHU Disconnects|Power||".Replace("|", vbTab))
        Dim Output = Run({}, "", Sub(F) Click(F, "ImportParamSetsButton"), Sub(D) ChooseFile(D, Other),
                         Sub(F)
                             ' Another user of the project saves a set to the maps file, then this user adds one.
                             Dim Maps As String = F.GetType().GetMethod("GetPLinkFilePath").Invoke(F, Nothing)
                             File.AppendAllText(Maps, "ParameterMap|Lighting|Mark|Mark||||".Replace("|", vbTab) & vbCrLf, Text.Encoding.Unicode)
                             File.SetLastWriteTime(Maps, Date.Now.AddMinutes(1))
                             Click(F, "CreateAndSetCurrentButton")
                         End Sub,
                         Sub(Box) Answer(Box, "Fire"))
        Dim Saved = Output.Substring(Output.LastIndexOf("</model>"))
        Assert.Contains("ParameterMap|Lighting|Mark|Mark", Saved)
        Assert.Single(Saved.Split({vbCrLf, vbLf}, StringSplitOptions.None).Where(Function(L) L.StartsWith("MatchElementsRule|")))
    End Sub

    <Fact>
    Public Sub PlacesAnElementMatchingAMissingValue()
        Dim Output = Run({<pick type="point" xyz="50,10,0"/>}, "",
                         Sub(F)
                             Find(F, "CheckBoxShowMissingMatches").Checked = True
                             MatchMarks(F)
                             Find(F, "TreeView1").SelectedNode = Find(F, "TreeView1").Nodes("Mechanical Equipment").Nodes(0).Nodes(0)
                             Dim Grid As DataGridView = Find(F, "ParameterMatchesDataGridView")
                             Grid.ClearSelection()
                             Dim Cell = Grid.Rows.Cast(Of DataGridViewRow)().First(Function(R) CStr(R.Cells(2).Value) = "AHU-3").Cells(2)
                             Cell.Selected = True
                             ' As the user's click on that cell.
                             GetType(DataGridView).GetMethod("OnCellMouseUp", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Grid,
                                 {New DataGridViewCellMouseEventArgs(2, Cell.RowIndex, 0, 0, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))})
                             Click(F, "ButtonCreateMatchElement")
                         End Sub)
        Assert.Contains("added 91 FamilyInstance 'AHU 5000 CFM'", Output)
        Assert.Matches("id=""91""[^$]*?name=""Mark"" storage=""String"">AHU-3<", Output)
    End Sub

    <Fact>
    Public Sub AsksForASourceFamilyBeforePlacingAnElementForADestinationValue()
        Dim Output = Run({}, "",
                         Sub(F)
                             Find(F, "TreeView2").SelectedNode = Find(F, "TreeView2").Nodes("Electrical Equipment")
                             Find(F, "Elem1ParameterComboBox").Text = "Mark"
                             Find(F, "Elem2ParameterCombobox").Text = "Equipment Served"
                             Dim Grid As DataGridView = Find(F, "ParameterMatchesDataGridView")
                             Grid.ClearSelection()
                             Grid.Rows(0).Cells(2).Selected = True
                             Click(F, "ButtonCreateMatchElement")
                         End Sub)
        Assert.Contains("[Select a Family] Select a family in the Source TreeView", Output)
        Assert.DoesNotContain("Step failed", Output)
    End Sub

    <Fact>
    Public Sub SwapsThenRemovesALink()
        Dim Output = Run({}, Link71To81,
                         Sub(F)
                             Find(F, "ElementMapsDataGrid").Rows(0).Selected = True
                             Click(F, "SwapSourceAndDestinationButton")
                             Console.WriteLine(File.ReadAllText(F.GetType().GetMethod("GetPLinkFilePath").Invoke(F, Nothing)).Replace(vbTab, "|"))
                             Find(F, "ElementMapsDataGrid").Rows(0).Selected = True
                             Click(F, "RemoveSelectedLinksButton")
                         End Sub)
        Assert.Contains("ElementMap|rf-81|81|Project.xml|Power-[Element2]|rf-71|71|Project.xml|Power-[Element1]", Output)
        Assert.DoesNotContain("ElementMap", Output.Substring(Output.LastIndexOf("</model>")))
    End Sub

    <Fact>
    Public Sub ExpandsTheLinksWhoseValuesDiffer()
        Dim Output = Run({}, Link71To81 & "ElementMap|rf-72|72|Project.xml||rf-82|82|Project.xml||" & vbCrLf,
                         Sub(F)
                             Click(F, "ExpandDiscrepanciesButton")
                             For Each Row As DataGridViewRow In Find(F, "ElementMapsDataGrid").Rows
                                 Console.WriteLine("Row: " & String.Join("|", Row.Cells.Cast(Of DataGridViewCell)().Take(8).Select(Function(C) C.Value)))
                             Next
                         End Sub)
        Assert.Contains("Row: ParameterMap|||Voltage|480||Voltage|", Output)
    End Sub

    <Fact>
    Public Sub AddsALanguageAndEditsItsTranslations()
        Dim Table = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\RFTools Files\RFTranslations.txt"
        File.WriteAllText(Table, "PreferredLanguage|English" & vbLf & "French|Update All|Tout mettre a jour|".Replace("|", vbTab), Text.Encoding.Unicode)
        ' The download of the vendor's table fails at once (no proxy listens there), so the local table is used.
        Dim Proxy = Net.WebRequest.DefaultWebProxy
        Net.WebRequest.DefaultWebProxy = New Net.WebProxy("http://127.0.0.1:9")
        Try
            Run({}, "", Sub(F) Click(F, "LanguageOptionsButton"), Sub(T) Click(T, "AddNewButton"),
                Sub(N)
                    Find(N, "ExistingLanguagesComboBox").Text = "French"
                    Find(N, "NewLanguageTextBox").Text = "Canadian French"
                    Click(N, "AddLanguageButton")
                End Sub,
                Sub(T)
                    Dim Grid As DataGridView = Find(T, "TranslateDataGridView")
                    Grid.Rows.Cast(Of DataGridViewRow)().First(Function(R) CStr(R.Cells(1).Value) = "Update All").Cells(3).Value = "Tout mettre à jour"
                    Click(T, "SaveChangesButton", "CloseButton")
                End Sub)
            Dim Saved = File.ReadAllText(Table).Replace(vbTab, "|")
            Assert.Contains("PreferredLanguage|Canadian French", Saved)
            Assert.Contains("Canadian French|Update All||Tout mettre à jour", Saved)
        Finally
            Net.WebRequest.DefaultWebProxy = Proxy
            File.Delete(Table)
            Revit.GARRILOR.FileRoutines.PreferredLanguage = "English"
        End Try
    End Sub
End Class
