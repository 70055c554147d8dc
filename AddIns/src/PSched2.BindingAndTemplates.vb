Imports Autodesk.Revit.DB
Imports System.IO

Partial Public Class PSched2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Binds a shared parameter to a category in doc, reusing an existing binding of the same name
    ''' where there is one. If the name is already bound to cat, nothing is written: the result is
    ''' True only when the data type and the binding kind both match. Otherwise the categories of
    ''' the existing bindings are merged with cat and the binding is replaced. Changing
    ''' ParameterBindings needs an open transaction in the Revit API; without one, the exception is
    ''' caught and the result is False.
    ''' </summary>
    Public Shared Function BindSharedParam(
doc As Document,
cat As Category,
paramName As String,
grpName As String,
paramType As ForgeTypeId,
visible As Boolean,
instanceBinding As Boolean,
GroupUnderGroup As ForgeTypeId,
ToolTip As String,
DeleteThisParam As Boolean,
UserModifiable As Boolean
) As Boolean

        Try
            ' Categories that cannot take bound parameters are rejected before anything is read or
            ' changed.
            If Not cat.AllowsBoundParameters Then Return False

            Dim app As Autodesk.Revit.ApplicationServices.Application = doc.Application
            Dim catSet As CategorySet = app.Create.NewCategorySet()
            Dim bindDef As Definition = Nothing

            ' Scan existing bindings
            Dim bmit As DefinitionBindingMapIterator = doc.ParameterBindings.ForwardIterator()
            ' Walks every parameter binding in the document, looking for definitions with the
            ' requested name.
            Do While bmit.MoveNext
                Dim def As Definition = bmit.Key
                Dim elementBinding As ElementBinding =
            CType(bmit.Current, ElementBinding)

                ' The match ignores case, so a request for "width" also matches an existing
                ' "Width" definition.
                If paramName.Equals(def.Name, StringComparison.CurrentCultureIgnoreCase) Then
                    ' --- DELETE EXISTING PARAM ---
                    If DeleteThisParam Then
                        ' Removing the binding also returns False, so False is the normal result
                        ' of a delete request as well as of a failure.
                        doc.ParameterBindings.Remove(def)
                        Return False
                    End If

                    ' --- REUSE EXISTING DEFINITION ---
                    bindDef = def

                    ' If already bound to this category, just validate binding type
                    If elementBinding.Categories.Contains(cat) Then

                        ' Check DataType if needed
                        If paramType <> def.GetDataType Then
                            ' The name is already bound to this category with a different data
                            ' type. The call gives up without changing the binding.
                            Return False
                        End If

                        If instanceBinding Then
                            If Not elementBinding.GetType() Is GetType(InstanceBinding) Then
                                Return False
                            End If
                        Else
                            If Not elementBinding.GetType() Is GetType(TypeBinding) Then
                                Return False
                            End If
                        End If

                        ' The name is already bound to cat with the same data type and the
                        ' requested kind, so the call reports success and writes nothing.
                        Return True
                    End If

                    ' Collect existing categories, then fall through to add
                    For Each bindcat As Category In elementBinding.Categories
                        ' Keeps the categories the name is already bound to, so the final binding
                        ' covers them as well as cat. If several bindings match the name, the
                        ' categories of all of them are gathered.
                        catSet.Insert(bindcat)
                    Next

                End If
            Loop

            ' --- OPEN SHARED PARAM FILE ---
            Dim sharedParamsFile As DefinitionFile = GetOrCreateSharedParamsFile(app)
            ' The shared parameter file is opened, and the group found or created in it, even when
            ' an existing definition is about to be reused.
            If sharedParamsFile Is Nothing Then Return False

            ' --- OPEN / CREATE DEFINITION GROUP ---
            Dim defGrp As DefinitionGroup = GetOrCreateSharedParamsGroup(sharedParamsFile, grpName)

            ' --- OBTAIN DEFINITION ---
            Dim categorySpecificDefinition As Definition
            ' When an existing binding matched, its definition is kept; paramType, visible,
            ' ToolTip and UserModifiable are then not applied.
            If bindDef Is Nothing Then
                ' Create or get existing definition (group may already contain it)
                categorySpecificDefinition = GetOrCreateSharedParamDefinition(defGrp, paramType, paramName, visible, ToolTip, UserModifiable)
            Else
                categorySpecificDefinition = bindDef
            End If

            ' --- BIND IT ---
            catSet.Insert(cat)

            ' Insert fails when the definition is already bound, and ReInsert then replaces the
            ' binding with the full catSet. Example: "Width" is bound to Doors and the call asks
            ' for Windows, so catSet is {Doors, Windows}, Insert returns False, and ReInsert binds
            ' both.
            If instanceBinding Then
                Dim instanceBind As InstanceBinding = Nothing
                instanceBind = app.Create.NewInstanceBinding(catSet)
                If doc.ParameterBindings.Insert(categorySpecificDefinition,
                                instanceBind,
                                GroupUnderGroup) Then
                    Return True
                Else
                    If doc.ParameterBindings.ReInsert(categorySpecificDefinition,
                                instanceBind,
                                GroupUnderGroup) Then
                        Return True
                    End If
                    Return False
                End If
            Else
                ' The same Insert-then-ReInsert path for type binding. An existing instance
                ' binding on other categories is replaced by a type binding over all the collected
                ' categories.
                Dim typeBind As TypeBinding = Nothing
                typeBind = app.Create.NewTypeBinding(catSet)
                If doc.ParameterBindings.Insert(categorySpecificDefinition,
                                typeBind,
                                GroupUnderGroup) Then
                    Return True
                Else
                    If doc.ParameterBindings.ReInsert(categorySpecificDefinition,
                                typeBind,
                                GroupUnderGroup) Then
                        Return True
                    End If
                    Return False
                End If
            End If

        Catch ex As Exception
            ' Any exception, such as one raised by a missing transaction, is swallowed and
            ' reported only as False.
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Returns the application's shared parameter file. When none is configured, it first creates
    ''' one in the user's Documents folder and points the application at it.
    ''' </summary>
    Public Shared Function GetOrCreateSharedParamsFile(
app As Autodesk.Revit.ApplicationServices.Application
) As DefinitionFile
        Dim filename As String = String.Empty

        Try
            filename = app.SharedParametersFilename

            ' Only an empty setting triggers creation; a configured path is opened as it is.
            If String.Empty = filename Then
                filename = Environment.GetFolderPath(
                    Environment.SpecialFolder.MyDocuments
                  ) & "\MyRevitSharedParams.txt"

                ' FileMode.Create empties any existing file of this name, so the new shared
                ' parameter file starts with no groups.
                Dim st As New FileStream(filename, FileMode.Create, FileAccess.Write)
                Dim sw As New StreamWriter(st, System.Text.Encoding.Unicode)
                sw.Close()

                ' Changes the shared parameter file setting on the Application object, so later
                ' calls in the session open this file.
                app.SharedParametersFilename = filename
            End If

            Return app.OpenSharedParameterFile()

        Catch ex As Exception
            ' Failures give Nothing with no message; BindSharedParam turns that into False.
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Points the application at filename. An existing file is kept with its contents, so new
    ''' groups and definitions are added to it; a missing file is created empty first. Unlike its
    ''' sibling, it shows a message on failure.
    ''' </summary>
    Public Shared Function CreateOrAppendSharedParamsFile(
app As Autodesk.Revit.ApplicationServices.Application,
filename As String
) As DefinitionFile
        Try
            If Not System.IO.File.Exists(filename) Then
                Dim st As New FileStream(filename, FileMode.Create, FileAccess.Write)
                Dim sw As New StreamWriter(st, System.Text.Encoding.Unicode)
                sw.Close()
            End If

            ' The setting is switched even when the application was using another file before.
            app.SharedParametersFilename = filename

            Return app.OpenSharedParameterFile()

        Catch ex As Exception
            MessageBox.Show _
              ("ERROR: Failed to create Shared Params File: " + ex.Message)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Finds the named group in defFile, or creates it when the lookup finds none; shows a message
    ''' and returns Nothing on failure.
    ''' </summary>
    Public Shared Function GetOrCreateSharedParamsGroup(
defFile As DefinitionFile,
grpName As String
) As DefinitionGroup
        Try
            Dim grp As DefinitionGroup = defFile.Groups.Item(grpName)

            ' Groups.Item gives Nothing for a name that is not present, which leads to the Create
            ' call.
            If grp Is Nothing Then
                grp = defFile.Groups.Create(grpName)
            End If

            Return grp

        Catch ex As Exception
            MessageBox.Show(
              String.Format(
                "ERROR: Failed to get or create Shared Params Group: {0}",
                ex.Message
              )
            )
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the named definition from defGrp, creating it with the given options only when the
    ''' name is not there yet.
    ''' </summary>
    Public Shared Function GetOrCreateSharedParamDefinition(
defGrp As DefinitionGroup,
parType As ForgeTypeId,
parName As String,
visible As Boolean,
ToolTip As String,
UserModifiable As Boolean
) As Definition
        Try
            Dim def As Definition =
              defGrp.Definitions.Item(parName)

            ' An existing definition is returned unchanged. If "Width" already exists as a length
            ' and parType asks for text, the length definition comes back and none of the options
            ' are applied.
            If def Is Nothing Then
                Dim defOptions As New ExternalDefinitionCreationOptions(
                  parName,
                  parType
                )

                defOptions.Visible = visible
                defOptions.UserModifiable = UserModifiable
                ' A Nothing tooltip becomes an empty description, so Description is never given
                ' Nothing.
                If ToolTip Is Nothing Then ToolTip = ""
                defOptions.Description = ToolTip 'This sets the tooltip.

                def = defGrp.Definitions.Create(defOptions)
            End If

            Return def

        Catch ex As Exception
            ' Failures give Nothing with no message.
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Writes the TypeId of every spec known to SpecUtils, one per line, in Unicode to a fixed file
    ''' name in RFToolsFilesPath, overwriting the previous export, and then opens that file.
    ''' </summary>
    Private Sub ExportDataTypesToCSV()

        Dim filepath As String = RFToolsFilesPath & "ParameterDataTypesList2023_AllForge.csv"

        Dim FileStream As New FileStream(filepath, FileMode.Create, FileAccess.Write)
        Dim fileWriter As New StreamWriter(FileStream, System.Text.Encoding.Unicode)
        Dim datalist As New Generic.List(Of String)

        For Each item As ForgeTypeId In SpecUtils.GetAllSpecs()
            datalist.Add(item.TypeId)
        Next

        ' Sorted with the default string comparer, so the file is in alphabetical rather than API
        ' order.
        datalist.Sort()

        For Each addstring As String In datalist
            fileWriter.WriteLine(addstring)
        Next

        ' The writer is closed before the open attempt, so the content is flushed and the file
        ' handle released.
        fileWriter.Close()

        Try
            ' If opening fails, only a message is shown; the written file stays in place.
            FileRoutines.OpenPathOrWebLink(filepath)
        Catch ex As Exception
            MsgBox("Cannot open File: " & filepath & vbCrLf & "Error: " & ex.ToString,
               MsgBoxStyle.ApplicationModal)
        End Try

    End Sub
    Private Sub ExportGroupsToCSV()
    End Sub
    ''' <summary>
    ''' Copies an edited cell of SelectedParamsDataGrid into the matching ParameterInfo, choosing
    ''' the field by column index.
    ''' </summary>
    Private Sub SelectedParamsDataGrid_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles SelectedParamsDataGrid.CellEndEdit
        Dim cell As Windows.Forms.DataGridViewCell = SelectedParamsDataGrid.CurrentCell
        Dim template As ParameterInfo
        Dim ModifyCell As Boolean = False
        'If the cell is undefined or nothing, just exit.
        If cell Is Nothing Then
            Exit Sub
        Else
            ' The entry is rebuilt from the edited row, so it reflects the row's other columns as
            ' well as the new cell value.
            template = GetParameterInfoFromSelectedDataGridRow(SelectedParamsDataGrid.Rows(cell.RowIndex))
        End If
        ' The entry is removed here and added again at the end, so after an edit it moves to the
        ' end of SelectedParameterList.
        SelectedParameterList.Remove(template)

        ' A cleared cell holds Nothing; setting it to "" lets the ToString calls below run.
        If cell.Value Is Nothing Then
            cell.Value = ""
        End If

        ' Columns 1, 2, 5 and 7 to 13 are mapped; edits in any other column change nothing in the
        ' entry.
        If cell.ColumnIndex = 1 Then
            template.InstanceOrType = cell.Value.ToString
        ElseIf cell.ColumnIndex = 2 Then
            template.GroupUnder = cell.Value.ToString
        ElseIf cell.ColumnIndex = 7 Then
            template.Visible = cell.Value.ToString
        ElseIf cell.ColumnIndex = 5 Then
            template.GroupName = cell.Value.ToString
        ElseIf cell.ColumnIndex = 8 Then
            If cell.Value Is Nothing Then
                template.ParamToReplace = ""
            Else
                template.ParamToReplace = cell.Value.ToString
            End If

        ElseIf cell.ColumnIndex = 9 Then
            If cell.Value Is Nothing Then
                template.MapToElecConnector = ""
            Else
                template.MapToElecConnector = cell.Value.ToString
            End If

        ElseIf cell.ColumnIndex = 10 Then
            If cell.Value Is Nothing Then
                template.Data = ""
            Else
                template.Data = cell.Value.ToString
            End If
        ElseIf cell.ColumnIndex = 11 Then
            If cell.Value Is Nothing Then
                template.Formula = ""
            Else
                template.Formula = cell.Value.ToString
            End If
        ElseIf cell.ColumnIndex = 12 Then
            If cell.Value Is Nothing Then
                template.Tooltip = ""
            Else
                template.Tooltip = cell.Value.ToString
            End If
        ElseIf cell.ColumnIndex = 13 Then
            If cell.Value Is Nothing Then
                template.UserModifiable = "1"
            Else
                template.UserModifiable = cell.Value.ToString
            End If
        End If

        SelectedParameterList.Add(template)

    End Sub
    ''' <summary>
    ''' Deletes the rows selected in SPListDataGrid from the source chosen by the radio buttons. In
    ''' a family document, the parameters are removed from FamilyManager; in schedule template mode,
    ''' the entries are removed from the selected template and the template data is written back.
    ''' </summary>
    Private Sub DeleteFromSourceButton_Click(sender As Object, e As EventArgs) Handles DeleteFromSourceButton.Click
        If CurrentDocumentRadioButton.Checked Then


            Dim MyTransaction As Transaction = Nothing
            Try
                ' Define MyDoc, MyApp and Transaction:
                Dim MyApp As Autodesk.Revit.ApplicationServices.Application = MyDoc.Application


                ' Get family document
                If MyDoc.IsFamilyDocument Then
                    ' Define the MessageBox properties
                    Dim message As String = "Are you sure you want to delete selected parameters from the current family?"
                    Dim title As String = "Confirm Delete"
                    Dim buttons As MessageBoxButtons = MessageBoxButtons.YesNo
                    Dim icon As MessageBoxIcon = MessageBoxIcon.Question ' Use a suitable icon
                    Dim defaultButton As MessageBoxDefaultButton = MessageBoxDefaultButton.Button1

                    ' Show the MessageBox
                    Dim result As DialogResult = MessageBox.Show(message, title, buttons, icon, defaultButton)
                    If result = DialogResult.No Then
                        ' Exit the function if 'No' is clicked
                        Exit Sub
                    End If
                    ' All removals share one transaction. A failure on one parameter is caught
                    ' inside the loop, so the rest are still removed and committed.
                    MyTransaction = New Transaction(MyDoc, "Delete Parameters")
                    MyTransaction.Start()
                    Dim SelectedRowCount As Integer = SPListDataGrid.SelectedRows.Count
                    If SelectedRowCount <> 0 Then
                        ' >>>>>>>for delete, use BuiltInParameter table to segregate deletions.<<<<<<<<<
                        'Will need to use planned Transaction to have this work.  Can't delete any parameters not yet deployed.
                        For i As Integer = SelectedRowCount - 1 To 0 Step -1
                            Dim row As DataGridViewRow = SPListDataGrid.SelectedRows(i)
                            ' Column 2 holds the GUID text and column 0 the parameter name.
                            Dim RowGUID As String = row.Cells(2).Value.ToString
                            Dim Name As String = row.Cells(0).Value.ToString
                            Dim lastpar As FamilyParameter
                            Dim MyGUID As New Guid
                            ' Shared parameters are looked up by GUID. A row with an empty GUID or
                            ' "<Not Shared>" is looked up by name instead, e.g. a family parameter
                            ' "Depth" shown with "<Not Shared>".
                            If RowGUID <> "" And RowGUID <> "<Not Shared>" Then
                                MyGUID = New Guid(RowGUID)
                                lastpar = MyDoc.FamilyManager.Parameter(MyGUID)
                                If lastpar IsNot Nothing Then
                                    Try
                                        MyDoc.FamilyManager.RemoveParameter(lastpar)
                                    Catch ex As Exception
                                        MsgBox("Unable to delete parameter: " & Name & vbCrLf & ex.Message,
                    MsgBoxStyle.ApplicationModal)
                                    End Try

                                End If
                            ElseIf Name <> "" Then
                                lastpar = MyDoc.FamilyManager.Parameter(Name)
                                If lastpar IsNot Nothing Then
                                    Try
                                        MyDoc.FamilyManager.RemoveParameter(lastpar)
                                    Catch ex As Exception
                                        ' Errors whose message contains "builtIn" are suppressed,
                                        ' so built-in parameters are skipped silently and only
                                        ' other failures are reported.
                                        If Not ex.Message.Contains("builtIn") Then
                                            MsgBox("Unable to delete parameter: " & Name & vbCrLf & ex.Message,
                                                   MsgBoxStyle.ApplicationModal)
                                        End If
                                    End Try

                                End If
                            End If
                        Next

                    End If
                    ' The lists are refreshed only after the commit, so the grid shows the family
                    ' as it is after the deletions.
                    MyTransaction.Commit()
                    ' Update Parameter List 1 and 2 to keep them current and re-read templates:
                    GetCurrentParameterListFromCurrentDoc()
                    FillListFromCurrentParameterList()

                    MsgBox("Selected parameters (non-BuiltIn) have been deleted from the family.",
                   MsgBoxStyle.ApplicationModal, "Finished Delete")
                Else
                    MsgBox("This button has not been programmed yet for projects.",
                           MsgBoxStyle.ApplicationModal)
                    Exit Sub
                End If
            Catch ex As Exception
                MsgBox(ex.Message,
                       MsgBoxStyle.ApplicationModal)
                If MyTransaction IsNot Nothing Then
                    If MyTransaction.GetStatus() = TransactionStatus.Started Then
                        MyTransaction.RollBack()
                    End If
                    MyTransaction.Dispose()
                End If

            End Try

        ElseIf SPFileRadioButton.Checked Then
            'delete from a selected SP File

            MsgBox("This button has not been programmed yet for SP Files.",
                   MsgBoxStyle.ApplicationModal)
        ElseIf ScheduleTemplatesRadioButton.Checked Then
            'modify current template
            Dim message As String = "Are you sure you want to delete selected parameters from the schedule template?"
            Dim title As String = "Confirm Delete"
            Dim buttons As MessageBoxButtons = MessageBoxButtons.YesNo
            Dim icon As MessageBoxIcon = MessageBoxIcon.Question ' Use a suitable icon
            Dim defaultButton As MessageBoxDefaultButton = MessageBoxDefaultButton.Button1

            ' Show the MessageBox
            Dim result As DialogResult = MessageBox.Show(message, title, buttons, icon, defaultButton)
            If result = DialogResult.No Then
                ' Exit the function if 'No' is clicked
                Exit Sub
            End If
            ' With no template selected in ScheduleTypeListBox, the name is empty and nothing is
            ' deleted.
            Dim SelectedScheduleName As String = If(ScheduleTypeListBox.SelectedItem Is Nothing, "", ScheduleTypeListBox.SelectedItem.ToString)
            If SelectedScheduleName <> "" Then
                ' Create Sub List of parameters in ALL_FROM_TemplateList that
                ' have templatename = SelectedScheduleName,
                ' And remove all from ALL_In_TemplateList
                Dim TempParameterList As IList(Of ParameterInfo) = New List(Of ParameterInfo)
                ' Takes every entry of the selected template out of the full list; the entries
                ' that are kept come back from CurrentParameterList below.
                For Each item As ParameterInfo In AllParametersFromTemplateList
                    If item.TemplateName = SelectedScheduleName Then
                        TempParameterList.Add(item)
                    End If
                Next
                For Each item As ParameterInfo In TempParameterList
                    AllParametersFromTemplateList.Remove(item)
                Next

                Dim SelectedFromDataGridParameterList As IList(Of ParameterInfo) = New List(Of ParameterInfo)
                Dim SelectedRowCount As Integer = SPListDataGrid.SelectedRows.Count
                If SelectedRowCount <> 0 Then
                    ' >>>>>>>for delete, use BuiltInParameter table to segregate deletions.<<<<<<<<<
                    'Will need to use planned Transaction to have this work.  Can't delete any parameters not yet deployed.
                    For i As Integer = SelectedRowCount - 1 To 0 Step -1
                        Dim row As DataGridViewRow = SPListDataGrid.SelectedRows(i)
                        Dim RowGUID As String = row.Cells(2).Value.ToString
                        Dim Name As String = row.Cells(0).Value.ToString
                        'Find the parameter in the List with this Name and GUID and ScheduleName 
                        For Each item As ParameterInfo In CurrentParameterList
                            If item.GUID = RowGUID And item.Name = Name And item.TemplateName = SelectedScheduleName Then
                                SelectedFromDataGridParameterList.Add(item)
                                Exit For
                            End If
                        Next
                    Next

                End If
                ' What stays in CurrentParameterList becomes the new content of the template in
                ' the full list.
                For Each item As ParameterInfo In SelectedFromDataGridParameterList
                    CurrentParameterList.Remove(item)
                Next
                For Each item As ParameterInfo In CurrentParameterList
                    AllParametersFromTemplateList.Add(item)
                Next
                ' A template with no entries left is dropped from both the list box and
                ' CurrentTemplateList.
                If CurrentParameterList.Count = 0 Then
                    ScheduleTypeListBox.Items.Remove(SelectedScheduleName)
                    CurrentTemplateList.Remove(SelectedScheduleName)
                End If
                TransferAllParametersToText()

                ' Reselects the current item, or the first one when none is selected, so the list
                ' box always has a selection while it holds items.
                If ScheduleTypeListBox.Items.Count > 0 Then
                    If ScheduleTypeListBox.SelectedIndex >= 0 Then
                        ScheduleTypeListBox.SetSelected(ScheduleTypeListBox.SelectedIndex, True)
                    Else
                        ScheduleTypeListBox.SetSelected(0, True)
                    End If

                End If

                MsgBox("Selected parameters have been deleted from the template.",
                   MsgBoxStyle.ApplicationModal, "Finished Delete")

            End If
        End If
    End Sub
    ''' <summary>
    ''' Lets the user pick an existing .rfps template file or type a new name. A new name is seeded
    ''' with the bundled template bytes, both the new and the previous path are saved to
    ''' RFSettings.ini, and the template is read when template mode is on.
    ''' </summary>
    Private Sub TemplateBrowseButton_Click(sender As Object, e As EventArgs) Handles TemplateBrowseButton.Click
        ' CreateDirectory does nothing if the folder already exists, so the dialog always has a
        ' valid starting folder.
        FileIO.FileSystem.CreateDirectory(RFToolsFilesPath)
        Dim prevdir As String = RFToolsFilesPath
        Dim FileBrowser As New OpenFileDialog With {
            .InitialDirectory = prevdir,
            .AddExtension = True,
            .Title = "Open or Create",
            .CheckFileExists = False,
            .Filter = "Template files|*.rfps"}
        Dim DialogResult As DialogResult
        Try
            ' If ShowDialog throws, DialogResult keeps its default of None, so the OK branch below
            ' is skipped.
            DialogResult = FileBrowser.ShowDialog
        Catch ex As Exception
            MsgBox("Autodesk Revit Version .Net Framework is not compatible with .NET framework required for browsing files on BIM360.  Autodesk fixed this in Revit 2019 and later.",
                    MsgBoxStyle.ApplicationModal,
                    ".NET Framework Mismatch")
        End Try

        If DialogResult = Windows.Forms.DialogResult.OK Then
            Try
                Dim previous_template_file_path As String = CurrentTemplateFileBox.Text
                Dim RFToolsIniPath As String = RFToolsFilesPath & "RFSettings.ini"
                MyTemplatesFilePath = FileBrowser.FileName

                ' A typed name that does not exist yet is created with the bundled default
                ' template content.
                If Not System.IO.File.Exists(MyTemplatesFilePath) Then
                    Try
                        System.IO.File.WriteAllBytes(MyTemplatesFilePath, My.Resources.ParameterSchedulerTemplates)
                    Catch ex As Exception
                        MsgBox("Unable to find or create templates file: " & MyTemplatesFilePath,
                                MsgBoxStyle.ApplicationModal,
                                "Missing File")
                    End Try
                End If

                'save previous file path to .ini
                Dim UserName As String = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)
                Dim NewPrevFilePath As String
                NewPrevFilePath = previous_template_file_path
                ' Paths under the profile folder are stored with the token, e.g.
                ' C:\Users\a\Tmpl\x.rfps with profile C:\Users\a is stored as
                ' %UserProfile%\Tmpl\x.rfps.
                If previous_template_file_path.StartsWith(UserName) Then
                    NewPrevFilePath = previous_template_file_path.Replace(UserName, "%UserProfile%")
                End If
                FileRoutines.WriteorCreateValueAndIni(RFToolsIniPath, "ParameterSchedulerTemplatePreviousPath", NewPrevFilePath)

                ' The guard is lowered while Text is set, so the SelectedIndexChanged handler does
                ' not save and read a second time.
                DoneInitializing = False
                CurrentTemplateFileBox.Text = MyTemplatesFilePath
                DoneInitializing = True
                'Save new file path to .ini and Fill the ComboBox
                Dim NewTemplateFilePath As String = MyTemplatesFilePath
                If MyTemplatesFilePath.StartsWith(UserName) Then
                    NewTemplateFilePath = MyTemplatesFilePath.Replace(UserName, "%UserProfile%")
                End If
                FileRoutines.WriteorCreateValueAndIni(RFToolsIniPath, "ParameterSchedulerTemplatePath", NewTemplateFilePath)
                ' The ComboBox keeps a two-entry history: the new path first, then the previous
                ' one.
                CurrentTemplateFileBox.Items.Clear()
                CurrentTemplateFileBox.Items.Add(MyTemplatesFilePath)
                CurrentTemplateFileBox.Items.Add(previous_template_file_path)
                RefreshVisibilityFromRadionSelection()
                If ScheduleTemplatesRadioButton.Checked Then
                    ' Only a path ending in xlsx, in any letter case, goes to the Excel reader;
                    ' every other path goes to the text reader.
                    If MyTemplatesFilePath.EndsWith("xlsx", StringComparison.OrdinalIgnoreCase) Then
                        ReadExcelTemplateToArray()
                    Else
                        ReadTextTemplateToArray()
                    End If

                End If
            Catch ex As Exception
                MsgBox("Cannot load File: " & FileBrowser.FileName & vbCrLf & "Error: " & ex.ToString,
                   MsgBoxStyle.ApplicationModal)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Switches to the template path chosen in the ComboBox, saves the old and new paths to
    ''' RFSettings.ini with the %UserProfile% token, and rereads the template in template mode.
    ''' </summary>
    Private Sub CurrentTemplateFileBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CurrentTemplateFileBox.SelectedIndexChanged
        ' Check Changed Proj path, if same as current proj path just do nothing
        ' Replace Current Path with New Path
        ' Write New Path to .ini
        If Not DoneInitializing Then Exit Sub

        ' The previous path comes from MyTemplatesFilePath, not from the ComboBox, because the
        ' ComboBox already shows the new choice.
        Dim previous_template_file_path As String = MyTemplatesFilePath
        Dim RFToolsIniPath As String = RFToolsFilesPath & "RFSettings.ini"
        MyTemplatesFilePath = CurrentTemplateFileBox.Text
        Dim UserName As String = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)
        'save previous file path to .ini
        If previous_template_file_path.StartsWith(UserName) Then
            previous_template_file_path = previous_template_file_path.Replace(UserName, "%UserProfile%")
        End If
        FileRoutines.WriteorCreateValueAndIni(RFToolsIniPath, "ParameterSchedulerTemplatePreviousPath", previous_template_file_path)

        'Save new file path to .ini
        Dim NewTemplateFilePath As String = MyTemplatesFilePath
        If MyTemplatesFilePath.StartsWith(UserName) Then
            NewTemplateFilePath = MyTemplatesFilePath.Replace(UserName, "%UserProfile%")
        End If
        ' The ComboBox items are left as they are; only the ini values and MyTemplatesFilePath
        ' change.
        FileRoutines.WriteorCreateValueAndIni(RFToolsIniPath, "ParameterSchedulerTemplatePath", NewTemplateFilePath)

        If ScheduleTemplatesRadioButton.Checked Then
            If MyTemplatesFilePath.EndsWith("xlsx", StringComparison.OrdinalIgnoreCase) Then
                ReadExcelTemplateToArray()
            Else
                ReadTextTemplateToArray()
            End If

        End If

    End Sub
    ''' <summary>
    ''' Saves SelectedParameterList under a template name chosen in SPTemplateSave, replacing any
    ''' entries that name already had, and writes all templates back.
    ''' </summary>
    Private Sub SaveTemplateButton_Click(sender As Object, e As EventArgs) Handles SaveTemplateButton.Click

        ' Stops before any change if the file cannot be opened with an exclusive lock.
        If FileInUse(MyTemplatesFilePath) Then
            MsgBox("File: " & MyTemplatesFilePath & " is in use or read-only.  Check file permissions or try saving to a different file.",
                      MsgBoxStyle.ApplicationModal, "Permission Denied")
            Exit Sub
        End If

        ' Rereads the file when the loaded data came from another path, so the merge below does
        ' not write the old file's templates into the new one.
        If LastReadTemplateFile <> MyTemplatesFilePath Then
            If MyTemplatesFilePath.EndsWith("xlsx", StringComparison.OrdinalIgnoreCase) Then
                ReadExcelTemplateToArray()
            Else
                ReadTextTemplateToArray()
            End If
        End If

        ' An empty SelectedName means the dialog was closed without a choice.
        Dim SaveTemplateNameForm As New SPTemplateSave(CurrentTemplateList)
        SaveTemplateNameForm.ShowDialog()
        Dim Name As String = SaveTemplateNameForm.SelectedName

        If Name <> "" Then
            ' Create Sub List of parameters in ALL_FROM_TemplateList that
            ' have templatename = SelectedScheduleName,
            ' And remove all from ALL_In_TemplateList
            Dim TempParameterList As IList(Of ParameterInfo) = New List(Of ParameterInfo)
            ' Replacement by name: if "Doors" had 5 entries and SelectedParameterList has 3, then
            ' "Doors" holds exactly those 3 after the save.
            For Each item As ParameterInfo In AllParametersFromTemplateList
                If item.TemplateName = Name Then
                    TempParameterList.Add(item)
                End If
            Next
            For Each item As ParameterInfo In TempParameterList
                AllParametersFromTemplateList.Remove(item)
            Next
            For Each item As ParameterInfo In SelectedParameterList
                ' The entries of SelectedParameterList are retagged in place and added to the full
                ' list as they are.
                item.TemplateName = Name
                AllParametersFromTemplateList.Add(item)
            Next
            TransferAllParametersToText()

            ' Add New name to ScheduleTypeListBox and CurrentTemplateList
            If Not CurrentTemplateList.Contains(Name) Then
                CurrentTemplateList.Add(Name)
                ScheduleTypeListBox.Items.Add(Name)
            End If

            If ScheduleTypeListBox.Items.Count > 0 Then
                If ScheduleTypeListBox.SelectedIndex >= 0 Then
                    ScheduleTypeListBox.SetSelected(ScheduleTypeListBox.SelectedIndex, True)
                Else
                    ScheduleTypeListBox.SetSelected(0, True)
                End If

            End If

        Else
            MsgBox("Cancelled.",
                       MsgBoxStyle.ApplicationModal, "No Template Name Selected")
        End If
    End Sub
    ''' <summary>
    ''' Reports whether sFile cannot be opened for exclusive read-write. A missing file, or one that
    ''' opens and closes cleanly, falls off the end, which in VB returns the default False.
    ''' </summary>
    Function FileInUse(ByVal sFile As String) As Boolean
        'Parameters: Path to the file
        'Returns: True is file in use, false otherwise.
        If File.Exists(sFile) Then
            Try
                'Open the file for binary input/output using FileSystem.  
                'File remains locked if open or read-only, and will return an error.
                Dim iFilenum As Short = FileSystem.FreeFile()
                ' Binary ReadWrite with LockReadWrite fails when another process holds the file
                ' open or the file is read-only; any such failure gives True.
                FileSystem.FileOpen(iFilenum, sFile, OpenMode.Binary, OpenAccess.ReadWrite, OpenShare.LockReadWrite)
                FileSystem.FileClose(iFilenum)
            Catch
                Return True
            End Try
        End If
    End Function
End Class
