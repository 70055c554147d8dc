Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Threading
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.Attributes


Imports System.Management
Imports System.IO
Imports System.Reflection

Partial Public Class ViewAndSheetCreatorWEditor
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reloads the four template lists and their grids from the workbook at ExcelPathToUse, then
    ''' closes the workbook again. Each list and grid is emptied first, so a reload replaces the old
    ''' rows rather than appending to them. Any failure inside shows the same critical message and
    ''' leaves the method without rethrowing.
    ''' </summary>
    Private Sub SetTemplateArraysFromExcel(ExcelPathToUse As String)
        Try

            ViewsPerLevel = New List(Of ViewInfoToCreate)
            ViewsPerProject = New List(Of ViewInfoToCreate)
            SheetsPerLevel = New List(Of SheetInfoToCreate)
            SheetsPerProject = New List(Of SheetInfoToCreate)

            ' The grids are hidden while their rows are cleared and are shown again straight
            ' after, before any new rows are added.
            ViewsPerLevelDataGrid.Visible = False
            ViewsPerProjectDataGrid.Visible = False
            SheetsPerLevelDataGrid.Visible = False
            SheetsPerProjectDataGrid.Visible = False

            ViewsPerLevelDataGrid.Rows.Clear()
            ViewsPerProjectDataGrid.Rows.Clear()
            SheetsPerLevelDataGrid.Rows.Clear()
            SheetsPerProjectDataGrid.Rows.Clear()

            ViewsPerLevelDataGrid.Visible = True
            ViewsPerProjectDataGrid.Visible = True
            SheetsPerLevelDataGrid.Visible = True
            SheetsPerProjectDataGrid.Visible = True


            Dim strXlsFile As String = ExcelPathToUse
            ' InitializeExcel sets mExcelApplication, mExcelWorkbook and mExcelWorksheet and turns
            ' screen updating off. It may block on a retry prompt, and it returns without opening
            ' anything when the file does not exist.
            InitializeExcel(strXlsFile)
            If mExcelWorkbook Is Nothing Then Exit Sub

            Dim Sheet2 As Excel.Worksheet

            ' All template data below is read from the worksheet named "Sheet2". The loop keeps
            ' scanning after a match, but worksheet names in a workbook are unique, so at most one
            ' matches.
            For Each s As Excel.Worksheet In mExcelWorkbook.Worksheets
                If s.Name = "Sheet2" Then
                    Sheet2 = s
                End If
            Next

            ' InitializeExcel normally fills mExcelWorksheet itself. This fallback picks the first
            ' worksheet only when it came back Nothing, as after the user cancels its retry
            ' prompt.
            If mExcelWorksheet Is Nothing Then
                'In this project each excel workbook only has one worksheer
                For Each s As Excel.Worksheet In mExcelWorkbook.Worksheets
                    mExcelWorksheet = s
                    Exit For
                Next
            End If
            Dim i As Integer = 0

            ' Only the sheet-list start row is fixed; the other three start two rows higher.
            ' Tracing: FirstRowSheetsPerProject = 5 gives 3 for the rest, so views begin at row 3,
            ' the S/T loop at row 3 + 1 = 4, and the V/W loop at row 5.
            Dim FirstRowSheetsPerProject As Integer = 5
            Dim FirstRowSheetsPerLevel As Integer = FirstRowSheetsPerProject - 2
            Dim FirstRowViewsPerProject As Integer = FirstRowSheetsPerProject - 2
            Dim FirstRowViewsPerLevel As Integer = FirstRowSheetsPerProject - 2

            ' One TempSheetInfo and one TempViewInfo are refilled on each pass and added to the
            ' lists, while the grids receive the field values as cell values.
            Dim TempSheetInfo As New SheetInfoToCreate
            Dim TempViewInfo As New ViewInfoToCreate

            Try
                ' Each loop reads one row per pass and stops at the first empty cell in its key
                ' column, so a blank row ends the list even if filled rows follow it. Columns S
                ' and T supply Number and Name for SheetsPerProject, starting at row 4 (i = 0
                ' reads "S4").
                While CStr(Sheet2(String.Concat("S", i + FirstRowSheetsPerLevel + 1), Missing.Value).Value(Missing.Value)) <> ""
                    TempSheetInfo.Number = Sheet2(String.Concat("S", i + FirstRowSheetsPerLevel + 1), Missing.Value).Value(Missing.Value)
                    TempSheetInfo.Name = Sheet2(String.Concat("T", i + FirstRowSheetsPerLevel + 1), Missing.Value).Value(Missing.Value)
                    SheetsPerProject.Add(TempSheetInfo)
                    SheetsPerProjectDataGrid.Rows.Add(TempSheetInfo.Number, TempSheetInfo.Name)
                    i += 1
                End While
                ' The row counter is reset before each block because every list starts from its
                ' own first row.
                i = 0
                ' Columns V and W supply SheetsPerLevel starting at row 5, so i = 2 reads V7 and
                ' W7.
                While Sheet2(String.Concat("V", i + FirstRowSheetsPerProject), Missing.Value).Value(Missing.Value) <> ""
                    TempSheetInfo.Number = Sheet2(String.Concat("V", i + FirstRowSheetsPerProject), Missing.Value).Value(Missing.Value)
                    TempSheetInfo.Name = Sheet2(String.Concat("W", i + FirstRowSheetsPerProject), Missing.Value).Value(Missing.Value)
                    SheetsPerLevel.Add(TempSheetInfo)
                    SheetsPerLevelDataGrid.Rows.Add(TempSheetInfo.Number, TempSheetInfo.Name)
                    i += 1
                End While
            Catch ex As Exception
                'Couldn't open template files
                MsgBox("Unable to load templates using Microsoft Excel.  You will be unable to load or save templates until this is resolved.  Verify that Microsoft Excel is installed or contact support if you continue to receive this error." + vbCrLf + vbCrLf + "Error: " + ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, "Microsoft Excel Missing")
                ' Leaving here skips the later blocks and the save step, which runs only when all
                ' three read blocks succeed; the workbook is still closed before returning.
                CloseTemplateWorkbook()
                Exit Sub
            End Try

            'Make the Views Per Project List
            Try
                i = 0
                ' Columns C through J of one row map to the eight view fields, starting at row 3.
                ' The grid row is added with the same eight values in the same order, so that
                ' order must match the grid's column order.
                While Sheet2(String.Concat("C", i + FirstRowViewsPerProject), Missing.Value).Value(Missing.Value) <> ""
                    TempViewInfo.Name = Sheet2(String.Concat("C", i + FirstRowViewsPerProject), Missing.Value).Value(Missing.Value)
                    TempViewInfo.SubDisciplineOverride = Sheet2(String.Concat("D", i + FirstRowViewsPerProject), Missing.Value).Value(Missing.Value)
                    TempViewInfo.ViewTemplateName1 = Sheet2(String.Concat("E", i + FirstRowViewsPerProject), Missing.Value).Value(Missing.Value)
                    TempViewInfo.ViewTemplateName2 = Sheet2(String.Concat("F", i + FirstRowViewsPerProject), Missing.Value).Value(Missing.Value)
                    TempViewInfo.ViewTemplateName3 = Sheet2(String.Concat("G", i + FirstRowViewsPerProject), Missing.Value).Value(Missing.Value)
                    TempViewInfo.ViewTemplateName4 = Sheet2(String.Concat("H", i + FirstRowViewsPerProject), Missing.Value).Value(Missing.Value)
                    TempViewInfo.ViewType = Sheet2(String.Concat("I", i + FirstRowViewsPerProject), Missing.Value).Value(Missing.Value)
                    TempViewInfo.PlaceOnSheetNum = Sheet2(String.Concat("J", i + FirstRowViewsPerProject), Missing.Value).Value(Missing.Value)
                    ViewsPerProject.Add(TempViewInfo)
                    ViewsPerProjectDataGrid.Rows.Add(TempViewInfo.Name, TempViewInfo.SubDisciplineOverride, TempViewInfo.ViewTemplateName1, TempViewInfo.ViewTemplateName2, TempViewInfo.ViewTemplateName3, TempViewInfo.ViewTemplateName4, TempViewInfo.ViewType, TempViewInfo.PlaceOnSheetNum)
                    i += 1
                End While
            Catch ex As Exception
                'Couldn't open template files
                MsgBox("Unable to load templates using Microsoft Excel.  You will be unable to load or save templates until this is resolved.  Verify that Microsoft Excel is installed or contact support if you continue to receive this error." + vbCrLf + vbCrLf + "Error: " + ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, "Microsoft Excel Missing")
                CloseTemplateWorkbook()
                Exit Sub
            End Try


            'Make the Views Per Level List
            Try
                i = 0
                ' Same layout as the project views, shifted to columns K through R and also
                ' starting at row 3.
                While Sheet2(String.Concat("K", i + FirstRowViewsPerLevel), Missing.Value).Value(Missing.Value) <> ""
                    TempViewInfo.Name = Sheet2(String.Concat("K", i + FirstRowViewsPerLevel), Missing.Value).Value(Missing.Value)
                    TempViewInfo.SubDisciplineOverride = Sheet2(String.Concat("L", i + FirstRowViewsPerLevel), Missing.Value).Value(Missing.Value)
                    TempViewInfo.ViewTemplateName1 = Sheet2(String.Concat("M", i + FirstRowViewsPerLevel), Missing.Value).Value(Missing.Value)
                    TempViewInfo.ViewTemplateName2 = Sheet2(String.Concat("N", i + FirstRowViewsPerLevel), Missing.Value).Value(Missing.Value)
                    TempViewInfo.ViewTemplateName3 = Sheet2(String.Concat("O", i + FirstRowViewsPerLevel), Missing.Value).Value(Missing.Value)
                    TempViewInfo.ViewTemplateName4 = Sheet2(String.Concat("P", i + FirstRowViewsPerLevel), Missing.Value).Value(Missing.Value)
                    TempViewInfo.ViewType = Sheet2(String.Concat("Q", i + FirstRowViewsPerLevel), Missing.Value).Value(Missing.Value)
                    TempViewInfo.PlaceOnSheetNum = Sheet2(String.Concat("R", i + FirstRowViewsPerLevel), Missing.Value).Value(Missing.Value)
                    ViewsPerLevel.Add(TempViewInfo)
                    ViewsPerLevelDataGrid.Rows.Add(TempViewInfo.Name, TempViewInfo.SubDisciplineOverride, TempViewInfo.ViewTemplateName1, TempViewInfo.ViewTemplateName2, TempViewInfo.ViewTemplateName3, TempViewInfo.ViewTemplateName4, TempViewInfo.ViewType, TempViewInfo.PlaceOnSheetNum)
                    i += 1
                End While

            Catch ex As Exception
                'Couldn't open template files
                MsgBox("Unable to load templates using Microsoft Excel.  You will be unable to load or save templates until this is resolved.  Verify that Microsoft Excel is installed or contact support if you continue to receive this error." + vbCrLf + vbCrLf + "Error: " + ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, "Microsoft Excel Missing")
                CloseTemplateWorkbook()
                Exit Sub
            End Try

            ' Saves the workbook, then undoes what InitializeExcel did. Screen updating comes back
            ' on, and the workbook windows, hidden by the default VisibleMode of False, are shown
            ' again before the file is closed.
            mExcelWorkbook.Save()
            mExcelApplication.ScreenUpdating = True
            For Each mExcelWorkbook1 As Excel.Window In mExcelWorkbook.Windows
                mExcelWorkbook1.Visible = True
            Next
            mExcelWorkbook.Close()
            mExcelWorkbook = Nothing

            ' Excel is quit only when no other workbook remains open, so an instance the user
            ' already had open with other files keeps running.
            If mExcelApplication.Workbooks.Count = 0 Then
                mExcelApplication.Quit()
                mExcelApplication = Nothing
            End If

            ' Returns focus to this form after Excel was made visible.
            Activate()
        Catch ex As Exception
            'Couldn't open template files
            MsgBox("Unable to load templates using Microsoft Excel.  You will be unable to load or save templates until this is resolved.  Verify that Microsoft Excel is installed or contact support if you continue to receive this error." + vbCrLf + vbCrLf + "Error: " + ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, "Microsoft Excel Missing")
            CloseTemplateWorkbook()
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Restores screen updating and window visibility, closes the template workbook without
    ''' saving, and quits Excel when no other workbook remains open.
    ''' </summary>
    Private Sub CloseTemplateWorkbook()
        Try
            If mExcelWorkbook IsNot Nothing Then
                If mExcelApplication IsNot Nothing Then mExcelApplication.ScreenUpdating = True
                For Each mExcelWorkbook1 As Excel.Window In mExcelWorkbook.Windows
                    mExcelWorkbook1.Visible = True
                Next
                mExcelWorkbook.Close(False)
                mExcelWorkbook = Nothing
            End If
            If mExcelApplication IsNot Nothing AndAlso mExcelApplication.Workbooks.Count = 0 Then
                mExcelApplication.Quit()
                mExcelApplication = Nothing
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Reports whether another process holds the file by trying to open it for exclusive read and
    ''' write access. An IOException counts as locked, while other exceptions, such as missing
    ''' permissions, propagate to the caller. The stream is closed in Finally, so a successful test
    ''' leaves the file free again.
    ''' </summary>
    Protected Overridable Function IsFileLocked([file] As FileInfo) As Boolean
        Dim stream As FileStream = Nothing

        Try
            stream = [file].Open(FileMode.Open, FileAccess.ReadWrite, FileShare.None)
        Catch ex As IOException
            Return True
        Finally
            stream?.Close()
        End Try

        Return False
    End Function

    Private Sub InitializeExcel(ByVal strXlsFile As String, Optional VisibleMode As Boolean = False)
        Dim FirstExcelErrorAttempt As Boolean = False

        ' A missing file shows a message and returns with the Excel fields unchanged.
        If File.Exists(strXlsFile) Then

            Dim excelTest As New FileInfo(strXlsFile)
            Dim Locked As Boolean = IsFileLocked(excelTest)
            Dim StartedExcel As Excel.Application = Nothing

            Try
                'Open existing Excel file
                If Locked Then
                    ' A locked file is taken to be open in a running Excel. Binding to its path as
                    ' a moniker returns that open workbook, and its Parent is the owning Excel
                    ' application, so no second copy is opened.
                    mExcelWorkbook = System.Runtime.InteropServices.Marshal.BindToMoniker(strXlsFile)
                    mExcelApplication = mExcelWorkbook.Parent
                Else
                    ' When the file is not locked, a new Excel instance is started and the file is
                    ' opened in it. An instance held with no workbook open, such as the one the
                    ' constructor starts, is quit first.
                    If mExcelApplication IsNot Nothing AndAlso mExcelApplication.Workbooks.Count = 0 Then mExcelApplication.Quit()
                    StartedExcel = New Excel.Application
                    mExcelApplication = StartedExcel
                    mExcelWorkbook = mExcelApplication.Workbooks.Open(strXlsFile)
                End If
            Catch ex As Exception
                ' If binding or opening fails, a fresh instance is tried once more; an exception
                ' here is not caught and reaches the caller.
                If StartedExcel IsNot Nothing Then StartedExcel.Quit()
                mExcelApplication = New Excel.Application
                mExcelWorkbook = mExcelApplication.Workbooks.Open(strXlsFile)
            End Try
        Else
            'Save File could not be found or loaded
            MsgBox("Could not locate file: " + strXlsFile, MsgBoxStyle.ApplicationModal, "Missing File")
            Exit Sub
        End If
2:
        'WORK AROUND for Fist Time Opening Workbook - very kludgy
        'first time setting visible for excel sometimes causes an error if 
        'another excel workbook is already opened
        Try
            'Activate workbook
            mExcelWorkbook.Activate()
            ' The application is made visible while the workbook windows take VisibleMode, so by
            ' default Excel runs with this file's windows hidden. Screen updating stays off until
            ' the caller turns it back on.
            mExcelApplication.Visible = True
            For Each mExcelWorkbook1 As Excel.Window In mExcelWorkbook.Windows
                mExcelWorkbook1.Visible = VisibleMode
            Next
            mExcelApplication.ScreenUpdating = False

        Catch ex As Exception
            ' The first failure waits 2.5 seconds and retries silently once. After that, every
            ' failure asks the user: OK retries again with no limit, and Cancel returns with
            ' mExcelWorksheet set to Nothing.
            If Not FirstExcelErrorAttempt Then
                FirstExcelErrorAttempt = True
                Thread.Sleep(2500)
                GoTo 2
            End If

            Dim MBoxResult As DialogResult = MessageBox.Show("Unable to communicate with Excel worksheet.  Verify that any Excel dialog boxes are closed or manually open the excel file then click OK to continue." + vbCrLf + vbCrLf + "Error result: " + ex.Message, "Excel Not Ready", MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
            If MBoxResult = DialogResult.OK Then
                GoTo 2
            Else
                mExcelWorksheet = Nothing
                Return
            End If

        End Try

        ' Prefers the worksheet named "Sheet1" and falls back to the first worksheet when no sheet
        ' has that name.
        mExcelWorksheet = Nothing
        For Each mExcelWorksheet1 As Excel.Worksheet In mExcelWorkbook.Worksheets
            If mExcelWorksheet1.Name = "Sheet1" Then
                mExcelWorksheet = mExcelWorksheet1
            End If
        Next

        If mExcelWorksheet Is Nothing Then
            'In this project each excel workbook only has one worksheer
            For Each mExcelWorksheet1 As Excel.Worksheet In mExcelWorkbook.Worksheets
                mExcelWorksheet = mExcelWorksheet1
                Exit For
            Next
        End If

    End Sub

    ''' <summary>
    ''' Collects the instances of one built-in category in MyDoc into an ElementSet. The category
    ''' filter is combined with an inverted ElementType class filter, so element types are excluded
    ''' and only placed elements pass. An empty set is returned when none match.
    ''' </summary>
    Public Function GetElementSetFromCategory(CategoryToFilter As BuiltInCategory) As ElementSet

        Dim OutPutElementSet As New ElementSet
        Dim FEC As IList(Of Element)

        OutPutElementSet.Clear()

        Dim SelectionFilterer As New FilteredElementCollector(MyDoc)
        'Filter the list of elements by category, instances only
        Dim SelectionFilter1 As ElementCategoryFilter = New ElementCategoryFilter(CategoryToFilter)
        Dim SelectionFilter2 As ElementClassFilter = New ElementClassFilter(GetType(ElementType), True)
        Dim AndFilter As LogicalAndFilter = (New LogicalAndFilter(SelectionFilter1, SelectionFilter2))
        FEC = SelectionFilterer.WherePasses(AndFilter).ToElements()

        For Each Elt As Autodesk.Revit.DB.Element In FEC
            ' Repeats the category test by comparing the category id value with the enum's integer
            ' value; elements that fail it are not inserted.
            If Elt.Category.Id.Value = CInt(CategoryToFilter) Then
                OutPutElementSet.Insert(Elt)
            End If
        Next
        Return OutPutElementSet
    End Function

    ''' <summary>
    ''' All six editing controls follow the checkbox state together. Checked enables the template
    ''' tabs and shows the save, reload, label and open-sheet controls; unchecked disables and hides
    ''' them.
    ''' </summary>
    Private Sub TemplateEditToggle_CheckedChanged(sender As Object, e As EventArgs) Handles TemplateEditToggle.CheckedChanged
        If TemplateEditToggle.Checked Then
            ViewSheetsTemplateTabControl.Enabled = True
            SaveToTemplateButton.Visible = True
            ReloadTemplateButton.Visible = True
            Sheet2Label.Visible = True
            ResetLabel.Visible = True
            OpenExcelSheet2.Visible = True
        Else
            ViewSheetsTemplateTabControl.Enabled = False
            SaveToTemplateButton.Visible = False
            ReloadTemplateButton.Visible = False
            Sheet2Label.Visible = False
            ResetLabel.Visible = False
            OpenExcelSheet2.Visible = False
        End If
    End Sub

    Private Sub TabControl1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl1.SelectedIndexChanged
        ' Index 1 is the second tab. GenerateListArraysFromTemplate runs each time that tab is
        ' selected while GenerateRadioButton is checked, and at no other time from here.
        If TabControl1.SelectedIndex = 1 Then
            If GenerateRadioButton.Checked Then
                GenerateListArraysFromTemplate()
            End If

        End If

    End Sub

End Class
