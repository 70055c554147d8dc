Imports System.Windows.Forms
Imports System.IO
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

Partial Public Class PSched2
    Inherits System.Windows.Forms.Form

#Region "Missing Parameter Tab"

    ''' <summary>
    ''' Walks the schedule's fields in column order and turns each one into a ParameterInfo, trying
    ''' sources in priority order: an instance parameter on a scheduled element, then a type
    ''' parameter, then the shared parameter file, then the saved templates. Fields found nowhere
    ''' are named together in one message box. A Nothing schedule gives an empty list.
    ''' </summary>
    Private Function GetAllScheduledSharedParametersFromSchedule(MyScheduleToSearch As ViewSchedule) As IList(Of ParameterInfo)
        Dim AllSchParameters As IList(Of ParameterInfo) = New List(Of ParameterInfo)
        Try
            If MyScheduleToSearch Is Nothing = False Then
                ' Scoping the collector to the schedule's view id returns only the elements the
                ' schedule shows. They are collected once and reused for every field.
                Dim collector As New FilteredElementCollector(MyDoc, MyScheduleToSearch.Id)
                Dim elemlist As ICollection(Of Element) = collector.ToElements()
                ' Gathers the names of fields whose processing threw an exception, built as a
                ' comma-separated string.
                Dim MissingParamsList As String = ""
                Dim UnusedParamsList As String = ""
                ' GetFieldOrder returns the field ids in displayed column order, so the returned
                ' list follows the schedule's columns.
                Dim MyFieldIDs As IList(Of ScheduleFieldId) = MyScheduleToSearch.Definition.GetFieldOrder()
                For Each MyScheduleFieldID As ScheduleFieldId In MyFieldIDs
                    '***********************************************************************************
                    '******************STEP 1 - Get the Field related to the FieldID********************
                    Dim MySchedulefield As ScheduleField = MyScheduleToSearch.Definition.GetField(MyScheduleFieldID)
                    '***********************************************************************************
                    Try
                        '******************STEP 2 - Get the Parameter related to the Field -***************
                        Dim MySchParameter As Parameter = Nothing
                        ' The schedulable field's ParameterId is the id of the parameter's
                        ' element. The matching steps below compare every Parameter.Id against
                        ' this id.
                        Dim MySchParameterValue As ElementId = MyScheduleToSearch.Definition.GetField(MyScheduleFieldID).GetSchedulableField().ParameterId
                        ' Stays "Instance" unless step 4 finds the parameter among the element's
                        ' type parameters.
                        Dim MySchParamType As String = "Instance"
                        ' When this id resolves to no element, the field skips every step below
                        ' and is neither returned nor reported as unused.
                        Dim element As Element = MyDoc.GetElement(MyScheduleToSearch.Definition.GetField(MyScheduleFieldID).GetSchedulableField().ParameterId)
                        ' The empty value of ThisPSchedParam is the "not found in the file or
                        ' templates" marker. A GUID still Nothing after steps 5 and 6 decides
                        ' whether it is added.
                        Dim ThisPSchedParam As ParameterInfo = Nothing
                        '********************************************************************************************************************************

                        '*************************STEP 3 - Find if any elements in the schedule have a parameter related to the ScheduleField****
                        If element Is Nothing = False Then

                            ' Scanning stops at the first element that carries the parameter. That
                            ' first element alone decides between "Instance" and "Type".
                            For Each SchElement As Element In elemlist
                                Try
                                    ' Instance parameters are matched by id, not by name, so two
                                    ' parameters sharing a name cannot be confused.
                                    For Each par As Parameter In SchElement.Parameters
                                        If par.Id = element.Id Then
                                            MySchParameter = par
                                            Exit For
                                        End If
                                    Next
                                    '************************************************************************************************************************************************************************
                                    '*************Step 4 - If Instance Parameter Not Not found Then Look for Type Parameters if you did not find the parameter in instance parameters*************************
                                    If MySchParameter Is Nothing Then
                                        ' Runs only when no instance parameter matched. If the
                                        ' iterator comes back Nothing, this element is skipped and
                                        ' the scan moves to the next one.
                                        Dim TypeParameterSetIteratorVar As ParameterSetIterator = GetTypeParameterSetIterator(SchElement)
                                        If TypeParameterSetIteratorVar Is Nothing = False Then
                                            Do While TypeParameterSetIteratorVar.MoveNext
                                                Dim SchedParameter As Parameter = TypeParameterSetIteratorVar.Current
                                                If SchedParameter.Id = element.Id Then
                                                    MySchParameter = SchedParameter
                                                    MySchParamType = "Type"
                                                    Exit Do
                                                End If
                                            Loop
                                        End If
                                    End If
                                    '**************************************************************************************************************************************************
                                    If MySchParameter Is Nothing = False Then Exit For

                                Catch ex As Exception
                                    ' An exception on one element is swallowed so the scan carries
                                    ' on with the remaining elements.
                                    Dim ErrorMessage As String = ""
                                End Try
                            Next
                            '*************************************************************************************************************************************************************************************
                            '**************Step 5*****************************************************************************************************
                            'If you didn't find the the parameter in the schedlued element in the project, 
                            'for a shared parameters, look in the shared parameter file for it - (Means projects that are no longer scheduled can still be reviewed)
                            If MySchParameter Is Nothing = True Then
                                ' Step 5 runs only when no scheduled element carries the
                                ' parameter, for example when the schedule has no rows. It reads
                                ' whatever shared parameter file the application currently points
                                ' to.
                                Dim SharedParamFileName As String = MyApp.Application.SharedParametersFilename
                                Dim SharedParamFileNameCheck As String = SharedParamFileName
                                ' Checking that the file exists first means an unset or moved file
                                ' skips the lookup instead of failing inside it.
                                If File.Exists(SharedParamFileNameCheck) Then
                                    'Extract Information from the shared parameter file:
                                    Dim mySP = TryCast(element, SharedParameterElement)
                                    ' When the parameter element is not a SharedParameterElement,
                                    ' mySP is Nothing. The GUID comparison then throws, and the
                                    ' catch below leaves ThisPSchedParam empty.
                                    Try
                                        ' OpenSharedParameterFile reads the file named by
                                        ' SharedParametersFilename, the same path checked above.
                                        Dim definitionFile As DefinitionFile = MyApp.Application.OpenSharedParameterFile()
                                        ' Set True once a match has been copied. It is then used
                                        ' to break out of the outer group loop as well as the
                                        ' inner definition loop.
                                        Dim ThisIsSetAsVisible As Boolean = False

                                        For Each eg As DefinitionGroup In definitionFile.Groups
                                            For Each ed As ExternalDefinition In eg.Definitions
                                                ' GUIDs are compared as strings, matching the string
                                                ' form stored in ParameterInfo.GUID.
                                                If ed.GUID.ToString = mySP.GuidValue.ToString Then
                                                    'This is the Parameter we are looking for
                                                    ThisPSchedParam.GUID = ed.GUID.ToString
                                                    ' The ForgeTypeId is turned into the string form
                                                    ' that the DataType field and the templates use.
                                                    Dim dataType As ForgeTypeId = ed.GetDataType
                                                    Dim dataTypeID = GetDataTypeStringFromForgeTypeID(dataType)
                                                    ThisPSchedParam.DataType = dataTypeID
                                                    ' The shared parameter file records a group but no
                                                    ' binding. So GroupNumber and GroupUnder stay empty
                                                    ' and InstanceOrType is fixed to "Instance" for
                                                    ' every parameter found this way.
                                                    ThisPSchedParam.GroupName = eg.Name
                                                    ThisPSchedParam.GroupNumber = ""
                                                    ThisPSchedParam.GroupUnder = ""
                                                    ThisPSchedParam.InstanceOrType = "Instance"
                                                    ThisPSchedParam.Name = ed.Name
                                                    ThisPSchedParam.Source = SharedParamFileNameCheck
                                                    ThisPSchedParam.TemplateName = ""
                                                    ' Flags are stored as the strings "1" and "0", the
                                                    ' same convention used for MapToElecConnector and
                                                    ' UserModifiable.
                                                    If ed.Visible Then
                                                        ThisPSchedParam.Visible = "1"
                                                    Else
                                                        ThisPSchedParam.Visible = "0"
                                                    End If
                                                    ThisPSchedParam.MapToElecConnector = "0"
                                                    ThisPSchedParam.Data = ""
                                                    ThisPSchedParam.Formula = ""
                                                    ThisPSchedParam.SortOrder = ""
                                                    ThisPSchedParam.Tooltip = ed.Description
                                                    If ed.UserModifiable Then
                                                        ThisPSchedParam.UserModifiable = "1"
                                                    Else
                                                        ThisPSchedParam.UserModifiable = "0"
                                                    End If
                                                    ThisIsSetAsVisible = True
                                                    Exit For
                                                End If
                                            Next
                                            If ThisIsSetAsVisible Then Exit For
                                        Next
                                    Catch ex As Exception
                                        ' A failure while reading the file is swallowed, and the
                                        ' lookup falls through to step 6.
                                        Dim ErrorString As String = ""
                                    End Try
                                End If
                            End If
                            '*************************************************************************************************************************************************************************************
                            '**************Step 6-***************************************************************************************************************************************************************
                            'If you didn't find the parameter from the schedlued element in the project or the shared parameter file,
                            'look for it in the previously saved parameters txt or excel file you have saved or downloaded. 
                            If MySchParameter Is Nothing = True And ThisPSchedParam.GUID Is Nothing Then
                                Dim mySP = TryCast(element, SharedParameterElement)
                                ' The first template row with a matching GUID wins. Its
                                ' TemplateName, grouping and other fields are kept, but Formula
                                ' and Data are cleared so family-specific values are not carried
                                ' over.
                                For Each ParaInfo As ParameterInfo In Me.AllParametersFromTemplateList
                                    If ParaInfo.GUID = mySP.GuidValue.ToString Then
                                        'GOT IT!
                                        ThisPSchedParam = ParaInfo
                                        ThisPSchedParam.Formula = ""
                                        ThisPSchedParam.Data = ""
                                        Exit For
                                    End If
                                Next
                            End If
                            '*************************************************************************************************************************************************************************************
                            '*************End of the prioritization routine
                            'Return the Project Parameter Information
                            'Else you did not find it anywhere.

                            If MySchParameter Is Nothing = False Then AllSchParameters.Add(SetParamInfoFromProjectParam(MySchParameter, MySchParamType))
                            ' At most one entry is added per field. When a scheduled element
                            ' supplied the parameter, steps 5 and 6 are skipped, so the GUID is
                            ' still Nothing here.
                            If ThisPSchedParam.GUID Is Nothing = False Then AllSchParameters.Add(ThisPSchedParam)

                            ' Fields found nowhere are joined into one string for the warning. For
                            ' example, two fields A and B give "A, B".
                            If MySchParameter Is Nothing = True And ThisPSchedParam.GUID Is Nothing = True Then
                                If UnusedParamsList = "" Then
                                    UnusedParamsList = element.Name
                                Else
                                    UnusedParamsList = UnusedParamsList & ", " & element.Name
                                End If

                            End If
                        End If
                    Catch ex As Exception
                        ' Same joining pattern as UnusedParamsList, but keyed on the schedule
                        ' field's display name, because the parameter element may not have been
                        ' reached when the exception occurred.
                        If MissingParamsList = "" Then
                            MissingParamsList = MySchedulefield.GetName
                        Else
                            MissingParamsList = MissingParamsList & ", " & MySchedulefield.GetName
                        End If
                    End Try
                Next
                If MissingParamsList <> "" Then
                    MsgBox("The following parameters could not be read from the schedule and will be omitted: " & MissingParamsList & ".", Title:="Parameters not found")
                End If
                ' Shown once, after all fields are processed, rather than once per missing field.
                If UnusedParamsList <> "" Then
                    MsgBox("The following parameters could not be found in any scheduled elements or in the current shared parameter file or your saved parameter templates and will be omitted: " & UnusedParamsList & ".", Title:="Parameters not in use")
                End If
            End If
        Catch ex As Exception
            ' An unexpected error shows its message. Whatever was collected before the error is
            ' still returned.
            MsgBox(ex.Message)
        End Try

        Return AllSchParameters
    End Function

    ''' <summary>
    ''' Groups the grid rows by TemplateName, which is compared with the family string of each
    ''' scheduled element. For each distinct family it opens the family document once, adds only
    ''' that family's rows, loads the result back into the project and closes the family copy. The
    ''' progress bar counts families, not parameters.
    ''' </summary>
    Private Sub FixMissingParametersButton_Click(sender As Object, e As EventArgs) Handles FixMissingParametersButton.Click
        Try
            ' An empty grid means there is nothing to add, so the button exits before any family
            ' is opened.
            If ProjectReviewParamenterDataGridView.Rows.Count = 0 Then
                MsgBox("No parameters are selected.", Title:="Select Parameters")
                Exit Sub
            End If
            Dim SelectedParamList As IList(Of ParameterInfo) = New List(Of ParameterInfo)
            ' Rows with an empty cell throw while being read and are silently dropped from the
            ' list.
            SelectedParamList = GetMissingParametersFromMissingGrid()
            Dim TemplateList As New List(Of String)
            ' Builds the distinct template names in first-seen order. For example, rows for
            ' families A, B, A give [A, B], so the progress bar maximum becomes 2.
            For Each ParaInfo As ParameterInfo In SelectedParamList
                If TemplateList.Contains(ParaInfo.TemplateName) = False Then
                    TemplateList.Add(ParaInfo.TemplateName)
                End If
            Next
            ProgressBar1.Maximum = TemplateList.Count
            ProgressBar1.Value = 0
            ProgressBar1.Visible = True
            ' Cleared before the loop so that a cancel clicked during an earlier run does not stop
            ' this one.
            HasCancelled = False
            ProgressCancelButton.Visible = ProgressBar1.Visible
            For Each Template In TemplateList
                ' Cancel is checked only between families, so a family already being edited and
                ' loaded always finishes.
                If HasCancelled = True Then
                    HasCancelled = False
                    MsgBox("User Cancelled.", Title:="Cancelled")
                    Exit For
                End If
                Dim FamilyDoc As Document = Nothing
                ' A schedule must be selected in the list box. Otherwise ToString on Nothing
                ' throws and the outer catch reports the error before any family is processed.
                Dim SelectedSchedule As ViewSchedule = GetScheduleFromName(ProjectReviewSchedulesListbox.SelectedItem.ToString)
                If SelectedSchedule Is Nothing = False Then
                    Dim collector As New FilteredElementCollector(MyDoc, SelectedSchedule.Id)
                    Dim elemlist As ICollection(Of Element) = collector.ToElements()
                    For Each element In elemlist
                        ' Matches the family string of each scheduled element against the grid's
                        ' TemplateName column. Only the first matching FamilyInstance is used to
                        ' reach the family.
                        If GetFamilyStringFromElement(element) = Template Then
                            Dim MyFI As FamilyInstance = TryCast(element, FamilyInstance)
                            ' Elements that are not FamilyInstances cannot supply a family to
                            ' edit, so they are passed over.
                            If MyFI Is Nothing = False Then
                                Try
                                    ' If EditFamily throws, the message is shown and FamilyDoc
                                    ' stays Nothing. That family is skipped, but the progress bar
                                    ' still advances.
                                    FamilyDoc = MyDoc.EditFamily(MyFI.Symbol.Family)
                                Catch ex As Exception
                                    MsgBox("Error: " & ex.Message,)
                                End Try
                                Exit For
                            End If
                        End If
                    Next
                End If
                If FamilyDoc Is Nothing = False Then
                    Try
                    Dim DocParamList As New List(Of ParameterInfo)
                    ' Filters the rows down to this family's rows, so each family document
                    ' receives only the parameters meant for it.
                    For Each MissingParam In SelectedParamList
                        If MissingParam.TemplateName = Template Then
                            DocParamList.Add(MissingParam)
                        End If
                    Next
                    SetFamilyDocumentParameters(FamilyDoc, DocParamList)
                    ' LoadFamilyOption decides how the load resolves a family that already exists
                    ' in the project.
                    Dim LoadOptions As IFamilyLoadOptions = New LoadFamilyOption()
                    FamilyDoc.LoadFamily(MyDoc, LoadOptions)
                    ' Closing without saving discards the family document after its changes have
                    ' already been loaded into the project. The project copy keeps them.
                    Finally
                        FamilyDoc.Close(False)
                    End Try
                End If
                ProgressBar1.Value += 1
                Me.Refresh()
                ' DoEvents lets the progress bar repaint and lets a click on the cancel button
                ' reach its handler. Without it, HasCancelled could not change until the loop
                ' ended.
                Application.DoEvents() 'Causes it to actually do the Progress Bar
            Next
            ProgressBar1.Value = 0
            ProgressBar1.Visible = False
            ProgressCancelButton.Visible = ProgressBar1.Visible
            ' The grid is cleared even after a cancel, so families that were skipped must be found
            ' again with a new search.
            ProjectReviewParamenterDataGridView.Rows.Clear()
            FoundMissingLabel.Visible = False
            MsgBox("Done Setting Parameters", Title:="Parameter Scheduler")
        Catch ex As Exception
            MsgBox("Error: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds ParameterInfo values from the missing-parameter grid by fixed column position, so
    ''' the cell indices must match the grid's column layout. Any row with a Nothing cell throws and
    ''' is left out of the result.
    ''' </summary>
    Private Function GetMissingParametersFromMissingGrid() As IList(Of ParameterInfo)
        Dim AllSchParameters As IList(Of ParameterInfo) = New List(Of ParameterInfo)
        For Each row As DataGridViewRow In ProjectReviewParamenterDataGridView.Rows()
            Dim NewSchedulableParameter As ParameterInfo
            Try
                NewSchedulableParameter.Name = row.Cells(0).Value.ToString
                NewSchedulableParameter.InstanceOrType = row.Cells(1).Value.ToString
                NewSchedulableParameter.TemplateName = row.Cells(2).Value.ToString
                NewSchedulableParameter.GroupUnder = row.Cells(3).Value.ToString
                NewSchedulableParameter.DataType = row.Cells(4).Value.ToString
                NewSchedulableParameter.Source = row.Cells(6).Value.ToString
                NewSchedulableParameter.GroupName = row.Cells(6).Value.ToString
                NewSchedulableParameter.GUID = row.Cells(7).Value.ToString
                NewSchedulableParameter.Visible = row.Cells(8).Value.ToString
                NewSchedulableParameter.ParamToReplace = row.Cells(9).Value.ToString
                NewSchedulableParameter.MapToElecConnector = row.Cells(10).Value.ToString
                NewSchedulableParameter.Data = row.Cells(11).Value.ToString
                NewSchedulableParameter.Formula = row.Cells(12).Value.ToString

                AllSchParameters.Add(NewSchedulableParameter)
            Catch ex As Exception
                Dim ErrorMessage As String = ""
            End Try

        Next
        Return AllSchParameters
    End Function

    ''' <summary>
    ''' Expands the current cell selection to whole rows and rebuilds a ParameterInfo for each
    ''' selected row the same way the grid reader does. The grid is then refilled with every row
    ''' except the selected ones.
    ''' </summary>
    Private Sub RemoveParamFromMissingListButton_Click(sender As Object, e As EventArgs) Handles RemoveParamFromMissingListButton.Click
        ' Selecting the whole row of each selected cell means SelectedRows also includes rows
        ' where only one cell was clicked.
        For Each cell As DataGridViewCell In ProjectReviewParamenterDataGridView.SelectedCells
            ProjectReviewParamenterDataGridView.Rows(cell.RowIndex).Selected = True
        Next
        'Get the current list of selected parameters in the selected grid
        Dim ToRemoveParamList As IList(Of ParameterInfo) = New List(Of ParameterInfo)
        For Each row As DataGridViewRow In ProjectReviewParamenterDataGridView.SelectedRows
            Dim SelectedSchedulableParameter As ParameterInfo
            Try
                SelectedSchedulableParameter.Name = row.Cells(0).Value.ToString
                SelectedSchedulableParameter.InstanceOrType = row.Cells(1).Value.ToString
                SelectedSchedulableParameter.TemplateName = row.Cells(2).Value.ToString
                SelectedSchedulableParameter.GroupUnder = row.Cells(3).Value.ToString
                SelectedSchedulableParameter.DataType = row.Cells(4).Value.ToString
                SelectedSchedulableParameter.Source = row.Cells(6).Value.ToString
                SelectedSchedulableParameter.GroupName = row.Cells(6).Value.ToString
                SelectedSchedulableParameter.GUID = row.Cells(7).Value.ToString
                SelectedSchedulableParameter.Visible = row.Cells(8).Value.ToString
                SelectedSchedulableParameter.ParamToReplace = row.Cells(9).Value.ToString
                SelectedSchedulableParameter.MapToElecConnector = row.Cells(10).Value.ToString
                SelectedSchedulableParameter.Data = row.Cells(11).Value.ToString
                SelectedSchedulableParameter.Formula = row.Cells(12).Value.ToString
                ToRemoveParamList.Add(SelectedSchedulableParameter)
            Catch ex As Exception
                Dim ErrorMessage As String = ""
            End Try

        Next
        ' Reads every row again so the removal works on a fresh full list rather than on the grid
        ' itself.
        Dim MissingParams As IList(Of ParameterInfo) = New List(Of ParameterInfo)
        MissingParams = GetMissingParametersFromMissingGrid()
        For Each MissingParam In ToRemoveParamList
            Try
                ' List.Remove deletes the first entry equal to the given value. When two rows hold
                ' identical values, each selected copy removes one of them.
                MissingParams.Remove(MissingParam)
            Catch ex As Exception
                Dim ErrorMessage As String = ""
            End Try
        Next
        ' The grid is redrawn from the remaining list, which is why the removed rows disappear.
        TransferParametersToMissingGrid(MissingParams)

    End Sub
#End Region

    ''' <summary>
    ''' Only sets the flag. The fix loop checks it before starting each family and is responsible
    ''' for clearing it.
    ''' </summary>
    Private Sub ProgressCancelButton_Click(sender As Object, e As EventArgs) Handles ProgressCancelButton.Click
        HasCancelled = True
    End Sub

    Private Sub WatchVideoButton_Click(sender As Object, e As EventArgs) Handles WatchVideoButton.Click
        Try
            Dim GARRILORUrl As String = ""
            ' The upper-cased user domain name picks one of two help links. Any failure to open
            ' the link is reported with a fallback message.
            If System.Environment.UserDomainName.ToUpper.Contains("GARNETRA") = True Or System.Environment.UserDomainName.ToUpper = "TT" Then
                GARRILORUrl = "https://youtu.be/lW-smsF7H2o"
            Else
                GARRILORUrl = "https://www.youtube.com/watch?v=6YPAK2WxEFU&list=UUhjE1VN4k4gjyJ5-LXw6SQA"
            End If
            FileRoutines.OpenPathOrWebLink(GARRILORUrl)
        Catch ex As Exception
            MsgBox("Unable to open video.  Please go to www.addin-videos.example and click on the video link.", Title:="Web error")
        End Try
    End Sub

    ''' <summary>
    ''' Asks for a template name and moves the rows of the template selected in the list box under
    ''' that name. Rows that already had the chosen name are dropped first, so picking an existing
    ''' name overwrites that template. The whole list is then written back to the template file and
    ''' the list box is updated to match.
    ''' </summary>
    Private Sub RenameButton_Click(sender As Object, e As EventArgs) Handles RenameButton.Click
        Dim TemplateName As String

        ' Checked before anything changes in memory, so a file that cannot be written leaves the
        ' loaded templates untouched.
        If FileInUse(MyTemplatesFilePath) = True Then
            MsgBox("File: " & MyTemplatesFilePath & " is in use or read-only.  Check file permissions or try saving to a different file.", Title:="Permission Denied")
            Exit Sub
        End If

        ' The file is re-read only when the path differs from the last one read. An "xlsx" ending
        ' selects the Excel reader, and any other path is read as text.
        If LastReadTemplateFile <> MyTemplatesFilePath Then
            If MyTemplatesFilePath.EndsWith("xlsx", StringComparison.OrdinalIgnoreCase) Then     'If you have selected a Select Box Option and have clicked on an item it will proceed to open that item
                ReadExcelTemplateToArray()
            Else
                ReadTextTemplateToArray()
            End If
        End If
        ' SelectedName is read after the dialog closes. An empty name is treated as a cancel.
        Dim SaveTemplateNameForm = New SPTemplateSave(CurrentTemplateList)
        SaveTemplateNameForm.ShowDialog()

        TemplateName = SaveTemplateNameForm.SelectedName
        If TemplateName <> "" Then
            Dim ToRenameParameters As IList(Of ParameterInfo) = New List(Of ParameterInfo)
            ' Rows already stored under the chosen name are queued for removal so that they are
            ' replaced rather than duplicated.
            For Each row In AllParametersFromTemplateList
                If row.TemplateName = TemplateName Then
                    ToRenameParameters.Add(row)
                End If
            Next

            Dim ToIncorporateParameters As IList(Of ParameterInfo) = New List(Of ParameterInfo)
            ' With nothing selected in the list box, only the chosen name's existing rows are
            ' removed and no rows are added.
            If Not ScheduleTypeListBox.SelectedItem Is Nothing Then
                For Each row In AllParametersFromTemplateList
                    If row.TemplateName = ScheduleTypeListBox.SelectedItem.ToString Then
                        ToRenameParameters.Add(row)
                        Dim NewRow As ParameterInfo
                        ' Each row of the selected template is queued for removal in its old form,
                        ' and a copy with the new TemplateName is queued for adding.
                        NewRow = row
                        NewRow.TemplateName = TemplateName
                        ToIncorporateParameters.Add(NewRow)
                    End If
                Next
            End If

            ' Each queued row is removed by value, taking out the first matching entry in the
            ' list.
            For Each row In ToRenameParameters
                AllParametersFromTemplateList.Remove(row)
            Next
            For Each row In ToIncorporateParameters
                row.TemplateName = TemplateName
                AllParametersFromTemplateList.Add(row)
            Next
            ' Writes the whole updated list back to the templates file, not just the rows that
            ' changed.
            TransferAllParametersToText()
            ' The new name is added to the list and the list box only once, even when the dialog
            ' returns an existing name.
            If CurrentTemplateList.Contains(TemplateName) = False Then
                CurrentTemplateList.Add(TemplateName)
                ScheduleTypeListBox.Items.Add(TemplateName)
            End If
            ' The old name is removed only when it differs from the chosen one. For example,
            ' renaming "Doors" to "Doors2" removes "Doors", while choosing "Doors" again leaves it
            ' in place.
            If ScheduleTypeListBox.SelectedItem IsNot Nothing AndAlso ScheduleTypeListBox.SelectedItem.ToString <> TemplateName Then
                CurrentTemplateList.Remove(ScheduleTypeListBox.SelectedItem.ToString)
                ScheduleTypeListBox.Items.Remove(ScheduleTypeListBox.SelectedItem.ToString)
            End If
            Try
                ' Reselects the new name. When IndexOf returns -1, SetSelected throws and the
                ' first item is selected instead.
                ScheduleTypeListBox.SetSelected(ScheduleTypeListBox.Items.IndexOf(TemplateName), True)
            Catch ex As Exception
                ScheduleTypeListBox.SetSelected(0, True)
            End Try
        Else
            MsgBox("Cancelled.", Title:="No Template Name Selected")
        End If
    End Sub

    ''' <summary>
    ''' Column positions are fixed indices in the grid, so reordering its columns requires changing
    ''' these numbers. Checking the box shows the detail columns and unchecking hides them.
    ''' </summary>
    Private Sub SelectedParamsShowDetailsCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles SelectedParamsShowDetailsCheckBox.CheckedChanged
        SelectedParamsDataGrid.Columns(3).Visible = SelectedParamsShowDetailsCheckBox.Checked     'Show Also In Instance
        SelectedParamsDataGrid.Columns(4).Visible = SelectedParamsShowDetailsCheckBox.Checked       'Group Under
        SelectedParamsDataGrid.Columns(5).Visible = SelectedParamsShowDetailsCheckBox.Checked        'Data Type
        SelectedParamsDataGrid.Columns(6).Visible = SelectedParamsShowDetailsCheckBox.Checked        'GUID
        SelectedParamsDataGrid.Columns(7).Visible = SelectedParamsShowDetailsCheckBox.Checked        'Group
        SelectedParamsDataGrid.Columns(13).Visible = SelectedParamsShowDetailsCheckBox.Checked   'Sort Order
    End Sub

    ''' <summary>
    ''' Columns 1 through 4 of the shared-parameter list are shown or hidden together, following the
    ''' checkbox state.
    ''' </summary>
    Private Sub ShowDetailsSPListCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles ShowDetailsSPListCheckBox.CheckedChanged
        SPListDataGrid.Columns(1).Visible = ShowDetailsSPListCheckBox.Checked
        SPListDataGrid.Columns(2).Visible = ShowDetailsSPListCheckBox.Checked
        SPListDataGrid.Columns(3).Visible = ShowDetailsSPListCheckBox.Checked
        SPListDataGrid.Columns(4).Visible = ShowDetailsSPListCheckBox.Checked
    End Sub

    Private Sub SelectedParamsDataGrid_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles SelectedParamsDataGrid.CellContentClick
    End Sub

    ''' <summary>
    ''' Captures the selection on mouse-up, after the grid has finished updating it, and stores it
    ''' in the selected field.
    ''' </summary>
    Private Sub SelectedParamsDataGrid_CellMouseUp(sender As Object, e As DataGridViewCellMouseEventArgs) Handles SelectedParamsDataGrid.CellMouseUp
        selected = SelectedParamsDataGrid.SelectedCells
    End Sub

    Private Sub SelectedParamsDataGrid_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles SelectedParamsDataGrid.DataError
        ' Setting ThrowException to False suppresses the grid's default exception for a cell value
        ' that does not fit its column.
        e.ThrowException = False
    End Sub

End Class
