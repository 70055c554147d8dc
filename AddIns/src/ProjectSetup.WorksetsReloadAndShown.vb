Imports System.IO
Imports System.Runtime.InteropServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Analysis
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Events
Imports Microsoft.Office.Interop
Imports Microsoft.Win32

Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form

    Private Sub WorksetsReloadFromExcelButton_Click(sender As Object, e As EventArgs) Handles WorksetsReloadFromExcelButton.Click
        Try

            ' The default workbook is Documents\RFTools Files\ManageWorksets.xlsx; the folder is
            ' created first, and CreateDirectory does nothing if it already exists.
            Dim DocumentsFolder As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments)
            Dim WorksetsDirectory As String = DocumentsFolder & "\" & "RFTools Files\"
            FileIO.FileSystem.CreateDirectory(WorksetsDirectory)
            Dim WorksetsFilePath As String = WorksetsDirectory & "ManageWorksets.xlsx"
            If LastUsedWorksetsFilePath <> "" Then
                WorksetsFilePath = LastUsedWorksetsFilePath
            End If

            InitializeExcel(WorksetsFilePath, True, xlMinimized, True)

            For Each WorksheetItem As Excel.Worksheet In mExcelWorkbook.Worksheets
                If WorksheetItem.Name = "Sheet1" Then
                    mExcelWorksheet = WorksheetItem
                End If
            Next
            ' If no worksheet is set yet, the first worksheet in the workbook is used.
            If mExcelWorksheet Is Nothing Then
                For Each FirstWorksheet As Excel.Worksheet In mExcelWorkbook.Worksheets
                    mExcelWorksheet = FirstWorksheet
                    Exit For
                Next
            End If

            ' The grids are made static here and set back to dynamic after the reload, so the
            ' whole row rebuild happens between these two calls.
            SetDataGridViewstoStaticTemprorarily()

            ' The Excel row read is RowOffset + HeaderOffset, so reading starts at row 2 below the
            ' header; for example, RowOffset 3 reads cells A5 and B5.
            Dim rowCtr As Integer = 0
            Dim RowOffset As Integer = 0
            Dim HeaderOffset As Integer = 2
            ' Before the grid is cleared, this takes a snapshot of keys made of id and name joined
            ' with nothing between them, such as "1234" & "Interior" giving "1234Interior".
            ' Rows already shown in red are left out of the snapshot.
            Dim RowKeysBefore = New List(Of String)
            For Each WorksetRow As DataGridViewRow In WorksetsDataGridView.Rows
                Dim RowId As String = ""
                Dim RowName As String = ""
                If WorksetRow.Cells(0).Value IsNot Nothing Then RowId = WorksetRow.Cells(0).Value.ToString
                If WorksetRow.Cells(1).Value IsNot Nothing Then RowName = WorksetRow.Cells(1).Value.ToString
                If WorksetRow.Cells(1).Style.ForeColor <> Drawing.Color.Red Then
                    RowKeysBefore.Add(RowId & RowName)
                End If
            Next
            Try
                WorksetsDataGridView.Rows.Clear()

                ' Reading stops at the first row whose column B is empty, so a blank row in the
                ' middle of the sheet ends the import there.
                Do Until mExcelWorksheet.Range("B" & RowOffset + HeaderOffset).Value Is Nothing

                    Dim CellValueWorksetName = ""

                    ' If the cell value can't be turned into text, the loop ends and the rows read
                    ' so far are kept.
                    Try
                        CellValueWorksetName = mExcelWorksheet.Range("B" & RowOffset + HeaderOffset).Value.ToString
                    Catch ex As Exception
                        Exit Do
                    End Try

                    If CellValueWorksetName = "" Then
                        Exit Do
                    Else
                        Dim CellValueWorksetId As String = ""
                        If mExcelWorksheet.Range("A" & RowOffset + HeaderOffset).Value IsNot Nothing Then
                            CellValueWorksetId = mExcelWorksheet.Range("A" & RowOffset + HeaderOffset).Value.ToString
                        Else
                            CellValueWorksetId = ""
                        End If
                        Dim CellValueWorksetDefaultVisibility As String = ""
                        If mExcelWorksheet.Range("B" & RowOffset + HeaderOffset).Value IsNot Nothing Then
                            CellValueWorksetDefaultVisibility = mExcelWorksheet.Range("B" & RowOffset + HeaderOffset).Value.ToString
                        Else
                            CellValueWorksetDefaultVisibility = ""
                        End If
                        ' Each sheet row becomes one grid row, with column A as the first cell and
                        ' column B as the second.
                        WorksetsDataGridView.Rows.Add(CellValueWorksetId, CellValueWorksetDefaultVisibility)
                        RowOffset += 1
                    End If
                Loop
            Catch ex As Exception
                ' A failure here is reported, but the rest of the reload still runs on whatever
                ' rows were added.
                MsgBox(ex.Message)
            End Try
            For Each WorksetRow As DataGridViewRow In WorksetsDataGridView.Rows
                Dim RowId As String = ""
                Dim RowName As String = ""
                If WorksetRow.Cells(0).Value IsNot Nothing Then RowId = WorksetRow.Cells(0).Value.ToString
                If WorksetRow.Cells(1).Value IsNot Nothing Then RowName = WorksetRow.Cells(1).Value.ToString
                ' A row is marked red if its key was not in the snapshot or its id is empty.
                ' A new row or a renamed row therefore turns red, and a row that was red before
                ' the reload stays red because its key was never in the snapshot.
                If Not RowKeysBefore.Contains(RowId & RowName) Or RowId = "" Then
                    WorksetRow.Cells(1).Style.ForeColor = Drawing.Color.Red
                End If
            Next
            ' These button colours show that the grid now holds changes that have not been
            ' applied.
            ManageSheetsDiscardButton.BackColor = Drawing.Color.LightPink
            ManageSheetsApplyChangesButton.BackColor = Drawing.Color.LightGreen

            SetDataGridViewsBackToDynamic()

            ' Screen updating and the workbook windows are turned back on before the workbook is
            ' closed without saving, so the spreadsheet file itself is never changed by the
            ' reload.
            mExcelApplication.ScreenUpdating = True
            For Each ExcelWindow As Excel.Window In mExcelWorkbook.Windows
                ExcelWindow.Visible = True
            Next

            CloseExcelWithoutSave()
            ' Brings the dialog back in front of Excel before the confirmation message is shown.
            Me.Activate()
            MsgBox("Finished reloading from Excel." & vbCrLf & vbCrLf & "You must click 'Apply Changes' to affect the Revit model.", vbApplicationModal, "Finished Reload")
        Catch ex As Exception
            MsgBox(ex.Message)
            CloseExcelWithoutSave()
        End Try

    End Sub

    Private Sub ProjectSetup_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        ' The search timers are stopped so none of them fires while the lists below are being
        ' filled.
        SearchTimer1.Stop()
        SheetsSearchTimer.Stop()
        InsertViewsSearchTimer.Stop()
        DependentSearchTimer.Stop()

        ' ErrorCode is updated before each step, so the error message names the last step that was
        ' reached.
        Dim ErrorCode As String = ""
        Try
            ErrorCode = "A1"
            ' The domain name is upper-cased before it is compared, so the match ignores case.
            ' Matching domains get the view-template lock checked, and all other domains get the
            ' user guide and video buttons instead.
            If (System.Environment.UserDomainName.ToUpper.Contains("GARNETRA")) Or System.Environment.UserDomainName.ToUpper = "TT" Then
                ErrorCode = "A1a"
                ErrorCode = "A1b"
                LockViewTemplateCheckBox.Checked = True
            End If

            ErrorCode = "A2"
            If (System.Environment.UserDomainName.ToUpper.Contains("GARNETRA")) Or System.Environment.UserDomainName.ToUpper = "TT" Then
            Else
                ViewUserGuideButton.Visible = True
                WatchVideoButton.Visible = True
            End If

            ErrorCode = "A3"
            RefreshCurrentScopeBoxesLists()
            RefreshCoordinateReport()
            ErrorCode = "A4"
            RefreshProjectViewsLists(False)
            ErrorCode = "A5"
            RefreshLinkedDocumentLists()
            ErrorCode = "A6"
            DoneInitializing = False
            ' The first linked model is selected when none is selected, and the flag stays False
            ' during that change.
            If LinkedModelComboBox.SelectedIndex < 0 And LinkedModelComboBox.Items.Count > 0 Then
                LinkedModelComboBox.SelectedIndex = 0
            End If
            DoneInitializing = True

            ErrorCode = "A7"
            ' For each link type, a document is found whose title is the link's name (with or
            ' without its extension) and whose file name matches the selected linked model,
            ' ignoring case. The link's room-bounding parameter is then shown in the combo box,
            ' with 1 giving "True" and any other value giving "False".
            Dim collector As New FilteredElementCollector(MyDoc)
            Dim RevitLinks As IList(Of Element) = collector.OfCategory(BuiltInCategory.OST_RvtLinks).OfClass(GetType(RevitLinkType)).ToElements()
            ErrorCode = "A8"
            For Each oLink As Element In RevitLinks
                Try
                    Dim revitlink As RevitLinkType = TryCast(oLink, RevitLinkType)
                    Dim revitlinkdoc As Document
                    For Each revitlinkdoc In MyApp.Application.Documents
                        If revitlink.Name = revitlinkdoc.Title OrElse Path.GetFileNameWithoutExtension(revitlink.Name) = revitlinkdoc.Title Then
                            If Path.GetFileName(revitlinkdoc.PathName).ToLower = LinkedModelComboBox.Text.ToLower Then
                                Dim cParam As Parameter = revitlink.Parameter(BuiltInParameter.WALL_ATTR_ROOM_BOUNDING)
                                DoneInitializing = False
                                If cParam.AsInteger = 1 Then
                                    IsRoomBoundingComboBox.Text = "True"
                                Else
                                    IsRoomBoundingComboBox.Text = "False"
                                End If
                                DoneInitializing = True
                                ' This leaves only the loop over documents, so the remaining link
                                ' types are still checked.
                                Exit For
                            End If
                        End If
                    Next
                Catch ex As Exception

                End Try
            Next

            ErrorCode = "A9"

            ' Every linked item is checked before the linked scope-box list is refreshed.
            For Ctr = 0 To LinkedItemsCheckedListBox.Items.Count - 1
                LinkedItemsCheckedListBox.SetItemCheckState(Ctr, CheckState.Checked)
            Next

            ErrorCode = "A10"
            RefreshLinkedScopeBoxesLists()

            ErrorCode = "A11"

            For Ctr = 0 To ScopeBoxesInLinkCheckedListBox.Items.Count - 1
                ScopeBoxesInLinkCheckedListBox.SetItemCheckState(Ctr, CheckState.Checked)
            Next

            ErrorCode = "A12"
            RefreshLinkedViewsLists(False)
            ' The revision list is rebuilt as "sequence: description", for example "3: Issued for
            ' tender". Duplicate texts are skipped, and the combo text ends on the last new entry
            ' in the order returned by GetAllRevisionIds.
            RevisionToManageComboBox.Items.Clear()
            Dim revIds As IList(Of ElementId) = Revision.GetAllRevisionIds(MyDoc)
            For Each rId In revIds
                Dim ThisRevision As Revision = MyDoc.GetElement(rId)
                If ThisRevision IsNot Nothing Then
                    Dim RevisionDisplayText As String = ""
                    Dim settings As RevisionSettings = RevisionSettings.GetRevisionSettings(MyDoc)
                    If settings.RevisionNumbering = RevisionNumbering.PerSheet Then
                        RevisionDisplayText = ThisRevision.SequenceNumber & ": " & ThisRevision.Description
                    Else
                        RevisionDisplayText = ThisRevision.SequenceNumber & ": " & ThisRevision.Description
                    End If
                    If Not RevisionToManageComboBox.Items.Contains(RevisionDisplayText) Then
                        RevisionToManageComboBox.Items.Add(RevisionDisplayText)
                        DoneInitializing = False
                        RevisionToManageComboBox.Text = RevisionDisplayText
                        DoneInitializing = True
                    End If
                End If
            Next

            ' The grid headers are translated only when the View Name label is not the English
            ' "view name".
            If LabelUtils.GetLabelFor(BuiltInParameter.VIEW_NAME).ToLower <> "view name" Then
                TranslateGridHeaders()
            End If

            ErrorCode = "A13"
            RefreshLinkedSheetsLists()
            ErrorCode = "A14"
            RefreshCurrentSheetsLists()

        Catch ex As Exception
            MsgBox("Error code:" & ErrorCode & vbCrLf & ex.Message, vbApplicationModal, "Error Loading")
        End Try

        ' Translation runs in its own Try, so it still happens after a loading error and its
        ' failures are reported separately.
        Try
            FileRoutines.TranslateThisForm(Me, True)
        Catch ex As Exception
            MsgBox("Unable to load Language Translations: " & ex.Message, vbApplicationModal, "Language Translation Error")
        End Try

    End Sub

End Class
