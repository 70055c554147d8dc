Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form

    'Variables that are being inherited from the calling class.  Allows data to be shared.

    ''Handle selection of preset
    Private Sub ListBoxInsertViewsPresets_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBoxInsertViewsPresets.SelectedIndexChanged

        ' Checking the radio button would raise its CheckedChanged handler and refresh the grid a
        ' second time, so the flag is cleared around it and the refresh is called once below.
        If DoneInitializing Then
            DoneInitializing = False
            RadioButtonPresets.Checked = True
            DoneInitializing = True
            RefreshViewsListFromSelectedPreset()
        End If

    End Sub

#Region "Presets File Handling"

    ''Browse for a new Templates File
    Private Sub PresetsFileBrowseButton_Click(sender As Object, e As EventArgs) Handles PresetsFileBrowseButton.Click

        ' CreateDirectory does nothing if the folder is there already, so the dialog always opens
        ' in an existing folder.
        Dim myFilePath As String = RFToolsFilesPath 'Default to home directory
        FileIO.FileSystem.CreateDirectory(RFToolsFilesPath)

        Dim MyOpenFile As New OpenFileDialog
        MyOpenFile.InitialDirectory = myFilePath
        MyOpenFile.AddExtension = True
        MyOpenFile.Title = "Open or Create"
        ' With this False the user can type a name that does not exist yet, and that file is
        ' created below.
        MyOpenFile.CheckFileExists = False
        MyOpenFile.Filter = "Template files|*.txt|All files (*.*)|*.*"

        Dim MyResult As DialogResult
        MyResult = MyOpenFile.ShowDialog()

        If MyResult = Windows.Forms.DialogResult.OK Then
            Try
                ' Read before the box is changed, so it can be stored as the previous presets
                ' file.
                Dim MyPreviousTemplatesFilePath = CurrentPresetsFileBox.Text
                Dim INIRFPath = RFToolsFilesPath & "RFSettings.ini"
                'Set what the current file path is so we can save it if we change it.
                MyTemplatesFilePath = MyOpenFile.FileName
                'Create new templates file if it doesn't exist.
                If Not System.IO.File.Exists(MyTemplatesFilePath) Then
                    ' A failed write only shows a dialog; the path is still saved to the INI and
                    ' loaded below, and a failure while loading falls to the outer Catch.
                    Try
                        'Initialize so file won't be 0kb.
                        Dim myArray As Array
                        Dim textToAdd As New List(Of String)
                        textToAdd.Add("")
                        myArray = textToAdd.ToArray
                        ' One blank line is written so a new file exists before its path is saved
                        ' and read back.
                        System.IO.File.WriteAllLines(MyTemplatesFilePath, CType(myArray, IEnumerable(Of String)), System.Text.Encoding.Unicode)
                    Catch ex As Exception
                        TaskDialog.Show("Unable to Write Presets File", "Unable to Write Presets File.  Folder may be read-only.")
                    End Try
                End If

                'Put path into file, replacing the C:\users\userName with %UserProfile%
                ''First convert the UserProfile back to variable for saving in the INI File.
                Dim MyUserProfile As String = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)
                Dim MyPreviousTemplatesFilePathToSave As String = MyPreviousTemplatesFilePath
                ' A path under the profile folder is stored portably, e.g.
                ' "<profile>\Presets\a.txt" becomes "%UserProfile%\Presets\a.txt"; other paths are
                ' saved as they are.
                If MyPreviousTemplatesFilePath.StartsWith(MyUserProfile) Then
                    MyPreviousTemplatesFilePathToSave = MyPreviousTemplatesFilePath.Replace(MyUserProfile, "%UserProfile%")
                End If
                FileRoutines.WriteorCreateValueAndIni(INIRFPath, "InsertViewsTemplatePreviousPath", MyPreviousTemplatesFilePathToSave)

                ' Setting the text can raise the box's SelectedIndexChanged handler, which would
                ' write the INI and reload again, so the flag blocks it.
                DoneInitializing = False
                CurrentPresetsFileBox.Text = MyTemplatesFilePath
                DoneInitializing = True
                ' The list is rebuilt with two entries, the new file first and the one it replaced
                ' second.
                CurrentPresetsFileBox.Items.Clear()
                CurrentPresetsFileBox.Items.Add(MyTemplatesFilePath)
                CurrentPresetsFileBox.Items.Add(MyPreviousTemplatesFilePath)

                'Put path into file, replacing the C:\users\userName with %UserProfile%
                ''First convert the UserProfile back to variable for saving in the INI File.
                Dim MyTemplatesFilePathToSave As String = MyTemplatesFilePath
                If MyTemplatesFilePath.StartsWith(MyUserProfile) Then
                    MyTemplatesFilePathToSave = MyTemplatesFilePath.Replace(MyUserProfile, "%UserProfile%")
                End If
                FileRoutines.WriteorCreateValueAndIni(INIRFPath, "InsertViewsTemplatePath", MyTemplatesFilePathToSave)

                ' Loads the new file into memory and the preset list; this must follow the box
                ' update because it reads the path from the box text.
                ReadTemplatesToListBoxes()

            Catch ex As Exception
                ' Any error while saving the INI or loading the file ends here;
                ' MyTemplatesFilePath has already been changed to the chosen file.
                MsgBox("Cannot load File: " & MyOpenFile.FileName & vbCrLf & "Error: " & ex.ToString)
                Exit Sub
            End Try

        End If

    End Sub
    ''Read User's Templates into list
    Private Sub ReadTemplatesToListBoxes()
        'Templates
        ReadPresetsFromTextFile(CurrentPresetsFileBox.Text)
        ' Needs at least one selected preset, whose name is read before the reload so the same
        ' preset can stay selected; the flag stops the reselection from refreshing the grid, and
        ' the single refresh follows.
        DoneInitializing = False
        SetListBoxesFromPresets(ListBoxInsertViewsPresets.SelectedItems(0).ToString())
        DoneInitializing = True
        RefreshViewsListFromSelectedPreset()
    End Sub

    Private Sub DeleteFromSourceButton_Click(sender As Object, e As EventArgs) Handles DeleteFromSourceButton.Click

        ' The same count is shown in the confirmation and bounds the loop; zero selected rows
        ' leaves the list unchanged but still rewrites and reloads the file.
        Dim iSelected As Integer = DataGridInsertViewList.SelectedRows.Count

        Dim Result As DialogResult
        Result = MessageBox.Show("Are you sure you want to delete (" & iSelected & ") views from the preset?", "Confirm Delete Views from Preset", _
                             MessageBoxButtons.YesNo, MessageBoxIcon.Question, _
                             MessageBoxDefaultButton.Button1)

        If Result = Windows.Forms.DialogResult.Yes Then
            Dim CurrentPresetName = ListBoxInsertViewsPresets.SelectedItem.ToString()
            If CurrentPresetName = "" Then
                Exit Sub
            End If

            'Read from Selected Views list
            Dim itemsToDelete = New List(Of InsertViewsProperty)
            If iSelected <> 0 Then
                For i As Integer = 0 To (iSelected - 1)
                    Dim ThisRow As DataGridViewRow = DataGridInsertViewList.SelectedRows(i)

                    ' Exit For takes only the first matching entry per selected row, so if two
                    ' entries have identical fields, one selected row removes only one of them.
                    For Each ThisItem As InsertViewsProperty In AllInsertViewsProperties
                        If ThisItem.PresetName = CurrentPresetName And _
                            ThisItem.ViewName = ThisRow.Cells(0).Value And _
                            ThisItem.ViewType = ThisRow.Cells(1).Value And _
                            ThisItem.ModelPath = ThisRow.Cells(2).Value Then
                            ' Entries are gathered first and removed afterwards because removing
                            ' from a List(Of T) while a For Each runs over it throws.
                            itemsToDelete.Add(ThisItem)
                            Exit For
                        End If
                    Next
                Next
            End If

            'Remove selected views  
            For Each item In itemsToDelete
                AllInsertViewsProperties.Remove(item)
            Next

            ' The file is rewritten from the in-memory list, then reread, so the list boxes and
            ' grid show what was saved.
            WriteTextFileFromPresets()

            ReadTemplatesToListBoxes()

            MsgBox("Selected Views have been deleted from the preset.", MsgBoxStyle.ApplicationModal, "Finished Delete")

        End If

    End Sub
    ''' <summary>
    ''' Removes every entry whose preset name matches the selected one, then saves and reloads; a
    ''' blank name removes nothing but still saves and reloads.
    ''' </summary>
    Private Sub DeletePresetButton_Click(sender As Object, e As EventArgs) Handles DeletePresetButton.Click

        Dim ThisPresetString As String = ListBoxInsertViewsPresets.SelectedItem.ToString()
        Dim Result As DialogResult
        Result = MessageBox.Show("Are you sure you want to delete the preset: " & ThisPresetString & "?", "Confirm Delete", _
                             MessageBoxButtons.YesNo, MessageBoxIcon.Question, _
                             MessageBoxDefaultButton.Button1)

        If Result = Windows.Forms.DialogResult.Yes Then


            'Delete preset.
            If Not ThisPresetString = "" Then
                'Create new properties but filter out this preset.
                Dim itemsToDelete = New List(Of InsertViewsProperty)

                ' Matches are collected before removal since the list cannot change during its own
                ' For Each.
                For Each item In AllInsertViewsProperties
                    If item.PresetName = ThisPresetString Then itemsToDelete.Add(item)
                Next

                For Each item In itemsToDelete
                    AllInsertViewsProperties.Remove(item)
                Next

            End If

            WriteTextFileFromPresets()

            ReadTemplatesToListBoxes()
            MsgBox("Selected Presets have been deleted.", MsgBoxStyle.ApplicationModal, "Finished Delete")
        End If

    End Sub
    ''Rename Preset
    Private Sub RenameButton_Click(sender As Object, e As EventArgs) Handles RenameButton.Click

        ' The dialog's SelectedName is read after it closes; blank or unchanged names stop the
        ' rename before anything is touched.
        Dim SaveDialog As New SPTemplateSave(ListOfPresetNames)
        SaveDialog.Text = "Rename Preset"
        SaveDialog.Label1.Text = "Enter new preset name:"
        SaveDialog.ShowDialog()
        Dim NewName = SaveDialog.SelectedName

        'Do nothing if blank is selected or the new name is the same is the old name.
        If NewName = "" Or NewName = ListBoxInsertViewsPresets.SelectedItem.ToString Then Exit Sub

        'Take a Snapshot of Entire List for updating and storing in Object
        ''Snapshot Entire 
        Dim itemsToAdd = New List(Of InsertViewsProperty)
        For Each item In AllInsertViewsProperties
            If item.PresetName = NewName Then itemsToAdd.Add(item)
        Next

        ''Grab just the selected file first to keep from getting item is already modified error.  
        Dim itemsToChange = New List(Of InsertViewsProperty)
        ' Entries of the selected preset get the new name in place, are removed, and are appended
        ' again at the end of the list, so their order in the saved file changes.
        If ListBoxInsertViewsPresets.SelectedItem IsNot Nothing Then
            For Each item In AllInsertViewsProperties
                If item.PresetName = ListBoxInsertViewsPresets.SelectedItem.ToString() Then
                    itemsToAdd.Add(item) 'Old Name
                    item.PresetName = NewName
                    itemsToChange.Add(item) 'New Name
                End If
            Next
        End If

        For Each item In itemsToAdd
            AllInsertViewsProperties.Remove(item)
        Next

        For Each item In itemsToChange
            item.PresetName = NewName
            AllInsertViewsProperties.Add(item)
        Next

        WriteTextFileFromPresets()

        ReadTemplatesToListBoxes()

        'Select renamed preset.
        Try
            ' If the new name is not in the reloaded list, IndexOf gives -1 and SetSelected
            ' throws; the Catch swallows that so the finish message still shows.
            ListBoxInsertViewsPresets.SetSelected(0, False)
            ListBoxInsertViewsPresets.SetSelected(ListBoxInsertViewsPresets.Items.IndexOf(NewName), True)
        Catch ex As Exception
            Dim myResult As String = ""
        End Try

        MsgBox("Preset has been renamed.", MsgBoxStyle.ApplicationModal, "Finished Rename")

    End Sub

    ''Handle switching of Presets file 
    Private Sub CurrentPresetsFileBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CurrentPresetsFileBox.SelectedIndexChanged
        ' Runs only for a user's choice; changes made in code with the flag off are ignored here.
        If Not DoneInitializing Then Exit Sub
        ' The previous path comes from the field, not the box, because the box text already shows
        ' the new choice.
        Dim MyPreviousTemplatesFilePath = MyTemplatesFilePath
        Dim INIRFPath = RFToolsFilesPath & "RFSettings.ini"
        MyTemplatesFilePath = CurrentPresetsFileBox.Text

        'Put path into file, replacing the C:\users\userName with %UserProfile%
        ''First convert the UserProfile back to variable for saving in the INI File.
        Dim MyUserProfile As String = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)
        Dim MyPreviousTemplatesFilePathToSave As String = MyPreviousTemplatesFilePath
        If MyPreviousTemplatesFilePath.StartsWith(MyUserProfile) Then
            MyPreviousTemplatesFilePathToSave = MyPreviousTemplatesFilePath.Replace(MyUserProfile, "%UserProfile%")
        End If
        ' Both paths are written with the same %UserProfile% substitution as in the browse
        ' handler, so the INI always holds a current and a previous presets file.
        FileRoutines.WriteorCreateValueAndIni(INIRFPath, "InsertViewsTemplatePreviousPath", MyPreviousTemplatesFilePathToSave)

        'Put path into file, replacing the C:\users\userName with %UserProfile%
        ''First convert the UserProfile back to variable for saving in the INI File.
        Dim MyTemplatesFilePathToSave As String = MyTemplatesFilePath
        If MyTemplatesFilePath.StartsWith(MyUserProfile) Then
            MyTemplatesFilePathToSave = MyTemplatesFilePath.Replace(MyUserProfile, "%UserProfile%")
        End If
        FileRoutines.WriteorCreateValueAndIni(INIRFPath, "InsertViewsTemplatePath", MyTemplatesFilePathToSave)

        ReadTemplatesToListBoxes()
    End Sub
#End Region

    ''' <summary>
    ''' Refreshes the views grid only when the user toggles the button; the preset selection handler
    ''' sets it in code with the flag off.
    ''' </summary>
    Private Sub RadioButtonPresets_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonPresets.CheckedChanged
        If DoneInitializing Then RefreshViewsListFromSelectedPreset()

    End Sub

    Private Sub CheckBoxConvertPathAndVersion_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxConvertPathAndVersion.CheckedChanged
        If Not DoneInitializing Then Exit Sub
        ConvertInsertViewsDataGridPathsAndVersions(CheckBoxConvertPathAndVersion.Checked)
    End Sub

    ''' <summary>
    ''' Each path is first passed through FileRoutines.ConvertPathToClosestTTNetworkResource, then
    ''' any version suffix is swapped for the host's, and the cell is changed only if the resulting
    ''' file exists, otherwise the row keeps its old path.
    ''' </summary>
    Private Sub ConvertInsertViewsDataGridPathsAndVersions(ConvertToClosest As Boolean)
        'Get path/version and compare to all open models.  If the path exists or the version matches, automatically Update the row with that path or version.

        If Not ConvertToClosest Then Exit Sub
        Dim numRows As Integer = DataGridViewInsertViewsSelected.Rows.Count
        ' An empty grid returns at once, so the loop never runs with zero rows.
        If numRows = 0 Then Exit Sub

        For i As Integer = 0 To numRows - 1
            Dim ThisRow As DataGridViewRow = DataGridViewInsertViewsSelected.Rows(i)
            Dim myCurrentPath As String = ThisRow.Cells(2).Value
            Dim myClosestPath As String = myCurrentPath

            myClosestPath = FileRoutines.ConvertPathToClosestTTNetworkResource(myCurrentPath)

            Dim myMinorVersion As String = "v*.rvt"
            ' Only paths longer than the seven-character suffix are checked, e.g. "Model v21.rvt"
            ' ends in "v21.rvt", which matches "v*.rvt" after lowering; with version "2024" the
            ' last two digits give "Model v24.rvt".
            If myClosestPath.Length > 7 Then
                Dim myNewVersionNumber As String = MyApp.Application.VersionNumber.ToString()
                Dim myLastSevenCharacters As String = Strings.Right(myClosestPath, 7)

                If myLastSevenCharacters.ToLower Like myMinorVersion Then 'Found Version number.
                    myLastSevenCharacters = "v" & Strings.Right(myNewVersionNumber, 2) & ".rvt"
                    myClosestPath = myClosestPath.Substring(0, myClosestPath.Length - 7) & myLastSevenCharacters
                End If
            End If

            If IO.File.Exists(myClosestPath) Then
                ThisRow.Cells(2).Value = myClosestPath
            End If
        Next i
    End Sub

#Region "Columns"
    ''List Sheet Parameters into box.
    Private Sub ComboBoxSheetParams_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxSheetParams.SelectedIndexChanged

        ' A blank parameter name hides the custom column; any other name becomes its header and
        ' its values are filled in.
        If ComboBoxSheetParams.Text = "" Then
            ManageSheetsDataGridView.Columns("ColumnCustom").Visible = False

        Else
            ManageSheetsDataGridView.Columns("ColumnCustom").HeaderText = ComboBoxSheetParams.Text
            ManageSheetsDataGridView.Columns("ColumnCustom").Visible = True
            UpdateCustomSheetColumnValues()

        End If

    End Sub
    ''Updates custom column values
    Private Sub UpdateCustomSheetColumnValues()

        ' Cleared for the whole loop so cell writes and UI events during it do not run other
        ' handlers; it is set back at the end.
        DoneInitializing = False

        'Set column colors and lock down gui
        SetDataGridViewstoStaticTemprorarily()

        ProgressBottomLabel.Text = "Getting Selected Data..."
        ' The bar is stepped once per row, so with this maximum it reaches exactly the row count.
        ProgressBarBottom.Maximum = ManageSheetsDataGridView.Rows.Count
        ProgressBottomLabel.Visible = True
        ProgressBarBottom.Visible = True
        ProgressBottomLabel.Refresh()
        ProgressCancelButton.Visible = True

        ProgressBarBottom.Value = 0

        Dim GenTools As New GeneralTools

        ''For each row get custom parameter.
        For Each ThisRow As DataGridViewRow In ManageSheetsDataGridView.Rows
            ProgressBarBottom.Value = ProgressBarBottom.Value + 1 'This updates the progress label on the bottom of the Window.
            ' Every second row the bar is redrawn and queued events are processed, which keeps the
            ' window responsive and lets a click on the cancel button be seen.
            If ProgressBarBottom.Value Mod 2 = 0 Then
                ProgressBarBottom.Refresh()
                Application.DoEvents()
            End If

            ' A cancel stops the loop at the next row; rows already done keep their new values.
            If HasCancelled = True Then
                MsgBox("User Cancelled.", MsgBoxStyle.ApplicationModal, "User Cancelled")
                ProgressCancelButton.Visible = False
                Exit For
            End If

            'Get ID from row
            Dim ThisEleIDString As String = ""
            If ThisRow.Cells(0).Value IsNot Nothing Then
                ThisEleIDString = ThisRow.Cells(0).Value.ToString()
            End If

            ' Rows with a blank id are skipped and the loop goes on to the next row.
            If ThisEleIDString IsNot Nothing Then
                If ThisEleIDString = "" Then
                    Continue For
                End If
            End If

            'Get Parameter Value 
            Dim thisEleID = New ElementId(CType(ThisEleIDString, Integer))
            ' The id is parsed as an integer and looked up in the document; if the element is not
            ' a sheet the row's custom cell is left as it was.
            Dim ThisSheet As ViewSheet = MyDoc.GetElement(thisEleID)
            If ThisSheet IsNot Nothing Then
                ThisRow.Cells(8).Value = GenTools.GetParameterOrPropertyValue(ThisSheet, ComboBoxSheetParams.Text, MyDoc, "Either", MyDoc)
                ThisRow.Cells(8).Style.ForeColor = System.Drawing.Color.Black
            End If

        Next

        ' The progress UI and the cancel flag are reset after any exit from the loop, so the next
        ' run starts from zero and uncancelled.
        ProgressBottomLabel.Text = "Idle..."
        ProgressBarBottom.Value = 0
        ProgressBottomLabel.Visible = False
        ProgressBarBottom.Visible = False
        HasCancelled = False
        ProgressCancelButton.Visible = False

        'Unlock form
        SetDataGridViewsBackToDynamic()
        DoneInitializing = True

    End Sub

    ''' <summary>
    ''' Any key press closes the open drop-down list while the user types a parameter name.
    ''' </summary>
    Private Sub ComboBoxSheetParams_KeyDown(sender As Object, e As KeyEventArgs) Handles ComboBoxSheetParams.KeyDown
        ComboBoxSheetParams.DroppedDown = False
    End Sub

#End Region

#Region "Workset Changes"

    ''' <summary>
    ''' Splits only on backslash: a trailing backslash gives empty; a bare name is returned only if
    ''' it exists in the current directory; otherwise the part after the last backslash is returned
    ''' only if the full path exists, e.g. an existing "C:\a\b.txt" gives "b.txt".
    ''' </summary>
    Private Function ExtractFilename(ByVal filepath As String) As String
        If filepath.Trim.EndsWith("\") Then Return String.Empty
        Dim lastpathseparatorposition As Integer = filepath.LastIndexOfAny({"\"c, "/"c})
        If lastpathseparatorposition = -1 Then
            'if there is no pathseparator char in the string
            If System.IO.File.Exists(System.Environment.CurrentDirectory & System.IO.Path.DirectorySeparatorChar & filepath) Then Return filepath
            Return String.Empty
        End If

        If System.IO.File.Exists(filepath) Then Return filepath.Substring(lastpathseparatorposition + 1)

        Return String.Empty

    End Function

    ''' <summary>
    ''' Scans with 1-based Mid$ for the last backslash or forward slash and returns everything up to
    ''' and including it, e.g. "C:\a\b.txt" has its last separator at position 5 and gives "C:\a\";
    ''' no separator gives an empty string.
    ''' </summary>
    Private Function ExtractFolderFromPath(ByVal myFileName As String) As String

        'extract path name from file name string 

        Dim iLen As Integer
        Dim i As Integer
        Dim strTemp As String
        Dim iTemp As Integer
        Dim strPath As String

        iLen = Len(myFileName)

        For i = 1 To iLen
            If Mid$(myFileName, i, 1) = "\" Or Mid$(myFileName, i, 1) = "/" Then iTemp = i
        Next i

        strTemp = ""
        strPath = ""

        If iTemp > 0 Then
            strPath = Mid$(myFileName, 1, iTemp)
        Else
            strPath = ""
        End If

        Return strPath

    End Function


    Private Sub WorksetsDataGridView_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles WorksetsDataGridView.CellEnter

        If Not DoneInitializing Then Exit Sub

        ' With a single cell selected and no whole row, editing starts at once with its text
        ' selected, so one click is enough.
        If WorksetsDataGridView.SelectedRows.Count = 0 And WorksetsDataGridView.SelectedCells.Count = 1 Then
            'Allowsone click to start editing
            WorksetsDataGridView.BeginEdit(True)
        End If

    End Sub

    Private Sub WorksetsDataGridView_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles WorksetsDataGridView.CellValueChanged

        If DoneInitializing Then
            ' Negative indexes come from header cells, which hold no value to mark.
            If e.RowIndex >= 0 And e.ColumnIndex >= 0 Then
                Dim ThisCell As DataGridViewCell = WorksetsDataGridView.Rows(e.RowIndex).Cells(e.ColumnIndex)
                If Not ThisCell Is Nothing Then
                    'Highlight cell in red
                    ThisCell.Style.ForeColor = System.Drawing.Color.Red
                    WorksetsDiscardButton.BackColor = System.Drawing.Color.LightPink
                    WorksetsApplyChangesButton.BackColor = System.Drawing.Color.LightGreen
                End If
            End If
        End If

    End Sub

    Private Sub WorksetsDataGridView_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles WorksetsDataGridView.DataError
        ' Invalid cell values are dropped without throwing, so no error dialog appears from the
        ' grid.
        e.ThrowException = False
    End Sub

    Private Sub WorksetsDataGridView_RowHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles WorksetsDataGridView.RowHeaderMouseClick
        ' Committing the open edit here makes its value change and red marking happen before focus
        ' moves to the row.
        WorksetsDataGridView.EndEdit()
        WorksetsDataGridView.Focus()
    End Sub


    Private Sub WorksetsDiscardButton_Click(sender As Object, e As EventArgs) Handles WorksetsDiscardButton.Click

        ' Discarding rebuilds the grid from the model rather than undoing single cells, so all
        ' unapplied edits are lost; only user worksets are listed.
        Dim myFilteredWorksetCollector As New FilteredWorksetCollector(MyDoc)
        WorksetsDataGridView.Rows.Clear()
        For Each myWorkset As Workset In myFilteredWorksetCollector
            If myWorkset.Kind = WorksetKind.UserWorkset Then
                WorksetsDataGridView.Rows.Add(myWorkset.Id, myWorkset.Name)
            End If
        Next
        ' Nothing resets the buttons to their default colour, removing the pending-changes tint.
        WorksetsDiscardButton.BackColor = Nothing
        WorksetsApplyChangesButton.BackColor = Nothing

    End Sub

#End Region

End Class
