Partial Class ReportViewer
    ''' <summary>The control that only the clash report adds; InitializeComponent calls this.</summary>
    Private Sub InitializeClashSheetsButton()
        Me.PrintClashSheetsButton = New System.Windows.Forms.Button()
        '
        'PrintClashSheetsButton
        '
        Me.PrintClashSheetsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PrintClashSheetsButton.Location = New System.Drawing.Point(590, 876)
        Me.PrintClashSheetsButton.Name = "PrintClashSheetsButton"
        Me.PrintClashSheetsButton.Size = New System.Drawing.Size(244, 23)
        Me.PrintClashSheetsButton.TabIndex = 70
        Me.PrintClashSheetsButton.TabStop = False
        Me.PrintClashSheetsButton.Text = "Print Sheets Shown in Report"
        Me.PrintClashSheetsButton.UseVisualStyleBackColor = True
        Me.PrintClashSheetsButton.Visible = False
        Me.Controls.Add(Me.PrintClashSheetsButton)
        Me.MinimumSize = New System.Drawing.Size(1000, 600)
    End Sub

    Friend WithEvents PrintClashSheetsButton As System.Windows.Forms.Button
End Class
