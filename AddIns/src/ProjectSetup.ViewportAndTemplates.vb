Imports System.Data.SqlTypes
Imports System.Net.WebRequestMethods
Imports Autodesk.Revit.UI
Imports File = System.IO.File
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI.Selection
Imports System.DirectoryServices
Imports System.DirectoryServices.AccountManagement
Imports System.Windows.Threading


Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form

    'Variables for form

    ''' <summary>
    ''' Does all deletions and re-creations in one transaction, so they form a single undo step; an
    ''' error on one view is caught per view and the loop moves on.
    ''' </summary>
    Private Sub ResetViewportButton_Click(sender As Object, e As EventArgs) Handles ResetViewportButton.Click
        'Select viewport and reassign viewport type.  Viewports can have bad titles after assigning to a sheet
        Dim CmdTransaction As New Transaction(MyDoc, "Reset Viewport Title Position")
        CmdTransaction.Start()

        'Initialize collections
        Dim NewCatCol As Categories = MyDoc.Settings.Categories
        Dim ToolCollection As New GeneralTools
        Dim BadViewports As ICollection(Of Element) = New FilteredElementCollector(MyDoc).
        WherePasses(New LogicalAndFilter(New ElementCategoryFilter(BuiltInCategory.OST_Viewports), New ElementClassFilter(GetType(ElementType), True))).
        ToElements()

        ' The outer Try covers reading the grid as well as the loop, so an id that will not
        ' convert to an integer ends the whole run; the status bar reset and the Commit below
        ' still run.
        Try
            '**********************************************************************
            ' Get view ids from selected cells
            '**********************************************************************
            Dim SelectedViewIds As New List(Of ElementId)
            ' Any selected cell stands for its whole row, and the id is read from column 0 of that
            ' row through EditedFormattedValue, so text still being edited is taken. Selecting two
            ' cells in the row whose column 0 holds 1234 yields one ElementId 1234, because the
            ' Contains check drops the second.
            For Each cell As DataGridViewCell In ManageViewsDataGridView.SelectedCells
                Dim ViewIdString As String = ""
                ViewIdString = ManageViewsDataGridView.Rows(cell.RowIndex).Cells(0).EditedFormattedValue
                ' Rows with an empty id cell are skipped before CInt, which would throw on empty
                ' text.
                If ViewIdString = "" Then Continue For
                Dim ViewId As New ElementId(CInt(ViewIdString))
                If SelectedViewIds.Contains(ViewId) Then Continue For
                SelectedViewIds.Add(ViewId)
            Next

            ProgressBottomLabel.Text = "Applying changes.."
            ' Maximum equals the number of distinct ids and the value is raised before each view
            ' is handled. With 3 ids the bar reads 1, 2, 3 and ends full; with none, the loop
            ' never runs.
            ProgressBarBottom.Maximum = SelectedViewIds.Count
            ProgressBarBottom.Value = 0
            ProgressBottomLabel.Visible = True
            ProgressBarBottom.Visible = True
            ' The work runs on the UI thread without pumping messages, so the label and bar are
            ' repainted explicitly with Refresh.
            ProgressBottomLabel.Refresh()

            Dim catFilter As New FilteredElementCollector(MyDoc)
            ' All viewports in the document are gathered once here and handed to GetSheetForView
            ' for every view, rather than collected again per view.
            Dim allViewports As IList(Of Element) = catFilter.OfClass(GetType(Viewport)).ToElements

            For Each ViewId As ElementId In SelectedViewIds

                'Increment progress bar
                ProgressBarBottom.Value += 1
                ProgressBarBottom.Refresh()

                'Extract views
                Dim ThisView As View = MyDoc.GetElement(ViewId)
                ' Ids that no longer resolve to an element are skipped.
                If ThisView Is Nothing Then Continue For
                Try
                    Dim PrimaryViewId As ElementId = ThisView.GetPrimaryViewId
                    Dim RightViewId As New ElementId(-1)
                    Dim IsScheduleView As Boolean = True
                    Dim ViewportId As ElementId = Nothing
                    Dim OldViewport As Viewport = Nothing
                    Dim ViewType As String = ""
                    ' The view's type text comes from the parameter chosen by this numeric id; if
                    ' the parameter is missing, ViewType stays empty.
                    Dim TypeParameter As Parameter = ThisView.Parameter(CType(-1006601, BuiltInParameter))
                    If TypeParameter IsNot Nothing Then ViewType = TypeParameter.AsString
                    Dim SheetNumber As String = ""
                    Dim ViewsSheetNumber As String = ""
                    Dim ViewsSheetName As String = ""
                    Dim ViewsSheet As ViewSheet
                    ' Only views whose type text is neither empty nor "---" are looked up on a
                    ' sheet; any other view keeps OldViewport as Nothing and is left untouched.
                    If ViewType <> "" And ViewType <> "---" Then

                        'Select viewport
                        ViewsSheet = Nothing
                        ViewsSheet = GetSheetForView(MyDoc, allViewports, ThisView.Id)
                        If ViewsSheet IsNot Nothing Then
                            ViewsSheetName = ViewsSheet.Name
                            ' The sheet's viewports are scanned for the one whose ViewId is this
                            ' view, stopping at the first match.
                            Dim allViewportIds As ICollection(Of ElementId) = ViewsSheet.GetAllViewports()
                            For Each vpId As ElementId In allViewportIds
                                Dim vp As Viewport = MyDoc.GetElement(vpId)
                                If vp.ViewId = ThisView.Id Then
                                    OldViewport = vp
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                    ' No sheet or no matching viewport means nothing is changed for this view.
                    If OldViewport Is Nothing Then
                        ' do nothing
                    Else

                        ' Get viewport type and location
                        Dim PrimaryViewportTypeId As ElementId = OldViewport.GetTypeId()
                        ' The centre is the midpoint of the box outline corners: Min (1, 2, 0) and
                        ' Max (3, 6, 0) give (2, 4, 0). Type and centre are read before the
                        ' delete, since the viewport element is gone afterward.
                        Dim PrimaryViewportCenter As XYZ = (OldViewport.GetBoxOutline.MaximumPoint + OldViewport.GetBoxOutline.MinimumPoint) / 2
                        ' Delete viewport and replace with properly positioned viewport
                        MyDoc.Delete(OldViewport.Id)

                        Dim SheetOutline As BoundingBoxUV = ViewsSheet.Outline
                        Dim SheetMinU As Double = SheetOutline.Min.U
                        Dim SheetMinV As Double = SheetOutline.Min.V

                        ' A fresh viewport for the same view on the same sheet, centred on the old
                        ' centre, takes the place of the deleted one; building it anew is what
                        ' gives the title a new placement.
                        Dim NewViewport As Viewport = Viewport.Create(MyDoc, ViewsSheet.Id, ThisView.Id, PrimaryViewportCenter)
                        Try
                            ' Reapplies the old viewport type to the new viewport. This step has
                            ' its own Try, so a failed type change keeps the new viewport and the
                            ' loop continues.
                            NewViewport.ChangeTypeId(PrimaryViewportTypeId)
                        Catch ex As Exception
                            Dim Dummy As String = ""
                        End Try

                    End If

                Catch ex As Exception
                    Dim Dummy As String = ""
                End Try
            Next

        Catch ex As Exception
            Dim dummy As String = ""
        End Try

        ' update status bar
        ProgressBottomLabel.Text = "Idle..."
        ProgressBarBottom.Value = 0
        ProgressBottomLabel.Visible = False
        ProgressBarBottom.Visible = False

        ' set background color back to original
        ManageViewsDiscardButton.BackColor = Nothing
        ManageViewsApplyChangesButton.BackColor = Nothing
        ' Commit runs after every catch, so viewports already recreated are kept even if the loop
        ' stopped partway; the message box appears only after the commit.
        CmdTransaction.Commit()
        MsgBox("Done resetting selected viewports.  Verify viewport title positions on sheets.", MsgBoxStyle.ApplicationModal, "Reset Viewport Title Position")

    End Sub

    ''' <summary>
    ''' Lets the user pick view template names and passes each one, with False as the third
    ''' argument, to ApplyViewTemplateToView for every distinct view selected in the grid.
    ''' </summary>
    Private Sub ManageViewsApplyTemplateButton_Click(sender As Object, e As EventArgs) Handles ManageViewsApplyTemplateButton.Click
        'Display form with user views
        'User selects view from form
        'Extract selected cells and get views 
        'Loop through selected views and apply view template parameters
        'Refresh views in memory
        'Finish command

        'Clear view template list
        CurrentListOfViewTemplates.Clear()

        'Get all view templates in current document
        Dim ViewTemplates As ICollection(Of Element) = New FilteredElementCollector(MyDoc).
                                                       WherePasses(New ElementCategoryFilter(BuiltInCategory.OST_Views)).
                                                       ToElements()

        'Add view template names to list
        For Each ViewTemplate As Element In ViewTemplates
            ' Only View instances flagged IsTemplate are listed, and only by name, so two
            ' templates that share a name show as identical entries.
            If TypeOf (ViewTemplate) Is View Then
                Dim CurrentView As View = TryCast(ViewTemplate, View)
                If CurrentView.IsTemplate = True Then
                    CurrentListOfViewTemplates.Add(CurrentView.Name)
                End If
            End If
        Next

        'Display form with view template list
        Dim ViewTemplateListForm As New ViewTemplateSelectorForm
        ' Items are cleared and refilled from CurrentListOfViewTemplates, which was cleared above
        ' so that repeated clicks do not pile up names.
        ViewTemplateListForm.ViewTemplateListBox.Items.Clear()
        ViewTemplateListForm.ViewTemplateListBox.Items.AddRange(CurrentListOfViewTemplates.ToArray)
        ' ShowDialog blocks until the selector closes; StatusCancel and SelectedItems are read
        ' from it afterward.
        ViewTemplateListForm.ShowDialog()

        'Get view templates
        If ViewTemplateListForm.StatusCancel = True Then
            ' Cancelling leaves before the transaction starts, so the document and progress bar
            ' are untouched.
            Exit Sub
        Else
            'Initialize transaction
            Dim CmdTransaction As New Transaction(MyDoc, "Apply View Template Properties")
            CmdTransaction.Start()
            Dim ViewCount As Integer = 0
            Try

                Dim SelectedViewIds As New List(Of ElementId)
                ' Ids are gathered as in ResetViewportButton_Click: column 0 of each selected
                ' cell's row, blanks skipped, repeats dropped.
                For Each cell As DataGridViewCell In ManageViewsDataGridView.SelectedCells
                    Dim ViewIdString As String = ""
                    ViewIdString = ManageViewsDataGridView.Rows(cell.RowIndex).Cells(0).EditedFormattedValue
                    If ViewIdString = "" Then Continue For
                    Dim ViewId As New ElementId(CInt(ViewIdString))
                    If SelectedViewIds.Contains(ViewId) Then Continue For
                    SelectedViewIds.Add(ViewId)
                Next

                ProgressBottomLabel.Text = "Applying changes.."
                ProgressBarBottom.Maximum = SelectedViewIds.Count
                ProgressBarBottom.Value = 0
                ProgressBottomLabel.Visible = True
                ProgressBarBottom.Visible = True
                ProgressBottomLabel.Refresh()

                'Extract views and apply changes
                For Each ViewId As ElementId In SelectedViewIds

                    'Increment progress bar
                    ProgressBarBottom.Value += 1
                    ProgressBarBottom.Refresh()

                    'Extract views
                    Dim ThisView As View = MyDoc.GetElement(ViewId)
                    If ThisView Is Nothing Then Continue For
                    ' Each chosen template name is applied to this view in list order. A failure
                    ' is caught so the other views still run, but it also skips the remaining
                    ' names for this view.
                    Try

                        'Loop through selected view templates
                        For Each NewItem As String In ViewTemplateListForm.ViewTemplateListBox.SelectedItems
                            'Apply view templates
                            ApplyViewTemplateToView(ThisView, NewItem, False)
                        Next

                    Catch ex As Exception
                        Dim dummy As String = ""
                    End Try
                Next

            Catch ex As Exception
                ' A failure outside the per-view Try is shown to the user, and the Commit below
                ' still keeps whatever was applied before it.
                MsgBox("Unable to complete command: " & ex.Message)
            End Try

            ' update status bar
            ProgressBottomLabel.Text = "Idle..."
            ProgressBarBottom.Value = 0
            ProgressBottomLabel.Visible = False
            ProgressBarBottom.Visible = False

            CmdTransaction.Commit()
            ' The grid lists are rebuilt only after the commit, passing the current state of the
            ' viewport-locations checkbox.
            RefreshProjectViewsLists(ManageViewportLocationsCheckBox.Checked)
            MsgBox("Completed applying view template properties.", MsgBoxStyle.ApplicationModal, "View Templates Complete")
        End If

    End Sub

    ''' <summary>
    ''' Follows the same flow as ManageViewsApplyTemplateButton_Click, except that only one template
    ''' may be chosen and ApplyViewTemplateToView gets True as its third argument.
    ''' </summary>
    Private Sub ManageViewsLockTemplateButton_Click(sender As Object, e As EventArgs) Handles ManageViewsLockTemplateButton.Click
        'Display form with user views
        'User selects view from form
        'Extract selected cells and get views 
        'Loop through selected views and apply view template parameters
        'Refresh views in memory
        'Finish command

        'Clear view template list
        CurrentListOfViewTemplates.Clear()

        'Get all view templates in current document
        Dim ViewTemplates As ICollection(Of Element) = New FilteredElementCollector(MyDoc).
                                                       WherePasses(New ElementCategoryFilter(BuiltInCategory.OST_Views)).
                                                       ToElements()

        'Add view template names to list
        For Each ViewTemplate As Element In ViewTemplates
            If TypeOf (ViewTemplate) Is View Then
                Dim CurrentView As View = TryCast(ViewTemplate, View)
                If CurrentView.IsTemplate = True Then
                    CurrentListOfViewTemplates.Add(CurrentView.Name)
                End If
            End If
        Next

        'Display form with view template list
        Dim ViewTemplateListForm As New ViewTemplateSelectorForm
        ViewTemplateListForm.ViewTemplateListBox.Items.Clear()
        ViewTemplateListForm.ViewTemplateListBox.Items.AddRange(CurrentListOfViewTemplates.ToArray)
        ' With SelectionMode.One the inner loop below runs at most once per view.
        ViewTemplateListForm.ViewTemplateListBox.SelectionMode = SelectionMode.One
        ViewTemplateListForm.ShowDialog()

        'Get view templates
        If ViewTemplateListForm.StatusCancel = True Then
            Exit Sub
        Else

            'Initialize transaction
            Dim CmdTransaction As New Transaction(MyDoc, "Set View Template")
            CmdTransaction.Start()
            Dim ViewCount As Integer = 0
            Try

                ' The id list is rebuilt on each click from the current grid selection, so it
                ' reflects whatever is selected when the button is pressed.
                Dim SelectedViewIds As New List(Of ElementId)
                For Each cell As DataGridViewCell In ManageViewsDataGridView.SelectedCells
                    Dim ViewIdString As String = ""
                    ViewIdString = ManageViewsDataGridView.Rows(cell.RowIndex).Cells(0).EditedFormattedValue
                    If ViewIdString = "" Then Continue For
                    Dim ViewId As New ElementId(CInt(ViewIdString))
                    If SelectedViewIds.Contains(ViewId) Then Continue For
                    SelectedViewIds.Add(ViewId)
                Next

                ProgressBottomLabel.Text = "Applying changes.."
                ProgressBarBottom.Maximum = SelectedViewIds.Count
                ProgressBarBottom.Value = 0
                ProgressBottomLabel.Visible = True
                ProgressBarBottom.Visible = True
                ProgressBottomLabel.Refresh()

                For Each ViewId As ElementId In SelectedViewIds

                    'Increment progress bar
                    ProgressBarBottom.Value += 1
                    ProgressBarBottom.Refresh()

                    'Extract views
                    Dim ThisView As View = MyDoc.GetElement(ViewId)
                    If ThisView Is Nothing Then Continue For
                    Try

                        'Loop through selected view templates
                        For Each NewItem As String In ViewTemplateListForm.ViewTemplateListBox.SelectedItems
                            'Apply view templates
                            ApplyViewTemplateToView(ThisView, NewItem, True)
                        Next

                    Catch ex As Exception
                        Dim dummy As String = ""
                    End Try
                Next

            Catch ex As Exception
                MsgBox("Unable to complete command: " & ex.Message)
            End Try

            ' update status bar
            ProgressBottomLabel.Text = "Idle..."
            ProgressBarBottom.Value = 0
            ProgressBottomLabel.Visible = False
            ProgressBarBottom.Visible = False

            ' Committing before the refresh means RefreshProjectViewsLists runs against the
            ' document with the template settings already saved.
            CmdTransaction.Commit()

            'Refresh views in memory
            RefreshProjectViewsLists(ManageViewportLocationsCheckBox.Checked)
            MsgBox("Completed setting view template.", MsgBoxStyle.ApplicationModal, "Set View Template")
        End If

    End Sub

End Class
