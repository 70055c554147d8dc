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
        Dim O = Drive(Model, "Project Setup", Steps) & File.ReadAllText(Model) : If Environment.GetEnvironmentVariable("PS7DUMP") = "1" Then Console.Error.WriteLine(O)
        Return O
    End Function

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
        Dim Folder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "RFTools Files")
        Directory.CreateDirectory(Folder)
        Using Book As New XLWorkbook()
            Dim Sheet = Book.AddWorksheet("Sheet1")
            Sheet.Cell("A1").Value = "Room Number" : Sheet.Cell("B1").Value = "Room Name"
            Sheet.Cell("A2").Value = "B01" : Sheet.Cell("B2").Value = "Storage"
            Book.SaveAs(Path.Combine(Folder, "RoomsToCreate.xlsx"))
        End Using
        Dim Output = Run(Sub(F) Click(F, "ReloadRoomsFromExcelButton", "CreateUnplacedRoomsButton"))
        Assert.Contains("[Created Unplaced Rooms] Done Creating Unplaced Rooms.", Output)
        Assert.Contains("class=""Architecture.Room"" category=""OST_Rooms"" name=""Storage""", Output)
    End Sub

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
    Public Sub TitleBlocksMatchLinesAndNorthCopiedFromTheLink()
        Dim Output = Run(Sub(F) Click(F, "BatchCopyFromLinkedButton"))
        Assert.Contains("[Element Copy] Done copying elements.", Output)
        Assert.Contains("name=""A1 24x36""", Output)
        Assert.Contains("category=""OST_Matchline""", Output)
        Assert.Contains("bip=""BASEPOINT_ANGLETON_PARAM"">-0.5<", Output)
    End Sub
End Class
