Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI.Events
Imports System.ComponentModel

Partial Public Class ViewAndSheetCreatorWEditor
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Revit document the form works on: generation reads its active view's level and its levels
    ''' through it.
    ''' </summary>
    Dim MyDoc As Document
    ''' <summary>
    ''' Stays False until setup is finished; until then GenerateListArraysFromTemplate returns at
    ''' once, so change events raised while the form is being filled cannot rebuild the lists.
    ''' </summary>
    Dim DoneInitializing As Boolean

    ''' <summary>
    ''' Rebuilds both output grids in four passes: project views, level views, project sheets, then
    ''' level sheets. Each grid is then sorted on its first column, so the order rows were added in
    ''' does not show.
    ''' </summary>
    Private Sub GenerateListArraysFromTemplate()
        If DoneInitializing = False Then Exit Sub
        ' Levels come in the order GetElementSetFromCategory yields them, and that order drives
        ' which level is "first" and the order of level rows.
        Dim CategoryLevels As ElementSet = GetElementSetFromCategory(BuiltInCategory.OST_Levels)

        Try
            Dim El As Element
            Dim v As Autodesk.Revit.DB.View = MyDoc.ActiveView
            ' Only the view list is cleared here; the sheet list is cleared later, just before the
            ' sheet passes.
            ViewsToCreateDataGrid.Rows.Clear()
            ' A view with no level, such as a sheet or schedule, gives Nothing here, so the loop
            ' below falls back to the first level in the set.
            Dim PriLevel As Level = MyDoc.GetElement(v.LevelId)
            If PriLevel Is Nothing Then
                'use first level in model
                For Each El In CategoryLevels
                    PriLevel = TryCast(El, Level)
                    Exit For
                Next
            End If


            'Add project views
            For i = 0 To ViewsPerProjectDataGrid.Rows.Count - 2
                ' The loop stops at Count - 2, so the last row is never read; in an editable grid
                ' that row is the blank new-row line.
                Dim Prefix As String = CStr(ViewsPerProjectDataGrid.Rows(i).Cells(0).Value)  'prefix
                Dim Level = PriLevel.Name
                Dim ViewName As String = CStr(ViewsPerProjectDataGrid.Rows(i).Cells(1).Value)    'view type
                Dim Scale As String = CStr(ViewsPerProjectDataGrid.Rows(i).Cells(2).Value)    'scale
                Dim ViewTemplate As String = CStr(ViewsPerProjectDataGrid.Rows(i).Cells(3).Value)    'template
                Dim Suffix As String = CStr(ViewsPerProjectDataGrid.Rows(i).Cells(4).Value)    'suffix
                Dim TitleblockOverride As String = CStr(ViewsPerProjectDataGrid.Rows(i).Cells(5).Value)    'title override
                Dim XOverride As String = CStr(ViewsPerProjectDataGrid.Rows(i).Cells(6).Value)    'x offset
                Dim YOverride As String = CStr(ViewsPerProjectDataGrid.Rows(i).Cells(7).Value)    'y offset
                ' Project views all take the primary level's name, so the same template row yields
                ' exactly one view whatever levels the model has.
                ViewsToCreateDataGrid.Rows.Add(New Object() {Prefix, Level, ViewName, Scale, ViewTemplate, Suffix, TitleblockOverride, XOverride, YOverride})
            Next

            'Add Level Views
            Try
                ' A model level gets views only if its name appears in the first column of
                ' LevelDataGrid; the second column of that row holds the text that replaces "#".
                For Each El In CategoryLevels
                    Dim Level As Level = TryCast(El, Level)
                    Dim LevelString As String = Level.Name
                    Dim LevelFound As Boolean = False
                    For i = 0 To LevelDataGrid.Rows.Count - 2
                        ' Exact name match: a level grid row "Level 1" does not select a level
                        ' named "Level 01".
                        If LevelDataGrid.Rows(i).Cells(0).Value = LevelString Then
                            LevelFound = True
                            Exit For
                        End If
                    Next i
                    If LevelFound = True Then
                        For i = 0 To ViewsPerLevelDataGrid.Rows.Count - 2
                            ' The view name joins level and template type, for example "Level 2 -
                            ' Floor Plan".
                            Dim ViewName As String = Level.Name & " - " & ViewsPerLevelDataGrid.Rows(i).Cells(0).Value   'view type
                            Dim Level2 = Level.Name
                            Dim Scale As String = CStr(ViewsPerLevelDataGrid.Rows(i).Cells(1).Value)   'scale
                            Dim ViewTemplate As String = CStr(ViewsPerLevelDataGrid.Rows(i).Cells(2).Value)   'template
                            Dim Suffix As String = CStr(ViewsPerLevelDataGrid.Rows(i).Cells(3).Value)   'suffix
                            Dim TitleblockOverride As String = CStr(ViewsPerLevelDataGrid.Rows(i).Cells(4).Value)   'title override
                            Dim XOverride As String = CStr(ViewsPerLevelDataGrid.Rows(i).Cells(5).Value)   'x offset
                            Dim YOverride As String = CStr(ViewsPerLevelDataGrid.Rows(i).Cells(6).Value)   'y offset

                            Dim LevelSheetPrefix As String = CStr(ViewsPerLevelDataGrid.Rows(i).Cells(7).Value) 'level prefix
                            Dim SuffixOverrideString As String = ""
                            ' The "#" substitution text is looked up only when a level prefix is
                            ' set. An empty prefix leaves SuffixOverrideString empty, and
                            ' replacing into an empty string has no effect anyway.
                            If LevelSheetPrefix <> "" Then
                                For m = 0 To LevelDataGrid.Rows.Count - 2
                                    If LevelString = LevelDataGrid.Rows(m).Cells(0).Value Then
                                        SuffixOverrideString = CStr(LevelDataGrid.Rows(m).Cells(1).Value)
                                        Exit For
                                    End If
                                Next
                                ' A level listed without replacement text falls back to "X", so
                                ' "#" never stays in the result.
                                If SuffixOverrideString = "" Then
                                    SuffixOverrideString = "X"
                                End If
                            End If
                            If LevelSheetPrefix IsNot Nothing Then
                                LevelSheetPrefix = LevelSheetPrefix.Replace("#", SuffixOverrideString)
                            End If

                            ' Level view rows put the combined view name first and the resolved
                            ' level prefix last. The first column is the sort key used at the end.
                            ViewsToCreateDataGrid.Rows.Add(New Object() {ViewName, Level2, Scale, ViewTemplate, Suffix, TitleblockOverride, XOverride, YOverride, LevelSheetPrefix})
                        Next
                    End If
                Next
            Catch ex As Exception
            End Try

            'Add project sheets
            SheetsToCreateDataGrid.Rows.Clear()
            ' Project sheets are copied as they stand, with number and name only.
            For i = 0 To SheetsPerProjectDataGrid.Rows.Count - 2
                Dim SheetNumber As String = CStr(SheetsPerProjectDataGrid.Rows(i).Cells(0).Value)    'sheet number
                Dim SheetName As String = CStr(SheetsPerProjectDataGrid.Rows(i).Cells(1).Value)    'sheet name
                SheetsToCreateDataGrid.Rows.Add(New Object() {SheetNumber, SheetName})
            Next
            'Add Level Sheets
            For Each El In CategoryLevels
                Dim Level As Level = TryCast(El, Level)
                Dim LevelString As String = Level.Name
                Dim LevelFound As Boolean = False
                For i = 0 To LevelDataGrid.Rows.Count - 2
                    If LevelDataGrid.Rows(i).Cells(0).Value = LevelString Then
                        LevelFound = True
                        Exit For
                    End If
                Next i
                If LevelFound = True Then
                    ' Each level-sheet template row gives one sheet per selected level, so 3
                    ' selected levels and 4 template rows give 12 sheets.
                    For i = 0 To SheetsPerLevelDataGrid.Rows.Count - 2

                        'get override if any
                        Dim SuffixOverrideString As String = ""
                        For m = 0 To LevelDataGrid.Rows.Count - 2
                            If LevelString = LevelDataGrid.Rows(m).Cells(0).Value Then
                                SuffixOverrideString = CStr(LevelDataGrid.Rows(m).Cells(1).Value)
                                Exit For
                            End If
                        Next
                        ' Unlike level views, sheets always use the replacement text. A level with
                        ' no text in the second column gets "X".
                        If SuffixOverrideString = "" Then
                            SuffixOverrideString = "X"
                        End If


                        Dim TempString As String = CStr(SheetsPerLevelDataGrid.Rows(i).Cells(0).Value)
                        ' Worked case: template "A1#0" with level text "2" gives "A120"; with no
                        ' level text it gives "A1X0".
                        Dim SheetNumber As String = If(TempString Is Nothing, Nothing, TempString.Replace("#", SuffixOverrideString))
                        ' Only the level part is upper-cased: level "Level 1" with name "Floor
                        ' Plan" gives "LEVEL 1 - Floor Plan".
                        Dim SheetName As String = UCase(Level.Name) & " - " & SheetsPerLevelDataGrid.Rows(i).Cells(1).Value
                        SheetsToCreateDataGrid.Rows.Add(New Object() {SheetNumber, SheetName})
                    Next
                End If
            Next

            'sort the grids
            ViewsToCreateDataGrid.Sort(ViewsToCreateDataGrid.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
            ViewsToCreateDataGrid.Refresh()
            ' The sort compares text, so sheet "A10" comes before "A2".
            SheetsToCreateDataGrid.Sort(SheetsToCreateDataGrid.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
            SheetsToCreateDataGrid.Refresh()


        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Empties both output lists; the template grids are left as they are.
    ''' </summary>
    Private Sub ClearButton_Click(sender As Object, e As EventArgs) Handles ClearButton.Click
        SheetsToCreateDataGrid.Rows.Clear()
        ViewsToCreateDataGrid.Rows.Clear()
    End Sub


    Private Sub ManualRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles ManualRadioButton.CheckedChanged
        ' Clear is offered only in manual mode. In generated mode the lists are rebuilt from
        ' templates whenever generation runs.
        ClearButton.Visible = ManualRadioButton.Checked
    End Sub

    Private Sub GenerateRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles GenerateRadioButton.CheckedChanged
        ' CheckedChanged fires both when the button is checked and when it is unchecked, so
        ' generation runs only on the switch into generated mode.
        If GenerateRadioButton.Checked = True Then
            GenerateListArraysFromTemplate()
        End If
    End Sub

    Private Sub CreateViewsCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles CreateViewsCheckBox.CheckedChanged
        ' View placement, offsets, units and template locking all depend on creating views, so
        ' they are enabled and disabled together with the create-views box.
        PlaceViewOnSheetCheckBox.Enabled = CreateViewsCheckBox.Checked
        XOffsetTextBox.Enabled = CreateViewsCheckBox.Checked
        YOffsetTextBox.Enabled = CreateViewsCheckBox.Checked
        UnitsComboBox.Enabled = CreateViewsCheckBox.Checked
        XLabel.Enabled = CreateViewsCheckBox.Checked
        YLabel.Enabled = CreateViewsCheckBox.Checked
        LockViewTemplateCheckBox.Enabled = CreateViewsCheckBox.Checked
    End Sub

    Private Sub CreateSheetsCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles CreateSheetsCheckBox.CheckedChanged
        ' The title block choice matters only when sheets are created, so it follows the
        ' create-sheets box.
        TitleBlockComboBox.Enabled = CreateSheetsCheckBox.Checked
        TitleblockLabel.Enabled = CreateSheetsCheckBox.Checked
    End Sub

    Private Sub CreateViewsSheetsButton_Click(sender As Object, e As EventArgs) Handles CreateViewsSheetsButton.Click
        ' Generation and clearing only change the two grids; this click passes control to
        ' CreateViewsAndSheetsFromLists.
        CreateViewsAndSheetsFromLists()
    End Sub
End Class
