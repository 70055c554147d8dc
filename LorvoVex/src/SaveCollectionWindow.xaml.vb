Imports System.Windows

Partial Public Class SaveCollectionWindow

    ''' <summary>
    ''' Stays True when the window closes by Cancel or the title bar; only OK with a non-empty name
    ''' sets it False, so callers read it after the window closes.
    ''' </summary>
    Public Property IsCancelled As Boolean = True
    Private Sub CancelLabel_MouseUp(sender As Object, e As Input.MouseButtonEventArgs) Handles CancelLabel.MouseUp
        Me.Close()
    End Sub

    Private Sub OKButton_Click(sender As Object, e As RoutedEventArgs) Handles OKButton.Click
        ' A name made only of spaces is treated as missing.
        If String.IsNullOrWhiteSpace(SelectedNameComboBox.Text) Then
            MsgBox("Please enter a Collection name.", MsgBoxStyle.OkOnly, "Missing Name")
            Exit Sub
        Else
            IsCancelled = False
            Me.Close()
        End If
    End Sub
End Class
