Imports System.Windows
Imports System.Windows.Forms
Imports System.IO

Partial Public Class SettingsBatch
    ''' <summary>
    ''' Defaults to True, so any close other than a valid Confirm reads as cancelled.
    ''' </summary>
    Public Property HasCancelled As Boolean = True
    Private Sub SelectSaveLocationButton_Click(sender As Object, e As RoutedEventArgs) Handles SelectSaveLocationButton.Click
        Dim lv_SaveLocation As String = ""
        Dim openFileDialog1 As New OpenFileDialog()

        ' With CheckFileExists and ValidateNames off, the placeholder file name can be accepted as
        ' it is, letting a file dialog pick a folder.
        openFileDialog1.CheckPathExists = True
        openFileDialog1.ShowReadOnly = False
        openFileDialog1.ReadOnlyChecked = True
        openFileDialog1.CheckFileExists = False
        openFileDialog1.ValidateNames = False
        openFileDialog1.FileName = "[CURRENT FOLDER]"
        openFileDialog1.Filter = "Folders Only|Folders"
        openFileDialog1.Title = "Choose Export Folder Location"

        If openFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            ' Only the chosen path's directory is kept: accepting the placeholder inside
            ' D:\Exports returns D:\Exports\[CURRENT FOLDER], whose directory is D:\Exports.
            Dim fileInfo As New FileInfo(openFileDialog1.FileName)
            lv_SaveLocation = fileInfo.Directory.FullName
        End If

        ' This runs only when a folder was chosen, replacing the text box with the
        ' result.
        If lv_SaveLocation = "" Then Exit Sub
        Dim lv_Path As String = FileRoutines.GetUNCPath(lv_SaveLocation)
        SaveLocationTextBox.Text = lv_Path
    End Sub


    Private Sub CancelLabel_MouseUp(sender As Object, e As Input.MouseButtonEventArgs) Handles CancelLabel.MouseUp
        HasCancelled = True
        Me.Close()
    End Sub

    Private Sub ConfirmButton_Click(sender As Object, e As RoutedEventArgs) Handles ConfirmButton.Click
        ' Only the task name is required; the save location is not checked here.
        If String.IsNullOrWhiteSpace(TaskNameTextBox.Text) Then
            MsgBox("Task Name should not be empty.  Please enter a name for the task.", MsgBoxStyle.OkOnly, "Enter Task Name")
            Exit Sub
        End If
        HasCancelled = False
        Me.Close()
    End Sub
End Class
