Imports System
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel

Partial Public Class ViewAndSheetCreatorWEditor
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Path of the workbook chosen through Browse; OpenExcelSheet2 sets it from the text box and
    ''' then opens it. Reset changes the text box but not this field.
    ''' </summary>
    Dim MyFilePath As String
    Dim mExcelApplication As Microsoft.Office.Interop.Excel.Application
    Dim mExcelWorkbook As Microsoft.Office.Interop.Excel.Workbook
    ''' <summary>
    ''' Keeps its value between clicks, so the Sheet2 search and its fallback in OpenExcelSheet2
    ''' start from whatever worksheet an earlier click left here.
    ''' </summary>
    Dim mExcelWorksheet As Microsoft.Office.Interop.Excel.Worksheet

    Private Sub ResetButton_Click(sender As Object, e As EventArgs) Handles ResetButton.Click

        'Here's the file location of where we are putting the file. 
        Dim MyDocumentsPath As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        ' Templates live in a subfolder of My Documents; the
        ' trailing backslash lets file names be appended directly.
        Dim TemplateMainFolder As String = MyDocumentsPath & "\RFTools Files\"

        ' CreateDirectory succeeds when the folder already exists, so no existence check is needed
        ' first.
        FileIO.FileSystem.CreateDirectory(TemplateMainFolder)
        'Here's the file name we are giving it. Template will include an Extention for the Company Name. 

        Dim TemplateName As String = TemplateMainFolder & "View And Sheet Creator Data.xlsx"

        ' The domain must contain the first text anywhere, but must equal "TT" exactly after
        ' upper-casing; either match switches to the alternate file name.
        If System.Environment.UserDomainName.ToUpper.Contains("GARNETRA") = True Or System.Environment.UserDomainName.ToUpper = "TT" Then
            TemplateName = TemplateMainFolder & "View And Sheet Creator Data-GARNETRA.xlsx"
        End If

        Try
            ' Overwrites any existing file at this path with the embedded default bytes, so edits
            ' made to that template are lost.
            IO.File.WriteAllBytes(TemplateName, My.Resources.View_And_Sheet_Creator_Data)
        Catch ex As Exception
            ' A file held open by Excel is told apart from other failures by the exception message
            ' text, not by the exception type.
            If ex.Message.Contains("cannot access") Then
                MsgBox("Excel File is in use: '" & TemplateName & "'." & vbCrLf & vbCrLf & "Please close the current Excel file before overwriting it.", MsgBoxStyle.ApplicationModal, "File In Use")
            Else
                MsgBox("Failed to create new Excel File: " & TemplateName & " from template." & vbCrLf & "Error: " & ex.ToString)
            End If
        End Try

        ' Runs even when the write failed, so the arrays then load from whatever file already sits
        ' at TemplateName.
        SetupLevelMapper()
        'Set the Selected Template and Load Arrays
        SetTemplateArraysFromExcel(TemplateName)
        ' Only the text box takes the new path; MyFilePath keeps its earlier value.
        SelectedTemplateTextBox.Text = TemplateName
        MsgBox("Finished Reset.", MsgBoxStyle.ApplicationModal, "Reset to Defaults")

    End Sub
    Private Sub BrowseButton_Click(sender As Object, e As EventArgs) Handles BrowseButton.Click
        'Here's the file location of where we are putting the file. 
        Dim MyDocumentsPath As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        Dim TemplateMainFolder As String = MyDocumentsPath & "\RFTools Files\"

        FileIO.FileSystem.CreateDirectory(TemplateMainFolder)

        'Check if file exists. If Not create it. 
        Dim BlankTemplate As String = Dir(MyFilePath)
        ' Dir returns an empty string when nothing matches, so the default bytes are written only
        ' when MyFilePath names no existing file.
        If BlankTemplate <> "" Then
            'File Exists. Do Nothing.

        Else
            'Create File. 
            Try
                IO.File.WriteAllBytes(MyFilePath, My.Resources.View_And_Sheet_Creator_Data)
            Catch ex As Exception
                If ex.Message.Contains("cannot access") Then
                    MsgBox("Excel File is in use: '" & MyFilePath & "'." & vbCrLf & vbCrLf & "Please close the current Excel file before overwriting it.", MsgBoxStyle.ApplicationModal, "File In Use")
                Else
                    MsgBox("Failed to create new Excel File: " & MyFilePath & " from template." & vbCrLf & "Error: " & ex.ToString)
                End If
            End Try

        End If

        'Reset Search Directory to RFTools Data
        Dim SearchDirectory As String = TemplateMainFolder

        ' The FileName given here is always replaced by the domain check below.
        Dim openFileDialog1 As New OpenFileDialog With {
            .InitialDirectory = SearchDirectory,
            .FileName = "View And Sheet Creator Data.xlsx"
        }

        If System.Environment.UserDomainName.ToUpper.Contains("GARNETRA") = True Or System.Environment.UserDomainName.ToUpper = "TT" Then
            openFileDialog1.FileName = "View And Sheet Creator Data-GARNETRA.xlsx"
        Else
            openFileDialog1.FileName = "View And Sheet Creator Data.xlsx"
        End If

        openFileDialog1.Filter = "Excel files|*.xls;*.xlsx;*.xlsm|All files (*.*)|*.*"
        Dim vReturnVal = openFileDialog1.ShowDialog()

        ' The text box and MyFilePath change only on OK, so cancelling keeps the previous
        ' selection.
        If vReturnVal = DialogResult.OK Then
            Try
                SelectedTemplateTextBox.Text = openFileDialog1.FileName
                MyFilePath = SelectedTemplateTextBox.Text
                ' If loading throws, the text box and MyFilePath already hold the newly picked
                ' path.
                SetTemplateArraysFromExcel(SelectedTemplateTextBox.Text)

            Catch ex As Exception
                MsgBox("Cannot load Excel File: " & MyFilePath & vbCrLf & "Error: " & ex.ToString)
            End Try
        End If

    End Sub
    ''' <summary>
    ''' Opens MyFilePath in Excel, selects a worksheet, shows the workbook windows and brings the
    ''' Excel window to the front.
    ''' </summary>
    Private Sub OpenExcelSheet2_Click(sender As Object, e As EventArgs) Handles OpenExcelSheet2.Click
        Try
            MyFilePath = SelectedTemplateTextBox.Text
            InitializeExcel(MyFilePath, True)
            ' Worksheet names are compared exactly, and the loop does not stop at the first match.
            For Each lWorksheet As Microsoft.Office.Interop.Excel.Worksheet In mExcelWorkbook.Worksheets
                If lWorksheet.Name = "Sheet2" Then
                    mExcelWorksheet = lWorksheet
                    mExcelWorksheet.Activate()
                End If
            Next

            ' The fallback assigns the first worksheet without activating it, and it runs only
            ' while no worksheet has been stored yet.
            If mExcelWorksheet Is Nothing Then
                'Just activate the first worksheet
                For Each lWorksheet As Microsoft.Office.Interop.Excel.Worksheet In mExcelWorkbook.Worksheets
                    mExcelWorksheet = lWorksheet
                    Exit For
                Next
            End If

            ' Failures here are swallowed, so the foreground step below still runs.
            Try
                'Make Excel Visible
                mExcelApplication.ScreenUpdating = True

                'Bring Excel WorkBook To the top.
                For Each Window As Excel.Window In mExcelWorkbook.Windows
                    Window.Visible = True
                Next
            Catch ex As Exception

            End Try

            'Bring Excel to Foreground
            Dim FileNameOnly As New IO.FileInfo(MyFilePath)
            ' Matches on the file name with its extension, for example "View And Sheet Creator
            ' Data.xlsx" found inside Excel's title bar text.
            Dim ExcelWindowPtr As IntPtr = FindWindowByTitle(FileNameOnly.Name)
            SetForegroundWindow(ExcelWindowPtr)

        Catch ex As Exception
            MsgBox("Cannot load Excel File: " & MyFilePath & vbCrLf & "Error: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the first process whose main window title contains Title; Nothing converts to
    ''' IntPtr.Zero when no title matches.
    ''' </summary>
    Function FindWindowByTitle(ByVal Title As String) As IntPtr
        Dim target_proc As Process
        'get a list of all the running processes
        Dim prcs() As Process = Process.GetProcesses()

        Try
            'loop through the processes
            For Each target_proc In prcs

                'this text change depending on the title you are looking for
                If target_proc.MainWindowTitle.Contains(Title) Then
                    'if found then return the handle of the window
                    Return target_proc.MainWindowHandle
                End If
            Next target_proc
        Finally
            For Each lProc As Process In prcs
                lProc.Dispose()
            Next
        End Try

        'otherwise return 0 to indicate nothing was found.
        Return Nothing
    End Function

    ''' <summary>
    ''' Reads from the path in the text box, which after Reset can differ from MyFilePath.
    ''' </summary>
    Private Sub ReloadTemplateButton_Click(sender As Object, e As EventArgs) Handles ReloadTemplateButton.Click
        SetTemplateArraysFromExcel(SelectedTemplateTextBox.Text)

        MsgBox("Finished reloading from Excel.", MsgBoxStyle.ApplicationModal, "Finished Reload")
    End Sub
End Class
