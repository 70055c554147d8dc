Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports Autodesk.Revit.UI
Imports System.Windows.Forms
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports Microsoft.Win32
Imports System.Security.Permissions


Partial Public Class PLink
    Inherits System.Windows.Forms.Form

#Region "Globals"
#Region "Form Variables"
#End Region
#Region "Snoop Global Variables"

#End Region
#End Region

#Region "Form Events"
    ''' <summary>
    ''' Handles both list refreshes and the expand toggle. The tab-1 block also runs for header
    ''' clicks, before the index guard below.
    ''' </summary>
    Private Sub ElementMapsDataGrid_CellMouseUp(sender As Object, e As DataGridViewCellMouseEventArgs) Handles ElementMapsDataGrid.CellMouseUp
        ' On the second tab any selected cell selects its whole row, and both list boxes are
        ' refilled from every selected map that has a SourceUniqueID.
        If TabControl1.SelectedIndex = 1 Then
            For Each cell As DataGridViewCell In ElementMapsDataGrid.SelectedCells()
                ElementMapsDataGrid.Rows(cell.RowIndex).Selected = True
            Next
            Dim SelectedMapList As New List(Of ElementMap)
            For Each selectedrow As DataGridViewRow In ElementMapsDataGrid.SelectedRows
                Dim SelectedMap = GetElementMapFromSelectedDataGridRow(selectedrow)
                If SelectedMap.SourceUniqueID IsNot Nothing Then
                    SelectedMapList.Add(SelectedMap)
                End If
            Next
            Element1ListBox.Items.Clear()
            ' The same selected maps fill the left list from their source side and the right list
            ' from their destination side.
            Element1ListBox.Items.AddRange(GetListOfPropertiesAndParametersFromElementMap(SelectedMapList, "Source", False, New List(Of Element)))
            Element2ListBox.Items.Clear()
            Element2ListBox.Items.AddRange(GetListOfPropertiesAndParametersFromElementMap(SelectedMapList, "Destination", False, New List(Of Element)))
            ' Both link boxes are emptied whenever the selection is refreshed on this tab.
            Link1TextBox.Text = ""
            Link2TextBox.Text = ""
        End If

        ' Header clicks report a negative row or column index; stopping here keeps the row lookups
        ' below from using -1.
        If e.RowIndex < 0 Or e.ColumnIndex < 0 Then Exit Sub
        Dim clickedCell As DataGridViewCell = ElementMapsDataGrid.CurrentCell
        If clickedCell Is Nothing Then Exit Sub
        ' Stored parameter set names can carry a "-[" suffix; the part before it is the combo box
        ' entry, e.g. "Doors-[Element2]" splits to "Doors". The combo box is only switched when
        ' that name is one of its items.
        Dim CurrentMap = GetElementMapFromSelectedDataGridRow(ElementMapsDataGrid.Rows(ElementMapsDataGrid.CurrentCell.RowIndex))
        If CurrentMap.SourceParameterSet IsNot Nothing Then
            If CurrentMap.SourceParameterSet <> "" Then
                Dim stringSeparators() As String = {"-["}
                Dim SourceParameterSetSplit() As String = CurrentMap.SourceParameterSet.Split(stringSeparators, StringSplitOptions.None)
                If CurrentParamSetComboBox.Text <> SourceParameterSetSplit(0) And CurrentParamSetComboBox.Items.Contains(SourceParameterSetSplit(0)) Then
                    CurrentParamSetComboBox.Text = SourceParameterSetSplit(0)
                End If
            End If
        End If
        ' A click in column 1 flips the "+"/"-" state of every selected row, not only the clicked
        ' one.
        If clickedCell.ColumnIndex = 1 Then
            Dim SelectedMap As ElementMap = GetElementMapFromSelectedDataGridRow(ElementMapsDataGrid.Rows(clickedCell.RowIndex))
            ' The tab-1 block above already widened cells to rows; on other tabs it is done here
            ' so SelectedRows covers every touched row.
            If TabControl1.SelectedIndex <> 1 Then
                For Each cell As DataGridViewCell In ElementMapsDataGrid.SelectedCells()
                    ElementMapsDataGrid.Rows(cell.RowIndex).Selected = True
                Next
            End If
            ' Each row flips on its own, so a selection holding one "+" row and one "-" row swaps
            ' both.
            For Each selectedrow As DataGridViewRow In ElementMapsDataGrid.SelectedRows
                Dim currentCell As DataGridViewCell = selectedrow.Cells(1)

                If currentCell.Value IsNot Nothing Then
                    Select Case currentCell.Value.ToString
                        Case "+"
                            Dim RowMap As ElementMap = GetElementMapFromSelectedDataGridRow(ElementMapsDataGrid.Rows(currentCell.RowIndex))
                            currentCell.Value = "-"
                            ' Remove finds the stored entry through ElementMap equality with the
                            ' map rebuilt from the row; the updated map is re-added at the end of
                            ' AllElementMaps.
                            AllElementMaps.Remove(RowMap)
                            RowMap.ShowParameters = "-"
                            AllElementMaps.Add(RowMap)
                        Case "-"
                            Dim RowMap As ElementMap = GetElementMapFromSelectedDataGridRow(ElementMapsDataGrid.Rows(currentCell.RowIndex))
                            currentCell.Value = "+"
                            AllElementMaps.Remove(RowMap)
                            RowMap.ShowParameters = "+"
                            AllElementMaps.Add(RowMap)
                    End Select
                End If
            Next
            ' Redraws the grid from AllElementMaps, passing the clicked row's map, so toggled rows
            ' show or hide their parameters.
            TransferMapsToDataGrid(False, SelectedMap, False)
        End If
    End Sub

    ''' <summary>
    ''' When more than one row is selected, a changed value in the current cell is written into the
    ''' same column of every selected row, then committed.
    ''' </summary>
    Private Sub ElementMapsDataGrid_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ElementMapsDataGrid.CurrentCellDirtyStateChanged
        If selected.Count > 1 Then
            Dim GridView As DataGridView = DirectCast(sender, DataGridView)
            Dim cell As DataGridViewCell = GridView.CurrentCell
            Dim newVal As String
            If cell.RowIndex >= 0 Then
                ' newVal is set only when the edited text differs from the stored value, so an
                ' unchanged cell copies nothing.
                If GridView.Rows(cell.RowIndex).Cells(cell.ColumnIndex).EditedFormattedValue IsNot Nothing _
                   AndAlso GridView.Rows(cell.RowIndex).Cells(cell.ColumnIndex).EditedFormattedValue <> Convert.ToString(GridView.Rows(cell.RowIndex).Cells(cell.ColumnIndex).Value) Then
                    newVal = CStr(GridView.Rows(cell.RowIndex).Cells(cell.ColumnIndex).EditedFormattedValue)
                End If
                If newVal IsNot Nothing Then
                    For i = 0 To selected.Count - 1
                        ' selected(i).Index is the grid row; the column always comes from the cell
                        ' being edited.
                        GridView.Rows(selected(i).Index).Cells(cell.ColumnIndex).Value = newVal
                        Dim currentCell As DataGridViewCell = GridView.Rows(selected(i).Index).Cells(cell.ColumnIndex)
                        If currentCell IsNot Nothing Then
                        End If
                    Next
                    ' Committing moves the pending edit of the current cell into its Value so the
                    ' grid no longer holds it as dirty.
                    ElementMapsDataGrid.CommitEdit(DataGridViewDataErrorContexts.Commit)
                End If
            End If
        End If
    End Sub

#End Region
#Region "Copy Parameters Tab"
    ''' <summary>
    ''' Reads a value from the source element for every parameter map in the chosen set and stores
    ''' it in ValueToUse; maps of other sets pass through unchanged, so the result has the same
    ''' count and order as the input and feeds SetElementParametersFromMappedValues.
    ''' </summary>
    Private Function FillParameterValuePairsFromElement(SourceElement As Element, SourceDocument As Document, SourceParameterValuePairsToModify As List(Of ParameterMap), UseParameterSet As String) As List(Of ParameterMap)
        Dim WriteValues As New GeneralTools
        Dim stringSeparators() As String = {"-["}
        ' Only the set name before "-[" is matched against MapName, e.g. "Walls-[Element2]"
        ' matches maps named "Walls".
        Dim PSet() = UseParameterSet.Split(stringSeparators, StringSplitOptions.None)
        Dim ParamSetName As String = PSet(0)
        Dim SourceParameterValuePairs As New List(Of ParameterMap)
        For Each Pair In SourceParameterValuePairsToModify
            If Pair.MapName = ParamSetName Then
                Dim ValueToGet As String
                ' A "[Element2]" marker reads Element2ParameterName from the source element;
                ' otherwise Element1ParameterName is read.
                If UseParameterSet.Contains("[Element2]") Then
                    ValueToGet = Pair.Element2ParameterName
                Else
                    ValueToGet = Pair.Element1ParameterName
                End If
                ' GeneralTools does the lookup by parameter or property name, with MyDoc passed as
                ' the last argument.
                Pair.ValueToUse = WriteValues.GetParameterOrPropertyValue(SourceElement, ValueToGet, SourceDocument, "Either", MyDoc)
            End If
            SourceParameterValuePairs.Add(Pair)
        Next

        Return SourceParameterValuePairs
    End Function

    ''' <summary>
    ''' Writes each matched map's ValueToUse into the destination element, choosing the parameter
    ''' name by the same "[Element2]" rule, and returns the collected reports; an empty string means
    ''' nothing reported.
    ''' </summary>
    Private Function SetElementParametersFromMappedValues(DestinationElement As Element, DestinationDocument As Document, ParameterValuePairsToUse As List(Of ParameterMap), UseParameterSet As String, CurrentTransaction As Transaction) As String
        Dim WriteValues As New GeneralTools
        Dim stringSeparators() As String = {"-["}
        Dim PSet() = UseParameterSet.Split(stringSeparators, StringSplitOptions.None)
        Dim ParamSetName As String = PSet(0)
        Dim ReportString As String = ""
        For Each MappedPair In ParameterValuePairsToUse
            If MappedPair.MapName = ParamSetName Then
                Dim ValueToSet As String
                If UseParameterSet.Contains("[Element2]") Then
                    ValueToSet = MappedPair.Element2ParameterName
                Else
                    ValueToSet = MappedPair.Element1ParameterName
                End If
                ' Maps whose chosen parameter name is Nothing or empty are skipped without a
                ' report.
                If ValueToSet Is Nothing Then
                    Continue For
                Else
                    If ValueToSet = "" Then Continue For
                    ' Only elements of the active UI document are written, inside the caller's
                    ' transaction; elements of any other document get the fixed message instead.
                    If DestinationDocument.Equals(MyApp.ActiveUIDocument.Document) Then
                        Dim Report As String = WriteValues.WriteElementParameters(DestinationElement, "Both", True, ValueToSet, MappedPair.ValueToUse, CurrentTransaction, MyDoc, "BottomLeft")
                        ' Reports are de-duplicated by substring: "A", "A", "B" yields "A" and "B"
                        ' on two lines, and a report already contained in the text is also
                        ' dropped.
                        If ReportString = "" Then
                            ReportString = Report
                        Else
                            If ReportString.Contains(Report) = False Then
                                ReportString += vbCrLf + Report
                            End If
                        End If
                    Else
                        Dim Report As String = "Any elements in a linked model must be modified in that model."
                        If ReportString = "" Then
                            ReportString = Report
                        Else
                            If ReportString.Contains(Report) = False Then
                                ReportString += vbCrLf + Report
                            End If
                        End If
                    End If
                End If
            End If
        Next
        Return ReportString
    End Function

    ''' <summary>
    ''' Resolves a stored name to an open document; Nothing or no match returns MyDoc.
    ''' </summary>
    Private Function GetDocumentFromDocumentName(DocName As String) As Document
        If DocName Is Nothing Then Return MyDoc
        For Each docmap In GlobalDocsMapList
            ' The central name is compared case-insensitively, while LocalDocName is compared as
            ' stored against the lowered DocName.
            If docmap.CentralName.ToLower = DocName.ToLower Or docmap.LocalDocName = DocName.ToLower Then
                Return docmap.DocumentSource
            End If
        Next
        Return MyDoc
    End Function

    ''' <summary>
    ''' Merges changes other users saved since this form's last write into the caller's lists, which
    ''' are changed in place, then rewrites the whole file from those lists and refreshes the
    ''' baselines.
    ''' </summary>
    Public Sub WriteTextFileFromMaps(ElementMaps As List(Of ElementMap), ParameterMaps As List(Of ParameterMap), MatchElementRules As List(Of MatchElementsRule))
        ' GetPLinkFilePath is evaluated again on each use in this method; each call re-resolves
        ' the folder, may show its prompts and updates the path label.
        Dim MapsFileInfo As New System.IO.FileInfo(GetPLinkFilePath)
        Dim DateFileLastModified = MapsFileInfo.LastWriteTime
        ' A newer timestamp on disk than the one recorded after this form's last write means the
        ' file changed since; its contents are merged before overwriting.
        If DateFileLastModified > DateMapsFileLastModified Then
            Dim NewMaps = ReadElementAndParameterMapsFromTextFile(GetPLinkFilePath)

            If NewMaps IsNot Nothing Then
                ' Index 0 holds parameter maps, 1 element maps, 2 match rules. Example: baseline
                ' {A,B}, file {B,C}, caller {A,B,D} gives {B,D,C}: C is new on disk, A was deleted
                ' by another user.
                If NewMaps(0) IsNot Nothing Then
                    Dim ParamMapstoCheck As New List(Of ParameterMap)
                    ParamMapstoCheck = NewMaps(0)

                    'First, filter out newly added named maps
                    For Each Map As ParameterMap In ParamMapstoCheck
                        ' List.Contains and Remove use the type's equality, which decides what
                        ' counts as added or deleted.
                        If Not OrigParameterMaps.Contains(Map) Then
                            ParameterMaps.Add(Map)
                        End If
                    Next

                    'Second, filter out newly deleted named maps
                    For Each Map As ParameterMap In OrigParameterMaps
                        If Not ParamMapstoCheck.Contains(Map) Then
                            ParameterMaps.Remove(Map)
                        End If
                    Next
                End If

                If NewMaps(1) IsNot Nothing Then
                    Dim ElementMapsToCheck As New List(Of ElementMap)
                    ElementMapsToCheck = NewMaps(1)

                    'First, filter out newly added element maps
                    For Each Map As ElementMap In ElementMapsToCheck
                        If Not OrigElementMaps.Contains(Map) Then
                            ElementMaps.Add(Map)
                        End If
                    Next

                    'Second, filter out newly deleted element maps
                    For Each Map As ElementMap In OrigElementMaps
                        If Not ElementMapsToCheck.Contains(Map) Then
                            ElementMaps.Remove(Map)
                        End If
                    Next
                End If

                ' Rules merge the same way against OrigMatchElementRules.
                If NewMaps(2) IsNot Nothing Then
                    Dim MatchElementsRulesToCheck As New List(Of MatchElementsRule)
                    MatchElementsRulesToCheck = NewMaps(2)

                    'First, filter out newly added match rules
                    For Each Map As MatchElementsRule In MatchElementsRulesToCheck
                        If Not OrigMatchElementRules.Contains(Map) Then
                            MatchElementRules.Add(Map)
                        End If
                    Next

                    'Second, filter out newly deleted match rules
                    For Each Map As MatchElementsRule In OrigMatchElementRules
                        If Not MatchElementsRulesToCheck.Contains(Map) Then
                            MatchElementRules.Remove(Map)
                        End If
                    Next
                End If
            End If
        End If
        Dim TextFileName = GetPLinkFilePath()
        Dim LinesList As New List(Of String)
        For Each Map As ElementMap In ElementMaps
            Dim ElementMapString = ""
            ' ElementMap line: tag, then source unique id, id, document name and parameter set,
            ' then the same four for the destination, all tab-separated and followed by empty
            ' trailing fields; ShowParameters is not written.
            ElementMapString = "ElementMap" + vbTab + Map.SourceUniqueID + vbTab + Map.SourceID + vbTab + Map.SourceDocumentName + vbTab + Map.SourceParameterSet + vbTab + Map.DestinationUniqueID + vbTab + Map.DestinationID + vbTab + Map.DestinationDocumentName + vbTab + Map.DestinationParameterSet + vbTab + vbTab + vbTab + vbTab
            LinesList.Add(ElementMapString)
        Next
        For Each Map As ParameterMap In ParameterMaps
            Dim ParameterMapString = ""
            ' ParameterMap line: tag, map name, the two parameter names, ValueToUse, Prefix,
            ' Suffix and Formula, then empty trailing fields.
            ParameterMapString = "ParameterMap" + vbTab + Map.MapName + vbTab + Map.Element1ParameterName + vbTab + Map.Element2ParameterName + vbTab + Map.ValueToUse + vbTab + Map.Prefix + vbTab + Map.Suffix + vbTab + Map.Formula + vbTab + vbTab + vbTab + vbTab
            LinesList.Add(ParameterMapString)
        Next
        For Each Map As MatchElementsRule In MatchElementRules
            Dim MatchElementsRuleString = ""
            ' MatchElementsRule line: tag, source document, category, family, type and parameter,
            ' the operator, the same five destination fields, rule name, parameter set and the two
            ' second parameter names.
            MatchElementsRuleString = "MatchElementsRule" + vbTab + Map.SourceDocument + vbTab + Map.SourceCategory + vbTab + Map.SourceFamily + vbTab + Map.SourceType + vbTab + Map.SourceParameterName + vbTab + Map.ComparisonOperator + vbTab + Map.DestinationDocument + vbTab + Map.DestinationCategory + vbTab + Map.DestinationFamily + vbTab + Map.DestinationType + vbTab + Map.DestinationParameterName + vbTab + Map.RuleName + vbTab + Map.ParameterSet + vbTab + Map.SourceParameterName2 + vbTab + Map.DestinationParameterName2 + vbTab + vbTab + vbTab + vbTab + vbTab
            LinesList.Add(MatchElementsRuleString)
        Next
        Dim lines As String() = LinesList.ToArray()
        Try
            Dim linesEnumerable As IEnumerable(Of String) = lines
            ' The file is replaced in full and written as UTF-16 with a byte order mark, so its
            ' reader must accept that encoding.
            System.IO.File.WriteAllLines(TextFileName, linesEnumerable, System.Text.Encoding.Unicode)
            ' Baselines are refreshed only after a successful write, so after a failure the next
            ' merge still compares against the last contents this form wrote.
            OrigParameterMaps.Clear()
            For Each Map In ParameterMaps
                OrigParameterMaps.Add(Map)
            Next
            OrigElementMaps.Clear()
            For Each Map In ElementMaps
                OrigElementMaps.Add(Map)
            Next
            OrigMatchElementRules.Clear()
            For Each Map In MatchElementRules
                OrigMatchElementRules.Add(Map)
            Next
            ' Recording the new timestamp keeps this form's own write from counting as another
            ' user's change next time.
            Dim TextFileInfo As New System.IO.FileInfo(TextFileName)
            DateMapsFileLastModified = TextFileInfo.LastWriteTime
        Catch ex As Exception
            ' Any failure in the write or the refresh lands here; the caller's lists still hold
            ' the merged content.
            Autodesk.Revit.UI.TaskDialog.Show("Unable to Write Parameter Link File", "Unable to Write Parameter Link File for this Project.  Folder may be read-only.")
        End Try
    End Sub

    ''' <summary>
    ''' Resolves the maps file: the central model folder when workshared, else the local file
    ''' folder, overridden by a path stored in project information. If neither exists the user is
    ''' asked for one, with My Documents as last fallback. Also updates the path label.
    ''' </summary>
    Public Function GetPLinkFilePath() As String
        Dim FolderPath As String
        Dim JBSharedFilesPath As String = Nothing
        Dim CentralPath As String = Nothing
        If MyDoc.IsWorkshared Then
            If MyDoc.GetWorksharingCentralModelPath IsNot Nothing Then
                CentralPath = ModelPathUtils.ConvertModelPathToUserVisiblePath(MyDoc.GetWorksharingCentralModelPath)
            End If
        End If
        Dim DocPath = MyDoc.PathName
        Dim RevitFilePath As String
        If CentralPath = Nothing Then
            RevitFilePath = DocPath
        Else
            RevitFilePath = CentralPath
        End If
        Dim FileBackSlashLoc As Integer
        ' Finds the last "\" or "/" with 1-based Mid. Example: "C:\Proj\1234.rvt" has its last
        ' separator at 8, giving FolderPath "C:\Proj\" and, after dropping four characters,
        ' ProjNum "1234".
        For i = 1 To Len(RevitFilePath)
            If Mid(RevitFilePath, i, 1) = "\" Or Mid(RevitFilePath, i, 1) = "/" Then
                FileBackSlashLoc = i
            End If
        Next
        FolderPath = ""
        Dim ProjNum As String = ""
        ' With no separator, as for an empty PathName, FolderPath and ProjNum stay empty and the
        ' file becomes "ParameterLinkerMaps_.txt".
        If FileBackSlashLoc > 0 Then
            FolderPath = Mid(RevitFilePath, 1, FileBackSlashLoc)
            ProjNum = Mid(RevitFilePath, FileBackSlashLoc + 1, Len(RevitFilePath))
            ProjNum = Strings.Left(ProjNum, Len(ProjNum) - 4)
        End If
        Try
            ' This schema must match the one built in GetAndStoreUserSelectedProjectFilesPath
            ' field for field, since both read and write the same entity.
            Dim SchemaGUID As New Guid("DF0080CB-DA99-40DC-9415-E53F280AA1FD")
            Dim PathSchemaBuilder As New SchemaBuilder(SchemaGUID)
            PathSchemaBuilder.SetReadAccessLevel(AccessLevel.Public)
            PathSchemaBuilder.SetWriteAccessLevel(AccessLevel.Vendor)
            PathSchemaBuilder.SetVendorId("RUSH")

            ' create a field to store the shared files path
            Dim PathFieldBuilder As FieldBuilder = PathSchemaBuilder.AddSimpleField("RFSharedFilesPath", GetType(String))

            ' create the schema
            PathSchemaBuilder.SetSchemaName("RFProjects")

            Dim PathSchema As Schema = PathSchemaBuilder.Finish()
            Dim ent As New Entity(PathSchema)
            Dim PathField As Field = PathSchema.GetField("RFSharedFilesPath")
            ' An entity without a schema means no shared path has been stored for this project,
            ' and the model folder stays in use.
            Dim EntitySchema As Entity = MyDoc.ProjectInformation.GetEntity(PathSchema)
            If EntitySchema IsNot Nothing Then
                If EntitySchema.Schema IsNot Nothing Then
                    Try
                        ' A stored "%UserProfile%" prefix is expanded for the current user, e.g.
                        ' "%UserProfile%\Shared" becomes that user's profile folder plus
                        ' "\Shared". Any failure here leaves the model folder in place.
                        JBSharedFilesPath = EntitySchema.Get(Of String)(PathField)
                        'using Item values of paths in ExtensibleStorage to redirect the shared files path to the correct location if it has specific data to apply
                        If JBSharedFilesPath.StartsWith("%UserProfile%") Then
                            Dim Win7UserProfileLoc = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)
                            JBSharedFilesPath = JBSharedFilesPath.Replace("%UserProfile%", Win7UserProfileLoc)
                        End If

                        FolderPath = JBSharedFilesPath

                        ' A trailing backslash lets the file name be appended directly.
                        If Microsoft.VisualBasic.Right(FolderPath, 1) <> "\" Then
                            FolderPath &= "\"
                        End If

                    Catch ex As Exception

                    End Try
                End If
            End If
        Catch ex As Exception

        End Try

        If JBSharedFilesPath Is Nothing Then
            JBSharedFilesPath = ""
        End If

        ' The prompt appears only when no path is stored and the model folder is missing; a stored
        ' path skips the prompt even if it does not exist yet.
        If JBSharedFilesPath = "" Then
            If System.IO.Directory.Exists(FolderPath) = False Then
                MsgBox("This tool cannot access the project central folder path.  Use the following dialog to select an alternate folder for storing project settings for all users on this project.", MsgBoxStyle.ApplicationModal, "Central Folder Not Accessible")
                ' The chosen folder is saved in the project so every user resolves the same one;
                ' an empty result means cancel and leads to the My Documents fallback.
                JBSharedFilesPath = GetAndStoreUserSelectedProjectFilesPath(MyDoc)
                If JBSharedFilesPath <> "" Then
                    If JBSharedFilesPath.StartsWith("%UserProfile%") Then
                        JBSharedFilesPath = JBSharedFilesPath.Replace("%UserProfile%", Environment.GetFolderPath(Environment.SpecialFolder.UserProfile))
                    End If
                    FolderPath = JBSharedFilesPath
                    If Microsoft.VisualBasic.Right(FolderPath, 1) <> "\" Then
                        FolderPath &= "\"
                    End If
                Else
                    MyDocsPath = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
                    RFToolsFilesPath = MyDocsPath + "\RFTools Files\"
                    ' CreateDirectory does nothing when the folder already exists; the "Parameter
                    ' Linker Files" subfolder is created by the CreateDirectory call below.
                    FileIO.FileSystem.CreateDirectory(RFToolsFilesPath)
                    FolderPath = MyDocsPath + "\RFTools Files\Parameter Linker Files\"
                End If
            End If
        End If

        'convert network project paths to DFS paths for users on the company domain
        If Environment.UserDomainName.ToUpper = "TT" Then
            ' Rewrites the path through FileRoutines only for users on the checked domain whose
            ' path contains the checked text.
            If FolderPath.ToLower.Contains("data1") Then
                FolderPath = FileRoutines.ConvertNetworkProjectPathToGarnetraDFSPath(FolderPath)
            End If
        End If

        Try
            ' Creates every missing level of the folder; if that fails the user is told and the My
            ' Documents fallback is returned instead.
            FileIO.FileSystem.CreateDirectory(FolderPath)

        Catch ex As Exception
            MsgBox("Unable to find saved file in folder: " + FolderPath + vbCrLf + vbCrLf + "You will need to change the save path or reset the path in order to save link sets for this project.", MsgBoxStyle.ApplicationModal, "Missing File")
            MyDocsPath = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
            RFToolsFilesPath = MyDocsPath + "\RFTools Files\"
            FileIO.FileSystem.CreateDirectory(RFToolsFilesPath)
            FolderPath = MyDocsPath + "\RFTools Files\Parameter Linker Files\"
            FileIO.FileSystem.CreateDirectory(FolderPath)
        End Try
        ' Example: "C:\Proj\" and ProjNum "1234" give "C:\Proj\ParameterLinkerMaps_1234.txt".
        Dim ReturnPath As String = FolderPath + "ParameterLinkerMaps_" + ProjNum + ".txt"
        ProjectPathLabel.Text = "Project Linked Parameter Settings Saved To: " + ReturnPath
        Return ReturnPath
    End Function

    ''' <summary>
    ''' Uses a file dialog as a folder picker and, on OK, stores the folder in the project
    ''' information entity under its own transaction; returns the stored string, or "" when no
    ''' folder was chosen.
    ''' </summary>
    Private Function GetAndStoreUserSelectedProjectFilesPath(MyDoc As Document) As String
        Dim UserSelectedPath As String = ""
        Dim OpenFileDialog2 As New System.Windows.Forms.OpenFileDialog()
        OpenFileDialog2.CheckPathExists = True
        OpenFileDialog2.ShowReadOnly = False
        OpenFileDialog2.ReadOnlyChecked = True
        OpenFileDialog2.CheckFileExists = False
        OpenFileDialog2.ValidateNames = False
        ' The placeholder name, with file existence and name checks off, lets OK close the dialog
        ' without choosing a file; its Directory is the folder being viewed, e.g.
        ' "D:\Shared\[CURRENT FOLDER]" gives "D:\Shared".
        OpenFileDialog2.FileName = "[CURRENT FOLDER]"
        ' The filter pattern matches only a file literally named "Folders", so the list shows
        ' folders and hardly any files.
        OpenFileDialog2.Filter = "Folders Only|Folders"

        OpenFileDialog2.Title = "Set common folder path for storing project settings.  Choose one folder for all project users."
        Dim UserResponse As DialogResult
        UserResponse = OpenFileDialog2.ShowDialog()

        Select Case UserResponse
            Case DialogResult.OK
                Dim UserSelectedFile = New System.IO.FileInfo(OpenFileDialog2.FileName)
                Dim DefaultPathinfo As DirectoryInfo
                DefaultPathinfo = UserSelectedFile.Directory
                UserSelectedPath = DefaultPathinfo.FullName

                ' The Revit API allows project information to change only inside an open
                ' transaction; its name appears in the undo list.
                Dim revittransaction As New Autodesk.Revit.DB.Transaction(MyDoc, "StoreProjectPath")
                revittransaction.Start()
                Try
                    Dim JBSharedFilesSchemaGUID As New Guid("DF0080CB-DA99-40DC-9415-E53F280AA1FD")
                    Dim PathSchemaBuilder As New SchemaBuilder(JBSharedFilesSchemaGUID)
                    PathSchemaBuilder.SetReadAccessLevel(AccessLevel.Public)
                    PathSchemaBuilder.SetWriteAccessLevel(AccessLevel.Vendor)
                    PathSchemaBuilder.SetVendorId("RUSH")

                    ' create a field to store the shared files path
                    Dim PathFieldBuilder As FieldBuilder = PathSchemaBuilder.AddSimpleField("RFSharedFilesPath", GetType(String))

                    ' create the schema
                    PathSchemaBuilder.SetSchemaName("RFProjects")

                    Dim PathSchema As Schema = PathSchemaBuilder.Finish()
                    Dim ent As New Entity(PathSchema)
                    Dim PathField As Field = PathSchema.GetField("RFSharedFilesPath")
                    Dim win7UserProfileLoc = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)
                    ' A path under the current profile is stored as "%UserProfile%\..." so each
                    ' user's GetPLinkFilePath expands it to their own profile.
                    If UserSelectedPath.StartsWith(win7UserProfileLoc) Then
                        UserSelectedPath = UserSelectedPath.Replace(win7UserProfileLoc, "%UserProfile%")
                    End If
                    ent.Set(Of String)(PathField, UserSelectedPath)

                    MyDoc.ProjectInformation.SetEntity(ent)
                Catch ex As Exception
                    MsgBox("Unable to store path information.  If this is the first time running the tools, try restarting Revit to correct the issue.  If you continue to receive this message, contact support.", MsgBoxStyle.ApplicationModal, "Unable To Store")
                End Try
                ' The commit runs even after the catch reports a storage failure.
                revittransaction.Commit()
            ' Cancel and any other result return "" and store nothing.
            Case DialogResult.Cancel
                Return UserSelectedPath
        End Select

        Return UserSelectedPath
    End Function

#End Region

End Class
