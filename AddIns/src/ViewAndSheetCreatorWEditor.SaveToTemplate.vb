Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.IO

Partial Public Class ViewAndSheetCreatorWEditor
    Inherits System.Windows.Forms.Form

    'In order for the Excel workbook to stay open and for the code to continually work with the Excel workbook, declare form-level variables

    ''' <summary>
    ''' Runs in a fixed order: choose or create the file, open it, find Sheet2, clear and refill the
    ''' column blocks, then save, close, and quit Excel if it has no workbooks left.
    ''' </summary>
    Private Sub SaveToTemplateButton_Click(sender As Object, e As EventArgs) Handles SaveToTemplateButton.Click

        'Here I am overwriting the existing template excel file (Used on Windows) with the one from the ribbon.

        Dim excelOpened As Boolean = False
        Try

            ' The dialog's starting folder and file name come from the current text box path, so
            ' the text box must hold a path FileInfo accepts. Otherwise the outer Catch shows the
            ' error and the handler exits.
            Dim fileInfo As New FileInfo(SelectedTemplateTextBox.Text)
            Dim directoryName As String = fileInfo.DirectoryName

            'Define the folder that holds the template excel 
            Dim sfd = New SaveFileDialog
            sfd.InitialDirectory = directoryName 'This sets the folder that the template excel file will overwrite on the user's machine.
            sfd.FileName = fileInfo.Name 'This sets the file name that the template excel file will overwrite on the user's machine. (Be sure to match the file name that in the local folder that is being overwritten.)
            sfd.Filter = "Excel files|*.xls;*.xlsx;*.xlsm|All files (*.*)|*.*" 'This filters this save dialog box to only show excel files.
            Dim result As DialogResult = sfd.ShowDialog() 'This shows the save file dialog box and sets the result as dialog result.

            ' When the dialog is cancelled, the handler exits without saving anything.
            If result = Windows.Forms.DialogResult.OK Then
                Try
                    ' An existing file is kept as it is and later opened and rewritten cell by
                    ' cell. Only a missing file is created from the embedded resource bytes.
                    If IO.File.Exists(sfd.FileName) = True Then
                        'If the file already exists, then it doesn't need to be written again.
                    Else
                        Try
                            'If the file doesn't exsist, write it.
                            IO.File.WriteAllBytes(sfd.FileName, My.Resources.View_And_Sheet_Creator_Data)
                        Catch ex As Exception
                            ' A failed write is told apart only by its message text. A message
                            ' containing "cannot access" is reported as a locked file, and any
                            ' other failure shows the full exception.
                            If ex.Message.Contains("cannot access") Then
                                MsgBox("Excel File is in use: '" & MyFilePath & "'." & vbCrLf & vbCrLf & "Please close the current Excel file before overwriting it.", MsgBoxStyle.ApplicationModal, "File In Use")
                            Else
                                MsgBox("Failed to create new Excel File: " & MyFilePath & " from template." & vbCrLf & "Error: " & ex.ToString,,)
                            End If
                        End Try
                    End If

                    ' The chosen name is stored in the text box even if creating the file failed
                    ' above, so the open step below tries that path.
                    SelectedTemplateTextBox.Text = sfd.FileName
                    MyFilePath = SelectedTemplateTextBox.Text

                Catch ex As Exception
                    MsgBox("Cannot load Excel File: " & MyFilePath & vbCrLf & "Error: " & ex.ToString,,)
                End Try
            Else
                Exit Sub
            End If


            Dim ExcelFilePathName As String = SelectedTemplateTextBox.Text
            ' mExcelWorkbook must be set after this call, because the loops below read its
            ' Worksheets collection directly.
            InitializeExcel(ExcelFilePathName, True)
            excelOpened = True


            Dim Write_To_Sheet As Excel.Worksheet
            ' Picks the worksheet named Sheet2. When no sheet has that name, Write_To_Sheet stays
            ' Nothing here, and the first worksheet is used below instead.
            For Each x As Excel.Worksheet In mExcelWorkbook.Worksheets
                If x.Name = "Sheet2" Then
                    Write_To_Sheet = x
                End If
            Next

            'If the worksheet variable does not show, then it failed to register a worksheet in the workbook. If this is the case, then grad the first worksheet from the workbook and use that instead.
            If Write_To_Sheet Is Nothing Then
                ' Takes the first worksheet in the collection and stops at once. This runs only
                ' when no worksheet is held yet.
                For Each x As Excel.Worksheet In mExcelWorkbook.Worksheets
                    Write_To_Sheet = x
                    Exit For
                Next
            End If

            'This loop clears the excel sheet so that fresh data can be written to it.
            'Since the code is written to the cells, rather than rows, I'm doing an add process on the cells as opposed to loops. Loops confuse the revit code when it gets the data.
            Dim cellnumber As Integer = 0
            Dim ExcelCells As Integer = 0
            Dim dataRowPosition As Integer = 5
            ' Data rows start at row 3. Each address is the column letter joined to ExcelCells +
            ' 3, so ExcelCells 0 gives C3 and ExcelCells 4 gives C7.
            Dim Category_x As Integer = 3

            Dim LoopIndex As Integer
            'Grab the data from the data grid and write it to the excel template.
            Try
                ' Clearing walks down from row 3 and stops at the first row whose column C cell is
                ' empty. A blank C cell compares equal to "" here, so an empty sheet clears
                ' nothing, and rows below a gap in column C are left untouched.
                ExcelCells = 0
                'Loop until end of data in worksheet column C
                Do Until Write_To_Sheet.Range("C" & ExcelCells + Category_x).Value = "" 'Basically as soon as there is a blank cell in a row, stop the loop.
                    'Clear the data enteries

                    Write_To_Sheet.Range("C" & ExcelCells + Category_x).Value = ""
                    Write_To_Sheet.Range("D" & ExcelCells + Category_x).Value = ""
                    Write_To_Sheet.Range("E" & ExcelCells + Category_x).Value = ""
                    Write_To_Sheet.Range("F" & ExcelCells + Category_x).Value = ""
                    Write_To_Sheet.Range("G" & ExcelCells + Category_x).Value = ""
                    Write_To_Sheet.Range("H" & ExcelCells + Category_x).Value = ""
                    Write_To_Sheet.Range("I" & ExcelCells + Category_x).Value = ""
                    Write_To_Sheet.Range("J" & ExcelCells + Category_x).Value = ""

                    ExcelCells += 1
                Loop

                ExcelCells = 0
                LoopIndex = 0
                ' Writes every grid row except the last, because of Rows.Count - 1. For example, a
                ' grid with 4 rows writes rows 0 to 2 to sheet rows 3, 4 and 5. A grid with one or
                ' zero rows writes nothing.
                Do While LoopIndex < ViewsPerProjectDataGrid.Rows.Count - 1
                    Write_To_Sheet.Range("C" & ExcelCells + Category_x).Value = ViewsPerProjectDataGrid.Rows(LoopIndex).Cells(0).Value
                    Write_To_Sheet.Range("D" & ExcelCells + Category_x).Value = ViewsPerProjectDataGrid.Rows(LoopIndex).Cells(1).Value
                    Write_To_Sheet.Range("E" & ExcelCells + Category_x).Value = ViewsPerProjectDataGrid.Rows(LoopIndex).Cells(2).Value
                    Write_To_Sheet.Range("F" & ExcelCells + Category_x).Value = ViewsPerProjectDataGrid.Rows(LoopIndex).Cells(3).Value
                    Write_To_Sheet.Range("G" & ExcelCells + Category_x).Value = ViewsPerProjectDataGrid.Rows(LoopIndex).Cells(4).Value
                    Write_To_Sheet.Range("H" & ExcelCells + Category_x).Value = ViewsPerProjectDataGrid.Rows(LoopIndex).Cells(5).Value
                    Write_To_Sheet.Range("I" & ExcelCells + Category_x).Value = ViewsPerProjectDataGrid.Rows(LoopIndex).Cells(6).Value
                    Write_To_Sheet.Range("J" & ExcelCells + Category_x).Value = ViewsPerProjectDataGrid.Rows(LoopIndex).Cells(7).Value
                    LoopIndex += 1
                    ExcelCells += 1
                Loop

                'Loop until end of data in worksheet column K
                ExcelCells = 0
                ' Same clear-until-blank rule as column C, but the stop is judged on column K
                ' alone. This clears the K through R block independently of the C through J block,
                ' so the two blocks may have different lengths.
                Do Until Write_To_Sheet.Range("K" & ExcelCells + Category_x).Value = "" 'Basically as soon as there is a blank cell in a row, stop the loop.
                    'Clear the data enteries
                    Write_To_Sheet.Range("K" & ExcelCells + Category_x).Value = ""
                    Write_To_Sheet.Range("L" & ExcelCells + Category_x).Value = ""
                    Write_To_Sheet.Range("M" & ExcelCells + Category_x).Value = ""
                    Write_To_Sheet.Range("N" & ExcelCells + Category_x).Value = ""
                    Write_To_Sheet.Range("O" & ExcelCells + Category_x).Value = ""
                    Write_To_Sheet.Range("P" & ExcelCells + Category_x).Value = ""
                    Write_To_Sheet.Range("Q" & ExcelCells + Category_x).Value = ""
                    Write_To_Sheet.Range("R" & ExcelCells + Category_x).Value = ""

                    ExcelCells += 1
                Loop

                'Here I'm adding the data for the veiws per level
                ExcelCells = 0
                LoopIndex = 0
                Do While LoopIndex < ViewsPerLevelDataGrid.Rows.Count - 1
                    ' Views per level reuse the same row arithmetic, starting again at row 3
                    ' beside the views per project block.
                    Write_To_Sheet.Range("K" & ExcelCells + Category_x).Value = ViewsPerLevelDataGrid.Rows(LoopIndex).Cells(0).Value
                    Write_To_Sheet.Range("L" & ExcelCells + Category_x).Value = ViewsPerLevelDataGrid.Rows(LoopIndex).Cells(1).Value
                    Write_To_Sheet.Range("M" & ExcelCells + Category_x).Value = ViewsPerLevelDataGrid.Rows(LoopIndex).Cells(2).Value
                    Write_To_Sheet.Range("N" & ExcelCells + Category_x).Value = ViewsPerLevelDataGrid.Rows(LoopIndex).Cells(3).Value
                    Write_To_Sheet.Range("O" & ExcelCells + Category_x).Value = ViewsPerLevelDataGrid.Rows(LoopIndex).Cells(4).Value
                    Write_To_Sheet.Range("P" & ExcelCells + Category_x).Value = ViewsPerLevelDataGrid.Rows(LoopIndex).Cells(5).Value
                    Write_To_Sheet.Range("Q" & ExcelCells + Category_x).Value = ViewsPerLevelDataGrid.Rows(LoopIndex).Cells(6).Value
                    Write_To_Sheet.Range("R" & ExcelCells + Category_x).Value = ViewsPerLevelDataGrid.Rows(LoopIndex).Cells(7).Value
                    LoopIndex += 1
                    ExcelCells += 1
                Loop
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try


            'Here I'm adding code to clean up the sheet data before submitting the new info.
            Try
                ' Clearing and writing for the two sheet grids follow the same pattern, with two
                ' columns each. Column S drives the stop test for S and T.
                ExcelCells = 0
                'Loop until end of data in worksheet column S
                Do Until CStr(Write_To_Sheet.Range("S" & ExcelCells + Category_x).Value) = "" 'Basically as soon as there is a blank cell in a row, stop the loop.
                    'Clear the data enteries
                    Write_To_Sheet.Range("S" & ExcelCells + Category_x).Value = ""
                    Write_To_Sheet.Range("T" & ExcelCells + Category_x).Value = ""

                    ExcelCells += 1
                Loop

                'Here I'm adding the data for the Sheets per project
                ExcelCells = 0
                LoopIndex = 0
                Do While LoopIndex < SheetsPerProjectDataGrid.Rows.Count - 1
                    Write_To_Sheet.Range("S" & ExcelCells + Category_x).Value = SheetsPerProjectDataGrid.Rows(LoopIndex).Cells(0).Value
                    Write_To_Sheet.Range("T" & ExcelCells + Category_x).Value = SheetsPerProjectDataGrid.Rows(LoopIndex).Cells(1).Value
                    LoopIndex += 1
                    ExcelCells += 1
                Loop


                ' The stop test for this block is judged on column V only.
                ExcelCells = 0
                'Loop until end of data in worksheet column V
                Do Until Write_To_Sheet.Range("V" & ExcelCells + Category_x).Value = "" 'Basically as soon as there is a blank cell in a row, stop the loop.
                    'Clear the data enteries
                    Write_To_Sheet.Range("V" & ExcelCells + Category_x).Value = ""
                    Write_To_Sheet.Range("W" & ExcelCells + Category_x).Value = ""

                    ExcelCells += 1
                Loop

                ExcelCells = 0
                'Here I'm adding the data for the Sheets per level
                LoopIndex = 0
                ' Sheets per level also skip the grid's last row. For example, 3 grid rows write
                ' sheet rows 3 and 4 in columns V and W.
                Do While LoopIndex < SheetsPerLevelDataGrid.Rows.Count - 1
                    Write_To_Sheet.Range("V" & ExcelCells + Category_x).Value = SheetsPerLevelDataGrid.Rows(LoopIndex).Cells(0).Value
                    Write_To_Sheet.Range("W" & ExcelCells + Category_x).Value = SheetsPerLevelDataGrid.Rows(LoopIndex).Cells(1).Value
                    LoopIndex += 1
                    ExcelCells += 1
                Loop
            Catch ex As Exception
                ' As in the view block, an error here is shown. Rows already written before the
                ' error stay in the sheet and are saved.
                MsgBox(ex.Message)
            End Try

            ' Saves to the workbook's own path. This runs whether or not the writes above
            ' succeeded.
            mExcelWorkbook.Save()

            mExcelApplication.ScreenUpdating = True
            ' Screen updating and window visibility are restored before closing, so they are set
            ' back to on even if they were turned off earlier.
            For Each excelWindow As Excel.Window In mExcelWorkbook.Windows
                excelWindow.Visible = True
            Next

            mExcelWorkbook.Close()

            mExcelWorkbook = Nothing


            ' Excel is quit only when no workbooks remain open in this instance, so other
            ' workbooks open in it stay open.
            If mExcelApplication.Workbooks.Count = 0 Then
                mExcelApplication.Quit()
                mExcelApplication = Nothing
            End If

            ' Brings this form back to the front after Excel has closed, before the completion
            ' message appears.
            Me.Activate()
            MsgBox("Finished Writing to Excel.",, "Finished Write to Excel")


        Catch ex As Exception
            ' Any failure outside the inner Try blocks ends the handler here. That includes the
            ' path parsing, the dialog, opening, saving and closing. When this happens, the
            ' completion message is not shown.
            MsgBox(ex.Message)
            If excelOpened Then
                Try
                    If mExcelWorkbook IsNot Nothing Then
                        mExcelWorkbook.Close(False)
                        mExcelWorkbook = Nothing
                    End If
                    If mExcelApplication IsNot Nothing AndAlso mExcelApplication.Workbooks.Count = 0 Then
                        mExcelApplication.Quit()
                        mExcelApplication = Nothing
                    End If
                Catch
                End Try
            End If
            Exit Sub
        End Try

    End Sub

End Class
