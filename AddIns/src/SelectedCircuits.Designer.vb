<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class SelectedCircuits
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SelectedCircuits))
        Me.CircuitsListBox = New System.Windows.Forms.ListBox()
        Me.CktMergeButton = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SelectPanelButton = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'CircuitsListBox
        '
        Me.CircuitsListBox.FormattingEnabled = True
        Me.CircuitsListBox.ItemHeight = 15
        Me.CircuitsListBox.Location = New System.Drawing.Point(46, 32)
        Me.CircuitsListBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.CircuitsListBox.Name = "CircuitsListBox"
        Me.CircuitsListBox.Size = New System.Drawing.Size(199, 259)
        Me.CircuitsListBox.TabIndex = 0
        '
        'CktMergeButton
        '
        Me.CktMergeButton.Location = New System.Drawing.Point(146, 299)
        Me.CktMergeButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.CktMergeButton.Name = "CktMergeButton"
        Me.CktMergeButton.Size = New System.Drawing.Size(99, 29)
        Me.CktMergeButton.TabIndex = 1
        Me.CktMergeButton.Text = "Merge"
        Me.CktMergeButton.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(27, 12)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(172, 15)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Select the circuit to merge into."
        '
        'SelectPanelButton
        '
        Me.SelectPanelButton.Location = New System.Drawing.Point(321, 12)
        Me.SelectPanelButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.SelectPanelButton.Name = "SelectPanelButton"
        Me.SelectPanelButton.Size = New System.Drawing.Size(163, 27)
        Me.SelectPanelButton.TabIndex = 3
        Me.SelectPanelButton.Text = "Select New Panel for all"
        Me.SelectPanelButton.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(270, 17)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(23, 15)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "OR"
        '
        'SelectedCircuits
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(498, 373)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.SelectPanelButton)
        Me.Controls.Add(Me.CktMergeButton)
        Me.Controls.Add(Me.CircuitsListBox)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Name = "SelectedCircuits"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "SelectedCircuits"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents CircuitsListBox As ListBox
    Friend WithEvents CktMergeButton As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents SelectPanelButton As Button
    Friend WithEvents Label2 As Label
End Class
