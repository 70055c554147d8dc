Imports System.IO
Imports System.Windows.Forms
Imports ClosedXML.Excel
Imports Xunit

''' <summary>Project Setup (the "Project Setup" button) on an MEP model that links an architectural model.</summary>
Public Class ProjectSetupTests
    ''' <summary>Runs the button on copies of the two models; gives the host's output and the saved model.</summary>
    Private Shared Function Run(ParamArray Steps() As Action(Of Form)) As String
        ' The bridge loads "2027Addins.dll"; loaded by its own name first, it keeps its .config (the user32 map).
        GetType(Revit.GARRILOR.ProjectSetup).Assembly.GetName()
        Dim Model = CopyModels("ProjectSetup.xml", "PSArch.xml")
        Return Drive(Model, "Project Setup", Steps) & File.ReadAllText(Model)
    End Function

    ''' <summary>A presets file (the default one) of a view, a sheet and a group of a copy of the details model.</summary>
    Private Shared Sub WritePresets()
        ' The model's path as the host gives it (backslashes; Mono maps them).
        Dim Copy = CopyModels("Details.xml"), Details = Path.GetDirectoryName(Copy) & "\Details.xml"
        File.WriteAllText(Copy, File.ReadAllText(Copy).Replace("<model ", "<model path=""" & Details & """ "))
        Dim Folder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "RFTools Files")
        Directory.CreateDirectory(Folder)
        File.WriteAllLines(Path.Combine(Folder, "InsertViewsTemplates.txt"), {"TYPICAL DUCT DETAIL" & vbTab & "DraftingView", "M501: DETAILS" & vbTab & "DrawingSheet", "[Group]Toilet Core" & vbTab & "Group"}.Select(Function(L) "InsertViewsPreset" & vbTab & "Standard Details" & vbTab & L & vbTab & Details))
    End Sub

    ''' <summary>On the Insert Views tab, picks every item of the preset.</summary>
    Private Shared Sub PickThePreset(F As Form)
        Find(F, "TabControl1").SelectedIndex = 6
        Dim Presets = Find(F, "ListBoxInsertViewsPresets")
        Presets.ClearSelected()
        Presets.SetSelected(Presets.Items.IndexOf("Standard Details"), True)
        Find(F, "DataGridInsertViewList").SelectAll()
        Click(F, "AddToListButton")
    End Sub

    Private Shared Function Find(Window As Form, Name As String) As Object
        Return Window.Controls.Find(Name, True).First()
    End Function

    <Fact>
    Public Sub CoordinatesReportShowsTheModelAndItsLink()
        Dim Output = Run(Sub(F) Console.WriteLine(Find(F, "WebBrowser1").DocumentText))
        Assert.Contains("Coordinate Systems Review", Output)
        Assert.Contains("PSArch.xml", Output)
        Assert.Contains("(-100 , -200 , 0)", Output)
    End Sub

    <Fact>
    Public Sub SpacesFromTheLinkedRooms()
        Dim Output = Run(Sub(F) Click(F, "CopyLinkedRoomsRadio", "CreateSpacesButton"))
        Assert.Contains("[Space Creation] Done creating spaces.", Output)
        Assert.Contains("number=""102""", Output)
    End Sub

    <Fact>
    Public Sub UnplacedRoomsFromTheWorkbook()
        Dim Output = UnplacedRoomsFrom(New XLWorkbook())
        Assert.Contains("[Created Unplaced Rooms] Done Creating Unplaced Rooms.", Output)
        Assert.Contains("class=""Architecture.Room"" category=""OST_Rooms"" name=""Storage""", Output)
    End Sub

    ''' <summary>Adds Sheet1 with room B01 "Storage" to the workbook, saves it as the rooms workbook, and has Project Setup create its unplaced rooms.</summary>
    Private Shared Function UnplacedRoomsFrom(Book As XLWorkbook) As String
        Dim Folder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "RFTools Files")
        Directory.CreateDirectory(Folder)
        Using Book
            Dim Sheet = Book.AddWorksheet("Sheet1")
            Sheet.Cell("A1").Value = "Room Number" : Sheet.Cell("B1").Value = "Room Name"
            Sheet.Cell("A2").Value = "B01" : Sheet.Cell("B2").Value = "Storage"
            Book.SaveAs(Path.Combine(Folder, "RoomsToCreate.xlsx"))
        End Using
        Return Run(Sub(F) Click(F, "ReloadRoomsFromExcelButton", "CreateUnplacedRoomsButton"))
    End Function

    <Fact>
    Public Sub ScopeBoxesCopiedFromTheLinkAndRenamed()
        Dim Output = Run(Sub(F)
                             Click(F, "CopyScopeBoxesButton")
                             For Each Row As DataGridViewRow In Find(F, "ScopeBoxDataGrid").Rows
                                 If Row.Cells(0).Value = "Scope Box 1" Then Row.Cells(1).Value = "North Wing"
                             Next
                             Click(F, "RenameScopeBoxesButton")
                         End Sub)
        Assert.Contains("name=""Area A""", Output)
        Assert.Contains(">North Wing</param>", Output)
    End Sub

    <Fact>
    Public Sub SheetsFromTheTemplatesAsPlaceholders()
        Dim Output = Run(Sub(F)
                             Find(F, "TabControl1").SelectedIndex = 1
                             Click(F, "BuildSheetListRadioButton", "PlaceHoldersOnlyCheckBox", "CreateViewsSheetsButton")
                         End Sub)
        Assert.Contains("number=""G001""", Output)
    End Sub

    <Fact>
    Public Sub SheetsFromTheWorkbook()
        Dim Output = Run(Sub(F)
                             Find(F, "TabControl1").SelectedIndex = 1
                             Using Book As New XLWorkbook(CStr(Find(F, "SelectedTemplateTextBox").Text).Replace("\", "/"))
                                 Book.Worksheet("Sheet1").Cell("K5").Value = "M601"
                                 Book.Worksheet("Sheet1").Cell("L5").Value = "MECHANICAL SCHEDULES"
                                 Book.Save()
                             End Using
                             Click(F, "ReloadListsButton", "CreateViewsSheetsButton")
                         End Sub)
        Assert.Contains("name=""MECHANICAL SCHEDULES"" viewType=""DrawingSheet"" number=""M601""", Output)
    End Sub

    <Fact>
    Public Sub SheetsWhoseNumberIsInUseAreNotCreated()
        Dim Output = Run(Sub(F)
                             Find(F, "TabControl1").SelectedIndex = 1
                             Using Book As New XLWorkbook(CStr(Find(F, "SelectedTemplateTextBox").Text).Replace("\", "/"))
                                 Book.Worksheet("Sheet1").Cell("K5").Value = "M101"
                                 Book.Save()
                             End Using
                             Click(F, "ReloadListsButton", "CreateViewsSheetsButton")
                         End Sub)
        Assert.Matches("\[Sheet Creation\] The following sheets were not created because they either already exist[^\[]*Sheet M101", Output)
        Assert.Single(Text.RegularExpressions.Regex.Matches(Output, "number=""M101"""))
    End Sub

    <Fact>
    Public Sub ABlankSheetRowIsListedAndTheTypedOneCreated()
        Dim Output = Run(Sub(F)
                             Find(F, "TabControl1").SelectedIndex = 1
                             ' As a user types E101 LIGHTING into the new-row entry, then begins the next row and clears it.
                             Dim Grid As DataGridView = Find(F, "SheetsToCreateDataGrid")
                             For Each Typed In {(0, 0, "E101"), (0, 1, "LIGHTING"), (1, 0, "X"), (1, 0, "")}
                                 Grid.CurrentCell = Grid.Rows(Typed.Item1).Cells(Typed.Item2)
                                 Grid.BeginEdit(True)
                                 Grid.EditingControl.Text = Typed.Item3
                                 Grid.EndEdit()
                             Next
                             Click(F, "CreateViewsSheetsButton")
                         End Sub)
        Assert.Matches("\[Sheet Creation\] The following sheets were not created because they either already exist[^\[]*Sheet\s*\[Sheet Creation\] Done", Output)
        Assert.Contains("name=""LIGHTING"" viewType=""DrawingSheet"" number=""E101""", Output)
    End Sub

    <Fact>
    Public Sub SheetsOfTheLinkedModel()
        Dim Output = Run(Sub(F)
                             Find(F, "TabControl1").SelectedIndex = 1
                             Click(F, "ShowLinkedSheetsCheckBox")
                             Find(F, "LinkedModelSheetsDataGridView").SelectAll()
                             Click(F, "AppendLinkedSheetsButton", "CreateViewsSheetsButton")
                         End Sub)
        Assert.Contains("name=""FIRST FLOOR PLAN"" viewType=""DrawingSheet"" number=""A101""", Output)
    End Sub

    <Fact>
    Public Sub ViewsFromTheTemplatesPlacedOnTheirSheets()
        Dim Output = Run(Sub(F)
                             Find(F, "TabControl1").SelectedIndex = 1
                             Click(F, "BuildSheetListRadioButton", "CreateViewsSheetsButton")
                             Find(F, "TabControl1").SelectedIndex = 2
                             Click(F, "LinkViewsListRadioButton", "PlaceViewOnSheetCheckBox", "Button9")
                         End Sub)
        Assert.Single(Text.RegularExpressions.Regex.Matches(Output, "added \d+ ViewPlan 'Level 1 - FLOOR PLAN'"))
        Assert.Matches("added \d+ Viewport 'Level 1 - FLOOR PLAN'", Output)
        Assert.Matches("added \d+ ViewPlan 'SITE PLAN'", Output)
        Assert.DoesNotContain("ViewPlan ''", Output)
    End Sub

    <Fact>
    Public Sub DependentViewsOfAParentPerScopeBox()
        Dim Output = Run(Sub(F)
                             Find(F, "TabControl1").SelectedIndex = 3
                             Dim Parents = Find(F, "SelectParentViewsDataGridView"), Boxes = Find(F, "ProjectScopeBoxesCheckedListBox")
                             Parents.ClearSelection()
                             For Each Row As DataGridViewRow In Parents.Rows
                                 Row.Selected = (Row.Cells(0).Value = "Level 1")
                             Next
                             Boxes.SetItemChecked(Boxes.Items.IndexOf("Scope Box 1"), True)
                             Click(F, "CreateDependentsFromScopeBoxButton")
                         End Sub)
        Assert.Contains("name=""Level 1 - Scope Box 1"" level=""10"" scale=""96"" viewType=""FloorPlan"" primary=""20""", Output)
        Assert.Contains("bip=""VIEWER_VOLUME_OF_INTEREST_CROP"">50</param>", Output)
    End Sub

    <Fact>
    Public Sub LinkedPlanWithNoAssociationTextIsListedInBothPlanGrids()
        GetType(Revit.GARRILOR.ProjectSetup).Assembly.GetName()
        Dim Model = CopyModels("ProjectSetup.xml", "PSArch.xml"), Arch = Path.Combine(Path.GetDirectoryName(Model), "PSArch.xml")
        ' The linked plan "A Level 1" has the association parameter, holding an element id and so no text.
        File.WriteAllText(Arch, File.ReadAllText(Arch).Replace("viewType=""FloorPlan"" />", "viewType=""FloorPlan""><param name=""Dependency"" storage=""ElementId"" bip=""VIEW_ASSOCIATE_ELEM_ID"">-1</param></element>"))
        Dim Output = Drive(Model, "Project Setup",
                           Sub(F)
                               For Each Grid In {"LinkedDependentViewsForReferenceDataGridView", "LinkedViewPlansForCreateTabDataGridView"}
                                   For Each Row As DataGridViewRow In Find(F, Grid).Rows
                                       Console.WriteLine(Grid & ": " & Row.Cells(0).Value)
                                   Next
                               Next
                           End Sub)
        Assert.Contains("LinkedDependentViewsForReferenceDataGridView: A Level 1" & Environment.NewLine, Output)
        Assert.Contains("LinkedViewPlansForCreateTabDataGridView: A Level 1" & Environment.NewLine, Output)
    End Sub

    <Fact>
    Public Sub ManageViewsAppliesTheEditedCells()
        Dim Output = Run(Sub(F)
                             Find(F, "TabControl1").SelectedIndex = 4
                             For Each Row As DataGridViewRow In Find(F, "ManageViewsDataGridView").Rows
                                 If Row.Cells(0).Value = "20" Then Console.WriteLine("Level 1 is on " & Row.Cells(2).Value) : Row.Cells(1).Value = "LEVEL 1 - HVAC" : Row.Cells(4).Value = "48" : Row.Cells(12).Value = "First Floor HVAC" : Row.Cells(13).Value = "No Title"
                                 If Row.Cells(0).Value = "21" Then Row.Cells(2).Value = "M101"
                             Next
                             Click(F, "ManageViewsApplyChangesButton")
                         End Sub)
        Assert.Contains("Level 1 is on M101", Output)
        Assert.Contains("[Modify Views] Done setting parameters.", Output)
        Assert.Contains("name=""LEVEL 1 - HVAC"" level=""10"" scale=""48""", Output)
        Assert.Contains("bip=""VIEW_DESCRIPTION"">First Floor HVAC</param>", Output)
        ' Level 1's viewport stays where it was; Level 2 goes to the lower right of M101, as Create Views places views.
        Assert.Matches("id=""42"" class=""Viewport""[^>]* type=""44"" view=""40"" viewId=""20"" center=""1.5,1,0""", Output)
        Assert.Contains("view=""40"" viewId=""21"" center=""2.1666669,0.45833325,0""", Output)
    End Sub

    <Fact>
    Public Sub ManageSheetsFromTheWorkbook()
        Dim Folder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "RFTools Files")
        Directory.CreateDirectory(Folder)
        Using Book As New XLWorkbook()
            Dim Sheet = Book.AddWorksheet("Sheet1")
            Sheet.Cell("A1").Value = "ElementID" : Sheet.Cell("A2").Value = "40"
            Sheet.Cell("B2").Value = "M101" : Sheet.Cell("C2").Value = "LEVEL 1 - HVAC PLAN" : Sheet.Cell("F2").Value = "True" : Sheet.Cell("H2").Value = "True"
            Book.SaveAs(Path.Combine(Folder, "ManageSheets.xlsx"))
        End Using
        Dim Output = Run(Sub(F)
                             Find(F, "TabControl1").SelectedIndex = 5
                             Click(F, "ManageSheetsReloadExcelButton", "ManageSheetsApplyChangesButton")
                         End Sub)
        Assert.Contains("[Modify Sheets] Done setting parameters.", Output)
        Assert.Contains("name=""LEVEL 1 - HVAC PLAN"" number=""M101"" revisions=""60""", Output)
    End Sub

    <Fact>
    Public Sub PrintSetOfTheSelectedSheets()
        Dim Output = Run(Sub(F)
                             Find(F, "TabControl1").SelectedIndex = 5
                             Find(F, "ManageSheetsDataGridView").SelectAll()
                             Click(F, "ButtonSaveAsPrintSheetSet")
                         End Sub,
                         Sub(Box)
                             Box.Controls.OfType(Of TextBox)().First().Text = "Permit Set"
                             Box.Controls.OfType(Of Button)().First(Function(B) B.Text.Replace("&", "") = "OK").PerformClick()
                         End Sub)
        Assert.Contains("[Create Sheet Set] Completed Sheet Set Creation.", Output)
        Assert.Contains("class=""ViewSheetSet"" name=""Permit Set"" automatic=""false"" views=""40""", Output)
    End Sub

    <Fact>
    Public Sub RevisionReportOfTheSelectedSheets()
        Dim Output = Run(Sub(F)
                             Find(F, "TabControl1").SelectedIndex = 5
                             Find(F, "ManageSheetsDataGridView").SelectAll()
                             Click(F, "ButtonListSheetRevisionClouds")
                         End Sub,
                         Sub(Report) Console.WriteLine(Find(Report, "WebBrowser1").DocumentText))
        Assert.Contains("REVISION CLOUDS FOUND: 1", Output)
        Assert.Matches("Level 1</td>[^<]*<td[^>]*>61</td>", Output)
    End Sub

    <Fact>
    Public Sub ViewsSheetsAndGroupsInsertedFromAPreset()
        WritePresets()
        Dim Output = Run(Sub(F)
                             PickThePreset(F)
                             Click(F, "ApplySelectedParametersButton")
                         End Sub)
        Assert.Contains("[Finished Inserting Views/Groups] Done inserting views/groups.", Output)
        Assert.Matches("added \d+ ViewDrafting 'TYPICAL DUCT DETAIL'", Output)
        Assert.Matches("added \d+ FamilyInstance 'Duct Hanger'", Output)
        Assert.Matches("added \d+ ViewSheet 'DETAILS'", Output)
        Assert.Matches("added \d+ GroupType 'Toilet Core'", Output)
    End Sub

    <Fact>
    Public Sub PreviewsOfThePickedViews()
        WritePresets()
        Dim Output = Run(Sub(F)
                             PickThePreset(F)
                             Find(F, "DataGridViewInsertViewsSelected").SelectAll()
                             Click(F, "CheckBoxShowPreviews")
                             Console.WriteLine(Find(F, "WebBrowser2").DocumentText)
                         End Sub)
        Assert.Contains("<u>Drafting View - TYPICAL DUCT DETAIL</u>", Output)
    End Sub

    <Fact>
    Public Sub WorksetsFromTheWorkbook()
        Dim Folder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "RFTools Files")
        Directory.CreateDirectory(Folder)
        Using Book As New XLWorkbook()
            Dim Sheet = Book.AddWorksheet("Sheet1")
            Sheet.Cell("A1").Value = "ID" : Sheet.Cell("B1").Value = "Name"
            Sheet.Cell("B2").Value = "HVAC"
            Book.SaveAs(Path.Combine(Folder, "ManageWorksets.xlsx"))
        End Using
        Dim Output = Run(Sub(F)
                             Find(F, "TabControl1").SelectedIndex = 7
                             Click(F, "WorksetsReloadFromExcelButton", "WorksetsApplyChangesButton")
                         End Sub)
        Assert.Contains("[Modify Worksets] Done applying changes.", Output)
        Assert.Contains("<workset id=""2"" name=""HVAC"" kind=""UserWorkset""", Output)
    End Sub

    <Fact>
    Public Sub TitleBlocksMatchLinesAndNorthCopiedFromTheLink()
        Dim Output = Run(Sub(F) Click(F, "BatchCopyFromLinkedButton"))
        Assert.Contains("[Element Copy] Done copying elements.", Output)
        Assert.Contains("name=""A1 24x36""", Output)
        Assert.Contains("category=""OST_Matchline""", Output)
        Assert.Contains("bip=""BASEPOINT_ANGLETON_PARAM"">-0.5<", Output)
    End Sub

    ''' <summary>As Run, on the two models with the MEP model's text changed first.</summary>
    Private Shared Function RunOn(Change As Func(Of String, String), ParamArray Steps() As Action(Of Form)) As String
        GetType(Revit.GARRILOR.ProjectSetup).Assembly.GetName()
        Dim Model = CopyModels("ProjectSetup.xml", "PSArch.xml")
        File.WriteAllText(Model, Change(File.ReadAllText(Model)))
        Return Drive(Model, "Project Setup", Steps) & File.ReadAllText(Model)
    End Function

    ''' <summary>An "Existing" phase, a room in each phase on Level 1 and a space.</summary>
    Private Shared Function WithRoomsAndASpace(Model As String) As String
        Return Model.Replace("  <extra ", "  <element id=""7"" class=""Phase"" category=""OST_Phases"" name=""Existing"" />
  <element id=""90"" class=""Architecture.Room"" category=""OST_Rooms"" name=""Office 201"" level=""10""><point xyz=""10,10,0"" /><box min=""0,0,0"" max=""20,30,12"" /><param name=""Number"" storage=""String"" bip=""ROOM_NUMBER"">201</param><param name=""Phase"" storage=""ElementId"" bip=""ROOM_PHASE"">5</param></element>
  <element id=""91"" class=""Architecture.Room"" category=""OST_Rooms"" name=""Storage 202"" level=""10""><point xyz=""30,10,0"" /><box min=""20,0,0"" max=""40,30,12"" /><param name=""Number"" storage=""String"" bip=""ROOM_NUMBER"">202</param><param name=""Phase"" storage=""ElementId"" bip=""ROOM_PHASE"">7</param></element>
  <element id=""92"" class=""Mechanical.Space"" category=""OST_MEPSpaces"" name=""Old Space"" level=""10"" number=""1""><point xyz=""35,35,0"" /><box min=""30,30,0"" max=""40,40,12"" /></element>
  <extra ")
    End Function

    <Fact>
    Public Sub SpacesOnlyForTheRoomsOfTheActivePhase()
        Dim Output = RunOn(AddressOf WithRoomsAndASpace, Sub(F) Click(F, "CopyCurrentModelRoomsRadioButton", "OnlyRoomsOfSamePhaseCheckBox", "CreateSpacesButton"))
        Assert.Matches("added \d+ Mechanical.Space 'Office'", Output)
        Assert.DoesNotContain("Mechanical.Space 'Storage'", Output)
    End Sub

    <Fact>
    Public Sub SpacesAreKeptWhenNoLinkedModelIsPicked()
        Dim Output = RunOn(AddressOf WithRoomsAndASpace,
                           Sub(F)
                               Click(F, "CopyLinkedRoomsRadio")
                               Find(F, "LinkedModelComboBox").Text = ""
                               Click(F, "CreateSpacesButton")
                           End Sub)
        Assert.Contains("[No Linked Model Selected] Select a linked model.", Output)
        Assert.Contains("name=""Old Space""", Output)
    End Sub

    <Fact>
    Public Sub UnplacedRoomsFromSheet1OfTheWorkbook()
        Dim Book As New XLWorkbook()
        Book.AddWorksheet("Notes").Cell("A2").Value = "Rooms go on Sheet1"
        Dim Output = UnplacedRoomsFrom(Book)
        Assert.Contains("class=""Architecture.Room"" category=""OST_Rooms"" name=""Storage""", Output)
        Assert.DoesNotContain("Rooms go on Sheet1", Output)
    End Sub

    ''' <summary>Copies the two models with a second link, a copy of the architectural model under another name, and a room tag type.</summary>
    Private Shared Function CopyModelsWithTwoLinks() As String
        GetType(Revit.GARRILOR.ProjectSetup).Assembly.GetName()
        Dim Model = CopyModels("ProjectSetup.xml", "PSArch.xml"), Folder = Path.GetDirectoryName(Model)
        File.WriteAllText(Path.Combine(Folder, "PSArch2.xml"), File.ReadAllText(Path.Combine(Folder, "PSArch.xml")).Replace("Tower Arch", "Tower Arch 2"))
        File.WriteAllText(Model, File.ReadAllText(Model).Replace("<element id=""80""", "<element id=""72"" class=""RevitLinkType"" category=""OST_RvtLinks"" name=""PSArch2.xml"" />" &
            "<element id=""73"" class=""RevitLinkInstance"" category=""OST_RvtLinks"" name=""PSArch2.xml"" type=""72"" file=""PSArch2.xml"" />" &
            "<element id=""90"" class=""Family"" category=""OST_RoomTags"" name=""Room Tag"" />" &
            "<element id=""91"" class=""FamilySymbol"" category=""OST_RoomTags"" name=""Standard"" familyName=""Room Tag"" /><element id=""80"""))
        Return Model
    End Function

    <Fact>
    Public Sub RoomsOfTwoLinksTaggedEachThroughItsOwnLink()
        Dim Model = CopyModelsWithTwoLinks()
        Dim Output = Drive(Model, "Project Setup",
                           Sub(F)
                               Find(F, "TabControl1").SelectedIndex = 4
                               For Each Row As DataGridViewRow In Find(F, "ManageViewsDataGridView").Rows
                                   Row.Selected = (Row.Cells(0).Value = "20")
                               Next
                               Click(F, "ManageViewsTagRoomsButton")
                           End Sub,
                           Sub(Options)
                               Dim Links = Find(Options, "ListBox_Links")
                               Links.ClearSelected()
                               Links.SetSelected(Links.Items.IndexOf("PSArch.xml"), True)
                               Links.SetSelected(Links.Items.IndexOf("PSArch2.xml"), True)
                               Find(Options, "PurgeExistingCheckBox").Checked = True
                               Find(Options, "RemoveOrphanedTagsCheckBox").Checked = False
                               Click(Options, "OKButton")
                           End Sub) & File.ReadAllText(Model)
        Assert.Contains("[Tag All] Done tagging elements in the views selected.", Output)
        ' Each link's two rooms keep a tag that refers to that link.
        Assert.Equal(2, Text.RegularExpressions.Regex.Matches(Output, "class=""Architecture.RoomTag""[^>]* link=""71""").Count)
        Assert.Equal(2, Text.RegularExpressions.Regex.Matches(Output, "class=""Architecture.RoomTag""[^>]* link=""73""").Count)
    End Sub

    <Fact>
    Public Sub APresetInsertedTwiceSkipsItsSheet()
        WritePresets()
        Dim Output = Run(Sub(F)
                             PickThePreset(F)
                             Click(F, "ApplySelectedParametersButton", "ApplySelectedParametersButton")
                         End Sub)
        Assert.Contains("● Existing View Skipped: M501: DETAILS", Output)
        Assert.DoesNotContain("Could not Insert Item", Output)
        Assert.Single(Text.RegularExpressions.Regex.Matches(Output, "added \d+ ViewSheet 'DETAILS'"))
    End Sub

    <Fact>
    Public Sub CoordinatesReportShowsTheLinksProjectBasePoint()
        GetType(Revit.GARRILOR.ProjectSetup).Assembly.GetName()
        Dim Model = CopyModels("ProjectSetup.xml", "PSArch.xml"), Arch = Path.Combine(Path.GetDirectoryName(Model), "PSArch.xml")
        File.WriteAllText(Arch, File.ReadAllText(Arch).Replace("<element id=""82""", "<element id=""80"" class=""BasePoint"" category=""OST_ProjectBasePoint"" name=""Project Base Point"">" &
            "<param name=""E/W"" storage=""Double"" bip=""BASEPOINT_EASTWEST_PARAM"">30</param><param name=""N/S"" storage=""Double"" bip=""BASEPOINT_NORTHSOUTH_PARAM"">40</param>" &
            "<param name=""Elev"" storage=""Double"" bip=""BASEPOINT_ELEVATION_PARAM"">0</param></element><element id=""82"""))
        Dim Output = Drive(Model, "Project Setup", Sub(F) Console.WriteLine(Find(F, "WebBrowser1").DocumentText))
        ' The link's base point, 30 east and 40 north of its origin, which sits at (-100, -200) in the host's shared frame.
        Assert.Matches("<u>PSArch.xml</u>[\s\S]*color:red;"">\(-70 , -160 , 0\)", Output)
    End Sub

    <Fact>
    Public Sub LevelFlagsOfOrdinalAndOtherLevelNames()
        Dim Output = RunOn(Function(M) M.Replace("name=""Level 1"" elevation", "name=""first floor"" elevation").Replace("name=""Level 2"" elevation", "name=""Roof"" elevation"),
                           Sub(F)
                               Find(F, "TabControl1").SelectedIndex = 1
                               For Each Row As DataGridViewRow In Find(F, "LevelDataGrid").Rows
                                   Console.WriteLine("Flag of " & Row.Cells(0).Value & ": " & Row.Cells(1).Value)
                               Next
                           End Sub)
        Assert.Contains("Flag of first floor: 1" & Environment.NewLine, Output)
        Assert.Contains("Flag of Roof: ROOF" & Environment.NewLine, Output)
    End Sub

    <Fact>
    Public Sub PlacedViewsTakeTheSheetNameAsTitleOnSheet()
        Dim Output = Run(Sub(F)
                             Find(F, "TabControl1").SelectedIndex = 1
                             Click(F, "BuildSheetListRadioButton", "CreateViewsSheetsButton")
                             Find(F, "TabControl1").SelectedIndex = 2
                             Click(F, "LinkViewsListRadioButton", "PlaceViewOnSheetCheckBox", "UseTitleOnSheetCheckBox", "Button9")
                         End Sub)
        Assert.DoesNotContain("Couldn't set title on sheet", Output)
        Assert.Contains("bip=""VIEW_DESCRIPTION"">LEVEL 1 - FLOOR PLAN</param>", Output)
    End Sub

    <Fact>
    Public Sub TagRoomsClosedWithoutOKTagsNothing()
        GetType(Revit.GARRILOR.ProjectSetup).Assembly.GetName()
        Dim Model = CopyModels("ProjectSetup.xml", "PSArch.xml")
        File.WriteAllText(Model, File.ReadAllText(Model).Replace("</model>", "<element id=""90"" class=""Family"" category=""OST_RoomTags"" name=""Room Tag"" /><element id=""91"" class=""FamilySymbol"" category=""OST_RoomTags"" name=""Standard"" familyName=""Room Tag"" /></model>"))
        Dim Output = Drive(Model, "Project Setup",
                           Sub(F)
                               Find(F, "TabControl1").SelectedIndex = 4
                               Dim Grid As DataGridView = Find(F, "ManageViewsDataGridView")
                               Grid.CurrentCell = Grid.Rows(0).Cells(0)
                               Click(F, "ManageViewsTagRoomsButton")
                           End Sub,
                           Sub(D)
                               Console.WriteLine("Closing " & D.Text)
                               D.Close()
                           End Sub)
        Assert.Contains("Closing Room/Space Tag Options", Output)
        Assert.DoesNotContain("RoomTag", Output)
    End Sub
End Class
