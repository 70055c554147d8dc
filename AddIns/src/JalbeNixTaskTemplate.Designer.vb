<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JalbeNixTaskTemplate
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(JalbeNixTaskTemplate))
        Me.RichTextBox1 = New System.Windows.Forms.RichTextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TemplateNameTextBox = New System.Windows.Forms.TextBox()
        Me.SaveButton = New System.Windows.Forms.Button()
        Me.CancelLinkLabel = New System.Windows.Forms.LinkLabel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.FileLabel = New System.Windows.Forms.Label()
        Me.AddTaskNowLinkLabel = New System.Windows.Forms.LinkLabel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.SuspendLayout()
        '
        'RichTextBox1
        '
        Me.RichTextBox1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RichTextBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RichTextBox1.Location = New System.Drawing.Point(35, 22)
        Me.RichTextBox1.Name = "RichTextBox1"
        Me.RichTextBox1.Size = New System.Drawing.Size(522, 60)
        Me.RichTextBox1.TabIndex = 24
        Me.RichTextBox1.Text = "Save current settings to an RF Automation Task Preset.  Use the separate RF Autom" &
    "ator tool to manage, execute, and schedule automation tasks."
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(90, 101)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(162, 13)
        Me.Label1.TabIndex = 25
        Me.Label1.Text = "Enter a name for this task preset:"
        '
        'TemplateNameTextBox
        '
        Me.TemplateNameTextBox.Location = New System.Drawing.Point(282, 98)
        Me.TemplateNameTextBox.Name = "TemplateNameTextBox"
        Me.TemplateNameTextBox.Size = New System.Drawing.Size(166, 20)
        Me.TemplateNameTextBox.TabIndex = 26
        '
        'SaveButton
        '
        Me.SaveButton.Location = New System.Drawing.Point(267, 167)
        Me.SaveButton.Name = "SaveButton"
        Me.SaveButton.Size = New System.Drawing.Size(169, 23)
        Me.SaveButton.TabIndex = 27
        Me.SaveButton.Text = "Save"
        Me.SaveButton.UseVisualStyleBackColor = True
        '
        'CancelLinkLabel
        '
        Me.CancelLinkLabel.AutoSize = True
        Me.CancelLinkLabel.Location = New System.Drawing.Point(185, 172)
        Me.CancelLinkLabel.Name = "CancelLinkLabel"
        Me.CancelLinkLabel.Size = New System.Drawing.Size(40, 13)
        Me.CancelLinkLabel.TabIndex = 28
        Me.CancelLinkLabel.TabStop = True
        Me.CancelLinkLabel.Text = "Cancel"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(32, 234)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(157, 13)
        Me.Label2.TabIndex = 29
        Me.Label2.Text = "Preset settings are saved to file:"
        '
        'FileLabel
        '
        Me.FileLabel.AutoSize = True
        Me.FileLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.FileLabel.Location = New System.Drawing.Point(32, 253)
        Me.FileLabel.Name = "FileLabel"
        Me.FileLabel.Size = New System.Drawing.Size(26, 13)
        Me.FileLabel.TabIndex = 30
        Me.FileLabel.Text = "File:"
        '
        'AddTaskNowLinkLabel
        '
        Me.AddTaskNowLinkLabel.AutoSize = True
        Me.AddTaskNowLinkLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.AddTaskNowLinkLabel.Location = New System.Drawing.Point(348, 274)
        Me.AddTaskNowLinkLabel.Name = "AddTaskNowLinkLabel"
        Me.AddTaskNowLinkLabel.Size = New System.Drawing.Size(222, 13)
        Me.AddTaskNowLinkLabel.TabIndex = 31
        Me.AddTaskNowLinkLabel.TabStop = True
        Me.AddTaskNowLinkLabel.Text = "Add this task to run on next Revit startup now"
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.GroupBox1.Location = New System.Drawing.Point(-3, 222)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(613, 77)
        Me.GroupBox1.TabIndex = 32
        Me.GroupBox1.TabStop = False
        '
        'JalbeNixTaskTemplate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(606, 296)
        Me.Controls.Add(Me.AddTaskNowLinkLabel)
        Me.Controls.Add(Me.FileLabel)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.CancelLinkLabel)
        Me.Controls.Add(Me.SaveButton)
        Me.Controls.Add(Me.TemplateNameTextBox)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.RichTextBox1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(622, 335)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(622, 335)
        Me.Name = "JalbeNixTaskTemplate"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Create RF Automation Task Preset"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents RichTextBox1 As RichTextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents TemplateNameTextBox As TextBox
    Friend WithEvents SaveButton As Button
    Friend WithEvents CancelLinkLabel As LinkLabel
    Friend WithEvents Label2 As Label
    Friend WithEvents FileLabel As Label
    Friend WithEvents AddTaskNowLinkLabel As LinkLabel
    Friend WithEvents GroupBox1 As GroupBox
End Class
