Imports Autodesk.Revit.DB
Imports System.IO

Partial Public Class DraftXL
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' For each selected row whose source workbook exists, redraws the link, stamps the current
    ''' date and writes the row back to the project file. It then reloads the grid, restores the
    ''' selection and shows a self-closing notice.
    ''' </summary>
    Private Sub UpdateSelectedButton_Click(sender As Object, e As EventArgs) Handles UpdateSelectedButton.Click
        If DataGridView1.CurrentCell Is Nothing Then
            ' With no current cell there is nothing to refresh, so the method returns before
            ' touching any file.
            MsgBox("No item to update has been selected.", vbApplicationModal, "No item is selected")
            Exit Sub
        End If

        ' The row index is kept because RefreshDataGridWithProjectFiles rebuilds the rows, so the
        ' selection has to be restored by position afterwards.
        Dim CurrentCellNum As Integer = DataGridView1.CurrentCell.RowIndex

        'Make sure every row with a selected cell is selected
        For Each selectedrow As DataGridViewCell In DataGridView1.SelectedCells
            DataGridView1.Rows(selectedrow.RowIndex).Selected = True
        Next
        ' Cancel is active only for the length of this run, and it is disabled again after the
        ' loop.
        CancelButton.Enabled = True

        Dim DraftXLFilePath As String = GetDraftXLFilePath()

        'Now, loop through each selected row and adjust the file
        For Each row As DataGridViewRow In Me.DataGridView1.SelectedRows
            'load the one line from the data grid row
            Dim OneDataGridRow As DraftXLProjectFile = GetDraftXLProjectFileFromSelectedDataGridRow(row)

            'Get the full path to the Source file
            Dim SourceFilePath As String = OneDataGridRow.Source
            ' Expands the stored %UserProfile% token only for the existence check and the drawing.
            ' For example, "%UserProfile%\Docs\a.xlsx" becomes "<profile folder>\Docs\a.xlsx". The
            ' Source field itself keeps the token, so the line written below stays in token form.
            If OneDataGridRow.Source.StartsWith("%UserProfile%") Then
                Dim UserProfilePath As String = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)
                SourceFilePath = OneDataGridRow.Source.Replace("%UserProfile%", UserProfilePath)
            End If

            'Check that the Excel file exists
            If Not File.Exists(SourceFilePath) Then
                ' A missing workbook is reported and skipped. Other selected rows are still
                ' processed, and the skipped row keeps its old date.
                MsgBox("File does not exist: " & SourceFilePath, vbApplicationModal, "Missing File")
                Continue For
            End If

            'run the actual operations
            RunDrawingCommandsFromDXLFile(OneDataGridRow)


            'update the date
            OneDataGridRow.DateUpdated = ConvertDateToConcatenatedString(Date.Now)

            'Save the changes back to the text file
            Dim NewLine As String = OneDataGridRow.Source & vbTab & OneDataGridRow.Range & vbTab & OneDataGridRow.RevitView & vbTab &
                                    OneDataGridRow.CADFile & vbTab & OneDataGridRow.DateUpdated & vbTab &
                                    OneDataGridRow.FontBaseSize & vbTab & OneDataGridRow.FontNumerator & vbTab &
                                    OneDataGridRow.FontDenominator & vbTab & OneDataGridRow.FontUnits & vbTab &
                                    OneDataGridRow.CellWidthScale & vbTab & OneDataGridRow.CellHeightScale & vbTab &
                                    OneDataGridRow.TextboxWidthScale & vbTab & OneDataGridRow.ViewFactorScale & vbTab &
                                    OneDataGridRow.LineStyleThin & vbTab & OneDataGridRow.LineStyleMedium & vbTab &
                                    OneDataGridRow.LineStyleThick & vbTab & OneDataGridRow.UseShading & vbTab &
                                    OneDataGridRow.UseColors & vbTab & vbTab & vbTab & vbTab & vbTab
            ' The line holds the 18 link values in grid order, followed by five tab characters. It
            ' uses the same layout as ApplyChangesButton_Click, and the helper either adds the
            ' line or replaces the matching one in the project file.
            AddOrReplaceLineInTextFile(DraftXLFilePath, NewLine)
        Next

        'Update the data grid with the new info
        RefreshDataGridWithProjectFiles(DraftXLFilePath)

        'restore to the originally selected row
        DataGridView1.Rows(CurrentCellNum).Selected = True
        ' Setting CurrentCell to the first column of the saved row also scrolls it into view and
        ' makes it the anchor for later actions.
        DataGridView1.CurrentCell = DataGridView1.Rows(CurrentCellNum).Cells(0)

        ' Ends the window in which Cancel can be pressed.
        CancelButton.Enabled = False

        ' The message is shown modelessly, so the user can keep working while it closes itself.
        Dim UpdateCompletedMessage As New ModelessMessage("Finished." & vbCrLf & vbCrLf &
                                     "Note: This message can be ignored and will automatically close.", "Process Complete", 0.75, 3)
        ' Manual placement is needed, otherwise the Location set below is ignored.
        UpdateCompletedMessage.StartPosition = FormStartPosition.Manual 'Allows you to set the position in the next line
        Try
            Dim screenWidth, screenheight As Integer
            ' Uses the working area, which excludes the taskbar, of the screen holding the
            ' message. For example, with right 1920, bottom 1040 and a 300×150 form, the location
            ' is (1620, 890), which is flush with the bottom-right corner.
            screenWidth = Screen.GetWorkingArea(UpdateCompletedMessage).Right
            screenheight = Screen.GetWorkingArea(UpdateCompletedMessage).Bottom
            Dim ButtomRightLocation As New System.Drawing.Point(screenWidth - UpdateCompletedMessage.Size.Width,
                                                                screenheight - UpdateCompletedMessage.Size.Height)
            UpdateCompletedMessage.Location = ButtomRightLocation
        Catch ex As Exception
            Dim problem As String = ex.Message
        End Try
        UpdateCompletedMessage.Show()
    End Sub

    ''' <summary>
    ''' Only raises the flag and disables the button, so a second click does nothing until another
    ''' update run enables it again.
    ''' </summary>
    Private Sub CancelButton_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        HasCancelled = True
        CancelButton.Enabled = False
    End Sub


    ''' <summary>
    ''' The view-name box can be edited only while saving as a Revit view is checked.
    ''' </summary>
    Private Sub SaveAsRevitViewCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles SaveAsRevitViewCheckBox.CheckedChanged
        RevitViewNameTextBox.Enabled = SaveAsRevitViewCheckBox.Checked()
    End Sub

    ''' <summary>
    ''' The DXF path box and its browse button follow the DXF checkbox together.
    ''' </summary>
    Private Sub SaveAsDXFCheckbox_CheckedChanged(sender As Object, e As EventArgs) Handles SaveAsDXFCheckbox.CheckedChanged
        BrowseDXFButton.Enabled = SaveAsDXFCheckbox.Checked()
        DXFFilePathTextBox.Enabled = SaveAsDXFCheckbox.Checked()
    End Sub

    ''' <summary>
    ''' Suggests an output file for the selected range and copies the chosen path into the DXF path
    ''' box. Cancelling the dialog leaves the box unchanged.
    ''' </summary>
    Private Sub BrowseDXFButton_Click(sender As Object, e As EventArgs) Handles BrowseDXFButton.Click
        Dim strExcelSaveFileInitialPath As String


        ' A starting location is taken only from a workshared document's central model. For other
        ' documents the variable stays Nothing, and the dialog opens at its own default folder.
        If MyDoc.IsWorkshared Then
            If MyDoc.GetWorksharingCentralModelPath IsNot Nothing Then
                strExcelSaveFileInitialPath = ModelPathUtils.ConvertModelPathToUserVisiblePath(MyDoc.GetWorksharingCentralModelPath)
            End If
        End If
        Dim SaveAsBrowser As SaveFileDialog = New SaveFileDialog()
        SaveAsBrowser.InitialDirectory = strExcelSaveFileInitialPath
        If ListBox1.SelectedItem Is Nothing = False Then
            ' Drops the first character of the list item and appends ".dxf". For example, item
            ' "XRange1" gives "Range1.dxf".
            SaveAsBrowser.FileName = Strings.Right(ListBox1.SelectedItem.ToString, Len(ListBox1.SelectedItem.ToString) - 1) & ".dxf"
        Else

        End If
        SaveAsBrowser.Title = "Select Location for CAD Output File ..."
        SaveAsBrowser.Filter = "CAD DXF Files|*.dxf"
        ' Picking an existing file does not ask for confirmation, so the path is accepted as
        ' chosen.
        SaveAsBrowser.OverwritePrompt = False
        Dim MyDialogResult As DialogResult = SaveAsBrowser.ShowDialog()
        If MyDialogResult = DialogResult.OK Then
            DXFFilePathTextBox.Text = SaveAsBrowser.FileName
        End If
    End Sub

    ''' <summary>
    ''' Proposes a Revit view name from the workbook name and the selected range. Several selected
    ''' ranges get one shared placeholder name instead.
    ''' </summary>
    Private Sub ListBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox1.SelectedIndexChanged

        If ListBox1.SelectedItems.Count > 1 Then
            RevitViewNameTextBox.Text = "<Default_Multiple_Ranges>"
        Else

            Dim fi As New IO.FileInfo(ExcelFileNameTextBox.Text)
            Dim OldFilename As String = fi.Name
            ' The period string is taken as an array of characters, so this finds the last period.
            ' "Budget.v2.xlsx" gives "Budget.v2" as the base name.
            Dim PeriodLoc As Integer = OldFilename.LastIndexOfAny(".")
            Dim NewFilename As String = OldFilename.Substring(0, PeriodLoc)

            If ListBox1.SelectedItem Is Nothing = False Then
                ' Joins the base name and the range item without its first character. For example,
                ' "Budget.xlsx" with item "#Summary" gives "Budget_Summary".
                RevitViewNameTextBox.Text = NewFilename & "_" & Strings.Right(ListBox1.SelectedItem.ToString, Len(ListBox1.SelectedItem.ToString) - 1)
            Else

            End If
        End If

    End Sub

    ''' <summary>
    ''' Only the exact text "mm" hides the denominator box and its label. Any other unit shows the
    ''' fraction fields.
    ''' </summary>
    Private Sub InchesVsMmComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles InchesVsMmComboBox.SelectedIndexChanged
        If InchesVsMmComboBox.Text = "mm" Then
            FontDenominatorTextBox.Visible = False

            Label4.Visible = False
        Else
            FontDenominatorTextBox.Visible = True
            Label4.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Stores the current formatting options as the user's defaults under the DraftXLSettings key
    ''' of RFSettings.ini, in a folder under My Documents. The folder is created if it does not
    ''' exist.
    ''' </summary>
    Private Sub SaveSettingsButton_Click(sender As Object, e As EventArgs) Handles SaveSettingsButton.Click
        Dim MyDocPath As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        Dim SettingsFileFolder As String = MyDocPath + "\RFTools Files\"
        FileIO.FileSystem.CreateDirectory(SettingsFileFolder)
        Dim SettingsFilePath As String = SettingsFileFolder + "RFSettings.ini"
        Dim DefaultSettings As String
        ' Holds 14 values and then three trailing tabs. The medium line style comes after the two
        ' checkboxes rather than between thin and thick, so anything reading this value must use
        ' this order. Checkbox states are written as "True" or "False".
        DefaultSettings = ExcelFontSizeTextBox.Text & vbTab & FontSizeNumeratorBox.Text & vbTab & FontDenominatorTextBox.Text & vbTab & InchesVsMmComboBox.Text & vbTab &
                            CellWidthScaleTextBox.Text & vbTab & CellHeightTextBox.Text & vbTab & TextBoxWidthTextBox.Text & vbTab & ViewScaleFactorTextBox.Text & vbTab &
                            ThinLineStyleComboBox.Text & vbTab & ThickLineStyleComboBox.Text & vbTab & UseExcelShadingCheckBox.Checked & vbTab & UseExcelColorsCheckBox.Checked & vbTab &
                            MediumLineStyleComboBox.Text & vbTab & OpenFilesReadOnlyCheckBox.Checked & vbTab & vbTab & vbTab
        WriteorCreateValueAndIni(SettingsFilePath, "DraftXLSettings", DefaultSettings)
        MsgBox("Defaults saved to " & SettingsFilePath, vbOKOnly, "Write Default Settings")
    End Sub

    ''' <summary>
    ''' Blanks the stored defaults, then puts the controls back to built-in values. These values are
    ''' not saved, so the file stays empty until Save is pressed.
    ''' </summary>
    Private Sub ResetDefaultsButton_Click(sender As Object, e As EventArgs) Handles ResetDefaultsButton.Click
        Dim MyDocPath As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        Dim SettingsFileFolder As String = MyDocPath + "\RFTools Files\"

        FileIO.FileSystem.CreateDirectory(SettingsFileFolder)
        Dim SettingsFilePath As String = SettingsFileFolder + "RFSettings.ini"
        Dim DefaultSettings As String
        DefaultSettings = "" 'This effectively deletes the saved file
        WriteorCreateValueAndIni(SettingsFilePath, "DraftXLSettings", DefaultSettings)

        ' Whole numbers are assigned to Text and converted to strings implicitly, for example 11
        ' becomes "11".
        ExcelFontSizeTextBox.Text = 11
        ' For the two domain names tested here, the default font fraction is 7/64. For every other
        ' user it is 3/32.
        If Environment.UserDomainName.ToUpper.Contains("GARNETRA") Or Environment.UserDomainName.ToUpper = "TT" Then
            FontSizeNumeratorBox.Text = 7
            FontDenominatorTextBox.Text = 64
        Else
            FontSizeNumeratorBox.Text = 3
            FontDenominatorTextBox.Text = 32
        End If
        InchesVsMmComboBox.Text = "inches"
        CellWidthScaleTextBox.Text = 1
        CellHeightTextBox.Text = 1
        TextBoxWidthTextBox.Text = 1
        ViewScaleFactorTextBox.Text = 1
        ThinLineStyleComboBox.Text = "Thin Lines"
        MediumLineStyleComboBox.Text = "Medium Lines"
        ThickLineStyleComboBox.Text = "Wide Lines"
        UseExcelShadingCheckBox.Checked = True
        UseExcelColorsCheckBox.Checked = False
        OpenFilesReadOnlyCheckBox.Checked = False

        MsgBox("Defaults have been reset.", vbApplicationModal, "Write Default Settings")
    End Sub


    ''' <summary>
    ''' Removes the project-files path stored in the project information element, then reloads the
    ''' grid from whatever path GetDraftXLFilePath now returns.
    ''' </summary>
    Private Sub ResetPathLinkLabel_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles ResetPathLinkLabel.LinkClicked
        Dim MyTrans As Transaction
        Try
            ' Creating the transaction fails if the document can no longer be used, and in that
            ' case nothing is started or changed.
            MyTrans = New Transaction(MyDoc, "RemoveProjectPath")
        Catch ex As Exception
            MsgBox("Unable to access current document.  Please close the tool and try again." & vbCrLf &
                   vbCrLf & "Error thrown: " & ex.Message, vbApplicationModal, "Revit Document Not Accessible")
            Exit Sub
        End Try
        MyTrans.Start()
        Try
            'This exact schema GUID must be used to read the stored path
            Dim schemaBuilder As New Autodesk.Revit.DB.ExtensibleStorage.SchemaBuilder(New Guid("DF0080CB-DA99-40DC-9415-E53F280AA1FD"))

            ' Set its read access level
            schemaBuilder.SetReadAccessLevel(Autodesk.Revit.DB.ExtensibleStorage.AccessLevel.Public)

            ' Set its write-access level.
            schemaBuilder.SetWriteAccessLevel(Autodesk.Revit.DB.ExtensibleStorage.AccessLevel.Vendor)

            ' Set its vendor Id.
            schemaBuilder.SetVendorId("RUSH")

            ' Create a field to store a string.
            Dim fieldBuilder As Autodesk.Revit.DB.ExtensibleStorage.FieldBuilder
            fieldBuilder = schemaBuilder.AddSimpleField("RFSharedFilesPath", GetType(String))

            ' Give the schema a name.
            schemaBuilder.SetSchemaName("RFProjects")

            Dim schema As Autodesk.Revit.DB.ExtensibleStorage.Schema
            schema = schemaBuilder.Finish()

            ' Create an Entity object with the schema
            Dim ent As New Autodesk.Revit.DB.ExtensibleStorage.Entity(schema)

            Dim fieldSharedFilesPath As Autodesk.Revit.DB.ExtensibleStorage.Field = schema.GetField("RFSharedFilesPath")

            ' Deleting this schema's entity from the project information clears the stored
            ' shared-files path.
            MyDoc.ProjectInformation.DeleteEntity(schema)
        Catch ex As Exception
            MsgBox("Unable to store path information.  If this is the first time running the tools, " &
                   "try restarting Revit to correct the issue.  If you continue to receive this message, " &
                   "contact support.", vbApplicationModal, "Unable To Store")
        End Try
        ' Commits whether or not the deletion succeeded, so the transaction never stays open.
        MyTrans.Commit()

        'Refresh the data grid
        Dim DraftXLFilePath As String = GetDraftXLFilePath()
        ' The rows are cleared first so the reload starts from an empty grid.
        DataGridView1.Rows.Clear()
        RefreshDataGridWithProjectFiles(DraftXLFilePath)
    End Sub


    ''' <summary>
    ''' Lets the user pick a new project-files folder and store it in the document, then rebuilds
    ''' the grid from the file at that path.
    ''' </summary>
    Private Sub ChangePathLinkLabel_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles ChangePathLinkLabel.LinkClicked
        GetAndStoreUserSelectedProjectFilesPath(MyDoc)

        Dim DraftXLFilePath As String = GetDraftXLFilePath()
        'Update the data grid with the new info
        DataGridView1.Rows.Clear()
        RefreshDataGridWithProjectFiles(DraftXLFilePath)
    End Sub


    ''' <summary>
    ''' Opens the source workbook of every selected row with the program Windows associates with the
    ''' file type. Missing files are reported one by one and skipped.
    ''' </summary>
    Private Sub OpenFileButton_Click(sender As Object, e As EventArgs) Handles OpenFileButton.Click

        'Make sure every row with a selected cell is selected
        For Each selectedrow As DataGridViewCell In DataGridView1.SelectedCells
            ' As in the update handler, a row with any selected cell counts as selected.
            DataGridView1.Rows(selectedrow.RowIndex).Selected = True
        Next

        'Now, loop through each selected row and open the files if they exist
        For Each row As DataGridViewRow In Me.DataGridView1.SelectedRows
            'load the one line from the data grid row
            Dim OneDataGridRow As DraftXLProjectFile = GetDraftXLProjectFileFromSelectedDataGridRow(row)

            'Get the full path to the Source file
            Dim SourceFilePath As String = OneDataGridRow.Source
            If OneDataGridRow.Source.StartsWith("%UserProfile%") Then
                Dim UserProfilePath As String = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)
                SourceFilePath = OneDataGridRow.Source.Replace("%UserProfile%", UserProfilePath)
            End If

            'Check that the Excel file exists
            If Not File.Exists(SourceFilePath) Then
                MsgBox("File does not exist: " & SourceFilePath, vbApplicationModal, "Missing File")
                Continue For
            End If

            'if we make it this far, open the file
            System.Diagnostics.Process.Start("explorer.exe", """" & SourceFilePath & """")
        Next

    End Sub

    ''' <summary>
    ''' Stops the search timer so that no search refresh runs while the form is still loading.
    ''' </summary>
    Private Sub DraftXL_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        SearchTimer1.Stop()

        Try
            ' A translation failure is reported, but the form still opens untranslated.
            TranslateThisForm(Me, True)
        Catch ex As Exception
            MsgBox("Unable to load Language Translations: " & ex.Message, vbApplicationModal, "Language Translation Error")
        End Try
    End Sub

    Private Sub LanguageOptionsButton_Click(sender As Object, e As EventArgs) Handles LanguageOptionsButton.Click
        ' The language dialog is modal. The form is translated again only after it closes, and the
        ' message says some changes appear only after reopening.
        Dim LanguageOptionsForm As New RFTranslate("Parameter Linker")
        LanguageOptionsForm.ShowDialog()
        MsgBox("You will need to close and reopen the tool to see all translation changes.", vbApplicationModal, "Translation Changes")
        TranslateThisForm(Me, False)
    End Sub

    ''' <summary>
    ''' Restarting the timer on every change delays the refresh until typing has paused for one
    ''' interval.
    ''' </summary>
    Private Sub TextBoxSearch_TextChanged(sender As Object, e As EventArgs) Handles TextBoxSearch.TextChanged
        SearchTimer1.Stop()
        SearchTimer1.Start()
    End Sub

    Private Sub SearchTimer1_Tick(sender As Object, e As EventArgs) Handles SearchTimer1.Tick
        ' Stopping the timer first makes each pause cause exactly one refresh.
        SearchTimer1.Stop()
        RefreshRadioVisibilityOptions()
    End Sub


    ''' <summary>
    ''' When exactly one cell and no whole row is selected, editing starts as soon as the cell is
    ''' entered, with its content selected.
    ''' </summary>
    Private Sub DataGridView1_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellEnter
        If DoneInitializing = False Then Exit Sub
        If DataGridView1.SelectedRows.Count = 0 And DataGridView1.SelectedCells.Count = 1 Then
            DataGridView1.BeginEdit(True) 'this allows you to see the drop down arrow
        End If
    End Sub

    ''' <summary>
    ''' A snapshot is taken at both mouse down and mouse up, so the multi-cell copy works on the set
    ''' of cells the user dragged over.
    ''' </summary>
    Private Sub DataGridView1_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGridView1.CellMouseDown
        selectedcells = DataGridView1.SelectedCells
    End Sub

    Private Sub DataGridView1_CellMouseUp(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGridView1.CellMouseUp
        selectedcells = DataGridView1.SelectedCells
    End Sub

    ''' <summary>
    ''' Any change made after loading turns the cell text red and colours the Discard and Apply
    ''' buttons, to show unsaved edits. Header cells, which have index -1, are ignored.
    ''' </summary>
    Private Sub DataGridView1_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellValueChanged
        If DoneInitializing = False Then Exit Sub
        If e.RowIndex >= 0 And e.ColumnIndex >= 0 Then
            Dim thisCell As DataGridViewCell = DataGridView1.Rows(e.RowIndex).Cells(e.ColumnIndex)
            If thisCell Is Nothing = False Then
                thisCell.Style.ForeColor = System.Drawing.Color.Red
                DiscardButton.BackColor = System.Drawing.Color.LightPink
                ApplyChangesButton.BackColor = System.Drawing.Color.LightGreen
            End If
        End If
    End Sub

    ''' <summary>
    ''' When more than one cell was captured, the text being typed into the current cell is copied
    ''' to every captured cell that can be edited, and the edit is then committed. For example,
    ''' typing 12 with three cells of one column selected sets all three to "12".
    ''' </summary>
    Private Sub DataGridView1_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles DataGridView1.CurrentCellDirtyStateChanged
        'updates multiple cells at once for multiple selection
        Try
            If selectedcells.Count > 1 Then
                'Things have to be done in this way to ensure we are affecting the correct cells
                Dim dgv As DataGridView = DirectCast(sender, DataGridView)
                Dim currentcell As DataGridViewCell = dgv.CurrentCell
                ' A negative row index means there is no data row to copy from.
                If currentcell.RowIndex < 0 Then Exit Try

                Dim editedformattedvalue As String
                ' A value is taken only when the edited text differs from the stored value. After
                ' the commit below, the two match, so a second run of this handler copies nothing.
                If dgv.Rows(currentcell.RowIndex).Cells(currentcell.ColumnIndex).EditedFormattedValue IsNot Nothing _
                And dgv.Rows(currentcell.RowIndex).Cells(currentcell.ColumnIndex).EditedFormattedValue <> dgv.Rows(currentcell.RowIndex).Cells(currentcell.ColumnIndex).Value _
                Then editedformattedvalue = dgv.Rows(currentcell.RowIndex).Cells(currentcell.ColumnIndex).EditedFormattedValue

                If editedformattedvalue Is Nothing = False Then
                    For i = 0 To selectedcells.Count - 1
                        Try
                            ' Read-only cells in the selection keep their values.
                            If dgv.Rows(selectedcells.Item(i).RowIndex).Cells(selectedcells.Item(i).ColumnIndex).ReadOnly = True Then Continue For
                            dgv.Rows(selectedcells.Item(i).RowIndex).Cells(selectedcells.Item(i).ColumnIndex).Value = editedformattedvalue
                            dgv.Rows(selectedcells.Item(i).RowIndex).Cells(selectedcells.Item(i).ColumnIndex).Style.ForeColor = System.Drawing.Color.Red
                            DiscardButton.BackColor = System.Drawing.Color.LightPink
                            ApplyChangesButton.BackColor = System.Drawing.Color.LightGreen
                        Catch ex As Exception
                            Dim ExceptionReason As String = ""
                        End Try
                    Next
                    DataGridView1.CommitEdit(DataGridViewDataErrorContexts.Commit)
                End If
            End If
        Catch ex As Exception
            Dim ExceptionReason As String = ""
        End Try
    End Sub

    Private Sub DataGridView1_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles DataGridView1.DataError
        ' Stops the grid from raising errors for values it cannot format or parse. The cell keeps
        ' the text it was given.
        e.ThrowException = False
    End Sub

    Private Sub DataGridView1_RowHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGridView1.RowHeaderMouseClick
        ' Ends any open edit before the row is selected, so the typed value is committed, and
        ' focus then returns to the grid.
        DataGridView1.EndEdit()
        DataGridView1.Focus()
    End Sub

    Private Sub DataGridView1_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick
    End Sub


    ''' <summary>
    ''' Throws away unsaved grid edits by rebuilding the rows from the saved project file.
    ''' </summary>
    Private Sub DiscardButton_Click(sender As Object, e As EventArgs) Handles DiscardButton.Click
        'simply reload the data grid off the text file
        Dim DraftXLFilePath As String = GetDraftXLFilePath()

        RefreshDataGridWithProjectFiles(DraftXLFilePath)
    End Sub

    ''' <summary>
    ''' Rewrites the project file from every grid row. It first copies the file to the same path
    ''' with "_Backup" appended, for example "links.txt" becomes "links.txt_Backup", and then
    ''' deletes it, so each row is written into an empty file.
    ''' </summary>
    Private Sub ApplyChangesButton_Click(sender As Object, e As EventArgs) Handles ApplyChangesButton.Click
        'completely overwrite the text files with the new information
        Dim DraftXLFilePath As String = GetDraftXLFilePath()

        'First get the row index and column index
        Dim rowidx As Integer = 0
        Dim colidx As Integer = 0
        If DataGridView1.CurrentCell Is Nothing Then
            MsgBox("No item to update has been selected.", vbApplicationModal, "No item is selected")
            Exit Sub
        Else
            ' The current cell is recorded so that it can be selected again after the grid is
            ' rebuilt.
            Try
                rowidx = DataGridView1.CurrentCell.RowIndex
                colidx = DataGridView1.CurrentCell.ColumnIndex
            Catch ex As Exception
            End Try
        End If

        'Make a backup copy and then delete the original
        Try
            Dim MasterFilePath As String = DraftXLFilePath
            Dim MasterFilePathBackUp As String = DraftXLFilePath & "_Backup"
            ' The backup overwrites any earlier backup.
            File.Copy(MasterFilePath, MasterFilePathBackUp, True)
            File.Delete(DraftXLFilePath)
        Catch ex As Exception
            Dim BackupError As String = ""
        End Try

        'Loop through every data grid row and re-add them
        For Each row As DataGridViewRow In DataGridView1.Rows
            'load the one line from the data grid row
            Dim OneDataGridLine As DraftXLProjectFile = GetDraftXLProjectFileFromSelectedDataGridRow(row)

            'Return the path back to the %UserProfile% form
            Dim UserProfilePath As String = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)
            ' Profile paths are put back into token form before saving. For example, "<profile
            ' folder>\Docs\a.xlsx" becomes "%UserProfile%\Docs\a.xlsx". The comparison is
            ' case-sensitive.
            If OneDataGridLine.Source.StartsWith(UserProfilePath) Then
                OneDataGridLine.Source = OneDataGridLine.Source.Replace(UserProfilePath, "%UserProfile%")
            End If

            'create the one line of text in the appropriate format
            Dim NewLine As String = OneDataGridLine.Source & vbTab & OneDataGridLine.Range & vbTab & OneDataGridLine.RevitView & vbTab &
                                    OneDataGridLine.CADFile & vbTab & OneDataGridLine.DateUpdated & vbTab &
                                    OneDataGridLine.FontBaseSize & vbTab & OneDataGridLine.FontNumerator & vbTab &
                                    OneDataGridLine.FontDenominator & vbTab & OneDataGridLine.FontUnits & vbTab &
                                    OneDataGridLine.CellWidthScale & vbTab & OneDataGridLine.CellHeightScale & vbTab &
                                    OneDataGridLine.TextboxWidthScale & vbTab & OneDataGridLine.ViewFactorScale & vbTab &
                                    OneDataGridLine.LineStyleThin & vbTab & OneDataGridLine.LineStyleMedium & vbTab &
                                    OneDataGridLine.LineStyleThick & vbTab & OneDataGridLine.UseShading & vbTab &
                                    OneDataGridLine.UseColors & vbTab & vbTab & vbTab & vbTab & vbTab
            'and re-add all lines
            AddOrReplaceLineInTextFile(DraftXLFilePath, NewLine)
        Next

        'Update the data grid with the new info
        RefreshDataGridWithProjectFiles(DraftXLFilePath)

        'reselect the originally selected cell
        DataGridView1.CurrentCell = DataGridView1(colidx, rowidx)
    End Sub

    ''' <summary>
    ''' Opens the tutorial video for the user's domain. Any failure shows a message pointing to the
    ''' website instead.
    ''' </summary>
    Private Sub WatchVideoButton_Click(sender As Object, e As EventArgs) Handles WatchVideoButton.Click
        'Adjust video path to fit the audience
        Try
            Dim VideoPath As String = ""
            If Environment.UserDomainName.ToUpper.Contains("GARNETRA") Or Environment.UserDomainName.ToUpper = "TT" Then
                VideoPath = "https://video.example/watch?v=draftxl-team"
            Else
                VideoPath = "https://video.example/watch?v=draftxl"
            End If
            OpenPathOrWebLink(VideoPath)
        Catch ex As Exception
            MsgBox("Unable to open video.  Please go to www.addin-tools.example and click on the video link.",
                   vbApplicationModal, "Web error")
        End Try

    End Sub


    ''' <summary>
    ''' Toggling the checkbox runs RefreshExcelFile again, so the listed ranges follow the new
    ''' setting.
    ''' </summary>
    Private Sub ShowNonVisRangesCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles ShowNonVisRangesCheckBox.CheckedChanged
        RefreshExcelFile()

    End Sub

    ''' <summary>
    ''' Value type that pairs a text element with its original and new locations. Justification and
    ''' angle are kept as strings.
    ''' </summary>
    Public Structure TextElementToMove
        Public Property TextElementID As ElementId
        Public Property TextOriginalLocation As XYZ
        Public Property TextNewLocation As XYZ
        Public Property Justification As String
        Public Property TextAngle As String
    End Structure

End Class
