Imports System.IO
Imports Autodesk.Revit
Imports Autodesk.Revit.DB

''' <summary>
''' Partial form that collects C# code from a file, a built-in example or typing, then saves it,
''' compiles it to a DLL, queues it as an automation task, or closes with ReadyToRunCode set so the
''' caller can run it.
''' </summary>
Public Class CSharpRunner
    'Revit Class
    Private MyUIApp As Autodesk.Revit.UI.UIApplication
    ''' <summary>
    ''' Both document fields come from ActiveUIDocument in the constructors, so an open active
    ''' document is a precondition for creating the form.
    ''' </summary>
    Private MyUIDoc As Autodesk.Revit.UI.UIDocument
    Private MyDoc As Autodesk.Revit.DB.Document

    ''' <summary>
    ''' Set by every TextChanged on the editor, so code that fills the editor must clear it
    ''' afterwards; RunCodeButton_Click uses it to decide whether to offer a save before closing.
    ''' </summary>
    Private HasUnsavedChanges As Boolean = False

    ''' <summary>
    ''' Hidden from designer serialization so the designer never writes this runtime flag into
    ''' InitializeComponent; it is set True only just before the Run button closes the form.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property ReadyToRunCode As Boolean = False
    ''' <summary>
    ''' Set True only by the UIApplication constructor; the ExternalCommandData constructor leaves
    ''' it False.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property RunningAutomation As Boolean = False
    ''' <summary>
    ''' The radio-button handlers do nothing until this is True, because InitializeComponent sets
    ''' SelectCSFileRadioButton.Checked and would fire them before the example list exists.
    ''' </summary>
    Private DoneInitializing As Boolean = False

    Public Sub New(uiapp As Autodesk.Revit.UI.UIApplication, messageString As String)
        ' Marks that this overload was used; the rest of this constructor matches the
        ' ExternalCommandData one.
        RunningAutomation = True

        'Revit Class
        MyUIApp = uiapp
        MyUIDoc = MyUIApp.ActiveUIDocument
        MyDoc = MyUIApp.ActiveUIDocument.Document

        InitializeComponent()

        ' If this environment check fails, the constructor returns before the example list is
        ' filled, so DoneInitializing stays False and the radio handlers never respond.
        If Not Environment.UserDomainName.ToUpper = "EXAMPLECORP" Then
            If Not messageString.Contains("JalvoZo") Then
                MsgBox("Unable to initialize form.", vbOKOnly + vbApplicationModal, "ERROR CODE: ID-10-T")
                Exit Sub
            End If
        End If

        ' Blank first entry: choosing it makes LoadSelectedExample clear the editor without
        ' loading anything.
        ExamplesComboBox.Items.Add("")

        ExamplesComboBox.Items.Add("Export Revit Info and Element Parameter Value")
        ExamplesComboBox.Items.Add("Delete In-Place Families")
        ExamplesComboBox.Items.Add("Export List of Imported CAD (Not Linked)")
        ExamplesComboBox.Items.Add("Select Elements in View Located Below 1 Foot")
        ExamplesComboBox.Items.Add("Override CAD Layer Styles")
        ExamplesComboBox.Items.Add("Add Revisions To Model")
        ExamplesComboBox.Items.Add("Import Folder of CAD Files as Details")
        ExamplesComboBox.Items.Add("Concatenate Parameters")
        ' Set last so the CheckedChanged handlers only run once the examples are in the combo box.
        DoneInitializing = True
    End Sub

    ''' <summary>
    ''' Same setup as the UIApplication overload, but RunningAutomation keeps its default False.
    ''' </summary>
    Public Sub New(RevitData As Autodesk.Revit.UI.ExternalCommandData, messageString As String)
        With RevitData
            'Revit Class
            MyUIApp = .Application
            MyUIDoc = MyUIApp.ActiveUIDocument
            MyDoc = MyUIApp.ActiveUIDocument.Document

            InitializeComponent()

            If Not Environment.UserDomainName.ToUpper = "EXAMPLECORP" Then
                If Not messageString.Contains("JalvoZo") Then
                    MsgBox("Unable to initialize form.", vbOKOnly + vbApplicationModal, "ERROR CODE: ID-10-T")
                    Exit Sub
                End If
            End If

            ExamplesComboBox.Items.Add("")

            ExamplesComboBox.Items.Add("Export Revit Info and Element Parameter Value")
            ExamplesComboBox.Items.Add("Delete In-Place Families")
            ExamplesComboBox.Items.Add("Export List of Imported CAD (Not Linked)")
            ExamplesComboBox.Items.Add("Select Elements in View Located Below 1 Foot")
            ExamplesComboBox.Items.Add("Override CAD Layer Styles")
            ExamplesComboBox.Items.Add("Add Revisions To Model")
            ExamplesComboBox.Items.Add("Import Folder of CAD Files as Details")
            ExamplesComboBox.Items.Add("Concatenate Parameters")
            ' Lives inside the With block, so an early Exit Sub above leaves it False just as in
            ' the other constructor.
            DoneInitializing = True
        End With
    End Sub

    Private Sub SelectCSFileRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles SelectCSFileRadioButton.CheckedChanged
        If DoneInitializing Then
            ' The file controls and the examples combo box sit at almost the same position, so
            ' only one set is shown at a time according to the selected mode.
            CSFilePathTextBox.Visible = SelectCSFileRadioButton.Checked
            OpenCSPathButton.Visible = SelectCSFileRadioButton.Checked
            ClassNameLabel.Visible = SelectCSFileRadioButton.Checked

            ' Switching back to file mode rereads the file from disk, replacing any edits in the
            ' editor, and then clears the flag that the reload's TextChanged events set.
            If SelectCSFileRadioButton.Checked Then
                If Not CSFilePathTextBox.Text = "" Then
                    FillTextBoxFromCSFile()
                    HasUnsavedChanges = False
                End If
            End If
        End If
    End Sub

    Private Sub LoadExampleCodeRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles LoadExampleCodeRadioButton.CheckedChanged
        If DoneInitializing Then
            ExamplesComboBox.Visible = LoadExampleCodeRadioButton.Checked

            If LoadExampleCodeRadioButton.Checked Then
                ' With an example already chosen, it is reloaded; otherwise the list is dropped
                ' open to prompt a choice.
                If Not ExamplesComboBox.Text = "" Then
                    LoadSelectedExample()
                Else
                    ExamplesComboBox.DroppedDown = True
                End If
            End If
        End If
    End Sub

    Private Sub CancelLinkLabel_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles CancelLinkLabel.LinkClicked
        Me.Close()
    End Sub

    Private Sub RunCodeButton_Click(sender As Object, e As EventArgs) Handles RunCodeButton.Click
        ' The "File not found: " text is what FillTextBoxFromCSFile writes for a missing file, so
        ' it counts as no code, just like an empty editor.
        If CodeRichTextBox.Text = "File not found: " & CSFilePathTextBox.Text Or CodeRichTextBox.Text = "" Then
            MsgBox("Please select or write code to run.", vbOKOnly + vbApplicationModal, "No Code Selected")
            Exit Sub
        End If

        If HasUnsavedChanges Then
            Dim MyResult As DialogResult = MessageBox.Show("This form will close and changes will not be saved to the original file.  Would you like to save your changes to a new/existing file?", "Save Changes to File?", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)

            ' Cancel keeps the form open; No skips saving and falls through to close with
            ' ReadyToRunCode set.
            If MyResult = DialogResult.Cancel Then Exit Sub

            If MyResult = DialogResult.Yes Then
                Dim sfd As New SaveFileDialog()
                ' In file mode the dialog starts at the current path, so saving overwrites the
                ' original only if the user confirms it.
                If SelectCSFileRadioButton.Checked Then
                    sfd.FileName = CSFilePathTextBox.Text
                Else
                    sfd.FileName = "MyCSFile.cs"
                End If
                sfd.Filter = "C# Files|*.cs|Text Files|*.txt"

                Dim result As DialogResult = sfd.ShowDialog

                If result = DialogResult.OK Then
                    Try
                        SaveAllTextBoxtoCSFile(sfd.FileName)
                    Catch ex As Exception
                        MsgBox("Cannot Save File: " & sfd.FileName & vbCrLf & "Error: " & ex.ToString)
                        ' A failed save keeps the form open and does not mark the code ready.
                        Exit Sub
                    End Try
                Else
                    Exit Sub
                End If
            End If
        End If

        ' The form does not run anything itself; it raises this flag before closing so the code
        ' that showed it can read the result.
        ReadyToRunCode = True
        Me.Close()
    End Sub

    Private Sub SaveAllTextBoxtoCSFile(MyFileName As String)
        ' Writes each editor line followed by a newline and replaces any existing file at that
        ' path.
        IO.File.WriteAllLines(MyFileName, CodeRichTextBox.Lines)
    End Sub

    Private Sub OpenCSPathButton_Click(sender As Object, e As EventArgs) Handles OpenCSPathButton.Click
        Dim ofd As New OpenFileDialog()

        ofd.Filter = "C# Files|*.cs|Text Files|*.txt"

        Dim result As DialogResult = ofd.ShowDialog
        If result = DialogResult.OK Then
            Try
                ' The path box is disabled, so this button is the only way a path gets in; the
                ' flag is lowered during the assignment and restored before loading the file.
                DoneInitializing = False
                CSFilePathTextBox.Text = ofd.FileName
                DoneInitializing = True
                FillTextBoxFromCSFile()
                ' Loading fires TextChanged for every appended line, so the flag is cleared after
                ' the file is in the editor.
                HasUnsavedChanges = False
            Catch ex As Exception
                MsgBox("Cannot load File: " & ofd.FileName & vbCrLf & "Error: " & ex.ToString)
            End Try
        End If
    End Sub

    Private Sub FillTextBoxFromCSFile()
        ' With no path, the editor is left untouched.
        If CSFilePathTextBox.Text = "" Then Exit Sub

        CodeRichTextBox.Clear()

        If IO.File.Exists(CSFilePathTextBox.Text) Then
            Dim MyFileLines = File.ReadAllLines(CSFilePathTextBox.Text)
            For Each MyLine In MyFileLines
                CodeRichTextBox.AppendText(MyLine & Environment.NewLine)
            Next
        Else
            ' Writes the sentinel text that the Run, Save As and Compile handlers reject as no
            ' code.
            CodeRichTextBox.AppendText("File not found: " & CSFilePathTextBox.Text)
        End If
    End Sub

    Private Sub ExamplesComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ExamplesComboBox.SelectedIndexChanged
        LoadSelectedExample()
    End Sub

    Private Sub LoadSelectedExample()
        CodeRichTextBox.Clear()

        Dim MyText As String

        ' MyText starts as Nothing and stays so when the text matches no entry, including the
        ' blank one, which leaves the editor empty.
        If Not ExamplesComboBox.Text = "" Then
            If ExamplesComboBox.Text = "Export Revit Info and Element Parameter Value" Then
                MyText = My.Resources.Export_Revit_Info_and_Element_Parameter_Value
            ElseIf ExamplesComboBox.Text = "Delete In-Place Families" Then
                MyText = My.Resources.Delete_In_Place_Families
            ElseIf ExamplesComboBox.Text = "Export List of Imported CAD (Not Linked)" Then
                MyText = My.Resources.Export_List_of_Imported_CAD_Not_Linked
            ElseIf ExamplesComboBox.Text = "Select Elements in View Located Below 1 Foot" Then
                MyText = My.Resources.Select_Elements_in_View_Located_Below_1_Foot
            ElseIf ExamplesComboBox.Text = "Override CAD Layer Styles" Then
                MyText = My.Resources.OverrideCADLayerStyles
            ElseIf ExamplesComboBox.Text = "Add Revisions To Model" Then
                MyText = My.Resources.AddRevisionsToModel
            ElseIf ExamplesComboBox.Text = "Import Folder of CAD Files as Details" Then
                MyText = My.Resources.ImportCAD_Details_FolderSelect
            ElseIf ExamplesComboBox.Text = "Concatenate Parameters" Then
                MyText = My.Resources.ConcatenateParameters
            End If

            If MyText IsNot Nothing Then
                ' Each character of NewLine splits separately and empty pieces are removed, so "a"
                ' CR LF CR LF "b" becomes two lines and blank lines of an example are dropped.
                Dim MyFileLines = MyText.Split(Environment.NewLine.ToCharArray, StringSplitOptions.RemoveEmptyEntries)

                For Each MyLine In MyFileLines
                    CodeRichTextBox.AppendText(MyLine & Environment.NewLine)
                Next
            End If
        End If

        ' Cleared on every call because the AppendText calls above set it through TextChanged.
        HasUnsavedChanges = False
    End Sub

    Private Sub CodeRichTextBox_TextChanged(sender As Object, e As EventArgs) Handles CodeRichTextBox.TextChanged
        HasUnsavedChanges = True
    End Sub

    Private Sub SaveAsButton_Click(sender As Object, e As EventArgs) Handles SaveAsButton.Click
        ' Same no-code check as the Run button, including the missing-file text.
        If CodeRichTextBox.Text = "File not found: " & CSFilePathTextBox.Text Or CodeRichTextBox.Text = "" Then
            MsgBox("Please select or write code to save.", vbOKOnly + vbApplicationModal, "No Code to Save")
            Exit Sub
        End If

        Dim sfd As New SaveFileDialog()
        If SelectCSFileRadioButton.Checked Then
            sfd.FileName = CSFilePathTextBox.Text
        Else
            sfd.FileName = "MyCSFile.cs"
        End If
        sfd.Filter = "C# Files|*.cs|Text Files|*.txt"
        Dim result As DialogResult = sfd.ShowDialog
        If result = DialogResult.OK Then
            Try
                SaveAllTextBoxtoCSFile(sfd.FileName)
                ' Cleared only after a successful write; a cancelled dialog or failed save leaves
                ' it set.
                HasUnsavedChanges = False
            Catch ex As Exception
                MsgBox("Cannot Save File: " & sfd.FileName & vbCrLf & "Error: " & ex.ToString)
            End Try
        Else
        End If
    End Sub

    Private Sub AutomateThisLinkLabel_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles AutomateThisLinkLabel.LinkClicked
        ' Automation needs a real file on disk: file mode, a non-empty path and an existing file
        ' are checked in that order, each with its own message.
        If SelectCSFileRadioButton.Checked = False Then
            MsgBox("Please select a .cs file in order to automate this task.", vbOKOnly + vbApplicationModal, "Need to Select a File")
            Exit Sub
        End If

        If CSFilePathTextBox.Text = "" Then
            MsgBox("Please select a .cs file in order to automate this task.", vbOKOnly + vbApplicationModal, "Need to Select a File")
            Exit Sub
        End If

        If Not IO.File.Exists(CSFilePathTextBox.Text) Then
            MsgBox("Please select a valid .cs file in order to automate this task.", vbOKOnly + vbApplicationModal, "File Does Not Exist")
            Exit Sub
        End If

        Dim MyApp As Autodesk.Revit.ApplicationServices.Application = MyUIApp.Application

        Try
            Dim ModelPath As ModelPath = Nothing ' Central path or Revit Server path if workshared
            Dim CloudModelPath As ModelPath = Nothing
            Dim FilePath As String

            ' Central paths are read only for workshared models; for other models ModelPath stays
            ' Nothing and FilePath falls back to the document's path.
            If MyDoc.IsWorkshared Then
                ModelPath = MyDoc.GetWorksharingCentralModelPath
                If MyDoc.IsModelInCloud Then
                    CloudModelPath = MyDoc.GetCloudModelPath
                End If
            End If

            'Vars needed for either Local or Cloud files
            Dim ProjectGUID As String = ""
            Dim ModelGUID As String = ""
            Dim Region As String = ""

            'Vars needed for Cloud Files
            Dim MyCloudAccountId As String = MyUIApp.Application.LoginUserId.ToString

            ' Builds the local collaboration cache folder for this Revit version and signed-in
            ' account, used below to derive a server model's cached file path.
            Dim PathStub As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) 'C:\Users\<USER>\AppData\Local\
            PathStub &= "\Autodesk\Revit\Autodesk Revit " & MyUIApp.Application.VersionNumber & "\CollaborationCache\" & MyCloudAccountId & "\"

            Dim IsCloudModel As Boolean = False

            If ModelPath IsNot Nothing Then
                ' For a server central path the project GUID, model GUID and region are captured,
                ' and FilePath becomes PathStub & project GUID & "\" & model GUID & ".rvt";
                ' otherwise those three strings stay empty.
                If ModelPath.ServerPath Then
                    IsCloudModel = True

                    ProjectGUID = ModelPath.GetProjectGUID.ToString
                    ModelGUID = ModelPath.GetModelGUID.ToString
                    Region = ModelPath.Region
                    FilePath = PathStub & ProjectGUID & "\" & ModelGUID & ".rvt"
                Else
                    FilePath = MyDoc.PathName
                End If
            Else
                FilePath = MyDoc.PathName
            End If

            'Need to convert the path to something the user can use.
            Dim MyCentralPath As String = Nothing

            ' The task records the user-visible central path when there is one, so a workshared
            ' model is identified by its central rather than the local copy.
            If MyDoc.IsWorkshared Then
                If MyDoc.GetWorksharingCentralModelPath IsNot Nothing Then
                    MyCentralPath = ModelPathUtils.ConvertModelPathToUserVisiblePath(MyDoc.GetWorksharingCentralModelPath) 'the cloud model path
                End If
            End If

            ' VB treats an empty string as equal to Nothing here, so an empty central path also
            ' falls back to the document path.
            If MyCentralPath = Nothing Then MyCentralPath = MyDoc.PathName

            Dim MyModelName = ""
            ' Takes the file name only, so "C:\Projects\Tower.rvt" gives "Tower.rvt"; with no path
            ' at all the name stays empty.
            If MyCentralPath <> Nothing Then MyModelName = Path.GetFileName(MyCentralPath)

            Dim SettingsPathSub As String = Nothing
            Dim SettingsPath As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)

            SettingsPathSub = SettingsPath & "\BradeRia Files\"
            ' Creates the settings folder and then its subfolder under Documents; both calls do
            ' nothing if the folder already exists.
            FileIO.FileSystem.CreateDirectory(SettingsPathSub)

            SettingsPathSub = SettingsPath & "\BradeRia Files\JalbeNix\"
            System.IO.Directory.CreateDirectory(SettingsPathSub)

            Dim dt As String = DateTime.Now.ToString 'ex 12/19/2017 8:07:39 AM
            Dim OSUserName As String = Environment.UserName
            Dim RevitVersionNumber = MyApp.VersionNumber
            Dim RevitBuildVersion = MyApp.VersionBuild
            Dim ComputerName = Environment.MachineName
            Dim RevitUserName = MyApp.Username
            Dim Command As String = "Run C# Code"
            Dim TaskName As String = ""
            Dim TaskNotes As String = ""
            Dim CodePath As String = CSFilePathTextBox.Text
            ' The task is created disabled and flagged to run overnight only, as the inline
            ' comments note.
            Dim TaskType As String = "0"
            Dim Enabled As String = "0"  'Disabled
            Dim OverNightOnly As String = "1"  'Run Overnight
            ' Sixteen tab-separated fields in a fixed order, ending in two empty fields; the
            ' fields are positional, so inserting or reordering one shifts every later field.
            Dim TaskString$ = MyModelName & vbTab &
                MyCentralPath & vbTab &
                RevitVersionNumber & vbTab &
                ProjectGUID & vbTab &
                ModelGUID & vbTab &
                Command & vbTab &
                TaskName & vbTab &
                TaskNotes & vbTab &
                CodePath & vbTab &
                OSUserName & vbTab &
                TaskType & vbTab &
                Region & vbTab &
                Enabled & vbTab &
                OverNightOnly & vbTab &
                "" & vbTab &
                ""

            ' The task template dialog is shown modally with the task string, and the helper below
            ' runs only after that dialog closes.
            Dim AddTaskForm As New JalbeNixTaskTemplate(TaskString)
            AddTaskForm.ShowDialog()

            FileRoutines.CopyAndOpenCyneVan()

        Catch ex As Exception
            ' Any failure in building the paths, creating folders or showing the dialogs ends here
            ' with only the exception message.
            MsgBox("Failed to export automation task with error: " & vbCrLf & ex.Message)
        End Try
    End Sub

    Private Sub CompileToDllButton_Click(sender As Object, e As EventArgs) Handles CompileToDllButton.Click
        ' Same no-code check as the Run button, with the same message.
        If CodeRichTextBox.Text = "File not found: " & CSFilePathTextBox.Text Or CodeRichTextBox.Text = "" Then
            MsgBox("Please select or write code to run.", vbOKOnly + vbApplicationModal, "No Code Selected")
            Exit Sub
        End If

        Dim sfd As New SaveFileDialog()
        sfd.FileName = "MyTool.dll"
        sfd.Filter = "DLL Files|*.dll"

        Dim result As DialogResult = sfd.ShowDialog

        If result = DialogResult.OK Then
            Try
                ' Compiles the editor's current text, not the file on disk, so unsaved edits end
                ' up in the DLL; the success message is shown only if this call does not throw.
                CompilerRunner.CompileAndSaveCSharpCode(CodeRichTextBox.Text, MyUIApp, sfd.FileName)
                MessageBox.Show("File saved to: " & sfd.FileName & vbCrLf & vbCrLf &
                                "Note: DLL files compiled in Revit 2025 and later (.NET 8.0) will not run in Revit 2024 and earlier (.NET Framework 4.8).", "DLL Saved")
            Catch ex As Exception
                MsgBox("Cannot Save File: " & sfd.FileName & vbCrLf & "Error: " & ex.ToString)
            End Try
        Else
        End If
    End Sub
End Class
