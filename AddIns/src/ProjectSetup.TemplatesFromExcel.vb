Imports System.Runtime.InteropServices
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.UI.Events
Imports System.Attribute
Imports Microsoft.Office.Interop.Excel

Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Template rows read from the workbook. They are rebuilt as new lists on every load, so a
    ''' second load never appends to the first, and the grids show the same rows in the same order.
    ''' </summary>
    Dim ViewsPerLevel As IList(Of ViewInfoToCreate)
    Dim ViewsPerProject As IList(Of ViewInfoToCreate)
    Dim SheetsPerLevel As IList(Of SheetInfoToCreate)
    Dim SheetsPerProject As IList(Of SheetInfoToCreate)

    ''' <summary>
    ''' Window-state value passed to InitializeExcel along with the workbook path.
    ''' </summary>
    Private Const xlMinimized As Integer = -4140

    ''' <summary>
    ''' Loads the template rows from the workbook at ExcelPathToUse into the four lists and their
    ''' grids, and refreshes every view-template drop-down. Order matters: the model's templates are
    ''' gathered first, then the grids are cleared, Excel is opened, sheets are read, then views,
    ''' and only then is Excel closed and the grids returned to their normal mode. Each read section
    ''' has its own Try, so a failure in the sheet columns still lets the view columns load. All
    ''' failures are shown in a message box and never rethrown.
    ''' </summary>
    Private Sub SetTemplateArraysFromExcel(ExcelPathToUse As String)

        ' Progress marker shown as the Error ID in every failure message. It is 0.0 until the
        ' sheet loops start, then 1.n while reading per-project sheet row n (row 2 gives 1.2),
        ' 2.00 between the loops and 2.n in the per-level loop. The view loops do not change it,
        ' so a failure there reports the last value the sheet loops left.
        Dim ErrorID As String = "0.0"

        Try
            ' Paired with SetDataGridViewsBackToDynamic near the end; an exception that reaches
            ' the outer Catch skips that call.
            SetDataGridViewstoStaticTemprorarily()

            ' Rebuilt from scratch on each load, so names from an earlier workbook do not linger.
            CurrentListOfViewTemplates.Clear()
            Dim Collector As New FilteredElementCollector(MyDoc)
            ' Collects every element in the Views category and keeps only View instances flagged
            ' IsTemplate, adding their names; ordinary views are skipped.
            Dim ViewTemplateFilter As New ElementCategoryFilter(BuiltInCategory.OST_Views)
            Dim ViewTemplateViews As ICollection(Of Element) = Collector.WherePasses(ViewTemplateFilter).ToElements()
            For Each el As Element In ViewTemplateViews
                If TypeOf el Is View Then
                    Dim ViewX As View = TryCast(el, View)
                    If ViewX.IsTemplate Then CurrentListOfViewTemplates.Add(ViewX.Name)
                End If
            Next

            ViewsPerLevel = New List(Of ViewInfoToCreate)
            ViewsPerProject = New List(Of ViewInfoToCreate)
            SheetsPerLevel = New List(Of SheetInfoToCreate)
            SheetsPerProject = New List(Of SheetInfoToCreate)

            ' Grids are hidden while their rows are cleared and shown again before the reads.
            ' DoneInitializing is False only across the Clear calls, so the CellEnter handlers do
            ' not begin editing while the current cell shifts.
            ViewsPerLevelDataGrid.Visible = False
            ViewsPerProjectDataGrid.Visible = False
            SheetsPerLevelDataGrid.Visible = False
            SheetsPerProjectDataGrid.Visible = False

            DoneInitializing = False
            ViewsPerLevelDataGrid.Rows.Clear()
            ViewsPerProjectDataGrid.Rows.Clear()
            SheetsPerLevelDataGrid.Rows.Clear()
            SheetsPerProjectDataGrid.Rows.Clear()
            DoneInitializing = True

            ViewsPerLevelDataGrid.Visible = True
            ViewsPerProjectDataGrid.Visible = True
            SheetsPerLevelDataGrid.Visible = True
            SheetsPerProjectDataGrid.Visible = True

            Dim Ws As Microsoft.Office.Interop.Excel.Worksheet
            Dim BsData As Microsoft.Office.Interop.Excel.Worksheet

            ' Opens the workbook; the loops below rely on this call having set mExcelWorkbook.
            Call InitializeExcel(ExcelPathToUse, True, xlMinimized, True)

            ' All data comes from the worksheet named Sheet2. If no sheet has that name, BsData
            ' stays Nothing and the first range read throws, which the inner Catch reports.
            For Each ws In mExcelWorkbook.Worksheets
                If ws.Name = "Sheet2" Then BsData = ws
            Next

            ' Falls back to the workbook's first worksheet when none is already set; Exit For
            ' stops after one.
            If mExcelWorksheet Is Nothing Then
                For Each ws In mExcelWorkbook.Worksheets
                    mExcelWorksheet = ws
                    Exit For
                Next
            End If

            ' Data row RowNum lives at worksheet row RowNum + RowOffset, so data starts at row 3.
            ' Each column block is read downward until its first empty cell.
            Dim RowNum As Integer = 0
            Dim ColumnNum As Integer = 5
            Dim RowOffset As Integer = 3

            Try
                'Get Sheets per project first
                RowNum = 0

                ' An empty cell reads as Nothing, which compares equal to an empty string in VB,
                ' so the loop ends at the first blank S cell even if later rows hold data. For
                ' example, if S3 and S4 are filled and S5 is blank, two per-project sheets are
                ' read.
                Do Until CStr(BsData.range("S" & (RowNum + RowOffset)).Value) = ""

                    ErrorID = "1." & RowNum.ToString

                    Dim ThisSheetInit As SheetInfoToCreate
                    With ThisSheetInit
                        ' Column S holds the sheet number and T the name; the same pair is added
                        ' to the list and, as two cells, to the grid.
                        .Number = BsData.range("S" & (RowNum + RowOffset)).Value
                        .Name = BsData.range("T" & (RowNum + RowOffset)).Value
                    End With
                    SheetsPerProject.Add(ThisSheetInit)

                    SheetsPerProjectDataGrid.Rows.Add(ThisSheetInit.Number, ThisSheetInit.Name)

                    RowNum += 1
                Loop

                ErrorID = "2.00"

                'Get Sheets per level
                RowNum = 0

                ' Same pattern for per-level sheets, using V for the number and W for the name.
                Do Until CStr(BsData.range("V" & (RowNum + RowOffset)).Value) = ""

                    ErrorID = "2." & RowNum.ToString

                    Dim ThisSheetInit As SheetInfoToCreate
                    With ThisSheetInit
                        .Number = BsData.range("V" & (RowNum + RowOffset)).Value
                        .Name = BsData.range("W" & (RowNum + RowOffset)).Value
                    End With
                    SheetsPerLevel.Add(ThisSheetInit)

                    SheetsPerLevelDataGrid.Rows.Add(ThisSheetInit.Number, ThisSheetInit.Name)

                    RowNum += 1
                Loop

            Catch ex As Exception
                MsgBox("Unable to load templates using Microsoft Excel.  You will be unable to load or save templates until this is resolved.  Use the 'Reset to Preset...' button to verify that your template is not currupted or verify that Microsoft Excel is installed.  Contact support if you continue to receive this error.  Error ID:" & ErrorID & vbCrLf & vbCrLf & "Error: " & ex.Message, MsgBoxStyle.OkOnly, "Microsoft Excel Missing")
            End Try

            Try
                'Get Views per level and per project

                RowNum = 0

                ' Per-project views occupy columns C to J: name, sub-discipline override, four
                ' template names, view type and sheet number to place on. The loop ends at the
                ' first blank C cell.
                Do Until CStr(BsData.range("C" & (RowNum + RowOffset)).Value) = ""

                    Dim ThisViewInit As ViewInfoToCreate

                    With ThisViewInit
                        .Name = BsData.range("C" & (RowNum + RowOffset)).Value
                        .SubDisciplineOverride = BsData.range("D" & (RowNum + RowOffset)).Value
                        .ViewTemplateName1 = BsData.range("E" & (RowNum + RowOffset)).Value
                        .ViewTemplateName2 = BsData.range("F" & (RowNum + RowOffset)).Value
                        .ViewTemplateName3 = BsData.range("G" & (RowNum + RowOffset)).Value
                        .ViewTemplateName4 = BsData.range("H" & (RowNum + RowOffset)).Value
                        .ViewType = BsData.range("I" & (RowNum + RowOffset)).Value
                        .PlaceOnSheetNum = BsData.range("J" & (RowNum + RowOffset)).Value
                    End With

                    ViewsPerProject.Add(ThisViewInit)

                    ' Template names from the workbook that are not in the model are appended once
                    ' each, so the drop-down can offer the value the row will hold. Blank cells
                    ' give Nothing and are skipped.
                    If Not ThisViewInit.ViewTemplateName1 Is Nothing Then
                        If Not CurrentListOfViewTemplates.Contains(ThisViewInit.ViewTemplateName1) Then
                            CurrentListOfViewTemplates.Add(ThisViewInit.ViewTemplateName1)
                        End If
                    End If
                    If Not ThisViewInit.ViewTemplateName2 Is Nothing Then
                        If Not CurrentListOfViewTemplates.Contains(ThisViewInit.ViewTemplateName2) Then
                            CurrentListOfViewTemplates.Add(ThisViewInit.ViewTemplateName2)
                        End If
                    End If
                    If Not ThisViewInit.ViewTemplateName3 Is Nothing Then
                        If Not CurrentListOfViewTemplates.Contains(ThisViewInit.ViewTemplateName3) Then
                            CurrentListOfViewTemplates.Add(ThisViewInit.ViewTemplateName3)
                        End If
                    End If
                    If Not ThisViewInit.ViewTemplateName4 Is Nothing Then
                        If Not CurrentListOfViewTemplates.Contains(ThisViewInit.ViewTemplateName4) Then
                            CurrentListOfViewTemplates.Add(ThisViewInit.ViewTemplateName4)
                        End If
                    End If

                    ' Grid columns 2 to 4 have their items rebuilt for every row before the row is
                    ' added: a blank entry first, then the whole accumulated list. A combo cell
                    ' whose value is not among its column's items raises the grid's DataError, so
                    ' the names just appended must be present before Rows.Add.
                    Dim comboColumn1 As DataGridViewComboBoxColumn = TryCast(ViewsPerProjectDataGrid.Columns(2), DataGridViewComboBoxColumn)
                    If comboColumn1 IsNot Nothing Then
                        comboColumn1.Items.Clear()
                        comboColumn1.Items.Add("")
                        comboColumn1.Items.AddRange(CurrentListOfViewTemplates.ToArray())
                    End If
                    Dim comboColumn2 As DataGridViewComboBoxColumn = TryCast(ViewsPerProjectDataGrid.Columns(3), DataGridViewComboBoxColumn)
                    If comboColumn2 IsNot Nothing Then
                        comboColumn2.Items.Clear()
                        comboColumn2.Items.Add("")
                        comboColumn2.Items.AddRange(CurrentListOfViewTemplates.ToArray())
                    End If
                    Dim comboColumn3 As DataGridViewComboBoxColumn = TryCast(ViewsPerProjectDataGrid.Columns(4), DataGridViewComboBoxColumn)
                    If comboColumn3 IsNot Nothing Then
                        comboColumn3.Items.Clear()
                        comboColumn3.Items.Add("")
                        comboColumn3.Items.AddRange(CurrentListOfViewTemplates.ToArray())
                    End If

                    ' Values go to grid columns 0 to 7 in the same order as C to J, so template
                    ' names 1 to 3 land in combo columns 2 to 4.
                    ViewsPerProjectDataGrid.Rows.Add(ThisViewInit.Name,
                                                 ThisViewInit.SubDisciplineOverride,
                                                 ThisViewInit.ViewTemplateName1,
                                                 ThisViewInit.ViewTemplateName2,
                                                 ThisViewInit.ViewTemplateName3,
                                                 ThisViewInit.ViewTemplateName4,
                                                 ThisViewInit.ViewType,
                                                 ThisViewInit.PlaceOnSheetNum)

                    RowNum += 1
                Loop

                RowNum = 0

                ' Per-level views mirror the per-project loop one block to the right, in columns K
                ' to R, ending at the first blank K cell. They share the same template list, so
                ' names seen in the per-project block stay available here.
                Do Until CStr(BsData.range("K" & (RowNum + RowOffset)).Value) = ""

                    Dim ThisViewInit As ViewInfoToCreate

                    With ThisViewInit
                        .Name = BsData.range("K" & (RowNum + RowOffset)).Value
                        .SubDisciplineOverride = BsData.range("L" & (RowNum + RowOffset)).Value
                        .ViewTemplateName1 = BsData.range("M" & (RowNum + RowOffset)).Value
                        .ViewTemplateName2 = BsData.range("N" & (RowNum + RowOffset)).Value
                        .ViewTemplateName3 = BsData.range("O" & (RowNum + RowOffset)).Value
                        .ViewTemplateName4 = BsData.range("P" & (RowNum + RowOffset)).Value
                        .ViewType = BsData.range("Q" & (RowNum + RowOffset)).Value
                        .PlaceOnSheetNum = BsData.range("R" & (RowNum + RowOffset)).Value
                    End With

                    ViewsPerLevel.Add(ThisViewInit)

                    If Not ThisViewInit.ViewTemplateName1 Is Nothing Then
                        If Not CurrentListOfViewTemplates.Contains(ThisViewInit.ViewTemplateName1) Then
                            CurrentListOfViewTemplates.Add(ThisViewInit.ViewTemplateName1)
                        End If
                    End If
                    If Not ThisViewInit.ViewTemplateName2 Is Nothing Then
                        If Not CurrentListOfViewTemplates.Contains(ThisViewInit.ViewTemplateName2) Then
                            CurrentListOfViewTemplates.Add(ThisViewInit.ViewTemplateName2)
                        End If
                    End If
                    If Not ThisViewInit.ViewTemplateName3 Is Nothing Then
                        If Not CurrentListOfViewTemplates.Contains(ThisViewInit.ViewTemplateName3) Then
                            CurrentListOfViewTemplates.Add(ThisViewInit.ViewTemplateName3)
                        End If
                    End If
                    If Not ThisViewInit.ViewTemplateName4 Is Nothing Then
                        If Not CurrentListOfViewTemplates.Contains(ThisViewInit.ViewTemplateName4) Then
                            CurrentListOfViewTemplates.Add(ThisViewInit.ViewTemplateName4)
                        End If
                    End If

                    ' Same refresh as for the per-project grid, now including any names this level
                    ' row added.
                    Dim comboColumn1 As DataGridViewComboBoxColumn = TryCast(ViewsPerLevelDataGrid.Columns(2), DataGridViewComboBoxColumn)
                    If comboColumn1 IsNot Nothing Then
                        comboColumn1.Items.Clear()
                        comboColumn1.Items.Add("")
                        comboColumn1.Items.AddRange(CurrentListOfViewTemplates.ToArray())
                    End If
                    Dim comboColumn2 As DataGridViewComboBoxColumn = TryCast(ViewsPerLevelDataGrid.Columns(3), DataGridViewComboBoxColumn)
                    If comboColumn2 IsNot Nothing Then
                        comboColumn2.Items.Clear()
                        comboColumn2.Items.Add("")
                        comboColumn2.Items.AddRange(CurrentListOfViewTemplates.ToArray())
                    End If
                    Dim comboColumn3 As DataGridViewComboBoxColumn = TryCast(ViewsPerLevelDataGrid.Columns(4), DataGridViewComboBoxColumn)
                    If comboColumn3 IsNot Nothing Then
                        comboColumn3.Items.Clear()
                        comboColumn3.Items.Add("")
                        comboColumn3.Items.AddRange(CurrentListOfViewTemplates.ToArray())
                    End If

                    ViewsPerLevelDataGrid.Rows.Add(ThisViewInit.Name,
                                                 ThisViewInit.SubDisciplineOverride,
                                                 ThisViewInit.ViewTemplateName1,
                                                 ThisViewInit.ViewTemplateName2,
                                                 ThisViewInit.ViewTemplateName3,
                                                 ThisViewInit.ViewTemplateName4,
                                                 ThisViewInit.ViewType,
                                                 ThisViewInit.PlaceOnSheetNum)

                    RowNum += 1
                Loop

                ' Runs once after both loops, so the ViewsToCreateDataGrid drop-downs in its
                ' columns 3 to 5 get the complete list from the model and both view blocks.
                Dim comboColumn8 As DataGridViewComboBoxColumn = TryCast(ViewsToCreateDataGrid.Columns(3), DataGridViewComboBoxColumn)
                If comboColumn8 IsNot Nothing Then
                    comboColumn8.Items.Clear()
                    comboColumn8.Items.Add("")
                    comboColumn8.Items.AddRange(CurrentListOfViewTemplates.ToArray())
                End If
                Dim comboColumn9 As DataGridViewComboBoxColumn = TryCast(ViewsToCreateDataGrid.Columns(4), DataGridViewComboBoxColumn)
                If comboColumn9 IsNot Nothing Then
                    comboColumn9.Items.Clear()
                    comboColumn9.Items.Add("")
                    comboColumn9.Items.AddRange(CurrentListOfViewTemplates.ToArray())
                End If
                Dim comboColumn10 As DataGridViewComboBoxColumn = TryCast(ViewsToCreateDataGrid.Columns(5), DataGridViewComboBoxColumn)
                If comboColumn10 IsNot Nothing Then
                    comboColumn10.Items.Clear()
                    comboColumn10.Items.Add("")
                    comboColumn10.Items.AddRange(CurrentListOfViewTemplates.ToArray())
                End If

            Catch ex As Exception
                ' Reached only if the view section throws; rows added before the failure stay in
                ' the lists and grids.
                MsgBox("Unable to load templates using Microsoft Excel.  You will be unable to load or save templates until this is resolved.  Use the 'Reset to Preset...' button to verify that your template is not currupted or verify that Microsoft Excel is installed.  Contact support if you continue to receive this error.  Error ID:" & ErrorID & vbCrLf & vbCrLf & "Error: " & ex.Message, MsgBoxStyle.OkOnly, "Microsoft Excel Missing")
            End Try

            ' Restores screen updating and shows the workbook's windows before closing. These
            ' steps run whether or not the inner sections failed, but an exception in the earlier
            ' setup jumps to the outer Catch and skips them.
            mExcelApplication.ScreenUpdating = True
            For Each wd As Microsoft.Office.Interop.Excel.Window In mExcelWorkbook.Windows
                wd.Visible = True
            Next

            ' Closes without saving, so edits made in the grids are never written back to the
            ' workbook by this method.
            Call CloseExcelWithoutSave()

            Call SetDataGridViewsBackToDynamic()

            ' Brings the form back to the front after Excel's windows were touched.
            Me.Activate()

        Catch ex As Exception
            ' Catches failures outside the two read sections, such as collecting templates,
            ' clearing grids, opening Excel or closing it; ErrorID shows how far the reads had
            ' got.
            MsgBox("Unable to load templates using Microsoft Excel.  You will be unable to load or save templates until this is resolved.  Use the 'Reset to Preset...' button to verify that your template is not currupted or verify that Microsoft Excel is installed.  Contact support if you continue to receive this error.  Error ID:" & ErrorID & vbCrLf & vbCrLf & "Error: " & ex.Message, MsgBoxStyle.OkOnly, "Microsoft Excel Missing")
        End Try

    End Sub

    Private Sub LevelDataGrid_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles LevelDataGrid.CellEndEdit

    End Sub

    ''' <summary>
    ''' When the user lands on a single cell without a whole row selected, editing starts at once.
    ''' BeginEdit(True) selects the cell's text, so typing replaces it without a double-click or F2.
    ''' Row selection is left alone so that row-level actions still work.
    ''' </summary>
    Private Sub LevelDataGrid_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles LevelDataGrid.CellEnter

        If DoneInitializing = False Then Exit Sub

        If LevelDataGrid.SelectedRows.Count = 0 And LevelDataGrid.SelectedCells.Count = 1 Then
            LevelDataGrid.BeginEdit(True)
        End If

    End Sub

    ''' <summary>
    ''' Clicking a row header commits any open cell edit and returns focus to the grid, so the row
    ''' is selected as a whole rather than staying in edit mode.
    ''' </summary>
    Private Sub LevelDataGrid_RowHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles LevelDataGrid.RowHeaderMouseClick
        LevelDataGrid.EndEdit()
        LevelDataGrid.Focus()
    End Sub

    ''' <summary>
    ''' Same single-cell auto-edit rule as LevelDataGrid, also suppressed while DoneInitializing is
    ''' False.
    ''' </summary>
    Private Sub SheetsPerLevelDataGrid_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles SheetsPerLevelDataGrid.CellEnter
        If DoneInitializing = False Then Exit Sub
        If SheetsPerLevelDataGrid.SelectedRows.Count = 0 And SheetsPerLevelDataGrid.SelectedCells.Count = 1 Then
            SheetsPerLevelDataGrid.BeginEdit(True)
        End If
    End Sub

    ''' <summary>
    ''' Same commit-and-focus behaviour as a LevelDataGrid row header click.
    ''' </summary>
    Private Sub SheetsPerLevelDataGrid_RowHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles SheetsPerLevelDataGrid.RowHeaderMouseClick
        SheetsPerLevelDataGrid.EndEdit()
        SheetsPerLevelDataGrid.Focus()
    End Sub

    ''' <summary>
    ''' Same single-cell auto-edit rule as LevelDataGrid.
    ''' </summary>
    Private Sub SheetsPerProjectDataGrid_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles SheetsPerProjectDataGrid.CellEnter
        If DoneInitializing = False Then Exit Sub
        If SheetsPerProjectDataGrid.SelectedRows.Count = 0 And SheetsPerProjectDataGrid.SelectedCells.Count = 1 Then
            SheetsPerProjectDataGrid.BeginEdit(True)
        End If
    End Sub

    ''' <summary>
    ''' Same commit-and-focus behaviour as a LevelDataGrid row header click.
    ''' </summary>
    Private Sub SheetsPerProjectDataGrid_RowHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles SheetsPerProjectDataGrid.RowHeaderMouseClick
        SheetsPerProjectDataGrid.EndEdit()
        SheetsPerProjectDataGrid.Focus()
    End Sub

    ''' <summary>
    ''' Same single-cell auto-edit rule as LevelDataGrid.
    ''' </summary>
    Private Sub SheetsToCreateDataGrid_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles SheetsToCreateDataGrid.CellEnter
        If DoneInitializing = False Then Exit Sub
        If SheetsToCreateDataGrid.SelectedRows.Count = 0 And SheetsToCreateDataGrid.SelectedCells.Count = 1 Then
            SheetsToCreateDataGrid.BeginEdit(True)
        End If
    End Sub

    ''' <summary>
    ''' Commits the pending edit only; unlike the other grids, focus is not moved back here.
    ''' </summary>
    Private Sub SheetsToCreateDataGrid_RowHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles SheetsToCreateDataGrid.RowHeaderMouseClick
        SheetsToCreateDataGrid.EndEdit()
    End Sub

End Class
