<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SheetAndViewCreatorForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.CreateTemplateButton = New System.Windows.Forms.Button()
        Me.EditTemplatButton = New System.Windows.Forms.Button()
        Me.CreateViewsSheetsButton = New System.Windows.Forms.Button()
        Me.CreateViewsCheckBox = New System.Windows.Forms.CheckBox()
        Me.CreateSheetsCheckBox = New System.Windows.Forms.CheckBox()
        Me.PlaceViewOnSheetCheckBox = New System.Windows.Forms.CheckBox()
        Me.TitleBlockComboBox = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.AutoCreateViewsButton = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.LevelName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LevelID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LevelMapLabel = New System.Windows.Forms.Label()
        Me.SavedTemplateRadio = New System.Windows.Forms.RadioButton()
        Me.StandardTemplateRadio = New System.Windows.Forms.RadioButton()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.YOffsetTextBox = New System.Windows.Forms.TextBox()
        Me.XOffsetTextBox = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ViewSheetProgressLabel = New System.Windows.Forms.Label()
        Me.ViewSheetProgressBar = New System.Windows.Forms.ProgressBar()
        Me.LockViewTemplateCheckBox = New System.Windows.Forms.CheckBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'CreateTemplateButton
        '
        Me.CreateTemplateButton.Location = New System.Drawing.Point(13, 144)
        Me.CreateTemplateButton.Name = "CreateTemplateButton"
        Me.CreateTemplateButton.Size = New System.Drawing.Size(312, 30)
        Me.CreateTemplateButton.TabIndex = 0
        Me.CreateTemplateButton.Text = "Generate New List (Tab 1) from Template (Tab 2) Per Levels"
        Me.CreateTemplateButton.UseVisualStyleBackColor = True
        '
        'EditTemplatButton
        '
        Me.EditTemplatButton.Location = New System.Drawing.Point(13, 19)
        Me.EditTemplatButton.Name = "EditTemplatButton"
        Me.EditTemplatButton.Size = New System.Drawing.Size(312, 23)
        Me.EditTemplatButton.TabIndex = 1
        Me.EditTemplatButton.Text = "Edit Existing List (Tab 1) or Template (Tab 2)"
        Me.EditTemplatButton.UseVisualStyleBackColor = True
        '
        'CreateViewsSheetsButton
        '
        Me.CreateViewsSheetsButton.Location = New System.Drawing.Point(113, 131)
        Me.CreateViewsSheetsButton.Name = "CreateViewsSheetsButton"
        Me.CreateViewsSheetsButton.Size = New System.Drawing.Size(312, 30)
        Me.CreateViewsSheetsButton.TabIndex = 2
        Me.CreateViewsSheetsButton.Text = "Create Selected Views/Sheets from List (Tab 1)"
        Me.CreateViewsSheetsButton.UseVisualStyleBackColor = True
        '
        'CreateViewsCheckBox
        '
        Me.CreateViewsCheckBox.AutoSize = True
        Me.CreateViewsCheckBox.Checked = True
        Me.CreateViewsCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CreateViewsCheckBox.Location = New System.Drawing.Point(143, 21)
        Me.CreateViewsCheckBox.Name = "CreateViewsCheckBox"
        Me.CreateViewsCheckBox.Size = New System.Drawing.Size(88, 17)
        Me.CreateViewsCheckBox.TabIndex = 3
        Me.CreateViewsCheckBox.Text = "Create Views"
        Me.CreateViewsCheckBox.UseVisualStyleBackColor = True
        '
        'CreateSheetsCheckBox
        '
        Me.CreateSheetsCheckBox.AutoSize = True
        Me.CreateSheetsCheckBox.Checked = True
        Me.CreateSheetsCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CreateSheetsCheckBox.Location = New System.Drawing.Point(143, 45)
        Me.CreateSheetsCheckBox.Name = "CreateSheetsCheckBox"
        Me.CreateSheetsCheckBox.Size = New System.Drawing.Size(93, 17)
        Me.CreateSheetsCheckBox.TabIndex = 4
        Me.CreateSheetsCheckBox.Text = "Create Sheets"
        Me.CreateSheetsCheckBox.UseVisualStyleBackColor = True
        '
        'PlaceViewOnSheetCheckBox
        '
        Me.PlaceViewOnSheetCheckBox.AutoSize = True
        Me.PlaceViewOnSheetCheckBox.Checked = True
        Me.PlaceViewOnSheetCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.PlaceViewOnSheetCheckBox.Location = New System.Drawing.Point(143, 68)
        Me.PlaceViewOnSheetCheckBox.Name = "PlaceViewOnSheetCheckBox"
        Me.PlaceViewOnSheetCheckBox.Size = New System.Drawing.Size(258, 17)
        Me.PlaceViewOnSheetCheckBox.TabIndex = 5
        Me.PlaceViewOnSheetCheckBox.Text = "Place Views on Sheets: Offset from lower right (ft)"
        Me.PlaceViewOnSheetCheckBox.UseVisualStyleBackColor = True
        '
        'TitleBlockComboBox
        '
        Me.TitleBlockComboBox.FormattingEnabled = True
        Me.TitleBlockComboBox.Location = New System.Drawing.Point(127, 104)
        Me.TitleBlockComboBox.Name = "TitleBlockComboBox"
        Me.TitleBlockComboBox.Size = New System.Drawing.Size(285, 21)
        Me.TitleBlockComboBox.Sorted = True
        Me.TitleBlockComboBox.TabIndex = 6
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(124, 88)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(141, 13)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Title Block to use for sheets:"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.AutoCreateViewsButton)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(553, 56)
        Me.GroupBox1.TabIndex = 8
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Automatic Creation"
        '
        'AutoCreateViewsButton
        '
        Me.AutoCreateViewsButton.Location = New System.Drawing.Point(113, 19)
        Me.AutoCreateViewsButton.Name = "AutoCreateViewsButton"
        Me.AutoCreateViewsButton.Size = New System.Drawing.Size(312, 23)
        Me.AutoCreateViewsButton.TabIndex = 0
        Me.AutoCreateViewsButton.Text = "Create Default MEP Views Automatically"
        Me.AutoCreateViewsButton.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.DataGridView1)
        Me.GroupBox2.Controls.Add(Me.LevelMapLabel)
        Me.GroupBox2.Controls.Add(Me.SavedTemplateRadio)
        Me.GroupBox2.Controls.Add(Me.StandardTemplateRadio)
        Me.GroupBox2.Controls.Add(Me.CreateTemplateButton)
        Me.GroupBox2.Controls.Add(Me.EditTemplatButton)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 74)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(553, 191)
        Me.GroupBox2.TabIndex = 9
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Custom List Creation"
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridView1.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.LevelName, Me.LevelID})
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridView1.DefaultCellStyle = DataGridViewCellStyle4
        Me.DataGridView1.Location = New System.Drawing.Point(353, 36)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.RowHeadersVisible = False
        Me.DataGridView1.Size = New System.Drawing.Size(194, 138)
        Me.DataGridView1.TabIndex = 11
        '
        'LevelName
        '
        Me.LevelName.HeaderText = "Level Name"
        Me.LevelName.Name = "LevelName"
        Me.LevelName.ReadOnly = True
        '
        'LevelID
        '
        Me.LevelID.HeaderText = "Level ID"
        Me.LevelID.Name = "LevelID"
        Me.LevelID.Width = 70
        '
        'LevelMapLabel
        '
        Me.LevelMapLabel.AutoSize = True
        Me.LevelMapLabel.Location = New System.Drawing.Point(350, 19)
        Me.LevelMapLabel.Name = "LevelMapLabel"
        Me.LevelMapLabel.Size = New System.Drawing.Size(162, 13)
        Me.LevelMapLabel.TabIndex = 12
        Me.LevelMapLabel.Text = "Level Name Mapper for Sheet #:"
        '
        'SavedTemplateRadio
        '
        Me.SavedTemplateRadio.AutoSize = True
        Me.SavedTemplateRadio.Location = New System.Drawing.Point(206, 121)
        Me.SavedTemplateRadio.Name = "SavedTemplateRadio"
        Me.SavedTemplateRadio.Size = New System.Drawing.Size(129, 17)
        Me.SavedTemplateRadio.TabIndex = 1
        Me.SavedTemplateRadio.TabStop = True
        Me.SavedTemplateRadio.Text = "From Saved Template"
        Me.SavedTemplateRadio.UseVisualStyleBackColor = True
        '
        'StandardTemplateRadio
        '
        Me.StandardTemplateRadio.AutoSize = True
        Me.StandardTemplateRadio.Checked = True
        Me.StandardTemplateRadio.Location = New System.Drawing.Point(29, 121)
        Me.StandardTemplateRadio.Name = "StandardTemplateRadio"
        Me.StandardTemplateRadio.Size = New System.Drawing.Size(141, 17)
        Me.StandardTemplateRadio.TabIndex = 0
        Me.StandardTemplateRadio.TabStop = True
        Me.StandardTemplateRadio.Text = "From Standard Template"
        Me.StandardTemplateRadio.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.YOffsetTextBox)
        Me.GroupBox3.Controls.Add(Me.XOffsetTextBox)
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Controls.Add(Me.ViewSheetProgressLabel)
        Me.GroupBox3.Controls.Add(Me.ViewSheetProgressBar)
        Me.GroupBox3.Controls.Add(Me.LockViewTemplateCheckBox)
        Me.GroupBox3.Controls.Add(Me.CreateViewsSheetsButton)
        Me.GroupBox3.Controls.Add(Me.TitleBlockComboBox)
        Me.GroupBox3.Controls.Add(Me.Label1)
        Me.GroupBox3.Controls.Add(Me.CreateViewsCheckBox)
        Me.GroupBox3.Controls.Add(Me.CreateSheetsCheckBox)
        Me.GroupBox3.Controls.Add(Me.PlaceViewOnSheetCheckBox)
        Me.GroupBox3.Location = New System.Drawing.Point(12, 271)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(553, 200)
        Me.GroupBox3.TabIndex = 10
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Sheet and View Creation from List"
        '
        'YOffsetTextBox
        '
        Me.YOffsetTextBox.Location = New System.Drawing.Point(449, 65)
        Me.YOffsetTextBox.Name = "YOffsetTextBox"
        Me.YOffsetTextBox.Size = New System.Drawing.Size(32, 20)
        Me.YOffsetTextBox.TabIndex = 15
        Me.YOffsetTextBox.Text = "0.2"
        Me.YOffsetTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'XOffsetTextBox
        '
        Me.XOffsetTextBox.Location = New System.Drawing.Point(411, 65)
        Me.XOffsetTextBox.Name = "XOffsetTextBox"
        Me.XOffsetTextBox.Size = New System.Drawing.Size(32, 20)
        Me.XOffsetTextBox.TabIndex = 14
        Me.XOffsetTextBox.Text = "0.6"
        Me.XOffsetTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(457, 49)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(14, 13)
        Me.Label4.TabIndex = 13
        Me.Label4.Text = "Y"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(418, 49)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(17, 13)
        Me.Label3.TabIndex = 12
        Me.Label3.Text = "-X"
        '
        'ViewSheetProgressLabel
        '
        Me.ViewSheetProgressLabel.AutoSize = True
        Me.ViewSheetProgressLabel.Location = New System.Drawing.Point(10, 163)
        Me.ViewSheetProgressLabel.Name = "ViewSheetProgressLabel"
        Me.ViewSheetProgressLabel.Size = New System.Drawing.Size(91, 13)
        Me.ViewSheetProgressLabel.TabIndex = 10
        Me.ViewSheetProgressLabel.Text = "Creating Sheets..."
        Me.ViewSheetProgressLabel.Visible = False
        '
        'ViewSheetProgressBar
        '
        Me.ViewSheetProgressBar.Location = New System.Drawing.Point(13, 179)
        Me.ViewSheetProgressBar.Name = "ViewSheetProgressBar"
        Me.ViewSheetProgressBar.Size = New System.Drawing.Size(525, 15)
        Me.ViewSheetProgressBar.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ViewSheetProgressBar.TabIndex = 9
        Me.ViewSheetProgressBar.Visible = False
        '
        'LockViewTemplateCheckBox
        '
        Me.LockViewTemplateCheckBox.AutoSize = True
        Me.LockViewTemplateCheckBox.Location = New System.Drawing.Point(248, 21)
        Me.LockViewTemplateCheckBox.Name = "LockViewTemplateCheckBox"
        Me.LockViewTemplateCheckBox.Size = New System.Drawing.Size(177, 17)
        Me.LockViewTemplateCheckBox.TabIndex = 8
        Me.LockViewTemplateCheckBox.Text = "Lock View Template #1 to View"
        Me.LockViewTemplateCheckBox.UseVisualStyleBackColor = True
        '
        'SheetAndViewCreatorForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(580, 483)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Name = "SheetAndViewCreatorForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Sheet and View Creator"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CreateTemplateButton As System.Windows.Forms.Button
    Friend WithEvents EditTemplatButton As System.Windows.Forms.Button
    Friend WithEvents CreateViewsSheetsButton As System.Windows.Forms.Button
    Friend WithEvents CreateViewsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents CreateSheetsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents PlaceViewOnSheetCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents TitleBlockComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents AutoCreateViewsButton As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents SavedTemplateRadio As System.Windows.Forms.RadioButton
    Friend WithEvents StandardTemplateRadio As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents LevelName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LevelID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LevelMapLabel As System.Windows.Forms.Label
    Friend WithEvents LockViewTemplateCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ViewSheetProgressLabel As System.Windows.Forms.Label
    Friend WithEvents ViewSheetProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents YOffsetTextBox As System.Windows.Forms.TextBox
    Friend WithEvents XOffsetTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label

End Class
