Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI.Selection

Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Path of the view and sheet template workbook; it is set from the first recent-template entry
    ''' and then shown in both template combo boxes.
    ''' </summary>
    Dim MyFilePath As String

    Private Sub CreateDependentsFromScopeBoxes()

        ' Selecting every row that holds a selected cell lets the loops below work on SelectedRows
        ' only.
        For Each cell As DataGridViewCell In SelectParentViewsDataGridView.SelectedCells ' This selects the whole row if some part of the row is selected
            SelectParentViewsDataGridView.Rows(cell.RowIndex).Selected = True
        Next

        Dim myWarning As String

        If SelectParentViewsDataGridView.SelectedRows.Count = 0 Then
            MsgBox("Select Parent Views", MsgBoxStyle.ApplicationModal + MsgBoxStyle.OkOnly, "Select Parent Views")
        Else

            myWarning = ""

            ' All duplicates and scope box assignments go into one transaction, so the whole batch
            ' commits together and is one undo step.
            Using CreateDependentViews As Transaction = New Transaction(MyDoc, "Create Dependent Views") 'Start a new transaction

            CreateDependentViews.Start()

            ProgressBottomLabel.Text = "Creating views.."
            ' The bar counts parent rows, not created views, so a row with five checked scope
            ' boxes still advances it by one.
            ProgressBarBottom.Maximum = SelectParentViewsDataGridView.SelectedRows.Count
            ProgressBarBottom.Value = 0
            ProgressBottomLabel.Visible = True
            ProgressBarBottom.Visible = True
            ProgressBottomLabel.Refresh()

            For Each row As DataGridViewRow In SelectParentViewsDataGridView.SelectedRows

                ProgressBarBottom.Value += 1
                ProgressBarBottom.Refresh()

                Dim MyID As ElementId
                Dim ParentView As View

                ' Column 4 holds the parent view's element id as text; a row with an empty id cell
                ' is skipped.
                If row.Cells(4).EditedFormattedValue = "" Then Continue For

                MyID = New ElementId(CInt(row.Cells(4).EditedFormattedValue))
                ParentView = MyDoc.GetElement(MyID)

                ' The id is used only when column 0 still holds the current name of the element it
                ' points to, so a grid that is out of date with the model creates nothing.
                If ParentView Is Nothing OrElse row.Cells(0).Value.ToString <> ParentView.Name Then Continue For

                For Each CheckedScopeBoxName As String In ProjectScopeBoxesCheckedListBox.CheckedItems

                    ' One dependent is made per checked scope box name, so two parent rows and
                    ' three checked boxes give six new views.
                    Dim newViewid As ElementId = ParentView.Duplicate(ViewDuplicateOption.AsDependent)
                    Dim newView As View = MyDoc.GetElement(newViewid)

                    Try
                        ' Dependent names join the parent and the scope box, for example "Level 1"
                        ' and "Zone A" give "Level 1 - Zone A". When Revit refuses the name, the
                        ' new view is deleted again and a warning is kept for the final message.
                        newView.Name = ParentView.Name & " - " & CheckedScopeBoxName
                    Catch ex As Exception
                        MyDoc.Delete(newView.Id)

                        myWarning = "Dependent view name already exists for some elements.  Duplicate views were not created."

                        Continue For
                    End Try

                    Try

                        ' The first scope box in the model whose name equals the checked item is
                        ' written into the new view's scope box parameter. If none matches or the
                        ' set fails, the error is swallowed and the dependent keeps the parent's
                        ' crop.
                        Dim MyPara As Parameter = newView.Parameter(BuiltInParameter.VIEWER_VOLUME_OF_INTEREST_CROP)
                        Dim myScopeBoxList As ICollection(Of Element) = ReturnElementCollectionFromCategory(BuiltInCategory.OST_VolumeOfInterest, MyDoc)

                        For Each element As Element In myScopeBoxList

                            If element.Name = CheckedScopeBoxName Then
                                MyPara.Set(element.Id)
                                Exit For
                            End If

                        Next
                    Catch ex As Exception
                    End Try

                Next

            Next

            ' The progress controls are hidden again before the commit, so they are gone even when
            ' no view was created.
            ProgressBottomLabel.Text = "Idle..."
            ProgressBarBottom.Value = 0
            ProgressBottomLabel.Visible = False
            ProgressBarBottom.Visible = False

            CreateDependentViews.Commit()
            End Using

            ' The view lists are rebuilt after the commit so they show the new dependents.
            RefreshProjectViewsLists(ManageViewportLocationsCheckBox.Checked)

            If myWarning <> "" Then
                MsgBox("Finished creating dependent views." & vbNewLine & vbNewLine & myWarning, MsgBoxStyle.ApplicationModal + MsgBoxStyle.OkOnly, "Create Dependent Views")
            Else
                MsgBox("Finished creating dependent views.", MsgBoxStyle.ApplicationModal + MsgBoxStyle.OkOnly, "Create Dependent Views")
            End If

        End If

    End Sub


    Private Sub RemoveDependentsButton_Click(sender As Object, e As EventArgs) Handles RemoveDependentsButton.Click

        For Each cell As DataGridViewCell In SelectParentViewsDataGridView.SelectedCells ' This selects the whole row if some part of the row is selected
            SelectParentViewsDataGridView.Rows(cell.RowIndex).Selected = True
        Next

        If SelectParentViewsDataGridView.SelectedRows.Count = 0 Then
            MsgBox("Select Parent Views", MsgBoxStyle.ApplicationModal + MsgBoxStyle.OkOnly, "Select Parent Views")
        Else

            ' This collects the views, from which plan views and their
            ' dependents are taken.
            Dim AllViews As ICollection(Of Element) = ReturnElementCollectionFromCategory(BuiltInCategory.OST_Views, MyDoc)

            Dim myDependentList As Generic.List(Of ElementId) = New System.Collections.Generic.List(Of ElementId)
            myDependentList.Clear()

            Dim RemoveDependentView As Transaction = New Transaction(MyDoc, "Remove Dependent Views") 'Start a new transaction

            RemoveDependentView.Start()

            For Each element As Element In AllViews

                Dim myView As View = TryCast(element, View)

                If myView Is Nothing Then Continue For
                ' Only floor, ceiling, area and engineering plans are treated as possible parents;
                ' every other view type and every template is skipped.
                If (myView.ViewType <> ViewType.FloorPlan And myView.ViewType <> ViewType.CeilingPlan And myView.ViewType <> ViewType.AreaPlan And myView.ViewType <> ViewType.EngineeringPlan) Then Continue For
                If myView.IsTemplate Then Continue For

                For Each row As DataGridViewRow In SelectParentViewsDataGridView.SelectedRows

                    ' Parents are matched by name to column 0 of the selected rows; after the
                    ' first matching row the inner loop stops, so each view adds its dependents
                    ' once.
                    If row.Cells(0).Value.ToString <> myView.Name Then Continue For

                    Try
                        Dim myDependentCollection As ICollection(Of ElementId) = myView.GetDependentViewIds
                        ' Ids are only gathered here and deleted in a separate pass after the scan
                        ' ends.
                        For Each dependents As ElementId In myDependentCollection
                            myDependentList.Add(dependents)
                        Next
                    Catch ex As Exception
                        Dim myWarning As String = ""
                    End Try

                    Exit For

                Next

            Next

            'Start delete process
            For Each id As ElementId In myDependentList
                ' Each delete is tried on its own, so one failure does not stop the rest. Every
                ' failure shows the same active-view message, once per failed id.
                Try
                    MyDoc.Delete(id)
                Catch ex As Exception
                    MsgBox("Cannot delete the active view", MsgBoxStyle.ApplicationModal + MsgBoxStyle.OkOnly, "Cannot Delete View")
                End Try
            Next

            'End delete process

            RemoveDependentView.Commit()

            RefreshProjectViewsLists(ManageViewportLocationsCheckBox.Checked)

            MsgBox("Finished Removing dependent views.", MsgBoxStyle.ApplicationModal + MsgBoxStyle.OkOnly, "Remove Dependent Views")

        End If

    End Sub


    ''' <summary>
    ''' Scope boxes named in the list are copied from the model picked in LinkedModelComboBox into
    ''' this document and then placed with the transform of the matching link instance.
    ''' </summary>
    Private Sub CopyScopeBoxesFromListOfNames(ListOfScopeBoxNames As List(Of String))

        Dim myLinkedDoc As Document = GetDocumentFromDocumentName(LinkedModelComboBox.Text)
        Dim LinkedDocScopeBoxList As ICollection(Of Element) = ReturnElementCollectionFromCategory(BuiltInCategory.OST_VolumeOfInterest, myLinkedDoc)
        Dim LocationPoint As XYZ = New XYZ(0, 0, 0)
        Dim angle As Double = 0
        Dim myTransform As Transform

        Dim collector As New FilteredElementCollector(MyDoc)
        ' The link instance is found by its link document (the same document, or for a workshared
        ' one the same worksharing central GUID); when reading that throws, the link titles are
        ' compared instead. The first match wins, so with several
        ' instances of one link only the first one's placement is used.
        Dim allLinks As IList(Of Element) = collector.OfCategory(BuiltInCategory.OST_RvtLinks).OfClass(GetType(RevitLinkInstance)).ToElements()
        For Each e1 As Element In allLinks
            Try
                Dim rvtLink As RevitLinkInstance = TryCast(e1, RevitLinkInstance)
                If rvtLink Is Nothing Then Continue For
                Dim linkDoc As Document = rvtLink.GetLinkDocument()
                If linkDoc IsNot Nothing Then
                    Try
                        If linkDoc.Equals(myLinkedDoc) OrElse (myLinkedDoc.IsWorkshared AndAlso linkDoc.WorksharingCentralGUID = myLinkedDoc.WorksharingCentralGUID) Then
                            myTransform = rvtLink.GetTotalTransform()
                            ' The rotation about Z is read from the link's X basis: a BasisX of
                            ' (0, 1, 0) gives Atan2(1, 0), a quarter turn of π/2.
                            angle = Math.Atan2(myTransform.BasisX.Y, myTransform.BasisX.X)
                            Exit For
                        End If
                    Catch ex As Exception
                        If linkDoc.Title = myLinkedDoc.Title Then
                            myTransform = rvtLink.GetTotalTransform()
                            angle = Math.Atan2(myTransform.BasisX.Y, myTransform.BasisX.X)
                            Exit For
                        End If
                    End Try
                End If
            Catch ex As Exception
            End Try
        Next

        If myTransform Is Nothing Then
            MsgBox("Unable to find the Linked Model in the current model", MsgBoxStyle.ApplicationModal + MsgBoxStyle.OkOnly, "Scope Box Copy From Link")
            Exit Sub
        End If

        Dim CurrentScopeBoxesTransaction As Transaction = New Transaction(MyDoc, "Scope Box Copy From Link")
        CurrentScopeBoxesTransaction.Start()

        Dim ElementId2CopyList As New List(Of ElementId)

        ' For each requested name the first scope box in the link with that name is taken; names
        ' without a match add nothing.
        For Each name As String In ListOfScopeBoxNames

            For Each element As Element In LinkedDocScopeBoxList
                If element.Name = name Then
                    ElementId2CopyList.Add(element.Id)
                    Exit For
                End If
            Next

        Next

        Dim myCopiedElement As ICollection(Of ElementId)
        Try
            ' With no transform passed, the copies land at the link's own coordinates, and the
            ' move and rotation below bring them into this model's placement.
            myCopiedElement = ElementTransformUtils.CopyElements(myLinkedDoc, ElementId2CopyList, MyDoc, Nothing, New CopyPasteOptions)
        Catch ex As Exception
            MsgBox("Unable to Copy Scope Boxes from Linked Model")
        End Try

        Try
            For Each pastedelement As ElementId In myCopiedElement
                Dim myCurrentElement = MyDoc.GetElement(pastedelement)
                Dim myPoint As XYZ = New XYZ(0, 0, 0)
                ' Mapping the origin through the transform gives the link's origin in host
                ' coordinates. For a link offset by (100, 50, 0), each copy moves by that vector
                ' and is then turned about the vertical line through (100, 50).
                myPoint = myTransform.OfPoint(myPoint)
                MoveAtoB(MyDoc, myCurrentElement, New XYZ(0, 0, 0), myPoint)
                Dim myOrigin As XYZ = myTransform.Origin
                ' A line from z = 0 to z = 1 gives a vertical axis, so the rotation stays in plan.
                Dim myAxis As Line = Line.CreateBound(New XYZ(myOrigin.X, myOrigin.Y, 0), New XYZ(myOrigin.X, myOrigin.Y, 1))
                ElementTransformUtils.RotateElement(MyDoc, pastedelement, myAxis, angle)
            Next
        Catch ex As Exception
            Dim mywarning As String = ""
        End Try

        CurrentScopeBoxesTransaction.Commit()

        ' The scope box lists are refreshed after the commit so the copies appear in the form.
        RefreshCurrentScopeBoxesLists()

    End Sub


    ''' <summary>
    ''' Moves an element by the vector from myPoint1 to myPoint2. Equal points leave it in place,
    ''' tags and conduits are never moved, wires are moved through their location curve, and any
    ''' other element is moved only when it is not pinned.
    ''' </summary>
    Public Function MoveAtoB(myDoc As Document, currentElement As Element, myPoint1 As XYZ, myPoint2 As XYZ) As Boolean

        Dim myStyle As ObjectSnapTypes
        myStyle = ObjectSnapTypes.Endpoints + ObjectSnapTypes.Midpoints + ObjectSnapTypes.Nearest + ObjectSnapTypes.WorkPlaneGrid + ObjectSnapTypes.Intersections + ObjectSnapTypes.Centers
        Dim myStartPoint As XYZ

        If myPoint1.IsAlmostEqualTo(myPoint2) Then
            Exit Function
        Else
        End If

        Dim TestTextNote As IndependentTag = TryCast(currentElement, IndependentTag)
        Dim TestWire As Electrical.Wire = TryCast(currentElement, Electrical.Wire)
        Dim TestConduit As Electrical.Conduit = TryCast(currentElement, Electrical.Conduit)

        If TestTextNote Is Nothing And TestConduit Is Nothing Then
            ' The move vector is the difference of the points; from (0, 0, 0) to (100, 50, 0) it
            ' is (100, 50, 0).
            myStartPoint = New XYZ(myPoint2.X - myPoint1.X, myPoint2.Y - myPoint1.Y, myPoint2.Z - myPoint1.Z)

            If TestWire Is Nothing Then
                If currentElement.Pinned = False Then
                    ElementTransformUtils.MoveElement(myDoc, currentElement.Id, myStartPoint)
                End If
            Else
                ' Wires take the move vector on their LocationCurve rather than through
                ' ElementTransformUtils.
                Dim currentLine As LocationCurve = TryCast(currentElement.Location, LocationCurve)
                currentLine.Move(myStartPoint)
            End If
        Else

        End If

    End Function

    ''' <summary>
    ''' When a linked parent view is entered in the grid, its dependent views are listed with how
    ''' each one is cropped.
    ''' </summary>
    Private Sub LinkedDependentViewsForReferenceDataGridView_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles LinkedDependentViewsForReferenceDataGridView.CellEnter
        If DoneInitializing = False Then Exit Sub
        ' Column 0 of the current row holds the parent view name, which is looked up in the linked
        ' document and not in MyDoc.
        Dim myViewName As String = LinkedDependentViewsForReferenceDataGridView.Rows(LinkedDependentViewsForReferenceDataGridView.CurrentCell.RowIndex).Cells(0).Value.ToString
        If LinkedModelComboBox.Text = "" Then Exit Sub
        Dim Linked2Doc As Document = GetDocumentFromDocumentName(LinkedModelComboBox.Text)
        Dim AllViews As ICollection(Of Element) = ReturnElementCollectionFromCategory(BuiltInCategory.OST_Views, Linked2Doc)

        ' The flag is lowered while the grid is cleared so handlers that watch DoneInitializing
        ' ignore the clearing.
        DoneInitializing = False
        DependentNamesDataGridView.Rows.Clear()
        DoneInitializing = True

        For Each element As Element In AllViews

            Dim myView As View = TryCast(element, View)

            If myView Is Nothing Then Continue For
            ' The same plan types and the same template check as the removal code decide which
            ' linked views can match.
            If (myView.ViewType <> ViewType.FloorPlan And myView.ViewType <> ViewType.CeilingPlan And myView.ViewType <> ViewType.AreaPlan And myView.ViewType <> ViewType.EngineeringPlan) Then Continue For
            If myView.IsTemplate Then Continue For

            Try

                If myView.Name = myViewName Then

                    Dim myCollection As ICollection(Of ElementId) = myView.GetDependentViewIds
                    Dim scopeBoxDescription As String = ""

                    For Each ss As ElementId In myCollection

                        Dim dependentView As Element = Linked2Doc.GetElement(ss)
                        Dim dependentName As String = dependentView.Name
                        Dim dependentScopeBox As View = TryCast(dependentView, View)

                        If dependentScopeBox IsNot Nothing Then

                            ' Each dependent's scope box parameter is read as an element id and
                            ' looked up in the linked document, and each step is checked for
                            ' Nothing before it is used.
                            Dim myPara As Parameter = CType(dependentScopeBox, Element).Parameter(BuiltInParameter.VIEWER_VOLUME_OF_INTEREST_CROP)

                            Dim ScopeBoxId As ElementId = Nothing
                            Dim ScopeBoxElement As Element = Nothing

                            If myPara IsNot Nothing Then ScopeBoxId = myPara.AsElementId
                            If ScopeBoxId IsNot Nothing Then ScopeBoxElement = Linked2Doc.GetElement(ScopeBoxId)

                            Dim ScopeBoxName As String = ""
                            If ScopeBoxElement IsNot Nothing Then ScopeBoxName = ScopeBoxElement.Name

                            If ScopeBoxName <> "" Then
                                scopeBoxDescription = "[Scope Box]:" & ScopeBoxName
                                ' A dependent name that contains its scope box name is shortened
                                ' to that name, so "Level 1 - Zone A" with scope box "Zone A" is
                                ' shown as "Zone A".
                                If dependentName.Contains(ScopeBoxName) Then dependentName = ScopeBoxName
                            Else
                                ' Without a scope box the view is labelled by whether a custom
                                ' crop shape is set on it, otherwise as using its crop region.
                                Dim crm As ViewCropRegionShapeManager = dependentScopeBox.GetCropRegionShapeManager
                                If crm.ShapeSet = True Then
                                    scopeBoxDescription = "[CustomCropShape]:" & dependentView.Name
                                Else
                                    scopeBoxDescription = "[CropRegionOfLink]:" & dependentView.Name
                                End If
                            End If
                        End If

                        DependentNamesDataGridView.Rows.Add(dependentName, scopeBoxDescription)

                    Next

                    ' A parent without dependents is listed itself, labelled by the same rules, so
                    ' the grid always shows at least one row for a matched view.
                    If myCollection.Count = 0 Then

                        Dim myViewName2 As String = myView.Name

                        Dim ScopeBoxParam As Parameter = myView.Parameter(BuiltInParameter.VIEWER_VOLUME_OF_INTEREST_CROP)

                        Dim ScopeBoxId As ElementId = Nothing
                        Dim ScopeBoxElement As Element = Nothing

                        If ScopeBoxParam IsNot Nothing Then ScopeBoxId = ScopeBoxParam.AsElementId
                        If ScopeBoxId IsNot Nothing Then ScopeBoxElement = Linked2Doc.GetElement(ScopeBoxId)

                        Dim ScopeBoxName As String = ""
                        If ScopeBoxElement IsNot Nothing Then ScopeBoxName = ScopeBoxElement.Name

                        If ScopeBoxName <> "" Then
                            scopeBoxDescription = "[Scope Box]:" & ScopeBoxName
                            If myViewName2.Contains(ScopeBoxName) Then myViewName2 = ScopeBoxName
                        Else
                            Dim crm As ViewCropRegionShapeManager = myView.GetCropRegionShapeManager
                            If crm.ShapeSet = True Then
                                scopeBoxDescription = "[CustomCropShape]:" & myView.Name
                            Else
                                scopeBoxDescription = "[CropRegionOfLink]:" & myView.Name
                            End If
                        End If

                        DependentNamesDataGridView.Rows.Add(myViewName2, scopeBoxDescription)

                    End If

                    ' Only the first view with the entered name is used.
                    Exit For

                End If
            Catch ex As Exception
                Dim message_3 = ""
            End Try

        Next

    End Sub

    Private Sub InitializeSheetAndViewTemplateGridsIfNotSet()
        ' The setup runs only while the template combo box is empty, so after the first call it
        ' does nothing.
        If SelectedTemplateTextBox.Text <> "" Then Exit Sub
        Dim listOfFileNames As List(Of String) = GetRecentTemplatesListFromIni()
        ' The first recent-template path becomes the working file, so the list from the ini must
        ' hold at least one entry.
        MyFilePath = listOfFileNames.Item(0)

        ' The embedded workbook is written to that path when the file does not exist, and also
        ' when the user's domain name equals the one checked, in which case an existing file is
        ' replaced.
        If (System.IO.File.Exists(MyFilePath) And Environment.UserDomainName.ToUpper <> "CORPDOMAIN") = False Then
            Try
                System.IO.File.WriteAllBytes(MyFilePath, My.Resources.View_And_Sheet_Creator_Data)
            Catch ex As Exception
                ' A message containing "cannot access" is treated as the workbook being open in
                ' another program; any other failure shows the full exception.
                If ex.Message.Contains("cannot access") Then
                    MsgBox("Excel File is in use: '" & MyFilePath & "'." & vbNewLine & vbNewLine & "Please close the current Excel file before overwriting it.", MsgBoxStyle.ApplicationModal, "File In Use")
                Else
                    MsgBox("Failed to create new Excel File: " & MyFilePath & " from template." & vbNewLine & "Error: " & ex.ToString)
                End If
            End Try
        End If

        ' Handlers stay blocked while the level mapper and template arrays are loaded and both
        ' combo boxes are filled from the same recent-file list.
        DoneInitializing = False
        SetupLevelMapper()
        SetTemplateArraysFromExcel(MyFilePath)
        DoneInitializing = False

        SelectedTemplateTextBox.Items.Clear()
        SelectedTemplateOnViewTabComboBox.Items.Clear()
        For Each item As String In listOfFileNames
            SelectedTemplateTextBox.Items.Add(item)
            SelectedTemplateOnViewTabComboBox.Items.Add(item)
        Next
        SelectedTemplateTextBox.Text = MyFilePath
        SelectedTemplateOnViewTabComboBox.Text = MyFilePath

        ' The flag is raised before the view and sheet lists are rebuilt, so change handlers take
        ' part in the refresh.
        DoneInitializing = True

        RefreshViewListFromModifiedTemplate()
        RefreshSheetListFromModifiedTemplate()

    End Sub

End Class
