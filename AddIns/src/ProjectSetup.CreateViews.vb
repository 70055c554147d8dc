Imports Autodesk.Revit.DB

Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilt from the grid on every run of CreateViewsFromLists, so rows from an earlier run are
    ''' never carried over.
    ''' </summary>
    Private NewViewsToCreate As IList(Of ViewInfoToCreate)

    Private Sub CreateViewsFromLists()

        ' One transaction wraps the whole batch: every view, template, parameter change and
        ' viewport made here is committed together at the end, or all undone by the level check's
        ' rollback.
        Dim CurrentTransaction As New Transaction(MyDoc, "Create Views")
        CurrentTransaction.Start()

        Try

            'FIRST: LOAD FROM DATAGRIDVIEW TO LIST
            NewViewsToCreate = New List(Of ViewInfoToCreate)

            Dim CurrentViewNum As Integer = 0

            Try
                ' If the grid holds only the blank new-row, the upper bound is -1 and nothing is
                ' loaded, so the rest of the run works on an empty list.
                For i = 0 To ViewsToCreateDataGrid.Rows.Count() - 2 '-2 to account for the last row, which is blank
                    Dim CurrentView As ViewInfoToCreate
                    ' Cells are read by column position (0 name, 1 level, 2 sub-discipline, 3–6
                    ' templates, 7 view type, 8 sheet), so reordering the grid's columns changes
                    ' which field each value lands in.
                    CurrentView.Name = ViewsToCreateDataGrid.Rows(i).Cells(0).Value
                    CurrentView.LevelName = ViewsToCreateDataGrid.Rows(i).Cells(1).Value
                    CurrentView.SubDisciplineOverride = ViewsToCreateDataGrid.Rows(i).Cells(2).Value
                    CurrentView.ViewTemplateName1 = ViewsToCreateDataGrid.Rows(i).Cells(3).Value
                    CurrentView.ViewTemplateName2 = ViewsToCreateDataGrid.Rows(i).Cells(4).Value
                    CurrentView.ViewTemplateName3 = ViewsToCreateDataGrid.Rows(i).Cells(5).Value
                    CurrentView.ViewTemplateName4 = ViewsToCreateDataGrid.Rows(i).Cells(6).Value
                    CurrentView.ViewType = ViewsToCreateDataGrid.Rows(i).Cells(7).Value
                    CurrentView.PlaceOnSheetNum = ViewsToCreateDataGrid.Rows(i).Cells(8).Value
                    NewViewsToCreate.Add(CurrentView)
                Next
            Catch ex As Exception
                ' A failure while reading a row only shows its message; rows already added stay in
                ' the list and view creation still goes ahead with them.
                MsgBox(ex.Message)
            End Try

            Dim CancelFlag As Boolean = False
            Dim CancelString As String = ""

            ProgressBarBottom.Value = 0
            ProgressBottomLabel.Text = "Creating Views ..."
            ' The bar's maximum is the row count, and each row is meant to advance it by one,
            ' either on success or on each of the rename-failure paths below.
            ProgressBarBottom.Maximum = NewViewsToCreate.Count
            ProgressBottomLabel.Visible = True
            ProgressBarBottom.Visible = True
            ProgressBottomLabel.Refresh()
            ProgressBarBottom.Refresh()

            For i = 0 To NewViewsToCreate.Count - 1
                Try

                    Dim ViewName As String = NewViewsToCreate(i).Name
                    Dim LevelName As String = NewViewsToCreate(i).LevelName
                    Dim TemplateName1 As String = NewViewsToCreate(i).ViewTemplateName1
                    Dim TemplateName2 As String = NewViewsToCreate(i).ViewTemplateName2
                    Dim TemplateName3 As String = NewViewsToCreate(i).ViewTemplateName3
                    Dim TemplateName4 As String = NewViewsToCreate(i).ViewTemplateName4
                    Dim SubDiscipline As String = NewViewsToCreate(i).SubDisciplineOverride
                    Dim PlaceOnSheetNum As String = NewViewsToCreate(i).PlaceOnSheetNum

                    Dim LevelFilterCollector As New FilteredElementCollector(MyDoc)
                    Dim LevelCollector As New FilteredElementCollector(MyDoc)
                    Dim LevelCategoryFilter As New ElementCategoryFilter(BuiltInCategory.OST_Levels)
                    ' Every level in the model is collected again for each row; the match below is
                    ' case-insensitive, so "level 1" finds "Level 1".
                    Dim LevelElements As ICollection(Of Element) = LevelCollector.WherePasses(LevelCategoryFilter).ToElements

                    Dim FoundLevel As Level = Nothing
                    For Each CurrentElement As Element In LevelElements
                        If TypeOf CurrentElement Is Level Then
                            Dim CurrentLevel As Level = TryCast(CurrentElement, Level)
                            If UCase(CurrentLevel.Name) = UCase(LevelName) Then
                                FoundLevel = CurrentLevel
                                Exit For
                            End If
                        End If
                    Next

                    ' Drafting views need no level, so only other view types trigger this. A
                    ' missing level rolls back the whole transaction, undoing views made for
                    ' earlier rows, and leaves before the commit and the progress reset at the end
                    ' of this method.
                    If FoundLevel Is Nothing And NewViewsToCreate(i).ViewType <> "Drafting" Then
                        MsgBox("You have some views that are scheduled to be created on a level called '" & LevelName & "'.  This level name cannot be found in your current project.  Check that your View List levels match existing level names and run the tool again.")
                        CurrentTransaction.RollBack()
                        Exit Sub
                    End If

                    'CHECK HERE: DOES VIEW TYPE EXIST?
                    Dim FoundViewFamilyType As ViewFamilyType = Nothing
                    ' The first view family type whose family fits the row's ViewType is taken.
                    ' "Ceiling", "Drafting", "Area" and "Structural" map to their families; any
                    ' other text, including blank, falls through to the first floor-plan type. If
                    ' the model has no matching type, FoundViewFamilyType stays Nothing and the
                    ' create call below throws, so the row is listed as not created.
                    Dim FilterCollector As New FilteredElementCollector(MyDoc)
                    Dim ViewFamilyTypeCollector As ICollection(Of Element) = FilterCollector.OfClass(GetType(ViewFamilyType)).ToElements
                    For Each CurrentElement As Element In ViewFamilyTypeCollector
                        Dim CurrentViewFamilyType As ViewFamilyType = TryCast(CurrentElement, ViewFamilyType)
                        If CurrentViewFamilyType IsNot Nothing Then
                            If CurrentViewFamilyType.ViewFamily = ViewFamily.CeilingPlan And NewViewsToCreate(i).ViewType = "Ceiling" Then
                                FoundViewFamilyType = CurrentViewFamilyType
                                Exit For
                            End If
                            If CurrentViewFamilyType.ViewFamily = ViewFamily.Drafting And NewViewsToCreate(i).ViewType = "Drafting" Then
                                FoundViewFamilyType = CurrentViewFamilyType
                                Exit For
                            End If
                            If CurrentViewFamilyType.ViewFamily = ViewFamily.AreaPlan And NewViewsToCreate(i).ViewType = "Area" Then
                                FoundViewFamilyType = CurrentViewFamilyType
                                Exit For
                            End If
                            If CurrentViewFamilyType.ViewFamily = ViewFamily.StructuralPlan And NewViewsToCreate(i).ViewType = "Structural" Then
                                FoundViewFamilyType = CurrentViewFamilyType
                                Exit For
                            End If
                            If CurrentViewFamilyType.ViewFamily = ViewFamily.FloorPlan And NewViewsToCreate(i).ViewType <> "Drafting" And NewViewsToCreate(i).ViewType <> "Ceiling" And NewViewsToCreate(i).ViewType <> "Area" And NewViewsToCreate(i).ViewType <> "Structural" Then
                                FoundViewFamilyType = CurrentViewFamilyType
                                Exit For
                            End If
                        End If
                    Next

                    'CREATE THE VIEW
                    Try
                        Dim NewView As View
                        If NewViewsToCreate(i).ViewType = "Drafting" Then
                            ' A new drafting view is created first and renamed afterwards, so a
                            ' duplicate name shows up as an exception on the rename, not on the
                            ' create.
                            NewView = ViewDrafting.Create(MyDoc, FoundViewFamilyType.Id)
                            Try
                                ' If creating a drafting view, throws error if name already exists
                                NewView.Name = ViewName
                            Catch ex As Exception
                                ' The half-made view is deleted so no view with a default name is
                                ' left behind. Progress is advanced here because Continue For
                                ' skips the increment at the bottom of the loop.
                                MyDoc.Delete(NewView.Id)
                                CancelFlag = True
                                CancelString = CancelString & vbCrLf & NewViewsToCreate(i).Name
                                ProgressBarBottom.Value = ProgressBarBottom.Value + 1
                                ProgressBarBottom.Refresh()
                                Continue For
                            End Try
                        Else
                            ' FoundLevel is not Nothing here, because the level check above has
                            ' already left the method for any non-drafting row without one.
                            NewView = ViewPlan.Create(MyDoc, FoundViewFamilyType.Id, FoundLevel.Id)
                            Try
                                ' If creating a plan view, throws error if name already exists
                                NewView.Name = ViewName
                            Catch ex As Exception
                                MyDoc.Delete(NewView.Id)
                                CancelFlag = True
                                CancelString = CancelString & vbCrLf & NewViewsToCreate(i).Name
                                ProgressBarBottom.Value = ProgressBarBottom.Value + 1
                                ProgressBarBottom.Refresh()
                                Continue For
                            End Try
                        End If

                        'DEAL WITH CASE WHERE NEW VIEWS ARE DEPENDENT ON TEMPLATE WAS CHECKED
                        Dim RestoreDependentOnTemplate As Boolean = False
                        ' An integer parameter is read from the new view's type element, not from
                        ' the view. When it is 1 and writable, it is set to 0 on the type, the
                        ' view just made is deleted and recreated under that setting, and
                        ' RestoreDependentOnTemplate records that the type must be set back to 1 further down.
                        Dim DependentOnTemplateParameter As Parameter = MyDoc.GetElement(NewView.GetTypeId).Parameter(BuiltInParameter.ASSIGN_TEMPLATE_ON_VIEW_CREATION)
                        If DependentOnTemplateParameter IsNot Nothing Then
                            If DependentOnTemplateParameter.AsInteger = 1 Then
                                If DependentOnTemplateParameter.IsReadOnly = False Then
                                    RestoreDependentOnTemplate = True
                                    DependentOnTemplateParameter.Set(0)
                                    ' The recreate path repeats the same create-then-rename steps,
                                    ' with the same delete-and-record handling if the name is
                                    ' already taken.
                                    MyDoc.Delete(NewView.Id)
                                    If NewViewsToCreate(i).ViewType = "Drafting" Then
                                        NewView = ViewDrafting.Create(MyDoc, FoundViewFamilyType.Id)
                                        DependentOnTemplateParameter.Set(1)
                                        Try
                                            ' If creating a drafting view, throws error if name already exists
                                            NewView.Name = ViewName
                                        Catch ex As Exception
                                            MyDoc.Delete(NewView.Id)
                                            CancelFlag = True
                                            CancelString = CancelString & vbCrLf & NewViewsToCreate(i).Name
                                            ProgressBarBottom.Value = ProgressBarBottom.Value + 1
                                            ProgressBarBottom.Refresh()
                                            Continue For
                                        End Try
                                    Else
                                        NewView = ViewPlan.Create(MyDoc, FoundViewFamilyType.Id, FoundLevel.Id)
                                        DependentOnTemplateParameter.Set(1)
                                        Try
                                            ' If creating a plan view, throws error if name already exists
                                            NewView.Name = ViewName
                                        Catch ex As Exception
                                            MyDoc.Delete(NewView.Id)
                                            CancelFlag = True
                                            CancelString = CancelString & vbCrLf & NewViewsToCreate(i).Name
                                            ProgressBarBottom.Value = ProgressBarBottom.Value + 1
                                            ProgressBarBottom.Refresh()
                                            Continue For
                                        End Try
                                    End If


                                End If
                            End If
                        End If
                        'END OF CASE WHERE MAXIMIZE VIEW NAME WAS CHECKED

                        'CHECK HERE: APPLY ANY VIEW TEMPLATES AS INDICATED
                        If TemplateName1 <> "" Then
                            ' Only the first template can be locked. Locking assigns it as the
                            ' view's governing template, while every other template is copied onto
                            ' the view once. Templates are applied in column order, so a later
                            ' template overrides the settings of an earlier one where they
                            ' overlap.
                            If LockViewTemplateCheckBox.Checked Then
                                ApplyViewTemplateToView(NewView, TemplateName1, True)
                            Else
                                ApplyViewTemplateToView(NewView, TemplateName1, False)
                            End If
                        End If

                        If TemplateName2 <> "" Then
                            ApplyViewTemplateToView(NewView, TemplateName2, False)
                        End If

                        If TemplateName3 <> "" Then
                            ApplyViewTemplateToView(NewView, TemplateName3, False)
                        End If

                        'ADDITIONAL TEMPLATES
                        If TemplateName4 <> "" Then
                            ' The fourth column holds a comma-separated list. For example, "A,
                            ' B,,C" applies A, B and C in that order, and trimmed empty entries
                            ' are skipped.
                            Dim StrTemplates As String() = TemplateName4.Split(",")
                            For Each StrTemplate In StrTemplates
                                Dim TrimmedTemplate As String = Trim(StrTemplate)
                                If TrimmedTemplate <> "" Then
                                    ApplyViewTemplateToView(NewView, TrimmedTemplate, False)
                                End If
                            Next
                        End If

                        'DEAL WITH SUB-DISCIPLINE IF IT HAS BEEN INDICATED
                        Dim NewViewParameters As ParameterSetIterator = NewView.Parameters.GetEnumerator
                        Do While NewViewParameters.MoveNext
                            Dim CurrentParameter As Parameter = NewViewParameters.Current
                            If CurrentParameter.Definition.Name = "Sub-Discipline" Then
                                Try
                                    If SubDiscipline <> "" Then
                                        CurrentParameter.Set(SubDiscipline)
                                    End If
                                Catch ex As Exception

                                End Try
                            End If


                            If CurrentParameter.Definition.Name = "Underlay" Then
                                Dim ValueBase As New ElementId(-1)
                                Try
                                    CurrentParameter.Set(ValueBase)
                                Catch ex As Exception

                                End Try
                            End If
                        Loop

                        'Return dependent on template value if needed
                        If RestoreDependentOnTemplate Then
                            ' Restores the type parameter set to 0 above, after the view has been
                            ' created and configured.
                            DependentOnTemplateParameter.Set(1)
                        End If

                        'DEAL WITH CASE OF PLACING VIEW ON SHEET
                        If PlaceViewOnSheetCheckBox.Checked Then
                            ' Sheets are found by category, and the inverted class filter drops
                            ' element types, which leaves the sheet instances.
                            Dim FilteredCollector As New FilteredElementCollector(MyDoc) 'Filter by Category:Sheets
                            Dim CategoryFilter As New ElementCategoryFilter(BuiltInCategory.OST_Sheets)
                            Dim SheetFilter As New ElementClassFilter(GetType(ElementType), True)
                            Dim MultipleLogicFilter As New LogicalAndFilter(CategoryFilter, SheetFilter)
                            Dim PlacementCollector As ICollection(Of Element) = FilteredCollector.WherePasses(MultipleLogicFilter).ToElements

                            For Each CurrentElement As Element In PlacementCollector
                                Dim CurrentViewSheet As ViewSheet = TryCast(CurrentElement, ViewSheet)
                                If CurrentViewSheet Is Nothing Then Continue For
                                ' The key compared against the grid has the form SheetNumber plus
                                ' an optional collection suffix. For example, sheet "A101" in
                                ' collection "Arch" gives "A101[Collection: Arch]", while a sheet
                                ' with no collection, or with "<None>", gives plain "A101".
                                Dim CurrentSheetNum As String = CurrentViewSheet.SheetNumber
                                Dim CurrentParam As Parameter = CurrentViewSheet.Parameter(BuiltInParameter.SHEET_COLLECTION)
                                If CurrentParam IsNot Nothing Then
                                    Dim CurrentParamString As String = CurrentParam.AsValueString
                                    If CurrentParamString IsNot Nothing Then
                                        If CurrentParamString.Trim <> "" And CurrentParamString.Trim <> "<None>" Then
                                            CurrentSheetNum &= "[Collection: " & CurrentParamString & "]"
                                        End If
                                    End If
                                End If
                                ' The comparison ignores case, and only the first sheet that
                                ' matches is used. If no sheet matches, the view is created but
                                ' never placed.
                                If LCase(CurrentSheetNum) = LCase(PlaceOnSheetNum) Then
                                    'HERE: ACTUALLY PLACE THE VIEW ON THE SHEET

                                    'Add title to viewport
                                    If UseTitleOnSheetCheckBox.Checked Then
                                        Try
                                            ' Writes the sheet's name into the view's
                                            ' title-on-sheet parameter. A failure here only shows a
                                            ' message, and the view is still placed on the sheet.
                                            NewView.Parameter(BuiltInParameter.VIEW_DESCRIPTION).Set(CurrentViewSheet.Name)
                                        Catch ex As Exception
                                            MsgBox("Couldn't set title on sheet")
                                        End Try
                                    End If

                                    PlaceViewOnSheet(CurrentViewSheet, NewView)

                                    ' Once the view has been placed on the first matching sheet,
                                    ' no further sheets are checked.
                                    Exit For

                                End If
                            Next
                        End If
                    Catch ex As Exception
                        ' Any other failure during creation, template, parameter or sheet steps
                        ' lists the row as not created. This also happens when the view was
                        ' already made earlier in the row, and that view stays in the transaction.
                        CancelFlag = True
                        CancelString = CancelString & vbCrLf & NewViewsToCreate(i).Name
                    End Try
                    ' Each row that reaches here advances the bar once, whether it succeeded or
                    ' failed in the catch above.
                    ProgressBarBottom.Value = ProgressBarBottom.Value + 1
                    ProgressBarBottom.Refresh()
                Catch ex As Exception
                    CancelFlag = True
                    CancelString = CancelString & vbCrLf & NewViewsToCreate(i).Name
                End Try
            Next

            If CancelFlag = True Then
                ' The accumulated names, one per line, are reported together after all rows have
                ' been tried, rather than one row at a time.
                MsgBox("The following views were not created because they either already exist, the level name was incorrect, an area plan was attempted without area plan settings existing in the model, or not enough information was supplied: " & vbCrLf & CancelString, MsgBoxStyle.ApplicationModal, "View Creation")
            End If

            MsgBox("Done creating new views.", MsgBoxStyle.ApplicationModal, "View Creation")

        Catch ex As Exception

            ' An unexpected error only shows its message. Execution then continues to the progress
            ' reset and the commit, so whatever was created before the error is still kept.
            MsgBox(ex.Message)

        End Try

        ' The progress controls are reset and hidden after every run that gets past the level
        ' check.
        ProgressBottomLabel.Text = "Idle..."
        ProgressBarBottom.Value = 0
        ProgressBottomLabel.Visible = False
        ProgressBarBottom.Visible = False

        CurrentTransaction.Commit()

    End Sub

    ''' <summary>
    ''' Looks up a view template by exact, case-sensitive name and applies it to the given view. A
    ''' missing template leaves the view unchanged and shows no message.
    ''' </summary>
    Private Sub ApplyViewTemplateToView(ByVal CurrentViewToProcess As View, ByVal TemplateName As String, ByVal LockToView As Boolean)

        Dim CurrentViewTemplate As View = Nothing
        Dim FilteredCollector As New FilteredElementCollector(MyDoc)
        Dim ViewFilteredCollector As New FilteredElementCollector(MyDoc) 'Filter by Category:Views
        Dim ViewCollector As ICollection(Of Element)
        Dim CategoryFilter As New ElementCategoryFilter(BuiltInCategory.OST_Views)
        ViewCollector = ViewFilteredCollector.WherePasses(CategoryFilter).ToElements

        ' Every view in the model is scanned, and there is no early exit, so if several templates
        ' share the name, the last one found is used.
        For Each CurrentElement As Element In ViewCollector
            If TypeOf CurrentElement Is View Then
                Dim CurrentView As View = TryCast(CurrentElement, View)
                If CurrentView.IsTemplate = True Then
                    If CurrentView.Name = TemplateName Then
                        CurrentViewTemplate = CurrentView
                    End If
                End If
            End If
        Next

        If CurrentViewTemplate IsNot Nothing Then
            If LockToView Then
                ' Assigning the template id makes the template govern the view from then on. The
                ' other branch copies the template's settings once and leaves the view free to
                ' change.
                CurrentViewToProcess.ViewTemplateId = CurrentViewTemplate.Id
            Else
                CurrentViewToProcess.ApplyViewTemplateParameters(CurrentViewTemplate)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Places the view on the sheet at its lower right, the X and Y offsets of the Create Views tab in
    ''' from the sheet's right and bottom edges; gives the new viewport.
    ''' </summary>
    Private Function PlaceViewOnSheet(CurrentViewSheet As ViewSheet, NewView As View) As Viewport
        'Place the view in the location of the sheet view
        Dim CurrentLocation As New XYZ(0, 0, 0)
        ' The viewport is created at the sheet origin first, so that
        ' its real box outline can be measured before it is moved into
        ' position.
        Dim CurrentViewPort As Viewport = Viewport.Create(MyDoc, CurrentViewSheet.Id, NewView.Id, CurrentLocation)


        ' These starting values are kept only if the sub-transaction
        ' below fails to start.
        Dim SheetMaxU As Double = CurrentViewSheet.Outline.Max.U
        Dim SheetMinV As Double = CurrentViewSheet.Outline.Min.V

        Dim MinU As Double
        Dim MinV As Double

        Dim UseTransaction As New SubTransaction(MyDoc)

        ' Inside a sub-transaction, every viewport on the sheet,
        ' including the one just made, is deleted, and the sheet
        ' outline is read again. The rollback then restores all of
        ' them, so the outline is measured without any viewports and
        ' nothing on the sheet is lost.
        If UseTransaction.Start = TransactionStatus.Started Then
            For Each ViewportID In CurrentViewSheet.GetAllViewports()
                MyDoc.Delete(ViewportID)
            Next
            MinU = CurrentViewSheet.Outline.Min.U
            MinV = CurrentViewSheet.Outline.Min.V
            SheetMaxU = CurrentViewSheet.Outline.Max.U
            SheetMinV = CurrentViewSheet.Outline.Min.V
            UseTransaction.RollBack()
        End If

        If CurrentViewPort IsNot Nothing Then
            ' The centre is the midpoint of the viewport's box outline
            ' corners, in sheet coordinates.
            Dim currentcenter As XYZ = (CurrentViewPort.GetBoxOutline().MaximumPoint + CurrentViewPort.GetBoxOutline().MinimumPoint) / 2

            'XOFFSET POSITIVE  = MORE TO THE RIGHT (LESS TO THE LEFT)
            'XOFFSET   NEGATIVE  = MORE TO THE LEFT (LESS TO THE RIGHT)
            'YOFFSET POSITIVE  = MORE UP (LESS DOWN)
            'YOFFSET   NEGATIVE  = MORE DOWN (LESS UP)

            Dim ViewportMaxX As Double = CurrentViewPort.GetBoxOutline().MaximumPoint.X
            Dim ViewportMaxY As Double = CurrentViewPort.GetBoxOutline().MaximumPoint.Y
            Dim ViewportMinX As Double = CurrentViewPort.GetBoxOutline().MinimumPoint.X
            Dim ViewportMinY As Double = CurrentViewPort.GetBoxOutline().MinimumPoint.Y
            Dim ViewportWidth As Double = ViewportMaxX - ViewportMinX
            Dim ViewportHeight As Double = ViewportMaxY - ViewportMinY
            Dim XOffset As Double = 0.0
            Dim YOffset As Double = 0.0
            Try
                ' Offsets are entered in sheet units and converted to
                ' feet: a factor of 0.00328084 feet per millimetre, or
                ' otherwise 0.0833333 (1/12) feet per inch. For
                ' example, 50 mm gives 0.164 ft. Non-numeric text
                ' throws inside this Try; an offset not yet converted
                ' stays 0, so a valid X with an invalid Y keeps X and
                ' uses 0 for Y.
                Dim CurrentFactor As Double
                If UnitsComboBox.Text = "mm" Then
                    CurrentFactor = 0.00328084
                Else
                    CurrentFactor = 0.0833333
                End If
                XOffset = CDbl(XOffsetTextBox.Text) * CurrentFactor
                YOffset = CDbl(YOffsetTextBox.Text) * CurrentFactor
            Catch ex As Exception

            End Try

            ' This value is a translation, not a target point, because
            ' MoveElement shifts by the vector given. After the move
            ' the centre's X is SheetMaxU − width/2 − XOffset, so the
            ' right edge sits XOffset in from the sheet's right edge.
            ' For example, with SheetMaxU 2.5, centre X 0.3, width 1
            ' and XOffset 0.1, the shift is 2.5 − 0.3 − 0.5 − 0.1 =
            ' 1.6, the new centre is 1.9 and the right edge is 2.4.
            Dim NewMinX As Double = SheetMaxU - currentcenter.X - (ViewportWidth / 2) - XOffset

            ' Likewise, after the move the centre's Y is SheetMinV +
            ' height/2 + YOffset, which puts the bottom edge YOffset
            ' above the sheet's lowest outline edge.
            Dim NewMaxY As Double = SheetMinV - currentcenter.Y + (ViewportHeight / 2) + YOffset

            CurrentLocation = New XYZ(NewMinX, NewMaxY, 0)

            ElementTransformUtils.MoveElement(MyDoc, CurrentViewPort.Id, CurrentLocation)

        End If
        Return CurrentViewPort
    End Function

    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        ' The view lists are refreshed only after the creation run has committed or rolled back,
        ' passing along the viewport-location checkbox state.
        CreateViewsFromLists()
        RefreshProjectViewsLists(ManageViewportLocationsCheckBox.Checked)
    End Sub

    Private Sub PlaceViewOnSheetCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles PlaceViewOnSheetCheckBox.CheckedChanged
        ' A sheet title is only meaningful when views are placed on sheets, so that option is
        ' disabled while placement is off.
        UseTitleOnSheetCheckBox.Enabled = PlaceViewOnSheetCheckBox.Checked
    End Sub
End Class
