Partial Class ElementTagger
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ElementTagger))
        ListBoxPresets = New ListBox
        CheckedListBoxTags = New CheckedListBox
        Label1 = New Label
        CurrentTemplateFileBox = New ComboBox
        TemplateBrowseButton = New Button
        GroupBox1 = New GroupBox
        CheckBoxIncludeLinks = New CheckBox
        RadioButtonAllElements = New RadioButton
        GroupBox5 = New GroupBox
        RadioButtonSelectMultipleViews = New RadioButton
        RadioButtonAllInView = New RadioButton
        CheckBoxDeleteExistingTags = New CheckBox
        CheckBoxOnlyUntagged = New CheckBox
        RadioButtonCurrentSelection = New RadioButton
        LabelNumElementsSelected = New Label
        Label2 = New Label
        Label3 = New Label
        ButtonCheckNone = New Button
        ButtonCheckAll = New Button
        ToolTip1 = New ToolTip(components)
        TextBoxOffsetXParameter = New TextBox
        TextBoxOffsetYParameter = New TextBox
        TextBoxFactorY = New TextBox
        TextBoxFactorX = New TextBox
        CheckBoxParametersAreDistanceType = New CheckBox
        TextBoxParam2 = New TextBox
        CheckBoxScale = New CheckBox
        CheckBoxSameSideLimit = New CheckBox
        TextBoxBaseScale = New TextBox
        TextBoxParam3 = New TextBox
        TextBoxParam4 = New TextBox
        ButtonApplyTags = New Button
        ComboBoxCategory = New ComboBox
        ComboBoxTagType = New ComboBox
        ComboBoxOffsetFrom = New ComboBox
        ComboBoxUnits = New ComboBox
        ButtonSelectSample = New Button
        TextBoxOffsetX = New TextBox
        ComboBoxOffsetXOperation = New ComboBox
        Label4 = New Label
        TextBoxOffsetY = New TextBox
        ComboBoxOffsetYOperation = New ComboBox
        CheckBoxRelativeRotation = New CheckBox
        ButtonSaveToPreset = New Button
        Label5 = New Label
        Label6 = New Label
        Label7 = New Label
        Label10 = New Label
        Label11 = New Label
        GroupBox2 = New GroupBox
        LabelThisTagNotLoaded = New Label
        Label13 = New Label
        ComboBoxOrientation = New ComboBox
        RadioButtonFreeEnd = New RadioButton
        RadioButtonAttachedEnd = New RadioButton
        CheckBoxLeader = New CheckBox
        GroupBox3 = New GroupBox
        Label17 = New Label
        Label16 = New Label
        Label15 = New Label
        Label14 = New Label
        CheckBox180degreeLimit = New CheckBox
        Label9 = New Label
        Label8 = New Label
        Label12 = New Label
        CheckBoxOnlyTagIf = New CheckBox
        LabelParam1 = New Label
        TextBoxParam1 = New TextBox
        ComboBoxCompareOperator1 = New ComboBox
        TextBoxValueToCheck1 = New TextBox
        TextBoxValueToCheck2 = New TextBox
        ComboBoxCompareOperator2 = New ComboBox
        LabelParam2 = New Label
        GroupBox4 = New GroupBox
        TextBoxValueToCheck4 = New TextBox
        ComboBoxCompareOperator4 = New ComboBox
        LabelParam4 = New Label
        TextBoxValueToCheck3 = New TextBox
        ComboBoxCompareOperator3 = New ComboBox
        LabelParam3 = New Label
        GroupBox6 = New GroupBox
        RadioButtonOR = New RadioButton
        RadioButtonAND = New RadioButton
        LabelCustomActive = New Label
        CancelButton = New Button
        ProgressBar1 = New ProgressBar
        DeleteTemplateButton = New Button
        RenameButton = New Button
        DeleteFromSourceButton = New Button
        LabelTagWarning = New Label
        WatchVideoButton = New Button
        NoPresetsLabel = New Label
        GroupBox1.SuspendLayout()
        GroupBox5.SuspendLayout()
        GroupBox2.SuspendLayout()
        GroupBox3.SuspendLayout()
        GroupBox4.SuspendLayout()
        GroupBox6.SuspendLayout()
        SuspendLayout()
        ' 
        ' ListBoxPresets
        ' 
        ListBoxPresets.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left
        ListBoxPresets.FormattingEnabled = True
        ListBoxPresets.ItemHeight = 15
        ListBoxPresets.Location = New Point(48, 51)
        ListBoxPresets.Margin = New Padding(4, 3, 4, 3)
        ListBoxPresets.Name = "ListBoxPresets"
        ListBoxPresets.SelectionMode = SelectionMode.MultiExtended
        ListBoxPresets.Size = New Size(288, 379)
        ListBoxPresets.Sorted = True
        ListBoxPresets.TabIndex = 0
        ' 
        ' CheckedListBoxTags
        ' 
        CheckedListBoxTags.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        CheckedListBoxTags.CheckOnClick = True
        CheckedListBoxTags.FormattingEnabled = True
        CheckedListBoxTags.Location = New Point(358, 51)
        CheckedListBoxTags.Margin = New Padding(4, 3, 4, 3)
        CheckedListBoxTags.Name = "CheckedListBoxTags"
        CheckedListBoxTags.Size = New Size(272, 382)
        CheckedListBoxTags.Sorted = True
        CheckedListBoxTags.TabIndex = 1
        ' 
        ' Label1
        ' 
        Label1.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        Label1.AutoSize = True
        Label1.Location = New Point(265, 622)
        Label1.Margin = New Padding(4, 0, 4, 0)
        Label1.Name = "Label1"
        Label1.Size = New Size(110, 15)
        Label1.TabIndex = 2
        Label1.Text = "Presets settings file:"
        ' 
        ' CurrentTemplateFileBox
        ' 
        CurrentTemplateFileBox.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        CurrentTemplateFileBox.FormattingEnabled = True
        CurrentTemplateFileBox.Location = New Point(401, 618)
        CurrentTemplateFileBox.Margin = New Padding(4, 3, 4, 3)
        CurrentTemplateFileBox.Name = "CurrentTemplateFileBox"
        CurrentTemplateFileBox.Size = New Size(818, 23)
        CurrentTemplateFileBox.TabIndex = 3
        CurrentTemplateFileBox.TabStop = False
        ' 
        ' TemplateBrowseButton
        ' 
        TemplateBrowseButton.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        TemplateBrowseButton.Location = New Point(1239, 616)
        TemplateBrowseButton.Margin = New Padding(4, 3, 4, 3)
        TemplateBrowseButton.Name = "TemplateBrowseButton"
        TemplateBrowseButton.Size = New Size(38, 27)
        TemplateBrowseButton.TabIndex = 4
        TemplateBrowseButton.TabStop = False
        TemplateBrowseButton.Text = "..."
        ToolTip1.SetToolTip(TemplateBrowseButton, "Select a new location such as a shared network drive for storing preset definitions.")
        TemplateBrowseButton.UseVisualStyleBackColor = True
        ' 
        ' GroupBox1
        ' 
        GroupBox1.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        GroupBox1.Controls.Add(CheckBoxIncludeLinks)
        GroupBox1.Controls.Add(RadioButtonAllElements)
        GroupBox1.Controls.Add(GroupBox5)
        GroupBox1.Controls.Add(CheckBoxDeleteExistingTags)
        GroupBox1.Controls.Add(CheckBoxOnlyUntagged)
        GroupBox1.Controls.Add(RadioButtonCurrentSelection)
        GroupBox1.Location = New Point(48, 475)
        GroupBox1.Margin = New Padding(4, 3, 4, 3)
        GroupBox1.Name = "GroupBox1"
        GroupBox1.Padding = New Padding(4, 3, 4, 3)
        GroupBox1.Size = New Size(582, 81)
        GroupBox1.TabIndex = 5
        GroupBox1.TabStop = False
        GroupBox1.Text = "Apply To:"
        ' 
        ' CheckBoxIncludeLinks
        ' 
        CheckBoxIncludeLinks.AutoSize = True
        CheckBoxIncludeLinks.Enabled = False
        CheckBoxIncludeLinks.Location = New Point(372, 53)
        CheckBoxIncludeLinks.Margin = New Padding(4, 3, 4, 3)
        CheckBoxIncludeLinks.Name = "CheckBoxIncludeLinks"
        CheckBoxIncludeLinks.Size = New Size(188, 19)
        CheckBoxIncludeLinks.TabIndex = 54
        CheckBoxIncludeLinks.Text = "Include elements in linked files"
        CheckBoxIncludeLinks.UseVisualStyleBackColor = True
        ' 
        ' RadioButtonAllElements
        ' 
        RadioButtonAllElements.AutoSize = True
        RadioButtonAllElements.Location = New Point(172, 20)
        RadioButtonAllElements.Margin = New Padding(4, 3, 4, 3)
        RadioButtonAllElements.Name = "RadioButtonAllElements"
        RadioButtonAllElements.Size = New Size(90, 19)
        RadioButtonAllElements.TabIndex = 7
        RadioButtonAllElements.TabStop = True
        RadioButtonAllElements.Text = "All Elements"
        RadioButtonAllElements.UseVisualStyleBackColor = True
        ' 
        ' GroupBox5
        ' 
        GroupBox5.Controls.Add(RadioButtonSelectMultipleViews)
        GroupBox5.Controls.Add(RadioButtonAllInView)
        GroupBox5.Location = New Point(285, 0)
        GroupBox5.Margin = New Padding(4, 3, 4, 3)
        GroupBox5.Name = "GroupBox5"
        GroupBox5.Padding = New Padding(4, 3, 4, 3)
        GroupBox5.Size = New Size(298, 50)
        GroupBox5.TabIndex = 6
        GroupBox5.TabStop = False
        GroupBox5.Text = "In View:"
        ' 
        ' RadioButtonSelectMultipleViews
        ' 
        RadioButtonSelectMultipleViews.AutoSize = True
        RadioButtonSelectMultipleViews.Location = New Point(159, 20)
        RadioButtonSelectMultipleViews.Margin = New Padding(4, 3, 4, 3)
        RadioButtonSelectMultipleViews.Name = "RadioButtonSelectMultipleViews"
        RadioButtonSelectMultipleViews.Size = New Size(102, 19)
        RadioButtonSelectMultipleViews.TabIndex = 3
        RadioButtonSelectMultipleViews.Text = "Multiple Views"
        ToolTip1.SetToolTip(RadioButtonSelectMultipleViews, "Apply selected tags to all compatible elements in multiple views.   Views will be selected when you click Apply.")
        RadioButtonSelectMultipleViews.UseVisualStyleBackColor = True
        ' 
        ' RadioButtonAllInView
        ' 
        RadioButtonAllInView.AutoSize = True
        RadioButtonAllInView.Checked = True
        RadioButtonAllInView.Location = New Point(24, 20)
        RadioButtonAllInView.Margin = New Padding(4, 3, 4, 3)
        RadioButtonAllInView.Name = "RadioButtonAllInView"
        RadioButtonAllInView.Size = New Size(93, 19)
        RadioButtonAllInView.TabIndex = 1
        RadioButtonAllInView.TabStop = True
        RadioButtonAllInView.Text = "Current View"
        ToolTip1.SetToolTip(RadioButtonAllInView, "Apply selected tags to all compatible elements in the current view.")
        RadioButtonAllInView.UseVisualStyleBackColor = True
        ' 
        ' CheckBoxDeleteExistingTags
        ' 
        CheckBoxDeleteExistingTags.AutoSize = True
        CheckBoxDeleteExistingTags.Location = New Point(211, 53)
        CheckBoxDeleteExistingTags.Margin = New Padding(4, 3, 4, 3)
        CheckBoxDeleteExistingTags.Name = "CheckBoxDeleteExistingTags"
        CheckBoxDeleteExistingTags.Size = New Size(129, 19)
        CheckBoxDeleteExistingTags.TabIndex = 5
        CheckBoxDeleteExistingTags.Text = "Delete Existing Tags"
        ToolTip1.SetToolTip(CheckBoxDeleteExistingTags, "If placing a new tag on an element, delete all existing tags on this element.")
        CheckBoxDeleteExistingTags.UseVisualStyleBackColor = True
        ' 
        ' CheckBoxOnlyUntagged
        ' 
        CheckBoxOnlyUntagged.AutoSize = True
        CheckBoxOnlyUntagged.Location = New Point(31, 53)
        CheckBoxOnlyUntagged.Margin = New Padding(4, 3, 4, 3)
        CheckBoxOnlyUntagged.Name = "CheckBoxOnlyUntagged"
        CheckBoxOnlyUntagged.Size = New Size(156, 19)
        CheckBoxOnlyUntagged.TabIndex = 2
        CheckBoxOnlyUntagged.Text = "Only untagged elements"
        ToolTip1.SetToolTip(CheckBoxOnlyUntagged, "If any tag exists on an element, skip this element.")
        CheckBoxOnlyUntagged.UseVisualStyleBackColor = True
        ' 
        ' RadioButtonCurrentSelection
        ' 
        RadioButtonCurrentSelection.AutoSize = True
        RadioButtonCurrentSelection.Checked = True
        RadioButtonCurrentSelection.Location = New Point(31, 20)
        RadioButtonCurrentSelection.Margin = New Padding(4, 3, 4, 3)
        RadioButtonCurrentSelection.Name = "RadioButtonCurrentSelection"
        RadioButtonCurrentSelection.Size = New Size(116, 19)
        RadioButtonCurrentSelection.TabIndex = 0
        RadioButtonCurrentSelection.TabStop = True
        RadioButtonCurrentSelection.Text = "Current Selection"
        ToolTip1.SetToolTip(RadioButtonCurrentSelection, "Apply selected tags to currently selected compatible elements in the current view.")
        RadioButtonCurrentSelection.UseVisualStyleBackColor = True
        ' 
        ' LabelNumElementsSelected
        ' 
        LabelNumElementsSelected.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        LabelNumElementsSelected.AutoSize = True
        LabelNumElementsSelected.ForeColor = Color.DarkRed
        LabelNumElementsSelected.Location = New Point(474, 568)
        LabelNumElementsSelected.Margin = New Padding(4, 0, 4, 0)
        LabelNumElementsSelected.Name = "LabelNumElementsSelected"
        LabelNumElementsSelected.Size = New Size(132, 15)
        LabelNumElementsSelected.TabIndex = 4
        LabelNumElementsSelected.Text = "__ Elements in Selection"
        ' 
        ' Label2
        ' 
        Label2.AutoSize = True
        Label2.Location = New Point(44, 32)
        Label2.Margin = New Padding(4, 0, 4, 0)
        Label2.Name = "Label2"
        Label2.Size = New Size(114, 15)
        Label2.TabIndex = 6
        Label2.Text = "Preset (Multi-Select)"
        ' 
        ' Label3
        ' 
        Label3.AutoSize = True
        Label3.Location = New Point(355, 32)
        Label3.Margin = New Padding(4, 0, 4, 0)
        Label3.Name = "Label3"
        Label3.Size = New Size(31, 15)
        Label3.TabIndex = 7
        Label3.Text = "Tags"
        ' 
        ' ButtonCheckNone
        ' 
        ButtonCheckNone.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        ButtonCheckNone.BackgroundImage = CType(resources.GetObject("ButtonCheckNone.BackgroundImage"), Image)
        ButtonCheckNone.BackgroundImageLayout = ImageLayout.Stretch
        ButtonCheckNone.Location = New Point(601, 17)
        ButtonCheckNone.Margin = New Padding(4, 3, 4, 3)
        ButtonCheckNone.Name = "ButtonCheckNone"
        ButtonCheckNone.Size = New Size(30, 30)
        ButtonCheckNone.TabIndex = 8
        ToolTip1.SetToolTip(ButtonCheckNone, "Check None")
        ButtonCheckNone.UseVisualStyleBackColor = True
        ' 
        ' ButtonCheckAll
        ' 
        ButtonCheckAll.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        ButtonCheckAll.BackgroundImage = CType(resources.GetObject("ButtonCheckAll.BackgroundImage"), Image)
        ButtonCheckAll.BackgroundImageLayout = ImageLayout.Stretch
        ButtonCheckAll.Location = New Point(564, 17)
        ButtonCheckAll.Margin = New Padding(4, 3, 4, 3)
        ButtonCheckAll.Name = "ButtonCheckAll"
        ButtonCheckAll.Size = New Size(30, 30)
        ButtonCheckAll.TabIndex = 9
        ToolTip1.SetToolTip(ButtonCheckAll, "Check All")
        ButtonCheckAll.UseVisualStyleBackColor = True
        ' 
        ' TextBoxOffsetXParameter
        ' 
        TextBoxOffsetXParameter.Location = New Point(288, 120)
        TextBoxOffsetXParameter.Margin = New Padding(4, 3, 4, 3)
        TextBoxOffsetXParameter.Name = "TextBoxOffsetXParameter"
        TextBoxOffsetXParameter.Size = New Size(136, 23)
        TextBoxOffsetXParameter.TabIndex = 18
        ToolTip1.SetToolTip(TextBoxOffsetXParameter, "(Optional) Type the name of a parameter whose value can be  used as an additional offset.")
        ' 
        ' TextBoxOffsetYParameter
        ' 
        TextBoxOffsetYParameter.Location = New Point(288, 151)
        TextBoxOffsetYParameter.Margin = New Padding(4, 3, 4, 3)
        TextBoxOffsetYParameter.Name = "TextBoxOffsetYParameter"
        TextBoxOffsetYParameter.Size = New Size(136, 23)
        TextBoxOffsetYParameter.TabIndex = 21
        ToolTip1.SetToolTip(TextBoxOffsetYParameter, "(Optional) Type the name of a parameter whose value can be  used as an additional offset.")
        ' 
        ' TextBoxFactorY
        ' 
        TextBoxFactorY.Location = New Point(455, 152)
        TextBoxFactorY.Margin = New Padding(4, 3, 4, 3)
        TextBoxFactorY.Name = "TextBoxFactorY"
        TextBoxFactorY.Size = New Size(53, 23)
        TextBoxFactorY.TabIndex = 22
        TextBoxFactorY.Text = "1.0"
        ToolTip1.SetToolTip(TextBoxFactorY, "Enter a number factor to multiply the parameter value by.")
        ' 
        ' TextBoxFactorX
        ' 
        TextBoxFactorX.Location = New Point(455, 121)
        TextBoxFactorX.Margin = New Padding(4, 3, 4, 3)
        TextBoxFactorX.Name = "TextBoxFactorX"
        TextBoxFactorX.Size = New Size(53, 23)
        TextBoxFactorX.TabIndex = 19
        TextBoxFactorX.Text = "1.0"
        ToolTip1.SetToolTip(TextBoxFactorX, "Enter a number factor to multiply the parameter value by.")
        ' 
        ' CheckBoxParametersAreDistanceType
        ' 
        CheckBoxParametersAreDistanceType.AutoSize = True
        CheckBoxParametersAreDistanceType.Checked = True
        CheckBoxParametersAreDistanceType.CheckState = CheckState.Checked
        CheckBoxParametersAreDistanceType.Location = New Point(237, 181)
        CheckBoxParametersAreDistanceType.Margin = New Padding(4, 3, 4, 3)
        CheckBoxParametersAreDistanceType.Name = "CheckBoxParametersAreDistanceType"
        CheckBoxParametersAreDistanceType.Size = New Size(183, 19)
        CheckBoxParametersAreDistanceType.TabIndex = 40
        CheckBoxParametersAreDistanceType.TabStop = False
        CheckBoxParametersAreDistanceType.Text = "Parameter data type is Length"
        ToolTip1.SetToolTip(CheckBoxParametersAreDistanceType, "When selected, the length values in the parameters will be converted to have consistent units with the selected units")
        CheckBoxParametersAreDistanceType.UseVisualStyleBackColor = True
        ' 
        ' TextBoxParam2
        ' 
        TextBoxParam2.Enabled = False
        TextBoxParam2.Location = New Point(147, 470)
        TextBoxParam2.Margin = New Padding(4, 3, 4, 3)
        TextBoxParam2.Name = "TextBoxParam2"
        TextBoxParam2.Size = New Size(116, 23)
        TextBoxParam2.TabIndex = 41
        ToolTip1.SetToolTip(TextBoxParam2, "Optional second parameter rule.")
        ' 
        ' CheckBoxScale
        ' 
        CheckBoxScale.AutoSize = True
        CheckBoxScale.Checked = True
        CheckBoxScale.CheckState = CheckState.Checked
        CheckBoxScale.Location = New Point(351, 89)
        CheckBoxScale.Margin = New Padding(4, 3, 4, 3)
        CheckBoxScale.Name = "CheckBoxScale"
        CheckBoxScale.Size = New Size(142, 19)
        CheckBoxScale.TabIndex = 41
        CheckBoxScale.TabStop = False
        CheckBoxScale.Text = "Scale from Base Scale:"
        ToolTip1.SetToolTip(CheckBoxScale, "Change the offset values when placed on views with different view scales.")
        CheckBoxScale.UseVisualStyleBackColor = True
        ' 
        ' CheckBoxSameSideLimit
        ' 
        CheckBoxSameSideLimit.AutoSize = True
        CheckBoxSameSideLimit.Location = New Point(392, 22)
        CheckBoxSameSideLimit.Margin = New Padding(4, 3, 4, 3)
        CheckBoxSameSideLimit.Name = "CheckBoxSameSideLimit"
        CheckBoxSameSideLimit.Size = New Size(163, 19)
        CheckBoxSameSideLimit.TabIndex = 42
        CheckBoxSameSideLimit.TabStop = False
        CheckBoxSameSideLimit.Text = "Limit to Same Side in Plan"
        ToolTip1.SetToolTip(CheckBoxSameSideLimit, "If the element is rotated more than 45 degrees, place tag on the edge" & vbCrLf & "of the element that is nearest the originally specified placement.")
        CheckBoxSameSideLimit.UseVisualStyleBackColor = True
        ' 
        ' TextBoxBaseScale
        ' 
        TextBoxBaseScale.Location = New Point(511, 85)
        TextBoxBaseScale.Margin = New Padding(4, 3, 4, 3)
        TextBoxBaseScale.Name = "TextBoxBaseScale"
        TextBoxBaseScale.Size = New Size(53, 23)
        TextBoxBaseScale.TabIndex = 43
        ToolTip1.SetToolTip(TextBoxBaseScale, "Base Scale: The scale of the view the settings were created from.")
        ' 
        ' TextBoxParam3
        ' 
        TextBoxParam3.Enabled = False
        TextBoxParam3.Location = New Point(147, 502)
        TextBoxParam3.Margin = New Padding(4, 3, 4, 3)
        TextBoxParam3.Name = "TextBoxParam3"
        TextBoxParam3.Size = New Size(116, 23)
        TextBoxParam3.TabIndex = 57
        ToolTip1.SetToolTip(TextBoxParam3, "Optional second parameter rule.")
        ' 
        ' TextBoxParam4
        ' 
        TextBoxParam4.Enabled = False
        TextBoxParam4.Location = New Point(147, 533)
        TextBoxParam4.Margin = New Padding(4, 3, 4, 3)
        TextBoxParam4.Name = "TextBoxParam4"
        TextBoxParam4.Size = New Size(116, 23)
        TextBoxParam4.TabIndex = 61
        ToolTip1.SetToolTip(TextBoxParam4, "Optional second parameter rule.")
        ' 
        ' ButtonApplyTags
        ' 
        ButtonApplyTags.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        ButtonApplyTags.Location = New Point(79, 563)
        ButtonApplyTags.Margin = New Padding(4, 3, 4, 3)
        ButtonApplyTags.Name = "ButtonApplyTags"
        ButtonApplyTags.Size = New Size(359, 27)
        ButtonApplyTags.TabIndex = 10
        ButtonApplyTags.Text = "Apply Selected Tags"
        ButtonApplyTags.UseVisualStyleBackColor = True
        ' 
        ' ComboBoxCategory
        ' 
        ComboBoxCategory.AutoCompleteMode = AutoCompleteMode.SuggestAppend
        ComboBoxCategory.AutoCompleteSource = AutoCompleteSource.ListItems
        ComboBoxCategory.FormattingEnabled = True
        ComboBoxCategory.Location = New Point(173, 25)
        ComboBoxCategory.Margin = New Padding(4, 3, 4, 3)
        ComboBoxCategory.Name = "ComboBoxCategory"
        ComboBoxCategory.Size = New Size(374, 23)
        ComboBoxCategory.Sorted = True
        ComboBoxCategory.TabIndex = 11
        ' 
        ' ComboBoxTagType
        ' 
        ComboBoxTagType.AutoCompleteMode = AutoCompleteMode.SuggestAppend
        ComboBoxTagType.AutoCompleteSource = AutoCompleteSource.ListItems
        ComboBoxTagType.FormattingEnabled = True
        ComboBoxTagType.Location = New Point(173, 57)
        ComboBoxTagType.Margin = New Padding(4, 3, 4, 3)
        ComboBoxTagType.Name = "ComboBoxTagType"
        ComboBoxTagType.Size = New Size(374, 23)
        ComboBoxTagType.Sorted = True
        ComboBoxTagType.TabIndex = 12
        ' 
        ' ComboBoxOffsetFrom
        ' 
        ComboBoxOffsetFrom.FormattingEnabled = True
        ComboBoxOffsetFrom.Items.AddRange(New Object() {"Family Insertion", "Bounding Box: Top Left", "Bounding Box: Top Center", "Bounding Box: Top Right", "Bounding Box: Middle Left", "Bounding Box: Middle Center", "Bounding Box: Middle Right", "Bounding Box: Bottom Left", "Bounding Box: Bottom Center", "Bounding Box: Bottom Right"})
        ComboBoxOffsetFrom.Location = New Point(139, 54)
        ComboBoxOffsetFrom.Margin = New Padding(4, 3, 4, 3)
        ComboBoxOffsetFrom.Name = "ComboBoxOffsetFrom"
        ComboBoxOffsetFrom.Size = New Size(199, 23)
        ComboBoxOffsetFrom.TabIndex = 13
        ComboBoxOffsetFrom.Text = "Family Insertion"
        ' 
        ' ComboBoxUnits
        ' 
        ComboBoxUnits.FormattingEnabled = True
        ComboBoxUnits.Items.AddRange(New Object() {"ft", "inches", "m", "mm"})
        ComboBoxUnits.Location = New Point(432, 54)
        ComboBoxUnits.Margin = New Padding(4, 3, 4, 3)
        ComboBoxUnits.Name = "ComboBoxUnits"
        ComboBoxUnits.Size = New Size(111, 23)
        ComboBoxUnits.TabIndex = 14
        ComboBoxUnits.Text = "ft"
        ' 
        ' ButtonSelectSample
        ' 
        ButtonSelectSample.Location = New Point(537, 110)
        ButtonSelectSample.Margin = New Padding(4, 3, 4, 3)
        ButtonSelectSample.Name = "ButtonSelectSample"
        ButtonSelectSample.Size = New Size(50, 27)
        ButtonSelectSample.TabIndex = 15
        ButtonSelectSample.Text = "Select Sample Offset"
        ButtonSelectSample.UseVisualStyleBackColor = True
        ButtonSelectSample.Visible = False
        ' 
        ' TextBoxOffsetX
        ' 
        TextBoxOffsetX.Location = New Point(102, 85)
        TextBoxOffsetX.Margin = New Padding(4, 3, 4, 3)
        TextBoxOffsetX.Name = "TextBoxOffsetX"
        TextBoxOffsetX.Size = New Size(65, 23)
        TextBoxOffsetX.TabIndex = 15
        ' 
        ' ComboBoxOffsetXOperation
        ' 
        ComboBoxOffsetXOperation.FormattingEnabled = True
        ComboBoxOffsetXOperation.Items.AddRange(New Object() {"Plus", "Minus", "Times", "Divided By"})
        ComboBoxOffsetXOperation.Location = New Point(72, 120)
        ComboBoxOffsetXOperation.Margin = New Padding(4, 3, 4, 3)
        ComboBoxOffsetXOperation.Name = "ComboBoxOffsetXOperation"
        ComboBoxOffsetXOperation.Size = New Size(110, 23)
        ComboBoxOffsetXOperation.TabIndex = 17
        ComboBoxOffsetXOperation.Text = "Plus"
        ' 
        ' Label4
        ' 
        Label4.AutoSize = True
        Label4.Location = New Point(40, 29)
        Label4.Margin = New Padding(4, 0, 4, 0)
        Label4.Name = "Label4"
        Label4.Size = New Size(58, 15)
        Label4.TabIndex = 19
        Label4.Text = "Category:"
        ' 
        ' TextBoxOffsetY
        ' 
        TextBoxOffsetY.Location = New Point(246, 85)
        TextBoxOffsetY.Margin = New Padding(4, 3, 4, 3)
        TextBoxOffsetY.Name = "TextBoxOffsetY"
        TextBoxOffsetY.Size = New Size(65, 23)
        TextBoxOffsetY.TabIndex = 16
        ' 
        ' ComboBoxOffsetYOperation
        ' 
        ComboBoxOffsetYOperation.FormattingEnabled = True
        ComboBoxOffsetYOperation.Items.AddRange(New Object() {"Plus", "Minus", "Times", "Divided By"})
        ComboBoxOffsetYOperation.Location = New Point(72, 151)
        ComboBoxOffsetYOperation.Margin = New Padding(4, 3, 4, 3)
        ComboBoxOffsetYOperation.Name = "ComboBoxOffsetYOperation"
        ComboBoxOffsetYOperation.Size = New Size(110, 23)
        ComboBoxOffsetYOperation.TabIndex = 20
        ComboBoxOffsetYOperation.Text = "Plus"
        ' 
        ' CheckBoxRelativeRotation
        ' 
        CheckBoxRelativeRotation.AutoSize = True
        CheckBoxRelativeRotation.Checked = True
        CheckBoxRelativeRotation.CheckState = CheckState.Checked
        CheckBoxRelativeRotation.Location = New Point(40, 22)
        CheckBoxRelativeRotation.Margin = New Padding(4, 3, 4, 3)
        CheckBoxRelativeRotation.Name = "CheckBoxRelativeRotation"
        CheckBoxRelativeRotation.Size = New Size(175, 19)
        CheckBoxRelativeRotation.TabIndex = 23
        CheckBoxRelativeRotation.TabStop = False
        CheckBoxRelativeRotation.Text = "Relative to Element Rotation"
        CheckBoxRelativeRotation.UseVisualStyleBackColor = True
        ' 
        ' ButtonSaveToPreset
        ' 
        ButtonSaveToPreset.Location = New Point(343, 563)
        ButtonSaveToPreset.Margin = New Padding(4, 3, 4, 3)
        ButtonSaveToPreset.Name = "ButtonSaveToPreset"
        ButtonSaveToPreset.Size = New Size(240, 27)
        ButtonSaveToPreset.TabIndex = 24
        ButtonSaveToPreset.Text = "Save/Add Settings to a Preset"
        ButtonSaveToPreset.UseVisualStyleBackColor = True
        ' 
        ' Label5
        ' 
        Label5.AutoSize = True
        Label5.Location = New Point(40, 60)
        Label5.Margin = New Padding(4, 0, 4, 0)
        Label5.Name = "Label5"
        Label5.Size = New Size(97, 15)
        Label5.TabIndex = 25
        Label5.Text = "Tag Family/Type:"
        ' 
        ' Label6
        ' 
        Label6.AutoSize = True
        Label6.Location = New Point(36, 58)
        Label6.Margin = New Padding(4, 0, 4, 0)
        Label6.Name = "Label6"
        Label6.Size = New Size(73, 15)
        Label6.TabIndex = 26
        Label6.Text = "Offset From:"
        ' 
        ' Label7
        ' 
        Label7.AutoSize = True
        Label7.Location = New Point(382, 58)
        Label7.Margin = New Padding(4, 0, 4, 0)
        Label7.Name = "Label7"
        Label7.Size = New Size(37, 15)
        Label7.TabIndex = 27
        Label7.Text = "Units:"
        ' 
        ' Label10
        ' 
        Label10.AutoSize = True
        Label10.Location = New Point(203, 123)
        Label10.Margin = New Padding(4, 0, 4, 0)
        Label10.Name = "Label10"
        Label10.Size = New Size(64, 15)
        Label10.TabIndex = 30
        Label10.Text = "Parameter:"
        ' 
        ' Label11
        ' 
        Label11.AutoSize = True
        Label11.Location = New Point(183, 89)
        Label11.Margin = New Padding(4, 0, 4, 0)
        Label11.Name = "Label11"
        Label11.Size = New Size(52, 15)
        Label11.TabIndex = 31
        Label11.Text = "Offset Y:"
        ' 
        ' GroupBox2
        ' 
        GroupBox2.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        GroupBox2.Controls.Add(LabelThisTagNotLoaded)
        GroupBox2.Controls.Add(Label13)
        GroupBox2.Controls.Add(ComboBoxOrientation)
        GroupBox2.Controls.Add(RadioButtonFreeEnd)
        GroupBox2.Controls.Add(RadioButtonAttachedEnd)
        GroupBox2.Controls.Add(CheckBoxLeader)
        GroupBox2.Controls.Add(Label4)
        GroupBox2.Controls.Add(ComboBoxCategory)
        GroupBox2.Controls.Add(Label5)
        GroupBox2.Controls.Add(ComboBoxTagType)
        GroupBox2.Controls.Add(ButtonSelectSample)
        GroupBox2.Location = New Point(21, 22)
        GroupBox2.Margin = New Padding(4, 3, 4, 3)
        GroupBox2.Name = "GroupBox2"
        GroupBox2.Padding = New Padding(4, 3, 4, 3)
        GroupBox2.Size = New Size(572, 160)
        GroupBox2.TabIndex = 32
        GroupBox2.TabStop = False
        GroupBox2.Text = "Tag Selection"
        ' 
        ' LabelThisTagNotLoaded
        ' 
        LabelThisTagNotLoaded.AutoSize = True
        LabelThisTagNotLoaded.ForeColor = Color.Red
        LabelThisTagNotLoaded.Location = New Point(374, 91)
        LabelThisTagNotLoaded.Margin = New Padding(4, 0, 4, 0)
        LabelThisTagNotLoaded.Name = "LabelThisTagNotLoaded"
        LabelThisTagNotLoaded.Size = New Size(156, 15)
        LabelThisTagNotLoaded.TabIndex = 53
        LabelThisTagNotLoaded.Text = "(!) Tag not Loaded in Project"
        LabelThisTagNotLoaded.Visible = False
        ' 
        ' Label13
        ' 
        Label13.AutoSize = True
        Label13.Location = New Point(40, 88)
        Label13.Margin = New Padding(4, 0, 4, 0)
        Label13.Name = "Label13"
        Label13.Size = New Size(70, 15)
        Label13.TabIndex = 30
        Label13.Text = "Orientation:"
        ' 
        ' ComboBoxOrientation
        ' 
        ComboBoxOrientation.FormattingEnabled = True
        ComboBoxOrientation.Items.AddRange(New Object() {"Horizontal", "Vertical"})
        ComboBoxOrientation.Location = New Point(173, 88)
        ComboBoxOrientation.Margin = New Padding(4, 3, 4, 3)
        ComboBoxOrientation.Name = "ComboBoxOrientation"
        ComboBoxOrientation.Size = New Size(170, 23)
        ComboBoxOrientation.TabIndex = 29
        ComboBoxOrientation.Text = "Horizontal"
        ' 
        ' RadioButtonFreeEnd
        ' 
        RadioButtonFreeEnd.AutoSize = True
        RadioButtonFreeEnd.Enabled = False
        RadioButtonFreeEnd.Location = New Point(360, 122)
        RadioButtonFreeEnd.Margin = New Padding(4, 3, 4, 3)
        RadioButtonFreeEnd.Name = "RadioButtonFreeEnd"
        RadioButtonFreeEnd.Size = New Size(70, 19)
        RadioButtonFreeEnd.TabIndex = 28
        RadioButtonFreeEnd.Text = "Free End"
        RadioButtonFreeEnd.UseVisualStyleBackColor = True
        ' 
        ' RadioButtonAttachedEnd
        ' 
        RadioButtonAttachedEnd.AutoSize = True
        RadioButtonAttachedEnd.Checked = True
        RadioButtonAttachedEnd.Enabled = False
        RadioButtonAttachedEnd.Location = New Point(172, 122)
        RadioButtonAttachedEnd.Margin = New Padding(4, 3, 4, 3)
        RadioButtonAttachedEnd.Name = "RadioButtonAttachedEnd"
        RadioButtonAttachedEnd.Size = New Size(96, 19)
        RadioButtonAttachedEnd.TabIndex = 27
        RadioButtonAttachedEnd.TabStop = True
        RadioButtonAttachedEnd.Text = "Attached End"
        RadioButtonAttachedEnd.UseVisualStyleBackColor = True
        ' 
        ' CheckBoxLeader
        ' 
        CheckBoxLeader.AutoSize = True
        CheckBoxLeader.Location = New Point(43, 122)
        CheckBoxLeader.Margin = New Padding(4, 3, 4, 3)
        CheckBoxLeader.Name = "CheckBoxLeader"
        CheckBoxLeader.Size = New Size(61, 19)
        CheckBoxLeader.TabIndex = 26
        CheckBoxLeader.TabStop = False
        CheckBoxLeader.Text = "Leader"
        CheckBoxLeader.UseVisualStyleBackColor = True
        ' 
        ' GroupBox3
        ' 
        GroupBox3.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        GroupBox3.Controls.Add(TextBoxBaseScale)
        GroupBox3.Controls.Add(CheckBoxSameSideLimit)
        GroupBox3.Controls.Add(CheckBoxScale)
        GroupBox3.Controls.Add(CheckBoxParametersAreDistanceType)
        GroupBox3.Controls.Add(TextBoxFactorY)
        GroupBox3.Controls.Add(TextBoxFactorX)
        GroupBox3.Controls.Add(Label17)
        GroupBox3.Controls.Add(Label16)
        GroupBox3.Controls.Add(Label15)
        GroupBox3.Controls.Add(Label14)
        GroupBox3.Controls.Add(CheckBox180degreeLimit)
        GroupBox3.Controls.Add(Label9)
        GroupBox3.Controls.Add(ComboBoxOffsetFrom)
        GroupBox3.Controls.Add(ComboBoxUnits)
        GroupBox3.Controls.Add(Label11)
        GroupBox3.Controls.Add(CheckBoxRelativeRotation)
        GroupBox3.Controls.Add(Label10)
        GroupBox3.Controls.Add(Label6)
        GroupBox3.Controls.Add(Label8)
        GroupBox3.Controls.Add(Label7)
        GroupBox3.Controls.Add(ComboBoxOffsetXOperation)
        GroupBox3.Controls.Add(TextBoxOffsetX)
        GroupBox3.Controls.Add(TextBoxOffsetYParameter)
        GroupBox3.Controls.Add(TextBoxOffsetXParameter)
        GroupBox3.Controls.Add(ComboBoxOffsetYOperation)
        GroupBox3.Controls.Add(TextBoxOffsetY)
        GroupBox3.Location = New Point(24, 189)
        GroupBox3.Margin = New Padding(4, 3, 4, 3)
        GroupBox3.Name = "GroupBox3"
        GroupBox3.Padding = New Padding(4, 3, 4, 3)
        GroupBox3.Size = New Size(572, 210)
        GroupBox3.TabIndex = 33
        GroupBox3.TabStop = False
        GroupBox3.Text = "Offset Settings"
        ' 
        ' Label17
        ' 
        Label17.AutoSize = True
        Label17.Font = New Font("Microsoft Sans Serif", 14.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Label17.Location = New Point(428, 155)
        Label17.Margin = New Padding(4, 0, 4, 0)
        Label17.Name = "Label17"
        Label17.Size = New Size(17, 24)
        Label17.TabIndex = 37
        Label17.Text = "*"
        ' 
        ' Label16
        ' 
        Label16.AutoSize = True
        Label16.Font = New Font("Microsoft Sans Serif", 14.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Label16.Location = New Point(428, 123)
        Label16.Margin = New Padding(4, 0, 4, 0)
        Label16.Name = "Label16"
        Label16.Size = New Size(17, 24)
        Label16.TabIndex = 36
        Label16.Text = "*"
        ' 
        ' Label15
        ' 
        Label15.AutoSize = True
        Label15.Location = New Point(4, 155)
        Label15.Margin = New Padding(4, 0, 4, 0)
        Label15.Name = "Label15"
        Label15.Size = New Size(52, 15)
        Label15.TabIndex = 35
        Label15.Text = "Offset Y:"
        ' 
        ' Label14
        ' 
        Label14.AutoSize = True
        Label14.Location = New Point(2, 123)
        Label14.Margin = New Padding(4, 0, 4, 0)
        Label14.Name = "Label14"
        Label14.Size = New Size(52, 15)
        Label14.TabIndex = 34
        Label14.Text = "Offset X:"
        ' 
        ' CheckBox180degreeLimit
        ' 
        CheckBox180degreeLimit.AutoSize = True
        CheckBox180degreeLimit.Location = New Point(240, 22)
        CheckBox180degreeLimit.Margin = New Padding(4, 3, 4, 3)
        CheckBox180degreeLimit.Name = "CheckBox180degreeLimit"
        CheckBox180degreeLimit.Size = New Size(132, 19)
        CheckBox180degreeLimit.TabIndex = 33
        CheckBox180degreeLimit.TabStop = False
        CheckBox180degreeLimit.Text = "Limit to 180 degrees"
        CheckBox180degreeLimit.UseVisualStyleBackColor = True
        ' 
        ' Label9
        ' 
        Label9.AutoSize = True
        Label9.Location = New Point(203, 155)
        Label9.Margin = New Padding(4, 0, 4, 0)
        Label9.Name = "Label9"
        Label9.Size = New Size(64, 15)
        Label9.TabIndex = 32
        Label9.Text = "Parameter:"
        ' 
        ' Label8
        ' 
        Label8.AutoSize = True
        Label8.Location = New Point(38, 89)
        Label8.Margin = New Padding(4, 0, 4, 0)
        Label8.Name = "Label8"
        Label8.Size = New Size(52, 15)
        Label8.TabIndex = 28
        Label8.Text = "Offset X:"
        ' 
        ' Label12
        ' 
        Label12.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        Label12.AutoSize = True
        Label12.Location = New Point(14, 635)
        Label12.Margin = New Padding(4, 0, 4, 0)
        Label12.Name = "Label12"
        Label12.Size = New Size(162, 15)
        Label12.TabIndex = 34
        Label12.Text = "© 2010-2018 Sample Developer"
        ' 
        ' CheckBoxOnlyTagIf
        ' 
        CheckBoxOnlyTagIf.AutoSize = True
        CheckBoxOnlyTagIf.Location = New Point(34, 415)
        CheckBoxOnlyTagIf.Margin = New Padding(4, 3, 4, 3)
        CheckBoxOnlyTagIf.Name = "CheckBoxOnlyTagIf"
        CheckBoxOnlyTagIf.Size = New Size(130, 19)
        CheckBoxOnlyTagIf.TabIndex = 23
        CheckBoxOnlyTagIf.Text = "Only tag element if:"
        CheckBoxOnlyTagIf.UseVisualStyleBackColor = True
        ' 
        ' LabelParam1
        ' 
        LabelParam1.AutoSize = True
        LabelParam1.Enabled = False
        LabelParam1.Location = New Point(72, 442)
        LabelParam1.Margin = New Padding(4, 0, 4, 0)
        LabelParam1.Name = "LabelParam1"
        LabelParam1.Size = New Size(64, 15)
        LabelParam1.TabIndex = 36
        LabelParam1.Text = "Parameter:"
        ' 
        ' TextBoxParam1
        ' 
        TextBoxParam1.Enabled = False
        TextBoxParam1.Location = New Point(147, 438)
        TextBoxParam1.Margin = New Padding(4, 3, 4, 3)
        TextBoxParam1.Name = "TextBoxParam1"
        TextBoxParam1.Size = New Size(116, 23)
        TextBoxParam1.TabIndex = 37
        ' 
        ' ComboBoxCompareOperator1
        ' 
        ComboBoxCompareOperator1.AutoCompleteMode = AutoCompleteMode.SuggestAppend
        ComboBoxCompareOperator1.AutoCompleteSource = AutoCompleteSource.ListItems
        ComboBoxCompareOperator1.Enabled = False
        ComboBoxCompareOperator1.FormattingEnabled = True
        ComboBoxCompareOperator1.Items.AddRange(New Object() {"equals", "does not equal", "is greater than", "is greater than or equal to", "is less than", "is less than or equal to", "contains", "does not contain", "begins with", "does not begin with", "ends with", "does not end with"})
        ComboBoxCompareOperator1.Location = New Point(282, 438)
        ComboBoxCompareOperator1.Margin = New Padding(4, 3, 4, 3)
        ComboBoxCompareOperator1.Name = "ComboBoxCompareOperator1"
        ComboBoxCompareOperator1.Size = New Size(146, 23)
        ComboBoxCompareOperator1.TabIndex = 38
        ComboBoxCompareOperator1.Text = "equals"
        ' 
        ' TextBoxValueToCheck1
        ' 
        TextBoxValueToCheck1.Enabled = False
        TextBoxValueToCheck1.Location = New Point(447, 438)
        TextBoxValueToCheck1.Margin = New Padding(4, 3, 4, 3)
        TextBoxValueToCheck1.Name = "TextBoxValueToCheck1"
        TextBoxValueToCheck1.Size = New Size(136, 23)
        TextBoxValueToCheck1.TabIndex = 39
        ' 
        ' TextBoxValueToCheck2
        ' 
        TextBoxValueToCheck2.Enabled = False
        TextBoxValueToCheck2.Location = New Point(447, 470)
        TextBoxValueToCheck2.Margin = New Padding(4, 3, 4, 3)
        TextBoxValueToCheck2.Name = "TextBoxValueToCheck2"
        TextBoxValueToCheck2.Size = New Size(136, 23)
        TextBoxValueToCheck2.TabIndex = 43
        ' 
        ' ComboBoxCompareOperator2
        ' 
        ComboBoxCompareOperator2.AutoCompleteMode = AutoCompleteMode.SuggestAppend
        ComboBoxCompareOperator2.AutoCompleteSource = AutoCompleteSource.ListItems
        ComboBoxCompareOperator2.Enabled = False
        ComboBoxCompareOperator2.FormattingEnabled = True
        ComboBoxCompareOperator2.Items.AddRange(New Object() {"equals", "does not equal", "is greater than", "is greater than or equal to", "is less than", "is less than or equal to", "contains", "does not contain", "begins with", "does not begin with", "ends with", "does not end with"})
        ComboBoxCompareOperator2.Location = New Point(282, 470)
        ComboBoxCompareOperator2.Margin = New Padding(4, 3, 4, 3)
        ComboBoxCompareOperator2.Name = "ComboBoxCompareOperator2"
        ComboBoxCompareOperator2.Size = New Size(146, 23)
        ComboBoxCompareOperator2.TabIndex = 42
        ComboBoxCompareOperator2.Text = "equals"
        ' 
        ' LabelParam2
        ' 
        LabelParam2.AutoSize = True
        LabelParam2.Enabled = False
        LabelParam2.Location = New Point(72, 473)
        LabelParam2.Margin = New Padding(4, 0, 4, 0)
        LabelParam2.Name = "LabelParam2"
        LabelParam2.Size = New Size(64, 15)
        LabelParam2.TabIndex = 40
        LabelParam2.Text = "Parameter:"
        ' 
        ' GroupBox4
        ' 
        GroupBox4.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Right
        GroupBox4.Controls.Add(TextBoxValueToCheck4)
        GroupBox4.Controls.Add(ComboBoxCompareOperator4)
        GroupBox4.Controls.Add(TextBoxParam4)
        GroupBox4.Controls.Add(LabelParam4)
        GroupBox4.Controls.Add(TextBoxValueToCheck3)
        GroupBox4.Controls.Add(ComboBoxCompareOperator3)
        GroupBox4.Controls.Add(TextBoxParam3)
        GroupBox4.Controls.Add(LabelParam3)
        GroupBox4.Controls.Add(GroupBox6)
        GroupBox4.Controls.Add(LabelCustomActive)
        GroupBox4.Controls.Add(GroupBox2)
        GroupBox4.Controls.Add(TextBoxValueToCheck2)
        GroupBox4.Controls.Add(GroupBox3)
        GroupBox4.Controls.Add(ComboBoxCompareOperator2)
        GroupBox4.Controls.Add(CheckBoxOnlyTagIf)
        GroupBox4.Controls.Add(TextBoxParam2)
        GroupBox4.Controls.Add(ButtonSaveToPreset)
        GroupBox4.Controls.Add(LabelParam2)
        GroupBox4.Controls.Add(LabelParam1)
        GroupBox4.Controls.Add(TextBoxValueToCheck1)
        GroupBox4.Controls.Add(TextBoxParam1)
        GroupBox4.Controls.Add(ComboBoxCompareOperator1)
        GroupBox4.Location = New Point(684, 10)
        GroupBox4.Margin = New Padding(4, 3, 4, 3)
        GroupBox4.Name = "GroupBox4"
        GroupBox4.Padding = New Padding(4, 3, 4, 3)
        GroupBox4.Size = New Size(615, 599)
        GroupBox4.TabIndex = 44
        GroupBox4.TabStop = False
        GroupBox4.Text = "Current Tag Settings"
        ' 
        ' TextBoxValueToCheck4
        ' 
        TextBoxValueToCheck4.Enabled = False
        TextBoxValueToCheck4.Location = New Point(447, 533)
        TextBoxValueToCheck4.Margin = New Padding(4, 3, 4, 3)
        TextBoxValueToCheck4.Name = "TextBoxValueToCheck4"
        TextBoxValueToCheck4.Size = New Size(136, 23)
        TextBoxValueToCheck4.TabIndex = 63
        ' 
        ' ComboBoxCompareOperator4
        ' 
        ComboBoxCompareOperator4.AutoCompleteMode = AutoCompleteMode.SuggestAppend
        ComboBoxCompareOperator4.AutoCompleteSource = AutoCompleteSource.ListItems
        ComboBoxCompareOperator4.Enabled = False
        ComboBoxCompareOperator4.FormattingEnabled = True
        ComboBoxCompareOperator4.Items.AddRange(New Object() {"equals", "does not equal", "is greater than", "is greater than or equal to", "is less than", "is less than or equal to", "contains", "does not contain", "begins with", "does not begin with", "ends with", "does not end with"})
        ComboBoxCompareOperator4.Location = New Point(282, 533)
        ComboBoxCompareOperator4.Margin = New Padding(4, 3, 4, 3)
        ComboBoxCompareOperator4.Name = "ComboBoxCompareOperator4"
        ComboBoxCompareOperator4.Size = New Size(146, 23)
        ComboBoxCompareOperator4.TabIndex = 62
        ComboBoxCompareOperator4.Text = "equals"
        ' 
        ' LabelParam4
        ' 
        LabelParam4.AutoSize = True
        LabelParam4.Enabled = False
        LabelParam4.Location = New Point(42, 537)
        LabelParam4.Margin = New Padding(4, 0, 4, 0)
        LabelParam4.Name = "LabelParam4"
        LabelParam4.Size = New Size(92, 15)
        LabelParam4.TabIndex = 60
        LabelParam4.Text = "AND Parameter:"
        ' 
        ' TextBoxValueToCheck3
        ' 
        TextBoxValueToCheck3.Enabled = False
        TextBoxValueToCheck3.Location = New Point(447, 502)
        TextBoxValueToCheck3.Margin = New Padding(4, 3, 4, 3)
        TextBoxValueToCheck3.Name = "TextBoxValueToCheck3"
        TextBoxValueToCheck3.Size = New Size(136, 23)
        TextBoxValueToCheck3.TabIndex = 59
        ' 
        ' ComboBoxCompareOperator3
        ' 
        ComboBoxCompareOperator3.AutoCompleteMode = AutoCompleteMode.SuggestAppend
        ComboBoxCompareOperator3.AutoCompleteSource = AutoCompleteSource.ListItems
        ComboBoxCompareOperator3.Enabled = False
        ComboBoxCompareOperator3.FormattingEnabled = True
        ComboBoxCompareOperator3.Items.AddRange(New Object() {"equals", "does not equal", "is greater than", "is greater than or equal to", "is less than", "is less than or equal to", "contains", "does not contain", "begins with", "does not begin with", "ends with", "does not end with"})
        ComboBoxCompareOperator3.Location = New Point(282, 502)
        ComboBoxCompareOperator3.Margin = New Padding(4, 3, 4, 3)
        ComboBoxCompareOperator3.Name = "ComboBoxCompareOperator3"
        ComboBoxCompareOperator3.Size = New Size(146, 23)
        ComboBoxCompareOperator3.TabIndex = 58
        ComboBoxCompareOperator3.Text = "equals"
        ' 
        ' LabelParam3
        ' 
        LabelParam3.AutoSize = True
        LabelParam3.Enabled = False
        LabelParam3.Location = New Point(42, 505)
        LabelParam3.Margin = New Padding(4, 0, 4, 0)
        LabelParam3.Name = "LabelParam3"
        LabelParam3.Size = New Size(92, 15)
        LabelParam3.TabIndex = 56
        LabelParam3.Text = "AND Parameter:"
        ' 
        ' GroupBox6
        ' 
        GroupBox6.Controls.Add(RadioButtonOR)
        GroupBox6.Controls.Add(RadioButtonAND)
        GroupBox6.Enabled = False
        GroupBox6.Location = New Point(7, 450)
        GroupBox6.Margin = New Padding(4, 3, 4, 3)
        GroupBox6.Name = "GroupBox6"
        GroupBox6.Padding = New Padding(4, 3, 4, 3)
        GroupBox6.Size = New Size(65, 57)
        GroupBox6.TabIndex = 55
        GroupBox6.TabStop = False
        ' 
        ' RadioButtonOR
        ' 
        RadioButtonOR.AutoSize = True
        RadioButtonOR.Location = New Point(7, 30)
        RadioButtonOR.Margin = New Padding(4, 3, 4, 3)
        RadioButtonOR.Name = "RadioButtonOR"
        RadioButtonOR.Size = New Size(41, 19)
        RadioButtonOR.TabIndex = 1
        RadioButtonOR.Text = "OR"
        RadioButtonOR.UseVisualStyleBackColor = True
        ' 
        ' RadioButtonAND
        ' 
        RadioButtonAND.AutoSize = True
        RadioButtonAND.Checked = True
        RadioButtonAND.Location = New Point(7, 12)
        RadioButtonAND.Margin = New Padding(4, 3, 4, 3)
        RadioButtonAND.Name = "RadioButtonAND"
        RadioButtonAND.Size = New Size(50, 19)
        RadioButtonAND.TabIndex = 0
        RadioButtonAND.TabStop = True
        RadioButtonAND.Text = "AND"
        RadioButtonAND.UseVisualStyleBackColor = True
        ' 
        ' LabelCustomActive
        ' 
        LabelCustomActive.AutoSize = True
        LabelCustomActive.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        LabelCustomActive.ForeColor = Color.FromArgb(CByte(255), CByte(128), CByte(0))
        LabelCustomActive.Location = New Point(202, 0)
        LabelCustomActive.Margin = New Padding(4, 0, 4, 0)
        LabelCustomActive.Name = "LabelCustomActive"
        LabelCustomActive.Size = New Size(152, 13)
        LabelCustomActive.TabIndex = 53
        LabelCustomActive.Text = "| Custom Settings Active |"
        LabelCustomActive.Visible = False
        ' 
        ' CancelButton
        ' 
        CancelButton.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        CancelButton.Location = New Point(542, 586)
        CancelButton.Margin = New Padding(4, 3, 4, 3)
        CancelButton.Name = "CancelButton"
        CancelButton.Size = New Size(89, 27)
        CancelButton.TabIndex = 47
        CancelButton.Text = "Cancel"
        CancelButton.UseVisualStyleBackColor = True
        CancelButton.Visible = False
        ' 
        ' ProgressBar1
        ' 
        ProgressBar1.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        ProgressBar1.Location = New Point(48, 597)
        ProgressBar1.Margin = New Padding(4, 3, 4, 3)
        ProgressBar1.Name = "ProgressBar1"
        ProgressBar1.Size = New Size(488, 16)
        ProgressBar1.Style = ProgressBarStyle.Continuous
        ProgressBar1.TabIndex = 46
        ProgressBar1.Visible = False
        ' 
        ' DeleteTemplateButton
        ' 
        DeleteTemplateButton.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        DeleteTemplateButton.Location = New Point(135, 441)
        DeleteTemplateButton.Margin = New Padding(4, 3, 4, 3)
        DeleteTemplateButton.Name = "DeleteTemplateButton"
        DeleteTemplateButton.Size = New Size(97, 27)
        DeleteTemplateButton.TabIndex = 52
        DeleteTemplateButton.Text = "Delete"
        DeleteTemplateButton.UseVisualStyleBackColor = True
        ' 
        ' RenameButton
        ' 
        RenameButton.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        RenameButton.Location = New Point(239, 442)
        RenameButton.Margin = New Padding(4, 3, 4, 3)
        RenameButton.Name = "RenameButton"
        RenameButton.Size = New Size(97, 27)
        RenameButton.TabIndex = 51
        RenameButton.Text = "Rename"
        RenameButton.UseVisualStyleBackColor = True
        ' 
        ' DeleteFromSourceButton
        ' 
        DeleteFromSourceButton.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        DeleteFromSourceButton.Location = New Point(479, 441)
        DeleteFromSourceButton.Margin = New Padding(4, 3, 4, 3)
        DeleteFromSourceButton.Name = "DeleteFromSourceButton"
        DeleteFromSourceButton.Size = New Size(152, 27)
        DeleteFromSourceButton.TabIndex = 50
        DeleteFromSourceButton.Text = "Delete From Preset"
        DeleteFromSourceButton.UseVisualStyleBackColor = True
        ' 
        ' LabelTagWarning
        ' 
        LabelTagWarning.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        LabelTagWarning.AutoSize = True
        LabelTagWarning.ForeColor = Color.Red
        LabelTagWarning.Location = New Point(374, 404)
        LabelTagWarning.Margin = New Padding(4, 0, 4, 0)
        LabelTagWarning.Name = "LabelTagWarning"
        LabelTagWarning.Size = New Size(219, 15)
        LabelTagWarning.TabIndex = 5
        LabelTagWarning.Text = "One or More Tags Not Loaded in Project"
        LabelTagWarning.Visible = False
        ' 
        ' WatchVideoButton
        ' 
        WatchVideoButton.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        WatchVideoButton.FlatAppearance.BorderSize = 3
        WatchVideoButton.FlatStyle = FlatStyle.Flat
        WatchVideoButton.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        WatchVideoButton.ForeColor = Color.Blue
        WatchVideoButton.Location = New Point(1098, 5)
        WatchVideoButton.Margin = New Padding(4, 3, 4, 3)
        WatchVideoButton.Name = "WatchVideoButton"
        WatchVideoButton.Size = New Size(189, 31)
        WatchVideoButton.TabIndex = 77
        WatchVideoButton.Text = "WATCH DEMO VIDEO"
        WatchVideoButton.UseVisualStyleBackColor = True
        ' 
        ' NoPresetsLabel
        ' 
        NoPresetsLabel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        NoPresetsLabel.AutoSize = True
        NoPresetsLabel.ForeColor = Color.Red
        NoPresetsLabel.Location = New Point(186, 89)
        NoPresetsLabel.Margin = New Padding(4, 0, 4, 0)
        NoPresetsLabel.Name = "NoPresetsLabel"
        NoPresetsLabel.Size = New Size(317, 15)
        NoPresetsLabel.TabIndex = 78
        NoPresetsLabel.Text = "Start by selecting a tag type at the right and saving a preset"
        NoPresetsLabel.Visible = False
        ' 
        ' ElementTagger
        ' 
        AutoScaleDimensions = New SizeF(7F, 15F)
        AutoScaleMode = AutoScaleMode.Font
        BackColor = Color.White
        ClientSize = New Size(1314, 660)
        Controls.Add(NoPresetsLabel)
        Controls.Add(WatchVideoButton)
        Controls.Add(LabelTagWarning)
        Controls.Add(DeleteTemplateButton)
        Controls.Add(RenameButton)
        Controls.Add(DeleteFromSourceButton)
        Controls.Add(LabelNumElementsSelected)
        Controls.Add(CancelButton)
        Controls.Add(ProgressBar1)
        Controls.Add(GroupBox4)
        Controls.Add(Label12)
        Controls.Add(ButtonApplyTags)
        Controls.Add(ButtonCheckAll)
        Controls.Add(ButtonCheckNone)
        Controls.Add(GroupBox1)
        Controls.Add(TemplateBrowseButton)
        Controls.Add(CurrentTemplateFileBox)
        Controls.Add(Label1)
        Controls.Add(CheckedListBoxTags)
        Controls.Add(ListBoxPresets)
        Controls.Add(Label2)
        Controls.Add(Label3)
        Icon = CType(resources.GetObject("$this.Icon"), Icon)
        Margin = New Padding(4, 3, 4, 3)
        MinimumSize = New Size(1330, 699)
        Name = "ElementTagger"
        StartPosition = FormStartPosition.CenterScreen
        Text = "Element Tagger"
        GroupBox1.ResumeLayout(False)
        GroupBox1.PerformLayout()
        GroupBox5.ResumeLayout(False)
        GroupBox5.PerformLayout()
        GroupBox2.ResumeLayout(False)
        GroupBox2.PerformLayout()
        GroupBox3.ResumeLayout(False)
        GroupBox3.PerformLayout()
        GroupBox4.ResumeLayout(False)
        GroupBox4.PerformLayout()
        GroupBox6.ResumeLayout(False)
        GroupBox6.PerformLayout()
        ResumeLayout(False)
        PerformLayout()
    End Sub
End Class
