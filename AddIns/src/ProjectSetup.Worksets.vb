Imports System.Runtime.InteropServices

Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI


Partial Class ProjectSetup
    Inherits System.Windows.Forms.Form

#Region "Excel Variables"

#End Region

    ''' <summary>
    ''' Walks every grid row inside one transaction. A row with an empty id is created from its red
    ''' cells, and a row with an id renames the matching user workset. The first exception abandons
    ''' the remaining rows and is recorded. The transaction is still committed, so work done before
    ''' the failure is kept, and the recorded messages are listed afterwards.
    ''' </summary>
    Private Sub WorksetsApplyChangesButton_Click(sender As Object, e As EventArgs) Handles WorksetsApplyChangesButton.Click

        '// Collecting Errors
        Dim ErrorFound As New List(Of String)

        '// Definitions
        Dim X As GeneralTools = New GeneralTools

        '// Start Transaction
        Dim TransactionGroup As New Autodesk.Revit.DB.Transaction(MyDoc, "Modify Worksets")
        ' Every create, visibility change and rename below happens inside this single transaction,
        ' which is committed once after the loop.
        TransactionGroup.Start()

        Try

            ProgressBottomLabel.Text = "Applying changes.."
            ' Maximum equals the row count and Value rises by one per row, so the bar is full when
            ' the last row is reached.
            ProgressBarBottom.Maximum = WorksetsDataGridView.Rows.Count : ProgressBarBottom.Value = 0
            ProgressBottomLabel.Visible = True : ProgressBarBottom.Visible = True : ProgressBottomLabel.Refresh()

            '// Loops
            For Each GridRow As DataGridViewRow In WorksetsDataGridView.Rows

                ProgressBarBottom.Value += 1 : ProgressBarBottom.Refresh()

                '// Grab values for reference
                Dim CellValue As String = "" : If Not GridRow.Cells(0).Value Is Nothing Then CellValue = GridRow.Cells(0).Value.ToString

                '// Does Cell value exist? If no then it is a NEW workset.
                If CellValue = "" Then

                    '// Create NEW Worksets
                    Dim NewName As String = ""
                    ' Any red cell in a new row is used as the name. For a row {"", "Structure"}
                    ' with cell 1 red, a workset called Structure is created.
                    For Each DataCell As DataGridViewCell In GridRow.Cells
                        If DataCell.Style.ForeColor = System.Drawing.Color.Red Then
                            NewName = DataCell.Value

                            ' A blank red cell becomes "" and is skipped, so no workset is created
                            ' for it.
                            If NewName Is Nothing Then NewName = ""

                            If NewName = "" Then
                                'Do nothing
                            Else
                                ' If the name already exists, nothing happens. The row keeps its
                                ' empty id and red text, so the next Apply tries it again.
                                If Autodesk.Revit.DB.WorksetTable.IsWorksetNameUnique(MyDoc, NewName) = True Then
                                    Dim NewWorkSet As Autodesk.Revit.DB.Workset = Workset.Create(MyDoc, NewName)
                                    '// Hide by default
                                    Try
                                        ' New worksets are hidden by default. If this step fails,
                                        ' only a message is shown; the workset stays created and
                                        ' the loop goes on.
                                        Dim WSVisibilitySettings As Autodesk.Revit.DB.WorksetDefaultVisibilitySettings = Autodesk.Revit.DB.WorksetDefaultVisibilitySettings.GetWorksetDefaultVisibilitySettings(MyDoc)
                                        WSVisibilitySettings.SetWorksetVisibility(NewWorkSet.Id, False)
                                    Catch ex As Exception
                                        MsgBox(ex.Message, MsgBoxStyle.ApplicationModal + MsgBoxStyle.OkOnly, "Workset Visibility Override Failed")
                                    End Try
                                    ' Storing the new id in column 0 and clearing the red text
                                    ' turns the row into an existing-workset row. A second Apply
                                    ' will then not create it again, and a later name edit goes
                                    ' through the rename branch.
                                    GridRow.Cells(0).Value = NewWorkSet.Id.ToString : GridRow.Cells(0).Style.ForeColor = Nothing : DataCell.Style.ForeColor = Nothing
                                End If
                            End If
                        End If

                    Next

                Else
                    '// RENAMING EXISTING!
                    Dim oldName As String = ""
                    ' Each red cell of an existing row is handled separately by scanning the
                    ' document's worksets for a match.
                    For Each DataCell As DataGridViewCell In GridRow.Cells
                        If DataCell.Style.ForeColor = System.Drawing.Color.Red Then
                            oldName = DataCell.Value

                            If oldName Is Nothing Then oldName = ""
                            ' A fresh collector is built for every red cell, so each edited cell
                            ' scans all worksets again.
                            Dim collector As FilteredWorksetCollector = New FilteredWorksetCollector(MyDoc)
                            For Each existingWorkset As Workset In collector
                                If existingWorkset.Kind = WorksetKind.UserWorkset Then

                                    ' The match compares the workset's Id.ToString against the id
                                    ' text held in column 0, which is the same form written at
                                    ' creation.
                                    If existingWorkset.Id.ToString = CellValue Then
                                        Dim cellNumber As Integer = DataCell.ColumnIndex
                                        ' Only column 1 changes the document. A red cell in any
                                        ' other matched column simply loses its red colour below.
                                        Select Case cellNumber
                                            Case 0
                                                'THIS SHOULD NEVER HAPPEN!
                                            Case 1 '// Name
                                                ' Any exception thrown here jumps to the outer Catch
                                                ' and ends the loop for all remaining rows.
                                                Autodesk.Revit.DB.WorksetTable.RenameWorkset(MyDoc, existingWorkset.Id, oldName)
                                                ' The name read back from the workset replaces the
                                                ' typed text, so the grid shows what the document
                                                ' actually holds.
                                                DoneInitializing = False : DataCell.Value = existingWorkset.Name : DoneInitializing = True
                                        End Select
                                        ' The red text is cleared only when a user workset with
                                        ' this id was found. Otherwise the cell stays marked as
                                        ' pending.
                                        DataCell.Style.ForeColor = Nothing
                                    End If
                                End If
                            Next
                        End If
                    Next
                    '// End of Renaming Existing
                End If

            Next

        Catch ex As Exception
            Dim Er As String = ""
            ' A single error stops processing for every row after it. Only its message is kept for
            ' the error list.
            ErrorFound.Add(ex.Message)
        End Try

        '// Finished!
        ProgressBottomLabel.Text = "Idle..." : ProgressBarBottom.Value = 0
        ProgressBottomLabel.Visible = False : ProgressBarBottom.Visible = False
        ' Clears the highlight colours that flag unapplied changes, which Append sets.
        WorksetsDiscardButton.BackColor = Nothing : WorksetsApplyChangesButton.BackColor = Nothing

        ' The commit runs even after a caught error, so worksets created or renamed before the
        ' failure remain in the document.
        TransactionGroup.Commit()

        Try
            ' Errors are shown one per line in the ErrorViewer list before the final message.
            If ErrorFound.Count > 0 Then
                Dim ErrView As New ErrorViewer
                For Each Err As String In ErrorFound
                    ErrView.CircuitsListBox.Items.Add(Err)
                Next
                ErrView.ShowDialog()
            End If
        Catch ex As Exception
            MsgBox("Unable to display list of errors.")
        End Try

        ' This message appears whether or not errors were listed.
        MsgBox("Done applying changes.", MsgBoxStyle.ApplicationModal + MsgBoxStyle.OkOnly, "Modify Worksets")

    End Sub

    '// Manual Links
    Private Sub WorksetsAppendLinkButton_Click(sender As Object, e As EventArgs) Handles WorksetsAppendLinkButton.Click

        ' Turns each selected cell into a selected whole row, so clicking a single cell still
        ' brings its row into SelectedRows.
        For Each gridCell As DataGridViewCell In WorksetsLinkDataGridView.SelectedCells : WorksetsLinkDataGridView.Rows.Item(gridCell.RowIndex).Selected = True : Next

        For Each gridRow As DataGridViewRow In WorksetsLinkDataGridView.SelectedRows

            ' Column 0 of the link grid holds the candidate name. Rows with no value are skipped.
            If Not gridRow.Cells.Item(0).Value Is Nothing Then
                Dim NewWorkSetName As String = gridRow.Cells.Item(0).Value.ToString

                ' Names already present in the document are skipped without any message.
                If Autodesk.Revit.DB.WorksetTable.IsWorksetNameUnique(MyDoc, NewWorkSetName) = True Then
                    ' The empty id marks the row as new, so Apply will create it.
                    WorksetsDataGridView.Rows.Add(New Object() {"", NewWorkSetName})
                    ' Takes the row second from the end, which is the row just added when the grid
                    ' keeps its trailing new-row entry.
                    Dim gridCellCheck As DataGridViewRow = WorksetsDataGridView.Rows.Item(WorksetsDataGridView.Rows.Count - 2)
                    Dim xx As String = gridCellCheck.Cells.Item(1).Value
                    ' Apply looks for exactly Color.Red, so this marks the name as a pending
                    ' creation.
                    gridCellCheck.Cells.Item(1).Style.ForeColor = System.Drawing.Color.Red

                    '// Formatting : To show unapplied changes!
                    WorksetsDiscardButton.BackColor = System.Drawing.Color.LightPink : WorksetsApplyChangesButton.BackColor = System.Drawing.Color.LightGreen
                End If
            End If

        Next

    End Sub

    '// Export worksets to Excel
    Private Sub WorksetsEditInExcelButton_Click(sender As Object, e As EventArgs) Handles WorksetsEditInExcelButton.Click
        ' Asks for a target path and overwrites it with the embedded template. It then opens the
        ' file in Excel, picks a sheet, clears old rows and writes the grid's id and name columns.
        ' Finally it saves and brings the Excel window forward. Any failure ends the export with a
        ' message box.
        Try
            '// Option To Save Again
            Dim OpenFile As New SaveFileDialog

            '// RFTools Files Folder
            Dim MyDocumentsPath = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
            Dim SaveDirectory As String = MyDocumentsPath & "\RFTools Files\"
            ' Creates the default folder if it is missing. It is left untouched when it already
            ' exists.
            FileIO.FileSystem.CreateDirectory(SaveDirectory)
            Dim InitalDir As String
            ' In VB a Nothing string compares equal to "", so the first export falls back to the
            ' default folder.
            If LastUsedWorksetsFilePath <> "" Then
                InitalDir = ExtractFolderFromPath(LastUsedWorksetsFilePath)
            Else
                InitalDir = SaveDirectory
            End If

            '// Finding original FileName
            If LastUsedWorksetsFilePath <> "" Then
                ' Suggests the previously used file name instead of the default one.
                OpenFile.FileName = ExtractFilename(LastUsedWorksetsFilePath)
            Else
                OpenFile.FileName = "ManageWorksets.xlsx"
            End If
            OpenFile.InitialDirectory = InitalDir
            OpenFile.Filter = "Excel files|*.xls;*.xlsx;*.xlsm|All files (*.*)|*.*"

            Dim RFile As DialogResult = OpenFile.ShowDialog()

            ' Cancelling the dialog skips the whole export.
            If RFile = DialogResult.OK Then

                '// Get filename (Full Path.)
                Dim xlTemplate As String = OpenFile.FileName

                '// To remember the LatsUsedFolder and Shown as Added!
                LastUsedWorksetsFilePath = OpenFile.FileName

                '// ADDING TEMPLATE!
                Try : System.IO.File.WriteAllBytes(xlTemplate, My.Resources.ManageViews) : Catch ex As Exception : End Try
                ' The chosen file has already been overwritten with the embedded template, so
                ' earlier content is replaced. If that write failed, its error was ignored and the
                ' existing file is opened as it was.
                InitializeExcel(xlTemplate, True, xlMinimized, False)

                '// Write Details to Excel - First reset rows.
                For Each xlSheet As Microsoft.Office.Interop.Excel.Worksheet In mExcelWorkbook.Worksheets
                    ' A sheet named "Sheet1" is preferred. The first sheet is used when none has
                    ' that name.
                    If xlSheet.Name = "Sheet1" Then mExcelWorksheet = xlSheet
                Next
                If mExcelWorksheet Is Nothing Then
                    For Each xlSheet As Microsoft.Office.Interop.Excel.Worksheet In mExcelWorkbook.Worksheets : mExcelWorksheet = xlSheet : Exit For : Next
                End If
                mExcelWorksheet.Activate()

                ' Goto with scrolling brings A1 to the top-left corner of the window. Failures
                ' here are ignored.
                Try : mExcelWorksheet.Range("A2").Select() : mExcelApplication.Goto(mExcelWorksheet.Range("A1"), True) : Catch ex As Exception : End Try

                '// Clear rows.
                Dim ErrorReported As Boolean = False
                Dim xlRange As Integer = 0
                Dim xlOffset As Integer = 0
                ' Row 1 holds the headers, and data rows start at row 2.
                Dim StartRow As Integer = 2
                Try
                    xlOffset = 0
                    Try
                        ' Walks down column A from row 2 and clears A:Q of each row until the
                        ' first empty A cell. If A2 through A5 hold values, rows 2 to 5 are
                        ' cleared and the walk stops at A6.
                        While Not mExcelWorksheet.Range("A" & (xlOffset + StartRow)).value Is Nothing
                            Dim DotCell As String = ""
                            If Not mExcelWorksheet.Range("A" & (xlOffset + StartRow)).value Is Nothing Then DotCell = mExcelWorksheet.Range("A" & (xlOffset + StartRow)).value.ToString
                            If DotCell = "" Then Exit While
                            mExcelWorksheet.Range("A" & (xlOffset + StartRow) & ":Q" & (xlOffset + StartRow)).clear()
                            xlOffset += 1
                        End While
                    Catch ex As Exception
                        Dim h As String = ""
                    End Try

                    '// Write to Excel.
                    ProgressBottomLabel.Text = "Exporting Data.." : ProgressBarBottom.Maximum = WorksetsDataGridView.Rows.Count
                    ProgressBottomLabel.Visible = True : ProgressBarBottom.Visible = True : ProgressBottomLabel.Refresh() : ProgressCancelButton.Visible = True
                    '// Using Col A as name... Code can subsequently read the workSet names here for tracking or re-creation of worksets.
                    '// Write Headers
                    mExcelWorksheet.Range("A1").Value = WorksetsDataGridView.Columns(0).HeaderText
                    mExcelWorksheet.Range("B1").Value = WorksetsDataGridView.Columns(1).HeaderText
                    ' Removes header cells beyond column B left over from the template.
                    mExcelWorksheet.Range("C1:Q1").Delete()
                    ProgressBarBottom.Value = 0 '// Resets

                    '// LOOP
                    xlOffset = 0
                    Dim i As Integer = 0
                    While i < WorksetsDataGridView.Rows.Count
                        ' Value is set to i before row i is written, and i stays below Maximum, so
                        ' the value is always in range.
                        ProgressBarBottom.Value = i
                        ' Every other row, pending window messages are processed, which lets a
                        ' click on the cancel button run while the loop is busy.
                        If ProgressBarBottom.Value Mod 2 = 0 Then : ProgressBarBottom.Refresh() : Application.DoEvents() : End If
                        ' Rows already written stay in the sheet, and the workbook is still saved
                        ' below.
                        If HasCancelled = True Then
                            MsgBox("User Cancelled.", MsgBoxStyle.ApplicationModal, "User Cancelled")
                            ProgressCancelButton.Visible = False
                            Exit While
                        End If

                        ' i and xlOffset rise together, so grid row i goes to sheet row i+2; grid
                        ' row 0 lands in A2 and B2. FormattedValue writes the text as displayed.
                        mExcelWorksheet.Range("A" & (xlOffset + StartRow)).Value = WorksetsDataGridView.Rows(i).Cells(0).FormattedValue
                        mExcelWorksheet.Range("B" & (xlOffset + StartRow)).Value = WorksetsDataGridView.Rows(i).Cells(1).FormattedValue

                        '// Counter
                        i += 1
                        xlOffset += 1

                    End While
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try

                '// Finished!
                ProgressBottomLabel.Text = "Idle..." : ProgressBarBottom.Value = 0
                ProgressBottomLabel.Visible = False : ProgressBarBottom.Visible = False
                HasCancelled = False : ProgressCancelButton.Visible = False

                '// Maximise Excel
                Try : mExcelApplication.WindowState = Microsoft.Office.Interop.Excel.XlWindowState.xlMaximized : Catch ex As Exception : End Try

                ' Saves to the chosen path, then restores screen updating and shows every workbook
                ' window so the user can edit.
                mExcelWorkbook.Save()
                mExcelApplication.ScreenUpdating = True
                For Each xlSheet As Microsoft.Office.Interop.Excel.Window In mExcelWorkbook.Windows : xlSheet.Visible = True : Next

                Dim Box As New ModelessMessage("Finished Writing to Excel." & vbCrLf & vbCrLf & "Note: This message can be ignored and will automatically close.", "Finished Write to Excel", 0.75, 3)
                Box.Show()
                Dim MyFIF As New System.IO.FileInfo(xlTemplate)
                ' Looks up a window by the file's name with extension and brings it to the
                ' foreground.
                Dim i2 = FindWindowByTitle(MyFIF.Name)
                SetForegroundWindow(i2)
            End If
        Catch ex As Exception
            ' Errors from the dialog, the template, opening or saving all end up here.
            MsgBox(ex.Message)
            ReleaseExcel(False)
        End Try
    End Sub

End Class
