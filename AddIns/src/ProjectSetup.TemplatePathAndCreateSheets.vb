Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports System.DirectoryServices.AccountManagement
Imports System.Linq
Imports System.Runtime.InteropServices

Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Snapshot of the grid's selected cells, taken on mouse down, mouse up and selection change.
    ''' CurrentCellDirtyStateChanged copies an edit into every cell in it, and CellValueChanged uses
    ''' its size to decide whether to refresh the view list now or later.
    ''' </summary>
    Private selected As DataGridViewSelectedCellCollection
    ''' <summary>
    ''' Rebuilt from the sheets grid each time CreateSheetsFromLists runs.
    ''' </summary>
    Private NewSheetsToCreate As IList(Of SheetInfoToCreate)

    ''' <summary>
    ''' Clearing ThrowException stops an invalid cell value from raising an exception; the bad value
    ''' is simply not accepted.
    ''' </summary>
    Private Sub ViewsPerLevelDataGrid_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles ViewsPerLevelDataGrid.DataError
        e.ThrowException = False
    End Sub

    ''' <summary>
    ''' Ends any open cell edit before the row is selected, so the typed value is committed, and
    ''' puts focus back on the grid.
    ''' </summary>
    Private Sub ViewsPerLevelDataGrid_RowHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles ViewsPerLevelDataGrid.RowHeaderMouseClick
        ViewsPerLevelDataGrid.EndEdit()
        ViewsPerLevelDataGrid.Focus()
    End Sub

    Private Sub ViewsPerLevelDataGrid_RowsRemoved(sender As Object, e As System.Windows.Forms.DataGridViewRowsRemovedEventArgs) Handles ViewsPerLevelDataGrid.RowsRemoved
        ' Refreshes only when no real row is still selected, meaning nothing or only the new-row
        ' entry. While other selected rows remain, for example partway through a multi-row delete,
        ' no refresh runs. Only rows the user removes count (the grid has the focus): when the tab is
        ' first laid out, Mono's grid takes its new-row entry out and back in, and a refresh then
        ' would leave out the last template row.
        If ViewsPerLevelDataGrid.ContainsFocus AndAlso (ViewsPerLevelDataGrid.SelectedRows.Count = 0 OrElse (ViewsPerLevelDataGrid.SelectedRows.Count = 1 AndAlso ViewsPerLevelDataGrid.SelectedRows(0).IsNewRow)) Then
            RefreshViewListFromModifiedTemplate()
        End If
    End Sub

    Private Sub ViewsPerProjectDataGrid_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles ViewsPerProjectDataGrid.CellContentClick

    End Sub

    ''' <summary>
    ''' Puts a clicked cell straight into edit mode so one click starts typing. This is skipped
    ''' during setup, for row-header cells (column index -1), when whole rows are selected, and when
    ''' the grid moves its current cell itself (it does not have the focus), as Mono's grid does on its first
    ''' layout and for each row added before the row's values are in.
    ''' </summary>
    Private Sub ViewsPerProjectDataGrid_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ViewsPerProjectDataGrid.CellEnter
        If DoneInitializing = False Then Exit Sub
        If Not e.ColumnIndex >= 0 Then Exit Sub
        If ViewsPerProjectDataGrid.SelectedRows.Count = 0 And ViewsPerProjectDataGrid.ContainsFocus Then
            ViewsPerProjectDataGrid.BeginEdit(True)
        End If
    End Sub

    ''' <summary>
    ''' Runs the refresh that CellValueChanged put off after an edit across several cells, once the
    ''' user leaves the cell.
    ''' </summary>
    Private Sub ViewsPerProjectDataGrid_CellLeave(sender As Object, e As DataGridViewCellEventArgs) Handles ViewsPerProjectDataGrid.CellLeave
        If NeedsViewsRefreshed = True Then
            RefreshViewListFromModifiedTemplate()
            ViewsPerProjectDataGrid.Focus()
        End If
    End Sub

    Private Sub ViewsPerProjectDataGrid_CellMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles ViewsPerProjectDataGrid.CellMouseDown
        ' A press on a row header (column -1) selects that row and leaves the snapshot unchanged.
        ' Row index -1 is the column header, which is ignored. A press on a real cell snapshots
        ' the selection for the next edit.
        If Not e.ColumnIndex >= 0 Then
            If e.RowIndex >= 0 Then
                ViewsPerProjectDataGrid.Rows(e.RowIndex).Selected = True
            End If
            Exit Sub
        End If
        selected = ViewsPerProjectDataGrid.SelectedCells
    End Sub

    Private Sub ViewsPerProjectDataGrid_CellMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles ViewsPerProjectDataGrid.CellMouseUp
        If Not e.ColumnIndex >= 0 Then Exit Sub
        ' Taken again on release so that a drag selection is captured in full, not only the cell
        ' where the press began.
        selected = ViewsPerProjectDataGrid.SelectedCells
    End Sub

    Private Sub ViewsPerProjectDataGrid_SelectionChanged(sender As Object, e As EventArgs) Handles ViewsPerProjectDataGrid.SelectionChanged
        ' Keeps the snapshot current when the selection moves by keyboard as well as by mouse.
        selected = ViewsPerProjectDataGrid.SelectedCells
    End Sub

    Private Sub ViewsPerProjectDataGrid_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles ViewsPerProjectDataGrid.CellValueChanged
        If DoneInitializing = False Then Exit Sub
        ' With no snapshot or a single selected cell, the view list refreshes at once. With two or
        ' more cells, each copied value raises this event again, so the refresh is put off to
        ' CellLeave. For example, an edit with 4 cells selected writes 4 values, and this avoids 4
        ' refreshes.
        If selected Is Nothing Then
            RefreshViewListFromModifiedTemplate()
            ViewsPerProjectDataGrid.Focus()
        Else
            If selected.Count < 2 Then
                RefreshViewListFromModifiedTemplate()
                ViewsPerProjectDataGrid.Focus()
            Else
                NeedsViewsRefreshed = True
            End If
        End If
    End Sub

    Private Sub ViewsPerProjectDataGrid_ColumnHeadersDefaultCellStyleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ViewsPerProjectDataGrid.ColumnHeadersDefaultCellStyleChanged

    End Sub

    Private Sub ViewsPerProjectDataGrid_CurrentCellDirtyStateChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewsPerProjectDataGrid.CurrentCellDirtyStateChanged
        Try
            ' Applies only when several cells are selected. The value being typed into the current
            ' cell is written into every selected cell that is not read-only, and then the edit is
            ' committed.
            If selected.Count > 1 Then
                Dim dgv As DataGridView = CType(sender, DataGridView)
                Dim cell As DataGridViewCell = dgv.CurrentCell

                If cell.RowIndex < 0 Then Exit Sub
                Dim EditedValue As String
                ' Only a typed value that differs from the stored value is copied. If the user
                ' retypes the same text, EditedValue stays Nothing and no cell is written.
                If dgv.Rows(cell.RowIndex).Cells(cell.ColumnIndex).EditedFormattedValue IsNot Nothing And dgv.Rows(cell.RowIndex).Cells(cell.ColumnIndex).EditedFormattedValue <> dgv.Rows(cell.RowIndex).Cells(cell.ColumnIndex).Value Then
                    EditedValue = dgv.Rows(cell.RowIndex).Cells(cell.ColumnIndex).EditedFormattedValue
                End If

                If EditedValue IsNot Nothing Then

                    ' Uses the row and column positions captured in the snapshot. A cell that
                    ' throws on write is skipped and the loop goes on to the next one.
                    For n As Integer = 0 To selected.Count - 1
                        Try
                            If Not dgv.Rows(selected(n).RowIndex).Cells(selected(n).ColumnIndex).ReadOnly Then
                                dgv.Rows(selected(n).RowIndex).Cells(selected(n).ColumnIndex).Value = EditedValue
                            End If
                        Catch ex As Exception
                            Dim val As String = ""
                            'Just skip copying into that cell
                        Finally

                        End Try
                    Next

                    ' Committing raises CellValueChanged for the current cell; because the
                    ' snapshot has two or more cells, that only flags the refresh that was put
                    ' off.
                    ViewsPerProjectDataGrid.CommitEdit(DataGridViewDataErrorContexts.Commit)
                End If
            End If

        Catch ex As Exception
            Dim val As String = ""
        Finally

        End Try

    End Sub

    Private Sub ViewsPerProjectDataGrid_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles ViewsPerProjectDataGrid.DataError
        e.ThrowException = False
    End Sub

    Private Sub ViewsPerProjectDataGrid_RowHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles ViewsPerProjectDataGrid.RowHeaderMouseClick
        ViewsPerProjectDataGrid.EndEdit()
        ViewsPerProjectDataGrid.Focus()
    End Sub

    Private Sub ViewsPerProjectDataGrid_RowsRemoved(sender As Object, e As System.Windows.Forms.DataGridViewRowsRemovedEventArgs) Handles ViewsPerProjectDataGrid.RowsRemoved

        ' Same rule as the per-level grid: refresh only when the user removed rows and no real row
        ' is still selected, so a multi-row delete refreshes once at its end.
        If ViewsPerProjectDataGrid.ContainsFocus AndAlso (ViewsPerProjectDataGrid.SelectedRows.Count = 0 OrElse (ViewsPerProjectDataGrid.SelectedRows.Count = 1 AndAlso ViewsPerProjectDataGrid.SelectedRows(0).IsNewRow)) Then
        Else
            Exit Sub
        End If
        RefreshViewListFromModifiedTemplate()
    End Sub

    Private Sub ResetButton_Click(sender As Object, e As EventArgs) Handles ResetButton.Click
        ResetTemplatesButtonAction()
    End Sub

    Private Sub ResetTemplatesButtonAction()
        'Code to copy a specified file
        ' get current user's Documents folder (https://msdn.microsoft.com/en-us/library/system.environment.getfolderpath(v=vs.110).aspx)
        Dim strDocFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        ' CreateDirectory from Microsoft.VisualBasic does not fail when the folder already exists,
        ' so this can run every time.
        Dim strTargetPath As String = strDocFolder & "\RFTools Files\"
        Microsoft.VisualBasic.FileIO.FileSystem.CreateDirectory(strTargetPath)

        ' Users in certain Windows domains get a differently named workbook variant; Browse and
        ' UpdateIniWithLatestPath make the same choice.
        If Environment.UserDomainName.ToUpper.Contains("GARNETRA") Or Environment.UserDomainName.ToUpper = "TT" Then
            MyFilePath = strTargetPath & "View And Sheet Creator Data-GARNETRA.xlsx"
        Else
            MyFilePath = strTargetPath & "View And Sheet Creator Data.xlsx"
        End If

        Try
            ' Overwrites the workbook with the embedded default. A file held open elsewhere gets a
            ' request to close it, and any other failure shows the full exception. The reload
            ' below runs either way and reads whatever file is on disk.
            System.IO.File.WriteAllBytes(MyFilePath, My.Resources.View_And_Sheet_Creator_Data)
        Catch ex As Exception
            If ex.Message.Contains("cannot access") Then
                MsgBox("Excel File is in use: '" & MyFilePath & "'." & vbNewLine & vbNewLine & "Please close the current Excel file before overwriting it.", MsgBoxStyle.OkOnly And MsgBoxStyle.ApplicationModal, Title:="File In Use")
            Else
                MsgBox("Failed to create new Excel File: " & MyFilePath & " from template." & vbNewLine & "Error: " & ex.ToString)
            End If
        End Try

        SetupLevelMapper()

        ' Reads the template data first so the grid refreshes at the end work from the reloaded
        ' arrays.
        SetTemplateArraysFromExcel(MyFilePath)
        ' The flag is cleared while the path is recorded and shown, so handlers that check it
        ' ignore these programmatic changes, and it is set again before the refreshes.
        DoneInitializing = False
        UpdateIniWithLatestPath(MyFilePath)
        SelectedTemplateTextBox.Text = MyFilePath
        DoneInitializing = True
        RefreshSheetListFromModifiedTemplate()
        RefreshViewListFromModifiedTemplate()

        MsgBox("Finished Reset.", MsgBoxStyle.ApplicationModal, "Reset to Defaults")
    End Sub

    Private Sub LinkViewsListRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles LinkViewsListRadioButton.CheckedChanged
        If LinkViewsListRadioButton.Checked = True Then
            RefreshViewListFromModifiedTemplate()
        End If
    End Sub

    Private Sub LinkSheetListRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles LinkSheetListRadioButton.CheckedChanged
        If DoneInitializing = False Then Exit Sub
        If LinkSheetListRadioButton.Checked = True Then
            RefreshSheetListFromModifiedTemplate()
        End If
    End Sub

    Private Sub BrowseButton_Click(sender As Object, e As EventArgs) Handles BrowseButton.Click
        BrowseForTemplateAction()
    End Sub

    Private Sub BrowseForTemplateAction()

        'Code to copy a specified file
        ' get current user's Documents folder (https://msdn.microsoft.com/en-us/library/system.environment.getfolderpath(v=vs.110).aspx)
        Dim strDocFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        Dim strTargetPath As String = strDocFolder & "\RFTools Files\"
        Microsoft.VisualBasic.FileIO.FileSystem.CreateDirectory(strTargetPath)
        ' Makes sure the current template path exists before the dialog opens, writing the
        ' embedded default there if it is missing.
        If Dir(MyFilePath) = "" Then
            Try
                System.IO.File.WriteAllBytes(MyFilePath, My.Resources.View_And_Sheet_Creator_Data)
            Catch ex As Exception
                If ex.Message.Contains("cannot access") Then
                    MsgBox("Excel File is in use: '" & MyFilePath & "'." & vbNewLine & vbNewLine & "Please close the current Excel file before overwriting it.", MsgBoxStyle.OkOnly And MsgBoxStyle.ApplicationModal, Title:="File In Use")
                Else
                    MsgBox("Failed to create new Excel File: " & MyFilePath & " from template." & vbNewLine & "Error: " & ex.ToString)
                End If
            End Try
        End If

        Dim fname As String = strTargetPath
        Dim TemplateFileDialog As OpenFileDialog = New OpenFileDialog()
        TemplateFileDialog.InitialDirectory = fname
        TemplateFileDialog.FileName = "View And Sheet Creator Data.xlsx"

        ' Preselects the same file name that Reset writes for this user's domain.
        If Environment.UserDomainName.ToUpper.Contains("GARNETRA") Or Environment.UserDomainName.ToUpper = "TT" Then
            TemplateFileDialog.FileName = "View And Sheet Creator Data-GARNETRA.xlsx"
        Else
            TemplateFileDialog.FileName = "View And Sheet Creator Data.xlsx"
        End If

        ' The first filter entry shows Excel workbooks only; the second shows all files.
        TemplateFileDialog.Filter = "Excel files|*.xls;*.xlsx;*.xlsm|All files (*.*)|*.*"
        Dim results As DialogResult = TemplateFileDialog.ShowDialog()
        If results = System.Windows.Forms.DialogResult.OK Then

            Try
                DoneInitializing = False
                ' The recent-path list is updated before the workbook is loaded, so a file that
                ' then fails to load still appears in the recent list.
                UpdateIniWithLatestPath(TemplateFileDialog.FileName)
                SelectedTemplateTextBox.Text = TemplateFileDialog.FileName
                SelectedTemplateOnViewTabComboBox.Text = TemplateFileDialog.FileName
                DoneInitializing = True
                MyFilePath = SelectedTemplateTextBox.Text

                ' Load order matters: the template arrays are read first, and then both grids are
                ' rebuilt from them.
                SetTemplateArraysFromExcel(SelectedTemplateTextBox.Text)
                RefreshSheetListFromModifiedTemplate()
                RefreshViewListFromModifiedTemplate()
            Catch ex As Exception
                MsgBox("Cannot load Excel File: " & MyFilePath & vbNewLine & "Error: " & ex.ToString)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Keeps up to three recent template paths, newest first, under keys ProjectSetupTemplatePath1
    ''' to 3 in the settings file, then reloads both template combo boxes from that list. A Nothing
    ''' or empty path leaves everything unchanged.
    ''' </summary>
    Private Sub UpdateIniWithLatestPath(NewPath As String, Optional SetValueToBox As Boolean = True)
        If NewPath Is Nothing Then Exit Sub
        If NewPath = "" Then Exit Sub
        Dim strDocFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        Dim strTargetPath As String = strDocFolder & "\RFTools Files\"
        Microsoft.VisualBasic.FileIO.FileSystem.CreateDirectory(strTargetPath)

        Dim Value1 As String = ""
        Dim Value2 As String = ""
        Dim Value3 As String = ""

        Dim IniFile As String = strTargetPath & "RFSettings.ini"
        Dim MyFilePath As String
        If Environment.UserDomainName.ToUpper.Contains("GARNETRA") Or Environment.UserDomainName.ToUpper = "TT" Then
            MyFilePath = strTargetPath & "View And Sheet Creator Data-GARNETRA.xlsx"
        Else
            MyFilePath = strTargetPath & "View And Sheet Creator Data.xlsx"
        End If

        Try

            ' Reads the three stored paths so the new path can be placed at the front of them.
            If System.IO.File.Exists(IniFile) Then
                Value1 = FileRoutines.ReadValueFromIni("ProjectSetupTemplatePath1", IniFile)
                Value2 = FileRoutines.ReadValueFromIni("ProjectSetupTemplatePath2", IniFile)
                Value3 = FileRoutines.ReadValueFromIni("ProjectSetupTemplatePath3", IniFile)

                ' Example: the file holds A, B, C. NewPath B gives B, A, C and is written as 1=B,
                ' 2=A, 3=C. NewPath D gives D, A, B, C; the loop stops after three entries, so C
                ' is dropped. List.Contains compares strings case-sensitively, so two paths that
                ' differ only in case are both kept.
                Dim listOfPaths As New List(Of String)
                listOfPaths.Add(NewPath)
                If Not listOfPaths.Contains(Value1) And Value1 <> "" Then listOfPaths.Add(Value1)
                If Not listOfPaths.Contains(Value2) And Value2 <> "" Then listOfPaths.Add(Value2)
                If Not listOfPaths.Contains(Value3) And Value3 <> "" Then listOfPaths.Add(Value3)
                Dim i As Integer = 1
                For Each path In listOfPaths
                    If i > 3 Then Exit For
                    FileRoutines.WriteorCreateValueAndIni(IniFile, "ProjectSetupTemplatePath" & i, path)
                    i += 1
                Next
            Else
                'if it doesn't exist, then lets write to it
                FileRoutines.WriteorCreateValueAndIni(IniFile, "ProjectSetupTemplatePath1", NewPath)
            End If

            'Now Load the three values back in comboboxes


            Dim RecentTemplateList As List(Of String) = GetRecentTemplatesListFromIni()

            ' Saves and restores the caller's flag so clearing and refilling the boxes does not
            ' trigger handlers, and a caller that had already cleared the flag keeps it cleared.
            Dim orig As Boolean = DoneInitializing
            DoneInitializing = False
            SelectedTemplateTextBox.Items.Clear()
            SelectedTemplateOnViewTabComboBox.Items.Clear()
            For Each sValue In RecentTemplateList
                SelectedTemplateTextBox.Items.Add(sValue)
                SelectedTemplateOnViewTabComboBox.Items.Add(sValue)
            Next
            ' When SetValueToBox is False, the lists are refilled but the displayed path is not
            ' set here.
            If SetValueToBox Then
                SelectedTemplateTextBox.Text = NewPath
                SelectedTemplateOnViewTabComboBox.Text = NewPath
            End If
            DoneInitializing = orig

        Catch ex As Exception
            ' Any failure reading or writing the settings file is swallowed, and the recent list
            ' may then be left unchanged.
            Dim val As String = ""
        End Try
    End Sub

    Private Sub CreateViewsSheetsButton_Click(sender As Object, e As EventArgs) Handles CreateViewsSheetsButton.Click
        ' Creates the sheets, then calls RefreshCurrentSheetsLists.
        CreateSheetsFromLists()
        RefreshCurrentSheetsLists()
    End Sub

    ''' <summary>
    ''' Creates one sheet per grid row, reading the number from column 0 and the name from column 1.
    ''' One outer transaction covers the batch, and each sheet runs in its own SubTransaction, so a
    ''' sheet that fails is rolled back alone and the other sheets are kept.
    ''' </summary>
    Private Sub CreateSheetsFromLists()
        ProgressBarBottom.Value = 0

        ' Started before anything else and committed at the very end, after the outer Catch, so
        ' the sheets that succeeded are saved even when some sheets failed.
        Dim AutoTransaction As Transaction = New Transaction(MyDoc, "Create Sheets")
        AutoTransaction.Start()

        'fill sheets decided to be created list with those in sheetstocreate
        NewSheetsToCreate = New List(Of SheetInfoToCreate)
        Try
            Try
                Dim i As Integer = 0
                ' Stops one short of Rows.Count, so the grid's last row is never read; with 3
                ' sheet rows plus the new-row entry, i runs from 0 to 2.
                While i < SheetsToCreateDataGrid.Rows.Count - 1

                    Dim SheetInfo As SheetInfoToCreate
                    SheetInfo.Number = SheetsToCreateDataGrid.Rows(i).Cells(0).Value
                    SheetInfo.Name = SheetsToCreateDataGrid.Rows(i).Cells(1).Value

                    NewSheetsToCreate.Add(SheetInfo)

                    i += 1
                End While
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try

            Dim GlobalErrorOutput As Boolean = False
            Dim GlobalMessageOuput As String = ""
            ' These flags make each title-block warning appear once per run instead of once per
            ' sheet.
            Dim DefaultTitleBlockUsed As Boolean = False
            Dim NoTitleBlocksPresent As Boolean = False

            ProgressBottomLabel.Text = "Creating Sheets ..."
            ' One progress step per sheet; each step is counted whether or not that sheet was
            ' created.
            ProgressBarBottom.Maximum = NewSheetsToCreate.Count
            ProgressBottomLabel.Visible = True
            ProgressBarBottom.Visible = True
            ProgressBottomLabel.Refresh()

            For i As Integer = 0 To NewSheetsToCreate.Count - 1
                Dim ModelObject As Autodesk.Revit.DB.FamilySymbol = Nothing
                Dim TitleBlockWanted As String = TitleBlockComboBox.Text

                Dim collector5 As New FilteredElementCollector(MyDoc)
                Dim TitleblockCategoryFilter As ElementCategoryFilter = New ElementCategoryFilter(BuiltInCategory.OST_TitleBlocks)
                Dim FamilySymbolClassFilter As New ElementClassFilter(GetType(FamilySymbol))
                Dim TitleBlockTypeFilter As LogicalAndFilter = New LogicalAndFilter(TitleblockCategoryFilter, FamilySymbolClassFilter)
                ' Collects title-block types (family symbols in the title-block category) rather
                ' than placed title blocks, giving the candidates for the new sheets.
                Dim AllTitleBlockList As ICollection(Of Element) = collector5.WherePasses(TitleBlockTypeFilter).ToElements()

                ' An empty combo box skips the name match and goes straight to the
                ' first-title-block fallback below.
                If String.IsNullOrEmpty(TitleBlockWanted) Then
                    'Do Nothing
                    'Posting this empty 'do nothing' block here to show missing stuff goes to the else
                Else
                    'Check if Selected Title Block Exists In Model
                    For Each TitleblockinModel As FamilySymbol In AllTitleBlockList
                        ' Matches "Family: Type" ignoring case. For example, family "A1 Sheet"
                        ' with type "Standard" becomes "A1 SHEET: STANDARD", which matches the
                        ' text "a1 sheet: standard".
                        Dim ItemCatName As String = UCase(TitleblockinModel.Family.Name & ": " & TitleblockinModel.Name)
                        If UCase(TitleBlockWanted) = ItemCatName Then
                            ModelObject = TitleblockinModel
                            Exit For
                        End If
                    Next
                End If

                ' Fallback: the first title block the collector returns is used, with a warning
                ' shown once. With no title blocks, ModelObject stays Nothing, and
                ' ViewSheet.Create then throws inside the Try, so that sheet is rolled back and
                ' listed as not created.
                If ModelObject Is Nothing Then
                    'Code to take first title block and use it if not specified by user
                    If AllTitleBlockList.Count = 0 And NoTitleBlocksPresent = False Then
                        MsgBox("There are no title blocks found in the project.")
                        NoTitleBlocksPresent = True
                    End If

                    For Each TitleBlockinModel As FamilySymbol In AllTitleBlockList
                        ModelObject = TitleBlockinModel
                        If DefaultTitleBlockUsed = False Then
                            MsgBox("A Valid Titleblock Name was not listed.  Using project title block '" & TitleBlockinModel.Name & "'.")
                            DefaultTitleBlockUsed = True
                        End If
                        Exit For
                    Next
                End If


                Dim SubTransaction As SubTransaction = New SubTransaction(MyDoc)
                SubTransaction.Start()

                Try
                    Dim NewSheet As ViewSheet
                    ' Placeholder sheets need no title block, so ModelObject is not used on this
                    ' path.
                    If PlaceHoldersOnlyCheckBox.Checked Then
                        NewSheet = ViewSheet.CreatePlaceholder(MyDoc)
                    Else
                        NewSheet = ViewSheet.Create(MyDoc, ModelObject.Id)
                    End If
                    ' Name and number are set after creation. If Revit rejects them, for example
                    ' because the sheet number is already in use, the SubTransaction rolls back
                    ' and removes the new unnamed sheet.
                    NewSheet.Name = NewSheetsToCreate.Item(i).Name
                    NewSheet.SheetNumber = NewSheetsToCreate.Item(i).Number
                    SubTransaction.Commit()
                Catch ex As Exception
                    GlobalErrorOutput = True
                    GlobalMessageOuput = GlobalMessageOuput & vbNewLine & "Sheet " & NewSheetsToCreate(i).Number
                    SubTransaction.RollBack()
                End Try

                ProgressBarBottom.Value = ProgressBarBottom.Value + 1
                ProgressBarBottom.Refresh()

            Next
            ' Lists the number of every sheet that was rolled back, one per line.
            If GlobalErrorOutput = True Then MsgBox("The following sheets were not created because they either already exist or not enough information was supplied: " & vbNewLine & GlobalMessageOuput, MsgBoxStyle.ApplicationModal, Title:="Sheet Creation")
            MsgBox("Done creating new sheets.", MsgBoxStyle.ApplicationModal, Title:="Sheet Creation")
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        ' Hides and resets the progress controls before the batch is committed.
        ProgressBottomLabel.Text = "Idle..."
        ProgressBarBottom.Value = 0
        ProgressBottomLabel.Visible = False
        ProgressBarBottom.Visible = False
        ' Commits all the sheets that were created in this run.
        AutoTransaction.Commit()

    End Sub

End Class
