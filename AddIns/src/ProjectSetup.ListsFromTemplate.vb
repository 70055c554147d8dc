Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.IO

Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form


	Private Sub RefreshSheetListFromModifiedTemplate()
		' The guard returns when the grids are being loaded or rebuilt, or when sheets are entered
		' by hand, so the sheet list is regenerated only from the templates and only once the
		' dialog is ready.
		If DoneInitializing = False Or ManualInputSheetsRadioButton.Checked = True Then Exit Sub
        Dim st As New GeneralTools
        Dim levels As ElementSet = st.GetElementSetFromCategory(MyDoc, BuiltInCategory.OST_Levels)
        Dim e As Element
        Dim v As View
        Dim l As Level
        Dim SheetNumber As String
        Dim SheetName As String
        Try
            v = MyDoc.ActiveView

            ' Switching the grids to static is paired with SetDataGridViewsBackToDynamic at the
            ' end, bracketing the whole rebuild.
            SetDataGridViewstoStaticTemprorarily()

            ' DoneInitializing is held False around the clear so that handlers which test it,
            ' including this method's own guard, return at once instead of starting a rebuild in
            ' the middle of one.
            DoneInitializing = False
            'Delete all rows in the Sheets To Create Data Grid in preparation to enter new sheets based on the list of Levels and Sheets to Show Per Level
            SheetsToCreateDataGrid.Rows.Clear()
            DoneInitializing = True

            Dim i As Integer = 0

            'First deal with the Project Level sheets
            While i < SheetsPerProjectDataGrid.Rows.Count - 1

                ' Column 0 holds the sheet number and column 1 the sheet name, and project-level
                ' sheets are copied unchanged.
                SheetNumber = SheetsPerProjectDataGrid.Rows(i).Cells(0).Value
                SheetName = SheetsPerProjectDataGrid.Rows(i).Cells(1).Value
                SheetsToCreateDataGrid.Rows.Add(SheetNumber, SheetName)

                i = i + 1
            End While

            ' Each level in the model that also has a row in LevelDataGrid gets one sheet per
            ' template row, so the sheet count is project rows plus matched levels times level
            ' template rows.
            For Each e In levels
				l = TryCast(e, Level)

				Dim LevelFlag As String = l.Name

				'Test to see if the LevelFlag is also in the LevelDataGrid
				Dim InTheLevelDataGrid As Boolean = False
				' Column 0 of LevelDataGrid holds the level name as SetupLevelMapper wrote it, and
				' a level whose row was deleted or renamed gets no per-level sheets.
				For i = 0 To LevelDataGrid.Rows.Count - 1

					If LevelDataGrid.Rows(i).Cells(0).Value = LevelFlag Then
						InTheLevelDataGrid = True
						Exit For
					End If
				Next

                If InTheLevelDataGrid = True Then		'So we found a match and need to input the sheets per level data from the SheetsPerLevelDataGrid
                    ' Count - 2 is inclusive, so this also skips the blank entry row at the bottom
                    ' of the template grid.
                    For i = 0 To SheetsPerLevelDataGrid.Rows.Count - 2

                        'Get the Level Flag that goes with the level name LevelFlag
                        Dim CurrentFlag As String = ""
                        For k = 0 To LevelDataGrid.Rows.Count - 1
                            If LevelFlag = LevelDataGrid.Rows(k).Cells(0).Value Then
                                CurrentFlag = LevelDataGrid.Rows(k).Cells(1).Value
                                Exit For
                            End If
                        Next

                        ' An empty or missing flag cell falls back to "X" (a Nothing cell compares
                        ' equal to "" in VB), so the sheet number never loses its placeholder.
                        If CurrentFlag = "" Then CurrentFlag = "X"

                        ' The template number carries "#" where the level flag goes; for example
                        ' "A#01" on a level whose flag is "2" becomes "A201".
                        Dim strSheetNumber As String = SheetsPerLevelDataGrid.Rows(i).Cells(0).Value
                        Dim TransformedSheetNumber As String
                        Dim TransformedSheetName As String

                        'The Level Number needs to go next after a level letter
                        TransformedSheetNumber = If(strSheetNumber, "").Replace("#", CurrentFlag)

                        ' The checkbox sets the order; for example template "FLOOR PLAN" on level
                        ' "Level 2" gives "FLOOR PLAN - LEVEL 2" when checked and "LEVEL 2 - FLOOR
                        ' PLAN" otherwise, and the level name is upper-cased only for sheets.
                        If LevelNameToComeAfterCheckBox.Checked = True Then
                            TransformedSheetName = SheetsPerLevelDataGrid.Rows(i).Cells(1).Value & " - " & UCase(l.Name)
                        Else
                            TransformedSheetName = UCase(l.Name) & " - " & SheetsPerLevelDataGrid.Rows(i).Cells(1).Value
                        End If

                        SheetsToCreateDataGrid.Rows.Add(TransformedSheetNumber, TransformedSheetName)
                    Next
                End If
            Next

            ' The cells hold strings, so the sort is textual; "A10" sorts before "A2".
            SheetsToCreateDataGrid.Sort(SheetsToCreateDataGrid.Columns(0), System.ComponentModel.ListSortDirection.Ascending)

            SetDataGridViewsBackToDynamic()
            SheetsToCreateDataGrid.Refresh()
        Catch ex As Exception
            ' Any failure ends the rebuild quietly with whatever rows were already added.
            Dim a As String = ""
        End Try


    End Sub
    Private Sub RefreshViewListFromModifiedTemplate()
        ' The guard mirrors the sheet refresh: no rebuild while loading or when views are entered
        ' by hand.
        If DoneInitializing = False Or ManualInputViewsRadioButton.Checked = True Then Exit Sub

        ' Clearing the flag here means a deferred multi-cell refresh, requested through
        ' NeedsViewsRefreshed, is satisfied by this rebuild and CellLeave will not run it again.
        NeedsViewsRefreshed = False

        Dim st As New GeneralTools
        Dim levels As ElementSet = st.GetElementSetFromCategory(MyDoc, BuiltInCategory.OST_Levels)
        Dim e As Element
        Dim v As View
        Dim l As Level
        Try
            v = MyDoc.ActiveView

            SetDataGridViewstoStaticTemprorarily()

            DoneInitializing = False

            'Delete all rows in the Views To Create Data Grid in preparation to enter new views based on the list of Levels and Views to Show Per Level
            ViewsToCreateDataGrid.Rows.Clear()
            DoneInitializing = True


            ' Project-level views are tagged with the active view's level; GetElement returns
            ' Nothing for a view without a level, which triggers the fallback below.
            l = MyDoc.GetElement(v.LevelId)

            ' Only the first element of the level set is taken, so project views land on whatever
            ' level the collection yields first.
            If l Is Nothing Then	'Just get the first level in the list to use as a placeholder
                For Each e In levels
                    l = TryCast(e, Level)
                    Exit For
                Next
            End If

            Dim i As Integer = 0

            'First deal with the Project Level views
            While i < ViewsPerProjectDataGrid.Rows.Count - 1

                ' Project rows are read through FormattedValue, the display text of each cell,
                ' while per-level rows below read Value.
                Dim ViewName As String = ViewsPerProjectDataGrid.Rows(i).Cells(0).FormattedValue		'Name
                Dim Level As String = l.Name		'Level
                Dim SubDiscipline As String = ViewsPerProjectDataGrid.Rows(i).Cells(1).FormattedValue		'SubDiscipline
                Dim TemplateName1 As String = ViewsPerProjectDataGrid.Rows(i).Cells(2).FormattedValue	'Template 1
                Dim TemplateName2 As String = ViewsPerProjectDataGrid.Rows(i).Cells(3).FormattedValue		'Template 2
                Dim TemplateName3 As String = ViewsPerProjectDataGrid.Rows(i).Cells(4).FormattedValue	'Template 3
                Dim TemplateName4 As String = ViewsPerProjectDataGrid.Rows(i).Cells(5).FormattedValue	'Additional Templates (csv)
                Dim ViewType As String = ViewsPerProjectDataGrid.Rows(i).Cells(6).FormattedValue	'View Type
                Dim PlaceOnSheetNum As String = ViewsPerProjectDataGrid.Rows(i).Cells(7).FormattedValue	'Place on Sheet #

                ' The nine columns of ViewsToCreateDataGrid follow the same order as the template
                ' grid, with the level put second: name, level, sub-discipline, four template
                ' columns, view type and place-on-sheet number.
                ViewsToCreateDataGrid.Rows.Add(ViewName, Level, SubDiscipline, TemplateName1, TemplateName2, TemplateName3, TemplateName4, ViewType, PlaceOnSheetNum)

                i = i + 1
            End While

            ' This inner Try means a failure while expanding levels keeps the project rows and the
            ' levels already added, and the list is still sorted and redrawn.
            Try
                For Each e In levels
                    l = TryCast(e, Level)

                    Dim LevelFlag As String = l.Name

                'Test to see if the LevelFlag is also in the LevelDataGrid
                Dim InTheLevelDataGrid As Boolean = False
                For i = 0 To LevelDataGrid.Rows.Count - 1

                    If LevelDataGrid.Rows(i).Cells(0).Value = LevelFlag Then
                        InTheLevelDataGrid = True
                        Exit For
                    End If
                Next

                    If InTheLevelDataGrid = True Then		'So we found a match and need to input the views per level data from the ViewsPerLevelDataGrid
                        ' Count - 2 skips the blank entry row of the template grid, as in the
                        ' sheet rebuild.
                        For i = 0 To ViewsPerLevelDataGrid.Rows.Count - 2


                        Dim TransformedViewName As String
                        Dim Level As String = l.Name	'Level

                        ' Unlike sheet names, view names keep the level name's original casing;
                        ' for example "Floor Plan" on "Level 2" gives "Floor Plan - Level 2" when
                        ' the checkbox is checked.
                        If LevelNameToComeAfterCheckBox.Checked = True Then
                            TransformedViewName = ViewsPerLevelDataGrid.Rows(i).Cells(0).Value & " - " & l.Name
                        Else
                            TransformedViewName = l.Name & " - " & ViewsPerLevelDataGrid.Rows(i).Cells(0).Value
                        End If

                        Dim SubDiscipline As String = ViewsPerLevelDataGrid.Rows(i).Cells(1).Value
                        Dim TemplateName1 As String = ViewsPerLevelDataGrid.Rows(i).Cells(2).Value
                        Dim TemplateName2 As String = ViewsPerLevelDataGrid.Rows(i).Cells(3).Value
                        Dim TemplateName3 As String = ViewsPerLevelDataGrid.Rows(i).Cells(4).Value
                        Dim TemplateName4 As String = ViewsPerLevelDataGrid.Rows(i).Cells(5).Value
                        Dim ViewType As String = ViewsPerLevelDataGrid.Rows(i).Cells(6).Value
                        Dim PlaceOnSheetNum As String = ViewsPerLevelDataGrid.Rows(i).Cells(7).Value

                        'Get the Level Flag that goes with the level name LevelFlag
                        Dim CurrentFlag As String = ""
                        ' The flag is looked up only when a sheet number is given; with no
                        ' number CurrentFlag stays "" and the Replace below has nothing to
                        ' change.
                        If PlaceOnSheetNum <> "" Then	'Only need to look up the Level flag if the sheet number is not a null string
                            For k = 0 To LevelDataGrid.Rows.Count - 1
                                If LevelFlag = LevelDataGrid.Rows(k).Cells(0).Value Then
                                    CurrentFlag = LevelDataGrid.Rows(k).Cells(1).Value
                                    Exit For
                                End If
                            Next

                            If CurrentFlag = "" Then CurrentFlag = "X"
                        End If

                        ' The sheet number may carry "#" for the level flag; for example "A#01"
                        ' on a level flagged "2" becomes "A201", and an unmatched flag gives
                        ' "AX01".
                        If PlaceOnSheetNum IsNot Nothing Then PlaceOnSheetNum = PlaceOnSheetNum.Replace("#", CurrentFlag)


                        ViewsToCreateDataGrid.Rows.Add(TransformedViewName, Level, SubDiscipline, TemplateName1, TemplateName2, TemplateName3, TemplateName4, ViewType, PlaceOnSheetNum)

                        Next
                    End If
                Next
            Catch ex As Exception

            End Try
            ' Sorting on column 0, the view name text, groups views by name rather than by level.
            ViewsToCreateDataGrid.Sort(ViewsToCreateDataGrid.Columns(0), System.ComponentModel.ListSortDirection.Ascending)

            SetDataGridViewsBackToDynamic()
            ViewsToCreateDataGrid.Refresh()
        Catch ex As Exception
            Dim a As String = ""
        End Try

    End Sub
	''' <summary>
	''' Fills the title block picker, then rebuilds the level-to-flag map in both LevelsInProject
	''' and LevelDataGrid, which the two refresh methods read for every level lookup.
	''' </summary>
	Private Sub SetupLevelMapper()
		Dim TBFamilySymbols As String()
		Dim count As Integer = 0
		Dim fec As FilteredElementCollector = New FilteredElementCollector(MyDoc)
		Dim ecf As ElementCategoryFilter = New ElementCategoryFilter(BuiltInCategory.OST_TitleBlocks)
		Dim efilter As ElementClassFilter = New ElementClassFilter(GetType(FamilySymbol))
		Dim topFilter As LogicalAndFilter = New LogicalAndFilter(ecf, efilter)
		' Only family types in the title block category pass the AND filter, so loaded title block
		' families without placed instances are still listed.
		Dim elements As ICollection(Of Element) = fec.WherePasses(topFilter).ToElements

		For Each fs As FamilySymbol In elements
			' The array grows by one slot per symbol and stays Nothing when no title block exists,
			' which is what the test below checks.
			ReDim Preserve TBFamilySymbols(count)
			TBFamilySymbols(count) = fs.Family.Name & ": " & fs.Name
			count = count + 1
		Next

        TitleBlockComboBox.Items.Clear()

        If TBFamilySymbols Is Nothing Then
            MsgBox("There are no Titleblocks loaded in the project.  Sheet creator tools will not function properly without a Titleblock.  Please load a Titleblock into the project before creating sheets.", vbApplicationModal, "Missing Titleblock")
        Else
            TitleBlockComboBox.Items.AddRange(TBFamilySymbols)
            ' The first title block is preselected so that sheet creation always has one chosen
            ' when any exist.
            TitleBlockComboBox.SelectedIndex = 0
        End If


        Dim st2 As New GeneralTools
        Dim levels As ElementSet = st2.GetElementSetFromCategory(MyDoc, BuiltInCategory.OST_Levels)

        SetDataGridViewstoStaticTemprorarily()

        ' LevelsInProject is replaced, not appended to, so each call discards earlier mappings and
        ' any flags edited in the grid.
        LevelsInProject = New List(Of LevelMap)

        DoneInitializing = False
        LevelDataGrid.Rows.Clear()
        DoneInitializing = True


        Dim counter As Integer = 0
        For Each l As Element In levels

            Dim FlagString As String = ""
            Try
                If InStr(l.Name, "first") Then
                    FlagString = "1"
                ElseIf InStr(l.Name, "second") Then
                    FlagString = "2"
                ElseIf InStr(l.Name, "third") Then
                    FlagString = "3"
                ElseIf InStr(l.Name, "fourth") Then
                    FlagString = "4"
                ElseIf InStr(l.Name, "fifth") Then
                    FlagString = "5"
                ElseIf InStr(l.Name, "sixth") Then
                    FlagString = "6"
                ElseIf InStr(l.Name, "seventh") Then
                    FlagString = "7"
                ElseIf InStr(l.Name, "eighth") Then
                    FlagString = "8"
                ElseIf InStr(l.Name, "ninth") Then
                    FlagString = "9"
                ElseIf InStr(l.Name, "tenth") Then
                    FlagString = "10"
                End If

                ' The default flag is the upper-cased level name with "LEVEL" removed and trimmed;
                ' for example "Level 2" gives "2", "Roof Level" gives "ROOF", and a level named
                ' just "Level" gives "" and then "X".
                If FlagString = "" Then FlagString = Trim(UCase(l.Name).Replace("LEVEL", ""))
                If FlagString = "" Then FlagString = "X"
            Catch ex As Exception
                FlagString = "X"
            End Try

            ' Each LevelMap pairs the level name with its flag, the same pair written as columns 0
            ' and 1 of the grid.
            Dim a As New LevelMap
            a.LevelName = l.Name
            a.LevelID = FlagString

            LevelsInProject.Add(a)

            LevelDataGrid.Rows.Add(l.Name, FlagString)
            counter = counter + 1
        Next


        SetDataGridViewsBackToDynamic()
        LevelDataGrid.Refresh()

    End Sub
    Private Sub SheetsPerLevelDataGrid_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles SheetsPerLevelDataGrid.CellContentClick
    End Sub
    Private Sub SheetsPerProjectDataGrid_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles SheetsPerProjectDataGrid.CellContentClick
    End Sub
    Private Sub LevelDataGrid_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles LevelDataGrid.CellContentClick
    End Sub
    Private Sub TabControl1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl1.SelectedIndexChanged
        ' Tabs 1 and 2 hold the template grids, which are filled the first time either tab is
        ' shown.
        If TabControl1.SelectedIndex = 1 Or TabControl1.SelectedIndex = 2 Then
            InitializeSheetAndViewTemplateGridsIfNotSet()
        ElseIf TabControl1.SelectedIndex = 5 Then
			'Setup the hosting property and parameter list for sheets
			ComboBoxSheetParams.Items.Clear()

			'Add a blank line at the beginning of the list to deal with selecting a delete option later.
			ComboBoxSheetParams.Items.Add("")

			' The list holds fixed pseudo-property names followed by every parameter name found on
			' sheets, appended after the leading blank entry.
			Dim p As New List(Of String)
			p = GetListOfPropertiesAndParametersForSheets()

			For Each str As String In p
				ComboBoxSheetParams.Items.Add(str)
			Next

        ElseIf TabControl1.SelectedIndex = 6 Then	'Presets
			'Get the presets and put them into the listbox
			ReadPresetsFromTextFile(CurrentPresetsFileBox.Text)

			' The "<None>" argument is passed to SetListBoxesFromPresets after the presets file
			' named in CurrentPresetsFileBox has been read.
			SetListBoxesFromPresets("<None>")

            RefreshViewsListFromSelectedPreset()

            'Add in a checkbox to convert path and version to the user's version
            If Environment.UserDomainName.ToUpper = "CORP" Then
                ' The convert option appears only on the matching user domain and only when the
                ' shared details directory is reachable.
                Dim path As String = "\\corp.example\Shared\Common\standards\Revit\Details"
                If Directory.Exists(path) Then
                    CheckBoxConvertPathAndVersion.Visible = True
                    ' DoneInitializing is held False while the box is checked so that its change
                    ' handler does not act on this programmatic change.
                    DoneInitializing = False
                    CheckBoxConvertPathAndVersion.Checked = True
                    DoneInitializing = True
                End If
            End If
        ElseIf TabControl1.SelectedIndex = 7 Then	'Work Sharing Tools

            '################ Get Worksets ####################
            'Get the list of worksets in the current document
            Dim fec As New FilteredWorksetCollector(MyDoc)

            ' The current model's workset grid is rebuilt on every visit to this tab, while the
            ' linked model's grid is cleared only when the linked document resolves, so it
            ' otherwise keeps its previous rows.
            WorksetsDataGridView.Rows.Clear()

			'List of User-Created Worksets
			For Each w As Workset In fec
				' Only user-created worksets are listed; view, family and standard worksets are
				' filtered out.
				If w.Kind = WorksetKind.UserWorkset Then
					' The current model's grid stores the workset Id beside the name, but the
					' linked model's grid stores the name only.
					WorksetsDataGridView.Rows.Add(w.Id, w.Name)
				End If
			Next

            If LinkedModelComboBox.Text <> "" Then
                Dim d As Document = GetDocumentFromDocumentName(LinkedModelComboBox.Text)

                If Not d Is Nothing Then

                    Dim fec2 As New FilteredWorksetCollector(d)

                    WorksetsLinkDataGridView.Rows.Clear()

					'List of User-Created Worksets
					For Each w As Workset In fec2
						If w.Kind = WorksetKind.UserWorkset Then
							WorksetsLinkDataGridView.Rows.Add(w.Name)
						End If
					Next
				End If
            End If

        End If

    End Sub
    ''' <summary>
    ''' Returns a list of names without duplicates: ten fixed pseudo-properties first, then the
    ''' instance and type parameter names of sheets, each added only if it is not already present.
    ''' </summary>
    Public Function GetListOfPropertiesAndParametersForSheets() As List(Of String)
		'This is a list of properties built specifically to deal with sheets
		GetListOfPropertiesAndParametersForSheets = New List(Of String)
		GetListOfPropertiesAndParametersForSheets.Add("Type")
		GetListOfPropertiesAndParametersForSheets.Add("Family")
		GetListOfPropertiesAndParametersForSheets.Add("Family and Type")
		GetListOfPropertiesAndParametersForSheets.Add("Category")
		GetListOfPropertiesAndParametersForSheets.Add("Worksharing.CreatedBy")
		GetListOfPropertiesAndParametersForSheets.Add("Worksharing.CurrentOwner")
		GetListOfPropertiesAndParametersForSheets.Add("Worksharing.LastUpdateInCentralBy")
		GetListOfPropertiesAndParametersForSheets.Add("GUID")
		GetListOfPropertiesAndParametersForSheets.Add("ElementID")
		GetListOfPropertiesAndParametersForSheets.Add("Electrical Connector Circuits")

		Dim st As New GeneralTools
        ' Sheets are gathered by category, so the collection can also hold elements that are not
        ' ViewSheet, and for those ViewSheetFound2 stays False.
        Dim SheetCollection As ICollection(Of Element) = ReturnElementCollectionFromCategory(BuiltInCategory.OST_Sheets, MyDoc)
		Dim ViewSheetFound As Boolean = False

		For Each e As Element In SheetCollection
			Dim ViewSheetFound2 As Boolean = False

			Dim v As ViewSheet = TryCast(e, ViewSheet)
			If v IsNot Nothing Then ViewSheetFound2 = (v.AssociatedAssemblyInstanceId <> ElementId.InvalidElementId)

			'We only need to see one viewsheet throughout this to get all the parameters and properties
			If ViewSheetFound = False Or ViewSheetFound2 = True Then
				Dim p As ParameterSetIterator = e.Parameters.GetEnumerator

				While p.MoveNext
					Dim pp As Parameter = p.Current

					' Parameters without a Definition have no name to list and are skipped.
					If Not pp.Definition Is Nothing Then
						If Not GetListOfPropertiesAndParametersForSheets.Contains(pp.Definition.Name) Then
							GetListOfPropertiesAndParametersForSheets.Add(pp.Definition.Name)
						End If
					End If
				End While

				' Type parameters are merged from the same element; the iterator may be Nothing,
				' for example when the element has no type, and then this step is skipped.
				Dim p2 As ParameterSetIterator = st.GetTypeParameterSetIterator(e, MyDoc)
				If Not p2 Is Nothing Then
					While p2.MoveNext
						Dim pp As Parameter = p2.Current
						If Not pp.Definition Is Nothing Then
							If Not GetListOfPropertiesAndParametersForSheets.Contains(pp.Definition.Name) Then
								GetListOfPropertiesAndParametersForSheets.Add(pp.Definition.Name)
							End If
						End If
					End While
				End If
				' An assembly sheet ends the search because its parameters, added to the first
				' sheet's, are treated as complete.
				If ViewSheetFound2 Then
					ViewSheetFound = True
					Exit For
				End If
				ViewSheetFound = True	'If the first pass through finds a sheet, that's all we need to populate the properties and parameters list
			End If
		Next

	End Function
    Private Sub SheetsPerLevelDataGrid_RowsRemoved(sender As Object, e As DataGridViewRowsRemovedEventArgs) Handles SheetsPerLevelDataGrid.RowsRemoved
        ' While other selected rows are still waiting to be removed, the rebuild is skipped; it
        ' runs once no rows are selected or only the blank entry row is.
        If SheetsPerLevelDataGrid.SelectedRows.Count = 0 OrElse (SheetsPerLevelDataGrid.SelectedRows.Count = 1 AndAlso SheetsPerLevelDataGrid.SelectedRows(0).IsNewRow = True) Then RefreshSheetListFromModifiedTemplate()
    End Sub
    Private Sub SheetsPerLevelDataGrid_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles SheetsPerLevelDataGrid.CellValueChanged
        ' Any edit to a sheet template cell rebuilds the whole sheet list.
        RefreshSheetListFromModifiedTemplate()
    End Sub
    Private Sub SheetsPerProjectDataGrid_RowsRemoved(sender As Object, e As DataGridViewRowsRemovedEventArgs) Handles SheetsPerProjectDataGrid.RowsRemoved
        If SheetsPerProjectDataGrid.SelectedRows.Count = 0 OrElse (SheetsPerProjectDataGrid.SelectedRows.Count = 1 AndAlso SheetsPerProjectDataGrid.SelectedRows(0).IsNewRow = True) Then RefreshSheetListFromModifiedTemplate()
    End Sub
    Private Sub SheetsPerProjectDataGrid_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles SheetsPerProjectDataGrid.CellValueChanged
        RefreshSheetListFromModifiedTemplate()
    End Sub
    ''' <summary>
    ''' A flag change alters both sheet numbers and view template names, so both lists are rebuilt,
    ''' and focus returns to the grid because the rebuild takes it away.
    ''' </summary>
    Private Sub LevelDataGrid_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles LevelDataGrid.CellValueChanged
        RefreshSheetListFromModifiedTemplate()
        RefreshViewListFromModifiedTemplate()
        LevelDataGrid.Focus()
    End Sub
    Private Sub LevelDataGrid_RowsRemoved(sender As Object, e As DataGridViewRowsRemovedEventArgs) Handles LevelDataGrid.RowsRemoved
        ' The same selection test as the other RowsRemoved handlers limits the rebuilds to one,
        ' after the last selected row is gone.
        If LevelDataGrid.SelectedRows.Count = 0 OrElse (LevelDataGrid.SelectedRows.Count = 1 AndAlso LevelDataGrid.SelectedRows(0).IsNewRow = True) Then
            RefreshSheetListFromModifiedTemplate()
            RefreshViewListFromModifiedTemplate()
        End If
    End Sub
    ''' <summary>
    ''' Resetting restores the default flags derived from level names, discarding edits, and then
    ''' regenerates both lists from them.
    ''' </summary>
    Private Sub ResetLevelsButton_Click(sender As Object, e As EventArgs) Handles ResetLevelsButton.Click
		SetupLevelMapper()
		RefreshViewListFromModifiedTemplate()
		RefreshSheetListFromModifiedTemplate()
	End Sub
    Private Sub ViewsPerLevelDataGrid_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles ViewsPerLevelDataGrid.CellContentClick
    End Sub
    Private Sub ViewsPerLevelDataGrid_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles ViewsPerLevelDataGrid.CellEnter
        ' During loads and rebuilds, entering a cell must not start editing.
        If DoneInitializing = False Then Exit Sub

        If e.ColumnIndex >= 0 Then
            ' Editing starts as soon as the user enters a cell (the grid has the focus), unless whole
            ' rows are selected, so typing goes straight into the cell; BeginEdit(True) selects the
            ' existing text.
            If ViewsPerLevelDataGrid.SelectedRows.Count = 0 And ViewsPerLevelDataGrid.ContainsFocus Then
                ViewsPerLevelDataGrid.BeginEdit(True)
            End If
        End If

    End Sub
    Private Sub ViewsPerLevelDataGrid_CellLeave(sender As Object, e As DataGridViewCellEventArgs) Handles ViewsPerLevelDataGrid.CellLeave
        If NeedsViewsRefreshed = True Then
            RefreshViewListFromModifiedTemplate()
            ViewsPerLevelDataGrid.Focus()
        End If

    End Sub
    Private Sub ViewsPerLevelDataGrid_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles ViewsPerLevelDataGrid.CellMouseDown
        ' The selected cells are captured on mouse down, before the edit begins, and read later by
        ' CellValueChanged and CurrentCellDirtyStateChanged to tell single-cell edits from
        ' multi-cell edits.
        If e.ColumnIndex >= 0 Then
            selected = ViewsPerLevelDataGrid.SelectedCells
        ElseIf e.RowIndex >= 0 Then
            ViewsPerLevelDataGrid.Rows(e.RowIndex).Selected = True
        End If

    End Sub
    Private Sub ViewsPerLevelDataGrid_CellMouseUp(sender As Object, e As DataGridViewCellMouseEventArgs) Handles ViewsPerLevelDataGrid.CellMouseUp
        If e.ColumnIndex >= 0 Then
            ' The capture is taken again on mouse up so that a drag selection across several cells
            ' is recorded in full.
            selected = ViewsPerLevelDataGrid.SelectedCells
        End If

    End Sub
    Private Sub ViewsPerLevelDataGrid_SelectionChanged(sender As Object, e As EventArgs) Handles ViewsPerLevelDataGrid.SelectionChanged
        ' Keeps the snapshot current when the selection moves by keyboard as well as by mouse.
        selected = ViewsPerLevelDataGrid.SelectedCells
    End Sub
    ''' <summary>
    ''' Single-cell edits rebuild the view list at once; multi-cell edits only set
    ''' NeedsViewsRefreshed, because each copied value raises this event again, and the one rebuild
    ''' then runs from CellLeave.
    ''' </summary>
    Private Sub ViewsPerLevelDataGrid_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles ViewsPerLevelDataGrid.CellValueChanged
        If DoneInitializing = False Then
            Exit Sub
        End If

        ' With no captured selection yet, the edit is treated as a single-cell change.
        If selected Is Nothing Then
            RefreshViewListFromModifiedTemplate()

            'Anytime the view list is refreshed, the highlights are removed from the rows, so we need to re-focus into the ViewsPerLevel Data Grid so we can enter a new string and click elsewhere
            ViewsPerLevelDataGrid.Focus()
            Exit Sub
        End If

        If selected.Count < 2 Then
            RefreshViewListFromModifiedTemplate()

            'Anytime the view list is refreshed, the highlights are removed from the rows, so we need to re-focus into the ViewsPerLevel Data Grid so we can enter a new string and click elsewhere
            ViewsPerLevelDataGrid.Focus()
        Else
            ' The deferred rebuild runs when the current cell is left, from CellLeave.
            NeedsViewsRefreshed = True
        End If

        Exit Sub
    End Sub
    Private Sub ViewsPerLevelDataGrid_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles ViewsPerLevelDataGrid.CurrentCellDirtyStateChanged
        Try
            ' Fills every captured cell with the text being typed; for example with three cells of
            ' column 1 selected, typing "FP" sets all three to "FP".
            If selected.Count > 1 Then
                Dim dgv As DataGridView = sender
                Dim cell As DataGridViewCell = dgv.CurrentCell
                If cell.RowIndex >= 0 Then
                    Dim value As String
                    ' A value is taken only when the pending text differs from the stored value;
                    ' otherwise value stays Nothing and nothing is copied.
                    If dgv.Rows(cell.RowIndex).Cells(cell.ColumnIndex).EditedFormattedValue IsNot Nothing _
                            And dgv.Rows(cell.RowIndex).Cells(cell.ColumnIndex).EditedFormattedValue <> dgv.Rows(cell.RowIndex).Cells(cell.ColumnIndex).Value Then
                        value = dgv.Rows(cell.RowIndex).Cells(cell.ColumnIndex).EditedFormattedValue
                    End If
                    If value IsNot Nothing Then
                        For i As Integer = 0 To selected.Count - 1
                            Try
                                ' Read-only cells in the selection keep their values, and a
                                ' failure on one cell does not stop the others from being filled.
                                If dgv.Rows(selected(i).RowIndex).Cells(selected(i).ColumnIndex).ReadOnly = False Then
                                    dgv.Rows(selected(i).RowIndex).Cells(selected(i).ColumnIndex).Value = value
                                End If
                            Catch ex As Exception
                                Dim a As String = ""
                            End Try
                        Next
                        ' Committing the edit ends the dirty state of the current cell so that its
                        ' value is stored along with the copies.
                        ViewsPerLevelDataGrid.CommitEdit(DataGridViewDataErrorContexts.Commit)
                    End If
                End If
            End If
        Catch ex As Exception
            ' If selected has not been captured yet, the error is absorbed here and the edit
            ' proceeds as a single-cell change.
            Dim a As String = ""
        End Try
    End Sub


End Class
