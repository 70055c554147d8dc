Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Partial Public Class ElementTagger
    Inherits System.Windows.Forms.Form


    Private Sub CheckedListBoxTags_MouseClick(sender As Object, e As MouseEventArgs) Handles CheckedListBoxTags.MouseClick

    End Sub

    ''' <summary>
    ''' Only-untagged and delete-existing cannot both stay checked. Checking this box disables the
    ''' other box. If the other box is already checked, this box is reset to unchecked instead. The
    ''' flag is cleared around that reset so the re-raised CheckedChanged exits at its first line.
    ''' </summary>
    Private Sub CheckBoxOnlyUntagged_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxOnlyUntagged.CheckedChanged
        If DoneInitializing = False Then Exit Sub
        CheckBoxDeleteExistingTags.Enabled = Not CheckBoxOnlyUntagged.Checked
        If CheckBoxDeleteExistingTags.Checked Then
            DoneInitializing = False
            CheckBoxOnlyUntagged.Checked = False
            DoneInitializing = True
        End If
    End Sub

    ''' <summary>
    ''' This mirrors the handler above. Checking delete-existing disables only-untagged. If
    ''' only-untagged is already checked, delete-existing is unchecked again, with the same flag
    ''' guard against re-entry.
    ''' </summary>
    Private Sub CheckBoxDeleteExistingTags_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxDeleteExistingTags.CheckedChanged
        If DoneInitializing = False Then Exit Sub
        CheckBoxOnlyUntagged.Enabled = Not CheckBoxDeleteExistingTags.Checked
        If CheckBoxOnlyUntagged.Checked Then
            DoneInitializing = False
            CheckBoxDeleteExistingTags.Checked = False
            DoneInitializing = True
        End If
    End Sub

    ''' <summary>
    ''' The check runs only when focus leaves the combo, not on each selection. Items.Contains uses
    ''' string equality, so text typed with different letter case or extra spaces counts as not
    ''' loaded. For example, "m_door tag" against an item "M_Door Tag" shows the label.
    ''' </summary>
    Private Sub ComboBoxTagType_Leave(sender As Object, e As EventArgs) Handles ComboBoxTagType.Leave
        If ComboBoxTagType.Items.Contains(ComboBoxTagType.Text) Then
            LabelThisTagNotLoaded.Visible = False
        Else
            LabelThisTagNotLoaded.Visible = True
        End If
    End Sub


    ''' <summary>
    ''' Every handler from here down to TextBoxBaseScale forwards to StartedCustomEdit with no
    ''' arguments, so that method cannot tell which control changed. A new preset setting control is
    ''' noticed only if it gets its own handler like these.
    ''' </summary>
    Private Sub ComboBoxOrientation_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxOrientation.SelectedIndexChanged
        StartedCustomEdit()
    End Sub

    Private Sub RadioButtonAttachedEnd_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonAttachedEnd.CheckedChanged
        StartedCustomEdit()
    End Sub

    Private Sub RadioButtonFreeEnd_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonFreeEnd.CheckedChanged
        StartedCustomEdit()
    End Sub

    Private Sub CheckBox180degreeLimit_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox180degreeLimit.CheckedChanged
        StartedCustomEdit()
    End Sub

    Private Sub CheckBoxSameSideLimit_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxSameSideLimit.CheckedChanged
        StartedCustomEdit()
    End Sub

    Private Sub ComboBoxOffsetFrom_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxOffsetFrom.SelectedIndexChanged
        StartedCustomEdit()
    End Sub

    Private Sub ComboBoxUnits_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxUnits.SelectedIndexChanged
        StartedCustomEdit()
    End Sub

    ''' <summary>
    ''' TextChanged fires on every keystroke, so typing "2.75" calls StartedCustomEdit four times.
    ''' </summary>
    Private Sub TextBoxOffsetX_TextChanged(sender As Object, e As EventArgs) Handles TextBoxOffsetX.TextChanged
        StartedCustomEdit()
    End Sub

    Private Sub TextBoxOffsetY_TextChanged(sender As Object, e As EventArgs) Handles TextBoxOffsetY.TextChanged
        StartedCustomEdit()
    End Sub

    Private Sub CheckBoxScale_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxScale.CheckedChanged
        StartedCustomEdit()
    End Sub

    Private Sub ComboBoxOffsetXOperation_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxOffsetXOperation.SelectedIndexChanged
        StartedCustomEdit()
    End Sub

    Private Sub TextBoxOffsetXParameter_TextChanged(sender As Object, e As EventArgs) Handles TextBoxOffsetXParameter.TextChanged
        StartedCustomEdit()
    End Sub

    Private Sub TextBoxFactorX_TextChanged(sender As Object, e As EventArgs) Handles TextBoxFactorX.TextChanged
        StartedCustomEdit()
    End Sub

    Private Sub ComboBoxOffsetYOperation_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxOffsetYOperation.SelectedIndexChanged
        StartedCustomEdit()
    End Sub

    Private Sub TextBoxOffsetYParameter_TextChanged(sender As Object, e As EventArgs) Handles TextBoxOffsetYParameter.TextChanged
        StartedCustomEdit()
    End Sub

    Private Sub TextBoxFactorY_TextChanged(sender As Object, e As EventArgs) Handles TextBoxFactorY.TextChanged
        StartedCustomEdit()
    End Sub

    Private Sub CheckBoxParametersAreDistanceType_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxParametersAreDistanceType.CheckedChanged
        StartedCustomEdit()
    End Sub

    Private Sub TextBoxParam1_TextChanged(sender As Object, e As EventArgs) Handles TextBoxParam1.TextChanged
        StartedCustomEdit()
    End Sub

    Private Sub ComboBoxCompareOperator1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxCompareOperator1.SelectedIndexChanged
        StartedCustomEdit()
    End Sub

    Private Sub TextBoxValueToCheck1_TextChanged(sender As Object, e As EventArgs) Handles TextBoxValueToCheck1.TextChanged
        StartedCustomEdit()
    End Sub

    Private Sub TextBoxParam2_TextChanged(sender As Object, e As EventArgs) Handles TextBoxParam2.TextChanged
        StartedCustomEdit()
    End Sub

    Private Sub ComboBoxCompareOperator2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxCompareOperator2.SelectedIndexChanged
        StartedCustomEdit()
    End Sub

    Private Sub TextBoxValueToCheck2_TextChanged(sender As Object, e As EventArgs) Handles TextBoxValueToCheck2.TextChanged
        StartedCustomEdit()
    End Sub

    Private Sub TextBoxParam3_TextChanged(sender As Object, e As EventArgs) Handles TextBoxParam3.TextChanged
        StartedCustomEdit()
    End Sub

    Private Sub ComboBoxCompareOperator3_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxCompareOperator3.SelectedIndexChanged
        StartedCustomEdit()
    End Sub

    Private Sub TextBoxValueToCheck3_TextChanged(sender As Object, e As EventArgs) Handles TextBoxValueToCheck3.TextChanged
        StartedCustomEdit()
    End Sub

    Private Sub TextBoxParam4_TextChanged(sender As Object, e As EventArgs) Handles TextBoxParam4.TextChanged
        StartedCustomEdit()
    End Sub

    Private Sub ComboBoxCompareOperator4_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxCompareOperator4.SelectedIndexChanged
        StartedCustomEdit()
    End Sub

    Private Sub TextBoxValueToCheck4_TextChanged(sender As Object, e As EventArgs) Handles TextBoxValueToCheck4.TextChanged
        StartedCustomEdit()
    End Sub

    Private Sub TextBoxBaseScale_TextChanged(sender As Object, e As EventArgs) Handles TextBoxBaseScale.TextChanged
        StartedCustomEdit()
    End Sub


    ''' <summary>
    ''' CheckedChanged fires both when this radio button becomes checked and when it becomes
    ''' unchecked. Include-links is enabled only while all-elements is selected, and it is
    ''' force-unchecked whenever it is disabled.
    ''' </summary>
    Private Sub RadioButtonAllElements_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonAllElements.CheckedChanged
        If DoneInitializing Then
            CheckBoxIncludeLinks.Enabled = RadioButtonAllElements.Checked
            If Not CheckBoxIncludeLinks.Enabled Then CheckBoxIncludeLinks.Checked = False
        End If
    End Sub

    Private Sub WatchVideoButton_Click(sender As Object, e As EventArgs) Handles WatchVideoButton.Click
        Try
            Dim URL As String = ""
            ' The domain name is upper-cased before comparing, so the match ignores case. One test
            ' is a substring test and the other an exact match; only a domain passing either gets
            ' the short video link. Or evaluates both sides.
            If Environment.UserDomainName.ToUpper.Contains("GARNETRA") Or Environment.UserDomainName.ToUpper = "TT" Then
                URL = "https://videos.example/element-tagger-short"
            Else
                URL = "https://videos.example/element-tagger"
            End If
            ' Any exception from opening the link is caught and reported in an application-modal
            ' message box rather than propagating out of the click.
            FileRoutines.OpenPathOrWebLink(URL)
        Catch ex As Exception
            MsgBox("Unable to open video.  Please go to www.addin-tools.example and click on the video link.", vbApplicationModal, "Web error")
        End Try
    End Sub

    Private Sub ButtonCheckAll_Click(sender As Object, e As EventArgs) Handles ButtonCheckAll.Click
        For i = 0 To CheckedListBoxTags.Items.Count - 1
            CheckedListBoxTags.SetItemChecked(i, True)
        Next
    End Sub

    Private Sub ButtonCheckNone_Click(sender As Object, e As EventArgs) Handles ButtonCheckNone.Click
        For i = 0 To CheckedListBoxTags.Items.Count - 1
            CheckedListBoxTags.SetItemChecked(i, False)
        Next
    End Sub

    Private Sub CancelButton_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        HasCancelled = True
    End Sub

    ''' <summary>
    ''' The preset row behind the selected tag line: the first row, among the presets selected, with that
    ''' description. Item 0, the current-settings line, has none.
    ''' </summary>
    Private Function SelectedTagProperty() As Integer
        If CheckedListBoxTags.SelectedIndex < 1 Then Return -1
        Return AllTagCreationProperties.FindIndex(Function(P) ListBoxPresets.SelectedItems.Contains(P.PresetName) And P.TagPresetDescription = CheckedListBoxTags.SelectedItem.ToString)
    End Function

    ''' <summary>
    ''' Asks for a preset name and a tag description (the name dialog, offering the presets there are), starting
    ''' from the given ones. Returns False when cancelled.
    ''' </summary>
    Private Function AskPresetAndDescription(ByRef PresetName As String, ByRef TagDescription As String) As Boolean
        Dim NameDialog As New ElementTaggerNameDialog
        NameDialog.ComboBoxPreset.Items.AddRange(ListOfPresetNames.ToArray)
        NameDialog.ComboBoxPreset.Text = PresetName
        NameDialog.TextBoxTagDescription.Text = TagDescription
        NameDialog.SelectedCancel = True
        NameDialog.ShowDialog()
        If NameDialog.SelectedCancel Then Return False
        PresetName = NameDialog.SelectedPresetName
        TagDescription = NameDialog.SelectedTagDescription
        Return True
    End Function

    ''' <summary>Writes the presets file and shows the presets again, with the given one selected.</summary>
    Private Sub SavePresetsAndRefresh(PresetToSelect As String)
        ListOfPresetNames = AllTagCreationProperties.Select(Function(P) P.PresetName).Distinct().ToList()
        WriteTextFileFromPresets()
        DoneInitializing = False
        SetListBoxesFromPresets(PresetToSelect)
        RefreshTagListFromSelectedPreset()
        DoneInitializing = True
    End Sub

    ''' <summary>
    ''' Saves the current settings as a tag of a preset: a tag with the same preset name and description is
    ''' replaced, any other is added.
    ''' </summary>
    Private Sub ButtonSaveToPreset_Click(sender As Object, e As EventArgs) Handles ButtonSaveToPreset.Click
        Dim PresetName As String = If(ListBoxPresets.SelectedItem Is Nothing OrElse ListBoxPresets.SelectedItem.ToString = "<None>", "", ListBoxPresets.SelectedItem.ToString)
        Dim TagDescription As String = ComboBoxTagType.Text
        If Not AskPresetAndDescription(PresetName, TagDescription) Then Exit Sub
        Dim NewProperty As TagCreationProperty = GetCurrentSettings()
        NewProperty.PresetName = PresetName
        NewProperty.TagPresetDescription = TagDescription
        AllTagCreationProperties.Remove(NewProperty)
        AllTagCreationProperties.Add(NewProperty)
        LabelCustomActive.Visible = False
        SavePresetsAndRefresh(PresetName)
    End Sub

    ''' <summary>Gives the selected tag another preset name and description.</summary>
    Private Sub RenameButton_Click(sender As Object, e As EventArgs) Handles RenameButton.Click
        Dim Index As Integer = SelectedTagProperty()
        If Index < 0 Then
            MsgBox("Please select a preset tag to rename.", MsgBoxStyle.ApplicationModal, "Rename")
            Exit Sub
        End If
        Dim Renamed As TagCreationProperty = AllTagCreationProperties(Index)
        If Not AskPresetAndDescription(Renamed.PresetName, Renamed.TagPresetDescription) Then Exit Sub
        AllTagCreationProperties(Index) = Renamed
        SavePresetsAndRefresh(Renamed.PresetName)
    End Sub

    ''' <summary>Removes the selected tag from its preset; a preset left without tags goes too.</summary>
    Private Sub DeleteFromSourceButton_Click(sender As Object, e As EventArgs) Handles DeleteFromSourceButton.Click
        Dim Index As Integer = SelectedTagProperty()
        If Index < 0 Then
            MsgBox("Please select a preset tag to delete.", MsgBoxStyle.ApplicationModal, "Delete From Preset")
            Exit Sub
        End If
        Dim PresetName As String = AllTagCreationProperties(Index).PresetName
        AllTagCreationProperties.RemoveAt(Index)
        SavePresetsAndRefresh(PresetName)
    End Sub

    ''' <summary>Deletes the selected presets, with all their tags, once confirmed.</summary>
    Private Sub DeleteTemplateButton_Click(sender As Object, e As EventArgs) Handles DeleteTemplateButton.Click
        Dim Presets As List(Of String) = ListBoxPresets.SelectedItems.Cast(Of String).Where(Function(P) P <> "<None>").ToList()
        If Presets.Count = 0 Then Exit Sub
        If MsgBox("Delete preset(s): " & String.Join(", ", Presets) & "?", MsgBoxStyle.YesNo Or MsgBoxStyle.ApplicationModal, "Delete Presets") <> MsgBoxResult.Yes Then Exit Sub
        AllTagCreationProperties.RemoveAll(Function(P) Presets.Contains(P.PresetName))
        SavePresetsAndRefresh("<None>")
    End Sub

    Private Sub ListBoxPresets_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBoxPresets.SelectedIndexChanged
        If DoneInitializing Then RefreshTagListFromSelectedPreset()
    End Sub

    ''' <summary>Shows the settings of the selected preset tag in the setting controls.</summary>
    Private Sub CheckedListBoxTags_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CheckedListBoxTags.SelectedIndexChanged
        Dim Index As Integer = SelectedTagProperty()
        If Index < 0 Then Exit Sub
        Dim P As TagCreationProperty = AllTagCreationProperties(Index)
        Dim WasInitialized As Boolean = DoneInitializing
        DoneInitializing = False
        ComboBoxCategory.Text = P.Category
        ComboBoxTagType.Text = P.FamilyType
        CheckBoxLeader.Checked = P.HasLeader
        RadioButtonAttachedEnd.Checked = P.LeaderType = "Attached End"
        RadioButtonFreeEnd.Checked = P.LeaderType <> "Attached End"
        ComboBoxOffsetFrom.Text = P.OffsetFrom
        ComboBoxUnits.Text = P.OffsetUnits
        TextBoxOffsetX.Text = P.OffsetX
        ComboBoxOffsetXOperation.Text = P.OffsetXOperand
        TextBoxOffsetXParameter.Text = P.OffsetXParameter
        TextBoxFactorX.Text = P.XFactor
        TextBoxOffsetY.Text = P.OffsetY
        ComboBoxOffsetYOperation.Text = P.OffsetYOperand
        TextBoxOffsetYParameter.Text = P.OffsetYParameter
        TextBoxFactorY.Text = P.Yfactor
        ComboBoxOrientation.Text = P.Orientation
        CheckBoxRelativeRotation.Checked = P.RelativeToRotation
        CheckBoxOnlyTagIf.Checked = P.OnlyTagIf
        TextBoxParam1.Text = P.Param1 : ComboBoxCompareOperator1.Text = P.Param1Operator : TextBoxValueToCheck1.Text = P.CompareValue1
        TextBoxParam2.Text = P.Param2 : ComboBoxCompareOperator2.Text = P.Param2Operator : TextBoxValueToCheck2.Text = P.CompareValue2
        TextBoxParam3.Text = P.Param3 : ComboBoxCompareOperator3.Text = P.Param3Operator : TextBoxValueToCheck3.Text = P.CompareValue3
        TextBoxParam4.Text = P.Param4 : ComboBoxCompareOperator4.Text = P.Param4Operator : TextBoxValueToCheck4.Text = P.CompareValue4
        CheckBox180degreeLimit.Checked = P.Rotation180DegreeLimit
        CheckBoxSameSideLimit.Checked = P.RotationSameSideLimit
        CheckBoxParametersAreDistanceType.Checked = P.ParametersAreDistanceType
        CheckBoxScale.Checked = P.UseScaleFactor
        TextBoxBaseScale.Text = P.BaseScaleFactor
        RadioButtonOR.Checked = P.UseORforParams
        RadioButtonAND.Checked = Not P.UseORforParams
        LabelCustomActive.Visible = False
        DoneInitializing = WasInitialized
    End Sub

    ''' <summary>
    ''' Another presets file was chosen: it becomes the one in use (the one before is kept as the previous one in
    ''' the settings) and its presets are read.
    ''' </summary>
    Private Sub CurrentTemplateFileBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CurrentTemplateFileBox.SelectedIndexChanged
        If Not DoneInitializing OrElse CurrentTemplateFileBox.Text = MyTemplatesFilePath Then Exit Sub
        Dim UserPath As String = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)
        Dim RFSettingsFilePath As String = RFToolsFilesPath & "RFSettings.ini"
        FileRoutines.WriteorCreateValueAndIni(RFSettingsFilePath, "ElementTaggerTemplatePreviousPath", MyTemplatesFilePath.Replace(UserPath, "%UserProfile%"))
        MyTemplatesFilePath = CurrentTemplateFileBox.Text
        FileRoutines.WriteorCreateValueAndIni(RFSettingsFilePath, "ElementTaggerTemplatePath", MyTemplatesFilePath.Replace(UserPath, "%UserProfile%"))
        ReadElementTaggerPresetsFromTextFile(MyTemplatesFilePath)
        DoneInitializing = False
        SetListBoxesFromPresets("<None>")
        RefreshTagListFromSelectedPreset()
        DoneInitializing = True
    End Sub

    ''' <summary>
    ''' Picks another presets file, such as one on a shared drive; a file that does not exist yet starts as a
    ''' copy of the presets in use.
    ''' </summary>
    Private Sub TemplateBrowseButton_Click(sender As Object, e As EventArgs) Handles TemplateBrowseButton.Click
        Dim Dialog As New SaveFileDialog With {.Filter = "Element Tagger Presets|*.txt", .OverwritePrompt = False, .FileName = IO.Path.GetFileName(MyTemplatesFilePath)}
        If Dialog.ShowDialog() <> DialogResult.OK Then Exit Sub
        If Not IO.File.Exists(Dialog.FileName) Then WriteTextFileFromPresetsTo(Dialog.FileName)
        If Not CurrentTemplateFileBox.Items.Contains(Dialog.FileName) Then CurrentTemplateFileBox.Items.Add(Dialog.FileName)
        CurrentTemplateFileBox.SelectedItem = Dialog.FileName
    End Sub

    Private Sub WriteTextFileFromPresetsTo(FilePath As String)
        Dim InUse As String = CurrentTemplateFileBox.Text
        CurrentTemplateFileBox.Text = FilePath
        WriteTextFileFromPresets()
        CurrentTemplateFileBox.Text = InUse
    End Sub

    ''' <summary>Takes the tag's offsets from a sample: an element picked, then the point where its tag should go.</summary>
    Private Sub ButtonSelectSample_Click(sender As Object, e As EventArgs) Handles ButtonSelectSample.Click
        Try
            Dim Sample As Element = MyDoc.GetElement(MyUIDoc.Selection.PickObject(Selection.ObjectType.Element, "Select a sample element"))
            Dim TagPoint As XYZ = MyUIDoc.Selection.PickPoint("Select the tag location")
            Dim Origin As XYZ = CType(Sample.Location, LocationPoint).Point
            ComboBoxUnits.Text = "ft"
            TextBoxOffsetX.Text = Math.Round(TagPoint.X - Origin.X, 4).ToString
            TextBoxOffsetY.Text = Math.Round(TagPoint.Y - Origin.Y, 4).ToString
        Catch ex As Exception
            MsgBox("Unable to take a sample offset: " & ex.Message, MsgBoxStyle.ApplicationModal, "Select Sample Offset")
        End Try
    End Sub

    ''' <summary>A change of what is tagged shows the number of selected elements again.</summary>
    Private Sub TagScope_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonAllInView.CheckedChanged, RadioButtonCurrentSelection.CheckedChanged, RadioButtonSelectMultipleViews.CheckedChanged
        If DoneInitializing Then LabelNumElementsSelected.Text = MyUIDoc.Selection.GetElementIds.Count & " Elements in Selection"
    End Sub

    ''' <summary>
    ''' Turns an offset in the units picked in ComboBoxUnits ("ft", "inches", "m", "mm") into feet.
    ''' </summary>
    Private Function ConvertSelectedUnitsToFeet(ByVal Units As String, ByVal Value As Double) As Double
        Select Case Units
            Case "inches" : Return Value / 12
            Case "m" : Return Value / 0.3048
            Case "mm" : Return Value / 304.8
            Case Else : Return Value
        End Select
    End Function


    ''' <summary>
    ''' One saved tag preset. Offsets, factors, scale and compare values are kept as the text the
    ''' user entered, not as numbers. TypeID holds the Revit id of the tag type.
    ''' </summary>
    Public Structure TagCreationProperty
        'Family and Category info
        Dim PresetName As String
        Dim TagPresetDescription As String
        Dim Category As String
        Dim FamilyType As String  'EXAMPLE:  "M_Door Tag"
        Dim Orientation As String
        Dim HasLeader As Boolean
        Dim LeaderType As String
        'Instance properties
        Dim OffsetFrom As String 'head, tail
        Dim OffsetUnits As String  'decimal feet, decimal inches, etc
        Dim OffsetX As String  '-1.5, 2', 1.5, [width]
        Dim OffsetXOperand As String
        Dim OffsetXParameter As String
        Dim XFactor As String
        Dim OffsetY As String  '-0.3', 0.3', 2.75mm, etc
        Dim OffsetYOperand As String
        Dim OffsetYParameter As String
        Dim Yfactor As String
        Dim RelativeToRotation As Boolean
        Dim OnlyTagIf As Boolean
        Dim Param1 As String
        Dim Param1Operator As String  ' >, <=, =, etc
        Dim CompareValue1 As String
        Dim Param2 As String
        Dim Param2Operator As String
        Dim CompareValue2 As String
        Dim Param3 As String
        Dim Param3Operator As String
        Dim CompareValue3 As String
        Dim Param4 As String
        Dim Param4Operator As String
        Dim CompareValue4 As String
        Dim Rotation180DegreeLimit As Boolean
        Dim RotationSameSideLimit As Boolean
        Dim ParametersAreDistanceType As Boolean
        Dim UseScaleFactor As Boolean
        Dim BaseScaleFactor As String
        Dim UseORforParams As Boolean
        'Revit info
        Dim TypeID As ElementId
        ''' <summary>
        ''' Two presets count as equal when PresetName and TagPresetDescription match; every other
        ''' field is ignored. List methods such as Contains, IndexOf and Remove therefore find a
        ''' preset by name and description alone. An object of another type fails the cast, which is
        ''' caught and returns False. VB string "=" treats Nothing and "" as equal.
        ''' </summary>
        Public Overrides Function Equals(obj As Object) As Boolean
            Try
                Dim NameCheck As String = CType(obj, TagCreationProperty).PresetName
                Dim DescriptionCheck As String = CType(obj, TagCreationProperty).TagPresetDescription
                If NameCheck = Me.PresetName And DescriptionCheck = Me.TagPresetDescription Then
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                Return False
            End Try
        End Function
    End Structure

    ''' <summary>
    ''' Geometry and source data gathered for one element being tagged. Because this is a structure,
    ''' reading it out of a list gives a copy, so setting a property on that copy leaves the stored
    ''' item unchanged. Radius, Length, RadiusX and RadiusY are held as strings.
    ''' </summary>
    Public Structure LocationInformation
        Public Property LocationType As String 'line, arc, solid location, free point, plan view, 3dview
        Public Property StartPoint As XYZ
        Public Property Normal As XYZ
        Public Property EndPoint As XYZ
        Public Property Rotation As Double
        Public Property CenterPoint As XYZ
        Public Property StartTangent As XYZ
        Public Property EndTangent As XYZ
        ''' <summary>
        ''' The list properties hold references, so a copied structure still shares the same list
        ''' instances with the original.
        ''' </summary>
        Public Property CurvePointsList As IList(Of XYZ)
        Public Property SourceReference As Reference
        Public Property SourceVectorDirection As XYZ
        Public Property SourceHostElement As Element
        Public Property NormalAtUV As XYZ
        Public Property CurrentLevel As Level
        Public Property Radius As String  'For arcs
        Public Property Length As String  'For arcs
        Public Property RadiusX As String  'For arcs
        Public Property RadiusY As String  'For arcs
        'Tagged ELement info
        Public Property SourceElementID As ElementId
        Public Property SourceElementGUID As String
        Public Property SourceElementDocumentName As String
        Public Property StartConnectedElementGUIDs As List(Of String)  'For a duct or conduit -- pipe too?
        Public Property EndConnectedElementGUIDs As List(Of String) 'For a duct or conduit -- pipe too?
    End Structure

    ''' <summary>
    ''' Groups an element with a view, plus a RevitLinkInstance and a Transform. Its fields are
    ''' public, as Dim fields in a structure are.
    ''' </summary>
    Public Structure ElementViewPair
        Dim Elem As Element
        Dim View As View
        Dim LinkInstance As RevitLinkInstance
        Dim MyDocTransform As Transform
    End Structure

End Class
