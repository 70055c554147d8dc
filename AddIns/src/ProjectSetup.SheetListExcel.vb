Imports Microsoft.Office.Interop
Imports System.IO
Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form

    ' Declare excel object variable
    ' Need to create a local copy that is not connected to gui so we can edit then update the gui DataGrid.

    ' define windows application consts.
    Private Const xlMaximized As Integer = -4137

    ''' <summary>
    ''' Pushes the grid back into the template: it opens the workbook, picks the target sheet,
    ''' clears the old list in K and L, writes the grid rows, saves, shows the workbook, brings its
    ''' window forward and then releases Excel.
    ''' </summary>
    Private Sub EditListsButton_Click(sender As Object, e As EventArgs) Handles EditListsButton.Click
        Try
            ' Create variable to house the selected path name
            Dim FileName As String = SelectedTemplateTextBox.Text

            InitializeExcel(FileName, True, xlMaximized, False)

            ' Need to find which worksheet has "Sheet 1" name, but use the worksheet object returned by mExcelApplication.ActiveWorkbook.Worksheets
            For Each sheet As Excel.Worksheet In mExcelWorkbook.Worksheets
                ' The match is exact on the name Sheet1, and a matching sheet replaces whatever
                ' worksheet was held before.
                If sheet.Name = "Sheet1" Then
                    mExcelWorksheet = sheet
                End If
            Next

            ' if Option Explicit is not turned on, then as an optional final resort if all else fails, just take the 1st worksheet in the list
            ' note: cannot use Worksheets.First because that would create a cast exception and variable-type conflict by trying to cast it to 
            ' Microsoft.Office.Interop.Excel.Worksheet with Option Strict On instead of to the typeless "Object". If Option Explicit were on, 
            ' then it would create a compile error that "mExcelWorksheet" cannot be cast to "Object"
            If mExcelWorksheet Is Nothing Then
                ' The Exit For on the first pass makes this take the workbook's first worksheet.
                For Each sheet As Excel.Worksheet In mExcelWorkbook.Worksheets
                    mExcelWorksheet = sheet
                    Exit For      ' just get the 1st one
                Next
            End If

            mExcelWorksheet.Activate()     ' need to activate before selecting

            ' We need to activate the "K5" as that's the top left cell.
            Try
                ' Failures to select or scroll are swallowed, so the clear and write still go
                ' ahead.
                mExcelWorksheet.Range("K5").Select()
                mExcelApplication.Goto(mExcelWorksheet.Range("K5"), True)
            Catch ex As Exception

            End Try

            Dim row As Integer = 0
            Dim iWrite As Integer = 0
            ' Data starts on row 5, so index iWrite maps to row iWrite + 5: iWrite 0 is K5 and
            ' iWrite 2 is K7.
            Dim startOffset As Integer = 5
            Dim col As Integer = 3

            ' First clear the cells
            Try
                iWrite = 0
                ' Clearing stops at the first blank K cell, so entries below a gap in column K
                ' stay as they are.
                While Not CStr(mExcelWorksheet.Range("K" & iWrite + startOffset).Value) = ""
                    mExcelWorksheet.Range("K" & iWrite + startOffset).Value = ""
                    mExcelWorksheet.Range("L" & iWrite + startOffset).Value = ""
                    iWrite += 1
                End While

                iWrite = 0
                row = 0
                ' The loop stops one short of Rows.Count, leaving out the grid's last row, which
                ' is the blank new-entry row when the grid allows adding rows. With 4 rows, rows 0
                ' to 2 go to K5:L7.
                While row < (SheetsToCreateDataGrid.Rows.Count - 1)
                    mExcelWorksheet.Range("K" & iWrite + startOffset).Value = SheetsToCreateDataGrid.Rows(row).Cells(0).Value
                    mExcelWorksheet.Range("L" & iWrite + startOffset).Value = SheetsToCreateDataGrid.Rows(row).Cells(1).Value
                    row += 1
                    iWrite += 1
                End While
            Catch ex As Exception
                Throw
            End Try

            ' This save only runs when clearing and writing finished, because an inner error is
            ' rethrown to the outer handler.
            mExcelWorkbook.Save()
            mExcelApplication.ScreenUpdating = True

            For Each window As Excel.Window In mExcelWorkbook.Windows
                window.Visible = True
            Next

            ' Stop Excel from being main app as we create our box.
            Dim Message As New ModelessMessage("Finished Writing to Excel." & vbNewLine & vbNewLine & "Note: This message can be ignored and will automatically close.", "Finished Write to Excel", (0.75), 3)

            Message.Show()

            ' Need to find the main window then show it.
            Dim Fi As New FileInfo(FileName)
            ' The search uses the file name alone, so a path ending in Lists.xlsx searches window
            ' titles for Lists.xlsx.
            Dim wind = FindWindowByTitle(Fi.Name)

            ' If no window title matched, the zero handle from FindWindowByTitle is passed.
            SetForegroundWindow(wind)

            ' This is called after the save and the foreground switch, so the workbook is already
            ' written when Excel is let go.
            ReleaseExcel(False)

        Catch ex As Exception
            MsgBox(ex.Message)
            ReleaseExcel(False)
        End Try
    End Sub

    ' Find a window by its title
    Function FindWindowByTitle(Title As String) As IntPtr
        ' Scans running processes in the order GetProcesses returns them and stops at the first
        ' one whose main window title contains the text.
        For Each iProcess In System.Diagnostics.Process.GetProcesses
            If iProcess.MainWindowTitle.Contains(Title) Then
                Dim window = iProcess.MainWindowHandle
                Return window
            End If
        Next

        ' Nothing returned as an IntPtr becomes IntPtr.Zero.
        Return Nothing
    End Function
    ''' <summary>
    ''' Rebuilds the grid from the template: it reads K and L from row 5 down into both the grid and
    ''' NewSheetsToCreate, closes the workbook without saving, returns focus to this form and
    ''' releases Excel.
    ''' </summary>
    Private Sub ReloadListsButton_Click(sender As Object, e As EventArgs) Handles ReloadListsButton.Click
        Try
            ' A fresh list is made on each reload, so entries from an earlier reload never carry
            ' over.
            NewSheetsToCreate = New List(Of SheetInfoToCreate)

            ' Depending on when a datagrid is bound to a list and/or valideted will change how it behaves.
            DoneInitializing = False
            SheetsToCreateDataGrid.Rows.Clear()
            DoneInitializing = True

            ' Create variable to house the selected path name
            Dim FileName As String = SelectedTemplateTextBox.Text

            InitializeExcel(FileName, True, xlMinimized, True)

            ' Need to find which worksheet has "Sheet 1" name, but use the worksheet object returned by mExcelApplication.ActiveWorkbook.Worksheets
            For Each sheet As Excel.Worksheet In mExcelWorkbook.Worksheets
                If sheet.Name = "Sheet1" Then
                    mExcelWorksheet = sheet
                End If
            Next

            ' if Option Explicit is not turned on, then as an optional final resort if all else fails, just take the 1st worksheet in the list
            ' note: cannot use Worksheets.First because that would create a cast exception and variable-type conflict by trying to cast it to 
            ' Microsoft.Office.Interop.Excel.Worksheet with Option Strict On instead of to the typeless "Object". If Option Explicit were on, 
            ' then it would create a compile error that "mExcelWorksheet" cannot be cast to "Object"
            If mExcelWorksheet Is Nothing Then
                For Each sheet As Excel.Worksheet In mExcelWorkbook.Worksheets
                    mExcelWorksheet = sheet
                    Exit For      ' just get the 1st one
                Next
            End If

            Dim iRead As Integer = 0
            Dim iWrite As Integer = 0
            Dim startOffset As Integer = 5
            Dim col As Integer = 3

            Try
                ' loop until the first cell in the column is nothing, incrementing by one row each time.
                While Not CStr(mExcelWorksheet.Range("K" & iWrite + startOffset).Value) = ""
                    Dim newsheetToAdd As SheetInfoToCreate

                    ' Both cells go through CStr, so numeric sheet numbers arrive as text.
                    newsheetToAdd.Number = CStr(mExcelWorksheet.Range("K" & iWrite + startOffset).Value)
                    newsheetToAdd.Name = CStr(mExcelWorksheet.Range("L" & iWrite + startOffset).Value)

                    NewSheetsToCreate.Add(newsheetToAdd)

                    ' The grid and the list get the same entry in the same order, so grid row n
                    ' matches item n of NewSheetsToCreate.
                    SheetsToCreateDataGrid.Rows.Add( _
                                                        newsheetToAdd.Number, _
                                                        newsheetToAdd.Name
                                                    )

                    iWrite += 1
                End While
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try

            ' allow screen updating
            mExcelApplication.ScreenUpdating = True

            ' in case ScreenUpdating was disabled. It might never have been disabled, but in case it was then this would enable it back on. vice versa below.
            For Each window As Excel.Window In mExcelWorkbook.Windows
                window.Visible = True
            Next

            ' Reloading only reads the worksheet, so the workbook is closed without saving.
            CloseExcelWithoutSave()

            ' Brings this form back to the front before the completion message box appears.
            Activate()
            ReleaseExcel(False)  ' Release excel and reset variables

            MsgBox("Finished reloading from Excel.", vbApplicationModal, "Finished Reload")

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
End Class
