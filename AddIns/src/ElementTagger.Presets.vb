Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports System.IO
Imports Microsoft.VisualBasic.FileIO
Imports System.ComponentModel
Imports System.DirectoryServices.AccountManagement

Partial Public Class ElementTagger
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set by code outside this listing; the Load handler reads the active document's categories
    ''' through MyDoc and the current selection through MyUIDoc, so both must be assigned before the
    ''' form is shown.
    ''' </summary>
    Private MyApp As UIApplication
    Private MyUIDoc As UIDocument
    Private MyDoc As Document
    ''' <summary>
    ''' Stays False while Load fills controls in code, so the change handlers that call
    ''' StartedCustomEdit do nothing until filling ends; Load sets it True again as its last step.
    ''' </summary>
    Private DoneInitializing As Boolean
    Private MyDocsPath As String
    Private RFToolsFilesPath As String
    Private MyTemplatesFilePath As String
    ''' <summary>
    ''' Holds each preset name once, in the order it first appears in the file. Several TagPreset
    ''' rows can share a name, and each such row becomes one tag under that preset.
    ''' </summary>
    Private ListOfPresetNames As List(Of String)
    ''' <summary>
    ''' Holds one entry per TagPreset row read from the file. WriteTextFileFromPresets writes this
    ''' list back, one row per entry.
    ''' </summary>
    Private AllTagCreationProperties As List(Of TagCreationProperty)
    ''' <summary>
    ''' Filled in Load with every element of the link category. GetLinkTransform searches it to find
    ''' the instance of a given linked document.
    ''' </summary>
    Private ListOfLinkedModelElements As IList(Of Element)
    Private components As System.ComponentModel.IContainer
    ''' <summary>The command data, kept only by the command constructor.</summary>
    Private revit As ExternalCommandData
    ''' <summary>Set by Cancel while tags are being made; the tag loop stops at its next check.</summary>
    Private HasCancelled As Boolean

    Private Sub RunStartupTasks()
        'Determine My Documents path
        MyDocsPath = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        ' Keeps the trailing backslash, so file names can be joined straight on, as in
        ' RFToolsFilesPath & "RFSettings.ini".
        RFToolsFilesPath = MyDocsPath & "\RFTools Files\"

        'Create directory if it does not exist
        FileIO.FileSystem.CreateDirectory(RFToolsFilesPath)

        Dim RFSettingsFilePath As String = RFToolsFilesPath & "RFSettings.ini"
        Dim UserPath As String = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)

        'Get Current Template File Path
        If File.Exists(RFSettingsFilePath) Then
            ' The INI keeps the path with the user-profile folder replaced by the %UserProfile%
            ' token. Expanding the token here lets one stored value work for any user.
            MyTemplatesFilePath = FileRoutines.ReadValueFromIni("ElementTaggerTemplatePath", RFSettingsFilePath)
            If MyTemplatesFilePath.StartsWith("%UserProfile%") Then
                MyTemplatesFilePath = MyTemplatesFilePath.Replace("%UserProfile%", UserPath)
            End If

            'Check and redirect defunct file path
            If MyTemplatesFilePath.ToLower.Contains("\\legacydata.example") Then
                MyTemplatesFilePath = "\\files.example\Shared\Standards\Tools\AddIns\Resources\Common\ElementTaggerTemplates - Office.txt"
            End If

            'If not path, change to default file
            If MyTemplatesFilePath = "" Then
                'Set default path based on operating unit
                MyTemplatesFilePath = RFToolsFilesPath & "ElementTaggerTemplates.txt"
                ' The domain-based default is worked out the same way in the Else branch below.
                ' The shared file is used only for domain "TT" and operating unit "GTT", and only
                ' if that file exists. Every other case keeps the local templates file.
                If Environment.UserDomainName.ToUpper = "TT" Then
                    Dim mygtt As New GeneralTools
                    Select Case mygtt.GetOperatingUnit()
                        Case "GTT"
                            MyTemplatesFilePath = "\\files.example\Shared\Standards\Tools\AddIns\Resources\Common\ElementTaggerTemplates - Office.txt"
                            If Not File.Exists(MyTemplatesFilePath) Then
                                MyTemplatesFilePath = RFToolsFilesPath & "ElementTaggerTemplates.txt"
                            End If
                    End Select
                End If
                Dim SaveTemplatesPath As String = MyTemplatesFilePath
                ' Before the path is saved, the profile folder is turned back into the token. For
                ' example, with UserPath C:\Users\ab, the path C:\Users\ab\Documents\RFTools
                ' Files\ElementTaggerTemplates.txt is stored as %UserProfile%\Documents\RFTools
                ' Files\ElementTaggerTemplates.txt.
                If MyTemplatesFilePath.StartsWith(UserPath) Then
                    SaveTemplatesPath = MyTemplatesFilePath.Replace(UserPath, "%UserProfile%")
                End If
                FileRoutines.WriteorCreateValueAndIni(RFSettingsFilePath, "ElementTaggerTemplatePath", SaveTemplatesPath)
            End If
        Else
            'Set default path based on operating unit
            MyTemplatesFilePath = RFToolsFilesPath & "ElementTaggerTemplates.txt"
            If Environment.UserDomainName.ToUpper = "TT" Then
                Dim mygtt As New GeneralTools
                Select Case mygtt.GetOperatingUnit()
                    Case "GTT"
                        MyTemplatesFilePath = "\\files.example\Shared\Standards\Tools\AddIns\Resources\Common\ElementTaggerTemplates - Office.txt"
                        If Not File.Exists(MyTemplatesFilePath) Then
                            MyTemplatesFilePath = RFToolsFilesPath & "ElementTaggerTemplates.txt"
                        End If
                End Select
                If Not File.Exists(MyTemplatesFilePath) Then
                    MyTemplatesFilePath = RFToolsFilesPath & "ElementTaggerTemplates.txt"
                End If
            End If

            Dim SaveSettingsPath As String = MyTemplatesFilePath
            If MyTemplatesFilePath.StartsWith(UserPath) Then
                SaveSettingsPath = MyTemplatesFilePath.Replace(UserPath, "%UserProfile%")
            End If
            ' On a first run the INI does not exist yet, so this write stores the chosen path for
            ' later sessions.
            FileRoutines.WriteorCreateValueAndIni(RFSettingsFilePath, "ElementTaggerTemplatePath", SaveSettingsPath)
        End If

        ' Runs whichever branch picked the path. When the file is missing, it is seeded from the
        ' embedded ElementTaggerTemplates resource after its folder is created. If that fails, the
        ' user is told and the path is still used, so the later read finds no file and loads no
        ' presets.
        If Not File.Exists(MyTemplatesFilePath) Then
            'Generate a new templates file
            Try
                FileIO.FileSystem.CreateDirectory(RFTranslate.FolderFromFileName(MyTemplatesFilePath))
                File.WriteAllBytes(MyTemplatesFilePath, My.Resources.ElementTaggerTemplates)
            Catch ex As Exception
                MsgBox("Unable to find or create templates file: " & MyTemplatesFilePath, MsgBoxStyle.OkOnly, "Missing File")
            End Try
        End If

        'Fill previous path dropdown but do not save
        Dim PreviousTemplatesPath As String = FileRoutines.ReadValueFromIni("ElementTaggerTemplatePreviousPath", RFSettingsFilePath)
        ' The previous path is expanded the same way as the current one. It is only offered in the
        ' dropdown and is not written back to the INI.
        If PreviousTemplatesPath.StartsWith("%UserProfile%") Then
            PreviousTemplatesPath = PreviousTemplatesPath.Replace("%UserProfile%", UserPath)
        End If
        CurrentTemplateFileBox.Items.Clear()
        CurrentTemplateFileBox.Items.Add(MyTemplatesFilePath)
        If Not PreviousTemplatesPath = "" Then
            CurrentTemplateFileBox.Items.Add(PreviousTemplatesPath)
        End If
        ' Setting the text, rather than reading MyTemplatesFilePath, is what Load and
        ' WriteTextFileFromPresets depend on, because both read the file path from this box.
        CurrentTemplateFileBox.Text = MyTemplatesFilePath
    End Sub

    Private Sub ElementTagger_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Suspend State Change event
        DoneInitializing = False

        'Create list of tag categories
        ComboBoxCategory.Items.Clear()
        ' Fills the category list with tag categories only, except that any name containing "room"
        ' or "space", in any letter case, is left out.
        For Each cat As Category In MyDoc.Settings.Categories
            Try
                ' The second test admits one fixed category id even when IsTagCategory is False.
                If cat.IsTagCategory Or cat.Id.Value = -2005022 Then 'area tags show up as categories and do not have IsTagCategory set to true
                    Dim CatName As String = cat.Name
                    If CatName.ToLower.Contains("room") = False And CatName.ToLower.Contains("space") = False Then
                        ComboBoxCategory.Items.Add(CatName)
                    End If
                End If
            Catch ex As Exception
                ' A category whose properties throw is skipped quietly, and the loop goes on.
                Dim DebugPurposes As String = ""
            End Try
        Next
        If ComboBoxCategory.Items.Count > 0 Then
            ' Setting the text raises SelectedIndexChanged, which fills the tag-type list. Its
            ' call to StartedCustomEdit exits early because DoneInitializing is still False.
            ComboBoxCategory.Text = ComboBoxCategory.Items(0)
        End If

        'Get Linked model elements
        Dim collector As FilteredElementCollector = New FilteredElementCollector(MyDoc)
        ListOfLinkedModelElements = collector.OfCategory(BuiltInCategory.OST_RvtLinks).ToElements

        ' The order matters. Presets must be loaded before the list box is built, and the list box
        ' must have a selection before the tag list is refreshed from it. With "<None>" selected,
        ' the refresh checks only the current-settings line.
        ReadElementTaggerPresetsFromTextFile(CurrentTemplateFileBox.Text)
        SetListBoxesFromPresets("<None>")
        RefreshTagListFromSelectedPreset()

        'Get number of selected items
        Dim sel As List(Of ElementId) = MyUIDoc.Selection.GetElementIds
        LabelNumElementsSelected.Text = sel.Count & " Elements in Selection"

        'Resume State Change event
        DoneInitializing = True
    End Sub

    ''' <summary>
    ''' Rebuilds both preset collections from a tab-separated file. Only lines whose first field is
    ''' "TagPreset" are used, and blank lines and other first fields are skipped. Fields 1 to 31 are
    ''' required. A row with fewer fields throws at the first missing index, so a dialog is shown
    ''' and that row is skipped. If the file is missing, both collections are simply left empty.
    ''' </summary>
    Private Sub ReadElementTaggerPresetsFromTextFile(MyFileName As String)
        'Clear existing data
        ListOfPresetNames.Clear()
        AllTagCreationProperties.Clear()

        Dim LinesFromFile As Array
        Dim AllLinesFromFile As New List(Of String)
        If File.Exists(MyFileName) Then
            LinesFromFile = File.ReadAllLines(MyFileName)
            Dim TemplateLines As New List(Of String)(LinesFromFile)
            AllLinesFromFile.AddRange(TemplateLines)
            Try
                For i = 0 To AllLinesFromFile.Count - 1
                    Try
                        ' Checks for blank lines before splitting. Otherwise an empty line would
                        ' split into one field and be ignored anyway, but whitespace-only lines
                        ' would need the same test.
                        If AllLinesFromFile(i).Trim = "" Then
                            Continue For
                        End If

                        'Process each line
                        Dim LineContents As String() = AllLinesFromFile(i).Split({vbTab}, StringSplitOptions.None)
                        If LineContents(0) = "TagPreset" Then
                            Dim ThisTagCreationProperty As New TagCreationProperty
                            ThisTagCreationProperty.PresetName = LineContents(1)
                            ' Adds each preset name only once, even when several rows share it, so
                            ' the list box shows each preset a single time.
                            If Not ListOfPresetNames.Contains(ThisTagCreationProperty.PresetName) Then
                                ListOfPresetNames.Add(ThisTagCreationProperty.PresetName)
                            End If
                            ThisTagCreationProperty.TagPresetDescription = LineContents(2)
                            ThisTagCreationProperty.Category = LineContents(3)
                            ThisTagCreationProperty.FamilyType = LineContents(4)
                            ThisTagCreationProperty.Orientation = LineContents(5)
                            Try
                                ' Flag columns are parsed with CBool, which accepts the "True" and
                                ' "False" text that the writer produces. Any text CBool cannot
                                ' parse becomes False, and the row is still kept.
                                ThisTagCreationProperty.HasLeader = CBool(LineContents(6))
                            Catch ex As Exception
                                ThisTagCreationProperty.HasLeader = False
                            End Try
                            ThisTagCreationProperty.LeaderType = LineContents(7)
                            ThisTagCreationProperty.OffsetFrom = LineContents(8)
                            ThisTagCreationProperty.OffsetUnits = LineContents(9)
                            ThisTagCreationProperty.OffsetX = LineContents(10)
                            ThisTagCreationProperty.OffsetXOperand = LineContents(11)
                            ThisTagCreationProperty.OffsetXParameter = LineContents(12)
                            ThisTagCreationProperty.XFactor = LineContents(13)
                            ThisTagCreationProperty.OffsetY = LineContents(14)
                            ThisTagCreationProperty.OffsetYOperand = LineContents(15)
                            ThisTagCreationProperty.OffsetYParameter = LineContents(16)
                            ThisTagCreationProperty.Yfactor = LineContents(17)
                            Try
                                ThisTagCreationProperty.RelativeToRotation = CBool(LineContents(18))
                            Catch ex As Exception
                                ThisTagCreationProperty.RelativeToRotation = False
                            End Try
                            Try
                                ThisTagCreationProperty.OnlyTagIf = CBool(LineContents(19))
                            Catch ex As Exception
                                ThisTagCreationProperty.OnlyTagIf = False
                            End Try
                            ThisTagCreationProperty.Param1 = LineContents(20)
                            ThisTagCreationProperty.Param1Operator = LineContents(21)
                            ThisTagCreationProperty.CompareValue1 = LineContents(22)
                            ThisTagCreationProperty.Param2 = LineContents(23)
                            ThisTagCreationProperty.Param2Operator = LineContents(24)
                            ThisTagCreationProperty.CompareValue2 = LineContents(25)
                            Try
                                ThisTagCreationProperty.Rotation180DegreeLimit = CBool(LineContents(26))
                            Catch ex As Exception
                                ThisTagCreationProperty.Rotation180DegreeLimit = False
                            End Try
                            Try
                                ThisTagCreationProperty.ParametersAreDistanceType = CBool(LineContents(27))
                            Catch ex As Exception
                                ThisTagCreationProperty.ParametersAreDistanceType = False
                            End Try
                            Try
                                ThisTagCreationProperty.UseScaleFactor = CBool(LineContents(28))
                            Catch ex As Exception
                                ThisTagCreationProperty.UseScaleFactor = False
                            End Try
                            ThisTagCreationProperty.BaseScaleFactor = LineContents(29)
                            Try
                                ThisTagCreationProperty.RotationSameSideLimit = CBool(LineContents(30))
                            Catch ex As Exception
                                ThisTagCreationProperty.RotationSameSideLimit = False
                            End Try
                            Try
                                ThisTagCreationProperty.UseORforParams = CBool(LineContents(31))
                            Catch ex As Exception
                                ThisTagCreationProperty.UseORforParams = False
                            End Try
                            ' Fields 32 to 37 are optional, so shorter rows still load. If any one
                            ' of them is missing, all six are reset to "". For example, a row with
                            ' 35 fields sets Param3 through CompareValue3, then fails at index 35
                            ' and clears all six.
                            Try
                                ThisTagCreationProperty.Param3 = LineContents(32)
                                ThisTagCreationProperty.Param3Operator = LineContents(33)
                                ThisTagCreationProperty.CompareValue3 = LineContents(34)
                                ThisTagCreationProperty.Param4 = LineContents(35)
                                ThisTagCreationProperty.Param4Operator = LineContents(36)
                                ThisTagCreationProperty.CompareValue4 = LineContents(37)
                            Catch ex As Exception
                                ThisTagCreationProperty.Param3 = ""
                                ThisTagCreationProperty.Param3Operator = ""
                                ThisTagCreationProperty.CompareValue3 = ""
                                ThisTagCreationProperty.Param4 = ""
                                ThisTagCreationProperty.Param4Operator = ""
                                ThisTagCreationProperty.CompareValue4 = ""
                            End Try

                            AllTagCreationProperties.Add(ThisTagCreationProperty)

                        End If
                    Catch ex As Exception
                        ' Reports the line number starting from 1 and keeps reading the rest of
                        ' the file.
                        TaskDialog.Show("Read Error", "Error reading line " & CStr(i + 1) & " of file: " & MyFileName & " .  This line will be skipped." & vbCrLf & vbCrLf & "Contents of entry with error: " & AllLinesFromFile(i) & vbCrLf & vbCrLf & ex.Message)
                    End Try
                Next
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.OkOnly, "Read Error")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Writes every preset back to the path currently shown in the template dropdown, which may not
    ''' be the path saved in the INI. The whole file is rewritten in the same column order the
    ''' reader expects, so the two methods must change together. A failed write only shows a dialog,
    ''' and the presets stay in memory.
    ''' </summary>
    Public Sub WriteTextFileFromPresets()
        Dim OutputFilePath As String = CurrentTemplateFileBox.Text
        Dim TextLinesArray As String()
        Dim TextLines As New List(Of String)

        For Each Tag As TagCreationProperty In AllTagCreationProperties
            Dim NewLine As String = ""
            ' Boolean fields are joined in as "True" or "False", which CBool reads back. The five
            ' tabs at the end add five empty fields after column 37, and the reader ignores them.
            NewLine = "TagPreset" & vbTab &
                Tag.PresetName & vbTab &
                Tag.TagPresetDescription & vbTab &
                Tag.Category & vbTab &
                Tag.FamilyType & vbTab &
                Tag.Orientation & vbTab &
                Tag.HasLeader & vbTab &
                Tag.LeaderType & vbTab &
                Tag.OffsetFrom & vbTab &
                Tag.OffsetUnits & vbTab &
                Tag.OffsetX & vbTab &
                Tag.OffsetXOperand & vbTab &
                Tag.OffsetXParameter & vbTab &
                Tag.XFactor & vbTab &
                Tag.OffsetY & vbTab &
                Tag.OffsetYOperand & vbTab &
                Tag.OffsetYParameter & vbTab &
                Tag.Yfactor & vbTab &
                Tag.RelativeToRotation & vbTab &
                Tag.OnlyTagIf & vbTab &
                Tag.Param1 & vbTab &
                Tag.Param1Operator & vbTab &
                Tag.CompareValue1 & vbTab &
                Tag.Param2 & vbTab &
                Tag.Param2Operator & vbTab &
                Tag.CompareValue2 & vbTab &
                Tag.Rotation180DegreeLimit & vbTab &
                Tag.ParametersAreDistanceType & vbTab &
                Tag.UseScaleFactor & vbTab &
                Tag.BaseScaleFactor & vbTab &
                Tag.RotationSameSideLimit & vbTab &
                Tag.UseORforParams & vbTab &
                Tag.Param3 & vbTab &
                Tag.Param3Operator & vbTab &
                Tag.CompareValue3 & vbTab &
                Tag.Param4 & vbTab &
                Tag.Param4Operator & vbTab &
                Tag.CompareValue4 & vbTab & vbTab & vbTab & vbTab & vbTab
            TextLines.Add(NewLine)
        Next
        TextLinesArray = TextLines.ToArray
        Try
            ' The file is written as UTF-16. File.ReadAllLines detects the byte-order mark when
            ' the file is read again.
            File.WriteAllLines(OutputFilePath, TextLinesArray, System.Text.Encoding.Unicode)
        Catch ex As Exception
            TaskDialog.Show("Unable to Write Templates File", "Unable to Write Templates File.  Folder may be read-only.")
        End Try

    End Sub

    ''' <summary>
    ''' "&lt;None&gt;" is always added last. With no presets it becomes item 0, so the fallback
    ''' selection picks it. When the requested name is missing, the first preset is selected
    ''' instead.
    ''' </summary>
    Private Sub SetListBoxesFromPresets(PresetNameToselect As Object)
        'Fill presets listbox, Also add <None> option
        ListBoxPresets.Items.Clear()
        For Each PresetName In ListOfPresetNames
            ListBoxPresets.Items.Add(PresetName)
        Next
        ListBoxPresets.Items.Add("<None>")

        If ListBoxPresets.Items.Contains(PresetNameToselect) Then
            ListBoxPresets.SetSelected(ListBoxPresets.Items.IndexOf(PresetNameToselect), True)
        Else
            ListBoxPresets.SetSelected(0, True) 'always select first item
        End If

    End Sub

    ''' <summary>
    ''' Item 0 of the tag list is always the current-settings line. Each row of every selected
    ''' preset adds one more item after it. An item's position in the list is its only link back to
    ''' its preset row.
    ''' </summary>
    Private Sub RefreshTagListFromSelectedPreset()
        'Display <No Presets> Label if no presets exist
        If ListBoxPresets.Items.Count > 1 Then
            NoPresetsLabel.Visible = False
        Else
            NoPresetsLabel.Visible = True
        End If

        CheckedListBoxTags.Items.Clear()
        CheckedListBoxTags.Items.Add("<Current Selected Settings>")

        Dim MissingTagWarning As Boolean = False
        For Each CurTP In AllTagCreationProperties
            If ListBoxPresets.SelectedItems.Contains(CurTP.PresetName) Then
                Dim TagFamilyID As ElementId = GetTagIDFromLoadedTags(CurTP)
                ' A row whose tag type GetTagIDFromLoadedTags cannot resolve still appears in the
                ' list. It only turns on the shared warning label.
                If TagFamilyID Is Nothing Then MissingTagWarning = True
                CheckedListBoxTags.Items.Add(CurTP.TagPresetDescription)
            End If
        Next
        LabelTagWarning.Visible = MissingTagWarning

        'Check all items
        For i = 1 To CheckedListBoxTags.Items.Count - 1
            CheckedListBoxTags.SetItemChecked(i, True)
        Next

        'Set checked state of current selected settings line
        If ListBoxPresets.SelectedItems.Count = 1 And ListBoxPresets.SelectedItems.Contains("<None>") Then
            CheckedListBoxTags.SetItemChecked(0, True)
        Else
            CheckedListBoxTags.SetItemChecked(0, False)
        End If


        'Select First Item
        If CheckedListBoxTags.Items.Count > 1 Then
            CheckedListBoxTags.SetSelected(1, True)
        End If
    End Sub

    Private Sub CheckBoxLeader_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxLeader.CheckedChanged
        ' The leader end-style buttons are usable only while a leader is on. Their checked state
        ' is kept when they are disabled.
        RadioButtonAttachedEnd.Enabled = CheckBoxLeader.Checked
        RadioButtonFreeEnd.Enabled = CheckBoxLeader.Checked

        StartedCustomEdit()
    End Sub

    ''' <summary>
    ''' Gathers category names from every open document, each name once. Subcategories are added as
    ''' "Category: Subcategory". Names containing ".dwg" are skipped together with their
    ''' subcategories.
    ''' </summary>
    Private Function GetListofCategoriesAndSubcategories() As List(Of String)
        Dim CatsAndSubcats As New List(Of String)
        For Each Doc As Document In MyApp.Application.Documents
            For Each cat As Category In Doc.Settings.Categories
                Try
                    Dim CatName As String = cat.Name
                    If CatName.ToLower.Contains(".dwg") Then
                        Continue For
                    End If
                    If CatsAndSubcats.Contains(CatName) = False Then
                        CatsAndSubcats.Add(CatName)
                    End If
                    For Each sc As Category In cat.SubCategories
                        Try
                            If CatsAndSubcats.Contains(CatName & ": " & sc.Name) = False Then
                                CatsAndSubcats.Add(CatName & ": " & sc.Name)
                            End If
                        Catch ex As Exception
                            Dim DebugPurposes As String = ""
                        End Try
                    Next
                Catch ex As Exception
                    Dim DebugPurposes As String = ""
                End Try
            Next
        Next
        Return CatsAndSubcats
    End Function

    ''' <summary>
    ''' Called by every settings control when its value changes. After Load has finished, it checks
    ''' the current-settings line so those settings will be used.
    ''' </summary>
    Private Sub StartedCustomEdit()
        If Not DoneInitializing Then
            Exit Sub
        Else
            If CheckedListBoxTags.Items.Count > 0 Then
                CheckedListBoxTags.SetItemChecked(CheckedListBoxTags.Items.IndexOf("<Current Selected Settings>"), True)

                'Reset Base Scale Factor and show label
                If LabelCustomActive.Visible = False Then
                    If MyUIDoc.ActiveView.ViewType = ViewType.ProjectBrowser Then
                        ' The project browser is given a fixed base scale of 96. Other views use
                        ' their own scale.
                        TextBoxBaseScale.Text = 96
                    Else
                        TextBoxBaseScale.Text = MyUIDoc.ActiveView.Scale
                    End If
                End If
                LabelCustomActive.Visible = True
            End If
        End If
    End Sub

    Private Sub ComboBoxCategory_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxCategory.SelectedIndexChanged
        FilterFamilyTypeList()
        StartedCustomEdit()
    End Sub

    ''' <summary>
    ''' Lists the element types of the chosen category as "[Family]Type". For example, family Door
    ''' Tag with type Standard is shown as "[Door Tag]Standard". FamilySymbol is tested first so
    ''' that its Family.Name is used. Other element types fall back to FamilyName.
    ''' </summary>
    Private Sub FilterFamilyTypeList()
        ComboBoxTagType.Items.Clear()

        Dim ThisCategory As Category = GetCategoryFromString(ComboBoxCategory.Text)
        Dim collItems As ICollection(Of Element)
        Dim Families As String()

        Try
            Dim RvtCollect As New FilteredElementCollector(MyDoc)
            Dim RvtCatFilter As New ElementCategoryFilter(ThisCategory.Id)
            Dim RvtClassFilter = New ElementClassFilter(GetType(ElementType))
            Dim RvtAndFilter As New LogicalAndFilter(RvtCatFilter, RvtClassFilter)

            collItems = RvtCollect.WherePasses(RvtAndFilter).ToElements()
        Catch ex As Exception
            MsgBox("Unable to filter selected category.")
            Exit Sub
        End Try

        'Add Family Names
        Dim myIndex As Integer = 0
        For Each rvtElem As Element In collItems
            Dim elfs As FamilySymbol = TryCast(rvtElem, FamilySymbol)
            If elfs IsNot Nothing Then
                ' The array grows by one for each match. It stays Nothing when the category has no
                ' types, and that case is handled just below.
                ReDim Preserve Families(myIndex)
                Families(myIndex) = "[" & elfs.Family.Name & "]" & elfs.Name
                myIndex = myIndex + 1
            Else
                Dim elt As ElementType = TryCast(rvtElem, ElementType)
                If elt IsNot Nothing Then
                    ReDim Preserve Families(myIndex)
                    Families(myIndex) = "[" & elt.FamilyName & "]" & elt.Name
                    myIndex = myIndex + 1
                End If
            End If
        Next
        If Families Is Nothing Then
            ComboBoxTagType.Text = ""
            Exit Sub
        End If
        ComboBoxTagType.Items.AddRange(Families)
        ' Selecting the first type raises SelectedIndexChanged, which calls StartedCustomEdit.
        ComboBoxTagType.SelectedIndex = 0
    End Sub

    Private Sub ComboBoxCategory_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ComboBoxCategory.KeyDown
        'allow typing but do not accept invalid entries
        ComboBoxCategory.DroppedDown = False
    End Sub

    Private Sub ComboBoxTagType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxTagType.SelectedIndexChanged
        StartedCustomEdit()
    End Sub

    Private Sub ComboBoxTagType_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ComboBoxTagType.KeyDown
        'allow typing but do not accept invalid entries
        ComboBoxTagType.DroppedDown = False
    End Sub
    ''' <summary>
    ''' Returns the total transform of the first link instance whose loaded document is the given
    ''' document. If no instance matches, the identity transform is returned.
    ''' </summary>
    Private Function GetLinkTransform(MyLink As Document) As Transform
        Dim LinkTransform As Transform = Transform.Identity

        For Each link In ListOfLinkedModelElements
            Dim LinkInstance As Instance = TryCast(link, Instance)
            If LinkInstance IsNot Nothing Then
                Dim linkedDocName As String
                Dim LinkType As Element
                ' The link's name is read from its type element, not from the instance.
                LinkType = MyDoc.GetElement(LinkInstance.GetTypeId())
                linkedDocName = LinkType.Name
                If TryCast(LinkInstance, RevitLinkInstance)?.GetLinkDocument()?.Equals(MyLink) = True Then
                    LinkTransform = LinkInstance.GetTotalTransform
                    Exit For
                End If
            End If
        Next

        Return LinkTransform
    End Function

End Class
