Imports Autodesk.Revit.DB

Partial Public Class ViewAndSheetCreatorWEditor
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Both lists are rebuilt from the grids at the start of each run and then read by index in
    ''' grid order by the creation loops.
    ''' </summary>
    Private NewViewsToCreate As IList(Of ViewInfoToCreate)
    Private NewSheetsToCreate As IList(Of SheetInfoToCreate)

    ''' <summary>
    ''' Runs the whole job inside one Transaction. It reads both grids into lists, can create
    ''' sheets, and can create views with templates, a sub-discipline and sheet placement. Then
    ''' it reports failures and commits. Each sheet gets its own SubTransaction and each view
    ''' its own Try block, so one bad row fails alone without undoing the others. A missing
    ''' level for a non-drafting view is the one case that rolls back everything.
    ''' </summary>
    Private Sub CreateViewsAndSheetsFromLists()
        ViewSheetProgressBar.Value = 0
        ViewSheetProgressBar.Visible = True
        ViewSheetProgressLabel.Visible = True
        ' The transaction is committed at the end even after caught exceptions, so every
        ' element created before an error stays in the document.
        Dim t = New Transaction(MyDoc, "View and Sheet Creator")

        t.Start()
        NewViewsToCreate = New List(Of ViewInfoToCreate)
        NewSheetsToCreate = New List(Of SheetInfoToCreate)
        Try
            Dim i As Integer = 0
            ' The loop stops at Rows.Count - 1, so the last row, which is the blank entry row
            ' of an editable grid, is never read. If a read fails part way, rows already added
            ' are kept, the rest are skipped, and creation still goes ahead.
            While i < SheetsToCreateDataGrid.Rows.Count - 1
                Dim n As SheetInfoToCreate
                n.Number = SheetsToCreateDataGrid.Rows(i).Cells(0).Value
                n.Name = SheetsToCreateDataGrid.Rows(i).Cells(1).Value
                NewSheetsToCreate.Add(n)
                i += 1
            End While
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        Try
            Dim i As Integer = 0
            ' The same rule applies here: the last row is never read, and a failure keeps the
            ' rows already read.
            While i < ViewsToCreateDataGrid.Rows.Count - 1
                Dim vi As ViewInfoToCreate
                vi.Name = ViewsToCreateDataGrid.Rows(i).Cells(0).Value
                vi.LevelName = ViewsToCreateDataGrid.Rows(i).Cells(1).Value
                vi.SubDisciplineOverride = ViewsToCreateDataGrid.Rows(i).Cells(2).Value
                vi.ViewTemplateName1 = ViewsToCreateDataGrid.Rows(i).Cells(3).Value
                vi.ViewTemplateName2 = ViewsToCreateDataGrid.Rows(i).Cells(4).Value
                vi.ViewTemplateName3 = ViewsToCreateDataGrid.Rows(i).Cells(5).Value
                vi.ViewTemplateName4 = ViewsToCreateDataGrid.Rows(i).Cells(6).Value
                vi.ViewType = ViewsToCreateDataGrid.Rows(i).Cells(7).Value
                vi.PlaceOnSheetNum = ViewsToCreateDataGrid.Rows(i).Cells(8).Value
                NewViewsToCreate.Add(vi)
                i += 1
            End While
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        Try
            Dim ErrorList As Boolean = False
            Dim ErrorList2 As Boolean = False
            Dim SheetErrorString As String = ""
            Dim ViewErrorString As String = ""
            Dim NoTitleBlockF As Boolean = False
            Dim NoTitleBlockG As Boolean = False
            ' For each sheet row, a title block is resolved and the sheet is created and named
            ' inside its own SubTransaction.
            If CreateSheetsCheckBox.Checked Then
                ViewSheetProgressLabel.Text = "Creating Sheets ..."
                ViewSheetProgressBar.Maximum = NewSheetsToCreate.Count
                For i As Integer = 0 To NewSheetsToCreate.Count - 1
                    Dim ViewSheetTB As FamilySymbol = Nothing
                    Dim ViewSheetTBName As String = TitleBlockComboBox.Text

                    Dim colTitleBlocks As ICollection(Of Element)
                    ' The title block collector is rebuilt for every row, so each row sees the
                    ' document as it stands.
                    Dim collector As New FilteredElementCollector(MyDoc)
                    Dim categoryFilter As New ElementCategoryFilter(BuiltInCategory.OST_TitleBlocks)
                    Dim classFilter As New ElementClassFilter(GetType(FamilySymbol))
                    Dim myFilter As New LogicalAndFilter(categoryFilter, classFilter)
                    colTitleBlocks = collector.WherePasses(myFilter).ToElements
                    ' When the combo box is empty, no name matching is done and the fallback
                    ' below picks the first title block.
                    If String.IsNullOrEmpty(ViewSheetTBName) Then
                    Else
                        For Each tb As FamilySymbol In colTitleBlocks
                            ' For example, typing "sheet: a1" matches a type named A1 in a
                            ' family named Sheet, because both sides are upper-cased before
                            ' the comparison.
                            If UCase(ViewSheetTBName) = UCase(tb.Family.Name & ": " & tb.Name) Then
                                ViewSheetTB = tb
                                Exit For
                            End If
                        Next
                    End If

                    ' When no name matched, the first title block collected is used. Each flag
                    ' limits its message to once per run. If the project has no title blocks,
                    ' ViewSheetTB stays Nothing, the Create call below throws inside its Try,
                    ' and the sheet is recorded as failed.
                    If ViewSheetTB Is Nothing Then
                        If colTitleBlocks.Count = 0 And NoTitleBlockF = False Then
                            MsgBox("There are no title blocks found in the project.")
                            NoTitleBlockF = True
                        End If
                        For Each tb As FamilySymbol In colTitleBlocks
                            ViewSheetTB = tb
                            If NoTitleBlockG = False Then
                                MsgBox("A Valid Titleblock Name was not listed.  Using project title block '" & tb.Name & "'.")
                                NoTitleBlockG = True
                            End If
                            Exit For
                        Next
                    End If

                    ' If setting the name or number fails, for example because the sheet
                    ' number is already used, only this sheet is rolled back. Sheets created
                    ' earlier stay in the outer transaction.
                    Dim ts As New SubTransaction(MyDoc)
                    ts.Start()
                    Dim vs As ViewSheet
                    Try
                        vs = ViewSheet.Create(MyDoc, ViewSheetTB.Id)
                        vs.Name = NewSheetsToCreate(i).Name
                        vs.SheetNumber = NewSheetsToCreate(i).Number
                        ts.Commit()
                    Catch ex As Exception
                        ErrorList = True
                        SheetErrorString = SheetErrorString & vbCrLf & "Sheet " & NewSheetsToCreate(i).Number
                        ts.RollBack()
                    End Try
                    ' Progress advances once per row whether it succeeded or not, so the bar
                    ' ends at Maximum, which is the row count.
                    ViewSheetProgressBar.Value = ViewSheetProgressBar.Value + 1
                    Refresh()
                Next
            End If

            If CreateViewsCheckBox.Checked Then
                ViewSheetProgressBar.Value = 0
                ViewSheetProgressLabel.Text = "Creating Views ..."
                ViewSheetProgressBar.Maximum = NewViewsToCreate.Count
                Me.Refresh()
                For i As Integer = 0 To NewViewsToCreate.Count - 1
                    Dim CurrentViewName As String = NewViewsToCreate(i).Name
                    Dim CurrentViewLevel As String = NewViewsToCreate(i).LevelName
                    Dim CurrentTemplateName1 As String = NewViewsToCreate(i).ViewTemplateName1
                    Dim CurrentTemplateName2 As String = NewViewsToCreate(i).ViewTemplateName2
                    Dim CurrentTemplateName3 As String = NewViewsToCreate(i).ViewTemplateName3
                    Dim CurrentTemplateName4 As String = NewViewsToCreate(i).ViewTemplateName4
                    Dim CurrentSubDisciplineOverride As String = NewViewsToCreate(i).SubDisciplineOverride
                    Dim CurrentViewSheetNum As String = NewViewsToCreate(i).PlaceOnSheetNum

                    Dim VFT_Plan As FilteredElementCollector = New FilteredElementCollector(MyDoc)
                    Dim FTemp As FilteredElementCollector = New FilteredElementCollector(MyDoc)
                    Dim cat_Levels As New ElementCategoryFilter(BuiltInCategory.OST_Levels)
                    ' Level lookup is case-insensitive and the first matching Level wins.
                    Dim colLevels As ICollection(Of Element) = FTemp.WherePasses(cat_Levels).ToElements

                    Dim CurLevel As Level = Nothing
                    For Each lvl As Element In colLevels
                        If TypeOf lvl Is Level Then
                            Dim CurrentLevel As Level = TryCast(lvl, Level)
                            If UCase(CurrentLevel.Name) = UCase(CurrentViewLevel) Then
                                CurLevel = CurrentLevel
                                Exit For
                            End If
                        End If
                    Next

                    ' Drafting views need no level, so this check only applies to other view
                    ' types. A missing level rolls back the outer transaction, which discards
                    ' every sheet and view already made in this run, and returns without the
                    ' failure report.
                    If CurLevel Is Nothing = True And Not NewViewsToCreate(i).ViewType = "Drafting" Then
                        MsgBox("You have some views that are scheduled to be created on a level called '" & CurrentViewLevel & "'.  This level name cannot be found in your current project.  Check that your View List levels match existing level names and run the tool again.")
                        t.RollBack()
                        Return
                    End If

                    Dim FTemp1 As FilteredElementCollector = New FilteredElementCollector(MyDoc)
                    ' The view family type is chosen by the row's type column. "Ceiling" takes
                    ' the first type whose ViewFamily is 111, "Drafting" takes 108, and
                    ' anything else takes 109. If none is found, the later access to its Id
                    ' throws and the outer Catch records the view as failed.
                    Dim colViewTypes As ICollection(Of Element) = FTemp1.OfClass(GetType(ViewFamilyType)).ToElements

                    Dim StructViewType As ViewFamilyType = Nothing
                    For Each elViewFamilyType As Element In colViewTypes
                        Dim viewFamilyTypeView As ViewFamilyType = TryCast(elViewFamilyType, ViewFamilyType)
                        If Not viewFamilyTypeView Is Nothing Then
                            If viewFamilyTypeView.ViewFamily = 111 And NewViewsToCreate(i).ViewType = "Ceiling" Then
                                StructViewType = viewFamilyTypeView
                                Exit For
                            ElseIf viewFamilyTypeView.ViewFamily = 108 And NewViewsToCreate(i).ViewType = "Drafting" Then
                                StructViewType = viewFamilyTypeView
                                Exit For
                            ElseIf viewFamilyTypeView.ViewFamily = 109 And NewViewsToCreate(i).ViewType <> "Drafting" And NewViewsToCreate(i).ViewType <> "Ceiling" Then
                                StructViewType = viewFamilyTypeView
                                Exit For
                            End If
                        End If
                    Next

                    Try
                        Dim vp As View

                        ' Drafting views are created from the type alone; every other type
                        ' also needs the level found above.
                        If NewViewsToCreate(i).ViewType = "Drafting" Then
                            vp = ViewDrafting.Create(MyDoc, StructViewType.Id)
                            Try
                                ' If the name cannot be set, for example because it is a
                                ' duplicate, the view is deleted and recorded. The bar
                                ' advances here because Continue For skips the increment at
                                ' the end of the loop.
                                vp.Name = CurrentViewName
                            Catch ex As Exception
                                MyDoc.Delete(vp.Id)
                                ErrorList2 = True
                                ViewErrorString = ViewErrorString & vbCrLf & NewViewsToCreate(i).Name
                                ViewSheetProgressBar.Value = ViewSheetProgressBar.Value + 1
                                Refresh()
                                Continue For
                            End Try
                        Else
                            vp = ViewPlan.Create(MyDoc, StructViewType.Id, CurLevel.Id)
                            Try
                                vp.Name = CurrentViewName
                            Catch ex As Exception
                                MyDoc.Delete(vp.Id)
                                ErrorList2 = True
                                ViewErrorString = ViewErrorString & vbCrLf & NewViewsToCreate(i).Name
                                ViewSheetProgressBar.Value = ViewSheetProgressBar.Value + 1
                                Refresh()
                                Continue For
                            End Try
                        End If

                        Dim DisUnlockFlag As Boolean = False

                        ' Only the first parameter with this name on the view's type is used.
                        Dim DefaultTempParameterList As List(Of Parameter) = MyDoc.GetElement(vp.GetTypeId).GetParameters("New views are dependent on template")
                        Dim DefaultTempParameter As Parameter
                        For Each pf As Parameter In DefaultTempParameterList
                            DefaultTempParameter = pf
                            Exit For
                        Next
                        ' When the type makes new views depend on a template and the setting
                        ' can be written, it is switched off and the view is deleted and
                        ' created again, so the new view starts without that template.
                        ' DisUnlockFlag then restores the setting after templates and
                        ' parameters are applied.
                        Try
                        If Not DefaultTempParameter Is Nothing Then
                            If DefaultTempParameter.AsInteger = 1 Then
                                If DefaultTempParameter.IsReadOnly = False Then
                                    DisUnlockFlag = True
                                    DefaultTempParameter.Set(0)
                                    MyDoc.Delete(vp.Id)
                                    If NewViewsToCreate(i).ViewType = "Drafting" Then
                                        vp = ViewDrafting.Create(MyDoc, StructViewType.Id)
                                        Try
                                            vp.Name = CurrentViewName
                                        Catch ex As Exception
                                            MyDoc.Delete(vp.Id)
                                            ErrorList2 = True
                                            ViewErrorString = ViewErrorString & vbCrLf & NewViewsToCreate(i).Name
                                            ViewSheetProgressBar.Value = ViewSheetProgressBar.Value + 1
                                            Refresh()
                                            Continue For
                                        End Try
                                    Else
                                        vp = ViewPlan.Create(MyDoc, StructViewType.Id, CurLevel.Id)
                                        Try
                                            vp.Name = CurrentViewName
                                        Catch ex As Exception
                                            MyDoc.Delete(vp.Id)
                                            ErrorList2 = True
                                            ViewErrorString = ViewErrorString & vbCrLf & NewViewsToCreate(i).Name
                                            ViewSheetProgressBar.Value = ViewSheetProgressBar.Value + 1
                                            Refresh()
                                            Continue For
                                        End Try
                                    End If
                                End If
                            End If
                        End If

                        ' Templates are applied in column order, so values copied from a later
                        ' column can overwrite values set by an earlier one.
                        If CurrentTemplateName1 <> "" Then
                            If LockViewTemplateCheckBox.Checked = True Then
                                ApplyViewTemplateToView(vp, CurrentTemplateName1, True)
                            Else
                                ApplyViewTemplateToView(vp, CurrentTemplateName1, False)
                            End If
                        End If
                        ' In VB, both an empty string and Nothing compare equal to "", so an
                        ' empty cell skips the call.
                        If CurrentTemplateName2 <> "" Then
                            ApplyViewTemplateToView(vp, CurrentTemplateName2, False)
                        End If
                        If CurrentTemplateName3 <> "" Then
                            ApplyViewTemplateToView(vp, CurrentTemplateName3, False)
                        End If
                        If CurrentTemplateName4 <> "" Then
                            ApplyViewTemplateToView(vp, CurrentTemplateName4, False)
                        End If

                        ' Parameters are matched by their display name. A value of -1 is the
                        ' Revit API's invalid element id, so setting it clears the view's
                        ' underlay.
                        For Each par As Parameter In vp.Parameters
                            If par.Definition.Name = "Sub-Discipline" Then
                                par.Set(CurrentSubDisciplineOverride)
                            End If
                            If par.Definition.Name = "Underlay" Then
                                Dim idUnderLay As New ElementId(-1L)
                                par.Set(idUnderLay)
                            End If
                        Next

                        ' This puts the type's template-dependency setting back to 1 for later
                        ' views and for the rest of the model.
                        Finally
                            If DisUnlockFlag = True Then
                                DefaultTempParameter.Set(1)
                            End If
                        End Try

                        'now take care of the sheet placemnt
                        If PlaceViewOnSheetCheckBox.Checked = True Then
                            ' Only sheet instances are collected: the category filter selects
                            ' sheets, and the inverted ElementType class filter drops type
                            ' elements.
                            Dim vsCollector As New FilteredElementCollector(MyDoc)
                            Dim filter As New ElementCategoryFilter(BuiltInCategory.OST_Sheets)
                            Dim myFilt As New ElementClassFilter(GetType(ElementType), True)
                            Dim myFilter2 As New LogicalAndFilter(filter, myFilt)
                            Dim allSheets As ICollection(Of Element) = vsCollector.WherePasses(myFilter2).ToElements()

                            For Each sheet In allSheets
                                Dim thisSheet As ViewSheet = TryCast(sheet, ViewSheet)

                                If thisSheet Is Nothing Then
                                    Continue For
                                Else
                                    ' Sheet numbers are compared case-insensitively and only
                                    ' the first match is used. If no sheet matches, the view
                                    ' stays unplaced and no message is shown.
                                    If UCase(thisSheet.SheetNumber) = UCase(CurrentViewSheetNum) Then
                                        If UseTitleOnSheetCheckBox.Checked = True Then
                                            Try
                                                ' A failure here shows a message but does not stop
                                                ' the placement.
                                                vp.Parameter(BuiltInParameter.VIEW_DESCRIPTION).Set(thisSheet.Name)
                                            Catch ex As Exception
                                                MsgBox("Couldn't set title on sheet")
                                            End Try
                                        End If
                                        ' The viewport is first placed at the origin so its
                                        ' box outline can be measured, and then it is moved
                                        ' into position.
                                        Dim pnt As New XYZ(0, 0, 0)
                                        Dim vport As Viewport = Viewport.Create(MyDoc, thisSheet.Id, vp.Id, pnt)
                                        ' sheetOutW is the right edge of the sheet outline and
                                        ' sheetOutH is its bottom edge.
                                        Dim sheetOutW As Double = thisSheet.Outline.Max.U
                                        Dim sheetOutH As Double = thisSheet.Outline.Min.V

                                        Dim subTx = New SubTransaction(MyDoc)
                                        Dim ViewportNE As Double
                                        Dim ViewportSW As Double

                                        ' Inside a SubTransaction, all viewports are deleted
                                        ' so the sheet outline can be read without them. The
                                        ' rollback then restores every viewport, including the
                                        ' new one.
                                        If subTx.Start() = TransactionStatus.Started Then
                                            ' Now delete all viewports
                                            For Each vportId As ElementId In thisSheet.GetAllViewports()
                                                MyDoc.Delete(vportId)
                                            Next

                                            ViewportNE = thisSheet.Outline.Min.U
                                            ViewportSW = thisSheet.Outline.Min.V
                                            sheetOutW = thisSheet.Outline.Max.U
                                            sheetOutH = thisSheet.Outline.Min.V

                                            ' We must always roll back the subtransaction.
                                            subTx.RollBack()
                                        End If

                                        ' The midpoint and size of the viewport box give the
                                        ' distances needed to move it to the sheet's
                                        ' bottom-right corner.
                                        Dim temp_midpoint As XYZ = (vport.GetBoxOutline.MaximumPoint + vport.GetBoxOutline.MinimumPoint) / 2.0

                                        Dim wide As Double = vport.GetBoxOutline.MaximumPoint.X - vport.GetBoxOutline.MinimumPoint.X
                                        Dim hit As Double = vport.GetBoxOutline.MaximumPoint.Y - vport.GetBoxOutline.MinimumPoint.Y

                                        Dim XOffset As Double = 0
                                        Dim YOffset As Double = 0
                                        Try
                                            ' Offsets are converted to feet, Revit's internal
                                            ' length unit. "mm" multiplies by 0.00328084, so 100
                                            ' becomes 0.328 ft. Any other choice multiplies by
                                            ' 0.0833333, one twelfth, so 12 becomes about 1 ft.
                                            ' Text that is not numeric throws and is caught,
                                            ' leaving the offset at 0; if only Y fails, X keeps
                                            ' its value.
                                            Dim UnitsMulti As Double
                                            If UnitsComboBox.Text = "mm" Then
                                                UnitsMulti = 0.00328084
                                            Else
                                                UnitsMulti = 0.0833333
                                            End If
                                            XOffset = CDbl(XOffsetTextBox.Text * UnitsMulti)
                                            YOffset = CDbl(YOffsetTextBox.Text * UnitsMulti)
                                        Catch ex As Exception

                                        End Try

                                        ' MoveElement moves by a vector, not to a point. With
                                        ' an outline right edge of 2.75, a box from -0.5 to
                                        ' 0.5 and an offset of 0.0833, newX is 2.75 - 0 - 0.5
                                        ' - 0.0833 = 2.1667, so the right edge ends at 2.6667.
                                        ' With a bottom edge of 0, a box from -0.4 to 0.4 and
                                        ' an offset of 0.0833, newY is 0.4833, so the bottom
                                        ' edge ends at 0.0833.
                                        Dim newX As Double = sheetOutW - temp_midpoint.X - wide / 2 - XOffset
                                        Dim newY As Double = sheetOutH - temp_midpoint.Y + hit / 2 + YOffset
                                        pnt = New XYZ(newX, newY, 0)
                                        ElementTransformUtils.MoveElement(MyDoc, vport.Id, pnt)
                                        Exit For
                                    End If
                                End If
                            Next

                        End If
                    Catch ex As Exception
                        ' Any other error for this row, such as a missing view type or a
                        ' failed placement, records the view's name. A view created before the
                        ' error is not deleted and is committed with the rest.
                        ErrorList2 = True
                        ViewErrorString = ViewErrorString & vbCrLf & NewViewsToCreate(i).Name
                    End Try
                    ViewSheetProgressBar.Value = ViewSheetProgressBar.Value + 1
                    Refresh()
                Next
            End If
            ' Failures are reported only after both loops have run, with views listed before
            ' sheets.
            If ErrorList2 = True Then
                MsgBox("The following views were not created because they either already exist, the level name was incorrect, or not enough information was supplied: " & vbCrLf & ViewErrorString, MsgBoxStyle.OkOnly, "View Creation")
            End If
            If ErrorList = True Then
                MsgBox("The following sheets were not created because they either already exist or not enough information was supplied: " & vbCrLf & SheetErrorString, MsgBoxStyle.OkOnly, "Sheet Creation")
            End If

            ' This message is shown whenever the block reaches its end, even when failures
            ' were just reported.
            MsgBox("Done creating new sheets/views.", MsgBoxStyle.OkOnly, "Sheet and View Creation")
        Catch ex As Exception
            ' An uncaught error shows its message, and control still reaches the commit below,
            ' so elements created before the error are kept.
            MsgBox(ex.Message)
        End Try

        ViewSheetProgressBar.Visible = False
        ViewSheetProgressLabel.Visible = False
        t.Commit()
    End Sub

    ''' <summary>
    ''' Finds a view template by exact, case-sensitive name and applies it to the view. With
    ''' LockToView set, the template is assigned and keeps controlling the view. Otherwise its
    ''' parameter values are copied once and the view stays independent. If no template matches,
    ''' nothing happens and no error is raised.
    ''' </summary>
    Private Sub ApplyViewTemplateToView(CurrentViewToProcess As View, TemplateName As String, LockToView As Boolean)
        Dim TemplateSourceView As View = Nothing

        Dim FTemp As FilteredElementCollector = New FilteredElementCollector(MyDoc)
        Dim FViews As FilteredElementCollector = New FilteredElementCollector(MyDoc)
        ' The Views category returns both views and templates, so IsTemplate is checked to
        ' keep only templates.
        Dim cat_Views As New ElementCategoryFilter(BuiltInCategory.OST_Views)
        Dim colViews As ICollection(Of Element) = FViews.WherePasses(cat_Views).ToElements

        For Each elTemp As Element In colViews
            If TypeOf elTemp Is View Then
                Dim CurrentView As View = TryCast(elTemp, View)
                If CurrentView.IsTemplate = True Then
                    ' The loop has no Exit For, so if two templates share the name, the last
                    ' one collected wins.
                    If CurrentView.Name = TemplateName Then
                        TemplateSourceView = CurrentView
                    End If
                End If
            End If
        Next

        If Not TemplateSourceView Is Nothing Then
            If LockToView Then
                CurrentViewToProcess.ViewTemplateId = TemplateSourceView.Id
            Else
                CurrentViewToProcess.ApplyViewTemplateParameters(TemplateSourceView)
            End If
        End If
    End Sub
End Class
