Imports System.Text.RegularExpressions
Imports Microsoft.CodeAnalysis.CSharp.Formatting
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Events
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Events

Partial Public Class PLink
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds a match rule from the two model selections, tree selections and parameter boxes, then
    ''' asks for a unique name and stores the rule in both rule lists before writing the shared save
    ''' file. Nothing is created unless both trees have a selection and both primary parameter boxes
    ''' hold text; the second parameter boxes may stay empty.
    ''' </summary>
    Private Sub ApplyRuleButton_Click(sender As Object, e As EventArgs) Handles ApplyRuleButton.Click
        If TreeView1.SelectedNode Is Nothing Or TreeView2.SelectedNode Is Nothing Or Elem1ParameterComboBox.Text = "" Or Elem2ParameterCombobox.Text = "" Then
            MsgBox("Please fill out all fields.", vbApplicationModal, "Incomplete Rule")
            Exit Sub
        End If

        ' Every text field is set to an empty string before the Try block. If reading the form
        ' throws, the message is shown and the rule still goes on to naming, with blanks rather
        ' than Nothing in the fields that were not reached.
        Dim NewMatchRule As New MatchElementsRule
        NewMatchRule.SourceDocument = ""
        NewMatchRule.SourceCategory = ""
        NewMatchRule.SourceFamily = ""
        NewMatchRule.SourceType = ""
        NewMatchRule.SourceParameterName = ""
        NewMatchRule.SourceParameterName2 = ""
        NewMatchRule.ComparisonOperator = "Equals"
        NewMatchRule.DestinationDocument = ""
        NewMatchRule.DestinationCategory = ""
        NewMatchRule.DestinationFamily = ""
        NewMatchRule.DestinationType = ""
        NewMatchRule.DestinationParameterName = ""
        NewMatchRule.DestinationParameterName2 = ""
        Try
            NewMatchRule.SourceDocument = Model1ComboBox.Text
            NewMatchRule.SourceParameterName = Elem1ParameterComboBox.Text
            NewMatchRule.SourceParameterName2 = Elem1ParameterComboBox2.Text

            ' The tree is read as three levels: a root node is a category, its child a family, and
            ' a grandchild a type. Walking up through Parent fills the higher fields, so selecting
            ' type "36in" under family "Single Door" under "Doors" stores all three names. Fields
            ' below the selected level stay blank, and those blanks are what later marks how far a
            ' saved rule narrows its match.
            If TreeView1.SelectedNode.Level = 0 Then
                NewMatchRule.SourceCategory = TreeView1.SelectedNode.Text
                NewMatchRule.SourceFamily = ""
                NewMatchRule.SourceType = ""
            ElseIf TreeView1.SelectedNode.Level = 1 Then
                NewMatchRule.SourceCategory = TreeView1.SelectedNode.Parent.Text
                NewMatchRule.SourceFamily = TreeView1.SelectedNode.Text
                NewMatchRule.SourceType = ""
            ElseIf TreeView1.SelectedNode.Level = 2 Then
                NewMatchRule.SourceCategory = TreeView1.SelectedNode.Parent.Parent.Text
                NewMatchRule.SourceFamily = TreeView1.SelectedNode.Parent.Text
                NewMatchRule.SourceType = TreeView1.SelectedNode.Text
            End If

            NewMatchRule.DestinationDocument = Model2ComboBox.Text
            NewMatchRule.DestinationParameterName = Elem2ParameterCombobox.Text
            NewMatchRule.DestinationParameterName2 = Elem2ParameterCombobox2.Text

            If TreeView2.SelectedNode.Level = 0 Then
                NewMatchRule.DestinationCategory = TreeView2.SelectedNode.Text
                NewMatchRule.DestinationFamily = ""
                NewMatchRule.DestinationType = ""
            ElseIf TreeView2.SelectedNode.Level = 1 Then
                NewMatchRule.DestinationCategory = TreeView2.SelectedNode.Parent.Text
                NewMatchRule.DestinationFamily = TreeView2.SelectedNode.Text
                NewMatchRule.DestinationType = ""
            ElseIf TreeView2.SelectedNode.Level = 2 Then
                NewMatchRule.DestinationCategory = TreeView2.SelectedNode.Parent.Parent.Text
                NewMatchRule.DestinationFamily = TreeView2.SelectedNode.Parent.Text
                NewMatchRule.DestinationType = TreeView2.SelectedNode.Text
            End If

            NewMatchRule.ParameterSet = CurrentParamSetComboBox.Text
        Catch ex As Exception
            MsgBox(ex.Message, vbApplicationModal, "Error saving")
        End Try

        Do
            ' The suggested name is the source category plus " Rule", for example "Walls Rule". An
            ' empty reply, which is also what InputBox returns on Cancel, leaves the handler
            ' without saving.
            NewMatchRule.RuleName = InputBox("Provide a name for this rule:", "Rule Name", NewMatchRule.SourceCategory & " Rule")
            If NewMatchRule.RuleName = "" Then
                MsgBox("Rule name cannot be blank", vbApplicationModal, "Enter Valid Name")
                Exit Sub
            End If
            ' Names are compared by exact string equality. Answering No jumps to the label just
            ' before Loop, so the Do block runs again and prompts for a new name. Answering Yes
            ' removes the old rule from both lists before the new one is added, so the name stays
            ' unique.
            For Each mr As MatchElementsRule In AllMatchElementRules
                If mr.RuleName = NewMatchRule.RuleName Then
                    Dim result As DialogResult = MessageBox.Show("Rule name already exists.  Would you like to overwrite?",
                                                                 "Confirm Overwrite",
                                                                 MessageBoxButtons.YesNo,
                                                                 MessageBoxIcon.Question,
                                                                 MessageBoxDefaultButton.Button1)


                    If result = DialogResult.No Then

                        GoTo NewRuleName
                    Else
                        ' Exit For follows straight after Remove so the For Each does not continue
                        ' over the list it has just changed. Any exception from removing the rule
                        ' from OrigMatchElementRules is caught and ignored, and the overwrite
                        ' carries on.
                        AllMatchElementRules.Remove(mr)
                        Try
                            OrigMatchElementRules.Remove(mr)
                        Catch ex As Exception
                            Dim msg As String = ""
                        End Try
                        Exit For
                    End If

                End If
            Next
            Exit Do

NewRuleName:
        Loop
        AllMatchElementRules.Add(NewMatchRule)
        OrigMatchElementRules.Add(NewMatchRule)

        ' The element maps, parameter maps and rules are saved together in one call, so every save
        ' rewrites all three lists from their current in-memory state.
        WriteTextFileFromMaps(AllElementMaps, AllParameterMaps, AllMatchElementRules)

        MsgBox("Saved." & vbCrLf & vbCrLf & "Rule has been saved and will create additional element matches as new elements are created.  Re-open this tool after creating elements to finalize and review matches.", vbApplicationModal, "Match Rule Created")
    End Sub


    ''' <summary>
    ''' Runs every saved rule against the open documents and adds a pair for each source and
    ''' destination element whose composite parameter values are equal. LinkCount counts only pairs
    ''' that are really new. The grid is refreshed only when ShouldRefreshMaps is True, while saving
    ''' and rebuilding the sort list happen whenever at least one pair was added.
    ''' </summary>
    Private Sub AddLinksFromSavedRules(ShouldRefreshMaps As Boolean)

        Dim gt As New GeneralTools
        Dim LinkCount As Integer = 0

        ' The bar advances by one step per rule, not per element, so a rule over a large category
        ' holds the bar at one value until that rule is finished.
        ProgressBar1.Maximum = AllMatchElementRules.Count
        ProgressBar1.Value = 0
        ProgressTextBox.Text = "Processing " & AllMatchElementRules.Count & " Match Rules..."
        Dim ProgressCount As Integer = 0
        CancelButton.Visible = True
        HasCancelled = False

        ' DoEvents handles pending window messages, so the form repaints and a click on the Cancel
        ' button can be processed while this long loop runs on the UI thread.
        Application.DoEvents()

        For Each mr As MatchElementsRule In New List(Of MatchElementsRule)(AllMatchElementRules)

            ' HasCancelled is checked only at the start of each rule, so a rule already in
            ' progress always finishes. Pairs found before the cancel stay in AllElementMaps, and
            ' the code after the loop still saves them when LinkCount is above zero.
            If HasCancelled Then
                MsgBox("User Cancelled.", vbApplicationModal, "User Cancelled")
                HasCancelled = False
                ProgressTextBox.Text = "Idle..."
                CancelButton.Visible = False
                ProgressBar1.Value = 0
                Refresh()
                Exit For
            End If

            ProgressCount += 1
            ProgressBar1.Value = ProgressCount
            ProgressBar1.Refresh()
            Application.DoEvents()

            Dim SourceDoc As Document = GetDocumentFromDocumentName(mr.SourceDocument)
            Dim collector As New FilteredElementCollector(SourceDoc)
            ' Only element instances are collected; type elements are excluded. The whole document
            ' is gathered and then filtered in memory by the names the helpers return.
            Dim elems As ICollection(Of Element) = collector.WhereElementIsNotElementType().ToElements()

            FilteredElement1List.Clear()
            For Each elem1 As Element In elems
                ' The three branches match a rule that names a category only, category and family,
                ' or all three. A rule with a blank category, or a blank family under a named
                ' type, fits no branch, and no element is added for that side.
                If mr.SourceCategory <> "" And mr.SourceFamily = "" And mr.SourceType = "" Then
                    If gt.GetMainCategoryString(elem1, SourceDoc) = mr.SourceCategory Then
                        FilteredElement1List.Add(elem1)
                    End If
                ElseIf mr.SourceCategory <> "" And mr.SourceFamily <> "" And mr.SourceType = "" Then
                    If gt.GetMainCategoryString(elem1, SourceDoc) = mr.SourceCategory Then
                        If gt.GetFamilyStringFromElement(elem1, SourceDoc) = mr.SourceFamily Then
                            FilteredElement1List.Add(elem1)
                        End If
                    End If
                ElseIf mr.SourceCategory <> "" And mr.SourceFamily <> "" And mr.SourceType <> "" Then
                    If gt.GetMainCategoryString(elem1, SourceDoc) = mr.SourceCategory Then
                        If gt.GetFamilyStringFromElement(elem1, SourceDoc) = mr.SourceFamily Then
                            If gt.GetTypeStringFromElement(elem1, SourceDoc) = mr.SourceType Then
                                FilteredElement1List.Add(elem1)
                            End If
                        End If
                    End If
                End If

            Next

            Dim DestDoc As Document = GetDocumentFromDocumentName(mr.DestinationDocument)
            Dim collector2 As New FilteredElementCollector(DestDoc)
            Dim elems2 As ICollection(Of Element) = collector2.WhereElementIsNotElementType().ToElements()

            FilteredElement2List.Clear()
            For Each elem2 As Element In elems2
                If mr.DestinationCategory <> "" And mr.DestinationFamily = "" And mr.DestinationType = "" Then
                    If gt.GetMainCategoryString(elem2, DestDoc) = mr.DestinationCategory Then
                        FilteredElement2List.Add(elem2)
                    End If
                ElseIf mr.DestinationCategory <> "" And mr.DestinationFamily <> "" And mr.DestinationType = "" Then
                    If gt.GetMainCategoryString(elem2, DestDoc) = mr.DestinationCategory Then
                        If gt.GetFamilyStringFromElement(elem2, DestDoc) = mr.DestinationFamily Then
                            FilteredElement2List.Add(elem2)
                        End If
                    End If
                ElseIf mr.DestinationCategory <> "" And mr.DestinationFamily <> "" And mr.DestinationType <> "" Then
                    If gt.GetMainCategoryString(elem2, DestDoc) = mr.DestinationCategory Then
                        If gt.GetFamilyStringFromElement(elem2, DestDoc) = mr.DestinationFamily Then
                            If gt.GetTypeStringFromElement(elem2, DestDoc) = mr.DestinationType Then
                                FilteredElement2List.Add(elem2)
                            End If
                        End If
                    End If
                End If

            Next

            ' Each destination element gets a key built from its parameter values. If the second
            ' parameter is named, the key becomes "value1, value2", for example "A-101" and "2"
            ' give "A-101, 2". An element whose first value, or required second value, is blank is
            ' skipped, so blank values never match each other.
            Parameter2ValueListMap.Clear()
            For Each elem In FilteredElement2List
                Dim ParamVal As String = gt.GetParameterOrPropertyValue(elem, mr.DestinationParameterName, DestDoc, "Either", MyDoc)
                If ParamVal = "" Then Continue For
                If mr.DestinationParameterName2 <> "" Then
                    Dim ParamVal2 As String = gt.GetParameterOrPropertyValue(elem, mr.DestinationParameterName2, DestDoc, "Either", MyDoc)
                    If ParamVal2 = "" Then Continue For
                    ParamVal += ", " & ParamVal2 & ""
                End If

                Dim NewElemMap As New ElementMap
                NewElemMap.DestinationDocumentName = mr.DestinationDocument
                NewElemMap.DestinationID = elem.Id.ToString
                NewElemMap.DestinationUniqueID = elem.UniqueId.ToString
                NewElemMap.SortingParameter = ParamVal
                Parameter2ValueListMap.Add(NewElemMap)
            Next

            ' The source keys are built in the same way as the destination keys, so the two sides
            ' compare like for like. Only the Source fields of these temporary maps are filled.
            Parameter1ValueListMap.Clear()
            For Each elem In FilteredElement1List
                Dim ParamVal As String = gt.GetParameterOrPropertyValue(elem, mr.SourceParameterName, SourceDoc, "Either", MyDoc)
                If ParamVal = "" Then Continue For
                If mr.SourceParameterName2 <> "" Then
                    Dim ParamVal2 As String = gt.GetParameterOrPropertyValue(elem, mr.SourceParameterName2, SourceDoc, "Either", MyDoc)
                    If ParamVal2 = "" Then Continue For
                    ParamVal += ", " & ParamVal2 & ""
                End If

                Dim NewElemMap As New ElementMap
                NewElemMap.SourceDocumentName = mr.SourceDocument
                NewElemMap.SourceID = elem.Id.ToString
                NewElemMap.SourceUniqueID = elem.UniqueId.ToString
                NewElemMap.SortingParameter = ParamVal
                Parameter1ValueListMap.Add(NewElemMap)
            Next


            ' Every source key is compared with every destination key by exact string equality.
            ' One source element can therefore pair with several destination elements, and the
            ' work grows with the product of the two filtered counts.
            If Parameter1ValueListMap.Count > 0 Then
                For Each em1 As ElementMap In Parameter1ValueListMap
                    Dim WasMatchFound As Boolean = False
                    For Each em2 As ElementMap In Parameter2ValueListMap
                        If em2.SortingParameter = em1.SortingParameter Then
                            Dim NewElemMap As New ElementMap
                            NewElemMap.SourceUniqueID = em1.SourceUniqueID
                            NewElemMap.SourceID = em1.SourceID
                            NewElemMap.SourceDocumentName = em1.SourceDocumentName
                            NewElemMap.DestinationUniqueID = em2.DestinationUniqueID
                            NewElemMap.DestinationID = em2.DestinationID
                            NewElemMap.DestinationDocumentName = em2.DestinationDocumentName
                            Dim SortingString As String
                            ' The source element is looked up again by unique ID only to build the
                            ' display text. The sort parameter chosen in the combo box is used
                            ' when one is set; otherwise the family and type string is used.
                            Dim doc1 As Document = GetDocumentFromDocumentName(NewElemMap.SourceDocumentName)
                            Dim e1 As Element = doc1.GetElement(NewElemMap.SourceUniqueID)
                            If SortParametersComboBox.Text <> "" Then
                                SortingString = gt.GetParameterOrPropertyValue(e1, SortParametersComboBox.Text, doc1, "Either", MyDoc)
                            Else
                                SortingString = gt.GetFamilyNameAndTypeString(e1, doc1)
                            End If
                            ' The SortingParameter is overwritten with the display text, an
                            ' underscore, the source unique ID and the destination ID run
                            ' together. For example, "Single Door_abc-1234" followed by "5678"
                            ' keeps two pairs with the same display text apart.
                            NewElemMap.SortingParameter = SortingString & "_" & NewElemMap.SourceUniqueID & NewElemMap.DestinationID
                            ' "-" marks the pair as expanded; the final message tells the user
                            ' this is how new pairs are shown.
                            NewElemMap.ShowParameters = "-"
                            ' When the rule names a parameter set, each side is tagged with the
                            ' set name plus "-[Element1]" or "-[Element2]", so the set can be told
                            ' apart per side.
                            If mr.ParameterSet <> "" Then
                                NewElemMap.SourceParameterSet = mr.ParameterSet & "-[Element1]"
                                NewElemMap.DestinationParameterSet = mr.ParameterSet & "-[Element2]"
                            End If
                            ' Contains uses ElementMap's own equality. A pair is added only when
                            ' neither it nor its mirror, with source and destination swapped, is
                            ' already present, so A to B and B to A count as one link. The reverse
                            ' map is built only for this check and is never added.
                            If AllElementMaps.Contains(NewElemMap) = False Then
                                Dim ReverseElemMap As New ElementMap
                                ReverseElemMap.DestinationUniqueID = NewElemMap.SourceUniqueID
                                ReverseElemMap.DestinationID = NewElemMap.SourceID
                                ReverseElemMap.DestinationDocumentName = NewElemMap.SourceDocumentName
                                ReverseElemMap.SourceUniqueID = NewElemMap.DestinationUniqueID
                                ReverseElemMap.SourceID = NewElemMap.DestinationID
                                ReverseElemMap.SourceDocumentName = NewElemMap.DestinationDocumentName
                                ReverseElemMap.SortingParameter = NewElemMap.SortingParameter
                                ReverseElemMap.ShowParameters = NewElemMap.ShowParameters
                                ReverseElemMap.DestinationParameterSet = NewElemMap.SourceParameterSet
                                ReverseElemMap.SourceParameterSet = NewElemMap.DestinationParameterSet


                                If AllElementMaps.Contains(ReverseElemMap) = False Then
                                    AllElementMaps.Add(NewElemMap)
                                    LinkCount = LinkCount + 1
                                End If

                            Else
                            End If
                            WasMatchFound = True
                        End If
                    Next
                Next
            End If

        Next
        ' The progress controls and the cancel flag are reset after every run, cancelled or not,
        ' so the next run starts from idle.
        ProgressBar1.Value = 0
        ProgressTextBox.Text = "Idle..."
        CancelButton.Visible = False
        HasCancelled = False

        If LinkCount > 0 Then

            If ShouldRefreshMaps Then
                If ElementMapsDataGrid.CurrentCell IsNot Nothing Then
                    ' The map behind the row of the current cell is passed when a cell is current;
                    ' otherwise Nothing is passed.
                    TransferMapsToDataGrid(False, GetElementMapFromSelectedDataGridRow(ElementMapsDataGrid.Rows(ElementMapsDataGrid.CurrentCell.RowIndex)), True)
                Else
                    TransferMapsToDataGrid(False, Nothing, True)
                End If
            End If

            WriteTextFileFromMaps(AllElementMaps, AllParameterMaps, AllMatchElementRules)


            ' DoneInitializing is False while the sort list is cleared and refilled, and True
            ' again afterwards. The current text is saved before Items.Clear and put back
            ' afterwards, so the user's sort choice survives the list being rebuilt from the
            ' source side of all element maps.
            DoneInitializing = False
            Dim CurrentSortParam As String = SortParametersComboBox.Text
            SortParametersComboBox.Items.Clear()
            SortParametersComboBox.Items.AddRange(GetListOfPropertiesAndParametersFromElementMap(AllElementMaps, "Source", False, New List(Of Element)))
            SortParametersComboBox.Text = CurrentSortParam
            DoneInitializing = True

            MsgBox(LinkCount & " new element pairs were created using your saved rules.  They have been added to the list and expanded (indicated by '-').  Review the element pairs list to see the changes.", vbApplicationModal, "New Element Pairs Created")
        End If


    End Sub


    Private Sub ManageRulesButton_Click(sender As Object, e As EventArgs) Handles ManageRulesButton.Click
        ' Index 2 is the third tab page.
        TabControl1.SelectedIndex = 2
    End Sub


    ''' <summary>
    ''' For each selected name, only the first rule with that name is removed; Exit For keeps the
    ''' inner loop from going on over the list it has just changed. The file is rewritten only when
    ''' something was removed, but the list box is always refreshed.
    ''' </summary>
    Private Sub DeleteButton_Click(sender As Object, e As EventArgs) Handles DeleteButton.Click
        Dim WasDeleted As Boolean = False

        For Each itm As String In RuleNameListBox.SelectedItems
            For Each mr As MatchElementsRule In AllMatchElementRules
                If mr.RuleName = itm Then
                    AllMatchElementRules.Remove(mr)
                    WasDeleted = True
                    Exit For
                End If
            Next
        Next
        If WasDeleted = True Then
            WriteTextFileFromMaps(AllElementMaps, AllParameterMaps, AllMatchElementRules)
        End If

        RefreshRuleList()
    End Sub


    Private Sub RuleNameListBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles RuleNameListBox.SelectedIndexChanged
        RefreshMatchDisplayFields()
    End Sub


    ''' <summary>
    ''' Copies the fields of the selected rule into the read-only display boxes, which
    ''' ApplyValuesButton_Click later reads. When several names are selected, each one overwrites
    ''' the boxes in turn, so the last selected rule that is found ends up shown. With nothing
    ''' selected, every box is cleared.
    ''' </summary>
    Private Sub RefreshMatchDisplayFields()

        If RuleNameListBox.SelectedIndex > -1 Then
            For Each itm As String In RuleNameListBox.SelectedItems
                For Each mr As MatchElementsRule In AllMatchElementRules
                    If mr.RuleName = itm Then
                        MatchDocumentSourceTextBox.Text = mr.SourceDocument
                        MatchCategorySourceTextBox.Text = mr.SourceCategory
                        MatchFamilySourceTextBox.Text = mr.SourceFamily
                        MatchTypeSourceTextBox.Text = mr.SourceType
                        MatchParameterSourceTextBox.Text = mr.SourceParameterName
                        MatchParameter2SourceTextBox.Text = mr.SourceParameterName2

                        MatchDocumentDestinationTextBox.Text = mr.DestinationDocument
                        MatchCategoryDestinationTextBox.Text = mr.DestinationCategory
                        MatchFamilyDestinationTextBox.Text = mr.DestinationFamily
                        MatchTypeDestinationTextBox.Text = mr.DestinationType
                        MatchParameterDestinationTextBox.Text = mr.DestinationParameterName
                        MatchParameter2DestinationTextBox.Text = mr.DestinationParameterName2
                        MatchParameterSetTextBox.Text = mr.ParameterSet
                        Exit For
                    End If
                Next
            Next
        Else
            MatchDocumentSourceTextBox.Text = ""
            MatchCategorySourceTextBox.Text = ""
            MatchFamilySourceTextBox.Text = ""
            MatchTypeSourceTextBox.Text = ""
            MatchParameterSourceTextBox.Text = ""
            MatchParameter2SourceTextBox.Text = ""

            MatchDocumentDestinationTextBox.Text = ""
            MatchCategoryDestinationTextBox.Text = ""
            MatchFamilyDestinationTextBox.Text = ""
            MatchTypeDestinationTextBox.Text = ""
            MatchParameterDestinationTextBox.Text = ""
            MatchParameter2DestinationTextBox.Text = ""
            MatchParameterSetTextBox.Text = ""
        End If

    End Sub


    ''' <summary>
    ''' Loads the displayed rule back into the creation tab so it can be edited and saved again. Its
    ''' values come from the display text boxes, not from the rule object, so they reflect whatever
    ''' RefreshMatchDisplayFields last wrote there.
    ''' </summary>
    Private Sub ApplyValuesButton_Click(sender As Object, e As EventArgs) Handles ApplyValuesButton.Click
        If RuleNameListBox.SelectedIndex < 0 Then
            MsgBox("Select a rule first", vbApplicationModal, "Select Rule")
            Exit Sub
        End If

        TabControl1.SelectedIndex = 0
        LinkToSelfCheckBox.Checked = False
        CreateByMatchRadioButton.Checked = True

        Model1ComboBox.Text = MatchDocumentSourceTextBox.Text
        Model2ComboBox.Text = MatchDocumentDestinationTextBox.Text
        Elem1ParameterComboBox.Text = MatchParameterSourceTextBox.Text
        Elem2ParameterCombobox.Text = MatchParameterDestinationTextBox.Text
        Elem1ParameterComboBox2.Text = MatchParameter2SourceTextBox.Text
        Elem2ParameterCombobox2.Text = MatchParameter2DestinationTextBox.Text
        CurrentParamSetComboBox.Text = MatchParameterSetTextBox.Text

        Dim IsType1 As Boolean = False
        Dim IsFamily1 As Boolean = False
        Dim IsCategory1 As Boolean = False

        ' The deepest level that is filled decides which tree level is searched: a type beats a
        ' family, which beats a category. The same rule as at save time is applied in reverse.
        If MatchTypeSourceTextBox.Text <> "" Then
            IsType1 = True
        ElseIf MatchFamilySourceTextBox.Text <> "" Then
            IsFamily1 = True
        ElseIf MatchCategorySourceTextBox.Text <> "" Then
            IsCategory1 = True
        End If

        ' Each root is added first, followed by the nodes GetAllTreeViewChildrenNodes returns for
        ' it, so a single flat pass can test nodes at every level.
        Dim TreeView1Nodes As New List(Of TreeNode)
        For Each n As TreeNode In TreeView1.Nodes
            TreeView1Nodes.Add(n)
            TreeView1Nodes.AddRange(GetAllTreeViewChildrenNodes(n))
        Next

        ' A node is selected only when its whole path matches, for example type, parent family and
        ' grandparent category together. If several nodes match, the last one wins; if none does,
        ' the earlier selection stays as it was.
        For Each node As TreeNode In TreeView1Nodes
            If IsType1 Then
                If node.Level = 2 Then
                    If node.Text = MatchTypeSourceTextBox.Text And node.Parent.Text = MatchFamilySourceTextBox.Text And node.Parent.Parent.Text = MatchCategorySourceTextBox.Text Then
                        TreeView1.SelectedNode = node
                    End If
                End If
            ElseIf IsFamily1 Then
                If node.Level = 1 Then
                    If node.Text = MatchFamilySourceTextBox.Text And node.Parent.Text = MatchCategorySourceTextBox.Text Then
                        TreeView1.SelectedNode = node
                    End If
                End If
            ElseIf IsCategory1 Then
                If node.Level = 0 Then
                    If node.Text = MatchCategorySourceTextBox.Text Then
                        TreeView1.SelectedNode = node
                    End If
                End If
            End If
        Next


        ' The destination tree is matched in the same way as the source tree, using the
        ' destination display boxes.
        Dim IsType2 As Boolean = False
        Dim IsFamily2 As Boolean = False
        Dim IsCategory2 As Boolean = False

        If MatchTypeDestinationTextBox.Text <> "" Then
            IsType2 = True
        ElseIf MatchFamilyDestinationTextBox.Text <> "" Then
            IsFamily2 = True
        ElseIf MatchCategoryDestinationTextBox.Text <> "" Then
            IsCategory2 = True
        End If

        Dim TreeView2Nodes As New List(Of TreeNode)
        For Each n As TreeNode In TreeView2.Nodes
            TreeView2Nodes.Add(n)
            TreeView2Nodes.AddRange(GetAllTreeViewChildrenNodes(n))
        Next

        For Each node As TreeNode In TreeView2Nodes
            If IsType2 Then
                If node.Level = 2 Then
                    If node.Text = MatchTypeDestinationTextBox.Text And node.Parent.Text = MatchFamilyDestinationTextBox.Text And node.Parent.Parent.Text = MatchCategoryDestinationTextBox.Text Then
                        TreeView2.SelectedNode = node
                    End If
                End If
            ElseIf IsFamily2 Then
                If node.Level = 1 Then
                    If node.Text = MatchFamilyDestinationTextBox.Text And node.Parent.Text = MatchCategoryDestinationTextBox.Text Then
                        TreeView2.SelectedNode = node
                    End If
                End If
            ElseIf IsCategory2 Then
                If node.Level = 0 Then
                    If node.Text = MatchCategoryDestinationTextBox.Text Then
                        TreeView2.SelectedNode = node
                    End If
                End If
            End If
        Next
    End Sub

End Class
