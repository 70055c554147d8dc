Imports System.IO
Imports System.Windows.Forms
Imports ClosedXML.Excel
Imports Xunit

''' <summary>
''' The Family Parameter Scheduler (the "Parameter Scheduler" button: FamilyParamScheduler opening PSched2) run through
''' the host on Models\PSched: a project with a receptacle family (Families\*.rfa are family models), a schedule and a
''' shared-parameter file; the templates file is a fresh copy of the default one in the test's folder.
''' </summary>
Public Class PSchedTests
    Private Shared Function Find(Window As Form, Name As String) As Object
        Return Window.Controls.Find(Name, True).First()
    End Function

    ''' <summary>Runs the scheduler on a copy of the folder with this model open; gives the host's output, then each file's text.</summary>
    Private Shared Function Run(Model As String, ParamArray Steps() As Action(Of Form, String)) As String
        Return Run(Model, Function(Folder) Folder & "\Templates.rfps", Steps)
    End Function

    ''' <summary>The same, with the templates file that Template gives for the test's folder.</summary>
    Private Shared Function Run(Model As String, Template As Func(Of String, String), ParamArray Steps() As Action(Of Form, String)) As String
        Dim Folder = PLinkTests.CopyFolder("PSched")
        Dim Ini = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\RFTools Files\RFSettings.ini"
        Directory.CreateDirectory(Path.GetDirectoryName(Ini.Replace("\", "/")))
        Revit.GARRILOR.FileRoutines.WriteorCreateValueAndIni(Ini, "ParameterSchedulerTemplatePath", Template(Folder))
        Dim Pending As New Queue(Of Action(Of Form, String))(Steps)
        Dim Pump As Action(Of Form) = Sub(F) If Pending.Count > 0 AndAlso Not Environment.StackTrace.Contains("_Load") Then Pending.Dequeue()(F, Folder)
        Dim Output = Drive(Path.Combine(Folder, Model), "Parameter Scheduler", Enumerable.Repeat(Pump, Steps.Length * 3 + 2).ToArray())
        For Each Item In Directory.GetFiles(Folder, "*", SearchOption.AllDirectories)
            Output &= vbLf & "== " & Item.Substring(Folder.Length + 1) & vbLf & File.ReadAllText(Item)
        Next
        Return Output
    End Function

    ''' <summary>Takes the parameters of the shared-parameter file into the selected list.</summary>
    Private Shared ReadOnly FromFile As Action(Of Form, String)() = {
        Sub(F, D) Click(F, "SPFileRadioButton", "SPBrowseButton"),
        Sub(Dialog, D) PLinkTests.ChooseFile(Dialog, Path.Combine(D, "SharedParams.txt")),
        Sub(F, D) Click(F, "AddToListButton")}

    ''' <summary>Takes the parameters of a template (0 "Electrical Fixtures", 1 "Mechanical Equipment") into the selected list.</summary>
    Private Shared Function FromTemplate(Index As Integer) As Action(Of Form, String)()
        Return {Sub(F, D)
                    Click(F, "ScheduleTemplatesRadioButton")
                    Find(F, "ScheduleTypeListBox").SelectedIndex = Index
                    Click(F, "AddToListButton")
                End Sub}
    End Function

    ''' <summary>Prints the rows of a grid of the window ("Row: a|b|c").</summary>
    Private Shared Sub PrintRows(F As Form, Grid As String)
        For Each Row As DataGridViewRow In Find(F, Grid).Rows
            Console.WriteLine("Row: " & String.Join("|", Row.Cells.Cast(Of DataGridViewCell)().Select(Function(C) C.Value)))
        Next
    End Sub

    <Fact>
    Public Sub AddsSharedParametersFromAFileToTheFamily()
        Dim Output = Run("Families/Receptacle.rfa", FromFile.Append(Sub(F, D) Click(F, "ApplySelectedParametersButton")).ToArray())
        Assert.Contains("[Parameter Scheduler] Done Setting Parameters", Output)
        Assert.Contains("<fparam name=""RF_Circuit Description"" spec=""autodesk.spec:spec.string-2.0.0"" group="""" instance=""true"" guid=""5a3c1e2b-7d41-4f0e-9b6a-1c2d3e4f5a01""", Output)
    End Sub

    <Fact>
    Public Sub AppliesATemplateWithItsValuesToTheFamily()
        Dim Output = Run("Families/Receptacle.rfa", FromTemplate(0).Append(Sub(F, D) Click(F, "ApplySelectedParametersButton")).ToArray())
        Assert.Contains("<fparam name=""RF_Load"" spec=""autodesk.spec.aec:number-2.0.0"" group=""autodesk.parameter.group:electricalLoads-1.0.0"" instance=""false""", Output)
        Assert.Contains("<v p=""RF_Load"">180</v>", Output)
    End Sub

    <Fact>
    Public Sub ListsTheParametersOfASchedule()
        Dim Output = Run("Project.xml", Sub(F, D)
                                            Click(F, "CurrentDocumentRadioButton", "ScheduledParamsRadioButton")
                                            Find(F, "ListBoxSchedules").SelectedIndex = 0
                                            PrintRows(F, "SPListDataGrid")
                                        End Sub)
        ' Its shared parameters only (not Comments).
        Assert.Contains("Row: RF_Circuit Description|TEXT|5a3c1e2b-7d41-4f0e-9b6a-1c2d3e4f5a01", Output)
        Assert.DoesNotContain("Row: Comments", Output)
    End Sub

    <Fact>
    Public Sub BindsParametersToTheChosenCategoriesOfTheProject()
        Dim Output = Run("Project.xml", FromFile.Append(Sub(F, D) Click(F, "ApplySelectedParametersButton")).Append(
                         Sub(Dialog, D)
                             Dim List As CheckedListBox = Find(Dialog, "CategoryCheckedListBox")
                             List.SetItemChecked(List.Items.IndexOf("Electrical Fixtures"), True)
                             Click(Dialog, "OKButton")
                         End Sub).ToArray())
        Assert.Contains("<binding name=""RF_Circuit Description""", Output)
        Assert.Matches("id=""51""[^$]*?<param name=""RF_Circuit Description"" storage=""String"" guid=""5a3c1e2b-7d41-4f0e-9b6a-1c2d3e4f5a01""", Output)
    End Sub

    <Fact>
    Public Sub AddsParametersToAFolderOfFamilies()
        Dim Output = Run("Project.xml", FromFile.Append(Sub(F, D) Click(F, "ProcessFolderOfFamiliesButton")).Append(
                         Sub(Dialog, D) PLinkTests.ChooseFile(Dialog, Path.Combine(D, "Families", "[CURRENT FOLDER]"))).ToArray())
        Assert.Contains("[Parameter Scheduler] Done Setting Parameters", Output)
        Assert.Equal(2, Output.Split({"<fparam name=""RF_Airflow"""}, StringSplitOptions.None).Length - 1)
    End Sub

    <Fact>
    Public Sub LeavesTheTemplatesOfTheFolderWhenCancelled()
        Dim Output = Run("Project.xml", FromFile.Append(Sub(F, D)
                                                            File.Copy(Path.Combine(D, "Families", "Switch.rfa"), Path.Combine(D, "Families", "Switch.rft"))
                                                            ' The user clicks Cancel once the first family is done.
                                                            Dim Cancel As New Timer With {.Interval = 1}
                                                            AddHandler Cancel.Tick, Sub()
                                                                                        If Find(F, "ProgressBar1").Value = 0 Then Return
                                                                                        Cancel.Stop()
                                                                                        Click(F, "ProgressCancelButton")
                                                                                    End Sub
                                                            Cancel.Start()
                                                            Click(F, "ProcessFolderOfFamiliesButton")
                                                        End Sub).Append(
                         Sub(Dialog, D) PLinkTests.ChooseFile(Dialog, Path.Combine(D, "Families", "[CURRENT FOLDER]"))).ToArray())
        Assert.Contains("[Cancelled] User Cancelled.", Output)
        Assert.DoesNotMatch("== Families.Switch\.rft\n((?!\n== )[\s\S])*RF_Airflow", Output)
    End Sub

    <Fact>
    Public Sub SavesTheSelectionAsATemplateAndBacksUpTheFile()
        Dim Output = Run("Project.xml", FromFile.Concat({Sub(F, D) Click(F, "SaveTemplateButton"),
                         Sub(Box, D)
                             Find(Box, "NameComboBox").Text = "Receptacles"
                             Click(Box, "OKButton")
                         End Sub,
                         Sub(F, D) Click(F, "CreateBackupButton"),
                         Sub(Dialog, D) PLinkTests.ChooseFile(Dialog, Path.Combine(D, "Templates_Backup.rfps"))}).ToArray())
        Assert.Matches("== Templates.rfps\n[^=]*Receptacles\t5a3c1e2b-7d41-4f0e-9b6a-1c2d3e4f5a01\tRF_Circuit Description", Output)
        Assert.Matches("== Templates_Backup.rfps\n[^=]*Receptacles\t", Output)
    End Sub

    <Fact>
    Public Sub DeletesTheWholeTemplateWhileTheSearchHidesSomeOfItsParameters()
        Dim Output = Run("Project.xml", Sub(F, D)
                                            Click(F, "ScheduleTemplatesRadioButton")
                                            Find(F, "ScheduleTypeListBox").SelectedIndex = 0
                                            ' The search leaves RF_Load listed, not RF_Circuit Description.
                                            Find(F, "SPListSearchBox").Text = "Load"
                                            ' The user confirms with Yes.
                                            Dim Confirm As New Timer With {.Interval = 1}
                                            AddHandler Confirm.Tick, Sub()
                                                                         For Each Box In Application.OpenForms.Cast(Of Form)().ToList()
                                                                             Dim Yes = Box.Controls.OfType(Of Button)().FirstOrDefault(Function(B) B.Text.Replace("&", "") = "Yes")
                                                                             If Yes Is Nothing Then Continue For
                                                                             Confirm.Stop()
                                                                             Yes.PerformClick()
                                                                         Next
                                                                     End Sub
                                            Confirm.Start()
                                            Click(F, "DeleteTemplateButton")
                                            Console.WriteLine("Templates: " & String.Join("|", CType(Find(F, "ScheduleTypeListBox"), ListBox).Items.Cast(Of Object)()))
                                        End Sub)
        Assert.Contains("[Finished Delete] Selected template has been deleted.", Output)
        Assert.Contains("Templates: Mechanical Equipment" & vbLf, Output)
        Assert.DoesNotContain(vbLf & "Electrical Fixtures" & vbTab, Output)
    End Sub

    <Fact>
    Public Sub ConvertsATemplatesWorkbookWhoseExtensionIsInCapitals()
        Dim Output = Run("Project.xml", Function(Folder)
                                            Using Book As New XLWorkbook()
                                                Dim Sheet = Book.AddWorksheet("Templates")
                                                Sheet.Cell("A1").Value = "Template" : Sheet.Cell("B1").Value = "GUID" : Sheet.Cell("C1").Value = "Name" : Sheet.Cell("D1").Value = "Data Type"
                                                Sheet.Cell("A2").Value = "Lighting" : Sheet.Cell("B2").Value = "5a3c1e2b-7d41-4f0e-9b6a-1c2d3e4f5a09" : Sheet.Cell("C2").Value = "RF_Lamp" : Sheet.Cell("D2").Value = "TEXT"
                                                Sheet.Cell("H2").Value = "Instance" : Sheet.Cell("J2").Value = Folder & "\SharedParams.txt"
                                                Book.SaveAs(Folder & "/Templates.XLSX")
                                            End Using
                                            Return Folder & "\Templates.XLSX"
                                        End Function)
        Assert.Contains("[Template Converted]", Output)
        Assert.Matches("== Templates.rfps\n[^=]*Lighting\t5a3c1e2b-7d41-4f0e-9b6a-1c2d3e4f5a09\tRF_Lamp\tTEXT", Output)
    End Sub

    <Fact>
    Public Sub MergesTheSelectionIntoASharedParameterFile()
        Dim Output = Run("Project.xml", FromTemplate(1).Append(Sub(F, D) Click(F, "ExportToFileButton")).Append(
                         Sub(Dialog, D) PLinkTests.ChooseFile(Dialog, Path.Combine(D, "SharedParams.txt"))).ToArray())
        Assert.Contains("[Finished Export] Shared parameters have been exported to:", Output)
        ' The new parameter joins its group; the ones the file had stay once.
        Dim SharedParams = Output.Substring(Output.IndexOf("== SharedParams.txt"))
        Assert.Contains("PARAM" & vbTab & "5a3c1e2b-7d41-4f0e-9b6a-1c2d3e4f5a03" & vbTab & "RF_Equipment Tag" & vbTab & "TEXT" & vbTab & vbTab & "2" & vbTab, SharedParams)
        Assert.Single(Text.RegularExpressions.Regex.Matches(SharedParams, "RF_Airflow"))
    End Sub

    <Fact>
    Public Sub FixesParametersMissingFromASchedule()
        Dim Output = Run("Project.xml", Sub(F, D) Find(F, "TabControl1").SelectedIndex = 1, Sub(F, D) PrintRows(F, "ProjectReviewParamenterDataGridView"),
                         Sub(F, D) Click(F, "FixMissingParametersButton"))
        Assert.Contains("Row: RF_Circuit Description|", Output)
        Assert.Matches("id=""51""[^$]*?<param name=""RF_Circuit Description""", Output)
    End Sub

    <Fact>
    Public Sub AddsAParameterSomeScheduledElementsCarryToTheFamiliesLackingIt()
        Dim Output = Run("Panels.xml", Sub(F, D) Find(F, "TabControl1").SelectedIndex = 1, Sub(F, D) Click(F, "FixMissingParametersButton"))
        Assert.DoesNotContain("[Parameters not in use]", Output)
        Assert.Matches("== Families.Switch\.rfa\n((?!\n== )[\s\S])*<fparam name=""RF_Panel""", Output)
    End Sub

    <Fact>
    Public Sub ExtractsTheValuesAndFormulasOfSelectedFamilies()
        Dim Output = Run("Project.xml", Sub(F, D)
                                            Click(F, "CurrentDocumentRadioButton", "SelectedElemsRadioButton", "ExtractValuesCheckBox", "ExtractFormulasCheckBox")
                                            PrintRows(F, "SPListDataGrid")
                                        End Sub)
        ' The selected receptacle's shared parameters: a value, and the family's formula (which stands in for the value).
        Assert.Contains("Row: RF_Panel|TEXT|5a3c1e2b-7d41-4f0e-9b6a-1c2d3e4f5a06|LP-1|", Output)
        Assert.Contains("Row: RF_Demand|NUMBER|5a3c1e2b-7d41-4f0e-9b6a-1c2d3e4f5a05||Voltage * 0.8", Output)
    End Sub

    <Fact>
    Public Sub CreatesANewParameterInTheDialog()
        Dim Output = Run("Families/Receptacle.rfa", Sub(F, D) Click(F, "NewParamButton"),
                         Sub(Dialog, D)
                             Find(Dialog, "NameBox").Text = "RF_Rating"
                             Find(Dialog, "DataTypeComboBox").Text = "NUMBER"
                             Click(Dialog, "TypeRadioButton", "OKButton")
                         End Sub,
                         Sub(F, D) Click(F, "ApplySelectedParametersButton"))
        Assert.Contains("<fparam name=""RF_Rating"" spec=""autodesk.spec.aec:number-2.0.0""", Output)
    End Sub

    <Fact>
    Public Sub WritesTheListOfDataTypes()
        ' Nothing in the tool calls it; run it as the tool's code, on the open window.
        Dim Output = Run("Project.xml", Sub(F, D) F.GetType().GetMethod("ExportDataTypesToCSV", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(F, Nothing))
        Dim Csv = File.ReadAllLines(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\RFTools Files\ParameterDataTypesList2023_AllForge.csv")
        Assert.Contains("autodesk.spec.aec:length-2.0.0", Csv)
        Assert.Contains("autodesk.spec:spec.string-2.0.0", Csv)
    End Sub
End Class
