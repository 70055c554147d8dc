Imports System.ComponentModel
Imports System.Drawing.Bitmap
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Button
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Menu
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Rebar
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Extensions

Partial Public Class PSched2
    Inherits System.Windows.Forms.Form

#Region " ~~~SUPPORT ROUTINES~~~ "

    ''' <summary>
    ''' Sets up the parameter dialog and loads the list of shared parameters the user can pick from.
    ''' Both constructors store the Revit application and active document, build the controls, and
    ''' then call RunStartupTasks. That routine finds the templates file through the ini file in the
    ''' user's Documents folder, creating the ini or the templates file when either is missing. It
    ''' also switches the controls between project and family mode. The source radio buttons decide
    ''' where CurrentParameterList is filled from: the document's own parameters, the chosen
    ''' schedules, or the selected elements. FillListFromCurrentParameterList then copies that
    ''' shared list into the grid, applying the search box as a filter. The pair of grid routines
    ''' here suspend layout with AllCells sizing and then resume with Fill sizing, so every call to
    ''' one must be matched by a call to the other.
    ''' </summary>
    Private Sub SetDataGridViewstoStaticTemprorarily()
        SelectedParamsDataGrid.SuspendLayout()
        SelectedParamsDataGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        SetDataGridViewBuffer(SelectedParamsDataGrid)

        ProjectReviewParamenterDataGridView.SuspendLayout()
        ProjectReviewParamenterDataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        SetDataGridViewBuffer(ProjectReviewParamenterDataGridView)
    End Sub

    Private Sub SetDataGridViewsBackToDynamic()
        SelectedParamsDataGrid.ResumeLayout()
        SelectedParamsDataGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill

        ProjectReviewParamenterDataGridView.ResumeLayout()
        ProjectReviewParamenterDataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
    End Sub

    Public Sub New(ReceivedApp As UIApplication, messageString As String)
        ' When the marker text is missing, the constructor returns before InitializeComponent, so
        ' no controls are built and MyApp, MyDoc and DoneInitializing are never set.
        If messageString.Contains("RFProjects") = False Then
            MsgBox("Unable to initialize form.", MsgBoxStyle.ApplicationModal, "ERROR CODE: ID-10-T")
            Exit Sub
        End If

        ' The flag stays False for the whole of construction and becomes True only after
        ' RunStartupTasks has filled the controls.
        DoneInitializing = False

        MyApp = ReceivedApp
        MyUIDoc = MyApp.ActiveUIDocument
        ' A document must be open, because ActiveUIDocument is dereferenced directly here.
        MyDoc = MyApp.ActiveUIDocument.Document

        ' This call is required by the designer.
        InitializeComponent()

        ' This must come after InitializeComponent, because RunStartupTasks writes to controls and
        ' reads MyDoc.IsFamilyDocument.
        RunStartupTasks()

        DoneInitializing = True
    End Sub

    Public Sub New(RevitData As ExternalCommandData)
        DoneInitializing = False

        ' Unlike the other constructor, this one keeps the command data in revit and has no marker
        ' check.
        revit = RevitData
        MyApp = revit.Application
        MyUIDoc = MyApp.ActiveUIDocument
        MyDoc = MyApp.ActiveUIDocument.Document

        InitializeComponent()

        RunStartupTasks()

        DoneInitializing = True
    End Sub

    Private Sub RunStartupTasks()
        MyDocsPath = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        RFToolsFilesPath = MyDocsPath & "\RFTools Files\"
        ' CreateDirectory does nothing if the folder already exists, so the ini path on the next
        ' line always has a parent folder.
        FileIO.FileSystem.CreateDirectory(RFToolsFilesPath)
        Dim IniFilePath As String = RFToolsFilesPath & "RFSettings.ini"
        Dim UserProfilePath = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)

        If System.IO.File.Exists(IniFilePath) = True Then
            MyTemplatesFilePath = ReadValueFromIni("ParameterSchedulerTemplatePath", IniFilePath)
            ' A stored path such as "%UserProfile%\Documents\x.rfps" becomes
            ' "C:\Users\name\Documents\x.rfps" on the current machine.
            If MyTemplatesFilePath.StartsWith("%UserProfile%") = True Then
                MyTemplatesFilePath = MyTemplatesFilePath.Replace("%UserProfile%", UserProfilePath)
            End If
            ' An empty ini value is treated like a missing ini file: a default path is chosen from
            ' the Windows domain name and written back to the ini.
            If MyTemplatesFilePath = "" Then
                If Environment.UserDomainName.ToUpper.Contains("GARNETRA") Or Environment.UserDomainName.ToUpper = "TT" Then
                    If Environment.UserDomainName.ToUpper = "GLUMACSH" Then
                        MyTemplatesFilePath = "\\filer.example\Data\GARNETRA RESOURCE\STANDARDS\Revit\Tools\Shared Parameters\ParameterSchedulerTemplates - GARNETRA.rfps"
                    Else
                        MyTemplatesFilePath = "\\fileserver.example\Shared\Common\Standards\RevitCommittee\Tools\Shared Parameters\ParameterSchedulerTemplates - GARNETRA.rfps"
                    End If
                Else
                    MyTemplatesFilePath = RFToolsFilesPath & "ParameterSchedulerTemplates.rfps"
                End If

                ' Paths under the user profile are saved with the %UserProfile% token, so the same
                ' ini resolves correctly for another profile. Any other path is saved as is.
                Dim OutPath As String = MyTemplatesFilePath

                If MyTemplatesFilePath.StartsWith(UserProfilePath) = True Then
                    OutPath = MyTemplatesFilePath.Replace(UserProfilePath, "%UserProfile%")
                End If

                WriteorCreateValueAndIni(IniFilePath, "ParameterSchedulerTemplatePath", OutPath)
            End If
        Else
            ' There is no ini file yet, so the default path is chosen in the same way, and
            ' WriteorCreateValueAndIni creates the ini with that value.
            If Environment.UserDomainName.ToUpper.Contains("GARNETRA") Or Environment.UserDomainName.ToUpper = "TT" Then
                MyTemplatesFilePath = "\\fileserver.example\Shared\Common\Standards\RevitCommittee\Tools\Shared Parameters\ParameterSchedulerTemplates - GARNETRA.rfps"
            Else
                MyTemplatesFilePath = RFToolsFilesPath & "ParameterSchedulerTemplates.rfps"
            End If

            Dim OutPath As String = MyTemplatesFilePath

            If MyTemplatesFilePath.StartsWith(UserProfilePath) = True Then
                OutPath = MyTemplatesFilePath.Replace(UserProfilePath, "%UserProfile%")
            End If

            WriteorCreateValueAndIni(IniFilePath, "ParameterSchedulerTemplatePath", OutPath)
        End If


        ' An older .xlsx setting is switched to the .rfps file of the same name, but only when
        ' that file exists. For example, "T.xlsx" loses its last 5 characters and becomes
        ' "T.rfps". In this branch a missing file is never created.
        If MyTemplatesFilePath.EndsWith(".xlsx", StringComparison.OrdinalIgnoreCase) Then
            If IO.File.Exists(MyTemplatesFilePath.Substring(0, MyTemplatesFilePath.Length - 5) & ".rfps") Then
                MyTemplatesFilePath = MyTemplatesFilePath.Substring(0, MyTemplatesFilePath.Length - 5) & ".rfps"
                WriteorCreateValueAndIni(IniFilePath, "ParameterSchedulerTemplatePath", MyTemplatesFilePath)
            End If
        Else

            ' For one domain name, a path on an older share is rewritten to the current share
            ' root. The whole path is lowercased while doing so.
            If Environment.UserDomainName.ToUpper = "TT" Then
                Dim StringToFind As String = "\\olddata.example\revit"
                If MyTemplatesFilePath.ToLower.Contains(StringToFind) Then
                    MyTemplatesFilePath = MyTemplatesFilePath.ToLower.Replace(StringToFind, "\\fileserver.example\shared\Common\Standards\RevitCommittee")
                End If
            End If

            ' A missing templates file is created from the embedded resource. Any failure, such as
            ' an unreachable share, only shows a message, and startup goes on with the path
            ' unchanged.
            If System.IO.File.Exists(MyTemplatesFilePath) = False Then
                Try
                    FileIO.FileSystem.CreateDirectory(FolderFromFileName(MyTemplatesFilePath))
                    System.IO.File.WriteAllBytes(MyTemplatesFilePath, My.Resources.ParameterSchedulerTemplates)
                Catch ex As Exception
                    MsgBox("Unable to find or create templates file: " & MyTemplatesFilePath, MsgBoxStyle.ApplicationModal, "Missing File")
                End Try
            End If
        End If

        ' The previous path, if one is stored, becomes the second choice in the combo box. The
        ' current path is always the first item and the displayed text.
        Dim PreviousTemplateFilePath As String = ReadValueFromIni("ParameterSchedulerTemplatePreviousPath", IniFilePath)
        If PreviousTemplateFilePath.StartsWith("%UserProfile%") = True Then
            PreviousTemplateFilePath = PreviousTemplateFilePath.Replace("%UserProfile%", UserProfilePath)
        End If

        CurrentTemplateFileBox.Items.Clear()
        CurrentTemplateFileBox.Items.Add(MyTemplatesFilePath)
        If PreviousTemplateFilePath <> "" Then
            CurrentTemplateFileBox.Items.Add(PreviousTemplateFilePath)
        End If

        CurrentTemplateFileBox.Text = MyTemplatesFilePath

        ' Project documents get the project-parameter options. Family documents get the formula
        ' and replacement options instead.
        If MyDoc.IsFamilyDocument = False Then
            ApplySelectedParametersButton.Text = "Apply as Project Parameters"
            IndividualCategorySelectionCheckBox.Visible = True
            AddToSelectedElementsButton.Visible = True
            DontSetFormulasCheckBox.Visible = False
            CheckBoxCreateIfReplacementDoesntExist.Visible = False
        Else
            ApplySelectedParametersButton.Text = "Apply Parameters to Family"
            IndividualCategorySelectionCheckBox.Visible = False
            AddToSelectedElementsButton.Visible = False
            DontSetFormulasCheckBox.Visible = True
            CheckBoxCreateIfReplacementDoesntExist.Visible = True
        End If
    End Sub

    Public Function FolderFromFileName(FileFullPath As String) As String
        ' This returns the folder with its trailing backslash. "C:\a\b.rfps" has its last
        ' backslash at index 3, so the result is "C:\a\". A path with no backslash gives an empty
        ' string.
        Dim PositionIndex As Integer = FileFullPath.LastIndexOfAny("\")
        PositionIndex += 1
        Dim FolderPath As String = FileFullPath.Substring(0, PositionIndex)

        Return FolderPath
    End Function

    ''' <summary>
    ''' Returns only the filename, without path information
    ''' </summary>
    Public Function NameOnlyFromFullPath(FileFullPath As String) As String
        ' For "C:\a\b.rfps" the start index is 4 and the length is 11 - 4 = 7, giving "b.rfps". A
        ' path with no backslash is returned whole.
        Dim PositionIndex As Integer = FileFullPath.LastIndexOfAny("\")
        PositionIndex += 1
        Dim FileOnly As String = FileFullPath.Substring(PositionIndex, Len(FileFullPath) - PositionIndex)

        Return FileOnly
    End Function

    Private Sub NewParamButton_Click(sender As Object, e As EventArgs) Handles NewParamButton.Click
        ' The data type choices are the keys of ForgeNameToDataTypeDictionary, listed in that
        ' dictionary's enumeration order.
        Dim MyDialog As New SPNewDialog
        MyDialog.DataTypeComboBox.Items.Clear()
        For Each kvp In ForgeNameToDataTypeDictionary
            MyDialog.DataTypeComboBox.Items.Add(kvp.Key)
        Next
        MyDialog.ShowDialog()

        ' CreatedSP is read even when the dialog was cancelled. A Name of Nothing is what marks
        ' that no parameter was made, so nothing is added.
        Dim newPI As ParameterInfo = MyDialog.CreatedSP
        newPI.UserModifiable = "1"

        If newPI.Name IsNot Nothing Then
            SelectedParameterList.Add(newPI)

            ' GetTempFileName creates its own empty file. Appending ".txt" gives a different path,
            ' which is why the file is created explicitly before the export writes the list into
            ' it.
            Dim TempFilePath As String = IO.Path.GetTempFileName & ".txt"

            Using fs As IO.FileStream = IO.File.Create(TempFilePath)
            End Using
            ExportSelectedParametersToFile(TempFilePath, SelectedParameterList)
            IO.File.Delete(TempFilePath)
            IO.File.Delete(TempFilePath.Substring(0, TempFilePath.Length - 4))

            ' The grid is rebuilt from SelectedParameterList, which now includes the new
            ' parameter.
            TransferSelectedListToSelectedGrid(False)
        End If
    End Sub

    Private Sub CurrentDocumentRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles CurrentDocumentRadioButton.CheckedChanged
        ' CheckedChanged fires on the button that loses its check as well as the one that gains
        ' it, so only the newly checked source does any work.
        If CurrentDocumentRadioButton.Checked = True Then
            RenameButton.Visible = False
            DeleteTemplateButton.Visible = False

            ' This runs first, because it clears the search box and refills ListBoxSchedules
            ' before the branches below use them.
            RefreshVisibilityFromRadionSelection()

            If ProjectParamsRadioButton.Checked = True Then
                ' For project parameters the schedule list stays visible but disabled, and the
                ' parameters come from the whole document.
                ListBoxSchedules.Enabled = False
                SetScheduledElementsButton.Enabled = ListBoxSchedules.Enabled
                ListBoxSchedules.Visible = True
                SetScheduledElementsButton.Visible = True
                SetSelectedFamiliesButton.Visible = False
                SelectedFamiliesListBox.Visible = False
                ExtractFormulasCheckBox.Visible = SelectedFamiliesListBox.Visible
                ExtractValuesCheckBox.Visible = SelectedFamiliesListBox.Visible

                GetCurrentParameterListFromCurrentDoc()
                FillListFromCurrentParameterList()
            End If

            If ScheduledParamsRadioButton.Checked = True Then
                ListBoxSchedules.Enabled = True
                SetScheduledElementsButton.Enabled = ListBoxSchedules.Enabled
                ListBoxSchedules.Visible = True
                SetScheduledElementsButton.Visible = True
                SetSelectedFamiliesButton.Visible = False
                SelectedFamiliesListBox.Visible = False
                ExtractFormulasCheckBox.Visible = SelectedFamiliesListBox.Visible
                ExtractValuesCheckBox.Visible = SelectedFamiliesListBox.Visible

                If ListBoxSchedules.Items.Count > 0 Then
                    ' When no schedule is selected, the first one is selected instead of loading
                    ' here. Parameters are read directly only when a selection already exists.
                    If ListBoxSchedules.SelectedIndex < 0 Then
                        ListBoxSchedules.SetSelected(0, True)
                    Else
                        GetCurrentParameterListFromSelectedSchedules()
                        FillListFromCurrentParameterList()
                    End If
                End If
            End If

            If SelectedElemsRadioButton.Checked = True Then
                ListBoxSchedules.Enabled = False
                SetScheduledElementsButton.Enabled = ListBoxSchedules.Enabled
                ListBoxSchedules.Visible = False
                SetScheduledElementsButton.Visible = False
                SetSelectedFamiliesButton.Visible = True
                SelectedFamiliesListBox.Visible = True
                ExtractFormulasCheckBox.Visible = SelectedFamiliesListBox.Visible
                ExtractValuesCheckBox.Visible = SelectedFamiliesListBox.Visible

                ' The flag is held False while the family list is refilled and every family is
                ' selected. The parameter list is then built once afterwards from the full
                ' selection.
                DoneInitializing = False
                FillSelectedFamiliesListboxFromSelection()

                'Select all Families in the list, so that everything gets listed.
                For Itm = 0 To SelectedFamiliesListBox.Items.Count - 1
                    SelectedFamiliesListBox.SetSelected(Itm, True)
                Next

                DoneInitializing = True

                GetCurrentParameterListFromSelectedElements()
                FillListFromCurrentParameterList()
            End If
        End If
    End Sub

    Private Sub RefreshVisibilityFromRadionSelection()
        ' Clearing the search box means the newly chosen source is listed unfiltered.
        If SPListSearchBox.Text <> "" Then SPListSearchBox.Text = ""

        If CurrentDocumentRadioButton.Checked = True Then
            SPFilePathBox.Visible = False
            SPBrowseButton.Visible = False
            ScheduleTypeLabel.Visible = False
            ScheduleTypeListBox.Visible = False

            If MyDoc.IsFamilyDocument = True Then
                DeleteFromSourceButton.Text = "Delete From Family"
                DeleteFromSourceButton.Visible = True
                ProjectGroupBox.Visible = False
                ProjectOptionsLabel.Visible = True
            Else 'not a family file
                ProjectOptionsLabel.Visible = False
                ProjectGroupBox.Visible = True
                DeleteFromSourceButton.Visible = False

                Dim ScheduleCount As Integer = 0
                ' Only view schedules are collected. Revision schedules, whose names contain
                ' "<revision" in any letter case, and schedule templates are left out.
                Dim collector = New FilteredElementCollector(MyDoc)
                Dim filter = New ElementClassFilter(GetType(Autodesk.Revit.DB.ViewSchedule))
                Dim collection = collector.WherePasses(filter).ToElements()

                Dim tmpArr() As String
                For Each e As Element In collection
                    ' TryCast cannot return Nothing here, because the class filter only passes
                    ' ViewSchedule elements.
                    Dim tmpSchedule As ViewSchedule = TryCast(e, ViewSchedule)
                    If tmpSchedule.Name.ToLower.Contains("<revision") _
                        Or tmpSchedule.IsTemplate = True Then
                    Else
                        ' The array grows by one slot for each kept schedule. It stays Nothing
                        ' when none qualify, and that case is reported in the message below.
                        ReDim Preserve tmpArr(ScheduleCount)
                        tmpArr(ScheduleCount) = tmpSchedule.Name
                        ScheduleCount += 1
                    End If
                Next

                ListBoxSchedules.Items.Clear()
                If tmpArr IsNot Nothing Then
                    ListBoxSchedules.Items.AddRange(tmpArr)
                Else
                    MsgBox("No Schedules found in project", MsgBoxStyle.ApplicationModal)
                End If
            End If

        ElseIf SPFileRadioButton.Checked = True Then
            ProjectOptionsLabel.Visible = False
            ProjectGroupBox.Visible = False
            DeleteFromSourceButton.Visible = False

            SPFilePathBox.Visible = True
            SPBrowseButton.Visible = True
            ScheduleTypeLabel.Visible = False
            ScheduleTypeListBox.Visible = False
        Else
            ProjectOptionsLabel.Visible = False
            ProjectGroupBox.Visible = False
            DeleteFromSourceButton.Text = "Delete From Template"
            DeleteFromSourceButton.Visible = True

            SPFilePathBox.Visible = False
            SPBrowseButton.Visible = False
            ScheduleTypeLabel.Visible = True
            ScheduleTypeListBox.Visible = True
        End If
    End Sub

    Private Sub FillListFromCurrentParameterList()
        ' The grid columns are filled in the order Name, DataType, GUID, Data and Formula.
        SPListDataGrid.Rows.Clear()

        If SPListSearchBox.Text = "" Then
            For Each PI As ParameterInfo In CurrentParameterList
                SPListDataGrid.Rows.Add(PI.Name, PI.DataType, PI.GUID, PI.Data, PI.Formula)
            Next
        Else
            For Each PI As ParameterInfo In CurrentParameterList
                ' The search ignores letter case and checks only Name, DataType and GUID. Because
                ' Or evaluates all three, each must be non-null, which is why the element reader
                ' below replaces a missing DataType with "".
                If PI.Name.ToLower.Contains(SPListSearchBox.Text.ToLower) = True _
                    Or PI.DataType.ToLower.Contains(SPListSearchBox.Text.ToLower) = True _
                    Or PI.GUID.ToLower.Contains(SPListSearchBox.Text.ToLower) Then
                    SPListDataGrid.Rows.Add(PI.Name, PI.DataType, PI.GUID, PI.Data, PI.Formula)
                End If
            Next
        End If

        SPListDataGrid.AutoResizeRows()
        SPListDataGrid.AutoResizeColumns()

        ' Column 2 holds the GUID. Every row except those marked "<Not Shared>" starts out
        ' selected, and a row with an empty GUID cell would throw here.
        For Each row As DataGridViewRow In SPListDataGrid.Rows
            If row.Cells.Item(2).Value.ToString <> "<Not Shared>" Then
                row.Selected = True
            End If
        Next
        ' The rows are sorted ascending on the first column, which is the parameter name.
        SPListDataGrid.Sort(SPListDataGrid.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
    End Sub

    Private Sub GetCurrentParameterListFromSelectedElements()

        ' The shared list is emptied first, so an early exit leaves it empty.
        CurrentParameterList.Clear()
        NoFoundParametersLabel.Visible = False

        Try
            Dim collection As ICollection(Of ElementId) = MyUIDoc.Selection.GetElementIds
            If collection.Count = 0 Then
                ' Exit Sub also skips the "no parameters found" check at the end, so with nothing
                ' selected the label stays hidden.
                MsgBox("No elements are selected.", MsgBoxStyle.ApplicationModal, "Select Elements")
                Exit Sub
            End If
            Dim ParamCheckFamilies As New List(Of String)

            For Each itm As ElementId In collection
                Dim I As Element = MyDoc.GetElement(itm)
                Try
                    Dim ElementFamilyName As String = GetFamilyStringFromElement(I)

                    ' Elements whose family is not selected in SelectedFamiliesListBox are
                    ' skipped.
                    If SelectedFamiliesListBox.SelectedItems.Contains(ElementFamilyName) = False Then
                        Continue For
                    End If

                    ' Each family is read only once, from its first selected element. Extracted
                    ' values therefore come from that element alone.
                    If ParamCheckFamilies.Contains(ElementFamilyName) = True Then
                        Continue For
                    End If

                    ' The formula list stays empty unless formula extraction is on. Formulas are
                    ' matched to parameters by GUID.
                    Dim tmpParamGuidFormulaList As New List(Of PSched2.FamilyFormulaPair)
                    If ExtractFormulasCheckBox.Checked = True Then
                        tmpParamGuidFormulaList = GetFormulaListFromElement(I)
                    End If

                    'Cycle through element instance parameters
                    Dim itr As ParameterSetIterator = I.Parameters.GetEnumerator
                    Do While itr.MoveNext
                        Dim p As Parameter = itr.Current

                        If p.IsShared = True Then
                            ' Only shared parameters are collected. Instance parameters are tagged
                            ' "Instance" and type parameters are tagged "Type".
                            Dim tmpParamInfo As PSched2.ParameterInfo = SetParamInfoFromProjectParam(p, "Instance")
                            For Each tmpGuidFormulaPair In tmpParamGuidFormulaList
                                If tmpGuidFormulaPair.Guid = tmpParamInfo.GUID Then
                                    tmpParamInfo.Formula = tmpGuidFormulaPair.Formula
                                End If
                            Next
                            ' A value is stored only when the parameter has no formula. For
                            ' example, with values on, a parameter driven by a formula shows its
                            ' formula and no data.
                            If ExtractValuesCheckBox.Checked = True And tmpParamInfo.Formula = "" Then tmpParamInfo.Data = ReturnParameterValue(p, MyDoc)

                            If tmpParamInfo.DataType Is Nothing Then tmpParamInfo.DataType = ""
                            ' Duplicates are dropped using ParameterInfo's own equality, so the
                            ' same parameter found on several families is listed once.
                            If CurrentParameterList.Contains(tmpParamInfo) = False Then CurrentParameterList.Add(tmpParamInfo)
                        End If
                    Loop

                    'Cycle through element type parameters
                    Dim itrType As ParameterSetIterator = GetTypeParameterSetIterator(I)
                    ' The type iterator can be Nothing, so the type pass is skipped for such
                    ' elements.
                    If itrType IsNot Nothing Then
                        Do While itrType.MoveNext
                            Dim p As Parameter = itrType.Current

                            If p.IsShared = True Then
                                Dim tmpParamInfo As PSched2.ParameterInfo = SetParamInfoFromProjectParam(p, "Type")

                                For Each tmpGuidFormulaPair In tmpParamGuidFormulaList
                                    If tmpGuidFormulaPair.Guid = tmpParamInfo.GUID Then
                                        tmpParamInfo.Formula = tmpGuidFormulaPair.Formula
                                    End If
                                Next
                                If ExtractValuesCheckBox.Checked = True And tmpParamInfo.Formula = "" Then tmpParamInfo.Data = ReturnParameterValue(p, MyDoc)

                                If tmpParamInfo.DataType Is Nothing Then tmpParamInfo.DataType = ""
                                If CurrentParameterList.Contains(tmpParamInfo) = False Then CurrentParameterList.Add(tmpParamInfo)
                            End If
                        Loop
                    End If

                    ' A family is marked as read only after both passes succeed. If one element
                    ' fails, another element of the same family can still be tried.
                    ParamCheckFamilies.Add(ElementFamilyName)
                Catch ex As Exception
                    ' Any per-element error is swallowed so the other selected elements are still
                    ' read. Failures from the selection read itself are caught by the outer
                    ' handler and shown.
                    Dim tmpStr As String = ""
                    'An element had no associated family
                End Try
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.ApplicationModal)
        End Try
        ' The label is shown when the selection gave no shared parameters at all.
        If CurrentParameterList.Count = 0 Then
            NoFoundParametersLabel.Visible = True
        End If
    End Sub

#End Region

End Class
