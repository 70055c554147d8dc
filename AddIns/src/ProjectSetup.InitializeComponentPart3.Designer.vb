Partial Class ProjectSetup
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart3()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle17 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle18 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.Label15.Location = New System.Drawing.Point(859, 10)
        Me.Label15.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(318, 15)
        Me.Label15.TabIndex = 46
        Me.Label15.Text = "Click and drag or hold CTRL or SHIFT to edit multiple fields"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'GroupBoxViewsToCreate
        '
        Me.GroupBoxViewsToCreate.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBoxViewsToCreate.BackColor = System.Drawing.Color.AliceBlue
        Me.GroupBoxViewsToCreate.Controls.Add(Me.ManualInputViewsRadioButton)
        Me.GroupBoxViewsToCreate.Controls.Add(Me.ClearViewsToBeCreatedButton)
        Me.GroupBoxViewsToCreate.Controls.Add(Me.LinkViewsListRadioButton)
        Me.GroupBoxViewsToCreate.Controls.Add(Me.EditViewsToCreateInExcelButton)
        Me.GroupBoxViewsToCreate.Controls.Add(Me.ReloadViewsToCreateFromExcelButton)
        Me.GroupBoxViewsToCreate.Controls.Add(Me.ViewsToCreateDataGrid)
        Me.GroupBoxViewsToCreate.Controls.Add(Me.UnitsComboBox)
        Me.GroupBoxViewsToCreate.Controls.Add(Me.YOffsetTextBox)
        Me.GroupBoxViewsToCreate.Controls.Add(Me.XOffsetTextBox)
        Me.GroupBoxViewsToCreate.Controls.Add(Me.LockViewTemplateCheckBox)
        Me.GroupBoxViewsToCreate.Controls.Add(Me.Button9)
        Me.GroupBoxViewsToCreate.Controls.Add(Me.YLabel)
        Me.GroupBoxViewsToCreate.Controls.Add(Me.XLabel)
        Me.GroupBoxViewsToCreate.Controls.Add(Me.PlaceViewOnSheetCheckBox)
        Me.GroupBoxViewsToCreate.Controls.Add(Me.UseTitleOnSheetCheckBox)
        Me.GroupBoxViewsToCreate.Controls.Add(Me.Label16)
        Me.GroupBoxViewsToCreate.Location = New System.Drawing.Point(20, 30)
        Me.GroupBoxViewsToCreate.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.GroupBoxViewsToCreate.Name = "GroupBoxViewsToCreate"
        Me.GroupBoxViewsToCreate.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.GroupBoxViewsToCreate.Size = New System.Drawing.Size(1344, 384)
        Me.GroupBoxViewsToCreate.TabIndex = 42
        Me.GroupBoxViewsToCreate.TabStop = False
        Me.GroupBoxViewsToCreate.Text = "Views To Be Created (Modify Levels in Create Sheets Tab)"
        '
        'ManualInputViewsRadioButton
        '
        Me.ManualInputViewsRadioButton.AutoSize = True
        Me.ManualInputViewsRadioButton.Location = New System.Drawing.Point(240, 22)
        Me.ManualInputViewsRadioButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ManualInputViewsRadioButton.Name = "ManualInputViewsRadioButton"
        Me.ManualInputViewsRadioButton.Size = New System.Drawing.Size(96, 19)
        Me.ManualInputViewsRadioButton.TabIndex = 38
        Me.ManualInputViewsRadioButton.Text = "Manual Input"
        Me.ManualInputViewsRadioButton.UseVisualStyleBackColor = True
        '
        'ClearViewsToBeCreatedButton
        '
        Me.ClearViewsToBeCreatedButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ClearViewsToBeCreatedButton.Location = New System.Drawing.Point(1267, 18)
        Me.ClearViewsToBeCreatedButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ClearViewsToBeCreatedButton.Name = "ClearViewsToBeCreatedButton"
        Me.ClearViewsToBeCreatedButton.Size = New System.Drawing.Size(59, 27)
        Me.ClearViewsToBeCreatedButton.TabIndex = 39
        Me.ClearViewsToBeCreatedButton.Text = "Clear"
        Me.ClearViewsToBeCreatedButton.UseVisualStyleBackColor = True
        Me.ClearViewsToBeCreatedButton.Visible = False
        '
        'LinkViewsListRadioButton
        '
        Me.LinkViewsListRadioButton.AutoSize = True
        Me.LinkViewsListRadioButton.Checked = True
        Me.LinkViewsListRadioButton.Location = New System.Drawing.Point(19, 22)
        Me.LinkViewsListRadioButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.LinkViewsListRadioButton.Name = "LinkViewsListRadioButton"
        Me.LinkViewsListRadioButton.Size = New System.Drawing.Size(164, 19)
        Me.LinkViewsListRadioButton.TabIndex = 37
        Me.LinkViewsListRadioButton.TabStop = True
        Me.LinkViewsListRadioButton.Text = "Link to Modified Template"
        Me.LinkViewsListRadioButton.UseVisualStyleBackColor = True
        '
        'EditViewsToCreateInExcelButton
        '
        Me.EditViewsToCreateInExcelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EditViewsToCreateInExcelButton.Location = New System.Drawing.Point(1196, 226)
        Me.EditViewsToCreateInExcelButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.EditViewsToCreateInExcelButton.Name = "EditViewsToCreateInExcelButton"
        Me.EditViewsToCreateInExcelButton.Size = New System.Drawing.Size(132, 27)
        Me.EditViewsToCreateInExcelButton.TabIndex = 40
        Me.EditViewsToCreateInExcelButton.Text = "Edit in Excel"
        Me.EditViewsToCreateInExcelButton.UseVisualStyleBackColor = True
        '
        'ReloadViewsToCreateFromExcelButton
        '
        Me.ReloadViewsToCreateFromExcelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ReloadViewsToCreateFromExcelButton.Location = New System.Drawing.Point(1042, 226)
        Me.ReloadViewsToCreateFromExcelButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ReloadViewsToCreateFromExcelButton.Name = "ReloadViewsToCreateFromExcelButton"
        Me.ReloadViewsToCreateFromExcelButton.Size = New System.Drawing.Size(147, 27)
        Me.ReloadViewsToCreateFromExcelButton.TabIndex = 41
        Me.ReloadViewsToCreateFromExcelButton.Text = "Reload from Excel"
        Me.ReloadViewsToCreateFromExcelButton.UseVisualStyleBackColor = True
        '
        'ViewsToCreateDataGrid
        '
        DataGridViewCellStyle8.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ViewsToCreateDataGrid.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle8
        Me.ViewsToCreateDataGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ViewsToCreateDataGrid.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ViewsToCreateDataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ViewsToCreateDataGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ViewsToCreateName, Me.ViewsToCreateLevel, Me.ViewsToCreateSubDiscipline, Me.ViewsToCreateTemplate1, Me.ViewsToCreateTemplate2, Me.ViewsToCreateTemplate3, Me.ViewsToCreateTemplate4, Me.ViewsToCreateViewType, Me.ViewsToCreatePlaceOnSheet})
        Me.ViewsToCreateDataGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.ViewsToCreateDataGrid.Location = New System.Drawing.Point(19, 48)
        Me.ViewsToCreateDataGrid.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ViewsToCreateDataGrid.Name = "ViewsToCreateDataGrid"
        Me.ViewsToCreateDataGrid.RowHeadersWidth = 25
        Me.ViewsToCreateDataGrid.Size = New System.Drawing.Size(1308, 170)
        Me.ViewsToCreateDataGrid.TabIndex = 35
        '
        'ViewsToCreateName
        '
        Me.ViewsToCreateName.Frozen = True
        Me.ViewsToCreateName.HeaderText = "Name"
        Me.ViewsToCreateName.Name = "ViewsToCreateName"
        Me.ViewsToCreateName.Width = 64
        '
        'ViewsToCreateLevel
        '
        Me.ViewsToCreateLevel.HeaderText = "Level"
        Me.ViewsToCreateLevel.Name = "ViewsToCreateLevel"
        Me.ViewsToCreateLevel.Width = 59
        '
        'ViewsToCreateSubDiscipline
        '
        Me.ViewsToCreateSubDiscipline.HeaderText = "SubDiscipline"
        Me.ViewsToCreateSubDiscipline.Name = "ViewsToCreateSubDiscipline"
        Me.ViewsToCreateSubDiscipline.Width = 103
        '
        'ViewsToCreateTemplate1
        '
        Me.ViewsToCreateTemplate1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ViewsToCreateTemplate1.HeaderText = "ViewTemplate1"
        Me.ViewsToCreateTemplate1.Name = "ViewsToCreateTemplate1"
        Me.ViewsToCreateTemplate1.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ViewsToCreateTemplate1.Sorted = True
        Me.ViewsToCreateTemplate1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.ViewsToCreateTemplate1.Width = 112
        '
        'ViewsToCreateTemplate2
        '
        Me.ViewsToCreateTemplate2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ViewsToCreateTemplate2.HeaderText = "ViewTemplate2"
        Me.ViewsToCreateTemplate2.Name = "ViewsToCreateTemplate2"
        Me.ViewsToCreateTemplate2.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ViewsToCreateTemplate2.Sorted = True
        Me.ViewsToCreateTemplate2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.ViewsToCreateTemplate2.Width = 112
        '
        'ViewsToCreateTemplate3
        '
        Me.ViewsToCreateTemplate3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ViewsToCreateTemplate3.HeaderText = "ViewTemplate3"
        Me.ViewsToCreateTemplate3.Name = "ViewsToCreateTemplate3"
        Me.ViewsToCreateTemplate3.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ViewsToCreateTemplate3.Sorted = True
        Me.ViewsToCreateTemplate3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.ViewsToCreateTemplate3.Width = 112
        '
        'ViewsToCreateTemplate4
        '
        Me.ViewsToCreateTemplate4.HeaderText = "Additional Templates (csv)"
        Me.ViewsToCreateTemplate4.Name = "ViewsToCreateTemplate4"
        Me.ViewsToCreateTemplate4.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ViewsToCreateTemplate4.Width = 134
        '
        'ViewsToCreateViewType
        '
        Me.ViewsToCreateViewType.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ViewsToCreateViewType.HeaderText = "View Type"
        Me.ViewsToCreateViewType.Items.AddRange(New Object() {"Area", "Ceiling", "Drafting", "Plan", "Structural"})
        Me.ViewsToCreateViewType.Name = "ViewsToCreateViewType"
        Me.ViewsToCreateViewType.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ViewsToCreateViewType.Sorted = True
        Me.ViewsToCreateViewType.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.ViewsToCreateViewType.Width = 79
        '
        'ViewsToCreatePlaceOnSheet
        '
        Me.ViewsToCreatePlaceOnSheet.HeaderText = "Place On Sheet #"
        Me.ViewsToCreatePlaceOnSheet.Name = "ViewsToCreatePlaceOnSheet"
        Me.ViewsToCreatePlaceOnSheet.Width = 102
        '
        'UnitsComboBox
        '
        Me.UnitsComboBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.UnitsComboBox.FormattingEnabled = True
        Me.UnitsComboBox.Items.AddRange(New Object() {"inches", "mm"})
        Me.UnitsComboBox.Location = New System.Drawing.Point(517, 279)
        Me.UnitsComboBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.UnitsComboBox.Name = "UnitsComboBox"
        Me.UnitsComboBox.Size = New System.Drawing.Size(92, 23)
        Me.UnitsComboBox.TabIndex = 17
        Me.UnitsComboBox.Text = "inches"
        '
        'YOffsetTextBox
        '
        Me.YOffsetTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.YOffsetTextBox.Location = New System.Drawing.Point(472, 280)
        Me.YOffsetTextBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.YOffsetTextBox.Name = "YOffsetTextBox"
        Me.YOffsetTextBox.Size = New System.Drawing.Size(37, 23)
        Me.YOffsetTextBox.TabIndex = 15
        Me.YOffsetTextBox.Text = "2.5"
        Me.YOffsetTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'XOffsetTextBox
        '
        Me.XOffsetTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.XOffsetTextBox.Location = New System.Drawing.Point(404, 280)
        Me.XOffsetTextBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.XOffsetTextBox.Name = "XOffsetTextBox"
        Me.XOffsetTextBox.Size = New System.Drawing.Size(37, 23)
        Me.XOffsetTextBox.TabIndex = 14
        Me.XOffsetTextBox.Text = "7"
        Me.XOffsetTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'LockViewTemplateCheckBox
        '
        Me.LockViewTemplateCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LockViewTemplateCheckBox.AutoSize = True
        Me.LockViewTemplateCheckBox.Location = New System.Drawing.Point(34, 258)
        Me.LockViewTemplateCheckBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.LockViewTemplateCheckBox.Name = "LockViewTemplateCheckBox"
        Me.LockViewTemplateCheckBox.Size = New System.Drawing.Size(189, 19)
        Me.LockViewTemplateCheckBox.TabIndex = 8
        Me.LockViewTemplateCheckBox.Text = "Lock View Template #1 to View"
        Me.LockViewTemplateCheckBox.UseVisualStyleBackColor = True
        '
        'Button9
        '
        Me.Button9.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button9.Location = New System.Drawing.Point(69, 334)
        Me.Button9.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(433, 27)
        Me.Button9.TabIndex = 2
        Me.Button9.Text = "Create Views"
        Me.Button9.UseVisualStyleBackColor = True
        '
        'YLabel
        '
        Me.YLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.YLabel.AutoSize = True
        Me.YLabel.Location = New System.Drawing.Point(451, 284)
        Me.YLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.YLabel.Name = "YLabel"
        Me.YLabel.Size = New System.Drawing.Size(17, 15)
        Me.YLabel.TabIndex = 13
        Me.YLabel.Text = "Y:"
        '
        'XLabel
        '
        Me.XLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.XLabel.AutoSize = True
        Me.XLabel.Location = New System.Drawing.Point(379, 284)
        Me.XLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.XLabel.Name = "XLabel"
        Me.XLabel.Size = New System.Drawing.Size(22, 15)
        Me.XLabel.TabIndex = 12
        Me.XLabel.Text = "-X:"
        '
        'PlaceViewOnSheetCheckBox
        '
        Me.PlaceViewOnSheetCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.PlaceViewOnSheetCheckBox.AutoSize = True
        Me.PlaceViewOnSheetCheckBox.Location = New System.Drawing.Point(34, 284)
        Me.PlaceViewOnSheetCheckBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.PlaceViewOnSheetCheckBox.Name = "PlaceViewOnSheetCheckBox"
        Me.PlaceViewOnSheetCheckBox.Size = New System.Drawing.Size(271, 19)
        Me.PlaceViewOnSheetCheckBox.TabIndex = 5
        Me.PlaceViewOnSheetCheckBox.Text = "Place Views on Sheets: Offset from lower right:"
        Me.PlaceViewOnSheetCheckBox.UseVisualStyleBackColor = True
        '
        'UseTitleOnSheetCheckBox
        '
        Me.UseTitleOnSheetCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.UseTitleOnSheetCheckBox.AutoSize = True
        Me.UseTitleOnSheetCheckBox.Enabled = False
        Me.UseTitleOnSheetCheckBox.Location = New System.Drawing.Point(286, 258)
        Me.UseTitleOnSheetCheckBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.UseTitleOnSheetCheckBox.Name = "UseTitleOnSheetCheckBox"
        Me.UseTitleOnSheetCheckBox.Size = New System.Drawing.Size(235, 19)
        Me.UseTitleOnSheetCheckBox.TabIndex = 18
        Me.UseTitleOnSheetCheckBox.Text = "Set 'Title on Sheet' value to Sheet Name"
        Me.UseTitleOnSheetCheckBox.UseVisualStyleBackColor = True
        '
        'Label16
        '
        Me.Label16.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(12, 316)
        Me.Label16.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(544, 15)
        Me.Label16.TabIndex = 19
        Me.Label16.Text = "Note: Views may be placed on sheets after creation using Manage Views or the Para" &
    "meter Transformer"
        '
        'SeeLinkedViewsCheckBox
        '
        Me.SeeLinkedViewsCheckBox.AutoSize = True
        Me.SeeLinkedViewsCheckBox.Location = New System.Drawing.Point(20, 6)
        Me.SeeLinkedViewsCheckBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.SeeLinkedViewsCheckBox.Name = "SeeLinkedViewsCheckBox"
        Me.SeeLinkedViewsCheckBox.Size = New System.Drawing.Size(340, 19)
        Me.SeeLinkedViewsCheckBox.TabIndex = 45
        Me.SeeLinkedViewsCheckBox.Text = "Show View Settings of Linked Model (Selected in Setup Tab)"
        Me.SeeLinkedViewsCheckBox.UseVisualStyleBackColor = True
        '
        'Splitter3
        '
        Me.Splitter3.BackColor = System.Drawing.Color.Silver
        Me.Splitter3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter3.Location = New System.Drawing.Point(4, 236)
        Me.Splitter3.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Splitter3.Name = "Splitter3"
        Me.Splitter3.Size = New System.Drawing.Size(1370, 6)
        Me.Splitter3.TabIndex = 49
        Me.Splitter3.TabStop = False
        '
        'Panel8
        '
        Me.Panel8.Controls.Add(Me.GroupBox16)
        Me.Panel8.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel8.Location = New System.Drawing.Point(4, 3)
        Me.Panel8.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(1370, 233)
        Me.Panel8.TabIndex = 48
        '
        'GroupBox16
        '
        Me.GroupBox16.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox16.Controls.Add(Me.MaximizeButton)
        Me.GroupBox16.Controls.Add(Me.ResetOnViewTabButton)
        Me.GroupBox16.Controls.Add(Me.Label9)
        Me.GroupBox16.Controls.Add(Me.BrowseOnViewTabButton)
        Me.GroupBox16.Controls.Add(Me.SelectedTemplateOnViewTabComboBox)
        Me.GroupBox16.Controls.Add(Me.TableLayoutPanel1)
        Me.GroupBox16.Controls.Add(Me.ReloadViewsTemplateFromExcelButton)
        Me.GroupBox16.Controls.Add(Me.ModifyViewsExcelTemplateButton)
        Me.GroupBox16.Location = New System.Drawing.Point(20, 9)
        Me.GroupBox16.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.GroupBox16.Name = "GroupBox16"
        Me.GroupBox16.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.GroupBox16.Size = New System.Drawing.Size(1344, 216)
        Me.GroupBox16.TabIndex = 44
        Me.GroupBox16.TabStop = False
        Me.GroupBox16.Text = "Modify Base Template To Fit Project"
        '
        'MaximizeButton
        '
        Me.MaximizeButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MaximizeButton.Location = New System.Drawing.Point(1188, 10)
        Me.MaximizeButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.MaximizeButton.Name = "MaximizeButton"
        Me.MaximizeButton.Size = New System.Drawing.Size(141, 27)
        Me.MaximizeButton.TabIndex = 40
        Me.MaximizeButton.Text = "Hide 'per Project'"
        Me.MaximizeButton.UseVisualStyleBackColor = True
        '
        'ResetOnViewTabButton
        '
        Me.ResetOnViewTabButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ResetOnViewTabButton.Location = New System.Drawing.Point(534, 182)
        Me.ResetOnViewTabButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ResetOnViewTabButton.Name = "ResetOnViewTabButton"
        Me.ResetOnViewTabButton.Size = New System.Drawing.Size(66, 27)
        Me.ResetOnViewTabButton.TabIndex = 37
        Me.ResetOnViewTabButton.Text = "Reset"
        Me.ToolTip1.SetToolTip(Me.ResetOnViewTabButton, "Reset template to example MEP template")
        Me.ResetOnViewTabButton.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(6, 188)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(86, 15)
        Me.Label9.TabIndex = 39
        Me.Label9.Text = "Base Template:"
        '
        'BrowseOnViewTabButton
        '
        Me.BrowseOnViewTabButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BrowseOnViewTabButton.Location = New System.Drawing.Point(608, 182)
        Me.BrowseOnViewTabButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.BrowseOnViewTabButton.Name = "BrowseOnViewTabButton"
        Me.BrowseOnViewTabButton.Size = New System.Drawing.Size(88, 27)
        Me.BrowseOnViewTabButton.TabIndex = 36
        Me.BrowseOnViewTabButton.Text = "Browse"
        Me.BrowseOnViewTabButton.UseVisualStyleBackColor = True
        '
        'SelectedTemplateOnViewTabComboBox
        '
        Me.SelectedTemplateOnViewTabComboBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.SelectedTemplateOnViewTabComboBox.FormattingEnabled = True
        Me.SelectedTemplateOnViewTabComboBox.Location = New System.Drawing.Point(107, 185)
        Me.SelectedTemplateOnViewTabComboBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.SelectedTemplateOnViewTabComboBox.Name = "SelectedTemplateOnViewTabComboBox"
        Me.SelectedTemplateOnViewTabComboBox.Size = New System.Drawing.Size(420, 23)
        Me.SelectedTemplateOnViewTabComboBox.TabIndex = 38
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.ViewsPerLevelDataGrid, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.ViewsPerProjectDataGrid, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Label11, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Label6, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(7, 22)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 15.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(1330, 153)
        Me.TableLayoutPanel1.TabIndex = 35
        '
        'ViewsPerLevelDataGrid
        '
        DataGridViewCellStyle11.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ViewsPerLevelDataGrid.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle11
        Me.ViewsPerLevelDataGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ViewsPerLevelDataGrid.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ViewsPerLevelDataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ViewsPerLevelDataGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ViewsPerLevelName, Me.ViewsPerLevelSubDiscipline, Me.ViewsPerLevelTemplate1, Me.ViewsPerLevelTemplate2, Me.ViewsPerLevelTemplate3, Me.ViewsPerLevelTemplate4, Me.ViewsPerLevelViewType, Me.VeiwsPerLevelSheet})
        Me.ViewsPerLevelDataGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.ViewsPerLevelDataGrid.Location = New System.Drawing.Point(4, 18)
        Me.ViewsPerLevelDataGrid.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ViewsPerLevelDataGrid.Name = "ViewsPerLevelDataGrid"
        Me.ViewsPerLevelDataGrid.RowHeadersWidth = 25
        Me.ViewsPerLevelDataGrid.Size = New System.Drawing.Size(657, 132)
        Me.ViewsPerLevelDataGrid.TabIndex = 4
        '
        'ViewsPerLevelName
        '
        Me.ViewsPerLevelName.Frozen = True
        Me.ViewsPerLevelName.HeaderText = "Name"
        Me.ViewsPerLevelName.Name = "ViewsPerLevelName"
        Me.ViewsPerLevelName.Width = 64
        '
        'ViewsPerLevelSubDiscipline
        '
        Me.ViewsPerLevelSubDiscipline.HeaderText = "SubDiscipline"
        Me.ViewsPerLevelSubDiscipline.Name = "ViewsPerLevelSubDiscipline"
        Me.ViewsPerLevelSubDiscipline.Width = 103
        '
        'ViewsPerLevelTemplate1
        '
        Me.ViewsPerLevelTemplate1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ViewsPerLevelTemplate1.HeaderText = "Template 1"
        Me.ViewsPerLevelTemplate1.Name = "ViewsPerLevelTemplate1"
        Me.ViewsPerLevelTemplate1.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ViewsPerLevelTemplate1.Sorted = True
        Me.ViewsPerLevelTemplate1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.ViewsPerLevelTemplate1.Width = 83
        '
        'ViewsPerLevelTemplate2
        '
        Me.ViewsPerLevelTemplate2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ViewsPerLevelTemplate2.HeaderText = "Template 2"
        Me.ViewsPerLevelTemplate2.Name = "ViewsPerLevelTemplate2"
        Me.ViewsPerLevelTemplate2.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ViewsPerLevelTemplate2.Sorted = True
        Me.ViewsPerLevelTemplate2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.ViewsPerLevelTemplate2.Width = 83
        '
        'ViewsPerLevelTemplate3
        '
        Me.ViewsPerLevelTemplate3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ViewsPerLevelTemplate3.HeaderText = "Template 3"
        Me.ViewsPerLevelTemplate3.Name = "ViewsPerLevelTemplate3"
        Me.ViewsPerLevelTemplate3.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ViewsPerLevelTemplate3.Sorted = True
        Me.ViewsPerLevelTemplate3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.ViewsPerLevelTemplate3.Width = 83
        '
        'ViewsPerLevelTemplate4
        '
        Me.ViewsPerLevelTemplate4.HeaderText = "Additional Templates (csv)"
        Me.ViewsPerLevelTemplate4.Name = "ViewsPerLevelTemplate4"
        Me.ViewsPerLevelTemplate4.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ViewsPerLevelTemplate4.Width = 134
        '
        'ViewsPerLevelViewType
        '
        Me.ViewsPerLevelViewType.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ViewsPerLevelViewType.HeaderText = "View Type"
        Me.ViewsPerLevelViewType.Items.AddRange(New Object() {"Area", "Ceiling", "Drafting", "Plan", "Structural"})
        Me.ViewsPerLevelViewType.Name = "ViewsPerLevelViewType"
        Me.ViewsPerLevelViewType.Sorted = True
        Me.ViewsPerLevelViewType.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.ViewsPerLevelViewType.Width = 79
        '
        'VeiwsPerLevelSheet
        '
        Me.VeiwsPerLevelSheet.HeaderText = "Place on Sheet #"
        Me.VeiwsPerLevelSheet.Name = "VeiwsPerLevelSheet"
        '
        'ViewsPerProjectDataGrid
        '
        DataGridViewCellStyle14.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ViewsPerProjectDataGrid.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle14
        Me.ViewsPerProjectDataGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ViewsPerProjectDataGrid.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ViewsPerProjectDataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ViewsPerProjectDataGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ViewsPerProjectName, Me.ViewsPerProjectSubDiscipline, Me.ViewsPerProjectTemplate1, Me.ViewsPerProjectTemplate2, Me.ViewsPerProjectTemplate3, Me.ViewsPerProjectTemplate4, Me.ViewsPerProjectViewType, Me.VeiwsPerProjectSheet})
        Me.ViewsPerProjectDataGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.ViewsPerProjectDataGrid.Location = New System.Drawing.Point(669, 18)
        Me.ViewsPerProjectDataGrid.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ViewsPerProjectDataGrid.Name = "ViewsPerProjectDataGrid"
        Me.ViewsPerProjectDataGrid.RowHeadersWidth = 25
        Me.ViewsPerProjectDataGrid.Size = New System.Drawing.Size(657, 132)
        Me.ViewsPerProjectDataGrid.TabIndex = 5
        '
        'ViewsPerProjectName
        '
        Me.ViewsPerProjectName.Frozen = True
        Me.ViewsPerProjectName.HeaderText = "Name"
        Me.ViewsPerProjectName.Name = "ViewsPerProjectName"
        Me.ViewsPerProjectName.Width = 64
        '
        'ViewsPerProjectSubDiscipline
        '
        Me.ViewsPerProjectSubDiscipline.HeaderText = "SubDiscipline"
        Me.ViewsPerProjectSubDiscipline.Name = "ViewsPerProjectSubDiscipline"
        Me.ViewsPerProjectSubDiscipline.Width = 103
        '
        'ViewsPerProjectTemplate1
        '
        Me.ViewsPerProjectTemplate1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ViewsPerProjectTemplate1.HeaderText = "Template 1"
        Me.ViewsPerProjectTemplate1.Name = "ViewsPerProjectTemplate1"
        Me.ViewsPerProjectTemplate1.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ViewsPerProjectTemplate1.Sorted = True
        Me.ViewsPerProjectTemplate1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.ViewsPerProjectTemplate1.Width = 83
        '
        'ViewsPerProjectTemplate2
        '
        Me.ViewsPerProjectTemplate2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ViewsPerProjectTemplate2.HeaderText = "Template 2"
        Me.ViewsPerProjectTemplate2.Name = "ViewsPerProjectTemplate2"
        Me.ViewsPerProjectTemplate2.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ViewsPerProjectTemplate2.Sorted = True
        Me.ViewsPerProjectTemplate2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.ViewsPerProjectTemplate2.Width = 83
        '
        'ViewsPerProjectTemplate3
        '
        Me.ViewsPerProjectTemplate3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ViewsPerProjectTemplate3.HeaderText = "Template 3"
        Me.ViewsPerProjectTemplate3.Name = "ViewsPerProjectTemplate3"
        Me.ViewsPerProjectTemplate3.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ViewsPerProjectTemplate3.Sorted = True
        Me.ViewsPerProjectTemplate3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.ViewsPerProjectTemplate3.Width = 83
        '
        'ViewsPerProjectTemplate4
        '
        Me.ViewsPerProjectTemplate4.HeaderText = "Additional Templates (csv)"
        Me.ViewsPerProjectTemplate4.Name = "ViewsPerProjectTemplate4"
        Me.ViewsPerProjectTemplate4.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ViewsPerProjectTemplate4.Width = 134
        '
        'ViewsPerProjectViewType
        '
        Me.ViewsPerProjectViewType.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ViewsPerProjectViewType.HeaderText = "View Type"
        Me.ViewsPerProjectViewType.Items.AddRange(New Object() {"Area", "Ceiling", "Drafting", "Plan", "Structural"})
        Me.ViewsPerProjectViewType.Name = "ViewsPerProjectViewType"
        Me.ViewsPerProjectViewType.Sorted = True
        Me.ViewsPerProjectViewType.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.ViewsPerProjectViewType.Width = 79
        '
        'VeiwsPerProjectSheet
        '
        Me.VeiwsPerProjectSheet.HeaderText = "Place on Sheet #"
        Me.VeiwsPerProjectSheet.Name = "VeiwsPerProjectSheet"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(4, 0)
        Me.Label11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(387, 15)
        Me.Label11.TabIndex = 6
        Me.Label11.Text = "Views per Level ('#' indicates insertion of Level ID as shown in Sheet Tab)"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(669, 0)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(97, 15)
        Me.Label6.TabIndex = 7
        Me.Label6.Text = "Views per Project"
        '
        'ReloadViewsTemplateFromExcelButton
        '
        Me.ReloadViewsTemplateFromExcelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ReloadViewsTemplateFromExcelButton.Location = New System.Drawing.Point(982, 182)
        Me.ReloadViewsTemplateFromExcelButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ReloadViewsTemplateFromExcelButton.Name = "ReloadViewsTemplateFromExcelButton"
        Me.ReloadViewsTemplateFromExcelButton.Size = New System.Drawing.Size(147, 27)
        Me.ReloadViewsTemplateFromExcelButton.TabIndex = 33
        Me.ReloadViewsTemplateFromExcelButton.Text = "Reload from Excel"
        Me.ReloadViewsTemplateFromExcelButton.UseVisualStyleBackColor = True
        '
        'ModifyViewsExcelTemplateButton
        '
        Me.ModifyViewsExcelTemplateButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ModifyViewsExcelTemplateButton.Location = New System.Drawing.Point(1136, 182)
        Me.ModifyViewsExcelTemplateButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ModifyViewsExcelTemplateButton.Name = "ModifyViewsExcelTemplateButton"
        Me.ModifyViewsExcelTemplateButton.Size = New System.Drawing.Size(190, 27)
        Me.ModifyViewsExcelTemplateButton.TabIndex = 34
        Me.ModifyViewsExcelTemplateButton.Text = "Export/Modify In Excel"
        Me.ModifyViewsExcelTemplateButton.UseVisualStyleBackColor = True
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.DependentViewsSearchTextBox)
        Me.TabPage4.Controls.Add(Me.Label28)
        Me.TabPage4.Controls.Add(Me.LinkedDependentsGroupBox)
        Me.TabPage4.Controls.Add(Me.GroupBox11)
        Me.TabPage4.Controls.Add(Me.GroupBox6)
        Me.TabPage4.Location = New System.Drawing.Point(204, 4)
        Me.TabPage4.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TabPage4.Size = New System.Drawing.Size(1378, 662)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "DEPENDENT VIEWS"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'DependentViewsSearchTextBox
        '
        Me.DependentViewsSearchTextBox.Location = New System.Drawing.Point(392, 10)
        Me.DependentViewsSearchTextBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.DependentViewsSearchTextBox.Name = "DependentViewsSearchTextBox"
        Me.DependentViewsSearchTextBox.Size = New System.Drawing.Size(242, 23)
        Me.DependentViewsSearchTextBox.TabIndex = 17
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(326, 14)
        Me.Label28.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(45, 15)
        Me.Label28.TabIndex = 18
        Me.Label28.Text = "Search:"
        '
        'LinkedDependentsGroupBox
        '
        Me.LinkedDependentsGroupBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LinkedDependentsGroupBox.BackColor = System.Drawing.Color.WhiteSmoke
        Me.LinkedDependentsGroupBox.Controls.Add(Me.CheckBoxUseCurrentModelForLink)
        Me.LinkedDependentsGroupBox.Controls.Add(Me.LinkedDependentViewsForReferenceDataGridView)
        Me.LinkedDependentsGroupBox.Location = New System.Drawing.Point(673, 20)
        Me.LinkedDependentsGroupBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.LinkedDependentsGroupBox.Name = "LinkedDependentsGroupBox"
        Me.LinkedDependentsGroupBox.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.LinkedDependentsGroupBox.Size = New System.Drawing.Size(611, 638)
        Me.LinkedDependentsGroupBox.TabIndex = 16
        Me.LinkedDependentsGroupBox.TabStop = False
        Me.LinkedDependentsGroupBox.Text = "Linked Model Plan Views for Reference (Select Link in Project Setup Tab)"
        Me.LinkedDependentsGroupBox.Visible = False
        '
        'CheckBoxUseCurrentModelForLink
        '
        Me.CheckBoxUseCurrentModelForLink.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CheckBoxUseCurrentModelForLink.AutoSize = True
        Me.CheckBoxUseCurrentModelForLink.Location = New System.Drawing.Point(21, 612)
        Me.CheckBoxUseCurrentModelForLink.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.CheckBoxUseCurrentModelForLink.Name = "CheckBoxUseCurrentModelForLink"
        Me.CheckBoxUseCurrentModelForLink.Size = New System.Drawing.Size(230, 19)
        Me.CheckBoxUseCurrentModelForLink.TabIndex = 10
        Me.CheckBoxUseCurrentModelForLink.Text = "Use Current Model for Linked View List"
        Me.ToolTip1.SetToolTip(Me.CheckBoxUseCurrentModelForLink, "Allows for transferring cropped regions (including non-rectangular) from one view" &
        " to other views in the same model")
        Me.CheckBoxUseCurrentModelForLink.UseVisualStyleBackColor = True
        '
        'LinkedDependentViewsForReferenceDataGridView
        '
        Me.LinkedDependentViewsForReferenceDataGridView.AllowUserToAddRows = False
        DataGridViewCellStyle17.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.LinkedDependentViewsForReferenceDataGridView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle17
        Me.LinkedDependentViewsForReferenceDataGridView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LinkedDependentViewsForReferenceDataGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.LinkedDependentViewsForReferenceDataGridView.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.LinkedDependentViewsForReferenceDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.LinkedDependentViewsForReferenceDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.LinkedDepViewName, Me.LinkedDepViewScopeBox, Me.LinkedDepViewScale, Me.LinkedDepViewDependency})
        Me.LinkedDependentViewsForReferenceDataGridView.Location = New System.Drawing.Point(21, 31)
        Me.LinkedDependentViewsForReferenceDataGridView.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.LinkedDependentViewsForReferenceDataGridView.Name = "LinkedDependentViewsForReferenceDataGridView"
        Me.LinkedDependentViewsForReferenceDataGridView.RowHeadersVisible = False
        Me.LinkedDependentViewsForReferenceDataGridView.Size = New System.Drawing.Size(583, 573)
        Me.LinkedDependentViewsForReferenceDataGridView.TabIndex = 8
        '
        'LinkedDepViewName
        '
        Me.LinkedDepViewName.HeaderText = "Name"
        Me.LinkedDepViewName.Name = "LinkedDepViewName"
        Me.LinkedDepViewName.ReadOnly = True
        Me.LinkedDepViewName.Width = 64
        '
        'LinkedDepViewScopeBox
        '
        Me.LinkedDepViewScopeBox.HeaderText = "Scope Box"
        Me.LinkedDepViewScopeBox.Name = "LinkedDepViewScopeBox"
        Me.LinkedDepViewScopeBox.ReadOnly = True
        Me.LinkedDepViewScopeBox.Width = 86
        '
        'LinkedDepViewScale
        '
        Me.LinkedDepViewScale.HeaderText = "Scale"
        Me.LinkedDepViewScale.Name = "LinkedDepViewScale"
        Me.LinkedDepViewScale.ReadOnly = True
        Me.LinkedDepViewScale.Width = 59
        '
        'LinkedDepViewDependency
        '
        Me.LinkedDepViewDependency.HeaderText = "Dependency"
        Me.LinkedDepViewDependency.Name = "LinkedDepViewDependency"
        Me.LinkedDepViewDependency.ReadOnly = True
        Me.LinkedDepViewDependency.Width = 98
        '
        'GroupBox11
        '
        Me.GroupBox11.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox11.Controls.Add(Me.RemoveDependentsButton)
        Me.GroupBox11.Controls.Add(Me.SelectParentViewsDataGridView)
        Me.GroupBox11.Location = New System.Drawing.Point(27, 32)
        Me.GroupBox11.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.GroupBox11.Size = New System.Drawing.Size(631, 302)
        Me.GroupBox11.TabIndex = 15
        Me.GroupBox11.TabStop = False
        Me.GroupBox11.Text = "Select Existing Parent Plan Views from Current Model"
        '
        'RemoveDependentsButton
        '
        Me.RemoveDependentsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.RemoveDependentsButton.Location = New System.Drawing.Point(258, 269)
        Me.RemoveDependentsButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.RemoveDependentsButton.Name = "RemoveDependentsButton"
        Me.RemoveDependentsButton.Size = New System.Drawing.Size(350, 27)
        Me.RemoveDependentsButton.TabIndex = 14
        Me.RemoveDependentsButton.Text = "Remove Existing Dependents from Selected"
        Me.RemoveDependentsButton.UseVisualStyleBackColor = True
        '
        'SelectParentViewsDataGridView
        '
        Me.SelectParentViewsDataGridView.AllowUserToAddRows = False
        DataGridViewCellStyle18.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.SelectParentViewsDataGridView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle18
        Me.SelectParentViewsDataGridView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.SelectParentViewsDataGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.SelectParentViewsDataGridView.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.SelectParentViewsDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.SelectParentViewsDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ParentViewName, Me.ParentViewScale, Me.ParentViewLevel, Me.ParentViewHasDependents, Me.ParentElemIDColumn})
        Me.SelectParentViewsDataGridView.Location = New System.Drawing.Point(18, 22)
        Me.SelectParentViewsDataGridView.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.SelectParentViewsDataGridView.Name = "SelectParentViewsDataGridView"
        Me.SelectParentViewsDataGridView.RowHeadersVisible = False
        Me.SelectParentViewsDataGridView.Size = New System.Drawing.Size(590, 228)
        Me.SelectParentViewsDataGridView.TabIndex = 10
        '
        'ParentViewName
        '
        Me.ParentViewName.HeaderText = "Name"
        Me.ParentViewName.Name = "ParentViewName"
        Me.ParentViewName.ReadOnly = True
        Me.ParentViewName.Width = 64
        '
        'ParentViewScale
        '
        Me.ParentViewScale.HeaderText = "Scale"
        Me.ParentViewScale.Name = "ParentViewScale"
        Me.ParentViewScale.ReadOnly = True
        Me.ParentViewScale.Width = 59
        '
        'ParentViewLevel
        '
        Me.ParentViewLevel.HeaderText = "Level"
        Me.ParentViewLevel.Name = "ParentViewLevel"
        Me.ParentViewLevel.ReadOnly = True
        Me.ParentViewLevel.Width = 59
        '
        'ParentViewHasDependents
        '
        Me.ParentViewHasDependents.HeaderText = "Has Dependents?"
        Me.ParentViewHasDependents.Name = "ParentViewHasDependents"
        Me.ParentViewHasDependents.ReadOnly = True
        Me.ParentViewHasDependents.Width = 113
        '
        'ParentElemIDColumn
        '
        Me.ParentElemIDColumn.HeaderText = "ElementID"
        Me.ParentElemIDColumn.Name = "ParentElemIDColumn"
        Me.ParentElemIDColumn.Visible = False
        '
        'GroupBox6
        '
        Me.GroupBox6.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox6.BackColor = System.Drawing.Color.AliceBlue
    End Sub

End Class
