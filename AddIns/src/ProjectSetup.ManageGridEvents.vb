Imports System.IO
Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Snapshot of the sheets grid selection, used the same way as selected but for the sheets
    ''' grid.
    ''' </summary>
    Private selectedSheetcells As DataGridViewSelectedCellCollection

    Private Sub ReloadRoomsFromExcelButton_Click(sender As Object, e As EventArgs) Handles ReloadRoomsFromExcelButton.Click
        Try

            '' read the rooms to place from Excel
            Dim docDir As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
            ' The spreadsheet always comes from a fixed folder under the user's Documents.
            ' CreateDirectory does nothing if the folder already exists, so a first run still gets
            ' a valid path.
            Dim folderPath As String = docDir + "\RFTools Files" + "\"
            FileIO.FileSystem.CreateDirectory(folderPath)
            Dim FilePath As String
            FilePath = folderPath + "RoomsToCreate.xlsx"


            ' The flag is lowered only while the grid is emptied, so guarded handlers ignore the
            ' row removals.
            DoneInitializing = False

            UnplacedRoomsDataGrid.Rows.Clear()

            DoneInitializing = True

            Dim objWorksheet As Object = Nothing
            InitializeExcel(FilePath, True, xlMinimized, True)

            ' Iterate through all worksheets
            For Each aWorksheet As Object In mExcelWorkbook.Worksheets
                If aWorksheet.Name = "Sheet1" Then
                    objWorksheet = aWorksheet
                End If
            Next
            mExcelWorksheet = objWorksheet
            ' If no worksheet has been set yet, the first worksheet in the workbook is used and
            ' the loop stops after one pass.
            If mExcelWorksheet Is Nothing Then
                For Each firstWorksheet As Object In mExcelWorkbook.Worksheets
                    ' Set the worksheet to work with
                    mExcelWorksheet = firstWorksheet
                    Exit For
                Next
            End If

            Dim Count As Integer = 0
            Dim RoomsToCreate As SheetInfoToCreate
            Dim RoomRowCount As Integer = 0
            ' Data starts on row 2, so on the first pass the cells read are A2 and B2. When
            ' RoomRowCount is 3, the cells read are A5 and B5.
            Dim HeaderSkipCount As Integer = 2
            Try
                ' The loop goes on while either the number or the name cell holds a value. A room
                ' with only a number or only a name is still added, and the first row with both
                ' cells empty ends the list.
                Do While (mExcelWorksheet.Range("A" & RoomRowCount + HeaderSkipCount).Value IsNot Nothing Or mExcelWorksheet.Range("B" & RoomRowCount + HeaderSkipCount).Value IsNot Nothing)
                    Dim RoomNumber As String = ""
                    If mExcelWorksheet.Range("A" & RoomRowCount + HeaderSkipCount).Value IsNot Nothing Then RoomNumber = mExcelWorksheet.Range("A" & RoomRowCount + HeaderSkipCount).Value.ToString
                    Dim RoomName As String = ""
                    If mExcelWorksheet.Range("B" & RoomRowCount + HeaderSkipCount).Value IsNot Nothing Then RoomName = mExcelWorksheet.Range("B" & RoomRowCount + HeaderSkipCount).Value.ToString

                    ' Cells that hold a value whose text is empty also end the list, even though
                    ' the While test let them through.
                    If (RoomNumber = "") And (RoomName = "") Then
                        '' blank cells end the list
                        Exit Do
                    End If

                    ' The raw cell values are stored, not the strings built above. RoomsToCreate
                    ' is reused, and both fields are overwritten on every pass before the row is
                    ' added.
                    RoomsToCreate.Number = mExcelWorksheet.Range("A" & RoomRowCount + HeaderSkipCount).Value
                    RoomsToCreate.Name = mExcelWorksheet.Range("B" & RoomRowCount + HeaderSkipCount).Value

                    ''Add to list to be transferred to grid view
                    UnplacedRoomsDataGrid.Rows.Add({RoomsToCreate.Number, RoomsToCreate.Name})

                    RoomRowCount = RoomRowCount + 1
                Loop
            Catch ex As Exception
                ' A read error shows the message but falls through, so screen updating is restored
                ' and Excel is still closed.
                MsgBox(ex.Message)
            End Try

            ' Screen updating is turned back on and every workbook window is made visible before
            ' Excel is closed without saving. The form is then reactivated so it comes back to the
            ' front.
            mExcelApplication.ScreenUpdating = True

            Dim s
            For Each s In mExcelWorkbook.Windows
                s.Visible = True
            Next
            CloseExcelWithoutSave()
            Me.Activate()
            MsgBox("Finished reloading from Excel.", , "Finished Reload")
        Catch ex As Exception
            MsgBox(ex.Message)
            Try
                CloseExcelWithoutSave()
            Catch
            End Try
        End Try

    End Sub
    Private Sub SelectedTemplateTextBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SelectedTemplateTextBox.SelectedIndexChanged
        ' Switching templates runs only after initialization. The template arrays are loaded from
        ' the chosen workbook first, because both list refreshes that follow depend on them.
        If DoneInitializing Then
            MyFilePath = SelectedTemplateTextBox.Text
            SetTemplateArraysFromExcel(SelectedTemplateTextBox.Text)
            RefreshSheetListFromModifiedTemplate()
            RefreshViewListFromModifiedTemplate()
            ' The flag is lowered while the view-tab combo box is set to the same template. Any
            ' handler guarded by it then ignores the change instead of reloading the template a
            ' second time.
            DoneInitializing = False
            SelectedTemplateOnViewTabComboBox.Text = SelectedTemplateTextBox.Text
            UpdateIniWithLatestPath(MyFilePath, True)
            DoneInitializing = True
        End If
    End Sub

    Private Sub ManageViewsDataGridView_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles ManageViewsDataGridView.CellContentClick

    End Sub

    Private Sub ManageViewsDataGridView_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles ManageViewsDataGridView.CellEnter
        If Not DoneInitializing Then Exit Sub

        ' A single cell with no whole row selected goes straight into edit mode, so one click
        ' starts typing. Multi-cell selections are left as selections so the multi-cell copy can
        ' use them.
        If ManageViewsDataGridView.SelectedRows.Count = 0 And ManageViewsDataGridView.SelectedCells.Count = 1 Then ManageViewsDataGridView.BeginEdit(True)

    End Sub

    Private Sub ManageViewsDataGridView_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles ManageViewsDataGridView.CellMouseDown
        selected = ManageViewsDataGridView.SelectedCells
    End Sub

    Private Sub ManageViewsDataGridView_CellMouseUp(sender As Object, e As DataGridViewCellMouseEventArgs) Handles ManageViewsDataGridView.CellMouseUp
        selected = ManageViewsDataGridView.SelectedCells
    End Sub

    Private Sub ManageViewsDataGridView_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles ManageViewsDataGridView.CellValueChanged
        ' Any committed change turns the cell text red and tints the discard and apply buttons.
        ' These colours are how the form shows that the views grid has unsaved edits.
        If DoneInitializing Then
            Dim c As DataGridViewCell
            c = ManageViewsDataGridView.Rows(e.RowIndex).Cells(e.ColumnIndex)
            If c IsNot Nothing Then
                c.Style.ForeColor = Color.Red
                ManageViewsDiscardButton.BackColor = Color.LightPink
                ManageViewsApplyChangesButton.BackColor = Color.LightGreen
            End If

        End If

    End Sub

    ''' <summary>
    ''' Runs when the current cell becomes dirty while more than one cell is selected. For example,
    ''' with four cells of one column selected, typing "A" in the current cell writes "A" into all
    ''' four editable cells and marks them red.
    ''' </summary>
    Private Sub ManageViewsDataGridView_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles ManageViewsDataGridView.CurrentCellDirtyStateChanged
        Try
            ' If no selection has been stored yet, reading Count fails and the outer Try
            ' ends the handler without copying anything.
            If selected.Count > 1 Then
                Dim dgv As DataGridView = CType(sender, DataGridView)
                Dim cell As DataGridViewCell = dgv.CurrentCell
                If cell.RowIndex >= 0 Then
                    Dim newval As String = Nothing
                    ' A value is copied only when the edited text differs from the stored value.
                    ' This stops the event raised after CommitEdit from copying again.
                    If dgv.Rows(cell.RowIndex).Cells(cell.ColumnIndex).EditedFormattedValue IsNot Nothing And dgv.Rows(cell.RowIndex).Cells(cell.ColumnIndex).EditedFormattedValue <> dgv.Rows(cell.RowIndex).Cells(cell.ColumnIndex).Value Then newval = dgv.Rows(cell.RowIndex).Cells(cell.ColumnIndex).EditedFormattedValue
                    If newval IsNot Nothing Then
                        For i = 0 To selected.Count - 1
                            Try
                                ' Read-only cells inside the selection are skipped. A failure on
                                ' one cell is caught so the remaining cells are still written.
                                If dgv.Rows(selected(i).RowIndex).Cells(selected(i).ColumnIndex).ReadOnly = False Then

                                    dgv.Rows(selected(i).RowIndex).Cells(selected(i).ColumnIndex).Value = newval
                                    dgv.Rows(selected(i).RowIndex).Cells(selected(i).ColumnIndex).Style.ForeColor = Color.Red
                                    ManageViewsDiscardButton.BackColor = Color.LightPink
                                    ManageViewsApplyChangesButton.BackColor = Color.LightGreen

                                End If
                            Catch ex As Exception
                                Dim Myexception As String = ""
                            End Try
                        Next
                        ' Committing pushes the edit into the current cell and clears its dirty
                        ' state. A further change then raises this event again.
                        Me.ManageViewsDataGridView.CommitEdit(DataGridViewDataErrorContexts.Commit)
                    End If
                End If
            End If
        Catch ex As Exception
            Dim Myexception As String = ""
        End Try



    End Sub

    Private Sub ManageViewsDataGridView_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles ManageViewsDataGridView.DataError
        ' Conversion errors from typed values are not rethrown by the grid, so a bad entry does
        ' not bring up the default error dialog.
        e.ThrowException = False
    End Sub

    Private Sub ManageViewsDataGridView_RowHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles ManageViewsDataGridView.RowHeaderMouseClick
        ' Clicking a row header ends any cell edit in progress and returns focus to the grid
        ' before the row becomes selected.
        Me.ManageViewsDataGridView.EndEdit()
        Me.ManageViewsDataGridView.Focus()

    End Sub

    Private Sub ManageSheetsDataGridView_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles ManageSheetsDataGridView.CellContentClick

    End Sub
    Private Sub ManageSheetsDataGridView_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles ManageSheetsDataGridView.CellEnter
        If Not DoneInitializing Then Exit Sub

        ' Same single-click editing rule as the views grid, applied to the sheets grid.
        If ManageSheetsDataGridView.SelectedRows.Count = 0 And ManageSheetsDataGridView.SelectedCells.Count = 1 Then ManageSheetsDataGridView.BeginEdit(True)

    End Sub
    Private Sub ManageSheetsDataGridView_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles ManageSheetsDataGridView.CellMouseDown
        selectedSheetcells = ManageSheetsDataGridView.SelectedCells
    End Sub

    Private Sub ManageSheetsDataGridView_CellMouseUp(sender As Object, e As DataGridViewCellMouseEventArgs) Handles ManageSheetsDataGridView.CellMouseUp
        selectedSheetcells = ManageSheetsDataGridView.SelectedCells
    End Sub

    Private Sub ManageSheetsDataGridView_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles ManageSheetsDataGridView.CellValueChanged
        If DoneInitializing Then
            ' Negative indices belong to header cells, which are not flagged as edits.
            If e.RowIndex >= 0 And e.ColumnIndex >= 0 Then
                Dim c As DataGridViewCell
                c = ManageSheetsDataGridView.Rows(e.RowIndex).Cells(e.ColumnIndex)
                If c IsNot Nothing Then
                    c.Style.ForeColor = Color.Red
                    ManageSheetsDiscardButton.BackColor = Color.LightPink
                    ManageSheetsApplyChangesButton.BackColor = Color.LightGreen
                End If
            End If
        End If
    End Sub

    Private Sub ManageSheetsDataGridView_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles ManageSheetsDataGridView.CurrentCellDirtyStateChanged
        Try
            ' Works like the views grid handler, but uses the sheets selection snapshot and tints
            ' the sheets buttons.
            If selectedSheetcells.Count > 1 Then
                Dim dgv As DataGridView = CType(sender, DataGridView)
                Dim cell As DataGridViewCell = dgv.CurrentCell
                If cell.RowIndex >= 0 Then
                    Dim newval As String = Nothing
                    If dgv.Rows(cell.RowIndex).Cells(cell.ColumnIndex).EditedFormattedValue IsNot Nothing And dgv.Rows(cell.RowIndex).Cells(cell.ColumnIndex).EditedFormattedValue <> dgv.Rows(cell.RowIndex).Cells(cell.ColumnIndex).Value Then newval = dgv.Rows(cell.RowIndex).Cells(cell.ColumnIndex).EditedFormattedValue
                    If newval IsNot Nothing Then
                        For i = 0 To selectedSheetcells.Count - 1
                            Try
                                If dgv.Rows(selectedSheetcells(i).RowIndex).Cells(selectedSheetcells(i).ColumnIndex).ReadOnly = False Then

                                    dgv.Rows(selectedSheetcells(i).RowIndex).Cells(selectedSheetcells(i).ColumnIndex).Value = newval
                                    dgv.Rows(selectedSheetcells(i).RowIndex).Cells(selectedSheetcells(i).ColumnIndex).Style.ForeColor = Color.Red
                                    ManageSheetsDiscardButton.BackColor = Color.LightPink
                                    ManageSheetsApplyChangesButton.BackColor = Color.LightGreen

                                End If
                            Catch ex As Exception
                                Dim Myexception As String = ""
                            End Try
                        Next
                        Me.ManageSheetsDataGridView.CommitEdit(DataGridViewDataErrorContexts.Commit)

                    End If
                End If
            End If
        Catch ex As Exception
            Dim Myexception As String = ""
        End Try

    End Sub

    Private Sub ManageSheetsDataGridView_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles ManageSheetsDataGridView.DataError
        e.ThrowException = False
    End Sub
    Private Sub ManageSheetsDataGridView_RowHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles ManageSheetsDataGridView.RowHeaderMouseClick
        Me.ManageSheetsDataGridView.EndEdit()
        Me.ManageSheetsDataGridView.Focus()

    End Sub

    Private Sub ManageViewsDiscardButton_Click(sender As Object, e As EventArgs) Handles ManageViewsDiscardButton.Click
        ' Rebuilds the view lists through RefreshProjectViewsLists, which replaces the grid's
        ' edits. The checkbox state is passed so the linked viewport layout is kept.
        RefreshProjectViewsLists(ManageViewportLocationsCheckBox.Checked)

    End Sub

    Private Sub ManageViewportLocationsCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles ManageViewportLocationsCheckBox.CheckedChanged
        If Not DoneInitializing Then Exit Sub

        Dim dpiX As Double = 1
        Dim dpiY As Double = 1
        ' Create a Graphics object to get the DPI scaling
        Using formGraphics As Graphics = Me.CreateGraphics()
            Dim graphicsDpiX As Double = formGraphics.DpiX
            Dim graphicsDpiY As Double = formGraphics.DpiX
            If graphicsDpiX > 96 Or graphicsDpiY > 96 Then
                dpiX = graphicsDpiX / 96
                dpiY = graphicsDpiY / 96
                '' don't have to scale the form because it already is. Just need original numbers to handle
                ' the coordinate conversion factors.

            End If
        End Using

        RefreshProjectViewsLists(ManageViewportLocationsCheckBox.Checked)

        ' The compute button is shown only while linked viewport locations are hidden.
        If ManageViewportLocationsCheckBox.Checked = True Then
            ComputeSelectedButton.Visible = False
        Else
            ComputeSelectedButton.Visible = True

        End If

    End Sub

    ''' <summary>
    ''' Sizes the views grid for the DPI scale and shows or hides the linked viewport controls
    ''' together. The scale is DpiX divided by 96 and is applied only above 96 DPI. At 192 DPI the
    ''' factor is 2, so the grid width becomes the form width minus 1324 when shown, or minus 614
    ''' when hidden.
    ''' </summary>
    Private Sub ToggleShowLinkedViewLocations(ShouldShow As Boolean)
        Dim dpiX As Double = 1
        Dim dpiY As Double = 1
        ' Create a Graphics object to get the DPI scaling
        Using formGraphics As Graphics = Me.CreateGraphics()
            Dim graphicsDpiX As Double = formGraphics.DpiX
            Dim graphicsDpiY As Double = formGraphics.DpiX
            If graphicsDpiX > 96 Or graphicsDpiY > 96 Then
                dpiX = graphicsDpiX / 96
                dpiY = graphicsDpiY / 96
                '' don't have to scale the form because it already is. Just need original numbers to handle
                ' the coordinate conversion factors.

            End If
        End Using

        If ShouldShow Then
            ' The linked views list is refreshed only when it is about to be shown.
            RefreshLinkedViewsLists(ShouldShow)

            ManageViewsDataGridView.Width = Me.Width - 662 * dpiX

        Else
            ManageViewsDataGridView.Width = Me.Width - 307 * dpiX
        End If
        LinkedViewportsDataGridView.Visible = ShouldShow
        LinkedViewportsLabel.Visible = ShouldShow
        ManageViewsPasteXYButton.Visible = ShouldShow
        ManageviewspasteLabel.Visible = ShouldShow
    End Sub

    Private Sub ManageViewsPasteXYButton_Click(sender As Object, e As EventArgs) Handles ManageViewsPasteXYButton.Click

        ' These fallback column positions are used when no column named ManageViewsGridViewportX
        ' exists. When that column exists, Y is taken as the next column to its right, and the
        ' name column stays at 9 either way.
        Dim ManageViewsGridNameColumnIndex As Integer = 9
        Dim PasteXColumnIndex As Integer = 10
        Dim PasteYColumnIndex As Integer = 11

        Dim aColumn As DataGridViewColumn = ManageViewsDataGridView.Columns("ManageViewsGridViewportX")
        If aColumn IsNot Nothing Then
            PasteXColumnIndex = aColumn.Index
            PasteYColumnIndex = PasteXColumnIndex + 1
        End If

        Dim NameToWrite As String = ""
        Dim XToWrite As Double = 0
        Dim YToWrite As Double = 0

        ' Only the first selected row of the linked grid is used, with cells 3, 4 and 5 giving the
        ' name, X and Y.
        If LinkedViewportsDataGridView.SelectedRows.Count > 0 Then
            NameToWrite = LinkedViewportsDataGridView.SelectedRows(0).Cells(3).Value
            XToWrite = LinkedViewportsDataGridView.SelectedRows(0).Cells(4).Value
            YToWrite = LinkedViewportsDataGridView.SelectedRows(0).Cells(5).Value
        Else
            MsgBox("Please select a linked viewport to copy values.", , "No Linked Viewport Selected")
            Exit Sub
        End If

        ' Each row that holds any selected cell gets the same name, X and Y, marked red. If
        ' several cells in one row are selected, that row is simply written again with the same
        ' values.
        For Each selectedCell As DataGridViewCell In ManageViewsDataGridView.SelectedCells
            ManageViewsDataGridView.Rows(selectedCell.RowIndex).Cells(ManageViewsGridNameColumnIndex).Value = NameToWrite
            ManageViewsDataGridView.Rows(selectedCell.RowIndex).Cells(ManageViewsGridNameColumnIndex).Style.ForeColor = Color.Red

            ManageViewsDataGridView.Rows(selectedCell.RowIndex).Cells(PasteXColumnIndex).Value = XToWrite
            ManageViewsDataGridView.Rows(selectedCell.RowIndex).Cells(PasteXColumnIndex).Style.ForeColor = Color.Red

            ManageViewsDataGridView.Rows(selectedCell.RowIndex).Cells(PasteYColumnIndex).Value = YToWrite
            ManageViewsDataGridView.Rows(selectedCell.RowIndex).Cells(PasteYColumnIndex).Style.ForeColor = Color.Red
        Next
        MsgBox("Done copying values.", , "Copy Values")

    End Sub


End Class
