Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Microsoft.Win32

Partial Public Class PLink
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Walks the subtree depth-first in pre-order: each child comes before its own descendants, and
    ''' parentNode itself is not included. For a leaf, the result is an empty list. For a root A
    ''' with children B (which has child C) and D, the result is B, C, D.
    ''' </summary>
    Public Function GetAllTreeViewChildrenNodes(parentNode As TreeNode) As List(Of TreeNode)
        Dim allNodes As New List(Of TreeNode)()

        For Each childNode As TreeNode In parentNode.Nodes
            allNodes.Add(childNode)
            allNodes.AddRange(GetAllTreeViewChildrenNodes(childNode))
        Next

        Return allNodes
    End Function

    ''' <summary>
    ''' Lets the user pick a text file of parameter sets and rules and merges it into the current
    ''' project through ImportParamSetsAndRulesFromFile. The confirmation message appears only after
    ''' the merge returns.
    ''' </summary>
    Private Sub ImportRulesButton_Click(sender As Object, e As EventArgs) Handles ImportRulesButton.Click
        Dim fd As New OpenFileDialog

        ' The dialog starts in the folder of the central model's user-visible path when the document is
        ' workshared and has one. Otherwise it starts in the folder of the local file.
        Dim sPath As String = ""
        'Find path of central file
        If MyDoc.IsWorkshared = True Then
            If MyDoc.GetWorksharingCentralModelPath IsNot Nothing Then
                sPath = ModelPathUtils.ConvertModelPathToUserVisiblePath(MyDoc.GetWorksharingCentralModelPath)
            End If
        End If
        If sPath <> "" Then
            fd.InitialDirectory = IO.Path.GetDirectoryName(sPath)
        Else
            ' If FileInfo cannot be built from MyDoc.PathName, the exception is swallowed and the
            ' dialog keeps its default start folder.
            Try
                Dim thisFile As New IO.FileInfo(MyDoc.PathName)
                fd.InitialDirectory = thisFile.DirectoryName
            Catch ex As Exception

            End Try
        End If

        fd.Filter = "Text|*.txt|All files (*.*)|*.*"
        Dim fdret As DialogResult = fd.ShowDialog()
        If fdret = DialogResult.OK Then
            ImportParamSetsAndRulesFromFile(fd.FileName)
            MsgBox("Finished merging Parameter Sets and Rules from selected file into current project.", MsgBoxStyle.ApplicationModal, "Import Parameter Sets and Rules")
        Else
            ' Cancelling the dialog imports nothing.
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Checking the box makes the destination mirror the source: same model text, same tree
    ''' selection, and GUID forced as the parameter on both sides. The destination controls are then
    ''' locked so they cannot drift apart.
    ''' </summary>
    Private Sub LinkToSelfCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles LinkToSelfCheckBox.CheckedChanged
        If LinkToSelfCheckBox.Checked = True Then
            Model2ComboBox.Text = Model1ComboBox.Text
            MakeTreeView2MatchTreeView1()
            Elem1ParameterComboBox.Text = "GUID"
            Elem2ParameterCombobox.Text = "GUID"
            Elem1ParameterComboBox.Enabled = False
            Elem2ParameterCombobox.Enabled = False
            TreeView2.Enabled = False
            Model2ComboBox.Enabled = False
        Else
            ' Unchecking only re-enables the controls. The model text, tree selection and GUID
            ' parameter names set while checked stay as they are.
            Elem1ParameterComboBox.Enabled = True
            Elem2ParameterCombobox.Enabled = True
            TreeView2.Enabled = True
            Model2ComboBox.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Selects the node in TreeView2 whose text path matches TreeView1's selected node at the same
    ''' depth. Level 0 compares the node text, level 1 adds the parent, and level 2 adds the
    ''' grandparent too. Example: a selection of A &gt; B &gt; C in TreeView1 selects the TreeView2
    ''' node C whose parent is B and grandparent is A.
    ''' </summary>
    Private Sub MakeTreeView2MatchTreeView1()
        'Function to match treeview2 top, sub-, and sub-sub-, nodes with seleceted node of treeview1
        Dim TV2AllNodes As List(Of TreeNode) = New List(Of TreeNode)
        Dim node As TreeNode
        Dim node1 As TreeNode
        ' Flattens every root of TreeView2 plus its descendants, so the match can search the whole
        ' tree in one list.
        For Each node In TreeView2.Nodes
            TV2AllNodes.Add(node)
            TV2AllNodes.AddRange(GetAllTreeViewChildrenNodes(node))
        Next
        node1 = TreeView1.SelectedNode
        'Loop through all nodes to match the only selected node
        If node1 IsNot Nothing Then
            ' The loop does not stop at a hit, so if several nodes share the same text path, the
            ' last one in pre-order ends up selected.
            For Each nd As TreeNode In TV2AllNodes
                If nd.Level = 2 And node1.Level = 2 Then
                    If nd.Text = node1.Text And nd.Parent.Text = node1.Parent.Text And nd.Parent.Parent.Text = node1.Parent.Parent.Text Then
                        TreeView2.SelectedNode = nd
                    End If
                ElseIf nd.Level = 1 And node1.Level = 1 Then
                    If nd.Text = node1.Text And nd.Parent.Text = node1.Parent.Text Then
                        TreeView2.SelectedNode = nd
                    End If
                ElseIf nd.Level = 0 And node1.Level = 0 Then
                    If nd.Text = node1.Text Then
                        TreeView2.SelectedNode = nd
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Opens the translation dialog modally. Afterwards, FileRoutines.TranslateThisForm reapplies
    ''' translations to this form's controls; the message warns that not every change shows until
    ''' the tool is reopened.
    ''' </summary>
    Private Sub LanguageOptionsButton_Click(sender As Object, e As EventArgs) Handles LanguageOptionsButton.Click
        Dim LangXferForm As New RFTranslate("Parameter Linker")
        LangXferForm.ShowDialog()
        MsgBox("You will need to close and reopen the tool to see all translation changes.", MsgBoxStyle.OkOnly, "Translation Changes")
        FileRoutines.TranslateThisForm(Me, False)
    End Sub

    Private Sub ParameterSetFilterComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ParameterSetFilterComboBox.SelectedIndexChanged
        ' Until DoneInitializing is true, selection changes do not trigger TransferMapsToDataGrid.
        If DoneInitializing = True Then
            TransferMapsToDataGrid(False, Nothing, False)
        End If
    End Sub
    Private Sub CancelButton_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        HasCancelled = True ' NOT USED RIGHT NOW, BUT SET IT JUST IN CASE
    End Sub

    ''' <summary>
    ''' Both filter checkboxes rebuild the grid with an empty-string argument. The combo box
    ''' handlers near the end pass "1" or "2" instead.
    ''' </summary>
    Private Sub CheckBoxShowMissingMatches_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxShowMissingMatches.CheckedChanged
        RefreshParameterMapsDataGrid("") ' REBUILD DATAGRID
    End Sub

    ''' <summary>
    ''' Closes the drop-down list on any key press, so typing edits the text without the list
    ''' staying open.
    ''' </summary>
    Private Sub Elem1ParameterComboBox_KeyDown(sender As Object, e As KeyEventArgs) Handles Elem1ParameterComboBox.KeyDown
        Elem1ParameterComboBox.DroppedDown = False
    End Sub

    Private Sub Elem2ParameterCombobox_KeyDown(sender As Object, e As KeyEventArgs) Handles Elem2ParameterCombobox.KeyDown
        Elem2ParameterCombobox.DroppedDown = False
    End Sub

    Private Sub CheckBoxHideExistingLinks_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxHideExistingLinks.CheckedChanged
        RefreshParameterMapsDataGrid("")
    End Sub

    ''' <summary>
    ''' Checks that the inputs can define a new element, then records GetCreationLocation in
    ''' StatusCommandVariable and closes the form.
    ''' </summary>
    Private Sub ButtonCreateMatchElement_Click(sender As Object, e As EventArgs) Handles ButtonCreateMatchElement.Click
        If Elem1ParameterComboBox.Text = "" Or Elem2ParameterCombobox.Text = "" Then
            MsgBox("Select a Paremeter name for both source and destination in order to create an element with a matching value.", MsgBoxStyle.ApplicationModal, "Missing Parameter Name")
            Exit Sub
        End If
        ' Only the row of the first cell in SelectedCells is used. If no cell is selected, the
        ' tree checks are skipped and the form still closes with the command set.
        Dim selectedRowIndex As Integer = -1
        For Each cell As DataGridViewCell In ParameterMatchesDataGridView.SelectedCells
            selectedRowIndex = cell.RowIndex
            Exit For ' Assuming you only want the first selected cell's row index
        Next
        If selectedRowIndex <> -1 Then
            ' An empty column 0 means the row has no source value, so the new element comes from a
            ' family chosen in the source tree. Otherwise a family must be chosen in the
            ' destination tree. A level-0 node is rejected in either tree.
            Dim SourceCell As String = ParameterMatchesDataGridView.Rows.Item(selectedRowIndex).Cells(0).EditedFormattedValue
            If SourceCell = "" Then
                If TreeView1.SelectedNode Is Nothing OrElse TreeView1.SelectedNode.Level = 0 Then
                    MsgBox("Select a family in the Source TreeView above in order to create a new element.", MsgBoxStyle.ApplicationModal, "Select a Family")
                    Exit Sub
                End If
            Else
                If TreeView2.SelectedNode Is Nothing OrElse TreeView2.SelectedNode.Level = 0 Then
                    MsgBox("Select a family in the Destination TreeView above in order to create a new element.", MsgBoxStyle.ApplicationModal, "Select a Family")
                    Exit Sub
                End If
            End If
        End If
        StatusCommandVariable = "GetCreationLocation"
        Me.Close()
    End Sub

    Private Sub ParameterMatchesDataGridView_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles ParameterMatchesDataGridView.CellContentClick

    End Sub

    ''' <summary>
    ''' Enables the create button only when the selection spans exactly one row and that row lacks
    ''' either the column 0 or the column 3 value. Example: two cells in row 4 count as one row;
    ''' cells in rows 4 and 5 disable the button.
    ''' </summary>
    Private Sub ParameterMatchesDataGridView_CellMouseUp(sender As Object, e As DataGridViewCellMouseEventArgs) Handles ParameterMatchesDataGridView.CellMouseUp
        Dim selectedRowIndexes As List(Of Integer) = New List(Of Integer)
        selectedRowIndexes.Clear()
        For Each cell As DataGridViewCell In ParameterMatchesDataGridView.SelectedCells
            If Not selectedRowIndexes.Contains(cell.RowIndex) Then
                selectedRowIndexes.Add(cell.RowIndex)
            End If
        Next
        If selectedRowIndexes.Count = 1 Then
            Dim SourceCell As String = ParameterMatchesDataGridView.Rows.Item(selectedRowIndexes(0)).Cells(0).EditedFormattedValue
            Dim DestinationCell As String = ParameterMatchesDataGridView.Rows.Item(selectedRowIndexes(0)).Cells(3).EditedFormattedValue
            If SourceCell = "" Or DestinationCell = "" Then
                ButtonCreateMatchElement.Enabled = True
            Else
                ButtonCreateMatchElement.Enabled = False
            End If
        Else
            ButtonCreateMatchElement.Enabled = False
        End If
    End Sub

    Private Sub SortParametersComboBox_KeyDown(sender As Object, e As KeyEventArgs) Handles SortParametersComboBox.KeyDown
        SortParametersComboBox.DroppedDown = False
    End Sub

    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' Switches to the third tab, since SelectedIndex is zero-based.
        TabControl1.SelectedIndex = 2
    End Sub

    ''' <summary>
    ''' Groups one document with its central path, transform, and its room, space and phase element
    ''' lists.
    ''' </summary>
    Structure DocumentWithRooomSpaceLists
        Dim DocumentCentralPath As String
        Dim DocumentTransform As XYZ
        Dim DocumentElement As Document
        Dim ListOfRooms As IList(Of Element)
        Dim ListOfSpaces As IList(Of Element)
        Dim ListOfPhases As IList(Of Element)

    End Structure

    ''' <summary>
    ''' Describes one parameter link: a map name, the parameter names on each element, and the
    ''' value, prefix, suffix and formula to apply.
    ''' </summary>
    Structure ParameterMap
        Dim MapName As String
        Dim Element1ParameterName As String
        Dim Element2ParameterName As String
        Dim ValueToUse As String
        Dim Prefix As String
        Dim Suffix As String
        Dim Formula As String
        ''' <summary>
        ''' Identity is MapName plus the two parameter names; ValueToUse, Prefix, Suffix and Formula
        ''' are ignored. List lookups therefore treat maps differing only in those fields as the
        ''' same map. An object of another type fails the cast and returns False.
        ''' </summary>
        Public Overrides Function Equals(obj As Object) As Boolean
            Try
                Dim pmap As ParameterMap = CType(obj, ParameterMap)
                If pmap.MapName = Me.MapName And pmap.Element1ParameterName = Me.Element1ParameterName And pmap.Element2ParameterName = Me.Element2ParameterName Then
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                Return False
            End Try
        End Function
    End Structure
    ''' <summary>
    ''' Pairs a source element with a destination element across documents, along with their
    ''' parameter sets, shown parameters and sorting parameter.
    ''' </summary>
    Structure ElementMap
        Dim SourceUniqueID As String
        Dim SourceID As String
        Dim SourceDocumentName As String
        Dim SourceParameterSet As String
        Dim DestinationUniqueID As String
        Dim DestinationID As String
        Dim DestinationDocumentName As String
        Dim DestinationParameterSet As String
        Dim ShowParameters As String
        Dim SortingParameter As String
        ''' <summary>
        ''' Two maps are equal when both UniqueID values match. The numeric IDs, document names and
        ''' other fields do not affect equality.
        ''' </summary>
        Public Overrides Function Equals(obj As Object) As Boolean
            Try
                Dim emap As ElementMap = CType(obj, ElementMap)
                If emap.SourceUniqueID = Me.SourceUniqueID And emap.DestinationUniqueID = Me.DestinationUniqueID Then
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                Return False
            End Try
        End Function
    End Structure

    ''' <summary>
    ''' A matching rule: category, family, type and one or two parameter names on each side, joined
    ''' by a comparison operator and tagged with a rule name and a parameter set.
    ''' </summary>
    Structure MatchElementsRule
        Dim SourceDocument As String
        Dim SourceCategory As String
        Dim SourceFamily As String
        Dim SourceType As String
        Dim SourceParameterName As String
        Dim SourceParameterName2 As String
        Dim ComparisonOperator As String
        Dim DestinationDocument As String
        Dim DestinationCategory As String
        Dim DestinationFamily As String
        Dim DestinationType As String
        Dim DestinationParameterName As String
        Dim DestinationParameterName2 As String
        Dim RuleName As String
        Dim ParameterSet As String
        ''' <summary>
        ''' Equality uses RuleName alone. Two rules with the same name compare equal whatever their
        ''' criteria, so the name acts as the rule's key.
        ''' </summary>
        Public Overrides Function Equals(obj As Object) As Boolean
            Try
                Dim rule As MatchElementsRule = CType(obj, MatchElementsRule)
                If rule.RuleName = Me.RuleName Then
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                Return False
            End Try
        End Function
    End Structure
    ''' <summary>
    ''' Links a central model name to a local document name and the Document behind it.
    ''' </summary>
    Structure DocumentNameMap
        Dim CentralName As String
        Dim LocalDocName As String
        Dim DocumentSource As Document
        ''' <summary>
        ''' Equal when both the central and local names match. DocumentSource is not compared.
        ''' </summary>
        Public Overrides Function Equals(obj As Object) As Boolean
            Try
                Dim docmap As DocumentNameMap = CType(obj, DocumentNameMap)
                If docmap.CentralName = Me.CentralName And docmap.LocalDocName = Me.LocalDocName Then
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                Return False
            End Try
        End Function

    End Structure

    Private Sub CurrentParamSetComboBox2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CurrentParamSetComboBox2.SelectedIndexChanged
        ' Copies the secondary set selection into the primary combo box only when the texts
        ' differ, so the primary's Text is not set again when it already matches.
        If CurrentParamSetComboBox2.Text <> CurrentParamSetComboBox.Text Then
            CurrentParamSetComboBox.Text = CurrentParamSetComboBox2.Text
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the grid with "1" when the first element-parameter combo changes; the matching
    ''' handler below passes "2".
    ''' </summary>
    Private Sub Elem1ParameterComboBox2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Elem1ParameterComboBox2.SelectedIndexChanged
        RefreshParameterMapsDataGrid("1")
    End Sub

    Private Sub Elem2ParameterCombobox2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Elem2ParameterCombobox2.SelectedIndexChanged
        RefreshParameterMapsDataGrid("2")
    End Sub

End Class
