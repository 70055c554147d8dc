Imports System.IO
Imports System.Windows.Forms
Imports Xunit

''' <summary>3D sections, homeruns, the commands the bridge and the toolbox load by name, and the link and circuit tools.</summary>
Public Class SmallCommands2Tests
    Private Shared ReadOnly Models As String = Path.Combine(Path.GetDirectoryName(GetType(SmallCommands2Tests).Assembly.Location), "../AddIns/tests/Models/")

    ''' <summary>A copy of a test model, with Replace's pairs of text swapped in.</summary>
    Private Shared Function Model(name As String, ParamArray replace As String()) As String
        Dim file = Copy(Models & name)
        Dim text = IO.File.ReadAllText(file)
        For i = 0 To replace.Length - 1 Step 2
            text = text.Replace(replace(i), replace(i + 1))
        Next
        IO.File.WriteAllText(file, text)
        Return file
    End Function

    ''' <summary>Runs a button; the newest dialog gets Typed in its text box and its button Answer clicked, or is closed.
    ''' The click is posted, so a message box it opens is answered by a later tick.</summary>
    Private Shared Function Run(model As String, button As String, Optional answer As String = "OK", Optional typed As String = Nothing) As String
        Dim Answering As New Timer With {.Interval = 300}
        AddHandler Answering.Tick, Sub()
                                       If Application.OpenForms.Count = 0 Then Return
                                       Dim f = Application.OpenForms(Application.OpenForms.Count - 1)
                                       Dim box = f.Controls.OfType(Of TextBox)().FirstOrDefault()
                                       If typed IsNot Nothing AndAlso box IsNot Nothing Then box.Text = typed
                                       Dim b = f.Controls.OfType(Of Button)().FirstOrDefault(Function(x) x.Text = answer)
                                       Try
                                           f.BeginInvoke(If(b Is Nothing, New Action(AddressOf f.Close), New Action(AddressOf b.PerformClick)))
                                       Catch ex As InvalidOperationException
                                       End Try
                                   End Sub
        Dim writer As New StringWriter(), previous = Console.Out
        Console.SetOut(writer)
        Try
            RevitHost.Program.AutoClose = False
            Answering.Start()
            RevitHost.Program.Run(model, button)
        Finally
            Answering.Stop()
            Console.SetOut(previous)
        End Try
        Return writer.ToString()
    End Function

    <Theory>
    <InlineData("3D View", "Level 2_Section Box_", "-10,-10,12"" max=""50,11,24", False)>
    <InlineData("3D Level", "Level 1_Section Box_", "-10,-10,0"" max=""50,11,11.5", False)>
    <InlineData("3D Ceiling", "Level 1_RCP Section Box_", "-10,-10,7.5"" max=""50,11,11.5", False)>
    <InlineData("3D Box", "Custom_Section Box_", "0,0,0"" max=""10,5,4", False)>
    <InlineData("3D Box Cut Plane", "Custom_Section Box_", "0,0,0"" max=""10,5,4", True)>
    <InlineData("3D Selected", "Custom_Section Box_", "0,0,0"" max=""40,1,12", False)>
    Public Sub Create3DViewsMakesTheSectionBoxOfTheMode(button As String, view As String, box As String, workPlane As Boolean)
        Dim file = Model("Views3D.xml")
        Assert.Contains(button & ": Succeeded", RunHost(file, button))
        Dim saved = IO.File.ReadAllText(file)
        Assert.Matches("name=""" & view & Environment.UserName & """[^>]*>\s*<box min=""" & Text.RegularExpressions.Regex.Escape(box) & """", saved)
        Assert.Equal(workPlane, saved.Contains("showWorkPlane=""true"""))
    End Sub

    <Fact>
    Public Sub HomeRunCreatorKeepsOnlyTheShapedHomerun()
        Dim file = Model("Electrical.xml", "name=""1"" panel", "name=""1"" level=""10"" panel")
        Assert.Contains("Home Run Creator: Succeeded", Run(file, "Home Run Creator"))
        Dim saved = IO.File.ReadAllText(file)
        Assert.Contains("ends="",51"" vertices=""1.8,0.5,1.5;3.4,1.8,1.5;5,0.5,1.5""", saved)
        Assert.DoesNotContain("ends=""51,52""", saved)
    End Sub

    <Theory>
    <InlineData("Mech Hex Tag", 41, 51)>
    <InlineData("Mech Key Tag", 42, 51)>
    <InlineData("Light Tag 2", 43, 52)>
    <InlineData("Light Tag 3", 44, 52)>
    <InlineData("Light Type Switch Tag", 45, 52)>
    <InlineData("Light Circuit Switch Tag", 46, 52)>
    <InlineData("Light Type Tag", 47, 52)>
    Public Sub MultiTagTagsWithTheModesTagType(button As String, tagType As Integer, tagged As Integer)
        Dim file = Model("Tags.xml")
        Assert.Contains(button & ": Succeeded", RunHost(file, button))
        Assert.Matches("class=""IndependentTag""[^>]* type=""" & tagType & """ view=""20"" tagged=""" & tagged & """", IO.File.ReadAllText(file))
    End Sub

    <Fact>
    Public Sub SpareRatingRenameNamesTheSelectedSpares()
        Dim file = Model("Electrical.xml", "</model>", "<element id=""72"" class=""Electrical.ElectricalSystem"" category=""OST_ElectricalCircuit"" name=""5"" panel=""LP-1"" selected=""true"" /></model>")
        Run(file, "Spare Rating Rename", "OK", "30")
        Assert.Contains("name=""5"" selected=""true"" panel=""LP-1"" loadName=""SPARE"" rating=""30""", IO.File.ReadAllText(file))
    End Sub

    <Fact>
    Public Sub CADLineWeightFileOpensTheFileRevitIniNames()
        Dim weights = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Dim ini = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Autodesk/Revit/Autodesk Revit 2027/Revit.ini")
        Directory.CreateDirectory(Path.GetDirectoryName(ini))
        IO.File.WriteAllLines(ini, {"[Directories]", "ImportLineweightsNameDWG=" & weights})
        Assert.Contains("Could not find the CAD line weight file named in Revit.ini: " & weights, RunHost(Model("Tags.xml"), "CAD Line Weight File"))
        IO.File.WriteAllText(weights, "1 0.1")
        Assert.Equal("xdg-open opens: " & weights, RunHostOpening(Model("Tags.xml"), "CAD Line Weight File").Trim())
    End Sub

    <Fact>
    Public Sub TrainingSurveyLogsTheAnswer()
        Run(Model("Tags.xml"), "Training Survey", "OK", "5 Clear")
        Dim log = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "RFTools Files/TrainingSurvey.log")
        Assert.EndsWith(vbTab & "5 Clear", IO.File.ReadAllLines(log).Last())
    End Sub

    <Fact>
    Public Sub RemoveFromCircuitTakesTheSelectionOffItsCircuit()
        Dim file = Model("Electrical.xml")
        Assert.Contains("Remove From Circuit: Succeeded", RunHost(file, "Remove From Circuit"))
        Assert.Contains("name=""1"" panel=""LP-1"" circuit=""1"" voltage=""120"" rating=""20"" poles=""1"" hots=""1"" neutrals=""1"" grounds=""1"" runs=""1"" load=""360"" elements=""52""", IO.File.ReadAllText(file))
    End Sub

    <Fact>
    Public Sub RemoveFromCircuitStopsAtTheLicenceFormOnABadVersion()
        Dim file = Model("Electrical.xml"), status = GetType(Revit.GARRILOR.Mac2).GetField("status", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static)
        status.SetValue(Nothing, 3)
        Try
            Dim output = RunHost(file, "Remove From Circuit")
            Assert.Contains("[License Information]", output)
            Assert.Contains("Remove From Circuit: Cancelled", output)
        Finally
            status.SetValue(Nothing, 2)
        End Try
        Assert.Contains("elements=""51,52""", IO.File.ReadAllText(file))
    End Sub

    <Fact>
    Public Sub RayCastElementCreatorOpensTheWindowCopy()
        Assert.Contains("[Ray Cast Window Copy]", RunHost(Model("Tags.xml"), "Ray Cast Element Creator"))
    End Sub

    <Fact>
    Public Sub MergeCircuitsMovesTheSelectionOntoTheChosenCircuit()
        Dim file = Model("Electrical.xml", "name=""Duplex Receptacle"" type=""50"" level=""10"">" & vbLf & "    <point xyz=""25", "name=""Duplex Receptacle"" type=""50"" level=""10"" selected=""true"" connectors=""DomainElectrical PowerCircuit"">" & vbLf & "    <point xyz=""25")
        Assert.Contains("Merge Circuits: Succeeded", Run(file, "Merge Circuits", "Merge"))
        Dim saved = IO.File.ReadAllText(file)
        Assert.Contains("elements=""51,52,53""", saved)
        Assert.Contains("name=""3"" panel=""LP-1"" circuit=""3"" voltage=""120"" rating=""20"" poles=""1"" elements=""""", saved)
    End Sub

    ''' <summary>A selected receptacle without an electrical connector is left out of the merge; the rest still moves.</summary>
    <Fact>
    Public Sub MergeCircuitsLeavesOutAnElementWithoutAnElectricalConnector()
        Dim file = Model("Electrical.xml", "name=""Duplex Receptacle"" type=""50"" level=""10"">" & vbLf & "    <point xyz=""25", "name=""Duplex Receptacle"" type=""50"" level=""10"" selected=""true"" connectors=""DomainElectrical PowerCircuit"">" & vbLf & "    <point xyz=""25",
                         "</model>", "<element id=""54"" class=""FamilyInstance"" category=""OST_ElectricalFixtures"" name=""Duplex Receptacle"" type=""50"" level=""10"" selected=""true""><point xyz=""35,0.5,1.5"" /></element></model>")
        Assert.Contains("[2027AddIns] Successfully added elements!", Drive(file, "Merge Circuits", Sub(F) Click(F, "CktMergeButton")))
        Assert.Contains("elements=""51,52,53""", IO.File.ReadAllText(file))
    End Sub

    ''' <summary>A selected desk, a family instance with no MEP model, is passed over; the receptacles still merge.</summary>
    <Fact>
    Public Sub MergeCircuitsPassesOverAFamilyInstanceWithoutAnMEPModel()
        Dim file = Model("Electrical.xml", "name=""Duplex Receptacle"" type=""50"" level=""10"">" & vbLf & "    <point xyz=""25", "name=""Duplex Receptacle"" type=""50"" level=""10"" selected=""true"" connectors=""DomainElectrical PowerCircuit"">" & vbLf & "    <point xyz=""25",
                         "</model>", "<element id=""82"" class=""FamilySymbol"" category=""OST_Furniture"" name=""Desk"" familyName=""Desk"" /><element id=""83"" class=""FamilyInstance"" category=""OST_Furniture"" name=""Desk"" type=""82"" level=""10"" selected=""true""><point xyz=""10,5,0"" /></element></model>")
        Assert.Contains("[2027AddIns] Successfully added elements!", Drive(file, "Merge Circuits", Sub(F) Click(F, "CktMergeButton")))
        Assert.Contains("elements=""51,52,53""", IO.File.ReadAllText(file))
    End Sub

    ''' <summary>A selected wall, neither a family instance nor a circuit, is passed over; the new panel still feeds the circuit.</summary>
    <Fact>
    Public Sub MergeCircuitsPassesOverASelectedWall()
        Dim file = Model("Electrical.xml", "type=""30"" level=""10"">", "type=""30"" level=""10"" selected=""true"">",
                         "</model>", "<element id=""62"" class=""FamilyInstance"" category=""OST_ElectricalEquipment"" name=""LP-2"" type=""60"" level=""10""><point xyz=""40,1,4"" /></element><pick type=""element"" id=""62"" /></model>")
        Drive(file, "Merge Circuits", Sub(F) Click(F, "SelectPanelButton"))
        Assert.Contains("name=""1"" panel=""LP-2""", IO.File.ReadAllText(file))
    End Sub

    ''' <summary>The tag is made 2.1 ft below the fixture with the chosen type, then moved by what its box says.</summary>
    <Fact>
    Public Sub FixtureCircuitTaggerPlacesTheChosenTagByItsBox()
        Dim file = Model("Electrical.xml", "</model>", "<element id=""45"" class=""Family"" category=""OST_ElectricalFixtureTags"" name=""Electrical Fixture Tag"" />" &
                         "<element id=""46"" class=""FamilySymbol"" category=""OST_ElectricalFixtureTags"" name=""Panel"" familyName=""Electrical Fixture Tag"" />" &
                         "<element id=""47"" class=""FamilySymbol"" category=""OST_ElectricalFixtureTags"" name=""Circuit"" familyName=""Electrical Fixture Tag"" /></model>")
        Run(file, "Fixture Circuit Tagger", "Place Tags")
        Assert.Matches("name=""Circuit"" type=""47"" view=""20"" tagged=""51""[^>]*>\s*<point xyz=""4.83380481481481,-1.2443865,3"" />", IO.File.ReadAllText(file))
    End Sub

    <Fact>
    Public Sub OpenSelectedLinkFindsTheLinkByTheImportsCategoryName()
        Dim dwg = Path.Combine(Path.GetTempPath(), "Site.dwg")
        IO.File.Delete(dwg)
        Assert.Contains("[Open Link] Could not find linked path: " & vbCrLf & dwg, RunHost(Model("Links.xml"), "Open Selected Link"))
        IO.File.WriteAllText(dwg, "")
        Assert.Equal("xdg-open opens: " & dwg, RunHostOpening(Model("Links.xml"), "Open Selected Link").Trim())
    End Sub

    <Fact>
    Public Sub ReloadCADLinkReloadsTheLinkOfTheSelectedImport()
        IO.File.WriteAllText(Path.Combine(Path.GetTempPath(), "Site.dwg"), "")
        Dim file = Model("Links.xml")
        Assert.Contains("[Reload Link] Done Reloading Link.", RunHost(file, "Reload CAD Link"))
        Assert.Contains("reloaded=", IO.File.ReadAllText(file))
    End Sub

    ''' <summary>A link whose file name only ends in the import's name is left alone; a link whose file is gone is not
    ''' reported reloaded.</summary>
    <Fact>
    Public Sub ReloadCADLinkReloadsOnlyTheLinkOfThatFileAndSaysWhenItCannot()
        Dim dwg = Path.Combine(Path.GetTempPath(), "Site.dwg")
        IO.File.WriteAllText(Path.Combine(Path.GetTempPath(), "OldSite.dwg"), "")
        IO.File.WriteAllText(dwg, "")
        Dim twoLinks = {"<element id=""80""", "<element id=""79"" class=""CADLinkType"" name=""OldSite.dwg"" file=""OldSite.dwg"" /><element id=""80"""}
        Dim file = Model("Links.xml", twoLinks)
        RunHost(file, "Reload CAD Link")
        Assert.Matches("id=""80""[^>]*reloaded=", IO.File.ReadAllText(file))
        Assert.DoesNotMatch("id=""79""[^>]*reloaded=", IO.File.ReadAllText(file))
        IO.File.Delete(dwg)
        file = Model("Links.xml", twoLinks)
        Assert.Contains("[Reload Link] Could not reload link.", RunHost(file, "Reload CAD Link"))
        Assert.DoesNotContain("reloaded=", IO.File.ReadAllText(file))
    End Sub

    ''' <summary>Room Tagger on the rooms of a linked model: each tag names the room through the link instance.</summary>
    <Fact>
    Public Sub RoomTaggerTagsTheLinkedRoomsThroughTheirLink()
        Dim file = CopyModels("Tower.rvt", "Arch.rvt")
        Drive(file, "Room Tagger", Sub(F)
                                       CType(F.Controls.Find("DocumentListBox", True)(0), ListBox).SelectedItem = "Arch.rvt"
                                       Click(F, "SelectDocButton")
                                   End Sub)
        Assert.Matches("class=""Architecture.RoomTag""[^>]* room=""40"" link=""91""", IO.File.ReadAllText(file))
    End Sub
End Class
