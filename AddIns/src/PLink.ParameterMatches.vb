Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Microsoft.Win32
Imports ComboBox = System.Windows.Forms.ComboBox

Partial Public Class PLink
    Inherits System.Windows.Forms.Form

#Region "Methods"
    ''' <summary>
    ''' Rebuilds the match grid. ListToReset picks which cached key list is re-read from the model:
    ''' "1", "2" or "Both". Any other value, such as "", re-reads neither and only re-runs the
    ''' matching and filtering on the cached lists. The grid uses four columns: 0 is the element 1
    ''' ID, 1 is the element 1 value, 2 is the element 2 value and 3 is the element 2 ID. Matched
    ''' rows are tinted and preselected; unmatched rows leave one side blank.
    ''' </summary>
    Private Sub RefreshParameterMapsDataGrid(ListToReset As String)

        Static IsRefreshing As Boolean = False
        Static RefreshPending As Boolean = False
        If IsRefreshing Then
            RefreshPending = True
            Return
        End If

        ' Only the two primary parameter combos decide this early exit. It clears the grid but
        ' leaves both cached key lists untouched.
        If Elem1ParameterComboBox.Text = "" And Elem2ParameterCombobox.Text = "" Then
            ParameterMatchesDataGridView.Rows.Clear()
            Return
        End If

        Dim aGeneralTools As New GeneralTools
        IsRefreshing = True
        Try

        If ListToReset = "2" Or ListToReset = "Both" Then
            Parameter2ValueListMap.Clear()
            ' The progress bar's maximum is the element count, so the value set on each pass never
            ' goes past it.
            ProgressBar1.Maximum = FilteredElement2List.Count 'End Timed Maximum for length of progress bar
            ProgressBar1.Value = 0
            ProgressTextBox.Text = "Getting parameters values..."
            Dim i As Integer = 0
            For Each elem In FilteredElement2List
                i += 1
                ProgressBar1.Value = i
                ' Every 100 elements the bar is repainted and queued window messages are
                ' processed, so the form keeps redrawing during long reads. Other UI events can
                ' run inside this loop at those points.
                If i Mod 100 = 0 Then ProgressBar1.Refresh()
                If i Mod 100 = 0 Then Application.DoEvents()

                Dim ElemParaValue As String = aGeneralTools.GetParameterOrPropertyValue(elem, Elem2ParameterCombobox.Text, GetDocumentFromDocumentName(Model2ComboBox.Text), "Either", MyDoc)

                ' An element with no value for the first parameter gets no key, so it can never
                ' match or appear in the grid.
                If ElemParaValue = "" Then Continue For
                ' When a second parameter is chosen, the key becomes both values joined by ", ",
                ' for example "Level 1" and "Wall" give "Level 1, Wall". An element missing the
                ' second value is dropped, so both models must supply both parts to match.
                If Elem2ParameterCombobox2.Text <> "" Then
                    Dim Elem2ParaValue2 As String = aGeneralTools.GetParameterOrPropertyValue(elem, Elem2ParameterCombobox2.Text, GetDocumentFromDocumentName(Model2ComboBox.Text), "Either", MyDoc)
                    If Elem2ParaValue2 = "" Then Continue For
                    ElemParaValue = ElemParaValue & ", " & Elem2ParaValue2 & ""
                End If
                ' Only the Destination fields are filled here; the Source side of a pair comes
                ' from the list 1 entries during matching.
                Dim NewMap As New ElementMap
                NewMap.DestinationDocumentName = Model2ComboBox.Text
                NewMap.DestinationID = elem.Id.ToString
                NewMap.DestinationUniqueID = elem.UniqueId.ToString
                NewMap.SortingParameter = ElemParaValue
                Parameter2ValueListMap.Add(NewMap)
            Next
        End If

        If ListToReset = "1" Or ListToReset = "Both" Then
            Parameter1ValueListMap.Clear()
            ProgressBar1.Maximum = FilteredElement1List.Count 'End Timed Maximum for length of progress bar
            ProgressBar1.Value = 0
            ProgressTextBox.Text = "Getting parameters values..."
            Dim i As Integer = 0
            For Each elem In FilteredElement1List
                i += 1
                ProgressBar1.Value = i
                If i Mod 100 = 0 Then ProgressBar1.Refresh()
                If i Mod 100 = 0 Then Application.DoEvents()
                Dim ElemParaValue As String = aGeneralTools.GetParameterOrPropertyValue(elem, Elem1ParameterComboBox.Text, GetDocumentFromDocumentName(Model1ComboBox.Text), "Either", MyDoc)

                If ElemParaValue = "" Then Continue For
                ' Same two-part key as for model 2, built from the first model's pair of combos.
                ' Both sides must use the same order of parameters for equal keys to form.
                If Elem1ParameterComboBox2.Text <> "" Then
                    Dim Elem2ParaValue2 As String = aGeneralTools.GetParameterOrPropertyValue(elem, Elem1ParameterComboBox2.Text, GetDocumentFromDocumentName(Model1ComboBox.Text), "Either", MyDoc)
                    If Elem2ParaValue2 = "" Then Continue For
                    ElemParaValue = ElemParaValue & ", " & Elem2ParaValue2 & ""
                End If
                Dim NewMap As New ElementMap
                NewMap.SourceDocumentName = Model1ComboBox.Text
                NewMap.SourceID = elem.Id.ToString
                NewMap.SourceUniqueID = elem.UniqueId.ToString
                NewMap.SortingParameter = ElemParaValue
                Parameter1ValueListMap.Add(NewMap)
            Next
        End If

        ' Column headers 1 and 2 show the parameter names, so the value columns say which
        ' parameter they compare.
        ParameterMatchesDataGridView.Rows.Clear()
        ParameterMatchesDataGridView.Columns.Item(1).HeaderText = Elem1ParameterComboBox.Text
        ParameterMatchesDataGridView.Columns.Item(2).HeaderText = Elem2ParameterCombobox.Text

        ' This branch walks model 1 keys against every model 2 key, a nested loop of list 1 count
        ' times list 2 count. Matching is many-to-many: a source key equal to three destination
        ' keys yields three rows.
        If Parameter1ValueListMap.Count > 0 Then
            ProgressBar1.Value = 0
            ProgressBar1.Maximum = Parameter1ValueListMap.Count
            ProgressTextBox.Text = "Searching for Matches..."
            Dim i As Integer = 0
            ' For example, source key "A" against destination keys "A", "A" and "B" adds two green
            ' rows and sets FoundMatch. A source key with no equal destination key falls through
            ' to the missing-match check below.
            For Each Param1Map In Parameter1ValueListMap
                i += 1
                ProgressBar1.Value = i
                If i Mod 100 = 0 Then ProgressBar1.Refresh()
                If i Mod 100 = 0 Then Application.DoEvents()
                Dim FoundMatch As Boolean = False
                For Each Param2Map In Parameter2ValueListMap
                    If Param2Map.SortingParameter = Param1Map.SortingParameter Then
                        Dim AlreadyLinked As Boolean = False
                        ' The placeholder carries only the IDs and document names of this pair in
                        ' source-to-destination order. List.Contains uses ElementMap's Equals, so
                        ' whether a saved link counts as a hit depends on how that type defines
                        ' equality.
                        If CheckBoxHideExistingLinks.Checked Then
                            Dim PlaceHolderElementMap1 = New ElementMap
                            PlaceHolderElementMap1.SourceUniqueID = Param1Map.SourceUniqueID
                            PlaceHolderElementMap1.SourceID = Param1Map.SourceID
                            PlaceHolderElementMap1.SourceDocumentName = Param1Map.SourceDocumentName
                            PlaceHolderElementMap1.DestinationUniqueID = Param2Map.DestinationUniqueID
                            PlaceHolderElementMap1.DestinationID = Param2Map.DestinationID
                            PlaceHolderElementMap1.DestinationDocumentName = Param2Map.DestinationDocumentName
                            If AllElementMaps.Contains(PlaceHolderElementMap1) Then
                                AlreadyLinked = True
                            End If
                        End If
                        If Not AlreadyLinked Then
                            Dim NewRowIndex As Integer = ParameterMatchesDataGridView.Rows.Add(Param1Map.SourceID, Param1Map.SortingParameter, Param2Map.SortingParameter, Param2Map.DestinationID)
                            ParameterMatchesDataGridView.Rows.Item(NewRowIndex).Cells.Item(1).Style.BackColor = System.Drawing.Color.PaleGreen
                            ParameterMatchesDataGridView.Rows.Item(NewRowIndex).Cells.Item(2).Style.BackColor = System.Drawing.Color.PaleGreen
                            ' Matched rows start selected, so a user who accepts without changing
                            ' the selection takes every shown match.
                            ParameterMatchesDataGridView.Rows.Item(NewRowIndex).Selected = True
                        End If
                        FoundMatch = True
                    End If
                Next
                ' An unmatched model 1 element gets a row when there is no model 2 list at all, or
                ' when the user asked to see missing matches.
                If FoundMatch = False And (Parameter2ValueListMap.Count = 0 Or CheckBoxShowMissingMatches.Checked) Then
                    Dim DoShowElement1 As Boolean = True
                    If CheckBoxHideExistingLinks.Checked Then

                        ' For an unmatched element, hiding uses a wider test than for pairs: the
                        ' element is hidden if its UniqueId appears as either the source or the
                        ' destination of any saved link. Empty IDs on saved links are skipped so
                        ' they cannot equal anything.
                        For Each map In AllElementMaps
                            If (map.SourceUniqueID <> "" And map.SourceUniqueID = Param1Map.SourceUniqueID) Or (map.DestinationUniqueID <> "" And map.DestinationUniqueID = Param1Map.SourceUniqueID) Then
                                DoShowElement1 = False
                                Exit For
                            End If
                        Next
                    End If
                    ' With an empty model 2 list every model 1 element is listed, even ones
                    ' already linked.
                    If Parameter2ValueListMap.Count = 0 Or DoShowElement1 = True Then
                        ParameterMatchesDataGridView.Rows.Add(Param1Map.SourceID, Param1Map.SortingParameter, "", "")
                    End If

                End If
            Next

            ' The second pass runs only when missing matches are shown. It lists model 2 keys that
            ' no model 1 key equals, filling the right-hand columns only. It stops at the first
            ' equal key, since only existence matters here.
            If CheckBoxShowMissingMatches.Checked And Parameter2ValueListMap.Count > 0 Then
                ProgressBar1.Value = 0
                ProgressBar1.Maximum = Parameter2ValueListMap.Count
                ProgressTextBox.Text = "Searching for Missing Matches..."
                ' Reuses the counter declared for the first pass in this branch.
                i = 0
                For Each Param2Map In Parameter2ValueListMap
                    i += 1
                    ProgressBar1.Value = i
                    If i Mod 100 = 0 Then ProgressBar1.Refresh()
                    If i Mod 100 = 0 Then Application.DoEvents()
                    Dim FoundMatch As Boolean = False
                    For Each Param1Map In Parameter1ValueListMap
                        If Param2Map.SortingParameter = Param1Map.SortingParameter Then
                            FoundMatch = True
                            Exit For
                        End If
                    Next
                    If FoundMatch = False Then
                        Dim DoShowElement2 As Boolean = True
                        If CheckBoxHideExistingLinks.Checked Then

                            For Each map In AllElementMaps
                                ' The same either-side UniqueId test as for model 1, applied to
                                ' the destination element.
                                If (map.SourceUniqueID <> "" And map.SourceUniqueID = Param2Map.DestinationUniqueID) Or (map.DestinationUniqueID <> "" And map.DestinationUniqueID = Param2Map.DestinationUniqueID) Then
                                    DoShowElement2 = False
                                    Exit For
                                End If
                            Next
                        End If
                        If DoShowElement2 = True Then
                            ParameterMatchesDataGridView.Rows.Add("", "", Param2Map.SortingParameter, Param2Map.DestinationID)
                        End If
                    End If
                Next
            End If
        Else
            ' Reached when model 1 has no keys. The inner loop then never matches, and the Count =
            ' 0 condition below adds a row for every model 2 key, so the grid just lists model 2
            ' values.
            ProgressBar1.Value = 0
            ProgressBar1.Maximum = Parameter2ValueListMap.Count
            ProgressTextBox.Text = "Searching for Matches..."
            Dim i As Integer = 0
            For Each Param2Map In Parameter2ValueListMap
                i += 1
                ProgressBar1.Value = i
                If i Mod 100 = 0 Then ProgressBar1.Refresh()
                If i Mod 100 = 0 Then Application.DoEvents()
                Dim FoundMatch As Boolean = False
                For Each Param1Map In Parameter1ValueListMap
                    If Param2Map.SortingParameter = Param1Map.SortingParameter Then
                        Dim NewRowIndex As Integer = ParameterMatchesDataGridView.Rows.Add(Param1Map.SourceID, Param1Map.SortingParameter, Param2Map.SortingParameter, Param2Map.DestinationID)
                        ParameterMatchesDataGridView.Rows.Item(NewRowIndex).Cells.Item(1).Style.BackColor = System.Drawing.Color.PaleGreen
                        ParameterMatchesDataGridView.Rows.Item(NewRowIndex).Cells.Item(2).Style.BackColor = System.Drawing.Color.PaleGreen
                        ParameterMatchesDataGridView.Rows.Item(NewRowIndex).Selected = True
                        FoundMatch = True
                    End If
                Next
                If FoundMatch = False And (Parameter1ValueListMap.Count = 0 Or CheckBoxShowMissingMatches.Checked) Then
                    ParameterMatchesDataGridView.Rows.Add("", "", Param2Map.SortingParameter, Param2Map.DestinationID)
                End If
            Next
        End If

        ' Rows are sorted by the element 1 value, so equal keys group together. Rows with a blank
        ' element 1 value, the model 2 only ones, sort first.
        ParameterMatchesDataGridView.Sort(ParameterMatchesDataGridView.Columns.Item(1), System.ComponentModel.ListSortDirection.Ascending)

        ProgressBar1.Value = 0

        ' The loop variable is a cell; only the row index of the first selected cell is used.
        Dim SelectedRowInt As Integer = -1
        For Each row As DataGridViewCell In ParameterMatchesDataGridView.SelectedCells
            SelectedRowInt = row.RowIndex
            Exit For
        Next
        ' The create button is enabled only when that row lacks one of the two IDs, meaning an
        ' unmatched row. A matched row disables it. With nothing selected the button keeps its
        ' previous state.
        If SelectedRowInt <> -1 Then
            Dim Element1ID As String = ParameterMatchesDataGridView.Rows.Item(SelectedRowInt).Cells.Item(0).EditedFormattedValue
            Dim Element2ID As String = ParameterMatchesDataGridView.Rows.Item(SelectedRowInt).Cells.Item(3).EditedFormattedValue
            If Element1ID = "" Or Element2ID = "" Then
                ButtonCreateMatchElement.Enabled = True
            Else
                ButtonCreateMatchElement.Enabled = False
            End If
        End If


        ProgressTextBox.Text = "Idle..."
        Finally
            IsRefreshing = False
        End Try
        If RefreshPending Then
            RefreshPending = False
            RefreshParameterMapsDataGrid("Both")
        End If

    End Sub

#End Region

#Region "Events"

    ''' <summary>
    ''' When the first parameter combo is blank but model 1 keys are still cached, model 1 is
    ''' re-read as well, so the old keys from an earlier choice do not keep matching against the new
    ''' model 2 values.
    ''' </summary>
    Private Sub Elem2ParameterCombobox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Elem2ParameterCombobox.SelectedIndexChanged

        If Elem1ParameterComboBox.Text = "" And Parameter1ValueListMap.Count > 0 Then
            RefreshParameterMapsDataGrid("Both")
        Else
            RefreshParameterMapsDataGrid("2")
        End If

    End Sub

    ''' <summary>
    ''' Saves the selected matches as links. Pairs are rebuilt from the two cached key lists, and
    ''' the grid only decides which of them count as selected: a pair is taken when some selected
    ''' cell's row has this SourceID in column 0 and this DestinationID in column 3. Rows with a
    ''' blank side never qualify.
    ''' </summary>
    Private Sub AcceptPairsAndParamSetButton_Click(sender As Object, e As EventArgs) Handles AcceptPairsAndParamSetButton.Click

        Dim aGeneralTools As New GeneralTools
        Dim CounterAddedLinks As Integer = 0

        ' Both cached lists must hold keys; otherwise the user gets the no-matches message even if
        ' grid rows are selected.
        If Parameter1ValueListMap.Count > 0 And Parameter2ValueListMap.Count > 0 Then

            For Each Param1Map In Parameter1ValueListMap
                Dim FoundMatch As Boolean = False
                For Each Param2Map In Parameter2ValueListMap
                    If Param2Map.SortingParameter = Param1Map.SortingParameter Then
                        Dim ElementHasBeenSelected As Boolean = False
                        ' A selected row is tested once per selected cell, so a fully selected
                        ' four-column row is checked four times. The first hit ends the scan.
                        For Each row As DataGridViewCell In ParameterMatchesDataGridView.SelectedCells
                            If ParameterMatchesDataGridView.Rows.Item(row.RowIndex).Cells.Item(0).Value = Param1Map.SourceID And ParameterMatchesDataGridView.Rows.Item(row.RowIndex).Cells.Item(3).Value = Param2Map.DestinationID Then
                                ElementHasBeenSelected = True
                                Exit For
                            End If
                        Next
                        If ElementHasBeenSelected = True Then
                            Dim PickedElementsElementMapVariable As New ElementMap
                            PickedElementsElementMapVariable.SourceUniqueID = Param1Map.SourceUniqueID
                            PickedElementsElementMapVariable.SourceID = Param1Map.SourceID
                            PickedElementsElementMapVariable.SourceDocumentName = Param1Map.SourceDocumentName
                            PickedElementsElementMapVariable.DestinationUniqueID = Param2Map.DestinationUniqueID
                            PickedElementsElementMapVariable.DestinationID = Param2Map.DestinationID
                            PickedElementsElementMapVariable.DestinationDocumentName = Param2Map.DestinationDocumentName

                            Dim SortParameterCombinedString As String
                            ' The sort value is read from the source element, looked up by
                            ' UniqueId in the document named on the map.
                            Dim linkedDoc = GetDocumentFromDocumentName(PickedElementsElementMapVariable.SourceDocumentName)
                            Dim linkedElem As Element = linkedDoc.GetElement(PickedElementsElementMapVariable.SourceUniqueID)
                            If SortParametersComboBox.Text <> "" Then
                                SortParameterCombinedString = aGeneralTools.GetParameterOrPropertyValue(linkedElem, SortParametersComboBox.Text, linkedDoc, "Either", MyDoc)
                            Else
                                SortParameterCombinedString = aGeneralTools.GetFamilyNameAndTypeString(linkedElem, linkedDoc)
                            End If
                            ' The stored sort string is the sort value, then "_", the source
                            ' UniqueId and the destination ID run together. For example, "Doors",
                            ' source "U1" and destination 4521 give "Doors_U14521", so two links
                            ' sharing a sort value still get distinct strings.
                            PickedElementsElementMapVariable.SortingParameter = SortParameterCombinedString & "_" & PickedElementsElementMapVariable.SourceUniqueID & PickedElementsElementMapVariable.DestinationID
                            PickedElementsElementMapVariable.ShowParameters = "+"
                            ' With a parameter set chosen, each side is tagged with that set's
                            ' name plus "-[Element1]" or "-[Element2]"; otherwise both sets stay
                            ' unset.
                            If CurrentParamSetComboBox.Text <> "" Then
                                PickedElementsElementMapVariable.SourceParameterSet = CurrentParamSetComboBox.Text & "-[Element1]"
                                PickedElementsElementMapVariable.DestinationParameterSet = CurrentParamSetComboBox.Text & "-[Element2]"
                            End If
                            ' The new link is added only if neither it nor its mirror is already
                            ' saved. The mirror swaps source and destination, including the
                            ' parameter sets, and is built only for this check. Only the
                            ' source-to-destination form is stored.
                            If AllElementMaps.Contains(PickedElementsElementMapVariable) = False Then
                                Dim PickedElementsElementMapVariable2 As New ElementMap
                                PickedElementsElementMapVariable2.DestinationUniqueID = PickedElementsElementMapVariable.SourceUniqueID
                                PickedElementsElementMapVariable2.DestinationID = PickedElementsElementMapVariable.SourceID
                                PickedElementsElementMapVariable2.DestinationDocumentName = PickedElementsElementMapVariable.SourceDocumentName
                                PickedElementsElementMapVariable2.SourceUniqueID = PickedElementsElementMapVariable.DestinationUniqueID
                                PickedElementsElementMapVariable2.SourceID = PickedElementsElementMapVariable.DestinationID
                                PickedElementsElementMapVariable2.SourceDocumentName = PickedElementsElementMapVariable.DestinationDocumentName
                                PickedElementsElementMapVariable2.SortingParameter = PickedElementsElementMapVariable.SortingParameter
                                PickedElementsElementMapVariable2.ShowParameters = PickedElementsElementMapVariable.ShowParameters
                                PickedElementsElementMapVariable2.DestinationParameterSet = PickedElementsElementMapVariable.SourceParameterSet
                                PickedElementsElementMapVariable2.SourceParameterSet = PickedElementsElementMapVariable.DestinationParameterSet

                                If AllElementMaps.Contains(PickedElementsElementMapVariable2) = False Then
                                    AllElementMaps.Add(PickedElementsElementMapVariable)
                                    ' Counts only links actually added, so duplicates and
                                    ' already-linked pairs do not inflate the final message.
                                    CounterAddedLinks += 1
                                End If
                            Else
                            End If
                        End If
                    End If
                Next
            Next
            ' The map behind the saved-links grid's current row, or Nothing when no cell is
            ' current, is passed to TransferMapsToDataGrid.
            If ElementMapsDataGrid.CurrentCell IsNot Nothing Then
                TransferMapsToDataGrid(False, GetElementMapFromSelectedDataGridRow(ElementMapsDataGrid.Rows(ElementMapsDataGrid.CurrentCell.RowIndex)), True)
            Else
                TransferMapsToDataGrid(False, Nothing, True)
            End If
            ' All three collections are passed to WriteTextFileFromMaps after each accept, not
            ' only the new links.
            WriteTextFileFromMaps(AllElementMaps, AllParameterMaps, AllMatchElementRules)
            DoneInitializing = False
            ' The sort combo's text is saved before its items are cleared and rebuilt from the
            ' source-side properties of all saved links, then put back, so the user's choice
            ' survives the rebuild.
            Dim SortParameterString As String = SortParametersComboBox.Text
            SortParametersComboBox.Items.Clear()
            SortParametersComboBox.Items.AddRange(GetListOfPropertiesAndParametersFromElementMap(AllElementMaps, "Source", False, New List(Of Element)))
            SortParametersComboBox.Text = SortParameterString
            DoneInitializing = True

            ' The "" argument re-reads neither model; it only re-runs matching, so pairs just
            ' saved now drop out of the grid under the hide option.
            If CheckBoxHideExistingLinks.Checked Then
                RefreshParameterMapsDataGrid("")
            End If

            MsgBox(CounterAddedLinks & " New Element Links Created.", MsgBoxStyle.ApplicationModal, "Element Links Created")
        Else
            MsgBox("No matches selected.", MsgBoxStyle.ApplicationModal, "No Matches Selected")
        End If

    End Sub

    ''' <summary>
    ''' Uses the same selection test and sort string as the pairs-and-parameter-set handler, but
    ''' sets no parameter sets, does no mirror check, counts nothing and gives a plain message.
    ''' </summary>
    Private Sub AcceptElementMatchesButton_Click(sender As Object, e As EventArgs)

        Dim aGeneralTools As New GeneralTools

        If Parameter1ValueListMap.Count > 0 And Parameter2ValueListMap.Count > 0 Then

            For Each Param1Map In Parameter1ValueListMap
                Dim FoundMatch As Boolean = False
                For Each Param2Map In Parameter2ValueListMap
                    If Param2Map.SortingParameter = Param1Map.SortingParameter Then
                        Dim ElementHasBeenSelected As Boolean = False
                        For Each row As DataGridViewCell In ParameterMatchesDataGridView.SelectedCells
                            If ParameterMatchesDataGridView.Rows.Item(row.RowIndex).Cells.Item(0).Value = Param1Map.SourceID And ParameterMatchesDataGridView.Rows.Item(row.RowIndex).Cells.Item(3).Value = Param2Map.DestinationID Then
                                ElementHasBeenSelected = True
                                Exit For
                            End If
                        Next
                        If ElementHasBeenSelected = True Then
                            Dim NewElementMap As New ElementMap
                            NewElementMap.SourceUniqueID = Param1Map.SourceUniqueID
                            NewElementMap.SourceID = Param1Map.SourceID
                            NewElementMap.SourceDocumentName = Param1Map.SourceDocumentName
                            NewElementMap.DestinationUniqueID = Param2Map.DestinationUniqueID
                            NewElementMap.DestinationID = Param2Map.DestinationID
                            NewElementMap.DestinationDocumentName = Param2Map.DestinationDocumentName

                            Dim SortParameterCombinedString As String
                            Dim linkedDoc = GetDocumentFromDocumentName(NewElementMap.SourceDocumentName)
                            Dim linkedElem As Element = linkedDoc.GetElement(NewElementMap.SourceUniqueID)
                            If SortParametersComboBox.Text <> "" Then
                                SortParameterCombinedString = aGeneralTools.GetParameterOrPropertyValue(linkedElem, SortParametersComboBox.Text, linkedDoc, "Either", MyDoc)
                            Else
                                SortParameterCombinedString = aGeneralTools.GetFamilyNameAndTypeString(linkedElem, linkedDoc)
                            End If
                            ' Same sort string as in the pairs handler: sort value, "_", source
                            ' UniqueId, then destination ID.
                            NewElementMap.SortingParameter = SortParameterCombinedString & "_" & NewElementMap.SourceUniqueID & NewElementMap.DestinationID
                            NewElementMap.ShowParameters = "+"
                            If AllElementMaps.Contains(NewElementMap) = False Then
                                AllElementMaps.Add(NewElementMap)
                            Else
                            End If
                        End If
                    End If
                Next
            Next
            If ElementMapsDataGrid.CurrentCell IsNot Nothing Then
                TransferMapsToDataGrid(False, GetElementMapFromSelectedDataGridRow(ElementMapsDataGrid.Rows(ElementMapsDataGrid.CurrentCell.RowIndex)), True)
            Else
                TransferMapsToDataGrid(False, Nothing, True)
            End If
            WriteTextFileFromMaps(AllElementMaps, AllParameterMaps, AllMatchElementRules)
            DoneInitializing = False
            Dim SortParameterString As String = SortParametersComboBox.Text
            SortParametersComboBox.Items.Clear()
            SortParametersComboBox.Items.AddRange(GetListOfPropertiesAndParametersFromElementMap(AllElementMaps, "Source", False, New List(Of Element)))
            SortParametersComboBox.Text = SortParameterString
            DoneInitializing = True
        Else
            MsgBox("No matches selected.")
        End If

    End Sub

    ''' <summary>
    ''' Selects both ends of every chosen saved link in the active model.
    ''' </summary>
    Private Sub ShowLinkedElementsButton_Click(sender As Object, e As EventArgs) Handles ShowLinkedElementsButton.Click

        ' Collects the IDs found for both ends of each chosen link; this becomes the whole
        ' selection.
        Dim listItems As ICollection(Of ElementId) = New List(Of ElementId)

        ' Start modification to the Revit document
        Dim t As New Transaction(MyDoc,
                                  "Modify Selection Set")
        ' The transaction opened on the active document is started here and committed after the
        ' selection is set.
        t.Start()
        ' Selecting the owning row of every selected cell lets SelectedRows below include rows
        ' where the user picked only a single cell.
        For Each row As DataGridViewCell In ElementMapsDataGrid.SelectedCells

            ElementMapsDataGrid.Rows(row.RowIndex).Selected = True

        Next
        For Each item As DataGridViewRow In ElementMapsDataGrid.SelectedRows
            Dim CurrentElementMap As ElementMap = GetElementMapFromSelectedDataGridRow(item)
            Try
                ' Both ends are looked up by UniqueId in the active document only. An end that
                ' lives in another model is not found there and is left out, so only elements
                ' present in the active document get selected.
                Dim element As Element = MyDoc.GetElement(CurrentElementMap.SourceUniqueID)
                If element IsNot Nothing Then
                    listItems.Add(element.Id)
                End If
            Catch ex As Exception
                'Item Not in view
            End Try
            Try
                Dim element As Element = MyDoc.GetElement(CurrentElementMap.DestinationUniqueID)
                If element IsNot Nothing Then
                    listItems.Add(element.Id)
                End If
            Catch ex As Exception
                'Item Not in view
            End Try


        Next

        ' SetElementIds replaces the current selection rather than adding to it, so anything
        ' selected before is dropped.
        MyUIDoc.Selection.SetElementIds(listItems)

        ' Commit the changes to the Revit document
        t.Commit()

        ' The message appears even when no element was found and the selection is empty.
        MsgBox("Done Selecting Elements.", MsgBoxStyle.ApplicationModal, "Select Elements")
    End Sub
#End Region

End Class
