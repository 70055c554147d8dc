Imports System.DirectoryServices
Imports System.IO
Imports System.Runtime.ExceptionServices
Imports System.Runtime.InteropServices

Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form

#Disable Warning IDE1006 ' Naming Styles
    ''' <summary>
    ''' Runs in a fixed order: choose or create the workbook, open it, pick the worksheet, clear and
    ''' rewrite each of four column blocks from its grid, then save, release Excel and confirm.
    ''' </summary>
    Private Sub ModifySheetsExcelTemplateButton_Click(sender As Object, e As EventArgs) Handles ModifySheetsExcelTemplateButton.Click
#Enable Warning IDE1006 ' Naming Styles
        Dim excelStarted As Boolean = False
        Try
            ' An empty or malformed path makes FileInfo throw, which lands in the outer Catch and
            ' shows only the message.
            Dim fi = New FileInfo(SelectedTemplateTextBox.Text)
            Dim folderPath As String = fi.DirectoryName

            ' Open a SaveFileDialog to allow the user to modify or overwrite the file
            Dim saveFileDialog1 As New SaveFileDialog()
            ' The dialog opens in the current template's folder with its file name filled in, so
            ' pressing OK at once targets the same workbook.
            saveFileDialog1.InitialDirectory = folderPath
            saveFileDialog1.FileName = fi.Name
            saveFileDialog1.Filter = "Excel files|*.xls;*.xlsx;*.xlsm|All files (*.*)|*.*"

            ' Show the SaveFileDialog to the user
            Dim chosenDirectory As DialogResult = saveFileDialog1.ShowDialog()

            ' If the user clicks OK, save the file to the selected location
            If chosenDirectory = DialogResult.OK Then
                Try

                    ' An existing workbook is kept as it is, and only its data rows are replaced
                    ' below; a new path first receives a copy of the embedded template bytes.
                    If File.Exists(saveFileDialog1.FileName) Then
                    Else
                        ' Create a new Excel file
                        Try
                            IO.File.WriteAllBytes(saveFileDialog1.FileName, My.Resources.View_And_Sheet_Creator_Data)
                        Catch ex As Exception
                            ' A locked file is told apart from other failures only by this English
                            ' message text, so it shows the in-use hint; any other failure shows
                            ' the full exception.
                            If ex.Message.Contains("cannot access") Then
                                MsgBox("Excel File is in use: '" & saveFileDialog1.FileName & "'." & vbNewLine & vbNewLine &
                                       "Please close the current Excel file before overwriting it.", MsgBoxStyle.ApplicationModal, "File In Use")
                            Else
                                MsgBox("Failed to create new Excel File: " & saveFileDialog1.FileName & " from template." & vbNewLine &
                                        "Error: " & ex.ToString, MsgBoxStyle.ApplicationModal)
                            End If
                            Exit Sub
                        End Try
                    End If

                    ' The flag is lowered while the combo box text is set from code and raised
                    ' again afterwards, and the path is passed to UpdateIniWithLatestPath with
                    ' True.
                    DoneInitializing = False
                    UpdateIniWithLatestPath((saveFileDialog1.FileName), True)
                    SelectedTemplateTextBox.Text = (saveFileDialog1.FileName)
                    DoneInitializing = True

                    ' Set the file to the new location
                    MyFilePath = SelectedTemplateTextBox.Text

                Catch ex As Exception
                    MsgBox("Cannot load Excel File: " & MyFilePath & vbNewLine &
                            "Error: " & ex.ToString, MsgBoxStyle.ApplicationModal)
                End Try

            Else
                ' Cancel returns before Excel is started, so nothing in the workbook changes.
                Exit Sub
            End If

            Dim myFile As String

            myFile = SelectedTemplateTextBox.Text
            ' Opens the chosen path maximized; after this call mExcelApplication and
            ' mExcelWorkbook must be set, as every later step uses them.
            InitializeExcel(myFile, True, xlMaximized, False)
            excelStarted = True

            ' Determine Sheet Name is "Sheet2"
            Dim DestinationWorksheet As Microsoft.Office.Interop.Excel.Worksheet = Nothing
            ' Looks for a sheet named exactly Sheet2; Excel sheet names are unique, so at most one
            ' match is kept.
            For Each xWorksheet As Microsoft.Office.Interop.Excel.Worksheet In mExcelWorkbook.Worksheets
                If xWorksheet.Name = "Sheet2" Then
                    DestinationWorksheet = xWorksheet
                End If
            Next

            'set DestinationWorksheet to the first worksheet
            If DestinationWorksheet Is Nothing Then
                ' With no Sheet2, the first sheet in the Worksheets order is taken and the loop
                ' stops after one pass.
                For Each xWorksheet As Microsoft.Office.Interop.Excel.Worksheet In mExcelWorkbook.Worksheets
                    DestinationWorksheet = xWorksheet
                    Exit For
                Next
            End If

            ' CurrentRow counts grid rows from 0, and SheetsShift turns it into a worksheet row,
            ' so entry 0 goes to row 3, entry 1 to row 4, and so on.
            Dim CurrentRow = 0
            Dim Count = 0
            Dim ViewsShift = 5
            Dim SheetsShift = 3

            ' Selecting S3 and then Goto S1 with scroll True moves the window so S1 sits at the
            ' top left; this only changes the view, so its errors are ignored.
            DestinationWorksheet.Activate()
            Try
                ' For some reason DestinationWorksheet.Activate() does not clear the active cell text.  It just returns ' &CurrentRow.
                DestinationWorksheet.Range("S3").Select()
                mExcelApplication.Goto(DestinationWorksheet.Range("S1"), True)
            Catch ex As Exception

            End Try

            Try
                CurrentRow = 0
                ' Clearing goes down column C and stops at the first blank C cell; if C3 and C4
                ' hold text and C5 is blank, rows 3 and 4 are cleared in C through J, and nothing
                ' below row 4 is touched.
                While CStr(DestinationWorksheet.Range("C" & CurrentRow + SheetsShift).Value) <> ""
                    DestinationWorksheet.Range("C" & CurrentRow + SheetsShift).Value = ""
                    DestinationWorksheet.Range("D" & CurrentRow + SheetsShift).Value = ""
                    DestinationWorksheet.Range("E" & CurrentRow + SheetsShift).Value = ""
                    DestinationWorksheet.Range("F" & CurrentRow + SheetsShift).Value = ""
                    DestinationWorksheet.Range("G" & CurrentRow + SheetsShift).Value = ""
                    DestinationWorksheet.Range("H" & CurrentRow + SheetsShift).Value = ""
                    DestinationWorksheet.Range("I" & CurrentRow + SheetsShift).Value = ""
                    DestinationWorksheet.Range("J" & CurrentRow + SheetsShift).Value = ""
                    CurrentRow += 1
                End While

                CurrentRow = 0
                ' Stops one row short of Rows.Count to skip the grid's last row, the empty new-row
                ' entry of a grid that lets users add rows; with 4 rows, entries 0 to 2 go to
                ' worksheet rows 3 to 5, and with 1 row nothing is written.
                For i = 0 To ViewsPerProjectDataGrid.Rows.Count - 2
                    ' FormattedValue writes the cell's display text, so combo or formatted cells
                    ' arrive in Excel as the text the user sees.
                    DestinationWorksheet.Range("C" & CurrentRow + SheetsShift).Value = ViewsPerProjectDataGrid.Rows(i).Cells(0).FormattedValue
                    DestinationWorksheet.Range("D" & CurrentRow + SheetsShift).Value = ViewsPerProjectDataGrid.Rows(i).Cells(1).FormattedValue
                    DestinationWorksheet.Range("E" & CurrentRow + SheetsShift).Value = ViewsPerProjectDataGrid.Rows(i).Cells(2).FormattedValue
                    DestinationWorksheet.Range("F" & CurrentRow + SheetsShift).Value = ViewsPerProjectDataGrid.Rows(i).Cells(3).FormattedValue
                    DestinationWorksheet.Range("G" & CurrentRow + SheetsShift).Value = ViewsPerProjectDataGrid.Rows(i).Cells(4).FormattedValue
                    DestinationWorksheet.Range("H" & CurrentRow + SheetsShift).Value = ViewsPerProjectDataGrid.Rows(i).Cells(5).FormattedValue
                    DestinationWorksheet.Range("I" & CurrentRow + SheetsShift).Value = ViewsPerProjectDataGrid.Rows(i).Cells(6).FormattedValue
                    DestinationWorksheet.Range("J" & CurrentRow + SheetsShift).Value = ViewsPerProjectDataGrid.Rows(i).Cells(7).FormattedValue
                    CurrentRow += 1
                Next

                CurrentRow = 0
                ' Same clear-then-write pattern for columns K through R, with the end found by the
                ' first blank K cell.
                While CStr(DestinationWorksheet.Range("K" & CurrentRow + SheetsShift).Value) <> ""
                    DestinationWorksheet.Range("K" & CurrentRow + SheetsShift).Value = ""
                    DestinationWorksheet.Range("L" & CurrentRow + SheetsShift).Value = ""
                    DestinationWorksheet.Range("M" & CurrentRow + SheetsShift).Value = ""
                    DestinationWorksheet.Range("N" & CurrentRow + SheetsShift).Value = ""
                    DestinationWorksheet.Range("O" & CurrentRow + SheetsShift).Value = ""
                    DestinationWorksheet.Range("P" & CurrentRow + SheetsShift).Value = ""
                    DestinationWorksheet.Range("Q" & CurrentRow + SheetsShift).Value = ""
                    DestinationWorksheet.Range("R" & CurrentRow + SheetsShift).Value = ""
                    CurrentRow += 1
                End While

                CurrentRow = 0
                For i = 0 To ViewsPerLevelDataGrid.Rows.Count - 2
                    DestinationWorksheet.Range("K" & CurrentRow + SheetsShift).Value = ViewsPerLevelDataGrid.Rows(i).Cells(0).FormattedValue
                    DestinationWorksheet.Range("L" & CurrentRow + SheetsShift).Value = ViewsPerLevelDataGrid.Rows(i).Cells(1).FormattedValue
                    DestinationWorksheet.Range("M" & CurrentRow + SheetsShift).Value = ViewsPerLevelDataGrid.Rows(i).Cells(2).FormattedValue
                    DestinationWorksheet.Range("N" & CurrentRow + SheetsShift).Value = ViewsPerLevelDataGrid.Rows(i).Cells(3).FormattedValue
                    DestinationWorksheet.Range("O" & CurrentRow + SheetsShift).Value = ViewsPerLevelDataGrid.Rows(i).Cells(4).FormattedValue
                    DestinationWorksheet.Range("P" & CurrentRow + SheetsShift).Value = ViewsPerLevelDataGrid.Rows(i).Cells(5).FormattedValue
                    DestinationWorksheet.Range("Q" & CurrentRow + SheetsShift).Value = ViewsPerLevelDataGrid.Rows(i).Cells(6).FormattedValue
                    DestinationWorksheet.Range("R" & CurrentRow + SheetsShift).Value = ViewsPerLevelDataGrid.Rows(i).Cells(7).FormattedValue
                    CurrentRow += 1
                Next


            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
            ' The sheet blocks have their own Try, so they are still written when the view blocks
            ' fail; errors in the view blocks show their message.
            Try
                CurrentRow = 0
                ' Clears S and T down to the first blank S cell.
                While CStr(DestinationWorksheet.Range("S" & CurrentRow + SheetsShift).Value) <> ""
                    DestinationWorksheet.Range("S" & CurrentRow + SheetsShift).Value = ""
                    DestinationWorksheet.Range("T" & CurrentRow + SheetsShift).Value = ""
                    CurrentRow += 1
                End While

                CurrentRow = 0
                For i = 0 To SheetsPerProjectDataGrid.Rows.Count - 2
                    ' Uses the raw cell Value rather than the display text used for the view
                    ' grids.
                    DestinationWorksheet.Range("S" & CurrentRow + SheetsShift).Value = SheetsPerProjectDataGrid.Rows(i).Cells(0).Value
                    DestinationWorksheet.Range("T" & CurrentRow + SheetsShift).Value = SheetsPerProjectDataGrid.Rows(i).Cells(1).Value
                    CurrentRow += 1
                Next

                CurrentRow = 0
                ' Clears V and W down to the first blank V cell; column U between the two sheet
                ' blocks is never written.
                While CStr(DestinationWorksheet.Range("V" & CurrentRow + SheetsShift).Value) <> ""
                    DestinationWorksheet.Range("V" & CurrentRow + SheetsShift).Value = ""
                    DestinationWorksheet.Range("W" & CurrentRow + SheetsShift).Value = ""
                    CurrentRow += 1
                End While

                CurrentRow = 0
                For i = 0 To SheetsPerLevelDataGrid.Rows.Count - 2
                    DestinationWorksheet.Range("V" & CurrentRow + SheetsShift).Value = SheetsPerLevelDataGrid.Rows(i).Cells(0).Value
                    DestinationWorksheet.Range("W" & CurrentRow + SheetsShift).Value = SheetsPerLevelDataGrid.Rows(i).Cells(1).Value
                    CurrentRow += 1
                Next

            Catch ex As Exception
                MsgBox(ex.Message)
            End Try

            ' Saves to the path that was opened, then turns screen updating back on before Excel
            ' is handed to ReleaseExcel.
            mExcelWorkbook.Save()
            mExcelApplication.ScreenUpdating = True
            excelStarted = False
            ReleaseExcel(False)
            ' The confirmation is modeless, so the dialog stays usable while it shows; its text
            ' says it will close by itself.
            Dim myMessage As New ModelessMessage("Finished Writing to Excel." & vbNewLine & vbNewLine &
                                                 "Note: This message can be ignored and will automatically close.", "Finished Write to Excel", 0.75, 3)
            myMessage.Show()
        Catch ex As Exception
            ' Catches failures from the steps with no handler of their own, such as building the
            ' FileInfo, opening the workbook, saving or releasing Excel, shows only the
            ' message and releases Excel if it was opened.
            MsgBox(ex.Message)
            If excelStarted Then ReleaseExcel(False)
        End Try


    End Sub

End Class
