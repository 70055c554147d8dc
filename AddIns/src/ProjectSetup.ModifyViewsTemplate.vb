Imports Autodesk.Revit.DB
Imports System.IO
Imports System.Net.WebClient
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports Autodesk.Revit.UI
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop.Word
Imports Microsoft.Win32
Imports System.Windows.Forms
Imports System.Net.WebRequestMethods
Imports System.DirectoryServices.AccountManagement
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Enum
Imports System.Runtime.CompilerServices

Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Exports the form's view templates, per-project and per-level view rows and per-project and
    ''' per-level sheet rows into one worksheet of a workbook the user picks in a save dialog. A
    ''' picked file that does not exist yet is first written from the embedded workbook resource.
    ''' The chosen path is then stored through UpdateIniWithLatestPath, the text box and MyFilePath.
    ''' InitializeExcel runs before any worksheet access, and the code after it works through
    ''' mExcelWorkbook and mExcelApplication. Each block clears its old rows down to the first blank
    ''' key cell, writes the grid rows in their place, and the workbook is saved before
    ''' ReleaseExcel(False) ends the session.
    ''' </summary>
    Private Sub ModifyViewsExcelTemplateButton_Click(sender As Object, e As EventArgs) Handles ModifyViewsExcelTemplateButton.Click
        Dim ExcelOpened As Boolean = False
        Try
            ' The current path in the text box only seeds the dialog's starting folder and file
            ' name; nothing is read from it here.
            Dim MyFileInfo As New FileInfo(SelectedTemplateTextBox.Text)

            Dim CurrentProjectDirectory As String = MyFileInfo.DirectoryName
            Dim DialogFileSaver As New System.Windows.Forms.SaveFileDialog With {
            .InitialDirectory = CurrentProjectDirectory,
            .FileName = MyFileInfo.Name,
            .Filter = "Excel files|*.xls;*.xlsx;*.xlsm|All files (*.*)|*.*"
        }
            ' Show the SaveFileDialog and get the DialogResult from the user
            Dim DialogLocationResult As DialogResult = DialogFileSaver.ShowDialog
            ' Cancelling the dialog returns before Excel is touched, so the workbook and the
            ' stored path stay unchanged.
            If DialogLocationResult = DialogResult.OK Then
                Try
                    ' An existing workbook is kept as it is, so only the rows cleared below are
                    ' replaced; a new file gets the full embedded template.
                    If System.IO.File.Exists(DialogFileSaver.FileName) Then
                    Else
                        Try
                            System.IO.File.WriteAllBytes(DialogFileSaver.FileName, My.Resources.View_And_Sheet_Creator_Data)
                        Catch ex As Exception
                            ' The in-use case is recognised only by the exception text containing
                            ' "cannot access"; any other failure shows the full exception. In both
                            ' cases the method returns and the path is not stored.
                            If ex.Message.Contains("cannot access") Then
                                MsgBox("Excel File is in use: '" & DialogFileSaver.FileName & "'." & vbCrLf & vbCrLf & "Please close the current Excel file before overwriting it.", MsgBoxStyle.ApplicationModal, "File In Use")
                            Else
                                MsgBox("Failed to create new Excel File: " & DialogFileSaver.FileName & " from template." & vbCrLf & "Error: " & ex.ToString, MsgBoxStyle.ApplicationModal)
                            End If
                            Return
                        End Try
                    End If

                    ' DoneInitializing is False only while the ini entry and the text box are
                    ' updated, and is True again before Excel is opened.
                    DoneInitializing = False
                    UpdateIniWithLatestPath(DialogFileSaver.FileName, True)
                    SelectedTemplateTextBox.Text = DialogFileSaver.FileName
                    DoneInitializing = True
                    MyFilePath = SelectedTemplateTextBox.Text
                Catch ex As Exception
                    MsgBox("Cannot load Excel File: " & MyFilePath & vbCrLf & "Error: " & ex.ToString, MsgBoxStyle.ApplicationModal)
                End Try
            Else
                Return
            End If


            ' The path comes back from the text box, which at this point holds the dialog's file
            ' name.
            Dim FullPath As String = SelectedTemplateTextBox.Text

            InitializeExcel(FullPath, True, xlMaximized, False)
            ExcelOpened = True

            Dim ExcelSheet As Microsoft.Office.Interop.Excel.Worksheet = Nothing
            ' Worksheet names are unique in a workbook, so at most one sheet matches "Sheet2".
            For Each WorkSheet As Microsoft.Office.Interop.Excel.Worksheet In mExcelWorkbook.Worksheets
                If WorkSheet.Name = "Sheet2" Then ExcelSheet = WorkSheet
            Next

            ' With no "Sheet2" in the workbook, the first worksheet in the collection is used
            ' instead.
            If ExcelSheet Is Nothing Then
                For Each WorkSheet As Microsoft.Office.Interop.Excel.Worksheet In mExcelWorkbook.Worksheets
                    ExcelSheet = WorkSheet
                    Exit For
                Next
            End If

            Dim ii As Integer = Nothing
            Dim iii As Integer = 5
            Dim vStartingRow As Integer = 3
            Dim FirstColumn As String = "K"
            Dim SecondColumn As String = "C"
            ' The sheet is activated because Range.Select in the next block only works on the
            ' active sheet.
            ExcelSheet.Activate()


            'Clean existing data
            Try


                ' Goto with scroll True brings C1 to the top-left of the window; any failure here
                ' is ignored, since it only affects the view.
                ExcelSheet.Range("C3").Select()
                mExcelApplication.Goto(ExcelSheet.Range("C1"), True)

            Catch ex As Exception
            End Try

            Try

                Try

                    ' Column A is cleared from row 2 down, stopping at the first blank cell, and
                    ' covers at most 91 rows (A2 to A92). For example, with A2 to A5 filled, four
                    ' cells are cleared and the loop jumps out at A6. An empty cell reads as
                    ' Nothing, which compares equal to "" in this test.
                    For ii = 0 To 90 Step 1

                        If ExcelSheet.Range("A" & (ii + 2)).Value = "" Then
                            GoTo ExitForNamed
                        End If

                        ExcelSheet.Range("A" & (ii + 2)).Value = ""

                    Next

ExitForNamed:

                    ii = 0
                    ' Template names are written one per row starting at A2, in the list's order.
                    For Each CurrentViewTemplate In CurrentListOfViewTemplates
                        Dim MyValue As String = CurrentViewTemplate
                        ExcelSheet.Range("A" & (ii + 2)).Value = MyValue
                        ii = ii + 1
                    Next
                Catch ex As Exception
                    ' An error in the template block is swallowed here, so the view blocks below
                    ' still run.
                    Dim MyError As String = ""
                End Try

                ' Rows from 3 down are cleared across C to J for as long as column C is non-blank,
                ' up to 10,000 rows; K to R are cleared separately.
                For ii = 0 To 9999 Step 1

                    If ExcelSheet.Range(SecondColumn & (ii + vStartingRow)).Value = "" Then
                        GoTo ExitForSecondColumn
                    End If

                    ExcelSheet.Range(SecondColumn & (ii + vStartingRow)).Value = ""
                    ExcelSheet.Range("D" & (ii + vStartingRow)).Value = ""
                    ExcelSheet.Range("E" & (ii + vStartingRow)).Value = ""
                    ExcelSheet.Range("F" & (ii + vStartingRow)).Value = "" '2001 1 Parameter Names
                    ExcelSheet.Range("G" & (ii + vStartingRow)).Value = "" '2001 1 Parameter Values
                    ExcelSheet.Range("H" & (ii + vStartingRow)).Value = "" '2001 2 Parameter Names
                    ExcelSheet.Range("I" & (ii + vStartingRow)).Value = "" '2001 2 Parameter Values
                    ExcelSheet.Range("J" & (ii + vStartingRow)).Value = "" '2001 3 Parameter Names

                Next
ExitForSecondColumn:

                ' Count - 2 leaves out the grid's last row, the new-row placeholder. For example,
                ' with four rows shown, ii runs 0 to 2 and sheet rows 3 to 5 are filled. An empty
                ' grid gives an upper bound below zero, so nothing is written. FormattedValue
                ' writes each cell's display text.
                For ii = 0 To ViewsPerProjectDataGrid.Rows.Count - 2 Step 1
                    ExcelSheet.Range("D" & (ii + vStartingRow)).Value = ViewsPerProjectDataGrid.Rows(ii).Cells(1).FormattedValue
                    ExcelSheet.Range("E" & (ii + vStartingRow)).Value = ViewsPerProjectDataGrid.Rows(ii).Cells(2).FormattedValue
                    ExcelSheet.Range("F" & (ii + vStartingRow)).Value = ViewsPerProjectDataGrid.Rows(ii).Cells(3).FormattedValue '2001 1 Parameter Names
                    ExcelSheet.Range("G" & (ii + vStartingRow)).Value = ViewsPerProjectDataGrid.Rows(ii).Cells(4).FormattedValue '2001 1 Parameter Values
                    ExcelSheet.Range("H" & (ii + vStartingRow)).Value = ViewsPerProjectDataGrid.Rows(ii).Cells(5).FormattedValue '2001 2 Parameter Names
                    ExcelSheet.Range("I" & (ii + vStartingRow)).Value = ViewsPerProjectDataGrid.Rows(ii).Cells(6).FormattedValue '2001 2 Parameter Values
                    ExcelSheet.Range("J" & (ii + vStartingRow)).Value = ViewsPerProjectDataGrid.Rows(ii).Cells(7).FormattedValue '2001 3 Parameter Names
                    ' Cell 0 goes to column C, the key column that the clearing loop above tests.
                    ExcelSheet.Range(SecondColumn & (ii + vStartingRow)).Value = ViewsPerProjectDataGrid.Rows(ii).Cells(0).FormattedValue '2001 Orientation
                Next

                ' The per-level block uses the same layout shifted to K through R, with K as the
                ' key column tested for blank.
                For ii = 0 To 9999 Step 1

                    If ExcelSheet.Range(FirstColumn & (ii + vStartingRow)).Value = "" Then
                        GoTo ExitForFirstColumn
                    End If

                    ExcelSheet.Range(FirstColumn & (ii + vStartingRow)).Value = ""
                    ExcelSheet.Range("L" & (ii + vStartingRow)).Value = ""
                    ExcelSheet.Range("M" & (ii + vStartingRow)).Value = ""
                    ExcelSheet.Range("N" & (ii + vStartingRow)).Value = ""
                    ExcelSheet.Range("O" & (ii + vStartingRow)).Value = ""
                    ExcelSheet.Range("P" & (ii + vStartingRow)).Value = ""
                    ExcelSheet.Range("Q" & (ii + vStartingRow)).Value = ""
                    ExcelSheet.Range("R" & (ii + vStartingRow)).Value = ""

                Next
ExitForFirstColumn:

                ' This loop shares its Try with the per-project loops, so an error in any of them
                ' skips everything after it in that block.
                For ii = 0 To ViewsPerLevelDataGrid.Rows.Count - 2 Step 1
                    ExcelSheet.Range("L" & (ii + vStartingRow)).Value = ViewsPerLevelDataGrid.Rows(ii).Cells(1).FormattedValue
                    ExcelSheet.Range("M" & (ii + vStartingRow)).Value = ViewsPerLevelDataGrid.Rows(ii).Cells(2).FormattedValue
                    ExcelSheet.Range("N" & (ii + vStartingRow)).Value = ViewsPerLevelDataGrid.Rows(ii).Cells(3).FormattedValue
                    ExcelSheet.Range("O" & (ii + vStartingRow)).Value = ViewsPerLevelDataGrid.Rows(ii).Cells(4).FormattedValue
                    ExcelSheet.Range("P" & (ii + vStartingRow)).Value = ViewsPerLevelDataGrid.Rows(ii).Cells(5).FormattedValue
                    ExcelSheet.Range("Q" & (ii + vStartingRow)).Value = ViewsPerLevelDataGrid.Rows(ii).Cells(6).FormattedValue
                    ExcelSheet.Range("R" & (ii + vStartingRow)).Value = ViewsPerLevelDataGrid.Rows(ii).Cells(7).FormattedValue
                    ExcelSheet.Range(FirstColumn & (ii + vStartingRow)).Value = ViewsPerLevelDataGrid.Rows(ii).Cells(0).FormattedValue
                Next
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try


            Try

                ' The sheet blocks have their own Try, so they run even if the view blocks failed,
                ' and their errors are shown in a message box.
                For ii = 0 To 9999 Step 1

                    If CStr(ExcelSheet.Range("S" & (ii + vStartingRow)).Value) = "" Then
                        GoTo ExitForPerProjectSheetsSecondColumn
                    End If

                    ExcelSheet.Range("S" & (ii + vStartingRow)).Value = ""
                    ExcelSheet.Range("T" & (ii + vStartingRow)).Value = ""

                Next
ExitForPerProjectSheetsSecondColumn:

                ' Unlike the view grids, the sheet grids write each cell's raw Value rather than
                ' its formatted text; cell 0 goes to S and cell 1 to T.
                For ii = 0 To SheetsPerProjectDataGrid.Rows.Count - 2 Step 1
                    ExcelSheet.Range("T" & (ii + vStartingRow)).Value = SheetsPerProjectDataGrid.Rows(ii).Cells(1).Value
                    ExcelSheet.Range("S" & (ii + vStartingRow)).Value = SheetsPerProjectDataGrid.Rows(ii).Cells(0).Value
                Next

                ' Per-level sheets go to V and W, keyed on V; column U is neither cleared nor
                ' written.
                For ii = 0 To 9999 Step 1

                    If CStr(ExcelSheet.Range("V" & (ii + vStartingRow)).Value) = "" Then
                        GoTo ExitForPerLevelSheetsSecondColumn
                    End If

                    ExcelSheet.Range("V" & (ii + vStartingRow)).Value = ""
                    ExcelSheet.Range("W" & (ii + vStartingRow)).Value = ""

                Next
ExitForPerLevelSheetsSecondColumn:

                For ii = 0 To SheetsPerLevelDataGrid.Rows.Count - 2 Step 1
                    ExcelSheet.Range("W" & (ii + vStartingRow)).Value = SheetsPerLevelDataGrid.Rows(ii).Cells(1).Value
                    ExcelSheet.Range("V" & (ii + vStartingRow)).Value = SheetsPerLevelDataGrid.Rows(ii).Cells(0).Value
                Next

            Catch ex As Exception
                MsgBox(ex.Message)
            End Try


            ' Save runs after both blocks even if either one ended early, so partly written data
            ' is saved as well.
            mExcelWorkbook.Save()
            mExcelApplication.ScreenUpdating = True
            ExcelOpened = False
            ReleaseExcel(False)
            Dim ExternalMessage As New ModelessMessage("Finished Writing to Excel." & vbCrLf & vbCrLf & "Note: This message can be ignored and will automatically close.", "Finished Write to Excel", 0.75, 3)
            ExternalMessage.Show()
        Catch ex As Exception
            ' The outer handler shows the exception message and, once Excel is open, releases
            ' it; the save above is skipped.
            MsgBox(ex.Message)
            If ExcelOpened Then ReleaseExcel(False)
        End Try
    End Sub


End Class
