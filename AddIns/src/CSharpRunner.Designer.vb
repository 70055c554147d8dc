<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CSharpRunner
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CSharpRunner))
        Me.SelectCSFileRadioButton = New System.Windows.Forms.RadioButton()
        Me.LoadExampleCodeRadioButton = New System.Windows.Forms.RadioButton()
        Me.CSFilePathTextBox = New System.Windows.Forms.TextBox()
        Me.OpenCSPathButton = New System.Windows.Forms.Button()
        Me.ExamplesComboBox = New System.Windows.Forms.ComboBox()
        Me.CodeRichTextBox = New System.Windows.Forms.RichTextBox()
        Me.SaveAsButton = New System.Windows.Forms.Button()
        Me.RunCodeButton = New System.Windows.Forms.Button()
        Me.CancelLinkLabel = New System.Windows.Forms.LinkLabel()
        Me.AutomateThisLinkLabel = New System.Windows.Forms.LinkLabel()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ClassNameLabel = New System.Windows.Forms.Label()
        Me.CompileToDllButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'SelectCSFileRadioButton
        '
        Me.SelectCSFileRadioButton.AutoSize = True
        Me.SelectCSFileRadioButton.Checked = True
        Me.SelectCSFileRadioButton.Location = New System.Drawing.Point(58, 35)
        Me.SelectCSFileRadioButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.SelectCSFileRadioButton.Name = "SelectCSFileRadioButton"
        Me.SelectCSFileRadioButton.Size = New System.Drawing.Size(120, 19)
        Me.SelectCSFileRadioButton.TabIndex = 0
        Me.SelectCSFileRadioButton.TabStop = True
        Me.SelectCSFileRadioButton.Text = "Select C# (.cs) File"
        Me.SelectCSFileRadioButton.UseVisualStyleBackColor = True
        '
        'LoadExampleCodeRadioButton
        '
        Me.LoadExampleCodeRadioButton.AutoSize = True
        Me.LoadExampleCodeRadioButton.Location = New System.Drawing.Point(272, 35)
        Me.LoadExampleCodeRadioButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.LoadExampleCodeRadioButton.Name = "LoadExampleCodeRadioButton"
        Me.LoadExampleCodeRadioButton.Size = New System.Drawing.Size(148, 19)
        Me.LoadExampleCodeRadioButton.TabIndex = 1
        Me.LoadExampleCodeRadioButton.Text = "Load Example C# Code"
        Me.LoadExampleCodeRadioButton.UseVisualStyleBackColor = True
        '
        'CSFilePathTextBox
        '
        Me.CSFilePathTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CSFilePathTextBox.Enabled = False
        Me.CSFilePathTextBox.Location = New System.Drawing.Point(58, 61)
        Me.CSFilePathTextBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.CSFilePathTextBox.Name = "CSFilePathTextBox"
        Me.CSFilePathTextBox.Size = New System.Drawing.Size(784, 23)
        Me.CSFilePathTextBox.TabIndex = 2
        '
        'OpenCSPathButton
        '
        Me.OpenCSPathButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OpenCSPathButton.Location = New System.Drawing.Point(850, 61)
        Me.OpenCSPathButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.OpenCSPathButton.Name = "OpenCSPathButton"
        Me.OpenCSPathButton.Size = New System.Drawing.Size(150, 27)
        Me.OpenCSPathButton.TabIndex = 3
        Me.OpenCSPathButton.Text = "Select .cs File"
        Me.OpenCSPathButton.UseVisualStyleBackColor = True
        '
        'ExamplesComboBox
        '
        Me.ExamplesComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ExamplesComboBox.FormattingEnabled = True
        Me.ExamplesComboBox.Location = New System.Drawing.Point(58, 63)
        Me.ExamplesComboBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ExamplesComboBox.Name = "ExamplesComboBox"
        Me.ExamplesComboBox.Size = New System.Drawing.Size(825, 23)
        Me.ExamplesComboBox.TabIndex = 4
        Me.ExamplesComboBox.Visible = False
        '
        'CodeRichTextBox
        '
        Me.CodeRichTextBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CodeRichTextBox.Location = New System.Drawing.Point(58, 106)
        Me.CodeRichTextBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.CodeRichTextBox.Name = "CodeRichTextBox"
        Me.CodeRichTextBox.Size = New System.Drawing.Size(1236, 624)
        Me.CodeRichTextBox.TabIndex = 5
        Me.CodeRichTextBox.Text = ""
        '
        'SaveAsButton
        '
        Me.SaveAsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SaveAsButton.Location = New System.Drawing.Point(1208, 737)
        Me.SaveAsButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.SaveAsButton.Name = "SaveAsButton"
        Me.SaveAsButton.Size = New System.Drawing.Size(88, 27)
        Me.SaveAsButton.TabIndex = 6
        Me.SaveAsButton.Text = "Save As"
        Me.SaveAsButton.UseVisualStyleBackColor = True
        '
        'RunCodeButton
        '
        Me.RunCodeButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RunCodeButton.Location = New System.Drawing.Point(1072, 783)
        Me.RunCodeButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.RunCodeButton.Name = "RunCodeButton"
        Me.RunCodeButton.Size = New System.Drawing.Size(223, 27)
        Me.RunCodeButton.TabIndex = 7
        Me.RunCodeButton.Text = "Run Code Now"
        Me.RunCodeButton.UseVisualStyleBackColor = True
        '
        'CancelLinkLabel
        '
        Me.CancelLinkLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelLinkLabel.AutoSize = True
        Me.CancelLinkLabel.Location = New System.Drawing.Point(973, 789)
        Me.CancelLinkLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.CancelLinkLabel.Name = "CancelLinkLabel"
        Me.CancelLinkLabel.Size = New System.Drawing.Size(43, 15)
        Me.CancelLinkLabel.TabIndex = 8
        Me.CancelLinkLabel.TabStop = True
        Me.CancelLinkLabel.Text = "Cancel"
        '
        'AutomateThisLinkLabel
        '
        Me.AutomateThisLinkLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.AutomateThisLinkLabel.AutoSize = True
        Me.AutomateThisLinkLabel.Location = New System.Drawing.Point(55, 789)
        Me.AutomateThisLinkLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.AutomateThisLinkLabel.Name = "AutomateThisLinkLabel"
        Me.AutomateThisLinkLabel.Size = New System.Drawing.Size(87, 15)
        Me.AutomateThisLinkLabel.TabIndex = 9
        Me.AutomateThisLinkLabel.TabStop = True
        Me.AutomateThisLinkLabel.Text = "Automate This!"
        Me.ToolTip1.SetToolTip(Me.AutomateThisLinkLabel, "Schedule this to run on one or more models using the CyneVan tool.")
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.Red
        Me.Label1.Location = New System.Drawing.Point(55, 737)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(350, 15)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "Note: Consider saving your model before running untested code."
        '
        'ClassNameLabel
        '
        Me.ClassNameLabel.AutoSize = True
        Me.ClassNameLabel.ForeColor = System.Drawing.Color.Red
        Me.ClassNameLabel.Location = New System.Drawing.Point(55, 88)
        Me.ClassNameLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.ClassNameLabel.Name = "ClassNameLabel"
        Me.ClassNameLabel.Size = New System.Drawing.Size(470, 15)
        Me.ClassNameLabel.TabIndex = 11
        Me.ClassNameLabel.Text = "Note: Starting Class Name must match the class name shown in the provided example" &
    "s."
        '
        'CompileToDllButton
        '
        Me.CompileToDllButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CompileToDllButton.Location = New System.Drawing.Point(546, 783)
        Me.CompileToDllButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.CompileToDllButton.Name = "CompileToDllButton"
        Me.CompileToDllButton.Size = New System.Drawing.Size(223, 27)
        Me.CompileToDllButton.TabIndex = 12
        Me.CompileToDllButton.Text = "Compile Code to .dll file"
        Me.CompileToDllButton.UseVisualStyleBackColor = True
        '
        'CSharpRunner
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1325, 832)
        Me.Controls.Add(Me.CompileToDllButton)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.AutomateThisLinkLabel)
        Me.Controls.Add(Me.CancelLinkLabel)
        Me.Controls.Add(Me.RunCodeButton)
        Me.Controls.Add(Me.SaveAsButton)
        Me.Controls.Add(Me.CodeRichTextBox)
        Me.Controls.Add(Me.OpenCSPathButton)
        Me.Controls.Add(Me.CSFilePathTextBox)
        Me.Controls.Add(Me.LoadExampleCodeRadioButton)
        Me.Controls.Add(Me.SelectCSFileRadioButton)
        Me.Controls.Add(Me.ExamplesComboBox)
        Me.Controls.Add(Me.ClassNameLabel)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.MinimumSize = New System.Drawing.Size(931, 686)
        Me.Name = "CSharpRunner"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "C# Code Runner"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents SelectCSFileRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents LoadExampleCodeRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents CSFilePathTextBox As System.Windows.Forms.TextBox
    Friend WithEvents OpenCSPathButton As System.Windows.Forms.Button
    Friend WithEvents ExamplesComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents CodeRichTextBox As System.Windows.Forms.RichTextBox
    Friend WithEvents SaveAsButton As System.Windows.Forms.Button
    Friend WithEvents RunCodeButton As System.Windows.Forms.Button
    Friend WithEvents CancelLinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents AutomateThisLinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents Label1 As Label
    Friend WithEvents ClassNameLabel As Label
    Friend WithEvents CompileToDllButton As Button
End Class
