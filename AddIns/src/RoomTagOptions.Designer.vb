<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RoomTagOptions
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
        Me.RoomTagTypeComboBox = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TagHostSpacesRadioButton = New System.Windows.Forms.RadioButton()
        Me.ListBox_Links = New System.Windows.Forms.ListBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TagHostRoomsRadioButton = New System.Windows.Forms.RadioButton()
        Me.TagLinkedRoomsRadioButton = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.RemoveOrphanedTagsCheckBox = New System.Windows.Forms.CheckBox()
        Me.TagAllNotTaggedCheckBox = New System.Windows.Forms.CheckBox()
        Me.PurgeExistingCheckBox = New System.Windows.Forms.CheckBox()
        Me.OKButton = New System.Windows.Forms.Button()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.SpaceTagTypeComboBox = New System.Windows.Forms.ComboBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'RoomTagTypeComboBox
        '
        Me.RoomTagTypeComboBox.FormattingEnabled = True
        Me.RoomTagTypeComboBox.Location = New System.Drawing.Point(101, 17)
        Me.RoomTagTypeComboBox.Name = "RoomTagTypeComboBox"
        Me.RoomTagTypeComboBox.Size = New System.Drawing.Size(344, 21)
        Me.RoomTagTypeComboBox.Sorted = True
        Me.RoomTagTypeComboBox.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(31, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(53, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Tag Type"
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.TagHostSpacesRadioButton)
        Me.GroupBox1.Controls.Add(Me.ListBox_Links)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.TagHostRoomsRadioButton)
        Me.GroupBox1.Controls.Add(Me.TagLinkedRoomsRadioButton)
        Me.GroupBox1.Location = New System.Drawing.Point(34, 44)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(552, 155)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Rooms Source"
        '
        'TagHostSpacesRadioButton
        '
        Me.TagHostSpacesRadioButton.AutoSize = True
        Me.TagHostSpacesRadioButton.Location = New System.Drawing.Point(390, 19)
        Me.TagHostSpacesRadioButton.Name = "TagHostSpacesRadioButton"
        Me.TagHostSpacesRadioButton.Size = New System.Drawing.Size(140, 17)
        Me.TagHostSpacesRadioButton.TabIndex = 9
        Me.TagHostSpacesRadioButton.Text = "Tag Host Model Spaces"
        Me.TagHostSpacesRadioButton.UseVisualStyleBackColor = True
        '
        'ListBox_Links
        '
        Me.ListBox_Links.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.ListBox_Links.FormattingEnabled = True
        Me.ListBox_Links.Location = New System.Drawing.Point(149, 51)
        Me.ListBox_Links.Name = "ListBox_Links"
        Me.ListBox_Links.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.ListBox_Links.Size = New System.Drawing.Size(245, 95)
        Me.ListBox_Links.TabIndex = 8
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(35, 54)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(108, 13)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Source Linked Model"
        '
        'TagHostRoomsRadioButton
        '
        Me.TagHostRoomsRadioButton.AutoSize = True
        Me.TagHostRoomsRadioButton.Location = New System.Drawing.Point(217, 19)
        Me.TagHostRoomsRadioButton.Name = "TagHostRoomsRadioButton"
        Me.TagHostRoomsRadioButton.Size = New System.Drawing.Size(137, 17)
        Me.TagHostRoomsRadioButton.TabIndex = 1
        Me.TagHostRoomsRadioButton.Text = "Tag Host Model Rooms"
        Me.TagHostRoomsRadioButton.UseVisualStyleBackColor = True
        '
        'TagLinkedRoomsRadioButton
        '
        Me.TagLinkedRoomsRadioButton.AutoSize = True
        Me.TagLinkedRoomsRadioButton.Checked = True
        Me.TagLinkedRoomsRadioButton.Location = New System.Drawing.Point(32, 19)
        Me.TagLinkedRoomsRadioButton.Name = "TagLinkedRoomsRadioButton"
        Me.TagLinkedRoomsRadioButton.Size = New System.Drawing.Size(147, 17)
        Me.TagLinkedRoomsRadioButton.TabIndex = 0
        Me.TagLinkedRoomsRadioButton.TabStop = True
        Me.TagLinkedRoomsRadioButton.Text = "Tag Linked Model Rooms"
        Me.TagLinkedRoomsRadioButton.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.RemoveOrphanedTagsCheckBox)
        Me.GroupBox2.Controls.Add(Me.TagAllNotTaggedCheckBox)
        Me.GroupBox2.Controls.Add(Me.PurgeExistingCheckBox)
        Me.GroupBox2.Location = New System.Drawing.Point(34, 205)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(552, 47)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Existing Tags"
        '
        'RemoveOrphanedTagsCheckBox
        '
        Me.RemoveOrphanedTagsCheckBox.AutoSize = True
        Me.RemoveOrphanedTagsCheckBox.Checked = True
        Me.RemoveOrphanedTagsCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.RemoveOrphanedTagsCheckBox.Location = New System.Drawing.Point(377, 19)
        Me.RemoveOrphanedTagsCheckBox.Name = "RemoveOrphanedTagsCheckBox"
        Me.RemoveOrphanedTagsCheckBox.Size = New System.Drawing.Size(143, 17)
        Me.RemoveOrphanedTagsCheckBox.TabIndex = 8
        Me.RemoveOrphanedTagsCheckBox.Text = "Remove Orphaned Tags"
        Me.RemoveOrphanedTagsCheckBox.UseVisualStyleBackColor = True
        '
        'TagAllNotTaggedCheckBox
        '
        Me.TagAllNotTaggedCheckBox.AutoSize = True
        Me.TagAllNotTaggedCheckBox.Checked = True
        Me.TagAllNotTaggedCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.TagAllNotTaggedCheckBox.Location = New System.Drawing.Point(201, 19)
        Me.TagAllNotTaggedCheckBox.Name = "TagAllNotTaggedCheckBox"
        Me.TagAllNotTaggedCheckBox.Size = New System.Drawing.Size(119, 17)
        Me.TagAllNotTaggedCheckBox.TabIndex = 7
        Me.TagAllNotTaggedCheckBox.Text = "Tag All Not Tagged"
        Me.TagAllNotTaggedCheckBox.UseVisualStyleBackColor = True
        '
        'PurgeExistingCheckBox
        '
        Me.PurgeExistingCheckBox.AutoSize = True
        Me.PurgeExistingCheckBox.Location = New System.Drawing.Point(32, 19)
        Me.PurgeExistingCheckBox.Name = "PurgeExistingCheckBox"
        Me.PurgeExistingCheckBox.Size = New System.Drawing.Size(120, 17)
        Me.PurgeExistingCheckBox.TabIndex = 6
        Me.PurgeExistingCheckBox.Text = "Purge Existing Tags"
        Me.PurgeExistingCheckBox.UseVisualStyleBackColor = True
        '
        'OKButton
        '
        Me.OKButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.OKButton.Location = New System.Drawing.Point(119, 268)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(175, 23)
        Me.OKButton.TabIndex = 4
        Me.OKButton.Text = "OK"
        Me.OKButton.UseVisualStyleBackColor = True
        '
        'CancelButton
        '
        Me.CancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CancelButton.Location = New System.Drawing.Point(370, 268)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(75, 23)
        Me.CancelButton.TabIndex = 5
        Me.CancelButton.Text = "Cancel"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'SpaceTagTypeComboBox
        '
        Me.SpaceTagTypeComboBox.FormattingEnabled = True
        Me.SpaceTagTypeComboBox.Location = New System.Drawing.Point(101, 17)
        Me.SpaceTagTypeComboBox.Name = "SpaceTagTypeComboBox"
        Me.SpaceTagTypeComboBox.Size = New System.Drawing.Size(344, 21)
        Me.SpaceTagTypeComboBox.Sorted = True
        Me.SpaceTagTypeComboBox.TabIndex = 6
        Me.SpaceTagTypeComboBox.Visible = False
        '
        'RoomTagOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(610, 303)
        Me.ControlBox = False
        Me.Controls.Add(Me.SpaceTagTypeComboBox)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.OKButton)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.RoomTagTypeComboBox)
        Me.Name = "RoomTagOptions"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Room/Space Tag Options"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents RoomTagTypeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TagHostRoomsRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents TagLinkedRoomsRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ListBox_Links As System.Windows.Forms.ListBox
    Friend WithEvents PurgeExistingCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents TagHostSpacesRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents SpaceTagTypeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents TagAllNotTaggedCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents RemoveOrphanedTagsCheckBox As System.Windows.Forms.CheckBox
End Class
