Partial Class ProjectSetup
    Inherits System.Windows.Forms.Form

    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents TabPage3 As TabPage
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents CreateNewScopeBoxButton As Button
    Friend WithEvents CopyScopeBoxesButton As Button
    Friend WithEvents NoneScopeBoxesButton As Button
    Friend WithEvents AllScopeBoxesButton As Button
    Friend WithEvents ScopeBoxesInLinkCheckedListBox As CheckedListBox
    Friend WithEvents Label3 As Label
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents BatchCopyFromLinkedButton As Button
    Friend WithEvents LinkedItemsCheckedListBox As CheckedListBox
    Friend WithEvents IsRoomBoundingComboBox As ComboBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents LinkedModelComboBox As ComboBox
    Friend WithEvents ScopeBoxDataGrid As DataGridView
    Friend WithEvents RenameScopeBoxesButton As Button
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents CreateSpacesButton As Button
    Friend WithEvents CreateSpacesIfDontExistCheckBox As CheckBox
    Friend WithEvents PurgeExistingSpacesCheckBox As CheckBox
    Friend WithEvents CopyLinkedSpacesRadio As RadioButton
    Friend WithEvents CopyLinkedRoomsRadio As RadioButton
    Friend WithEvents UnplacedRoomsDataGrid As DataGridView
    Friend WithEvents ScopeBoxName As DataGridViewTextBoxColumn
    Friend WithEvents NewName As DataGridViewTextBoxColumn
    Friend WithEvents Label4 As Label
    Friend WithEvents SpacesAutoCreateRadioButton As RadioButton
    Friend WithEvents UpdateSpaceNamesButton As Button
    Friend WithEvents CreateUnplacedRoomsButton As Button
    Friend WithEvents TabPage4 As TabPage
    Friend WithEvents LinkedDependentViewsForReferenceDataGridView As DataGridView
    Friend WithEvents LinkedDepViewName As DataGridViewTextBoxColumn
    Friend WithEvents LinkedDepViewScopeBox As DataGridViewTextBoxColumn
    Friend WithEvents LinkedDepViewScale As DataGridViewTextBoxColumn
    Friend WithEvents LinkedDepViewDependency As DataGridViewTextBoxColumn
    Friend WithEvents SelectParentViewsDataGridView As DataGridView
    Friend WithEvents GroupBox6 As GroupBox
    Friend WithEvents CreateDependentsFromScopeBoxButton As Button
    Friend WithEvents DepScopeNamingLabel As Label
    Friend WithEvents SelectScopeBoxLabel As Label
    Friend WithEvents ProjectScopeBoxesCheckedListBox As CheckedListBox
    Friend WithEvents DependentNamesDataGridView As DataGridView
    Friend WithEvents SheetsToCreateNumber As DataGridViewTextBoxColumn
    Friend WithEvents SheetsToCreateName As DataGridViewTextBoxColumn
    Friend WithEvents SelectParentLabel As Label
    Friend WithEvents RemoveDependentsButton As Button
    Friend WithEvents DepLinkNamingLabel As Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart5()
        Dim DataGridViewCellStyle81 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle82 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle83 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle84 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.Label8.Location = New System.Drawing.Point(14, 27)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(58, 15)
        Me.Label8.TabIndex = 46
        Me.Label8.Text = "Revision:"
        '
        'RevisionToManageComboBox
        '
        Me.RevisionToManageComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.RevisionToManageComboBox.FormattingEnabled = True
        Me.RevisionToManageComboBox.Location = New System.Drawing.Point(80, 23)
        Me.RevisionToManageComboBox.Name = "RevisionToManageComboBox"
        Me.RevisionToManageComboBox.Size = New System.Drawing.Size(240, 23)
        Me.RevisionToManageComboBox.TabIndex = 45
        '
        'ManageSheetsEditInExcelButton
        '
        Me.ManageSheetsEditInExcelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ManageSheetsEditInExcelButton.Location = New System.Drawing.Point(160, 503)
        Me.ManageSheetsEditInExcelButton.Name = "ManageSheetsEditInExcelButton"
        Me.ManageSheetsEditInExcelButton.Size = New System.Drawing.Size(135, 27)
        Me.ManageSheetsEditInExcelButton.TabIndex = 43
        Me.ManageSheetsEditInExcelButton.Text = "Edit in Excel"
        Me.ManageSheetsEditInExcelButton.UseVisualStyleBackColor = True
        '
        'GroupBox20
        '
        Me.GroupBox20.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox20.Controls.Add(Me.ManageSheetsReplaceButton)
        Me.GroupBox20.Controls.Add(Me.ManageSheetsReplaceTextBox)
        Me.GroupBox20.Controls.Add(Me.ManageSheetsFindTextBox)
        Me.GroupBox20.Controls.Add(Me.Label24)
        Me.GroupBox20.Controls.Add(Me.Label25)
        Me.GroupBox20.Location = New System.Drawing.Point(770, 555)
        Me.GroupBox20.Name = "GroupBox20"
        Me.GroupBox20.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.GroupBox20.Size = New System.Drawing.Size(341, 84)
        Me.GroupBox20.TabIndex = 40
        Me.GroupBox20.TabStop = False
        Me.GroupBox20.Text = "Find/Replace in Selected Sheet Names"
        '
        'ManageSheetsReplaceButton
        '
        Me.ManageSheetsReplaceButton.Location = New System.Drawing.Point(239, 46)
        Me.ManageSheetsReplaceButton.Name = "ManageSheetsReplaceButton"
        Me.ManageSheetsReplaceButton.Size = New System.Drawing.Size(88, 27)
        Me.ManageSheetsReplaceButton.TabIndex = 4
        Me.ManageSheetsReplaceButton.Text = "Replace"
        Me.ToolTip1.SetToolTip(Me.ManageSheetsReplaceButton, "Applies changes to list above.  You must use the 'Apply Changes' button to make the changes to the model.")
        Me.ManageSheetsReplaceButton.UseVisualStyleBackColor = True
        '
        'ManageSheetsReplaceTextBox
        '
        Me.ManageSheetsReplaceTextBox.Location = New System.Drawing.Point(115, 48)
        Me.ManageSheetsReplaceTextBox.Name = "ManageSheetsReplaceTextBox"
        Me.ManageSheetsReplaceTextBox.Size = New System.Drawing.Size(116, 23)
        Me.ManageSheetsReplaceTextBox.TabIndex = 3
        '
        'ManageSheetsFindTextBox
        '
        Me.ManageSheetsFindTextBox.Location = New System.Drawing.Point(115, 20)
        Me.ManageSheetsFindTextBox.Name = "ManageSheetsFindTextBox"
        Me.ManageSheetsFindTextBox.Size = New System.Drawing.Size(116, 23)
        Me.ManageSheetsFindTextBox.TabIndex = 2
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(21, 52)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(79, 15)
        Me.Label24.TabIndex = 1
        Me.Label24.Text = "Replace With:"
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(21, 23)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(33, 15)
        Me.Label25.TabIndex = 0
        Me.Label25.Text = "Find:"
        '
        'ManageSheetsReloadExcelButton
        '
        Me.ManageSheetsReloadExcelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ManageSheetsReloadExcelButton.Location = New System.Drawing.Point(18, 503)
        Me.ManageSheetsReloadExcelButton.Name = "ManageSheetsReloadExcelButton"
        Me.ManageSheetsReloadExcelButton.Size = New System.Drawing.Size(135, 27)
        Me.ManageSheetsReloadExcelButton.TabIndex = 44
        Me.ManageSheetsReloadExcelButton.Text = "Reload from Excel"
        Me.ManageSheetsReloadExcelButton.UseVisualStyleBackColor = True
        '
        'ManageSheetsApplyChangesButton
        '
        Me.ManageSheetsApplyChangesButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ManageSheetsApplyChangesButton.Location = New System.Drawing.Point(1165, 503)
        Me.ManageSheetsApplyChangesButton.Name = "ManageSheetsApplyChangesButton"
        Me.ManageSheetsApplyChangesButton.Size = New System.Drawing.Size(139, 27)
        Me.ManageSheetsApplyChangesButton.TabIndex = 42
        Me.ManageSheetsApplyChangesButton.Text = "Apply Changes"
        Me.ManageSheetsApplyChangesButton.UseVisualStyleBackColor = True
        '
        'GroupBox21
        '
        Me.GroupBox21.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox21.Controls.Add(Me.ButtonListSheetRevisionClouds)
        Me.GroupBox21.Controls.Add(Me.ButtonSaveAsPrintSheetSet)
        Me.GroupBox21.Controls.Add(Me.ManageSheetsConvertPlaceholderButton)
        Me.GroupBox21.Controls.Add(Me.ManageSheetsDeleteButton)
        Me.GroupBox21.Controls.Add(Me.Button15)
        Me.GroupBox21.Location = New System.Drawing.Point(18, 555)
        Me.GroupBox21.Name = "GroupBox21"
        Me.GroupBox21.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.GroupBox21.Size = New System.Drawing.Size(746, 84)
        Me.GroupBox21.TabIndex = 41
        Me.GroupBox21.TabStop = False
        Me.GroupBox21.Text = "For Selected Sheets:"
        '
        'ButtonListSheetRevisionClouds
        '
        Me.ButtonListSheetRevisionClouds.Location = New System.Drawing.Point(493, 16)
        Me.ButtonListSheetRevisionClouds.Name = "ButtonListSheetRevisionClouds"
        Me.ButtonListSheetRevisionClouds.Size = New System.Drawing.Size(245, 27)
        Me.ButtonListSheetRevisionClouds.TabIndex = 48
        Me.ButtonListSheetRevisionClouds.TabStop = False
        Me.ButtonListSheetRevisionClouds.Text = "Revision Cloud Report"
        Me.ButtonListSheetRevisionClouds.UseVisualStyleBackColor = True
        '
        'ButtonSaveAsPrintSheetSet
        '
        Me.ButtonSaveAsPrintSheetSet.Location = New System.Drawing.Point(217, 16)
        Me.ButtonSaveAsPrintSheetSet.Name = "ButtonSaveAsPrintSheetSet"
        Me.ButtonSaveAsPrintSheetSet.Size = New System.Drawing.Size(270, 27)
        Me.ButtonSaveAsPrintSheetSet.TabIndex = 47
        Me.ButtonSaveAsPrintSheetSet.TabStop = False
        Me.ButtonSaveAsPrintSheetSet.Text = "Save As Print Sheet Set..."
        Me.ButtonSaveAsPrintSheetSet.UseVisualStyleBackColor = True
        '
        'ManageSheetsConvertPlaceholderButton
        '
        Me.ManageSheetsConvertPlaceholderButton.Location = New System.Drawing.Point(14, 50)
        Me.ManageSheetsConvertPlaceholderButton.Name = "ManageSheetsConvertPlaceholderButton"
        Me.ManageSheetsConvertPlaceholderButton.Size = New System.Drawing.Size(196, 27)
        Me.ManageSheetsConvertPlaceholderButton.TabIndex = 46
        Me.ManageSheetsConvertPlaceholderButton.TabStop = False
        Me.ManageSheetsConvertPlaceholderButton.Text = "Convert Placeholders"
        Me.ManageSheetsConvertPlaceholderButton.UseVisualStyleBackColor = True
        '
        'ManageSheetsDeleteButton
        '
        Me.ManageSheetsDeleteButton.Location = New System.Drawing.Point(14, 16)
        Me.ManageSheetsDeleteButton.Name = "ManageSheetsDeleteButton"
        Me.ManageSheetsDeleteButton.Size = New System.Drawing.Size(196, 27)
        Me.ManageSheetsDeleteButton.TabIndex = 45
        Me.ManageSheetsDeleteButton.TabStop = False
        Me.ManageSheetsDeleteButton.Text = "Delete"
        Me.ManageSheetsDeleteButton.UseVisualStyleBackColor = True
        '
        'Button15
        '
        Me.Button15.Location = New System.Drawing.Point(217, 50)
        Me.Button15.Name = "Button15"
        Me.Button15.Size = New System.Drawing.Size(270, 27)
        Me.Button15.TabIndex = 44
        Me.Button15.TabStop = False
        Me.Button15.Text = "Button15"
        Me.Button15.Visible = False
        Me.Button15.UseVisualStyleBackColor = True
        '
        'ManageSheetsDiscardButton
        '
        Me.ManageSheetsDiscardButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ManageSheetsDiscardButton.Location = New System.Drawing.Point(1020, 503)
        Me.ManageSheetsDiscardButton.Name = "ManageSheetsDiscardButton"
        Me.ManageSheetsDiscardButton.Size = New System.Drawing.Size(138, 27)
        Me.ManageSheetsDiscardButton.TabIndex = 39
        Me.ManageSheetsDiscardButton.Text = "Discard Changes"
        Me.ManageSheetsDiscardButton.UseVisualStyleBackColor = True
        '
        'ManageSheetsDataGridView
        '
        Me.ManageSheetsDataGridView.AllowUserToAddRows = False
        DataGridViewCellStyle81.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ManageSheetsDataGridView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle81
        Me.ManageSheetsDataGridView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ManageSheetsDataGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.ManageSheetsDataGridView.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ManageSheetsDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ManageSheetsDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn27, Me.DataGridViewTextBoxColumn29, Me.DataGridViewTextBoxColumn28, Me.SheetCollectionColumn, Me.ColumnPlaceholder, Me.AppearsInSheetList, Me.HasRevisionsColumn, Me.ShownRevisionSchedColumn, Me.ColumnCustom})
        Me.ManageSheetsDataGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.ManageSheetsDataGridView.Location = New System.Drawing.Point(18, 52)
        Me.ManageSheetsDataGridView.Name = "ManageSheetsDataGridView"
        Me.ManageSheetsDataGridView.RowHeadersWidth = 25
        Me.ManageSheetsDataGridView.Size = New System.Drawing.Size(1290, 445)
        Me.ManageSheetsDataGridView.TabIndex = 36
        '
        'TabPage7
        '
        Me.TabPage7.Controls.Add(Me.Panel6)
        Me.TabPage7.Controls.Add(Me.CheckBoxConvertPathAndVersion)
        Me.TabPage7.Controls.Add(Me.PresetsFileBrowseButton)
        Me.TabPage7.Controls.Add(Me.CurrentPresetsFileBox)
        Me.TabPage7.Controls.Add(Me.Label22)
        Me.TabPage7.Location = New System.Drawing.Point(204, 4)
        Me.TabPage7.Name = "TabPage7"
        Me.TabPage7.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TabPage7.Size = New System.Drawing.Size(1378, 662)
        Me.TabPage7.TabIndex = 6
        Me.TabPage7.Text = "INSERT VIEWS"
        Me.TabPage7.UseVisualStyleBackColor = True
        '
        'Panel6
        '
        Me.Panel6.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel6.Controls.Add(Me.Panel5)
        Me.Panel6.Controls.Add(Me.Splitter2)
        Me.Panel6.Controls.Add(Me.Panel3)
        Me.Panel6.Location = New System.Drawing.Point(8, 42)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(1362, 614)
        Me.Panel6.TabIndex = 40
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.Panel2)
        Me.Panel5.Controls.Add(Me.Label26)
        Me.Panel5.Controls.Add(Me.Splitter1)
        Me.Panel5.Controls.Add(Me.Panel7)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel5.Location = New System.Drawing.Point(528, 0)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(834, 614)
        Me.Panel5.TabIndex = 2
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.WebBrowser2)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 350)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(834, 264)
        Me.Panel2.TabIndex = 2
        '
        'WebBrowser2
        '
        Me.WebBrowser2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebBrowser2.Location = New System.Drawing.Point(0, 0)
        Me.WebBrowser2.MinimumSize = New System.Drawing.Size(23, 23)
        Me.WebBrowser2.Name = "WebBrowser2"
        Me.WebBrowser2.Size = New System.Drawing.Size(834, 264)
        Me.WebBrowser2.TabIndex = 0
        '
        'Label26
        '
        Me.Label26.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label26.Location = New System.Drawing.Point(0, 330)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(834, 20)
        Me.Label26.TabIndex = 3
        Me.Label26.Text = "Preview:"
        '
        'Splitter1
        '
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter1.Location = New System.Drawing.Point(0, 326)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(834, 4)
        Me.Splitter1.TabIndex = 1
        Me.Splitter1.TabStop = False
        '
        'Panel7
        '
        Me.Panel7.Controls.Add(Me.Panel4)
        Me.Panel7.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel7.Location = New System.Drawing.Point(0, 0)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(834, 326)
        Me.Panel7.TabIndex = 0
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.MissingFileLabel)
        Me.Panel4.Controls.Add(Me.DataGridViewInsertViewsSelected)
        Me.Panel4.Controls.Add(Me.SavePresetButton)
        Me.Panel4.Controls.Add(Me.CheckBoxShowPreviews)
        Me.Panel4.Controls.Add(Me.ApplySelectedParametersButton)
        Me.Panel4.Controls.Add(Me.Label23)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel4.Location = New System.Drawing.Point(0, 0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(834, 326)
        Me.Panel4.TabIndex = 0
        '
        'MissingFileLabel
        '
        Me.MissingFileLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.MissingFileLabel.ForeColor = System.Drawing.Color.Red
        Me.MissingFileLabel.AutoSize = True
        Me.MissingFileLabel.Location = New System.Drawing.Point(14, 302)
        Me.MissingFileLabel.Name = "MissingFileLabel"
        Me.MissingFileLabel.Size = New System.Drawing.Size(330, 15)
        Me.MissingFileLabel.TabIndex = 6
        Me.MissingFileLabel.Text = "Models shown in red could not be found or opened."
        Me.MissingFileLabel.Visible = False
        '
        'DataGridViewInsertViewsSelected
        '
        Me.DataGridViewInsertViewsSelected.AllowUserToAddRows = False
        DataGridViewCellStyle82.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.DataGridViewInsertViewsSelected.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle82
        Me.DataGridViewInsertViewsSelected.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridViewInsertViewsSelected.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.DataGridViewInsertViewsSelected.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.DataGridViewInsertViewsSelected.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewInsertViewsSelected.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn11, Me.DataGridViewTextBoxColumn12, Me.DataGridViewTextBoxColumn15})
        Me.DataGridViewInsertViewsSelected.Location = New System.Drawing.Point(14, 26)
        Me.DataGridViewInsertViewsSelected.Name = "DataGridViewInsertViewsSelected"
        Me.DataGridViewInsertViewsSelected.ReadOnly = True
        Me.DataGridViewInsertViewsSelected.RowHeadersVisible = False
        Me.DataGridViewInsertViewsSelected.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridViewInsertViewsSelected.RowHeadersWidth = 25
        Me.DataGridViewInsertViewsSelected.Size = New System.Drawing.Size(806, 266)
        Me.DataGridViewInsertViewsSelected.TabIndex = 1
        '
        'DataGridViewTextBoxColumn11
        '
        Me.DataGridViewTextBoxColumn11.HeaderText = "View Name"
        Me.DataGridViewTextBoxColumn11.Name = "DataGridViewTextBoxColumn11"
        Me.DataGridViewTextBoxColumn11.ReadOnly = True
        '
        'DataGridViewTextBoxColumn12
        '
        Me.DataGridViewTextBoxColumn12.HeaderText = "View Type"
        Me.DataGridViewTextBoxColumn12.Name = "DataGridViewTextBoxColumn12"
        Me.DataGridViewTextBoxColumn12.ReadOnly = True
        '
        'DataGridViewTextBoxColumn15
        '
        Me.DataGridViewTextBoxColumn15.HeaderText = "Model Path"
        Me.DataGridViewTextBoxColumn15.Name = "DataGridViewTextBoxColumn15"
        Me.DataGridViewTextBoxColumn15.ReadOnly = True
        '
        'SavePresetButton
        '
        Me.SavePresetButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SavePresetButton.Location = New System.Drawing.Point(500, 297)
        Me.SavePresetButton.Name = "SavePresetButton"
        Me.SavePresetButton.Size = New System.Drawing.Size(140, 27)
        Me.SavePresetButton.TabIndex = 4
        Me.SavePresetButton.Text = "Save As Preset..."
        Me.SavePresetButton.UseVisualStyleBackColor = True
        '
        'CheckBoxShowPreviews
        '
        Me.CheckBoxShowPreviews.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CheckBoxShowPreviews.AutoSize = True
        Me.CheckBoxShowPreviews.Location = New System.Drawing.Point(360, 301)
        Me.CheckBoxShowPreviews.Name = "CheckBoxShowPreviews"
        Me.CheckBoxShowPreviews.Size = New System.Drawing.Size(104, 19)
        Me.CheckBoxShowPreviews.TabIndex = 5
        Me.CheckBoxShowPreviews.Text = "Show Previews"
        Me.CheckBoxShowPreviews.UseVisualStyleBackColor = True
        '
        'ApplySelectedParametersButton
        '
        Me.ApplySelectedParametersButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ApplySelectedParametersButton.Location = New System.Drawing.Point(648, 297)
        Me.ApplySelectedParametersButton.Name = "ApplySelectedParametersButton"
        Me.ApplySelectedParametersButton.Size = New System.Drawing.Size(172, 27)
        Me.ApplySelectedParametersButton.TabIndex = 3
        Me.ApplySelectedParametersButton.Text = "Insert Into This Model"
        Me.ApplySelectedParametersButton.UseVisualStyleBackColor = True
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(11, 6)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(197, 15)
        Me.Label23.TabIndex = 0
        Me.Label23.Text = "Views, sheets and groups to insert:"
        '
        'Splitter2
        '
        Me.Splitter2.Location = New System.Drawing.Point(524, 0)
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(4, 614)
        Me.Splitter2.TabIndex = 1
        Me.Splitter2.TabStop = False
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.DeletePresetButton)
        Me.Panel3.Controls.Add(Me.ListBoxInsertViewsPresets)
        Me.Panel3.Controls.Add(Me.RenameButton)
        Me.Panel3.Controls.Add(Me.Label21)
        Me.Panel3.Controls.Add(Me.GroupBox7)
        Me.Panel3.Controls.Add(Me.Label20)
        Me.Panel3.Controls.Add(Me.DeleteFromSourceButton)
        Me.Panel3.Controls.Add(Me.RemoveFromListButton)
        Me.Panel3.Controls.Add(Me.DataGridInsertViewList)
        Me.Panel3.Controls.Add(Me.ClearSelectedSPListBox)
        Me.Panel3.Controls.Add(Me.InsertViewsSearchBox)
        Me.Panel3.Controls.Add(Me.AddToListButton)
        Me.Panel3.Controls.Add(Me.Label18)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(524, 614)
        Me.Panel3.TabIndex = 0
        '
        'DeletePresetButton
        '
        Me.DeletePresetButton.Location = New System.Drawing.Point(168, 146)
        Me.DeletePresetButton.Name = "DeletePresetButton"
        Me.DeletePresetButton.Size = New System.Drawing.Size(70, 27)
        Me.DeletePresetButton.TabIndex = 12
        Me.DeletePresetButton.Text = "Delete"
        Me.DeletePresetButton.UseVisualStyleBackColor = True
        '
        'ListBoxInsertViewsPresets
        '
        Me.ListBoxInsertViewsPresets.FormattingEnabled = True
        Me.ListBoxInsertViewsPresets.ItemHeight = 15
        Me.ListBoxInsertViewsPresets.Location = New System.Drawing.Point(14, 96)
        Me.ListBoxInsertViewsPresets.Name = "ListBoxInsertViewsPresets"
        Me.ListBoxInsertViewsPresets.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.ListBoxInsertViewsPresets.Size = New System.Drawing.Size(224, 49)
        Me.ListBoxInsertViewsPresets.TabIndex = 11
        '
        'RenameButton
        '
        Me.RenameButton.Location = New System.Drawing.Point(90, 146)
        Me.RenameButton.Name = "RenameButton"
        Me.RenameButton.Size = New System.Drawing.Size(72, 27)
        Me.RenameButton.TabIndex = 13
        Me.RenameButton.Text = "Rename"
        Me.RenameButton.UseVisualStyleBackColor = True
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(11, 78)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(47, 15)
        Me.Label21.TabIndex = 10
        Me.Label21.Text = "Presets:"
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.ButtonSelectRVTFile)
        Me.GroupBox7.Controls.Add(Me.TextBoxRVTFilePath)
        Me.GroupBox7.Controls.Add(Me.RadioButtonRVTFile)
        Me.GroupBox7.Controls.Add(Me.RadioButtonPresets)
        Me.GroupBox7.Location = New System.Drawing.Point(14, 6)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.GroupBox7.Size = New System.Drawing.Size(496, 66)
        Me.GroupBox7.TabIndex = 9
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Source"
        '
        'ButtonSelectRVTFile
        '
        Me.ButtonSelectRVTFile.Location = New System.Drawing.Point(400, 36)
        Me.ButtonSelectRVTFile.Name = "ButtonSelectRVTFile"
        Me.ButtonSelectRVTFile.Size = New System.Drawing.Size(88, 25)
        Me.ButtonSelectRVTFile.TabIndex = 3
        Me.ButtonSelectRVTFile.Text = "Browse..."
        Me.ButtonSelectRVTFile.Visible = False
        Me.ButtonSelectRVTFile.UseVisualStyleBackColor = True
        '
        'TextBoxRVTFilePath
        '
        Me.TextBoxRVTFilePath.Location = New System.Drawing.Point(104, 37)
        Me.TextBoxRVTFilePath.Name = "TextBoxRVTFilePath"
        Me.TextBoxRVTFilePath.Size = New System.Drawing.Size(288, 23)
        Me.TextBoxRVTFilePath.TabIndex = 2
        Me.TextBoxRVTFilePath.Visible = False
        '
        'RadioButtonRVTFile
        '
        Me.RadioButtonRVTFile.AutoSize = True
        Me.RadioButtonRVTFile.Location = New System.Drawing.Point(10, 38)
        Me.RadioButtonRVTFile.Name = "RadioButtonRVTFile"
        Me.RadioButtonRVTFile.Size = New System.Drawing.Size(75, 19)
        Me.RadioButtonRVTFile.TabIndex = 1
        Me.RadioButtonRVTFile.Text = "Model file"
        Me.RadioButtonRVTFile.UseVisualStyleBackColor = True
        '
        'RadioButtonPresets
        '
        Me.RadioButtonPresets.Checked = True
        Me.RadioButtonPresets.AutoSize = True
        Me.RadioButtonPresets.Location = New System.Drawing.Point(10, 16)
        Me.RadioButtonPresets.Name = "RadioButtonPresets"
        Me.RadioButtonPresets.Size = New System.Drawing.Size(62, 19)
        Me.RadioButtonPresets.TabIndex = 0
        Me.RadioButtonPresets.TabStop = True
        Me.RadioButtonPresets.Text = "Presets"
        Me.RadioButtonPresets.UseVisualStyleBackColor = True
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(252, 78)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(246, 15)
        Me.Label20.TabIndex = 14
        Me.Label20.Text = "Double-click or 'Add' to pick items to insert."
        '
        'DeleteFromSourceButton
        '
        Me.DeleteFromSourceButton.Location = New System.Drawing.Point(14, 146)
        Me.DeleteFromSourceButton.Name = "DeleteFromSourceButton"
        Me.DeleteFromSourceButton.Size = New System.Drawing.Size(70, 27)
        Me.DeleteFromSourceButton.TabIndex = 15
        Me.DeleteFromSourceButton.Text = "Remove"
        Me.ToolTip1.SetToolTip(Me.DeleteFromSourceButton, "Removes the selected items from the selected preset.")
        Me.DeleteFromSourceButton.UseVisualStyleBackColor = True
        '
        'RemoveFromListButton
        '
        Me.RemoveFromListButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.RemoveFromListButton.Location = New System.Drawing.Point(272, 578)
        Me.RemoveFromListButton.Name = "RemoveFromListButton"
        Me.RemoveFromListButton.Size = New System.Drawing.Size(118, 27)
        Me.RemoveFromListButton.TabIndex = 8
        Me.RemoveFromListButton.Text = "Remove Selected"
        Me.RemoveFromListButton.UseVisualStyleBackColor = True
        '
        'DataGridInsertViewList
        '
        Me.DataGridInsertViewList.AllowUserToAddRows = False
        DataGridViewCellStyle83.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.DataGridInsertViewList.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle83
        Me.DataGridInsertViewList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridInsertViewList.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.DataGridInsertViewList.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.DataGridInsertViewList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridInsertViewList.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DGV1ViewName, Me.DGV1ViewType, Me.DGV1RVTFilePath})
        Me.DataGridInsertViewList.Location = New System.Drawing.Point(14, 210)
        Me.DataGridInsertViewList.Name = "DataGridInsertViewList"
        Me.DataGridInsertViewList.ReadOnly = True
        Me.DataGridInsertViewList.RowHeadersVisible = False
        Me.DataGridInsertViewList.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridInsertViewList.RowHeadersWidth = 25
        Me.DataGridInsertViewList.Size = New System.Drawing.Size(496, 362)
        Me.DataGridInsertViewList.TabIndex = 5
        '
        'DGV1ViewName
        '
        Me.DGV1ViewName.HeaderText = "View Name"
        Me.DGV1ViewName.Name = "DGV1ViewName"
        Me.DGV1ViewName.ReadOnly = True
        '
        'DGV1ViewType
        '
        Me.DGV1ViewType.HeaderText = "View Type"
        Me.DGV1ViewType.Name = "DGV1ViewType"
        Me.DGV1ViewType.ReadOnly = True
        '
        'DGV1RVTFilePath
        '
        Me.DGV1RVTFilePath.HeaderText = "Model Path"
        Me.DGV1RVTFilePath.Name = "DGV1RVTFilePath"
        Me.DGV1RVTFilePath.ReadOnly = True
        '
        'ClearSelectedSPListBox
        '
        Me.ClearSelectedSPListBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ClearSelectedSPListBox.Location = New System.Drawing.Point(396, 578)
        Me.ClearSelectedSPListBox.Name = "ClearSelectedSPListBox"
        Me.ClearSelectedSPListBox.Size = New System.Drawing.Size(114, 27)
        Me.ClearSelectedSPListBox.TabIndex = 7
        Me.ClearSelectedSPListBox.Text = "Clear Picked"
        Me.ClearSelectedSPListBox.UseVisualStyleBackColor = True
        '
        'InsertViewsSearchBox
        '
        Me.InsertViewsSearchBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.InsertViewsSearchBox.Location = New System.Drawing.Point(66, 180)
        Me.InsertViewsSearchBox.Name = "InsertViewsSearchBox"
        Me.InsertViewsSearchBox.Size = New System.Drawing.Size(444, 23)
        Me.InsertViewsSearchBox.TabIndex = 4
        '
        'AddToListButton
        '
        Me.AddToListButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.AddToListButton.Location = New System.Drawing.Point(14, 578)
        Me.AddToListButton.Name = "AddToListButton"
        Me.AddToListButton.Size = New System.Drawing.Size(118, 27)
        Me.AddToListButton.TabIndex = 6
        Me.AddToListButton.Text = "Add >>"
        Me.AddToListButton.UseVisualStyleBackColor = True
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(11, 184)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(45, 15)
        Me.Label18.TabIndex = 3
        Me.Label18.Text = "Search:"
        '
        'CheckBoxConvertPathAndVersion
        '
        Me.CheckBoxConvertPathAndVersion.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CheckBoxConvertPathAndVersion.AutoSize = True
        Me.CheckBoxConvertPathAndVersion.Location = New System.Drawing.Point(1060, 13)
        Me.CheckBoxConvertPathAndVersion.Name = "CheckBoxConvertPathAndVersion"
        Me.CheckBoxConvertPathAndVersion.Size = New System.Drawing.Size(238, 19)
        Me.CheckBoxConvertPathAndVersion.TabIndex = 3
        Me.CheckBoxConvertPathAndVersion.Text = "Use closest network path and version"
        Me.CheckBoxConvertPathAndVersion.UseVisualStyleBackColor = True
        '
        'PresetsFileBrowseButton
        '
        Me.PresetsFileBrowseButton.Location = New System.Drawing.Point(960, 9)
        Me.PresetsFileBrowseButton.Name = "PresetsFileBrowseButton"
        Me.PresetsFileBrowseButton.Size = New System.Drawing.Size(88, 27)
        Me.PresetsFileBrowseButton.TabIndex = 2
        Me.PresetsFileBrowseButton.Text = "Browse..."
        Me.PresetsFileBrowseButton.UseVisualStyleBackColor = True
        '
        'CurrentPresetsFileBox
        '
        Me.CurrentPresetsFileBox.FormattingEnabled = True
        Me.CurrentPresetsFileBox.Location = New System.Drawing.Point(110, 11)
        Me.CurrentPresetsFileBox.Name = "CurrentPresetsFileBox"
        Me.CurrentPresetsFileBox.Size = New System.Drawing.Size(842, 23)
        Me.CurrentPresetsFileBox.TabIndex = 1
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(11, 15)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(70, 15)
        Me.Label22.TabIndex = 0
        Me.Label22.Text = "Presets file:"
        '
        'TabPage8
        '
        Me.TabPage8.Controls.Add(Me.GroupBox9)
        Me.TabPage8.Controls.Add(Me.GroupBox10)
        Me.TabPage8.Location = New System.Drawing.Point(204, 4)
        Me.TabPage8.Name = "TabPage8"
        Me.TabPage8.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TabPage8.Size = New System.Drawing.Size(1378, 662)
        Me.TabPage8.TabIndex = 7
        Me.TabPage8.Text = "WORKSETS"
        Me.TabPage8.UseVisualStyleBackColor = True
        '
        'GroupBox9
        '
        Me.GroupBox9.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox9.Controls.Add(Me.WorksetsEditInExcelButton)
        Me.GroupBox9.Controls.Add(Me.WorksetsReloadFromExcelButton)
        Me.GroupBox9.Controls.Add(Me.WorksetsApplyChangesButton)
        Me.GroupBox9.Controls.Add(Me.WorksetsDiscardButton)
        Me.GroupBox9.Controls.Add(Me.WorksetsDataGridView)
        Me.GroupBox9.Location = New System.Drawing.Point(23, 7)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.GroupBox9.Size = New System.Drawing.Size(774, 648)
        Me.GroupBox9.TabIndex = 0
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Text = "Worksets (Make edits then click 'Apply Changes')"
        '
        'GroupBox10
        '
        Me.GroupBox10.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox10.Controls.Add(Me.WorksetsAppendLinkButton)
        Me.GroupBox10.Controls.Add(Me.WorksetsLinkDataGridView)
        Me.GroupBox10.Location = New System.Drawing.Point(805, 7)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.GroupBox10.Size = New System.Drawing.Size(400, 648)
        Me.GroupBox10.TabIndex = 1
        Me.GroupBox10.TabStop = False
        Me.GroupBox10.Text = "Worksets in the Linked Model"
        '
        'WorksetsAppendLinkButton
        '
        Me.WorksetsAppendLinkButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.WorksetsAppendLinkButton.Location = New System.Drawing.Point(18, 612)
        Me.WorksetsAppendLinkButton.Name = "WorksetsAppendLinkButton"
        Me.WorksetsAppendLinkButton.Size = New System.Drawing.Size(200, 27)
        Me.WorksetsAppendLinkButton.TabIndex = 1
        Me.WorksetsAppendLinkButton.Text = "Append Selected to List"
        Me.WorksetsAppendLinkButton.UseVisualStyleBackColor = True
        '
        'WorksetsLinkDataGridView
        '
        Me.WorksetsLinkDataGridView.AllowUserToAddRows = False
        DataGridViewCellStyle84.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.WorksetsLinkDataGridView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle84
        Me.WorksetsLinkDataGridView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.WorksetsLinkDataGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.WorksetsLinkDataGridView.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.WorksetsLinkDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.WorksetsLinkDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn23})
        Me.WorksetsLinkDataGridView.Location = New System.Drawing.Point(18, 22)
        Me.WorksetsLinkDataGridView.Name = "WorksetsLinkDataGridView"
        Me.WorksetsLinkDataGridView.ReadOnly = True
        Me.WorksetsLinkDataGridView.RowHeadersVisible = False
        Me.WorksetsLinkDataGridView.RowHeadersWidth = 25
        Me.WorksetsLinkDataGridView.Size = New System.Drawing.Size(364, 583)
        Me.WorksetsLinkDataGridView.TabIndex = 0
        Me.DataGridViewTextBoxColumn23.HeaderText = "Linked Workset Name"
        Me.DataGridViewTextBoxColumn23.Name = "DataGridViewTextBoxColumn23"
        Me.DataGridViewTextBoxColumn23.ReadOnly = True
    End Sub
End Class
