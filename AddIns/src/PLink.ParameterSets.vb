Imports Autodesk.Revit.DB

Partial Public Class PLink
    Inherits System.Windows.Forms.Form

#Region "Element Maps"

    ''' <summary>
    ''' Finds a space for a point by trying each document in turn. The point is shifted into that
    ''' document's coordinates, then each phase is asked for the space at that point, and the first
    ''' hit is returned. If no phase finds one, the code looks for a space whose location point is
    ''' almost equal to the shifted point. Returns Nothing for a Nothing point or when no document
    ''' matches.
    ''' </summary>
    Private Function GetSpaceFromXYZ(ByVal CurrentXYZ As XYZ) As Element ' Autodesk.Revit.DB.Mechanical.Space

        ' A Nothing point skips every lookup, so callers get Nothing rather than an exception.
        If CurrentXYZ Is Nothing Then Return Nothing

        Dim CurrentSpace As Autodesk.Revit.DB.Mechanical.Space = Nothing
        For Each MySpacesList As DocumentWithRooomSpaceLists In ListofDocumentsWithRooomSpaceLists
            Dim CurrentDoc As Document = MySpacesList.DocumentElement
            ' The offset is only subtracted, with no rotation applied. For example, a point (10,
            ' 5, 0) with a DocumentTransform of (2, 1, 0) is looked up at (8, 4, 0) in that
            ' document.
            Dim CurrentXYZ2 As New XYZ(CurrentXYZ.X - MySpacesList.DocumentTransform.X,
                                       CurrentXYZ.Y - MySpacesList.DocumentTransform.Y,
                                       CurrentXYZ.Z - MySpacesList.DocumentTransform.Z)
            For Each myPhase As Element In MySpacesList.ListOfPhases
                ' Phases are tried in list order, and the first phase that yields a space wins,
                ' even if a later phase would yield another.
                CurrentSpace = CurrentDoc.GetSpaceAtPoint(CurrentXYZ2, CType(myPhase, Autodesk.Revit.DB.Phase))
                If CurrentSpace Is Nothing = False Then Return CurrentSpace
            Next

            ' When the phase loop finishes without returning, CurrentSpace is Nothing, so this
            ' fallback always runs in that case.
            If CurrentSpace Is Nothing Then
                For Each CurrentSpaceElement As Element In MySpacesList.ListOfSpaces
                    ' An error while reading one element's location skips only that element; the
                    ' search goes on with the next.
                    Try
                        Dim CurrentSpace2 As Autodesk.Revit.DB.Mechanical.Space = TryCast(CurrentSpaceElement, Autodesk.Revit.DB.Mechanical.Space)

                        Dim SpaceLocationPoint As LocationPoint = TryCast(CurrentSpaceElement.Location, LocationPoint)
                        If SpaceLocationPoint Is Nothing = False Then
                            Dim SpacePoint As New XYZ(SpaceLocationPoint.Point.X, SpaceLocationPoint.Point.Y, SpaceLocationPoint.Point.Z)
                            ' IsAlmostEqualTo compares within Revit's default tolerance, so this
                            ' only catches a point that sits on a space's placement point, not any
                            ' point inside the space.
                            If CurrentXYZ2.IsAlmostEqualTo(SpacePoint) Then
                                CurrentSpace = CurrentSpace2
                                Return CurrentSpace
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                Next
            End If

        Next
        ' Reached only when no document produced a match, so the value is Nothing.
        Return CurrentSpace

    End Function

    ''' <summary>
    ''' Builds the set of open documents that back the Revit link types in the given document. A
    ''' link type matches the first open document whose Title equals the type's name, with or
    ''' without its extension. For example, a link type named "Mech.rvt" matches an open document
    ''' titled "Mech".
    ''' </summary>
    Private Function GetLinkedDocuments(ByVal MyCurrentDocument As Document) As DocumentSet

        Dim FoundedLinkedDocuments As New DocumentSet

        Dim LinkTypeCollector As New FilteredElementCollector(MyCurrentDocument)
        Dim LinksList As IList(Of Element) = LinkTypeCollector.OfCategory(BuiltInCategory.OST_RvtLinks).OfClass(GetType(RevitLinkType)).ToElements

        For Each CurrentLinkedElement As Element In LinksList
            ' A failure while handling one link type skips just that link and keeps the rest of
            ' the results.
            Try
                Dim CurrentRevitLinkType As RevitLinkType = TryCast(CurrentLinkedElement, RevitLinkType)

                For Each CurrentRevitDoc As Autodesk.Revit.DB.Document In MyApp.Application.Documents

                    If CurrentRevitLinkType.Name = CurrentRevitDoc.Title OrElse System.IO.Path.GetFileNameWithoutExtension(CurrentRevitLinkType.Name) = CurrentRevitDoc.Title Then
                        FoundedLinkedDocuments.Insert(CurrentRevitDoc)
                        ' Stops at the first matching title, so each link type adds at most one
                        ' document.
                        Exit For
                    End If
                Next
            Catch ex As Exception

            End Try
        Next

        Return FoundedLinkedDocuments

    End Function

    Private Sub SortParametersComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SortParametersComboBox.SelectedIndexChanged
        ' Skips re-sorting while the form is still initializing.
        If DoneInitializing Then
            UpdateAllSortingParametersFromParameterName(SortParametersComboBox.Text)
        End If
    End Sub

    ''' <summary>
    ''' Creates a named, empty parameter set, saves it, shows it on the parameter tab and makes it
    ''' current. A blank name, which InputBox also returns on Cancel, aborts before anything
    ''' changes.
    ''' </summary>
    Private Sub CreateAndSetCurrentButton_Click(sender As Object, e As EventArgs) Handles CreateAndSetCurrentButton.Click

        Dim NewParameterMapVariable As New ParameterMap
        Dim NewParameterMapName As String = ""
        '--------------
        NewParameterMapName = InputBox("New Parameter Set Name:", "New Parameter Set")
        '--------------
        If NewParameterMapName = "" Then
            Exit Sub
        Else
            ' Only MapName is set, so the entry stands for an empty set and stays out of the
            ' parameter grid.
            NewParameterMapVariable.MapName = NewParameterMapName
        End If
        '--------------
        If AllParameterMaps.Contains(NewParameterMapVariable) = False Then

            AllParameterMaps.Add(NewParameterMapVariable)
            ' Saves right after the list changes, so the file matches the in-memory lists.
            WriteTextFileFromMaps(AllElementMaps, AllParameterMaps, AllMatchElementRules)
            ParametersInSetDataGridView.Rows.Clear()
            ' Refreshes the combo box lists before the new name is assigned as the current text
            ' below.
            RefreshParameterMapComboBoxesFromMap()
            If ParametersInSetDataGridView.Rows.Count = 0 Then
                EmptySetLabel.Visible = True
            Else
                EmptySetLabel.Visible = False
            End If

            ' Switching tabs raises TabControl1_SelectedIndexChanged, which fills the source and
            ' destination parameter lists for the selected element pairs.
            If TabControl1.SelectedIndex <> 1 Then TabControl1.SelectedIndex = 1
        End If
        '--------------
        CurrentParamSetComboBox.Text = NewParameterMapVariable.MapName
        '--------------
    End Sub
    '--------------------------------------------------------------------------------------------------------------------

    Private Sub TabControl1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl1.SelectedIndexChanged

        ' On the parameter tab, both list boxes are rebuilt from the selected element-map rows
        ' plus either the match-mode combo box entries or the picked element pair.
        If TabControl1.SelectedIndex = 1 Then

            GroupBox3.Visible = True

            ' Turns any selected cell into a selected row, so SelectedRows also covers cell-only
            ' selections.
            For Each CurrentSelectedCell As System.Windows.Forms.DataGridViewCell In Me.ElementMapsDataGrid.SelectedCells
                ElementMapsDataGrid.Rows(CurrentSelectedCell.RowIndex).Selected = True
            Next

            Dim SelectedElementMapsList As New List(Of ElementMap)
            For Each CurrentSelectedRow As System.Windows.Forms.DataGridViewRow In Me.ElementMapsDataGrid.SelectedRows
                Dim ThisElementMap As ElementMap = GetElementMapFromSelectedDataGridRow(CurrentSelectedRow)
                ' Rows that yield no SourceUniqueID are not element pairs and are left out.
                If ThisElementMap.SourceUniqueID Is Nothing = False Then SelectedElementMapsList.Add(ThisElementMap)
            Next

            Element1ListBox.Items.Clear()
            ' Parameters are read from the "Source" side of every selected pair, with an empty
            ' exclusion list.
            If SelectedElementMapsList.Count > 0 Then Element1ListBox.Items.AddRange(GetListOfPropertiesAndParametersFromElementMap(SelectedElementMapsList, "Source", False, New List(Of Element)))
            ' In match mode, the names already in the first parameter combo box are added as well.
            ' Blank names and duplicates are skipped.
            If CreateByMatchRadioButton.Checked = True Then
                For Each MyString As String In Elem1ParameterComboBox.Items
                    If MyString <> "" Then
                        If Element1ListBox.Items.Contains(MyString) = False Then
                            Element1ListBox.Items.Add(MyString)
                        End If
                    End If
                Next
            Else
                ' Without match mode, the picked pair's source parameters are merged in, but only
                ' when it has a non-empty SourceUniqueID.
                If PickedElementsElementMapVariable.SourceUniqueID Is Nothing = False Then
                    If PickedElementsElementMapVariable.SourceUniqueID <> "" Then
                        Dim ThisElementMapList As New List(Of ElementMap)
                        ThisElementMapList.Add(PickedElementsElementMapVariable)

                        For Each MyString As String In GetListOfPropertiesAndParametersFromElementMap(ThisElementMapList, "Source", False, New List(Of Element))
                            If MyString <> "" Then
                                If Element1ListBox.Items.Contains(MyString) = False Then
                                    Element1ListBox.Items.Add(MyString)
                                End If
                            End If
                        Next
                    End If
                End If
            End If

            Element2ListBox.Items.Clear()
            If SelectedElementMapsList.Count > 0 Then Element2ListBox.Items.AddRange(GetListOfPropertiesAndParametersFromElementMap(SelectedElementMapsList, "Destination", False, New List(Of Element)))

            If CreateByMatchRadioButton.Checked = True Then
                For Each MyString As String In Elem2ParameterCombobox.Items
                    If MyString <> "" Then
                        If Element2ListBox.Items.Contains(MyString) = False Then
                            Element2ListBox.Items.Add(MyString)
                        End If
                    End If
                Next
            Else
                ' This marker value means several destination elements were picked, so their pairs
                ' come from PickedListOfElementsElementMapVariable instead of the single picked
                ' pair.
                If PickedElementsElementMapVariable.DestinationUniqueID = "<Multiple Elements Selected>" Then

                    Dim ElementMapVariableList As New List(Of ElementMap)
                    For Each MyElementMapVariable As ElementMap In PickedListOfElementsElementMapVariable
                        ' Only pairs with a non-empty DestinationUniqueID contribute parameters.
                        If MyElementMapVariable.DestinationUniqueID Is Nothing = False Then
                            If MyElementMapVariable.DestinationUniqueID <> "" Then
                                ElementMapVariableList.Add(MyElementMapVariable)
                            End If
                        Else
                            'do nothing
                        End If
                    Next

                    For Each MyString As String In GetListOfPropertiesAndParametersFromElementMap(ElementMapVariableList, "Destination", False, New List(Of Element))
                        If MyString <> "" Then
                            If Element2ListBox.Items.Contains(MyString) = False Then
                                Element2ListBox.Items.Add(MyString)
                            End If
                        End If
                    Next
                Else
                    If PickedElementsElementMapVariable.DestinationUniqueID Is Nothing = False Then
                        If PickedElementsElementMapVariable.DestinationUniqueID <> "" Then
                            Dim ThisElementMapList As New List(Of ElementMap)
                            ThisElementMapList.Add(PickedElementsElementMapVariable)

                            For Each MyString As String In GetListOfPropertiesAndParametersFromElementMap(ThisElementMapList, "Destination", False, New List(Of Element))
                                If MyString <> "" Then
                                    If Element2ListBox.Items.Contains(MyString) = False Then
                                        Element2ListBox.Items.Add(MyString)
                                    End If
                                End If
                            Next
                        End If
                    End If
                End If
            End If

            ' Clears earlier picks so a stale name cannot be added to a set after the lists
            ' change.
            Link1TextBox.Text = ""
            Link2TextBox.Text = ""

        ElseIf TabControl1.SelectedIndex = 0 Then
            GroupBox3.Visible = False
        ElseIf TabControl1.SelectedIndex = 2 Then
            ' The rule list is rebuilt each time the rules tab is shown.
            GroupBox3.Visible = False
            RefreshRuleList()
        End If
        '----------------------------------
    End Sub

#End Region


    ''' <summary>
    ''' Lists every rule that has a non-empty name, in list order, then updates the match fields
    ''' that depend on that list.
    ''' </summary>
    Private Sub RefreshRuleList()

        RuleNameListBox.Items.Clear()

        For Each myRule As MatchElementsRule In AllMatchElementRules
            If myRule.RuleName = "" Then
                'do nothing
            Else
                RuleNameListBox.Items.Add(myRule.RuleName)
            End If
        Next
        '---------------------
        RefreshMatchDisplayFields()

    End Sub

#Region "Parameter Maps"

    Private Sub Element1ListBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Element1ListBox.SelectedIndexChanged
        ' The link text boxes are what AddParamsToSetButton_Click reads, so picking an item here
        ' sets one side of the new pair.
        If Element1ListBox.SelectedItem IsNot Nothing Then
            Link1TextBox.Text = Element1ListBox.SelectedItem.ToString
        End If
    End Sub

    Private Sub Element2ListBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Element2ListBox.SelectedIndexChanged
        If Element2ListBox.SelectedItem IsNot Nothing Then
            Link2TextBox.Text = Element2ListBox.SelectedItem.ToString
        End If
    End Sub


    ''' <summary>
    ''' Adds the pair in the two link boxes to the current set. For example, set "Default" with
    ''' "Area" and "Comments" stores one map that copies Area to Comments. The entry is saved, the
    ''' set grid is rebuilt and the element-maps grid is redrawn. Both names and a set name are
    ''' required.
    ''' </summary>
    Private Sub AddParamsToSetButton_Click(sender As Object, e As EventArgs) Handles AddParamsToSetButton.Click

        If Link1TextBox.Text = "" Or Link2TextBox.Text = "" Then
            MsgBox("Please select parameters first.", vbOKOnly, "Select Parameters")
            Exit Sub
        End If

        If CurrentParamSetComboBox.Text = "" Then
            MsgBox("Please select a parameter set first.", vbOKOnly, "Select Parameter Set")
            Exit Sub
        End If

        Dim TempParameterMap As New ParameterMap
        TempParameterMap.Element1ParameterName = Link1TextBox.Text
        TempParameterMap.Element2ParameterName = Link2TextBox.Text
        TempParameterMap.MapName = CurrentParamSetComboBox.Text

        ' A pair already held in this set is reported instead of being added a second time.
        If AllParameterMaps.Contains(TempParameterMap) = False Then
            AllParameterMaps.Add(TempParameterMap)
            WriteTextFileFromMaps(AllElementMaps, AllParameterMaps, AllMatchElementRules)
            '------------------------
            ParametersInSetDataGridView.Rows.Clear()
            For Each TempParamMap2 As ParameterMap In AllParameterMaps
                If TempParamMap2.MapName = CurrentParamSetComboBox.Text Then
                    ' Only entries with a non-empty first parameter name are shown, which hides
                    ' the name-only entry that marks a set.
                    If TempParamMap2.Element1ParameterName Is Nothing Then
                        'do nothing
                    Else
                        If TempParamMap2.Element1ParameterName = "" Then
                            'do nothing
                        Else
                            ParametersInSetDataGridView.Rows.Add(TempParamMap2.Element1ParameterName, TempParamMap2.Element2ParameterName)
                        End If
                    End If
                End If
            Next
            '---------------------
            If ParametersInSetDataGridView.Rows.Count = 0 Then
                EmptySetLabel.Visible = True
            Else
                EmptySetLabel.Visible = False
            End If
            '---------------------
            If ElementMapsDataGrid.CurrentCell IsNot Nothing Then
                ' Redraws the element-maps grid around the map in the current row, or with Nothing
                ' when no cell is current.
                TransferMapsToDataGrid(False, GetElementMapFromSelectedDataGridRow(ElementMapsDataGrid.Rows(ElementMapsDataGrid.CurrentCell.RowIndex)), False)
            Else
                TransferMapsToDataGrid(False, Nothing, False)
            End If
        Else
            MsgBox("Map already exists.", vbOKOnly, "Map Exists")
        End If

    End Sub

    ''' <summary>
    ''' After initialization, a new current set refreshes the grid and is saved as
    ''' "PLinkerLastParameterSetUsed" in RFSettings.ini.
    ''' </summary>
    Private Sub CurrentParamSetComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CurrentParamSetComboBox.SelectedIndexChanged
        If DoneInitializing Then

            UpdateParameterSetStuff()

            '-----------
            Dim FilePathStr As String = Me.RFToolsFilesPath & "RFSettings.ini"
            WriteorCreateValueAndIni(FilePathStr, "PLinkerLastParameterSetUsed", CurrentParamSetComboBox.Text)
        End If
    End Sub


    ''' <summary>
    ''' Shows the pairs of the current set in the grid, keeps the second set combo box on the same
    ''' name, and shows EmptySetLabel when no pair has a first parameter name.
    ''' </summary>
    Private Sub UpdateParameterSetStuff()
        ' Assigns the second combo box only when the names differ.
        If CurrentParamSetComboBox2.Text <> CurrentParamSetComboBox.Text Then CurrentParamSetComboBox2.Text = CurrentParamSetComboBox.Text
        ParametersInSetDataGridView.Rows.Clear()
        For Each TempParamMap As ParameterMap In AllParameterMaps
            If TempParamMap.MapName = CurrentParamSetComboBox.Text Then
                If TempParamMap.Element1ParameterName Is Nothing Then
                    'do nothing
                Else
                    If TempParamMap.Element1ParameterName = "" Then
                        'do nothing
                    Else
                        ParametersInSetDataGridView.Rows.Add(TempParamMap.Element1ParameterName, TempParamMap.Element2ParameterName)
                    End If
                End If
            End If
        Next
        '--------------
        If ParametersInSetDataGridView.Rows.Count = 0 Then
            EmptySetLabel.Visible = True
        Else
            EmptySetLabel.Visible = False
        End If
    End Sub


    ''' <summary>
    ''' Removes the selected pairs from the current set, rebuilds the grid, saves, then redraws the
    ''' element-maps grid.
    ''' </summary>
    Private Sub RemoveParamRowsButton_Click(sender As Object, e As EventArgs) Handles RemoveParamRowsButton.Click
        '----------------------
        For Each CurrentSelectedCell As System.Windows.Forms.DataGridViewCell In Me.ParametersInSetDataGridView.SelectedCells
            ParametersInSetDataGridView.Rows(CurrentSelectedCell.RowIndex).Selected = True
        Next
        '----------------------
        For Each CurrentSelectedRow As System.Windows.Forms.DataGridViewRow In Me.ParametersInSetDataGridView.SelectedRows
            Dim TheSelectedParamMap As ParameterMap = GetParameterMapFromSelectedDataGridRow(CurrentSelectedRow)
            ' An entry is removed only if the list holds one equal to the map rebuilt from the
            ' row; List.Remove does nothing when no such entry exists.
            AllParameterMaps.Remove(TheSelectedParamMap)
        Next
        '----------------------
        ParametersInSetDataGridView.Rows.Clear()
        For Each TempParamMap As ParameterMap In AllParameterMaps
            If TempParamMap.MapName = CurrentParamSetComboBox.Text Then
                If TempParamMap.Element1ParameterName Is Nothing Then
                    'do nothing
                Else
                    If TempParamMap.Element1ParameterName = "" Then
                        'do nothing
                    Else
                        ParametersInSetDataGridView.Rows.Add(TempParamMap.Element1ParameterName, TempParamMap.Element2ParameterName)
                    End If
                End If
            End If
        Next
        '--------------
        If ParametersInSetDataGridView.Rows.Count = 0 Then
            EmptySetLabel.Visible = True
        Else
            EmptySetLabel.Visible = False
        End If

        ' Saving happens after both the list and the grid are updated, so the file reflects the
        ' removals.
        WriteTextFileFromMaps(AllElementMaps, AllParameterMaps, AllMatchElementRules)

        If ElementMapsDataGrid.CurrentCell IsNot Nothing Then
            TransferMapsToDataGrid(False, GetElementMapFromSelectedDataGridRow(ElementMapsDataGrid.Rows(ElementMapsDataGrid.CurrentCell.RowIndex)), False)
        Else
            TransferMapsToDataGrid(False, Nothing, False)
        End If

    End Sub

    ''' <summary>
    ''' Assigns the current set to each selected element pair with Element1 as the source. For
    ''' example, set "Default" gives a source of "Default-[Element1]" and a destination of
    ''' "Default-[Element2]".
    ''' </summary>
    Private Sub AddElement1ParametersToSourceButton_Click(sender As Object, e As EventArgs) Handles AddElement1ParametersToSourceButton.Click
        '-----------------------
        For Each CurrentSelectedCell As System.Windows.Forms.DataGridViewCell In Me.ElementMapsDataGrid.SelectedCells
            ElementMapsDataGrid.Rows(CurrentSelectedCell.RowIndex).Selected = True
        Next
        '-----------------------
        For Each CurrentSelectedRow As System.Windows.Forms.DataGridViewRow In Me.ElementMapsDataGrid.SelectedRows

            Dim WorkingElementMap As ElementMap = GetElementMapFromSelectedDataGridRow(CurrentSelectedRow)
            ' Rows with no SourceUniqueID are not element pairs and keep their values.
            If WorkingElementMap.SourceUniqueID Is Nothing Then
                'means we clicked on a setting cell, do nothing
            Else
                ' The pair is removed, edited and added back, so the stored entry holds the new
                ' set strings and moves to the end of the list.
                AllElementMaps.Remove(WorkingElementMap)
                WorkingElementMap.SourceParameterSet = CurrentParamSetComboBox.Text & "-[Element1]"
                WorkingElementMap.DestinationParameterSet = CurrentParamSetComboBox.Text & "-[Element2]"
                AllElementMaps.Add(WorkingElementMap)
            End If
        Next
        '------------------------
        WriteTextFileFromMaps(AllElementMaps, AllParameterMaps, AllMatchElementRules)
        If ElementMapsDataGrid.CurrentCell IsNot Nothing Then
            TransferMapsToDataGrid(False, GetElementMapFromSelectedDataGridRow(ElementMapsDataGrid.Rows(ElementMapsDataGrid.CurrentCell.RowIndex)), False)
        Else
            TransferMapsToDataGrid(False, Nothing, False)
        End If
    End Sub

    ''' <summary>
    ''' Same as the Element1 button, but copies the other way. Set "Default" gives a source of
    ''' "Default-[Element2]" and a destination of "Default-[Element1]".
    ''' </summary>
    Private Sub AddElement2ParametersToDestinationButton_Click(sender As Object, e As EventArgs) Handles AddElement2ParametersToDestinationButton.Click
        ' Note: Opposite from the button in group 1.....
        For Each CurrentSelectedCell As System.Windows.Forms.DataGridViewCell In Me.ElementMapsDataGrid.SelectedCells
            ElementMapsDataGrid.Rows(CurrentSelectedCell.RowIndex).Selected = True
        Next
        '-----------------------
        For Each CurrentSelectedRow As System.Windows.Forms.DataGridViewRow In Me.ElementMapsDataGrid.SelectedRows

            Dim WorkingElementMap As ElementMap = GetElementMapFromSelectedDataGridRow(CurrentSelectedRow)

            If WorkingElementMap.SourceUniqueID Is Nothing Then
                'means we clicked on a setting cell, do nothing
            Else
                AllElementMaps.Remove(WorkingElementMap)
                WorkingElementMap.SourceParameterSet = CurrentParamSetComboBox.Text & "-[Element2]"
                WorkingElementMap.DestinationParameterSet = CurrentParamSetComboBox.Text & "-[Element1]"
                AllElementMaps.Add(WorkingElementMap)
            End If
        Next
        '------------------------
        WriteTextFileFromMaps(AllElementMaps, AllParameterMaps, AllMatchElementRules)
        If ElementMapsDataGrid.CurrentCell IsNot Nothing Then
            TransferMapsToDataGrid(False, GetElementMapFromSelectedDataGridRow(ElementMapsDataGrid.Rows(ElementMapsDataGrid.CurrentCell.RowIndex)), False)
        Else
            TransferMapsToDataGrid(False, Nothing, False)
        End If
    End Sub

    ''' <summary>
    ''' Deletes every entry of the current set after the user confirms, then switches to "Default",
    ''' saves and redraws the element-maps grid.
    ''' </summary>
    Private Sub DeleteParamSetButton_Click(sender As Object, e As EventArgs) Handles DeleteParamSetButton.Click

        Dim UserResponse As System.Windows.Forms.DialogResult = System.Windows.Forms.MessageBox.Show("Are you sure you want to delete all parameter maps in the current parameter set?", "Confirm Delete", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question, System.Windows.Forms.MessageBoxDefaultButton.Button1)
        If UserResponse = System.Windows.Forms.DialogResult.No Then Exit Sub

        '--------------
        'Find All Maps with the parameter set name and remove them
        '--------------
        Dim MapsToRemove As New List(Of ParameterMap)
        ' Matches are gathered first and removed afterwards, because removing from a List inside
        ' its own For Each raises an exception.
        For Each CurrentParameterSetMap As ParameterMap In AllParameterMaps
            If CurrentParameterSetMap.MapName = CurrentParamSetComboBox.Text Then
                MapsToRemove.Add(CurrentParameterSetMap)
            End If
        Next
        '------------
        For Each item As ParameterMap In MapsToRemove
            AllParameterMaps.Remove(item)
        Next
        '-------------
        RefreshParameterMapComboBoxesFromMap() ' this updates the Parameter combo box lists to make sure the false names are not in the parameter lists

        '-------------
        CurrentParamSetComboBox.Text = "Default" ' will triggers changing text and list box paramters
        '-------------
        WriteTextFileFromMaps(AllElementMaps, AllParameterMaps, AllMatchElementRules)
        '-------------
        If ElementMapsDataGrid.CurrentCell IsNot Nothing Then
            TransferMapsToDataGrid(False, GetElementMapFromSelectedDataGridRow(ElementMapsDataGrid.Rows(ElementMapsDataGrid.CurrentCell.RowIndex)), False)
        Else
            TransferMapsToDataGrid(False, Nothing, False)
        End If

    End Sub

    ''' <summary>
    ''' Renames the current set in place. Every parameter entry with the old name gets the new name,
    ''' and every element pair linked to it keeps its direction under the new name. For example,
    ''' renaming "Default" to "Pipes" turns "Default-[Element2]" into "Pipes-[Element2]" and
    ''' "Pipes-[Element1]".
    ''' </summary>
    Private Sub SaveAsNewSetButton_Click(sender As Object, e As EventArgs) Handles SaveAsNewSetButton.Click

        Dim NewParamMapList As New List(Of ParameterMap)

        Dim NewParameterMapName As String = ""
        ' The prompt starts with the current name, and a blank result, including Cancel, leaves
        ' everything unchanged.
        NewParameterMapName = InputBox("New Parameter Set Name:", "Rename Parameter Set", CurrentParamSetComboBox.Text)
        If NewParameterMapName = "" Then
            Exit Sub
        End If

        ' CurrentParamSetComboBox.Text must still hold the old name during both loops, which is
        ' why the combo box text is changed only after them.
        For Each ParamSetMapVariable As ParameterMap In AllParameterMaps
            If ParamSetMapVariable.MapName = CurrentParamSetComboBox.Text Then
                ParamSetMapVariable.MapName = NewParameterMapName
            End If
            ' Each loop variable goes into a new list that then replaces the old one, so the
            ' renamed values are kept whether ParameterMap is a reference or a value type.
            NewParamMapList.Add(ParamSetMapVariable)
        Next

        AllParameterMaps = NewParamMapList

        '-------------------------------

        Dim UpdatedListOfElementMaps As New List(Of ElementMap)
        For Each CurrentElementMap As ElementMap In AllElementMaps

            If CurrentElementMap.SourceParameterSet Is Nothing Then
                'do nothing
            Else
                ' The set name is the text before the first "-[". For example,
                ' "Default-[Element1]" compares as "Default".
                Dim MySourceSplitArray() As String = {"-["}
                Dim MysourceArray() As String = CurrentElementMap.SourceParameterSet.Split(MySourceSplitArray, StringSplitOptions.None)
                Dim MysourceString As String = MysourceArray(0)
                If MysourceString = CurrentParamSetComboBox.Text Then
                    ' Direction is kept by checking whether the old source string ends with
                    ' "-[Element1]"; any other source is rewritten as an Element2-to-Element1 link.
                    If CurrentElementMap.SourceParameterSet.EndsWith("-[Element1]") Then
                        CurrentElementMap.SourceParameterSet = NewParameterMapName & "-[Element1]"
                        CurrentElementMap.DestinationParameterSet = NewParameterMapName & "-[Element2]"
                    Else
                        CurrentElementMap.SourceParameterSet = NewParameterMapName & "-[Element2]"
                        CurrentElementMap.DestinationParameterSet = NewParameterMapName & "-[Element1]"
                    End If
                End If
            End If

            ' Every pair is carried into the new list, renamed or not, so only its set strings
            ' change.
            UpdatedListOfElementMaps.Add(CurrentElementMap)
        Next
        '----
        AllElementMaps = UpdatedListOfElementMaps
        '----
        RefreshParameterMapComboBoxesFromMap()
        '----
        CurrentParamSetComboBox.Text = NewParameterMapName ' this should trigger the update parameter list function
        '-----
        WriteTextFileFromMaps(AllElementMaps, AllParameterMaps, AllMatchElementRules)
        '--------
        If ElementMapsDataGrid.CurrentCell IsNot Nothing Then
            ' Redraws the element-maps grid so its set columns show the new name.
            TransferMapsToDataGrid(False, GetElementMapFromSelectedDataGridRow(ElementMapsDataGrid.Rows(ElementMapsDataGrid.CurrentCell.RowIndex)), False)
        Else
            TransferMapsToDataGrid(False, Nothing, False)
        End If
    End Sub

#End Region

End Class
