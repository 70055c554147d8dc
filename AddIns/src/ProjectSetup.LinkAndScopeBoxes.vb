Imports System.IO
Imports Autodesk.Revit
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Plumbing
Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes the chosen True or False into the room bounding parameter of the link type that
    ''' matches the model picked in LinkedModelComboBox. A link type matches when its name starts
    ''' with the title of an open document and that document's file name equals the combo text,
    ''' ignoring case; for example "ARCH.RVT" and "arch.rvt" both lower to "arch.rvt".
    ''' </summary>
    Private Sub IsRoomBoundingComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles IsRoomBoundingComboBox.SelectedIndexChanged
        Dim linkElement As Element
        Dim collector As FilteredElementCollector
        Dim linkTypes As IList(Of Element)
        Dim linkType As RevitLinkType
        ' Skipped while LinkedModelComboBox_SelectedIndexChanged sets this combo's text, so
        ' showing the current value never writes it back.
        If DoneInitializing Then
            collector = New FilteredElementCollector(MyDoc)
            linkTypes = collector.OfCategory(BuiltInCategory.OST_RvtLinks).OfClass(GetType(RevitLinkType)).ToElements()
            For Each linkElement In linkTypes
                ' Errors for one link type are swallowed, so the loop moves on to the next type.
                Try
                    linkType = TryCast(linkElement, RevitLinkType)
                    For Each openDoc As Document In MyApp.Application.Documents
                        If linkType.Name = openDoc.Title OrElse Path.GetFileNameWithoutExtension(linkType.Name) = openDoc.Title Then
                            If Path.GetFileName(openDoc.PathName).ToLower() = LinkedModelComboBox.Text.ToLower() Then
                                Dim roomBoundingParam As Parameter = linkType.Parameter(BuiltInParameter.WALL_ATTR_ROOM_BOUNDING)
                                ' Each matching link type gets its own transaction. Exit For only
                                ' leaves the open-documents loop, so every further link type that
                                ' matches is set as well.
                                Dim roomBoundingTransaction As New Transaction(MyDoc, "Set Room Bounding")
                                roomBoundingTransaction.Start()
                                ' Any text other than exactly "True" writes 0, so an empty combo
                                ' clears room bounding.
                                If IsRoomBoundingComboBox.Text = "True" Then
                                    roomBoundingParam.Set(1)
                                Else
                                    roomBoundingParam.Set(0)
                                End If
                                roomBoundingTransaction.Commit()
                                Exit For
                            End If
                        End If
                    Next
                Catch ex As Exception
                End Try
            Next
        End If
    End Sub

    ''' <summary>
    ''' Switching the linked model reloads the form from that model. It shows the model's room
    ''' bounding state, then rebuilds the scope box, view and sheet lists with every scope box
    ''' checked.
    ''' </summary>
    Private Sub LinkedModelComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LinkedModelComboBox.SelectedIndexChanged
        Dim linkElement As Element
        Dim collector As FilteredElementCollector
        Dim linkTypes As IList(Of Element)
        Dim linkType As RevitLinkType
        If DoneInitializing Then
            ' Lowered so that unticking the current-model check box is not taken as a user change.
            DoneInitializing = False
            CheckBoxUseCurrentModelForLink.Checked = False
            DoneInitializing = True
            collector = New FilteredElementCollector(MyDoc)
            linkTypes = collector.OfCategory(BuiltInCategory.OST_RvtLinks).OfClass(GetType(RevitLinkType)).ToElements()
            Dim openDoc As Document
            Dim roomBoundingParam As Parameter
            For Each linkElement In linkTypes
                Try
                    linkType = TryCast(linkElement, RevitLinkType)
                    For Each openDoc In MyApp.Application.Documents
                        If linkType.Name = openDoc.Title OrElse Path.GetFileNameWithoutExtension(linkType.Name) = openDoc.Title Then
                            If Path.GetFileName(openDoc.PathName).ToLower() = LinkedModelComboBox.Text.ToLower() Then
                                roomBoundingParam = linkType.Parameter(BuiltInParameter.WALL_ATTR_ROOM_BOUNDING)
                                ' Lowered around the text change so
                                ' IsRoomBoundingComboBox_SelectedIndexChanged does not write the
                                ' value just read back inside a new transaction.
                                DoneInitializing = False
                                ' Only the value 1 reads as True; 0 or any other integer shows
                                ' False.
                                If roomBoundingParam.AsInteger() = 1 Then
                                    IsRoomBoundingComboBox.Text = "True"
                                Else
                                    IsRoomBoundingComboBox.Text = "False"
                                End If
                                DoneInitializing = True
                                Exit For
                            End If
                        End If
                    Next
                Catch ex As Exception
                End Try
            Next
            ' The lists are rebuilt after the link loop whether or not a matching link type was
            ' found. All scope boxes start checked, so a copy right after switching takes every
            ' one.
            RefreshLinkedScopeBoxesLists()
            For i As Integer = 0 To ScopeBoxesInLinkCheckedListBox.Items.Count - 1
                ScopeBoxesInLinkCheckedListBox.SetItemCheckState(i, CheckState.Checked)
            Next
            RefreshLinkedViewsLists(ManageViewportLocationsCheckBox.Checked)
            RefreshLinkedSheetsLists()
        End If
    End Sub

    ''' <summary>
    ''' Turns a cell selection into whole-row selection first, so picking any cell of a sheet row
    ''' adds that sheet. Each selected row's number and name are appended to the creation list;
    ''' appending the same sheet twice adds it twice.
    ''' </summary>
    Private Sub AppendLinkedSheetsButton_Click(sender As Object, e As EventArgs) Handles AppendLinkedSheetsButton.Click
        Dim selectedCell As DataGridViewCell
        For Each selectedCell In LinkedModelSheetsDataGridView.SelectedCells
            LinkedModelSheetsDataGridView.Rows(selectedCell.RowIndex).Selected = True
        Next
        For Each sheetRow As DataGridViewRow In LinkedModelSheetsDataGridView.SelectedRows
            ' Rows with an empty number cell, such as the grid's new-row line, are skipped.
            If sheetRow.Cells(0).Value IsNot Nothing Then
                Dim sheetNumber As String = sheetRow.Cells(0).Value.ToString()
                Dim sheetName As String = sheetRow.Cells(1).Value.ToString()
                SheetsToCreateDataGrid.Rows.Add(New Object() {sheetNumber, sheetName})
            End If
        Next
    End Sub

    Private Sub ViewsToCreateDataGrid_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles ViewsToCreateDataGrid.CellContentClick
    End Sub

    Private Sub SheetsToCreateDataGrid_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles SheetsToCreateDataGrid.CellContentClick
    End Sub

    ''' <summary>
    ''' When the user enters a data cell while no whole row is selected, editing starts at once so
    ''' typing goes straight into the cell. With rows selected, the grid keeps its row selection
    ''' instead.
    ''' </summary>
    Private Sub ViewsToCreateDataGrid_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles ViewsToCreateDataGrid.CellEnter
        If Not DoneInitializing Then Return
        If Not e.ColumnIndex < 0 Then
            If ViewsToCreateDataGrid.SelectedRows.Count = 0 And ViewsToCreateDataGrid.ContainsFocus Then ViewsToCreateDataGrid.BeginEdit(True)
        End If
    End Sub

    ''' <summary>
    ''' A press in a data cell records the current selection for multi-cell editing. A press on the
    ''' row header (column -1) selects that whole row.
    ''' </summary>
    Private Sub ViewsToCreateDataGrid_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles ViewsToCreateDataGrid.CellMouseDown
        If Not e.ColumnIndex < 0 Then
            selected = ViewsToCreateDataGrid.SelectedCells
        Else
            If e.RowIndex >= 0 Then ViewsToCreateDataGrid.Rows(e.RowIndex).Selected = True
        End If
    End Sub

    Private Sub ViewsToCreateDataGrid_CellMouseUp(sender As Object, e As DataGridViewCellMouseEventArgs) Handles ViewsToCreateDataGrid.CellMouseUp
        ' Taken again on release, so a drag selection across several cells is captured in full.
        If Not e.ColumnIndex < 0 Then selected = ViewsToCreateDataGrid.SelectedCells
    End Sub

    Private Sub ViewsToCreateDataGrid_SelectionChanged(sender As Object, e As EventArgs) Handles ViewsToCreateDataGrid.SelectionChanged
        ' Keeps the snapshot current when the selection moves by keyboard as well as by mouse.
        selected = ViewsToCreateDataGrid.SelectedCells
    End Sub

    ''' <summary>
    ''' Copies the value being edited in the current cell to every cell captured in selected,
    ''' turning one edit into a batch edit. It runs only when more than one cell was captured. For
    ''' example, with rows 2, 3 and 5 of one column selected and "Level 2" chosen in row 2, rows 3
    ''' and 5 also get "Level 2", except any read-only cell.
    ''' </summary>
    Private Sub ViewsToCreateDataGrid_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles ViewsToCreateDataGrid.CurrentCellDirtyStateChanged
        Dim grid As DataGridView
        Dim currentGridCell As DataGridViewCell
        Dim newValue As String = Nothing
        Try
            ' If selected is still Nothing because no selection has been made yet, the outer Try
            ' swallows the exception and nothing is copied.
            If selected.Count > 1 Then
                grid = CType(sender, DataGridView)
                currentGridCell = grid.CurrentCell
                If Not currentGridCell.RowIndex < 0 Then
                    ' A new value is taken only when the pending edit differs from the stored
                    ' value. An unchanged cell leaves newValue as Nothing, and nothing is copied.
                    If grid.Rows(currentGridCell.RowIndex).Cells(currentGridCell.ColumnIndex).EditedFormattedValue IsNot Nothing And grid.Rows(currentGridCell.RowIndex).Cells(currentGridCell.ColumnIndex).EditedFormattedValue <> grid.Rows(currentGridCell.RowIndex).Cells(currentGridCell.ColumnIndex).Value Then
                        newValue = CStr(grid.Rows(currentGridCell.RowIndex).Cells(currentGridCell.ColumnIndex).EditedFormattedValue)
                    End If
                    If newValue IsNot Nothing Then
                        For i As Integer = 0 To selected.Count - 1
                            Try
                                ' Read-only cells keep their value. A failure on one cell is
                                ' ignored so the rest still get the value.
                                If Not grid.Rows(selected(i).RowIndex).Cells(selected(i).ColumnIndex).ReadOnly Then
                                    grid.Rows(selected(i).RowIndex).Cells(selected(i).ColumnIndex).Value = newValue
                                End If
                            Catch ex As Exception
                            End Try
                        Next
                        ' Committing pushes the current cell's own pending edit into its Value.
                        ViewsToCreateDataGrid.CommitEdit(DataGridViewDataErrorContexts.Commit)
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Bad values, such as text a combo box column does not list, are dropped silently instead of
    ''' raising the grid's default error dialog.
    ''' </summary>
    Private Sub ViewsToCreateDataGrid_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles ViewsToCreateDataGrid.DataError
        e.ThrowException = False
    End Sub

    ''' <summary>
    ''' Ending the edit on a header click commits what was typed before the row selection takes
    ''' over, and focus returns to the grid.
    ''' </summary>
    Private Sub ViewsToCreateDataGrid_RowHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles ViewsToCreateDataGrid.RowHeaderMouseClick
        ViewsToCreateDataGrid.EndEdit()
        ViewsToCreateDataGrid.Focus()
    End Sub

    ''' <summary>
    ''' Checks every linked scope box; the copy button takes only checked names.
    ''' </summary>
    Private Sub AllScopeBoxesButton_Click(sender As Object, e As EventArgs) Handles AllScopeBoxesButton.Click
        For i As Integer = 0 To ScopeBoxesInLinkCheckedListBox.Items.Count - 1
            ScopeBoxesInLinkCheckedListBox.SetItemCheckState(i, CheckState.Checked)
        Next
    End Sub

    ''' <summary>
    ''' Unchecks every linked scope box, so nothing is copied until some are checked again.
    ''' </summary>
    Private Sub NoneScopeBoxesButton_Click(sender As Object, e As EventArgs) Handles NoneScopeBoxesButton.Click
        For i As Integer = 0 To ScopeBoxesInLinkCheckedListBox.Items.Count - 1
            ScopeBoxesInLinkCheckedListBox.SetItemCheckState(i, CheckState.Unchecked)
        Next
    End Sub

    ''' <summary>
    ''' Copies checked scope boxes from the link, skipping any whose name already exists among the
    ''' current model's scope boxes. For example, with "Zone A" and "Zone B" checked and "Zone A"
    ''' already present, only "Zone B" is passed on. The refresh runs only when something was
    ''' copied.
    ''' </summary>
    Private Sub CopyScopeBoxesButton_Click(sender As Object, e As EventArgs) Handles CopyScopeBoxesButton.Click
        Dim namesToCopy As New List(Of String)
        Dim checkedName, scopeBoxName As String
        Dim alreadyExists As Boolean
        Dim currentScopeBoxes As ICollection(Of Element)
        ' CheckedItems holds the list items themselves, read here as strings, so the list must be
        ' filled with names.
        For Each checkedName In ScopeBoxesInLinkCheckedListBox.CheckedItems
            scopeBoxName = checkedName
            alreadyExists = False
            currentScopeBoxes = ReturnElementCollectionFromCategory(BuiltInCategory.OST_VolumeOfInterest, MyDoc)
            For Each existingScopeBox As Element In currentScopeBoxes
                ' Names compare exactly, so a name that differs only in case or spacing counts as
                ' new and is copied.
                If existingScopeBox.Name = scopeBoxName Then
                    alreadyExists = True
                    Exit For
                End If
            Next
            If Not alreadyExists Then namesToCopy.Add(scopeBoxName)
        Next
        If namesToCopy.Count > 0 Then
            CopyScopeBoxesFromListOfNames(namesToCopy)
            RefreshCurrentScopeBoxesLists()
        End If
    End Sub

    ''' <summary>
    ''' Renames scope boxes in one transaction. Each grid row holds an old name in column 0 and a
    ''' new name in column 1, and rows with either cell empty are skipped. Only the first scope box
    ''' carrying the old name is renamed; for example, a row "SB-1" to "North Wing" renames the
    ''' first box named SB-1.
    ''' </summary>
    Private Sub RenameScopeBoxesButton_Click(sender As Object, e As EventArgs) Handles RenameScopeBoxesButton.Click
        Dim renameTransaction As New Transaction(MyDoc, "Rename Scope Boxes")
        renameTransaction.Start()
        Try
        Dim scopeBoxRow As DataGridViewRow
        Dim oldName, newName As String
        Dim currentScopeBoxes As ICollection(Of Element)
        For Each scopeBoxRow In ScopeBoxDataGrid.Rows
            If scopeBoxRow.Cells(1).Value IsNot Nothing And scopeBoxRow.Cells(0).Value IsNot Nothing Then
                If scopeBoxRow.Cells(1).Value <> "" And scopeBoxRow.Cells(0).Value <> "" Then
                    oldName = scopeBoxRow.Cells(0).Value.ToString()
                    newName = scopeBoxRow.Cells(1).Value.ToString()
                    ' Fetched again for each row, so a box renamed by an earlier row is seen under
                    ' its new name. Rows A to B, then B to C, can rename the same box twice.
                    currentScopeBoxes = ReturnElementCollectionFromCategory(BuiltInCategory.OST_VolumeOfInterest, MyDoc)
                    For Each scopeBox As Element In currentScopeBoxes
                        If scopeBox.Name = oldName Then
                            Dim nameParam As Parameter = scopeBox.Parameter(BuiltInParameter.VOLUME_OF_INTEREST_NAME)
                            nameParam.Set(newName)
                            Exit For
                        End If
                    Next
                End If
            End If
        Next
        Catch ex As Exception
            renameTransaction.RollBack()
            Throw
        End Try
        ' Committed before the refresh, so the lists show the names as stored.
        renameTransaction.Commit()
        RefreshCurrentScopeBoxesLists()
    End Sub

    ''' <summary>
    ''' Scope boxes are drawn only from floor, ceiling, area or engineering plans; any other active
    ''' view gets a message. Otherwise the form closes and the scope box command is posted, which
    ''' runs once control returns to Revit.
    ''' </summary>
    Private Sub CreateNewScopeBoxButton_Click(sender As Object, e As EventArgs) Handles CreateNewScopeBoxButton.Click
        If MyDoc.ActiveView.ViewType <> ViewType.FloorPlan And MyDoc.ActiveView.ViewType <> ViewType.CeilingPlan And MyDoc.ActiveView.ViewType <> ViewType.AreaPlan And MyDoc.ActiveView.ViewType <> ViewType.EngineeringPlan Then
            MsgBox("Please set your active view to be a plan view in order to create a scope box.", MsgBoxStyle.ApplicationModal, "Active View is not a Plan View")
        Else
            StatusCommandVariable = "PickScopeBox"
            Me.Close()
            MyApp.PostCommand(RevitCommandId.LookupPostableCommandId(PostableCommand.ScopeBox))
        End If
    End Sub

    ''' <summary>
    ''' Copies the checked kinds of item from the linked model into the current model inside a
    ''' single transaction. Each kind is handled and fails on its own with a message, while the
    ''' others go ahead, and the transaction is committed at the end.
    ''' </summary>
    Private Sub BatchCopyFromLinkedButton_Click(sender As Object, e As EventArgs) Handles BatchCopyFromLinkedButton.Click
        Dim copyTransaction As Transaction
        If LinkedModelComboBox.Text = "" Then
            MsgBox("Select a linked model.", MsgBoxStyle.ApplicationModal, "No Linked Model Selected")
        Else
            copyTransaction = New Transaction(MyDoc, "Copy From Link")
            copyTransaction.Start()

            ' Checked items are matched by exact label text, so these strings must equal the list
            ' entries.
            If LinkedItemsCheckedListBox.CheckedItems.Contains("Title Blocks In Use") Then
                Dim titleBlockDoc As Document = GetDocumentFromDocumentName(LinkedModelComboBox.Text)
                Dim titleBlocks As ICollection(Of Element) = ReturnElementCollectionFromCategory(BuiltInCategory.OST_TitleBlocks, titleBlockDoc)
                Dim titleBlockTypeIds As New List(Of ElementId)
                Dim copiedTitleBlockIds As ICollection(Of ElementId)
                ' For each placed title block, every type of its family is gathered, not only the
                ' type placed, and each id is kept once. For example, two sheets using type A1 of
                ' a family with types A1 and A0 give the ids of A1 and A0 once each.
                For Each titleBlock As Element In titleBlocks
                    Dim titleBlockInstance As FamilyInstance = TryCast(titleBlock, FamilyInstance)
                    If titleBlockInstance IsNot Nothing Then
                        For Each symbolId As ElementId In titleBlockInstance.Symbol.Family.GetFamilySymbolIds()
                            If Not titleBlockTypeIds.Contains(symbolId) Then titleBlockTypeIds.Add(symbolId)
                        Next
                    End If
                Next
                Try
                    If titleBlockTypeIds.Count > 0 Then
                        ' A Nothing transform copies between the documents with no offset.
                        copiedTitleBlockIds = ElementTransformUtils.CopyElements(titleBlockDoc, titleBlockTypeIds, MyDoc, Nothing, New CopyPasteOptions())
                    End If
                Catch ex As Exception
                    MsgBox("Unable to Copy Title Blocks from Linked Model", MsgBoxStyle.ApplicationModal)
                End Try
            End If

            If LinkedItemsCheckedListBox.CheckedItems.Contains("Project Information") Then
                Dim projectInfoDoc As Document = GetDocumentFromDocumentName(LinkedModelComboBox.Text)
                Dim projectInfoElements As ICollection(Of Element) = ReturnElementCollectionFromCategory(BuiltInCategory.OST_ProjectInformation, projectInfoDoc)
                Dim projectInfoIds As New List(Of ElementId)
                Dim copiedProjectInfoIds As ICollection(Of ElementId)
                For Each projectInfoElement As Element In projectInfoElements
                    projectInfoIds.Add(projectInfoElement.Id)
                Next
                Try
                    ' There is no count check here, so an empty list goes straight to
                    ' CopyElements; any failure shows the message.
                    copiedProjectInfoIds = ElementTransformUtils.CopyElements(projectInfoDoc, projectInfoIds, MyDoc, Nothing, New CopyPasteOptions())
                Catch ex As Exception
                    MsgBox("Unable to Copy Project Information from Linked Model", MsgBoxStyle.ApplicationModal)
                End Try
            End If

            ' Match lines are copied and then moved by the origin of the link instance whose
            ' document matches the source. That instance is found by worksharing central GUID, or
            ' by title when reading the GUID throws.
            If LinkedItemsCheckedListBox.CheckedItems.Contains("Match Lines") Then
                Dim matchLineDoc As Document = GetDocumentFromDocumentName(LinkedModelComboBox.Text)
                Dim matchLines As ICollection(Of Element) = ReturnElementCollectionFromCategory(BuiltInCategory.OST_Matchline, matchLineDoc)
                Dim linkTransform As Transform = Nothing
                Dim linkCollector As New FilteredElementCollector(MyDoc)
                Dim linkInstances As IList(Of Element) = linkCollector.OfCategory(BuiltInCategory.OST_RvtLinks).OfClass(GetType(RevitLinkInstance)).ToElements()
                Dim matchLineIds As List(Of ElementId)
                Dim copiedMatchLineIds As ICollection(Of ElementId) = Nothing
                For Each linkElement As Element In linkInstances
                    Try
                        Dim linkInstance As RevitLinkInstance = TryCast(linkElement, RevitLinkInstance)
                        If linkInstance IsNot Nothing Then
                            Dim linkedDoc As Document = linkInstance.GetLinkDocument()
                            If linkedDoc IsNot Nothing Then
                                Try
                                    If linkedDoc.Equals(matchLineDoc) OrElse (matchLineDoc.IsWorkshared AndAlso linkedDoc.WorksharingCentralGUID = matchLineDoc.WorksharingCentralGUID) Then
                                        linkTransform = linkInstance.GetTotalTransform()
                                        Exit For
                                    End If
                                Catch ex As Exception
                                    If linkedDoc.Title = matchLineDoc.Title Then
                                        linkTransform = linkInstance.GetTotalTransform()
                                        Exit For
                                    End If
                                End Try
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                Next
                matchLineIds = New List(Of ElementId)
                For Each matchLine As Element In matchLines
                    matchLineIds.Add(matchLine.Id)
                Next
                Try
                    If matchLineIds.Count > 0 Then
                        copiedMatchLineIds = ElementTransformUtils.CopyElements(matchLineDoc, matchLineIds, MyDoc, Nothing, New CopyPasteOptions())
                    End If
                Catch ex As Exception
                    MsgBox("Unable to Copy Match Lines from Linked Model", MsgBoxStyle.ApplicationModal)
                End Try
                ' Moves each copy from the origin to the link's origin, a translation only, so any
                ' rotation of the link is not applied. Failures here, such as no copies or no
                ' matching link, are ignored without a message.
                Try
                    For Each copiedId As ElementId In copiedMatchLineIds
                        MoveAtoB(MyDoc, MyDoc.GetElement(copiedId), New XYZ(0, 0, 0), linkTransform.Origin)
                    Next
                Catch ex As Exception
                End Try
            End If

            ' Reads the angle of the link's active project location at its origin and writes its
            ' negative into the angle parameter of the current model's first project base point.
            ' For example, a link angle of 0.5 radians writes -0.5.
            If LinkedItemsCheckedListBox.CheckedItems.Contains("True North") Then
                Dim northDoc As Document = GetDocumentFromDocumentName(LinkedModelComboBox.Text)
                Dim linkedBasePoints As ICollection(Of Element) = ReturnElementCollectionFromCategory(BuiltInCategory.OST_ProjectBasePoint, northDoc)
                Try
                    Dim angleToNorth As Double = 0
                    Dim linkedPosition As ProjectPosition = northDoc.ActiveProjectLocation.GetProjectPosition(XYZ.Zero)
                    angleToNorth = -linkedPosition.Angle
                    Dim currentBasePoints As ICollection(Of Element) = ReturnElementCollectionFromCategory(BuiltInCategory.OST_ProjectBasePoint, MyDoc)
                    ' Exit For stops after the first base point, so only that one is set.
                    For Each basePoint As Element In currentBasePoints
                        Dim basePointElement As Element = MyDoc.GetElement(basePoint.Id)
                        Dim angleParam As Parameter = basePointElement.Parameter(BuiltInParameter.BASEPOINT_ANGLETON_PARAM)
                        angleParam.Set(angleToNorth)
                        Exit For
                    Next
                Catch ex As Exception
                    MsgBox("Unable to Copy Project True North from Linked Model", MsgBoxStyle.ApplicationModal)
                End Try
            End If

            ' Commits every copy that succeeded together, then reports completion even if some
            ' kinds showed failure messages.
            copyTransaction.Commit()
            MsgBox("Done copying elements.", MsgBoxStyle.ApplicationModal, "Element Copy")
        End If
    End Sub

End Class
