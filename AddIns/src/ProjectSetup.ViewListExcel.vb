Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Visual
Imports Autodesk.Revit.UI
Imports Microsoft.Office.Interop.Excel
Imports System.IO
Imports System.Text.Json
Imports Microsoft.Office.Core
Imports Revit.GARRILOR.My.Resources

Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form

    Private Sub EditViewsToCreateInExcelButton_Click(sender As Object, e As EventArgs) Handles EditViewsToCreateInExcelButton.Click
        Try
            ' The combo box text is used as the full path of the workbook that is opened, saved
            ' and later matched to its window by file name.
            Dim strTemplateFullFileName As String = SelectedTemplateTextBox.Text
            InitializeExcel(strTemplateFullFileName, True, xlMaximized, False)
            'Write data from the views grid to the Excel spreadsheet template.
            For Each tmpWorksheet As Worksheet In mExcelWorkbook.Worksheets
                If tmpWorksheet.Name = "Sheet1" Then
                    mExcelWorksheet = tmpWorksheet
                End If
            Next
            ' The first-worksheet fallback applies only while mExcelWorksheet is Nothing, because
            ' the field is form-level and keeps its value between calls.
            If mExcelWorksheet Is Nothing Then
                For Each tmpWorksheet As Worksheet In mExcelWorkbook.Worksheets
                    mExcelWorksheet = tmpWorksheet
                    Exit For
                Next
            End If
            mExcelWorksheet.Activate()
            ' Goto with Scroll True scrolls the window so A5 is the top-left cell. A failure to
            ' select or scroll is ignored so the write still goes ahead.
            Try
                mExcelWorksheet.Range("A5").Select()
                mExcelApplication.Goto(mExcelWorksheet.Range("A5"), True)
            Catch ex As Exception
            End Try

            Dim iCell As Integer = 0
            ' Data rows start at row 5. Each loop pass uses row iCell + iOffset, so iCell 0 is row
            ' 5 and iCell 2 is row 7.
            Dim iOffset As Integer = 5
            Dim iWriteCount As Integer = 3

            ' Any error while clearing or writing is passed on, so the workbook is not saved below
            ' with partial rows.
            Try
                'First - clear any old data from the spreadsheet - below row 5
                iCell = 0
                Do While CStr(mExcelWorksheet.Range("A" & (iCell + iOffset)).Value) <> ""
                    mExcelWorksheet.Range("A" & (iCell + iOffset)).Value = ""
                    mExcelWorksheet.Range("B" & (iCell + iOffset)).Value = ""
                    mExcelWorksheet.Range("C" & (iCell + iOffset)).Value = ""
                    mExcelWorksheet.Range("D" & (iCell + iOffset)).Value = ""
                    mExcelWorksheet.Range("E" & (iCell + iOffset)).Value = ""
                    mExcelWorksheet.Range("F" & (iCell + iOffset)).Value = ""
                    mExcelWorksheet.Range("G" & (iCell + iOffset)).Value = ""
                    mExcelWorksheet.Range("H" & (iCell + iOffset)).Value = ""
                    mExcelWorksheet.Range("I" & (iCell + iOffset)).Value = ""
                    iCell += 1
                Loop

                'Second - write data from the views grid to the spreadsheet - below row 5
                iCell = 0
                Dim iRowCnt As Integer = 0
                ' The grid's last row is never written. With 4 grid rows, rows 0 to 2 go to sheet
                ' rows 5 to 7.
                Do While (iRowCnt < (ViewsToCreateDataGrid.Rows.Count - 1))
                    ' Grid cells 0 to 8 map in order to columns A to I. FormattedValue writes each
                    ' cell's displayed text, not its underlying value. This is the same column
                    ' order the reload handler reads back.
                    mExcelWorksheet.Range("A" & (iCell + iOffset)).Value = ViewsToCreateDataGrid.Rows.Item(iRowCnt).Cells.Item(0).FormattedValue
                    mExcelWorksheet.Range("B" & (iCell + iOffset)).Value = ViewsToCreateDataGrid.Rows.Item(iRowCnt).Cells.Item(1).FormattedValue
                    mExcelWorksheet.Range("C" & (iCell + iOffset)).Value = ViewsToCreateDataGrid.Rows.Item(iRowCnt).Cells.Item(2).FormattedValue
                    mExcelWorksheet.Range("D" & (iCell + iOffset)).Value = ViewsToCreateDataGrid.Rows.Item(iRowCnt).Cells.Item(3).FormattedValue
                    mExcelWorksheet.Range("E" & (iCell + iOffset)).Value = ViewsToCreateDataGrid.Rows.Item(iRowCnt).Cells.Item(4).FormattedValue
                    mExcelWorksheet.Range("F" & (iCell + iOffset)).Value = ViewsToCreateDataGrid.Rows.Item(iRowCnt).Cells.Item(5).FormattedValue
                    mExcelWorksheet.Range("G" & (iCell + iOffset)).Value = ViewsToCreateDataGrid.Rows.Item(iRowCnt).Cells.Item(6).FormattedValue
                    mExcelWorksheet.Range("H" & (iCell + iOffset)).Value = ViewsToCreateDataGrid.Rows.Item(iRowCnt).Cells.Item(7).FormattedValue
                    mExcelWorksheet.Range("I" & (iCell + iOffset)).Value = ViewsToCreateDataGrid.Rows.Item(iRowCnt).Cells.Item(8).FormattedValue
                    iRowCnt = iRowCnt + 1
                    iCell += 1
                Loop
            Catch ex As Exception
                Throw
            End Try

            ' The file is saved before control goes back to the user. The reload handler reopens
            ' the saved file from disk.
            mExcelWorkbook.Save()
            mExcelApplication.ScreenUpdating = True
            For Each tmpWindow As Microsoft.Office.Interop.Excel.Window In mExcelWorkbook.Windows
                tmpWindow.Visible = True
            Next
            ' Shows a non-blocking notice so the user can keep working in Excel while it is open.
            Dim ModelessMessage1 As ModelessMessage = New ModelessMessage("Finished Writing to Excel." & vbCrLf & vbCrLf & "Note: This message can be ignored and will automatically close.", "Finished Write to Excel", 0.75, 3)
            ModelessMessage1.Show()

            Dim ExcelfileInfo As New System.IO.FileInfo(strTemplateFullFileName)
            Dim tmpIntPtr As IntPtr
            ' The window is looked up by file name without its folder, for example "Template.xlsx"
            ' from the full path. The handle is then passed to the IntPtr overload of
            ' SetForegroundWindow to bring Excel to the front.
            tmpIntPtr = FindWindowByTitle(ExcelfileInfo.Name)
            SetForegroundWindow(tmpIntPtr)
            ' ReleaseExcel(False) runs after the workbook has been saved and made visible, so
            ' Excel stays open for editing.
            ReleaseExcel(False)
        Catch ex As Exception
            MsgBox(ex.Message)
            ReleaseExcel(False)
        End Try
    End Sub

    Private Sub ReloadViewsToCreateFromExcelButton_Click(sender As Object, e As EventArgs) Handles ReloadViewsToCreateFromExcelButton.Click
        Try
            'Reload the list and Datagrid from Excel 
            NewViewsToCreate = New List(Of ViewInfoToCreate)
            DoneInitializing = False
            ViewsToCreateDataGrid.Rows.Clear()
            DoneInitializing = True
            'Open Excel in Minimized mode if it is not already open.
            Dim strTemplateFullFileName As String = SelectedTemplateTextBox.Text
            ' This call opens Excel minimized, unlike the edit button, which opens it maximized.
            InitializeExcel(strTemplateFullFileName, True, xlMinimized, True)
            For Each tmpWorksheet As Worksheet In mExcelWorkbook.Worksheets
                If tmpWorksheet.Name = "Sheet1" Then
                    mExcelWorksheet = tmpWorksheet
                End If
            Next
            If mExcelWorksheet Is Nothing Then
                For Each tmpWorksheet As Worksheet In mExcelWorkbook.Worksheets
                    mExcelWorksheet = tmpWorksheet
                    Exit For
                Next
            End If
            Dim iCell As Integer = 0
            Dim iOffset As Integer = 5
            Dim iWriteCount As Integer = 3

            Try
                'Read each row from the spreadsheet - below row 5
                iCell = 0
                ' Reading starts at row 5 and stops at the first blank column A cell, mirroring
                ' the clear loop. Rows after a gap in column A are not loaded.
                Do While CStr(mExcelWorksheet.Range("A" & (iCell + iOffset)).Value) <> ""
                    Dim tmpNewViewToCrete As ViewInfoToCreate
                    'Name 
                    tmpNewViewToCrete.Name = mExcelWorksheet.Range("A" & (iCell + iOffset)).Value
                    tmpNewViewToCrete.LevelName = mExcelWorksheet.Range("B" & (iCell + iOffset)).Value
                    'Discipline
                    tmpNewViewToCrete.SubDisciplineOverride = mExcelWorksheet.Range("C" & (iCell + iOffset)).Value
                    'Template Name
                    tmpNewViewToCrete.ViewTemplateName1 = mExcelWorksheet.Range("D" & (iCell + iOffset)).Value
                    tmpNewViewToCrete.ViewTemplateName2 = mExcelWorksheet.Range("E" & (iCell + iOffset)).Value
                    tmpNewViewToCrete.ViewTemplateName3 = mExcelWorksheet.Range("F" & (iCell + iOffset)).Value
                    tmpNewViewToCrete.ViewTemplateName4 = mExcelWorksheet.Range("G" & (iCell + iOffset)).Value
                    tmpNewViewToCrete.ViewType = mExcelWorksheet.Range("H" & (iCell + iOffset)).Value
                    ' Only the exact lowercase values are recapitalised. Any other text, such as
                    ' "PLAN", is kept exactly as typed in the sheet.
                    If tmpNewViewToCrete.ViewType = "plan" Then
                        tmpNewViewToCrete.ViewType = "Plan"
                    ElseIf tmpNewViewToCrete.ViewType = "ceiling" Then
                        tmpNewViewToCrete.ViewType = "Ceiling"
                    ElseIf tmpNewViewToCrete.ViewType = "drafting" Then
                        tmpNewViewToCrete.ViewType = "Drafting"
                    ElseIf tmpNewViewToCrete.ViewType = "area" Then
                        tmpNewViewToCrete.ViewType = "Area"
                    ElseIf tmpNewViewToCrete.ViewType = "structural" Then
                        tmpNewViewToCrete.ViewType = "Structural"
                    End If

                    tmpNewViewToCrete.PlaceOnSheetNum = mExcelWorksheet.Range("I" & (iCell + iOffset)).Value
                    ' Each row is added both to NewViewsToCreate and to the grid, keeping the two
                    ' in the same order with one entry per sheet row.
                    NewViewsToCreate.Add(tmpNewViewToCrete)
                    ' The argument order matches grid columns 0 to 8, so a write to Excel followed
                    ' by a reload round-trips the grid's contents.
                    ViewsToCreateDataGrid.Rows.Add(tmpNewViewToCrete.Name, tmpNewViewToCrete.LevelName, tmpNewViewToCrete.SubDisciplineOverride,
                                                   tmpNewViewToCrete.ViewTemplateName1, tmpNewViewToCrete.ViewTemplateName2, tmpNewViewToCrete.ViewTemplateName3, tmpNewViewToCrete.ViewTemplateName4, tmpNewViewToCrete.ViewType, tmpNewViewToCrete.PlaceOnSheetNum)
                    iCell += 1
                Loop

            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
            mExcelApplication.ScreenUpdating = True
            For Each tmpWindow As Microsoft.Office.Interop.Excel.Window In mExcelWorkbook.Windows
                tmpWindow.Visible = True
            Next
            ' The workbook is closed without saving because it was only read. MyBase.Activate then
            ' brings this form back to the front before Excel is released.
            CloseExcelWithoutSave()
            MyBase.Activate()
            ReleaseExcel(False)
            MsgBox("Finished reloading from Excel.", vbOKOnly, "Finished Reload")
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub ClearViewsToBeCreatedButton_Click(sender As Object, e As EventArgs) Handles ClearViewsToBeCreatedButton.Click
        DoneInitializing = False
        ViewsToCreateDataGrid.Rows.Clear()
        DoneInitializing = True
    End Sub

    Private Sub ClearButton_Click(sender As Object, e As EventArgs) Handles ClearButton.Click
        DoneInitializing = False
        SheetsToCreateDataGrid.Rows.Clear()
        DoneInitializing = True
    End Sub

    Private Sub ManualInputSheetsRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles ManualInputSheetsRadioButton.CheckedChanged
        If DoneInitializing Then
            ClearButton.Visible = ManualInputSheetsRadioButton.Checked
        End If
    End Sub

    ''' <summary>
    ''' Unlike the sheets handler, this runs even while DoneInitializing is False.
    ''' </summary>
    Private Sub ManualInputViewsRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles ManualInputViewsRadioButton.CheckedChanged
        ClearViewsToBeCreatedButton.Visible = ManualInputViewsRadioButton.Checked
    End Sub

    Private Sub ReloadTemplateButton_Click(sender As Object, e As EventArgs) Handles ReloadTemplateButton.Click
        ' The template data is read from the workbook named in the combo box first. Only after
        ' that are the sheet and view lists refreshed.
        SetTemplateArraysFromExcel(SelectedTemplateTextBox.Text)
        RefreshSheetListFromModifiedTemplate()
        RefreshViewListFromModifiedTemplate()
        MsgBox("Finished reloading from Excel.", vbOKOnly, "Finished Reload")
    End Sub

    ''' <summary>
    ''' This handler performs the same three steps as ReloadTemplateButton_Click, in the same order.
    ''' </summary>
    Private Sub ReloadViewsTemplateFromExcelButton_Click(sender As Object, e As EventArgs) Handles ReloadViewsTemplateFromExcelButton.Click
        SetTemplateArraysFromExcel(SelectedTemplateTextBox.Text)
        RefreshSheetListFromModifiedTemplate()
        RefreshViewListFromModifiedTemplate()
        MsgBox("Finished reloading from Excel.", vbOKOnly, "Finished Reload")
    End Sub
End Class
