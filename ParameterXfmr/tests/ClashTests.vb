Imports System.IO
Imports System.Xml.Linq
Imports Revit.GARRILOR
Imports Xunit
Imports ParameterXfmr.Tests.ParameterXfmrTests

Public Class ClashTests
    Shared Sub SetClashDefaults(Home As String)
        FileRoutines.WriteorCreateValueAndIni(Ini(Home), "DefaultClashCategoryIDs", CLng(Autodesk.Revit.DB.BuiltInCategory.OST_DuctCurves) & "," & CLng(Autodesk.Revit.DB.BuiltInCategory.OST_Walls))
    End Sub

    <Fact>
    Public Sub DisplayClashesShowsTheClashesOfTheCurrentSheetAsRFClashes()
        SetClashDefaults(Nothing)
        Dim Model = Copy(ClashModel)
        Dim Output As String
        Using Answer(Of QuickClashOptions)(Sub(F) F.GetType().GetMethod("RunQuickClashButton_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(F, {Nothing, EventArgs.Empty}), New List(Of String))
            Output = RunHost(Model, "Display Clashes")
        End Using
        Assert.Contains("[RF Display Clashes Detailed Results]", Output)
        Dim Elements = XElement.Load(Model).Elements("element")
        Dim Manager = Elements.Single(Function(E) E.@<class> = "Analysis.SpatialFieldManager")
        Assert.Equal({"20", "RF Clashes"}, {Manager.@view, Manager.@results})
        Assert.Equal({"51:4", "52:14"}, Manager.@shown.Split(","c))
        Assert.Equal({"51", "52"}, Elements.Where(Function(E) E.@selected = "true").Select(Function(E) E.@id))
    End Sub

    <Fact>
    Public Sub DisplayClashesWithNoSavedDefaultsClashesTheBuiltInCategoriesButNotAConduitWithItsPanel()
        FileRoutines.WriteorCreateValueAndIni(Ini(), "DefaultClashCategoryIDs", "")
        Dim Model = Copy(ClashModel)
        File.WriteAllText(Model, File.ReadAllText(Model).Replace("min=""20,0.4,9.4"" max=""30,0.6,9.6"" />", "min=""4,0.4,9.4"" max=""6,0.6,9.6"" />" &
            "</element><element id=""54"" class=""Electrical.Conduit"" category=""OST_Conduit"" name=""EMT"" level=""10""><curve start=""20,0.5,5"" end=""30,0.5,5"" /><box min=""20,0.4,4.9"" max=""30,0.6,5.1"" />" &
            "</element><element id=""55"" class=""FamilyInstance"" category=""OST_ElectricalEquipment"" name=""LP-1"" level=""10""><point xyz=""25,0.5,5"" /><box min=""24,0,3"" max=""26,1,7"" />"))
        Using Answer(Of QuickClashOptions)(Sub(F) F.GetType().GetMethod("RunQuickClashButton_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(F, {Nothing, EventArgs.Empty}), New List(Of String))
            RunHost(Model, "Display Clashes")
        End Using
        Dim Manager = XElement.Load(Model).Elements("element").Single(Function(E) E.@<class> = "Analysis.SpatialFieldManager")
        Assert.Equal({"51:4", "53:14"}, Manager.@shown.Split(","c))
    End Sub

    <Fact>
    Public Sub DisplayClashesClashesALinkedElementThatHasTheIdOfTheHostElement()
        SetClashDefaults(Nothing)
        Dim Model = Copy(ClashModel)
        Dim Link = Path.GetRandomFileName() & ".xml"
        File.WriteAllText(Path.Combine(Path.GetDirectoryName(Model), Link), "<model title=""Arch""><element id=""51"" class=""Wall"" category=""OST_Walls"" name=""Wall""><box min=""7.67,-5,0"" max=""8.33,5,12"" /></element></model>")
        File.WriteAllText(Model, File.ReadAllText(Model).Replace("</model>", "<element id=""90"" class=""RevitLinkInstance"" category=""OST_RvtLinks"" name=""Arch"" file=""" & Link & """ /></model>"))
        Using Answer(Of QuickClashOptions)(Sub(F) F.GetType().GetMethod("RunQuickClashButton_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(F, {Nothing, EventArgs.Empty}), New List(Of String))
            RunHost(Model, "Display Clashes")
        End Using
        Dim Manager = XElement.Load(Model).Elements("element").Single(Function(E) E.@<class> = "Analysis.SpatialFieldManager")
        Assert.Contains("51:24", Manager.@shown.Split(","c))
    End Sub

    <Fact>
    Public Sub DisplayClashesReportListsAnIdWhoseDigitsLieInsideAListedId()
        SetClashDefaults(Nothing)
        Dim Model = Copy(ClashModel)
        File.WriteAllText(Model, File.ReadAllText(Model).Replace("</model>", "<element id=""54"" class=""Mechanical.Duct"" category=""OST_DuctCurves"" name=""Return Duct"" level=""10""><box min=""0,0,4.5"" max=""10,1,5.5"" /></element>" &
            "<element id=""154"" class=""Wall"" category=""OST_Walls"" name=""Wall"" level=""10""><box min=""7.67,-5,0"" max=""8.33,5,12"" /></element></model>"))
        Dim Html As String = Nothing
        Using Answer(Of QuickClashOptions)(Sub(F)
                                               F.GetType().GetMethod("RunQuickClashButton_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(F, {Nothing, EventArgs.Empty})
                                               Html = F.GenerateHTMLFromCurrentClashes()
                                           End Sub, New List(Of String))
            RunHost(Model, "Display Clashes")
        End Using
        Assert.Contains("In Current Model: 51; 52; 154; 54<br>", Html)
    End Sub

    <Fact>
    Public Sub SetAsDefaultsStoresTheCheckedCategoriesOnAFreshProfile()
        Dim Settings = Ini()
        Directory.Delete(Path.GetDirectoryName(Settings), True)
        Using Answer(Of QuickClashOptions)(Sub(F)
                                               Dim List = CType(F.Controls.Find("CategoryCheckedListBox", True)(0), System.Windows.Forms.CheckedListBox)
                                               List.SetItemChecked(List.Items.IndexOf("Walls"), True)
                                               F.GetType().GetMethod("SetAsDefaultsButton_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(F, {Nothing, EventArgs.Empty})
                                           End Sub, New List(Of String))
            RunHost(Copy(ClashModel), "Display Clashes")
        End Using
        Dim Line = File.ReadAllLines(Settings).Single(Function(L) L.StartsWith("[DefaultClashCategoryIDs]="))
        Assert.Contains(CLng(Autodesk.Revit.DB.BuiltInCategory.OST_Walls).ToString(), Line.Substring(26).Split(","c))
    End Sub

    <Fact>
    Public Sub RFAutomatorRunsTheTaskListOnTwoModelsAndLogsIt()
        Dim Home = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Dim Pdfs = Path.Combine(Home, "PDF")
        SetClashDefaults(Home)
        Dim Central = Copy(ClashModel)
        File.WriteAllText(Central, File.ReadAllText(Central).Replace("<model ", "<model workshared=""true"" "))
        Dim Task = Function(Model As String, Tool As String, Params As String, Sync As String) String.Join(vbTab, "M", Model, "2027", "", "", Tool, "", Params, "", "me", "0", "", Sync, "0", "", "")
        Dim TaskList = Path.Combine(Home, "RFTools Files", "JalbeNix", "JalbeNixTaskList.txt")
        Directory.CreateDirectory(Path.GetDirectoryName(TaskList))
        File.WriteAllLines(TaskList, {"ModelName" & vbTab & "CentralPath", Task(Copy(ClashModel), "Display Clashes", "AllSheets,,0,AllSheetsCombined,0," & Pdfs & "/Clashes.pdf,0,0", "0"),
            Task(Central, "Print Sheets", "AllSheets,,0,AllSheetsCombined,0," & Pdfs & "/Sheets.pdf,UseSheetSize,Zoom,100,Center,Auto,High,Color,Vector,1,1,1,0,1,1,0,DPI600,0,0", "1")}, Text.Encoding.Unicode)
        Dim Start As New ProcessStartInfo("mono", "RevitHost.exe """ & Copy() & """ ""RF Automator""") With {.WorkingDirectory = OutDir, .UseShellExecute = False, .RedirectStandardOutput = True}
        Start.EnvironmentVariables("HOME") = Home
        Start.EnvironmentVariables("MONO_IOMAP") = "all"
        Start.EnvironmentVariables("RFHOST_AUTOCLOSE") = "1"
        Dim Host = Process.Start(Start)
        Dim Output = Host.StandardOutput.ReadToEnd()
        Host.WaitForExit()
        Dim Log = File.ReadAllText(Directory.GetFiles(Path.Combine(Home, "RFTools Files", "JalbeNix", "Logs"))(0))
        Assert.Equal(2, Text.RegularExpressions.Regex.Matches(Log, "COMPLETED TASK").Count)
        Assert.Contains("FINISHED CLASHING SHEET M101", Log)
        Assert.Contains("Synchronized with central: " & Central, Output)
        Assert.True(File.Exists(Path.Combine(Pdfs, "Clashes.pdf")) And File.Exists(Path.Combine(Pdfs, "Clashes-Report.html")) And File.Exists(Path.Combine(Pdfs, "Sheets.pdf")))
        Assert.Equal({"ModelName" & vbTab & "CentralPath"}, File.ReadAllLines(TaskList))
    End Sub

    ''' <summary>Runs one task line in a user's session, one that has a main window (Mono finds none); gives the session.</summary>
    Shared Function RunTaskInASession(Line As String) As Autodesk.Revit.UI.UIApplication
        Dim TaskList = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "RFTools Files", "JalbeNix", "JalbeNixTaskList.txt")
        Directory.CreateDirectory(Path.GetDirectoryName(TaskList))
        File.WriteAllLines(TaskList, {"ModelName" & vbTab & "CentralPath", Line}, Text.Encoding.Unicode)
        Dim UI As New Autodesk.Revit.UI.UIApplication(New Autodesk.Revit.ApplicationServices.Application())
        Dim Runner As New JalbeNix
        GetType(JalbeNix).GetField("_hWndRevit", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(Runner, New IntPtr(1))
        ' The session opens the log for the user: the opener's stand-in takes it.
        Dim Before = Environment.GetEnvironmentVariable("PATH")
        Environment.SetEnvironmentVariable("RFHOST_OPENED", Path.GetTempFileName())
        Environment.SetEnvironmentVariable("PATH", Path.GetFullPath(Path.Combine(OutDir, "../stubs/Shell")) & ":" & Before)
        Try
            Runner.Execute(UI)
        Finally
            Environment.SetEnvironmentVariable("PATH", Before)
            Environment.SetEnvironmentVariable("RFHOST_OPENED", Nothing)
            File.Delete(TaskList)
        End Try
        Return UI
    End Function

    <Fact>
    Public Sub RFAutomatorLeavesAModelWithNoClashCategoriesFreeToClose()
        FileRoutines.WriteorCreateValueAndIni(Ini(), "DefaultClashCategoryIDs", CLng(Autodesk.Revit.DB.BuiltInCategory.OST_Lines).ToString())
        Dim UI = RunTaskInASession(String.Join(vbTab, "M", Copy(ClashModel), "2027", "", "", "Display Clashes", "", "AllSheets,,0,AllSheetsCombined,0," & Path.GetTempPath() & "Clashes.pdf,0,0", "", "me", "0", "", "0", "1", "", ""))
        Assert.True(UI.ActiveUIDocument.Document.Close(False))
    End Sub

    <Fact>
    Public Sub RFAutomatorGivesDialogsAndFailuresBackToTheSessionWhenAModelGuidIsMistyped()
        Dim UI = RunTaskInASession(String.Join(vbTab, "M", "", "2027", "2f1a6c3e-5b7d-4e9a-8c2f-1d3b5a7e9c0a", "9d8c7b6a-5f4e-3d2c-1b0a-9f8e7d6c5b4", "Open", "", "", "", "me", "0", "US", "0", "1", "", ""))
        Dim Handlers = Function(Owner As Object, Name As String) Owner.GetType().GetField(Name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Owner)
        Assert.Null(Handlers(UI, "DialogBoxShowing"))
        Assert.Null(Handlers(UI.Application, "FailuresProcessing"))
    End Sub
End Class
