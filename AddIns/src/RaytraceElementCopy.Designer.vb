<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class RaytraceElementCopy
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RaytraceElementCopy))
        Me.DocumentListBox = New System.Windows.Forms.ListBox()
        Me.SelectDocButton = New System.Windows.Forms.Button()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.WindowLabel = New System.Windows.Forms.Label()
        Me.WindowComboBox = New System.Windows.Forms.ComboBox()
        Me.WindowCheckBox = New System.Windows.Forms.CheckBox()
        Me.PanelCheckBox = New System.Windows.Forms.CheckBox()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ToleranceTextBox = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.CurtainPanelListBox = New System.Windows.Forms.ListBox()
        Me.WindowTypeListBox = New System.Windows.Forms.ListBox()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'DocumentListBox
        '
        Me.DocumentListBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DocumentListBox.FormattingEnabled = True
        Me.DocumentListBox.ItemHeight = 15
        Me.DocumentListBox.Location = New System.Drawing.Point(19, 38)
        Me.DocumentListBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.DocumentListBox.Name = "DocumentListBox"
        Me.DocumentListBox.Size = New System.Drawing.Size(675, 94)
        Me.DocumentListBox.TabIndex = 0
        '
        'SelectDocButton
        '
        Me.SelectDocButton.Location = New System.Drawing.Point(269, 480)
        Me.SelectDocButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.SelectDocButton.Name = "SelectDocButton"
        Me.SelectDocButton.Size = New System.Drawing.Size(85, 27)
        Me.SelectDocButton.TabIndex = 1
        Me.SelectDocButton.Text = "OK"
        Me.SelectDocButton.UseVisualStyleBackColor = True
        '
        'CancelButton
        '
        Me.CancelButton.Location = New System.Drawing.Point(380, 480)
        Me.CancelButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(85, 27)
        Me.CancelButton.TabIndex = 2
        Me.CancelButton.Text = "Cancel"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 20)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(261, 15)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Select model or linked file with geometry to use."
        '
        'WindowLabel
        '
        Me.WindowLabel.AutoSize = True
        Me.WindowLabel.Location = New System.Drawing.Point(29, 395)
        Me.WindowLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.WindowLabel.Name = "WindowLabel"
        Me.WindowLabel.Size = New System.Drawing.Size(145, 15)
        Me.WindowLabel.TabIndex = 5
        Me.WindowLabel.Text = "New Window Type To Use:"
        Me.WindowLabel.Visible = False
        '
        'WindowComboBox
        '
        Me.WindowComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WindowComboBox.DropDownWidth = 300
        Me.WindowComboBox.FormattingEnabled = True
        Me.WindowComboBox.Location = New System.Drawing.Point(198, 391)
        Me.WindowComboBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.WindowComboBox.Name = "WindowComboBox"
        Me.WindowComboBox.Size = New System.Drawing.Size(543, 23)
        Me.WindowComboBox.TabIndex = 6
        Me.WindowComboBox.Visible = False
        '
        'WindowCheckBox
        '
        Me.WindowCheckBox.AutoSize = True
        Me.WindowCheckBox.Checked = True
        Me.WindowCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.WindowCheckBox.Location = New System.Drawing.Point(19, 140)
        Me.WindowCheckBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.WindowCheckBox.Name = "WindowCheckBox"
        Me.WindowCheckBox.Size = New System.Drawing.Size(106, 19)
        Me.WindowCheckBox.TabIndex = 7
        Me.WindowCheckBox.Text = "Copy Windows"
        Me.WindowCheckBox.UseVisualStyleBackColor = True
        Me.WindowCheckBox.Visible = False
        '
        'PanelCheckBox
        '
        Me.PanelCheckBox.AutoSize = True
        Me.PanelCheckBox.Checked = True
        Me.PanelCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.PanelCheckBox.Location = New System.Drawing.Point(368, 140)
        Me.PanelCheckBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.PanelCheckBox.Name = "PanelCheckBox"
        Me.PanelCheckBox.Size = New System.Drawing.Size(159, 19)
        Me.PanelCheckBox.TabIndex = 8
        Me.PanelCheckBox.Text = "Copy Curtain Wall Panels"
        Me.PanelCheckBox.UseVisualStyleBackColor = True
        Me.PanelCheckBox.Visible = False
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgressBar1.Location = New System.Drawing.Point(28, 444)
        Me.ProgressBar1.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(714, 18)
        Me.ProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ProgressBar1.TabIndex = 9
        Me.ProgressBar1.Visible = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.ToleranceTextBox)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.CurtainPanelListBox)
        Me.GroupBox1.Controls.Add(Me.WindowTypeListBox)
        Me.GroupBox1.Controls.Add(Me.DocumentListBox)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.PanelCheckBox)
        Me.GroupBox1.Controls.Add(Me.WindowCheckBox)
        Me.GroupBox1.Location = New System.Drawing.Point(31, 23)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.GroupBox1.Size = New System.Drawing.Size(714, 361)
        Me.GroupBox1.TabIndex = 10
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Source Elements"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(51, 337)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(147, 15)
        Me.Label4.TabIndex = 16
        Me.Label4.Text = "model if they do not copy."
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(15, 320)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(480, 15)
        Me.Label3.TabIndex = 15
        Me.Label3.Text = "Note: Not all curtain wall panels are compatible.  Try changing the panel type i" &
    "n the linked"
        '
        'ToleranceTextBox
        '
        Me.ToleranceTextBox.Location = New System.Drawing.Point(315, 287)
        Me.ToleranceTextBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ToleranceTextBox.Name = "ToleranceTextBox"
        Me.ToleranceTextBox.Size = New System.Drawing.Size(116, 23)
        Me.ToleranceTextBox.TabIndex = 14
        Me.ToleranceTextBox.Text = "1"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(15, 291)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(287, 15)
        Me.Label2.TabIndex = 13
        Me.Label2.Text = "Allowable tolerance (ft. from linked wall to new wall):"
        '
        'CurtainPanelListBox
        '
        Me.CurtainPanelListBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CurtainPanelListBox.FormattingEnabled = True
        Me.CurtainPanelListBox.ItemHeight = 15
        Me.CurtainPanelListBox.Location = New System.Drawing.Point(393, 166)
        Me.CurtainPanelListBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.CurtainPanelListBox.Name = "CurtainPanelListBox"
        Me.CurtainPanelListBox.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.CurtainPanelListBox.Size = New System.Drawing.Size(300, 109)
        Me.CurtainPanelListBox.Sorted = True
        Me.CurtainPanelListBox.TabIndex = 10
        Me.CurtainPanelListBox.TabStop = False
        '
        'WindowTypeListBox
        '
        Me.WindowTypeListBox.FormattingEnabled = True
        Me.WindowTypeListBox.ItemHeight = 15
        Me.WindowTypeListBox.Location = New System.Drawing.Point(44, 166)
        Me.WindowTypeListBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.WindowTypeListBox.Name = "WindowTypeListBox"
        Me.WindowTypeListBox.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.WindowTypeListBox.Size = New System.Drawing.Size(280, 109)
        Me.WindowTypeListBox.Sorted = True
        Me.WindowTypeListBox.TabIndex = 9
        Me.WindowTypeListBox.TabStop = False
        '
        'RaytraceElementCopy
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(774, 520)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.WindowComboBox)
        Me.Controls.Add(Me.WindowLabel)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.SelectDocButton)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Name = "RaytraceElementCopy"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Ray Cast Element Copy"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents DocumentListBox As ListBox
    Friend WithEvents SelectDocButton As Button
    Friend WithEvents CancelButton As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents WindowLabel As Label
    Friend WithEvents WindowComboBox As ComboBox
    Friend WithEvents WindowCheckBox As CheckBox
    Friend WithEvents PanelCheckBox As CheckBox
    Friend WithEvents ProgressBar1 As ProgressBar
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents CurtainPanelListBox As ListBox
    Friend WithEvents WindowTypeListBox As ListBox
    Friend WithEvents ToleranceTextBox As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label3 As Label
End Class
