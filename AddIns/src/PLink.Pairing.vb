Imports System.IO
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI


Partial Public Class PLink
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handles two cases, chosen by the destination sentinel. When several destinations were
    ''' picked, the one source and the chosen parameter set are copied onto every picked destination
    ''' map. Otherwise the single picked pair is stored as one new link. Both paths end the same
    ''' way: rebuild the grid, rewrite the maps file, clear the picked IDs and text boxes, and
    ''' rebuild the sort list so it includes parameters of the newly linked sources.
    ''' </summary>
    Private Sub AddPairAndAssignSetButton_Click(sender As Object, e As EventArgs) Handles AddPairAndAssignSetButton.Click
        'User has selected parameter mapping between two element maps and also has selected a parameter set. 
        'Want to quickly have the parameters mapped for selected parameter set and specific two elements.
        Dim tempElementMap As New ElementMap
        ' Declared without an instance; each branch below creates its own before using it.
        Dim tempGeneralTools As GeneralTools

        ' The destination unique ID holds this literal text instead of a real ID when several
        ' destination elements were picked; the actual destinations are then in
        ' PickedListOfElementsElementMapVariable.
        If PickedElementsElementMapVariable.DestinationUniqueID = "<Multiple Elements Selected>" Then
            tempElementMap = New ElementMap
            tempGeneralTools = New GeneralTools
            ' Only the source is required here because each destination comes from the picked
            ' list; without a source there is nothing to copy, so the user is told and nothing is
            ' changed.
            If IsNothing(PickedElementsElementMapVariable.SourceUniqueID) = False Then
                tempElementMap.ShowParameters = "+"
                tempElementMap.SourceUniqueID = PickedElementsElementMapVariable.SourceUniqueID
                tempElementMap.SourceDocumentName = PickedElementsElementMapVariable.SourceDocumentName
                tempElementMap.SourceID = PickedElementsElementMapVariable.SourceID

                'Set sorting
                Dim sourceDoc = GetDocumentFromDocumentName(tempElementMap.SourceDocumentName)
                ' The source element is looked up by unique ID in the document resolved from its
                ' stored name, so the sort value can be read from the real element.
                Dim sourceElem = sourceDoc.GetElement(tempElementMap.SourceUniqueID)
                Dim buildSort As String
                ' The sort key prefix is the value of the parameter or property named in the sort
                ' box, read from the source element; with no sort parameter chosen it falls back
                ' to the family and type text shown for element 1.
                If SortParametersComboBox.Text <> "" Then
                    buildSort = tempGeneralTools.GetParameterOrPropertyValue(sourceElem, SortParametersComboBox.Text, sourceDoc, "Either", MyDoc)
                Else
                    buildSort = SelectedElement1TextBox.Text
                End If
                ' Example: a sort value of "Level 2" and a source unique ID "abc-1" give "Level
                ' 2_abc-1" followed by the DestinationID text, so links sort first by the chosen
                ' value and stay distinct by ID.
                tempElementMap.SortingParameter = buildSort & "_" & tempElementMap.SourceUniqueID & tempElementMap.DestinationID


                ' Example: a parameter set named "Fire" is stored as "Fire-[Element1]" on the
                ' source side and "Fire-[Element2]" on the destination side; an empty box leaves
                ' both parameter-set fields as they were.
                If CurrentParamSetComboBox.Text <> "" Then
                    tempElementMap.SourceParameterSet = CurrentParamSetComboBox.Text & "-[Element1]"
                    tempElementMap.DestinationParameterSet = CurrentParamSetComboBox.Text & "-[Element2]"
                End If

            Else
                MsgBox("Select source element first.", MsgBoxStyle.ApplicationModal, "Select Elements")
                Exit Sub
            End If
            'Go through all selected elements in AllElementListSelected and apply the settigns in tempElementMap to them.
            For Each tempMap As ElementMap In PickedListOfElementsElementMapVariable
                ' Picked entries without a destination unique ID are skipped and never added to
                ' AllElementMaps.
                If IsNothing(tempMap.DestinationUniqueID) = False Then
                    tempMap.ShowParameters = tempElementMap.ShowParameters
                    tempMap.SourceUniqueID = tempElementMap.SourceUniqueID
                    tempMap.SourceID = tempElementMap.SourceID
                    tempMap.SourceParameterSet = tempElementMap.SourceParameterSet
                    tempMap.SourceDocumentName = tempElementMap.SourceDocumentName
                    tempMap.SortingParameter = tempElementMap.SortingParameter & tempMap.DestinationID
                    tempMap.DestinationParameterSet = tempElementMap.DestinationParameterSet
                Else
                    Continue For
                End If
                ' Duplicates are judged by ElementMap's own equality as used by List.Contains, so
                ' a map already in AllElementMaps gets its fields updated but is not added twice.
                If AllElementMaps.Contains(tempMap) = False Then
                    AllElementMaps.Add(tempMap)
                End If
            Next
            'Update datagrid
            TransferMapsToDataGrid(False, Nothing, True)
            'Save changes to file 
            WriteTextFileFromMaps(AllElementMaps, AllParameterMaps, AllMatchElementRules)
            'Update ElementMapVariable to clear data then refresh combobox
            PickedElementsElementMapVariable.DestinationUniqueID = Nothing
            PickedElementsElementMapVariable.SourceUniqueID = Nothing
            SelectedElement1TextBox.Text = ""
            SelectedElem2TextBox.Text = ""
            ' Handlers in this form that check DoneInitializing exit early while it is False, so
            ' clearing and refilling the sort box does not set off refresh work mid-rebuild.
            DoneInitializing = False
            ' Clearing the items can blank the box text, so the current sort choice is kept and
            ' written back after the list is rebuilt from the sources of all element maps.
            Dim tempSort = SortParametersComboBox.Text 'Store current sort combobox text
            SortParametersComboBox.Items.Clear()
            SortParametersComboBox.Items.AddRange(GetListOfPropertiesAndParametersFromElementMap(AllElementMaps, "Source", False, New List(Of Element)))
            SortParametersComboBox.Text = tempSort
            DoneInitializing = True
        Else
            PickedElementsElementMapVariable.ShowParameters = "+"
            PickedElementsElementMapVariable.SortingParameter = SelectedElement1TextBox.Text & "_" & PickedElementsElementMapVariable.SourceUniqueID & PickedElementsElementMapVariable.DestinationID

            tempGeneralTools = New GeneralTools
            ' Both ends must be set; either being Nothing means a pick is missing, and the handler
            ' stops with a message before anything is stored.
            If IsNothing(PickedElementsElementMapVariable.SourceUniqueID) = False And IsNothing(PickedElementsElementMapVariable.DestinationUniqueID) = False Then
                Dim sourceDoc = GetDocumentFromDocumentName(PickedElementsElementMapVariable.SourceDocumentName)
                Dim sourceElem = sourceDoc.GetElement(PickedElementsElementMapVariable.SourceUniqueID)
                Dim buildSort As String
                If SortParametersComboBox.Text <> "" Then
                    ' Same sort key rule as the multi-destination branch: the chosen parameter
                    ' value from the source element, or the element 1 text when no sort parameter
                    ' is chosen.
                    buildSort = tempGeneralTools.GetParameterOrPropertyValue(sourceElem, SortParametersComboBox.Text, sourceDoc, "Either", MyDoc)
                Else
                    buildSort = SelectedElement1TextBox.Text
                End If
                PickedElementsElementMapVariable.SortingParameter = buildSort & "_" & PickedElementsElementMapVariable.SourceUniqueID & PickedElementsElementMapVariable.DestinationID

                If CurrentParamSetComboBox.Text <> "" Then
                    PickedElementsElementMapVariable.SourceParameterSet = CurrentParamSetComboBox.Text & "-[Element1]"
                    PickedElementsElementMapVariable.DestinationParameterSet = CurrentParamSetComboBox.Text & "-[Element2]"
                End If
            Else
                MsgBox("Select elements first.", MsgBoxStyle.ApplicationModal, "Select Elements")
                Exit Sub
            End If
            'Check if the maps don't exist yet. In which case, add to list of maps.
            If Not AllElementMaps.Contains(PickedElementsElementMapVariable) Then
                AllElementMaps.Add(PickedElementsElementMapVariable)

                'Refresh the data grid
                TransferMapsToDataGrid(False, Nothing, True)

                'Write text file from all maps
                WriteTextFileFromMaps(AllElementMaps, AllParameterMaps, AllMatchElementRules)

                'Reset PickedElementMapVariable values
                PickedElementsElementMapVariable.DestinationUniqueID = Nothing
                PickedElementsElementMapVariable.SourceUniqueID = Nothing
                SelectedElement1TextBox.Text = ""
                SelectedElem2TextBox.Text = ""


                'Update sort list (has updated with new parameters)
                DoneInitializing = False
                Dim tempSort = SortParametersComboBox.Text 'Store current sort combobox text
                SortParametersComboBox.Items.Clear()
                SortParametersComboBox.Items.AddRange(GetListOfPropertiesAndParametersFromElementMap(AllElementMaps, "Source", False, New List(Of Element)))
                SortParametersComboBox.Text = tempSort
                DoneInitializing = True
            Else
                ' When the pair is already present, nothing is added, the maps file is not
                ' rewritten and the picked selection is kept.
                MsgBox("Link already exists.", MsgBoxStyle.ApplicationModal, "Link Exists")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Looks up an element in the active document by its numeric ID and records it as the source of
    ''' the pending link, then shows its family and type text in the element 1 box.
    ''' </summary>
    Private Sub Specify1ByIDButton_Click(sender As Object, e As EventArgs) Handles Specify1ByIDButton.Click
        'Let user specify element id and put in file name and id number
        Dim strInput = InputBox("Specify Element ID:", "Element ID Lookup", "")
        'See if element is valid
        Try
            ' Any failure in this block lands in the Catch, which shows the message and leaves the
            ' handler. Examples are text that CInt cannot convert, including an empty or cancelled
            ' input box, and an ID with no element, so that reading UniqueId fails.
            Dim ID1 As New ElementId(CInt(strInput))
            Dim localElement As Element = MyDoc.GetElement(ID1)
            PickedElementsElementMapVariable.SourceUniqueID = localElement.UniqueId.ToString
            PickedElementsElementMapVariable.SourceID = localElement.Id.ToString
            ' The document name comes from GetDocCentralName so the element can later be found
            ' again through GetDocumentFromDocumentName, which every lookup in this form uses.
            PickedElementsElementMapVariable.SourceDocumentName = GetDocCentralName(MyDoc)
        Catch ex As Exception
            MsgBox("Unable to locate specified elementID." & vbCrLf & vbCrLf & ex.Message, MsgBoxStyle.ApplicationModal, "Invalid ElementID")
            Exit Sub
        End Try

        Dim tempGeneralTool As New GeneralTools
        If IsNothing(PickedElementsElementMapVariable.SourceUniqueID) = False Then
            ' The element is resolved again through the stored document name and unique ID rather
            ' than by reusing localElement, so the displayed text comes from the same path later
            ' lookups use.
            Dim tempDoc = GetDocumentFromDocumentName(PickedElementsElementMapVariable.SourceDocumentName)
            Dim element1 = tempDoc.GetElement(PickedElementsElementMapVariable.SourceUniqueID)
            Dim fullname = tempGeneralTool.GetFamilyNameAndTypeString(element1, tempDoc)
            SelectedElement1TextBox.Text = fullname
        End If
    End Sub

    ''' <summary>
    ''' Same steps as Specify1ByIDButton_Click, but fills the destination fields of the pending link
    ''' and the element 2 box.
    ''' </summary>
    Private Sub Specify2ByIDButton_Click(sender As Object, e As EventArgs) Handles Specify2ByIDButton.Click
        'Let user specify element id and put in file name and id number
        Dim strInput = InputBox("Specify Element ID:", "Element ID Lookup", "")
        'See if element is valid
        Try
            Dim ID2 As New ElementId(CInt(strInput))
            Dim localElement As Element = MyDoc.GetElement(ID2)
            PickedElementsElementMapVariable.DestinationUniqueID = localElement.UniqueId.ToString
            PickedElementsElementMapVariable.DestinationID = localElement.Id.ToString
            PickedElementsElementMapVariable.DestinationDocumentName = GetDocCentralName(MyDoc)

        Catch ex As Exception
            MsgBox("Unable to locate specified elementID." & vbCrLf & vbCrLf & ex.Message, MsgBoxStyle.ApplicationModal, "Invalid ElementID")
            Exit Sub
        End Try

        Dim tempGeneralTool As New GeneralTools
        If IsNothing(PickedElementsElementMapVariable.DestinationUniqueID) = False Then
            Dim tempDoc = GetDocumentFromDocumentName(PickedElementsElementMapVariable.DestinationDocumentName)
            Dim element1 = tempDoc.GetElement(PickedElementsElementMapVariable.DestinationUniqueID)
            Dim fullname = tempGeneralTool.GetFamilyNameAndTypeString(element1, tempDoc)
            SelectedElem2TextBox.Text = fullname
        End If
    End Sub

    ''' <summary>
    ''' Lets the user pick a text file and merges its parameter sets and rules into the current
    ''' project through ImportParamSetsAndRulesFromFile, starting the dialog near the project's
    ''' files.
    ''' </summary>
    Private Sub ImportParamSetsButton_Click(sender As Object, e As EventArgs) Handles ImportParamSetsButton.Click
        Dim openFileDialogImport As New OpenFileDialog

        'Set starting directory to central
        Dim tempFolder As String = ""
        ' For a workshared model with a central path, the user-visible central path is preferred
        ' as the starting location.
        If MyDoc.IsWorkshared = True Then
            If MyDoc.GetWorksharingCentralModelPath Is Nothing = False Then
                tempFolder = Path.GetDirectoryName(ModelPathUtils.ConvertModelPathToUserVisiblePath(MyDoc.GetWorksharingCentralModelPath()))
            End If
        End If
        If tempFolder <> "" Then
            openFileDialogImport.InitialDirectory = tempFolder
        Else
            ' Otherwise the folder of the document's own file is used. FileInfo throws on an empty
            ' PathName, such as an unsaved project, and the empty Catch then leaves the dialog's
            ' default starting folder.
            Try
                Dim folder = New FileInfo(MyDoc.PathName)
                openFileDialogImport.InitialDirectory = folder.DirectoryName
            Catch ex As Exception

            End Try
        End If

        'Set filter to text file so only those will show up.
        openFileDialogImport.Filter = "Text|*.txt|All files (*.*)|*.*"
        Dim tempResult = openFileDialogImport.ShowDialog()
        ' Cancelling the dialog returns without reading anything or showing the completion
        ' message.
        If tempResult = Windows.Forms.DialogResult.OK Then
            ImportParamSetsAndRulesFromFile(openFileDialogImport.FileName)
            MsgBox("Finished merging Parameter Sets and Rules from selected file into current project.", MsgBoxStyle.ApplicationModal, "Import Parameter Sets and Rules")
        End If
    End Sub

    ''' <summary>
    ''' Reads a saved maps file and merges only two of its lists into this project: index 0 holds
    ''' parameter maps and index 2 holds match rules. Index 1 is not touched, so element links in
    ''' the imported file are not brought in.
    ''' </summary>
    Private Sub ImportParamSetsAndRulesFromFile(FileName As String)
        'Read file. 
        Dim listOfLists = ReadElementAndParameterMapsFromTextFile(FileName)
        If IsNothing(listOfLists) = False Then
            'Add items from ImportParamList to AllParameterMaps and refresh stuff
            If IsNothing(listOfLists(0)) = False Then
                Dim ImportParamList As New List(Of ParameterMap)
                ImportParamList = listOfLists(0)
                For Each tempMap In ImportParamList
                    ' Entries already present by List.Contains equality are skipped, so importing
                    ' the same file twice adds nothing new.
                    If AllParameterMaps.Contains(tempMap) = False Then
                        AllParameterMaps.Add(tempMap)
                    End If
                Next
                ' The maps file is rewritten after each list is merged, and the matching list on
                ' the form is refreshed so the imported sets and rules can be picked at once.
                WriteTextFileFromMaps(AllElementMaps, AllParameterMaps, AllMatchElementRules)

                RefreshParameterMapComboBoxesFromMap()
            End If

            'Add items from Import MatchElementsRules into list
            If IsNothing(listOfLists(2)) = False Then
                Dim ImportRuleList As New List(Of MatchElementsRule)
                ImportRuleList = listOfLists(2)
                For Each tempMap In ImportRuleList
                    If AllMatchElementRules.Contains(tempMap) = False Then
                        AllMatchElementRules.Add(tempMap)
                    End If
                Next
                WriteTextFileFromMaps(AllElementMaps, AllParameterMaps, AllMatchElementRules)

                RefreshRuleList()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Reverses the direction of every link whose row, or any cell of it, is selected in the
    ''' element maps grid, then saves the result and redraws the grid.
    ''' </summary>
    Private Sub SwapSourceAndDestinationButton_Click(sender As Object, e As EventArgs) Handles SwapSourceAndDestinationButton.Click
        'Select all cells in rows only
        For Each tempCell As DataGridViewCell In ElementMapsDataGrid.SelectedCells
            ' Promotes each selected cell to a full row selection, so a user who clicked only a
            ' cell still gets that row processed by the SelectedRows loop below.
            ElementMapsDataGrid.Rows(tempCell.RowIndex).Selected = True
        Next

        'Save reversedin new source UniqueID property and add to AllElementMaps
        Dim tempElementMap As New ElementMap
        For Each tempDataGridRow As DataGridViewRow In ElementMapsDataGrid.SelectedRows
            'Get selected element row information
            'Save data in gridview to structure and delete current element
            Dim tempMap = GetElementMapFromSelectedDataGridRow(tempDataGridRow)
            Dim tempMapReversed As ElementMap = tempMap
            ' A row that yields no source unique ID is skipped and left unchanged.
            If tempMap.SourceUniqueID Is Nothing Then
                'Nothing selected so skip
                Continue For
            Else
                ' The map is taken out of AllElementMaps before its ends are rewritten and is
                ' added back afterwards.
                AllElementMaps.Remove(tempMap)
                'New source becomes the destination for the reversed map
                tempMap.SourceUniqueID = tempMapReversed.DestinationUniqueID
                tempMap.SourceID = tempMapReversed.DestinationID
                tempMap.SourceDocumentName = tempMapReversed.DestinationDocumentName
                tempMap.SourceParameterSet = tempMapReversed.DestinationParameterSet
                'New destination becomes the source for the reversed map
                tempMap.DestinationUniqueID = tempMapReversed.SourceUniqueID
                tempMap.DestinationID = tempMapReversed.SourceID
                tempMap.DestinationDocumentName = tempMapReversed.SourceDocumentName
                tempMap.DestinationParameterSet = tempMapReversed.SourceParameterSet
                ' Only the last processed map stays here; it is what TransferMapsToDataGrid
                ' receives after the loop.
                tempElementMap = tempMap
                'temp store source properties so you can get relationship between source and destination
                AllElementMaps.Add(tempMap)
            End If
        Next

        'Save changes to file
        WriteTextFileFromMaps(AllElementMaps, AllParameterMaps, AllMatchElementRules)
        'refrsh datagrid
        TransferMapsToDataGrid(False, tempElementMap, True)
    End Sub

    ''' <summary>
    ''' Rebuilds a tree of category, family and type nodes for the given document from its element
    ''' types. Node keys are built so the same family or type name under different parents gets
    ''' separate nodes.
    ''' </summary>
    Private Sub RefreshTreeViewFromSelectedDocument(SelectedTreeview As TreeView, SelectedDocument As Document)
        ' Returns before touching the tree while the form is still loading or rebuilding lists.
        If DoneInitializing = False Then Exit Sub
        ' BeginUpdate and SuspendLayout stop the tree from repainting for each of the many nodes
        ' added; their matching calls at the end must run for the tree to show the result.
        SelectedTreeview.BeginUpdate()
        SelectedTreeview.SuspendLayout()

        Dim FilteredElementsList As New FilteredElementCollector(SelectedDocument)

        ' Only element types are collected, so the tree lists families and types rather than
        ' placed instances.
        Dim FilteredElems = FilteredElementsList.WhereElementIsElementType.ToElements

        Dim tempGeneralTools As New GeneralTools

        SelectedTreeview.Nodes.Clear()

        Dim tempMainList As New List(Of String)
        Dim tempFamList As New List(Of String)
        Dim tempTypeList As New List(Of String)

        ' Categories are read from the application, not the document, so top-level nodes appear
        ' for every listed category even when the document has no types in them.
        Dim listofCategoryStrings As List(Of String) = tempGeneralTools.GetListofCategoriesAndSubcategories(MyApp)

        For Each categoryString In listofCategoryStrings
            ' Entries containing a colon, and any whose text contains "tags" in any letter case,
            ' are not made top-level nodes here; the category text is both the node key and its
            ' label.
            If categoryString.Contains(":") = False And categoryString.ToLower.Contains("tags") = False Then
                SelectedTreeview.Nodes.Add(categoryString, categoryString)
                tempMainList.Add(categoryString)
            End If
        Next

        ' The bar's maximum is the number of element types, so it advances by one for each type
        ' processed.
        ProgressBar1.Maximum = FilteredElems.Count
        ProgressBar1.Value = 0
        ProgressTextBox.Text = "Listing all families and types..."
        Dim counter = 0
        For Each tempElem In FilteredElems
            counter += 1
            ProgressBar1.Value = counter

            ' Repaints the bar and pumps pending messages only every 1000 elements. With 2500
            ' types that happens at 1000 and 2000, which keeps the form responsive without slowing
            ' every pass.
            If counter Mod 1000 = 0 Then
                ProgressBar1.Refresh()
                Application.DoEvents()
            End If

            Dim sMainCat = tempGeneralTools.GetMainCategoryString(tempElem, SelectedDocument)
            Dim sElemFamily = tempGeneralTools.GetFamilyStringFromElement(tempElem, SelectedDocument)
            Dim sElemType = tempGeneralTools.GetTypeStringFromElement(tempElem, SelectedDocument)

            'Add mainCat and Fam and Type only if they're not additional in list first
            Dim tempNodeMain As TreeNode
            ' A category met on an element that was not in the application list gets its node
            ' added here, so every type still has a parent.
            If tempMainList.Contains(sMainCat) = False Then
                tempNodeMain = SelectedTreeview.Nodes.Add(sMainCat, sMainCat)
                tempMainList.Add(sMainCat)
            Else
                tempNodeMain = SelectedTreeview.Nodes(sMainCat)
            End If

            Dim tempNodeFam As TreeNode
            ' The family key carries its category in brackets, for example "[Walls] Basic Wall",
            ' while the label is just the family name. A family with the same name in two
            ' categories therefore gets two nodes, and RefreshAfterTreeview1 compares against the
            ' label.
            Dim sMainCatFam = "[" & sMainCat & "] " & sElemFamily
            If tempFamList.Contains(sMainCatFam) = False Then
                tempNodeFam = tempNodeMain.Nodes.Add(sMainCatFam, sElemFamily)
                tempFamList.Add(sMainCatFam)
            Else
                tempNodeFam = tempNodeMain.Nodes(sMainCatFam)
            End If

            Dim tempNodeType As TreeNode
            Dim sMainCatFamType = "[" & sMainCat & "] " & sElemFamily & "->" & sElemType
            If tempTypeList.Contains(sMainCatFamType) = False Then
                ' A type whose name equals its family name gets no type node, so such families
                ' appear as leaves; for example, family "Pipe" with type "Pipe" adds nothing at
                ' level 2.
                If sElemFamily <> sElemType Then
                    tempNodeType = tempNodeFam.Nodes.Add(sMainCatFamType, sElemType)
                    tempTypeList.Add(sMainCatFamType)
                End If
            Else
                tempNodeType = tempNodeFam.Nodes(sMainCatFamType)
            End If

        Next

        ProgressTextBox.Text = "Sorting..."
        ' Sort orders nodes by label at every level once all nodes exist, so the insertion order
        ' above does not matter.
        SelectedTreeview.Sort()

        SelectedTreeview.ResumeLayout()
        SelectedTreeview.EndUpdate()
        ProgressBar1.Value = 0
        ProgressTextBox.Text = "Idle..."
    End Sub

    ''' <summary>
    ''' Rebuilds TreeView1 for the model named in the first combo box, ignoring changes during
    ''' initialization and an empty selection.
    ''' </summary>
    Private Sub Model1ComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Model1ComboBox.SelectedIndexChanged
        If DoneInitializing = False Then Exit Sub

        If Model1ComboBox.Text = "" Then Exit Sub

        RefreshTreeViewFromSelectedDocument(TreeView1, GetDocumentFromDocumentName(Model1ComboBox.Text))

    End Sub

    ''' <summary>
    ''' Same as Model1ComboBox_SelectedIndexChanged, but for the second model and TreeView2.
    ''' </summary>
    Private Sub Model2ComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Model2ComboBox.SelectedIndexChanged
        If DoneInitializing = False Then Exit Sub

        If Model2ComboBox.Text = "" Then Exit Sub

        RefreshTreeViewFromSelectedDocument(TreeView2, GetDocumentFromDocumentName(Model2ComboBox.Text))

    End Sub

    Private Sub TreeView1_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles TreeView1.AfterSelect
        'Refresh main components of form
        RefreshAfterTreeview1()
    End Sub

    ''' <summary>
    ''' Collects the placed instances in the model 1 document that match the node selected in
    ''' TreeView1, fills both element 1 parameter boxes from them, then refreshes the parameter maps
    ''' grid.
    ''' </summary>
    Private Sub RefreshAfterTreeview1()
        Dim tempGeneralTools As New GeneralTools

        'Get String for what has been selected in treeview
        Dim tempCategoryString = ""
        ' The category text is always the level 0 ancestor: the node itself at level 0, its parent
        ' at level 1 and its grandparent at level 2.
        If TreeView1.SelectedNode.Level = 0 Then
            tempCategoryString = TreeView1.SelectedNode.Text
        ElseIf TreeView1.SelectedNode.Level = 1 Then
            tempCategoryString = TreeView1.SelectedNode.Parent.Text
        ElseIf TreeView1.SelectedNode.Level = 2 Then
            tempCategoryString = TreeView1.SelectedNode.Parent.Parent.Text
        End If

        'Get category corresponding to string if string is selected. 
        Dim tempCategory As Category = Nothing
        ' When the category text cannot be turned into a Category, the collector falls back to
        ' every non-type element in the document, and the string checks below do all the
        ' filtering.
        If tempCategoryString <> "" Then
            tempCategory = tempGeneralTools.GetCategoryFromString(tempCategoryString, MyApp)
        End If

        Dim tempDoc As Document = GetDocumentFromDocumentName(Model1ComboBox.Text)
        Dim FilteredElementsList As New FilteredElementCollector(tempDoc)
        Dim FilteredElems As ICollection(Of Element)
        If IsNothing(tempCategory) = False Then
            Dim tempCatFilt As New ElementCategoryFilter(tempCategory.Id)
            FilteredElems = FilteredElementsList.WhereElementIsNotElementType.WherePasses(tempCatFilt).ToElements
        Else
            FilteredElems = FilteredElementsList.WhereElementIsNotElementType.ToElements
        End If

        'Turn filteredElems into a list of Elements and save to FilteredElements1 collection
        FilteredElement1List.Clear()
        ProgressBar1.Maximum = FilteredElems.Count
        ProgressBar1.Value = 0
        ProgressTextBox.Text = "Getting parameters of families and types..."
        Dim counter = 0
        For Each tempElem In FilteredElems
            counter += 1
            ProgressBar1.Maximum = FilteredElems.Count
            ProgressBar1.Value = counter
            If counter Mod 1000 = 0 Then
                ProgressBar1.Refresh()
                Application.DoEvents()
            End If
            'Make sure elements are in the selected category/family/type
            If TreeView1.SelectedNode.Level = 0 Then
                ' The category filter alone is not enough: each element is also checked against
                ' the node labels, so a level 1 node keeps only instances of that family and a
                ' level 2 node only instances of that family and type.
                If tempGeneralTools.GetMainCategoryString(tempElem, GetDocumentFromDocumentName(Model1ComboBox.Text)) = TreeView1.SelectedNode.Text Then
                    FilteredElement1List.Add(tempElem)
                End If
            ElseIf TreeView1.SelectedNode.Level = 1 Then
                If tempGeneralTools.GetMainCategoryString(tempElem, GetDocumentFromDocumentName(Model1ComboBox.Text)) = TreeView1.SelectedNode.Parent.Text Then
                    If tempGeneralTools.GetFamilyStringFromElement(tempElem, GetDocumentFromDocumentName(Model1ComboBox.Text)) = TreeView1.SelectedNode.Text Then
                        FilteredElement1List.Add(tempElem)
                    End If
                End If
            ElseIf TreeView1.SelectedNode.Level = 2 Then
                If tempGeneralTools.GetMainCategoryString(tempElem, GetDocumentFromDocumentName(Model1ComboBox.Text)) = TreeView1.SelectedNode.Parent.Parent.Text Then
                    If tempGeneralTools.GetFamilyStringFromElement(tempElem, GetDocumentFromDocumentName(Model1ComboBox.Text)) = TreeView1.SelectedNode.Parent.Text Then
                        If tempGeneralTools.GetTypeStringFromElement(tempElem, GetDocumentFromDocumentName(Model1ComboBox.Text)) = TreeView1.SelectedNode.Text Then
                            FilteredElement1List.Add(tempElem)
                        End If
                    End If
                End If
            End If
        Next
        ProgressTextBox.Text = "Getting parameters of families and types..."
        Application.DoEvents()
        Elem1ParameterComboBox.Items.Clear()
        Elem1ParameterComboBox2.Items.Clear()
        ' The list is built from the filtered instances themselves, with an empty map list, and
        ' the same array fills both element 1 boxes.
        Dim myList = GetListOfPropertiesAndParametersFromElementMap(New List(Of ElementMap), "", True, FilteredElement1List)
        Elem1ParameterComboBox.Items.AddRange(myList)
        ' A blank entry is appended so the user can clear the parameter choice from the list.
        Elem1ParameterComboBox.Items.Add("")
        Elem1ParameterComboBox2.Items.AddRange(myList)
        Elem1ParameterComboBox2.Items.Add("")


        'Get parameter and data from both elements and store into datagrid
        'Check to see if other combobox (Elem2ParameterCombobox) has selection or not.
        If Elem1ParameterComboBox.Text = "" And Parameter1ValueListMap.Count = 0 Then
            ' Chooses what the grid refreshes. Nothing chosen for element 1 and no stored element
            ' 1 values gives "". Element 2 left blank while element 2 values exist gives "Both".
            ' Anything else gives "1".
            RefreshParameterMapsDataGrid("")
        ElseIf Elem2ParameterCombobox.Text = "" And Parameter2ValueListMap.Count > 0 Then
            RefreshParameterMapsDataGrid("Both")
        Else
            RefreshParameterMapsDataGrid("1")
        End If

        ' With linking to self on, TreeView2 is updated through MakeTreeView2MatchTreeView1 after
        ' element 1 has been refreshed.
        If LinkToSelfCheckBox.Checked = True Then
            MakeTreeView2MatchTreeView1()
        End If
        ProgressBar1.Value = 0
        ProgressTextBox.Text = "Idle..."
    End Sub

    Private Sub TreeView2_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles TreeView2.AfterSelect
        'Refresh main components of form
        RefreshAfterTreeview2()
    End Sub

    ''' <summary>
    ''' Mirror of RefreshAfterTreeview1 for the model 2 document, TreeView2, FilteredElement2List
    ''' and the element 2 parameter boxes; it has no link-to-self step.
    ''' </summary>
    Private Sub RefreshAfterTreeview2()
        Dim tempGeneralTools As New GeneralTools

        'Get String for what has been selected in treeview
        Dim tempCategoryString = ""
        If TreeView2.SelectedNode.Level = 0 Then
            tempCategoryString = TreeView2.SelectedNode.Text
        ElseIf TreeView2.SelectedNode.Level = 1 Then
            tempCategoryString = TreeView2.SelectedNode.Parent.Text
        ElseIf TreeView2.SelectedNode.Level = 2 Then
            tempCategoryString = TreeView2.SelectedNode.Parent.Parent.Text
        End If

        'Get category corresponding to string if string is selected. 
        Dim tempCategory As Category = Nothing
        If tempCategoryString <> "" Then
            tempCategory = tempGeneralTools.GetCategoryFromString(tempCategoryString, MyApp)
        End If


        Dim tempDoc As Document = GetDocumentFromDocumentName(Model2ComboBox.Text)
        Dim FilteredElementsList As New FilteredElementCollector(tempDoc)

        Dim FilteredElems As ICollection(Of Element)
        If IsNothing(tempCategory) = False Then
            Dim tempCatFilt As New ElementCategoryFilter(tempCategory.Id)
            FilteredElems = FilteredElementsList.WhereElementIsNotElementType.WherePasses(tempCatFilt).ToElements
        Else
            FilteredElems = FilteredElementsList.WhereElementIsNotElementType.ToElements
        End If


        'Turn filteredElems into a list of Elements and save to FilteredElements2 collection
        FilteredElement2List.Clear()
        ProgressBar1.Maximum = FilteredElems.Count
        ProgressBar1.Value = 0
        ProgressTextBox.Text = "Getting parameters of families and types..."
        Dim counter = 0
        For Each tempElem In FilteredElems

            counter += 1
            ProgressBar1.Maximum = FilteredElems.Count
            ProgressBar1.Value = counter

            If counter Mod 1000 = 0 Then
                ProgressBar1.Refresh()
                Application.DoEvents()
            End If

            'Make sure elements are in the selected category/family/type
            If TreeView2.SelectedNode.Level = 0 Then
                If tempGeneralTools.GetMainCategoryString(tempElem, GetDocumentFromDocumentName(Model2ComboBox.Text)) = TreeView2.SelectedNode.Text Then
                    FilteredElement2List.Add(tempElem)
                End If
            ElseIf TreeView2.SelectedNode.Level = 1 Then
                If tempGeneralTools.GetMainCategoryString(tempElem, GetDocumentFromDocumentName(Model2ComboBox.Text)) = TreeView2.SelectedNode.Parent.Text Then
                    If tempGeneralTools.GetFamilyStringFromElement(tempElem, GetDocumentFromDocumentName(Model2ComboBox.Text)) = TreeView2.SelectedNode.Text Then
                        FilteredElement2List.Add(tempElem)
                    End If
                End If
            ElseIf TreeView2.SelectedNode.Level = 2 Then
                If tempGeneralTools.GetMainCategoryString(tempElem, GetDocumentFromDocumentName(Model2ComboBox.Text)) = TreeView2.SelectedNode.Parent.Parent.Text Then
                    If tempGeneralTools.GetFamilyStringFromElement(tempElem, GetDocumentFromDocumentName(Model2ComboBox.Text)) = TreeView2.SelectedNode.Parent.Text Then
                        If tempGeneralTools.GetTypeStringFromElement(tempElem, GetDocumentFromDocumentName(Model2ComboBox.Text)) = TreeView2.SelectedNode.Text Then
                            FilteredElement2List.Add(tempElem)
                        End If
                    End If
                End If
            End If
        Next
        ProgressTextBox.Text = "Getting parameters of families and types..."
        Application.DoEvents()
        Elem2ParameterCombobox.Items.Clear()
        Elem2ParameterCombobox2.Items.Clear()
        Dim myList = GetListOfPropertiesAndParametersFromElementMap(New List(Of ElementMap), "", True, FilteredElement2List)
        Elem2ParameterCombobox.Items.AddRange(myList)
        Elem2ParameterCombobox.Items.Add("")
        Elem2ParameterCombobox2.Items.AddRange(myList)
        Elem2ParameterCombobox2.Items.Add("")

        'Get parameter and data from both elements and store into datagrid
        'Check to see if other combobox (Elem1ParameterComboBox) has selection or not.
        If Elem2ParameterCombobox.Text = "" And Parameter2ValueListMap.Count = 0 Then
            ' Mirror of the element 1 rule. Nothing chosen for element 2 and no element 2 values
            ' gives "". Element 1 left blank while element 1 values exist gives "Both". Otherwise
            ' the result is "2".
            RefreshParameterMapsDataGrid("")
        ElseIf Elem1ParameterComboBox.Text = "" And Parameter1ValueListMap.Count > 0 Then
            RefreshParameterMapsDataGrid("Both")
        Else
            RefreshParameterMapsDataGrid("2")
        End If
        ProgressBar1.Value = 0
        ProgressTextBox.Text = "Idle..."
    End Sub

    ''' <summary>
    ''' Refreshes the grid for element 1 alone, or for both sides when element 2 has stored values
    ''' but nothing is chosen in its box.
    ''' </summary>
    Private Sub Elem1ParameterComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Elem1ParameterComboBox.SelectedIndexChanged
        'Check to see if other combobox (Elem2ParameterCombobox) has selection or not.
        If Elem2ParameterCombobox.Text = "" And Parameter2ValueListMap.Count > 0 Then
            RefreshParameterMapsDataGrid("Both")
        Else
            RefreshParameterMapsDataGrid("1")
        End If
    End Sub
End Class
