Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Security.Policy
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection

Partial Public Class PSched2
    Inherits System.Windows.Forms.Form

    Private Sub ScheduleTypeListBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ScheduleTypeListBox.SelectedIndexChanged
        If DoneInitializing = False Then
            Exit Sub
        End If

        ' The current list must be refilled before the grid is redrawn from it.
        SetCurrentParamsFromSelectedTemplate()
        FillListFromCurrentParameterList()

    End Sub

    Private Sub SetCurrentParamsFromSelectedTemplate()
        ' The list is cleared first, so when no template is selected it stays empty and the grid
        ' shows nothing.
        CurrentParameterList.Clear()
        NoFoundParametersLabel.Visible = False
        If ScheduleTypeListBox.SelectedItem Is Nothing Then
        Else
            For Each ThisParameterInfo As ParameterInfo In AllParametersFromTemplateList
                ' A plain text match between each entry's TemplateName and the list box item; an
                ' entry whose name differs in case or spacing is not included.
                If ThisParameterInfo.TemplateName = ScheduleTypeListBox.SelectedItem.ToString Then
                    CurrentParameterList.Add(ThisParameterInfo)
                End If
            Next
        End If
    End Sub

    Private Sub SPFilePathBox_DropDown(sender As Object, e As EventArgs) Handles SPFilePathBox.DropDown
        Dim g As Graphics = SPFilePathBox.CreateGraphics()
        Dim font As Font = SPFilePathBox.Font
        ' The scrollbar width is added only when the list holds more items than MaxDropDownItems,
        ' because only then does the drop-down show a scrollbar.
        Dim vertScrollBarWidth As Integer =
            If(SPFilePathBox.Items.Count > SPFilePathBox.MaxDropDownItems, SystemInformation.VerticalScrollBarWidth, 0)
        Dim newWidth As Integer
        Dim maxWidth = SPFilePathBox.DropDownWidth
        ' The width only grows, starting from the current DropDownWidth. For example, with 12
        ' items, MaxDropDownItems 8, a longest path of 310 pixels and a 17-pixel scrollbar, the
        ' width becomes 327, so long file paths are not cut off.
        For Each s As String In SPFilePathBox.Items
            newWidth = CInt(g.MeasureString(s, font).Width) + vertScrollBarWidth
            If maxWidth < newWidth Then
                maxWidth = newWidth
            End If
        Next
        g.Dispose()
        SPFilePathBox.DropDownWidth = maxWidth
    End Sub

    Private Sub SPFilePathBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SPFilePathBox.SelectedIndexChanged
        If DoneInitializing = False Then
            Exit Sub
        End If
        ' The box text is the full path of the shared parameter file, and that file becomes the
        ' new source for the upper grid.
        GetCurrentParameterListFromSPFile(SPFilePathBox.Text)
        FillListFromCurrentParameterList()
    End Sub

    Private Sub AddToListButton_Click(sender As Object, e As EventArgs) Handles AddToListButton.Click
        ' Appends the highlighted upper-grid rows without clearing the list or marking them for
        ' deletion, then redraws the lower grid without highlighting.
        TransferSelectedCurrentParamsToSelectedParamsList(False, False)
        TransferSelectedListToSelectedGrid(False)
    End Sub

    ''' <summary>
    ''' EraseFirst starts a new selection instead of adding to the old one. MarkAsDelete sets
    ''' ParamToReplace to the delete marker, which the project binders turn into ReplaceFlag. Rows
    ''' are matched back to CurrentParameterList by name when they are not shared and by GUID when
    ''' they are, and a parameter already in SelectedParameterList is never added a second time.
    ''' </summary>
    Private Sub TransferSelectedCurrentParamsToSelectedParamsList(EraseFirst As Boolean, MarkAsDelete As Boolean)
        Dim HowManySelectedRows As Integer

        If EraseFirst = True Then
            SelectedParameterList.Clear()
        End If

        HowManySelectedRows = SPListDataGrid.SelectedRows.Count
        If HowManySelectedRows = 0 Then
            Exit Sub
        End If

        ' Walks the selected-row collection from its last index to its first; because each match
        ' is appended, this order sets the order of rows in the lower grid.
        For i = HowManySelectedRows - 1 To 0 Step -1

            Dim ThisRow As DataGridViewRow = SPListDataGrid.SelectedRows(i)

            ' Column 2 of the upper grid holds the GUID and column 0 holds the name; a row with an
            ' empty cell would fail here on ToString.
            Dim ThisParamGUID As String = ThisRow.Cells(2).Value.ToString
            Dim ThisParamName As String = ThisRow.Cells(0).Value.ToString

            ' Parameters without a shared definition have no GUID to match, so they are
            ' de-duplicated and found by name instead.
            If ThisParamGUID = "<Not Shared>" Then

                For Each SelectedParameter As ParameterInfo In SelectedParameterList
                    If ThisParamName = SelectedParameter.Name Then
                        'Do nothing - This parameter is already in the selected list, so don't do anything
                        GoTo NextRow
                    End If
                Next

                For Each ParameterInCurrentList As ParameterInfo In CurrentParameterList
                    If ParameterInCurrentList.Name = ThisParamName Then
                        'This parameter is not shared.  It looks like the name does not exist in the master shared parameter file
                        'This must be a Family Parameter that was created in the RFA file without being bound to shared param master file
                        'Or maybe it is some sort of other parameter like a parameter pulled from an IFC file for example
                        'To preserve this parameter in the proejct/family without changing anything, update the ParamToReplace to same as original name, 
                        'and update the GUID to a newly generated GUID.
                        If MarkAsDelete Then
                            ParameterInCurrentList.ParamToReplace = "*Delete This Parameter*"
                        Else
                            ' Keeping a parameter means it replaces itself: ParamToReplace gets
                            ' its own name, and it receives a GUID from a fresh temporary shared
                            ' definition.
                            ParameterInCurrentList.ParamToReplace = ThisParamName
                            Dim NewGUID = GetNewGUIDForParamInfo(ParameterInCurrentList)
                            ParameterInCurrentList.GUID = NewGUID
                        End If
                        ' Parameters taken through the not-shared path are always made
                        ' user-modifiable, whether they are kept or marked for deletion.
                        ParameterInCurrentList.UserModifiable = "1"
                        SelectedParameterList.Add(ParameterInCurrentList)
                        ' Jumps past the GUID loop. If no entry in the current list has this name,
                        ' control falls through to GUID matching with the not-shared marker as the
                        ' GUID.
                        GoTo NextRow
                    End If
                Next

            End If


            For Each ParameterInCurrentList As ParameterInfo In CurrentParameterList
                ' Only the first entry with a matching GUID is used, because the loop exits right
                ' after it.
                If ParameterInCurrentList.GUID = ThisParamGUID Then
                    'Add any parameters in this list that are not inthe CurrentParameterList and also not in the SelectedParameterList
                    'BUT DO NOT add parameters that are in current list but different template
                    'Also, delete cannot be done this way!!!!  advice user they must delete the parameter from the list instead.
                    Dim AlreadyThere As Boolean = False
                    For Each SelParamInfo As ParameterInfo In SelectedParameterList
                        If ParameterInCurrentList.GUID = SelParamInfo.GUID Then
                            AlreadyThere = True
                            Exit For
                        End If
                    Next
                    If AlreadyThere = False Then
                        If MarkAsDelete Then
                            ParameterInCurrentList.ParamToReplace = "*Delete This Parameter*"
                        End If
                        ' In template mode, a matching GUID is not enough: the entry must also
                        ' belong to the template selected now, so that a parameter with the same
                        ' GUID from another template is not added. With a shared parameter file as
                        ' the source, every match is added.
                        If (ScheduleTemplatesRadioButton.Checked = True) Then
                            'If we are reading data from set of schedule templates, then 
                            'we need to filter the transfer by template name
                            If ParameterInCurrentList.TemplateName = ScheduleTypeListBox.SelectedItem.ToString Then
                                SelectedParameterList.Add(ParameterInCurrentList)
                            End If
                        Else
                            'do not transfer by template name
                            SelectedParameterList.Add(ParameterInCurrentList)
                        End If

                    End If
                    Exit For
                End If
            Next
NextRow:
        Next   'Next row

    End Sub


    ''' <summary>
    ''' Gets a GUID for a parameter that has none. It writes the parameter's definition into a new
    ''' empty temporary shared parameter file and reads back the GUID assigned to the resulting
    ''' external definition. Every exit path restores the application's original
    ''' SharedParametersFilename. An empty string is returned when the definition is not external or
    ''' when any step throws.
    ''' </summary>
    Private Function GetNewGUIDForParamInfo(TempParamInfo As ParameterInfo) As String
        'The TempParamInfo is a parameter with no GUID that was grabbed from the Project/Family filter
        'tied to a family that is beign editted currently
        'We cannot change the ParameterInfo because if does not bind to anything
        'So, we temporarily create a SPF file, add the parameter to it, and bind it to the family/project file we are working with
        'Then we grab the GUID and create an empty spf file again

        'First make sure it exists
        Dim NewFileName As String
        ' GetTempFileName creates a zero-byte file and returns its path. Appending .txt gives a
        ' different path, which File.Create then makes as an empty file and closes, so the shared
        ' parameter helpers can open it.
        NewFileName = System.IO.Path.GetTempFileName()
        Dim NewFullFileName As String
        NewFullFileName = NewFileName + ".txt"
        Dim Fs As System.IO.FileStream = System.IO.File.Create(NewFullFileName)
        Fs.Close()

        Dim app As Autodesk.Revit.ApplicationServices.Application = MyDoc.Application

        'Preserve existing shared params filename here
        Dim OldSharedParamsFile As String = app.SharedParametersFilename

        Try

            'Create or open shared params text file
            Dim fileName As String = NewFullFileName

            Dim def As Autodesk.Revit.DB.Definition = Nothing

            'Now do the actual record transfer
            Dim SharedParamDefFile As DefinitionFile = CreateOrAppendSharedParamsFile(app, fileName)

            Dim TempName As String = TempParamInfo.Name
            Dim TempIsVisible As Boolean
            ' Only the text "0" means hidden; any other value, including an empty one, gives a
            ' visible definition.
            If TempParamInfo.Visible = "0" Then
                TempIsVisible = False
            Else
                TempIsVisible = True
            End If
            Dim TempDataType As String = TempParamInfo.DataType
            Dim TempForgeTypeId = ReturnParameterTypeFromName(TempDataType)
            Dim TempGroupName As String = TempParamInfo.GroupName
            ' A parameter without a group name is placed in the "Exported Parameters" group of the
            ' temporary file; the project binders use the same fallback.
            If TempGroupName = "" Then
                TempGroupName = "Exported Parameters"
            End If

            Dim group As DefinitionGroup = GetOrCreateSharedParamsGroup(SharedParamDefFile, TempGroupName)
            def = GetOrCreateSharedParamDefinition(group, TempForgeTypeId, TempName, TempIsVisible, TempParamInfo.Tooltip, CBool(TempParamInfo.UserModifiable))

            Dim externalDef As ExternalDefinition = TryCast(def, ExternalDefinition)
            If externalDef IsNot Nothing Then
                app.SharedParametersFilename = OldSharedParamsFile
                Return externalDef.GUID.ToString
            Else
                app.SharedParametersFilename = OldSharedParamsFile
                Return ""
            End If

        Catch ex As Exception
            'In case of error, need to return the SharedParameterFilename back to normal so as not to break anything
            app.SharedParametersFilename = OldSharedParamsFile
            ' The error is shown to the user, and the empty return then becomes the parameter's
            ' GUID.
            MsgBox(ex.Message)
            Return ""
        Finally
            System.IO.File.Delete(NewFileName)
            System.IO.File.Delete(NewFullFileName)
        End Try

    End Function

    ''' <summary>
    ''' Rebuilds the lower grid from SelectedParameterList. First it rebuilds the choices in the
    ''' ParamParamToReplace dropdown, then it adds one row per parameter. HighlightAll selects every
    ''' new row. Grid refreshing is switched to static for the rebuild and back to dynamic at the
    ''' end.
    ''' </summary>
    Private Sub TransferSelectedListToSelectedGrid(HighlightAll As Boolean)
        SetDataGridViewstoStaticTemprorarily()
        SelectedParamsDataGrid.Rows.Clear()

        'We need to identify dropdown cell for the ParamParamToReplace column
        'In case of a comboboxcolumn, we create save the reference of that column first            
        Dim DCListColumn As DataGridViewComboBoxColumn = TryCast(SelectedParamsDataGrid.Columns("ParamParamToReplace"), DataGridViewComboBoxColumn)
        'Now we populate the dropdown list

        'First check to see if current document is a family document
        'If it is clear the list and add the two special first options
        If MyDoc.IsFamilyDocument Then
            'Get Family Parameter List - this is different for project docs
            Dim FamilyParamsIterator As FamilyParameterSetIterator = MyDoc.FamilyManager.Parameters.GetEnumerator
            ' In a family document the dropdown offers a blank entry, the delete marker and the
            ' name of every existing family parameter as targets to replace. In a project document
            ' it offers only the blank entry and the delete marker.
            If DCListColumn IsNot Nothing Then
                DCListColumn.Items.Clear()
                DCListColumn.Items.Add("")
                DCListColumn.Items.Add("*Delete This Parameter*")
                While FamilyParamsIterator.MoveNext
                    Dim CurrentParam As FamilyParameter = FamilyParamsIterator.Current
                    Try
                        DCListColumn.Items.Add(CurrentParam.Definition.Name)
                    Catch ex As Exception
                        ' A family parameter whose definition name cannot be read is left out of
                        ' the dropdown, and the loop goes on.
                        Dim ThisParamName = ""
                    End Try
                End While
            End If
        Else
            If DCListColumn IsNot Nothing Then
                DCListColumn.Items.Clear()
                DCListColumn.Items.Add("")
                DCListColumn.Items.Add("*Delete This Parameter*")
            End If
        End If


        For Each SelectedParameter As ParameterInfo In SelectedParameterList
            ' Nothing is turned into an empty string so that it matches the blank dropdown entry
            ' added above.
            If SelectedParameter.ParamToReplace Is Nothing Then
                SelectedParameter.ParamToReplace = ""
            End If

            'Populate list of items - in this case it is the shared parameter name, but since it needs to be updated when you actually set the parameters were
            'Can't automatically search the revit file for existing parameters to find all parameters that match these filters.  Have to forcebind again
            If DCListColumn.Items.Contains(SelectedParameter.ParamToReplace) = False Then
                'Someitims there are more than one parameter with the same name, but different groups
                DCListColumn.Items.Add(SelectedParameter.ParamToReplace)
            End If

            ' The order of values must match the grid's column order; ParamToReplace is the ninth
            ' value and feeds the dropdown column. GroupUnder is shown in upper case.
            SelectedParamsDataGrid.Rows.Add(New Object() {SelectedParameter.Name,
                                                SelectedParameter.InstanceOrType,
                                                SelectedParameter.GroupUnder.ToUpper,
                                                SelectedParameter.DataType,
                                                SelectedParameter.Source,
                                                SelectedParameter.GroupName,
                                                SelectedParameter.GUID,
                                                SelectedParameter.Visible,
                                                SelectedParameter.ParamToReplace,
                                                SelectedParameter.MapToElecConnector,
                                                SelectedParameter.Data,
                                                SelectedParameter.Formula,
                                                SelectedParameter.Tooltip,
                                                SelectedParameter.UserModifiable})
        Next

        If HighlightAll = True Then
            For Each ThisRow As System.Windows.Forms.DataGridViewRow In SelectedParamsDataGrid.Rows
                ThisRow.Selected = True
            Next
        End If

        SetDataGridViewsBackToDynamic()
    End Sub

    Private Sub RemoveFromListButton_Click(sender As Object, e As EventArgs) Handles RemoveFromListButton.Click

        'Enable selecting a cell to also select the entire row
        For Each ThisCell As DataGridViewCell In SelectedParamsDataGrid.SelectedCells
            SelectedParamsDataGrid.Rows(ThisCell.RowIndex).Selected = True
        Next

        For Each ThisRow As DataGridViewRow In SelectedParamsDataGrid.SelectedRows
            Dim ThisParamInfo As ParameterInfo = GetParameterInfoFromSelectedDataGridRow(ThisRow)
            ' Removes the ParameterInfo built from each selected row, then the grid is rebuilt
            ' from what is left in the list.
            SelectedParameterList.Remove(ThisParamInfo)
        Next

        TransferSelectedListToSelectedGrid(False)
    End Sub

    Private Sub PSched2_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' The form is shown before the slower template reading and translation below.
        Me.Show()

        ' Both data-type lookup tables are filled before any template data is read.
        CreateDictionaryLegacyDataTypesToForgeTypeID()
        CreateDictionaryNewDataTypesToForgeTypeID()

        ' The help buttons are made visible except when the user's domain name contains or equals
        ' one of the two values checked here.
        If Not (Environment.UserDomainName.ToUpper.Contains("GARNETRA") Or
            Environment.UserDomainName.ToUpper = "TT") Then
            ViewUserGuideButton.Visible = True
            WatchVideoButton.Visible = True
        End If

        If MyTemplatesFilePath.EndsWith("xlsx", StringComparison.OrdinalIgnoreCase) Then
            ReadExcelTemplateToArray()
        Else
            ReadTextTemplateToArray()
        End If

        SPListDataGrid.AutoResizeColumns()
        SPListDataGrid.AutoResizeRows()

        'Select All rows by default
        For Each Item As DataGridViewRow In SPListDataGrid.Rows
            Item.Selected = True
        Next

        'Add "Project Paramaters File" as filepath option in case it is not there yet
        Dim SPFileNameFound As Boolean = False
        For Each ThisItem As String In New System.Collections.ArrayList(SPFilePathBox.Items)
            ' The comparison ignores case, so the application's current shared parameter file is
            ' added to the box only when no path in it matches.
            If ThisItem.ToLower = MyDoc.Application.SharedParametersFilename.ToLower Then
                SPFileNameFound = True
            End If
            If ThisItem.ToLower = "" Then
                SPFilePathBox.Items.Remove("")
            End If
        Next
        If SPFileNameFound = False Then
            SPFilePathBox.Items.Add(MyDoc.Application.SharedParametersFilename)
        End If

        ' If the active view is a schedule, the form opens on its second tab, the parameter
        ' selection tab.
        Dim myView As ViewSchedule = TryCast(MyDoc.GetElement(MyDoc.ActiveView.Id), ViewSchedule)
        If myView IsNot Nothing Then
            TabControl1.SelectedIndex = 1  'Change the active tab to select parameters instead of select parameter template
        End If

        Try
            ' A translation failure is reported, and loading still finishes with the form
            ' untranslated.
            TranslateThisForm(Me, True)
        Catch ex As Exception
            MsgBox("Unable to load Language Translations: " & ex.Message, MsgBoxStyle.ApplicationModal, "Language Translation Error")
        End Try

    End Sub

    Private Sub SPListSearchBox_TextChanged(sender As Object, e As EventArgs) Handles SPListSearchBox.TextChanged
        ' The upper grid is refilled from CurrentParameterList on every keystroke in the search
        ' box.
        FillListFromCurrentParameterList()
    End Sub

    Private Sub ClearSelectedSPListBox_Click(sender As Object, e As EventArgs) Handles ClearSelectedSPListBox.Click
        'Prompt to confirm deletion
        Dim Response As DialogResult

        Response = System.Windows.Forms.MessageBox.Show("Are you sure you want to clear the list of selected parameters?", "Confirm Clear", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question)

        ' Any answer other than Yes leaves the list unchanged.
        If Response = DialogResult.Yes Then
            SelectedParameterList.Clear()
            TransferSelectedListToSelectedGrid(False)
        Else
            Exit Sub
        End If

    End Sub

    Private Sub ApplySelectedParametersButton_Click(sender As Object, e As EventArgs) Handles ApplySelectedParametersButton.Click

        Try
            'Check to see if any records 
            If SelectedParamsDataGrid.Rows.Count = 0 Then
                MsgBox("No parameters are selected.", MsgBoxStyle.ApplicationModal, "Select Parameters")
                Exit Sub
            End If

            ' A family document gets the selected list as an argument; the project routine reads
            ' the field itself and asks for the target categories.
            If MyDoc.IsFamilyDocument Then
                'This one doesn't support a transaction for some reason and it becomes modal
                SetFamilyDocumentParameters(MyDoc, SelectedParameterList)
            Else
                SetProjectDocumentParameters(MyDoc)
            End If

            MsgBox("Done Setting Parameters", MsgBoxStyle.ApplicationModal, "Parameter Scheduler")

        Catch ex As Exception
            ' Any exception from either path ends here, and the completion message is not shown.
            MsgBox("Cannot complete changes.  Please verify that the correct family is still open or cancel and try again.  Error: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Binds every selected parameter to project categories in one transaction. The application's
    ''' shared parameter file is pointed at a new temporary file that holds only the exported
    ''' selection, so each binding resolves against those definitions. The original file path is
    ''' restored and the transaction committed even when the export fails.
    ''' </summary>
    Private Sub SetProjectDocumentParameters(MyDoc As Document)

        If SelectedParameterList.Count = 0 Then
            MsgBox("No parameters are selected.", MsgBoxStyle.ApplicationModal, "Select Parameters")
            Exit Sub
        End If

        Dim MyTransaction As New Transaction(MyDoc, "Parameter Scheduler")
        MyTransaction.Start()

        'Store the SharedParamsFileLocation so it can be restored later.
        Dim OldSharedParamsFile As String = MyDoc.Application.SharedParametersFilename

        Try

        Dim CatSet As IList(Of Category)
        ' With individual selection off, the categories are chosen once, and CatSet is then used
        ' for every parameter.
        If Me.IndividualCategorySelectionCheckBox.Checked = False Then
            Dim CategorySelectorDialog As New CategorySelector(MyApp, "All Parameters")
            CategorySelectorDialog.ShowDialog()
            CatSet = CategorySelectorDialog.SelectedCategories
        End If

        'IF IT ASKING IF THE SHARED PARAMETER ALREADY EXISTS IN THE FILE, IT DOES NOT SAVE PROPERLY SO WE CANNOT ge tthe GUID
        'ALT:  Query revit for the parameters we are using and simply add the GUID to the project document.  

        'Change the SharedParamsFileLocation to point to a temp file.  We might also be able to store it using the API?

        Dim fileName As String = System.IO.Path.GetTempFileName() + ".txt"

        Dim Fs As System.IO.FileStream = System.IO.File.Create(fileName)
        Fs.Close()

        MyDoc.Application.SharedParametersFilename = fileName

        'Export all parameters to the new file.  In this scenario, all parameters should be shared.  If not, get rid of them all now so they don't interfere
        Dim ExportOK As Boolean = ExportSelectedParametersToFile(fileName, SelectedParameterList)
        If ExportOK = False Then
            GoTo DoneUpdatingParams
        End If

        For Each SelectedParameter In SelectedParameterList

            If Me.IndividualCategorySelectionCheckBox.Checked = True Then
                ' With individual selection on, a category dialog opens for each parameter, titled
                ' with that parameter's name.
                Dim CategorySelectorDialog As New CategorySelector(MyApp, SelectedParameter.Name)
                CategorySelectorDialog.ShowDialog()
                CatSet = CategorySelectorDialog.SelectedCategories
            End If

            'Now Assign the parameter to the family
            Dim ThisParameterResult As Boolean

            Dim TempGroupName As String = SelectedParameter.GroupName
            If TempGroupName = "" Then
                TempGroupName = "Exported Parameters"
            End If

            'Get the ParameterID
            Dim TempForgeTypeID As ForgeTypeId = ReturnParameterTypeFromName(SelectedParameter.DataType)
            ' A data type with no known ForgeTypeId skips the parameter without any message.
            If TempForgeTypeID = Nothing Then
                GoTo NextParameter
            End If

            'Convert from T/F text to T/F boolean
            Dim TempIsVisible As Boolean
            If SelectedParameter.Visible = "0" Then
                TempIsVisible = False
            Else
                TempIsVisible = True
            End If

            Dim TempIsForInstances As Boolean
            ' Only the text "type", in any case, makes a type parameter. For example, "Type" gives
            ' False, while "Instance" or an empty value gives an instance parameter.
            If SelectedParameter.InstanceOrType.ToLower = "type" Then
                TempIsForInstances = False
            Else
                TempIsForInstances = True
            End If

            Dim ReplaceFlag As Boolean = False
            ' Only the delete marker sets ReplaceFlag; a ParamToReplace naming another parameter
            ' leaves it False on this path.
            If SelectedParameter.ParamToReplace = "*Delete This Parameter*" Then
                ReplaceFlag = True
            End If

            Dim UserModifiableFlag As Boolean
            ' Only "0" makes the parameter locked to users; any other text leaves it modifiable.
            If SelectedParameter.UserModifiable = "0" Then
                UserModifiableFlag = False
            Else
                UserModifiableFlag = True
            End If

            Dim TempGroupIn As Autodesk.Revit.DB.ForgeTypeId = ReturnParameterGroupFromName(SelectedParameter.GroupUnder)

            ' The result is not checked, so a parameter that fails to bind does not stop the
            ' remaining ones.
            ThisParameterResult = BindSharedParamToListOfCategories(MyDoc, CatSet, SelectedParameter.Name, TempGroupName, TempForgeTypeID, TempIsVisible, TempIsForInstances, TempGroupIn, SelectedParameter.Tooltip, ReplaceFlag, UserModifiableFlag)


NextParameter:
        Next

DoneUpdatingParams:
        'Return back to the original shared params file
        MyDoc.Application.SharedParametersFilename = OldSharedParamsFile
        ' Deletes the temp file and the empty one GetTempFileName made.
        System.IO.File.Delete(fileName)
        System.IO.File.Delete(fileName.Substring(0, fileName.Length - 4))
        ' Commits whatever bindings succeeded, and this point is reached after a failed export as
        ' well.
        MyTransaction.Commit()
        Catch ex As Exception
            MyDoc.Application.SharedParametersFilename = OldSharedParamsFile
            If MyTransaction.GetStatus() = TransactionStatus.Started Then
                MyTransaction.RollBack()
            End If
            Throw
        Finally
            MyTransaction.Dispose()
        End Try
    End Sub


    ''' <summary>
    ''' Does the same work as the project routine for a single given category, with no category
    ''' dialog and no check for an empty selection. It binds through BindSharedParam instead of the
    ''' list-of-categories binder, within its own transaction and temporary shared parameter file.
    ''' </summary>
    Private Sub SetProjectDocumentParametersForCategory(MyDoc As Autodesk.Revit.DB.Document, ApplyToCategory As Autodesk.Revit.DB.Category)

        Dim MyTransaction As New Autodesk.Revit.DB.Transaction(MyDoc, "Project Category Parameters")
        MyTransaction.Start()

        'Store the SharedParamsFileLocation and change it to point to a temp file.  We might also be able to store it using the API?
        Dim OldSharedParamsFile As String = MyDoc.Application.SharedParametersFilename

        Try

        Dim fileName As String = System.IO.Path.GetTempFileName() + ".txt"

        Dim Fs As System.IO.FileStream = System.IO.File.Create(fileName)
        Fs.Close()

        MyDoc.Application.SharedParametersFilename = fileName

        'Export all parameters to the new file.  In this scenario, all parameters should be shared.  If not, get rid of them all now so they don't interfere
        If ExportSelectedParametersToFile(fileName, SelectedParameterList) = True Then

            For Each ThisParameterInfo In SelectedParameterList
                'Now Assign the parameter to the family
                Dim ThisParameterResult As Boolean

                Dim TempGroupName As String = ThisParameterInfo.GroupName
                If TempGroupName = "" Then
                    TempGroupName = "Exported Parameters"
                End If

                'Get the ParameterID
                Dim TempForgeTypeID As ForgeTypeId = ReturnParameterTypeFromName(ThisParameterInfo.DataType)
                ' An unknown data type skips only this parameter, with no message.
                If TempForgeTypeID = Nothing Then
                    GoTo NextParameter
                End If

                'Convert from T/F text to T/F boolean
                Dim TempIsVisible As Boolean
                If ThisParameterInfo.Visible = "0" Then
                    TempIsVisible = False
                Else
                    TempIsVisible = True
                End If

                Dim TempIsForInstances As Boolean
                If ThisParameterInfo.InstanceOrType.ToLower = "type" Then
                    TempIsForInstances = False
                Else
                    TempIsForInstances = True
                End If

                Dim TempGroupIn As Autodesk.Revit.DB.ForgeTypeId = ReturnParameterGroupFromName(ThisParameterInfo.GroupUnder)

                Dim ReplaceFlag As Boolean = False
                If ThisParameterInfo.ParamToReplace = "*Delete This Parameter*" Then
                    ReplaceFlag = True
                End If

                Dim UserModifiableFlag As Boolean
                If ThisParameterInfo.UserModifiable = "0" Then
                    UserModifiableFlag = False
                Else
                    UserModifiableFlag = True
                End If

                ' Uses the same conversions as the multi-category path: "0" means hidden or not
                ' modifiable, "type" means a type parameter, and the delete marker means replace.
                ThisParameterResult = BindSharedParam(MyDoc, ApplyToCategory, ThisParameterInfo.Name, TempGroupName, TempForgeTypeID, TempIsVisible, TempIsForInstances, TempGroupIn, ThisParameterInfo.Tooltip, ReplaceFlag, UserModifiableFlag)

NextParameter:
            Next

        End If
        'Return back to the original shared params file
        MyDoc.Application.SharedParametersFilename = OldSharedParamsFile
        System.IO.File.Delete(fileName)
        System.IO.File.Delete(fileName.Substring(0, fileName.Length - 4))

        ' The transaction is committed after the shared parameter file path is restored, so
        ' bindings made against the temporary file are kept.
        MyTransaction.Commit()
        Catch ex As Exception
            MyDoc.Application.SharedParametersFilename = OldSharedParamsFile
            If MyTransaction.GetStatus() = TransactionStatus.Started Then
                MyTransaction.RollBack()
            End If
            Throw
        Finally
            MyTransaction.Dispose()
        End Try

    End Sub


End Class
