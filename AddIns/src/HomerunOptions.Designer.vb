<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class HomerunOptions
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBoxMultiplier = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.RadioButtonWiringAndHomeRuns = New System.Windows.Forms.RadioButton()
        Me.RadioButtonHomeRunsOnly = New System.Windows.Forms.RadioButton()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.OKButton = New System.Windows.Forms.Button()
        Me.CheckBoxEnableOffset = New System.Windows.Forms.CheckBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.TextBoxOffsetX = New System.Windows.Forms.TextBox()
        Me.TextBoxOffsetY = New System.Windows.Forms.TextBox()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(21, 41)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(244, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Enter size multiplier to adjust default Homerun size:"
        '
        'TextBoxMultiplier
        '
        Me.TextBoxMultiplier.Location = New System.Drawing.Point(284, 38)
        Me.TextBoxMultiplier.Name = "TextBoxMultiplier"
        Me.TextBoxMultiplier.Size = New System.Drawing.Size(57, 20)
        Me.TextBoxMultiplier.TabIndex = 1
        Me.TextBoxMultiplier.Text = "1.0"
        Me.TextBoxMultiplier.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.TextBoxOffsetX)
        Me.GroupBox1.Controls.Add(Me.TextBoxOffsetY)
        Me.GroupBox1.Controls.Add(Me.CheckBoxEnableOffset)
        Me.GroupBox1.Controls.Add(Me.RadioButtonWiringAndHomeRuns)
        Me.GroupBox1.Controls.Add(Me.RadioButtonHomeRunsOnly)
        Me.GroupBox1.Location = New System.Drawing.Point(24, 78)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(338, 108)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Show Wiring"
        '
        'RadioButtonWiringAndHomeRuns
        '
        Me.RadioButtonWiringAndHomeRuns.AutoSize = True
        Me.RadioButtonWiringAndHomeRuns.Location = New System.Drawing.Point(173, 31)
        Me.RadioButtonWiringAndHomeRuns.Name = "RadioButtonWiringAndHomeRuns"
        Me.RadioButtonWiringAndHomeRuns.Size = New System.Drawing.Size(127, 17)
        Me.RadioButtonWiringAndHomeRuns.TabIndex = 1
        Me.RadioButtonWiringAndHomeRuns.Text = "Wiring and Homeruns"
        Me.RadioButtonWiringAndHomeRuns.UseVisualStyleBackColor = True
        '
        'RadioButtonHomeRunsOnly
        '
        Me.RadioButtonHomeRunsOnly.AutoSize = True
        Me.RadioButtonHomeRunsOnly.Checked = True
        Me.RadioButtonHomeRunsOnly.Location = New System.Drawing.Point(21, 31)
        Me.RadioButtonHomeRunsOnly.Name = "RadioButtonHomeRunsOnly"
        Me.RadioButtonHomeRunsOnly.Size = New System.Drawing.Size(97, 17)
        Me.RadioButtonHomeRunsOnly.TabIndex = 0
        Me.RadioButtonHomeRunsOnly.TabStop = True
        Me.RadioButtonHomeRunsOnly.Text = "Homeruns Only"
        Me.RadioButtonHomeRunsOnly.UseVisualStyleBackColor = True
        '
        'CancelButton
        '
        Me.CancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CancelButton.Location = New System.Drawing.Point(197, 208)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(75, 23)
        Me.CancelButton.TabIndex = 5
        Me.CancelButton.Text = "Cancel"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'OKButton
        '
        Me.OKButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.OKButton.Location = New System.Drawing.Point(84, 208)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(75, 23)
        Me.OKButton.TabIndex = 4
        Me.OKButton.Text = "OK"
        Me.OKButton.UseVisualStyleBackColor = True
        '
        'CheckBoxEnableOffset
        '
        Me.CheckBoxEnableOffset.AutoSize = True
        Me.CheckBoxEnableOffset.Location = New System.Drawing.Point(21, 54)
        Me.CheckBoxEnableOffset.Name = "CheckBoxEnableOffset"
        Me.CheckBoxEnableOffset.Size = New System.Drawing.Size(195, 17)
        Me.CheckBoxEnableOffset.TabIndex = 2
        Me.CheckBoxEnableOffset.Text = "Override Offset from Family Insertion"
        Me.CheckBoxEnableOffset.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Enabled = False
        Me.Label11.Location = New System.Drawing.Point(165, 80)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(48, 13)
        Me.Label11.TabIndex = 35
        Me.Label11.Text = "Offset Y:"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Enabled = False
        Me.Label8.Location = New System.Drawing.Point(41, 80)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(48, 13)
        Me.Label8.TabIndex = 34
        Me.Label8.Text = "Offset X:"
        '
        'TextBoxOffsetX
        '
        Me.TextBoxOffsetX.Enabled = False
        Me.TextBoxOffsetX.Location = New System.Drawing.Point(95, 77)
        Me.TextBoxOffsetX.Name = "TextBoxOffsetX"
        Me.TextBoxOffsetX.Size = New System.Drawing.Size(56, 20)
        Me.TextBoxOffsetX.TabIndex = 32
        Me.TextBoxOffsetX.Text = "1.4"
        '
        'TextBoxOffsetY
        '
        Me.TextBoxOffsetY.Enabled = False
        Me.TextBoxOffsetY.Location = New System.Drawing.Point(219, 77)
        Me.TextBoxOffsetY.Name = "TextBoxOffsetY"
        Me.TextBoxOffsetY.Size = New System.Drawing.Size(56, 20)
        Me.TextBoxOffsetY.TabIndex = 33
        Me.TextBoxOffsetY.Text = "0"
        '
        'HomerunOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(406, 263)
        Me.ControlBox = False
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.OKButton)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.TextBoxMultiplier)
        Me.Controls.Add(Me.Label1)
        Me.Name = "HomerunOptions"
        Me.Text = "Homerun Options"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBoxMultiplier As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButtonWiringAndHomeRuns As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonHomeRunsOnly As System.Windows.Forms.RadioButton
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents CheckBoxEnableOffset As System.Windows.Forms.CheckBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents TextBoxOffsetX As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxOffsetY As System.Windows.Forms.TextBox

End Class
