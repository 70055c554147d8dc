Partial Public Class PSched2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Selects every element shown in each schedule picked in ListBoxSchedules. Each picked name is
    ''' matched case-insensitively against non-template schedules whose name doesn't contain
    ''' "&lt;revision". The elements come from a collector scoped to that schedule's view. Ids from
    ''' all picked schedules go into one list, so picking two schedules selects their union and
    ''' replaces the previous selection.
    ''' </summary>
    Private Sub SetScheduledElementsButton_Click(sender As Object, e As EventArgs) Handles SetScheduledElementsButton.Click
        'Walk down to from Selection to GetElementCollection to get applied filter results
        Dim ElementsToSelect As System.Collections.Generic.ICollection(Of Autodesk.Revit.DB.ElementId) = New System.Collections.Generic.List(Of Autodesk.Revit.DB.ElementId)
        ' The selection change is wrapped in a transaction, and both exit paths below end it with
        ' either Commit or RollBack.
        Dim MyTrans2 As New Autodesk.Revit.DB.Transaction(MyDoc, "Set Selection")
        MyTrans2.Start()
        ' With no schedule picked, the message is shown and the transaction is rolled back without
        ' touching the selection.
        If ListBoxSchedules.SelectedIndex <> -1 Then
            For Each MySelectedItem As String In ListBoxSchedules.SelectedItems
                Dim collectorSchedules As New Autodesk.Revit.DB.FilteredElementCollector(MyDoc)
                Dim FiltSchedules As New Autodesk.Revit.DB.ElementClassFilter(GetType(Autodesk.Revit.DB.ViewSchedule))
                Dim preFiltSchedules As System.Collections.Generic.ICollection(Of Autodesk.Revit.DB.Element) = collectorSchedules.WherePasses(FiltSchedules).ToElements()
                Dim MySchedule As Autodesk.Revit.DB.View = Nothing
                For Each el As Autodesk.Revit.DB.Element In preFiltSchedules
                    Dim FoundSchedule As Autodesk.Revit.DB.ViewSchedule = TryCast(el, Autodesk.Revit.DB.ViewSchedule)
                    ' Revision schedules and view templates are skipped, so a picked name that
                    ' only matches one of them reports that the schedule could not be loaded.
                    If FoundSchedule.Name.ToLower.Contains("<revision") Or FoundSchedule.IsTemplate Then Continue For
                    If (MySelectedItem.ToLower = FoundSchedule.Name.ToLower) Then
                        MySchedule = FoundSchedule
                        Exit For
                    End If
                Next
                If MySchedule IsNot Nothing Then
                    Dim Collector As New Autodesk.Revit.DB.FilteredElementCollector(MyDoc, MySchedule.Id)
                    ' Declared inside the loop, so it is reset for each schedule; elements are
                    ' added only while it is False.
                    Dim ScheduleIsLinesCategory As Boolean = False
                    For Each ExistingElement As Autodesk.Revit.DB.Element In Collector.ToElements()
                        ' Elements with no category throw here, and the empty catch leaves the
                        ' flag as it was, so such elements are still judged by its current value.
                        Try
                            If ExistingElement.Category.Id.Value = -2001352L Then ScheduleIsLinesCategory = True
                        Catch ex As Exception

                        End Try
                        If ScheduleIsLinesCategory = False Then ElementsToSelect.Add(ExistingElement.Id)
                    Next
                Else
                    MsgBox("Unable to load schedule.", MsgBoxStyle.ApplicationModal, "Schedule not found.")
                End If
            Next
            ' Runs once after all picked schedules have been walked, replacing the whole Revit
            ' selection with the collected ids; an empty list clears the selection.
            MyUIDoc.Selection.SetElementIds(ElementsToSelect)
        Else
            MsgBox("Select a schedule", MsgBoxStyle.ApplicationModal, "Select Schedule")
            MyTrans2.RollBack()
            Exit Sub
        End If

        MyTrans2.Commit()
        MsgBox("Done setting selection.", MsgBoxStyle.ApplicationModal, "Selected All Elements on Schedule")
    End Sub

    ''' <summary>
    ''' Returns the string that the whole form uses as a family key. Family instances give their
    ''' type's family name, family types give their own family name, and tags give the family of
    ''' their type. Anything else gives its .NET class name, with "Template" appended for view
    ''' templates, so a wall gives "Wall" and a ViewPlan template gives "ViewPlanTemplate". Failures
    ''' fall back to the class name and then to the element name. The result can be empty.
    ''' </summary>
    Private Function GetFamilyStringFromElement(ElementToProcess As Autodesk.Revit.DB.Element) As String
        Dim Famname As String = ""
        Try
            ' VB's Or evaluates both sides, and a Nothing category throws into the outer catch, so
            ' elements without a category are keyed by their class name.
            If ElementToProcess.Category.Id.Value = -2008037L Or ElementToProcess.Category.Id.Value = -2008152L Then
                'deal with electrical circuits
                Dim electricalSystem As Autodesk.Revit.DB.Electrical.ElectricalSystem = TryCast(ElementToProcess, Autodesk.Revit.DB.Electrical.ElectricalSystem)
                ' An element in these categories that isn't an ElectricalSystem keeps the empty
                ' key.
                If electricalSystem IsNot Nothing Then
                    ' Circuits are keyed by their panel name, so all circuits on one panel count
                    ' as a single family.
                    Famname = electricalSystem.PanelName
                End If
            Else
                'all other elements
                Dim fi As Autodesk.Revit.DB.FamilyInstance = TryCast(ElementToProcess, Autodesk.Revit.DB.FamilyInstance)
                If fi IsNot Nothing Then
                    'family, but not family type
                    Famname = fi.Symbol.Family.Name
                Else
                    Try
                        ' The runtime class name, lowercased, drives the special cases below,
                        ' rather than the element's category.
                        Famname = ElementToProcess.GetType().Name
                        If Famname.ToLower = "familysymbol" Then
                            ' If the cast or the family lookup fails, the key stays
                            ' "FamilySymbol".
                            Try
                                'This is a Family Type, not a Family
                                Dim fs As Autodesk.Revit.DB.FamilySymbol = TryCast(ElementToProcess, Autodesk.Revit.DB.FamilySymbol)
                                Famname = fs.Family.Name
                            Catch ex As Exception
                                Dim abc = ""
                            End Try
                        ElseIf Famname.ToLower = "independenttag" Then
                            'Independent Tag Family
                            Dim fs As Autodesk.Revit.DB.FamilySymbol = TryCast(MyDoc.GetElement(ElementToProcess.GetTypeId()), Autodesk.Revit.DB.FamilySymbol)
                            ' The tag's type is read as a FamilySymbol. If that cast gives
                            ' Nothing, the exception lands in the catch below and the element name
                            ' is used instead.
                            Famname = fs.Family.Name
                        End If
                        ' This runs on whatever name the branches above produced, so a family name
                        ' containing "view" also enters here. The TryCast then gives Nothing for
                        ' non-views and the name is left unchanged.
                        If Famname.ToLower.Contains("view") Then
                            'This is a View Element
                            Dim view As Autodesk.Revit.DB.View = TryCast(ElementToProcess, Autodesk.Revit.DB.View)
                            If view IsNot Nothing Then
                                Try
                                    If view.IsTemplate Then
                                        Famname &= "Template"
                                    End If
                                Catch ex As Exception
                                    Dim abc = ""
                                End Try
                            End If
                        End If
                    Catch ex As Exception
                        ' Element.Name is the last resort for this branch. If it throws too, the
                        ' outer catch retries with the class name.
                        Famname = ElementToProcess.Name
                    End Try
                End If

            End If
        Catch ex As Exception
            Try
                Famname = ElementToProcess.GetType.Name
            Catch ex2 As Exception
                Famname = ElementToProcess.Name
            End Try
        End Try
        Return Famname
    End Function

    ''' <summary>
    ''' Ignored while code is filling or selecting the list. A change made by the user reruns the
    ''' parameter extraction and then the list refresh, in that order.
    ''' </summary>
    Private Sub SelectedFamiliesListBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SelectedFamiliesListBox.SelectedIndexChanged
        If DoneInitializing = False Then Exit Sub
        GetCurrentParameterListFromSelectedElements()
        FillListFromCurrentParameterList()
    End Sub

    ''' <summary>
    ''' Narrows the current Revit selection to elements whose family key is picked in
    ''' SelectedFamiliesListBox. It then refreshes the family list from the narrowed selection with
    ''' every entry selected.
    ''' </summary>
    Private Sub SetSelectedFamiliesButton_Click(sender As Object, e As EventArgs) Handles SetSelectedFamiliesButton.Click

        'Walk down to from Selection to GetElementCollection to get applied filter results
        Dim ElementsToSelect As System.Collections.Generic.ICollection(Of Autodesk.Revit.DB.ElementId) = New System.Collections.Generic.List(Of Autodesk.Revit.DB.ElementId)
        Dim MyTrans2 As New Autodesk.Revit.DB.Transaction(MyDoc, "Set Selection")
        MyTrans2.Start()

        ' Ids are resolved to elements first so that a family key can be computed for each one.
        Dim OldSelectedElementIds As System.Collections.Generic.ICollection(Of Autodesk.Revit.DB.ElementId) = MyUIDoc.Selection.GetElementIds()
        Dim OldSelectedElements As New Autodesk.Revit.DB.ElementSet()
        For Each OldElementId As Autodesk.Revit.DB.ElementId In OldSelectedElementIds
            OldSelectedElements.Insert(MyDoc.GetElement(OldElementId))
        Next

        For Each ProcessingElement As Autodesk.Revit.DB.Element In OldSelectedElements
            Try
                Dim FamName As String = GetFamilyStringFromElement(ProcessingElement)
                ' Contains compares strings by value and is case-sensitive, so the key must match
                ' exactly what GetFamilyStringFromElement produced when the list was filled.
                If SelectedFamiliesListBox.SelectedItems.Contains(FamName) Then
                    ElementsToSelect.Add(ProcessingElement.Id)
                End If
            Catch ex As Exception
                ' Elements whose key can't be computed are left out of the new selection.
                Dim SkipThisElement As String = ""
            End Try
        Next

        ' Replaces the whole selection with the kept ids; if no picked family matches, the
        ' selection is cleared.
        MyUIDoc.Selection.SetElementIds(ElementsToSelect)


        MyTrans2.Commit()
        'now select filtered elements
        DoneInitializing = False
        ' DoneInitializing was set False just above, so refilling the list and selecting each
        ' entry doesn't run the parameter refresh per item. The refresh runs once, after the guard
        ' is restored.
        FillSelectedFamiliesListboxFromSelection()
        For i = 0 To SelectedFamiliesListBox.Items.Count - 1
            SelectedFamiliesListBox.SetSelected(i, True)
        Next
        DoneInitializing = True
        GetCurrentParameterListFromSelectedElements()
        FillListFromCurrentParameterList()
        MsgBox("Done setting selection.", MsgBoxStyle.ApplicationModal, "Filtered Family Selection")
    End Sub

    ''' <summary>
    ''' Both checkboxes rerun the same extraction and display, and neither checks the
    ''' DoneInitializing guard.
    ''' </summary>
    Private Sub ExtractFormulasCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles ExtractFormulasCheckBox.CheckedChanged
        GetCurrentParameterListFromSelectedElements()
        FillListFromCurrentParameterList()
    End Sub
    Private Sub ExtractValuesCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles ExtractValuesCheckBox.CheckedChanged
        GetCurrentParameterListFromSelectedElements()
        FillListFromCurrentParameterList()
    End Sub

    ''' <summary>
    ''' Tab index 1 is the project review tab, and its schedule list is rebuilt every time the tab
    ''' is entered.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl1.SelectedIndexChanged
        If TabControl1.SelectedIndex = 1 Then
            'Project Review Tab selected

            'fill schedule list
            Dim SchedCount As Integer = 0
            ' Stays Nothing when no schedule passes the filter, which is how the empty case is
            ' told apart below.
            Dim SchedList() As String
            Dim collectorSchedules As New Autodesk.Revit.DB.FilteredElementCollector(MyDoc)
            Dim FiltSchedules As New Autodesk.Revit.DB.ElementClassFilter(GetType(Autodesk.Revit.DB.ViewSchedule))
            Dim preFiltSchedules As System.Collections.Generic.ICollection(Of Autodesk.Revit.DB.Element) = collectorSchedules.WherePasses(FiltSchedules).ToElements()
            For Each el As Autodesk.Revit.DB.Element In preFiltSchedules
                Dim FoundSchedule As Autodesk.Revit.DB.ViewSchedule = TryCast(el, Autodesk.Revit.DB.ViewSchedule)
                If FoundSchedule.Name.ToLower.Contains("<revision") Or FoundSchedule.IsTemplate Then Continue For
                ' The array grows by one slot for each kept schedule, and Preserve keeps the names
                ' already stored.
                ReDim Preserve SchedList(SchedCount)
                SchedList(SchedCount) = FoundSchedule.Name
                SchedCount += 1
            Next

            'fill schedules listbox
            ProjectReviewSchedulesListbox.Items.Clear()
            ' The Clear above can raise the list's SelectedIndexChanged with nothing selected, and
            ' that handler exits early on a Nothing item.
            If SchedList IsNot Nothing Then
                'schedule list has items
                ProjectReviewSchedulesListbox.Items.AddRange(SchedList)
                'now select schedule based on active view schedule
                If ProjectReviewSchedulesListbox.Items.Count > 0 Then
                    'now select last selected schedule
                    Dim scheduleToAdd As Autodesk.Revit.DB.ViewSchedule = TryCast(MyDoc.GetElement(MyDoc.ActiveView.Id), Autodesk.Revit.DB.ViewSchedule)
                    ' The active view is preferred when it is a schedule in the list. Otherwise
                    ' the first entry is picked, but only if nothing is selected yet. Either
                    ' SetSelected raises the list's SelectedIndexChanged, which fills the
                    ' parameter, family and missing-parameter views.
                    If scheduleToAdd IsNot Nothing Then
                        'return all elements to select
                        If ProjectReviewSchedulesListbox.Items.IndexOf(scheduleToAdd.Name) >= 0 Then
                            ProjectReviewSchedulesListbox.SetSelected(ProjectReviewSchedulesListbox.Items.IndexOf(scheduleToAdd.Name), True)
                        Else
                            'not in list, first item in list
                            If ProjectReviewSchedulesListbox.SelectedIndex < 0 Then ProjectReviewSchedulesListbox.SetSelected(0, True)
                        End If
                    Else
                        If ProjectReviewSchedulesListbox.SelectedIndex < 0 Then ProjectReviewSchedulesListbox.SetSelected(0, True)
                    End If
                End If
            Else
                ' With no schedules at all, a family document is told to open a project, while a
                ' project just reports that none were found.
                If MyDoc.IsFamilyDocument = True Then
                    MsgBox("This tab is for reviewing and fixing missing shared parameters of scheduled elements in a project.  Open a project to use this tab.", MsgBoxStyle.ApplicationModal, "Not a Project File")
                Else
                    MsgBox("No Schedules found in project", MsgBoxStyle.ApplicationModal, "No Schedules Found")
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Lists the schedule's field names in the schedule's display order. A field whose schedulable
    ''' name can't be resolved throws, and its own name is gathered into Concats instead of being
    ''' listed. A Nothing schedule leaves the list empty.
    ''' </summary>
    Private Sub FillCurrentParameterNamesFromProjectReviewSchedule(MyScheduleToSearch As Autodesk.Revit.DB.ViewSchedule)
        'fills the list of parameters from the selected schedule
        ProjectReviewScheduledParametersListBox.Items.Clear()
        Try
            If MyScheduleToSearch IsNot Nothing Then
                'schedule exists
                'fill current parameters based on view already selected
                Dim Concats As String = ""
                Dim MissingNames As String = ""
                For Each scheduledField As Autodesk.Revit.DB.ScheduleFieldId In MyScheduleToSearch.Definition.GetFieldOrder()
                    Dim myField As Autodesk.Revit.DB.ScheduleField = MyScheduleToSearch.Definition.GetField(scheduledField)
                    Try
                        Dim fieldName As String = MyScheduleToSearch.Definition.GetField(scheduledField).GetSchedulableField.GetName(MyDoc)
                        ProjectReviewScheduledParametersListBox.Items.Add(fieldName)
                    Catch ex As Exception
                        'Add Parameter Found here
                        If Concats = "" Then
                            Concats = myField.GetName
                        Else
                            Concats &= ", " & myField.GetName
                        End If
                    End Try
                Next
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Returns the first schedule whose name equals ScheduleName exactly and case-sensitively, or
    ''' Nothing when none matches. Unlike the list-building code, it doesn't skip templates or
    ''' revision schedules.
    ''' </summary>
    Private Function GetScheduleFromName(ScheduleName As String) As Autodesk.Revit.DB.ViewSchedule
        Dim ReturnSchedule As Autodesk.Revit.DB.ViewSchedule = Nothing
        Dim collectorSchedules As New Autodesk.Revit.DB.FilteredElementCollector(MyDoc)
        Dim FiltSchedules As New Autodesk.Revit.DB.ElementClassFilter(GetType(Autodesk.Revit.DB.ViewSchedule))
        Dim preFiltSchedules As System.Collections.Generic.ICollection(Of Autodesk.Revit.DB.Element) = collectorSchedules.WherePasses(FiltSchedules).ToElements()
        For Each el As Autodesk.Revit.DB.Element In preFiltSchedules
            Dim FoundSchedule As Autodesk.Revit.DB.ViewSchedule = TryCast(el, Autodesk.Revit.DB.ViewSchedule)
            If ScheduleName = FoundSchedule.Name Then
                ReturnSchedule = FoundSchedule
                Exit For
            End If
        Next
        Return ReturnSchedule
    End Function

    ''' <summary>
    ''' Runs whenever the schedule pick changes, including picks made from code in
    ''' TabControl1_SelectedIndexChanged. A Nothing item, as when the list is cleared, is ignored.
    ''' </summary>
    Private Sub ProjectReviewSchedulesListbox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ProjectReviewSchedulesListbox.SelectedIndexChanged
        If ProjectReviewSchedulesListbox.SelectedItem Is Nothing Then Exit Sub
        'get schedule from name in listbox
        Dim MySchedule As Autodesk.Revit.DB.ViewSchedule = GetScheduleFromName(ProjectReviewSchedulesListbox.SelectedItem.ToString)
        'fill parameters listbox
        FillCurrentParameterNamesFromProjectReviewSchedule(MySchedule)
        FillCurrentFamilyNamesFromProjectReviewSchedule(MySchedule)
    End Sub
    ''' <summary>
    ''' Fills ProjectReviewFamiliesListBox with one entry per distinct family key among the
    ''' schedule's elements and selects them all. It then computes and shows the missing parameters
    ''' once for that full selection.
    ''' </summary>
    Private Sub FillCurrentFamilyNamesFromProjectReviewSchedule(MyScheduleToSearch As Autodesk.Revit.DB.ViewSchedule)
        'fills the list of families from the selected schedule
        ProjectReviewFamiliesListBox.Items.Clear()

        If MyScheduleToSearch IsNot Nothing Then
            ' A collector given a schedule's view id returns the elements that the schedule shows.
            Dim collector As Autodesk.Revit.DB.FilteredElementCollector = New Autodesk.Revit.DB.FilteredElementCollector(MyDoc, MyScheduleToSearch.Id)
            Dim PreFilteredElemList As System.Collections.Generic.ICollection(Of Autodesk.Revit.DB.Element) = collector.ToElements()
            For Each pfee As Autodesk.Revit.DB.Element In PreFilteredElemList
                Dim FamName As String = GetFamilyStringFromElement(pfee)
                ' Items.Contains keeps the list free of duplicates, and entries appear in the
                ' collector's order.
                If ProjectReviewFamiliesListBox.Items.Contains(FamName) = False Then ProjectReviewFamiliesListBox.Items.Add(FamName)
            Next
            ' Each SetSelected raises the families list's SelectedIndexChanged. With the guard
            ' off, that handler returns at once, and the single computation below replaces one run
            ' per family.
            DoneInitializing = False
            For i = 0 To ProjectReviewFamiliesListBox.Items.Count - 1
                ProjectReviewFamiliesListBox.SetSelected(i, True)
            Next
            DoneInitializing = True


            'now select the first item / applying current parameter list
            Dim MissingParametersFromFamilies As System.Collections.Generic.IList(Of ParameterInfo) = New System.Collections.Generic.List(Of ParameterInfo)
            ' The empty list created above is replaced by the returned value, which can be
            ' Nothing.
            MissingParametersFromFamilies = GetMissingParametersFromSelectedFamilies(MyScheduleToSearch)
            TransferParametersToMissingGrid(MissingParametersFromFamilies)
        End If
    End Sub

    ''' <summary>
    ''' Recomputes the missing parameters whenever the user changes the picked families, reading the
    ''' schedule from the schedule list's current item.
    ''' </summary>
    Private Sub ProjectReviewFamiliesListBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ProjectReviewFamiliesListBox.SelectedIndexChanged
        If DoneInitializing = False Then Exit Sub
        'get schedule from name in listbox
        Dim MySchedule As Autodesk.Revit.DB.ViewSchedule = GetScheduleFromName(ProjectReviewSchedulesListbox.SelectedItem.ToString)
        'fill parameters listbox
        Dim MissingParametersFromFamilies As System.Collections.Generic.IList(Of ParameterInfo) = New System.Collections.Generic.List(Of ParameterInfo)
        MissingParametersFromFamilies = GetMissingParametersFromSelectedFamilies(MySchedule)
        TransferParametersToMissingGrid(MissingParametersFromFamilies)
    End Sub

    ''' <summary>
    ''' Rebuilds the missing-parameter grid. The replacement combo is always refilled with a blank
    ''' entry and a delete marker, and in a family document the family's parameter names follow. A
    ''' Nothing list leaves the grid empty and the labels unchanged, while an empty list shows
    ''' NoMissingLabel.
    ''' </summary>
    Private Sub TransferParametersToMissingGrid(MissingParametersToTransfer As System.Collections.Generic.IList(Of ParameterInfo))
        ProjectReviewParamenterDataGridView.Rows.Clear()
        Try
            Dim planCombo As DataGridViewComboBoxColumn = TryCast(ProjectReviewParamenterDataGridView.Columns("MissingGrid_ParamToReplace"), DataGridViewComboBoxColumn)
            'Fill Combo Box Drop Down
            If MyDoc.IsFamilyDocument = True Then
                ' FamilyManager is read only in this branch, after IsFamilyDocument has been
                ' checked.
                Dim parameters As Autodesk.Revit.DB.FamilyParameterSetIterator = MyDoc.FamilyManager.Parameters.GetEnumerator()
                Dim it As Autodesk.Revit.DB.FamilyParameterSetIterator = parameters
                If planCombo IsNot Nothing Then
                    planCombo.Items.Clear()
                    planCombo.Items.Add("")
                    planCombo.Items.Add("*Delete This Parameter*")

                    While it.MoveNext()
                        Dim param As Autodesk.Revit.DB.FamilyParameter = it.Current
                        ' Parameters whose name can't be read are left out of the combo.
                        Try
                            'add parameter name to combobox droplist
                            planCombo.Items.Add(param.Definition.Name)
                        Catch ex As Exception
                            Dim abc = ""
                        End Try
                    End While
                End If
            Else
                'not a family file
                If planCombo IsNot Nothing Then
                    planCombo.Items.Clear()
                    planCombo.Items.Add("")
                    planCombo.Items.Add("*Delete This Parameter*")
                End If
            End If

            If MissingParametersToTransfer IsNot Nothing Then
                'fill parameter list
                'FoundMissingLabel, NoMissingLabel
                If MissingParametersToTransfer.Count > 0 Then
                    NoMissingLabel.Visible = False
                    FoundMissingLabel.Visible = True
                Else
                    NoMissingLabel.Visible = True
                    FoundMissingLabel.Visible = False
                End If
                For Each MissStringInfo As ParameterInfo In MissingParametersToTransfer
                    ' A Nothing replacement becomes the blank entry, which the combo always holds.
                    If MissStringInfo.ParamToReplace Is Nothing Then MissStringInfo.ParamToReplace = ""
                    ' A combo cell's value must be among its column's Items or the grid raises a
                    ' DataError, so any replacement not already listed is added before its row.
                    If planCombo.Items.Contains(MissStringInfo.ParamToReplace) = False Then planCombo.Items.Add(MissStringInfo.ParamToReplace)
                    ' The thirteen values fill the columns left to right, so their order has to
                    ' match the grid's column order. The third value, TemplateName, holds the
                    ' family key set by GetMissingParametersFromSelectedFamilies.
                    ProjectReviewParamenterDataGridView.Rows.Add({MissStringInfo.Name, MissStringInfo.InstanceOrType, MissStringInfo.TemplateName, MissStringInfo.GroupUnder.ToUpper, MissStringInfo.DataType, MissStringInfo.Source, MissStringInfo.GroupName, MissStringInfo.GUID, MissStringInfo.Visible, MissStringInfo.ParamToReplace, MissStringInfo.MapToElecConnector, MissStringInfo.Data, MissStringInfo.Formula})
                Next
                ' Sorting on the third column, the family key, groups the rows by family.
                ProjectReviewParamenterDataGridView.Sort(ProjectReviewParamenterDataGridView.Columns(2), System.ComponentModel.ListSortDirection.Ascending)
                ' Every row is left selected after the rebuild.
                For Each x As System.Windows.Forms.DataGridViewRow In ProjectReviewParamenterDataGridView.Rows()
                    x.Selected = True
                Next
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the scheduled shared parameters that a picked family lacks, one entry per parameter
    ''' and family. For each parameter from GetAllScheduledSharedParametersFromSchedule, only the
    ''' first element of each family picked in ProjectReviewFamiliesListBox is checked: its instance
    ''' parameters first, then its type parameters, comparing GUID strings. Example: with two
    ''' scheduled parameters and families A and B picked, where B's first element has neither, two
    ''' entries return with TemplateName B. Returns Nothing when the schedule or the parameter list
    ''' is Nothing.
    ''' </summary>
    Private Function GetMissingParametersFromSelectedFamilies(MyScheduleToSearch As Autodesk.Revit.DB.ViewSchedule) As System.Collections.Generic.IList(Of ParameterInfo)
        Dim ScheduledParams As System.Collections.Generic.IList(Of ParameterInfo)
        If MyScheduleToSearch IsNot Nothing Then
            'schedule exists
            'Get elements in schedule
            'get current parameter info
            ScheduledParams = New System.Collections.Generic.List(Of ParameterInfo)
            ' The new list above is discarded, and the result here decides whether Nothing is
            ' returned below.
            ScheduledParams = GetAllScheduledSharedParametersFromSchedule(MyScheduleToSearch)
            'now get filtered elements
            'fill current list based on families selected
            Dim pInfo_NotAssigned As New System.Collections.Generic.List(Of ParameterInfo)
            Dim Collector As New Autodesk.Revit.DB.FilteredElementCollector(MyDoc, MyScheduleToSearch.Id)
            Dim PreFilteredElemList As System.Collections.Generic.ICollection(Of Autodesk.Revit.DB.Element) = Collector.ToElements()
            If ScheduledParams Is Nothing Then
                Return Nothing
            Else
                For Each pInfo_Missing As ParameterInfo In ScheduledParams
                    ' Reset for every parameter, so each family is checked once per parameter.
                    Dim AlreadyDoneFamilies As New System.Collections.Generic.List(Of String)
                    For Each el As Autodesk.Revit.DB.Element In PreFilteredElemList
                        Dim FoundParameter As Autodesk.Revit.DB.Parameter = Nothing
                        Dim FamName As String = GetFamilyStringFromElement(el)

                        ' Elements of families that aren't picked are ignored, and the key must
                        ' match the listed string exactly.
                        If AlreadyDoneFamilies.Contains(FamName) = False And ProjectReviewFamiliesListBox.SelectedItems.Contains(FamName) = True Then
                            AlreadyDoneFamilies.Add(FamName)
                            Try
                                'this can contain a True or Yes/no or numeric value
                                For Each param As Autodesk.Revit.DB.Parameter In el.Parameters
                                    Try
                                        ' IsShared is tested before GUID is read, since only
                                        ' shared parameters carry one. An error reading either
                                        ' skips that parameter.
                                        If param.IsShared = True Then
                                            'shared parameter
                                            'this can contain a True or Yes/no or numeric value
                                            If param.GUID.ToString = pInfo_Missing.GUID Then
                                                FoundParameter = param
                                                Exit For
                                            End If

                                        End If
                                    Catch ex As Exception

                                    End Try

                                Next

                                'now check for the parameter in the type parameters too
                                If FoundParameter Is Nothing Then
                                    'check type for value (only one thing selected, meaning one type)
                                    Dim TypeParameters As Autodesk.Revit.DB.ParameterSetIterator = GetTypeParameterSetIterator(el)
                                    ' When GetTypeParameterSetIterator gives Nothing, only the
                                    ' instance search counts.
                                    If TypeParameters IsNot Nothing Then
                                        While TypeParameters.MoveNext()
                                            Dim param As Autodesk.Revit.DB.Parameter = TypeParameters.Current
                                            Try
                                                If param.IsShared = True Then
                                                    'shared parameter
                                                    'this can contain a True or Yes/no or numeric value
                                                    If param.GUID.ToString = pInfo_Missing.GUID Then
                                                        FoundParameter = param
                                                        Exit While
                                                    End If

                                                End If
                                            Catch ex As Exception

                                            End Try

                                        End While
                                    End If
                                End If
                                ' The parameter was found on neither the instance nor its type, so
                                ' the entry is tagged with the family key and recorded as missing.
                                If FoundParameter Is Nothing Then
                                    pInfo_Missing.TemplateName = FamName
                                    pInfo_NotAssigned.Add(pInfo_Missing)
                                End If
                            Catch ex As Exception

                            End Try
                        End If
                    Next


                Next
                ' An empty list means every picked family has all of the schedule's shared
                ' parameters.
                Return pInfo_NotAssigned
            End If
        Else
            Return Nothing
        End If
    End Function


End Class
