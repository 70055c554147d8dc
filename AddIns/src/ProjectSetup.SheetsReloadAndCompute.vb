Imports Autodesk.Revit.DB

Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form

#Region "New"

    ''' <summary>
    ''' Reads rows from the workbook and copies any differing values into ManageSheetsDataGridView,
    ''' matching each row by the ID in column A against the text in grid column 0. Differing cells
    ''' are turned red and the Apply and Discard buttons are highlighted. Nothing is written to the
    ''' Revit model or back to the spreadsheet; Excel is closed without saving at the end.
    ''' </summary>
    Private Sub ManageSheetsReloadExcelButton_Click(sender As Object, e As EventArgs) Handles ManageSheetsReloadExcelButton.Click
        Try
            Dim MyProfileDirectory As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
            Dim SheetDirectory As String = MyProfileDirectory & "\RFTools Files\"

            FileIO.FileSystem.CreateDirectory(SheetDirectory)
            Dim SheetFile As String = SheetDirectory & "ManageSheets.xlsx"

            ' A remembered path takes precedence over the default ManageSheets.xlsx in the
            ' Documents folder; in VB an unset (Nothing) string also compares equal to "", so the
            ' default is used until a path is stored.
            If LastUsedSheetFilePath <> "" Then
                SheetFile = LastUsedSheetFilePath
            End If

            ' Everything below reads through mExcelWorkbook and mExcelWorksheet, so this call has
            ' to leave the workbook open and reachable through them.
            InitializeExcel(SheetFile, True, xlMinimized, True)

            For Each sheetitem As Microsoft.Office.Interop.Excel.Worksheet In mExcelWorkbook.Worksheets()
                If sheetitem.Name = "Sheet1" Then
                    mExcelWorksheet = sheetitem
                End If
            Next

            ' If no worksheet has been chosen yet, the first worksheet in the workbook is used, so
            ' the import still has a sheet to read.
            If mExcelWorksheet Is Nothing Then
                For Each sheetitem As Microsoft.Office.Interop.Excel.Worksheet In mExcelWorkbook.Worksheets()
                    mExcelWorksheet = sheetitem
                    Exit For
                Next
            End If

            'Turn off the dynamic connection with the Revit model
            SetDataGridViewstoStaticTemprorarily()

            ' t is the zero-based count of data rows already read, and startingrownumber skips the
            ' header row; for example, t = 3 reads spreadsheet row 5 (cells A5, B5 and so on).
            Dim sv As Integer = 0
            Dim t As Integer = 0
            Dim startingrownumber As Integer = 2
            Try
                ProgressBottomLabel.Text = "Importing Data.."
                ' The bar only advances when a spreadsheet ID matches a grid row, so it reaches
                ' Maximum only if every grid row found a match.
                ProgressBarBottom.Maximum = ManageSheetsDataGridView.Rows.Count
                ProgressBarBottom.Value = 0
                ProgressBottomLabel.Visible = True
                ProgressBarBottom.Visible = True
                ProgressBottomLabel.Refresh()
                ProgressCancelButton.Visible = True

                ' The loop ends at the first blank cell in column A, so the ID column must be
                ' contiguous; any rows after a gap are never read.
                While Not (mExcelWorksheet.Range("A" & t + startingrownumber).Value Is Nothing)
                    Dim thevalue As String = ""
                    Try
                        thevalue = mExcelWorksheet.Range("A" & t + startingrownumber).Value.ToString
                    Catch ex As Exception
                        Exit While
                    End Try

                    If thevalue = "" Then
                        Exit While
                    End If

                    ' Cancel is checked once per spreadsheet row, but the click itself is only
                    ' processed during the DoEvents call further down.
                    If HasCancelled Then
                        MsgBox("User Cancelled.", MsgBoxStyle.ApplicationModal, "User Cancelled")
                        ProgressCancelButton.Visible = False
                        Exit While
                    End If

                    For Each tablerow As DataGridViewRow In ManageSheetsDataGridView.Rows
                        If HasCancelled Then
                            ProgressCancelButton.Visible = False
                            Exit For
                        End If

                        Dim thenewvalue As String = ""
                        Dim thenewdatacellid As String = ""
                        ' Column 0 holds the element ID as text, and the match is plain string
                        ' equality; the Exit For below stops at the first matching grid row, so
                        ' duplicate IDs in the grid get only the first row updated.
                        If tablerow.Cells(0).Value.ToString = thevalue Then

                            'need to increment the bar if the id matches
                            'Might need to change this code so it increments for every cell, not just the id matching
                            ProgressBarBottom.Value = ProgressBarBottom.Value + 1
                            ' Repainting and pumping messages only on every fifth match keeps the
                            ' import fast; these are also the only points where a Cancel click can
                            ' get through.
                            If ProgressBarBottom.Value Mod 5 = 0 Then
                                ProgressBarBottom.Refresh()
                                Windows.Forms.Application.DoEvents()
                            End If

                            Dim lastcolumn As Integer = 7
                            If ManageSheetsDataGridView.Columns(8).Visible = True Then
                                lastcolumn = 8
                            End If

                            ' Maps grid columns to spreadsheet letters: 1→B, 2→C, 3→D, 5→F, 7→H,
                            ' 8→I. Grid columns 4 and 6 are skipped, so spreadsheet columns E and
                            ' G are never read.
                            For thecolumnnumber As Integer = 1 To lastcolumn
                                Select Case thecolumnnumber
                                    Case 1
                                        thenewdatacellid = "B"
                                    Case 2
                                        thenewdatacellid = "C"
                                    Case 3
                                        thenewdatacellid = "D"
                                    Case 4
                                        Continue For
                                    Case 5
                                        thenewdatacellid = "F"
                                    Case 6
                                        Continue For
                                    Case 7
                                        thenewdatacellid = "H"
                                    Case 8
                                        thenewdatacellid = "I"
                                End Select

                                Dim thedatacell As System.Windows.Forms.DataGridViewCell = tablerow.Cells(thecolumnnumber)
                                ' EditedFormattedValue is the text the cell currently shows,
                                ' including an uncommitted edit, so the comparison is against what
                                ' the user sees rather than the stored value.
                                Dim dgvtext As String = thedatacell.EditedFormattedValue

                                'Now get the equivalent value of the Excel Column
                                If mExcelWorksheet.Range(thenewdatacellid & t + startingrownumber).Value IsNot Nothing Then
                                    thenewvalue = mExcelWorksheet.Range(thenewdatacellid & t + startingrownumber).Value.ToString
                                Else
                                    thenewvalue = ""
                                End If

                                'Need to convert all the various true/false possibilities to simply "True" or "False"
                                If thenewvalue.ToLower = "true" Then
                                    thenewvalue = "True"
                                End If
                                If thenewvalue.ToLower = "false" Then
                                    thenewvalue = "False"
                                End If

                                ' Only cells whose shown text differs are written, so unchanged
                                ' cells keep their current colour.
                                If dgvtext <> thenewvalue Then
                                    thedatacell.Value = thenewvalue
                                    ' After the assignment, the cell's formatted text is read
                                    ' again. Red marks a pending change only when the cell
                                    ' actually displays the new value; if the cell formats it
                                    ' differently, the colour is reset instead.
                                    If thedatacell.EditedFormattedValue = thenewvalue Then
                                        'changes have not yet been applied to the actual parameters
                                        thedatacell.Style.ForeColor = Drawing.Color.Red
                                        ManageSheetsDiscardButton.BackColor = Drawing.Color.LightPink
                                        ManageSheetsApplyChangesButton.BackColor = Drawing.Color.LightGreen
                                    Else
                                        thedatacell.Style.ForeColor = Nothing
                                    End If
                                End If

                            Next
                            Exit For
                        End If
                    Next
                    ' t advances for every spreadsheet row, matched or not, so an ID that is not
                    ' in the grid is passed over silently.
                    t = t + 1
                End While


            Catch ex As Exception
                ' An error here only ends the row loop; the grid is still switched back to dynamic
                ' and Excel is still closed below.
                MsgBox(ex.Message)
            End Try

            'Turn back dynamic reloading
            SetDataGridViewsBackToDynamic()

            HasCancelled = False
            ProgressBottomLabel.Text = "Idle..."
            ProgressBarBottom.Value = 0
            ProgressBottomLabel.Visible = False
            ProgressBarBottom.Visible = False
            ProgressCancelButton.Visible = False
            ' Excel's screen updating and window visibility are restored before the workbook is
            ' closed, so the Excel instance is not left in a hidden state.
            mExcelApplication.ScreenUpdating = True

            'Display all open windows
            For Each thewindow As Microsoft.Office.Interop.Excel.Window In mExcelWorkbook.Windows
                thewindow.Visible = True
            Next

            ' Close without saving, bring this dialog back to the front, then release the Excel
            ' objects, in that order.
            CloseExcelWithoutSave()
            Me.Activate()
            ReleaseExcel(False)

            ' The reload changed only the grid; the model is updated only through Apply Changes.
            MsgBox("Finished reloading from Excel." & vbNewLine & vbNewLine & "You must click 'Apply Changes' to affect the Revit model.", MsgBoxStyle.ApplicationModal, "Finished Reload")
        Catch ex As Exception
            MsgBox(ex.Message)
            CloseExcelWithoutSave()
        End Try
    End Sub

    ''' <summary>
    ''' Replaces fixed grid column headers with Revit's own labels for the matching built-in
    ''' parameters, so the headers follow Revit's language setting. The column indexes are
    ''' hard-wired to the grid layouts, and DoneInitializing is left False.
    ''' </summary>
    Private Sub TranslateGridHeaders()
        DoneInitializing = False
        ManageViewsDataGridView.Columns(1).HeaderText = LabelUtils.GetLabelFor(CType(-1005112, BuiltInParameter))
        ManageViewsDataGridView.Columns(2).HeaderText = LabelUtils.GetLabelFor(CType(-1006601, BuiltInParameter))
        ManageViewsDataGridView.Columns(3).HeaderText = LabelUtils.GetLabelFor(CType(-1012202, BuiltInParameter))
        ManageViewsDataGridView.Columns(4).HeaderText = LabelUtils.GetLabelFor(CType(-1005204, BuiltInParameter))
        ManageViewsDataGridView.Columns(5).HeaderText = LabelUtils.GetLabelFor(CType(-1007101, BuiltInParameter))
        ManageViewsDataGridView.Columns(7).HeaderText = LabelUtils.GetLabelFor(CType(-1012102, BuiltInParameter))
        ManageViewsDataGridView.Columns(8).HeaderText = LabelUtils.GetLabelFor(CType(-1012103, BuiltInParameter))
        ManageViewsDataGridView.Columns(12).HeaderText = LabelUtils.GetLabelFor(CType(-1005114, BuiltInParameter))

        ManageSheetsDataGridView.Columns(1).HeaderText = LabelUtils.GetLabelFor(CType(-1006601, BuiltInParameter))
        ManageSheetsDataGridView.Columns(2).HeaderText = LabelUtils.GetLabelFor(BuiltInParameter.SHEET_NUMBER)
        ManageSheetsDataGridView.Columns(3).HeaderText = LabelUtils.GetLabelFor(CType(-1007421, BuiltInParameter))
        ManageSheetsDataGridView.Columns(5).HeaderText = LabelUtils.GetLabelFor(CType(-1007406, BuiltInParameter))

        DoneInitializing = False
    End Sub

    Private Sub ComputeSelectedButton_Click(sender As Object, e As EventArgs) Handles ComputeSelectedButton.Click
        RunComputeSelected()
    End Sub

    ''' <summary>
    ''' For every distinct view ID found in the rows of the selected cells of
    ''' ManageViewsDataGridView, finds the viewport that places that view on a sheet and writes its
    ''' label line length and label offset X and Y into columns 13, 14 and 15. Views with no view
    ''' number, or not placed on a sheet, leave their row unchanged.
    ''' </summary>
    Private Sub RunComputeSelected()
        Dim mygt As GeneralTools = New GeneralTools
        Dim HasError As Boolean = False

        'Setup sheet list
        Dim SheetList As ICollection(Of Element)
        Dim collector As FilteredElementCollector = New FilteredElementCollector(MyDoc)
        Dim filterCategory As ElementCategoryFilter = New ElementCategoryFilter(BuiltInCategory.OST_Sheets)
        ' The True argument inverts the class filter, so element types are excluded and only sheet
        ' instances are collected.
        Dim filterClass As ElementClassFilter = New ElementClassFilter(GetType(ElementType), True)
        Dim sheetInstanceFilter As LogicalAndFilter = New LogicalAndFilter(filterCategory, filterClass)
        SheetList = collector.WherePasses(sheetInstanceFilter).ToElements()

        'setup views
        Dim myCategories As Categories = MyDoc.Settings.Categories

        'Turn off the dynamic connection with the Revit model
        SetDataGridViewstoStaticTemprorarily()

        'first create a list
        Try

            ' This first pass only counts distinct view IDs to size the progress bar; several
            ' selected cells in one row count once.
            Dim idstocompute As List(Of ElementId) = New List(Of ElementId)
            For Each cell As DataGridViewCell In ManageViewsDataGridView.SelectedCells
                Dim dgvCellText As String = ""
                ' Column 0 holds the view ID as text. Rows where it is empty are skipped, and
                ' non-numeric text makes CInt throw, which ends the whole run in the outer Catch.
                dgvCellText = ManageViewsDataGridView.Rows(cell.RowIndex).Cells(0).EditedFormattedValue

                If dgvCellText = "" Then
                    Continue For
                End If

                'Update the linked view id
                Dim viewid As ElementId = New ElementId(CInt(dgvCellText))

                If Not idstocompute.Contains(viewid) Then
                    idstocompute.Add(viewid)
                End If

            Next

            ProgressBottomLabel.Text = "Computing positions.."
            ProgressBarBottom.Maximum = idstocompute.Count
            ProgressBarBottom.Value = 0
            ProgressBottomLabel.Visible = True
            ProgressBarBottom.Visible = True
            ProgressBottomLabel.Refresh()
            ProgressCancelButton.Visible = True
            ProgressCancelButton.Refresh()
            Windows.Forms.Application.DoEvents()

            'Compute the values
            Dim lastviewid As ElementId = Nothing
            ' The second pass repeats the de-duplication with computedidlist, so each view is
            ' computed once and its values go to the row of the first selected cell met for that
            ' view.
            Dim computedidlist As List(Of ElementId) = New List(Of ElementId)
            Dim viewcount As Integer = 0

            Dim mycollector As FilteredElementCollector = New FilteredElementCollector(MyDoc)
            ' All viewports are collected once and reused by GetSheetForView for every view,
            ' instead of querying the document again for each one.
            Dim allviewports As IList(Of Element) = mycollector.OfClass(GetType(Viewport)).ToElements()

            For Each cell As DataGridViewCell In ManageViewsDataGridView.SelectedCells
                ' viewcount counts every selected cell, including duplicates and empty rows, so
                ' the DoEvents call every tenth cell is paced by cells, not by views.
                viewcount = viewcount + 1

                Dim dgvCellText As String = ""
                dgvCellText = ManageViewsDataGridView.Rows(cell.RowIndex).Cells(0).EditedFormattedValue

                If dgvCellText = "" Then
                    Continue For
                End If

                'Update the linked view id
                Dim viewid As ElementId = New ElementId(CInt(dgvCellText))

                'only do this once for each viewid
                If computedidlist.Contains(viewid) Then
                    Continue For
                Else
                    computedidlist.Add(viewid)
                End If

                ' Advanced once per distinct view ID, which matches the Maximum set from
                ' idstocompute.
                ProgressBarBottom.Value = ProgressBarBottom.Value + 1
                ProgressBarBottom.Refresh()

                If viewcount Mod 10 = 0 Then
                    Windows.Forms.Application.DoEvents()
                End If

                'cancel
                If HasCancelled Then
                    MsgBox("User Cancelled.", MsgBoxStyle.ApplicationModal, "User Cancelled")
                    ProgressCancelButton.Visible = False
                    Exit For
                End If

                'Now run the computation
                Dim theview As View = CType(MyDoc.GetElement(viewid), View)

                ' An ID that no longer resolves to a View is skipped after the bar has already
                ' advanced, so the bar still ends at its Maximum.
                If theview Is Nothing Then
                    Continue For
                End If

                Try
                    Dim theviewport As Viewport = Nothing

                    Dim parameterCurrentViewNumber As String = ""

                    Dim myparameter As Parameter = theview.Parameter(CType(-1006601, BuiltInParameter))
                    If myparameter IsNot Nothing Then
                        parameterCurrentViewNumber = myparameter.AsString
                    End If

                    Dim newviewdetailnumber As String = ""
                    Dim newviewsheetnumber As String = ""
                    Dim newviewsheetname As String = ""

                    ' A sheet is searched only when the view has a view number other than "" or
                    ' "---"; views without one are treated as not placed.
                    If Not parameterCurrentViewNumber = "" And Not parameterCurrentViewNumber = "---" Then
                        Dim theviewsheet As ViewSheet = Nothing
                        theviewsheet = GetSheetForView(MyDoc, allviewports, theview.Id)
                        If theviewsheet IsNot Nothing Then
                            'we now have the sheet number and sheet name
                            newviewsheetname = theviewsheet.Name

                            'Get the viewport id from sheet
                            Dim viewportids As ICollection(Of ElementId) = theviewsheet.GetAllViewports
                            ' A sheet can hold many viewports, so they are scanned until the one
                            ' showing this view is found.
                            For Each vpid In viewportids
                                Dim myviewport As Viewport = MyDoc.GetElement(vpid)
                                If myviewport.ViewId = theview.Id Then
                                    'need to compute the view detail number
                                    theviewport = myviewport
                                    Exit For
                                End If
                            Next
                        End If
                    End If

                    If theviewport IsNot Nothing Then
                        ' The values are in Revit's internal length units. Setting
                        ' DoneInitializing to True here lets later grid events be handled again
                        ' once values have been written.
                        ManageViewsDataGridView.Rows(cell.RowIndex).Cells(13).Value = theviewport.LabelLineLength
                        ManageViewsDataGridView.Rows(cell.RowIndex).Cells(14).Value = theviewport.LabelOffset.X
                        ManageViewsDataGridView.Rows(cell.RowIndex).Cells(15).Value = theviewport.LabelOffset.Y
                        DoneInitializing = True
                    End If

                Catch ex As Exception
                    Dim errormess As String = ""
                    HasError = True
                End Try

            Next
        Catch ex As Exception
            Dim errormess As String = ""
            HasError = True
            MsgBox(ex.Message, MsgBoxStyle.ApplicationModal, "Compute Selected Viewports")
        End Try

        'Turn back dynamic reloading
        SetDataGridViewsBackToDynamic()

        ' The same cleanup runs after a cancel, so the progress controls are always hidden and the
        ' cancel flag is cleared.
        HasCancelled = False
        ProgressCancelButton.Visible = False
        ProgressBottomLabel.Text = "Idle..."
        ProgressBarBottom.Value = 0
        ProgressBottomLabel.Visible = False
        ProgressBarBottom.Visible = False

        If HasError Then
            MsgBox("Not all selected viewports could be computed.", MsgBoxStyle.ApplicationModal, "Compute Selected Viewports")
            Exit Sub
        End If

        Dim theform As New ModelessMessage("Done computing selected viewports." & vbNewLine & vbNewLine & "Note: This message can be ignored and will automatically close.", "Compute Selected Viewports", 0.75, 3)

        ' Manual positioning is required for the Location set below to take effect; the message is
        ' placed in the bottom-right corner of the working area of its screen.
        theform.StartPosition = FormStartPosition.Manual
        Try
            Dim workingRectangle As System.Drawing.Rectangle = Screen.GetWorkingArea(theform)
            theform.Location = New System.Drawing.Point(workingRectangle.Right - theform.Size.Width, workingRectangle.Bottom - theform.Size.Height)
        Catch ex As Exception
            Dim thenothing As String = ex.Message
        End Try

        theform.Show()
    End Sub

    ''' <summary>
    ''' Runs only while DoneInitializing is True, so changes made in code while the flag is False do
    ''' not trigger a reload.
    ''' </summary>
    Private Sub SelectedTemplateOnViewTabComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SelectedTemplateOnViewTabComboBox.SelectedIndexChanged
        'This should run from the View Tab or the Sheet Tab

        If DoneInitializing = True Then
            ' The flag stays False while the other combo box text and the path are updated, so
            ' those changes do not re-enter this handler. It is set back to True before the
            ' template arrays and both grid refreshes run.
            DoneInitializing = False

            'This needs to run a number of refreshes and reload all tabs.


            SelectedTemplateTextBox.Text = SelectedTemplateOnViewTabComboBox.Text

            'See if sheet or view tab selection option
            MyFilePath = SelectedTemplateOnViewTabComboBox.Text
            ' Stores the chosen template path so it is used again next time.
            UpdateIniWithLatestPath(MyFilePath, True)

            DoneInitializing = True

            SetTemplateArraysFromExcel(SelectedTemplateOnViewTabComboBox.Text)

            RefreshSheetListFromModifiedTemplate()
            RefreshViewListFromModifiedTemplate()
        End If
    End Sub

    Private Sub ResetOnViewTabButton_Click(sender As Object, e As EventArgs) Handles ResetOnViewTabButton.Click
        ResetTemplatesButtonAction()
    End Sub

    Private Sub BrowseOnViewTabButton_Click(sender As Object, e As EventArgs) Handles BrowseOnViewTabButton.Click
        BrowseForTemplateAction()
    End Sub

    Private Sub WatchVideoButton_Click(sender As Object, e As EventArgs) Handles WatchVideoButton.Click
        Try
            Dim myurl As String = ""
            If System.Environment.UserDomainName.ToUpper.Contains("GARNETRA") Or System.Environment.UserDomainName.ToUpper = "TT" Then
                myurl = "https://youtu.be/np6o1TEbWZs"
            Else
                myurl = "https://www.youtube.com/watch?v=OecZ-h6rQhw&list=UUhjE1VN4k4gjyJ5-LXw6SQA"
            End If

            ' Opening the link can fail if no handler is available; the Catch then gives the user
            ' the website to visit by hand.
            FileRoutines.OpenPathOrWebLink(myurl)
        Catch ex As Exception
            MsgBox("Unable to open video.  Please go to www.addin-tools.example and click on the video link.", MsgBoxStyle.ApplicationModal, "Web error")
        End Try
    End Sub

    Private Sub ViewUserGuideButton_Click(sender As Object, e As EventArgs) Handles ViewUserGuideButton.Click
        Try
            ' The link is handed to explorer.exe, which opens it in the default browser.
            System.Diagnostics.Process.Start("explorer.exe", "http://www.addin-tools.example/Revit_To_Excel_and_Shared_Parameters_Tools_Documentation.html")
        Catch ex As Exception
            MsgBox("Unable to open documentation.  Please go to www.addin-tools.example and click on the documentation tab.", MsgBoxStyle.ApplicationModal, "Web error")
        End Try
    End Sub

    ''' <summary>
    ''' Only sets the flag; a running loop sees it the next time it checks, which happens after its
    ''' DoEvents call has let this click be processed.
    ''' </summary>
    Private Sub ProgressCancelButton_Click(sender As Object, e As EventArgs) Handles ProgressCancelButton.Click
        HasCancelled = True
        ProgressCancelButton.Visible = False
    End Sub

    Private Sub LanguageOptionsButton_Click(sender As Object, e As EventArgs) Handles LanguageOptionsButton.Click
        ' The translation dialog is modal, so this form is re-translated only after it closes; the
        ' message warns that some text changes need the tool to be reopened.
        Dim mytranslate As RFTranslate = New RFTranslate("Parameter Linker")
        mytranslate.ShowDialog()

        MsgBox("You will need to close and reopen the tool to see all translation changes.", vbApplicationModal, "Translation Changes")
        FileRoutines.TranslateThisForm(Me, False)
    End Sub

    ''' <summary>
    ''' Saves the sheets of the selected grid rows as a named sheet set in the print settings,
    ''' inside one transaction that is rolled back if anything fails.
    ''' </summary>
    Private Sub ButtonSaveAsPrintSheetSet_Click(sender As Object, e As EventArgs) Handles ButtonSaveAsPrintSheetSet.Click
        Dim sheetidlist As List(Of ElementId) = New List(Of ElementId)
        For Each cell As DataGridViewCell In ManageSheetsDataGridView.SelectedCells
            Dim dgvCellText As String = ""
            dgvCellText = ManageSheetsDataGridView.Rows(cell.RowIndex).Cells(0).EditedFormattedValue

            If dgvCellText = "" Then
                Continue For
            End If

            'Update the linked view id
            Dim sheetid As ElementId = New ElementId(CInt(dgvCellText))

            If Not sheetidlist.Contains(sheetid) Then
                sheetidlist.Add(sheetid)
            End If

        Next

        Dim thesheetsetname As String = ""
        ' InputBox returns an empty string both on Cancel and on a blank entry, so either one
        ' aborts without starting a transaction.
        thesheetsetname = InputBox(sheetidlist.Count & " sheets selected." & " New Sheet Set Name:", "Sheet Set Name", "")

        If thesheetsetname = "" Then
            MsgBox("Sheet Set Not Saved.", MsgBoxStyle.ApplicationModal, "Cancelled")
            Exit Sub
        End If

        ' Changing print settings modifies the document, so the change must happen inside an open
        ' transaction.
        Dim t As Transaction = New Transaction(MyDoc, "Create Sheet Set")
        t.Start()

        Try

            Dim mySheets As ViewSet = New ViewSet
            ' IDs that no longer resolve, or that are not sheets, are skipped without a message,
            ' so the saved set can hold fewer sheets than the count shown.
            For Each s In sheetidlist
                Dim ele As Element = MyDoc.GetElement(s)
                If ele IsNot Nothing Then
                    Dim mysheet As ViewSheet = TryCast(ele, ViewSheet)
                    If mysheet IsNot Nothing Then
                        mySheets.Insert(mysheet)
                    End If
                End If
            Next

            Dim pm As PrintManager = MyDoc.PrintManager
            ' The current view/sheet set only applies when the print range is Select, so this is
            ' set before the set's views are assigned.
            pm.PrintRange = PrintRange.Select
            Dim viewSheetSetting As ViewSheetSetting = pm.ViewSheetSetting
            viewSheetSetting.CurrentViewSheetSet.Views = mySheets
            ' Any exception up to this point, such as a rejected set name, is caught below: the
            ' transaction is rolled back and the method exits before Commit.
            viewSheetSetting.SaveAs(thesheetsetname)

        Catch ex As Exception
            MsgBox("Unable to create Sheet Set: " & ex.Message, MsgBoxStyle.ApplicationModal, "Unable to Create Sheet Set")
            t.RollBack()
            Exit Sub
        End Try

        t.Commit()

        MsgBox("Completed Sheet Set Creation.", MsgBoxStyle.ApplicationModal, "Create Sheet Set")

    End Sub

    Private Sub ManageSheetsSearchBox_TextChanged(sender As Object, e As EventArgs) Handles ManageSheetsSearchBox.TextChanged
        ' Restarting the timer on each keystroke delays the search until typing pauses for the
        ' timer's interval, so the grid is filtered once instead of on every character.
        SheetsSearchTimer.Stop()
        SheetsSearchTimer.Start()
    End Sub
#End Region

#Region "Excel"
#End Region

End Class
