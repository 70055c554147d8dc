Imports Autodesk.Revit.DB

Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds three things from MyDoc in order: the sheet-collection dropdown choices, the sheet
    ''' rows (filtered by the search box), and the sheet-number choices for the views grid. The work
    ''' is bracketed by SetDataGridViewstoStaticTemprorarily and SetDataGridViewsBackToDynamic, so
    ''' any added grid updates belong between those two calls.
    ''' </summary>
    Private Sub RefreshCurrentSheetsLists()
        SetDataGridViewstoStaticTemprorarily()

        ' Column index 3 is the one that receives each sheet's collection name in the rows added
        ' below. If that column is not a combo column, TryCast gives Nothing and the choice list
        ' is left as it was.
        Dim SheetCollectionNameColumn As DataGridViewComboBoxColumn = TryCast(ManageSheetsDataGridView.Columns(3), DataGridViewComboBoxColumn)
        If SheetCollectionNameColumn IsNot Nothing Then
            Dim SheetFilter As New FilteredElementCollector(MyDoc)
            Dim SheetCollectionFilter As ElementClassFilter = New ElementClassFilter(GetType(SheetCollection), False)
            Dim SheetCollections As ICollection(Of Element) = SheetFilter.WherePasses(SheetCollectionFilter).ToElements()
            Dim SheetCollectionList As New List(Of String)

            For Each elem In SheetCollections
                SheetCollectionList.Add(elem.Name)
            Next
            ' The empty entry gives sheets that belong to no collection a blank choice. Sort
            ' places it ahead of every named collection.
            SheetCollectionList.Add("")
            SheetCollectionList.Sort()
            ' Set before any rows are added, so every collection name written into column 3 is
            ' already one of the listed choices.
            SheetCollectionNameColumn.DataSource = SheetCollectionList
        End If

        ' RE-POPULATE THE CURRENT SHEET DATAGRID:
        '======================================================================================
        Dim SheetCollection2 As ICollection(Of Element)
        Dim coll As FilteredElementCollector
        Dim filter As ElementClassFilter
        coll = New FilteredElementCollector(MyDoc)
        filter = New ElementClassFilter(GetType(ViewSheet), False)
        SheetCollection2 = GetElementsFromCollection(coll, filter, Nothing)

        'remove old and instantiate:
        ' DoneInitializing stays False until the rows are in, so that no value put in is taken for an edit; the
        ' edit a new row opened before its values were in is dropped.
        DoneInitializing = False
        ' Clearing discards any unsaved cell edits, because every row is rebuilt from the model
        ' below.
        ManageSheetsDataGridView.Rows.Clear()
        ' Nothing converts to Color.Empty, which returns both buttons to their default colour now
        ' that the grid matches the model again.
        ManageSheetsDiscardButton.BackColor = Nothing
        ManageSheetsApplyChangesButton.BackColor = Nothing

        For Each elem In SheetCollection2

            'FIRST LOAD UP ALL OF THE GENERAL PROPERTIES IN THE LIST:
            Dim sheetview As ViewSheet = TryCast(elem, ViewSheet)
            If sheetview IsNot Nothing Then
                ' A failure reading IsTemplate is swallowed, and the sheet is still processed as a
                ' normal sheet.
                Try
                    If sheetview.IsTemplate Then Continue For
                Catch ex As Exception
                    Dim test As String = ""
                End Try
                Try
                    Dim SheetNumber As String = sheetview.SheetNumber
                    Dim SheetName As String = elem.Name
                    Dim OnSheetPlus As String = ""
                    ' SHEET_LOCKED is stored as an integer. 1 becomes "True" and any other value
                    ' becomes "False". If the parameter is missing, the cell stays blank rather
                    ' than "False".
                    Dim IsOnSheetPlus = elem.Parameter(BuiltInParameter.SHEET_LOCKED)
                    If IsOnSheetPlus IsNot Nothing Then
                        Dim tempval As Integer = IsOnSheetPlus.AsInteger
                        If tempval = 1 Then OnSheetPlus = "True" Else OnSheetPlus = "False"
                    End If

                    'FIND OUT IF ANY ARE ON THE REVISIONS BEING MANAGED
                    Dim ThisSheetHasRevisionManage As String = "False"
                    Dim IsOnAdditionalSheet As String = "False"

                    ' GetAllRevisionIds includes both cloud-driven and additional revisions, so a
                    ' managed revision added as additional sets both flags to "True".
                    Dim MainRevIds As IList(Of ElementId) = sheetview.GetAllRevisionIds
                    Dim AddRevIds As IList(Of ElementId) = sheetview.GetAdditionalRevisionIds

                    For Each id As ElementId In MainRevIds
                        Dim rev As Revision = TryCast(MyDoc.GetElement(id), Revision)
                        If rev IsNot Nothing Then
                            Dim CurRevSettings As RevisionSettings = RevisionSettings.GetRevisionSettings(MyDoc)
                            Dim TextQ As String
                            If CurRevSettings.RevisionNumbering = RevisionNumbering.PerProject Then
                                ' The revision is identified by display text. For example,
                                ' sequence 3 with description "Issued" gives "3: Issued". That
                                ' text must equal the combo box text exactly, including case, so
                                ' an empty combo box matches nothing.
                                TextQ = CStr(rev.SequenceNumber) & ": " & rev.Description
                            Else
                                TextQ = CStr(rev.SequenceNumber) & ": " & rev.Description
                            End If
                            If RevisionToManageComboBox.Text = TextQ Then
                                ThisSheetHasRevisionManage = "True"
                            End If
                        End If
                    Next
                    For Each id As ElementId In AddRevIds
                        Dim rev As Revision = TryCast(MyDoc.GetElement(id), Revision)
                        If rev IsNot Nothing Then
                            Dim CurRevSettings As RevisionSettings = RevisionSettings.GetRevisionSettings(MyDoc)
                            Dim TextQ As String
                            If CurRevSettings.RevisionNumbering = RevisionNumbering.PerProject Then
                                TextQ = CStr(rev.SequenceNumber) & ": " & rev.Description
                            Else
                                TextQ = CStr(rev.SequenceNumber) & ": " & rev.Description
                            End If
                            If RevisionToManageComboBox.Text = TextQ Then
                                IsOnAdditionalSheet = "True"
                            End If
                        End If
                    Next

                    ' A sheet outside any collection has no element to find. The ?. operator then
                    ' yields Nothing, which shows as a blank cell that matches the empty choice.
                    Dim SheetCollID As ElementId = sheetview.SheetCollectionId
                    Dim SheetCollName As String = (MyDoc.GetElement(SheetCollID)?.Name)

                    ' Normalising the search text to "" lets the test below treat "no search" as
                    ' "show every sheet".
                    If ManageSheetsSearchBox.Text Is Nothing Then ManageSheetsSearchBox.Text = ""
                    ' Case-insensitive substring match on either the number or the name. For
                    ' example, "a1" keeps sheet "A101".
                    If ManageSheetsSearchBox.Text = "" Or SheetNumber.ToLower.Contains(ManageSheetsSearchBox.Text.ToLower) Or SheetName.ToLower.Contains(ManageSheetsSearchBox.Text.ToLower) Then
                        ' Cell order is Id, number, name, collection, placeholder, locked, managed
                        ' revision, additional revision. Column 3's choice list and the sort on
                        ' column 1 both depend on this order.
                        ManageSheetsDataGridView.Rows.Add(elem.Id, SheetNumber, SheetName, SheetCollName, sheetview.IsPlaceholder.ToString, OnSheetPlus, ThisSheetHasRevisionManage, IsOnAdditionalSheet)
                    End If

                Catch ex As Exception
                    Dim test As String = ""
                End Try
            End If
        Next
        ManageSheetsDataGridView.CancelEdit()
        DoneInitializing = True
        ' Sorting compares the sheet numbers as text, so "A10" comes before "A2".
        ManageSheetsDataGridView.Sort(ManageSheetsDataGridView.Columns(1), System.ComponentModel.ListSortDirection.Ascending)
        ManageSheetsDataGridView.Refresh()

        '================================================================
        ' ADD TO THE VIEWS GRID - THE SHEET NUMBER WITH COLLECTION PARTS:

        Dim VSheetNumColumn As DataGridViewComboBoxColumn = TryCast(ManageViewsDataGridView.Columns("ManageViewsGridSheetNum"), DataGridViewComboBoxColumn)
        If VSheetNumColumn IsNot Nothing Then
            Dim SheetFilter As New FilteredElementCollector(MyDoc)
            Dim SheetClassFilter As ElementClassFilter = New ElementClassFilter(GetType(ViewSheet), False)
            Dim SheetCol As ICollection(Of Element) = SheetFilter.WherePasses(SheetClassFilter).ToElements()
            Dim SheetList As New List(Of String)

            Dim cnt As Integer = 0
            For Each elem In SheetCol
                cnt += 1
                Dim Vsheet As ViewSheet = TryCast(elem, ViewSheet)
                If Vsheet IsNot Nothing Then
                    Dim SheetNum As String = Vsheet.SheetNumber
                    ' A collection name is appended only when it is non-blank and not "<None>".
                    ' For example, sheet A101 in collection "Issue" becomes "A101[Collection:
                    ' Issue]", with no space before the bracket.
                    Dim tempParam = Vsheet.Parameter(BuiltInParameter.SHEET_COLLECTION)
                    Dim tempVal As String = tempParam?.AsValueString
                    If tempVal IsNot Nothing Then
                        If tempVal.Trim <> "" And tempVal.Trim <> "<None>" Then
                            SheetNum &= "[Collection: " & tempVal & "]"
                        End If
                    End If

                    SheetList.Add(SheetNum)
                End If
            Next
            ' "" and "---" are added as extra choices beside the real sheet numbers. Sort then
            ' places them among the other entries.
            SheetList.Add("")
            SheetList.Add("---")
            SheetList.Sort()
            VSheetNumColumn.DataSource = SheetList
        End If

        ' Restores the state set at the start of this method, before the custom column is
        ' refreshed.
        SetDataGridViewsBackToDynamic()
        ' The custom column's values are only recomputed while that column is shown.
        If ManageSheetsDataGridView.Columns("ColumnCustom").Visible Then UpdateCustomSheetColumnValues()
    End Sub

    ''' <summary>
    ''' Resolves the linked model named in LinkedModelComboBox, then walks its views once. Views
    ''' carrying a detail number become viewport rows. Floor, ceiling, engineering and area plans
    ''' are added to both the dependent-views grid and the plan-create grid. When
    ''' ComputeViewportLocations is False, the per-view sheet search is skipped and the location
    ''' cells read "&lt;not computed&gt;".
    ''' </summary>
    Private Sub RefreshLinkedViewsLists(ComputeViewportLocations As Boolean)

        'DO NOT ALLOW WITHOUT DONE INITIALIZING:
        If DoneInitializing = False Then Exit Sub
        If LinkedModelComboBox.Text = "" Then Exit Sub

        Dim LinkedModelDoc As Document = GetDocumentFromDocumentName(LinkedModelComboBox.Text)
        Dim tools As New GeneralTools
        Dim LinkedViewCollection As ICollection(Of Element) = ReturnElementCollectionFromCategory(BuiltInCategory.OST_Views, LinkedModelDoc)
        Dim collectorx As FilteredElementCollector = New FilteredElementCollector(LinkedModelDoc)
        ' Every viewport in the linked model is collected once here and handed to GetSheetForView
        ' for each placed view, instead of being re-collected per view.
        Dim FilteredSheetCollectionList As IList(Of Element) = collectorx.OfClass(GetType(Viewport)).ToElements()

        'BEGIN REFRESH:
        DoneInitializing = False
        LinkedDependentViewsForReferenceDataGridView.Rows.Clear()
        LinkedViewPlansForCreateTabDataGridView.Rows.Clear()
        LinkedViewportsDataGridView.Rows.Clear()
        DoneInitializing = True

        ProgressBottomLabel.Text = "Gathering Linked View Data.."
        ' One step per collected element, so Value reaches Maximum exactly when the loop ends
        ' without cancelling.
        ProgressBarBottom.Maximum = LinkedViewCollection.Count
        ProgressBottomLabel.Visible = True
        ProgressBarBottom.Visible = True
        ProgressBottomLabel.Refresh()
        ProgressCancelButton.Visible = True
        ProgressBarBottom.Value = 0

        For Each elem In LinkedViewCollection
            ProgressBarBottom.Value += 1
            ' On every fifth element the bar is repainted and Windows messages are pumped. This
            ' keeps the window responsive and lets HasCancelled change before the check just
            ' below.
            If ProgressBarBottom.Value Mod 5 = 0 Then
                ProgressBarBottom.Refresh()
                Application.DoEvents()
            End If
            ' Rows already added stay in the grids, and the sorting and shading after the loop
            ' still run on those partial results.
            If HasCancelled Then
                MsgBox("User Cancelled.", MsgBoxStyle.ApplicationModal, "User Cancelled")
                ProgressCancelButton.Visible = False
                Exit For
            End If

            Dim viewx As View = TryCast(elem, View)
            If viewx IsNot Nothing Then

                If viewx.IsTemplate Then Continue For
                Try
                    Dim ViewName As String = elem.Name
                    ' When a view has no template, GetElement finds nothing, TemplateName stays
                    ' "", and the crop labels below are used instead.
                    Dim ViewTemp As Parameter = elem.Parameter(BuiltInParameter.VIEW_TEMPLATE)
                    Dim ViewTempId As ElementId = Nothing
                    If ViewTemp IsNot Nothing Then ViewTempId = ViewTemp.AsElementId
                    Dim TemplateElement As Element = Nothing
                    If ViewTempId IsNot Nothing Then TemplateElement = LinkedModelDoc.GetElement(ViewTempId)
                    Dim TemplateName As String = ""
                    If TemplateElement IsNot Nothing Then TemplateName = TemplateElement.Name
                    ' The template cell is never left blank. It shows "[Custom Crop Shape]" when a
                    ' non-rectangular crop shape is set, otherwise "[Crop Region]".
                    If TemplateName = "" Then
                        Dim cropMgr As ViewCropRegionShapeManager = viewx.GetCropRegionShapeManager()
                        If cropMgr.ShapeSet Then
                            TemplateName = "[Custom Crop Shape]"
                        End If
                        If TemplateName = "" Then
                            TemplateName = "[Crop Region]"
                        End If

                    End If
                    ' The integer scale is converted to text implicitly. For example, 96 becomes
                    ' "96".
                    Dim ViewScale As String = viewx.Scale
                    Dim ViewRefDetailNum As String = ""
                    Dim ViewRefDetail As Parameter = elem.Parameter(BuiltInParameter.VIEWPORT_DETAIL_NUMBER)
                    ' In Visual Basic a Nothing string compares equal to "", so a parameter with
                    ' no value is treated like an empty detail number in the test below.
                    If ViewRefDetail IsNot Nothing Then ViewRefDetailNum = ViewRefDetail.AsString

                    Dim ViewportScale As String = ""
                    Dim ViewportXLocation As String = ""
                    Dim ViewportAngleRot As String = ""
                    Dim ViewportLabel As String = ""

                    'AQUIRE VIEWPORT DETAILS - if exist:
                    If ViewRefDetailNum <> "" And ViewRefDetailNum <> "---" Then
                        Dim FoundSheet As ViewSheet = Nothing
                        If ComputeViewportLocations = True Then
                            'find sheet with this view
                            FoundSheet = GetSheetForView(LinkedModelDoc, FilteredSheetCollectionList, viewx.Id)
                            If FoundSheet IsNot Nothing Then
                                'get viewport on this sheet:
                                ViewportLabel = FoundSheet.Name

                                ' The first viewport on the sheet that shows this view is used,
                                ' and the search stops there.
                                For Each vpId As ElementId In FoundSheet.GetAllViewports()
                                    Dim vp = TryCast(LinkedModelDoc.GetElement(vpId), Viewport)
                                    If vp.ViewId = viewx.Id Then
                                        Try
                                            Dim Location = elem.Parameter(Autodesk.Revit.DB.BuiltInParameter.VIEWPORT_BOX_CENTER_X)
                                            If Location IsNot Nothing Then ViewportXLocation = ConvertFeetToProjectUnits(Location.AsDouble).ToString

                                            Dim ScaleVal = elem.Parameter(Autodesk.Revit.DB.BuiltInParameter.VIEW_SCALE)
                                            If ScaleVal IsNot Nothing Then ViewportScale = ScaleVal.AsValueString

                                            Dim RotationVal = elem.Parameter(Autodesk.Revit.DB.BuiltInParameter.VIEWPORT_ROTATION)
                                            If RotationVal IsNot Nothing Then ViewportAngleRot = ConvertFeetToProjectUnits(RotationVal.AsDouble).ToString
                                        Catch ex As Exception
                                            Dim test = ""
                                        End Try
                                        Exit For
                                    End If
                                Next
                            End If
                        Else
                            ViewportXLocation = "<not computed>"
                            ViewportAngleRot = "<not computed>"
                        End If
                        ' Cell order is detail number, sheet name, view name, scale, X location,
                        ' rotation. The final sort on column 0 orders by detail number.
                        LinkedViewportsDataGridView.Rows.Add(ViewRefDetailNum, ViewportLabel, ViewName, ViewportScale, ViewportXLocation, ViewportAngleRot)
                    End If

                    ' Only plan view types feed the two plan grids. Other placed views appear only
                    ' in the viewports grid.
                    If viewx.ViewType = ViewType.FloorPlan Or viewx.ViewType = ViewType.CeilingPlan Or viewx.ViewType = ViewType.EngineeringPlan Or viewx.ViewType = ViewType.AreaPlan Then
                        'LOAD UP THE DEPENDENT VIEW SETUP GRID:
                        Dim ViewDependAsmt As Parameter = elem.Parameter(BuiltInParameter.VIEW_ASSOCIATE_ELEM_ID)
                        Dim ViewDependString As String = ""
                        If ViewDependAsmt IsNot Nothing Then ViewDependString = If(ViewDependAsmt.AsString, "")
                        ' When the association text contains "prim" in any case, the template
                        ' label is replaced with "[USE DEPENDENTS]".
                        If ViewDependString.ToLower.Contains("prim") Then TemplateName = "[USE DEPENDENTS]"

                        LinkedDependentViewsForReferenceDataGridView.Rows.Add(ViewName, TemplateName, ViewScale, ViewDependString)
                        LinkedViewPlansForCreateTabDataGridView.Rows.Add(ViewName, TemplateName, ViewScale, ViewDependString)
                    End If
                Catch ex As Exception
                    Dim test = ""
                End Try
            End If

        Next

        ProgressBottomLabel.Text = "Finishing..."
        ProgressBarBottom.Value = 0
        ProgressBottomLabel.Visible = False
        ProgressBarBottom.Visible = False
        ' Reset here so a cancel during this run does not stop the next refresh immediately.
        HasCancelled = False
        ProgressCancelButton.Visible = False
        LinkedDependentViewsForReferenceDataGridView.Sort(LinkedDependentViewsForReferenceDataGridView.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
        ' Rows whose association text contains "Dependent on" get all four cells shaded light
        ' grey. The shading is applied after the sort so it follows the final row order.
        For Each row As DataGridViewRow In LinkedDependentViewsForReferenceDataGridView.Rows
            If row.Cells(3).Value IsNot Nothing Then
                If row.Cells(3).Value.ToString.Contains("Dependent on") Then
                    row.Cells(0).Style.BackColor = System.Drawing.Color.LightGray
                    row.Cells(1).Style.BackColor = System.Drawing.Color.LightGray
                    row.Cells(2).Style.BackColor = System.Drawing.Color.LightGray
                    row.Cells(3).Style.BackColor = System.Drawing.Color.LightGray
                End If
            End If
        Next
        LinkedDependentViewsForReferenceDataGridView.Refresh()

        ' The plan-create grid receives the same sort and shading as the reference grid, since
        ' both were filled with identical rows.
        LinkedViewPlansForCreateTabDataGridView.Sort(LinkedViewPlansForCreateTabDataGridView.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
        For Each row As DataGridViewRow In LinkedViewPlansForCreateTabDataGridView.Rows
            If row.Cells(3).Value IsNot Nothing Then
                If row.Cells(3).Value.ToString.Contains("Dependent on") Then
                    row.Cells(0).Style.BackColor = System.Drawing.Color.LightGray
                    row.Cells(1).Style.BackColor = System.Drawing.Color.LightGray
                    row.Cells(2).Style.BackColor = System.Drawing.Color.LightGray
                    row.Cells(3).Style.BackColor = System.Drawing.Color.LightGray
                End If
            End If
        Next
        LinkedViewPlansForCreateTabDataGridView.Refresh()
        ' Detail numbers are sorted as text, so "10" appears before "2".
        LinkedViewportsDataGridView.Sort(LinkedViewportsDataGridView.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
        LinkedViewportsDataGridView.Refresh()
    End Sub

End Class
