Imports System.IO.Path
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.IO

Partial Public Class PSched2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works inside one transaction: it writes the chosen definitions to a temporary shared
    ''' parameter file, points the application at that file, and matches each ParameterInfo to a
    ''' definition by GUID. It then clears name and GUID clashes, replaces or adds the parameter,
    ''' and queues it. Formulas and values are set only after every parameter exists, then the
    ''' original file setting is restored and the work is committed.
    ''' </summary>
    Private Sub SetFamilyDocumentParameters(MyDoc As Document, MyParameterListToCreate As IList(Of ParameterInfo))

        ' Each overwritten shared name is stored once as "[Name]", so overwriting Width and Depth
        ' gives "[Width][Depth]" for the closing message.
        Dim DidOverwriteMsg As Boolean = False
        Dim DidOverwriteMsgParams As String = ""

        ' An empty list returns before any transaction starts, so the family is left untouched.
        If MyParameterListToCreate.Count = 0 Then
            MsgBox("No parameters are selected.", vbApplicationModal, "Select Parameters")
            Exit Sub
        End If

        ' Every removal, rename, replacement and value change below belongs to this single
        ' transaction; it is rolled back only when the user cancels the file retry.
        Dim MyTrans As Transaction = New Transaction(MyDoc, "Parameter Scheduler")
        MyTrans.Start()
        'Make sure there is at least one family type
        If MyDoc.FamilyManager.CurrentType Is Nothing Then
            ' A family with no current type gets one, so SetParamDataForFamilyTypes always has a
            ' type to make current and write values into.
            MyDoc.FamilyManager.NewType("Standard")
        End If

        'Create Parameters
        Dim iterator As FamilyParameterSetIterator = MyDoc.FamilyManager.Parameters.GetEnumerator()
        Dim iteratorPersistent As FamilyParameterSetIterator = iterator

        'Read and write all parameters from shared parameter file that has been pre-filtered to the selected group
        Dim TempPathAndFile As String = RFToolsFilesPath & "TempParamTransfer.txt"
        ' Removes any temporary file left by an earlier run before the export writes it again; a
        ' missing file or a failed delete is ignored.
        Try
            FileIO.FileSystem.DeleteFile(TempPathAndFile,
                                         FileIO.UIOption.OnlyErrorDialogs,
                                         FileIO.RecycleOption.SendToRecycleBin)
        Catch ex As Exception

        End Try

        ' Saved before the export so it can be restored after creation; the export itself puts the
        ' setting back to its value at the start, so the temporary file is set again on the next
        ' line.
        Dim OriginalSharedParamFile As String = MyDoc.Application.SharedParametersFilename
        ' When the export reports False, all creation is skipped, but the filename is still
        ' restored and the transaction, which may hold a new "Standard" type, is still committed.
        If ExportSelectedParametersToFile(TempPathAndFile, MyParameterListToCreate) = True Then
            ' OpenSharedParameterFile then reads only the temporary file, so the search below sees
            ' only the exported definitions.
            MyDoc.Application.SharedParametersFilename = TempPathAndFile
TryAgain:
            ' The missing-file check repeats for as long as the user picks Retry; Cancel rolls
            ' back the transaction, including any new type, and leaves the method.
            If Not File.Exists(TempPathAndFile) Then
                MsgBox("Cannot locate shared parameter file at: " & TempPathAndFile, vbApplicationModal, Nothing)
                Dim ThisResult = MessageBox.Show("Cannot access shared parameter file at:" & TempPathAndFile & vbCrLf & vbCrLf & "Try again?",
                                         "File Access",
                                         MessageBoxButtons.RetryCancel,
                                         MessageBoxIcon.Warning)
                If ThisResult = DialogResult.Retry Then
                    GoTo TryAgain
                Else
                    MyDoc.Application.SharedParametersFilename = OriginalSharedParamFile
                    MyTrans.RollBack()
                    Exit Sub
                End If
            End If

            Dim NewParameterIsInstance As Boolean = False
            ' Holds the last parameter created or replaced and is carried over from one list entry
            ' to the next.
            Dim NewlyCreatedParameter As FamilyParameter = Nothing
            Dim ReplaceNameHolderParameter As FamilyParameter = Nothing
            Dim TempRenamedNameHolderParameter As FamilyParameter = Nothing
            Dim NewParameterNameHolderParameterToRename As FamilyParameter = Nothing

            Dim NewParameterInfo As ParameterInfo
            Try
                ' Every definition matched below comes from this file, which holds the GUIDs that
                ' ExportSelectedParametersToFile wrote back.
                Dim myfile As DefinitionFile = MyDoc.Application.OpenSharedParameterFile
                ' Builds a comma-separated list of names with no matching definition, for example
                ' "Width, Depth".
                Dim ParamsNotFound As String = ""

                Dim ThisParamDataAndFormulaGroup As ParamDataFormulaGroup
                ' Collects each parameter with its info, so formulas and values are set only after
                ' every parameter exists and a formula can name a parameter that comes later in
                ' the list.
                Dim listToSetParamData As New List(Of ParamDataFormulaGroup)

                For Each NewParameterInfo In MyParameterListToCreate
                    Dim ParamFound As Boolean = False
                    Dim TempNamedParameterToReplace As FamilyParameter = Nothing
                    ' Keeps its default value when the info has no GUID or is marked "<Not
                    ' Shared>"; a GUID string the Guid constructor cannot parse throws, the outer
                    ' Catch takes it and the remaining entries are not processed.
                    Dim ID As New Guid
                    'Convert the GUID from string to a GUID type.
                    If NewParameterInfo.GUID <> "" And NewParameterInfo.GUID <> "<Not Shared>" Then
                        ID = New Guid(NewParameterInfo.GUID)
                    End If

                    ' Every group and definition is scanned for the GUID; once one matches and is
                    ' handled, GoTo NextParameterInfo leaves both loops, so only the first match
                    ' is used.
                    For Each group As DefinitionGroup In myfile.Groups
                        For Each definition As Definition In group.Definitions
                            Dim externalDef = CType(definition, ExternalDefinition)
                            If externalDef.GUID = ID Then
                                ParamFound = True
                                'This parameter has been found.  Now, check for an existing parameter of the same name and create it
                                If NewParameterInfo.InstanceOrType = "Instance" Then
                                    NewParameterIsInstance = True
                                Else
                                    NewParameterIsInstance = False
                                End If

                                ' The same group id is used for every add and replace done for
                                ' this entry.
                                Dim thisParamGroup As ForgeTypeId = ReturnParameterGroupFromName(NewParameterInfo.GroupUnder)

                                ' Set when an existing parameter with this GUID was removed so
                                ' that the named parameter can take its place; the add branch then
                                ' creates the parameter even when the create-if-missing box is
                                ' unchecked.
                                Dim ParamListFound As Boolean = False
                                ' Set after a failed replacement so that the second pass from
                                ' ReplaceAgain skips the replace branch and does not report the
                                ' same failure again.
                                Dim ParamReplaced As Boolean = False
' Re-entered from the replacement failure handler; every step from here runs again with
' ParamReplaced set.
ReplaceAgain:
                                Dim ReplaceThisParameter As FamilyParameter = MyDoc.FamilyManager.Parameter(ID)
                                ' When the family already has this GUID, it is either removed, so
                                ' another parameter can be converted to it, or moved to the name
                                ' "TempParamToReplace", which the replace branch below then turns
                                ' back into the shared definition; any failure here is ignored.
                                If ReplaceThisParameter Is Nothing = False Then
                                    Try
                                        If NewParameterInfo.ParamToReplace <> "" Then
                                            'Remove it for replacement later
                                            MyDoc.FamilyManager.RemoveParameter(ReplaceThisParameter)
                                            ParamListFound = True
                                        Else
                                            ' Only one parameter can carry this fixed name, so one
                                            ' left over from an earlier entry is removed first.
                                            TempNamedParameterToReplace = MyDoc.FamilyManager.Parameter("TempParamToReplace")
                                            If TempNamedParameterToReplace Is Nothing = False Then
                                                Try
                                                    MyDoc.FamilyManager.RemoveParameter(TempNamedParameterToReplace)
                                                Catch ex As Exception
                                                End Try
                                            End If
                                            NewlyCreatedParameter = MyDoc.FamilyManager.ReplaceParameter(ReplaceThisParameter, "TempParamToReplace", thisParamGroup, NewParameterIsInstance)
                                            ' Changing ParamToReplace sends this entry down the
                                            ' replace branch, which looks up the temporary
                                            ' parameter by this name.
                                            NewParameterInfo.ParamToReplace = "TempParamToReplace"
                                            MyDoc.FamilyManager.RemoveParameter(ReplaceThisParameter)
                                        End If
                                    Catch ex As Exception
                                    End Try
                                End If

                                'ParamData may already exist
                                Dim ReplaceSameNameParameter As FamilyParameter = MyDoc.FamilyManager.Parameter(NewParameterInfo.Name)
                                ' A clash by name is moved aside as Name_old: for example, a
                                ' non-shared "Width" becomes "Width_old", and a shared "Width" is
                                ' replaced by a family parameter "Width_old" and listed in the
                                ' overwrite message; the lookups below also try the "_old" name.
                                If ReplaceSameNameParameter Is Nothing = False Then
                                    Try
                                        If ReplaceSameNameParameter.IsShared = False Then
                                            MyDoc.FamilyManager.RenameParameter(ReplaceSameNameParameter, ReplaceSameNameParameter.Definition.Name & "_old")
                                            'The old parameter will be replaced after transfer of formulas and data
                                        Else
                                            ' Checked so the same name appears only once even when
                                            ' several entries hit it.
                                            If Not DidOverwriteMsgParams.Contains("[" & ReplaceSameNameParameter.Definition.Name & "]") Then
                                                DidOverwriteMsgParams = DidOverwriteMsgParams & "[" & ReplaceSameNameParameter.Definition.Name & "]"
                                            End If
                                            NewlyCreatedParameter = MyDoc.FamilyManager.ReplaceParameter(ReplaceSameNameParameter, ReplaceSameNameParameter.Definition.Name & "_old", thisParamGroup, NewParameterIsInstance)
                                            DidOverwriteMsg = True
                                        End If
                                    Catch ex As Exception
                                    End Try
                                End If

                                Try
                                    'Replaced or created?
                                    If NewParameterInfo.ParamToReplace <> "" Then
                                        ' This marker deletes the parameter with this name, or
                                        ' failing that its "_old" copy, and queues nothing for
                                        ' formulas or values.
                                        If NewParameterInfo.ParamToReplace = "*Delete This Parameter*" Then
                                            'The Parameter to delete was to replace another parameter, but the formulas required both parameters
                                            Dim ParamToDelete = MyDoc.FamilyManager.Parameter(NewParameterInfo.Name)
                                            If ParamToDelete Is Nothing Then
                                                ParamToDelete = MyDoc.FamilyManager.Parameter(NewParameterInfo.Name & "_old")
                                            End If
                                            If ParamToDelete Is Nothing = False Then
                                                MyDoc.FamilyManager.RemoveParameter(ParamToDelete)
                                            End If
                                        Else
                                            ' Tried by the exact name first, then with "_old"; for
                                            ' example, ParamToReplace "Width" renamed just above
                                            ' is found as "Width_old".
                                            Dim ParamToCopyFrom = MyDoc.FamilyManager.Parameter(NewParameterInfo.ParamToReplace)
                                            If ParamToCopyFrom Is Nothing Then
                                                'The parameter to copy to may have just been named "_old" from the parameter to be replaced
                                                ParamToCopyFrom = MyDoc.FamilyManager.Parameter(NewParameterInfo.ParamToReplace & "_old")
                                            End If
                                            ' Once a replacement has failed, ParamReplaced sends
                                            ' the second pass to the add branch instead of trying
                                            ' the replacement again.
                                            If ParamToCopyFrom Is Nothing = False And ParamReplaced = False Then
                                                'Replace with an existing parameter
                                                Try
                                                    Dim MakeParamTypeOrInstance As Boolean = False
                                                    ' The replacement keeps the source's instance or
                                                    ' type setting, and this flag asks for a change
                                                    ' afterwards when the entry wants the other kind.
                                                    If NewParameterIsInstance <> ParamToCopyFrom.IsInstance Then
                                                        MakeParamTypeOrInstance = True
                                                    End If
                                                    ' The existing family parameter is converted to the
                                                    ' shared definition in place, so it keeps its
                                                    ' position among the family's parameters.
                                                    NewlyCreatedParameter = MyDoc.FamilyManager.ReplaceParameter(ParamToCopyFrom,
                                                                                                                 externalDef,
                                                                                                                 thisParamGroup,
                                                                                                                 ParamToCopyFrom.IsInstance)

                                                    ' Queued so its formula and values are set after
                                                    ' every parameter has been created.
                                                    ThisParamDataAndFormulaGroup = New ParamDataFormulaGroup
                                                    ThisParamDataAndFormulaGroup.NewParameter = NewlyCreatedParameter
                                                    ThisParamDataAndFormulaGroup.ParamInfoToCreate = NewParameterInfo
                                                    listToSetParamData.Add(ThisParamDataAndFormulaGroup)

                                                    ' A failure to switch between instance and type is
                                                    ' ignored, and the parameter keeps the source's
                                                    ' setting.
                                                    Try
                                                        If MakeParamTypeOrInstance = True Then
                                                            If NewParameterIsInstance = True Then
                                                                MyDoc.FamilyManager.MakeInstance(NewlyCreatedParameter)
                                                            Else
                                                                MyDoc.FamilyManager.MakeType(NewlyCreatedParameter)
                                                            End If
                                                        End If
                                                    Catch ex As Exception

                                                    End Try

                                                Catch ex As Exception
                                                    ' After showing the message, control goes back to
                                                    ' ReplaceAgain; with ParamReplaced set, that pass
                                                    ' can only reach the add branch, which keeps both
                                                    ' parameters.
                                                    ParamReplaced = True
                                                    'Check that the parameters were not already replaced
                                                    MsgBox("Failed to replace '" & NewParameterInfo.ParamToReplace & "' with '" & NewParameterInfo.Name & "'.  Both parameters will remain in the family.  Error:" & vbCrLf & ex.Message,
                                                           MsgBoxStyle.ApplicationModal,
                                                           "Parameter Error")
                                                    GoTo ReplaceAgain
                                                End Try
                                            Else
                                                ' And binds tighter than Or, so this reads as (not
                                                ' the delete marker And box checked) Or
                                                ' ParamListFound; here the marker was already ruled
                                                ' out, so it adds when the box is checked or when
                                                ' the GUID parameter was removed earlier.
                                                If NewParameterInfo.ParamToReplace <> "*Delete This Parameter*" And
                                                    CheckBoxCreateIfReplacementDoesntExist.Checked = True Or ParamListFound = True Then
                                                    'The Param to replace doesn't exist
                                                    NewlyCreatedParameter = MyDoc.FamilyManager.AddParameter(externalDef,
                                                                                                             thisParamGroup,
                                                                                                             NewParameterIsInstance)
                                                    ' Queued the same way as a replaced parameter.
                                                    ThisParamDataAndFormulaGroup = New ParamDataFormulaGroup
                                                    ThisParamDataAndFormulaGroup.NewParameter = NewlyCreatedParameter
                                                    ThisParamDataAndFormulaGroup.ParamInfoToCreate = NewParameterInfo
                                                    listToSetParamData.Add(ThisParamDataAndFormulaGroup)

                                                End If
                                            End If
                                        End If
                                    Else
                                        'This parameter doesn't exist in the file.  Create it.
                                        NewlyCreatedParameter = MyDoc.FamilyManager.AddParameter(externalDef,
                                                       thisParamGroup,
                                                       NewParameterIsInstance)
                                        ' Queued the same way, so a newly added parameter also
                                        ' gets its formula and values in the second pass.
                                        ThisParamDataAndFormulaGroup = New ParamDataFormulaGroup
                                        ThisParamDataAndFormulaGroup.NewParameter = NewlyCreatedParameter
                                        ThisParamDataAndFormulaGroup.ParamInfoToCreate = NewParameterInfo
                                        listToSetParamData.Add(ThisParamDataAndFormulaGroup)
                                    End If
                                    ' Jumps past the not-found check and out of both definition
                                    ' loops straight to the next list entry.
                                    GoTo NextParameterInfo
                                Catch ex As Exception
                                    ' When ParamReplaced is set, the failure was already shown in
                                    ' the replacement message, so it is not reported again.
                                    If ParamReplaced = False Then
                                        MsgBox("Error adding parameter: " & externalDef.Name & ": " &
                                               " This Parameter will be skipped for the following reason: " & vbCrLf & ex.Message,
                                           MsgBoxStyle.ApplicationModal,
                                           "Parameter Error")
                                    End If
                                    GoTo NextParameterInfo
                                End Try
                            End If
                        Next
                    Next
                    ' Names with no definition in the temporary file land here, for example ones
                    ' the export skipped because of an unknown data type.
                    If ParamFound = False Then
                        If ParamsNotFound <> "" Then
                            ParamsNotFound = ParamsNotFound & ", "
                        End If
                        ParamsNotFound = ParamsNotFound & NewParameterInfo.Name
                        Continue For
                    End If
NextParameterInfo:
                Next

                'Set the Parameter Data
                For Each ThisParamDataAndFormulaGroup In listToSetParamData
                    ' Runs once per queued parameter, in the order they were created or replaced.
                    SetParamDataForFamilyTypes(MyDoc, ThisParamDataAndFormulaGroup.NewParameter, ThisParamDataAndFormulaGroup.ParamInfoToCreate)
                Next

                ' Every name without a definition is reported together in one message.
                If ParamsNotFound <> "" Then
                    MsgBox("Parameter(s) not able to be created: " & ParamsNotFound, MsgBoxStyle.ApplicationModal, Nothing)
                End If

            Catch ex As Exception
                ' Any error not handled inside the loop ends the loop here, and the work done so
                ' far is still committed below.
                MsgBox(ex.Message, MsgBoxStyle.ApplicationModal, Nothing)
            End Try
        End If

        'Reset the shared parameter file to its original value
        MyDoc.Application.SharedParametersFilename = OriginalSharedParamFile

        ' The commit happens even after skipped entries and errors, so every change made up to
        ' that point is kept.
        MyTrans.Commit()
        ' Shown only when a shared parameter with a clashing name was overwritten.
        If DidOverwriteMsg = True Then
            MsgBox("Parameters with the same name " & DidOverwriteMsgParams &
                   " existed and were overwritten.  To replace the parameters and preserve values and formulas, " &
                   "undo the recent operations and instead use the 'replace' functions of the Parameter " &
                   "Scheduler tool while in the family editor.",
                   MsgBoxStyle.ApplicationModal,
                   "Parameters with the same name replaced.")
        End If

    End Sub

    ''' <summary>
    ''' Sets the formula once for the parameter, then visits every family type in turn, makes it
    ''' current, and writes the same Data text converted to the parameter's storage type. Any value
    ''' error stops the remaining types for that parameter only.
    ''' </summary>
    Private Sub SetParamDataForFamilyTypes(MyDoc As Document, NewlyCreatedParameter As FamilyParameter, ParameterInfoToCreate As ParameterInfo)

        ' A parameter with no definition is skipped without setting a formula or a value.
        If NewlyCreatedParameter.Definition Is Nothing Then
            Exit Sub
        End If

        ' The value step is nested inside this check, so ticking the box also leaves values unset.
        If DontSetFormulasCheckBox.Checked = False Then
            If ParameterInfoToCreate.Formula <> "" Then
                Try
                    ' A failed formula is reported, and the value step below still runs.
                    MyDoc.FamilyManager.SetFormula(NewlyCreatedParameter, ParameterInfoToCreate.Formula)
                Catch ex As Exception
                    MsgBox("Unable to set formula: " & ParameterInfoToCreate.Formula & " for parameter '" & ParameterInfoToCreate.Name & "'" & vbCrLf & vbCrLf &
                           ex.Message, MsgBoxStyle.ApplicationModal, "Unable to set formula")
                End Try
            End If

            ' An empty Data leaves the type values untouched.
            If ParameterInfoToCreate.Data <> "" Then
                Try
                    Dim ThisFamilyType As FamilyType, ParamValue As String
                    ' Each type is made current before the write, because FamilyManager.Set writes
                    ' to the current type; afterwards the last type in the list stays current.
                    For Each ThisFamilyType In MyDoc.FamilyManager.Types

                        MyDoc.FamilyManager.CurrentType = ThisFamilyType

                        ParamValue = ParameterInfoToCreate.Data

                        Select Case NewlyCreatedParameter.StorageType
                            Case StorageType.Double
                                'Convert to the internal valid data type for SetParameter if necessary
                                Dim ConvertedDoubleVal As Double
                                ' Val reads only the leading number, so "12.5 mm" gives 12.5 and
                                ' "abc" gives 0; the number is taken in the parameter's unit and
                                ' converted to internal units, so 1000 in millimetres becomes
                                ' about 3.28 feet.
                                ConvertedDoubleVal = UnitUtils.ConvertToInternalUnits(Val(ParamValue), NewlyCreatedParameter.GetUnitTypeId)

                                MyDoc.FamilyManager.Set(NewlyCreatedParameter, ConvertedDoubleVal)

                            Case StorageType.ElementId
                                Dim ID As ElementId
                                ' "none", in any letter case, becomes "-1", which sets an invalid
                                ' element id and so clears the reference.
                                If ParamValue.ToLower = "none" Then
                                    ParamValue = "-1"
                                End If
                                If ParamValue = "-1" Then
                                    ID = New ElementId(CInt(ParamValue))
                                ElseIf NewlyCreatedParameter.Definition.Name.ToLower.Contains("material") Or
                                    NewlyCreatedParameter.Definition.Name.ToLower.Contains("load classification") Then
                                    'MaterialName_MUST_be_of the term "material"
                                    Dim MaterialItem As Element
                                    ' Names containing "material", or else "load classification",
                                    ' in any case, are looked up by element name in that category;
                                    ' a name holding both words uses materials.
                                    Dim MaterialList As ICollection(Of Element)
                                    Dim BuiltInFilter As ElementCategoryFilter
                                    'Find material ElementId from name
                                    Dim MaterialCollector = New FilteredElementCollector(MyDoc)
                                    If NewlyCreatedParameter.Definition.Name.ToLower.Contains("material") Then
                                        BuiltInFilter = New ElementCategoryFilter(BuiltInCategory.OST_Materials)
                                    ElseIf NewlyCreatedParameter.Definition.Name.ToLower.Contains("load classification") Then
                                        BuiltInFilter = New ElementCategoryFilter(BuiltInCategory.OST_LoadClassifications)
                                    End If
                                    MaterialList = MaterialCollector.WherePasses(BuiltInFilter).ToElements()
                                    ' The first element whose name matches Data, ignoring letter
                                    ' case, gives the id.
                                    For Each MaterialItem In MaterialList
                                        'Find material name, then set the ID
                                        If MaterialItem.Name.ToLower = ParamValue.ToLower Then
                                            ID = MaterialItem.Id
                                            Exit For
                                        End If
                                    Next
                                Else
                                    ' Any other element-id parameter needs Data to be a numeric
                                    ' id; CInt throws on other text, and the Catch then skips the
                                    ' remaining types.
                                    ID = New ElementId(CInt(ParamValue))
                                End If
                                MyDoc.FamilyManager.Set(NewlyCreatedParameter, ID)

                            Case StorageType.Integer 'Integer/YesNo
                                ' Covers Yes/No parameters as well, so Data must be numeric text
                                ' such as "1" or "0".
                                MyDoc.FamilyManager.Set(NewlyCreatedParameter, CInt(ParamValue))
                            Case StorageType.None
                                MyDoc.FamilyManager.Set(NewlyCreatedParameter, ParameterInfoToCreate.Data)

                            Case StorageType.String

                                MyDoc.FamilyManager.Set(NewlyCreatedParameter, ParameterInfoToCreate.Data)

                        End Select
                    Next
                Catch ex As Exception
                    MsgBox("Unable to set data: " & ParameterInfoToCreate.Data & " for parameter '" & ParameterInfoToCreate.Name & "'" & vbCrLf & vbCrLf &
                           ex.Message, MsgBoxStyle.ApplicationModal, "Unable to set data")
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Finds the selected parameter whose GUID text matches the seventh cell of the grid row, which
    ''' is read through late binding; it returns the first match, and Nothing when no entry matches.
    ''' </summary>
    Private Function GetParameterInfoFromSelectedDataGridRow(CurrentGridRow As Object) As ParameterInfo

        Dim ParamInfo As ParameterInfo
        For Each ParamInfo In SelectedParameterList
            If CurrentGridRow.Cells(6).Value.ToString = ParamInfo.GUID.ToString Then
                Return ParamInfo
            End If
        Next

    End Function

    ''' <summary>
    ''' Builds a save dialog that starts in the folder of the current shared parameter file when
    ''' that file exists, or in the add-in folder otherwise, then exports every selected parameter
    ''' to the file chosen.
    ''' </summary>
    Private Sub ExportToFileButton_Click(sender As Object, e As EventArgs) Handles ExportToFileButton.Click

        Dim SaveFileAs As New SaveFileDialog

        SaveFileAs.InitialDirectory = RFToolsFilesPath

        Dim ExportCurrentSharedParamFile As String = MyApp.Application.SharedParametersFilename
        If File.Exists(ExportCurrentSharedParamFile) = True Then
            SaveFileAs.InitialDirectory = FolderFromFileName(ExportCurrentSharedParamFile)
        End If
        SaveFileAs.FileName = "ExportedSharedParams.txt"
        SaveFileAs.Filter = "Text|*.txt|All files (*.*)|*.*"
        ' With the prompt off, choosing an existing file goes ahead with no confirmation.
        SaveFileAs.OverwritePrompt = False
        'Show the dialog and get result.
        Dim SaveResult As DialogResult = SaveFileAs.ShowDialog()
        If SaveResult = DialogResult.OK Then
            ' A file that FileInUse reports as busy stops the export with a permission message.
            If FileInUse(SaveFileAs.FileName) = True Then
                MsgBox("File: " & SaveFileAs.FileName & " is in use or read-only.  Check file permissions or try saving to a different file.",
                                MsgBoxStyle.ApplicationModal,
                                "Permission Denied")
                Exit Sub
            Else
                ' The success message appears only when the export returns True.
                If ExportSelectedParametersToFile(SaveFileAs.FileName, SelectedParameterList) = True Then
                    MsgBox("Shared parameters have been exported to: " & SaveFileAs.FileName,
                           MsgBoxStyle.ApplicationModal,
                           "Finished Export")
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes each entry into a shared parameter file: it maps its data type, group, visibility and
    ''' editability, gets or creates the group and definition, and records a pair from the
    ''' definition's GUID to the entry's GUID. ReplaceGUIsForSharedParameters then rewrites the file
    ''' with those pairs, so SetFamilyDocumentParameters can find definitions by the entry's GUID.
    ''' It returns True even when some entries were skipped.
    ''' </summary>
    Private Function ExportSelectedParametersToFile(ExportFileName As String, MyParameterList As IList(Of ParameterInfo)) As Boolean
        Try
            Dim app As Autodesk.Revit.ApplicationServices.Application = MyDoc.Application

            'capture original shared params
            Dim oldSharedParamPath As String = app.SharedParametersFilename

            Dim newSharedParamFile As String = ExportFileName

            ' All groups and definitions below are written into this DefinitionFile.
            Dim acutalSharedParams As DefinitionFile = CreateOrAppendSharedParamsFile(app, newSharedParamFile)

            'create a newdefinition to bind the parameter to
            Dim newDefinition As Definition

            'create list to hold GUIDs and then change in the file
            Dim ChangeGUIDList As IList(Of GUIDPair) = New List(Of GUIDPair)

            ' Skipped-entry warnings are gathered here and shown together after the loop.
            Dim GetParamTypeSpecWarnings As IList(Of String) = New List(Of String)

            If MyParameterList.Count = 0 Then
                MsgBox("No parameters are selected.", vbApplicationModal, "Select Parameters")
                ' A False result also makes SetFamilyDocumentParameters skip all creation.
                Return False
            End If

            'create a port to the definition list here so it can be used within the loop copying the parameters to the new shared file
            Try
                Dim ThisParameterDef As ParameterInfo
                For Each ThisParameterDef In New List(Of ParameterInfo)(MyParameterList)
                    Try
                        Dim ThisParameterDefGUID As String = ThisParameterDef.GUID
                        Dim ParameterDefName As String = ThisParameterDef.Name

                        Dim VisibilityBool As Boolean
                        ' Only "0" hides the parameter; any other text, including empty text,
                        ' leaves it visible.
                        If ThisParameterDef.Visible = "0" Then
                            VisibilityBool = False
                        Else
                            VisibilityBool = True
                        End If

                        Dim ParameterDefDataType As String = ThisParameterDef.DataType
                        'Attempt to return a value from the string value of the current 2016 Specs
                        Dim SpecTypeId As Autodesk.Revit.DB.ForgeTypeId = ReturnParameterTypeFromName(ParameterDefDataType)
                        'Use the User Selected Parameter Type Name to the group type
                        If SpecTypeId = Nothing Then
                            'don't create this parameter
                            GetParamTypeSpecWarnings.Add("Unknown Data Type: '" & ParameterDefDataType & "'.  Parameter '" & ParameterDefName & "' was skipped.")
                            ' A skipped entry is left out of the file, so
                            ' SetFamilyDocumentParameters later reports it as not found.
                            Continue For
                        Else
                            ' Checked only after the spec lookup has succeeded, in any letter
                            ' case.
                            If ParameterDefDataType.ToLower = "familytype" Then
                                GetParamTypeSpecWarnings.Add("'FamilyType' Data type is not supported by the Autodesk Revit API.  Parameter '" & ParameterDefName & "' was skipped.")
                                Continue For
                            End If

                            Dim ParameterDefGroupName As String = ThisParameterDef.GroupName
                            ' Entries with no group name all go into one shared "Exported
                            ' Parameters" group.
                            If ParameterDefGroupName = "" Then
                                'HardCoded Default
                                ParameterDefGroupName = "Exported Parameters"
                            End If

                            Dim UserModifiableBool As Boolean
                            ' Same rule as visibility: only "0" makes the parameter read-only.
                            If ThisParameterDef.UserModifiable = "0" Then
                                UserModifiableBool = False
                            Else
                                UserModifiableBool = True
                            End If

                            'Get (or) or create a Group 
                            Dim newGroup As DefinitionGroup
                            newGroup = GetOrCreateSharedParamsGroup(acutalSharedParams, ParameterDefGroupName)

                            'Get or create a param definition
                            newDefinition = GetOrCreateSharedParamDefinition(newGroup,
                                                                                                SpecTypeId,
                                                                                                ParameterDefName,
                                                                                                VisibilityBool,
                                                                                                ThisParameterDef.Tooltip,
                                                                                                UserModifiableBool)

                            ' If the definition is not an ExternalDefinition, reading GUID on the
                            ' next lines throws, and the per-entry Catch skips that entry with a
                            ' warning.
                            Dim NewExternalDefinition As ExternalDefinition = TryCast(newDefinition, ExternalDefinition)
                            Dim NewGUIDPair As GUIDPair

                            ' The pair maps the GUID the file holds to the GUID the entry carries,
                            ' so the rewrite after the loop puts the entry's GUID into the file.
                            NewGUIDPair.GUIDToFind = NewExternalDefinition.GUID.ToString
                            NewGUIDPair.GUIDNew = ThisParameterDefGUID

                            ChangeGUIDList.Add(NewGUIDPair)

                            'check and make sure driving param is still in list to synch. Add the new GUID in the list
                            'in case a parameter with param specs changes is to be computed but the driving param is to have 
                            '_2 appended to the name, the modifcations are to be driven off the "correct param's GUID"
                            If ThisParameterDef.GUID = "" Then
                                Dim ParamDef As ParameterInfo
                                For Each ParamDef In SelectedParameterList
                                    If ThisParameterDef.GUID = ParamDef.GUID.ToString And
                                    ThisParameterDef.Name = ParamDef.Name.ToString Then
                                        ' The entry is removed, changed and added again, so it
                                        ' moves to the end of the list; Exit For follows at once,
                                        ' so enumeration does not continue over the changed list.
                                        SelectedParameterList.Remove(ParamDef)
                                        ParamDef.GUID = NewExternalDefinition.GUID.ToString
                                        ThisParameterDef.GUID = NewExternalDefinition.GUID.ToString
                                        SelectedParameterList.Add(ParamDef)
                                        Exit For
                                    End If
                                Next
                            End If
                        End If

                    Catch ex As Exception
                        GetParamTypeSpecWarnings.Add("Parameter '" & ThisParameterDef.Name & "' was skipped: " & ex.Message)
                    End Try

                Next
            Catch ex As Exception
                app.SharedParametersFilename = oldSharedParamPath
                MsgBox(ex.Message)
                Return False
            End Try
            ' Each warning goes on its own line in a single message box.
            If GetParamTypeSpecWarnings.Count > 0 Then
                Dim WarningTotal As String = ""
                Dim ThisMessage As String
                For Each ThisMessage In GetParamTypeSpecWarnings
                    WarningTotal = WarningTotal & ThisMessage & vbCrLf
                Next
                MsgBox(WarningTotal, vbApplicationModal, "Parameter Data Types")
            End If

            'Change GUIDS necessary before complete
            ReplaceGUIsForSharedParameters(newSharedParamFile, ChangeGUIDList)

            'revert to original shared params file
            app.SharedParametersFilename = oldSharedParamPath
            ' True is returned after the GUID rewrite and after the shared parameter file setting
            ' has been restored.
            Return True

        Catch ex As Exception
            ' An error outside the per-entry handling shows its message and returns False, and no
            ' GUID rewrite happens.
            MsgBox(ex.Message)
            Return False
        End Try

    End Function

End Class
