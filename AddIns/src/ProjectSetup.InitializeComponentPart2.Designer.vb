Partial Class ProjectSetup
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart2()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.NewName.Name = "NewName"
        Me.NewName.Width = 91
        Me.CreateNewScopeBoxButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CreateNewScopeBoxButton.Location = New System.Drawing.Point(20, 234)
        Me.CreateNewScopeBoxButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.CreateNewScopeBoxButton.Name = "CreateNewScopeBoxButton"
        Me.CreateNewScopeBoxButton.Size = New System.Drawing.Size(232, 27)
        Me.CreateNewScopeBoxButton.TabIndex = 5
        Me.CreateNewScopeBoxButton.Text = "Create New: Pick Points"
        Me.CreateNewScopeBoxButton.UseVisualStyleBackColor = True
        Me.CopyScopeBoxesButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CopyScopeBoxesButton.Location = New System.Drawing.Point(208, 193)
        Me.CopyScopeBoxesButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.CopyScopeBoxesButton.Name = "CopyScopeBoxesButton"
        Me.CopyScopeBoxesButton.Size = New System.Drawing.Size(89, 27)
        Me.CopyScopeBoxesButton.TabIndex = 4
        Me.CopyScopeBoxesButton.Text = "Copy ->"
        Me.CopyScopeBoxesButton.UseVisualStyleBackColor = True
        Me.NoneScopeBoxesButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.NoneScopeBoxesButton.Location = New System.Drawing.Point(90, 194)
        Me.NoneScopeBoxesButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.NoneScopeBoxesButton.Name = "NoneScopeBoxesButton"
        Me.NoneScopeBoxesButton.Size = New System.Drawing.Size(69, 27)
        Me.NoneScopeBoxesButton.TabIndex = 3
        Me.NoneScopeBoxesButton.Text = "None"
        Me.NoneScopeBoxesButton.UseVisualStyleBackColor = True
        Me.AllScopeBoxesButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.AllScopeBoxesButton.Location = New System.Drawing.Point(19, 193)
        Me.AllScopeBoxesButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.AllScopeBoxesButton.Name = "AllScopeBoxesButton"
        Me.AllScopeBoxesButton.Size = New System.Drawing.Size(64, 27)
        Me.AllScopeBoxesButton.TabIndex = 2
        Me.AllScopeBoxesButton.Text = "All"
        Me.AllScopeBoxesButton.UseVisualStyleBackColor = True
        Me.ScopeBoxesInLinkCheckedListBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ScopeBoxesInLinkCheckedListBox.CheckOnClick = True
        Me.ScopeBoxesInLinkCheckedListBox.FormattingEnabled = True
        Me.ScopeBoxesInLinkCheckedListBox.Location = New System.Drawing.Point(19, 44)
        Me.ScopeBoxesInLinkCheckedListBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ScopeBoxesInLinkCheckedListBox.Name = "ScopeBoxesInLinkCheckedListBox"
        Me.ScopeBoxesInLinkCheckedListBox.Size = New System.Drawing.Size(207, 130)
        Me.ScopeBoxesInLinkCheckedListBox.Sorted = True
        Me.ScopeBoxesInLinkCheckedListBox.TabIndex = 1
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(357, 25)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(100, 15)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "In Current Model:"
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(15, 25)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(45, 15)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "In Link:"
        Me.GroupBox1.Controls.Add(Me.BatchCopyFromLinkedButton)
        Me.GroupBox1.Controls.Add(Me.LinkedItemsCheckedListBox)
        Me.GroupBox1.Location = New System.Drawing.Point(48, 72)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.GroupBox1.Size = New System.Drawing.Size(226, 303)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Copy from Linked Model"
        Me.BatchCopyFromLinkedButton.Location = New System.Drawing.Point(149, 217)
        Me.BatchCopyFromLinkedButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.BatchCopyFromLinkedButton.Name = "BatchCopyFromLinkedButton"
        Me.BatchCopyFromLinkedButton.Size = New System.Drawing.Size(55, 27)
        Me.BatchCopyFromLinkedButton.TabIndex = 1
        Me.BatchCopyFromLinkedButton.Text = "Copy"
        Me.BatchCopyFromLinkedButton.UseVisualStyleBackColor = True
        Me.LinkedItemsCheckedListBox.CheckOnClick = True
        Me.LinkedItemsCheckedListBox.FormattingEnabled = True
        Me.LinkedItemsCheckedListBox.Items.AddRange(New Object() {"Title Blocks In Use", "Match Lines", "True North"})
        Me.LinkedItemsCheckedListBox.Location = New System.Drawing.Point(19, 32)
        Me.LinkedItemsCheckedListBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.LinkedItemsCheckedListBox.Name = "LinkedItemsCheckedListBox"
        Me.LinkedItemsCheckedListBox.Size = New System.Drawing.Size(185, 166)
        Me.LinkedItemsCheckedListBox.TabIndex = 0
        Me.IsRoomBoundingComboBox.FormattingEnabled = True
        Me.IsRoomBoundingComboBox.Items.AddRange(New Object() {"True", "False"})
        Me.IsRoomBoundingComboBox.Location = New System.Drawing.Point(364, 31)
        Me.IsRoomBoundingComboBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.IsRoomBoundingComboBox.Name = "IsRoomBoundingComboBox"
        Me.IsRoomBoundingComboBox.Size = New System.Drawing.Size(140, 23)
        Me.IsRoomBoundingComboBox.TabIndex = 3
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(360, 9)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(108, 15)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Is Room Bounding:"
        Me.LinkedModelComboBox.DropDownWidth = 500
        Me.LinkedModelComboBox.FormattingEnabled = True
        Me.LinkedModelComboBox.Location = New System.Drawing.Point(44, 31)
        Me.LinkedModelComboBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.LinkedModelComboBox.Name = "LinkedModelComboBox"
        Me.LinkedModelComboBox.Size = New System.Drawing.Size(299, 23)
        Me.LinkedModelComboBox.Sorted = True
        Me.LinkedModelComboBox.TabIndex = 0
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(44, 9)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(118, 15)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Source Linked Model"
        Me.TabPage2.Controls.Add(Me.ShowLinkedSheetsCheckBox)
        Me.TabPage2.Controls.Add(Me.GroupBox14)
        Me.TabPage2.Controls.Add(Me.LevelMapperGroupBox)
        Me.TabPage2.Controls.Add(Me.LinkedSheetsGroupBox)
        Me.TabPage2.Controls.Add(Me.GroupBox8)
        Me.TabPage2.Controls.Add(Me.SheetsPerProjectGroupBox)
        Me.TabPage2.Location = New System.Drawing.Point(204, 4)
        Me.TabPage2.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TabPage2.Size = New System.Drawing.Size(1378, 662)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "CREATE SHEETS"
        Me.TabPage2.UseVisualStyleBackColor = True
        Me.ShowLinkedSheetsCheckBox.Location = New System.Drawing.Point(407, 376)
        Me.ShowLinkedSheetsCheckBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ShowLinkedSheetsCheckBox.Name = "ShowLinkedSheetsCheckBox"
        Me.ShowLinkedSheetsCheckBox.Size = New System.Drawing.Size(411, 20)
        Me.ShowLinkedSheetsCheckBox.TabIndex = 38
        Me.ShowLinkedSheetsCheckBox.Text = "Show Sheets of Linked Model (Selected in Setup Tab)"
        Me.ShowLinkedSheetsCheckBox.UseVisualStyleBackColor = True
        Me.GroupBox14.Controls.Add(Me.BuildSheetListRadioButton)
        Me.GroupBox14.Controls.Add(Me.InputSheetListRadioButton)
        Me.GroupBox14.Controls.Add(Me.ResetButton)
        Me.GroupBox14.Controls.Add(Me.BaseTemplateLabel)
        Me.GroupBox14.Controls.Add(Me.BrowseButton)
        Me.GroupBox14.Controls.Add(Me.SelectedTemplateTextBox)
        Me.GroupBox14.Location = New System.Drawing.Point(24, 12)
        Me.GroupBox14.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.GroupBox14.Name = "GroupBox14"
        Me.GroupBox14.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.GroupBox14.Size = New System.Drawing.Size(782, 72)
        Me.GroupBox14.TabIndex = 37
        Me.GroupBox14.TabStop = False
        Me.GroupBox14.Text = "Input Method"
        Me.BuildSheetListRadioButton.AutoSize = True
        Me.BuildSheetListRadioButton.Location = New System.Drawing.Point(30, 39)
        Me.BuildSheetListRadioButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.BuildSheetListRadioButton.Name = "BuildSheetListRadioButton"
        Me.BuildSheetListRadioButton.Size = New System.Drawing.Size(199, 19)
        Me.BuildSheetListRadioButton.TabIndex = 1
        Me.BuildSheetListRadioButton.Text = "Build list using rules or templates"
        Me.BuildSheetListRadioButton.UseVisualStyleBackColor = True
        Me.InputSheetListRadioButton.AutoSize = True
        Me.InputSheetListRadioButton.Checked = True
        Me.InputSheetListRadioButton.Location = New System.Drawing.Point(30, 18)
        Me.InputSheetListRadioButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.InputSheetListRadioButton.Name = "InputSheetListRadioButton"
        Me.InputSheetListRadioButton.Size = New System.Drawing.Size(158, 19)
        Me.InputSheetListRadioButton.TabIndex = 0
        Me.InputSheetListRadioButton.TabStop = True
        Me.InputSheetListRadioButton.Text = "Let me type or import list"
        Me.InputSheetListRadioButton.UseVisualStyleBackColor = True
        Me.ResetButton.Enabled = False
        Me.ResetButton.Location = New System.Drawing.Point(331, 39)
        Me.ResetButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ResetButton.Name = "ResetButton"
        Me.ResetButton.Size = New System.Drawing.Size(349, 27)
        Me.ResetButton.TabIndex = 22
        Me.ResetButton.Text = "Reset to Preset MEP Template"
        Me.ResetButton.UseVisualStyleBackColor = True
        Me.BaseTemplateLabel.AutoSize = True
        Me.BaseTemplateLabel.Enabled = False
        Me.BaseTemplateLabel.Location = New System.Drawing.Point(306, 15)
        Me.BaseTemplateLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BaseTemplateLabel.Name = "BaseTemplateLabel"
        Me.BaseTemplateLabel.Size = New System.Drawing.Size(86, 15)
        Me.BaseTemplateLabel.TabIndex = 33
        Me.BaseTemplateLabel.Text = "Base Template:"
        Me.BrowseButton.Enabled = False
        Me.BrowseButton.Location = New System.Drawing.Point(687, 39)
        Me.BrowseButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.BrowseButton.Name = "BrowseButton"
        Me.BrowseButton.Size = New System.Drawing.Size(88, 27)
        Me.BrowseButton.TabIndex = 21
        Me.BrowseButton.Text = "Browse"
        Me.BrowseButton.UseVisualStyleBackColor = True
        Me.SelectedTemplateTextBox.Enabled = False
        Me.SelectedTemplateTextBox.FormattingEnabled = True
        Me.SelectedTemplateTextBox.Location = New System.Drawing.Point(419, 12)
        Me.SelectedTemplateTextBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.SelectedTemplateTextBox.Name = "SelectedTemplateTextBox"
        Me.SelectedTemplateTextBox.Size = New System.Drawing.Size(355, 23)
        Me.SelectedTemplateTextBox.TabIndex = 25
        Me.LevelMapperGroupBox.Controls.Add(Me.LevelNameToComeAfterCheckBox)
        Me.LevelMapperGroupBox.Controls.Add(Me.ResetLevelsButton)
        Me.LevelMapperGroupBox.Controls.Add(Me.LevelDataGrid)
        Me.LevelMapperGroupBox.Controls.Add(Me.Label5)
        Me.LevelMapperGroupBox.Location = New System.Drawing.Point(407, 84)
        Me.LevelMapperGroupBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.LevelMapperGroupBox.Name = "LevelMapperGroupBox"
        Me.LevelMapperGroupBox.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.LevelMapperGroupBox.Size = New System.Drawing.Size(399, 285)
        Me.LevelMapperGroupBox.TabIndex = 36
        Me.LevelMapperGroupBox.TabStop = False
        Me.LevelMapperGroupBox.Text = "Level Names Mapper used for Templates"
        Me.LevelNameToComeAfterCheckBox.AutoSize = True
        Me.LevelNameToComeAfterCheckBox.Location = New System.Drawing.Point(21, 257)
        Me.LevelNameToComeAfterCheckBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.LevelNameToComeAfterCheckBox.Name = "LevelNameToComeAfterCheckBox"
        Me.LevelNameToComeAfterCheckBox.Size = New System.Drawing.Size(253, 19)
        Me.LevelNameToComeAfterCheckBox.TabIndex = 26
        Me.LevelNameToComeAfterCheckBox.Text = "Append Level To End of Sheet/View Names"
        Me.LevelNameToComeAfterCheckBox.UseVisualStyleBackColor = True
        Me.ResetLevelsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ResetLevelsButton.Location = New System.Drawing.Point(304, 16)
        Me.ResetLevelsButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ResetLevelsButton.Name = "ResetLevelsButton"
        Me.ResetLevelsButton.Size = New System.Drawing.Size(88, 27)
        Me.ResetLevelsButton.TabIndex = 24
        Me.ResetLevelsButton.Text = "Reset"
        Me.ResetLevelsButton.UseVisualStyleBackColor = True
        Me.LevelDataGrid.AllowUserToAddRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.LevelDataGrid.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.LevelDataGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LevelDataGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.LevelDataGrid.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.LevelDataGrid.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.LevelDataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.LevelDataGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.LevelName, Me.LevelID})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.LevelDataGrid.DefaultCellStyle = DataGridViewCellStyle2
        Me.LevelDataGrid.Location = New System.Drawing.Point(21, 50)
        Me.LevelDataGrid.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.LevelDataGrid.Name = "LevelDataGrid"
        Me.LevelDataGrid.RowHeadersWidth = 25
        Me.LevelDataGrid.Size = New System.Drawing.Size(371, 201)
        Me.LevelDataGrid.TabIndex = 18
        Me.LevelName.HeaderText = "Level Name"
        Me.LevelName.Name = "LevelName"
        Me.LevelName.ReadOnly = True
        Me.LevelName.Width = 94
        Me.LevelID.HeaderText = "Level ID"
        Me.LevelID.Name = "LevelID"
        Me.LevelID.Width = 73
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(18, 31)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(239, 15)
        Me.Label5.TabIndex = 25
        Me.Label5.Text = "Used in place of '#' in typical sheet numbers"
        Me.LinkedSheetsGroupBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LinkedSheetsGroupBox.BackColor = System.Drawing.Color.WhiteSmoke
        Me.LinkedSheetsGroupBox.Controls.Add(Me.AppendLinkedSheetsButton)
        Me.LinkedSheetsGroupBox.Controls.Add(Me.LinkedModelSheetsDataGridView)
        Me.LinkedSheetsGroupBox.Location = New System.Drawing.Point(407, 400)
        Me.LinkedSheetsGroupBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.LinkedSheetsGroupBox.Name = "LinkedSheetsGroupBox"
        Me.LinkedSheetsGroupBox.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.LinkedSheetsGroupBox.Size = New System.Drawing.Size(399, 254)
        Me.LinkedSheetsGroupBox.TabIndex = 35
        Me.LinkedSheetsGroupBox.TabStop = False
        Me.LinkedSheetsGroupBox.Text = "Linked Model Sheets (Select Link in Project Setup Tab)"
        Me.LinkedSheetsGroupBox.Visible = False
        Me.AppendLinkedSheetsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AppendLinkedSheetsButton.Location = New System.Drawing.Point(140, 220)
        Me.AppendLinkedSheetsButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.AppendLinkedSheetsButton.Name = "AppendLinkedSheetsButton"
        Me.AppendLinkedSheetsButton.Size = New System.Drawing.Size(252, 27)
        Me.AppendLinkedSheetsButton.TabIndex = 35
        Me.AppendLinkedSheetsButton.Text = "Append Selected to Sheet List ->"
        Me.AppendLinkedSheetsButton.UseVisualStyleBackColor = True
        Me.LinkedModelSheetsDataGridView.AllowUserToAddRows = False
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.LinkedModelSheetsDataGridView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle3
        Me.LinkedModelSheetsDataGridView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LinkedModelSheetsDataGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.LinkedModelSheetsDataGridView.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.LinkedModelSheetsDataGridView.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.LinkedModelSheetsDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.LinkedModelSheetsDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn4, Me.DataGridViewTextBoxColumn5})
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.LinkedModelSheetsDataGridView.DefaultCellStyle = DataGridViewCellStyle4
        Me.LinkedModelSheetsDataGridView.Location = New System.Drawing.Point(21, 35)
        Me.LinkedModelSheetsDataGridView.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.LinkedModelSheetsDataGridView.Name = "LinkedModelSheetsDataGridView"
        Me.LinkedModelSheetsDataGridView.RowHeadersWidth = 25
        Me.LinkedModelSheetsDataGridView.Size = New System.Drawing.Size(371, 179)
        Me.LinkedModelSheetsDataGridView.TabIndex = 34
        Me.DataGridViewTextBoxColumn4.HeaderText = "Number"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.Width = 76
        Me.DataGridViewTextBoxColumn5.HeaderText = "Name"
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.Width = 64
        Me.GroupBox8.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox8.BackColor = System.Drawing.Color.AliceBlue
        Me.GroupBox8.Controls.Add(Me.PlaceHoldersOnlyCheckBox)
        Me.GroupBox8.Controls.Add(Me.CreateViewsSheetsButton)
        Me.GroupBox8.Controls.Add(Me.TitleBlockComboBox)
        Me.GroupBox8.Controls.Add(Me.TitleblockLabel)
        Me.GroupBox8.Controls.Add(Me.EditListsButton)
        Me.GroupBox8.Controls.Add(Me.ReloadListsButton)
        Me.GroupBox8.Controls.Add(Me.ClearButton)
        Me.GroupBox8.Controls.Add(Me.ManualInputSheetsRadioButton)
        Me.GroupBox8.Controls.Add(Me.SheetsToCreateDataGrid)
        Me.GroupBox8.Controls.Add(Me.LinkSheetListRadioButton)
        Me.GroupBox8.Location = New System.Drawing.Point(825, 12)
        Me.GroupBox8.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.GroupBox8.Size = New System.Drawing.Size(511, 643)
        Me.GroupBox8.TabIndex = 33
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Sheets To Be Created"
        Me.PlaceHoldersOnlyCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.PlaceHoldersOnlyCheckBox.AutoSize = True
        Me.PlaceHoldersOnlyCheckBox.Location = New System.Drawing.Point(7, 512)
        Me.PlaceHoldersOnlyCheckBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.PlaceHoldersOnlyCheckBox.Name = "PlaceHoldersOnlyCheckBox"
        Me.PlaceHoldersOnlyCheckBox.Size = New System.Drawing.Size(206, 19)
        Me.PlaceHoldersOnlyCheckBox.TabIndex = 43
        Me.PlaceHoldersOnlyCheckBox.Text = "Create as Place Holder sheets only"
        Me.PlaceHoldersOnlyCheckBox.UseVisualStyleBackColor = True
        Me.CreateViewsSheetsButton.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CreateViewsSheetsButton.Location = New System.Drawing.Point(80, 584)
        Me.CreateViewsSheetsButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.CreateViewsSheetsButton.Name = "CreateViewsSheetsButton"
        Me.CreateViewsSheetsButton.Size = New System.Drawing.Size(349, 27)
        Me.CreateViewsSheetsButton.TabIndex = 38
        Me.CreateViewsSheetsButton.Text = "Create Sheets"
        Me.CreateViewsSheetsButton.UseVisualStyleBackColor = True
        Me.TitleBlockComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TitleBlockComboBox.FormattingEnabled = True
        Me.TitleBlockComboBox.Location = New System.Drawing.Point(7, 553)
        Me.TitleBlockComboBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TitleBlockComboBox.Name = "TitleBlockComboBox"
        Me.TitleBlockComboBox.Size = New System.Drawing.Size(496, 23)
        Me.TitleBlockComboBox.Sorted = True
        Me.TitleBlockComboBox.TabIndex = 39
        Me.TitleblockLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TitleblockLabel.AutoSize = True
        Me.TitleblockLabel.Location = New System.Drawing.Point(4, 534)
        Me.TitleblockLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.TitleblockLabel.Name = "TitleblockLabel"
        Me.TitleblockLabel.Size = New System.Drawing.Size(154, 15)
        Me.TitleblockLabel.TabIndex = 40
        Me.TitleblockLabel.Text = "Title Block to use for sheets:"
        Me.EditListsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EditListsButton.Location = New System.Drawing.Point(358, 478)
        Me.EditListsButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.EditListsButton.Name = "EditListsButton"
        Me.EditListsButton.Size = New System.Drawing.Size(132, 27)
        Me.EditListsButton.TabIndex = 36
        Me.EditListsButton.Text = "Edit in Excel"
        Me.EditListsButton.UseVisualStyleBackColor = True
        Me.ReloadListsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ReloadListsButton.Location = New System.Drawing.Point(195, 478)
        Me.ReloadListsButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ReloadListsButton.Name = "ReloadListsButton"
        Me.ReloadListsButton.Size = New System.Drawing.Size(156, 27)
        Me.ReloadListsButton.TabIndex = 37
        Me.ReloadListsButton.Text = "Reload from Excel"
        Me.ReloadListsButton.UseVisualStyleBackColor = True
        Me.ClearButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ClearButton.Location = New System.Drawing.Point(430, 38)
        Me.ClearButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ClearButton.Name = "ClearButton"
        Me.ClearButton.Size = New System.Drawing.Size(59, 27)
        Me.ClearButton.TabIndex = 2
        Me.ClearButton.Text = "Clear"
        Me.ClearButton.UseVisualStyleBackColor = True
        Me.ManualInputSheetsRadioButton.AutoSize = True
        Me.ManualInputSheetsRadioButton.Checked = True
        Me.ManualInputSheetsRadioButton.Location = New System.Drawing.Point(21, 45)
        Me.ManualInputSheetsRadioButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ManualInputSheetsRadioButton.Name = "ManualInputSheetsRadioButton"
        Me.ManualInputSheetsRadioButton.Size = New System.Drawing.Size(96, 19)
        Me.ManualInputSheetsRadioButton.TabIndex = 1
        Me.ManualInputSheetsRadioButton.TabStop = True
        Me.ManualInputSheetsRadioButton.Text = "Manual Input"
        Me.ManualInputSheetsRadioButton.UseVisualStyleBackColor = True
        DataGridViewCellStyle5.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.SheetsToCreateDataGrid.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle5
        Me.SheetsToCreateDataGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SheetsToCreateDataGrid.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.SheetsToCreateDataGrid.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.SheetsToCreateDataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.SheetsToCreateDataGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn3})
        Me.SheetsToCreateDataGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.SheetsToCreateDataGrid.DefaultCellStyle = DataGridViewCellStyle6
        Me.SheetsToCreateDataGrid.Location = New System.Drawing.Point(21, 72)
        Me.SheetsToCreateDataGrid.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.SheetsToCreateDataGrid.Name = "SheetsToCreateDataGrid"
        Me.SheetsToCreateDataGrid.RowHeadersWidth = 25
        Me.SheetsToCreateDataGrid.Size = New System.Drawing.Size(469, 399)
        Me.SheetsToCreateDataGrid.TabIndex = 34
        Me.DataGridViewTextBoxColumn1.HeaderText = "Number"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.Width = 76
        Me.DataGridViewTextBoxColumn3.HeaderText = "Name"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.Width = 64
        Me.LinkSheetListRadioButton.AutoSize = True
        Me.LinkSheetListRadioButton.Location = New System.Drawing.Point(21, 18)
        Me.LinkSheetListRadioButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.LinkSheetListRadioButton.Name = "LinkSheetListRadioButton"
        Me.LinkSheetListRadioButton.Size = New System.Drawing.Size(164, 19)
        Me.LinkSheetListRadioButton.TabIndex = 0
        Me.LinkSheetListRadioButton.Text = "Link to Modified Template"
        Me.LinkSheetListRadioButton.UseVisualStyleBackColor = True
        Me.SheetsPerProjectGroupBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.SheetsPerProjectGroupBox.Controls.Add(Me.ReloadTemplateButton)
        Me.SheetsPerProjectGroupBox.Controls.Add(Me.SheetsPerLevelDataGrid)
        Me.SheetsPerProjectGroupBox.Controls.Add(Me.Label14)
        Me.SheetsPerProjectGroupBox.Controls.Add(Me.SheetsPerProjectDataGrid)
        Me.SheetsPerProjectGroupBox.Controls.Add(Me.ModifySheetsExcelTemplateButton)
        Me.SheetsPerProjectGroupBox.Controls.Add(Me.Label13)
        Me.SheetsPerProjectGroupBox.Location = New System.Drawing.Point(24, 84)
        Me.SheetsPerProjectGroupBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.SheetsPerProjectGroupBox.Name = "SheetsPerProjectGroupBox"
        Me.SheetsPerProjectGroupBox.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.SheetsPerProjectGroupBox.Size = New System.Drawing.Size(362, 570)
        Me.SheetsPerProjectGroupBox.TabIndex = 34
        Me.SheetsPerProjectGroupBox.TabStop = False
        Me.SheetsPerProjectGroupBox.Text = "Modify Base Template To Fit Project"
        Me.SheetsPerProjectGroupBox.Visible = False
        Me.ReloadTemplateButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ReloadTemplateButton.Location = New System.Drawing.Point(19, 537)
        Me.ReloadTemplateButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ReloadTemplateButton.Name = "ReloadTemplateButton"
        Me.ReloadTemplateButton.Size = New System.Drawing.Size(135, 27)
        Me.ReloadTemplateButton.TabIndex = 30
        Me.ReloadTemplateButton.Text = "Reload from Excel"
        Me.ReloadTemplateButton.UseVisualStyleBackColor = True
        DataGridViewCellStyle13.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.SheetsPerLevelDataGrid.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle13
        Me.SheetsPerLevelDataGrid.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.SheetsPerLevelDataGrid.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.SheetsPerLevelDataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.SheetsPerLevelDataGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.SheetNumber1, Me.SheetName1})
        Me.SheetsPerLevelDataGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        DataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle14.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle14.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle14.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle14.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle14.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle14.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.SheetsPerLevelDataGrid.DefaultCellStyle = DataGridViewCellStyle14
        Me.SheetsPerLevelDataGrid.Location = New System.Drawing.Point(19, 42)
        Me.SheetsPerLevelDataGrid.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.SheetsPerLevelDataGrid.Name = "SheetsPerLevelDataGrid"
        Me.SheetsPerLevelDataGrid.RowHeadersWidth = 25
        Me.SheetsPerLevelDataGrid.Size = New System.Drawing.Size(336, 218)
        Me.SheetsPerLevelDataGrid.TabIndex = 26
        Me.SheetNumber1.HeaderText = "Number"
        Me.SheetNumber1.Name = "SheetNumber1"
        Me.SheetNumber1.Width = 76
        Me.SheetName1.HeaderText = "Name"
        Me.SheetName1.Name = "SheetName1"
        Me.SheetName1.Width = 64
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(15, 23)
        Me.Label14.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(272, 15)
        Me.Label14.TabIndex = 28
        Me.Label14.Text = "Sheets per Level ('#' indicates insertion of Level ID)"
        DataGridViewCellStyle8.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.SheetsPerProjectDataGrid.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle8
        Me.SheetsPerProjectDataGrid.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.SheetsPerProjectDataGrid.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.SheetsPerProjectDataGrid.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.SheetsPerProjectDataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.SheetsPerProjectDataGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.SheesPerProjectNumber, Me.SheetsPerProjectName})
        Me.SheetsPerProjectDataGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle9.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle9.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle9.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle9.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.SheetsPerProjectDataGrid.DefaultCellStyle = DataGridViewCellStyle9
        Me.SheetsPerProjectDataGrid.Location = New System.Drawing.Point(19, 292)
        Me.SheetsPerProjectDataGrid.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.SheetsPerProjectDataGrid.Name = "SheetsPerProjectDataGrid"
        Me.SheetsPerProjectDataGrid.RowHeadersWidth = 25
        Me.SheetsPerProjectDataGrid.Size = New System.Drawing.Size(336, 238)
        Me.SheetsPerProjectDataGrid.TabIndex = 27
        Me.SheesPerProjectNumber.HeaderText = "Number"
        Me.SheesPerProjectNumber.Name = "SheesPerProjectNumber"
        Me.SheesPerProjectNumber.Width = 76
        Me.SheetsPerProjectName.HeaderText = "Name"
        Me.SheetsPerProjectName.Name = "SheetsPerProjectName"
        Me.SheetsPerProjectName.Width = 64
        Me.ModifySheetsExcelTemplateButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ModifySheetsExcelTemplateButton.Location = New System.Drawing.Point(161, 537)
        Me.ModifySheetsExcelTemplateButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ModifySheetsExcelTemplateButton.Name = "ModifySheetsExcelTemplateButton"
        Me.ModifySheetsExcelTemplateButton.Size = New System.Drawing.Size(194, 27)
        Me.ModifySheetsExcelTemplateButton.TabIndex = 32
        Me.ModifySheetsExcelTemplateButton.Text = "Export/Modify In Excel"
        Me.ModifySheetsExcelTemplateButton.UseVisualStyleBackColor = True
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(15, 273)
        Me.Label13.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(101, 15)
        Me.Label13.TabIndex = 29
        Me.Label13.Text = "Sheets per Project"
        Me.TabPage3.Controls.Add(Me.Panel9)
        Me.TabPage3.Controls.Add(Me.Splitter3)
        Me.TabPage3.Controls.Add(Me.Panel8)
        Me.TabPage3.Location = New System.Drawing.Point(204, 4)
        Me.TabPage3.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TabPage3.Size = New System.Drawing.Size(1378, 662)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "CREATE VIEWS"
        Me.TabPage3.UseVisualStyleBackColor = True
        Me.Panel9.Controls.Add(Me.LevelNameToComeAfterCheckBox2)
        Me.Panel9.Controls.Add(Me.GroupBoxLinkedViews)
        Me.Panel9.Controls.Add(Me.Label15)
        Me.Panel9.Controls.Add(Me.GroupBoxViewsToCreate)
        Me.Panel9.Controls.Add(Me.SeeLinkedViewsCheckBox)
        Me.Panel9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel9.Location = New System.Drawing.Point(4, 242)
        Me.Panel9.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Panel9.Name = "Panel9"
        Me.Panel9.Size = New System.Drawing.Size(1370, 417)
        Me.Panel9.TabIndex = 50
        Me.LevelNameToComeAfterCheckBox2.AutoSize = True
        Me.LevelNameToComeAfterCheckBox2.Location = New System.Drawing.Point(424, 6)
        Me.LevelNameToComeAfterCheckBox2.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.LevelNameToComeAfterCheckBox2.Name = "LevelNameToComeAfterCheckBox2"
        Me.LevelNameToComeAfterCheckBox2.Size = New System.Drawing.Size(253, 19)
        Me.LevelNameToComeAfterCheckBox2.TabIndex = 47
        Me.LevelNameToComeAfterCheckBox2.Text = "Append Level To End of Sheet/View Names"
        Me.LevelNameToComeAfterCheckBox2.UseVisualStyleBackColor = True
        Me.GroupBoxLinkedViews.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBoxLinkedViews.BackColor = System.Drawing.Color.WhiteSmoke
        Me.GroupBoxLinkedViews.Controls.Add(Me.LinkedViewPlansForCreateTabDataGridView)
        Me.GroupBoxLinkedViews.Location = New System.Drawing.Point(20, 30)
        Me.GroupBoxLinkedViews.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.GroupBoxLinkedViews.Name = "GroupBoxLinkedViews"
        Me.GroupBoxLinkedViews.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.GroupBoxLinkedViews.Size = New System.Drawing.Size(481, 384)
        Me.GroupBoxLinkedViews.TabIndex = 43
        Me.GroupBoxLinkedViews.TabStop = False
        Me.GroupBoxLinkedViews.Text = "Linked Model Plan Views for Reference (Select Link in Project Setup Tab)"
        Me.GroupBoxLinkedViews.Visible = False
        Me.LinkedViewPlansForCreateTabDataGridView.AllowUserToAddRows = False
        DataGridViewCellStyle10.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.LinkedViewPlansForCreateTabDataGridView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle10
        Me.LinkedViewPlansForCreateTabDataGridView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LinkedViewPlansForCreateTabDataGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.LinkedViewPlansForCreateTabDataGridView.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.LinkedViewPlansForCreateTabDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.LinkedViewPlansForCreateTabDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn6, Me.DataGridViewTextBoxColumn7, Me.DataGridViewTextBoxColumn8, Me.DataGridViewTextBoxColumn9})
        Me.LinkedViewPlansForCreateTabDataGridView.Location = New System.Drawing.Point(21, 35)
        Me.LinkedViewPlansForCreateTabDataGridView.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.LinkedViewPlansForCreateTabDataGridView.Name = "LinkedViewPlansForCreateTabDataGridView"
        Me.LinkedViewPlansForCreateTabDataGridView.RowHeadersVisible = False
        Me.LinkedViewPlansForCreateTabDataGridView.Size = New System.Drawing.Size(453, 332)
        Me.LinkedViewPlansForCreateTabDataGridView.TabIndex = 8
        Me.DataGridViewTextBoxColumn6.HeaderText = "Name"
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        Me.DataGridViewTextBoxColumn6.ReadOnly = True
        Me.DataGridViewTextBoxColumn6.Width = 64
        Me.DataGridViewTextBoxColumn7.HeaderText = "Scope Box"
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn7.ReadOnly = True
        Me.DataGridViewTextBoxColumn7.Width = 86
        Me.DataGridViewTextBoxColumn8.HeaderText = "Scale"
        Me.DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8"
        Me.DataGridViewTextBoxColumn8.ReadOnly = True
        Me.DataGridViewTextBoxColumn8.Width = 59
        Me.DataGridViewTextBoxColumn9.HeaderText = "Dependency"
        Me.DataGridViewTextBoxColumn9.Name = "DataGridViewTextBoxColumn9"
        Me.DataGridViewTextBoxColumn9.ReadOnly = True
        Me.DataGridViewTextBoxColumn9.Width = 98
        Me.Label15.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label15.AutoSize = True
    End Sub

End Class
