Imports System.IO
Imports Group = Autodesk.Revit.DB.Group
Imports Autodesk.Revit
Imports Autodesk.Revit.DB

Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Collects the loaded document behind every link instance in the given document, each document
    ''' once; link instances whose document is not loaded return Nothing and are skipped.
    ''' </summary>
    Private Function GetLinkedDocuments(ByVal MyCurrentDocument As Autodesk.Revit.DB.Document) As Autodesk.Revit.DB.DocumentSet
        Dim MyLinkedDocuments As New Autodesk.Revit.DB.DocumentSet
        Dim RevitLinksCol As Autodesk.Revit.DB.FilteredElementCollector
        Dim CurrentLink As Autodesk.Revit.DB.Element
        RevitLinksCol = New FilteredElementCollector(MyCurrentDocument)
        Dim MyStringList As New List(Of String)
        ' Both filters are applied, so only placed link instances are visited and link types are
        ' not.
        For Each CurrentLink In RevitLinksCol.OfCategory(Autodesk.Revit.DB.BuiltInCategory.OST_RvtLinks).OfClass(GetType(Autodesk.Revit.DB.RevitLinkInstance)).ToElements()
            Try
                Dim MyRvtLinkInstance As Autodesk.Revit.DB.RevitLinkInstance = TryCast(CurrentLink, Autodesk.Revit.DB.RevitLinkInstance)
                Dim LinkedDocument As Autodesk.Revit.DB.Document = MyRvtLinkInstance.GetLinkDocument()
                If LinkedDocument IsNot Nothing Then
                    ' Duplicates are detected by the text of the document's hash code, so a model
                    ' placed as several instances that share one document object is inserted once.
                    If MyStringList.Contains(CStr(LinkedDocument.GetHashCode)) = False Then
                        MyLinkedDocuments.Insert(LinkedDocument)
                        MyStringList.Add(CStr(LinkedDocument.GetHashCode))
                    End If
                End If
            Catch ex As Exception
                ' An exception from one link is swallowed so that the remaining links are still
                ' collected.
                Dim ErrorString As String = ""
            End Try
        Next
        ' The set is empty when the document has no loaded links.
        Return MyLinkedDocuments
    End Function

    ''' <summary>
    ''' Returns only the file name of a document: the central model's file name for a workshared
    ''' model, otherwise the file name of the document's own path.
    ''' </summary>
    Private Function GetDocCentralName(ByVal CurrentDoc As Autodesk.Revit.DB.Document) As String
        Dim CentName As String = Nothing
        'Get worksharing central NAME
        If CurrentDoc.IsWorkshared Then
            ' When no central path is returned, CentName stays Nothing so the PathName fallback
            ' below runs.
            If Not CurrentDoc.GetWorksharingCentralModelPath() Is Nothing Then
                CentName = Autodesk.Revit.DB.ModelPathUtils.ConvertModelPathToUserVisiblePath(CurrentDoc.GetWorksharingCentralModelPath())
            End If
        End If
        ' In VB string comparison, Nothing and an empty string are equal, so an empty central name
        ' also falls back to PathName.
        If CentName = Nothing Then
            CentName = CurrentDoc.PathName
        End If
        ' When both paths are empty this test is false, GetFileName is skipped and the empty name
        ' is returned.
        If CentName <> Nothing Then
            ' Only the last path segment is kept, extension included, so documents are compared by
            ' file name alone whatever folder they sit in.
            CentName = System.IO.Path.GetFileName(CentName)
        End If
        Return CentName
    End Function

    ''' <summary>
    ''' Returns the first open document whose name from GetDocCentralName equals DocName, ignoring
    ''' case.
    ''' </summary>
    Private Function GetDocumentFromDocumentName(ByVal DocName As String) As Autodesk.Revit.DB.Document
        ' A Nothing name selects the host document.
        If DocName Is Nothing Then
            Return MyDoc
        End If
        Dim AllDocs As Autodesk.Revit.DB.DocumentSet
        AllDocs = MyApp.Application.Documents
        For Each NewDoc As Autodesk.Revit.DB.Document In AllDocs
            Dim CentralModelName As String = GetDocCentralName(NewDoc)
            ' The host document is in this set too, so a name equal to the host's own file name
            ' returns the host.
            If CentralModelName.ToLower = DocName.ToLower Then
                Return NewDoc
            End If
        Next
        ' With no match, the host document is returned rather than Nothing, so a caller then
        ' searches the host's own views.
        Return MyDoc
    End Function

    ''' <summary>
    ''' When a lone cell is entered and no whole row is selected, editing starts at once, so a
    ''' single click edits the cell; BeginEdit(True) also selects the cell's existing text.
    ''' </summary>
    Private Sub ScopeBoxDataGrid_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles ScopeBoxDataGrid.CellEnter
        If DoneInitializing = False Then Return
        If ScopeBoxDataGrid.SelectedRows.Count = 0 And ScopeBoxDataGrid.SelectedCells.Count = 1 Then
            ScopeBoxDataGrid.BeginEdit(True)
        End If
    End Sub

    ''' <summary>
    ''' A row header click commits any open cell edit first, so the typed value is stored and the
    ''' row selection is not left with a cell in edit mode.
    ''' </summary>
    Private Sub ScopeBoxDataGrid_RowHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles ScopeBoxDataGrid.RowHeaderMouseClick
        ScopeBoxDataGrid.EndEdit()
    End Sub

    ''' <summary>
    ''' This grid uses the same single-click editing as the scope box grid.
    ''' </summary>
    Private Sub SelectParentViewsDataGridView_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles SelectParentViewsDataGridView.CellEnter
        If DoneInitializing = False Then Return
        If SelectParentViewsDataGridView.SelectedRows.Count = 0 And SelectParentViewsDataGridView.SelectedCells.Count = 1 Then
            SelectParentViewsDataGridView.BeginEdit(True)
        End If
    End Sub

    ''' <summary>
    ''' Selecting a row commits the open edit, as in the scope box grid.
    ''' </summary>
    Private Sub SelectParentViewsDataGridView_RowHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles SelectParentViewsDataGridView.RowHeaderMouseClick
        SelectParentViewsDataGridView.EndEdit()
    End Sub

    ''' <summary>
    ''' This grid uses the same single-click editing as the other two grids.
    ''' </summary>
    Private Sub DependentNamesDataGridView_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles DependentNamesDataGridView.CellEnter
        If DoneInitializing = False Then Return
        If DependentNamesDataGridView.SelectedRows.Count = 0 And DependentNamesDataGridView.SelectedCells.Count = 1 Then
            DependentNamesDataGridView.BeginEdit(True)
        End If
    End Sub

    Private Sub DependentNamesDataGridView_RowHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DependentNamesDataGridView.RowHeaderMouseClick
        DependentNamesDataGridView.EndEdit()
    End Sub

    ''' <summary>
    ''' The radio button picks the mode: scope boxes in the host, or crop boxes and crop shapes from
    ''' a linked model.
    ''' </summary>
    Private Sub CreateDependentsFromScopeBoxButton_Click(sender As Object, e As EventArgs) Handles CreateDependentsFromScopeBoxButton.Click
        If CreateDependentsFromScopeRadioButton.Checked Then
            CreateDependentsFromScopeBoxes()
        Else
            'Option is for dependents from cropbox of link or extents of link
            CreateDependentsFromLink()
        End If
    End Sub

    ''' <summary>
    ''' For every selected parent view, creates one dependent for each named row of the dependents
    ''' grid, names it "parent - suffix" and applies the scope box, linked crop box or linked crop
    ''' shape given in column 1. All creation runs in one transaction, and views whose names clash
    ''' are deleted and reported once in the closing message.
    ''' </summary>
    Private Sub CreateDependentsFromLink()
        'Fix selected cell to selected row
        For Each cell As DataGridViewCell In SelectParentViewsDataGridView.SelectedCells
            ' Selecting the row of every selected cell lets a user pick parents by clicking any
            ' cell, because only SelectedRows is read below.
            SelectParentViewsDataGridView.Rows(cell.RowIndex).Selected = True
        Next

        If SelectParentViewsDataGridView.SelectedRows.Count = 0 Then
            MsgBox("Select Parent Views", MsgBoxStyle.ApplicationModal, "Select Parent Views")
        Else
            ProgressBottomLabel.Text = "Creating views.."
            ' One step is counted per selected parent row, advanced at the top of each pass
            ' whether or not that row yields any views.
            ProgressBarBottom.Maximum = SelectParentViewsDataGridView.SelectedRows.Count
            ProgressBarBottom.Value = 0
            ProgressBottomLabel.Visible = True
            ProgressBarBottom.Visible = True
            ' Refresh repaints the label now, because the work below runs on the UI thread without
            ' yielding.
            ProgressBottomLabel.Refresh()

            'First loop checks the list of scope box names to see
            'which scope boxes do not exist in the project.
            Dim ListOfScopeBoxesNotFound As New List(Of String)
            ' Pre-pass over every dependents row, made before the transaction starts, that gathers
            ' scope box names no scope box in the host carries.
            For Each row As DataGridViewRow In DependentNamesDataGridView.Rows
                If row.Cells(1).Value IsNot Nothing Then
                    If row.Cells(1).Value.ToString.Contains("[Scope Box]") Then
                        Dim ScopeBoxCellText As String = row.Cells(1).Value.ToString
                        ' The name starts two characters after the first ']' and runs to the end:
                        ' for "[Scope Box] North" the ']' is at index 10, so start 12 and length
                        ' 17 - 10 - 2 = 5 give "North". Text must follow the tag and one separator
                        ' character.
                        Dim TrimmedScopeBoxName As String = ScopeBoxCellText.Substring(ScopeBoxCellText.IndexOf("]") + 2, ScopeBoxCellText.Length - ScopeBoxCellText.IndexOf("]") - 2)
                        'Find out if the scope box name exists
                        Dim ScopeBoxFound As Boolean = False
                        For Each Element As Autodesk.Revit.DB.Element In ReturnElementCollectionFromCategory(Autodesk.Revit.DB.BuiltInCategory.OST_VolumeOfInterest, MyDoc)
                            If Element.Name = TrimmedScopeBoxName Then
                                ' True here means a scope box with this name exists, and the
                                ' search stops at the first one found.
                                ScopeBoxFound = True
                                Exit For
                            End If
                        Next
                        If ScopeBoxFound = False Then
                            ListOfScopeBoxesNotFound.Add(TrimmedScopeBoxName)
                        End If
                    End If
                End If
            Next
            If ListOfScopeBoxesNotFound.Count > 0 Then
                ' This call is made before the transaction below starts; any scope box present in
                ' the host by the second pass is then matched by the same name.
                CopyScopeBoxesFromListOfNames(ListOfScopeBoxesNotFound)
            End If

            'Find scope boxes and cropbox from link by name
            Dim TotalDependentViewsNotCreated As String = ""
            Dim MyTran As Transaction
            ' One transaction covers every view created, named or cropped below, and it is
            ' committed only after all rows are done; an error that escapes a row rolls it back.
            MyTran = New Transaction(MyDoc, "Create Dependent Views")
            MyTran.Start()
            Try
            With SelectParentViewsDataGridView
                For Each MyRow As DataGridViewRow In .SelectedRows
                    ProgressBarBottom.Value = ProgressBarBottom.Value + 1
                    ProgressBarBottom.Refresh()
                    ' An empty id cell skips the row; EditedFormattedValue also reads a value that
                    ' is still being typed.
                    If MyRow.Cells(4).EditedFormattedValue = "" Then
                    Else
                        ' The cell text must be a whole number, and it becomes the id of the
                        ' parent view in the host.
                        Dim MyElementId As New Autodesk.Revit.DB.ElementId(CInt(MyRow.Cells(4).EditedFormattedValue))
                        Dim ChosenParentView As Autodesk.Revit.DB.View = MyDoc.GetElement(MyElementId)
                        ' The row's name must still equal the view's current name, so a view
                        ' renamed after the grid was filled is skipped.
                        If MyRow.Cells(0).Value.ToString = ChosenParentView.Name Then
                            'Second loop goes through list of rows in creating dependent views
                            'If there is a name in column 0, it creates a dependent view of the parent view
                            'and sets the scope box or crop from column 1.
                            With DependentNamesDataGridView
                                ' Each dependents row with a non-empty name gives one dependent of
                                ' this parent, so N parents and M named rows give up to N × M
                                ' views, for example 2 × 3 = 6.
                                For Each MyNewRow As DataGridViewRow In .Rows
                                    If MyNewRow.Cells(0).Value Is Nothing Then
                                        Continue For
                                    Else
                                        If MyNewRow.Cells(0).Value.ToString = "" Then
                                            Continue For
                                        Else
                                            ' Duplicating with AsDependent creates a view tied to
                                            ' the parent and returns the new view's id.
                                            Dim NewViewElementId As Autodesk.Revit.DB.ElementId = ChosenParentView.Duplicate(Autodesk.Revit.DB.ViewDuplicateOption.AsDependent)
                                            Dim NewDependentView As DB.View = MyDoc.GetElement(NewViewElementId)
                                            Try
                                                ' Example: parent "Level 1" and suffix "North" give
                                                ' "Level 1 - North"; Revit throws when a view name
                                                ' is already in use, and that lands in the catch.
                                                NewDependentView.Name = ChosenParentView.Name & " - " & MyNewRow.Cells(0).Value.ToString
                                            Catch ex As Exception
                                                ' The new view is deleted so that no wrongly named
                                                ' dependent remains, and Continue moves on to the
                                                ' next dependents row.
                                                MyDoc.Delete(NewDependentView.Id)
                                                TotalDependentViewsNotCreated = "Dependent view name already exists for some elements.  Duplicate views were not created."
                                                Continue For
                                            End Try

                                            ' Errors from any scope box or crop step are caught,
                                            ' so the named view is kept with whatever was applied
                                            ' before the error.
                                            Try
                                                'Check for scope box
                                                If MyNewRow.Cells(1).Value IsNot Nothing Then
                                                    If MyNewRow.Cells(1).Value.ToString.Contains("[Scope Box]") Then
                                                        Dim ScopeBoxCellText As String = MyNewRow.Cells(1).Value.ToString
                                                        Dim TrimmedScopeBoxName As String = ScopeBoxCellText.Substring(ScopeBoxCellText.IndexOf("]") + 2, ScopeBoxCellText.Length - ScopeBoxCellText.IndexOf("]") - 2)
                                                        ' This parameter holds the view's scope box, and
                                                        ' setting it to a scope box id assigns that box.
                                                        Dim NeededScopeBoxParameter As DB.Parameter = NewDependentView.Parameter(Autodesk.Revit.DB.BuiltInParameter.VIEWER_VOLUME_OF_INTEREST_CROP)
                                                        ' The first scope box with this name wins; if none
                                                        ' matches, this row assigns no scope box.
                                                        For Each Element As Autodesk.Revit.DB.Element In ReturnElementCollectionFromCategory(Autodesk.Revit.DB.BuiltInCategory.OST_VolumeOfInterest, MyDoc)
                                                            If Element.Name = TrimmedScopeBoxName Then
                                                                NeededScopeBoxParameter.Set(Element.Id)
                                                                Exit For
                                                            End If
                                                        Next

                                                    ElseIf MyNewRow.Cells(1).Value.ToString.Contains("[CropRegionOfLink]") Then
                                                        Dim MyParameterName As String = MyNewRow.Cells(1).Value.ToString
                                                        Dim TrimValue As String = MyParameterName.Substring(MyParameterName.IndexOf("]") + 2, MyParameterName.Length - MyParameterName.IndexOf("]") - 2)

                                                        ' The source document is resolved from the combo box
                                                        ' text for each row; a name that matches no open
                                                        ' document makes the host the source.
                                                        Dim SelectedLinkedDoc As DB.Document = GetDocumentFromDocumentName(LinkedModelComboBox.Text)

                                                        For Each Element As Autodesk.Revit.DB.Element In ReturnElementCollectionFromCategory(Autodesk.Revit.DB.BuiltInCategory.OST_Views, SelectedLinkedDoc)
                                                            Dim NewView As DB.View = TryCast(Element, DB.View)
                                                            If NewView IsNot Nothing Then
                                                                'Other view types do not have cropboxes
                                                                If Not NewView.ViewType = Autodesk.Revit.DB.ViewType.FloorPlan And Not NewView.ViewType = Autodesk.Revit.DB.ViewType.CeilingPlan And Not NewView.ViewType = Autodesk.Revit.DB.ViewType.AreaPlan And Not NewView.ViewType = Autodesk.Revit.DB.ViewType.EngineeringPlan Then
                                                                    Continue For
                                                                End If
                                                                ' View templates are skipped, so only real views
                                                                ' supply a crop.
                                                                If NewView.IsTemplate = False Then
                                                                    Try
                                                                        If NewView.Name = TrimValue Then
                                                                            'Find the total transform to get the cropbox into the project's coordinate system
                                                                            Try
                                                                                ' The crop box is read in the linked model's
                                                                                ' coordinates and has to be moved into the host's
                                                                                ' coordinates below.
                                                                                Dim MyCropBox As Autodesk.Revit.DB.BoundingBoxXYZ = NewView.CropBox
                                                                                Dim FirstCollector As Autodesk.Revit.DB.FilteredElementCollector
                                                                                FirstCollector = New FilteredElementCollector(MyDoc)
                                                                                Dim AllLinksInstances As IList(Of Element)
                                                                                AllLinksInstances = FirstCollector.OfCategory(DB.BuiltInCategory.OST_RvtLinks).OfClass(GetType(DB.RevitLinkInstance)).ToElements()
                                                                                Dim TotalTransform As Autodesk.Revit.DB.Transform
                                                                                ' The first host link instance whose document
                                                                                ' matches the source supplies the transform; if the
                                                                                ' model is placed several times, only that
                                                                                ' instance's placement is used.
                                                                                For Each aLink As Autodesk.Revit.DB.Element In AllLinksInstances
                                                                                    Try
                                                                                        Dim MyRevitLinkInstance As Autodesk.Revit.DB.RevitLinkInstance = TryCast(aLink, RevitLinkInstance)
                                                                                        If MyRevitLinkInstance IsNot Nothing Then
                                                                                            Dim LinkedDocument As DB.Document = MyRevitLinkInstance.GetLinkDocument
                                                                                            If LinkedDocument IsNot Nothing Then
                                                                                                Try
                                                                                                    ' Matching uses the same document or, when workshared,
                                                                                                    ' the worksharing central GUID;
                                                                                                    ' if reading or comparing the GUIDs throws, the
                                                                                                    ' titles are compared instead.
                                                                                                    If LinkedDocument.Equals(SelectedLinkedDoc) OrElse (SelectedLinkedDoc.IsWorkshared AndAlso LinkedDocument.WorksharingCentralGUID = SelectedLinkedDoc.WorksharingCentralGUID) Then
                                                                                                        TotalTransform = MyRevitLinkInstance.GetTotalTransform()
                                                                                                        Exit For
                                                                                                    End If
                                                                                                Catch ex As Exception
                                                                                                    If LinkedDocument.Title = SelectedLinkedDoc.Title Then
                                                                                                        TotalTransform = MyRevitLinkInstance.GetTotalTransform()
                                                                                                        Exit For
                                                                                                    End If
                                                                                                End Try
                                                                                            End If
                                                                                        End If
                                                                                    Catch ex As Exception

                                                                                    End Try
                                                                                Next
                                                                                Try
                                                                                    ' Only the transform's origin is added to both
                                                                                    ' corners, which is a pure shift: with origin (100,
                                                                                    ' 50, 0), a Min of (0, 0, 0) becomes (100, 50, 0).
                                                                                    ' When no instance matched, TotalTransform is
                                                                                    ' Nothing, the addition throws and the box is copied
                                                                                    ' unshifted.
                                                                                    MyCropBox.Min = MyCropBox.Min + TotalTransform.Origin
                                                                                    MyCropBox.Max = MyCropBox.Max + TotalTransform.Origin
                                                                                Catch ex As Exception
                                                                                    Dim ErrorValue As String = ""
                                                                                End Try
                                                                                ' Assigning the box sets the dependent's crop
                                                                                ' extents from the shifted corners.
                                                                                NewDependentView.CropBox = MyCropBox
                                                                            Catch ex As Exception
                                                                                Dim ErrorValue As String = ""
                                                                            End Try
                                                                            ' The search stops at the first view with that name,
                                                                            ' even if copying its crop failed.
                                                                            Exit For
                                                                        End If
                                                                    Catch ex As Exception
                                                                        Dim ErrorValue As String = ""
                                                                    End Try
                                                                End If
                                                            End If
                                                        Next
                                                    ElseIf MyNewRow.Cells(1).Value.ToString.Contains("[CustomCropShape]") Then
                                                        Dim MyParameterName As String = MyNewRow.Cells(1).Value.ToString
                                                        Dim TrimValue As String = MyParameterName.Substring(MyParameterName.IndexOf("]") + 2, MyParameterName.Length - MyParameterName.IndexOf("]") - 2)

                                                        Dim SelectedLinkedDoc As DB.Document = GetDocumentFromDocumentName(LinkedModelComboBox.Text)

                                                        For Each Element As Autodesk.Revit.DB.Element In ReturnElementCollectionFromCategory(Autodesk.Revit.DB.BuiltInCategory.OST_Views, SelectedLinkedDoc)
                                                            Dim NewView As DB.View = TryCast(Element, DB.View)
                                                            If NewView IsNot Nothing Then
                                                                'Other view types do not have cropregions
                                                                If Not NewView.ViewType = Autodesk.Revit.DB.ViewType.FloorPlan And Not NewView.ViewType = Autodesk.Revit.DB.ViewType.CeilingPlan And Not NewView.ViewType = Autodesk.Revit.DB.ViewType.AreaPlan And Not NewView.ViewType = Autodesk.Revit.DB.ViewType.EngineeringPlan Then
                                                                    Continue For
                                                                End If
                                                                If NewView.IsTemplate = False Then
                                                                    Try
                                                                        If NewView.Name = TrimValue Then
                                                                            'Find the total transform to get the cropregion into the project's coordinate system
                                                                            Try
                                                                                ' The crop outline is read as curve loops rather
                                                                                ' than as a box, so a crop that is not rectangular
                                                                                ' is carried over too.
                                                                                Dim ViewCropRegion As ViewCropRegionShapeManager = NewView.GetCropRegionShapeManager()
                                                                                Dim ListOfCurveLoops As IList(Of CurveLoop) = ViewCropRegion.GetCropShape
                                                                                'Assume there is only 1 curveloop
                                                                                Dim FirstCurveLoop As CurveLoop
                                                                                ' Only the first loop is used; with no loops,
                                                                                ' FirstCurveLoop stays Nothing and the dependent's
                                                                                ' crop is not changed.
                                                                                If ListOfCurveLoops.Count <> 0 Then
                                                                                    FirstCurveLoop = ListOfCurveLoops.Item(0)

                                                                                    Dim FirstCollector As Autodesk.Revit.DB.FilteredElementCollector
                                                                                    FirstCollector = New FilteredElementCollector(MyDoc)
                                                                                    Dim AllLinksInstances As IList(Of Element)
                                                                                    AllLinksInstances = FirstCollector.OfCategory(DB.BuiltInCategory.OST_RvtLinks).OfClass(GetType(DB.RevitLinkInstance)).ToElements()
                                                                                    Dim TotalTransform As Autodesk.Revit.DB.Transform
                                                                                    For Each aLink As Autodesk.Revit.DB.Element In AllLinksInstances
                                                                                        Try
                                                                                            Dim MyRevitLinkInstance As Autodesk.Revit.DB.RevitLinkInstance = TryCast(aLink, RevitLinkInstance)
                                                                                            If MyRevitLinkInstance IsNot Nothing Then
                                                                                                Dim LinkedDocument As DB.Document = MyRevitLinkInstance.GetLinkDocument
                                                                                                If LinkedDocument IsNot Nothing Then
                                                                                                    Try
                                                                                                        If LinkedDocument.Equals(SelectedLinkedDoc) OrElse (SelectedLinkedDoc.IsWorkshared AndAlso LinkedDocument.WorksharingCentralGUID = SelectedLinkedDoc.WorksharingCentralGUID) Then
                                                                                                            TotalTransform = MyRevitLinkInstance.GetTotalTransform()
                                                                                                            Exit For
                                                                                                        End If
                                                                                                    Catch ex As Exception
                                                                                                        If LinkedDocument.Title = SelectedLinkedDoc.Title Then
                                                                                                            TotalTransform = MyRevitLinkInstance.GetTotalTransform()
                                                                                                            Exit For
                                                                                                        End If
                                                                                                    End Try
                                                                                                End If
                                                                                            End If
                                                                                        Catch ex As Exception

                                                                                        End Try
                                                                                    Next
                                                                                    ' Unlike the crop box path, the whole transform is
                                                                                    ' applied to the loop, rotation included; with no
                                                                                    ' matching instance, the loop is used as read.
                                                                                    If TotalTransform IsNot Nothing Then
                                                                                        FirstCurveLoop.Transform(TotalTransform)
                                                                                    End If
                                                                                End If
                                                                                ' SetCropShape replaces the dependent's crop with
                                                                                ' the loop; if Revit rejects the loop, the catch
                                                                                ' leaves the view as it was duplicated.
                                                                                Dim NewViewCropRegion As ViewCropRegionShapeManager = NewDependentView.GetCropRegionShapeManager()
                                                                                If FirstCurveLoop IsNot Nothing Then
                                                                                    NewViewCropRegion.SetCropShape(FirstCurveLoop)
                                                                                End If
                                                                            Catch ex As Exception
                                                                                Dim ErrorString As String = ""
                                                                            End Try

                                                                            ' As with crop boxes, only the first view with that
                                                                            ' name is used.
                                                                            Exit For
                                                                        End If
                                                                    Catch ex As Exception
                                                                        Dim ErrorString As String = ""
                                                                    End Try
                                                                End If
                                                            End If
                                                        Next
                                                    End If
                                                End If
                                            Catch ex As Exception
                                                ' Any failure while applying column 1 is swallowed,
                                                ' so the dependent stays created and named.
                                                Dim ErrorString As String = ""
                                            End Try
                                        End If
                                    End If

                                Next
                            End With
                        End If
                    End If
                Next
            End With
            Catch ex As Exception
                MyTran.RollBack()
                Throw
            End Try
            ' The progress display is reset and hidden before the commit.
            ProgressBottomLabel.Text = "Idle..."
            ProgressBarBottom.Value = 0
            ProgressBottomLabel.Visible = False
            ProgressBarBottom.Visible = False

            ' Commit makes all the views from this run permanent at once.
            MyTran.Commit()

            ' The view lists are reloaded so the new dependents appear, and the checkbox state is
            ' passed through.
            RefreshProjectViewsLists(ManageViewportLocationsCheckBox.Checked)
            ' The extra line appears only when at least one name clashed.
            If Not TotalDependentViewsNotCreated = "" Then
                MsgBox("Finished creating dependent views." & vbCrLf & vbCrLf & TotalDependentViewsNotCreated, MsgBoxStyle.ApplicationModal, "Create Dependent Views")
            Else
                MsgBox("Finished creating dependent views.", MsgBoxStyle.ApplicationModal, "Create Dependent Views")
            End If
        End If

    End Sub
End Class
