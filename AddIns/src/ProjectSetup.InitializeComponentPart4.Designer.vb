Partial Class ProjectSetup
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart4()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.GroupBox6.Controls.Add(Me.CreateDependentsFromLinkRadioButton)
        Me.GroupBox6.Controls.Add(Me.DepLinkNamingLabel)
        Me.GroupBox6.Controls.Add(Me.DependentNamesDataGridView)
        Me.GroupBox6.Controls.Add(Me.CreateDependentsFromScopeRadioButton)
        Me.GroupBox6.Controls.Add(Me.CreateDependentsFromScopeBoxButton)
        Me.GroupBox6.Controls.Add(Me.DepScopeNamingLabel)
        Me.GroupBox6.Controls.Add(Me.ProjectScopeBoxesCheckedListBox)
        Me.GroupBox6.Controls.Add(Me.SelectScopeBoxLabel)
        Me.GroupBox6.Controls.Add(Me.SelectParentLabel)
        Me.GroupBox6.Location = New System.Drawing.Point(27, 342)
        Me.GroupBox6.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.GroupBox6.Size = New System.Drawing.Size(631, 316)
        Me.GroupBox6.TabIndex = 12
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Create Dependents"
        '
        'CreateDependentsFromLinkRadioButton
        '
        Me.CreateDependentsFromLinkRadioButton.AutoSize = True
        Me.CreateDependentsFromLinkRadioButton.Location = New System.Drawing.Point(267, 18)
        Me.CreateDependentsFromLinkRadioButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.CreateDependentsFromLinkRadioButton.Name = "CreateDependentsFromLinkRadioButton"
        Me.CreateDependentsFromLinkRadioButton.Size = New System.Drawing.Size(270, 19)
        Me.CreateDependentsFromLinkRadioButton.TabIndex = 7
        Me.CreateDependentsFromLinkRadioButton.Text = "Match Dependents in Current or Linked Model"
        Me.CreateDependentsFromLinkRadioButton.UseVisualStyleBackColor = True
        '
        'DepLinkNamingLabel
        '
        Me.DepLinkNamingLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.DepLinkNamingLabel.AutoSize = True
        Me.DepLinkNamingLabel.Location = New System.Drawing.Point(16, 246)
        Me.DepLinkNamingLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.DepLinkNamingLabel.Name = "DepLinkNamingLabel"
        Me.DepLinkNamingLabel.Size = New System.Drawing.Size(197, 30)
        Me.DepLinkNamingLabel.TabIndex = 8
        Me.DepLinkNamingLabel.Text = "Naming Convention:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "   [Parent Name] - [Name Appendix]"
        Me.DepLinkNamingLabel.Visible = False
        '
        'DependentNamesDataGridView
        '
        DataGridViewCellStyle8.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.DependentNamesDataGridView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle8
        Me.DependentNamesDataGridView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.DependentNamesDataGridView.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.DependentNamesDataGridView.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.DependentNamesDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DependentNamesDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn2, Me.DependentViewExtentsColumn})
        Me.DependentNamesDataGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle9.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle9.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle9.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle9.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DependentNamesDataGridView.DefaultCellStyle = DataGridViewCellStyle9
        Me.DependentNamesDataGridView.Location = New System.Drawing.Point(20, 60)
        Me.DependentNamesDataGridView.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.DependentNamesDataGridView.Name = "DependentNamesDataGridView"
        Me.DependentNamesDataGridView.RowHeadersWidth = 25
        Me.DependentNamesDataGridView.Size = New System.Drawing.Size(588, 177)
        Me.DependentNamesDataGridView.TabIndex = 4
        Me.DependentNamesDataGridView.Visible = False
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "Name Appendix"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.Width = 107
        '
        'DependentViewExtentsColumn
        '
        DataGridViewCellStyle10.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.DependentViewExtentsColumn.DefaultCellStyle = DataGridViewCellStyle10
        Me.DependentViewExtentsColumn.HeaderText = "View Crop Region"
        Me.DependentViewExtentsColumn.Name = "DependentViewExtentsColumn"
        Me.DependentViewExtentsColumn.ReadOnly = True
        Me.DependentViewExtentsColumn.Width = 115
        '
        'CreateDependentsFromScopeRadioButton
        '
        Me.CreateDependentsFromScopeRadioButton.AutoSize = True
        Me.CreateDependentsFromScopeRadioButton.Checked = True
        Me.CreateDependentsFromScopeRadioButton.Location = New System.Drawing.Point(31, 18)
        Me.CreateDependentsFromScopeRadioButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.CreateDependentsFromScopeRadioButton.Name = "CreateDependentsFromScopeRadioButton"
        Me.CreateDependentsFromScopeRadioButton.Size = New System.Drawing.Size(121, 19)
        Me.CreateDependentsFromScopeRadioButton.TabIndex = 6
        Me.CreateDependentsFromScopeRadioButton.TabStop = True
        Me.CreateDependentsFromScopeRadioButton.Text = "From Scope Boxes"
        Me.CreateDependentsFromScopeRadioButton.UseVisualStyleBackColor = True
        '
        'CreateDependentsFromScopeBoxButton
        '
        Me.CreateDependentsFromScopeBoxButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CreateDependentsFromScopeBoxButton.Location = New System.Drawing.Point(18, 283)
        Me.CreateDependentsFromScopeBoxButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.CreateDependentsFromScopeBoxButton.Name = "CreateDependentsFromScopeBoxButton"
        Me.CreateDependentsFromScopeBoxButton.Size = New System.Drawing.Size(590, 27)
        Me.CreateDependentsFromScopeBoxButton.TabIndex = 5
        Me.CreateDependentsFromScopeBoxButton.Text = "Create for Selected Parent Views"
        Me.CreateDependentsFromScopeBoxButton.UseVisualStyleBackColor = True
        '
        'DepScopeNamingLabel
        '
        Me.DepScopeNamingLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.DepScopeNamingLabel.AutoSize = True
        Me.DepScopeNamingLabel.Location = New System.Drawing.Point(16, 246)
        Me.DepScopeNamingLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.DepScopeNamingLabel.Name = "DepScopeNamingLabel"
        Me.DepScopeNamingLabel.Size = New System.Drawing.Size(201, 30)
        Me.DepScopeNamingLabel.TabIndex = 4
        Me.DepScopeNamingLabel.Text = "Naming Convention:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "   [Parent Name] - [Scope " &
    "Box Name]"
        '
        'ProjectScopeBoxesCheckedListBox
        '
        Me.ProjectScopeBoxesCheckedListBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ProjectScopeBoxesCheckedListBox.CheckOnClick = True
        Me.ProjectScopeBoxesCheckedListBox.FormattingEnabled = True
        Me.ProjectScopeBoxesCheckedListBox.Location = New System.Drawing.Point(20, 60)
        Me.ProjectScopeBoxesCheckedListBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ProjectScopeBoxesCheckedListBox.Name = "ProjectScopeBoxesCheckedListBox"
        Me.ProjectScopeBoxesCheckedListBox.Size = New System.Drawing.Size(587, 112)
        Me.ProjectScopeBoxesCheckedListBox.Sorted = True
        Me.ProjectScopeBoxesCheckedListBox.TabIndex = 2
        '
        'SelectScopeBoxLabel
        '
        Me.SelectScopeBoxLabel.AutoSize = True
        Me.SelectScopeBoxLabel.Location = New System.Drawing.Point(16, 43)
        Me.SelectScopeBoxLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.SelectScopeBoxLabel.Name = "SelectScopeBoxLabel"
        Me.SelectScopeBoxLabel.Size = New System.Drawing.Size(181, 15)
        Me.SelectScopeBoxLabel.TabIndex = 3
        Me.SelectScopeBoxLabel.Text = "Select Project Scope Boxes Below"
        '
        'SelectParentLabel
        '
        Me.SelectParentLabel.AutoSize = True
        Me.SelectParentLabel.Location = New System.Drawing.Point(16, 43)
        Me.SelectParentLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.SelectParentLabel.Name = "SelectParentLabel"
        Me.SelectParentLabel.Size = New System.Drawing.Size(235, 15)
        Me.SelectParentLabel.TabIndex = 7
        Me.SelectParentLabel.Text = "Select Parent in Linked View List at Right ->"
        Me.SelectParentLabel.Visible = False
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.ManageViewsSearchTextBox)
        Me.TabPage5.Controls.Add(Me.GroupBox5)
        Me.TabPage5.Controls.Add(Me.Label7)
        Me.TabPage5.Location = New System.Drawing.Point(204, 4)
        Me.TabPage5.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TabPage5.Size = New System.Drawing.Size(1378, 662)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "MANAGE VIEWS AND VIEWPORTS"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'ManageViewsSearchTextBox
        '
        Me.ManageViewsSearchTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ManageViewsSearchTextBox.Location = New System.Drawing.Point(1021, 7)
        Me.ManageViewsSearchTextBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ManageViewsSearchTextBox.Name = "ManageViewsSearchTextBox"
        Me.ManageViewsSearchTextBox.Size = New System.Drawing.Size(265, 23)
        Me.ManageViewsSearchTextBox.TabIndex = 14
        '
        'GroupBox5
        '
        Me.GroupBox5.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox5.Controls.Add(Me.ShowLinkViewLocationsCheckBox)
        Me.GroupBox5.Controls.Add(Me.LabelNumSelectedViews)
        Me.GroupBox5.Controls.Add(Me.ComputeSelectedButton)
        Me.GroupBox5.Controls.Add(Me.ManageViewportLocationsCheckBox)
        Me.GroupBox5.Controls.Add(Me.ManageViewsPasteXYButton)
        Me.GroupBox5.Controls.Add(Me.LinkedViewportsDataGridView)
        Me.GroupBox5.Controls.Add(Me.ManageViewsEditInExcelButton)
        Me.GroupBox5.Controls.Add(Me.GroupBox17)
        Me.GroupBox5.Controls.Add(Me.ManageViewsReloadExcelButton)
        Me.GroupBox5.Controls.Add(Me.ManageViewsApplyChangesButton)
        Me.GroupBox5.Controls.Add(Me.GroupBox18)
        Me.GroupBox5.Controls.Add(Me.ManageViewsDiscardButton)
        Me.GroupBox5.Controls.Add(Me.ManageViewsDataGridView)
        Me.GroupBox5.Controls.Add(Me.LinkedViewportsLabel)
        Me.GroupBox5.Controls.Add(Me.ManageviewspasteLabel)
        Me.GroupBox5.Location = New System.Drawing.Point(23, 31)
        Me.GroupBox5.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.GroupBox5.Size = New System.Drawing.Size(1325, 627)
        Me.GroupBox5.TabIndex = 13
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Manage Views (Make edits then click 'Apply Changes') [Use the Parameter Transform" &
    "er for control over additional parameters and properties]"
        '
        'ShowLinkViewLocationsCheckBox
        '
        Me.ShowLinkViewLocationsCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ShowLinkViewLocationsCheckBox.AutoSize = True
        Me.ShowLinkViewLocationsCheckBox.Location = New System.Drawing.Point(619, 508)
        Me.ShowLinkViewLocationsCheckBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ShowLinkViewLocationsCheckBox.Name = "ShowLinkViewLocationsCheckBox"
        Me.ShowLinkViewLocationsCheckBox.Size = New System.Drawing.Size(162, 19)
        Me.ShowLinkViewLocationsCheckBox.TabIndex = 53
        Me.ShowLinkViewLocationsCheckBox.Text = "Show Link View Locations"
        Me.ShowLinkViewLocationsCheckBox.UseVisualStyleBackColor = True
        '
        'LabelNumSelectedViews
        '
        Me.LabelNumSelectedViews.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LabelNumSelectedViews.AutoSize = True
        Me.LabelNumSelectedViews.ForeColor = System.Drawing.Color.SteelBlue
        Me.LabelNumSelectedViews.Location = New System.Drawing.Point(14, 517)
        Me.LabelNumSelectedViews.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelNumSelectedViews.Name = "LabelNumSelectedViews"
        Me.LabelNumSelectedViews.Size = New System.Drawing.Size(93, 15)
        Me.LabelNumSelectedViews.TabIndex = 52
        Me.LabelNumSelectedViews.Text = "0 Selected Views"
        '
        'ComputeSelectedButton
        '
        Me.ComputeSelectedButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComputeSelectedButton.Location = New System.Drawing.Point(874, 482)
        Me.ComputeSelectedButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ComputeSelectedButton.Name = "ComputeSelectedButton"
        Me.ComputeSelectedButton.Size = New System.Drawing.Size(115, 27)
        Me.ComputeSelectedButton.TabIndex = 50
        Me.ComputeSelectedButton.Text = "Compute Selected"
        Me.ToolTip1.SetToolTip(Me.ComputeSelectedButton, "Compute the viewport locations for only the selected items.")
        Me.ComputeSelectedButton.UseVisualStyleBackColor = True
        '
        'ManageViewportLocationsCheckBox
        '
        Me.ManageViewportLocationsCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ManageViewportLocationsCheckBox.AutoSize = True
        Me.ManageViewportLocationsCheckBox.Location = New System.Drawing.Point(619, 487)
        Me.ManageViewportLocationsCheckBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ManageViewportLocationsCheckBox.Name = "ManageViewportLocationsCheckBox"
        Me.ManageViewportLocationsCheckBox.Size = New System.Drawing.Size(247, 19)
        Me.ManageViewportLocationsCheckBox.TabIndex = 49
        Me.ManageViewportLocationsCheckBox.Text = "Compute All View Title Locations (Slower)"
        Me.ManageViewportLocationsCheckBox.UseVisualStyleBackColor = True
        '
        'ManageViewsPasteXYButton
        '
        Me.ManageViewsPasteXYButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ManageViewsPasteXYButton.Location = New System.Drawing.Point(997, 482)
        Me.ManageViewsPasteXYButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ManageViewsPasteXYButton.Name = "ManageViewsPasteXYButton"
        Me.ManageViewsPasteXYButton.Size = New System.Drawing.Size(315, 27)
        Me.ManageViewsPasteXYButton.TabIndex = 46
        Me.ManageViewsPasteXYButton.Text = "<-- Paste X, Y to Selected Views/Viewports"
        Me.ManageViewsPasteXYButton.UseVisualStyleBackColor = True
        Me.ManageViewsPasteXYButton.Visible = False
        '
        'LinkedViewportsDataGridView
        '
        Me.LinkedViewportsDataGridView.AllowUserToAddRows = False
        DataGridViewCellStyle11.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.LinkedViewportsDataGridView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle11
        Me.LinkedViewportsDataGridView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LinkedViewportsDataGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.LinkedViewportsDataGridView.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.LinkedViewportsDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.LinkedViewportsDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn18, Me.DataGridViewTextBoxColumn19, Me.DataGridViewTextBoxColumn20, Me.Anchor, Me.DataGridViewTextBoxColumn21, Me.ViewportColumnY})
        Me.LinkedViewportsDataGridView.Location = New System.Drawing.Point(997, 37)
        Me.LinkedViewportsDataGridView.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.LinkedViewportsDataGridView.MultiSelect = False
        Me.LinkedViewportsDataGridView.Name = "LinkedViewportsDataGridView"
        Me.LinkedViewportsDataGridView.RowHeadersVisible = False
        Me.LinkedViewportsDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.LinkedViewportsDataGridView.Size = New System.Drawing.Size(315, 438)
        Me.LinkedViewportsDataGridView.TabIndex = 45
        Me.LinkedViewportsDataGridView.Visible = False
        '
        'DataGridViewTextBoxColumn18
        '
        Me.DataGridViewTextBoxColumn18.HeaderText = "Sheet Num"
        Me.DataGridViewTextBoxColumn18.Name = "DataGridViewTextBoxColumn18"
        Me.DataGridViewTextBoxColumn18.ReadOnly = True
        Me.DataGridViewTextBoxColumn18.Width = 91
        '
        'DataGridViewTextBoxColumn19
        '
        Me.DataGridViewTextBoxColumn19.HeaderText = "Sheet Name"
        Me.DataGridViewTextBoxColumn19.Name = "DataGridViewTextBoxColumn19"
        Me.DataGridViewTextBoxColumn19.ReadOnly = True
        Me.DataGridViewTextBoxColumn19.Width = 96
        '
        'DataGridViewTextBoxColumn20
        '
        Me.DataGridViewTextBoxColumn20.HeaderText = "View Name"
        Me.DataGridViewTextBoxColumn20.Name = "DataGridViewTextBoxColumn20"
        Me.DataGridViewTextBoxColumn20.ReadOnly = True
        Me.DataGridViewTextBoxColumn20.Width = 92
        '
        'Anchor
        '
        Me.Anchor.HeaderText = "Anchor"
        Me.Anchor.Name = "Anchor"
        Me.Anchor.ReadOnly = True
        Me.Anchor.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Anchor.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Anchor.Width = 52
        '
        'DataGridViewTextBoxColumn21
        '
        Me.DataGridViewTextBoxColumn21.HeaderText = "X"
        Me.DataGridViewTextBoxColumn21.Name = "DataGridViewTextBoxColumn21"
        Me.DataGridViewTextBoxColumn21.ReadOnly = True
        Me.DataGridViewTextBoxColumn21.Width = 39
        '
        'ViewportColumnY
        '
        Me.ViewportColumnY.HeaderText = "Y"
        Me.ViewportColumnY.Name = "ViewportColumnY"
        Me.ViewportColumnY.ReadOnly = True
        Me.ViewportColumnY.Width = 39
        '
        'ManageViewsEditInExcelButton
        '
        Me.ManageViewsEditInExcelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ManageViewsEditInExcelButton.Location = New System.Drawing.Point(160, 482)
        Me.ManageViewsEditInExcelButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ManageViewsEditInExcelButton.Name = "ManageViewsEditInExcelButton"
        Me.ManageViewsEditInExcelButton.Size = New System.Drawing.Size(110, 27)
        Me.ManageViewsEditInExcelButton.TabIndex = 43
        Me.ManageViewsEditInExcelButton.Text = "Edit in Excel"
        Me.ManageViewsEditInExcelButton.UseVisualStyleBackColor = True
        '
        'GroupBox17
        '
        Me.GroupBox17.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox17.Controls.Add(Me.ManageViewsReplaceButton)
        Me.GroupBox17.Controls.Add(Me.ManageViewsReplaceTextBox)
        Me.GroupBox17.Controls.Add(Me.ManageViewsFindTextBox)
        Me.GroupBox17.Controls.Add(Me.Label19)
        Me.GroupBox17.Controls.Add(Me.Label17)
        Me.GroupBox17.Location = New System.Drawing.Point(770, 535)
        Me.GroupBox17.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.GroupBox17.Name = "GroupBox17"
        Me.GroupBox17.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.GroupBox17.Size = New System.Drawing.Size(341, 84)
        Me.GroupBox17.TabIndex = 40
        Me.GroupBox17.TabStop = False
        Me.GroupBox17.Text = "Find/Replace in Selected View Names"
        '
        'ManageViewsReplaceButton
        '
        Me.ManageViewsReplaceButton.Location = New System.Drawing.Point(239, 46)
        Me.ManageViewsReplaceButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ManageViewsReplaceButton.Name = "ManageViewsReplaceButton"
        Me.ManageViewsReplaceButton.Size = New System.Drawing.Size(88, 27)
        Me.ManageViewsReplaceButton.TabIndex = 4
        Me.ManageViewsReplaceButton.Text = "Replace"
        Me.ToolTip1.SetToolTip(Me.ManageViewsReplaceButton, "Applies changes to list above.  You must use the 'Apply Changes' button to make t" &
        "he changes to the model.")
        Me.ManageViewsReplaceButton.UseVisualStyleBackColor = True
        '
        'ManageViewsReplaceTextBox
        '
        Me.ManageViewsReplaceTextBox.Location = New System.Drawing.Point(115, 48)
        Me.ManageViewsReplaceTextBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ManageViewsReplaceTextBox.Name = "ManageViewsReplaceTextBox"
        Me.ManageViewsReplaceTextBox.Size = New System.Drawing.Size(116, 23)
        Me.ManageViewsReplaceTextBox.TabIndex = 3
        '
        'ManageViewsFindTextBox
        '
        Me.ManageViewsFindTextBox.Location = New System.Drawing.Point(115, 20)
        Me.ManageViewsFindTextBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ManageViewsFindTextBox.Name = "ManageViewsFindTextBox"
        Me.ManageViewsFindTextBox.Size = New System.Drawing.Size(116, 23)
        Me.ManageViewsFindTextBox.TabIndex = 2
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(21, 52)
        Me.Label19.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(79, 15)
        Me.Label19.TabIndex = 1
        Me.Label19.Text = "Replace With:"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(21, 23)
        Me.Label17.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(33, 15)
        Me.Label17.TabIndex = 0
        Me.Label17.Text = "Find:"
        '
        'ManageViewsReloadExcelButton
        '
        Me.ManageViewsReloadExcelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ManageViewsReloadExcelButton.Location = New System.Drawing.Point(18, 482)
        Me.ManageViewsReloadExcelButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ManageViewsReloadExcelButton.Name = "ManageViewsReloadExcelButton"
        Me.ManageViewsReloadExcelButton.Size = New System.Drawing.Size(135, 27)
        Me.ManageViewsReloadExcelButton.TabIndex = 44
        Me.ManageViewsReloadExcelButton.Text = "Reload from Excel"
        Me.ManageViewsReloadExcelButton.UseVisualStyleBackColor = True
        '
        'ManageViewsApplyChangesButton
        '
        Me.ManageViewsApplyChangesButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ManageViewsApplyChangesButton.Location = New System.Drawing.Point(448, 482)
        Me.ManageViewsApplyChangesButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ManageViewsApplyChangesButton.Name = "ManageViewsApplyChangesButton"
        Me.ManageViewsApplyChangesButton.Size = New System.Drawing.Size(139, 27)
        Me.ManageViewsApplyChangesButton.TabIndex = 42
        Me.ManageViewsApplyChangesButton.Text = "Apply Changes"
        Me.ManageViewsApplyChangesButton.UseVisualStyleBackColor = True
        '
        'GroupBox18
        '
        Me.GroupBox18.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox18.Controls.Add(Me.ButtonMinAnnotationCrop)
        Me.GroupBox18.Controls.Add(Me.ResetViewportButton)
        Me.GroupBox18.Controls.Add(Me.ManageViewsDeleteButton)
        Me.GroupBox18.Controls.Add(Me.ManageViewsLockTemplateButton)
        Me.GroupBox18.Controls.Add(Me.ManageViewsApplyTemplateButton)
        Me.GroupBox18.Controls.Add(Me.ManageViewsTagRoomsButton)
        Me.GroupBox18.Controls.Add(Me.ManageViewsDuplicateButton)
        Me.GroupBox18.Location = New System.Drawing.Point(18, 535)
        Me.GroupBox18.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.GroupBox18.Name = "GroupBox18"
        Me.GroupBox18.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.GroupBox18.Size = New System.Drawing.Size(746, 84)
        Me.GroupBox18.TabIndex = 41
        Me.GroupBox18.TabStop = False
        Me.GroupBox18.Text = "For Selected Views:"
        '
        'ButtonMinAnnotationCrop
        '
        Me.ButtonMinAnnotationCrop.Location = New System.Drawing.Point(493, 50)
        Me.ButtonMinAnnotationCrop.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ButtonMinAnnotationCrop.Name = "ButtonMinAnnotationCrop"
        Me.ButtonMinAnnotationCrop.Size = New System.Drawing.Size(245, 27)
        Me.ButtonMinAnnotationCrop.TabIndex = 53
        Me.ButtonMinAnnotationCrop.TabStop = False
        Me.ButtonMinAnnotationCrop.Text = "Minimize Annotation Crop"
        Me.ButtonMinAnnotationCrop.UseVisualStyleBackColor = True
        '
        'ResetViewportButton
        '
        Me.ResetViewportButton.Location = New System.Drawing.Point(493, 16)
        Me.ResetViewportButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ResetViewportButton.Name = "ResetViewportButton"
        Me.ResetViewportButton.Size = New System.Drawing.Size(245, 27)
        Me.ResetViewportButton.TabIndex = 46
        Me.ResetViewportButton.TabStop = False
        Me.ResetViewportButton.Text = "Reset Viewport Title Position"
        Me.ResetViewportButton.UseVisualStyleBackColor = True
        '
        'ManageViewsDeleteButton
        '
        Me.ManageViewsDeleteButton.Location = New System.Drawing.Point(14, 16)
        Me.ManageViewsDeleteButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ManageViewsDeleteButton.Name = "ManageViewsDeleteButton"
        Me.ManageViewsDeleteButton.Size = New System.Drawing.Size(86, 27)
        Me.ManageViewsDeleteButton.TabIndex = 45
        Me.ManageViewsDeleteButton.TabStop = False
        Me.ManageViewsDeleteButton.Text = "Delete"
        Me.ManageViewsDeleteButton.UseVisualStyleBackColor = True
        '
        'ManageViewsLockTemplateButton
        '
        Me.ManageViewsLockTemplateButton.Location = New System.Drawing.Point(217, 50)
        Me.ManageViewsLockTemplateButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ManageViewsLockTemplateButton.Name = "ManageViewsLockTemplateButton"
        Me.ManageViewsLockTemplateButton.Size = New System.Drawing.Size(270, 27)
        Me.ManageViewsLockTemplateButton.TabIndex = 44
        Me.ManageViewsLockTemplateButton.TabStop = False
        Me.ManageViewsLockTemplateButton.Text = "Lock to view template..."
        Me.ManageViewsLockTemplateButton.UseVisualStyleBackColor = True
        '
        'ManageViewsApplyTemplateButton
        '
        Me.ManageViewsApplyTemplateButton.Location = New System.Drawing.Point(217, 16)
        Me.ManageViewsApplyTemplateButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ManageViewsApplyTemplateButton.Name = "ManageViewsApplyTemplateButton"
        Me.ManageViewsApplyTemplateButton.Size = New System.Drawing.Size(270, 27)
        Me.ManageViewsApplyTemplateButton.TabIndex = 43
        Me.ManageViewsApplyTemplateButton.TabStop = False
        Me.ManageViewsApplyTemplateButton.Text = "Apply View Template Settings..."
        Me.ManageViewsApplyTemplateButton.UseVisualStyleBackColor = True
        '
        'ManageViewsTagRoomsButton
        '
        Me.ManageViewsTagRoomsButton.Location = New System.Drawing.Point(14, 50)
        Me.ManageViewsTagRoomsButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ManageViewsTagRoomsButton.Name = "ManageViewsTagRoomsButton"
        Me.ManageViewsTagRoomsButton.Size = New System.Drawing.Size(196, 27)
        Me.ManageViewsTagRoomsButton.TabIndex = 42
        Me.ManageViewsTagRoomsButton.TabStop = False
        Me.ManageViewsTagRoomsButton.Text = "Tag All Rooms/Spaces"
        Me.ManageViewsTagRoomsButton.UseVisualStyleBackColor = True
        '
        'ManageViewsDuplicateButton
        '
        Me.ManageViewsDuplicateButton.Location = New System.Drawing.Point(107, 16)
        Me.ManageViewsDuplicateButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ManageViewsDuplicateButton.Name = "ManageViewsDuplicateButton"
        Me.ManageViewsDuplicateButton.Size = New System.Drawing.Size(103, 27)
        Me.ManageViewsDuplicateButton.TabIndex = 41
        Me.ManageViewsDuplicateButton.TabStop = False
        Me.ManageViewsDuplicateButton.Text = "Duplicate"
        Me.ManageViewsDuplicateButton.UseVisualStyleBackColor = True
        '
        'ManageViewsDiscardButton
        '
        Me.ManageViewsDiscardButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ManageViewsDiscardButton.Location = New System.Drawing.Point(303, 482)
        Me.ManageViewsDiscardButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ManageViewsDiscardButton.Name = "ManageViewsDiscardButton"
        Me.ManageViewsDiscardButton.Size = New System.Drawing.Size(138, 27)
        Me.ManageViewsDiscardButton.TabIndex = 39
        Me.ManageViewsDiscardButton.Text = "Discard Changes"
        Me.ManageViewsDiscardButton.UseVisualStyleBackColor = True
        '
        'ManageViewsDataGridView
        '
        Me.ManageViewsDataGridView.AllowUserToAddRows = False
        DataGridViewCellStyle12.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ManageViewsDataGridView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle12
        Me.ManageViewsDataGridView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ManageViewsDataGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.ManageViewsDataGridView.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ManageViewsDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ManageViewsDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColumnElementID, Me.DataGridViewTextBoxColumn10, Me.ManageViewsGridSheetNum, Me.ManageViewsGridScopeBox, Me.ScaleColumn1, Me.DataGridViewTextBoxColumn13, Me.DataGridViewTextBoxColumn14, Me.ManageViewsGridPhase, Me.ManageViewsGridPhaseFilter, Me.ViewportAnchor, Me.ManageViewsGridViewportX, Me.ManageViewsGridViewportY, Me.ColumnTitleOnSheet, Me.ManageViewsGridViewportType, Me.ViewTitleLineLengthColumn, Me.ViewTitleOffsetXColumn, Me.ViewTitleOffsetYColumn})
        Me.ManageViewsDataGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.ManageViewsDataGridView.Location = New System.Drawing.Point(18, 22)
        Me.ManageViewsDataGridView.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ManageViewsDataGridView.Name = "ManageViewsDataGridView"
        Me.ManageViewsDataGridView.RowHeadersWidth = 25
        Me.ManageViewsDataGridView.Size = New System.Drawing.Size(1295, 453)
        Me.ManageViewsDataGridView.TabIndex = 36
        '
        'ColumnElementID
        '
        Me.ColumnElementID.Frozen = True
        Me.ColumnElementID.HeaderText = "ElementID"
        Me.ColumnElementID.Name = "ColumnElementID"
        Me.ColumnElementID.ReadOnly = True
        Me.ColumnElementID.Visible = False
        Me.ColumnElementID.Width = 86
        '
        'DataGridViewTextBoxColumn10
        '
        Me.DataGridViewTextBoxColumn10.Frozen = True
        Me.DataGridViewTextBoxColumn10.HeaderText = "View Name"
        Me.DataGridViewTextBoxColumn10.Name = "DataGridViewTextBoxColumn10"
        Me.DataGridViewTextBoxColumn10.Width = 85
        '
        'ManageViewsGridSheetNum
        '
        Me.ManageViewsGridSheetNum.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ManageViewsGridSheetNum.Frozen = True
        Me.ManageViewsGridSheetNum.HeaderText = "Sheet Num"
        Me.ManageViewsGridSheetNum.Name = "ManageViewsGridSheetNum"
        Me.ManageViewsGridSheetNum.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ManageViewsGridSheetNum.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.ManageViewsGridSheetNum.Width = 84
        '
        'ManageViewsGridScopeBox
        '
        Me.ManageViewsGridScopeBox.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ManageViewsGridScopeBox.HeaderText = "Scope Box"
        Me.ManageViewsGridScopeBox.Name = "ManageViewsGridScopeBox"
        Me.ManageViewsGridScopeBox.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ManageViewsGridScopeBox.Sorted = True
        Me.ManageViewsGridScopeBox.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.ManageViewsGridScopeBox.Width = 79
        '
        'ScaleColumn1
        '
        Me.ScaleColumn1.HeaderText = "Scale"
        Me.ScaleColumn1.Name = "ScaleColumn1"
        Me.ScaleColumn1.Width = 59
        '
        'DataGridViewTextBoxColumn13
        '
        Me.DataGridViewTextBoxColumn13.HeaderText = "Level"
        Me.DataGridViewTextBoxColumn13.Name = "DataGridViewTextBoxColumn13"
        Me.DataGridViewTextBoxColumn13.ReadOnly = True
        Me.DataGridViewTextBoxColumn13.Width = 59
        '
        'DataGridViewTextBoxColumn14
        '
        Me.DataGridViewTextBoxColumn14.HeaderText = "View Type"
        Me.DataGridViewTextBoxColumn14.Name = "DataGridViewTextBoxColumn14"
        Me.DataGridViewTextBoxColumn14.ReadOnly = True
        Me.DataGridViewTextBoxColumn14.Width = 79
        '
        'ManageViewsGridPhase
        '
        Me.ManageViewsGridPhase.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ManageViewsGridPhase.HeaderText = "Phase"
        Me.ManageViewsGridPhase.Name = "ManageViewsGridPhase"
        Me.ManageViewsGridPhase.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ManageViewsGridPhase.Sorted = True
        Me.ManageViewsGridPhase.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.ManageViewsGridPhase.Width = 63
        '
        'ManageViewsGridPhaseFilter
        '
        Me.ManageViewsGridPhaseFilter.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ManageViewsGridPhaseFilter.HeaderText = "Phase Filter"
        Me.ManageViewsGridPhaseFilter.Name = "ManageViewsGridPhaseFilter"
        Me.ManageViewsGridPhaseFilter.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ManageViewsGridPhaseFilter.Sorted = True
        Me.ManageViewsGridPhaseFilter.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.ManageViewsGridPhaseFilter.Width = 85
        '
        'ViewportAnchor
        '
        Me.ViewportAnchor.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ViewportAnchor.HeaderText = "Viewport Anchor"
        Me.ViewportAnchor.Items.AddRange(New Object() {"", "View Origin", "Center", "Top Left", "Top Right", "Bottom Right", "Bottom Left"})
        Me.ViewportAnchor.Name = "ViewportAnchor"
        Me.ViewportAnchor.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.ViewportAnchor.Width = 111
        '
        'ManageViewsGridViewportX
        '
        Me.ManageViewsGridViewportX.HeaderText = "Viewport X"
        Me.ManageViewsGridViewportX.Name = "ManageViewsGridViewportX"
        Me.ManageViewsGridViewportX.Width = 82
        '
        'ManageViewsGridViewportY
        '
        Me.ManageViewsGridViewportY.HeaderText = "Viewport Y"
        Me.ManageViewsGridViewportY.Name = "ManageViewsGridViewportY"
        Me.ManageViewsGridViewportY.Width = 82
        '
        'ColumnTitleOnSheet
        '
        Me.ColumnTitleOnSheet.HeaderText = "Title On Sheet"
        Me.ColumnTitleOnSheet.Name = "ColumnTitleOnSheet"
        Me.ColumnTitleOnSheet.Width = 97
        '
        'ManageViewsGridViewportType
        '
        Me.ManageViewsGridViewportType.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ManageViewsGridViewportType.HeaderText = "Viewport Type"
        Me.ManageViewsGridViewportType.Name = "ManageViewsGridViewportType"
        Me.ManageViewsGridViewportType.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.ManageViewsGridViewportType.Width = 98
        '
        'ViewTitleLineLengthColumn
        '
        Me.ViewTitleLineLengthColumn.HeaderText = "View Title Line Length"
        Me.ViewTitleLineLengthColumn.Name = "ViewTitleLineLengthColumn"
        Me.ViewTitleLineLengthColumn.Width = 102
        '
        'ViewTitleOffsetXColumn
        '
        Me.ViewTitleOffsetXColumn.HeaderText = "View Title Offset X"
        Me.ViewTitleOffsetXColumn.Name = "ViewTitleOffsetXColumn"
        Me.ViewTitleOffsetXColumn.Width = 117
        '
        'ViewTitleOffsetYColumn
        '
        Me.ViewTitleOffsetYColumn.HeaderText = "View Title Offset Y"
        Me.ViewTitleOffsetYColumn.Name = "ViewTitleOffsetYColumn"
        Me.ViewTitleOffsetYColumn.Width = 117
        '
        'LinkedViewportsLabel
        '
        Me.LinkedViewportsLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LinkedViewportsLabel.AutoSize = True
        Me.LinkedViewportsLabel.Location = New System.Drawing.Point(1037, 18)
        Me.LinkedViewportsLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LinkedViewportsLabel.Name = "LinkedViewportsLabel"
        Me.LinkedViewportsLabel.Size = New System.Drawing.Size(232, 15)
        Me.LinkedViewportsLabel.TabIndex = 48
        Me.LinkedViewportsLabel.Text = "Linked Model Viewport Locations on Sheet"
        Me.LinkedViewportsLabel.Visible = False
        '
        'ManageviewspasteLabel
        '
        Me.ManageviewspasteLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ManageviewspasteLabel.AutoSize = True
        Me.ManageviewspasteLabel.Location = New System.Drawing.Point(1000, 512)
        Me.ManageviewspasteLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.ManageviewspasteLabel.Name = "ManageviewspasteLabel"
        Me.ManageviewspasteLabel.Size = New System.Drawing.Size(274, 15)
        Me.ManageviewspasteLabel.TabIndex = 47
        Me.ManageviewspasteLabel.Text = "Note: Only applies to views w/ viewports on sheets"
        Me.ManageviewspasteLabel.Visible = False
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(968, 13)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(45, 15)
        Me.Label7.TabIndex = 15
        Me.Label7.Text = "Search:"
        '
        'TabPage6
        '
        Me.TabPage6.Controls.Add(Me.GroupBox19)
        Me.TabPage6.Location = New System.Drawing.Point(204, 4)
        Me.TabPage6.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TabPage6.Size = New System.Drawing.Size(1378, 662)
        Me.TabPage6.TabIndex = 5
        Me.TabPage6.Text = "MANAGE SHEETS"
        Me.TabPage6.UseVisualStyleBackColor = True
        '
        'GroupBox19
        '
        Me.GroupBox19.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox19.Controls.Add(Me.Label27)
        Me.GroupBox19.Controls.Add(Me.ComboBoxSheetParams)
        Me.GroupBox19.Controls.Add(Me.LabelNumSelectedSheets)
        Me.GroupBox19.Controls.Add(Me.ManageSheetsSearchBox)
        Me.GroupBox19.Controls.Add(Me.Label12)
        Me.GroupBox19.Controls.Add(Me.Label8)
        Me.GroupBox19.Controls.Add(Me.RevisionToManageComboBox)
        Me.GroupBox19.Controls.Add(Me.ManageSheetsEditInExcelButton)
        Me.GroupBox19.Controls.Add(Me.GroupBox20)
        Me.GroupBox19.Controls.Add(Me.ManageSheetsReloadExcelButton)
        Me.GroupBox19.Controls.Add(Me.ManageSheetsApplyChangesButton)
        Me.GroupBox19.Controls.Add(Me.GroupBox21)
        Me.GroupBox19.Controls.Add(Me.ManageSheetsDiscardButton)
        Me.GroupBox19.Controls.Add(Me.ManageSheetsDataGridView)
        Me.GroupBox19.Location = New System.Drawing.Point(23, 13)
        Me.GroupBox19.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.GroupBox19.Name = "GroupBox19"
        Me.GroupBox19.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.GroupBox19.Size = New System.Drawing.Size(1325, 645)
        Me.GroupBox19.TabIndex = 14
        Me.GroupBox19.TabStop = False
        Me.GroupBox19.Text = "Manage Sheets (Make edits then click 'Apply Changes') [Use the Parameter Transform" &
    "er for control over additional parameters and properties]"
        '
        'Label27
        '
        Me.Label27.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(451, 507)
        Me.Label27.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(222, 15)
        Me.Label27.TabIndex = 53
        Me.Label27.Text = "Additional parameter for editing/sorting:"
        '
        'ComboBoxSheetParams
        '
        Me.ComboBoxSheetParams.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ComboBoxSheetParams.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.ComboBoxSheetParams.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ComboBoxSheetParams.FormattingEnabled = True
        Me.ComboBoxSheetParams.Location = New System.Drawing.Point(696, 503)
        Me.ComboBoxSheetParams.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ComboBoxSheetParams.Name = "ComboBoxSheetParams"
        Me.ComboBoxSheetParams.Size = New System.Drawing.Size(196, 23)
        Me.ComboBoxSheetParams.Sorted = True
        Me.ComboBoxSheetParams.TabIndex = 52
        '
        'LabelNumSelectedSheets
        '
        Me.LabelNumSelectedSheets.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LabelNumSelectedSheets.AutoSize = True
        Me.LabelNumSelectedSheets.ForeColor = System.Drawing.Color.SteelBlue
        Me.LabelNumSelectedSheets.Location = New System.Drawing.Point(14, 535)
        Me.LabelNumSelectedSheets.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelNumSelectedSheets.Name = "LabelNumSelectedSheets"
        Me.LabelNumSelectedSheets.Size = New System.Drawing.Size(97, 15)
        Me.LabelNumSelectedSheets.TabIndex = 50
        Me.LabelNumSelectedSheets.Text = "0 Selected Sheets"
        '
        'ManageSheetsSearchBox
        '
        Me.ManageSheetsSearchBox.Location = New System.Drawing.Point(553, 23)
        Me.ManageSheetsSearchBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ManageSheetsSearchBox.Name = "ManageSheetsSearchBox"
        Me.ManageSheetsSearchBox.Size = New System.Drawing.Size(265, 23)
        Me.ManageSheetsSearchBox.TabIndex = 47
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(338, 27)
        Me.Label12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(195, 15)
        Me.Label12.TabIndex = 48
        Me.Label12.Text = "Search in Sheet Number and Name:"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
    End Sub

End Class
