Imports System.IO
Imports System.Windows.Forms
Imports Xunit

''' <summary>The small commands of 2027AddIns, each run as a click on its button or external tool.</summary>
Public Class SmallCommandsTests
    Private Shared ReadOnly OutDir As String = Path.GetDirectoryName(GetType(SmallCommandsTests).Assembly.Location)

    Private Shared Function Electrical() As String
        Return Copy(Path.Combine(OutDir, "../AddIns/tests/Models/Electrical.xml"))
    End Function

    ''' <summary>Runs a button, answering each dialog with its button of the given text (others are closed).</summary>
    Private Shared Function RunAnswering(model As String, button As String, answer As String) As String
        Dim Answering As New Timer With {.Interval = 300}
        AddHandler Answering.Tick, Sub()
                                       For Each f In Application.OpenForms.Cast(Of Form)().ToList()
                                           Dim b = f.Controls.OfType(Of Button)().FirstOrDefault(Function(x) x.Text = answer)
                                           If b IsNot Nothing Then b.PerformClick() Else f.Close()
                                       Next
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

    ''' <summary>A copy of the electrical model whose project lies in a folder of its own (the project's shared folder).</summary>
    Private Shared Function ModelInFolder(ByRef folder As String) As String
        folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        Dim model = Electrical()
        File.WriteAllText(model, File.ReadAllText(model).Replace("path=""Electrical.rvt""", "path=""" & folder & "/Tower.rvt"""))
        Return model
    End Function

    Private Shared Function Settings() As String
        Dim folder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "RFTools Files")
        Directory.CreateDirectory(folder)
        Return Path.Combine(folder, "RFSettings.ini")
    End Function

    <Fact>
    Public Sub CircuitTagForScheduleWritesRatingDotConductors()
        Dim model = Electrical()
        Dim output = RunAnswering(model, "Circuit Tag For Schedule", "Yes")
        Assert.Contains("Circuit Tag For Schedule: Succeeded", output)
        Assert.Contains("<param name=""FeederTag"" storage=""String"">20.2</param>", File.ReadAllText(model))
    End Sub

    <Fact>
    Public Sub IncludeCircuitsAddsTheFixturesCircuitToTheSelection()
        Dim model = Electrical()
        Dim output = RunHost(model, "Include Circuits")
        Assert.Contains("Include Circuits: Succeeded", output)
        Assert.Matches("id=""70""[^>]*selected=""true""", File.ReadAllText(model))
    End Sub

    <Fact>
    Public Sub FreeMoveMovesTheSelectionByTheTwoPicks()
        Dim model = Electrical()
        File.WriteAllText(model, File.ReadAllText(model).Replace("</model>", "<pick type=""point"" xyz=""0,0,0"" /><pick type=""point"" xyz=""2,3,0"" /></model>"))
        Assert.Contains("Free Move: Succeeded", RunHost(model, "Free Move"))
        Assert.Contains("<point xyz=""7,3.5,1.5""", File.ReadAllText(model))
    End Sub

    <Fact>
    Public Sub FixtureCircuitTaggerLoadsTheTagFamilyFromTheResources()
        Dim output = RunHost(Electrical(), "Fixture Circuit Tagger")
        Assert.Contains("[Electrical Fixture Circuit Tagger]", output)
        Assert.Contains("FamilySymbol 'Circuit'", output)
    End Sub

    <Fact>
    Public Sub ConcatenateSpaceParametersRenumbersTheSpaces()
        Dim model = Electrical()
        Assert.Contains("Concatenate Space Parameters: Succeeded", RunHost(model, "Concatenate Space Parameters"))
        Assert.Contains(">AHU-1 L1-Z2 P7 North</param>", File.ReadAllText(model))
    End Sub

    <Fact>
    Public Sub InspectSelectionReportsTheSelectedWall()
        Dim model = Electrical()
        File.WriteAllText(model, File.ReadAllText(model).Replace(" selected=""true""", "").Replace("type=""30"" level=""10""", "type=""30"" level=""10"" selected=""true"""))
        Assert.Contains("Inspect Selection: Succeeded", RunHost(model, "Inspect Selection"))
    End Sub

    <Fact>
    Public Sub RevitIniValuesTakesTheNetworkLineweightsFile()
        Assert.Equal({"[Directories]", "ImportLineweightsNameDWG=\\server\dwg.txt", "WorksharingDisplayFrequency=61"}, RevitIniAfterRunWith("ImportLineweightsNameDWG=\\server\dwg.txt"))
    End Sub

    ''' <summary>A network file that names no lineweights file leaves the user's own setting as it is.</summary>
    <Fact>
    Public Sub RevitIniValuesKeepsTheLocalLineweightsFileTheNetworkDoesNotName()
        Assert.Equal({"[Directories]", "ImportLineweightsNameDWG=old.txt", "WorksharingDisplayFrequency=61"}, RevitIniAfterRunWith("LookupTableLocation=\\server\lookup"))
    End Sub

    ''' <summary>Runs Revit Ini Values with the network's values file holding the line, on a Revit.ini naming old.txt; gives the Revit.ini after.</summary>
    Private Shared Function RevitIniAfterRunWith(NetworkLine As String) As String()
        Dim network = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()) & "/"
        Directory.CreateDirectory(network)
        File.WriteAllLines(Settings(), {"[2027AddinsNetworkPath]=" & network})
        File.WriteAllLines(network & "Revit ini Values.ini", {NetworkLine})
        Dim ini = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Autodesk/Revit/Autodesk Revit 2027/Revit.ini")
        Directory.CreateDirectory(Path.GetDirectoryName(ini))
        File.WriteAllLines(ini, {"[Directories]", "ImportLineweightsNameDWG=old.txt"})
        RunAnswering(Electrical(), "Revit Ini Values", "OK")
        Return File.ReadAllLines(ini)
    End Function

    <Fact>
    Public Sub FamilyLoadOpensTheNetworkFamilyFolder()
        File.WriteAllLines(Settings(), {"[FamiliesNetworkPath1]=" & Path.GetTempPath()})
        Assert.Equal("explorer.exe opens: " & Path.GetTempPath(), RunHostOpening(Electrical(), "Family Load").Trim())
    End Sub

    <Fact>
    Public Sub OpenProjectFolderOpensTheModelsFolder()
        Dim folder As String = Nothing
        Dim model = ModelInFolder(folder)
        Dim output = RunHost(model, "Open Project Folder")
        ' The folder handed to Explorer (not on this machine, so the Shell call fails).
        Assert.Contains("Open Project Folder: Failed - FileNotFoundException", output)
        Dim app As New Autodesk.Revit.ApplicationServices.Application()
        Assert.Equal(folder & "/", New Revit.GARRILOR.GeneralTools().GetOrSetCentralSharedFilesFolderPath(app.OpenDocumentFile(model)))
    End Sub

    <Fact>
    Public Sub EditKeynotesCreatesTheProjectKeynoteFile()
        Dim folder As String = Nothing
        Dim output = RunHost(ModelInFolder(folder), "Edit Keynotes")
        Assert.Contains("Error: File not found.", output)
        Assert.StartsWith("Division 26", File.ReadAllText(Path.Combine(folder, "Revit_Keynotes_Tower.txt"), Text.Encoding.Unicode))
    End Sub

    <Fact>
    Public Sub RefreshKeynotesNamesTheKeynoteFileForTheUpdater()
        Dim folder As String = Nothing
        Directory.CreateDirectory("C:/Revit/Common")
        Dim output = RunHost(ModelInFolder(folder), "Refresh Keynotes")
        Assert.Contains("Posted command: ID_KeynoteReference", output)
        Assert.Equal(folder & "/Revit_Keynotes_Tower.txt", File.ReadAllLines("C:/Revit/Common/KeynotePath.ini")(0))
    End Sub

    <Fact>
    Public Sub PowerSuiteExportsCircuitsAndPanels()
        Dim folder As String = Nothing
        Directory.CreateDirectory("C:/Revit/Common")
        Dim model = ModelInFolder(folder)
        File.WriteAllText(model, File.ReadAllText(model).Replace("<point xyz=""5,0.5,1.5"" />", "<point xyz=""5,0.5,1.5"" /><param name=""Mark"" storage=""String"" bip=""ALL_MODEL_MARK"">R7</param><param name=""Export For Calc"" storage=""Integer"">1</param>"))
        Dim output = RunHost(model, "Power Suite")
        Assert.Contains("[2027AddIns] Could not find the database on your computer or the network drive.", output)
        Assert.Contains("LP-1" & vbTab & "1" & vbTab & "120" & vbTab & "20", File.ReadAllText("C:/Revit/Common/RevitCircuits.dat"))
        Assert.Contains(vbLf & "-R7" & vbTab, File.ReadAllText("C:/Revit/Common/RevitPanels.dat"))
    End Sub

    <Fact>
    Public Sub PowerSuiteCreatesAndOpensTheDatabaseOfAProjectWithAShortName()
        Dim folder As String = Nothing
        Directory.CreateDirectory("C:/Revit/Common")
        Dim model = ModelInFolder(folder)
        File.WriteAllText(model, File.ReadAllText(model).Replace("/Tower.rvt""", "/Lab.rvt"""))
        ' The project folder's Power Suite, which a new project's database is copied from.
        File.WriteAllText(Path.Combine(folder, "Power Suite.mde"), "mde")
        Assert.Equal("xdg-open opens: " & folder & "/Power Suite_Lab.accdb", RunHostOpening(model, "Power Suite").Trim())
        Assert.Equal("mde", File.ReadAllText(Path.Combine(folder, "Power Suite_Lab.accdb")))
    End Sub

    <Fact>
    Public Sub PowerSuiteFindsNoDatabaseForAModelNeverSaved()
        Directory.CreateDirectory("C:/Revit/Common")
        Dim model = Electrical()
        File.WriteAllText(model, File.ReadAllText(model).Replace("path=""Electrical.rvt""", "path="""""))
        Dim output = RunHost(model, "Power Suite")
        Assert.Contains("[2027AddIns] Could not find the database on your computer or the network drive.", output)
        Assert.Contains("Power Suite: Succeeded", output)
    End Sub

    <Fact>
    Public Sub OpenXMLTestRefusesOutsideTheCompanyDomain()
        Assert.Contains("[Missing Components] Unable to load components.", RunHost(Electrical(), "Open XML Test"))
    End Sub

    <Fact>
    Public Sub OtherToolTemplateRuns()
        Assert.Contains("Other Tool Template: Succeeded", RunHost(Electrical(), "Other Tool Template"))
    End Sub

    <Fact>
    Public Sub AHUWizardOpensTheWizardOfItsLibrary()
        Assert.Contains("[AHU Wizard] Air handler wizard for Electrical", RunHost(Electrical(), "AHU Wizard"))
    End Sub

    <Fact>
    Public Sub AshraeViewerRunsTheViewerLibrary()
        Assert.Contains("ASHRAE Viewer: Succeeded", RunHost(Electrical(), "ASHRAE Viewer"))
    End Sub

    <Fact>
    Public Sub PowerSuiteListsEachCircuitOfAUnitOnceInItsPanelColumn()
        Dim folder As String = Nothing
        Directory.CreateDirectory("C:/Revit/Common")
        Dim model = ModelInFolder(folder)
        ' A rooftop unit on two circuits: one from LP-1, one not yet on a panel (the utility's).
        File.WriteAllText(model, File.ReadAllText(model).Replace("</model>",
            "<element id=""80"" class=""Family"" category=""OST_MechanicalEquipment"" name=""Rooftop Unit"" />" &
            "<element id=""81"" class=""FamilySymbol"" category=""OST_MechanicalEquipment"" name=""RTU"" familyName=""Rooftop Unit"" />" &
            "<element id=""82"" class=""FamilyInstance"" category=""OST_MechanicalEquipment"" name=""RTU"" type=""81"" level=""10"" connectors=""DomainElectrical PowerCircuit;DomainElectrical PowerCircuit""><point xyz=""30,5,10"" /></element>" &
            "<element id=""72"" class=""Electrical.ElectricalSystem"" category=""OST_ElectricalCircuit"" name=""5"" panel=""LP-1"" circuit=""5"" voltage=""208"" rating=""30"" poles=""2"" elements=""82"" />" &
            "<element id=""73"" class=""Electrical.ElectricalSystem"" category=""OST_ElectricalCircuit"" name=""7"" circuit=""7"" voltage=""208"" rating=""30"" poles=""2"" elements=""82"" /></model>"))
        RunHost(model, "Power Suite")
        Dim Row = File.ReadAllLines("C:/Revit/Common/RevitEquipment.dat").Single(Function(l) l.Contains(vbTab & "RTU" & vbTab))
        Assert.Equal({"2", "LP-1;Utility", "5;7"}, Row.Split(ControlChars.Tab).Skip(12).Take(3))
    End Sub
End Class
