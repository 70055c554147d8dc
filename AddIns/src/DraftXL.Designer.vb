Partial Class DraftXL
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DraftXL))
        Me.ProcessFileButton = New System.Windows.Forms.Button()
        Me.ExcelFileNameTextBox = New System.Windows.Forms.TextBox()
        Me.SelectFileButton = New System.Windows.Forms.Button()
        Me.ListBox1 = New System.Windows.Forms.ListBox()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.SaveAsRevitViewCheckBox = New System.Windows.Forms.CheckBox()
        Me.RevitViewNameTextBox = New System.Windows.Forms.TextBox()
        Me.ProgressLabel = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.ShowNonVisRangesCheckBox = New System.Windows.Forms.CheckBox()
        Me.LabelSearch = New System.Windows.Forms.Label()
        Me.TextBoxSearch = New System.Windows.Forms.TextBox()
        Me.SpecifyRangeRadioButton = New System.Windows.Forms.RadioButton()
        Me.BottomRightCellTextbox = New System.Windows.Forms.TextBox()
        Me.TopLeftCellTextBox = New System.Windows.Forms.TextBox()
        Me.Listbox1Label = New System.Windows.Forms.Label()
        Me.BottomRightLabel = New System.Windows.Forms.Label()
        Me.TopLeftLabel = New System.Windows.Forms.Label()
        Me.LineAsButton = New System.Windows.Forms.Button()
        Me.NamedRangeRadioButton = New System.Windows.Forms.RadioButton()
        Me.SaveAsDXFCheckbox = New System.Windows.Forms.CheckBox()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.Status = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Source = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Range = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.RevitView = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CADFile = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DateUpdated = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FontBaseSize = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FontNumerator = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FontDenominator = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FontUnits = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CellWidthScale = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CellHeightScale = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TextboxWidthScale = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ViewFactorScale = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LineStyleThin = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LineStyleMedium = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LineStyleThick = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.UseShading = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.UseColors = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SelectAllButton = New System.Windows.Forms.Button()
        Me.SelectNoneButton = New System.Windows.Forms.Button()
        Me.UpdateSelectedButton = New System.Windows.Forms.Button()
        Me.RemoveSelectedButton = New System.Windows.Forms.Button()
        Me.HistoryLabel = New System.Windows.Forms.Label()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.DXFFilePathTextBox = New System.Windows.Forms.TextBox()
        Me.BrowseDXFButton = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.OpenFilesReadOnlyCheckBox = New System.Windows.Forms.CheckBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.MediumLineStyleComboBox = New System.Windows.Forms.ComboBox()
        Me.CheckBoxUseMultipleThreads = New System.Windows.Forms.CheckBox()
        Me.UseExcelColorsCheckBox = New System.Windows.Forms.CheckBox()
        Me.UseExcelShadingCheckBox = New System.Windows.Forms.CheckBox()
        Me.ResetDefaultsButton = New System.Windows.Forms.Button()
        Me.SaveSettingsButton = New System.Windows.Forms.Button()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.ThickLineStyleComboBox = New System.Windows.Forms.ComboBox()
        Me.ThinLineStyleComboBox = New System.Windows.Forms.ComboBox()
        Me.ViewScaleFactorTextBox = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.ExcelFontSizeTextBox = New System.Windows.Forms.TextBox()
        Me.TextBoxWidthTextBox = New System.Windows.Forms.TextBox()
        Me.CellHeightTextBox = New System.Windows.Forms.TextBox()
        Me.CellWidthScaleTextBox = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.FontDenominatorTextBox = New System.Windows.Forms.TextBox()
        Me.FontSizeNumeratorBox = New System.Windows.Forms.TextBox()
        Me.InchesVsMmComboBox = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.ResetPathLinkLabel = New System.Windows.Forms.LinkLabel()
        Me.ChangePathLinkLabel = New System.Windows.Forms.LinkLabel()
        Me.ProjectPathLabel = New System.Windows.Forms.Label()
        Me.OpenFileButton = New System.Windows.Forms.Button()
        Me.LanguageOptionsButton = New System.Windows.Forms.Button()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.SearchTimer1 = New System.Windows.Forms.Timer(Me.components)
        Me.ApplyChangesButton = New System.Windows.Forms.Button()
        Me.DiscardButton = New System.Windows.Forms.Button()
        Me.WatchVideoButton = New System.Windows.Forms.Button()
        Me.CheckBoxOpenReadOnly = New System.Windows.Forms.CheckBox()
        Me.GroupBox1.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.SuspendLayout()
        '
        'ProcessFileButton
        '
        Me.ProcessFileButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ProcessFileButton.Location = New System.Drawing.Point(24, 497)
        Me.ProcessFileButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ProcessFileButton.Name = "ProcessFileButton"
        Me.ProcessFileButton.Size = New System.Drawing.Size(470, 27)
        Me.ProcessFileButton.TabIndex = 0
        Me.ProcessFileButton.Text = "Process File"
        Me.ProcessFileButton.UseVisualStyleBackColor = True
        '
        'ExcelFileNameTextBox
        '
        Me.ExcelFileNameTextBox.Location = New System.Drawing.Point(184, 9)
        Me.ExcelFileNameTextBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ExcelFileNameTextBox.Name = "ExcelFileNameTextBox"
        Me.ExcelFileNameTextBox.Size = New System.Drawing.Size(332, 23)
        Me.ExcelFileNameTextBox.TabIndex = 1
        '
        'SelectFileButton
        '
        Me.SelectFileButton.Location = New System.Drawing.Point(7, 7)
        Me.SelectFileButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.SelectFileButton.Name = "SelectFileButton"
        Me.SelectFileButton.Size = New System.Drawing.Size(170, 27)
        Me.SelectFileButton.TabIndex = 2
        Me.SelectFileButton.Text = "Select Excel File"
        Me.SelectFileButton.UseVisualStyleBackColor = True
        '
        'ListBox1
        '
        Me.ListBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ListBox1.FormattingEnabled = True
        Me.ListBox1.HorizontalScrollbar = True
        Me.ListBox1.ItemHeight = 15
        Me.ListBox1.Location = New System.Drawing.Point(191, 42)
        Me.ListBox1.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.ListBox1.Size = New System.Drawing.Size(314, 319)
        Me.ListBox1.Sorted = True
        Me.ListBox1.TabIndex = 3
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgressBar1.Location = New System.Drawing.Point(15, 602)
        Me.ProgressBar1.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(1198, 12)
        Me.ProgressBar1.TabIndex = 4
        '
        'SaveAsRevitViewCheckBox
        '
        Me.SaveAsRevitViewCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.SaveAsRevitViewCheckBox.AutoSize = True
        Me.SaveAsRevitViewCheckBox.Checked = True
        Me.SaveAsRevitViewCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.SaveAsRevitViewCheckBox.Location = New System.Drawing.Point(24, 455)
        Me.SaveAsRevitViewCheckBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.SaveAsRevitViewCheckBox.Name = "SaveAsRevitViewCheckBox"
        Me.SaveAsRevitViewCheckBox.Size = New System.Drawing.Size(123, 19)
        Me.SaveAsRevitViewCheckBox.TabIndex = 5
        Me.SaveAsRevitViewCheckBox.Text = "Save As Revit View"
        Me.SaveAsRevitViewCheckBox.UseVisualStyleBackColor = True
        Me.SaveAsRevitViewCheckBox.Visible = False
        '
        'RevitViewNameTextBox
        '
        Me.RevitViewNameTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.RevitViewNameTextBox.Location = New System.Drawing.Point(184, 452)
        Me.RevitViewNameTextBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.RevitViewNameTextBox.Name = "RevitViewNameTextBox"
        Me.RevitViewNameTextBox.Size = New System.Drawing.Size(332, 23)
        Me.RevitViewNameTextBox.TabIndex = 7
        '
        'ProgressLabel
        '
        Me.ProgressLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ProgressLabel.AutoSize = True
        Me.ProgressLabel.Location = New System.Drawing.Point(14, 584)
        Me.ProgressLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.ProgressLabel.Name = "ProgressLabel"
        Me.ProgressLabel.Size = New System.Drawing.Size(64, 15)
        Me.ProgressLabel.TabIndex = 8
        Me.ProgressLabel.Text = "Status: Idle"
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.ShowNonVisRangesCheckBox)
        Me.GroupBox1.Controls.Add(Me.LabelSearch)
        Me.GroupBox1.Controls.Add(Me.TextBoxSearch)
        Me.GroupBox1.Controls.Add(Me.SpecifyRangeRadioButton)
        Me.GroupBox1.Controls.Add(Me.BottomRightCellTextbox)
        Me.GroupBox1.Controls.Add(Me.TopLeftCellTextBox)
        Me.GroupBox1.Controls.Add(Me.ListBox1)
        Me.GroupBox1.Controls.Add(Me.Listbox1Label)
        Me.GroupBox1.Controls.Add(Me.BottomRightLabel)
        Me.GroupBox1.Controls.Add(Me.TopLeftLabel)
        Me.GroupBox1.Controls.Add(Me.LineAsButton)
        Me.GroupBox1.Controls.Add(Me.NamedRangeRadioButton)
        Me.GroupBox1.Enabled = False
        Me.GroupBox1.Location = New System.Drawing.Point(4, 39)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.GroupBox1.Size = New System.Drawing.Size(513, 403)
        Me.GroupBox1.TabIndex = 9
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Source Range"
        '
        'ShowNonVisRangesCheckBox
        '
        Me.ShowNonVisRangesCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ShowNonVisRangesCheckBox.AutoSize = True
        Me.ShowNonVisRangesCheckBox.Location = New System.Drawing.Point(191, 369)
        Me.ShowNonVisRangesCheckBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ShowNonVisRangesCheckBox.Name = "ShowNonVisRangesCheckBox"
        Me.ShowNonVisRangesCheckBox.Size = New System.Drawing.Size(195, 19)
        Me.ShowNonVisRangesCheckBox.TabIndex = 26
        Me.ShowNonVisRangesCheckBox.Text = "Show non-visible named ranges"
        Me.ShowNonVisRangesCheckBox.UseVisualStyleBackColor = True
        '
        'LabelSearch
        '
        Me.LabelSearch.AutoSize = True
        Me.LabelSearch.Location = New System.Drawing.Point(379, 15)
        Me.LabelSearch.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelSearch.Name = "LabelSearch"
        Me.LabelSearch.Size = New System.Drawing.Size(45, 15)
        Me.LabelSearch.TabIndex = 24
        Me.LabelSearch.Text = "Search:"
        '
        'TextBoxSearch
        '
        Me.TextBoxSearch.Location = New System.Drawing.Point(438, 12)
        Me.TextBoxSearch.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TextBoxSearch.Name = "TextBoxSearch"
        Me.TextBoxSearch.Size = New System.Drawing.Size(68, 23)
        Me.TextBoxSearch.TabIndex = 23
        '
        'SpecifyRangeRadioButton
        '
        Me.SpecifyRangeRadioButton.AutoSize = True
        Me.SpecifyRangeRadioButton.Location = New System.Drawing.Point(7, 48)
        Me.SpecifyRangeRadioButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.SpecifyRangeRadioButton.Name = "SpecifyRangeRadioButton"
        Me.SpecifyRangeRadioButton.Size = New System.Drawing.Size(99, 19)
        Me.SpecifyRangeRadioButton.TabIndex = 14
        Me.SpecifyRangeRadioButton.Text = "Specify Range"
        Me.SpecifyRangeRadioButton.UseVisualStyleBackColor = True
        '
        'BottomRightCellTextbox
        '
        Me.BottomRightCellTextbox.Location = New System.Drawing.Point(368, 126)
        Me.BottomRightCellTextbox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.BottomRightCellTextbox.Name = "BottomRightCellTextbox"
        Me.BottomRightCellTextbox.Size = New System.Drawing.Size(50, 23)
        Me.BottomRightCellTextbox.TabIndex = 12
        Me.BottomRightCellTextbox.Text = "F22"
        Me.BottomRightCellTextbox.Visible = False
        '
        'TopLeftCellTextBox
        '
        Me.TopLeftCellTextBox.Location = New System.Drawing.Point(368, 67)
        Me.TopLeftCellTextBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TopLeftCellTextBox.Name = "TopLeftCellTextBox"
        Me.TopLeftCellTextBox.Size = New System.Drawing.Size(50, 23)
        Me.TopLeftCellTextBox.TabIndex = 5
        Me.TopLeftCellTextBox.Text = "B2"
        Me.TopLeftCellTextBox.Visible = False
        '
        'Listbox1Label
        '
        Me.Listbox1Label.AutoSize = True
        Me.Listbox1Label.Location = New System.Drawing.Point(188, 22)
        Me.Listbox1Label.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Listbox1Label.Name = "Listbox1Label"
        Me.Listbox1Label.Size = New System.Drawing.Size(165, 15)
        Me.Listbox1Label.TabIndex = 4
        Me.Listbox1Label.Text = "Named Ranges (Multi-Select):"
        '
        'BottomRightLabel
        '
        Me.BottomRightLabel.AutoSize = True
        Me.BottomRightLabel.Location = New System.Drawing.Point(351, 107)
        Me.BottomRightLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BottomRightLabel.Name = "BottomRightLabel"
        Me.BottomRightLabel.Size = New System.Drawing.Size(104, 15)
        Me.BottomRightLabel.TabIndex = 11
        Me.BottomRightLabel.Text = "Bottom Right Cell:"
        Me.BottomRightLabel.Visible = False
        '
        'TopLeftLabel
        '
        Me.TopLeftLabel.AutoSize = True
        Me.TopLeftLabel.Location = New System.Drawing.Point(351, 46)
        Me.TopLeftLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.TopLeftLabel.Name = "TopLeftLabel"
        Me.TopLeftLabel.Size = New System.Drawing.Size(75, 15)
        Me.TopLeftLabel.TabIndex = 10
        Me.TopLeftLabel.Text = "Top Left Cell:"
        Me.TopLeftLabel.Visible = False
        '
        'LineAsButton
        '
        Me.LineAsButton.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LineAsButton.Enabled = False
        Me.LineAsButton.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.LineAsButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.LineAsButton.Location = New System.Drawing.Point(172, 7)
        Me.LineAsButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.LineAsButton.Name = "LineAsButton"
        Me.LineAsButton.Size = New System.Drawing.Size(342, 396)
        Me.LineAsButton.TabIndex = 9
        Me.LineAsButton.UseVisualStyleBackColor = True
        '
        'NamedRangeRadioButton
        '
        Me.NamedRangeRadioButton.AutoSize = True
        Me.NamedRangeRadioButton.Checked = True
        Me.NamedRangeRadioButton.Location = New System.Drawing.Point(7, 22)
        Me.NamedRangeRadioButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.NamedRangeRadioButton.Name = "NamedRangeRadioButton"
        Me.NamedRangeRadioButton.Size = New System.Drawing.Size(113, 19)
        Me.NamedRangeRadioButton.TabIndex = 13
        Me.NamedRangeRadioButton.TabStop = True
        Me.NamedRangeRadioButton.Text = "Named Range(s)"
        Me.NamedRangeRadioButton.UseVisualStyleBackColor = True
        '
        'SaveAsDXFCheckbox
        '
        Me.SaveAsDXFCheckbox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.SaveAsDXFCheckbox.AutoSize = True
        Me.SaveAsDXFCheckbox.Location = New System.Drawing.Point(110, 596)
        Me.SaveAsDXFCheckbox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.SaveAsDXFCheckbox.Name = "SaveAsDXFCheckbox"
        Me.SaveAsDXFCheckbox.Size = New System.Drawing.Size(145, 19)
        Me.SaveAsDXFCheckbox.TabIndex = 10
        Me.SaveAsDXFCheckbox.Text = "Save As CAD File (.dxf)"
        Me.SaveAsDXFCheckbox.UseVisualStyleBackColor = True
        Me.SaveAsDXFCheckbox.Visible = False
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Status, Me.Source, Me.Range, Me.RevitView, Me.CADFile, Me.DateUpdated, Me.FontBaseSize, Me.FontNumerator, Me.FontDenominator, Me.FontUnits, Me.CellWidthScale, Me.CellHeightScale, Me.TextboxWidthScale, Me.ViewFactorScale, Me.LineStyleThin, Me.LineStyleMedium, Me.LineStyleThick, Me.UseShading, Me.UseColors})
        Me.DataGridView1.Location = New System.Drawing.Point(558, 33)
        Me.DataGridView1.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.Size = New System.Drawing.Size(742, 513)
        Me.DataGridView1.TabIndex = 11
        '
        'Status
        '
        Me.Status.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.Status.HeaderText = "Status"
        Me.Status.Name = "Status"
        Me.Status.ReadOnly = True
        Me.Status.Width = 64
        '
        'Source
        '
        Me.Source.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.Source.HeaderText = "Source"
        Me.Source.Name = "Source"
        Me.Source.Width = 68
        '
        'Range
        '
        Me.Range.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.Range.HeaderText = "Range"
        Me.Range.Name = "Range"
        Me.Range.Width = 65
        '
        'RevitView
        '
        Me.RevitView.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.RevitView.HeaderText = "Revit View"
        Me.RevitView.Name = "RevitView"
        Me.RevitView.Width = 79
        '
        'CADFile
        '
        Me.CADFile.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.CADFile.HeaderText = "CAD File"
        Me.CADFile.Name = "CADFile"
        Me.CADFile.ReadOnly = True
        Me.CADFile.Visible = False
        '
        'DateUpdated
        '
        Me.DateUpdated.HeaderText = "Date Updated"
        Me.DateUpdated.Name = "DateUpdated"
        Me.DateUpdated.Visible = False
        '
        'FontBaseSize
        '
        Me.FontBaseSize.HeaderText = "Font Base Size"
        Me.FontBaseSize.Name = "FontBaseSize"
        '
        'FontNumerator
        '
        Me.FontNumerator.HeaderText = "Font Numerator"
        Me.FontNumerator.Name = "FontNumerator"
        '
        'FontDenominator
        '
        Me.FontDenominator.HeaderText = "Font Denominator"
        Me.FontDenominator.Name = "FontDenominator"
        '
        'FontUnits
        '
        Me.FontUnits.HeaderText = "Font Units"
        Me.FontUnits.Name = "FontUnits"
        '
        'CellWidthScale
        '
        Me.CellWidthScale.HeaderText = "Cell Width Scale"
        Me.CellWidthScale.Name = "CellWidthScale"
        '
        'CellHeightScale
        '
        Me.CellHeightScale.HeaderText = "Cell Height Scale"
        Me.CellHeightScale.Name = "CellHeightScale"
        '
        'TextboxWidthScale
        '
        Me.TextboxWidthScale.HeaderText = "Textbox Width Scale"
        Me.TextboxWidthScale.Name = "TextboxWidthScale"
        '
        'ViewFactorScale
        '
        Me.ViewFactorScale.HeaderText = "View Factor Scale"
        Me.ViewFactorScale.Name = "ViewFactorScale"
        '
        'LineStyleThin
        '
        Me.LineStyleThin.HeaderText = "Line Style Thin"
        Me.LineStyleThin.Name = "LineStyleThin"
        '
        'LineStyleMedium
        '
        Me.LineStyleMedium.HeaderText = "Line Style Medium"
        Me.LineStyleMedium.Name = "LineStyleMedium"
        '
        'LineStyleThick
        '
        Me.LineStyleThick.HeaderText = "Line Style Thick"
        Me.LineStyleThick.Name = "LineStyleThick"
        '
        'UseShading
        '
        Me.UseShading.HeaderText = "Use Shading"
        Me.UseShading.Name = "UseShading"
        '
        'UseColors
        '
        Me.UseColors.HeaderText = "Use Colors"
        Me.UseColors.Name = "UseColors"
        '
        'SelectAllButton
        '
        Me.SelectAllButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SelectAllButton.Location = New System.Drawing.Point(793, 3)
        Me.SelectAllButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.SelectAllButton.Name = "SelectAllButton"
        Me.SelectAllButton.Size = New System.Drawing.Size(59, 27)
        Me.SelectAllButton.TabIndex = 12
        Me.SelectAllButton.Text = "All"
        Me.SelectAllButton.UseVisualStyleBackColor = True
        '
        'SelectNoneButton
        '
        Me.SelectNoneButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SelectNoneButton.Location = New System.Drawing.Point(860, 3)
        Me.SelectNoneButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.SelectNoneButton.Name = "SelectNoneButton"
        Me.SelectNoneButton.Size = New System.Drawing.Size(59, 27)
        Me.SelectNoneButton.TabIndex = 13
        Me.SelectNoneButton.Text = "None"
        Me.SelectNoneButton.UseVisualStyleBackColor = True
        '
        'UpdateSelectedButton
        '
        Me.UpdateSelectedButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UpdateSelectedButton.Location = New System.Drawing.Point(1155, 554)
        Me.UpdateSelectedButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.UpdateSelectedButton.Name = "UpdateSelectedButton"
        Me.UpdateSelectedButton.Size = New System.Drawing.Size(145, 27)
        Me.UpdateSelectedButton.TabIndex = 15
        Me.UpdateSelectedButton.Text = "Update Selected"
        Me.UpdateSelectedButton.UseVisualStyleBackColor = True
        '
        'RemoveSelectedButton
        '
        Me.RemoveSelectedButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RemoveSelectedButton.Location = New System.Drawing.Point(1052, 554)
        Me.RemoveSelectedButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.RemoveSelectedButton.Name = "RemoveSelectedButton"
        Me.RemoveSelectedButton.Size = New System.Drawing.Size(96, 27)
        Me.RemoveSelectedButton.TabIndex = 14
        Me.RemoveSelectedButton.Text = "Remove"
        Me.RemoveSelectedButton.UseVisualStyleBackColor = True
        '
        'HistoryLabel
        '
        Me.HistoryLabel.AutoSize = True
        Me.HistoryLabel.Location = New System.Drawing.Point(554, 15)
        Me.HistoryLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.HistoryLabel.Name = "HistoryLabel"
        Me.HistoryLabel.Size = New System.Drawing.Size(196, 15)
        Me.HistoryLabel.TabIndex = 16
        Me.HistoryLabel.Text = "History of Converted Files in Project"
        '
        'CancelButton
        '
        Me.CancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelButton.Enabled = False
        Me.CancelButton.Location = New System.Drawing.Point(1220, 588)
        Me.CancelButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(79, 27)
        Me.CancelButton.TabIndex = 17
        Me.CancelButton.Text = "Cancel"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'DXFFilePathTextBox
        '
        Me.DXFFilePathTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.DXFFilePathTextBox.Enabled = False
        Me.DXFFilePathTextBox.Location = New System.Drawing.Point(239, 595)
        Me.DXFFilePathTextBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.DXFFilePathTextBox.Name = "DXFFilePathTextBox"
        Me.DXFFilePathTextBox.Size = New System.Drawing.Size(296, 23)
        Me.DXFFilePathTextBox.TabIndex = 18
        Me.DXFFilePathTextBox.Visible = False
        '
        'BrowseDXFButton
        '
        Me.BrowseDXFButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BrowseDXFButton.Enabled = False
        Me.BrowseDXFButton.Location = New System.Drawing.Point(530, 595)
        Me.BrowseDXFButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.BrowseDXFButton.Name = "BrowseDXFButton"
        Me.BrowseDXFButton.Size = New System.Drawing.Size(29, 27)
        Me.BrowseDXFButton.TabIndex = 19
        Me.BrowseDXFButton.Text = "..."
        Me.BrowseDXFButton.UseVisualStyleBackColor = True
        Me.BrowseDXFButton.Visible = False
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(19, 622)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(852, 15)
        Me.Label1.TabIndex = 20
        Me.Label1.Text = "NOTE: Revit elements should be scheduled using Revit schedules.  This tool is inte" & _
    "nded for importing Excel calculations and other tables not schedulable in Revit."
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(14, 6)
        Me.TabControl1.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TabControl1.MinimumSize = New System.Drawing.Size(507, 459)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(533, 575)
        Me.TabControl1.TabIndex = 21
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.Color.White
        Me.TabPage1.Controls.Add(Me.Label11)
        Me.TabPage1.Controls.Add(Me.RevitViewNameTextBox)
        Me.TabPage1.Controls.Add(Me.SelectFileButton)
        Me.TabPage1.Controls.Add(Me.ProcessFileButton)
        Me.TabPage1.Controls.Add(Me.ExcelFileNameTextBox)
        Me.TabPage1.Controls.Add(Me.SaveAsRevitViewCheckBox)
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 24)
        Me.TabPage1.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TabPage1.Size = New System.Drawing.Size(525, 547)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "File Select"
        '
        'Label11
        '
        Me.Label11.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(27, 455)
        Me.Label11.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(99, 15)
        Me.Label11.TabIndex = 21
        Me.Label11.Text = "Revit View Name:"
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.Color.White
        Me.TabPage2.Controls.Add(Me.CheckBoxOpenReadOnly)
        Me.TabPage2.Controls.Add(Me.Label15)
        Me.TabPage2.Controls.Add(Me.Label14)
        Me.TabPage2.Controls.Add(Me.OpenFilesReadOnlyCheckBox)
        Me.TabPage2.Controls.Add(Me.Label13)
        Me.TabPage2.Controls.Add(Me.MediumLineStyleComboBox)
        Me.TabPage2.Controls.Add(Me.CheckBoxUseMultipleThreads)
        Me.TabPage2.Controls.Add(Me.UseExcelColorsCheckBox)
        Me.TabPage2.Controls.Add(Me.UseExcelShadingCheckBox)
        Me.TabPage2.Controls.Add(Me.ResetDefaultsButton)
        Me.TabPage2.Controls.Add(Me.SaveSettingsButton)
        Me.TabPage2.Controls.Add(Me.Label10)
        Me.TabPage2.Controls.Add(Me.Label9)
        Me.TabPage2.Controls.Add(Me.ThickLineStyleComboBox)
        Me.TabPage2.Controls.Add(Me.ThinLineStyleComboBox)
        Me.TabPage2.Controls.Add(Me.ViewScaleFactorTextBox)
        Me.TabPage2.Controls.Add(Me.Label8)
        Me.TabPage2.Controls.Add(Me.ExcelFontSizeTextBox)
        Me.TabPage2.Controls.Add(Me.TextBoxWidthTextBox)
        Me.TabPage2.Controls.Add(Me.CellHeightTextBox)
        Me.TabPage2.Controls.Add(Me.CellWidthScaleTextBox)
        Me.TabPage2.Controls.Add(Me.Label6)
        Me.TabPage2.Controls.Add(Me.Label5)
        Me.TabPage2.Controls.Add(Me.FontDenominatorTextBox)
        Me.TabPage2.Controls.Add(Me.FontSizeNumeratorBox)
        Me.TabPage2.Controls.Add(Me.InchesVsMmComboBox)
        Me.TabPage2.Controls.Add(Me.Label4)
        Me.TabPage2.Controls.Add(Me.Label2)
        Me.TabPage2.Controls.Add(Me.Label3)
        Me.TabPage2.Controls.Add(Me.Label7)
        Me.TabPage2.Location = New System.Drawing.Point(4, 24)
        Me.TabPage2.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TabPage2.Size = New System.Drawing.Size(525, 547)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Options"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(28, 198)
        Me.Label15.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(402, 15)
        Me.Label15.TabIndex = 33
        Me.Label15.Text = "View Scale can be used to scale the total size of the table.  1.23 = 23% larger"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(28, 61)
        Me.Label14.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(347, 15)
        Me.Label14.TabIndex = 32
        Me.Label14.Text = "(NOTE: Cell Width and Height are affected by text scale changes)"
        '
        'OpenFilesReadOnlyCheckBox
        '
        Me.OpenFilesReadOnlyCheckBox.AutoSize = True
        Me.OpenFilesReadOnlyCheckBox.Location = New System.Drawing.Point(10, 365)
        Me.OpenFilesReadOnlyCheckBox.Margin = New System.Windows.Forms.Padding(2)
        Me.OpenFilesReadOnlyCheckBox.Name = "OpenFilesReadOnlyCheckBox"
        Me.OpenFilesReadOnlyCheckBox.Size = New System.Drawing.Size(237, 19)
        Me.OpenFilesReadOnlyCheckBox.TabIndex = 31
        Me.OpenFilesReadOnlyCheckBox.Text = "Open Files Read-Only (Avoid user locks)"
        Me.OpenFilesReadOnlyCheckBox.UseVisualStyleBackColor = True
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(8, 256)
        Me.Label13.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(183, 15)
        Me.Label13.TabIndex = 30
        Me.Label13.Text = "Line Style for Excel Medium Lines"
        '
        'MediumLineStyleComboBox
        '
        Me.MediumLineStyleComboBox.FormattingEnabled = True
        Me.MediumLineStyleComboBox.Location = New System.Drawing.Point(303, 253)
        Me.MediumLineStyleComboBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.MediumLineStyleComboBox.Name = "MediumLineStyleComboBox"
        Me.MediumLineStyleComboBox.Size = New System.Drawing.Size(140, 23)
        Me.MediumLineStyleComboBox.Sorted = True
        Me.MediumLineStyleComboBox.TabIndex = 19
        Me.MediumLineStyleComboBox.Text = "Medium Lines"
        '
        'CheckBoxUseMultipleThreads
        '
        Me.CheckBoxUseMultipleThreads.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CheckBoxUseMultipleThreads.AutoSize = True
        Me.CheckBoxUseMultipleThreads.Checked = True
        Me.CheckBoxUseMultipleThreads.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxUseMultipleThreads.Location = New System.Drawing.Point(12, 519)
        Me.CheckBoxUseMultipleThreads.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.CheckBoxUseMultipleThreads.Name = "CheckBoxUseMultipleThreads"
        Me.CheckBoxUseMultipleThreads.Size = New System.Drawing.Size(166, 19)
        Me.CheckBoxUseMultipleThreads.TabIndex = 26
        Me.CheckBoxUseMultipleThreads.Text = "Use Multi-Core Processing"
        Me.CheckBoxUseMultipleThreads.UseVisualStyleBackColor = True
        '
        'UseExcelColorsCheckBox
        '
        Me.UseExcelColorsCheckBox.AutoSize = True
        Me.UseExcelColorsCheckBox.Location = New System.Drawing.Point(10, 340)
        Me.UseExcelColorsCheckBox.Margin = New System.Windows.Forms.Padding(2)
        Me.UseExcelColorsCheckBox.Name = "UseExcelColorsCheckBox"
        Me.UseExcelColorsCheckBox.Size = New System.Drawing.Size(143, 19)
        Me.UseExcelColorsCheckBox.TabIndex = 25
        Me.UseExcelColorsCheckBox.Text = "Use Colors From Excel"
        Me.UseExcelColorsCheckBox.UseVisualStyleBackColor = True
        '
        'UseExcelShadingCheckBox
        '
        Me.UseExcelShadingCheckBox.AutoSize = True
        Me.UseExcelShadingCheckBox.Checked = True
        Me.UseExcelShadingCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.UseExcelShadingCheckBox.Location = New System.Drawing.Point(10, 316)
        Me.UseExcelShadingCheckBox.Margin = New System.Windows.Forms.Padding(2)
        Me.UseExcelShadingCheckBox.Name = "UseExcelShadingCheckBox"
        Me.UseExcelShadingCheckBox.Size = New System.Drawing.Size(175, 19)
        Me.UseExcelShadingCheckBox.TabIndex = 24
        Me.UseExcelShadingCheckBox.Text = "Use Cell Shading From Excel"
        Me.UseExcelShadingCheckBox.UseVisualStyleBackColor = True
        '
        'ResetDefaultsButton
        '
        Me.ResetDefaultsButton.Location = New System.Drawing.Point(341, 393)
        Me.ResetDefaultsButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ResetDefaultsButton.Name = "ResetDefaultsButton"
        Me.ResetDefaultsButton.Size = New System.Drawing.Size(176, 27)
        Me.ResetDefaultsButton.TabIndex = 23
        Me.ResetDefaultsButton.Text = "Restore Defaults"
        Me.ResetDefaultsButton.UseVisualStyleBackColor = True
        '
        'SaveSettingsButton
        '
        Me.SaveSettingsButton.Location = New System.Drawing.Point(59, 393)
        Me.SaveSettingsButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.SaveSettingsButton.Name = "SaveSettingsButton"
        Me.SaveSettingsButton.Size = New System.Drawing.Size(274, 27)
        Me.SaveSettingsButton.TabIndex = 22
        Me.SaveSettingsButton.Text = "Save Settings as Default"
        Me.SaveSettingsButton.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(8, 287)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(166, 15)
        Me.Label10.TabIndex = 21
        Me.Label10.Text = "Line Style for Excel Thick Lines"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(8, 225)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(161, 15)
        Me.Label9.TabIndex = 20
        Me.Label9.Text = "Line Style for Excel Thin Lines"
        '
        'ThickLineStyleComboBox
        '
        Me.ThickLineStyleComboBox.FormattingEnabled = True
        Me.ThickLineStyleComboBox.Location = New System.Drawing.Point(303, 284)
        Me.ThickLineStyleComboBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ThickLineStyleComboBox.Name = "ThickLineStyleComboBox"
        Me.ThickLineStyleComboBox.Size = New System.Drawing.Size(140, 23)
        Me.ThickLineStyleComboBox.Sorted = True
        Me.ThickLineStyleComboBox.TabIndex = 20
        Me.ThickLineStyleComboBox.Text = "Wide Lines"
        '
        'ThinLineStyleComboBox
        '
        Me.ThinLineStyleComboBox.FormattingEnabled = True
        Me.ThinLineStyleComboBox.Location = New System.Drawing.Point(303, 222)
        Me.ThinLineStyleComboBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ThinLineStyleComboBox.Name = "ThinLineStyleComboBox"
        Me.ThinLineStyleComboBox.Size = New System.Drawing.Size(140, 23)
        Me.ThinLineStyleComboBox.Sorted = True
        Me.ThinLineStyleComboBox.TabIndex = 18
        Me.ThinLineStyleComboBox.Text = "Thin Lines"
        '
        'ViewScaleFactorTextBox
        '
        Me.ViewScaleFactorTextBox.Location = New System.Drawing.Point(303, 172)
        Me.ViewScaleFactorTextBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ViewScaleFactorTextBox.Name = "ViewScaleFactorTextBox"
        Me.ViewScaleFactorTextBox.Size = New System.Drawing.Size(38, 23)
        Me.ViewScaleFactorTextBox.TabIndex = 17
        Me.ViewScaleFactorTextBox.Text = "1"
        Me.ViewScaleFactorTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(7, 175)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(222, 15)
        Me.Label8.TabIndex = 16
        Me.Label8.Text = "View Scale Factor (Use 96 for 1/8""=1'-0""):"
        '
        'ExcelFontSizeTextBox
        '
        Me.ExcelFontSizeTextBox.Location = New System.Drawing.Point(22, 33)
        Me.ExcelFontSizeTextBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ExcelFontSizeTextBox.Name = "ExcelFontSizeTextBox"
        Me.ExcelFontSizeTextBox.Size = New System.Drawing.Size(31, 23)
        Me.ExcelFontSizeTextBox.TabIndex = 0
        Me.ExcelFontSizeTextBox.Text = "11"
        Me.ExcelFontSizeTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TextBoxWidthTextBox
        '
        Me.TextBoxWidthTextBox.Location = New System.Drawing.Point(302, 142)
        Me.TextBoxWidthTextBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TextBoxWidthTextBox.Name = "TextBoxWidthTextBox"
        Me.TextBoxWidthTextBox.Size = New System.Drawing.Size(38, 23)
        Me.TextBoxWidthTextBox.TabIndex = 15
        Me.TextBoxWidthTextBox.Text = "1"
        Me.TextBoxWidthTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'CellHeightTextBox
        '
        Me.CellHeightTextBox.Location = New System.Drawing.Point(302, 112)
        Me.CellHeightTextBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.CellHeightTextBox.Name = "CellHeightTextBox"
        Me.CellHeightTextBox.Size = New System.Drawing.Size(38, 23)
        Me.CellHeightTextBox.TabIndex = 14
        Me.CellHeightTextBox.Text = "1"
        Me.CellHeightTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'CellWidthScaleTextBox
        '
        Me.CellWidthScaleTextBox.Location = New System.Drawing.Point(302, 82)
        Me.CellWidthScaleTextBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.CellWidthScaleTextBox.Name = "CellWidthScaleTextBox"
        Me.CellWidthScaleTextBox.Size = New System.Drawing.Size(38, 23)
        Me.CellWidthScaleTextBox.TabIndex = 13
        Me.CellWidthScaleTextBox.Text = "1"
        Me.CellWidthScaleTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(7, 115)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(99, 15)
        Me.Label6.TabIndex = 11
        Me.Label6.Text = "Cell Height Scale:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(7, 85)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(95, 15)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "Cell Width Scale:"
        '
        'FontDenominatorTextBox
        '
        Me.FontDenominatorTextBox.Location = New System.Drawing.Point(184, 33)
        Me.FontDenominatorTextBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.FontDenominatorTextBox.Name = "FontDenominatorTextBox"
        Me.FontDenominatorTextBox.Size = New System.Drawing.Size(37, 23)
        Me.FontDenominatorTextBox.TabIndex = 9
        Me.FontDenominatorTextBox.Text = "32"
        Me.FontDenominatorTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'FontSizeNumeratorBox
        '
        Me.FontSizeNumeratorBox.Location = New System.Drawing.Point(121, 33)
        Me.FontSizeNumeratorBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.FontSizeNumeratorBox.Name = "FontSizeNumeratorBox"
        Me.FontSizeNumeratorBox.Size = New System.Drawing.Size(37, 23)
        Me.FontSizeNumeratorBox.TabIndex = 8
        Me.FontSizeNumeratorBox.Text = "3"
        Me.FontSizeNumeratorBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'InchesVsMmComboBox
        '
        Me.InchesVsMmComboBox.FormattingEnabled = True
        Me.InchesVsMmComboBox.Items.AddRange(New Object() {"inches", "mm"})
        Me.InchesVsMmComboBox.Location = New System.Drawing.Point(229, 33)
        Me.InchesVsMmComboBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.InchesVsMmComboBox.Name = "InchesVsMmComboBox"
        Me.InchesVsMmComboBox.Size = New System.Drawing.Size(75, 23)
        Me.InchesVsMmComboBox.TabIndex = 7
        Me.InchesVsMmComboBox.Text = "inches"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(166, 37)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(12, 15)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "/"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(7, 15)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(84, 15)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Font Size Map:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(56, 37)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(59, 15)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "pt Excel ="
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(7, 145)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(116, 15)
        Me.Label7.TabIndex = 12
        Me.Label7.Text = "Textbox Width Scale:"
        '
        'ResetPathLinkLabel
        '
        Me.ResetPathLinkLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ResetPathLinkLabel.AutoSize = True
        Me.ResetPathLinkLabel.Location = New System.Drawing.Point(359, 652)
        Me.ResetPathLinkLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.ResetPathLinkLabel.Name = "ResetPathLinkLabel"
        Me.ResetPathLinkLabel.Size = New System.Drawing.Size(62, 15)
        Me.ResetPathLinkLabel.TabIndex = 69
        Me.ResetPathLinkLabel.TabStop = True
        Me.ResetPathLinkLabel.Text = "Reset Path"
        '
        'ChangePathLinkLabel
        '
        Me.ChangePathLinkLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ChangePathLinkLabel.AutoSize = True
        Me.ChangePathLinkLabel.Location = New System.Drawing.Point(272, 652)
        Me.ChangePathLinkLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.ChangePathLinkLabel.Name = "ChangePathLinkLabel"
        Me.ChangePathLinkLabel.Size = New System.Drawing.Size(75, 15)
        Me.ChangePathLinkLabel.TabIndex = 68
        Me.ChangePathLinkLabel.TabStop = True
        Me.ChangePathLinkLabel.Text = "Change Path"
        '
        'ProjectPathLabel
        '
        Me.ProjectPathLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ProjectPathLabel.AutoSize = True
        Me.ProjectPathLabel.Location = New System.Drawing.Point(12, 672)
        Me.ProjectPathLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.ProjectPathLabel.Name = "ProjectPathLabel"
        Me.ProjectPathLabel.Size = New System.Drawing.Size(236, 15)
        Me.ProjectPathLabel.TabIndex = 67
        Me.ProjectPathLabel.Text = "Project Linked Parameter Settings Saved To:"
        '
        'OpenFileButton
        '
        Me.OpenFileButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OpenFileButton.Location = New System.Drawing.Point(897, 554)
        Me.OpenFileButton.Margin = New System.Windows.Forms.Padding(2)
        Me.OpenFileButton.Name = "OpenFileButton"
        Me.OpenFileButton.Size = New System.Drawing.Size(124, 27)
        Me.OpenFileButton.TabIndex = 70
        Me.OpenFileButton.Text = "Open File(s)"
        Me.OpenFileButton.UseVisualStyleBackColor = True
        '
        'LanguageOptionsButton
        '
        Me.LanguageOptionsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LanguageOptionsButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.LanguageOptionsButton.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LanguageOptionsButton.ForeColor = System.Drawing.Color.Black
        Me.LanguageOptionsButton.Location = New System.Drawing.Point(1171, 1)
        Me.LanguageOptionsButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.LanguageOptionsButton.Name = "LanguageOptionsButton"
        Me.LanguageOptionsButton.Size = New System.Drawing.Size(128, 31)
        Me.LanguageOptionsButton.TabIndex = 71
        Me.LanguageOptionsButton.Text = "Language Options"
        Me.LanguageOptionsButton.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(1125, 654)
        Me.Label12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(162, 15)
        Me.Label12.TabIndex = 72
        Me.Label12.Text = "© 2010-2020 Sample Developer"
        '
        'SearchTimer1
        '
        Me.SearchTimer1.Interval = 500
        '
        'ApplyChangesButton
        '
        Me.ApplyChangesButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ApplyChangesButton.Location = New System.Drawing.Point(714, 554)
        Me.ApplyChangesButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ApplyChangesButton.Name = "ApplyChangesButton"
        Me.ApplyChangesButton.Size = New System.Drawing.Size(146, 27)
        Me.ApplyChangesButton.TabIndex = 76
        Me.ApplyChangesButton.Text = "Apply Changes"
        Me.ApplyChangesButton.UseVisualStyleBackColor = True
        '
        'DiscardButton
        '
        Me.DiscardButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DiscardButton.Location = New System.Drawing.Point(558, 554)
        Me.DiscardButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.DiscardButton.Name = "DiscardButton"
        Me.DiscardButton.Size = New System.Drawing.Size(149, 27)
        Me.DiscardButton.TabIndex = 75
        Me.DiscardButton.Text = "Discard Changes"
        Me.DiscardButton.UseVisualStyleBackColor = True
        '
        'WatchVideoButton
        '
        Me.WatchVideoButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WatchVideoButton.FlatAppearance.BorderSize = 3
        Me.WatchVideoButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.WatchVideoButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WatchVideoButton.ForeColor = System.Drawing.Color.Blue
        Me.WatchVideoButton.Location = New System.Drawing.Point(975, 1)
        Me.WatchVideoButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.WatchVideoButton.Name = "WatchVideoButton"
        Me.WatchVideoButton.Size = New System.Drawing.Size(189, 31)
        Me.WatchVideoButton.TabIndex = 77
        Me.WatchVideoButton.Text = "WATCH DEMO VIDEO"
        Me.WatchVideoButton.UseVisualStyleBackColor = True
        '
        'CheckBoxOpenReadOnly
        '
        Me.CheckBoxOpenReadOnly.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CheckBoxOpenReadOnly.AutoSize = True
        Me.CheckBoxOpenReadOnly.Checked = True
        Me.CheckBoxOpenReadOnly.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxOpenReadOnly.Location = New System.Drawing.Point(12, 497)
        Me.CheckBoxOpenReadOnly.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.CheckBoxOpenReadOnly.Name = "CheckBoxOpenReadOnly"
        Me.CheckBoxOpenReadOnly.Size = New System.Drawing.Size(184, 19)
        Me.CheckBoxOpenReadOnly.TabIndex = 34
        Me.CheckBoxOpenReadOnly.Text = "Open Excel Files as Read-Only"
        Me.CheckBoxOpenReadOnly.UseVisualStyleBackColor = True
        '
        'DraftXL
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1314, 697)
        Me.Controls.Add(Me.WatchVideoButton)
        Me.Controls.Add(Me.ApplyChangesButton)
        Me.Controls.Add(Me.DiscardButton)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.BrowseDXFButton)
        Me.Controls.Add(Me.LanguageOptionsButton)
        Me.Controls.Add(Me.OpenFileButton)
        Me.Controls.Add(Me.DXFFilePathTextBox)
        Me.Controls.Add(Me.ResetPathLinkLabel)
        Me.Controls.Add(Me.ChangePathLinkLabel)
        Me.Controls.Add(Me.ProjectPathLabel)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.SaveAsDXFCheckbox)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.RemoveSelectedButton)
        Me.Controls.Add(Me.UpdateSelectedButton)
        Me.Controls.Add(Me.SelectNoneButton)
        Me.Controls.Add(Me.SelectAllButton)
        Me.Controls.Add(Me.DataGridView1)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.ProgressLabel)
        Me.Controls.Add(Me.HistoryLabel)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.MinimumSize = New System.Drawing.Size(1330, 736)
        Me.Name = "DraftXL"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "DraftXL"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
