Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.UI
Imports System.IO
Imports System.Text
Imports System.ComponentModel

Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds preview images for the selected rows of the picked-views grid and shows them in the
    ''' browser pane. It first reuses cached PNGs that are at least as new as their model, then
    ''' groups the remaining views by document, exports one image per view, rescans the cache, and
    ''' writes an HTML page listing every matching image.
    ''' </summary>
    Private Sub GeneratePreviewsOfSelectedViews()

        ' SetOfViews means only the element ids later passed to SetViewsAndSheets are exported.
        ' Both shaded and hidden-line views come out as PNG, fitted horizontally to an 800 pixel
        ' width.
        Dim IEO As New ImageExportOptions()

        IEO.ShadowViewsFileType = ImageFileType.PNG
        IEO.HLRandWFViewsFileType = ImageFileType.PNG
        IEO.ZoomType = ZoomFitType.FitToPage
        IEO.FitDirection = FitDirectionType.Horizontal
        IEO.ExportRange = ExportRange.SetOfViews
        IEO.ShouldCreateWebSite = False
        IEO.ImageResolution = ImageResolution.DPI_72
        IEO.PixelSize = 800

        Dim PreviewsFolder As String = RFToolsFilesPath & "ProjectSetupShowPreviewsCache\"

        ' Creating a folder that already exists does nothing, so this runs safely on every call
        ' and guarantees the GetFiles scan below has a folder to read.
        My.Computer.FileSystem.CreateDirectory(PreviewsFolder)

        Dim MyListOfPreviewPaths As New List(Of String)

        ' Snapshot of the cache taken before anything is exported. Images made during this call
        ' are not in it, which is why the folder is scanned again before the page is built.
        Dim ListOfExistingPreviewImages As String() = System.IO.Directory.GetFiles(PreviewsFolder, "*.png")

        Dim DocumentWithViewsToCopyList As New List(Of DocumentWithViewsToCopy)

        Dim MyUnableToLoadModels As New List(Of String)

        For iii = 0 To DataGridViewInsertViewsSelected.SelectedRows.Count() - 1
            Dim MyRow As DataGridViewRow = DataGridViewInsertViewsSelected.SelectedRows(iii)

            Dim ViewNameToFind As String = CType(MyRow.Cells(0).Value, String)
            Dim ViewTypeToFind As String = CType(MyRow.Cells(1).Value, String)
            Dim ModelPathOfRowViewToFind As String = CType(MyRow.Cells(2).Value, String)
            Dim ClippedFilenameOfModelPathPreviewView As String = ExtractFilename(ModelPathOfRowViewToFind)
            ' Drops a four-character extension so the model name can be matched as a file-name
            ' prefix, e.g. "Tower.rvt" becomes "Tower". Names of four characters or fewer are kept
            ' whole.
            If ClippedFilenameOfModelPathPreviewView.Length > 4 Then
                ClippedFilenameOfModelPathPreviewView = ClippedFilenameOfModelPathPreviewView.Substring(0, ClippedFilenameOfModelPathPreviewView.Length - 4)
            End If

            ' Export file names cannot carry "*" or ".", so those characters become "-" here to
            ' let the view name match the end of a cached file name. Sheet names keep their
            ' "number: " prefix in this pass.
            Dim ViewNameReplaced As String = ViewNameToFind
            ViewNameReplaced = ViewNameReplaced.Replace("*", "-")
            ViewNameReplaced = ViewNameReplaced.Replace(".", "-")

            Dim ExistingPreviewFound As Boolean = False
            Dim ExistingPreviewFilepath As String = ""
            For Each ExistingPreviewPath As String In ListOfExistingPreviewImages
                Dim ExistingPreviewFileName As String = ExtractFilename(ExistingPreviewPath)
                ExistingPreviewFileName = ExistingPreviewFileName.Substring(0, ExistingPreviewFileName.Length - 4)
                ' A cached file counts when its name, without ".png", starts with the model name
                ' and ends with the cleaned view name. Several files can match, e.g. "Level 1"
                ' also matches a file ending in "Upper Level 1"; the last match decides the date
                ' check below.
                If ExistingPreviewFileName.StartsWith(ClippedFilenameOfModelPathPreviewView) And ExistingPreviewFileName.EndsWith(ViewNameReplaced) Then
                    MyListOfPreviewPaths.Add(ExistingPreviewPath)
                    ExistingPreviewFilepath = ExistingPreviewPath
                    ExistingPreviewFound = True
                Else

                End If
            Next

            ' The cache is reused only when the model file can be dated. If the model path no
            ' longer exists, the row falls through to a fresh export attempt, which then finds no
            ' document and marks the row red.
            If ExistingPreviewFound = True Then
                Dim ExistingPreviewLastModified As DateTime = File.GetLastWriteTime(ExistingPreviewFilepath)

                If File.Exists(ModelPathOfRowViewToFind) Then
                    Dim ModelFileLastModified As DateTime = File.GetLastWriteTime(ModelPathOfRowViewToFind)

                    ' DateTime.Compare returns a negative, zero or positive value. A preview
                    ' written after or at the same moment as the model is kept; only an older
                    ' preview leads on to regeneration.
                    Select Case DateTime.Compare(ExistingPreviewLastModified, ModelFileLastModified)
                        Case > 0
                            Continue For
                            'continue, because the preview was last modified after the current revit model was last modified

                        Case < 0
                            'This model is newer than the preview, we should generate a new preview.
                            'do nothing to go to the generate preview view code

                        Case = 0
                            Continue For
                            'The preview is the same age as the current model, should not need to generate a new preview image.

                    End Select

                End If
            End If


            Dim DesiredDocument As Document = Nothing

            ' Open documents are matched on their exact full path text, so a path that differs
            ' only in case or separator style will not match and the file is opened again.
            For Each RevitOpenDocument As Document In MyApp.Application.Documents
                If ModelPathOfRowViewToFind = RevitOpenDocument.PathName Then
                    DesiredDocument = RevitOpenDocument
                End If
            Next

            ' A model is opened only when it is not already open and its file exists. A path that
            ' failed once is remembered, so within one call each bad file is tried and reported
            ' only once, even when several rows point to it.
            If DesiredDocument Is Nothing = True And File.Exists(ModelPathOfRowViewToFind) = True Then
                If MyUnableToLoadModels.Contains(ModelPathOfRowViewToFind) = True Then
                Else
                    Try
                        DesiredDocument = MyApp.Application.OpenDocumentFile(ModelPathOfRowViewToFind)
                    Catch ex As Exception
                        MyUnableToLoadModels.Add(ModelPathOfRowViewToFind)
                        MsgBox("The following document failed to load: " & ModelPathOfRowViewToFind & vbCrLf & ex.Message, , "Load Failed")
                    End Try
                End If
            End If


            ' Rows whose name starts with "[Group]" stop here, after their model has been loaded.
            ' They get no export and skip the red marking below.
            If ViewNameToFind.StartsWith("[Group]") Then
                Continue For
            End If

            Dim FoundView As View = Nothing

            If DesiredDocument Is Nothing = False Then

                ' Collects sheets, schedules and ordinary views as instances, not types, so every
                ' element in the result can be cast to View.
                Dim All2DViewsFilterLogical As LogicalOrFilter = New LogicalOrFilter(New ElementCategoryFilter(BuiltInCategory.OST_Sheets), New LogicalOrFilter(New ElementCategoryFilter(BuiltInCategory.OST_Schedules), New ElementCategoryFilter(BuiltInCategory.OST_Views)))

                Dim All2DViewsInThisFilepath As IList(Of Element) = New FilteredElementCollector(DesiredDocument).WherePasses(All2DViewsFilterLogical).WhereElementIsNotElementType().ToElements

                For Each FoundElement As Element In All2DViewsInThisFilepath
                    Dim FoundViewLocal As View = TryCast(FoundElement, View)
                    Dim FoundViewLocalName As String = FoundViewLocal.Name

                    ' Sheets are shown in the grids as "number: name", e.g. "A101: Ground Floor",
                    ' so the same label is built here before comparing.
                    If FoundViewLocal.ViewType = ViewType.DrawingSheet Then
                        Dim FoundViewLocalTyped As ViewSheet = TryCast(FoundViewLocal, ViewSheet)
                        FoundViewLocalName = FoundViewLocalTyped.SheetNumber & ": " & FoundViewLocal.Name
                    End If

                    ' Both the displayed name and the ViewType enum name stored as text, such as
                    ' "DrawingSheet" or "FloorPlan", must match. The first matching element wins.
                    If FoundViewLocalName = ViewNameToFind And FoundViewLocal.ViewType.ToString = ViewTypeToFind Then
                        FoundView = FoundViewLocal
                        Exit For
                    End If

                Next
                If FoundView Is Nothing = False Then

                    ' Gathers found views by document. The list ends up holding one entry per
                    ' document, each with a duplicate-free list of views, so each document is
                    ' exported in one pass below.
                    Dim DocumentWithViewsToCopyObject As New DocumentWithViewsToCopy

                    For Each DocumentWithViewsToCopyIteration As DocumentWithViewsToCopy In DocumentWithViewsToCopyList
                        If DocumentWithViewsToCopyIteration.DocumentToCopyFrom.Equals(DesiredDocument) Then
                            DocumentWithViewsToCopyObject = DocumentWithViewsToCopyIteration
                            Exit For
                        End If
                    Next

                    If DocumentWithViewsToCopyObject.DocumentToCopyFrom Is Nothing Then
                        DocumentWithViewsToCopyObject.DocumentToCopyFrom = DesiredDocument
                    End If

                    Dim MyListOfViews As New List(Of View)
                    If DocumentWithViewsToCopyObject.MyListOfViews Is Nothing = False Then
                        MyListOfViews = DocumentWithViewsToCopyObject.MyListOfViews
                    End If

                    Dim ListOfViewsContainsSameViewAlreadyAdded As Boolean = False

                    For Each MyListOfViewsIteration As View In MyListOfViews
                        If MyListOfViewsIteration.Equals(FoundView) Then
                            ListOfViewsContainsSameViewAlreadyAdded = True
                            Exit For
                        End If
                    Next

                    If ListOfViewsContainsSameViewAlreadyAdded = False Then
                        MyListOfViews.Add(FoundView)
                    End If


                    DocumentWithViewsToCopyObject.MyListOfViews = MyListOfViews

                    ' The old entry is removed and the updated one appended. The Exit For is
                    ' required because changing a List(Of T) while enumerating it throws on the
                    ' next step.
                    For Each DocumentWithViewsToCopyIteration As DocumentWithViewsToCopy In DocumentWithViewsToCopyList
                        If DocumentWithViewsToCopyIteration.DocumentToCopyFrom.Equals(DesiredDocument) Then
                            DocumentWithViewsToCopyList.Remove(DocumentWithViewsToCopyIteration)
                            Exit For
                        End If
                    Next

                    DocumentWithViewsToCopyList.Add(DocumentWithViewsToCopyObject)
                End If
            End If

            ' No view was found, because the model could not be opened or nothing matched. All
            ' three cells turn red and the missing-file label is shown; rows served from the cache
            ' never reach this point.
            If FoundView Is Nothing Then

                MyRow.Cells(0).Style.ForeColor = System.Drawing.Color.Red
                MyRow.Cells(1).Style.ForeColor = System.Drawing.Color.Red
                MyRow.Cells(2).Style.ForeColor = System.Drawing.Color.Red

                MissingFileLabel.Visible = True
            End If

        Next

        For Each DocumentWithViewsToCopyIteration As DocumentWithViewsToCopy In DocumentWithViewsToCopyList

            Dim DocumentToImportFrom As Document = DocumentWithViewsToCopyIteration.DocumentToCopyFrom
            ' Revit builds the exported file names from this base path, which is the cache folder
            ' plus the model file name. The cache lookup above relies on those names starting with
            ' the model name and ending with the view name.
            IEO.FilePath = Path.Combine(PreviewsFolder, ExtractFilename(DocumentToImportFrom.PathName))
            If DocumentWithViewsToCopyIteration.MyListOfViews Is Nothing = True Then
                DocumentWithViewsToCopyIteration.MyListOfViews = New List(Of View)
            End If

            If DocumentWithViewsToCopyIteration.MyListOfGroupTypes Is Nothing = True Then
                DocumentWithViewsToCopyIteration.MyListOfGroupTypes = New List(Of GroupType)
            End If

            ' Views are exported one at a time, each with its own one-item id list. Views that
            ' cannot be printed are skipped and so get no image.
            For Each MyView As View In DocumentWithViewsToCopyIteration.MyListOfViews
                Dim ElementIdsToExportImageOf As New List(Of ElementId)
                If MyView.CanBePrinted = True Then
                    ElementIdsToExportImageOf.Add(MyView.Id)
                End If
                If ElementIdsToExportImageOf.Count > 0 Then
                    IEO.SetViewsAndSheets(ElementIdsToExportImageOf)
                    DocumentToImportFrom.ExportImage(IEO)
                End If

            Next
            For Each MyGroupType As GroupType In DocumentWithViewsToCopyIteration.MyListOfGroupTypes
                Try
                Catch ex As Exception
                End Try
            Next
        Next


        Dim ListOfPNGImagesToGoInWebBrowser As New List(Of String)

        ' Fresh scan, so images exported above are now included alongside cached ones.
        Dim ListOfPNGs As String() = System.IO.Directory.GetFiles(PreviewsFolder, "*.png")

        For iii = 0 To DataGridViewInsertViewsSelected.SelectedRows.Count() - 1

            Dim MyRow As DataGridViewRow = DataGridViewInsertViewsSelected.SelectedRows(iii)

            Dim ViewName As String = CType(MyRow.Cells(0).Value, String)
            Dim ViewType As String = CType(MyRow.Cells(1).Value, String)
            Dim ModelPath As String = CType(MyRow.Cells(2).Value, String)

            Dim ClippedModelName As String = ExtractFilename(ModelPath)
            If ClippedModelName.Length > 4 Then
                ClippedModelName = ClippedModelName.Substring(0, ClippedModelName.Length - 4)
            End If

            Dim ViewNameReplaced As String = ViewName
            If ViewType = "DrawingSheet" Then
                ' Sheet rows carry "number: name", but the exported file name ends with the sheet
                ' name only, so everything up to and including ": " is cut off. For example "A101:
                ' Ground Floor" becomes "Ground Floor".
                ViewNameReplaced = ViewNameReplaced.Substring(ViewNameReplaced.IndexOf(": ") + 2)
            End If
            ViewNameReplaced = ViewNameReplaced.Replace("*", "-")
            ViewNameReplaced = ViewNameReplaced.Replace(".", "-")


            For Each ExistingPreviewPath As String In ListOfPNGs
                Dim ExistingPreviewFileName As String = ExtractFilename(ExistingPreviewPath)
                ExistingPreviewFileName = ExistingPreviewFileName.Substring(0, ExistingPreviewFileName.Length - 4)
                ' Same prefix and suffix rule as the cache check. Every matching file is listed,
                ' so one row can show several images and a file matched by two rows is listed
                ' twice.
                If ExistingPreviewFileName.StartsWith(ClippedModelName) And ExistingPreviewFileName.EndsWith(ViewNameReplaced) Then
                    ListOfPNGImagesToGoInWebBrowser.Add(ExistingPreviewPath)
                Else
                End If
            Next

        Next
        ' Navigating to a blank page first gives the control a document object, so OpenNew and
        ' Write below have something to work on.
        WebBrowser2.Navigate("about:blank")
        WebBrowser2.Document.OpenNew(True)

        Dim MyHTML1 As String = "<HTML>"
        MyHTML1 = MyHTML1 & "<head><meta http-equiv=""Content-Type"" content=""text/html; charset=utf-8""><style type=""text/css"">BODY { border-style:solid;} .RoundedShadow{border-radius: 14px;box-shadow: 4px 4px 10px #888888;}.SquareShadow{box-shadow: 4px 4px 10px #888888;} </style>"
        MyHTML1 = MyHTML1 & "<TITLE>View Previews</TITLE></head><BODY bgcolor=""#ededf1"">"

        For Each PreviewImagePath As String In ListOfPNGImagesToGoInWebBrowser
            ' The local file path is used directly as the image source, and also as alt text when
            ' the image cannot load.
            MyHTML1 = MyHTML1 & "<div align=""center""><img style=""height: auto; width: 90%; max-width: 300px; padding:0px 0px 0px 0px;"" src=""" & PreviewImagePath & """ alt=""" & PreviewImagePath & """></div>"
            Dim MyViewTitleOnly As String = Path.GetFileNameWithoutExtension(PreviewImagePath)
            ' The caption keeps the text from two characters after the first hyphen. For example
            ' "Tower - Floor Plan - Level 1" becomes "Floor Plan - Level 1". A leftover " - " at
            ' the start is then removed, but only when the caption is longer than three
            ' characters.
            MyViewTitleOnly = MyViewTitleOnly.Substring(MyViewTitleOnly.IndexOf("-") + 2)
            If MyViewTitleOnly.Length > 3 Then
                If MyViewTitleOnly.StartsWith(" - ") Then
                    MyViewTitleOnly = MyViewTitleOnly.Substring(3)
                End If
            End If
            MyHTML1 = MyHTML1 & "<div align=""center""><p><u>" & MyViewTitleOnly & "</u></p></div>"
            MyHTML1 = MyHTML1 & "<BR><BR>"
        Next

        MyHTML1 = MyHTML1 & "</BODY></HTML>"
        WebBrowser2.Document.Write(MyHTML1)
        WebBrowser2.Refresh()

    End Sub


    ''' <summary>
    ''' Switches the source between a model file and the presets. With no path yet it asks for a
    ''' file; otherwise it reloads that file's views. The path controls show only in file mode, and
    ''' the preset edit buttons only in preset mode.
    ''' </summary>
    Private Sub RadioButtonRVTFile_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonRVTFile.CheckedChanged
        If RadioButtonRVTFile.Checked = True Then
            If TextBoxRVTFilePath.Text = "" Then
                SelectRVTFile()
            Else
                GetCurrentViewListFromRVTFile(TextBoxRVTFilePath.Text)
                FillDataGridFromCurrentViewList()
            End If
        Else
        End If
        TextBoxRVTFilePath.Visible = RadioButtonRVTFile.Checked
        ButtonSelectRVTFile.Visible = RadioButtonRVTFile.Checked

        RenameButton.Visible = Not RadioButtonRVTFile.Checked
        DeletePresetButton.Visible = Not RadioButtonRVTFile.Checked
        DeleteFromSourceButton.Visible = Not RadioButtonRVTFile.Checked

    End Sub

    Private Sub DataGridViewInsertViewsSelected_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridViewInsertViewsSelected.CellContentClick

    End Sub

    ''' <summary>
    ''' Previews are rebuilt on every selection change once the form is ready and the checkbox is
    ''' ticked. This can open model files and export images, so it may be slow.
    ''' </summary>
    Private Sub DataGridViewInsertViewsSelected_SelectionChanged(sender As Object, e As EventArgs) Handles DataGridViewInsertViewsSelected.SelectionChanged
        If DoneInitializing = False Then
            Exit Sub
        End If
        If CheckBoxShowPreviews.Checked Then
            GeneratePreviewsOfSelectedViews()
        End If
    End Sub


    Private Sub InsertViewsSearchTimer_Tick(sender As Object, e As EventArgs) Handles InsertViewsSearchTimer.Tick
        ' Stopping at once makes each start of the timer produce a single refresh, so a filter run
        ' happens after typing pauses instead of on every key.
        InsertViewsSearchTimer.Stop()

        If RadioButtonRVTFile.Checked = True Then
            FillDataGridFromCurrentViewList()
        Else
            RefreshViewsListFromSelectedPreset()
        End If

        ' The box stays tinted while a filter is active, which reminds the user the list is not
        ' complete. Setting the colour to Nothing returns it to the default.
        If InsertViewsSearchBox.Text <> "" Then
            InsertViewsSearchBox.BackColor = System.Drawing.Color.LightGoldenrodYellow
        Else
            InsertViewsSearchBox.BackColor = Nothing
        End If
    End Sub


    Private Sub RemoveFromListButton_Click(sender As Object, e As EventArgs) Handles RemoveFromListButton.Click
        If DataGridViewInsertViewsSelected.SelectedRows.Count() <> 0 Then
            ' Removal runs from the last selected row down, because each Remove shrinks
            ' SelectedRows and would shift the indexes still to be visited.
            For iii = DataGridViewInsertViewsSelected.SelectedRows.Count() - 1 To 0 Step -1
                DataGridViewInsertViewsSelected.Rows.Remove(DataGridViewInsertViewsSelected.SelectedRows(iii))
            Next
            DataGridViewInsertViewsSelected.AutoResizeRows()
            DataGridViewInsertViewsSelected.AutoResizeColumns()
            ' Rows are re-sorted ascending by the first column, which is the view name.
            DataGridViewInsertViewsSelected.Sort(Me.DataGridViewInsertViewsSelected.Columns(0), ComponentModel.ListSortDirection.Ascending)
        End If

        MarkMissingFileRowsRed()
    End Sub


    Private Sub ClearSelectedSPListBox_Click(sender As Object, e As EventArgs) Handles ClearSelectedSPListBox.Click
        ' With no rows left nothing can be missing, so the warning label is hidden too.
        DataGridViewInsertViewsSelected.Rows.Clear()
        MissingFileLabel.Visible = False
    End Sub


    Private Sub DataGridInsertViewList_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridInsertViewList.CellContentClick
    End Sub


    Private Sub DataGridInsertViewList_CellContentDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridInsertViewList.CellContentDoubleClick
        AddSelectedViewsToList()
    End Sub

    ''' <summary>
    ''' Saves the picked views as a named preset. An existing name is overwritten, and the file is
    ''' then reloaded so the lists and grids reflect what was actually written.
    ''' </summary>
    Private Sub SavePresetButton_Click(sender As Object, e As EventArgs) Handles SavePresetButton.Click
        Dim InsertViewsFilePath As String = CurrentPresetsFileBox.Text

        If File.Exists(InsertViewsFilePath) = False Then
            ' A missing presets file is first created with one empty line, because FileInUse
            ' treats a missing file as in use and would otherwise block the first save. The array
            ' cast works because a String array implements IEnumerable(Of String).
            Try
                Dim MyList As New List(Of String)
                MyList.Add("")
                Dim arr As Array = MyList.ToArray()
                Dim lines As IEnumerable(Of String) = TryCast(arr, IEnumerable(Of String))
                File.WriteAllLines(InsertViewsFilePath, lines, Encoding.Unicode)

            Catch ex As Exception
                TaskDialog.Show("Unable to Write Presets File", "Unable to Write Presets File.  Folder may be read-only.")
            End Try

        End If

        If FileInUse(InsertViewsFilePath) = True Then
            MsgBox("File: " & InsertViewsFilePath & " is in use or read-only.  Check file permissions or try saving to a different file.", , "Permission Denied")
            Exit Sub
        End If

        Dim SelectPresetToSaveToDialog As New SPTemplateSave(ListOfPresetNames)
        SelectPresetToSaveToDialog.Text = "Save As Preset"
        SelectPresetToSaveToDialog.Label1.Text = "Enter preset name:"
        SelectPresetToSaveToDialog.ShowDialog()
        Dim PresetNameWeAreSavingTo = SelectPresetToSaveToDialog.SelectedName
        ' An empty name means the dialog was closed without a choice, so nothing is changed.
        If PresetNameWeAreSavingTo <> "" Then
            If ListOfPresetNames.Contains(PresetNameWeAreSavingTo) Then
                ' Matching entries are gathered first and removed afterwards, because removing
                ' from AllInsertViewsProperties while looping over it would throw. Saving an empty
                ' grid under an existing name therefore deletes that preset.
                Dim PresetsMatchingNameToExisting As New List(Of InsertViewsProperty)
                For Each InsertViewsProperty In AllInsertViewsProperties
                    If InsertViewsProperty.PresetName = PresetNameWeAreSavingTo Then
                        PresetsMatchingNameToExisting.Add(InsertViewsProperty)
                    End If
                Next
                For Each PresetMatchingNameToExisting In PresetsMatchingNameToExisting
                    AllInsertViewsProperties.Remove(PresetMatchingNameToExisting)
                Next
            End If

            Dim datagridCount As Integer = DataGridViewInsertViewsSelected.Rows.Count

            If datagridCount <> 0 Then
                ' Every row of the picked-views grid is saved, not just the selected ones, in grid
                ' order.
                For ddd = 0 To datagridCount - 1
                    Dim MyRow As DataGridViewRow = DataGridViewInsertViewsSelected.Rows(ddd)

                    Dim ViewName As String = CType(MyRow.Cells(0).Value, String)
                    Dim ViewType As String = CType(MyRow.Cells(1).Value, String)
                    Dim ModelPath As String = CType(MyRow.Cells(2).Value, String)

                    Dim NewInsertViewsProperty As New InsertViewsProperty
                    NewInsertViewsProperty.PresetName = PresetNameWeAreSavingTo
                    NewInsertViewsProperty.ViewName = ViewName
                    NewInsertViewsProperty.ViewType = ViewType
                    NewInsertViewsProperty.ModelPath = ModelPath

                    AllInsertViewsProperties.Add(NewInsertViewsProperty)

                Next
            End If
            WriteTextFileFromPresets()

            ' Reloading rebuilds both lists from disk. The list box is then refilled with the
            ' guard lowered, keeping the first previously selected preset; this needs at least one
            ' item selected.
            ReadPresetsFromTextFile(CurrentPresetsFileBox.Text)
            DoneInitializing = False
            SetListBoxesFromPresets(ListBoxInsertViewsPresets.SelectedItems(0).ToString)
            DoneInitializing = True
            RefreshViewsListFromSelectedPreset()

        End If
    End Sub

    ''' <summary>
    ''' Fills the source grid from the in-memory entries of every selected preset. With search text,
    ''' an entry stays if its view name, type or model path contains the text, ignoring case. All
    ''' rows are then selected and sorted by view name.
    ''' </summary>
    Private Sub RefreshViewsListFromSelectedPreset()
        DataGridInsertViewList.Rows.Clear()

        If InsertViewsSearchBox.Text = "" Then
            For Each InsertViewsProperty In AllInsertViewsProperties
                ' An entry present in two selected presets is shown twice. Choosing only "<None>"
                ' gives an empty grid, since no entry carries that name.
                If ListBoxInsertViewsPresets.SelectedItems.Contains(InsertViewsProperty.PresetName) Then
                    DataGridInsertViewList.Rows.Add(InsertViewsProperty.ViewName, InsertViewsProperty.ViewType, InsertViewsProperty.ModelPath)
                End If
            Next
        Else
            For Each InsertViewsProperty In AllInsertViewsProperties
                If ListBoxInsertViewsPresets.SelectedItems.Contains(InsertViewsProperty.PresetName) Then
                    If InsertViewsProperty.ViewName.ToLower.Contains(InsertViewsSearchBox.Text.ToLower) Or InsertViewsProperty.ViewType.ToLower.Contains(InsertViewsSearchBox.Text.ToLower) Or InsertViewsProperty.ModelPath.ToLower.Contains(InsertViewsSearchBox.Text.ToLower) Then
                        DataGridInsertViewList.Rows.Add(InsertViewsProperty.ViewName, InsertViewsProperty.ViewType, InsertViewsProperty.ModelPath)
                    End If
                End If
            Next
        End If
        DataGridInsertViewList.AutoResizeRows()
        DataGridInsertViewList.AutoResizeColumns()
        For Each item As DataGridViewRow In DataGridInsertViewList.Rows
            item.Selected = True
        Next
        DataGridInsertViewList.Sort(Me.DataGridInsertViewList.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
    End Sub

    ''' <summary>
    ''' Returns True when the file is missing, or when it cannot be opened for read-write with an
    ''' exclusive lock, which happens if it is read-only or another process holds it. A successful
    ''' open is closed at once and gives False.
    ''' </summary>
    Public Function FileInUse(ByVal sFile As String) As Boolean
        If File.Exists(sFile) Then
            Try
                ' This local is a file number from FreeFile, not the System.IO File class, which
                ' it hides inside this block.
                Dim File As Short = FreeFile()
                Dim MODES As OpenMode = OpenMode.Binary
                Dim LOCK_TYPE As OpenAccess = OpenAccess.ReadWrite
                Dim BLOCKED_ACCESS_BY_PROCESS As OpenShare = OpenShare.LockReadWrite
                FileOpen(File, sFile, MODES, LOCK_TYPE, BLOCKED_ACCESS_BY_PROCESS, -1)
                FileClose(File)
            Catch
                Return True
            End Try
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Replaces both in-memory lists with the contents of the given file. A missing file leaves
    ''' them empty.
    ''' </summary>
    Private Sub ReadPresetsFromTextFile(MyFileName As String)

        ListOfPresetNames.Clear()
        AllInsertViewsProperties.Clear()
        Dim AllLines As Array
        Dim ListOfLines As New List(Of String)
        If File.Exists(MyFileName) Then
            ' The save routines write UTF-16 with a byte order mark, and ReadAllLines detects that
            ' mark, so the text reads back correctly.
            AllLines = File.ReadAllLines(MyFileName)
            Dim ReadLinesList As New List(Of String)(TryCast(AllLines, IEnumerable(Of String)))
            ListOfLines.AddRange(ReadLinesList)
            Try
                For iii = 0 To ListOfLines.Count - 1
                    Try
                        If ListOfLines(iii).Trim() = "" Then
                            Continue For
                        End If
                        ' Each entry line is tab-separated: tag, preset name, view name, view
                        ' type, model path. Extra fields are ignored, lines with another tag are
                        ' skipped, and a short line throws an index error that the inner Catch
                        ' reports before moving to the next line.
                        Dim LineElements() As String = ListOfLines(iii).Split(vbTab)
                        If LineElements(0) = "InsertViewsPreset" Then
                            Dim MyInsertViewsProperty As New InsertViewsProperty
                            MyInsertViewsProperty.PresetName = LineElements(1)
                            If ListOfPresetNames.Contains(MyInsertViewsProperty.PresetName) = False Then
                                ListOfPresetNames.Add(MyInsertViewsProperty.PresetName)
                            End If
                            MyInsertViewsProperty.ViewName = LineElements(2)
                            MyInsertViewsProperty.ViewType = LineElements(3)

                            Dim TempModelPath As String = LineElements(4)

                            ' Only a leading %UserProfile% token is expanded, to the current
                            ' user's profile folder, which lets one presets file serve different
                            ' users.
                            If TempModelPath.StartsWith("%UserProfile%") Then
                                Dim ReplacementStringSB As String = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)
                                TempModelPath = TempModelPath.Replace("%UserProfile%", ReplacementStringSB)
                            End If

                            MyInsertViewsProperty.ModelPath = TempModelPath

                            AllInsertViewsProperties.Add(MyInsertViewsProperty)

                        Else

                        End If
                    Catch ex As Exception
                        TaskDialog.Show("Read Error", "Error reading line " & (iii + 1) & " of file: " & MyFileName & " .  This line will be skipped." & vbCrLf & vbCrLf & "Contents of entry with error: " & ListOfLines(iii) & vbCrLf & vbCrLf & ex.Message)
                    End Try
                Next
            Catch ex As Exception
                MsgBox(ex.Message, , "Read Error")
            End Try

        End If
    End Sub


#Disable Warning IDE0060 ' Remove unused parameter
#Disable Warning CA1822 ' Mark members as static
    ''' <summary>
    ''' Rewrites the presets file given in the combo box from AllInsertViewsProperties alone, one
    ''' line per entry, in the same layout the reader expects. A write failure is reported and
    ''' leaves memory unchanged.
    ''' </summary>
    Public Sub WriteTextFileFromPresets()
#Enable Warning CA1822 ' Mark members as static
#Enable Warning IDE0060 ' Remove unused parameter

        Dim MyFileName As String = CurrentPresetsFileBox.Text
        Dim AllLines As Array
        Dim ListOfLines As New List(Of String)

        For Each MyInsertViewsProperty As InsertViewsProperty In AllInsertViewsProperties
            Dim ReplacementStringSB As String = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)

            Dim ModelPathToWrite As String = MyInsertViewsProperty.ModelPath
            ' A path inside the current user's profile is stored with the %UserProfile% token
            ' instead, the reverse of the expansion done when reading.
            If ModelPathToWrite.StartsWith(ReplacementStringSB) Then
                ModelPathToWrite = ModelPathToWrite.Replace(ReplacementStringSB, "%UserProfile%")
            End If

            Dim LineValue As String = ""
            ' Four empty fields trail the path. The reader only uses fields 0 to 4, so they have
            ' no effect on loading.
            LineValue = "InsertViewsPreset" & vbTab & MyInsertViewsProperty.PresetName & vbTab & MyInsertViewsProperty.ViewName & vbTab & MyInsertViewsProperty.ViewType & vbTab & ModelPathToWrite & vbTab & vbTab & vbTab & vbTab & vbTab

            ListOfLines.Add(LineValue)
        Next

        AllLines = ListOfLines.ToArray

        Try
            Dim MyLines As IEnumerable(Of String) = TryCast(AllLines, IEnumerable(Of String))
            File.WriteAllLines(MyFileName, MyLines, Encoding.Unicode)
        Catch ex As Exception
            TaskDialog.Show("Unable to Write Templates File", "Unable to Write Presets File.  Folder may be read-only.")
        End Try

    End Sub

#Disable Warning IDE0060 ' Remove unused parameter
#Disable Warning IDE0051 ' Remove unused private members
    ''' <summary>
    ''' Refills the preset list box from ListOfPresetNames and adds "&lt;None&gt;" last. It selects
    ''' the requested name if present, otherwise the first item, which is "&lt;None&gt;" when there
    ''' are no presets.
    ''' </summary>
    Private Sub SetListBoxesFromPresets(PresetNameToselect As Object)
#Enable Warning IDE0051 ' Remove unused private members
#Enable Warning IDE0060 ' Remove unused parameter
        ListBoxInsertViewsPresets.Items.Clear()
        For Each PresetName As String In ListOfPresetNames
            ListBoxInsertViewsPresets.Items.Add(PresetName)
        Next
        ListBoxInsertViewsPresets.Items.Add("<None>")
        If ListBoxInsertViewsPresets.Items.Contains(PresetNameToselect) = True Then
            ListBoxInsertViewsPresets.SetSelected(ListBoxInsertViewsPresets.Items.IndexOf(PresetNameToselect), True)
        Else
            ListBoxInsertViewsPresets.SetSelected(0, True)
        End If

    End Sub

End Class
