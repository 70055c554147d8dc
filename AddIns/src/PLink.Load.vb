#Region "Imports..."
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB.Events
Imports Autodesk.Revit.UI.Events
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports DB = Autodesk.Revit.DB
Imports System
Imports System.Collections.Generic
Imports System.Linq
Imports System.IO


#End Region

Partial Public Class PLink
    Inherits System.Windows.Forms.Form

#Region "Class Global Objects"

#Region "Built-In Interaction..."
#End Region

    Private HasCancelled As Boolean = False
    Private FilteredElement1List As New List(Of Element)
    Private FilteredElement2List As New List(Of Element)
    Private Parameter1ValueListMap As New List(Of ElementMap)
    Private Parameter2ValueListMap As New List(Of ElementMap)

#Region "Shared Project Files"
    Private SPFilesListFromTemplate As IList(Of String) = New List(Of String)
    Private SPFilesListFromCurrentSession As IList(Of String) = New List(Of String)
    ''' <summary>
    ''' Holds one entry per open document collected in Load, pairing its central name, its file name
    ''' and the Document itself; its central names fill both model combo boxes.
    ''' </summary>
    Private GlobalDocsMapList As New List(Of DocumentNameMap)
    Private CurrentTemplateList As IList(Of String) = New List(Of String)
#End Region

#Region "Parameter Mappings Variables..."
    ''' <summary>
    ''' Working list of parameter maps; several entries can share one MapName, and the parameter set
    ''' combo boxes list each name only once.
    ''' </summary>
    Private AllParameterMaps As New List(Of ParameterMap)
    Private AllElementMaps As New List(Of ElementMap)
    ''' <summary>
    ''' Filled in Load with the same items as AllParameterMaps but as a separate list, so later adds
    ''' or removes on the working list leave it as it was loaded.
    ''' </summary>
    Private OrigParameterMaps As New List(Of ParameterMap)
    Private OrigElementMaps As New List(Of ElementMap)
#End Region

    ''' <summary>
    ''' Matching rules; when any exist on the status-driven re-entry to Load, links are rebuilt from
    ''' them with AddLinksFromSavedRules(True).
    ''' </summary>
    Private AllMatchElementRules As New List(Of MatchElementsRule)
    Private OrigMatchElementRules As New List(Of MatchElementsRule)
    ''' <summary>
    ''' Replaced in Load by the result of GetLinkedDocuments for the current document.
    ''' </summary>
    Private ListOfLinkedDocs As New DocumentSet
    Private ListofDocumentsWithRooomSpaceLists As New List(Of DocumentWithRooomSpaceLists)

#Region "Element Linking Variables..."
    Dim PickedListOfElementsElementMapVariable As New List(Of ElementMap)
    ''' <summary>
    ''' Filled in Load only when exactly two elements are selected; its unique ids then decide
    ''' whether the two selected-element text boxes are filled.
    ''' </summary>
    Dim PickedElementsElementMapVariable As New ElementMap
#End Region

#End Region

#Region "Controls..."
#End Region

#Region "Class Initialization..."

    ''' <summary>
    ''' MyDoc, MyApp and MyUIDoc must be set before anything uses them, because Load reads the
    ''' selection through MyUIDoc and lists documents through MyApp.
    ''' </summary>
    Public Sub New(ReceivedDoc As Document, messageString As String)

        DoneInitializing = False

        'Here we need to CHANGE the DB.Document to a UIDocument in order to perform
        'interactive actions such as selecting, which we will do later.
        MyDoc = ReceivedDoc
        ' ActiveUIDocument is the document active in the Revit window, which need not be the same
        ' document as ReceivedDoc.
        MyApp = New UIApplication(MyDoc.Application)
        MyUIDoc = MyApp.ActiveUIDocument

        ' This call is required by the designer.
        InitializeComponent()

        'don't let them use this tool without being on the 2027Team!
        If Not (Environment.UserDomainName.ToUpper.Contains("GARNETRA") = True Or Environment.UserDomainName.ToUpper = "CORPDOMAIN") Then
            ' Outside the accepted domains the form still opens; when messageString lacks
            ' "RFProjects" the tab control and the rules group are disabled and the unregistered
            ' label is shown, while callers passing "RFProjects" keep full access.
            If Not messageString.Contains("RFProjects") Then
                Me.TabControl1.Enabled = False
                Me.GroupBox3.Enabled = False
                Me.UnregisteredLabel.Visible = True
            End If
        End If
        DoneInitializing = True
    End Sub

    Private Sub PLink_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load

        ' Shows the form at once, so it is already visible while the rest of Load fills it.
        Me.Show()

        ' On a return with status "DoneGetCreationLocation", the form reuses the rules and lists
        ' this instance already holds: links are rebuilt from the rules and both tree views are
        ' refreshed. The early Return then skips rereading the maps file and refilling the combo
        ' boxes.
        If Me.StatusCommand = "DoneGetCreationLocation" Then
            Me.StatusCommand = ""
            'at this point we already have values here for the rules and the crappy documentsets.
            'just need to recreate them again.
            If Me.AllMatchElementRules.Count > 0 Then
                Me.AddLinksFromSavedRules(True)
                RefreshAfterTreeview2()
                RefreshAfterTreeview1()
            End If

            Return
        End If

        Dim GenTools As New GeneralTools

        DoneInitializing = False

        ' Every document open in the session, not only this one, becomes a choice in both model
        ' combo boxes.
        GlobalDocsList = MyApp.Application.Documents

        For Each EachDoc As Document In GlobalDocsList

            Dim NewDocNameMap As New DocumentNameMap

            NewDocNameMap.CentralName = GetDocCentralName(EachDoc)
            NewDocNameMap.LocalDocName = System.IO.Path.GetFileName(EachDoc.PathName)
            NewDocNameMap.DocumentSource = EachDoc

            ' Contains relies on DocumentNameMap's equality, so whether a repeated document is
            ' skipped depends on how that type compares entries.
            If Not GlobalDocsMapList.Contains(NewDocNameMap) Then GlobalDocsMapList.Add(NewDocNameMap)

        Next

        Dim PickedElements As ICollection(Of Autodesk.Revit.DB.ElementId) = MyUIDoc.Selection.GetElementIds()

        ' Only a selection of exactly two elements pre-fills the link; one, three or more elements
        ' leave its unique ids unset, so the text boxes further down are not filled.
        If PickedElements.Count = 2 Then

            Dim PEcount As Integer = 1
            For Each SingleElementId As Autodesk.Revit.DB.ElementId In PickedElements
                Dim SingleElement As Autodesk.Revit.DB.Element = MyUIDoc.Document.GetElement(SingleElementId)

                ' The order returned by GetElementIds decides which element is the source (first)
                ' and which is the destination (second); both document names are taken from the active document.
                If PEcount = 1 Then
                    PickedElementsElementMapVariable.SourceUniqueID = SingleElement.UniqueId.ToString()
                    PickedElementsElementMapVariable.SourceID = SingleElement.Id.ToString()
                    PickedElementsElementMapVariable.SourceDocumentName = GetDocCentralName(MyUIDoc.Document)

                ElseIf PEcount = 2 Then
                    PickedElementsElementMapVariable.DestinationUniqueID = SingleElement.UniqueId.ToString()
                    PickedElementsElementMapVariable.DestinationID = SingleElement.Id.ToString()
                    PickedElementsElementMapVariable.DestinationDocumentName = GetDocCentralName(MyUIDoc.Document)
                Else
                    Exit For
                End If

                PEcount += 1
            Next
        End If

        MyDocsPath = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        RFToolsFilesPath = MyDocsPath & "\RFTools Files\"
        ' CreateDirectory does nothing if the folder already exists, so it can run on every load.
        FileIO.FileSystem.CreateDirectory(RFToolsFilesPath)

        'now read in the existing values in the PLinkerMap file if present, otherwise just import all this into the generic datagridview for display purposes.
        Dim CurrentFilePath As String = Me.GetPLinkFilePath
        Dim AllParamMapsAndRules As List(Of Object)

        ' For users in the accepted domains whose operating unit matches the one checked below, a
        ' missing maps file is first seeded by importing the shared template file, so the read
        ' that follows finds data. Any error here, including an unreachable share, is swallowed
        ' and loading continues.
        If Environment.UserDomainName.ToUpper.Contains("GARNETRA") = True Or Environment.UserDomainName.ToUpper = "CORPDOMAIN" Then
            Try
                Dim thisOperatingUnit As String = GenTools.GetOperatingUnit()
                If thisOperatingUnit = "EXAMPLEUNIT" Then
                    If File.Exists(CurrentFilePath) = False Then
                        Me.ImportParamSetsAndRulesFromFile("\\fileserver.example\EXAMPLEUNIT\Common\Standards\RevitCommittee\Templates\ParameterLinkerMapsRules_Example.txt")
                    End If
                End If
            Catch ex As Exception

            End Try
        End If

        ' The returned list is expected to hold parameter maps at index 0, element maps at index 1
        ' and match rules at index 2. A Nothing entry leaves that working list and its copy as
        ' they were, and a list with fewer than three entries would throw on indexing.
        AllParamMapsAndRules = ReadElementAndParameterMapsFromTextFile(CurrentFilePath)

        Dim MapsFileInfo As New FileInfo(CurrentFilePath)
        ' FileInfo does not throw for a missing file; in that case LastWriteTime returns a fixed
        ' default time instead of a real write time.
        DateMapsFileLastModified = MapsFileInfo.LastWriteTime

        If AllParamMapsAndRules IsNot Nothing Then

            If AllParamMapsAndRules(0) IsNot Nothing Then
                AllParameterMaps.Clear()
                ' The Clear above empties the previous list object before the field is pointed at
                ' the list read from the file.
                AllParameterMaps = CType(AllParamMapsAndRules(0), List(Of ParameterMap))
                OrigParameterMaps.Clear()
                ' Copying item by item gives OrigParameterMaps its own list, so later membership
                ' changes to AllParameterMaps don't alter the loaded copy; the same pattern
                ' follows for element maps and rules.
                For Each OneParamMap In AllParameterMaps
                    OrigParameterMaps.Add(OneParamMap)
                Next
            End If

            If AllParamMapsAndRules(1) IsNot Nothing Then
                AllElementMaps.Clear()
                AllElementMaps = CType(AllParamMapsAndRules(1), List(Of ElementMap))
                OrigElementMaps.Clear()
                For Each OneElemMap In AllElementMaps
                    OrigElementMaps.Add(OneElemMap)
                Next
            End If

            If AllParamMapsAndRules(2) IsNot Nothing Then
                AllMatchElementRules.Clear()
                AllMatchElementRules = CType(AllParamMapsAndRules(2), List(Of MatchElementsRule))
                OrigMatchElementRules.Clear()
                For Each OneMatchRule In AllMatchElementRules
                    OrigMatchElementRules.Add(OneMatchRule)
                Next
            End If
        End If

        ' Runs before TransferMapsToDataGrid, so the grid is filled only after the rules have been
        ' applied; False is the first-load form of the call, unlike the True passed on the
        ' re-entry path above.
        AddLinksFromSavedRules(False)

        TransferMapsToDataGrid(False, Nothing, False)

        RefreshParameterMapComboBoxesFromMap()

        ' Cleared again because RefreshParameterMapComboBoxesFromMap ends by setting the flag
        ' True; the sort and model combo box changes below happen with it False until it is set
        ' True after them.
        DoneInitializing = False
        SortParametersComboBox.Items.Clear()
        SortParametersComboBox.Items.AddRange(GetListOfPropertiesAndParametersFromElementMap(AllElementMaps, "Source", False, New List(Of Element)))
        ' The default sort text is set directly and need not be among the items just added.
        SortParametersComboBox.Text = "[Category]->Family-Type"

        Model1ComboBox.Items.Clear()
        Model2ComboBox.Items.Clear()
        For Each DocumentNameMap In GlobalDocsMapList
            Model1ComboBox.Items.Add(DocumentNameMap.CentralName)
            Model2ComboBox.Items.Add(DocumentNameMap.CentralName)
        Next

        ' The current document's central name is added if no open-document entry supplied it, and
        ' both models start on it, so source and destination initially point at the same model.
        Dim ThisDocName As String = GetDocCentralName(MyDoc)
        If Not Model1ComboBox.Items.Contains(ThisDocName) Then Model1ComboBox.Items.Add(ThisDocName)
        If Not Model2ComboBox.Items.Contains(ThisDocName) Then Model2ComboBox.Items.Add(ThisDocName)
        Model1ComboBox.Text = ThisDocName
        Model2ComboBox.Text = ThisDocName

        DoneInitializing = True

        If Not (Environment.UserDomainName.ToUpper.Contains("GARNETRA") = True Or Environment.UserDomainName.ToUpper = "CORPDOMAIN") Then
            Me.ViewUserGuideButton.Visible = True
            Me.WatchVideoButton.Visible = True
        End If

        'Now set the toggle button text based on whether or not the parameter updater is running (might need to set this in the future when switching between docs)
        Try
            ' Pairs this add-in's id with a fixed GUID; if that updater is registered, the toggle
            ' button shows the disable text in green, and otherwise it keeps its designer text.
            ' Any exception is caught and only its message is kept, so a failed check leaves the
            ' button unchanged.
            Dim UpdaterId As Autodesk.Revit.DB.UpdaterId = New Autodesk.Revit.DB.UpdaterId(MyApp.ActiveAddInId, New Guid("AA43510F-38CB-4980-844C-72174A674DFF"))
            If Autodesk.Revit.DB.UpdaterRegistry.IsUpdaterRegistered(UpdaterId) = True Then
                Me.ToggleAutoUpdatesButton.Text = "Disable Auto-Updates"
                Me.ToggleAutoUpdatesButton.BackColor = System.Drawing.Color.PaleGreen
            End If
        Catch ex As Exception
            Dim ThisMessage As String = ex.Message
        End Try

        Me.StatusCommandVariable = ""

        ' The source text box is filled only when a source was picked; its document is looked up
        ' by the stored central name and the element by its unique id.
        If PickedElementsElementMapVariable.SourceUniqueID IsNot Nothing Then
            Dim SelectedElement1Doc As Document = GetDocumentFromDocumentName(PickedElementsElementMapVariable.SourceDocumentName)
            Dim SelectedElement1 As Element = SelectedElement1Doc.GetElement(PickedElementsElementMapVariable.SourceUniqueID)
            Dim SelectedElem1FamilyNameAndTypeString As String = GenTools.GetFamilyNameAndTypeString(SelectedElement1, SelectedElement1Doc)
            Me.SelectedElement1TextBox.Text = SelectedElem1FamilyNameAndTypeString

        End If

        If PickedElementsElementMapVariable.DestinationUniqueID IsNot Nothing Then
            ' The literal "<Multiple Elements Selected>" is a marker rather than a unique id, so
            ' it is shown as it is and no element lookup is attempted.
            If PickedElementsElementMapVariable.DestinationUniqueID = "<Multiple Elements Selected>" Then
                Me.SelectedElem2TextBox.Text = "<Multiple Elements Selected>"
            Else
                Dim SelectedElement2Doc As Document = GetDocumentFromDocumentName(PickedElementsElementMapVariable.DestinationDocumentName)
                Dim SelectedElement2 As Element = SelectedElement2Doc.GetElement(PickedElementsElementMapVariable.DestinationUniqueID)
                Dim SelectedElem2FamilyNameAndTypeString As String = GenTools.GetFamilyNameAndTypeString(SelectedElement2, SelectedElement2Doc)
                Me.SelectedElem2TextBox.Text = SelectedElem2FamilyNameAndTypeString
            End If
        End If

        'at this pont we have a list of linked models...two actually.  When we update a link in Revit, the contents of the list change.
        Me.ListOfLinkedDocs = GetLinkedDocuments(MyDoc)

        Try
            ' Translation failures are reported in a modal message box but do not stop loading.
            Call FileRoutines.TranslateThisForm(Me, True)
        Catch ex As Exception
            MsgBox("Unable to load Language Translations: " & ex.Message, MsgBoxStyle.ApplicationModal, "Language Translation Error")
        End Try

        'now check to see if we are coming back from the Data Management tool to collect data again to build up our Parameter Link rules!
        Dim newfilepath As String = CurrentFilePath.Replace("ParameterLinkerMaps", "ParameterLinkerDataTransfer")

        ' The transfer file path is made by swapping "ParameterLinkerMaps" for
        ' "ParameterLinkerDataTransfer" in the maps path, so a path ending ParameterLinkerMaps.txt
        ' becomes ParameterLinkerDataTransfer.txt in the same folder.
        If System.IO.File.Exists(newfilepath) Then
            ' Records the last step reached, from "1" to "10"; the catch copies it into LastError.
            ' On any failure the catch reports it and removes the transfer file, so it is not
            ' replayed on the next load.
            Dim PreviousLevelIndicator As String = ""
            Try
                ' Switches the form to create-by-match mode before any value is restored.
                Me.CreateByMatchRadioButton.Checked = True

                PreviousLevelIndicator = "1"
                ' Each ini value is applied only when it is non-empty, so a missing key keeps the
                ' current control value; the source side is restored as model, then tree node,
                ' then parameter, and the destination side repeats that order.
                Dim Model1Text As String = FileRoutines.ReadValueFromIni("SourceModelValue", newfilepath)
                If Model1Text <> "" Then
                    Me.Model1ComboBox.Text = Model1Text
                End If
                PreviousLevelIndicator = "2"
                Dim TreeNodeText As String = FileRoutines.ReadValueFromIni("SourceTreeviewNodeName", newfilepath)
                If TreeNodeText <> "" Then
                    ' Nodes are matched on Name, not Text: every top node and its descendants are
                    ' gathered, and the first gathered node whose Name equals the saved value
                    ' becomes the selection; with no match the selection is left unchanged.
                    Dim AllNodes As New List(Of TreeNode)
                    For Each FirstNode As TreeNode In TreeView1.Nodes
                        AllNodes.Add(FirstNode)
                        AllNodes.AddRange(GetAllTreeViewChildrenNodes(FirstNode))
                    Next

                    For Each SingleNode In AllNodes
                        If SingleNode.Name = TreeNodeText Then
                            Me.TreeView1.SelectedNode = SingleNode
                            Exit For
                        End If
                    Next
                End If

                PreviousLevelIndicator = "3"
                Dim ListPropertyValue As String = FileRoutines.ReadValueFromIni("SourceParameterValue", newfilepath)
                If ListPropertyValue <> "" Then
                    Me.Elem1ParameterComboBox.Text = ListPropertyValue
                End If

                PreviousLevelIndicator = "4"
                Dim Model2Text As String = FileRoutines.ReadValueFromIni("DestinationModelValue", newfilepath)
                If Model2Text <> "" Then
                    Me.Model2ComboBox.Text = Model2Text
                End If

                PreviousLevelIndicator = "5"
                Dim TreeNodeText2 As String = FileRoutines.ReadValueFromIni("DestinationTreeviewNodeName", newfilepath)
                If TreeNodeText2 <> "" Then
                    Dim AllNodes As New List(Of TreeNode)
                    For Each FirstNode As TreeNode In TreeView2.Nodes
                        AllNodes.Add(FirstNode)
                        AllNodes.AddRange(GetAllTreeViewChildrenNodes(FirstNode))
                    Next

                    For Each SingleNode In AllNodes
                        If SingleNode.Name = TreeNodeText2 Then
                            Me.TreeView2.SelectedNode = SingleNode
                            Exit For
                        End If
                    Next
                End If

                PreviousLevelIndicator = "6"
                Dim ListPropertyValue2 As String = FileRoutines.ReadValueFromIni("DestinationParameterValue", newfilepath)
                If ListPropertyValue2 <> "" Then
                    Me.Elem2ParameterCombobox.Text = ListPropertyValue2
                End If

                PreviousLevelIndicator = "7"
                ' CBool accepts text such as "True" or "False"; any other text throws, and the
                ' indicator then shows whether the mismatch value (8) or the hide-existing value
                ' (9) failed.
                Dim CheckBoxMismatch As String = FileRoutines.ReadValueFromIni("CheckboxShoMismatchValue", newfilepath)
                Dim CheckBoxHideExisting As String = FileRoutines.ReadValueFromIni("CheckboxHideExistingValue", newfilepath)
                If CheckBoxMismatch <> "" Then
                    PreviousLevelIndicator = "8"
                    Me.CheckBoxShowMissingMatches.Checked = CBool(CheckBoxMismatch)
                End If
                If CheckBoxHideExisting <> "" Then
                    PreviousLevelIndicator = "9"
                    Me.CheckBoxHideExistingLinks.Checked = CBool(CheckBoxHideExisting)
                End If

                PreviousLevelIndicator = "10"
                ' Deleting the transfer file means the handed-over selections are replayed only
                ' once.
                System.IO.File.Delete(newfilepath)

            Catch ex1 As System.Exception

                Dim LastError As String = PreviousLevelIndicator
                MsgBox("Unable to restore Parameter Linker values (step " & LastError & "): " & ex1.Message, MsgBoxStyle.ApplicationModal, "Parameter Linker")
                Try
                    System.IO.File.Delete(newfilepath)
                Catch
                End Try

            End Try

        End If


        ' The last parameter set name saved in the settings file is restored only if it is still
        ' among the combo box items; otherwise the current selection stays.
        Dim currentSettingsFile As String = RFToolsFilesPath & "RFSettings.ini"
        If File.Exists(currentSettingsFile) Then
            Dim SavedMapName As String = FileRoutines.ReadValueFromIni("PLinkerLastParameterSetUsed", currentSettingsFile)
            If SavedMapName <> "" Then
                If Me.CurrentParamSetComboBox.Items.Contains(SavedMapName) Then
                    Me.CurrentParamSetComboBox.Text = SavedMapName
                    UpdateParameterSetStuff()
                End If
            End If
        End If

        ' When nothing has filled TreeView1 yet, it is built from the model 1 document. Each top
        ' node is then cloned with its children into TreeView2, so both trees start with the same
        ' contents but hold separate node objects.
        If Me.TreeView1.Nodes.Count = 0 Then
            Call RefreshTreeViewFromSelectedDocument(Me.TreeView1, GetDocumentFromDocumentName(Me.Model1ComboBox.Text))

            For Each FirstNode As TreeNode In TreeView1.Nodes
                Dim SecondNode As New TreeNode
                SecondNode = CType(FirstNode.Clone, TreeNode)
                Me.TreeView2.Nodes.Add(SecondNode)
            Next
        End If


    End Sub

    ''' <summary>
    ''' Rebuilds the two parameter set lists and the filter list from the distinct MapName values in
    ''' AllParameterMaps, then adds "Default" and an empty entry; for example, maps named A, A and B
    ''' give A, B, Default and the empty item. The second set combo box only receives items
    ''' alongside the first, so their lists match.
    ''' </summary>
    Private Sub RefreshParameterMapComboBoxesFromMap()

        Me.CurrentParamSetComboBox.Items.Clear()
        Me.CurrentParamSetComboBox2.Items.Clear()
        DoneInitializing = False
        ' The filter text is saved before Items.Clear and written back afterwards, so the filter
        ' choice is kept across the rebuild.
        Dim SelectedItem As String = Me.ParameterSetFilterComboBox.Text
        Me.ParameterSetFilterComboBox.Items.Clear()
        For Each MapItem In AllParameterMaps
            If Not Me.CurrentParamSetComboBox.Items.Contains(MapItem.MapName) Then
                Me.CurrentParamSetComboBox.Items.Add(MapItem.MapName)
                Me.CurrentParamSetComboBox2.Items.Add(MapItem.MapName)
            End If

            If Not Me.ParameterSetFilterComboBox.Items.Contains(MapItem.MapName) Then Me.ParameterSetFilterComboBox.Items.Add(MapItem.MapName)
        Next

        If Not Me.CurrentParamSetComboBox.Items.Contains("Default") Then
            Me.CurrentParamSetComboBox.Items.Add("Default")
            Me.CurrentParamSetComboBox2.Items.Add("Default")
        End If

        If Not Me.ParameterSetFilterComboBox.Items.Contains("Default") Then Me.ParameterSetFilterComboBox.Items.Add("Default")


        If Not Me.CurrentParamSetComboBox.Items.Contains("") Then
            Me.CurrentParamSetComboBox.Items.Add("")
            Me.CurrentParamSetComboBox2.Items.Add("")
        End If

        If Not Me.ParameterSetFilterComboBox.Items.Contains("") Then Me.ParameterSetFilterComboBox.Items.Add("")


        Me.ParameterSetFilterComboBox.Text = SelectedItem

        DoneInitializing = True

        ' Runs after the flag is True, so an empty current set falls back to "Default" as an
        ' ordinary selection change.
        If Me.CurrentParamSetComboBox.Text = "" Then Me.CurrentParamSetComboBox.Text = "Default"

    End Sub

#End Region

#Region "Data Grid Row Selected - Populate Existing Element and Parameter Map..."

    Private Sub ElementMapsDataGrid_CellClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ElementMapsDataGrid.CellClick


    End Sub

    ''' <summary>
    ''' The row is late-bound, so Cells is resolved at run time. Only rows whose first cell reads
    ''' "ElementMap" can match, and the first map whose source and destination unique ids equal
    ''' cells 8 and 9 is returned. With no match the function ends without Return and yields
    ''' Nothing, and a cell whose Value is Nothing makes ToString throw.
    ''' </summary>
    Private Function GetElementMapFromSelectedDataGridRow(ByVal CurrentGridRow As Object) As ElementMap

        For Each SingleElementMap As ElementMap In AllElementMaps
            If CurrentGridRow.Cells(0).Value.ToString = "ElementMap" Then
                If CurrentGridRow.Cells(8).Value.ToString = SingleElementMap.SourceUniqueID And CurrentGridRow.Cells(9).Value.ToString = SingleElementMap.DestinationUniqueID Then
                    Return SingleElementMap
                End If
            End If
        Next

    End Function

    ''' <summary>
    ''' Searches only maps in the set named by CurrentParamSetComboBox, matching cell 0 to the
    ''' element 1 parameter name and cell 1 to the element 2 parameter name; the first match wins,
    ''' and no match yields Nothing.
    ''' </summary>
    Private Function GetParameterMapFromSelectedDataGridRow(ByVal CurrentGridRow As Object) As ParameterMap

        For Each SingleParameterMap As ParameterMap In AllParameterMaps
            If CurrentParamSetComboBox.Text = SingleParameterMap.MapName Then
                If CurrentGridRow.Cells(0).Value.ToString = SingleParameterMap.Element1ParameterName And CurrentGridRow.Cells(1).Value.ToString = SingleParameterMap.Element2ParameterName Then
                    Return SingleParameterMap
                End If
            End If
        Next

    End Function

    Private Sub ElementMapsDataGrid_CellEndEdit(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ElementMapsDataGrid.CellEndEdit

        Dim currentCell As DataGridViewCell = ElementMapsDataGrid.CurrentCell

        If currentCell Is Nothing Then Return

    End Sub

#End Region

    Private Sub ElementMapsDataGrid_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles ElementMapsDataGrid.CellMouseDown

        'this is neded so the user has easy access to the right-click menu without forcing it to be only-one-row-selected mode.  Just needed for the EditParamMap and the EditElemMap buttons

        For Each cell As DataGridViewCell In Me.ElementMapsDataGrid.SelectedCells
            ' Every row holding at least one selected cell is selected in full; for example, cells
            ' picked in rows 2 and 5 select both rows, and the resulting SelectedRows collection
            ' is kept in the selected field.
            Me.ElementMapsDataGrid.Rows(cell.RowIndex).Selected = True
        Next

        Me.selected = Me.ElementMapsDataGrid.SelectedRows

    End Sub

End Class
