''' <summary>
''' Lists items that produced warnings. OK sets DialogResult, which closes a form shown with
''' ShowDialog, and CktIndex then returns the list's selected index, or -1 when nothing is selected.
''' </summary>
Public Class ErrorViewer

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
   Public Property CktIndex() As Integer
        Get
            Return CircuitsListBox.SelectedIndex
        End Get
        Set(ByVal value As Integer)

        End Set
    End Property

    Private Sub CktMergeButton_Click(sender As System.Object, e As System.EventArgs) Handles CktMergeButton.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub
End Class
