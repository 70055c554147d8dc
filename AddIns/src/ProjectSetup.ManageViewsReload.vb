Imports Excel = Microsoft.Office.Interop.Excel

Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.ApplicationServices

Imports Microsoft.Office.Interop

Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form

#Region "Manage Views"
    Private Sub ManageViewsReloadExcelButton_Click(sender As Object, e As EventArgs) Handles ManageViewsReloadExcelButton.Click

        Try

            ' The default workbook lives under the user's Documents folder; CreateDirectory does
            ' nothing if the folder already exists.
            Dim appData As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments)
            Dim SaveDirectory As String = appData + "\RFTools Files\"
            Microsoft.VisualBasic.FileIO.FileSystem.CreateDirectory(SaveDirectory)

            Dim mFileName As String = SaveDirectory + "ManageViews.xlsx"

            If LastUsedViewFilePath <> "" Then
                mFileName = LastUsedViewFilePath

            End If

            Call InitializeExcel(mFileName, True, xlMinimized, True)

            mExcelWorksheet = Nothing
            For Each mWorksheet As Excel.Worksheet In mExcelWorkbook.Worksheets
                If mWorksheet.Name = "Sheet1" Then
                    mExcelWorksheet = mWorksheet

                End If

            Next

            ' If no worksheet object is set yet, the workbook's first worksheet is used.
            If mExcelWorksheet Is Nothing Then
                For Each mWorksheet As Excel.Worksheet In mExcelWorkbook.Worksheets
                    mExcelWorksheet = mWorksheet
                    Exit For
                Next

            End If


            ' Paired with SetDataGridViewsBackToDynamic after the inner Try, so the grid is
            ' restored even when row processing throws.
            Call SetDataGridViewstoStaticTemprorarily()

            Dim mCounter As Integer = 0
            Dim mXLCounter As Integer = 0
            ' Row 1 of the spreadsheet holds headers, so counter 0 reads row 2, counter 1 reads
            ' row 3, and so on.
            Dim Offset As Integer = 2
            Dim SheetCell As String

            Try
                ProgressBottomLabel.Text = "Importing Data.."
                ProgressBarBottom.Maximum = ManageViewsDataGridView.Rows.Count
                ProgressBarBottom.Value = 0
                ProgressBottomLabel.Visible = True
                ProgressBarBottom.Visible = True
                ProgressBottomLabel.Refresh()
                ProgressCancelButton.Visible = True
                ' The import stops at the first row whose column A is empty or cannot be read, so
                ' rows after a blank ID are never imported.
                Do While Not mExcelWorksheet.Range("A" + CStr(mXLCounter + Offset)).Value Is Nothing
                    Dim HeaderID As String
                    HeaderID = ""
                    Try
                        HeaderID = mExcelWorksheet.Range("A" + CStr(mXLCounter + Offset)).Value.ToString
                    Catch ex As Exception
                        Exit Do
                    End Try


                    If HeaderID = "" Then
                        Exit Do
                    End If

                    If Me.HasCancelled = True Then
                        MsgBox("User Cancelled.", vbApplicationModal, "User Cancelled")
                        ProgressCancelButton.Visible = False
                        Exit Do

                    End If

                    ' Grid rows are scanned linearly for each spreadsheet row; the Exit For after
                    ' a match means only the first grid row with that ID is updated.
                    For Each mdgvr As DataGridViewRow In ManageViewsDataGridView.Rows

                        If Me.HasCancelled = True Then
                            ProgressCancelButton.Visible = False
                            Exit For

                        End If

                        If mdgvr.Cells(0).Value.ToString = HeaderID Then
                            ProgressBarBottom.Value = ProgressBarBottom.Value + 1

                            ' Repainting and pumping messages only every fifth match keeps the
                            ' import fast while still letting pending UI messages such as a cancel
                            ' click be processed.
                            If ProgressBarBottom.Value Mod 5 = 0 Then
                                ProgressBarBottom.Refresh()
                                System.Windows.Forms.Application.DoEvents()

                            End If

                            ' Grid cells 1 to 15 map to columns B to P, but cells 5 and 6 are
                            ' skipped, so columns F and G are never read; for example, cell 9
                            ' reads column J.
                            For mCell As Integer = 1 To 15

                                Dim mColumnName As String
                                Select Case mCell
                                    Case 1
                                        mColumnName = "B"
                                    Case 2
                                        mColumnName = "C"
                                    Case 3
                                        mColumnName = "D"
                                    Case 4
                                        mColumnName = "E"
                                    Case 5
                                        Continue For
                                    Case 6
                                        Continue For
                                    Case 7
                                        mColumnName = "H"
                                    Case 8
                                        mColumnName = "I"
                                    Case 9
                                        mColumnName = "J"
                                    Case 10
                                        mColumnName = "K"
                                    Case 11
                                        mColumnName = "L"
                                    Case 12
                                        mColumnName = "M"
                                    Case 13
                                        mColumnName = "N"
                                    Case 14
                                        mColumnName = "O"
                                    Case 15
                                        mColumnName = "P"

                                End Select

                                Dim rCell As DataGridViewCell = mdgvr.Cells(mCell)

                                ' The comparison uses the value as currently displayed, including
                                ' unapplied user edits, so only real differences are flagged.
                                Dim prevValue As String = rCell.EditedFormattedValue
                                Dim newValue As String
                                If mExcelWorksheet.Range(mColumnName + CStr(mXLCounter + Offset)).Value Is Nothing Then
                                    newValue = ""
                                Else
                                    newValue = mExcelWorksheet.Range(mColumnName + CStr(mXLCounter + Offset)).Value.ToString
                                End If

                                ' Spreadsheet booleans arrive in forms such as "TRUE". Normalizing
                                ' them to "True" or "False" lets them compare equal to the grid's
                                ' formatted checkbox values and not show as false changes.
                                If newValue.ToLower = "true" Then newValue = "True"
                                If newValue.ToLower = "false" Then newValue = "False"

                                If prevValue <> newValue Then
                                    rCell.Value = newValue
                                    ' A cell is marked red only if the grid accepted the new text
                                    ' as its displayed value; otherwise its color is reset. Any
                                    ' accepted change also tints the Discard and Apply buttons to
                                    ' show that edits are pending.
                                    If rCell.EditedFormattedValue = newValue Then
                                        rCell.Style.ForeColor = System.Drawing.Color.Red

                                        ManageViewsDiscardButton.BackColor = System.Drawing.Color.LightPink
                                        ManageViewsApplyChangesButton.BackColor = System.Drawing.Color.LightGreen
                                    Else
                                        rCell.Style.ForeColor = System.Drawing.Color.Empty

                                    End If

                                End If


                            Next

                            Exit For

                        End If

                    Next

                    mXLCounter = mXLCounter + 1

                Loop

            Catch ex As Exception
                MsgBox(ex.Message, vbApplicationModal)

            End Try

            SetDataGridViewsBackToDynamic()

            ' Clearing the flag here lets the next reload start uncancelled, whether this one
            ' finished, was cancelled or failed.
            Me.HasCancelled = False
            ProgressBottomLabel.Text = "Idle..."
            ProgressBarBottom.Value = 0
            ProgressBottomLabel.Visible = False
            ProgressBarBottom.Visible = False
            ProgressCancelButton.Visible = False

            ' Excel's screen updating and window visibility are switched back on before the
            ' workbook is closed without saving, and Activate then returns focus to this form.
            mExcelApplication.ScreenUpdating = True

            Dim wnd As Excel.Window

            For Each wnd In mExcelWorkbook.Windows
                wnd.Visible = True

            Next

            Call CloseExcelWithoutSave()
            Activate()

            MsgBox("Finished reloading from Excel." + vbCrLf + vbCrLf +
                    "You must click 'Apply Changes' to affect the Revit model.", vbApplicationModal, "Finished Reload")

        Catch ex As Exception
            MsgBox(ex.Message, vbApplicationModal)
            CloseExcelWithoutSave()

        End Try

    End Sub

    Private Sub ManageViewsReplaceButton_Click(sender As Object, e As EventArgs) Handles ManageViewsReplaceButton.Click

        ' Only the grid is edited here; nothing reaches the model until Apply Changes is used.
        If Me.ManageViewsDataGridView.SelectedCells.Count > 0 Then
            Dim rowsDone As New List(Of Integer)
            For Each selection As DataGridViewCell In ManageViewsDataGridView.SelectedCells
                Dim ReplaceValue As String = ""
                ' Several cells of one row may be selected. Tracking done rows stops a second pass
                ' on the same name; for example, replacing "A" with "AA" would otherwise grow "A1"
                ' to "AA1" and then "AAA1".
                If rowsDone.Contains(selection.RowIndex) Then
                    Continue For

                Else
                    ReplaceValue = ManageViewsDataGridView.Rows(selection.RowIndex).Cells(1).EditedFormattedValue

                    ' With an empty find text no row is changed or marked done.
                    If ManageViewsFindTextBox.Text <> "" Then
                        ' Replace starts at character 1, replaces all occurrences (-1) and ignores
                        ' case, so finding "level" in "Level 1 Plan" with replacement "L" gives "L
                        ' 1 Plan".
                        ManageViewsDataGridView.Rows(selection.RowIndex).Cells(1).Value = Replace(ReplaceValue, ManageViewsFindTextBox.Text, ManageViewsReplaceTextBox.Text, 1, -1, CompareMethod.Text)
                        rowsDone.Add(selection.RowIndex)

                    End If

                End If

            Next

        Else
            MsgBox("Select multiple views above first by click-and-drag, CTRL key, or SHIFT key.", vbApplicationModal, "No Views Selected")
            Exit Sub

        End If

        ' This count is of selected cells, not rows; the no-selection case has already
        ' returned above.
        If Me.ManageViewsDataGridView.SelectedCells.Count < 2 Then
            MsgBox("Select additional rows above to include them in Find/Replace." + vbCrLf + vbCrLf + "Done replacing values on SELECTED rows.  Review changes above and click 'Apply Changes' to apply them to the model.", vbApplicationModal, "Done Replacing Values - VERIFY VIEW SELECTION")

        Else
            MsgBox("Done replacing values on selected rows.  Review changes above and click 'Apply Changes' to apply them to the model.", vbApplicationModal, "Done Replacing Values")

        End If

    End Sub

    Private Sub ManageViewsDeleteButton_Click(sender As Object, e As EventArgs) Handles ManageViewsDeleteButton.Click


        Dim choice As DialogResult = MessageBox.Show("Are you sure you want to delete all selected views?  This will also reset any changes not yet applied.", "Confirm Delete", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)

        ' Only Yes does anything; every other dialog result falls through empty cases.
        Select Case choice
            Case DialogResult.Abort
            Case DialogResult.Cancel
            Case DialogResult.Ignore
            Case DialogResult.No
            Case DialogResult.None
            Case DialogResult.OK
            Case DialogResult.Retry
            Case DialogResult.Yes
                Dim mTrans As New Transaction(Me.MyDoc, "Delete Elements")
                mTrans.Start()

                Dim mDeleteCount As Integer = 0

                Try
                    ' Each element ID is added once even when several cells of its row are
                    ' selected, so no element is deleted twice.
                    Dim mElements As New List(Of ElementId)

                    For Each selection As DataGridViewCell In ManageViewsDataGridView.SelectedCells
                        Dim rowID As String = ""
                        rowID = ManageViewsDataGridView.Rows(selection.RowIndex).Cells(0).EditedFormattedValue

                        If rowID = "" Then
                            Continue For

                        Else
                            ' The ID comes from column 0 as text; a value that is not numeric
                            ' throws, and that ends the whole loop in the outer Catch before any
                            ' element is deleted.
                            Dim mElementID As New ElementId(CType(rowID, Integer))
                            If Not mElements.Contains(mElementID) Then
                                mElements.Add(mElementID)

                            End If

                        End If

                    Next

                    For Each el As ElementId In mElements
                        ' Each delete is tried on its own, so one element that cannot be deleted
                        ' is counted and skipped and the rest still go.
                        Try
                            Me.MyDoc.Delete(el)

                        Catch ex As Exception
                            mDeleteCount = mDeleteCount + 1

                        End Try
                    Next

                Catch ex As Exception
                    MsgBox("Unable to complete delete command: " + ex.Message, vbApplicationModal)

                End Try
                ' The commit runs whether or not the block above threw, so any deletions already
                ' made are kept.
                mTrans.Commit()

                ' Rebuilding the view lists from the model drops deleted rows and, as the
                ' confirmation warns, any unapplied grid edits; the checkbox state is passed
                ' through to the rebuild.
                Call RefreshProjectViewsLists(Me.ManageViewportLocationsCheckBox.Checked)

                If mDeleteCount > 0 Then
                    MsgBox("Completed delete. " + CStr(mDeleteCount) + " element(s) could not be deleted.", vbApplicationModal, "Delete Elements")
                Else
                    MsgBox("Completed delete.", vbApplicationModal, "Delete Elements")
                End If

            Case CType(10, DialogResult) ' TryAgain

        End Select

    End Sub

#End Region

#Region "Manage Sheets"
    Private Sub ManageSheetsDiscardButton_Click(sender As Object, e As EventArgs) Handles ManageSheetsDiscardButton.Click
        ' Reloading the sheet lists from the current model state replaces the grid contents, which
        ' discards any edits not yet applied.
        Call RefreshCurrentSheetsLists()

    End Sub

#End Region


End Class
