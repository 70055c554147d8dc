Imports System.IO
Imports Autodesk.Revit.DB
Imports Microsoft.Office.Interop
Imports Microsoft.VisualBasic.FileIO
Imports Newtonsoft.Json
Imports RFNonModalClass
Imports RFToolsDatabase
Imports RFToolsLogos
Imports RFToolsMemory
Imports RFToolsUpdater

Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Returns the viewport that places CurrentView on a sheet, or Nothing when the row names
    ''' no sheet, no sheet is found, or that sheet has no viewport for the view. The sheet comes
    ''' from GetSheetForView using the viewports list, and only that sheet's viewports are
    ''' searched.
    ''' </summary>
    Private Function GetMatchedViewport(ByVal CurrentRow As DataGridViewRow, ByVal GlobalSheetElementResult As ICollection(Of Element), ByVal CurrentView As Autodesk.Revit.DB.View, ByVal viewports As List(Of Element)) As Viewport
        Dim matchedViewport As Viewport = Nothing
        Dim strSheet As String = ""

        ' Column 2 of the row holds the sheet entry, and an empty cell is treated like a blank
        ' string.
        If CurrentRow.Cells(2).Value IsNot Nothing Then
            strSheet = CurrentRow.Cells(2).Value.ToString
        End If

        Dim sheetname As String = ""

        ' Blank and "---" both mean the view is not placed, so no lookup is made. For example,
        ' "A101" goes on to search the sheet, while "---" returns Nothing at once.
        If strSheet <> "" And strSheet <> "---" Then
            Dim vs As ViewSheet = Nothing

            vs = GetSheetForView(MyDoc, viewports, CurrentView.Id)
            If vs IsNot Nothing Then
                sheetname = vs.Name

                ' GetAllViewports gives the ids of the viewports on this sheet, so each id
                ' resolves to a Viewport and the cast below holds.
                Dim vCollectIds As ICollection(Of ElementId) = vs.GetAllViewports

                For Each viewport_Id As ElementId In vCollectIds
                    Dim sheetViewport As Viewport = CType(MyDoc.GetElement(viewport_Id), Viewport)

                    ' The first viewport whose ViewId equals the view's id wins. A view can be
                    ' placed on only one sheet in Revit, so at most one match is expected.
                    If sheetViewport.ViewId = CurrentView.Id Then
                        matchedViewport = sheetViewport
                        Exit For
                    End If
                Next
            End If
        End If

        Return matchedViewport
    End Function

    ''' <summary>
    ''' Writes the edited (red) cells of the Manage Views grid to their views and viewports, as Apply Changes does for
    ''' sheets: name, sheet (a placed view moves to another sheet at the same place, a view on no sheet is placed as
    ''' Create Views places it; "---" or blank takes it off), scope box, scale, phase, phase filter, viewport anchor
    ''' and X/Y, title on sheet, viewport type and the view title's line and offsets. A red cell that still holds the
    ''' value the grid was filled with is left alone. Views owned by another user, and values that can't be set, are
    ''' listed and skipped.
    ''' </summary>
    Private Sub ManageViewsApplyChangesButton_Click(sender As Object, e As EventArgs) Handles ManageViewsApplyChangesButton.Click
        Dim ErrorMessages As New List(Of String)
        Dim viewports As List(Of Element) = New FilteredElementCollector(MyDoc).OfClass(GetType(Viewport)).ToElements()
        Dim IdOfNamed = Function(Candidates As IEnumerable(Of Element), Name As String) As ElementId
                            Dim Found As Element = Candidates.FirstOrDefault(Function(Candidate) Candidate.Name = Name)
                            Return If(Found Is Nothing, ElementId.InvalidElementId, Found.Id)
                        End Function
        Dim ApplyTransaction As New Transaction(MyDoc, "Set View Parameter Values")
        ApplyTransaction.Start()
        For Each row As DataGridViewRow In ManageViewsDataGridView.Rows
            If row.Cells(0).Value Is Nothing OrElse row.Cells(0).Value.ToString = "" Then Continue For
            Dim CurrentView As View = TryCast(MyDoc.GetElement(New ElementId(CInt(row.Cells(0).Value))), View)
            If CurrentView Is Nothing Then Continue For
            If MyDoc.IsWorkshared AndAlso WorksharingUtils.GetCheckoutStatus(MyDoc, CurrentView.Id) = CheckoutStatus.OwnedByOtherUser Then
                ErrorMessages.Add("View: " & CurrentView.Name & " is owned by another user and was skipped. Current owner is " & WorksharingUtils.GetWorksharingTooltipInfo(MyDoc, CurrentView.Id).Owner)
                Continue For
            End If
            Dim CurrentViewport As Viewport = GetMatchedViewport(row, Nothing, CurrentView, viewports)
            Dim Was As ViewInfoToManage = AllViewsToManage.FirstOrDefault(Function(V) V.ID = CurrentView.Id.ToString)
            Dim Filled As String() = {Was.ID, Was.Name, Was.SheetNum, Was.ScopeBox, Was.Scale, Was.Level, Was.ViewType, Was.Phase, Was.PhaseFilter, Was.Anchor, Was.X, Was.Y, Was.Title, Was.ViewportType, Was.ViewTitleLineLength, Was.ViewTitleOffsetX, Was.ViewTitleOffsetY}
            For Each MyCell As DataGridViewCell In row.Cells
                If MyCell.Style.ForeColor <> System.Drawing.Color.Red Then Continue For
                Dim NewValue As String = If(MyCell.Value, "").ToString
                If NewValue = If(Filled(MyCell.ColumnIndex), "") Then MyCell.Style.ForeColor = System.Drawing.Color.Empty : Continue For
                Try
                    Select Case MyCell.ColumnIndex
                        Case 1 'View Name
                            CurrentView.Name = NewValue
                        Case 2 'Sheet Number (a "[Collection: ..]" suffix aside): the view moves only to another sheet
                            Dim OldViewport As Viewport = viewports.OfType(Of Viewport).FirstOrDefault(Function(V) V.ViewId = CurrentView.Id)
                            Dim NewSheet As ViewSheet = New FilteredElementCollector(MyDoc).OfClass(GetType(ViewSheet)).Cast(Of ViewSheet).FirstOrDefault(Function(S) S.SheetNumber = NewValue.Split("["c)(0))
                            If NewSheet Is Nothing AndAlso NewValue <> "" AndAlso NewValue <> "---" Then Throw New System.ArgumentException("no sheet is numbered " & NewValue)
                            If OldViewport Is Nothing OrElse NewSheet Is Nothing OrElse OldViewport.SheetId <> NewSheet.Id Then
                                Dim Center As XYZ = OldViewport?.GetBoxCenter, TypeId As ElementId = OldViewport?.GetTypeId
                                If OldViewport IsNot Nothing Then MyDoc.Delete(OldViewport.Id)
                                CurrentViewport = If(NewSheet Is Nothing, Nothing, If(Center Is Nothing, PlaceViewOnSheet(NewSheet, CurrentView), Viewport.Create(MyDoc, NewSheet.Id, CurrentView.Id, Center)))
                                If Center IsNot Nothing AndAlso CurrentViewport IsNot Nothing Then CurrentViewport.ChangeTypeId(TypeId)
                            End If
                        Case 3 'Scope Box
                            CurrentView.Parameter(BuiltInParameter.VIEWER_VOLUME_OF_INTEREST_CROP).Set(IdOfNamed(ReturnElementCollectionFromCategory(BuiltInCategory.OST_VolumeOfInterest, MyDoc), NewValue))
                        Case 4 'Scale
                            CurrentView.Scale = CInt(NewValue)
                        Case 7 'Phase
                            CurrentView.Parameter(BuiltInParameter.VIEW_PHASE).Set(IdOfNamed(New FilteredElementCollector(MyDoc).OfClass(GetType(Phase)), NewValue))
                        Case 8 'Phase Filter
                            CurrentView.Parameter(BuiltInParameter.PHASE_FILTER).Set(IdOfNamed(New FilteredElementCollector(MyDoc).OfClass(GetType(PhaseFilter)), NewValue))
                        Case 9 'Viewport Anchor
                            CurrentView.Parameter(BuiltInParameter.VIEWPORT_ATTACHED_TO_VIEW).SetValueString(NewValue)
                        Case 10 'Viewport X
                            CurrentView.Parameter(BuiltInParameter.VIEWPORT_ATTACHED_ANCHOR_VIEW).Set(ConvertProjectUnitsToFeet(CDbl(NewValue)))
                        Case 11 'Viewport Y
                            CurrentView.Parameter(BuiltInParameter.VIEWPORT_ATTACHED_ANCHOR_DETAIL_NUM).Set(ConvertProjectUnitsToFeet(CDbl(NewValue)))
                        Case 12 'Title On Sheet
                            CurrentView.Parameter(BuiltInParameter.VIEW_DESCRIPTION).Set(NewValue)
                        Case 13 'Viewport Type
                            CurrentViewport.ChangeTypeId(IdOfNamed(CurrentViewport.GetValidTypes.Select(Function(Id) MyDoc.GetElement(Id)), NewValue))
                        Case 14 'View Title Line Length
                            CurrentViewport.LabelLineLength = CDbl(NewValue)
                        Case 15 'View Title Offset X
                            CurrentViewport.LabelOffset = New XYZ(CDbl(NewValue), CurrentViewport.LabelOffset.Y, 0)
                        Case 16 'View Title Offset Y
                            CurrentViewport.LabelOffset = New XYZ(CurrentViewport.LabelOffset.X, CDbl(NewValue), 0)
                    End Select
                    MyCell.Style.ForeColor = System.Drawing.Color.Empty
                Catch ex As Exception
                    ErrorMessages.Add("View: " & CurrentView.Name & ", " & ManageViewsDataGridView.Columns(MyCell.ColumnIndex).HeaderText & " was not set: " & ex.Message)
                End Try
            Next
        Next
        ApplyTransaction.Commit()
        HaveAppliedChanges = True
        ManageViewsDiscardButton.BackColor = Nothing
        ManageViewsApplyChangesButton.BackColor = Nothing
        RefreshProjectViewsLists(ManageViewportLocationsCheckBox.Checked)
        If ErrorMessages.Count > 0 Then
            Dim ErrorForm As New ErrorViewer
            ErrorForm.CircuitsListBox.Items.AddRange(ErrorMessages.ToArray)
            ErrorForm.ShowDialog()
        End If
        MsgBox("Done setting parameters.", MsgBoxStyle.ApplicationModal, "Modify Views")
    End Sub

    Private Sub SeeLinkedViewsCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles SeeLinkedViewsCheckBox.CheckedChanged
        ' Changes made while the form is still loading are ignored, so layout and visibility
        ' are only adjusted after the user acts.
        If DoneInitializing Then
            Dim multiplierx As Double = 1
            Dim multipliery As Double = 1
            ' The screen DPI sets a scale factor relative to the 96 DPI baseline, because the
            ' fixed pixel offsets below assume 100% scaling.
            Using g As Graphics = Me.CreateGraphics()
                Dim oldValue As Double = g.DpiX
                Dim oldValuey As Double = g.DpiX
                ' Below or at 96 the multipliers stay 1. At 144 DPI both become 1.5, so Left =
                ' CInt(516 * 1.5) = 774, and with a form width of 2000 the width is CInt(2000
                ' - 1171.5) = 828.
                If (oldValue > 96 Or oldValuey > 96) Then
                    'high dpi = low resolution.
                    multiplierx = oldValue / 96
                    multipliery = oldValuey / 96

                End If

            End Using

            ' The linked-views panel follows the check box, and the views-to-create group box
            ' is shifted right and narrowed to make room for it, or moved back left and
            ' widened when the panel is hidden.
            Me.GroupBoxLinkedViews.Visible = SeeLinkedViewsCheckBox.Checked
            If SeeLinkedViewsCheckBox.Checked = True Then
                Try
                    Me.GroupBoxViewsToCreate.Left = CInt(516 * multiplierx)
                    ' Any exception from the position or size assignment is ignored, which
                    ' leaves the group box where it was.
                    Me.GroupBoxViewsToCreate.Width = CInt(Me.Width - (781 * multiplierx))
                Catch ex As System.Exception
                    Dim blah = "" 'swallow
                End Try
            Else
                Try
                    Me.GroupBoxViewsToCreate.Left = CInt(20 * multiplierx)
                    Me.GroupBoxViewsToCreate.Width = CInt(Me.Width - (285 * multiplierx))
                Catch ex As System.Exception
                    Dim blah = "" 'swallow
                End Try
            End If
        End If

    End Sub

    Private Sub ShowLinkedSheetsCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles ShowLinkedSheetsCheckBox.CheckedChanged
        If DoneInitializing Then
            ' The linked-sheets panel is shown exactly while the box is checked.
            Me.LinkedSheetsGroupBox.Visible = ShowLinkedSheetsCheckBox.Checked
        End If

    End Sub
    ''' <summary>
    ''' The handler acts only when this button becomes checked. Unchecking is left to the
    ''' handler of the button that took over, which sets the opposite state.
    ''' </summary>
    Private Sub BuildSheetListRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles BuildSheetListRadioButton.CheckedChanged
        If DoneInitializing Then
            If BuildSheetListRadioButton.Checked = True Then
                ' Checked is known to be True here, so these lines show the sheets-per-project
                ' panel and enable the template controls.
                Me.SheetsPerProjectGroupBox.Visible = BuildSheetListRadioButton.Checked
                Me.SelectedTemplateTextBox.Enabled = BuildSheetListRadioButton.Checked
                Me.BaseTemplateLabel.Enabled = BuildSheetListRadioButton.Checked
                Me.ResetButton.Enabled = BuildSheetListRadioButton.Checked
                Me.BrowseButton.Enabled = BuildSheetListRadioButton.Checked
                ' Choosing to build the sheet list also selects the link-sheet-list option in
                ' its own group.
                LinkSheetListRadioButton.Checked = True
            End If
        End If
    End Sub

    Private Sub InputSheetListRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles InputSheetListRadioButton.CheckedChanged
        If DoneInitializing Then
            ' This mirrors the build option: the template controls are disabled, the panel is
            ' hidden, and manual sheet input is selected in the other group.
            If InputSheetListRadioButton.Checked = True Then
                Me.SheetsPerProjectGroupBox.Visible = False
                Me.SelectedTemplateTextBox.Enabled = False
                Me.BaseTemplateLabel.Enabled = False
                Me.ResetButton.Enabled = False
                Me.BrowseButton.Enabled = False
                ManualInputSheetsRadioButton.Checked = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Together with the scope-box handler below, this keeps only one dependent-creation
    ''' method's controls on screen. Each handler shows its own controls and hides the other's,
    ''' and only when its button turns on.
    ''' </summary>
    Private Sub CreateDependentsFromLinkRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles CreateDependentsFromLinkRadioButton.CheckedChanged
        If DoneInitializing Then
            If CreateDependentsFromLinkRadioButton.Checked = True Then
                Me.LinkedDependentsGroupBox.Visible = True
                Me.SelectParentLabel.Visible = True
                Me.DependentNamesDataGridView.Visible = True
                Me.DepLinkNamingLabel.Visible = True

                Me.SelectScopeBoxLabel.Visible = False
                Me.ProjectScopeBoxesCheckedListBox.Visible = False
                Me.DepScopeNamingLabel.Visible = False
            End If
        End If
    End Sub

    Private Sub CreateDependentsFromScopeRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles CreateDependentsFromScopeRadioButton.CheckedChanged
        If DoneInitializing Then
            ' The linked-dependent controls are hidden and the scope-box list with its naming
            ' label is shown.
            If CreateDependentsFromScopeRadioButton.Checked = True Then
                Me.LinkedDependentsGroupBox.Visible = False
                Me.SelectParentLabel.Visible = False
                Me.DependentNamesDataGridView.Visible = False
                Me.DepLinkNamingLabel.Visible = False

                Me.SelectScopeBoxLabel.Visible = True
                Me.ProjectScopeBoxesCheckedListBox.Visible = True
                Me.DepScopeNamingLabel.Visible = True
            End If
        End If
    End Sub


    ''' <summary>
    ''' Copies the ManageViews grid into an Excel workbook. The user picks a path, the embedded
    ''' template is written there, rows from row 2 down are cleared, each grid row is written to
    ''' columns A to Q with progress and cancel support, and the workbook is saved and brought
    ''' to the front.
    ''' </summary>
    Private Sub ManageViewsEditInExcelButton_Click(sender As Object, e As EventArgs) Handles ManageViewsEditInExcelButton.Click
        Try

            Dim sfdialogue As New System.Windows.Forms.SaveFileDialog()

            'try to save in MyDocuments/RFTools Files
            Dim MyDocs = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
            Dim rftoolsFolder = MyDocs + "\RFTools Files\"
            ' CreateDirectory does nothing if the folder already exists, so the default folder
            ' is always present before the dialog opens.
            FileIO.FileSystem.CreateDirectory(rftoolsFolder)

            Dim dialogInitialDirectory As String
            ' When an earlier export exists, its folder and file name are offered again.
            ' Otherwise the dialog opens in the default folder with ManageViews.xlsx.
            If LastUsedViewFilePath <> "" Then
                dialogInitialDirectory = ExtractFolderFromPath(LastUsedViewFilePath)
            Else
                dialogInitialDirectory = rftoolsFolder
            End If

            If LastUsedViewFilePath <> "" Then
                sfdialogue.FileName = ExtractFilename(LastUsedViewFilePath)
            Else

                'LastUsed is blank
                sfdialogue.FileName = "ManageViews.xlsx"
            End If

            sfdialogue.InitialDirectory = dialogInitialDirectory

            sfdialogue.Filter = "Excel files|*.xls;*.xlsx;*.xlsm|All files (*.*)|*.*"
            Dim result As DialogResult = sfdialogue.ShowDialog()

            If result = System.Windows.Forms.DialogResult.OK Then
                Dim xlPath As String = sfdialogue.FileName

                ' The chosen path is remembered so the next export starts from it.
                LastUsedViewFilePath = sfdialogue.FileName

                Try
                    ' The embedded template bytes overwrite the chosen file. If the write
                    ' fails, for example because the file is open, the error is ignored and
                    ' the existing file is opened instead.
                    IO.File.WriteAllBytes(xlPath, My.Resources.ManageViews)
                Catch exx As System.Exception
                    'swallow
                End Try

                'Open Excel
                InitializeExcel(xlPath, True, xlMinimized, False)

                'Move to Sheet1
                For Each xlworksheet As Excel.Worksheet In mExcelWorkbook.Worksheets
                    ' The worksheet named Sheet1 is preferred as the export target.
                    If xlworksheet.Name = "Sheet1" Then
                        mExcelWorksheet = xlworksheet
                    End If
                Next

                ' If no sheet has that name, the first worksheet in the workbook is used.
                If mExcelWorksheet Is Nothing Then
                    For Each xlworksheet As Excel.Worksheet In mExcelWorkbook.Worksheets
                        mExcelWorksheet = xlworksheet
                        Exit For
                    Next
                End If

                mExcelWorksheet.Activate()
                Try

                    ' If Excel is unresponsive to entering new data and no crash traceback, then the only explanation is dead Excel.
                    'https://stackoverflow.com/questions/43746526/while-writing-data-to-an-excel-work-sheet-excel-unhandled-exception-error

                    mExcelWorksheet.Range("A2").Select()

                    ' Selecting a cell and then scrolling to A1 puts the view at the top of
                    ' the sheet. Failures here are ignored because the writing below does not
                    ' depend on them.
                    mExcelApplication.Goto(mExcelWorksheet.Range("A1"), True)

                Catch ex As System.Exception
                    Dim blah2 = "" 'swallow
                End Try

                'Find first empty row
                Dim baseEditRow As Integer = 0
                Dim newRow As Integer = 0
                Dim baseRow As Integer = 2

                Try
                    newRow = 0

                    Try

                        ' Starting at row 2, each row whose column A holds a value has A:Q
                        ' cleared. The scan stops at the first empty A cell, so old data after
                        ' a gap is left in place. A failure during the scan is ignored and the
                        ' export goes ahead.
                        Do While (mExcelWorksheet.Range("A" & (newRow + baseRow)).Value Is Nothing = False)

                            Dim strValue As String = ""
                            If mExcelWorksheet.Range("A" & (newRow + baseRow)).Value IsNot Nothing Then
                                strValue = mExcelWorksheet.Range("A" & (newRow + baseRow)).Value.ToString
                            End If
                            If strValue = "" Then
                                Exit Do
                            Else
                                mExcelWorksheet.Range("A" & (newRow + baseRow) & ":Q" & (newRow + baseRow)).Clear()

                            End If

                            newRow += 1
                        Loop
                    Catch ex As System.Exception
                        Dim inputdur = ""
                    End Try

                    ProgressBottomLabel.Text = "Exporting Data.."
                    ' The bar's Maximum is the grid row count, while its value runs from 0 to
                    ' count minus 1.
                    ProgressBarBottom.Maximum = ManageViewsDataGridView.Rows.Count
                    ProgressBottomLabel.Visible = True
                    ProgressBarBottom.Visible = True
                    Me.ProgressBottomLabel.Refresh()
                    Me.ProgressCancelButton.Visible = True
                    ProgressBarBottom.Value = 0

                    ' The row offset is reset so the export writes from row 2 again, over the
                    ' rows just cleared.
                    newRow = 0

                    Dim i As Integer = 0
                    While i < ManageViewsDataGridView.Rows.Count

                        ProgressBarBottom.Value = i

                        ' The bar is redrawn and the message queue pumped every fifth row.
                        ' This keeps the form responsive and lets a cancel click be processed
                        ' while the loop runs.
                        If ProgressBarBottom.Value Mod 5 = 0 Then
                            Me.ProgressBarBottom.Refresh()
                            System.Windows.Forms.Application.DoEvents()
                        End If

                        ' On cancel, rows already written stay in the sheet. The workbook is
                        ' still saved and shown below.
                        If HasCancelled = True Then
                            MsgBox("User Cancelled.",, "User Cancelled")
                            ProgressCancelButton.Visible = False
                            Exit While
                        End If

                        Dim newValue As String
                        If ManageViewsDataGridView.Rows(i).Cells(2).Value Is Nothing Then
                            newValue = ""
                        Else
                            newValue = ManageViewsDataGridView.Rows(i).Cells(2).Value.ToString
                        End If
                        If newValue.Length > 0 Then
                            newValue = "'" & newValue
                        End If

                        ' The "@" format marks cells C, J and K as text before the values are
                        ' written, so Excel stores them as entered rather than converting them
                        ' to numbers or dates.
                        mExcelWorksheet.Range("C" & (newRow + baseRow)).NumberFormat = "@"
                        mExcelWorksheet.Range("J" & (newRow + baseRow)).NumberFormat = "@"
                        mExcelWorksheet.Range("K" & (newRow + baseRow)).NumberFormat = "@"

                        ' Each cell's FormattedValue, the text as displayed in the grid, goes
                        ' to the column at the same position: cell 0 to A through cell 16 to
                        ' Q.
                        mExcelWorksheet.Range("A" & (newRow + baseRow)).Value = ManageViewsDataGridView.Rows(i).Cells(0).FormattedValue
                        mExcelWorksheet.Range("B" & (newRow + baseRow)).Value = ManageViewsDataGridView.Rows(i).Cells(1).FormattedValue
                        mExcelWorksheet.Range("C" & (newRow + baseRow)).Value = ManageViewsDataGridView.Rows(i).Cells(2).FormattedValue
                        mExcelWorksheet.Range("D" & (newRow + baseRow)).Value = ManageViewsDataGridView.Rows(i).Cells(3).FormattedValue
                        mExcelWorksheet.Range("E" & (newRow + baseRow)).Value = ManageViewsDataGridView.Rows(i).Cells(4).FormattedValue
                        mExcelWorksheet.Range("F" & (newRow + baseRow)).Value = ManageViewsDataGridView.Rows(i).Cells(5).FormattedValue
                        mExcelWorksheet.Range("G" & (newRow + baseRow)).Value = ManageViewsDataGridView.Rows(i).Cells(6).FormattedValue
                        mExcelWorksheet.Range("H" & (newRow + baseRow)).Value = ManageViewsDataGridView.Rows(i).Cells(7).FormattedValue
                        mExcelWorksheet.Range("I" & (newRow + baseRow)).Value = ManageViewsDataGridView.Rows(i).Cells(8).FormattedValue
                        mExcelWorksheet.Range("J" & (newRow + baseRow)).Value = ManageViewsDataGridView.Rows(i).Cells(9).FormattedValue
                        mExcelWorksheet.Range("K" & (newRow + baseRow)).Value = ManageViewsDataGridView.Rows(i).Cells(10).FormattedValue
                        mExcelWorksheet.Range("L" & (newRow + baseRow)).Value = ManageViewsDataGridView.Rows(i).Cells(11).FormattedValue
                        mExcelWorksheet.Range("M" & (newRow + baseRow)).Value = ManageViewsDataGridView.Rows(i).Cells(12).FormattedValue
                        mExcelWorksheet.Range("N" & (newRow + baseRow)).Value = ManageViewsDataGridView.Rows(i).Cells(13).FormattedValue
                        mExcelWorksheet.Range("O" & (newRow + baseRow)).Value = ManageViewsDataGridView.Rows(i).Cells(14).FormattedValue
                        mExcelWorksheet.Range("P" & (newRow + baseRow)).Value = ManageViewsDataGridView.Rows(i).Cells(15).FormattedValue
                        mExcelWorksheet.Range("Q" & (newRow + baseRow)).Value = ManageViewsDataGridView.Rows(i).Cells(16).FormattedValue

                        i += 1
                        newRow += 1
                    End While
                Catch ex As System.Exception
                    ' An error during clearing setup or writing ends the export with a
                    ' message. The cleanup and save below still run.
                    MsgBox(ex.Message)
                End Try
                ' The progress controls are hidden and the cancel flag cleared whether the
                ' loop finished, was cancelled or failed, so the next export does not stop at
                ' once.
                ProgressBottomLabel.Text = "Idle..."
                ProgressBarBottom.Value = 0
                ProgressBottomLabel.Visible = False
                ProgressBarBottom.Visible = False
                HasCancelled = False
                ProgressCancelButton.Visible = False

                Try
                    ' If Excel refuses to maximize, the error is ignored and the save still
                    ' happens.
                    mExcelApplication.WindowState = Excel.XlWindowState.xlMaximized
                Catch ex As System.Exception
                End Try
                ' Saving writes the exported rows to the chosen file before the workbook is
                ' shown.
                mExcelWorkbook.Save()

                ' Screen updating is switched on and every workbook window made visible so the
                ' user sees the written data.
                mExcelApplication.ScreenUpdating = True

                'Show the window
                For Each xlWin As Excel.Window In (mExcelWorkbook.Windows())
                    xlWin.Visible = True
                Next

                ' A non-blocking notice reports completion, so the user is not held in a modal
                ' box while Excel comes forward.
                Dim FinishedMessage As ModelessMessage = New ModelessMessage("Finished Writing to Excel." + vbCrLf + vbCrLf + "Note: This message can be ignored and will automatically close.", "Finished Write to Excel", 0.75, 3)
                FinishedMessage.Show()

                Dim xlfile As FileInfo = New FileInfo(xlPath)
                'need to find the Excel window and bring it to the foreground 
                Dim hwnd As System.IntPtr = FindWindowByTitle(xlfile.Name)
                SetForegroundWindow(hwnd)

            End If

        Catch ex As System.Exception
            ' Any other failure, including one from the dialog or while opening Excel, is
            ' reported in a message box instead of escaping the click handler.
            MsgBox(ex.Message)
            ReleaseExcel(False)
        End Try
    End Sub
End Class
