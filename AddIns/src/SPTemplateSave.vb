''' <summary>
''' Asks for a name to save under (a template, a preset): an editable list of the existing names, OK and Cancel.
''' SelectedName is the name entered, or "" when cancelled.
''' </summary>
Public Class SPTemplateSave
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label1 As New Label With {.Name = "Label1", .Text = "Enter template name:", .Location = New Point(12, 12), .AutoSize = True}
    Friend WithEvents NameComboBox As New ComboBox With {.Name = "NameComboBox", .Location = New Point(12, 35), .Width = 300}
    Friend WithEvents OKButton As New Button With {.Name = "OKButton", .Text = "OK", .Location = New Point(156, 70), .DialogResult = DialogResult.OK}
    Friend WithEvents CancelButton1 As New Button With {.Name = "CancelButton1", .Text = "Cancel", .Location = New Point(237, 70), .DialogResult = DialogResult.Cancel}
    Public Property SelectedName As String = ""

    Public Sub New(ExistingNames As IEnumerable(Of String))
        Text = "Save As Template"
        ClientSize = New Size(326, 105)
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        AcceptButton = OKButton
        CancelButton = CancelButton1
        Controls.AddRange({Label1, NameComboBox, OKButton, CancelButton1})
        NameComboBox.Items.AddRange(ExistingNames.Distinct().Cast(Of Object).ToArray())
    End Sub

    Private Sub OKButton_Click(sender As Object, e As EventArgs) Handles OKButton.Click
        SelectedName = NameComboBox.Text.Trim()
    End Sub
End Class
