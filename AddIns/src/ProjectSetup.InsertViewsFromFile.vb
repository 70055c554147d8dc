Imports System.ComponentModel
Imports System.IO
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the linked-model combo text from just before the "use current model" box was checked,
    ''' so that unchecking it can put that text back.
    ''' </summary>
    Dim PreviouslySelectedLink As String




    ''' <summary>
    ''' Stopping the timer first makes each run of typing cause one refresh, not one refresh per
    ''' tick.
    ''' </summary>
    Private Sub SheetsSearchTimer_Tick(sender As Object, e As EventArgs) Handles SheetsSearchTimer.Tick
        SheetsSearchTimer.Stop()
        RefreshCurrentSheetsLists()

        ' After the lists are rebuilt, focus goes back to the search box and the caret moves to
        ' the end of the text, so the user can keep typing where they left off.
        ManageSheetsSearchBox.Focus()
        Try
            ManageSheetsSearchBox.Select(ManageSheetsSearchBox.Text.Length, 0)
        Catch ex As Exception
            Dim m = ""
        End Try


        ' A tinted background shows that a filter is active. Assigning a new (empty) Color returns
        ' the box to its default background.
        If Not ManageSheetsSearchBox.Text = "" Then
            ManageSheetsSearchBox.BackColor = System.Drawing.Color.LightGoldenrodYellow
        Else
            ManageSheetsSearchBox.BackColor = New System.Drawing.Color
        End If
    End Sub


    ''' <summary>
    ''' Counts distinct sheets, not selected cells. The ID comes from column 0 of each selected
    ''' cell's row, so selecting three cells in one row counts as 1. Rows with an empty ID are
    ''' ignored.
    ''' </summary>
    Private Sub ManageSheetsDataGridView_SelectionChanged(sender As Object, e As EventArgs) Handles ManageSheetsDataGridView.SelectionChanged

        Dim SelectedSheets As New List(Of String)
        For Each itm As DataGridViewCell In ManageSheetsDataGridView.SelectedCells
            Dim SheetId As String = ""
            ' EditedFormattedValue includes any edit that has not been committed yet, so the count
            ' matches what the grid currently shows.
            SheetId = ManageSheetsDataGridView.Rows(itm.RowIndex).Cells(0).EditedFormattedValue
            If SheetId = "" Then Continue For

            If SelectedSheets.Contains(SheetId) = False Then SelectedSheets.Add(SheetId)
        Next
        LabelNumSelectedSheets.Text = SelectedSheets.Count & " Selected Sheets"
    End Sub
    ''' <summary>
    ''' Same distinct-row count as the sheets handler, applied to the views grid. Selecting cells in
    ''' rows 2, 2 and 5 gives "2 Selected Views".
    ''' </summary>
    Private Sub ManageViewsDataGridView_SelectionChanged(sender As Object, e As EventArgs) Handles ManageViewsDataGridView.SelectionChanged
        ' Also keeps the snapshot for multi-cell edits current when the selection moves by keyboard.
        selected = ManageViewsDataGridView.SelectedCells

        Dim SelectedViews As New List(Of String)
        For Each itm As DataGridViewCell In ManageViewsDataGridView.SelectedCells
            Dim ViewId As String = ""
            ViewId = ManageViewsDataGridView.Rows(itm.RowIndex).Cells(0).EditedFormattedValue
            If ViewId = "" Then Continue For

            If SelectedViews.Contains(ViewId) = False Then SelectedViews.Add(ViewId)
        Next
        LabelNumSelectedViews.Text = SelectedViews.Count & " Selected Views"
    End Sub


    ''' <summary>
    ''' Gathers the distinct view IDs from the selected rows, then sets all four annotation crop
    ''' offsets on each view inside one transaction. Views owned by another user are skipped and
    ''' listed afterwards in an ErrorViewer dialog. A final message box always appears, even if some
    ''' views failed.
    ''' </summary>
    Private Sub ButtonMinAnnotationCrop_Click(sender As Object, e As EventArgs) Handles ButtonMinAnnotationCrop.Click

        Dim ErrorList As New List(Of String)

        Dim SelectedViewelemList As New List(Of ElementId)
        For Each itm As DataGridViewCell In ManageViewsDataGridView.SelectedCells
            Dim ViewId As String = ""
            ViewId = ManageViewsDataGridView.Rows(itm.RowIndex).Cells(0).EditedFormattedValue
            If ViewId = "" Then Continue For
            ' Column 0 holds the element ID as text. It is converted to an integer to build the
            ' ElementId. ElementId compares by value, so the same view selected in several cells
            ' is only added once.
            Dim ViewElemId = New ElementId(CInt(ViewId))
            If SelectedViewelemList.Contains(ViewElemId) = False Then SelectedViewelemList.Add(ViewElemId)
        Next


        ' All views are changed in this single transaction. It is committed after the loop even if
        ' the outer Catch ran, so changes already made to earlier views are kept.
        Dim t As New Transaction(MyDoc, "Minimize Annotation Crop")
        t.Start()
        Dim ReportString As String = ""
        Try
            ProgressBottomLabel.Text = "Minimize Annotation Crop.."
            ' The bar's maximum equals the number of distinct views. The bar moves forward before
            ' any skip check, so skipped views still count toward progress.
            ProgressBarBottom.Maximum = SelectedViewelemList.Count
            ProgressBarBottom.Value = 0
            ProgressBottomLabel.Visible = True
            ProgressBarBottom.Visible = True
            ProgressBottomLabel.Refresh()
            Me.Refresh()
            Application.DoEvents()

            For Each ViewElemId In SelectedViewelemList
                Try

                    ProgressBarBottom.Value += 1
                    ProgressBarBottom.Refresh()
                    ' The UI is only pumped on every fifth view, so the form stays responsive
                    ' without the cost of calling DoEvents for every element.
                    If ProgressBarBottom.Value Mod 5 = 0 Then Application.DoEvents()


                    Dim TheView = CType(MyDoc.GetElement(ViewElemId), View)
                    If TheView Is Nothing Then Continue For

                    ' Checkout status only applies to workshared documents. Non-workshared models
                    ' go straight to editing the crop.
                    If MyDoc.IsWorkshared Then
                        Dim TheCheckoutStatus As CheckoutStatus = WorksharingUtils.GetCheckoutStatus(MyDoc, ViewElemId)
                        If TheCheckoutStatus = CheckoutStatus.OwnedByOtherUser Then
                            Dim tooltip As WorksharingTooltipInfo = WorksharingUtils.GetWorksharingTooltipInfo(MyDoc, ViewElemId)
                            ' The message includes the current owner taken from the worksharing
                            ' tooltip. Identical messages are stored once.
                            Dim ErrMessage = "View: " & TheView.Name & " is owned by another user and was skipped. Current owner is " & tooltip.Owner
                            If Not ErrorList.Contains(ErrMessage) Then ErrorList.Add(ErrMessage)
                            Continue For
                        End If
                    End If

                    Dim CRManager As ViewCropRegionShapeManager = TheView.GetCropRegionShapeManager
                    ' Views that have no crop manager, or whose type cannot have an annotation
                    ' crop, are skipped without being reported.
                    If CRManager Is Nothing Then Continue For
                    If Not CRManager.CanHaveAnnotationCrop Then Continue For

                    ' All four sides get the same small offset, 1/96, in the document's internal
                    ' length units. This pulls the annotation crop in close around the model crop.
                    CRManager.BottomAnnotationCropOffset = 1 / 96
                    CRManager.TopAnnotationCropOffset = 1 / 96
                    CRManager.LeftAnnotationCropOffset = 1 / 96
                    CRManager.RightAnnotationCropOffset = 1 / 96

                Catch ex As Exception
                    ' An exception on one view is swallowed here, so the remaining views are still
                    ' processed.
                    Dim m = ""

                End Try
            Next


        Catch ex As Exception
            MsgBox("Error: " & ex.Message)
        End Try
        ' The progress controls are reset and hidden before the commit and the dialogs, so they no
        ' longer look busy once the work is done.
        ProgressBottomLabel.Text = "Idle..."
        ProgressBarBottom.Value = 0
        ProgressBottomLabel.Visible = False
        ProgressBarBottom.Visible = False

        t.Commit()

        Try
            ' Every skipped-view message is loaded into the ErrorViewer list box and shown
            ' modally. Any failure while showing it is reported by a plain message box instead.
            If ErrorList.Count > 0 Then
                Dim ErrorView = New ErrorViewer
                For Each item In ErrorList

                    ErrorView.CircuitsListBox.Items.Add(item)

                Next
                ErrorView.ShowDialog()
            End If
        Catch ex As Exception
            MsgBox("Unable to display list of errors.")
        End Try

        MsgBox("Done minimizing annotation crop." & vbCrLf & vbCrLf & ReportString, Title:="Minimize Annotation Crop")


    End Sub

    Private Sub CheckBoxAnnotationsOff_CheckedChanged(sender As Object, e As EventArgs)

        ' Nothing happens while the flag is off. When it runs, both
        ' the project and linked view lists are rebuilt with the checkbox state.
        If Not DoneInitializing Then Exit Sub
        RefreshProjectViewsLists(ManageViewportLocationsCheckBox.Checked)
        RefreshLinkedViewsLists(ManageViewportLocationsCheckBox.Checked)

        ' With viewport locations on, the compute button is hidden and the views grid is made
        ' narrower. This leaves room for the linked viewports grid, its label and the paste
        ' controls, which are shown to match the checkbox.
        If ManageViewportLocationsCheckBox.Checked Then
            ComputeSelectedButton.Visible = False
            ManageViewsDataGridView.Width = Me.Width - 597
        Else
            ComputeSelectedButton.Visible = True
            ManageViewsDataGridView.Width = Me.Width - 307
        End If
        LinkedViewportsDataGridView.Visible = ManageViewportLocationsCheckBox.Checked
        LinkedViewportsLabel.Visible = ManageViewportLocationsCheckBox.Checked
        ManageViewsPasteXYButton.Visible = ManageViewportLocationsCheckBox.Checked
        ManageviewspasteLabel.Visible = ManageViewportLocationsCheckBox.Checked

    End Sub
    ''' <summary>
    ''' Checking the box saves the current combo text before replacing it with the current
    ''' document's central name. Unchecking puts the saved text back. In both cases the linked views
    ''' list is then refreshed.
    ''' </summary>
    Private Sub CheckBoxUseCurrentModelForLink_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxUseCurrentModelForLink.CheckedChanged

        If Not DoneInitializing Then Exit Sub
        If CheckBoxUseCurrentModelForLink.Checked Then
            PreviouslySelectedLink = LinkedModelComboBox.Text
            LinkedModelComboBox.Text = GetDocCentralName(MyDoc)
        Else
            LinkedModelComboBox.Text = PreviouslySelectedLink
        End If

        RefreshLinkedViewsLists(ManageViewportLocationsCheckBox.Checked)
    End Sub


    Private Sub ButtonSelectRVTFile_Click(sender As Object, e As EventArgs) Handles ButtonSelectRVTFile.Click
        SelectRVTFile()
    End Sub


    ''' <summary>
    ''' On machines in one particular user domain, the dialog starts in a network folder, but only
    ''' if that folder exists. Otherwise the dialog uses its default location.
    ''' </summary>
    Private Sub SelectRVTFile()

        Dim fileDialog1 As New OpenFileDialog
        If Environment.UserDomainName.ToUpper = "EXAMPLECORP" Then
            Dim NetworkTemplatePath As String = "\\fileserver.example\Revit\Details"
            NetworkTemplatePath = FileRoutines.ConvertPathToClosestTTNetworkResource(NetworkTemplatePath)
            If Directory.Exists(NetworkTemplatePath) Then
                fileDialog1.InitialDirectory = NetworkTemplatePath
            End If
        End If
        fileDialog1.Filter = "Revit|*.rvt|All files (*.*)|*.*"
        Dim TheDialogResult As DialogResult = fileDialog1.ShowDialog()
        If TheDialogResult = DialogResult.OK Then
            Try
                ' The flag is off only while the path text is written, so handlers guarded by it
                ' ignore that change. Loading and filling the grid then run with the flag back on.
                DoneInitializing = False
                TextBoxRVTFilePath.Text = fileDialog1.FileName
                DoneInitializing = True
                GetCurrentViewListFromRVTFile(TextBoxRVTFilePath.Text)
                FillDataGridFromCurrentViewList()
            Catch ex As Exception
                MsgBox("Cannot load File: " & fileDialog1.FileName & vbCrLf & "Error: " & ex.ToString)
            End Try
        End If

    End Sub

    ''' <summary>
    ''' If a document with exactly this path is already open, it is reused. Otherwise the file is
    ''' opened, but only if it exists on disk. If opening fails, the method returns before clearing,
    ''' so the previous lists stay as they were.
    ''' </summary>
    Private Sub GetCurrentViewListFromRVTFile(RVTFilePath As String)

        Dim RVTFileDoc As Document = Nothing
        For Each openedDoc As Document In MyApp.Application.Documents
            If RVTFilePath = openedDoc.PathName Then RVTFileDoc = openedDoc
        Next
        If RVTFileDoc Is Nothing And File.Exists(RVTFilePath) Then
            Try
                RVTFileDoc = MyApp.Application.OpenDocumentFile(RVTFilePath)
            Catch ex As Exception
                MsgBox("The following document failed to load: " & RVTFilePath & vbCrLf & ex.Message, MsgBoxStyle.OkOnly, "Load Failed")
                Return
            End Try
        End If
        ' If no document was found and the file does not exist, both lists are cleared and stay
        ' empty, so the grid shows nothing.
        CurrentListOfInsertViewsAvailable.Clear()
        CurrentListOfInsertGroupsAvailable.Clear()
        If RVTFileDoc IsNot Nothing Then


            ' The collector is limited to the sheet, schedule and view categories, and element
            ' types are excluded. Any element that is not a View is dropped in the loop.
            Dim AnnoFilter = New LogicalOrFilter(
                            New ElementCategoryFilter(BuiltInCategory.OST_Sheets),
                            New LogicalOrFilter(New ElementCategoryFilter(BuiltInCategory.OST_Schedules),
                                    New ElementCategoryFilter(BuiltInCategory.OST_Views))
                                                )

            Dim ColAnno As IList(Of Element) = New FilteredElementCollector(RVTFileDoc).WherePasses(AnnoFilter).WhereElementIsNotElementType.ToElements
            For Each e In ColAnno
                Dim v As View = TryCast(e, View)
                If v Is Nothing Then Continue For

                ' Adds printable, non-template views of the listed kinds, such as drafting views
                ' and legends.
                If v.IsTemplate = False And v.CanBePrinted = True Then
                    If v.ViewType = ViewType.Schedule Or
                        v.ViewType = ViewType.DraftingView Or
                        v.ViewType = ViewType.Rendering Or
                        v.ViewType = ViewType.Detail Or
                        v.ViewType = ViewType.Legend Then

                        CurrentListOfInsertViewsAvailable.Add(v)
                    End If
                End If

                ' Schedules that are not view-specific are also added through this check, whether
                ' or not they are printable.
                If v.IsTemplate = False And v.ViewType = ViewType.Schedule Then
                    Dim v2 As ViewSchedule = TryCast(e, ViewSchedule)
                    If v2.ViewSpecific = True Then
                        'add nothing
                    ElseIf Not CurrentListOfInsertViewsAvailable.Contains(v) Then
                        CurrentListOfInsertViewsAvailable.Add(v)
                    End If
                End If

                ' A sheet is offered only if every view placed on it is a drafting view, schedule
                ' or legend. For example, a sheet with a legend and a drafting view is added, but
                ' one holding a floor plan is not.
                If v.IsTemplate = False And v.CanBePrinted = True Then
                    If v.ViewType = ViewType.DrawingSheet Then
                        Dim vSheet As ViewSheet = TryCast(e, ViewSheet)
                        Dim ViewSet = vSheet.GetAllPlacedViews
                        Dim FoundActualView = False

                        For Each vId In ViewSet

                            Dim v1e = RVTFileDoc.GetElement(vId)
                            If v1e Is Nothing Then Continue For
                            Dim v1v = TryCast(v1e, View)
                            If v1v Is Nothing Then Continue For
                            If Not v1v.ViewType = ViewType.DraftingView And
                                Not v1v.ViewType = ViewType.Schedule And
                                Not v1v.ViewType = ViewType.Legend Then
                                FoundActualView = True
                                Exit For
                            End If
                        Next
                        If Not FoundActualView Then
                            CurrentListOfInsertViewsAvailable.Add(v)
                        End If
                    End If
                End If

            Next

            ' Every group type in the file is added first. The next steps then remove some of
            ' them.
            Dim collectorGroups = New FilteredElementCollector(RVTFileDoc).OfClass(GetType(GroupType))
            For Each e In collectorGroups
                CurrentListOfInsertGroupsAvailable.Add(e)
            Next

            'This next section tries to pick one "attached detail group type" from each group name in the file
            'The error when selecting an individual attached detail group in that not the top level one.
            Dim ListOfTopLevelAttachDetailGroupsInFiles As New List(Of ElementId)

            ' Each item from the collector above is a GroupType, so the cast succeeds. Only the
            ' first ID from GetAvailableAttachedDetailGroupTypeIds is kept. Groups with none
            ' contribute nothing.
            For Each Grp As GroupType In CurrentListOfInsertGroupsAvailable
                Dim TheTopAttachedDetailGroup As ElementId = ElementId.InvalidElementId
                For Each AttDetGrpId In Grp.GetAvailableAttachedDetailGroupTypeIds()
                    TheTopAttachedDetailGroup = AttDetGrpId
                    Exit For
                Next
                If Not TheTopAttachedDetailGroup.Equals(ElementId.InvalidElementId) Then
                    ListOfTopLevelAttachDetailGroupsInFiles.Add(TheTopAttachedDetailGroup)
                End If

            Next

            For Each GrpTypeId In ListOfTopLevelAttachDetailGroupsInFiles
                Try
                    ' Removes every list entry whose own element ID equals one of the collected IDs.
                    ' Errors from this are ignored.
                    CurrentListOfInsertGroupsAvailable.RemoveAll(Function(x) x.Id = GrpTypeId)
                Catch ex As Exception
                End Try
            Next

        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the grid from the two lists each time. Each row holds name, type text and source
    ''' path. Sheets show as "number: name" and groups are prefixed "[Group]".
    ''' </summary>
    Private Sub FillDataGridFromCurrentViewList()

        DataGridInsertViewList.Rows.Clear()

        If InsertViewsSearchBox.Text = "" Then
            For Each itm In CurrentListOfInsertViewsAvailable
                Dim ItmName As String = itm.Name
                If itm.ViewType = ViewType.DrawingSheet Then
                    Dim vSheet As ViewSheet = itm
                    ItmName = vSheet.SheetNumber & ": " & itm.Name
                End If
                DataGridInsertViewList.Rows.Add(ItmName, itm.ViewType.ToString, itm.Document.PathName)
            Next

            For Each itm In CurrentListOfInsertGroupsAvailable
                Dim ItmName As String = "[Group]" & itm.Name
                DataGridInsertViewList.Rows.Add(ItmName, "Group", itm.Document.PathName)
            Next
        Else
            ' The filter is a case-insensitive substring match on the name, the view type text or
            ' the file path. Typing "legend" finds every Legend view and any name containing that
            ' word.
            For Each itm In CurrentListOfInsertViewsAvailable
                Dim ItmName As String = itm.Name
                If itm.ViewType = ViewType.DrawingSheet Then
                    Dim vSheet As ViewSheet = itm
                    ItmName = vSheet.SheetNumber & ": " & itm.Name
                End If

                If ItmName.ToLower.Contains(InsertViewsSearchBox.Text.ToLower) Or
                itm.ViewType.ToString.ToLower.Contains(InsertViewsSearchBox.Text.ToLower) Or
                itm.Document.PathName.ToLower.Contains(InsertViewsSearchBox.Text.ToLower) Then

                    DataGridInsertViewList.Rows.Add(ItmName, itm.ViewType.ToString, itm.Document.PathName)
                End If

            Next
            ' Group rows are matched only on the prefixed name and the path. Searching "group"
            ' still finds every group because the "[Group]" prefix is part of the name.
            For Each itm In CurrentListOfInsertGroupsAvailable
                Dim ItmName As String = "[Group]" & itm.Name
                If ItmName.ToLower.Contains(InsertViewsSearchBox.Text.ToLower) Or
                    itm.Document.PathName.ToLower.Contains(InsertViewsSearchBox.Text.ToLower) Then
                    DataGridInsertViewList.Rows.Add(ItmName, "Group", itm.Document.PathName)
                End If
            Next
        End If
        DataGridInsertViewList.AutoResizeRows()
        DataGridInsertViewList.AutoResizeColumns()

        Dim direction As System.ComponentModel.ListSortDirection = System.ComponentModel.ListSortDirection.Ascending
        ' Rows are sorted ascending by the first column, the displayed name.
        DataGridInsertViewList.Sort(DataGridInsertViewList.Columns(0), direction)

    End Sub
    Private Sub AddToListButton_Click(sender As Object, e As EventArgs) Handles AddToListButton.Click
        AddSelectedViewsToList()
    End Sub

    ''' <summary>
    ''' Copies the selected rows into the selected-views grid. A row is skipped if all three of its
    ''' cells (name, type, path) match a row that is already there, so the same name from a
    ''' different file is still added.
    ''' </summary>
    Private Sub AddSelectedViewsToList()

        If DataGridInsertViewList.SelectedRows.Count = 0 Then
            Exit Sub
        End If

        ' The flag stays off while rows are added, sorted and optionally path-converted, so
        ' handlers guarded by it do not react to these changes. It is turned back on before
        ' previews are generated.
        DoneInitializing = False

        For i = 0 To DataGridInsertViewList.SelectedRows.Count - 1

            Dim row As DataGridViewRow = DataGridInsertViewList.SelectedRows.Item(i)

            Dim rowAlreadyExists As Boolean = False
            For Each DataRow As DataGridViewRow In DataGridViewInsertViewsSelected.Rows
                If DataRow.Cells(0).Value = row.Cells(0).Value And
                    DataRow.Cells(1).Value = row.Cells(1).Value And
                    DataRow.Cells(2).Value = row.Cells(2).Value Then
                    rowAlreadyExists = True
                    Exit For
                End If
            Next
            If Not rowAlreadyExists Then
                DataGridViewInsertViewsSelected.Rows.Add(row.Cells(0).Value, row.Cells(1).Value, row.Cells(2).Value)
            End If
        Next
        DataGridViewInsertViewsSelected.AutoResizeRows()
        DataGridViewInsertViewsSelected.AutoResizeColumns()

        Dim direction As ComponentModel.ListSortDirection = ComponentModel.ListSortDirection.Ascending
        DataGridViewInsertViewsSelected.Sort(DataGridViewInsertViewsSelected.Columns(0), direction)

        If CheckBoxConvertPathAndVersion.Checked Then ConvertInsertViewsDataGridPathsAndVersions(True)

        DoneInitializing = True

        If CheckBoxShowPreviews.Checked Then GeneratePreviewsOfSelectedViews()
        ' Runs last so the red marking reflects the paths as they are after any conversion above.
        MarkMissingFileRowsRed()
    End Sub
    ''' <summary>
    ''' Checks the file path in column 2 of every selected row. Rows whose file is missing are
    ''' colored red and others are reset to black, so a row whose file reappears loses its red. The
    ''' label is shown if at least one row is missing.
    ''' </summary>
    Private Sub MarkMissingFileRowsRed()

        MissingFileLabel.Visible = False
        For Each row As DataGridViewRow In DataGridViewInsertViewsSelected.Rows
            ' Rows with no path value keep whatever colors they already had and do not affect the
            ' label.
            If Not row.Cells(2).Value Is Nothing Then
                If Not File.Exists(row.Cells(2).Value.ToString) Then
                    row.Cells(0).Style.ForeColor = Drawing.Color.Red
                    row.Cells(1).Style.ForeColor = Drawing.Color.Red
                    row.Cells(2).Style.ForeColor = Drawing.Color.Red
                    MissingFileLabel.Visible = True
                Else
                    row.Cells(0).Style.ForeColor = Drawing.Color.Black
                    row.Cells(1).Style.ForeColor = Drawing.Color.Black
                    row.Cells(2).Style.ForeColor = Drawing.Color.Black
                End If
            End If
        Next


        LinkedDependentViewsForReferenceDataGridView.Refresh()
    End Sub

    ''' <summary>
    ''' Restarting the timer on every keystroke means the interval is counted from the last change.
    ''' Its Tick handles the actual refresh.
    ''' </summary>
    Private Sub InsertViewsSearchBox_TextChanged(sender As Object, e As EventArgs) Handles InsertViewsSearchBox.TextChanged
        InsertViewsSearchTimer.Stop()
        InsertViewsSearchTimer.Start()

    End Sub

End Class
