Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture

Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes the grid's edits to the model in two steps. First it frees any sheet numbers that
    ''' edited rows want to take, in a transaction of its own. Then a second transaction writes
    ''' every red (edited) cell to its sheet, reads the model's value back into the cell and clears
    ''' the red. Sheets owned by another user are listed in an error dialog instead of being
    ''' changed.
    ''' </summary>
    Private Sub ManageSheetsApplyChangesButton_Click(sender As Object, e As EventArgs) Handles ManageSheetsApplyChangesButton.Click
        Dim ErrorMessages As New List(Of String)
        Dim GeneralToolsInstance As New GeneralTools
        Dim NeedToBumpExistingNumbers As Boolean = False
        Dim SheetsToBumpExistingNumbers As New List(Of ElementId)

        'Check if we need to resolve existing sheet numbers
        Dim i As Integer = 0
        ' First step: for each row whose number cell is red, look through the other rows for a
        ' sheet whose saved model number already equals the new value. Example: row 2 is edited to
        ' A101 while row 5's sheet is still A101 in the model, so row 5's sheet is queued.
        For i = 0 To (ManageSheetsDataGridView.RowCount - 1)
            Dim SelectedCell As DataGridViewCell
            Dim SelectedCellFormattedValue As String
            SelectedCell = ManageSheetsDataGridView.Rows(i).Cells(1) 'Sheet number column
            SelectedCellFormattedValue = ManageSheetsDataGridView.Rows(i).Cells(1).Value.ToString
            If SelectedCell.Style.ForeColor = System.Drawing.Color.Red Then
                'Yes look for existing numbers
                Dim j As Integer = 0
                ' Exit For stops at the first other row that matches, so each edited row queues at
                ' most one sheet. Rows whose id cell is empty are passed over.
                For j = 0 To (ManageSheetsDataGridView.RowCount - 1)
                    If j <> i Then 'Don't compare a cell to itself
                        ' Column 0 holds the sheet's element id as text; it is turned back into an
                        ' ElementId and looked up, so the comparison uses the number stored in the
                        ' model, not whatever the grid shows for that row.
                        Dim CompareCellValue As String = ManageSheetsDataGridView.Rows(j).Cells(0).Value.ToString
                        Dim CompareElementID As ElementId
                        Dim CompareElement As ViewSheet
                        If CompareCellValue IsNot Nothing Then
                            If CompareCellValue = "" Then
                                Continue For
                            Else
                                CompareElementID = New ElementId(CInt(CompareCellValue))
                                CompareElement = MyDoc.GetElement(CompareElementID)
                                If CompareElement IsNot Nothing Then
                                    If CompareElement.Parameter(BuiltInParameter.SHEET_NUMBER).AsString = SelectedCellFormattedValue Then
                                        'There is a duplicate sheet existing number
                                        NeedToBumpExistingNumbers = True
                                        SheetsToBumpExistingNumbers.Add(CompareElement.Id)
                                        Exit For
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
            End If
        Next

        ' Queued sheets get "_" appended, so A101 becomes A101_, in a transaction that is
        ' committed before the edits are written. Revit keeps sheet numbers unique, so the edited
        ' sheet could not take A101 while another sheet still held it. A sheet queued by two
        ' edited rows gets two underscores.
        If NeedToBumpExistingNumbers = True Then
            Dim BumpExistingNumbersTransaction As New Transaction(MyDoc, "Reuse Existing Sheet Numbers")
            BumpExistingNumbersTransaction.Start()
            Try
                For Each BumpElementID In SheetsToBumpExistingNumbers
                    Dim BumpSheet As ViewSheet = MyDoc.GetElement(BumpElementID)
                    If BumpSheet IsNot Nothing Then
                        BumpSheet.Parameter(BuiltInParameter.SHEET_NUMBER).Set(BumpSheet.Parameter(BuiltInParameter.SHEET_NUMBER).AsString & "_")
                    End If
                Next
                BumpExistingNumbersTransaction.Commit()
            Catch ex As Exception
                BumpExistingNumbersTransaction.RollBack()
                ErrorMessages.Add("Unable to free existing sheet numbers: " & ex.Message)
            End Try
        End If

        'Apply Table Changes
        Dim SetParametersTransaction As New Transaction(MyDoc, "Set Sheet Parameter Values")
        SetParametersTransaction.Start()

        ' Set when any published cell ends up False after its write; only in that case is the
        ' sheet list reloaded after the commit.
        Dim PublishedTextSetFalse As Boolean = False

        Try
            ' The bar's maximum is the grid's row count and it advances by one per row visited, so
            ' it fills only if the loop reaches the last row.
            ProgressBottomLabel.Text = "Applying changes.."
            ProgressBarBottom.Maximum = ManageSheetsDataGridView.Rows.Count
            ProgressBarBottom.Value = 0
            ProgressBottomLabel.Visible = True
            ProgressBarBottom.Visible = True
            ProgressBottomLabel.Refresh()

            Dim SelectedRevisionElementID As ElementId
            ' Finds the revision whose label "sequence: description" equals the revision combo box
            ' text. Example: sequence 3 with description "Issued for Permit" matches "3: Issued
            ' for Permit". If several match, the last one wins. If none match,
            ' SelectedRevisionElementID stays Nothing and published edits change nothing.
            Dim AllSheetsRevisionIDs As IList(Of ElementId) = Revision.GetAllRevisionIds(MyDoc)
            For Each SheetRevisionID In AllSheetsRevisionIDs
                Dim DocRevision As Revision = MyDoc.GetElement(SheetRevisionID)
                If DocRevision IsNot Nothing Then
                    Dim SheetRevisionSettings As RevisionSettings
                    Dim RevisionNumberingText As String
                    SheetRevisionSettings = RevisionSettings.GetRevisionSettings(MyDoc)
                    If SheetRevisionSettings.RevisionNumbering = RevisionNumbering.PerSheet Then
                        RevisionNumberingText = CStr(DocRevision.SequenceNumber) & ": " & DocRevision.Description
                    Else
                        RevisionNumberingText = CStr(DocRevision.SequenceNumber) & ": " & DocRevision.Description
                    End If
                    If RevisionToManageComboBox.Text = RevisionNumberingText Then
                        SelectedRevisionElementID = DocRevision.Id
                    End If
                End If
            Next

            ' Second step: rows are visited in grid order and each red cell in a row is applied on
            ' its own.
            For Each row As DataGridViewRow In ManageSheetsDataGridView.Rows
                ProgressBarBottom.Value += 1
                ProgressBarBottom.Refresh()
                Dim SheetIdText As String
                If row.Cells(0).Value IsNot Nothing Then
                    SheetIdText = row.Cells(0).Value.ToString
                End If
                If SheetIdText IsNot Nothing Then
                    ' The first row with an empty id cell ends the whole loop, so no rows after it
                    ' are applied.
                    If SheetIdText = "" Then
                        Exit For
                    End If
                    Dim NewValue As String = ""
                    ' Only cells whose fore colour is red count as edited. A Nothing value is
                    ' written as an empty string.
                    For Each MyCell As DataGridViewCell In row.Cells
                        If MyCell.Style.ForeColor = System.Drawing.Color.Red Then
                            NewValue = MyCell.Value
                            If NewValue Is Nothing Then
                                NewValue = ""
                            End If
                            Dim mysheetID As New ElementId(CInt(SheetIdText))
                            Dim mysheet As ViewSheet = MyDoc.GetElement(mysheetID)
                            If mysheet IsNot Nothing Then
                                Try
                                    ' In a workshared model, a sheet checked out by someone else
                                    ' is skipped with one message per sheet; Contains drops
                                    ' repeats caused by several edited cells. Continue For skips
                                    ' only this cell and leaves it red, so it is tried again on
                                    ' the next apply.
                                    If MyDoc.IsWorkshared Then
                                        Dim elementCheckoutStatus As CheckoutStatus = WorksharingUtils.GetCheckoutStatus(MyDoc, mysheetID)
                                        If elementCheckoutStatus = CheckoutStatus.OwnedByOtherUser Then
                                            Dim WorkSharingToolTipInfo As WorksharingTooltipInfo = WorksharingUtils.GetWorksharingTooltipInfo(MyDoc, mysheetID)
                                            Dim errorText As String = "Sheet: " & mysheet.SheetNumber & " is owned by another user and was skipped. Current owner is " & WorkSharingToolTipInfo.Owner
                                            If ErrorMessages.Contains(errorText) = False Then
                                                ErrorMessages.Add(errorText)
                                            End If
                                            Continue For
                                        End If
                                    End If

                                    Select Case MyCell.ColumnIndex
                                        Case 1 'Sheet Number
                                            mysheet.Parameter(BuiltInParameter.SHEET_NUMBER).Set(NewValue)
                                            DoneInitializing = False
                                            MyCell.Value = mysheet.Parameter(BuiltInParameter.SHEET_NUMBER).AsString 'set value in case there was a trailing space added and removed and need to re-sync to show no change
                                            DoneInitializing = True
                                        Case 2 'Sheet Name
                                            mysheet.Name = NewValue
                                            DoneInitializing = False
                                            MyCell.Value = mysheet.Name 'set value in case there was a trailing space added and removed and need to re-sync visually to show no change
                                            DoneInitializing = True
                                        Case 3 'Sheet Collection
                                            ' Starts from the invalid element id, so a name that
                                            ' matches no sheet collection clears the sheet's
                                            ' collection. Matching ignores case and takes the
                                            ' first hit: typing "PERMIT" picks a collection named
                                            ' "Permit".
                                            Dim SheetSetElementIDToUse As New ElementId(-1)
                                            Dim CollectionCollector As New FilteredElementCollector(MyDoc)
                                            Dim CollectionFilter As New ElementClassFilter(GetType(SheetCollection), False)
                                            Dim SheetCollections As ICollection(Of Element) = CollectionCollector.WherePasses(CollectionFilter).ToElements
                                            Dim ListOfCollectionNames As New List(Of String)
                                            For Each CollectionElement In SheetCollections
                                                If CollectionElement.Name.ToLower = NewValue.ToLower Then
                                                    SheetSetElementIDToUse = CollectionElement.Id
                                                    Exit For
                                                End If
                                            Next
                                            mysheet.Parameter(BuiltInParameter.SHEET_SHEETSET).Set(SheetSetElementIDToUse)
                                            DoneInitializing = False
                                            ' The cell is refilled with the parameter's display
                                            ' string, so it shows the name Revit actually stored,
                                            ' or the model's empty value when nothing matched.
                                            MyCell.Value = mysheet.Parameter(BuiltInParameter.SHEET_SHEETSET).AsValueString
                                            DoneInitializing = True
                                        Case 5 'Is Placeholder
                                            ' Only the exact text "True" makes the sheet a
                                            ' placeholder; any other text, including "true" or an
                                            ' empty cell, sets it to 0. The cell is then refilled
                                            ' from the model, so it shows what Revit kept.
                                            If NewValue = "True" Then
                                                mysheet.Parameter(BuiltInParameter.SHEET_IS_PLACEHOLDER).Set(1)
                                            Else
                                                mysheet.Parameter(BuiltInParameter.SHEET_IS_PLACEHOLDER).Set(0)
                                            End If
                                            DoneInitializing = False
                                            If mysheet.Parameter(BuiltInParameter.SHEET_IS_PLACEHOLDER).AsInteger = 1 Then
                                                MyCell.Value = "True"
                                            Else
                                                MyCell.Value = "False"
                                            End If
                                            DoneInitializing = True
                                        Case 7 'Published
                                            ' Adds or removes the chosen revision in the sheet's
                                            ' additional revision list and writes the whole list
                                            ' back. Errors from either write are swallowed here,
                                            ' so a refused change shows up only when the cell is
                                            ' re-read below. With no revision selected, nothing is
                                            ' written but the cell is still re-read.
                                            If SelectedRevisionElementID IsNot Nothing Then
                                                Dim AdditionalRevisionIDs As IList(Of ElementId) = mysheet.GetAdditionalRevisionIds()
                                                If NewValue = "True" Then
                                                    Try
                                                        AdditionalRevisionIDs.Add(SelectedRevisionElementID)
                                                        mysheet.SetAdditionalRevisionIds(AdditionalRevisionIDs)
                                                    Catch ex As Exception
                                                        Dim ErrorMessageVariable As String
                                                        ErrorMessageVariable = ""
                                                    End Try
                                                Else
                                                    Try
                                                        AdditionalRevisionIDs.Remove(SelectedRevisionElementID)
                                                        mysheet.SetAdditionalRevisionIds(AdditionalRevisionIDs)
                                                    Catch ex As Exception
                                                        Dim ErrorMessageVariable As String
                                                        ErrorMessageVariable = ""
                                                    End Try
                                                End If
                                            End If
                                            DoneInitializing = False
                                            ' The cell reflects the model after the write. When
                                            ' the revision is present, the column-5 cell of the
                                            ' same row is also set to "True". When it is absent,
                                            ' the flag for reloading the sheet list is set.
                                            If mysheet.GetAdditionalRevisionIds().Contains(SelectedRevisionElementID) Then
                                                MyCell.Value = "True"
                                                row.Cells(5).Value = "True"
                                            Else
                                                MyCell.Value = "False"
                                                PublishedTextSetFalse = True
                                            End If
                                            DoneInitializing = True
                                        Case 8 'Write Custom Parameter
                                            ' The custom column is written only while it is shown.
                                            ' The combo box text names the parameter to write and
                                            ' to read back into the cell.
                                            If ManageSheetsDataGridView.Columns("ColumnCustom").Visible = True Then
                                                GeneralToolsInstance.WriteElementParameters(mysheet, "Both", True, ComboBoxSheetParams.Text, NewValue, SetParametersTransaction, MyDoc, "BottomLeft")
                                                MyCell.Value = GeneralToolsInstance.GetParameterOrPropertyValue(mysheet, ComboBoxSheetParams.Text, MyDoc, "Either", MyDoc)
                                            End If
                                    End Select
                                    ' Clearing the colour marks the cell as applied. It is reached
                                    ' only when nothing above threw and the sheet was not skipped,
                                    ' so failed cells stay red.
                                    MyCell.Style.ForeColor = System.Drawing.Color.Empty
                                Catch ex As Exception
                                    Dim ErrorMessageVariable As String
                                    ErrorMessageVariable = ""
                                End Try
                            End If
                        End If
                    Next
                End If
            Next
        Catch ex As Exception
            Dim ErrorMessageVariable As String
            ErrorMessageVariable = ""
        End Try
        ' The progress controls are hidden and the button colours reset whether or not the loop
        ' finished.
        ProgressBottomLabel.Text = "Idle..."
        ProgressBarBottom.Value = 0
        ProgressBottomLabel.Visible = False
        ProgressBarBottom.Visible = False

        ManageSheetsDiscardButton.BackColor = Nothing
        ManageSheetsApplyChangesButton.BackColor = Nothing

        ' The commit runs even when the loop above stopped on an exception, so writes made before
        ' the failure are kept.
        SetParametersTransaction.Commit()
        If PublishedTextSetFalse = True Then
            ' The sheet list is reloaded only when a published cell ended up False.
            RefreshCurrentSheetsLists()
        End If

        Try
            ' Errors are shown in a modal list before the closing message; if the list cannot be
            ' shown, a short notice is given instead.
            If ErrorMessages.Count > 0 Then
                Dim ErrorForm As New ErrorViewer
                For Each Errors In ErrorMessages
                    ErrorForm.CircuitsListBox.Items.Add(Errors)
                Next
                ErrorForm.ShowDialog()
            End If
        Catch ex As Exception
            MsgBox("Unable to display list of errors.", MsgBoxStyle.ApplicationModal)
        End Try

        MsgBox("Done setting parameters.", MsgBoxStyle.ApplicationModal, "Modify Sheets")
    End Sub

    ''' <summary>
    ''' Runs find/replace on the name column (2) of every row that has at least one selected cell.
    ''' ChangedRows ensures each row is replaced once, however many of its cells are selected.
    ''' CompareMethod.Text ignores case: finding "level" and replacing with "Floor" turns "LEVEL 1
    ''' PLAN" into "Floor 1 PLAN". Results stay in the grid until Apply Changes.
    ''' </summary>
    Private Sub ManageSheetsReplaceButton_Click(sender As Object, e As EventArgs) Handles ManageSheetsReplaceButton.Click
        If ManageSheetsDataGridView.SelectedCells.Count > 0 Then
            Dim ChangedRows As New List(Of Integer)
            For Each Cell As DataGridViewCell In ManageSheetsDataGridView.SelectedCells
                If ChangedRows.Contains(Cell.RowIndex) Then
                Else
                    Dim CellValue As String = ""
                    ' EditedFormattedValue also includes text still being typed in the cell, so an
                    ' uncommitted edit is replaced too.
                    CellValue = ManageSheetsDataGridView.Rows(Cell.RowIndex).Cells(2).EditedFormattedValue
                    ' With empty find text the row is left unchanged and not recorded, so it is
                    ' checked again for each of its selected cells.
                    If ManageSheetsFindTextBox.Text <> "" Then
                        ManageSheetsDataGridView.Rows(Cell.RowIndex).Cells(2).Value = Replace(CellValue, ManageSheetsFindTextBox.Text, ManageSheetsReplaceTextBox.Text, , , CompareMethod.Text)
                        ChangedRows.Add(Cell.RowIndex)
                    End If
                End If
            Next
        Else
            MsgBox("Select multiple sheets above first by click-and-drag, CTRL key, or SHIFT key.", MsgBoxStyle.ApplicationModal, "No Sheets Selected")
            Exit Sub
        End If
        ' Fewer than two selected cells adds a hint to select more rows.
        If ManageSheetsDataGridView.SelectedCells.Count < 2 Then
            MsgBox("Select additional rows above to include them in Find/Replace." & vbNewLine & vbNewLine & "Done replacing values on SELECTED rows.  Review changes above and click 'Apply Changes' to apply them to the model.", MsgBoxStyle.ApplicationModal, "Done Replacing Values - VERIFY SHEET SELECTION")
        Else
            MsgBox("Done replacing values on selected rows.  Review changes above and click 'Apply Changes' to apply them to the model.", MsgBoxStyle.ApplicationModal, "Done Replacing Values")
        End If
    End Sub

    ''' <summary>
    ''' Deletes the sheets of every row that has a selected cell, after confirmation; only Yes
    ''' proceeds, and No or Cancel do nothing. The grid is reloaded afterwards, which drops any
    ''' edits not yet applied.
    ''' </summary>
    Private Sub ManageSheetsDeleteButton_Click(sender As Object, e As EventArgs) Handles ManageSheetsDeleteButton.Click
        Dim result = MessageBox.Show("Are you sure you want to delete all selected sheets?  This will also reset any changes not yet applied.", "Confirm Delete", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
        If result = DialogResult.Yes Then
            Dim DeleteTransaction As New Transaction(MyDoc, "Delete Elements")
            DeleteTransaction.Start()
            Dim counter As Integer = 0
            Try
                Dim ElementIDList As New List(Of ElementId)
                ' A row with several selected cells yields its id once, because duplicates are
                ' filtered. Rows with an empty id cell are skipped.
                For Each Cell As DataGridViewCell In ManageSheetsDataGridView.SelectedCells
                    Dim CellValue As String = ""
                    CellValue = ManageSheetsDataGridView.Rows(Cell.RowIndex).Cells(0).EditedFormattedValue
                    If CellValue = "" Then Continue For
                    Dim SelectedElementID As New ElementId(CInt(CellValue))
                    If ElementIDList.Contains(SelectedElementID) = False Then
                        ElementIDList.Add(SelectedElementID)
                    End If
                Next
                ' Each id is deleted in its own try, so an element that cannot be deleted does not
                ' stop the rest. The commit keeps every deletion that succeeded.
                For Each MyElementID In ElementIDList
                    Try
                        MyDoc.Delete(MyElementID)
                    Catch ex As Exception
                        counter += 1
                    End Try

                Next
            Catch ex As Exception
                MsgBox("Unable to complete delete command: " & ex.Message, MsgBoxStyle.ApplicationModal)
            End Try
            DeleteTransaction.Commit()
            RefreshCurrentSheetsLists()
            MsgBox("Completed delete." & If(counter > 0, " " & counter & " sheet(s) could not be deleted.", ""), MsgBoxStyle.ApplicationModal, "Delete Elements")
        End If
    End Sub

    ''' <summary>
    ''' Turns the placeholder sheets of selected rows into real sheets. Ids are gathered one per
    ''' row, skipping empty ones, the same way as in delete, then each sheet is converted in its own
    ''' try. An element that is not a sheet, or one that fails to convert, is passed over. The grid
    ''' is reloaded once the single transaction commits.
    ''' </summary>
    Private Sub ManageSheetsConvertPlaceholderButton_Click(sender As Object, e As EventArgs) Handles ManageSheetsConvertPlaceholderButton.Click
        Dim ConvertTransaction As New Transaction(MyDoc, "Delete Elements")
        ConvertTransaction.Start()

        Dim counter As Integer = 0
        Try
            Dim ElementIDList As New List(Of ElementId)
            For Each Cell As DataGridViewCell In ManageSheetsDataGridView.SelectedCells
                Dim CellValue As String = ""
                CellValue = ManageSheetsDataGridView.Rows(Cell.RowIndex).Cells(0).EditedFormattedValue
                If CellValue = "" Then Continue For
                Dim SelectedElementID As New ElementId(CInt(CellValue))
                If ElementIDList.Contains(SelectedElementID) = False Then
                    ElementIDList.Add(SelectedElementID)
                End If
            Next

            'Find proper titleblock to use
            Dim TitleBlockIDtoUse As ElementId
            ' The title block used is the first FamilySymbol in the title block category that the
            ' collector returns, and every converted sheet receives that same one.
            Dim AllSheetsCollector As New FilteredElementCollector(MyDoc)
            Dim sheetfilterCategory = New ElementCategoryFilter(BuiltInCategory.OST_TitleBlocks)
            Dim sheetfilterFamily = New ElementClassFilter(GetType(FamilySymbol))
            Dim sheetFilter = New LogicalAndFilter(sheetfilterCategory, sheetfilterFamily)
            Dim TitleBlocks As ICollection(Of Element) = AllSheetsCollector.WherePasses(sheetFilter).ToElements
            For Each item As FamilySymbol In TitleBlocks
                TitleBlockIDtoUse = item.Id
                Exit For
            Next

            For Each MyElementID In ElementIDList
                Try
                    Dim ElementToConvert As Element = MyDoc.GetElement(MyElementID)
                    ' TryCast gives Nothing for an element that is not a ViewSheet, so such ids
                    ' are skipped without an exception.
                    Dim SheetToConvert As ViewSheet = TryCast(ElementToConvert, ViewSheet)
                    If SheetToConvert IsNot Nothing Then
                        SheetToConvert.ConvertToRealSheet(TitleBlockIDtoUse)
                    End If
                Catch ex As Exception
                    counter += 1
                End Try
            Next
        Catch ex As Exception
            MsgBox("Unable to complete conversion command: " & ex.Message, MsgBoxStyle.ApplicationModal)
        End Try
        ' Committing after the loop keeps every conversion that succeeded, even if others failed.
        ConvertTransaction.Commit()
        RefreshCurrentSheetsLists()
        MsgBox("Completed conversion.", MsgBoxStyle.ApplicationModal, "Convert Placeholder Sheets")
    End Sub

End Class
