Imports System.Runtime.InteropServices
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.DB.Analysis
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Events
Imports System.DirectoryServices.AccountManagement
Imports System.Threading
Imports System.Net.Mail
Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form

    Private Sub ManageViewsDuplicateButton_Click(sender As Object, e As EventArgs) Handles ManageViewsDuplicateButton.Click
        Dim SelectedViewIds As New List(Of ElementId)
        For Each cell As System.Windows.Forms.DataGridViewCell In ManageViewsDataGridView.SelectedCells
            'get viewid
            Dim ViewIdString As String = ""
            ' Column 0 of each row holds the view id as text.
            ViewIdString = CType(ManageViewsDataGridView.Rows(cell.RowIndex).Cells(0).EditedFormattedValue, String)
            ' Cells with no id text are skipped.
            If ViewIdString = "" Then
            Else
                Dim ViewId As ElementId = New ElementId(CType(ViewIdString, Integer))
                ' Several selected cells can belong to one row, so each view id is added only
                ' once; selecting three cells of one row duplicates that view once.
                If SelectedViewIds.Contains(ViewId) = False Then
                    SelectedViewIds.Add(ViewId)
                End If
            End If
        Next
        Dim DuplicateOptions = New DuplicateViewOptions
        DuplicateOptions.Text = "Duplicate " & CType(SelectedViewIds.Count, String) & " Selected Views"
        DuplicateOptions.ShowDialog()
        ' A cancelled dialog exits before any transaction is started, so the document is
        ' untouched.
        If DuplicateOptions.StatusCancel Then Exit Sub
        Dim T1 As Autodesk.Revit.DB.Transaction
        ' One transaction wraps every duplicate, so the whole batch is a single undo step. It is
        ' committed after the Try, so views made before an exception are kept.
        T1 = New Autodesk.Revit.DB.Transaction(MyDoc, "Duplicate Multiple Views")
        T1.Start()
        Dim DupeNote As String = ""
        Try
            ProgressBottomLabel.Text = "Duplicating Views.."
            ' The bar's maximum equals the number of ids, and the value goes up by one per id, so
            ' it ends full.
            ProgressBarBottom.Maximum = SelectedViewIds.Count
            ProgressBarBottom.Value = 0
            ProgressBottomLabel.Visible = True
            ProgressBarBottom.Visible = True
            ProgressBottomLabel.Refresh()
            For Each ViewId As ElementId In SelectedViewIds
                ProgressBarBottom.Value = ProgressBarBottom.Value + 1
                ProgressBarBottom.Refresh()
                'go through views and duplicate
                Dim OriginalView As Autodesk.Revit.DB.View
                OriginalView = MyDoc.GetElement(ViewId)

                ' Ids that no longer resolve to an element are skipped.
                If OriginalView Is Nothing Then

                Else
                    'duplicate new view
                    Dim NewViewId As ElementId
                    ' AsDependent takes precedence over WithDetailing if both are set.
                    If DuplicateOptions.AsDependent Then
                        NewViewId = OriginalView.Duplicate(ViewDuplicateOption.AsDependent)
                    ElseIf DuplicateOptions.WithDetailing Then
                        NewViewId = OriginalView.Duplicate(ViewDuplicateOption.WithDetailing)
                    Else
                        NewViewId = OriginalView.Duplicate(ViewDuplicateOption.Duplicate)
                    End If
                    'get new view name
                    Dim NewViewName As String = OriginalView.Name
                    If DuplicateOptions.FindText = "" Then

                    Else
                        ' Replace is case-insensitive and changes every match. With the name
                        ' "Level 1 Plan", find text "plan" and replace text "Layout", the result
                        ' is "Level 1 Layout".
                        NewViewName = Replace(NewViewName, DuplicateOptions.FindText, DuplicateOptions.ReplaceWithText, Compare:=CompareMethod.Text)
                    End If
                    NewViewName = DuplicateOptions.PrefixText & NewViewName & DuplicateOptions.SuffixText
                    ' If no find text, prefix or suffix changed the name, "_Copy" is appended, so
                    ' "Level 1" becomes "Level 1_Copy".
                    If NewViewName = OriginalView.Name Then
                        NewViewName = NewViewName & "_Copy"
                    End If
                    Dim NewView As Autodesk.Revit.DB.View
                    NewView = MyDoc.GetElement(NewViewId)
                    Try
                        ' If setting the name throws for any reason, the new view is deleted and
                        ' the loop goes on to the next id.
                        NewView.Name = NewViewName
                    Catch ex As Exception
                        'view name already exists
                        'undo current duplication
                        MyDoc.Delete(NewView.Id)
                        DupeNote = "View name already exists for some elements.  Some duplicate views were not created."
                    End Try

                End If
            Next
        Catch ex As Exception
            ' An exception ends the loop; the views already duplicated are still committed below.
            MsgBox("Error: " & ex.Message)
        End Try
        ProgressBottomLabel.Text = "Idle..."
        ProgressBarBottom.Value = 0
        ProgressBottomLabel.Visible = False
        ProgressBarBottom.Visible = False
        T1.Commit()
        ' The lists are rebuilt after the commit so the new views appear, with the current
        ' viewport-location option kept.
        RefreshProjectViewsLists(ManageViewportLocationsCheckBox.Checked)
        ' DupeNote is empty when every rename succeeded.
        MsgBox("Done duplicating views." & vbCrLf & vbCrLf & DupeNote, MsgBoxStyle.OkOnly, "Duplicate Selected Views")
    End Sub
    Private Sub ManageViewsSearchTextBox_TextChanged(sender As Object, e As EventArgs) Handles ManageViewsSearchTextBox.TextChanged
        ' Restarting the timer on every keystroke delays the search until typing pauses for one
        ' timer interval.
        SearchTimer1.Stop()
        SearchTimer1.Start()
    End Sub
    Private Sub SearchTimer1_Tick(sender As Object, e As EventArgs) Handles SearchTimer1.Tick
        ' Stopping the timer first makes each pause run the search only once.
        SearchTimer1.Stop()
        If HaveAppliedChanges = True Then
            RefreshProjectViewsLists(ManageViewportLocationsCheckBox.Checked)
            ManageViewsSearchTextBox.Focus()
            Try
                ' Puts the caret at the end of the text so typing can continue; any failure here
                ' is ignored.
                ManageViewsSearchTextBox.Select(ManageViewsSearchTextBox.Text.Length, 0)
            Catch ex As Exception
                Dim tempstr As String = ""
            End Try
        Else
            DoneInitializing = False
            ' Rows are cleared and added with DoneInitializing False so handlers that test the flag
            ' stay idle; the edit a new row opened before its values were in is dropped.
            Me.ManageViewsDataGridView.Rows.Clear()
            For Each V As ViewInfoToManage In AllViewsToManage
                Dim SearchString As String = ""
                ' All fields are joined with "|" so the text can match any column. Both sides are
                ' lowercased, so typing "a101" matches sheet number "A101".
                SearchString = V.ID & "|" & V.Name & "|" & V.SheetNum & "|" & V.ScopeBox & "|" & V.Scale & "|" & V.Level & "|" & V.ViewType & "|" & V.Phase & "|" & V.PhaseFilter & "|" & V.Anchor & "|" & V.X & "|" & V.Y & "|" & V.Title & "|" & V.ViewportType & "|" & V.ViewTitleLineLength & "|" & V.ViewTitleOffsetX & "|" & V.ViewTitleOffsetY
                ' Empty search text keeps every row.
                If SearchString.ToLower.Contains(ManageViewsSearchTextBox.Text.ToLower) Or ManageViewsSearchTextBox.Text = "" Then
                    Me.ManageViewsDataGridView.Rows.Add(V.ID, V.Name, V.SheetNum, V.ScopeBox, V.Scale, V.Level, V.ViewType, V.Phase, V.PhaseFilter, V.Anchor, V.X, V.Y, V.Title, V.ViewportType, V.ViewTitleLineLength, V.ViewTitleOffsetX, V.ViewTitleOffsetY)
                End If
            Next
            Me.ManageViewsDataGridView.CancelEdit()
            DoneInitializing = True
            ' Column 1 holds the view name, so the filtered rows are sorted by name.
            Me.ManageViewsDataGridView.Sort(Me.ManageViewsDataGridView.Columns(1), System.ComponentModel.ListSortDirection.Ascending)
            ManageViewsDataGridView.Refresh()
            ManageViewsSearchTextBox.Focus()
            Try
                ManageViewsSearchTextBox.Select(ManageViewsSearchTextBox.Text.Length, 0)
            Catch ex As Exception
                Dim tempstr As String = ""
            End Try
        End If
        If ManageViewsSearchTextBox.Text <> "" Then
            ' A tinted box shows that a filter is active; setting Nothing restores the default
            ' colour.
            ManageViewsSearchTextBox.BackColor = System.Drawing.Color.LightGoldenrodYellow
        Else
            ManageViewsSearchTextBox.BackColor = Nothing
        End If
    End Sub
    Private Sub RevisionToManageComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles RevisionToManageComboBox.SelectedIndexChanged
        If DoneInitializing = False Then Exit Sub
        ' The sheet lists are rebuilt only after initialization, so setting the combo during load
        ' does not trigger a refresh.
        RefreshCurrentSheetsLists()
    End Sub
End Class
