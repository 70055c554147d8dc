''' <summary>
''' Progress dialog of PowerSuite's network copy: a message, a progress bar and the kilobytes read of the total.
''' </summary>
Public Class NetworkUpdateForm
    Inherits System.Windows.Forms.Form
    Friend Label1 As New Label With {.Location = New Point(12, 9), .Size = New Size(420, 30)}
    Friend ProgressBar1 As New ProgressBar With {.Location = New Point(12, 45), .Size = New Size(420, 23)}
    Friend BytesReadBox As New TextBox With {.Location = New Point(12, 78), .Width = 100, .ReadOnly = True}
    Friend TotalBytesBox As New TextBox With {.Location = New Point(140, 78), .Width = 100, .ReadOnly = True}

    Public Sub New()
        ClientSize = New Size(444, 110)
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        Controls.AddRange({Label1, ProgressBar1, BytesReadBox, New Label With {.Text = "of", .Location = New Point(118, 81), .Width = 20}, TotalBytesBox})
    End Sub
End Class
