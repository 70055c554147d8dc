<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class QuickClashOptions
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(QuickClashOptions))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.ViewTemplateComboBox = New System.Windows.Forms.ComboBox()
        Me.TemporaryViewTemplateCheckBox = New System.Windows.Forms.CheckBox()
        Me.RestoreDefaultsButton = New System.Windows.Forms.Button()
        Me.NoneLinkLabel = New System.Windows.Forms.LinkLabel()
        Me.AllLinkLabel = New System.Windows.Forms.LinkLabel()
        Me.CategoryCountLabel = New System.Windows.Forms.Label()
        Me.SetAsDefaultsButton = New System.Windows.Forms.Button()
        Me.CategoryCheckedListBox = New System.Windows.Forms.CheckedListBox()
        Me.CustomizeSettingsRadioButton = New System.Windows.Forms.RadioButton()
        Me.UseDefaultSettingsRadioButton = New System.Windows.Forms.RadioButton()
        Me.RunQuickClashButton = New System.Windows.Forms.Button()
        Me.ExcelCancelButton = New System.Windows.Forms.Button()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.RichTextBox1 = New System.Windows.Forms.RichTextBox()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.CopyToClipboardLinkLabel = New System.Windows.Forms.LinkLabel()
        Me.SearchLabel = New System.Windows.Forms.Label()
        Me.SearchTextBox = New System.Windows.Forms.TextBox()
        Me.NoneViewsLinkLabel = New System.Windows.Forms.LinkLabel()
        Me.AllViewsLinkLabel = New System.Windows.Forms.LinkLabel()
        Me.SheetsViewsCheckedListBox = New System.Windows.Forms.CheckedListBox()
        Me.ViewsCheckBox = New System.Windows.Forms.CheckBox()
        Me.SheetsCheckBox = New System.Windows.Forms.CheckBox()
        Me.SelectedViewsRadioButton = New System.Windows.Forms.RadioButton()
        Me.CurrentViewRadioButton = New System.Windows.Forms.RadioButton()
        Me.ViewCountLabel = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.ClearClashesCurrentViewButton = New System.Windows.Forms.Button()
        Me.ClearClashesAllViewsButton = New System.Windows.Forms.Button()
        Me.ProgressLabel = New System.Windows.Forms.Label()
        Me.SearchTimer1 = New System.Windows.Forms.Timer(Me.components)
        Me.ViewClashReportLinkLabel = New System.Windows.Forms.LinkLabel()
        Me.GroupBox1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.ViewTemplateComboBox)
        Me.GroupBox1.Controls.Add(Me.TemporaryViewTemplateCheckBox)
        Me.GroupBox1.Controls.Add(Me.RestoreDefaultsButton)
        Me.GroupBox1.Controls.Add(Me.NoneLinkLabel)
        Me.GroupBox1.Controls.Add(Me.AllLinkLabel)
        Me.GroupBox1.Controls.Add(Me.CategoryCountLabel)
        Me.GroupBox1.Controls.Add(Me.SetAsDefaultsButton)
        Me.GroupBox1.Controls.Add(Me.CategoryCheckedListBox)
        Me.GroupBox1.Controls.Add(Me.CustomizeSettingsRadioButton)
        Me.GroupBox1.Controls.Add(Me.UseDefaultSettingsRadioButton)
        Me.GroupBox1.Location = New System.Drawing.Point(20, 7)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.GroupBox1.Size = New System.Drawing.Size(705, 458)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Quick Clash Options"
        '
        'ViewTemplateComboBox
        '
        Me.ViewTemplateComboBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ViewTemplateComboBox.Enabled = False
        Me.ViewTemplateComboBox.FormattingEnabled = True
        Me.ViewTemplateComboBox.Location = New System.Drawing.Point(285, 427)
        Me.ViewTemplateComboBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ViewTemplateComboBox.Name = "ViewTemplateComboBox"
        Me.ViewTemplateComboBox.Size = New System.Drawing.Size(195, 23)
        Me.ViewTemplateComboBox.Sorted = True
        Me.ViewTemplateComboBox.TabIndex = 21
        '
        'TemporaryViewTemplateCheckBox
        '
        Me.TemporaryViewTemplateCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TemporaryViewTemplateCheckBox.AutoSize = True
        Me.TemporaryViewTemplateCheckBox.Enabled = False
        Me.TemporaryViewTemplateCheckBox.Location = New System.Drawing.Point(80, 430)
        Me.TemporaryViewTemplateCheckBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TemporaryViewTemplateCheckBox.Name = "TemporaryViewTemplateCheckBox"
        Me.TemporaryViewTemplateCheckBox.Size = New System.Drawing.Size(198, 19)
        Me.TemporaryViewTemplateCheckBox.TabIndex = 20
        Me.TemporaryViewTemplateCheckBox.Text = "Apply Temporary View Template:"
        Me.TemporaryViewTemplateCheckBox.UseVisualStyleBackColor = True
        '
        'RestoreDefaultsButton
        '
        Me.RestoreDefaultsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RestoreDefaultsButton.Location = New System.Drawing.Point(491, 29)
        Me.RestoreDefaultsButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.RestoreDefaultsButton.Name = "RestoreDefaultsButton"
        Me.RestoreDefaultsButton.Size = New System.Drawing.Size(180, 27)
        Me.RestoreDefaultsButton.TabIndex = 19
        Me.RestoreDefaultsButton.Text = "Restore Original Defaults"
        Me.RestoreDefaultsButton.UseVisualStyleBackColor = True
        '
        'NoneLinkLabel
        '
        Me.NoneLinkLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NoneLinkLabel.AutoSize = True
        Me.NoneLinkLabel.Enabled = False
        Me.NoneLinkLabel.Location = New System.Drawing.Point(632, 66)
        Me.NoneLinkLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.NoneLinkLabel.Name = "NoneLinkLabel"
        Me.NoneLinkLabel.Size = New System.Drawing.Size(36, 15)
        Me.NoneLinkLabel.TabIndex = 18
        Me.NoneLinkLabel.TabStop = True
        Me.NoneLinkLabel.Text = "None"
        '
        'AllLinkLabel
        '
        Me.AllLinkLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AllLinkLabel.AutoSize = True
        Me.AllLinkLabel.Enabled = False
        Me.AllLinkLabel.Location = New System.Drawing.Point(593, 66)
        Me.AllLinkLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.AllLinkLabel.Name = "AllLinkLabel"
        Me.AllLinkLabel.Size = New System.Drawing.Size(21, 15)
        Me.AllLinkLabel.TabIndex = 17
        Me.AllLinkLabel.TabStop = True
        Me.AllLinkLabel.Text = "All"
        '
        'CategoryCountLabel
        '
        Me.CategoryCountLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CategoryCountLabel.AutoSize = True
        Me.CategoryCountLabel.Location = New System.Drawing.Point(41, 405)
        Me.CategoryCountLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.CategoryCountLabel.Name = "CategoryCountLabel"
        Me.CategoryCountLabel.Size = New System.Drawing.Size(119, 15)
        Me.CategoryCountLabel.TabIndex = 16
        Me.CategoryCountLabel.Text = "0 Categories Selected"
        '
        'SetAsDefaultsButton
        '
        Me.SetAsDefaultsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SetAsDefaultsButton.Enabled = False
        Me.SetAsDefaultsButton.Location = New System.Drawing.Point(512, 425)
        Me.SetAsDefaultsButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.SetAsDefaultsButton.Name = "SetAsDefaultsButton"
        Me.SetAsDefaultsButton.Size = New System.Drawing.Size(159, 27)
        Me.SetAsDefaultsButton.TabIndex = 11
        Me.SetAsDefaultsButton.Text = "Set As Defaults"
        Me.SetAsDefaultsButton.UseVisualStyleBackColor = True
        '
        'CategoryCheckedListBox
        '
        Me.CategoryCheckedListBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CategoryCheckedListBox.CheckOnClick = True
        Me.CategoryCheckedListBox.Enabled = False
        Me.CategoryCheckedListBox.FormattingEnabled = True
        Me.CategoryCheckedListBox.Location = New System.Drawing.Point(44, 85)
        Me.CategoryCheckedListBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.CategoryCheckedListBox.Name = "CategoryCheckedListBox"
        Me.CategoryCheckedListBox.Size = New System.Drawing.Size(626, 310)
        Me.CategoryCheckedListBox.Sorted = True
        Me.CategoryCheckedListBox.TabIndex = 10
        '
        'CustomizeSettingsRadioButton
        '
        Me.CustomizeSettingsRadioButton.AutoSize = True
        Me.CustomizeSettingsRadioButton.Location = New System.Drawing.Point(18, 59)
        Me.CustomizeSettingsRadioButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.CustomizeSettingsRadioButton.Name = "CustomizeSettingsRadioButton"
        Me.CustomizeSettingsRadioButton.Size = New System.Drawing.Size(126, 19)
        Me.CustomizeSettingsRadioButton.TabIndex = 1
        Me.CustomizeSettingsRadioButton.Text = "Customize Settings"
        Me.CustomizeSettingsRadioButton.UseVisualStyleBackColor = True
        '
        'UseDefaultSettingsRadioButton
        '
        Me.UseDefaultSettingsRadioButton.AutoSize = True
        Me.UseDefaultSettingsRadioButton.Checked = True
        Me.UseDefaultSettingsRadioButton.Location = New System.Drawing.Point(18, 32)
        Me.UseDefaultSettingsRadioButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.UseDefaultSettingsRadioButton.Name = "UseDefaultSettingsRadioButton"
        Me.UseDefaultSettingsRadioButton.Size = New System.Drawing.Size(130, 19)
        Me.UseDefaultSettingsRadioButton.TabIndex = 0
        Me.UseDefaultSettingsRadioButton.TabStop = True
        Me.UseDefaultSettingsRadioButton.Text = "Use Default Settings"
        Me.UseDefaultSettingsRadioButton.UseVisualStyleBackColor = True
        '
        'RunQuickClashButton
        '
        Me.RunQuickClashButton.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RunQuickClashButton.BackColor = System.Drawing.Color.White
        Me.RunQuickClashButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RunQuickClashButton.Location = New System.Drawing.Point(21, 632)
        Me.RunQuickClashButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.RunQuickClashButton.Name = "RunQuickClashButton"
        Me.RunQuickClashButton.Size = New System.Drawing.Size(749, 67)
        Me.RunQuickClashButton.TabIndex = 12
        Me.RunQuickClashButton.Text = "Display Clashes"
        Me.RunQuickClashButton.UseVisualStyleBackColor = False
        '
        'ExcelCancelButton
        '
        Me.ExcelCancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ExcelCancelButton.Location = New System.Drawing.Point(684, 714)
        Me.ExcelCancelButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ExcelCancelButton.Name = "ExcelCancelButton"
        Me.ExcelCancelButton.Size = New System.Drawing.Size(89, 27)
        Me.ExcelCancelButton.TabIndex = 47
        Me.ExcelCancelButton.Text = "Cancel"
        Me.ExcelCancelButton.UseVisualStyleBackColor = True
        Me.ExcelCancelButton.Visible = False
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgressBar1.Location = New System.Drawing.Point(12, 721)
        Me.ProgressBar1.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(665, 16)
        Me.ProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ProgressBar1.TabIndex = 46
        Me.ProgressBar1.Visible = False
        '
        'RichTextBox1
        '
        Me.RichTextBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RichTextBox1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RichTextBox1.Location = New System.Drawing.Point(49, 523)
        Me.RichTextBox1.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.RichTextBox1.Name = "RichTextBox1"
        Me.RichTextBox1.Size = New System.Drawing.Size(721, 69)
        Me.RichTextBox1.TabIndex = 48
        Me.RichTextBox1.Text = resources.GetString("RichTextBox1.Text")
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(16, 14)
        Me.TabControl1.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(758, 502)
        Me.TabControl1.TabIndex = 20
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.Color.White
        Me.TabPage1.Controls.Add(Me.GroupBox2)
        Me.TabPage1.Location = New System.Drawing.Point(4, 24)
        Me.TabPage1.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TabPage1.Size = New System.Drawing.Size(750, 474)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "View Select"
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.CopyToClipboardLinkLabel)
        Me.GroupBox2.Controls.Add(Me.SearchLabel)
        Me.GroupBox2.Controls.Add(Me.SearchTextBox)
        Me.GroupBox2.Controls.Add(Me.NoneViewsLinkLabel)
        Me.GroupBox2.Controls.Add(Me.AllViewsLinkLabel)
        Me.GroupBox2.Controls.Add(Me.SheetsViewsCheckedListBox)
        Me.GroupBox2.Controls.Add(Me.ViewsCheckBox)
        Me.GroupBox2.Controls.Add(Me.SheetsCheckBox)
        Me.GroupBox2.Controls.Add(Me.SelectedViewsRadioButton)
        Me.GroupBox2.Controls.Add(Me.CurrentViewRadioButton)
        Me.GroupBox2.Controls.Add(Me.ViewCountLabel)
        Me.GroupBox2.Location = New System.Drawing.Point(20, 7)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.GroupBox2.Size = New System.Drawing.Size(705, 458)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "View/Sheet Select"
        '
        'CopyToClipboardLinkLabel
        '
        Me.CopyToClipboardLinkLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CopyToClipboardLinkLabel.AutoSize = True
        Me.CopyToClipboardLinkLabel.Enabled = False
        Me.CopyToClipboardLinkLabel.Location = New System.Drawing.Point(553, 434)
        Me.CopyToClipboardLinkLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.CopyToClipboardLinkLabel.Name = "CopyToClipboardLinkLabel"
        Me.CopyToClipboardLinkLabel.Size = New System.Drawing.Size(126, 15)
        Me.CopyToClipboardLinkLabel.TabIndex = 24
        Me.CopyToClipboardLinkLabel.TabStop = True
        Me.CopyToClipboardLinkLabel.Text = "Copy List To Clipboard"
        '
        'SearchLabel
        '
        Me.SearchLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SearchLabel.AutoSize = True
        Me.SearchLabel.Enabled = False
        Me.SearchLabel.Location = New System.Drawing.Point(341, 87)
        Me.SearchLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.SearchLabel.Name = "SearchLabel"
        Me.SearchLabel.Size = New System.Drawing.Size(45, 15)
        Me.SearchLabel.TabIndex = 23
        Me.SearchLabel.Text = "Search:"
        '
        'SearchTextBox
        '
        Me.SearchTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SearchTextBox.Enabled = False
        Me.SearchTextBox.Location = New System.Drawing.Point(411, 83)
        Me.SearchTextBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.SearchTextBox.Name = "SearchTextBox"
        Me.SearchTextBox.Size = New System.Drawing.Size(139, 23)
        Me.SearchTextBox.TabIndex = 22
        '
        'NoneViewsLinkLabel
        '
        Me.NoneViewsLinkLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NoneViewsLinkLabel.AutoSize = True
        Me.NoneViewsLinkLabel.Enabled = False
        Me.NoneViewsLinkLabel.Location = New System.Drawing.Point(659, 90)
        Me.NoneViewsLinkLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.NoneViewsLinkLabel.Name = "NoneViewsLinkLabel"
        Me.NoneViewsLinkLabel.Size = New System.Drawing.Size(36, 15)
        Me.NoneViewsLinkLabel.TabIndex = 20
        Me.NoneViewsLinkLabel.TabStop = True
        Me.NoneViewsLinkLabel.Text = "None"
        '
        'AllViewsLinkLabel
        '
        Me.AllViewsLinkLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AllViewsLinkLabel.AutoSize = True
        Me.AllViewsLinkLabel.Enabled = False
        Me.AllViewsLinkLabel.Location = New System.Drawing.Point(620, 90)
        Me.AllViewsLinkLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.AllViewsLinkLabel.Name = "AllViewsLinkLabel"
        Me.AllViewsLinkLabel.Size = New System.Drawing.Size(21, 15)
        Me.AllViewsLinkLabel.TabIndex = 19
        Me.AllViewsLinkLabel.TabStop = True
        Me.AllViewsLinkLabel.Text = "All"
        '
        'SheetsViewsCheckedListBox
        '
        Me.SheetsViewsCheckedListBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SheetsViewsCheckedListBox.CheckOnClick = True
        Me.SheetsViewsCheckedListBox.Enabled = False
        Me.SheetsViewsCheckedListBox.FormattingEnabled = True
        Me.SheetsViewsCheckedListBox.Location = New System.Drawing.Point(50, 112)
        Me.SheetsViewsCheckedListBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.SheetsViewsCheckedListBox.Name = "SheetsViewsCheckedListBox"
        Me.SheetsViewsCheckedListBox.Size = New System.Drawing.Size(647, 310)
        Me.SheetsViewsCheckedListBox.Sorted = True
        Me.SheetsViewsCheckedListBox.TabIndex = 11
        '
        'ViewsCheckBox
        '
        Me.ViewsCheckBox.AutoSize = True
        Me.ViewsCheckBox.Enabled = False
        Me.ViewsCheckBox.Location = New System.Drawing.Point(169, 85)
        Me.ViewsCheckBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ViewsCheckBox.Name = "ViewsCheckBox"
        Me.ViewsCheckBox.Size = New System.Drawing.Size(56, 19)
        Me.ViewsCheckBox.TabIndex = 3
        Me.ViewsCheckBox.Text = "Views"
        Me.ViewsCheckBox.UseVisualStyleBackColor = True
        '
        'SheetsCheckBox
        '
        Me.SheetsCheckBox.AutoSize = True
        Me.SheetsCheckBox.Checked = True
        Me.SheetsCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.SheetsCheckBox.Enabled = False
        Me.SheetsCheckBox.Location = New System.Drawing.Point(50, 85)
        Me.SheetsCheckBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.SheetsCheckBox.Name = "SheetsCheckBox"
        Me.SheetsCheckBox.Size = New System.Drawing.Size(60, 19)
        Me.SheetsCheckBox.TabIndex = 2
        Me.SheetsCheckBox.Text = "Sheets"
        Me.SheetsCheckBox.UseVisualStyleBackColor = True
        '
        'SelectedViewsRadioButton
        '
        Me.SelectedViewsRadioButton.AutoSize = True
        Me.SelectedViewsRadioButton.Location = New System.Drawing.Point(18, 59)
        Me.SelectedViewsRadioButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.SelectedViewsRadioButton.Name = "SelectedViewsRadioButton"
        Me.SelectedViewsRadioButton.Size = New System.Drawing.Size(128, 19)
        Me.SelectedViewsRadioButton.TabIndex = 1
        Me.SelectedViewsRadioButton.Text = "Select Views/Sheets"
        Me.SelectedViewsRadioButton.UseVisualStyleBackColor = True
        '
        'CurrentViewRadioButton
        '
        Me.CurrentViewRadioButton.AutoSize = True
        Me.CurrentViewRadioButton.Checked = True
        Me.CurrentViewRadioButton.Location = New System.Drawing.Point(18, 32)
        Me.CurrentViewRadioButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.CurrentViewRadioButton.Name = "CurrentViewRadioButton"
        Me.CurrentViewRadioButton.Size = New System.Drawing.Size(127, 19)
        Me.CurrentViewRadioButton.TabIndex = 0
        Me.CurrentViewRadioButton.TabStop = True
        Me.CurrentViewRadioButton.Text = "Current View/Sheet"
        Me.CurrentViewRadioButton.UseVisualStyleBackColor = True
        '
        'ViewCountLabel
        '
        Me.ViewCountLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ViewCountLabel.AutoSize = True
        Me.ViewCountLabel.Enabled = False
        Me.ViewCountLabel.Location = New System.Drawing.Point(47, 434)
        Me.ViewCountLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.ViewCountLabel.Name = "ViewCountLabel"
        Me.ViewCountLabel.Size = New System.Drawing.Size(92, 15)
        Me.ViewCountLabel.TabIndex = 21
        Me.ViewCountLabel.Text = "0 Items Selected"
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.Color.White
        Me.TabPage2.Controls.Add(Me.GroupBox1)
        Me.TabPage2.Location = New System.Drawing.Point(4, 24)
        Me.TabPage2.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TabPage2.Size = New System.Drawing.Size(750, 474)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Options"
        '
        'ClearClashesCurrentViewButton
        '
        Me.ClearClashesCurrentViewButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ClearClashesCurrentViewButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ClearClashesCurrentViewButton.Location = New System.Drawing.Point(275, 599)
        Me.ClearClashesCurrentViewButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ClearClashesCurrentViewButton.Name = "ClearClashesCurrentViewButton"
        Me.ClearClashesCurrentViewButton.Size = New System.Drawing.Size(244, 27)
        Me.ClearClashesCurrentViewButton.TabIndex = 49
        Me.ClearClashesCurrentViewButton.Text = "Clear Clash Results - Current View"
        Me.ClearClashesCurrentViewButton.UseVisualStyleBackColor = False
        '
        'ClearClashesAllViewsButton
        '
        Me.ClearClashesAllViewsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ClearClashesAllViewsButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ClearClashesAllViewsButton.Location = New System.Drawing.Point(526, 599)
        Me.ClearClashesAllViewsButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ClearClashesAllViewsButton.Name = "ClearClashesAllViewsButton"
        Me.ClearClashesAllViewsButton.Size = New System.Drawing.Size(244, 27)
        Me.ClearClashesAllViewsButton.TabIndex = 50
        Me.ClearClashesAllViewsButton.Text = "Clear Clash Results - All Views"
        Me.ClearClashesAllViewsButton.UseVisualStyleBackColor = False
        '
        'ProgressLabel
        '
        Me.ProgressLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ProgressLabel.AutoSize = True
        Me.ProgressLabel.Location = New System.Drawing.Point(8, 703)
        Me.ProgressLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.ProgressLabel.Name = "ProgressLabel"
        Me.ProgressLabel.Size = New System.Drawing.Size(73, 15)
        Me.ProgressLabel.TabIndex = 51
        Me.ProgressLabel.Text = "Processing..."
        Me.ProgressLabel.Visible = False
        '
        'SearchTimer1
        '
        Me.SearchTimer1.Enabled = True
        Me.SearchTimer1.Interval = 500
        '
        'ViewClashReportLinkLabel
        '
        Me.ViewClashReportLinkLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ViewClashReportLinkLabel.AutoSize = True
        Me.ViewClashReportLinkLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ViewClashReportLinkLabel.Location = New System.Drawing.Point(293, 719)
        Me.ViewClashReportLinkLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.ViewClashReportLinkLabel.Name = "ViewClashReportLinkLabel"
        Me.ViewClashReportLinkLabel.Size = New System.Drawing.Size(197, 16)
        Me.ViewClashReportLinkLabel.TabIndex = 52
        Me.ViewClashReportLinkLabel.TabStop = True
        Me.ViewClashReportLinkLabel.Text = "View Detailed Clash Report"
        Me.ViewClashReportLinkLabel.Visible = False
        '
        'QuickClashOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(786, 748)
        Me.Controls.Add(Me.ViewClashReportLinkLabel)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.ClearClashesAllViewsButton)
        Me.Controls.Add(Me.ClearClashesCurrentViewButton)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.RichTextBox1)
        Me.Controls.Add(Me.ExcelCancelButton)
        Me.Controls.Add(Me.RunQuickClashButton)
        Me.Controls.Add(Me.ProgressLabel)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.MinimumSize = New System.Drawing.Size(802, 787)
        Me.Name = "QuickClashOptions"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Display Clashes"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents CustomizeSettingsRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents UseDefaultSettingsRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents SetAsDefaultsButton As System.Windows.Forms.Button
    Friend WithEvents CategoryCheckedListBox As System.Windows.Forms.CheckedListBox
    Friend WithEvents RunQuickClashButton As System.Windows.Forms.Button
    Friend WithEvents ExcelCancelButton As System.Windows.Forms.Button
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents RichTextBox1 As System.Windows.Forms.RichTextBox
    Friend WithEvents CategoryCountLabel As System.Windows.Forms.Label
    Friend WithEvents NoneLinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents AllLinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents RestoreDefaultsButton As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents ClearClashesCurrentViewButton As System.Windows.Forms.Button
    Friend WithEvents ClearClashesAllViewsButton As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents SelectedViewsRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents CurrentViewRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ProgressLabel As System.Windows.Forms.Label
    Friend WithEvents NoneViewsLinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents AllViewsLinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents SheetsViewsCheckedListBox As System.Windows.Forms.CheckedListBox
    Friend WithEvents ViewsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents SheetsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ViewCountLabel As System.Windows.Forms.Label
    Friend WithEvents SearchLabel As System.Windows.Forms.Label
    Friend WithEvents SearchTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SearchTimer1 As System.Windows.Forms.Timer
    Friend WithEvents CopyToClipboardLinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents ViewTemplateComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents TemporaryViewTemplateCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ViewClashReportLinkLabel As System.Windows.Forms.LinkLabel

End Class
