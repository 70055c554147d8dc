<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ExportForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ExportForm))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.ButtonCheckAll = New System.Windows.Forms.Button()
        Me.ButtonCheckNone = New System.Windows.Forms.Button()
        Me.LinksCheckedListBox = New System.Windows.Forms.CheckedListBox()
        Me.CurrentModelCheckBox = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.RadioButtonSharedCoordinates = New System.Windows.Forms.RadioButton()
        Me.RadioButtonInternalCoordinates = New System.Windows.Forms.RadioButton()
        Me.LinkSubfolderTextBox = New System.Windows.Forms.TextBox()
        Me.CreateLinksSubfolderCheckBox = New System.Windows.Forms.CheckBox()
        Me.RemoveCADLinksCheckBox = New System.Windows.Forms.CheckBox()
        Me.SaveBrowseButton = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.SaveLocationComboBox = New System.Windows.Forms.ComboBox()
        Me.ExportNWCCheckBox = New System.Windows.Forms.CheckBox()
        Me.ExportRVTCheckBox = New System.Windows.Forms.CheckBox()
        Me.ScopeGroupBox = New System.Windows.Forms.GroupBox()
        Me.ButtonViewCheckNone = New System.Windows.Forms.Button()
        Me.ButtonViewCheckAll = New System.Windows.Forms.Button()
        Me.ViewNamesCheckedListBox = New System.Windows.Forms.CheckedListBox()
        Me.AutoSplitLevelsCheckBox = New System.Windows.Forms.CheckBox()
        Me.SelectedViewsRadioButton = New System.Windows.Forms.RadioButton()
        Me.IncludeNWCLinksCheckBox = New System.Windows.Forms.CheckBox()
        Me.WholeProjectRadioButton = New System.Windows.Forms.RadioButton()
        Me.ExportButton = New System.Windows.Forms.Button()
        Me.ProgressLabel = New System.Windows.Forms.Label()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.LinkLabelGetNWC = New System.Windows.Forms.LinkLabel()
        Me.AutomateThisLinkLabel = New System.Windows.Forms.LinkLabel()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.ScopeGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.ButtonCheckAll)
        Me.GroupBox1.Controls.Add(Me.ButtonCheckNone)
        Me.GroupBox1.Controls.Add(Me.LinksCheckedListBox)
        Me.GroupBox1.Controls.Add(Me.CurrentModelCheckBox)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Location = New System.Drawing.Point(14, 14)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.GroupBox1.Size = New System.Drawing.Size(905, 283)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Models to Export"
        '
        'ButtonCheckAll
        '
        Me.ButtonCheckAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonCheckAll.BackgroundImage = CType(resources.GetObject("ButtonCheckAll.BackgroundImage"), System.Drawing.Image)
        Me.ButtonCheckAll.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonCheckAll.Location = New System.Drawing.Point(817, 27)
        Me.ButtonCheckAll.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ButtonCheckAll.Name = "ButtonCheckAll"
        Me.ButtonCheckAll.Size = New System.Drawing.Size(30, 30)
        Me.ButtonCheckAll.TabIndex = 11
        Me.ToolTip1.SetToolTip(Me.ButtonCheckAll, "Check All")
        Me.ButtonCheckAll.UseVisualStyleBackColor = True
        '
        'ButtonCheckNone
        '
        Me.ButtonCheckNone.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonCheckNone.BackgroundImage = CType(resources.GetObject("ButtonCheckNone.BackgroundImage"), System.Drawing.Image)
        Me.ButtonCheckNone.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonCheckNone.Location = New System.Drawing.Point(854, 27)
        Me.ButtonCheckNone.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ButtonCheckNone.Name = "ButtonCheckNone"
        Me.ButtonCheckNone.Size = New System.Drawing.Size(30, 30)
        Me.ButtonCheckNone.TabIndex = 10
        Me.ToolTip1.SetToolTip(Me.ButtonCheckNone, "Uncheck All")
        Me.ButtonCheckNone.UseVisualStyleBackColor = True
        '
        'LinksCheckedListBox
        '
        Me.LinksCheckedListBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.LinksCheckedListBox.CheckOnClick = True
        Me.LinksCheckedListBox.FormattingEnabled = True
        Me.LinksCheckedListBox.HorizontalScrollbar = True
        Me.LinksCheckedListBox.Location = New System.Drawing.Point(20, 63)
        Me.LinksCheckedListBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.LinksCheckedListBox.Name = "LinksCheckedListBox"
        Me.LinksCheckedListBox.Size = New System.Drawing.Size(864, 184)
        Me.LinksCheckedListBox.Sorted = True
        Me.LinksCheckedListBox.TabIndex = 1
        '
        'CurrentModelCheckBox
        '
        Me.CurrentModelCheckBox.AutoSize = True
        Me.CurrentModelCheckBox.Checked = True
        Me.CurrentModelCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CurrentModelCheckBox.Location = New System.Drawing.Point(20, 22)
        Me.CurrentModelCheckBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.CurrentModelCheckBox.Name = "CurrentModelCheckBox"
        Me.CurrentModelCheckBox.Size = New System.Drawing.Size(103, 19)
        Me.CurrentModelCheckBox.TabIndex = 0
        Me.CurrentModelCheckBox.Text = "Current Model"
        Me.CurrentModelCheckBox.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(16, 45)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(37, 15)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Links:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(197, 43)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(447, 15)
        Me.Label4.TabIndex = 13
        Me.Label4.Text = "Note: The latest design models will be exported, not previously ""published"" model" &
    "s."
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.RadioButtonSharedCoordinates)
        Me.GroupBox2.Controls.Add(Me.RadioButtonInternalCoordinates)
        Me.GroupBox2.Controls.Add(Me.LinkSubfolderTextBox)
        Me.GroupBox2.Controls.Add(Me.CreateLinksSubfolderCheckBox)
        Me.GroupBox2.Controls.Add(Me.RemoveCADLinksCheckBox)
        Me.GroupBox2.Controls.Add(Me.SaveBrowseButton)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.SaveLocationComboBox)
        Me.GroupBox2.Controls.Add(Me.ExportNWCCheckBox)
        Me.GroupBox2.Controls.Add(Me.ExportRVTCheckBox)
        Me.GroupBox2.Controls.Add(Me.ScopeGroupBox)
        Me.GroupBox2.Location = New System.Drawing.Point(14, 303)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.GroupBox2.Size = New System.Drawing.Size(905, 322)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Export Options"
        '
        'RadioButtonSharedCoordinates
        '
        Me.RadioButtonSharedCoordinates.AutoSize = True
        Me.RadioButtonSharedCoordinates.Checked = True
        Me.RadioButtonSharedCoordinates.Enabled = False
        Me.RadioButtonSharedCoordinates.Location = New System.Drawing.Point(212, 48)
        Me.RadioButtonSharedCoordinates.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.RadioButtonSharedCoordinates.Name = "RadioButtonSharedCoordinates"
        Me.RadioButtonSharedCoordinates.Size = New System.Drawing.Size(128, 19)
        Me.RadioButtonSharedCoordinates.TabIndex = 0
        Me.RadioButtonSharedCoordinates.TabStop = True
        Me.RadioButtonSharedCoordinates.Text = "Shared Coordinates"
        Me.RadioButtonSharedCoordinates.UseVisualStyleBackColor = True
        '
        'RadioButtonInternalCoordinates
        '
        Me.RadioButtonInternalCoordinates.AutoSize = True
        Me.RadioButtonInternalCoordinates.Enabled = False
        Me.RadioButtonInternalCoordinates.Location = New System.Drawing.Point(418, 48)
        Me.RadioButtonInternalCoordinates.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.RadioButtonInternalCoordinates.Name = "RadioButtonInternalCoordinates"
        Me.RadioButtonInternalCoordinates.Size = New System.Drawing.Size(132, 19)
        Me.RadioButtonInternalCoordinates.TabIndex = 1
        Me.RadioButtonInternalCoordinates.Text = "Internal Coordinates"
        Me.RadioButtonInternalCoordinates.UseVisualStyleBackColor = True
        '
        'LinkSubfolderTextBox
        '
        Me.LinkSubfolderTextBox.Enabled = False
        Me.LinkSubfolderTextBox.Location = New System.Drawing.Point(665, 20)
        Me.LinkSubfolderTextBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.LinkSubfolderTextBox.Name = "LinkSubfolderTextBox"
        Me.LinkSubfolderTextBox.Size = New System.Drawing.Size(116, 23)
        Me.LinkSubfolderTextBox.TabIndex = 11
        Me.LinkSubfolderTextBox.Text = "Linked Files"
        '
        'CreateLinksSubfolderCheckBox
        '
        Me.CreateLinksSubfolderCheckBox.AutoSize = True
        Me.CreateLinksSubfolderCheckBox.Location = New System.Drawing.Point(482, 22)
        Me.CreateLinksSubfolderCheckBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.CreateLinksSubfolderCheckBox.Name = "CreateLinksSubfolderCheckBox"
        Me.CreateLinksSubfolderCheckBox.Size = New System.Drawing.Size(155, 19)
        Me.CreateLinksSubfolderCheckBox.TabIndex = 10
        Me.CreateLinksSubfolderCheckBox.Text = "Put all links in subfolder:"
        Me.CreateLinksSubfolderCheckBox.UseVisualStyleBackColor = True
        '
        'RemoveCADLinksCheckBox
        '
        Me.RemoveCADLinksCheckBox.AutoSize = True
        Me.RemoveCADLinksCheckBox.Location = New System.Drawing.Point(212, 22)
        Me.RemoveCADLinksCheckBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.RemoveCADLinksCheckBox.Name = "RemoveCADLinksCheckBox"
        Me.RemoveCADLinksCheckBox.Size = New System.Drawing.Size(214, 19)
        Me.RemoveCADLinksCheckBox.TabIndex = 8
        Me.RemoveCADLinksCheckBox.Text = "Remove All CAD Links from Exports"
        Me.RemoveCADLinksCheckBox.UseVisualStyleBackColor = True
        '
        'SaveBrowseButton
        '
        Me.SaveBrowseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SaveBrowseButton.Location = New System.Drawing.Point(845, 277)
        Me.SaveBrowseButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.SaveBrowseButton.Name = "SaveBrowseButton"
        Me.SaveBrowseButton.Size = New System.Drawing.Size(40, 27)
        Me.SaveBrowseButton.TabIndex = 6
        Me.SaveBrowseButton.Text = "..."
        Me.SaveBrowseButton.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(16, 283)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(83, 15)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Save Location:"
        '
        'SaveLocationComboBox
        '
        Me.SaveLocationComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SaveLocationComboBox.FormattingEnabled = True
        Me.SaveLocationComboBox.Location = New System.Drawing.Point(133, 279)
        Me.SaveLocationComboBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.SaveLocationComboBox.Name = "SaveLocationComboBox"
        Me.SaveLocationComboBox.Size = New System.Drawing.Size(704, 23)
        Me.SaveLocationComboBox.TabIndex = 4
        '
        'ExportNWCCheckBox
        '
        Me.ExportNWCCheckBox.AutoSize = True
        Me.ExportNWCCheckBox.Location = New System.Drawing.Point(20, 47)
        Me.ExportNWCCheckBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ExportNWCCheckBox.Name = "ExportNWCCheckBox"
        Me.ExportNWCCheckBox.Size = New System.Drawing.Size(122, 19)
        Me.ExportNWCCheckBox.TabIndex = 2
        Me.ExportNWCCheckBox.Text = ".nwc (Navisworks)"
        Me.ToolTip1.SetToolTip(Me.ExportNWCCheckBox, "Create a Navisworks export of this model")
        Me.ExportNWCCheckBox.UseVisualStyleBackColor = True
        '
        'ExportRVTCheckBox
        '
        Me.ExportRVTCheckBox.AutoSize = True
        Me.ExportRVTCheckBox.Checked = True
        Me.ExportRVTCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ExportRVTCheckBox.Location = New System.Drawing.Point(20, 22)
        Me.ExportRVTCheckBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ExportRVTCheckBox.Name = "ExportRVTCheckBox"
        Me.ExportRVTCheckBox.Size = New System.Drawing.Size(104, 19)
        Me.ExportRVTCheckBox.TabIndex = 1
        Me.ExportRVTCheckBox.Text = ".rvt (Detached)"
        Me.ToolTip1.SetToolTip(Me.ExportRVTCheckBox, "Create a detached copy of your server or BIM30 model")
        Me.ExportRVTCheckBox.UseVisualStyleBackColor = True
        '
        'ScopeGroupBox
        '
        Me.ScopeGroupBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ScopeGroupBox.Controls.Add(Me.ButtonViewCheckNone)
        Me.ScopeGroupBox.Controls.Add(Me.ButtonViewCheckAll)
        Me.ScopeGroupBox.Controls.Add(Me.ViewNamesCheckedListBox)
        Me.ScopeGroupBox.Controls.Add(Me.AutoSplitLevelsCheckBox)
        Me.ScopeGroupBox.Controls.Add(Me.SelectedViewsRadioButton)
        Me.ScopeGroupBox.Controls.Add(Me.IncludeNWCLinksCheckBox)
        Me.ScopeGroupBox.Controls.Add(Me.WholeProjectRadioButton)
        Me.ScopeGroupBox.Enabled = False
        Me.ScopeGroupBox.Location = New System.Drawing.Point(52, 74)
        Me.ScopeGroupBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ScopeGroupBox.Name = "ScopeGroupBox"
        Me.ScopeGroupBox.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ScopeGroupBox.Size = New System.Drawing.Size(832, 196)
        Me.ScopeGroupBox.TabIndex = 0
        Me.ScopeGroupBox.TabStop = False
        Me.ScopeGroupBox.Text = "Scope"
        '
        'ButtonViewCheckNone
        '
        Me.ButtonViewCheckNone.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonViewCheckNone.BackgroundImage = CType(resources.GetObject("ButtonViewCheckNone.BackgroundImage"), System.Drawing.Image)
        Me.ButtonViewCheckNone.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonViewCheckNone.Location = New System.Drawing.Point(778, 15)
        Me.ButtonViewCheckNone.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ButtonViewCheckNone.Name = "ButtonViewCheckNone"
        Me.ButtonViewCheckNone.Size = New System.Drawing.Size(30, 30)
        Me.ButtonViewCheckNone.TabIndex = 13
        Me.ToolTip1.SetToolTip(Me.ButtonViewCheckNone, "Uncheck All")
        Me.ButtonViewCheckNone.UseVisualStyleBackColor = True
        '
        'ButtonViewCheckAll
        '
        Me.ButtonViewCheckAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonViewCheckAll.BackgroundImage = CType(resources.GetObject("ButtonViewCheckAll.BackgroundImage"), System.Drawing.Image)
        Me.ButtonViewCheckAll.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonViewCheckAll.Location = New System.Drawing.Point(741, 15)
        Me.ButtonViewCheckAll.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ButtonViewCheckAll.Name = "ButtonViewCheckAll"
        Me.ButtonViewCheckAll.Size = New System.Drawing.Size(30, 30)
        Me.ButtonViewCheckAll.TabIndex = 12
        Me.ToolTip1.SetToolTip(Me.ButtonViewCheckAll, "Check All")
        Me.ButtonViewCheckAll.UseVisualStyleBackColor = True
        '
        'ViewNamesCheckedListBox
        '
        Me.ViewNamesCheckedListBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ViewNamesCheckedListBox.CheckOnClick = True
        Me.ViewNamesCheckedListBox.Enabled = False
        Me.ViewNamesCheckedListBox.FormattingEnabled = True
        Me.ViewNamesCheckedListBox.Location = New System.Drawing.Point(178, 48)
        Me.ViewNamesCheckedListBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ViewNamesCheckedListBox.Name = "ViewNamesCheckedListBox"
        Me.ViewNamesCheckedListBox.Size = New System.Drawing.Size(629, 94)
        Me.ViewNamesCheckedListBox.Sorted = True
        Me.ViewNamesCheckedListBox.TabIndex = 3
        '
        'AutoSplitLevelsCheckBox
        '
        Me.AutoSplitLevelsCheckBox.AutoSize = True
        Me.AutoSplitLevelsCheckBox.Checked = True
        Me.AutoSplitLevelsCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.AutoSplitLevelsCheckBox.Location = New System.Drawing.Point(178, 22)
        Me.AutoSplitLevelsCheckBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.AutoSplitLevelsCheckBox.Name = "AutoSplitLevelsCheckBox"
        Me.AutoSplitLevelsCheckBox.Size = New System.Drawing.Size(139, 19)
        Me.AutoSplitLevelsCheckBox.TabIndex = 2
        Me.AutoSplitLevelsCheckBox.Text = "Divide File into Levels"
        Me.AutoSplitLevelsCheckBox.UseVisualStyleBackColor = True
        '
        'SelectedViewsRadioButton
        '
        Me.SelectedViewsRadioButton.AutoSize = True
        Me.SelectedViewsRadioButton.Location = New System.Drawing.Point(18, 48)
        Me.SelectedViewsRadioButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.SelectedViewsRadioButton.Name = "SelectedViewsRadioButton"
        Me.SelectedViewsRadioButton.Size = New System.Drawing.Size(140, 19)
        Me.SelectedViewsRadioButton.TabIndex = 1
        Me.SelectedViewsRadioButton.Text = "Selected View Names:"
        Me.SelectedViewsRadioButton.UseVisualStyleBackColor = True
        '
        'IncludeNWCLinksCheckBox
        '
        Me.IncludeNWCLinksCheckBox.AutoSize = True
        Me.IncludeNWCLinksCheckBox.Location = New System.Drawing.Point(18, 164)
        Me.IncludeNWCLinksCheckBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.IncludeNWCLinksCheckBox.Name = "IncludeNWCLinksCheckBox"
        Me.IncludeNWCLinksCheckBox.Size = New System.Drawing.Size(377, 19)
        Me.IncludeNWCLinksCheckBox.TabIndex = 3
        Me.IncludeNWCLinksCheckBox.Text = "Convert linked Revit files (NWC to include linked model geometry)"
        Me.ToolTip1.SetToolTip(Me.IncludeNWCLinksCheckBox, "Export linked elements along with model elements in the .nwc file")
        Me.IncludeNWCLinksCheckBox.UseVisualStyleBackColor = True
        '
        'WholeProjectRadioButton
        '
        Me.WholeProjectRadioButton.AutoSize = True
        Me.WholeProjectRadioButton.Checked = True
        Me.WholeProjectRadioButton.Location = New System.Drawing.Point(18, 22)
        Me.WholeProjectRadioButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.WholeProjectRadioButton.Name = "WholeProjectRadioButton"
        Me.WholeProjectRadioButton.Size = New System.Drawing.Size(99, 19)
        Me.WholeProjectRadioButton.TabIndex = 0
        Me.WholeProjectRadioButton.TabStop = True
        Me.WholeProjectRadioButton.Text = "Whole Project"
        Me.WholeProjectRadioButton.UseVisualStyleBackColor = True
        '
        'ExportButton
        '
        Me.ExportButton.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ExportButton.Location = New System.Drawing.Point(280, 632)
        Me.ExportButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ExportButton.Name = "ExportButton"
        Me.ExportButton.Size = New System.Drawing.Size(326, 27)
        Me.ExportButton.TabIndex = 2
        Me.ExportButton.Text = "Export"
        Me.ExportButton.UseVisualStyleBackColor = True
        '
        'ProgressLabel
        '
        Me.ProgressLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ProgressLabel.AutoSize = True
        Me.ProgressLabel.BackColor = System.Drawing.Color.Transparent
        Me.ProgressLabel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ProgressLabel.Location = New System.Drawing.Point(14, 647)
        Me.ProgressLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.ProgressLabel.Name = "ProgressLabel"
        Me.ProgressLabel.Size = New System.Drawing.Size(73, 15)
        Me.ProgressLabel.TabIndex = 4
        Me.ProgressLabel.Text = "Status: Idle..."
        Me.ProgressLabel.Visible = False
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgressBar1.Location = New System.Drawing.Point(14, 666)
        Me.ProgressBar1.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(811, 17)
        Me.ProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ProgressBar1.TabIndex = 5
        Me.ProgressBar1.Visible = False
        '
        'CancelButton
        '
        Me.CancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelButton.Location = New System.Drawing.Point(832, 660)
        Me.CancelButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(88, 27)
        Me.CancelButton.TabIndex = 6
        Me.CancelButton.Text = "Cancel"
        Me.CancelButton.UseVisualStyleBackColor = True
        Me.CancelButton.Visible = False
        '
        'LinkLabelGetNWC
        '
        Me.LinkLabelGetNWC.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LinkLabelGetNWC.AutoSize = True
        Me.LinkLabelGetNWC.Location = New System.Drawing.Point(14, 629)
        Me.LinkLabelGetNWC.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LinkLabelGetNWC.Name = "LinkLabelGetNWC"
        Me.LinkLabelGetNWC.Size = New System.Drawing.Size(180, 15)
        Me.LinkLabelGetNWC.TabIndex = 7
        Me.LinkLabelGetNWC.TabStop = True
        Me.LinkLabelGetNWC.Text = "Get Autodesk NWC Export Utility"
        Me.LinkLabelGetNWC.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolTip1.SetToolTip(Me.LinkLabelGetNWC, "https://www.autodesk.com/products/navisworks/3d-viewers")
        '
        'AutomateThisLinkLabel
        '
        Me.AutomateThisLinkLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AutomateThisLinkLabel.AutoSize = True
        Me.AutomateThisLinkLabel.Location = New System.Drawing.Point(676, 638)
        Me.AutomateThisLinkLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.AutomateThisLinkLabel.Name = "AutomateThisLinkLabel"
        Me.AutomateThisLinkLabel.Size = New System.Drawing.Size(109, 15)
        Me.AutomateThisLinkLabel.TabIndex = 8
        Me.AutomateThisLinkLabel.TabStop = True
        Me.AutomateThisLinkLabel.Text = "Automate this task!"
        '
        'ExportForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(933, 691)
        Me.Controls.Add(Me.AutomateThisLinkLabel)
        Me.Controls.Add(Me.LinkLabelGetNWC)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.ExportButton)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.ProgressLabel)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.MinimumSize = New System.Drawing.Size(949, 730)
        Me.Name = "ExportForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "RVT/NWC Export"
        Me.ToolTip1.SetToolTip(Me, "Create a task template that you can run or schedule from outside of Revit!")
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ScopeGroupBox.ResumeLayout(False)
        Me.ScopeGroupBox.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents SaveBrowseButton As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ScopeGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents ExportButton As System.Windows.Forms.Button
    Friend WithEvents ProgressLabel As System.Windows.Forms.Label
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents ButtonCheckAll As System.Windows.Forms.Button
    Friend WithEvents ButtonCheckNone As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ButtonViewCheckNone As System.Windows.Forms.Button
    Friend WithEvents ButtonViewCheckAll As System.Windows.Forms.Button
    Friend WithEvents LinkLabelGetNWC As System.Windows.Forms.LinkLabel
    Public WithEvents LinksCheckedListBox As CheckedListBox
    Public WithEvents CurrentModelCheckBox As CheckBox
    Public WithEvents SaveLocationComboBox As ComboBox
    Public WithEvents ExportNWCCheckBox As CheckBox
    Public WithEvents ExportRVTCheckBox As CheckBox
    Public WithEvents ViewNamesCheckedListBox As CheckedListBox
    Public WithEvents AutoSplitLevelsCheckBox As CheckBox
    Public WithEvents SelectedViewsRadioButton As RadioButton
    Public WithEvents IncludeNWCLinksCheckBox As CheckBox
    Public WithEvents WholeProjectRadioButton As RadioButton
    Public WithEvents RemoveCADLinksCheckBox As CheckBox
    Public WithEvents LinkSubfolderTextBox As TextBox
    Public WithEvents CreateLinksSubfolderCheckBox As CheckBox
    Public WithEvents RadioButtonSharedCoordinates As RadioButton
    Public WithEvents RadioButtonInternalCoordinates As RadioButton
    Friend WithEvents AutomateThisLinkLabel As LinkLabel
End Class
