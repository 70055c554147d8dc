Partial Class ProjectSetup
    Inherits System.Windows.Forms.Form


    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart6()
        Dim DataGridViewCellStyle79 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ProjectSetup))
        '
        'DataGridViewTextBoxColumn23
        '
        Me.DataGridViewTextBoxColumn23.Width = 64
        '
        'WorksetsEditInExcelButton
        '
        Me.WorksetsEditInExcelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.WorksetsEditInExcelButton.Location = New System.Drawing.Point(174, 612)
        Me.WorksetsEditInExcelButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.WorksetsEditInExcelButton.Name = "WorksetsEditInExcelButton"
        Me.WorksetsEditInExcelButton.Size = New System.Drawing.Size(128, 27)
        Me.WorksetsEditInExcelButton.TabIndex = 43
        Me.WorksetsEditInExcelButton.Text = "Edit in Excel"
        Me.WorksetsEditInExcelButton.UseVisualStyleBackColor = True
        '
        'WorksetsReloadFromExcelButton
        '
        Me.WorksetsReloadFromExcelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.WorksetsReloadFromExcelButton.Location = New System.Drawing.Point(18, 612)
        Me.WorksetsReloadFromExcelButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.WorksetsReloadFromExcelButton.Name = "WorksetsReloadFromExcelButton"
        Me.WorksetsReloadFromExcelButton.Size = New System.Drawing.Size(149, 27)
        Me.WorksetsReloadFromExcelButton.TabIndex = 44
        Me.WorksetsReloadFromExcelButton.Text = "Reload from Excel"
        Me.WorksetsReloadFromExcelButton.UseVisualStyleBackColor = True
        '
        'WorksetsApplyChangesButton
        '
        Me.WorksetsApplyChangesButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WorksetsApplyChangesButton.Location = New System.Drawing.Point(610, 612)
        Me.WorksetsApplyChangesButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.WorksetsApplyChangesButton.Name = "WorksetsApplyChangesButton"
        Me.WorksetsApplyChangesButton.Size = New System.Drawing.Size(146, 27)
        Me.WorksetsApplyChangesButton.TabIndex = 42
        Me.WorksetsApplyChangesButton.Text = "Apply Changes"
        Me.WorksetsApplyChangesButton.UseVisualStyleBackColor = True
        '
        'WorksetsDiscardButton
        '
        Me.WorksetsDiscardButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WorksetsDiscardButton.Location = New System.Drawing.Point(454, 612)
        Me.WorksetsDiscardButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.WorksetsDiscardButton.Name = "WorksetsDiscardButton"
        Me.WorksetsDiscardButton.Size = New System.Drawing.Size(149, 27)
        Me.WorksetsDiscardButton.TabIndex = 39
        Me.WorksetsDiscardButton.Text = "Discard Changes"
        Me.WorksetsDiscardButton.UseVisualStyleBackColor = True
        '
        'WorksetsDataGridView
        '
        DataGridViewCellStyle79.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.WorksetsDataGridView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle79
        Me.WorksetsDataGridView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WorksetsDataGridView.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.WorksetsDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.WorksetsDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn16, Me.DataGridViewTextBoxColumn22})
        Me.WorksetsDataGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.WorksetsDataGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.WorksetsDataGridView.Location = New System.Drawing.Point(18, 22)
        Me.WorksetsDataGridView.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.WorksetsDataGridView.MultiSelect = False
        Me.WorksetsDataGridView.Name = "WorksetsDataGridView"
        Me.WorksetsDataGridView.RowHeadersVisible = False
        Me.WorksetsDataGridView.RowHeadersWidth = 25
        Me.WorksetsDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.WorksetsDataGridView.Size = New System.Drawing.Size(738, 583)
        Me.WorksetsDataGridView.TabIndex = 36
        '
        'DataGridViewTextBoxColumn16
        '
        Me.DataGridViewTextBoxColumn16.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.DataGridViewTextBoxColumn16.HeaderText = "ID"
        Me.DataGridViewTextBoxColumn16.Name = "DataGridViewTextBoxColumn16"
        Me.DataGridViewTextBoxColumn16.ReadOnly = True
        Me.DataGridViewTextBoxColumn16.Width = 43
        '
        'DataGridViewTextBoxColumn22
        '
        Me.DataGridViewTextBoxColumn22.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.DataGridViewTextBoxColumn22.HeaderText = "Workset Name"
        Me.DataGridViewTextBoxColumn22.Name = "DataGridViewTextBoxColumn22"
        Me.DataGridViewTextBoxColumn22.Width = 110
        '
        'WatchVideoButton
        '
        Me.WatchVideoButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WatchVideoButton.BackColor = System.Drawing.Color.White
        Me.WatchVideoButton.FlatAppearance.BorderSize = 3
        Me.WatchVideoButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.WatchVideoButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WatchVideoButton.ForeColor = System.Drawing.Color.Blue
        Me.WatchVideoButton.Location = New System.Drawing.Point(1275, 6)
        Me.WatchVideoButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.WatchVideoButton.Name = "WatchVideoButton"
        Me.WatchVideoButton.Size = New System.Drawing.Size(189, 31)
        Me.WatchVideoButton.TabIndex = 63
        Me.WatchVideoButton.Text = "WATCH DEMO VIDEO"
        Me.WatchVideoButton.UseVisualStyleBackColor = False
        '
        'ToolTip1
        '
        Me.ToolTip1.AutoPopDelay = 7000
        Me.ToolTip1.InitialDelay = 500
        Me.ToolTip1.ReshowDelay = 100
        Me.ToolTip1.Tag = ""
        '
        'LanguageOptionsButton
        '
        Me.LanguageOptionsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LanguageOptionsButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.LanguageOptionsButton.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LanguageOptionsButton.ForeColor = System.Drawing.Color.Black
        Me.LanguageOptionsButton.Location = New System.Drawing.Point(1471, 6)
        Me.LanguageOptionsButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.LanguageOptionsButton.Name = "LanguageOptionsButton"
        Me.LanguageOptionsButton.Size = New System.Drawing.Size(128, 31)
        Me.LanguageOptionsButton.TabIndex = 70
        Me.LanguageOptionsButton.Text = "Language Options"
        Me.ToolTip1.SetToolTip(Me.LanguageOptionsButton, "Language Options")
        Me.LanguageOptionsButton.UseVisualStyleBackColor = True
        '
        'ProgressBottomLabel
        '
        Me.ProgressBottomLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ProgressBottomLabel.AutoSize = True
        Me.ProgressBottomLabel.Location = New System.Drawing.Point(248, 725)
        Me.ProgressBottomLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.ProgressBottomLabel.Name = "ProgressBottomLabel"
        Me.ProgressBottomLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ProgressBottomLabel.Size = New System.Drawing.Size(44, 15)
        Me.ProgressBottomLabel.TabIndex = 1
        Me.ProgressBottomLabel.Text = "   Idle..."
        Me.ProgressBottomLabel.Visible = False
        '
        'ProgressBarBottom
        '
        Me.ProgressBarBottom.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgressBarBottom.Location = New System.Drawing.Point(420, 725)
        Me.ProgressBarBottom.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ProgressBarBottom.Name = "ProgressBarBottom"
        Me.ProgressBarBottom.Size = New System.Drawing.Size(1086, 15)
        Me.ProgressBarBottom.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ProgressBarBottom.TabIndex = 2
        Me.ProgressBarBottom.Visible = False
        '
        'Label10
        '
        Me.Label10.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(10, 730)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(162, 15)
        Me.Label10.TabIndex = 32
        Me.Label10.Text = "© 2010-2024 Jordan Sample"
        '
        'SearchTimer1
        '
        Me.SearchTimer1.Enabled = True
        Me.SearchTimer1.Interval = 500
        '
        'ProgressCancelButton
        '
        Me.ProgressCancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgressCancelButton.Location = New System.Drawing.Point(1512, 719)
        Me.ProgressCancelButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ProgressCancelButton.Name = "ProgressCancelButton"
        Me.ProgressCancelButton.Size = New System.Drawing.Size(88, 25)
        Me.ProgressCancelButton.TabIndex = 33
        Me.ProgressCancelButton.Text = "Cancel"
        Me.ProgressCancelButton.UseVisualStyleBackColor = True
        Me.ProgressCancelButton.Visible = False
        '
        'SheetsSearchTimer
        '
        Me.SheetsSearchTimer.Enabled = True
        Me.SheetsSearchTimer.Interval = 500
        '
        'InsertViewsSearchTimer
        '
        Me.InsertViewsSearchTimer.Enabled = True
        Me.InsertViewsSearchTimer.Interval = 500
        '
        'ViewUserGuideButton
        '
        Me.ViewUserGuideButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ViewUserGuideButton.BackColor = System.Drawing.Color.White
        Me.ViewUserGuideButton.FlatAppearance.BorderSize = 3
        Me.ViewUserGuideButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ViewUserGuideButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ViewUserGuideButton.ForeColor = System.Drawing.Color.Blue
        Me.ViewUserGuideButton.Location = New System.Drawing.Point(1098, 6)
        Me.ViewUserGuideButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ViewUserGuideButton.Name = "ViewUserGuideButton"
        Me.ViewUserGuideButton.Size = New System.Drawing.Size(170, 31)
        Me.ViewUserGuideButton.TabIndex = 72
        Me.ViewUserGuideButton.Text = "VIEW USER GUIDE"
        Me.ViewUserGuideButton.UseVisualStyleBackColor = False
        Me.ViewUserGuideButton.Visible = False
        '
        'DependentSearchTimer
        '
        Me.DependentSearchTimer.Enabled = True
        Me.DependentSearchTimer.Interval = 500
        '
        'DataGridViewTextBoxColumn27
        '
        Me.DataGridViewTextBoxColumn27.HeaderText = "ElementID"
        Me.DataGridViewTextBoxColumn27.Name = "DataGridViewTextBoxColumn27"
        Me.DataGridViewTextBoxColumn27.ReadOnly = True
        Me.DataGridViewTextBoxColumn27.Visible = False
        Me.DataGridViewTextBoxColumn27.Width = 86
        '
        'DataGridViewTextBoxColumn29
        '
        Me.DataGridViewTextBoxColumn29.HeaderText = "Sheet Num"
        Me.DataGridViewTextBoxColumn29.Name = "DataGridViewTextBoxColumn29"
        Me.DataGridViewTextBoxColumn29.Width = 91
        '
        'DataGridViewTextBoxColumn28
        '
        Me.DataGridViewTextBoxColumn28.HeaderText = "Sheet Name"
        Me.DataGridViewTextBoxColumn28.Name = "DataGridViewTextBoxColumn28"
        Me.DataGridViewTextBoxColumn28.Width = 96
        '
        'SheetCollectionColumn
        '
        Me.SheetCollectionColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.SheetCollectionColumn.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.SheetCollectionColumn.HeaderText = "Collection"
        Me.SheetCollectionColumn.Name = "SheetCollectionColumn"
        Me.SheetCollectionColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.SheetCollectionColumn.Width = 86
        '
        'ColumnPlaceholder
        '
        Me.ColumnPlaceholder.HeaderText = "Is Placeholder"
        Me.ColumnPlaceholder.Name = "ColumnPlaceholder"
        Me.ColumnPlaceholder.ReadOnly = True
        Me.ColumnPlaceholder.Width = 105
        '
        'AppearsInSheetList
        '
        Me.AppearsInSheetList.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.AppearsInSheetList.HeaderText = "Appears In Sheet List"
        Me.AppearsInSheetList.Items.AddRange(New Object() {"True", "False"})
        Me.AppearsInSheetList.Name = "AppearsInSheetList"
        Me.AppearsInSheetList.Width = 94
        '
        'HasRevisionsColumn
        '
        Me.HasRevisionsColumn.HeaderText = "In Selected Revision"
        Me.HasRevisionsColumn.Name = "HasRevisionsColumn"
        Me.HasRevisionsColumn.ReadOnly = True
        Me.HasRevisionsColumn.Width = 124
        '
        'ShownRevisionSchedColumn
        '
        Me.ShownRevisionSchedColumn.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ShownRevisionSchedColumn.HeaderText = "Add to Revision"
        Me.ShownRevisionSchedColumn.Items.AddRange(New Object() {"True", "False"})
        Me.ShownRevisionSchedColumn.Name = "ShownRevisionSchedColumn"
        Me.ShownRevisionSchedColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ShownRevisionSchedColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.ShownRevisionSchedColumn.Width = 106
        '
        'ColumnCustom
        '
        Me.ColumnCustom.HeaderText = "Custom"
        Me.ColumnCustom.Name = "ColumnCustom"
        Me.ColumnCustom.Visible = False
        Me.ColumnCustom.Width = 74
        '
        'ProjectSetup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1614, 753)
        Me.Controls.Add(Me.ViewUserGuideButton)
        Me.Controls.Add(Me.LanguageOptionsButton)
        Me.Controls.Add(Me.WatchVideoButton)
        Me.Controls.Add(Me.ProgressCancelButton)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.ProgressBarBottom)
        Me.Controls.Add(Me.ProgressBottomLabel)
        Me.Controls.Add(Me.TabControl1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.MinimumSize = New System.Drawing.Size(1630, 792)
        Me.Name = "ProjectSetup"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Project Setup"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        CType(Me.UnplacedRoomsDataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.ScopeBoxDataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.GroupBox14.ResumeLayout(False)
        Me.GroupBox14.PerformLayout()
        Me.LevelMapperGroupBox.ResumeLayout(False)
        Me.LevelMapperGroupBox.PerformLayout()
        CType(Me.LevelDataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LinkedSheetsGroupBox.ResumeLayout(False)
        CType(Me.LinkedModelSheetsDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        CType(Me.SheetsToCreateDataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SheetsPerProjectGroupBox.ResumeLayout(False)
        Me.SheetsPerProjectGroupBox.PerformLayout()
        CType(Me.SheetsPerLevelDataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SheetsPerProjectDataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        Me.Panel9.ResumeLayout(False)
        Me.Panel9.PerformLayout()
        Me.GroupBoxLinkedViews.ResumeLayout(False)
        CType(Me.LinkedViewPlansForCreateTabDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBoxViewsToCreate.ResumeLayout(False)
        Me.GroupBoxViewsToCreate.PerformLayout()
        CType(Me.ViewsToCreateDataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel8.ResumeLayout(False)
        Me.GroupBox16.ResumeLayout(False)
        Me.GroupBox16.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        CType(Me.ViewsPerLevelDataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ViewsPerProjectDataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        Me.LinkedDependentsGroupBox.ResumeLayout(False)
        Me.LinkedDependentsGroupBox.PerformLayout()
        CType(Me.LinkedDependentViewsForReferenceDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox11.ResumeLayout(False)
        CType(Me.SelectParentViewsDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        CType(Me.DependentNamesDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage5.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        CType(Me.LinkedViewportsDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox17.ResumeLayout(False)
        Me.GroupBox17.PerformLayout()
        Me.GroupBox18.ResumeLayout(False)
        CType(Me.ManageViewsDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage6.ResumeLayout(False)
        Me.GroupBox19.ResumeLayout(False)
        Me.GroupBox19.PerformLayout()
        Me.GroupBox20.ResumeLayout(False)
        Me.GroupBox20.PerformLayout()
        Me.GroupBox21.ResumeLayout(False)
        CType(Me.ManageSheetsDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage7.ResumeLayout(False)
        Me.TabPage7.PerformLayout()
        Me.Panel6.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel7.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        CType(Me.DataGridViewInsertViewsSelected, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        CType(Me.DataGridInsertViewList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage8.ResumeLayout(False)
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox10.ResumeLayout(False)
        CType(Me.WorksetsLinkDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.WorksetsDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
