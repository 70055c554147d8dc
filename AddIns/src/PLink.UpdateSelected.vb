Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

Partial Public Class PLink
    Inherits System.Windows.Forms.Form

    Private Sub UpdateSelectedElementsButton_Click(sender As Object, e As EventArgs) Handles UpdateSelectedElementsButton.Click

        Dim SelectedMaps As New List(Of ElementMap)

        ' Selecting any cell selects its whole row, so a row where the user picked only one cell
        ' still shows up in SelectedRows below.
        For Each cell As DataGridViewCell In ElementMapsDataGrid.SelectedCells
            ElementMapsDataGrid.Rows(cell.RowIndex).Selected = True
        Next

        For Each row As DataGridViewRow In ElementMapsDataGrid.SelectedRows

            Dim row_as_elementmap As ElementMap = GetElementMapFromSelectedDataGridRow(row)

            ' Rows with no source unique id are left out, so only maps that name a source element
            ' are copied.
            If row_as_elementmap.SourceUniqueID Is Nothing Then

            Else
                If row_as_elementmap.SourceUniqueID IsNot Nothing Then

                    SelectedMaps.Add(row_as_elementmap)

                End If
            End If
        Next

        Dim MyGeneralTools As New GeneralTools()
        ' Records whether the updater was registered before the copy, so only an updater that was
        ' running is registered again afterwards.
        Dim AutoUpdatesWereOn As Boolean = False

        Try
            ' This id is built from the add-in id and a fixed GUID. The same id is built again at
            ' re-registration, so both steps refer to one updater.
            Dim ListUpdaters As UpdaterId = New UpdaterId(MyApp.ActiveAddInId, New Guid("AA43510F-38CB-4980-844C-72174A674DFF"))

            If UpdaterRegistry.IsUpdaterRegistered(ListUpdaters) = True Then   ' //exists

                'Parameter Link updaters on, turning off temporarily
                AutoUpdatesWereOn = True
                UpdaterRegistry.UnregisterUpdater(ListUpdaters)
                RemoveHandler MyApp.Application.DocumentChanged, AddressOf ApplicationEvent_DocumentChanged_Handler
                ToggleAutoUpdatesButton.Text = "Enable Auto-Updates"
                ToggleAutoUpdatesButton.BackColor = Drawing.Color.Orange

            End If

        Catch ex As Exception
            ' If the check or the unregistering throws, the flag stays False, the copy still runs
            ' and no re-registration follows.
            Dim s As String = ex.Message
        End Try

        Dim MyTran As Transaction
        ' One transaction on the active document covers every selected map, and it is handed to
        ' each write call.
        MyTran = New Transaction(MyDoc, "TransferLinkedValues")
        MyTran.Start()

        ' Collects the distinct notes returned by the writes. A note that is already a substring
        ' of the collected text is skipped, so two maps that return the same note show it once.
        Dim MyNotes As String = ""

        Try
        For Each SelectedmapObject In SelectedMaps

            Dim SourceDoc As Document = GetDocumentFromDocumentName(SelectedmapObject.SourceDocumentName)
            Dim DestinationDoc As Document = GetDocumentFromDocumentName(SelectedmapObject.DestinationDocumentName)

            ' Reading must come before the write on the next line: the source element's values for
            ' its parameter set fill AllParameterMaps, and those values are then written to the
            ' destination element.
            AllParameterMaps = FillParameterValuePairsFromElement(SourceDoc.GetElement(SelectedmapObject.SourceUniqueID), SourceDoc, AllParameterMaps, SelectedmapObject.SourceParameterSet)

            Dim Note As String = SetElementParametersFromMappedValues(DestinationDoc.GetElement(SelectedmapObject.DestinationUniqueID), DestinationDoc, AllParameterMaps, SelectedmapObject.DestinationParameterSet, MyTran)
            If Note <> "" And Not MyNotes.Contains(Note) Then
                MyNotes = MyNotes & vbCrLf & Note
            End If

        Next
        Catch ex As Exception
            MyTran.RollBack()
            MyTran.Dispose()
            Throw
        End Try

        Dim CommitFailed As Boolean = False

        Try

            ' The commit runs once, after all maps are written and while the updater is still
            ' unregistered, so the copied edits do not fire it.
            MyTran.Commit()

        Catch ex As Exception
            CommitFailed = True
            If MyTran.GetStatus() = TransactionStatus.Started Then
                MyTran.RollBack()
            End If
            MsgBox(ex.Message, MsgBoxStyle.ApplicationModal, "Parameter Linker")
        End Try
        MyTran.Dispose()

        If MyNotes <> "" Then
            MsgBox(MyNotes, MsgBoxStyle.ApplicationModal, "Parameter Linker Notes:")
        End If

        Try

            ' Reactivate if updates were on.

            Dim ListUpdaters As UpdaterId = New UpdaterId(MyApp.ActiveAddInId, New Guid("AA43510F-38CB-4980-844C-72174A674DFF"))

            ' Registers a new PlinkUpdater instance, restores its triggers, re-adds the
            ' DocumentChanged handler and sets the button back to its enabled state.
            If AutoUpdatesWereOn = True Then

                Dim ParamLinkUpdater As New PlinkUpdater(MyApp.ActiveAddInId)

                UpdaterRegistry.RegisterUpdater(ParamLinkUpdater, True)
                UpdateTriggerForUpdater(ParamLinkUpdater.GetUpdaterId, True)

                AddHandler MyApp.Application.DocumentChanged, AddressOf ApplicationEvent_DocumentChanged_Handler

                ToggleAutoUpdatesButton.Text = "Disable Auto-Updates"
                ToggleAutoUpdatesButton.BackColor = Drawing.Color.PaleGreen

            End If

        Catch ex As Exception

        End Try

        'Reload dataGrid Data

        If ElementMapsDataGrid.CurrentCell IsNot Nothing Then
            ' Reloads the grid and passes the map of the row that holds the current cell, or
            ' Nothing when no cell is current.
            TransferMapsToDataGrid(False, GetElementMapFromSelectedDataGridRow(ElementMapsDataGrid.Rows(ElementMapsDataGrid.CurrentCell.RowIndex)), False)
        Else
            TransferMapsToDataGrid(False, Nothing, False)
        End If


        If Not CommitFailed Then
            MsgBox("Done Updating Values", MsgBoxStyle.ApplicationModal, "Parameter Linker")
        End If

    End Sub

    ''' <summary>
    ''' Returns element instances of one category in the given document. The inverted
    ''' ElementClassFilter removes ElementType objects, so for OST_Rooms only the rooms themselves
    ''' are returned, not types.
    ''' </summary>
    Private Function ReturnElementCollectionFromCategory(ByVal CurrentCategory As BuiltInCategory, ByVal CurrentDocument As Document) As ICollection(Of Element)

        Dim ElementCollector As New FilteredElementCollector(CurrentDocument)
        Dim ParameterLinkCategoryfilter As New ElementCategoryFilter(CurrentCategory)
        Dim ElementOnlyfilter As New ElementClassFilter(GetType(ElementType), True)
        Dim LogicalOperationFilter As New LogicalAndFilter(ParameterLinkCategoryfilter, ElementOnlyfilter)

        ReturnElementCollectionFromCategory = ElementCollector.WherePasses(LogicalOperationFilter).ToElements()
    End Function

    Private Sub FillListOfDocumentsWithRooomSpaceLists()

        ' Cleared first, so calling this again does not add the documents a second time.
        ListofDocumentsWithRooomSpaceLists.Clear()
        Dim MyActiveDocument As New DocumentWithRooomSpaceLists

        MyActiveDocument.DocumentElement = MyDoc
        MyActiveDocument.DocumentCentralPath = GetDocCentralName(MyDoc)
        ' The active document is the reference frame, so its offset is zero.
        MyActiveDocument.DocumentTransform = XYZ.Zero
        MyActiveDocument.ListOfRooms = ReturnElementCollectionFromCategory(BuiltInCategory.OST_Rooms, MyDoc)
        MyActiveDocument.ListOfSpaces = ReturnElementCollectionFromCategory(BuiltInCategory.OST_MEPSpaces, MyDoc)

        Dim PhaseCollector As New FilteredElementCollector(MyDoc)
        MyActiveDocument.ListOfPhases = PhaseCollector.OfClass(GetType(Phase)).ToElements()

        ListofDocumentsWithRooomSpaceLists.Add(MyActiveDocument)

        For Each LinkedDocument As Document In ListOfLinkedDocs

            Dim LinkedDocumentWithRooomSpaceLists As New DocumentWithRooomSpaceLists

            LinkedDocumentWithRooomSpaceLists.DocumentElement = LinkedDocument
            LinkedDocumentWithRooomSpaceLists.DocumentCentralPath = GetDocCentralName(LinkedDocument)
            LinkedDocumentWithRooomSpaceLists.ListOfRooms = ReturnElementCollectionFromCategory(BuiltInCategory.OST_Rooms, LinkedDocument)
            LinkedDocumentWithRooomSpaceLists.ListOfSpaces = ReturnElementCollectionFromCategory(BuiltInCategory.OST_MEPSpaces, LinkedDocument)

            Dim L_PhaseCollector As New FilteredElementCollector(LinkedDocument)
            LinkedDocumentWithRooomSpaceLists.ListOfPhases = L_PhaseCollector.OfClass(GetType(Phase)).ToElements()

            ' For every linked document, the link instances in the active document are collected
            ' again to find that document's placement.
            Dim L_CurrentDocumentCollector As New FilteredElementCollector(MyDoc)
            Dim LListOfDocLinks As ICollection(Of Element) = L_CurrentDocumentCollector.OfCategory(BuiltInCategory.OST_RvtLinks).
                OfClass(GetType(RevitLinkInstance)).ToElements()

            Dim DocumentTransform As Transform = Nothing

            For Each element In LListOfDocLinks
                Try
                    Dim L_DocLink As RevitLinkInstance = TryCast(element, RevitLinkInstance)

                    If L_DocLink IsNot Nothing Then
                        ' Instances are matched when their linked document is this linked
                        ' document. The first match ends the search, so when a link is placed several
                        ' times only one instance's position is used.
                        If LinkedDocument.Equals(L_DocLink.GetLinkDocument()) Then
                            DocumentTransform = L_DocLink.GetTotalTransform
                            Exit For
                        End If
                    End If

                Catch ex As Exception
                    ' An element that throws here is skipped, and the search goes on with the next
                    ' instance.
                    Dim s As String = ""

                End Try

            Next

            If DocumentTransform IsNot Nothing Then
                ' Only the origin of the total transform is stored, as an XYZ offset. Rotation in
                ' the transform is not carried into DocumentTransform.
                LinkedDocumentWithRooomSpaceLists.DocumentTransform = New XYZ(DocumentTransform.Origin.X, DocumentTransform.Origin.Y, DocumentTransform.Origin.Z)
            Else
                ' A linked document with no matching instance gets a zero offset, the same as the
                ' active document.
                LinkedDocumentWithRooomSpaceLists.DocumentTransform = XYZ.Zero
            End If

            ListofDocumentsWithRooomSpaceLists.Add(LinkedDocumentWithRooomSpaceLists)

        Next

    End Sub

End Class
