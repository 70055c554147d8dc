Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.IO
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Win32

Partial Public Class ViewAndSheetCreatorWEditor
  Inherits System.Windows.Forms.Form

  Friend WithEvents SheetNumber1 As DataGridViewTextBoxColumn
  Friend WithEvents SheetName1 As DataGridViewTextBoxColumn
  Friend WithEvents SheetsToCreateNumber As DataGridViewTextBoxColumn
  Friend WithEvents SheetsToCreateName As DataGridViewTextBoxColumn
  Friend WithEvents OpenExcelSheet2 As System.Windows.Forms.Button
  Friend WithEvents ViewsPerProjectName As DataGridViewTextBoxColumn
  Friend WithEvents ViewsPerProjectSubDiscipline As DataGridViewTextBoxColumn
  Friend WithEvents ViewsPerProjectTemplate1 As DataGridViewTextBoxColumn
  Friend WithEvents ViewsPerProjectTemplate2 As DataGridViewTextBoxColumn
  Friend WithEvents ViewsPerProjectTemplate3 As DataGridViewTextBoxColumn
  Friend WithEvents ViewsPerProjectTemplate4 As DataGridViewTextBoxColumn
  Friend WithEvents ViewsPerProjectViewType As DataGridViewComboBoxColumn
  Friend WithEvents VeiwsPerProjectSheet As DataGridViewTextBoxColumn
  Friend WithEvents ViewsPerLevelName As DataGridViewTextBoxColumn
  Friend WithEvents ViewsPerLevelSubDiscipline As DataGridViewTextBoxColumn
  Friend WithEvents ViewsPerLevelTemplate1 As DataGridViewTextBoxColumn
  Friend WithEvents ViewsPerLevelTemplate2 As DataGridViewTextBoxColumn
  Friend WithEvents ViewsPerLevelTemplate3 As DataGridViewTextBoxColumn
  Friend WithEvents ViewsPerLevelTemplate4 As DataGridViewTextBoxColumn
  Friend WithEvents ViewsPerLevelViewType As DataGridViewComboBoxColumn
  Friend WithEvents VeiwsPerLevelSheet As DataGridViewTextBoxColumn
  Friend WithEvents ViewsToCreateName As DataGridViewTextBoxColumn
  Friend WithEvents ViewsToCreateLevel As DataGridViewTextBoxColumn
  Friend WithEvents ViewsToCreateSubDiscipline As DataGridViewTextBoxColumn
  Friend WithEvents ViewsToCreateTemplate1 As DataGridViewTextBoxColumn
  Friend WithEvents ViewsToCreateTemplate2 As DataGridViewTextBoxColumn
  Friend WithEvents ViewsToCreateTemplate3 As DataGridViewTextBoxColumn
  Friend WithEvents ViewsToCreateTemplate4 As DataGridViewTextBoxColumn
  Friend WithEvents ViewsToCreateViewType As DataGridViewComboBoxColumn
  Friend WithEvents ViewsToCreatePlaceOnSheet As DataGridViewTextBoxColumn
  Friend WithEvents LevelName As DataGridViewTextBoxColumn
  Friend WithEvents LevelID As DataGridViewTextBoxColumn
  Friend WithEvents UnitsComboBox As System.Windows.Forms.ComboBox
  Friend WithEvents UseTitleOnSheetCheckBox As System.Windows.Forms.CheckBox
  Friend WithEvents Label10 As System.Windows.Forms.Label
  Friend WithEvents EditTemplateLabel As System.Windows.Forms.Label
  Friend WithEvents GoToListsTabButton As System.Windows.Forms.Button
  Friend WithEvents ResetLevelsButton As System.Windows.Forms.Button

  ''' <summary>The command data and the session, and the template lists and level map this editor fills.</summary>
  Dim revit As ExternalCommandData
  Dim MyApp As UIApplication
  Dim MyUIDoc As UIDocument
  Dim ViewsPerLevel, ViewsPerProject As List(Of ViewInfoToCreate)
  Dim SheetsPerLevel, SheetsPerProject As List(Of SheetInfoToCreate)
  Dim LevelsInProject As List(Of LevelMap)

  ''' <summary>
  ''' Stores the command data before InitializeComponent runs, and sets DoneInitializing only after
  ''' the designer setup returns. MyDoc is assigned further down, and SetupLevelMapper reads it
  ''' during Load, so this constructor must finish before the form is shown.
  ''' </summary>
  Public Sub New(RevitData As ExternalCommandData)
    Call MyBase.New()
    revit = RevitData
    ' This call is required by the designer.
    InitializeComponent()
    ' Add any initialization after the InitializeComponent() call.
    DoneInitializing = True
    Try
      mExcelApplication = New Microsoft.Office.Interop.Excel.Application()
    Catch ex As Exception

    End Try


    ' The active UI document and its Document both come from the application. The level and title
    ' block collectors later query MyDoc.
    MyApp = revit.Application
    MyUIDoc = MyApp.ActiveUIDocument
    MyDoc = MyApp.ActiveUIDocument.Document

    'excel Filepath
    Dim Docs As String = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
    ' Builds the workbook path from the user's Documents folder. CreateDirectory does nothing if
    ' the folder already exists.
    Dim DataFolder As String = Docs & "\RFTools Files\"
    My.Computer.FileSystem.CreateDirectory(DataFolder)
    ' Compares the upper-cased domain name, so case does not matter. A domain that contains the
    ' first fixed text, or equals the second exactly, gets the alternate workbook name. Every
    ' other domain gets the default name.
    If System.Environment.UserDomainName.ToUpper.Contains("GARNETRA") = True Or System.Environment.UserDomainName.ToUpper = "TT" Then
      MyFilePath = DataFolder & "View And Sheet Creator Data-GARNETRA.xlsx"
    Else
      MyFilePath = DataFolder & "View And Sheet Creator Data.xlsx"
    End If

  End Sub

  Private Sub ViewAndSheetCreatorWEditor_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    ' Load works out the same folder and file name again on its own terms. Any change to the
    ' naming rule must be made both here and in the constructor.
    Dim Docs As String = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
    Dim DataFolder As String = Docs & "\RFTools Files\"

    Dim excelFilePath As String
    My.Computer.FileSystem.CreateDirectory(DataFolder)
    If System.Environment.UserDomainName.ToUpper.Contains("GARNETRA") = True Or System.Environment.UserDomainName.ToUpper = "TT" Then
      excelFilePath = DataFolder & "View And Sheet Creator Data-GARNETRA.xlsx"
    Else
      excelFilePath = DataFolder & "View And Sheet Creator Data.xlsx"
    End If

    ' Check if the file already exists
    If File.Exists(excelFilePath) Then
    Else
      ' Copies the embedded workbook to disk only when no file exists at the path. A workbook the
      ' user has already edited is therefore never replaced at this point.
      Try
        ' --- NOTE: This relies on the embedded resource copying and defining ---
        System.IO.File.WriteAllBytes(excelFilePath, My.Resources.View_And_Sheet_Creator_Data)
      Catch ex As Exception
        ' Tells a file-in-use failure apart from other failures only by matching text in the
        ' exception message. In either case Load carries on afterwards.
        If ex.Message.Contains("cannot access") = True Then
          MsgBox("Excel File is in use: '" & excelFilePath & "'." & vbCrLf & vbCrLf &
             "Please close the current Excel file before overwriting it.", MsgBoxStyle.ApplicationModal, "File In Use")
        Else
          MsgBox("Failed to create new Excel File: " & excelFilePath & " from template." & vbCrLf & "Error: " & ex.ToString())
        End If
      End Try
    End If

    ' Runs in this order: fill the title block list and level grid from the model, then read
    ' template data from the workbook path, then show that path. The workbook step runs even when
    ' the copy above failed.
    SetupLevelMapper()
    SetTemplateArraysFromExcel(excelFilePath)
    SelectedTemplateTextBox.Text = excelFilePath

  End Sub

  Private Sub SetupLevelMapper()

    ' Titleblocks starts as Nothing and grows by one slot per title block. When the model has
    ' none, it stays Nothing, which is the test below.
    Dim Titleblocks() As String
    Dim intSheets As Integer = 0
    Dim tblocks As ICollection(Of Element)
    Dim collector As New FilteredElementCollector(MyDoc)
    Dim categoryFilter As New ElementCategoryFilter(BuiltInCategory.OST_TitleBlocks)
    Dim classFilter As New ElementClassFilter(GetType(FamilySymbol))
    Dim titleblockFilter As New LogicalAndFilter(categoryFilter, classFilter)
    ' Only FamilySymbol elements in the title block category pass both filters, so each one casts
    ' to FamilySymbol in the loop.
    tblocks = collector.WherePasses(titleblockFilter).ToElements()
    For Each tb As FamilySymbol In tblocks
      ReDim Preserve Titleblocks(intSheets)
      ' Each entry reads "Family: Type", so two types of the same family stay distinct in the
      ' combo box.
      Titleblocks(intSheets) = tb.Family.Name & ": " & tb.Name
      intSheets = intSheets + 1
    Next
    TitleBlockComboBox.Items.Clear()
    If Titleblocks Is Nothing Then
      MsgBox("There are no Titleblocks loaded in the project.  Sheet creator tools will not function properly without a Titleblock.  Please load a Titleblock into the project before creating sheets.", MsgBoxStyle.ApplicationModal, "Missing Titleblock")
    Else
      TitleBlockComboBox.Items.AddRange(Titleblocks)
      ' The first title block is preselected, so the combo box is never left empty when at least
      ' one exists.
      TitleBlockComboBox.SelectedIndex = 0
    End If

    Dim Levels As ElementSet = GetElementSetFromCategory(BuiltInCategory.OST_Levels)

    ' Replaces the list and clears the grid, so calling this again rebuilds both from the model
    ' instead of appending duplicates.
    LevelsInProject = New List(Of LevelMap)

    LevelDataGrid.Rows.Clear()
    Dim iLvlRow As Integer = 0
    For Each lvl As Element In Levels

      Dim temp As String
      Try
        If InStr(lvl.Name, "first") Then
          temp = "1"
        ElseIf InStr(lvl.Name, "second") Then
          temp = "2"
        ElseIf InStr(lvl.Name, "third") Then
          temp = "3"
        ElseIf InStr(lvl.Name, "fourth") Then
          temp = "4"
        ElseIf InStr(lvl.Name, "fifth") Then
          temp = "5"
        ElseIf InStr(lvl.Name, "sixth") Then
          temp = "6"
        ElseIf InStr(lvl.Name, "seventh") Then
          temp = "7"
        ElseIf InStr(lvl.Name, "eighth") Then
          temp = "8"
        ElseIf InStr(lvl.Name, "ninth") Then
          temp = "9"
        ElseIf InStr(lvl.Name, "tenth") Then
          temp = "10"
        End If

        ' The identifier is the upper-cased name with every "LEVEL" removed and the ends trimmed.
        ' For example, "Level 2" becomes "LEVEL 2", then " 2", then "2". "Roof" becomes "ROOF".
        temp = Trim(UCase(lvl.Name).Replace("LEVEL", ""))
        ' A name made of nothing but "Level" reduces to an empty string. It is given "X" so that
        ' every level has a non-empty identifier.
        If temp = "" Then temp = "X"
      Catch ex As Exception
        ' Any exception while deriving the identifier also falls back to "X", so one bad level
        ' does not stop the loop.
        temp = "X"
      End Try
      ' Each level goes into LevelsInProject and into a grid row in the same order. The row holds
      ' the original name and the derived identifier, matching the LevelName and LevelID columns.
      Dim LvlToAdd As New LevelMap
      LvlToAdd.LevelName = lvl.Name
      LvlToAdd.LevelID = temp
      LevelsInProject.Add(LvlToAdd)
      LevelDataGrid.Rows.Add(lvl.Name, temp)
      iLvlRow += 1
    Next

    LevelDataGrid.Refresh()

  End Sub

End Class
