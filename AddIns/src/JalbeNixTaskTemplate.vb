''' <summary>
''' Dialog that stores the settings string it receives in a named preset or adds it to the startup
''' task list. Save keeps one line per preset in the presets file, in the form name, tab, settings.
''' The link adds the bare settings string to a separate task list file.
''' </summary>
Public Class JalbeNixTaskTemplate

    Private ReceivedTaskPresetString As String
    Private MyDocsPath As String
    Private RFToolsFilesPath As String
    Private JalbeNixPresetsPath As String

    ''' <summary>
    ''' messageString is kept unchanged and later becomes the settings part of every line this
    ''' dialog writes. The constructor builds the folder paths under My Documents and creates both
    ''' folders first, so the reads and writes in the handlers always have a folder to work in.
    ''' </summary>
    Public Sub New(messageString As String)

        InitializeComponent()

        ReceivedTaskPresetString = messageString

        'Prepare files path
        MyDocsPath = Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments)
        RFToolsFilesPath = MyDocsPath & "\RFTools Files\"

        'ensure directory exists
        Microsoft.VisualBasic.FileIO.FileSystem.CreateDirectory(RFToolsFilesPath)
        Microsoft.VisualBasic.FileIO.FileSystem.CreateDirectory(RFToolsFilesPath + "JalbeNix\")

        ' The full path is shown in FileLabel so the user can see where presets are written.
        JalbeNixPresetsPath = RFToolsFilesPath & "JalbeNix\" & "JalbeNixPresets.txt"
        FileLabel.Text = JalbeNixPresetsPath

    End Sub

    ''' <summary>
    ''' Save rejects an empty name and loads any existing presets. It then either replaces the line
    ''' whose name matches or appends a new line, and rewrites the whole file as UTF-16
    ''' (Encoding.Unicode).
    ''' </summary>
    Private Sub SaveButton_Click(sender As Object, e As EventArgs) Handles SaveButton.Click

        'Create string file names
        Dim NewPresetName As String
        NewPresetName = TemplateNameTextBox.Text

        'Check that a template name is provided
        If NewPresetName = "" Then
            ' Only an exactly empty name is rejected, so a name made only of spaces is accepted.
            MsgBox("Please enter a Preset name.", vbOKOnly, "Preset Name Missing")
            Exit Sub
        End If

        '***********************
        'Save the task preset to text file

        'Create a list to hold the text file lines
        Dim FileLinesList As New List(Of String)

        If System.IO.File.Exists(JalbeNixPresetsPath) Then

            'Get lines from the text file, convert to list for manipulation
            Dim objectLines() = System.IO.File.ReadAllLines(JalbeNixPresetsPath)
            Dim FileLinesMutable As New List(Of String)(objectLines)
            FileLinesList.AddRange(FileLinesMutable)
            ' The list already holds the lines, so clearing the array does not affect the data
            ' that gets written back.
            Array.Clear(objectLines, 0, objectLines.Length)

            'check if preset already exists, with branch to find and overwrite(branch) or insert in place (else branch)
            Dim ctr As Integer
            Dim overwriteIndex As Integer = -1
            Dim arrayIndex As Integer = 0

            For ctr = 0 To FileLinesList.Count - 1
                Dim splitLine() As String
                ' The text before the first tab is the preset name. A line with no tab is compared
                ' as a whole.
                splitLine = FileLinesList(ctr).Split(vbTab)
                If splitLine(0) = NewPresetName Then
                    'Ask the user if they want to overwrite the existing preset or cancel
                    Dim OverwriteDialogresult = MessageBox.Show("The Preset Name already exists.  Do you want to overwrite it?", "Confirm Overwrite", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)

                    ' Answering No leaves the file untouched and keeps the dialog open so the user
                    ' can enter another name.
                    If OverwriteDialogresult = System.Windows.Forms.DialogResult.No Then
                        MsgBox("Save has been cancelled.  Specify a Preset name and save again.", vbOKOnly, "Save Cancelled.")
                        Exit Sub
                    Else

                        'Set the overwrite index to write over the item and exit the for loop
                        overwriteIndex = ctr
                        ' Exit For stops at the first match, so if a name appears on several
                        ' lines, only the first is overwritten.
                        Exit For

                    End If

                End If
            Next

            If overwriteIndex = -1 Then
                'Insert the new task at the bottom of the list
                FileLinesList.Insert(FileLinesList.Count, NewPresetName & vbTab & ReceivedTaskPresetString)
            Else
                'overwrite the existing item
                FileLinesList(overwriteIndex) = NewPresetName & vbTab & ReceivedTaskPresetString
            End If

            'rebuild the mutable string array from the list
            objectLines = FileLinesList.ToArray()

            'write the full file again
            System.IO.File.WriteAllLines(JalbeNixPresetsPath, objectLines, System.Text.Encoding.Unicode)

        Else

            'Preset file does not yet exist.  Add first line (and need first line with no carriage return)
            FileLinesList.Add(NewPresetName & vbTab & ReceivedTaskPresetString)

            'convert the list to a mutable string array
            Dim objectLines() = FileLinesList.ToArray()

            'write the list entries to the text file
            System.IO.File.WriteAllLines(JalbeNixPresetsPath, objectLines, System.Text.Encoding.Unicode)
        End If

        ' Both branches arrive here, so the dialog confirms the path and closes after every
        ' completed save.
        MsgBox("Saved Preset to " & JalbeNixPresetsPath)
        Me.Close()
    End Sub

    Private Sub CancelLinkLabel_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles CancelLinkLabel.LinkClicked
        Me.Close()
    End Sub

    ''' <summary>
    ''' The task list holds bare settings strings, one per line, with no preset name. The string is
    ''' added only if no line already equals it. The file is then opened for review in every case,
    ''' including when the task already exists.
    ''' </summary>
    Private Sub AddTaskNowLinkLabel_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles AddTaskNowLinkLabel.LinkClicked

        'Determine if the Task already exists.  
        'If not, add it

        Dim JalbeNixTasksListPath As String
        ' This path sits in the same folder the constructor created, next to the presets file.
        JalbeNixTasksListPath = RFToolsFilesPath & "JalbeNix\" & "JalbeNixTaskList.txt"

        '***********************
        'Save the task preset to text file

        'Create a list to hold the text file lines
        Dim FileLinesList As New List(Of String)

        If System.IO.File.Exists(JalbeNixTasksListPath) Then

            'Get lines from the text file, convert to list for manipulation
            Dim objectLines() = System.IO.File.ReadAllLines(JalbeNixTasksListPath)
            Dim FileLinesMutable As New List(Of String)(objectLines)
            FileLinesList.AddRange(FileLinesMutable)
            Array.Clear(objectLines, 0, objectLines.Length)

            Dim ctr As Integer

            Dim TaskAlreadyExists As Boolean = False
            For ctr = 0 To FileLinesList.Count - 1
                ' The whole line is compared, so the same settings saved under two preset names
                ' count as one task.
                If FileLinesList(ctr) = ReceivedTaskPresetString Then
                    MsgBox("This task is already included in the next Revit startup task list.", vbOKOnly, "Task Already Exists")
                    TaskAlreadyExists = True
                    Exit For
                End If
            Next

            If TaskAlreadyExists = False Then
                ' The existing lines were written by WriteAllLines or by this append, and both end
                ' each line with a line break. The new entry therefore starts on its own line and
                ' ends with vbCrLf for the next append.
                System.IO.File.AppendAllText(JalbeNixTasksListPath, ReceivedTaskPresetString & vbCrLf, System.Text.Encoding.Unicode)
            End If

        Else
            'Preset file does not yet exist.  Add first line (and need first line with no carriage return)

            'Preset file does not yet exist.  Add first line (and need first line with no carriage return)
            FileLinesList.Add(ReceivedTaskPresetString)

            'convert the list to a mutable string array
            Dim objectLines() = FileLinesList.ToArray()

            'write the list entries to the text file
            System.IO.File.WriteAllLines(JalbeNixTasksListPath, objectLines, System.Text.Encoding.Unicode)

        End If

        'open file for review
        FileRoutines.OpenPathOrWebLink(JalbeNixTasksListPath)

    End Sub
End Class
