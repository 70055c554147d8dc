Imports Autodesk.Revit.DB
Imports System.IO
Imports System.DirectoryServices



Partial Public Class ViewAndSheetCreatorWEditor
    Inherits System.Windows.Forms.Form

#Disable Warning IDE1006 ' Naming Styles
#Enable Warning IDE1006 ' Naming Styles

    ''' <summary>
    ''' Two overloads share this name. The call in EditListsButton_Click passes an IntPtr, so
    ''' overload resolution picks the IntPtr declaration below.
    ''' </summary>
    Declare Function SetForegroundWindow Lib "user32" Alias "SetForegroundWindow" (ByVal hWnd As Long) As Long
    Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As IntPtr) As Long

    ''' <summary>
    ''' Rebuilds both lists and grids from the workbook named in SelectedTemplateTextBox. Sheets
    ''' come from columns K and L and views from columns A through I, each starting at row 5 and
    ''' stopping at the first blank key cell. It then saves the workbook, shows its windows and
    ''' closes it, and quits Excel only when no other workbook is open.
    ''' </summary>
    Private Sub ReloadListsButton_Click(sender As Object, e As EventArgs) Handles ReloadListsButton.Click
        Try
            'Reset the view and sheet to create lists
            NewViewsToCreate = New List(Of ViewInfoToCreate)
            ' Recreating the lists and clearing the grids makes a reload replace the earlier
            ' contents instead of appending to them.
            NewSheetsToCreate = New List(Of SheetInfoToCreate)
            ViewsToCreateDataGrid.Rows.Clear()
            SheetsToCreateDataGrid.Rows.Clear()

            'Open the excel file
            Dim ExcelFile As String
            ExcelFile = SelectedTemplateTextBox.Text
            InitializeExcel(ExcelFile, True)

            Dim Sheet1 As Microsoft.Office.Interop.Excel.Worksheet

            'try to reference the "Sheet1" worksheet (default name)
            For Each ThisSheet As Microsoft.Office.Interop.Excel.Worksheet In mExcelWorkbook.Worksheets
                If ThisSheet.Name = "Sheet1" Then Sheet1 = ThisSheet
            Next

            'if no worksheet is referenced yet, just use the first sheet found instead
            If mExcelWorksheet Is Nothing Then
                ' Takes the first worksheet the enumeration yields and leaves at once. For Excel
                ' that is the leftmost sheet.
                For Each ThisSheet As Microsoft.Office.Interop.Excel.Worksheet In mExcelWorkbook.Worksheets
                    mExcelWorksheet = ThisSheet
                    Exit For
                Next
            End If

            Dim RowCount As Integer = 0
            Dim ColCount As Integer = 0
            ' Data starts at worksheet row 5. RowCount is the zero-based offset from there, so
            ' RowCount 0 reads "K5" and RowCount 2 reads "K7".
            Dim StartRowOffset As Integer = 5
            Dim StartColOffset As Integer = 3

            'go until the first blank cell in the column
            Try
                ' An empty cell returns Nothing, which VB's late-bound comparison treats as equal
                ' to "". The first blank K cell therefore ends the sheet list.
                While CStr(mExcelWorksheet.Range("K" & CInt(RowCount + StartRowOffset)).Value()) <> ""
                    Dim ThisSheet As SheetInfoToCreate
                    ' CStr turns numeric cells such as 101 into the text "101", so sheet numbers
                    ' are always stored as strings.
                    ThisSheet.Number = CStr(mExcelWorksheet.Range("K" & CInt(RowCount + StartRowOffset)).Value())
                    ThisSheet.Name = CStr(mExcelWorksheet.Range("L" & CInt(RowCount + StartRowOffset)).Value())
                    ' The list and the grid get their entries in the same order, so grid row n
                    ' matches list item n after a reload.
                    NewSheetsToCreate.Add(ThisSheet)
                    SheetsToCreateDataGrid.Rows.Add({ThisSheet.Number, ThisSheet.Name})
                    RowCount = RowCount + 1
                End While
            Catch ex As Exception
                ' A failure here shows a message but does not stop the method; it still goes on to
                ' read the views.
                MsgBox(ex.Message)
            End Try

            'repeat for views
            Try
                RowCount = 0
                ' The views table ends at the first row whose column A is blank. Rows below a gap
                ' are never read.
                While mExcelWorksheet.Range("A" & CInt(RowCount + StartRowOffset)).Value() <> ""
                    Dim ThisView As ViewInfoToCreate

                    ThisView.Name = CStr(mExcelWorksheet.Range("A" & CInt(RowCount + StartRowOffset)).Value())
                    ThisView.LevelName = CStr(mExcelWorksheet.Range("B" & CInt(RowCount + StartRowOffset)).Value())
                    ThisView.SubDisciplineOverride = CStr(mExcelWorksheet.Range("C" & CInt(RowCount + StartRowOffset)).Value())
                    ThisView.ViewTemplateName1 = CStr(mExcelWorksheet.Range("D" & CInt(RowCount + StartRowOffset)).Value())
                    ThisView.ViewTemplateName2 = CStr(mExcelWorksheet.Range("E" & CInt(RowCount + StartRowOffset)).Value())
                    ThisView.ViewTemplateName3 = CStr(mExcelWorksheet.Range("F" & CInt(RowCount + StartRowOffset)).Value())
                    ThisView.ViewTemplateName4 = CStr(mExcelWorksheet.Range("G" & CInt(RowCount + StartRowOffset)).Value())
                    ThisView.ViewType = CStr(mExcelWorksheet.Range("H" & CInt(RowCount + StartRowOffset)).Value())

                    ' Only the exact lowercase words plan, ceiling and drafting are capitalised.
                    ' Values such as "PLAN" or "Section" pass through unchanged.
                    If ThisView.ViewType = "plan" Then
                        ThisView.ViewType = "Plan"
                    ElseIf ThisView.ViewType = "ceiling" Then
                        ThisView.ViewType = "Ceiling"
                    ElseIf ThisView.ViewType = "drafting" Then
                        ThisView.ViewType = "Drafting"
                    End If

                    ThisView.PlaceOnSheetNum = CStr(mExcelWorksheet.Range("I" & CInt(RowCount + StartRowOffset)).Value())

                    NewViewsToCreate.Add(ThisView)
                    ' The grid columns take the same order as worksheet columns A through I.
                    ' EditListsButton_Click relies on this when it maps cell indexes 0–8 back to
                    ' those columns.
                    ViewsToCreateDataGrid.Rows.Add({ThisView.Name, ThisView.LevelName, ThisView.SubDisciplineOverride, ThisView.ViewTemplateName1, ThisView.ViewTemplateName2,
                                                    ThisView.ViewTemplateName3, ThisView.ViewTemplateName4, ThisView.ViewType, ThisView.PlaceOnSheetNum})
                    RowCount = RowCount + 1
                End While
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try

            'save the workbook
            mExcelWorkbook.Save()

            'turn the screen updating back on
            mExcelApplication.ScreenUpdating = True

            'start excel again
            For Each ThisExcelWindow As Microsoft.Office.Interop.Excel.Window In mExcelWorkbook.Windows
                ' Every window of the workbook is made visible before the workbook is closed.
                ThisExcelWindow.Visible = True
            Next

            'close the excell doc
            mExcelWorkbook.Close()
            ' Clearing the field keeps later code from using the closed workbook.
            mExcelWorkbook = Nothing

            ' Checking the count first means workbooks the user already has open keep Excel
            ' running.
            If mExcelApplication.Workbooks.Count = 0 Then
                mExcelApplication.Quit()
                mExcelApplication = Nothing
            End If

            ' Brings this form back to the front after working with Excel.
            Activate()

            MsgBox("Finished reloading from Excel.", CType(MsgBoxStyle.OkOnly + MsgBoxStyle.ApplicationModal, MsgBoxStyle), "Finished Reload")

        Catch ex As Exception
            MsgBox(ex.Message)
            Try
                If mExcelWorkbook IsNot Nothing Then
                    mExcelWorkbook.Close(False)
                    mExcelWorkbook = Nothing
                End If
                If mExcelApplication IsNot Nothing AndAlso mExcelApplication.Workbooks.Count = 0 Then
                    mExcelApplication.Quit()
                    mExcelApplication = Nothing
                End If
            Catch ex2 As Exception
                MsgBox(ex2.Message)
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Writes the current grids back into the workbook's tables, using the same layout the reload
    ''' reads. For each table it first blanks the old block and then writes the grid rows from row 5
    ''' down. It saves the workbook and leaves it open and visible, then tries to bring its window
    ''' to the front.
    ''' </summary>
    Private Sub EditListsButton_Click(sender As Object, e As EventArgs) Handles EditListsButton.Click

        Try

            'Open the excel file
            Dim ExcelFile As String
            ExcelFile = SelectedTemplateTextBox.Text
            InitializeExcel(ExcelFile, True)

            Dim Sheet1 As Microsoft.Office.Interop.Excel.Worksheet

            'try to reference the "Sheet1" worksheet (default name)
            For Each ThisSheet As Microsoft.Office.Interop.Excel.Worksheet In mExcelWorkbook.Worksheets
                If ThisSheet.Name = "Sheet1" Then Sheet1 = ThisSheet
            Next

            'if no worksheet is referenced yet, just use the first sheet found instead
            If mExcelWorksheet Is Nothing Then
                For Each ThisSheet As Microsoft.Office.Interop.Excel.Worksheet In mExcelWorkbook.Worksheets
                    mExcelWorksheet = ThisSheet
                    Exit For
                Next
            End If

            Dim RowCount As Integer = 0
            Dim ColCount As Integer = 0
            Dim StartRowOffset As Integer = 5
            Dim StartColOffset As Integer = 3

            'clear the values in the views table 
            Try
                RowCount = 0
                ' Clearing stops at the first row whose column A is blank, so only the unbroken
                ' block that starts at row 5 is wiped. If the grid now has fewer rows than before,
                ' no old rows are left behind below it.
                While CStr(mExcelWorksheet.Range("A" & CInt(RowCount + StartRowOffset)).Value()) <> ""

                    ' Writing "" makes these cells compare equal to "" on later loop tests, so a
                    ' reload stops at the same place.
                    mExcelWorksheet.Range("A" & CInt(RowCount + StartRowOffset)).Value = ""
                    mExcelWorksheet.Range("B" & CInt(RowCount + StartRowOffset)).Value = ""
                    mExcelWorksheet.Range("C" & CInt(RowCount + StartRowOffset)).Value = ""
                    mExcelWorksheet.Range("D" & CInt(RowCount + StartRowOffset)).Value = ""
                    mExcelWorksheet.Range("E" & CInt(RowCount + StartRowOffset)).Value = ""
                    mExcelWorksheet.Range("F" & CInt(RowCount + StartRowOffset)).Value = ""
                    mExcelWorksheet.Range("G" & CInt(RowCount + StartRowOffset)).Value = ""
                    mExcelWorksheet.Range("H" & CInt(RowCount + StartRowOffset)).Value = ""
                    mExcelWorksheet.Range("I" & CInt(RowCount + StartRowOffset)).Value = ""

                    RowCount = RowCount + 1
                End While

                'write the values from the current views data grid to the views table
                RowCount = 0
                Dim ViewRowIndex As Integer = 0
                ' The Count - 1 leaves out the grid's last row, which is the blank entry row a
                ' DataGridView shows when users can add rows. For example, with 3 filled rows plus
                ' that entry row, Count is 4 and indexes 0–2 are written.
                While ViewRowIndex < ViewsToCreateDataGrid.Rows.Count - 1

                    mExcelWorksheet.Range("A" & CInt(RowCount + StartRowOffset)).Value = ViewsToCreateDataGrid.Rows(ViewRowIndex).Cells(0).Value
                    mExcelWorksheet.Range("B" & CInt(RowCount + StartRowOffset)).Value = ViewsToCreateDataGrid.Rows(ViewRowIndex).Cells(1).Value
                    mExcelWorksheet.Range("C" & CInt(RowCount + StartRowOffset)).Value = ViewsToCreateDataGrid.Rows(ViewRowIndex).Cells(2).Value
                    mExcelWorksheet.Range("D" & CInt(RowCount + StartRowOffset)).Value = ViewsToCreateDataGrid.Rows(ViewRowIndex).Cells(3).Value
                    mExcelWorksheet.Range("E" & CInt(RowCount + StartRowOffset)).Value = ViewsToCreateDataGrid.Rows(ViewRowIndex).Cells(4).Value
                    mExcelWorksheet.Range("F" & CInt(RowCount + StartRowOffset)).Value = ViewsToCreateDataGrid.Rows(ViewRowIndex).Cells(5).Value
                    mExcelWorksheet.Range("G" & CInt(RowCount + StartRowOffset)).Value = ViewsToCreateDataGrid.Rows(ViewRowIndex).Cells(6).Value
                    mExcelWorksheet.Range("H" & CInt(RowCount + StartRowOffset)).Value = ViewsToCreateDataGrid.Rows(ViewRowIndex).Cells(7).Value
                    mExcelWorksheet.Range("I" & CInt(RowCount + StartRowOffset)).Value = ViewsToCreateDataGrid.Rows(ViewRowIndex).Cells(8).Value

                    ViewRowIndex = ViewRowIndex + 1
                    RowCount = RowCount + 1
                End While
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try

            'clear the values in the sheets table
            Try
                RowCount = 0
                ' Same clearing as for the views, keyed on column K over columns K and L.
                While CStr(mExcelWorksheet.Range("K" & CInt(RowCount + StartRowOffset)).Value()) <> ""

                    mExcelWorksheet.Range("K" & CInt(RowCount + StartRowOffset)).Value = ""
                    mExcelWorksheet.Range("L" & CInt(RowCount + StartRowOffset)).Value = ""

                    RowCount = RowCount + 1
                End While

                'write the values from the current sheets data grid to the sheets table
                RowCount = 0
                Dim SheetRowIndex As Integer = 0
                ' The same Count - 1 rule skips the sheets grid's entry row.
                While SheetRowIndex < SheetsToCreateDataGrid.Rows.Count - 1

                    mExcelWorksheet.Range("K" & CInt(RowCount + StartRowOffset)).Value = SheetsToCreateDataGrid.Rows(SheetRowIndex).Cells(0).Value
                    mExcelWorksheet.Range("L" & CInt(RowCount + StartRowOffset)).Value = SheetsToCreateDataGrid.Rows(SheetRowIndex).Cells(1).Value

                    SheetRowIndex = SheetRowIndex + 1
                    RowCount = RowCount + 1
                End While
            Catch ex As Exception
                ' As in the views block, a failure in this block is shown to the user.
                MsgBox(ex.Message)
            End Try

            'save the workbook
            mExcelWorkbook.Save()

            'turn the screen updating back on
            mExcelApplication.ScreenUpdating = True

            'start excel again
            For Each ThisExcelWindow As Microsoft.Office.Interop.Excel.Window In mExcelWorkbook.Windows
                ' The workbook stays open here, so these windows remain visible for the user to go
                ' on editing in Excel.
                ThisExcelWindow.Visible = True
            Next

            MsgBox("Finished Writing to Excel.", CType(MsgBoxStyle.OkOnly + MsgBoxStyle.ApplicationModal, MsgBoxStyle), "Finished Write to Excel")

            ' FileInfo.Name is the file name without its folder, for example "Plan.xlsx" for a
            ' full path ending in Plan.xlsx. That name is the title text passed to
            ' FindWindowByTitle.
            Dim ThisFile As FileInfo = New FileInfo(ExcelFile)

            Dim HandleToWindow As IntPtr = FindWindowByTitle(ThisFile.Name)
            ' The IntPtr overload is used because HandleToWindow is an IntPtr.
            SetForegroundWindow(HandleToWindow)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub
#Region "Data Grid formatting"
#Region "Views"
    ''' <summary>
    ''' Starts editing as soon as a cell is entered unless a whole row is selected. BeginEdit(True)
    ''' selects the cell's text, so typing replaces it.
    ''' </summary>
    Private Sub ViewsToCreateDataGrid_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles ViewsToCreateDataGrid.CellEnter
        If ViewsToCreateDataGrid.SelectedRows.Count = 0 Then
            ViewsToCreateDataGrid.BeginEdit(True)
        End If
    End Sub

    ''' <summary>
    ''' Commits any edit in progress when the row header is clicked. Selecting the whole row then
    ''' makes SelectedRows non-empty, which stops CellEnter from reopening an edit.
    ''' </summary>
    Private Sub ViewsToCreateDataGrid_RowHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles ViewsToCreateDataGrid.RowHeaderMouseClick
        ViewsToCreateDataGrid.EndEdit()
    End Sub

#End Region


#Region "Sheets"
    ''' <summary>
    ''' Same enter-to-edit behaviour as the views grid, applied to the sheets grid.
    ''' </summary>
    Private Sub SheetsToCreateDataGrid_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles SheetsToCreateDataGrid.CellEnter
        If SheetsToCreateDataGrid.SelectedRows.Count = 0 Then
            SheetsToCreateDataGrid.BeginEdit(True)
        End If
    End Sub

    ''' <summary>
    ''' Commits the sheets grid's edit when a whole row is selected through its header.
    ''' </summary>
    Private Sub SheetsToCreateDataGrid_RowHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles SheetsToCreateDataGrid.RowHeaderMouseClick
        SheetsToCreateDataGrid.EndEdit()
    End Sub

#End Region

#Region "Levels"
    ''' <summary>
    ''' Same enter-to-edit behaviour for the level grid.
    ''' </summary>
    Private Sub LevelDataGrid_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles LevelDataGrid.CellEnter
        If LevelDataGrid.SelectedRows.Count = 0 Then
            LevelDataGrid.BeginEdit(True)
        End If
    End Sub

    ''' <summary>
    ''' Commits the level grid's edit when a whole row is selected through its header.
    ''' </summary>
    Private Sub LevelDataGrid_RowHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles LevelDataGrid.RowHeaderMouseClick
        LevelDataGrid.EndEdit()
    End Sub

#End Region

#Region "Views Per Level"
    ''' <summary>
    ''' This grid reacts to CellContentClick rather than CellEnter. Editing therefore begins only
    ''' when a cell's content is clicked, not when keyboard moves reach the cell.
    ''' </summary>
    Private Sub ViewsPerLevelDataGrid_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles ViewsPerLevelDataGrid.CellContentClick
        If ViewsPerLevelDataGrid.SelectedRows.Count = 0 Then
            ViewsPerLevelDataGrid.BeginEdit(True)
        End If
    End Sub

    ''' <summary>
    ''' Commits the views-per-level grid's edit when a row header is clicked.
    ''' </summary>
    Private Sub ViewsPerLevelDataGrid_RowHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles ViewsPerLevelDataGrid.RowHeaderMouseClick
        ViewsPerLevelDataGrid.EndEdit()
    End Sub
#End Region

#Region "Views Per Project"
    ''' <summary>
    ''' Same enter-to-edit behaviour as the other grids, for the views-per-project grid.
    ''' </summary>
    Private Sub ViewsPerProjectDataGrid_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles ViewsPerProjectDataGrid.CellEnter
        If ViewsPerProjectDataGrid.SelectedRows.Count = 0 Then
            ViewsPerProjectDataGrid.BeginEdit(True)
        End If
    End Sub
#End Region
#End Region

End Class
