<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CategorySelector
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CategorySelector))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.CategoryCheckedListBox = New System.Windows.Forms.CheckedListBox()
        Me.OKButton = New System.Windows.Forms.Button()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.CheckAllButton = New System.Windows.Forms.Button()
        Me.CheckNoneButton = New System.Windows.Forms.Button()
        Me.CurrentParamLabel = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(24, 39)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(101, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Apply to Categories:"
        '
        'CategoryCheckedListBox
        '
        Me.CategoryCheckedListBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.CategoryCheckedListBox.CheckOnClick = True
        Me.CategoryCheckedListBox.FormattingEnabled = True
        Me.CategoryCheckedListBox.Location = New System.Drawing.Point(27, 55)
        Me.CategoryCheckedListBox.Name = "CategoryCheckedListBox"
        Me.CategoryCheckedListBox.Size = New System.Drawing.Size(239, 334)
        Me.CategoryCheckedListBox.Sorted = True
        Me.CategoryCheckedListBox.TabIndex = 2
        '
        'OKButton
        '
        Me.OKButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.OKButton.Location = New System.Drawing.Point(50, 430)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(75, 23)
        Me.OKButton.TabIndex = 3
        Me.OKButton.Text = "OK"
        Me.OKButton.UseVisualStyleBackColor = True
        '
        'CancelButton
        '
        Me.CancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CancelButton.Location = New System.Drawing.Point(160, 430)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(75, 23)
        Me.CancelButton.TabIndex = 4
        Me.CancelButton.Text = "Cancel"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'CheckAllButton
        '
        Me.CheckAllButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CheckAllButton.Location = New System.Drawing.Point(142, 391)
        Me.CheckAllButton.Name = "CheckAllButton"
        Me.CheckAllButton.Size = New System.Drawing.Size(59, 23)
        Me.CheckAllButton.TabIndex = 5
        Me.CheckAllButton.Text = "All"
        Me.CheckAllButton.UseVisualStyleBackColor = True
        '
        'CheckNoneButton
        '
        Me.CheckNoneButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CheckNoneButton.Location = New System.Drawing.Point(207, 391)
        Me.CheckNoneButton.Name = "CheckNoneButton"
        Me.CheckNoneButton.Size = New System.Drawing.Size(59, 23)
        Me.CheckNoneButton.TabIndex = 6
        Me.CheckNoneButton.Text = "None"
        Me.CheckNoneButton.UseVisualStyleBackColor = True
        '
        'CurrentParamLabel
        '
        Me.CurrentParamLabel.AutoSize = True
        Me.CurrentParamLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CurrentParamLabel.Location = New System.Drawing.Point(23, 9)
        Me.CurrentParamLabel.Name = "CurrentParamLabel"
        Me.CurrentParamLabel.Size = New System.Drawing.Size(145, 24)
        Me.CurrentParamLabel.TabIndex = 7
        Me.CurrentParamLabel.Text = "All Parameters"
        '
        'CategorySelector
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(293, 465)
        Me.Controls.Add(Me.CurrentParamLabel)
        Me.Controls.Add(Me.CheckNoneButton)
        Me.Controls.Add(Me.CheckAllButton)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.OKButton)
        Me.Controls.Add(Me.CategoryCheckedListBox)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "CategorySelector"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Category Selector"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CategoryCheckedListBox As System.Windows.Forms.CheckedListBox
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents CheckAllButton As System.Windows.Forms.Button
    Friend WithEvents CheckNoneButton As System.Windows.Forms.Button
    Friend WithEvents CurrentParamLabel As System.Windows.Forms.Label
End Class
