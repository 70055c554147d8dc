Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Microsoft.Office.Interop
Imports System.Environment
Imports System.IO

Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form

#Region "Manage Sheets: (to build sheets in bulk)"

    Private Sub ManageSheetsEditInExcelButton_Click(sender As Object, e As EventArgs) Handles ManageSheetsEditInExcelButton.Click
        Try

            Dim SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
            Dim ExportFolderPath As String = GetFolderPath(SpecialFolder.MyDocuments)
            ' The default export folder sits under My Documents. It is created before the dialog
            ' opens, so the dialog can start in it.
            Dim RFToolsFolder As String = ExportFolderPath & "\RFTools Files\"
            Dim DefaultFolder As String

            'Create folders
            FileIO.FileSystem.CreateDirectory(RFToolsFolder)

            ' On later exports, the folder part and the file-name part of the previously saved
            ' path are taken through helper functions.
            If LastUsedSheetFilePath <> "" Then
                DefaultFolder = ExtractFolderFromPath(LastUsedSheetFilePath)
            Else
                DefaultFolder = RFToolsFolder
            End If

            If LastUsedSheetFilePath <> "" Then
                SaveFileDialog1.FileName = ExtractFilename(LastUsedSheetFilePath)
            Else
                SaveFileDialog1.FileName = "ManageSheets.xlsx"
            End If
            SaveFileDialog1.InitialDirectory = DefaultFolder
            SaveFileDialog1.Filter = "Excel files|*.xls;*.xlsx;*.xlsm|All files (*.*)|*.*"

            Dim Result = SaveFileDialog1.ShowDialog()

            'Save Result if Not cancelled
            If Result = System.Windows.Forms.DialogResult.OK Then  ' Test result.
                Dim UserFile As String
                UserFile = SaveFileDialog1.FileName 'path where the file is ( path + name.extension)
                LastUsedSheetFilePath = SaveFileDialog1.FileName


                Try
                    ' The built-in template's bytes are written to the chosen path, replacing any
                    ' file already there. A failed write is ignored, so the steps below open
                    ' whatever file is at that path.
                    IO.File.WriteAllBytes(UserFile, My.Resources.ManageViews)
                Catch ex As Exception

                End Try

                ' The chosen file is opened here. The loops below rely on this call having set
                ' mExcelApplication and mExcelWorkbook.
                InitializeExcel(UserFile, True, xlMinimized, False)

                ' The worksheet named Sheet1 is preferred. If no worksheet has that name, the next
                ' loop takes the first worksheet in the workbook.
                For Each Sheet As Excel.Worksheet In mExcelWorkbook.Worksheets
                    If Sheet.Name = "Sheet1" Then
                        mExcelWorksheet = Sheet
                    End If
                Next

                If mExcelWorksheet Is Nothing Then
                    For Each Sheet As Excel.Worksheet In mExcelWorkbook.Worksheets
                        mExcelWorksheet = Sheet
                        Exit For
                    Next
                End If

                mExcelWorksheet.Activate()
                ' Selecting A2 and scrolling to A1 only affects what the user sees first, so
                ' errors here are ignored.
                Try
                    mExcelWorksheet.Range("A2").Select()
                    mExcelApplication.Goto(mExcelWorksheet.Range("A1"), True)
                Catch ex As Exception

                End Try

                Dim FromIndexRow As Integer = 0
                Dim TotalClearRow As Integer = 0
                ' Row 1 holds headers, so grid row i is written to Excel row i + 2. For example,
                ' grid row 0 goes to row 2.
                Dim rowOffset As Integer = 2                'first row of the data

                Try
                    TotalClearRow = 0
                    Try
                        ' Leftover data rows are cleared by walking down column A from row 2 and
                        ' clearing A:Q on each row until the first empty A cell. For example, if
                        ' A2 to A4 are filled, rows 2 to 4 are cleared, the loop stops at A5, and
                        ' TotalClearRow ends at 3. Any error stops the clearing, but the export
                        ' still goes ahead.
                        While mExcelWorksheet.Range("A" & TotalClearRow + rowOffset).Value IsNot Nothing
                            Dim ExcelKey As String = ""
                            If mExcelWorksheet.Range("A" & TotalClearRow + rowOffset).Value IsNot Nothing Then
                                ExcelKey = mExcelWorksheet.Range("A" & TotalClearRow + rowOffset).Value.ToString
                            End If
                            If ExcelKey = "" Then
                                Exit While
                            End If
                            mExcelWorksheet.Range("A" & TotalClearRow + rowOffset & ":Q" & TotalClearRow + rowOffset).Clear()
                            TotalClearRow = TotalClearRow + 1
                        End While
                    Catch Ex As Exception
                        Dim Message As String = ""
                    End Try

                    ProgressBottomLabel.Text = "Exporting Data.."
                    ' The maximum equals the number of grid rows. The loop sets Value to iRow,
                    ' which runs from 0 to Count - 1, so Value stays in range.
                    ProgressBarBottom.Maximum = ManageSheetsDataGridView.Rows.Count
                    ProgressBottomLabel.Visible = True
                    ProgressBarBottom.Visible = True
                    ProgressBottomLabel.Refresh()

                    ProgressCancelButton.Visible = True

                    ' Write column headers
                    mExcelWorksheet.Range("A1").Value = ManageSheetsDataGridView.Columns(0).HeaderText
                    mExcelWorksheet.Range("B1").Value = ManageSheetsDataGridView.Columns(1).HeaderText
                    mExcelWorksheet.Range("C1").Value = ManageSheetsDataGridView.Columns(2).HeaderText
                    mExcelWorksheet.Range("D1").Value = ManageSheetsDataGridView.Columns(3).HeaderText
                    mExcelWorksheet.Range("E1").Value = ManageSheetsDataGridView.Columns(4).HeaderText
                    mExcelWorksheet.Range("F1").Value = ManageSheetsDataGridView.Columns(5).HeaderText
                    mExcelWorksheet.Range("G1").Value = ManageSheetsDataGridView.Columns(6).HeaderText
                    mExcelWorksheet.Range("H1").Value = ManageSheetsDataGridView.Columns(7).HeaderText

                    ' Column 8 is optional. If it is visible, its header fills I1 and the header
                    ' cells J1:Q1 are deleted. Otherwise I1:Q1 are deleted, so the header row
                    ' always ends at the last exported column.
                    If ManageSheetsDataGridView.Columns(8).Visible Then
                        mExcelWorksheet.Range("I1").Value = ManageSheetsDataGridView.Columns(8).HeaderText
                        mExcelWorksheet.Range("J1:Q1").Delete()
                    Else
                        mExcelWorksheet.Range("I1:Q1").Delete()
                    End If

                    ProgressBarBottom.Value = 0
                    Dim RowCount As Integer = 0
                    Dim iRow As Integer = 0
                    While iRow < ManageSheetsDataGridView.Rows.Count
                        ProgressBarBottom.Value = iRow
                        ' On every fifth row, the bar is repainted and DoEvents lets pending UI
                        ' events run, including a click on the cancel button. Any rows written
                        ' before a cancel stay in the sheet and are saved below.
                        If ProgressBarBottom.Value Mod 5 = 0 Then
                            ProgressBarBottom.Refresh()
                            System.Windows.Forms.Application.DoEvents()
                        End If
                        If HasCancelled = True Then
                            Dim Msg As String = "User Cancelled."
                            MsgBox(Msg, MsgBoxStyle.ApplicationModal, "User Cancelled")
                            ProgressCancelButton.Visible = False
                            Exit While
                        End If
                        Dim ManageSheetsSheetNumber As String
                        ' An empty sheet-number cell becomes an empty string. A non-empty number gets
                        ' a leading apostrophe so Excel stores it as text; for example, 001 stays
                        ' 001 instead of becoming the number 1.
                        If ManageSheetsDataGridView.Rows(iRow).Cells(1).Value Is Nothing Then
                            ManageSheetsSheetNumber = ""
                        Else
                            ManageSheetsSheetNumber = ManageSheetsDataGridView.Rows(iRow).Cells(1).Value.ToString
                        End If
                        If ManageSheetsSheetNumber.Length > 0 Then ManageSheetsSheetNumber = "'" & ManageSheetsSheetNumber
                        'Export Data to Excel
                        mExcelWorksheet.Range("A" & RowCount + rowOffset).Value = ManageSheetsDataGridView.Rows(iRow).Cells(0).FormattedValue
                        mExcelWorksheet.Range("B" & RowCount + rowOffset).Value = ManageSheetsSheetNumber
                        mExcelWorksheet.Range("C" & RowCount + rowOffset).Value = ManageSheetsDataGridView.Rows(iRow).Cells(2).FormattedValue
                        mExcelWorksheet.Range("D" & RowCount + rowOffset).Value = ManageSheetsDataGridView.Rows(iRow).Cells(3).FormattedValue
                        mExcelWorksheet.Range("E" & RowCount + rowOffset).Value = ManageSheetsDataGridView.Rows(iRow).Cells(4).FormattedValue
                        mExcelWorksheet.Range("F" & RowCount + rowOffset).Value = ManageSheetsDataGridView.Rows(iRow).Cells(5).FormattedValue
                        mExcelWorksheet.Range("G" & RowCount + rowOffset).Value = ManageSheetsDataGridView.Rows(iRow).Cells(6).FormattedValue
                        mExcelWorksheet.Range("H" & RowCount + rowOffset).Value = ManageSheetsDataGridView.Rows(iRow).Cells(7).FormattedValue
                        If ManageSheetsDataGridView.Columns(8).Visible Then mExcelWorksheet.Range("I" & RowCount + rowOffset).Value = ManageSheetsDataGridView.Rows(iRow).Cells(8).FormattedValue
                        iRow = iRow + 1
                        RowCount = RowCount + 1

                    End While
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try


                ' The progress controls are hidden and HasCancelled is cleared whether the export
                ' finished, was cancelled, or failed.
                ProgressBottomLabel.Text = "Idle..."
                ProgressBarBottom.Value = 0
                ProgressBottomLabel.Visible = False
                ProgressBarBottom.Visible = False
                HasCancelled = False
                ProgressCancelButton.Visible = False

                Try
                    mExcelApplication.WindowState = Excel.XlWindowState.xlMaximized

                Catch ex As Exception

                End Try
                ' The workbook is saved in place at UserFile. This happens even after a cancel or
                ' after an error was shown in the export block.
                mExcelWorkbook.Save()


                ' Screen updating is turned back on and every window of this workbook is made
                ' visible, so the saved result can be seen.
                mExcelApplication.ScreenUpdating = True
                For Each w As Microsoft.Office.Interop.Excel.Window In mExcelWorkbook.Windows
                    w.Visible = True
                Next


                ' This notice is not modal, so the user can switch to Excel without closing it.
                Dim message2 = New ModelessMessage("Finished Writing to Excel." & vbCrLf & vbCrLf & "Note: This message can be ignored and will automatically close.", "Finished Write to Excel", 0.75, 3)
                message2.Show()

                Dim FileInfo As New FileInfo(UserFile)
                ' Excel's window is found by a title matching the file name, for example
                ' ManageSheets.xlsx, and brought to the front. ReleaseExcel is called only after
                ' the save and the focus change.
                Dim FindTitle As IntPtr = FindWindowByTitle(FileInfo.Name)
                SetForegroundWindow(FindTitle)
                ReleaseExcel(False)

            End If


        Catch ex As Exception
            ' This catch handles errors outside the inner export block, such as failures in the
            ' dialog, the folder setup, opening the workbook, or choosing the worksheet.
            MsgBox(ex.Message)
            Try
                ReleaseExcel(False)
            Catch releaseEx As Exception

            End Try
        End Try
    End Sub

#End Region

End Class
