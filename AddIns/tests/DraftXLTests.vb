Imports System.IO
Imports System.Windows.Forms
Imports System.Xml.Linq
Imports ClosedXML.Excel
Imports Xunit

''' <summary>DraftXL (the "DraftXL" button) run through the host, its form driven as a user would.</summary>
Public Class DraftXLTests
    Private Shared ReadOnly ModelFile As String = Path.Combine(Path.GetDirectoryName(GetType(DraftXLTests).Assembly.Location), "../AddIns/tests/Models/DraftXL.xml")

    ''' <summary>A workbook: a bold yellow header row over a thick line, two rows in thin boxes; named ranges Schedule and Totals.</summary>
    Private Shared Function Workbook() As String
        Dim File = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".xlsx")
        Using Book As New XLWorkbook()
            Dim Sheet = Book.AddWorksheet("Loads")
            Sheet.Cell("A1").Value = "Panel" : Sheet.Cell("B1").Value = "Load"
            Sheet.Cell("A2").Value = "L1" : Sheet.Cell("B2").Value = 12.5
            Sheet.Cell("A3").Value = "Total" : Sheet.Cell("B3").Value = 12.5
            Sheet.Range("A1:B3").Style.Border.SetOutsideBorder(XLBorderStyleValues.Thin).Border.SetInsideBorder(XLBorderStyleValues.Thin)
            Sheet.Range("A1:B1").Style.Font.SetBold().Fill.SetBackgroundColor(XLColor.Yellow).Border.SetBottomBorder(XLBorderStyleValues.Thick)
            Book.DefinedNames.Add("Schedule", Sheet.Range("A1:B3"))
            Book.DefinedNames.Add("Totals", Sheet.Range("A3:B3"))
            Book.SaveAs(File)
        End Using
        Return File
    End Function

    Private Shared Function Find(Form As Form, Name As String) As Object
        Return Form.Controls.Find(Name, True)(0)
    End Function

    Private Shared Sub Click(Form As Form, Name As String)
        CType(Find(Form, Name), Button).PerformClick()
    End Sub

    ''' <summary>
    ''' Runs the DraftXL button on the model; each step gets the open form, one per timer tick, after which it is
    ''' closed. Meanwhile other windows (messages) are printed and answered Yes, or closed. Gives what was printed.
    ''' </summary>
    Private Shared Function Run(Model As String, ParamArray Steps() As Action(Of Form)) As String
        Dim Queue As New Queue(Of Action(Of Form))(Steps), Busy As Boolean = False
        Dim Driver As New Timer With {.Interval = 300}
        AddHandler Driver.Tick, Sub()
                                    For Each Other In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name <> "DraftXL").ToList()
                                        Console.WriteLine("[" & Other.Text & "]")
                                        Dim Yes = Other.Controls.OfType(Of Button)().FirstOrDefault(Function(b) b.Text.Replace("&", "") = "Yes")
                                        If Yes IsNot Nothing Then Yes.PerformClick() Else Other.Close()
                                    Next
                                    Dim DraftXL = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = "DraftXL")
                                    If Busy OrElse DraftXL Is Nothing Then Return
                                    Busy = True
                                    ' Run after the tick: the timer ticks no more while one of its ticks runs.
                                    DraftXL.BeginInvoke(Sub()
                                                            Try
                                                                If Queue.Count > 0 Then Queue.Dequeue()(DraftXL) Else DraftXL.Close()
                                                            Catch ex As Exception
                                                                Console.WriteLine(ex.ToString())
                                                            End Try
                                                            Busy = False
                                                        End Sub)
                                End Sub
        ' Loads 2027AddIns.dll by its own name first: the bridge asks for "2027Addins.dll", under which Mono finds no
        ' 2027AddIns.dll.config (the user32 map) on a case-sensitive disk.
        GetType(Revit.GARRILOR.DXL).Assembly.GetName()
        Dim Output As New StringWriter(), Previous = Console.Out
        Console.SetOut(Output)
        Driver.Start()
        Try
            RevitHost.Program.AutoClose = False
            RevitHost.Program.Run(Model, "DraftXL")
        Finally
            Driver.Stop()
            Console.SetOut(Previous)
        End Try
        Return Output.ToString()
    End Function

    <Fact>
    Public Sub ImportsNamedRangeAsDraftingView()
        Dim Model = TestModel.Copy(ModelFile), Xlsx = Workbook()
        Run(Model, Sub(F)
                       Find(F, "UseExcelColorsCheckBox").Checked = True
                       Find(F, "ExcelFileNameTextBox").Text = Xlsx
                       Click(F, "ProcessFileButton")
                   End Sub)
        Dim Saved = XElement.Load(Model).Elements("element")
        Dim View = Saved.Single(Function(e) e.@class = "ViewDrafting")
        Assert.Equal(Path.GetFileNameWithoutExtension(Xlsx) & "_Schedule", View.@name)
        Dim InView = Saved.Where(Function(e) e.@view = View.@id).ToList()
        Assert.Equal({"Panel", "Load", "L1", "12.5", "Total", "12.5"}, InView.Where(Function(e) e.@class = "TextNote").Select(Function(e) e.@text))
        ' The header's thick bottom edges are one line in the thick style (Wide Lines), the thin boxes in Thin Lines.
        Dim Lines = InView.Where(Function(e) e.@class = "DetailCurve").ToList()
        Assert.Single(Lines, Function(e) e.@lineStyle = "6")
        Assert.Contains(Lines, Function(e) e.@lineStyle = "4")
        Dim Fill = InView.Where(Function(e) e.@class = "FilledRegion").ToList()
        Assert.Equal(2, Fill.Count)
        Assert.Equal("line=;fill=255,255,0;halftone=False", View.Attribute("override-" & Fill(0).@id).Value)
    End Sub

    <Fact>
    Public Sub WritesSheetRangeAsDxf()
        Dim Model = TestModel.Copy(ModelFile), Xlsx = Workbook(), Dxf = Path.ChangeExtension(Xlsx, ".dxf")
        Run(Model, Sub(F)
                       Find(F, "ExcelFileNameTextBox").Text = Xlsx
                       Find(F, "SpecifyRangeRadioButton").Checked = True
                       Find(F, "TopLeftCellTextBox").Text = "A1" : Find(F, "BottomRightCellTextbox").Text = "B3"
                       Find(F, "SaveAsRevitViewCheckBox").Checked = False
                       Find(F, "SaveAsDXFCheckbox").Checked = True : Find(F, "DXFFilePathTextBox").Text = Dxf
                       Click(F, "ProcessFileButton")
                   End Sub)
        Dim Lines = File.ReadAllLines(Dxf)
        Assert.Equal({"0", "SECTION", "2", "HEADER"}, Lines.Take(4))
        Assert.Contains("{\fCalibri|b1|i0|c0|p34;Panel}", Lines)
        Assert.Equal(2, Lines.Count(Function(l) l = "SOLID"))
        Assert.Equal("EOF", Lines.Last())
        Assert.DoesNotContain(XElement.Load(Model).Elements("element"), Function(e) e.@class = "ViewDrafting")
    End Sub

    <Fact>
    Public Sub HistoryRowsRoundTrip()
        Dim Model = TestModel.Copy(ModelFile), Xlsx = Workbook()
        Dim History = Path.Combine(Path.GetDirectoryName(Model), "DraftXLProjectFiles_" & Path.GetFileNameWithoutExtension(Model) & ".txt")
        Dim Opened = Path.GetTempFileName(), EditedRow As String = Nothing, PathBefore = Environment.GetEnvironmentVariable("PATH")
        Environment.SetEnvironmentVariable("RFHOST_OPENED", Opened)
        Environment.SetEnvironmentVariable("PATH", Path.GetFullPath(Path.Combine(ModelFile, "../../../../stubs/Shell")) & ":" & PathBefore)
        Try
            Run(Model, Sub(F)
                           Find(F, "ExcelFileNameTextBox").Text = Xlsx
                           Click(F, "ProcessFileButton")
                           Dim Grid = CType(Find(F, "DataGridView1"), DataGridView)
                           Grid.CurrentCell = Grid.Rows(0).Cells("CellWidthScale")
                           Grid.CurrentCell.Value = "2"
                           Click(F, "ApplyChangesButton")
                           Click(F, "UpdateSelectedButton")
                           EditedRow = File.ReadAllLines(History).Single()
                           Click(F, "OpenFileButton")
                           Click(F, "RemoveSelectedButton")
                       End Sub)
        Finally
            Environment.SetEnvironmentVariable("PATH", PathBefore)
            Environment.SetEnvironmentVariable("RFHOST_OPENED", Nothing)
        End Try
        Assert.Equal("2", EditedRow.Split(ControlChars.Tab)(9))
        Assert.StartsWith(Xlsx & vbTab & "Schedule" & vbTab, File.ReadAllText(History & "_Backup"))
        Assert.Equal("", File.ReadAllText(History).Trim())
        Assert.Contains(Xlsx, File.ReadAllText(Opened))
        ' Removing the row (answered Yes) removed its drafting view with all it held.
        Assert.DoesNotContain(XElement.Load(Model).Elements("element"), Function(e) e.@class = "ViewDrafting" Or e.@class = "TextNote")
    End Sub

    <Fact>
    Public Sub KeepsDefaultsInIniAndProjectPathInModel()
        Dim Model = TestModel.Copy(ModelFile), SharedFolder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        Dim Doc = XDocument.Load(Model), Key = "entity-df0080cb-da99-40dc-9415-e53f280aa1fd"
        Doc.Root.Element("element").SetAttributeValue(Key, $"<entity><f n=""RFSharedFilesPath"">{SharedFolder}</f></entity>")
        Doc.Save(Model)
        Dim Stored As String = Nothing, Reset As String = Nothing, FontSize As String = Nothing
        Run(Model, Sub(F)
                       Stored = Find(F, "ProjectPathLabel").Text
                       CType(Find(F, "TabControl1"), TabControl).SelectedIndex = 1
                       Find(F, "ExcelFontSizeTextBox").Text = "10"
                       Click(F, "SaveSettingsButton")
                       F.GetType().GetMethod("ResetPathLinkLabel_LinkClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(F, {Nothing, Nothing})
                       Reset = Find(F, "ProjectPathLabel").Text
                   End Sub)
        Run(Model, Sub(F)
                       FontSize = Find(F, "ExcelFontSizeTextBox").Text
                       CType(Find(F, "TabControl1"), TabControl).SelectedIndex = 1
                       Click(F, "ResetDefaultsButton")
                   End Sub)
        Assert.Contains(SharedFolder, Stored)
        Assert.DoesNotContain(SharedFolder, Reset)
        Assert.Null(XElement.Load(Model).Element("element").Attribute(Key))
        Assert.Equal("10", FontSize)
    End Sub

    <Fact>
    Public Sub SearchBoxFiltersNamedRanges()
        Dim Model = TestModel.Copy(ModelFile), Xlsx = Workbook(), Listed As String() = Nothing
        Run(Model, Sub(F)
                       Find(F, "ExcelFileNameTextBox").Text = Xlsx
                       Find(F, "TextBoxSearch").Text = "TOT"
                   End Sub,
            Sub(F) F.Refresh(), Sub(F) F.Refresh(), Sub(F) F.Refresh(),
            Sub(F) Listed = CType(Find(F, "ListBox1"), ListBox).Items.Cast(Of String)().ToArray())
        Assert.Equal("Totals", Listed.Single().Substring(1))
    End Sub

    <Fact>
    Public Sub LanguageButtonOpensTranslator()
        Dim Output = Run(TestModel.Copy(ModelFile), Sub(F) Click(F, "LanguageOptionsButton"))
        Assert.True(Output.Contains("[RF Translate"), Output)
    End Sub

    <Fact>
    Public Sub AMistypedRangeLeavesTheViewAndItsDxfAsTheyWere()
        Dim Model = TestModel.Copy(ModelFile), Xlsx = Workbook(), Dxf = Path.ChangeExtension(Xlsx, ".dxf"), Before As String = Nothing
        Run(Model, Sub(F)
                       Find(F, "ExcelFileNameTextBox").Text = Xlsx
                       Find(F, "RevitViewNameTextBox").Text = "Loads Table"
                       Find(F, "SaveAsDXFCheckbox").Checked = True : Find(F, "DXFFilePathTextBox").Text = Dxf
                       Click(F, "ProcessFileButton")
                       Before = File.ReadAllText(Dxf)
                   End Sub,
            Sub(F)
                Find(F, "SpecifyRangeRadioButton").Checked = True
                Find(F, "RevitViewNameTextBox").Text = "Loads Table"
                Find(F, "TopLeftCellTextBox").Text = "A1" : Find(F, "BottomRightCellTextbox").Text = "B3x"
                Click(F, "ProcessFileButton")
            End Sub)
        ' The range cannot be read: the drafting view keeps its notes and the DXF file its drawing.
        Dim Saved = XElement.Load(Model).Elements("element")
        Dim View = Saved.Single(Function(e) e.@class = "ViewDrafting")
        Assert.Equal(6, Saved.Count(Function(e) e.@class = "TextNote" AndAlso e.@view = View.@id))
        Assert.Equal(Before, File.ReadAllText(Dxf))
    End Sub
End Class
