Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.ExternalService
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports System.Text
Imports System.Windows
Imports System.Windows.Forms
Imports System.ComponentModel

Partial Public Class PSched2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fallback folder used when no template path is set. File names are appended to it directly,
    ''' so it must already end with a path separator.
    ''' </summary>
    Dim BradeRiaFilesPath As String

    ''' <summary>
    ''' Writes AllParametersFromTemplateList as a tab-separated table: a header row, then one row
    ''' per parameter in list order. The target is the template's folder, with the template name
    ''' minus its last five characters plus ".rfps". For "C:\T\Templates.rfps" this is the same
    ''' path, so the template file itself is rewritten.
    ''' </summary>
    Private Sub TransferAllParametersToText()
        Dim MyFilePath As String
        Dim MyFileName As String
        If MyTemplatesFilePath <> "" Then
            Dim MyFileInfo As New System.IO.FileInfo(MyTemplatesFilePath)
            ' DirectoryName has no trailing separator, so one is added here. The fallback folder
            ' in the Else branch gets none.
            MyFilePath = MyFileInfo.DirectoryName & "\"
            ' Needs a file name of at least five characters, or Substring throws.
            MyFileName = MyFileInfo.Name.Substring(0, MyFileInfo.Name.Length - 5) & ".rfps"
        Else
            MyFilePath = BradeRiaFilesPath
            MyFileName = "ParameterSchedulerTemplates.rfps"
        End If
        Dim wholeFilePath As String = MyFilePath & MyFileName
        ' FileMode.Create makes a new file or truncates an existing one, so earlier contents are
        ' always replaced.
        Dim myfile As New IO.FileStream(wholeFilePath, IO.FileMode.Create, IO.FileAccess.Write)
        ' Encoding.Unicode writes UTF-16 little-endian with a byte-order mark, and any reader of
        ' this file must expect that.
        Dim tw As New IO.StreamWriter(myfile, System.Text.Encoding.Unicode)
        'header 
        tw.WriteLine("TemplateName" & vbTab & "GUID" & vbTab & "Name" & vbTab & "DataType" & vbTab & "GroupNumber" & vbTab & "GroupName" & vbTab & "Visible" & vbTab & "InstanceOrType" & vbTab & "GroupUnder" & vbTab & "Source" & vbTab & "ParamToReplace" & vbTab & "MapToElecConnector" & vbTab & "Value" & vbTab & "Formula" & vbTab & "SortOrder" & vbTab & "ToolTip" & vbTab & "UserModifiable" & vbTab & vbTab & vbTab & vbTab & vbTab)
        ' The field order must match the header written just above. The Value column takes
        ' param.Data, and the five trailing tabs pad each row with empty columns, as in the
        ' header.
        For Each param As ParameterInfo In AllParametersFromTemplateList
            tw.WriteLine(param.TemplateName & vbTab & param.GUID & vbTab & param.Name & vbTab & param.DataType & vbTab & param.GroupNumber & vbTab & param.GroupName & vbTab & param.Visible & vbTab & param.InstanceOrType & vbTab & param.GroupUnder & vbTab & param.Source & vbTab & param.ParamToReplace & vbTab & param.MapToElecConnector & vbTab & param.Data & vbTab & param.Formula & vbTab & param.SortOrder & vbTab & param.Tooltip & vbTab & param.UserModifiable & vbTab & vbTab & vbTab & vbTab & vbTab)
        Next
        ' Closing the writer flushes its buffer and closes the underlying FileStream. Without this
        ' call, rows could stay unwritten.
        tw.Close()
    End Sub

    ''' <summary>
    ''' Converts a 1-based column number to spreadsheet-style letters. It yields one letter up to 26
    ''' and two letters above that. The two-letter form matches spreadsheet columns up to 702, which
    ''' is "ZZ".
    ''' </summary>
    Public Function ColumnLetter(ColumnNumber As Integer) As String
        'Goes from Column Number to Column Letter
        If ColumnNumber > 26 Then
            ' "/" gives a floating result and Int floors it. For 28: Int(27/26)=1, so the first
            ' letter is Chr(65)="A", and 27 Mod 26 = 1 gives Chr(66)="B", making "AB". For 52 the
            ' same steps give "AZ".
            Return Chr(Int((ColumnNumber - 1) / 26) + 64) & Chr(((ColumnNumber - 1) Mod 26) + 65)
        Else
            ' Adding 64 maps 1 to "A" and 26 to "Z".
            Return Chr(ColumnNumber + 64)
        End If
    End Function

    ''' <summary>
    ''' Offers a save dialog whose suggested name is the template name plus "_Backup". It then
    ''' copies the template file to the chosen path.
    ''' </summary>
    Private Sub CreateBackupButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateBackupButton.Click
        Dim MyFilePath As String
        Dim MyFileName As String
        If MyTemplatesFilePath <> "" Then
            Dim MyFileInfo As New System.IO.FileInfo(MyTemplatesFilePath)
            ' No trailing separator here, because the path only sets the dialog's
            ' InitialDirectory.
            MyFilePath = MyFileInfo.DirectoryName
            MyFileName = MyFileInfo.Name.Substring(0, MyFileInfo.Name.Length - 5) & "_Backup.rfps"
        Else
            MyFilePath = BradeRiaFilesPath
            MyFileName = "ParameterSchedulerTemplates_Backup.rfps"
        End If
        Dim SFD As New SaveFileDialog
        SFD.FileName = MyFileName
        SFD.InitialDirectory = MyFilePath
        SFD.Filter = "Template files|*.rfps|All files (*.*)|*.*"
        Dim result As DialogResult = SFD.ShowDialog()
        If result = Windows.Forms.DialogResult.OK Then
            Try
                ' The True argument lets the copy overwrite an existing file. Any failure,
                ' including an empty template path, falls through to the catch message.
                System.IO.File.Copy(MyTemplatesFilePath, SFD.FileName, True)
                MsgBox("Finished saving file to '" & SFD.FileName & "'")
            Catch ex As Exception
                MsgBox("Unable to create backup.  Check the file names.", MsgBoxStyle.OkOnly, "File Not Saved")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Records the selection at mouse down, before the current cell becomes dirty. This gives the
    ''' next handler the whole group to fill.
    ''' </summary>
    Private Sub SelectedParamsDataGrid_CellMouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles SelectedParamsDataGrid.CellMouseDown
        selected = SelectedParamsDataGrid.SelectedCells
    End Sub

    ''' <summary>
    ''' Fires when the current cell starts to change. With more than one cell selected, it copies
    ''' the edited text into every selected cell. For each such cell it updates the row's
    ''' ParameterInfo field that matches the column, then puts the entry back into
    ''' SelectedParameterList. With a single selected cell it does nothing.
    ''' </summary>
    Private Sub SelectedParamsDataGrid_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelectedParamsDataGrid.CurrentCellDirtyStateChanged
        Try
            ' If no mouse down has happened, selected is Nothing; the exception this raises is
            ' swallowed by the outer Catch.
            If selected.Count > 1 Then
                Dim dataGridView = CType(sender, DataGridView)
                Dim cell = dataGridView.CurrentCell
                If cell.RowIndex >= 0 Then
                    Dim newValue As String
                    ' newValue stays Nothing when the edited text equals the stored value, so an
                    ' unchanged cell is never copied to the others.
                    If (dataGridView.Rows(cell.RowIndex).Cells(cell.ColumnIndex).EditedFormattedValue IsNot Nothing) _
                        And dataGridView.Rows(cell.RowIndex).Cells(cell.ColumnIndex).EditedFormattedValue <> dataGridView.Rows(cell.RowIndex).Cells(cell.ColumnIndex).Value Then
                        newValue = dataGridView.Rows(cell.RowIndex).Cells(cell.ColumnIndex).EditedFormattedValue
                    End If
                    If newValue IsNot Nothing Then
                        'multiple selected cells,
                        For i As Integer = 0 To selected.Count - 1
                            'set new value to each cell  
                            Try
                                ' A cell that rejects the value is skipped here. Its row is still
                                ' read back into the parameter list below.
                                dataGridView.Rows(selected.Item(i).RowIndex).Cells(selected.Item(i).ColumnIndex).Value = newValue
                            Catch ex As Exception
                                Dim nothing1 As String = ""
                            End Try
                            Dim cell1 As DataGridViewCell = dataGridView.Rows(selected.Item(i).RowIndex).Cells(selected.Item(i).ColumnIndex)
                            If cell1 IsNot Nothing Then
                                ' The row's entry is taken out of SelectedParameterList and added
                                ' back after its field is set. This keeps the list in step with
                                ' the grid for the apply routines.
                                Dim param As ParameterInfo = GetParameterInfoFromSelectedDataGridRow(SelectedParamsDataGrid.Rows(cell1.RowIndex))
                                SelectedParameterList.Remove(param)
                                ' Column map: 1 InstanceOrType, 2 GroupUnder, 5 GroupName, 7
                                ' Visible, 8 ParamToReplace, 9 MapToElecConnector, 10 Data, 11
                                ' Formula, 12 Tooltip, 13 UserModifiable. Other columns leave the
                                ' entry unchanged.
                                If cell1.ColumnIndex = 1 Then
                                    param.InstanceOrType = cell1.Value.ToString
                                ElseIf cell1.ColumnIndex = 2 Then
                                    param.GroupUnder = cell1.Value.ToString
                                ElseIf cell1.ColumnIndex = 7 Then
                                    param.Visible = cell1.Value.ToString
                                ElseIf cell1.ColumnIndex = 5 Then
                                    param.GroupName = cell1.Value.ToString
                                ElseIf cell1.ColumnIndex = 8 Then
                                    If cell1.Value Is Nothing Then
                                        param.ParamToReplace = ""
                                    Else
                                        param.ParamToReplace = cell1.Value.ToString
                                    End If
                                ElseIf cell1.ColumnIndex = 9 Then
                                    If cell1.Value Is Nothing Then
                                        param.MapToElecConnector = ""
                                    Else
                                        param.MapToElecConnector = cell1.Value.ToString
                                    End If
                                ElseIf cell1.ColumnIndex = 10 Then
                                    If cell1.Value Is Nothing Then
                                        param.Data = ""
                                    Else
                                        param.Data = cell1.Value.ToString
                                    End If
                                ElseIf cell1.ColumnIndex = 11 Then
                                    If cell1.Value Is Nothing Then
                                        param.Formula = ""
                                    Else
                                        param.Formula = cell1.Value.ToString
                                    End If
                                ElseIf cell1.ColumnIndex = 12 Then
                                    If cell1.Value Is Nothing Then
                                        param.Tooltip = ""
                                    Else
                                        param.Tooltip = cell1.Value.ToString
                                    End If
                                ElseIf cell1.ColumnIndex = 13 Then
                                    If cell1.Value Is Nothing Then
                                        ' An empty UserModifiable cell is stored as "1", not as an
                                        ' empty string like the other columns.
                                        param.UserModifiable = "1"
                                    Else
                                        param.UserModifiable = cell1.Value.ToString
                                    End If
                                End If
                                SelectedParameterList.Add(param)
                            End If
                        Next
                        'must  commitEdit()
                        SelectedParamsDataGrid.CommitEdit(DataGridViewDataErrorContexts.Commit)
                    End If
                End If
            End If
        Catch ex As Exception
            ' Every error in the propagation is ignored, so a partial copy leaves the
            ' already-updated cells as they are.
            Dim nothing1 As String = ""
        End Try
    End Sub

    ''' <summary>
    ''' Opens the online user guide through the Windows shell. If that fails, it shows a message
    ''' telling the user where to find the guide.
    ''' </summary>
    Private Sub ViewUserGuideButton_Click(sender As System.Object, e As System.EventArgs) Handles ViewUserGuideButton.Click
        Try
            System.Diagnostics.Process.Start("explorer.exe", "https://www.paramtools.example/Revit_To_Excel_and_Shared_Parameters_Tools_Documentation.html")
        Catch ex As Exception
            MsgBox("Unable to open documentation.  Please go to www.paramtools.example and click on the documentation tab.", MsgBoxStyle.OkOnly, "Web error")
        End Try
    End Sub

    ''' <summary>
    ''' Applies SelectedParameterList to every .rfa and then every .rft file in a chosen folder,
    ''' with sub-folders optional. Each file is opened, updated if it is a family, then saved and
    ''' closed. The progress bar advances once per file, whether the file is processed, skipped or
    ''' fails.
    ''' </summary>
    Private Sub ProcessFolderOfFamiliesButton_Click(sender As System.Object, e As System.EventArgs) Handles ProcessFolderOfFamiliesButton.Click
        Try
            If SelectedParamsDataGrid.Rows.Count = 0 Then
                MsgBox("No parameters are selected.", MsgBoxStyle.OkOnly, "Select Parameters")
                Exit Sub
            End If
            Dim OFD As New OpenFileDialog
            OFD.CheckPathExists = True 'need to enable to be able to get folder
            OFD.ShowReadOnly = False
            OFD.ReadOnlyChecked = True 'this is the readonly checkboxinitial value
            OFD.CheckFileExists = False 'if false, will allow nonexisting files and then we can filter only those with .rfa in the extensions list
            OFD.ValidateNames = False
            ' This placeholder name lets the dialog return without a real file being chosen. Only
            ' the folder part of the returned name is used.
            OFD.FileName = "[CURRENT FOLDER]"
            OFD.Filter = "Folders Only|Folders" 'have to do some trickery to get this to show only folders because you can't do it with the current filter types
            Dim result As Forms.DialogResult = OFD.ShowDialog
            If result = Windows.Forms.DialogResult.OK Then
                ' FileInfo never needs the placeholder file to exist. Its Directory gives the
                ' folder that is searched.
                Dim fi As New System.IO.FileInfo(OFD.FileName)
                Dim di As System.IO.DirectoryInfo = fi.Directory
                Dim FileListRFA() As System.IO.FileInfo
                Dim FileListRFT() As System.IO.FileInfo
                ' Asked once; the answer controls both the .rfa and the .rft searches.
                Dim result2 As Windows.Forms.DialogResult = MessageBox.Show("Would you like to include sub-folders as well?", "Process Sub-Folders?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If result2 = Windows.Forms.DialogResult.Yes Then
                    FileListRFA = di.GetFiles("*.rfa", System.IO.SearchOption.AllDirectories)
                Else
                    FileListRFA = di.GetFiles("*.rfa", System.IO.SearchOption.TopDirectoryOnly)
                End If
                If result2 = Windows.Forms.DialogResult.Yes Then
                    FileListRFT = di.GetFiles("*.rft", System.IO.SearchOption.AllDirectories)
                Else
                    FileListRFT = di.GetFiles("*.rft", System.IO.SearchOption.TopDirectoryOnly)
                End If
                ' Exits before the progress bar is shown when neither extension is found.
                If FileListRFA.Length = 0 And FileListRFT.Length = 0 Then
                    MsgBox("No families exist in selected folder", MsgBoxStyle.OkOnly, "Missing Families")
                    Exit Sub
                End If
                ' One step per file found, so the bar fills exactly when both loops finish.
                ProgressBar1.Maximum = FileListRFA.Length + FileListRFT.Length
                ProgressBar1.Value = 0
                ProgressBar1.Visible = True
                HasCancelled = False
                ProgressCancelButton.Visible = ProgressBar1.Visible
                Dim strg As String = ""
                Dim famDoc As Document
                Dim CancelledRFA As Boolean = False
                For Each FLFile As System.IO.FileInfo In FileListRFA
                    ' Exit For leaves only this loop. The flag is cleared here, so CancelledRFA
                    ' tells the .rft loop that follows to stop as well.
                    If HasCancelled = True Then
                        HasCancelled = False
                        MsgBox("User Cancelled.", MsgBoxStyle.OkOnly, "Cancelled")
                        CancelledRFA = True
                        Exit For
                    End If
                    Try
                        strg = FLFile.FullName
                        Try
                            If strg.Length > 9 Then
                                ' Skips paths whose last nine characters begin with ".00". For
                                ' "Door.0001.rfa" the last nine are ".0001.rfa", so that file is
                                ' skipped.
                                If strg.Substring(strg.Length - 9, 3) = ".00" Then
                                    GoTo skipfile1
                                End If
                            End If
                        Catch ex As Exception
                            Dim nothing1 As String = ""
                        End Try
                        ' Opens the file without showing it in the UI. A file that is not a family
                        ' is opened but not changed.
                        famDoc = Nothing
                        famDoc = MyApp.Application.OpenDocumentFile(strg)
                        If famDoc.IsFamilyDocument Then
                            SetFamilyDocumentParameters(famDoc, SelectedParameterList)
                        End If
                        ' A file whose path equals the active document's path is left open. All
                        ' others are closed with True, which saves the changes.
                        If strg <> MyApp.ActiveUIDocument.Document.PathName Then
                            Try 'only close a family file after it has been edited and don't close the current file
                                famDoc.Close(True)
                            Catch ex As Exception
                                Throw
                            End Try
                        End If
                    Catch ex As Exception
                        ' Reports the error for this file only. The loop goes on to the label, so
                        ' progress still advances.
                        MsgBox("Cannot complete changes.  Please verify that the family is editable or cancel and try again.  Error: " & ex.Message)
                        If famDoc IsNot Nothing AndAlso strg <> MyApp.ActiveUIDocument.Document.PathName Then
                            Try
                                famDoc.Close(False)
                            Catch ex2 As Exception
                            End Try
                        End If
                    End Try
skipfile1:
                    ' Refresh repaints the bar, and DoEvents handles queued window messages,
                    ' including clicks, between files.
                    ProgressBar1.Value = ProgressBar1.Value + 1
                    Me.Refresh()
                    System.Windows.Forms.Application.DoEvents()
                Next
                ' Same steps as the .rfa loop, applied to template files.
                For Each FLFile As System.IO.FileInfo In FileListRFT
                    If CancelledRFA Then Exit For
                    If HasCancelled = True Then
                        HasCancelled = False
                        MsgBox("User Cancelled.", MsgBoxStyle.OkOnly, "Cancelled")
                        Exit For
                    End If
                    Try
                        strg = FLFile.FullName
                        Try
                            If strg.Length > 9 Then
                                If strg.Substring(strg.Length - 9, 3) = ".00" Then
                                    GoTo skipfile2
                                End If
                            End If
                        Catch ex As Exception
                            Dim nothing1 As String = ""
                        End Try
                        famDoc = Nothing
                        famDoc = MyApp.Application.OpenDocumentFile(strg)
                        If famDoc.IsFamilyDocument Then
                            SetFamilyDocumentParameters(famDoc, SelectedParameterList)
                        End If

                        If strg <> MyApp.ActiveUIDocument.Document.PathName Then
                            Try 'only close a family file after it has been edited and don't close the current file
                                famDoc.Close(True)
                            Catch ex As Exception
                                Dim nothing1 As String = ""
                                Throw
                            End Try
                        End If
                    Catch ex As Exception
                        MsgBox("Cannot complete changes.  Please verify that the family is editable or cancel and try again.  Error: " & ex.Message)
                        If famDoc IsNot Nothing AndAlso strg <> MyApp.ActiveUIDocument.Document.PathName Then
                            Try
                                famDoc.Close(False)
                            Catch ex2 As Exception
                            End Try
                        End If
                    End Try
skipfile2:
                    ProgressBar1.Value = ProgressBar1.Value + 1
                    Me.Refresh()
                    System.Windows.Forms.Application.DoEvents()
                Next
                ' Hides the bar and its cancel button after both loops, whether they finished or
                ' were cancelled.
                ProgressBar1.Value = 0
                ProgressBar1.Visible = False
                ProgressCancelButton.Visible = ProgressBar1.Visible
                MsgBox("Done Setting Parameters", MsgBoxStyle.OkOnly, "Parameter Scheduler")
            End If
        Catch ex As Exception
            ' Catches errors outside the per-file handling, such as a failed folder search.
            MsgBox("Cannot complete changes.  Please verify that the family is editable or cancel and try again.  Error: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Applies SelectedParameterList to the families of the selected elements, and to the
    ''' categories of elements that are not family instances. SelectedFamilies holds family strings
    ''' and category names, so each family or category is handled once however many of its elements
    ''' are selected.
    ''' </summary>
    Private Sub AddToSelectedElementsButton_Click(sender As System.Object, e As System.EventArgs) Handles AddToSelectedElementsButton.Click
        Try
            If SelectedParamsDataGrid.Rows.Count = 0 Then
                MsgBox("No parameters are selected.", MsgBoxStyle.OkOnly, "Select Parameters")
                Exit Sub
            End If
            Dim uiDoc = MyUIDoc
            ' Selected ids are turned into elements of the project document before anything else
            ' is checked.
            Dim selIds As ICollection(Of ElementId) = uiDoc.Selection.GetElementIds()
            Dim MySelectedElems As ElementSet = New ElementSet()
            For Each selId As ElementId In selIds
                MySelectedElems.Insert(MyDoc.GetElement(selId))
            Next
            If MySelectedElems.Size = 0 Then
                MsgBox("No elements are selected.", MsgBoxStyle.OkOnly, "Select Elements")
                Exit Sub
            End If
            Dim SelectedFamilies As New List(Of String)
            Dim elem As Element
            ' One step per selected element, including duplicates that are skipped, so the bar
            ' always reaches its maximum.
            ProgressBar1.Maximum = MySelectedElems.Size
            ProgressBar1.Value = 0
            ProgressBar1.Visible = True
            HasCancelled = False
            ProgressCancelButton.Visible = ProgressBar1.Visible
            Dim FoundInplaceElem As Boolean = False
            For Each elem In MySelectedElems 'allow users to multiselect categories of elements instead of really families so that they can load elements into categories which don't have their own class (like generic families)
                If HasCancelled = True Then
                    HasCancelled = False
                    MsgBox("User Cancelled.", MsgBoxStyle.OkOnly, "Cancelled")
                    Exit For
                End If
                Dim MyFamily As FamilyInstance = TryCast(elem, FamilyInstance)
                If MyFamily IsNot Nothing Then
                    Dim famStr As String = GetFamilyStringFromElement(elem)
                    ' Without this check, a family with several selected instances would be edited
                    ' and reloaded once per instance.
                    If SelectedFamilies.Contains(famStr) Then
                        GoTo NextElem
                    End If
                    Dim doc As Document
                    Try
                        ' EditFamily returns a separate family document. A failure here is taken
                        ' to mean an in-place family, and the element is skipped.
                        doc = MyDoc.EditFamily(MyFamily.Symbol.Family)
                    Catch ex As Exception
                        'if this is an in-place family, don't try to add parameters
                        FoundInplaceElem = True
                        GoTo NextElem
                    End Try
                    Try
                        SetFamilyDocumentParameters(doc, SelectedParameterList)
                        ' LoadFamily receives these options, which answer how to treat the family
                        ' already loaded in the project.
                        Dim options As IFamilyLoadOptions = New LoadFamilyOption()
                        ' Loading back into MyDoc puts the edited family into the project. The family
                        ' document is then closed with False, which does not save it to disk.
                        doc.LoadFamily(MyDoc, options)
                    Catch ex As Exception
                        doc.Close(False)
                        Throw
                    End Try
                    doc.Close(False)
                    SelectedFamilies.Add(famStr)
                Else
                    'here try to add parameters to the category just like schedules - the trick is removing them.  
                    Try
                        ' Non-family elements are grouped by category name. An element with no
                        ' category throws here, and the error is ignored.
                        If SelectedFamilies.Contains(elem.Category.Name) Then
                            GoTo NextElem
                        End If
                        SetProjectDocumentParametersForCategory(MyDoc, elem.Category)
                        SelectedFamilies.Add(elem.Category.Name)
                    Catch ex As Exception
                        Dim nothin As String = ""
                    End Try
                End If
' Duplicate and in-place skips also jump here, so every element advances the bar.
NextElem:
                ProgressBar1.Value = ProgressBar1.Value + 1
                Me.Refresh()
                System.Windows.Forms.Application.DoEvents()
            Next
            ProgressBar1.Value = 0
            ProgressBar1.Visible = False 
            ProgressCancelButton.Visible = ProgressBar1.Visible
            ' Shown once after the loop, only if at least one in-place family was met.
            If FoundInplaceElem = True Then MsgBox("Some elements were in-place elements and cannot accept parameters.  These elements have been skipped.", MsgBoxStyle.OkOnly, "In-place Elements Skipped")
            MsgBox("Done Setting Parameters", MsgBoxStyle.OkOnly, "Parameter Scheduler")
        Catch ex As Exception
            MsgBox("Error: " & ex.Message, MsgBoxStyle.OkOnly, "Parameter Error")
        End Try
    End Sub


    ''' <summary>
    ''' Shows the schedule list and its button and hides the family controls. It then loads
    ''' parameters from the selected schedules.
    ''' </summary>
    Private Sub ScheduledParamsRadioButton_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles ScheduledParamsRadioButton.CheckedChanged
        If DoneInitializing = False Then Exit Sub
        If ScheduledParamsRadioButton.Checked = True Then
            ListBoxSchedules.Enabled = True
            SetScheduledElementsButton.Enabled = ListBoxSchedules.Enabled
            ListBoxSchedules.Visible = True
            SetScheduledElementsButton.Visible = True
            SetSelectedFamiliesButton.Visible = False
            SelectedFamiliesListBox.Visible = False
            ExtractFormulasCheckBox.Visible = SelectedFamiliesListBox.Visible
            ExtractValuesCheckBox.Visible = SelectedFamiliesListBox.Visible
            ' Selecting item 0 raises SelectedIndexChanged, which loads and shows the parameters
            ' itself. The explicit calls in the Else branch are only needed when a schedule is
            ' already selected.
            If ListBoxSchedules.Items.Count > 0 Then
                If ListBoxSchedules.SelectedIndex < 0 Then
                    ListBoxSchedules.SetSelected(0, True)
                Else
                    GetCurrentParameterListFromSelectedSchedules()
                    FillListFromCurrentParameterList()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows the schedule list but disables it, so it cannot be used. It then loads parameters from
    ''' the current document instead of from schedules.
    ''' </summary>
    Private Sub ProjectParamsRadioButton_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles ProjectParamsRadioButton.CheckedChanged
        If DoneInitializing = False Then Exit Sub
        If ProjectParamsRadioButton.Checked = True Then
            ListBoxSchedules.Enabled = False
            SetScheduledElementsButton.Enabled = ListBoxSchedules.Enabled
            ListBoxSchedules.Visible = True
            SetScheduledElementsButton.Visible = True
            SetSelectedFamiliesButton.Visible = False
            SelectedFamiliesListBox.Visible = False
            ExtractFormulasCheckBox.Visible = SelectedFamiliesListBox.Visible
            ExtractValuesCheckBox.Visible = SelectedFamiliesListBox.Visible
            GetCurrentParameterListFromCurrentDoc()
            FillListFromCurrentParameterList()
        End If
    End Sub

    ''' <summary>
    ''' Every change of schedule selection reloads the parameter list and refills the grid.
    ''' </summary>
    Private Sub ListBoxSchedules_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ListBoxSchedules.SelectedIndexChanged
        GetCurrentParameterListFromSelectedSchedules()
        FillListFromCurrentParameterList()
    End Sub

    ''' <summary>
    ''' Switches to the family list and fills it from the current model selection. It selects every
    ''' entry, then loads parameters from the selected elements once.
    ''' </summary>
    Private Sub SelectedElemsRadioButton_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles SelectedElemsRadioButton.CheckedChanged
        If DoneInitializing = False Then Exit Sub
        If SelectedElemsRadioButton.Checked = True Then
            ListBoxSchedules.Enabled = False
            SetScheduledElementsButton.Enabled = ListBoxSchedules.Enabled
            ListBoxSchedules.Visible = False
            SetScheduledElementsButton.Visible = False
            SetSelectedFamiliesButton.Visible = True
            SelectedFamiliesListBox.Visible = True
            ExtractFormulasCheckBox.Visible = SelectedFamiliesListBox.Visible
            ExtractValuesCheckBox.Visible = SelectedFamiliesListBox.Visible
            ' Cleared while entries are selected in code, so handlers that check it skip work for
            ' each item. It is set again before the single load below.
            DoneInitializing = False
            FillSelectedFamiliesListboxFromSelection()
            For itemNum As Integer = 0 To SelectedFamiliesListBox.Items.Count - 1
                SelectedFamiliesListBox.SetSelected(itemNum, True)
            Next
            DoneInitializing = True
            GetCurrentParameterListFromSelectedElements()
            FillListFromCurrentParameterList()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the family list from the current model selection, adding each family string once.
    ''' An element that cannot give a string is skipped.
    ''' </summary>
    Private Sub FillSelectedFamiliesListboxFromSelection()
        SelectedFamiliesListBox.Items.Clear()
        Dim uiDoc = MyUIDoc
        Dim selIds As ICollection(Of ElementId) = uiDoc.Selection.GetElementIds()
        Dim MySelectedElems As ElementSet = New ElementSet()
        For Each selId As ElementId In selIds
            MySelectedElems.Insert(MyDoc.GetElement(selId))
        Next
        ' With nothing selected, the list is left empty after the Clear above.
        If MySelectedElems.Size = 0 Then
            Exit Sub
        End If
        For Each el As Element In MySelectedElems
            Try
                Dim famStr As String = GetFamilyStringFromElement(el)
                If SelectedFamiliesListBox.Items.Contains(famStr) = False Then
                    SelectedFamiliesListBox.Items.Add(famStr)
                End If
            Catch ex As Exception
                Dim nothin As String = ""
            End Try
        Next
    End Sub

End Class
