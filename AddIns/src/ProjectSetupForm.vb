Imports Autodesk.Revit.DB
Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds both view grids from the model. It first refills the choice lists of the combo-box
    ''' columns. It then walks every view element once, reading name, scale, level, sheet, scope
    ''' box, phase, phase filter, viewport and title data into AllViewsToManage, and into the
    ''' parent-view grid for plan views that are not dependents. Last, it fills the manage grid from
    ''' that list through the search box. ComputeViewportLocations decides whether viewport label
    ''' length and offsets are read or shown as "&lt;not computed&gt;".
    ''' </summary>
    Private Sub RefreshProjectViewsLists(ComputeViewportLocations As Boolean)
        ' Paired with SetDataGridViewsBackToDynamic, which is the last step of this method.
        SetDataGridViewstoStaticTemprorarily()
        Dim catColl = MyDoc.Settings.Categories
        HaveAppliedChanges = False
        Dim ParentViewsToSelect As New List(Of String)
        ' Remembers the selected parent views by name (column 0) before the rows are cleared, so
        ' the same names can be selected again after the rebuild. A view with several selected
        ' cells is stored once.
        For Each mycell As DataGridViewCell In SelectParentViewsDataGridView.SelectedCells
            Dim ViewNameSelected As String = SelectParentViewsDataGridView.Rows(mycell.RowIndex).Cells(0).Value.ToString
            If ParentViewsToSelect.Contains(ViewNameSelected) = False Then
                ParentViewsToSelect.Add(ViewNameSelected)
            End If
        Next
        ' Returns element instances in the Views category only; the helper excludes ElementType
        ' objects.
        Dim allviews = ReturnElementCollectionFromCategory(BuiltInCategory.OST_Views, MyDoc)
        AllViewsToManage.Clear()
        ' DoneInitializing is held False until the rows are in, so that the grid's handlers take no value put in for
        ' an edit; the edit a new row opened before its values were in is dropped, not written back.
        DoneInitializing = False
        SelectParentViewsDataGridView.Rows.Clear()
        ManageViewsDataGridView.Rows.Clear()
        ManageViewsDiscardButton.BackColor = Nothing
        ManageViewsApplyChangesButton.BackColor = Nothing
        Dim tools As New GeneralTools
        ' Choice lists are rebuilt before any rows are added, so each cell value can find a
        ' matching item. The empty entry comes first, for views that have no scope box.
        Dim scopeboxcolumn As DataGridViewComboBoxColumn = TryCast(ManageViewsDataGridView.Columns("ManageViewsGridScopeBox"), DataGridViewComboBoxColumn)
        If scopeboxcolumn IsNot Nothing Then
            scopeboxcolumn.Items.Clear()
            scopeboxcolumn.Items.Add("")
            For Each sb As String In CurrentListOfScopeBoxes
                scopeboxcolumn.Items.Add(sb)
            Next
        End If
        Dim phasecolumn As DataGridViewComboBoxColumn = TryCast(ManageViewsDataGridView.Columns("ManageViewsGridPhase"), DataGridViewComboBoxColumn)
        If phasecolumn IsNot Nothing Then
            phasecolumn.Items.Clear()
            phasecolumn.Items.Add("")
            ' Phase names are added in collector order and are not sorted.
            Dim phasecoll As ICollection(Of Element) = ReturnElementCollectionFromCategory(BuiltInCategory.OST_Phases, MyDoc)
            For Each Phase In phasecoll
                phasecolumn.Items.Add(Phase.Name)
            Next
        End If
        Dim phasefiltercolumn As DataGridViewComboBoxColumn = TryCast(ManageViewsDataGridView.Columns("ManageViewsGridPhaseFilter"), DataGridViewComboBoxColumn)
        If phasefiltercolumn IsNot Nothing Then
            phasefiltercolumn.Items.Clear()
            phasefiltercolumn.Items.Add("")
            Dim phasefilterfcollecotr As New FilteredElementCollector(MyDoc)
            ' A class filter with inverse False keeps only PhaseFilter elements.
            Dim phasefilterfilter As New ElementClassFilter(GetType(PhaseFilter), False)
            Dim phasefiltercoll As ICollection(Of Element) = phasefilterfcollecotr.WherePasses(phasefilterfilter).ToElements
            For Each phasefilt In phasefiltercoll
                phasefiltercolumn.Items.Add(phasefilt.Name)
            Next
        End If
        Dim sheetnumcolumn As DataGridViewComboBoxColumn = TryCast(ManageViewsDataGridView.Columns("ManageViewsGridSheetNum"), DataGridViewComboBoxColumn)
        If sheetnumcolumn IsNot Nothing Then
            Dim sheetcollector As New FilteredElementCollector(MyDoc)
            Dim sheetfilter As New ElementClassFilter(GetType(ViewSheet), False)
            Dim sheetcoll As ICollection(Of Element) = sheetcollector.WherePasses(sheetfilter).ToElements
            Dim SheetNumberList As New List(Of String)
            For Each sheet In sheetcoll
                Dim sheetasviewsheeet As ViewSheet = TryCast(sheet, ViewSheet)
                If sheetasviewsheeet IsNot Nothing Then

                    ' Sheet choices carry the same suffix that view cells get. A sheet numbered
                    ' A101 whose SHEET_SCALE value reads X becomes "A101[Collection: X]"; a blank
                    ' or "<None>" value leaves the number as it is.
                    Dim FullSheetNumber As String = sheetasviewsheeet.SheetNumber
                    Dim param As Parameter = sheetasviewsheeet.Parameter(BuiltInParameter.SHEET_SCALE)
                    Dim stringvalue As String = param?.AsValueString
                    If stringvalue IsNot Nothing Then
                        If stringvalue.Trim <> "" And stringvalue.Trim <> "<None>" Then
                            FullSheetNumber &= "[Collection: " & stringvalue & "]"
                        End If
                    End If
                    SheetNumberList.Add(FullSheetNumber)
                End If
            Next
            ' The empty and "---" entries are added before sorting, so they take sorted places
            ' among the sheet numbers. Setting DataSource then makes this list the column's items.
            SheetNumberList.Add("")
            SheetNumberList.Add("---")
            SheetNumberList.Sort()
            sheetnumcolumn.DataSource = SheetNumberList
        End If
        Dim viewporttypecolumn As DataGridViewComboBoxColumn = TryCast(ManageViewsDataGridView.Columns("ManageViewsGridViewportType"), DataGridViewComboBoxColumn)
        If viewporttypecolumn IsNot Nothing Then
            Dim mycollector As New FilteredElementCollector(MyDoc)
            Dim viewportcol As IList(Of Element) = mycollector.OfClass(GetType(Viewport)).ToElements
            viewporttypecolumn.Items.Clear()
            viewporttypecolumn.Items.Add("")
            ' Valid types are read from the first viewport only, because of the Exit For. With no
            ' viewports in the model, the column offers only the empty entry.
            For Each vp As Viewport In viewportcol
                Dim ViewportTypeIDs As New List(Of ElementId)
                ViewportTypeIDs = vp.GetValidTypes
                For Each ID As ElementId In ViewportTypeIDs
                    Dim NMS As Element = MyDoc.GetElement(ID)
                    If NMS IsNot Nothing Then
                        viewporttypecolumn.Items.Add(NMS.Name)
                    End If
                Next
                Exit For
            Next
        End If
        ProgressBottomLabel.Text = "Gathering View Data.."
        ' One progress step per collected element, templates included, so the bar reaches Maximum
        ' unless the user cancels.
        ProgressBarBottom.Maximum = allviews.Count
        ProgressBottomLabel.Visible = True
        ProgressBarBottom.Visible = True
        ProgressBottomLabel.Refresh()
        ProgressCancelButton.Visible = True
        ProgressBarBottom.Value = 0
        Dim SkipViewportLinetypeGathering As Boolean = False
        'Quickly Get sheet viewports in this case.
        Dim sheetvps As New FilteredElementCollector(MyDoc)
        ' Viewports are collected once here and handed to GetSheetForView for every view, rather
        ' than queried again for each view.
        Dim sheetvpscol As IList(Of Element) = sheetvps.OfClass(GetType(Viewport)).ToElements
        For Each myview As Element In allviews
            ProgressBarBottom.Value += 1
            If ProgressBarBottom.Value Mod 5 = 0 Then
                ProgressBarBottom.Refresh()
            End If
            ' Pumps the message loop every 100 elements, or every 10 when the viewport-locations
            ' box is checked, so pending UI events such as a Cancel click run before HasCancelled
            ' is tested. With 250 views and the box unchecked, DoEvents runs at 100 and 200.
            Dim breakamt = 100
            If Me.ManageViewportLocationsCheckBox.Checked = True Then
                breakamt = 10
            End If
            If ProgressBarBottom.Value Mod breakamt = 0 Then
                Application.DoEvents()
            End If
            ' On cancel the loop stops, and the grids below are filled with only the views read so
            ' far.
            If HasCancelled Then
                MsgBox("User Cancelled.", MsgBoxStyle.ApplicationModal, "User Cancelled")
                ProgressCancelButton.Visible = False
                Exit For
            End If
            Dim myelev As View = TryCast(myview, View)
            If myelev IsNot Nothing Then
                ' Templates are skipped entirely and appear in neither grid nor AllViewsToManage.
                If myelev.IsTemplate Then Continue For
                ' Any exception in this block drops the current view from both grids, and the loop
                ' moves on to the next element.
                Try
                    Dim ViewName As String = myview.Name
                    Dim Scale As String = myelev.Scale
                    Dim Level As String = ""
                    ' Views without a readable associated level keep an empty Level.
                    Try
                        If myelev.GenLevel IsNot Nothing Then Level = myelev.GenLevel.Name
                    Catch ex As Exception
                        Dim MyError As String = ""
                    End Try
                    Dim SheetNumber As String = ""
                    ' SheetNumber stays empty when the view has no such parameter.
                    Dim ASheetNum As Parameter = myelev.Parameter(BuiltInParameter.VIEWPORT_SHEET_NUMBER)
                    If ASheetNum IsNot Nothing Then
                        SheetNumber = ASheetNum.AsString
                    End If
                    Dim ScopeBox As String = ""
                    ' Scope box, phase and phase filter are each read as an element id and
                    ' resolved to that element's name. A missing parameter or element leaves an
                    ' empty string.
                    Dim ScopeBoxParam As Parameter = myelev.Parameter(BuiltInParameter.VIEWER_VOLUME_OF_INTEREST_CROP)
                    Dim ScopeBoxID As ElementId = Nothing
                    If ScopeBoxParam IsNot Nothing Then
                        ScopeBoxID = ScopeBoxParam.AsElementId
                    End If
                    Dim ScopeBoxElement As Element = Nothing
                    If ScopeBoxID IsNot Nothing Then
                        ScopeBoxElement = MyDoc.GetElement(ScopeBoxID)
                    End If
                    If ScopeBoxElement IsNot Nothing Then ScopeBox = ScopeBoxElement.Name
                    Dim Viewtype As String = ""
                    Viewtype = myelev.ViewType.ToString
                    Dim Phase As String = ""
                    Dim ASphase As Parameter = myelev.Parameter(BuiltInParameter.VIEW_PHASE)
                    Dim asP As ElementId = Nothing
                    If ASphase IsNot Nothing Then
                        asP = ASphase.AsElementId
                    End If
                    Dim PhaseElem As Element = Nothing
                    If asP IsNot Nothing Then
                        PhaseElem = MyDoc.GetElement(asP)
                    End If
                    If PhaseElem IsNot Nothing Then Phase = PhaseElem.Name
                    Dim PhaseFilter As String = ""
                    Dim ASphasef As Parameter = myelev.Parameter(BuiltInParameter.PHASE_FILTER)
                    Dim asPF As ElementId = Nothing
                    If ASphasef IsNot Nothing Then
                        asPF = ASphasef.AsElementId
                    End If
                    Dim PhaseFilterelem As Element = Nothing
                    If asPF IsNot Nothing Then
                        PhaseFilterelem = MyDoc.GetElement(asPF)
                    End If
                    If PhaseFilterelem IsNot Nothing Then PhaseFilter = PhaseFilterelem.Name

                    Dim ViewportAnchor As String = ""
                    Dim X As String = ""
                    Dim Y As String = ""
                    Dim ViewportType As String = ""
                    Dim ViewTitleLineLengthString As String = ""
                    Dim ViewTitleOffsetXString As String = ""
                    Dim ViewTitleOffsetYString As String = ""


                    'If this is a normal view, and its on a sheet, get location of the view on the sheet...
                    If SheetNumber <> "" And SheetNumber <> "---" Then
                        ' Placement data is read only for views whose sheet number is neither
                        ' empty nor "---".
                        Dim SheetForView As ViewSheet = Nothing
                        Dim PrimaryViewID As ElementId = myelev.GetPrimaryViewId
                        Dim Noelement As New ElementId(-1)
                        Dim DummyTransActionJustToCheckViewportAnnotationsApplied As New Transaction(MyDoc, "Viewport Annotations Settings")
                        Dim Reset As Boolean = True
                        Dim idOfdummy As ElementId = Nothing
                        If ComputeViewportLocations Then
                        End If

                        ' GetSheetForView searches the prefetched viewport list. When it finds no
                        ' sheet, the placement fields stay empty and the sheet number gets no
                        ' suffix.
                        SheetForView = GetSheetForView(MyDoc, sheetvpscol, myelev.Id)
                        If SheetForView IsNot Nothing Then
                            Dim stringvalue As String = Nothing
                            ' Suffixes the view's sheet number the same way as the column choices,
                            ' so the cell value matches an item in the sheet-number list.
                            Dim ASheetNumParam As Parameter = SheetForView.Parameter(BuiltInParameter.SHEET_SCALE)
                            stringvalue = ASheetNumParam?.AsValueString

                            If stringvalue IsNot Nothing Then
                                If stringvalue.Trim <> "" And stringvalue.Trim <> "<None>" Then
                                    SheetNumber &= "[Collection: " & stringvalue & "]"
                                End If
                            End If
                            ' Scans the sheet's viewports for the one showing this view; the first
                            ' match ends the scan.
                            Dim viewports = SheetForView.GetAllViewports
                            For Each VPON In viewports
                                Dim ViewPortsOnIt = TryCast((MyDoc.GetElement(VPON)), Viewport)

                                If ViewPortsOnIt.ViewId = myelev.Id Then
                                    Try

                                        ' An error in this block keeps whatever placement fields
                                        ' were already read, and the view is still recorded.
                                        Dim TypeId As Element = MyDoc.GetElement(ViewPortsOnIt.GetTypeId)
                                        If TypeId IsNot Nothing Then ViewportType = TypeId.Name

                                        ' X and Y come from view parameters read as doubles in
                                        ' feet and converted with ConvertFeetToProjectUnits. The
                                        ' anchor text comes from the parameter's display string.
                                        Dim ViewportAnchorParam As Parameter = myelev.Parameter(BuiltInParameter.VIEWPORT_ATTACHED_ANCHOR_VIEW)

                                        If ViewportAnchorParam IsNot Nothing Then
                                            X = ConvertFeetToProjectUnits(ViewportAnchorParam.AsDouble).ToString
                                        End If
                                        Dim ViewportAnchorParam2 As Parameter = myelev.Parameter(BuiltInParameter.VIEWPORT_ATTACHED_TO_VIEW)

                                        If ViewportAnchorParam2 IsNot Nothing Then
                                            ViewportAnchor = ViewportAnchorParam2.AsValueString
                                        End If
                                        Dim ViewportAnchorPointY = myelev.Parameter(BuiltInParameter.VIEWPORT_ATTACHED_ANCHOR_DETAIL_NUM)
                                        If ViewportAnchorPointY IsNot Nothing Then
                                            Y = ConvertFeetToProjectUnits(ViewportAnchorPointY.AsDouble).ToString
                                        End If
                                        ' Label line length and offsets are read only when the
                                        ' caller asks for viewport locations; otherwise the
                                        ' placeholder text marks them as skipped.
                                        If ComputeViewportLocations Then
                                            ViewTitleLineLengthString = ViewPortsOnIt.LabelLineLength
                                            ViewTitleOffsetXString = ViewPortsOnIt.LabelOffset.X
                                            ViewTitleOffsetYString = ViewPortsOnIt.LabelOffset.Y
                                        Else
                                            ViewTitleLineLengthString = "<not computed>"
                                            ViewTitleOffsetXString = "<not computed>"
                                            ViewTitleOffsetYString = "<not computed>"
                                        End If
                                    Catch ex As Exception
                                        Dim myerr As String = ""
                                    End Try

                                    Exit For
                                End If
                            Next
                        End If
                    End If
                    Dim Title As String = ""
                    ' Title is the VIEW_DESCRIPTION string, and stays empty when the parameter is
                    ' missing.
                    Dim CurrentTitleParam As Parameter = myelev.Parameter(BuiltInParameter.VIEW_DESCRIPTION)
                    If CurrentTitleParam IsNot Nothing Then Title = CurrentTitleParam.AsString
                    ' Every non-template view read without error is recorded here, before the
                    ' plan-type check below, so non-plan views still reach the manage grid.
                    Dim AccessToAllViewInfo As New ViewInfoToManage
                    AccessToAllViewInfo.ID = myview.Id.ToString
                    AccessToAllViewInfo.Name = ViewName
                    AccessToAllViewInfo.SheetNum = SheetNumber
                    AccessToAllViewInfo.ScopeBox = ScopeBox
                    AccessToAllViewInfo.Scale = Scale
                    AccessToAllViewInfo.Level = Level
                    AccessToAllViewInfo.ViewType = Viewtype
                    AccessToAllViewInfo.Phase = Phase
                    AccessToAllViewInfo.PhaseFilter = PhaseFilter
                    AccessToAllViewInfo.Anchor = ViewportAnchor
                    AccessToAllViewInfo.X = X
                    AccessToAllViewInfo.Y = Y
                    AccessToAllViewInfo.Title = Title
                    AccessToAllViewInfo.ViewportType = ViewportType
                    AccessToAllViewInfo.ViewTitleLineLength = ViewTitleLineLengthString
                    AccessToAllViewInfo.ViewTitleOffsetX = ViewTitleOffsetXString
                    AccessToAllViewInfo.ViewTitleOffsetY = ViewTitleOffsetYString
                    AllViewsToManage.Add(AccessToAllViewInfo)
                    ' Only floor, engineering, ceiling and area plans go on to the parent-view
                    ' grid.
                    If myelev.ViewType <> Autodesk.Revit.DB.ViewType.FloorPlan And myelev.ViewType <> Autodesk.Revit.DB.ViewType.EngineeringPlan And myelev.ViewType <> Autodesk.Revit.DB.ViewType.CeilingPlan And myelev.ViewType <> Autodesk.Revit.DB.ViewType.AreaPlan Then Continue For
                    ' Stored as the text "True" or "False"; an error while reading dependents
                    ' leaves "False".
                    Dim HasDependents As String = "False"
                    Try
                        Dim dependents = myelev.GetDependentViewIds
                        If dependents IsNot Nothing Then
                            If dependents.Count > 0 Then HasDependents = "True"
                        End If
                    Catch ex As Exception

                    End Try
                    Dim CategoryParam As Parameter = myelev.Parameter(BuiltInParameter.VIEW_FAMILY)
                    Dim Category As String = ""
                    If CategoryParam IsNot Nothing Then Category = CategoryParam.AsString
                    ' Views whose family text contains "dependent on" in any case are left out.
                    ' The search text matches anywhere in the name, ignoring case.
                    If Not Category.ToLower.Contains("dependent on") Then
                        If (ViewName.ToLower.Contains(DependentViewsSearchTextBox.Text.ToLower) Or DependentViewsSearchTextBox.Text = "") Then
                            SelectParentViewsDataGridView.Rows.Add(New Object() {ViewName, Scale, Level, HasDependents, myview.Id})
                        End If
                    End If
                Catch ex As Exception
                    Dim AMessage As String = ""
                End Try

            End If
        Next
        ' After the loop, the progress controls are hidden and HasCancelled is cleared, so the
        ' next refresh starts uncancelled.
        ProgressBottomLabel.Text = "Finishing..."
        ProgressBarBottom.Value = 0
        ProgressBottomLabel.Visible = False
        ProgressBarBottom.Visible = False
        HasCancelled = False
        ProgressCancelButton.Visible = False
        ' Rows take the ID first, then the name, then the other fields in this fixed order, which
        ' must match the grid's column order.
        For Each myview As ViewInfoToManage In AllViewsToManage
            If (myview.Name.ToLower.Contains(ManageViewsSearchTextBox.Text.ToLower) Or ManageViewsSearchTextBox.Text = "") Then
                ManageViewsDataGridView.Rows.Add(New Object() {myview.ID, myview.Name, myview.SheetNum, myview.ScopeBox, myview.Scale, myview.Level, myview.ViewType, myview.Phase, myview.PhaseFilter, myview.Anchor, myview.X, myview.Y, myview.Title, myview.ViewportType, myview.ViewTitleLineLength, myview.ViewTitleOffsetX, myview.ViewTitleOffsetY})
            End If
        Next
        ManageViewsDataGridView.CancelEdit()
        DoneInitializing = True
        ' Restores the selection saved at the start; rows whose names were not saved are
        ' explicitly deselected.
        For Each ROW As DataGridViewRow In SelectParentViewsDataGridView.Rows
            If ParentViewsToSelect.Contains(ROW.Cells(0).Value.ToString) Then
                ROW.Selected = True
            Else
                ROW.Selected = False
            End If
        Next
        SelectParentViewsDataGridView.Sort(SelectParentViewsDataGridView.Columns.Item(0), System.ComponentModel.ListSortDirection.Ascending)
        SelectParentViewsDataGridView.Refresh()
        ' Sorted on column 1, the view name, because column 0 holds the id.
        ManageViewsDataGridView.Sort(ManageViewsDataGridView.Columns.Item(1), System.ComponentModel.ListSortDirection.Ascending)
        ManageViewsDataGridView.Refresh()
        SetDataGridViewsBackToDynamic()
    End Sub
    ''' <summary>
    ''' Reads the model's display unit for length and multiplies the input by that unit's factor; in
    ''' a millimetre model, 0.5 becomes 152.4. Units not listed return the input unchanged.
    ''' </summary>
    Private Function ConvertFeetToProjectUnits(FeetInput As Double) As Double
        Dim units = MyDoc.GetUnits
        Dim myformatoptions As FormatOptions = units.GetFormatOptions(SpecTypeId.Length)
        Dim projectunits As ForgeTypeId = myformatoptions.GetUnitTypeId
        If projectunits = UnitTypeId.Millimeters Then
            Return FeetInput * 304.8
        ElseIf projectunits = UnitTypeId.Centimeters Then
            Return FeetInput * 30.48
        ElseIf projectunits = UnitTypeId.Decimeters Then
            Return FeetInput * 3.048
        ElseIf projectunits = UnitTypeId.Meters Then
            Return FeetInput * 0.3048
        ElseIf projectunits = UnitTypeId.MetersCentimeters Then
            Return FeetInput * 0.3048
        ElseIf projectunits = UnitTypeId.Feet Then
            Return FeetInput
        ElseIf projectunits = UnitTypeId.FeetFractionalInches Then
            Return FeetInput * 1
        ElseIf projectunits = UnitTypeId.FractionalInches Then
            Return FeetInput * 12
        ElseIf projectunits = UnitTypeId.Inches Then
            Return FeetInput * 12
        Else
            Return FeetInput
        End If

    End Function
    ''' <summary>
    ''' Divides by the same factors that ConvertFeetToProjectUnits multiplies by, so 152.4 in a
    ''' millimetre model gives 0.5. Units not listed return the input unchanged.
    ''' </summary>
    Private Function ConvertProjectUnitsToFeet(FeetInput As Double) As Double
        Dim units = MyDoc.GetUnits
        Dim myformatoptions As FormatOptions = units.GetFormatOptions(SpecTypeId.Length)
        Dim projectunits As ForgeTypeId = myformatoptions.GetUnitTypeId
        If projectunits = UnitTypeId.Millimeters Then
            Return FeetInput / 304.8
        ElseIf projectunits = UnitTypeId.Centimeters Then
            Return FeetInput / 30.48
        ElseIf projectunits = UnitTypeId.Decimeters Then
            Return FeetInput / 3.048
        ElseIf projectunits = UnitTypeId.Meters Then
            Return FeetInput / 0.3048
        ElseIf projectunits = UnitTypeId.MetersCentimeters Then
            Return FeetInput / 0.3048
        ElseIf projectunits = UnitTypeId.Feet Then
            Return FeetInput
        ElseIf projectunits = UnitTypeId.FeetFractionalInches Then
            Return FeetInput * 1
        ElseIf projectunits = UnitTypeId.FractionalInches Then
            Return FeetInput / 12
        ElseIf projectunits = UnitTypeId.Inches Then
            Return FeetInput / 12
        Else
            Return FeetInput
        End If
    End Function
    ''' <summary>
    ''' Fills the linked-model combo with each linked document's central name.
    ''' RefreshLinkedScopeBoxesLists later turns the chosen text back into a document through
    ''' GetDocumentFromDocumentName, so both helpers must agree on the name.
    ''' </summary>
    Private Sub RefreshLinkedDocumentLists()
        Dim linkeddocs = GetLinkedDocuments(MyDoc)
        LinkedModelComboBox.Items.Clear()
        For Each linkeddoc As Document In linkeddocs
            LinkedModelComboBox.Items.Add(GetDocCentralName(linkeddoc))
        Next
    End Sub
    Private Sub RefreshLinkedScopeBoxesLists()
        ' Nothing is cleared or loaded until a linked model has been chosen.
        If LinkedModelComboBox.Text = "" Then Exit Sub
        Dim linkedDoc As Document = GetDocumentFromDocumentName(LinkedModelComboBox.Text)
        Dim linkedScopeBoxColl As ICollection(Of Element) = ReturnElementCollectionFromCategory(BuiltInCategory.OST_VolumeOfInterest, linkedDoc)
        ScopeBoxesInLinkCheckedListBox.Items.Clear()
        For Each scopebox In linkedScopeBoxColl
            ' A scope box whose name cannot be read is skipped without stopping the list.
            Try
                ScopeBoxesInLinkCheckedListBox.Items.Add(scopebox.Name)
            Catch ex As Exception
                Dim mytest As String = ""
            End Try

        Next

    End Sub
    ''' <summary>
    ''' Reloads the model's scope boxes into the scope-box grid, the project checked list and
    ''' CurrentListOfScopeBoxes, then rebuilds the manage grid's scope-box choices to match. Only
    ''' the grid is sorted; the other two keep collector order.
    ''' </summary>
    Private Sub RefreshCurrentScopeBoxesLists()
        Dim currentDoc As Document = MyDoc
        Dim currentDocScopBoxes As ICollection(Of Element) = ReturnElementCollectionFromCategory(BuiltInCategory.OST_VolumeOfInterest, currentDoc)
        DoneInitializing = False
        ScopeBoxDataGrid.Rows.Clear()
        DoneInitializing = True
        ProjectScopeBoxesCheckedListBox.Items.Clear()
        CurrentListOfScopeBoxes.Clear()
        For Each scopebox In currentDocScopBoxes
            ' The second column starts empty for each scope box.
            ScopeBoxDataGrid.Rows.Add(New Object() {scopebox.Name, ""})
            ProjectScopeBoxesCheckedListBox.Items.Add(scopebox.Name)
            CurrentListOfScopeBoxes.Add(scopebox.Name)
        Next
        ScopeBoxDataGrid.Sort(ScopeBoxDataGrid.Columns.Item(0), System.ComponentModel.ListSortDirection.Ascending)
        ScopeBoxDataGrid.Refresh()
        'ScopeBox List has changed, now lets update the ManageViews DataGrid...
        Dim mycolumn As DataGridViewComboBoxColumn = TryCast(ManageViewsDataGridView.Columns("ManageViewsGridScopeBox"), DataGridViewComboBoxColumn)
        If mycolumn IsNot Nothing Then
            mycolumn.Items.Clear()
            mycolumn.Items.Add("")
            For Each sb As String In CurrentListOfScopeBoxes
                mycolumn.Items.Add(sb)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Returns element instances of the given category. The class filter with inverse True drops
    ''' ElementType objects, so types never appear in the result.
    ''' </summary>
    Private Function ReturnElementCollectionFromCategory(ByVal CurrentCategory As BuiltInCategory, CurrentDocument As Document) As ICollection(Of Element)
        Dim scopeboxCollector As New FilteredElementCollector(CurrentDocument)
        Dim scopeboxCoateogryFilter As New ElementCategoryFilter(CurrentCategory)
        Dim typeFilter As New ElementClassFilter(GetType(ElementType), True)
        Dim andFilter As New LogicalAndFilter(scopeboxCoateogryFilter, typeFilter)
        Return scopeboxCollector.WherePasses(andFilter).ToElements
    End Function
End Class
