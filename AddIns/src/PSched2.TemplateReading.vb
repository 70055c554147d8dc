Imports System.IO
Imports Microsoft.Office.Interop.Excel

Partial Public Class PSched2
    Inherits System.Windows.Forms.Form

    Private Sub ScheduleTemplatesRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles ScheduleTemplatesRadioButton.CheckedChanged
        ' Ignores the CheckedChanged events raised while the form is still being set up.
        If Not DoneInitializing Then Exit Sub
        If ScheduleTemplatesRadioButton.Checked Then
            RenameButton.Visible = True
            DeleteTemplateButton.Visible = True
            RefreshVisibilityFromRadionSelection()
            ' VB compares left to right, so this is (LastReadTemplateFile = MyTemplatesFilePath) =
            ' False, which is true when the path differs from the file last parsed; the extension
            ' decides which reader runs.
            If LastReadTemplateFile = MyTemplatesFilePath = False Then
                If MyTemplatesFilePath.EndsWith("xlsx", StringComparison.OrdinalIgnoreCase) Then
                    ReadExcelTemplateToArray()
                Else
                    ReadTextTemplateToArray()
                End If
            Else
                ' Same file already loaded: the current selection, or the first item when none is
                ' selected, is selected again instead of re-reading the file.
                If ScheduleTypeListBox.Items.Count > 0 Then
                    If ScheduleTypeListBox.SelectedIndex >= 0 Then
                        ScheduleTypeListBox.SetSelected(ScheduleTypeListBox.SelectedIndex, True)
                    Else
                        ScheduleTypeListBox.SetSelected(0, True)
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub ReadTextTemplateToArray()
        ' Declared above the Retry label so a jump back keeps its value, which limits the
        ' restore-and-retry path to one attempt.
        Dim Attempt2 As Boolean = False
Retry:
        WaitLabel.Visible = True
        ' Both lists are emptied here, so a jump back to Retry starts again from a clean state;
        ' SPFilePathBox items are not cleared.
        AllParametersFromTemplateList.Clear()
        CurrentTemplateList.Clear()
        If File.Exists(MyTemplatesFilePath) = False Then
            MsgBox("Unable to find schedules template: " & MyTemplatesFilePath, vbApplicationModal, "Missing Schedules Template")
            WaitLabel.Visible = False
            Exit Sub
        End If
        LastReadTemplateFile = MyTemplatesFilePath
        Dim PathString As Array
        Dim MyParameterList As New List(Of String)
        PathString = File.ReadAllLines(MyTemplatesFilePath)
        Dim ReadList1 As List(Of String) = New List(Of String)(PathString)
        MyParameterList.AddRange(ReadList1)
        Dim NewGuidHasBeenAdded As Boolean = False
        Dim MissingParamInfo As String = ""
        Try
            For i = 1 To MyParameterList.Count - 1
                Try
                    ' Blank or whitespace-only lines are skipped without an error.
                    If Trim(MyParameterList(i)) = "" Then Continue For
                    Dim MyInfo As ParameterInfo
                    ' Columns 0 to 11 are required: a shorter line throws here or below and the
                    ' per-line Catch handles it; columns 12 to 16 are optional and each has its
                    ' own Try.
                    Dim MyInfoArray() As String = MyParameterList(i).Split(vbTab)
                    MyInfo.TemplateName = MyInfoArray(0)
                    MyInfo.GUID = MyInfoArray(1)
                    MyInfo.Name = MyInfoArray(2)
                    MyInfo.DataType = MyInfoArray(3)
                    MyInfo.GroupNumber = MyInfoArray(4)
                    MyInfo.GroupName = MyInfoArray(5)
                    MyInfo.Visible = MyInfoArray(6)
                    ' Accepts true/false in any case and stores them as "1"/"0"; an empty cell
                    ' defaults to "1", and any other text is kept unchanged.
                    If MyInfo.Visible.ToLower = "true" Then
                        MyInfo.Visible = "1"
                    ElseIf MyInfo.Visible.ToLower = "false" Then
                        MyInfo.Visible = "0"
                    End If
                    If MyInfo.Visible = "" Then MyInfo.Visible = "1"
                    MyInfo.InstanceOrType = MyInfoArray(7)
                    MyInfo.GroupUnder = MyInfoArray(8)
                    ' "true", "false" and four known display names are mapped first; any other
                    ' value falls through unchanged to the step below.
                    If MyInfo.GroupUnder.ToLower = "true" Then
                        MyInfo.GroupUnder = ""
                    ElseIf MyInfo.GroupUnder.ToLower = "electrical - loads" Then
                        MyInfo.GroupUnder = "ELECTRICAL_LOADS"
                    ElseIf MyInfo.GroupUnder.ToLower = "mechanical - airflow" Then
                        MyInfo.GroupUnder = "MECHANICAL_AIRFLOW"
                    ElseIf MyInfo.GroupUnder.ToLower = "mechanical - loads" Then
                        MyInfo.GroupUnder = "MECHANICAL_LOADS"
                    ElseIf MyInfo.GroupUnder.ToLower = "identity data" Then
                        MyInfo.GroupUnder = "IDENTITY_DATA"
                    ElseIf MyInfo.GroupUnder.ToLower = "false" Then
                        MyInfo.GroupUnder = ""
                    End If
                    ' Uppercases and strips underscores, so "Identity Data" becomes
                    ' "IDENTITY_DATA" and then "IDENTITYDATA", and "Constraints" becomes
                    ' "CONSTRAINTS".
                    MyInfo.GroupUnder = MyInfo.GroupUnder.ToUpper.Replace("_", "")
                    MyInfo.Source = MyInfoArray(9)
                    MyInfo.ParamToReplace = MyInfoArray(10)
                    MyInfo.MapToElecConnector = MyInfoArray(11)
                    If MyInfo.MapToElecConnector.ToLower = "true" Then
                        MyInfo.MapToElecConnector = "1"
                    ElseIf MyInfo.MapToElecConnector.ToLower = "false" Then
                        MyInfo.MapToElecConnector = "0"
                    End If
                    ' An empty connector flag defaults to "0", unlike Visible, which defaults to
                    ' "1".
                    If MyInfo.MapToElecConnector = "" Then MyInfo.MapToElecConnector = "0"
                    Try
                        MyInfo.Data = MyInfoArray(12)
                    Catch ex As Exception
                    End Try
                    Try
                        MyInfo.Formula = MyInfoArray(13)
                    Catch ex As Exception
                    End Try
                    Try
                        MyInfo.SortOrder = MyInfoArray(14)
                    Catch ex As Exception
                    End Try
                    Try
                        MyInfo.Tooltip = MyInfoArray(15)
                    Catch ex As Exception
                    End Try
                    ' A missing column 16 and an empty value both end as "1".
                    Try
                        MyInfo.UserModifiable = MyInfoArray(16)
                        If IsNothing(MyInfo.UserModifiable) = True Then MyInfo.UserModifiable = "1"
                        If MyInfo.UserModifiable = "" Then MyInfo.UserModifiable = "1"
                    Catch ex As Exception
                        MyInfo.UserModifiable = "1"
                    End Try
                    If SPFilesListFromTemplate.Contains(MyInfo.Source) = False Then SPFilesListFromTemplate.Add(MyInfo.Source)
                    Dim SourceAlreadyInList As Boolean = False
                    ' The combo-box check ignores case, unlike the list check above; only sources
                    ' ending in ".txt" are offered in SPFilePathBox.
                    For Each Item As String In SPFilePathBox.Items
                        If Item.ToLower = MyInfo.Source.ToLower Then
                            SourceAlreadyInList = True
                            Exit For
                        End If
                    Next
                    If Not SourceAlreadyInList And MyInfo.Source.EndsWith(".txt") Then SPFilePathBox.Items.Add(MyInfo.Source)
                    If CurrentTemplateList.Contains(MyInfo.TemplateName) = False Then CurrentTemplateList.Add(MyInfo.TemplateName)
                    ' A GUID is only requested for a named parameter that has none; an empty
                    ' result leaves the GUID empty and adds the name to the incomplete-definitions
                    ' report.
                    If MyInfo.GUID = "" And MyInfo.Name <> "" Then
                        Dim NewGUID As String = GetNewGUIDForParamInfo(MyInfo)
                        MyInfo.GUID = NewGUID
                        If NewGUID <> "" Then
                            NewGuidHasBeenAdded = True
                        Else
                            MissingParamInfo &= "[" & MyInfo.Name & "] "
                        End If
                    End If
                    AllParametersFromTemplateList.Add(MyInfo)

                Catch ex As Exception
                    ' If the first data line fails on the first pass, the file is copied to a
                    ' backup and overwritten with the embedded default templates, then parsing
                    ' restarts once from Retry.
                    If i = 1 And Attempt2 = False Then
                        Attempt2 = True
                        ' Drops the last five characters (the ".rfps" extension) before adding the
                        ' suffix: "C:\T\Sched.rfps" is backed up as "C:\T\Sched_Backup.rfps".
                        File.Copy(MyTemplatesFilePath, MyTemplatesFilePath.Substring(0, MyTemplatesFilePath.Length - 5) & "_Backup.rfps", True)
                        File.WriteAllBytes(MyTemplatesFilePath, My.Resources.ParameterSchedulerTemplates)
                        GoTo Retry
                    Else
                        ' Index i is line i + 1 of the file, so the message gives a 1-based line
                        ' number; the bad line is left out and reading continues.
                        MsgBox("Error reading line " & i + 1 & " of templates file: " & MyTemplatesFilePath & " .  This line will be skipped." & vbNewLine & vbNewLine & "Contents of entry with error: " & MyParameterList(i) & vbNewLine & vbNewLine & ex.Message, vbApplicationModal, "Templates Read Error")
                    End If
                End Try
            Next
            ' Filled only after every line is parsed, and the first template is selected so the
            ' dependent views load.
            ScheduleTypeListBox.Items.Clear()
            For Each MySTring In CurrentTemplateList
                ScheduleTypeListBox.Items.Add(MySTring)
            Next
            If ScheduleTypeListBox.Items.Count > 0 Then ScheduleTypeListBox.SetSelected(0, True)
            ' Saving is optional; if declined, the generated GUIDs exist only in memory for this
            ' session.
            If NewGuidHasBeenAdded = True Then
                Dim result = MessageBox.Show("One or More parameters in your template were missing GUID values.  Would you like to save GUID values for these parameters?", "Save New GUID Values", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                If result = DialogResult.Yes Then
                    TransferAllParametersToText()
                    MsgBox("Done Saving.", vbApplicationModal, "Done Saving")
                End If
            End If
            If MissingParamInfo <> "" Then
                MsgBox("The following parameter definitions in your template are incomplete and should be reviewed: " & MissingParamInfo, vbApplicationModal, "Incomplete Parameter Information")
            End If
        Catch ex As Exception
            MsgBox(ex.Message, vbApplicationModal, "Templates Read Error")
        End Try
        WaitLabel.Visible = False
    End Sub

    Private Sub ReadExcelTemplateToArray()
        WaitLabel.Visible = True
        AllParametersFromTemplateList.Clear()
        CurrentTemplateList.Clear()
        If File.Exists(MyTemplatesFilePath) = False Then
            MsgBox("Unable to find schedules template: " & MyTemplatesFilePath, vbApplicationModal, "Missing Schedules Template")
            WaitLabel.Visible = False
            Exit Sub
        End If
        LastReadTemplateFile = MyTemplatesFilePath
        ' The worksheet reads below need this call to have set mExcelApplication, mExcelWorkbook
        ' and mExcelWorksheet.
        InitializeExcel(MyTemplatesFilePath, True)
        Try
            ' Minimizing is best effort; a failure here is ignored.
            mExcelApplication.WindowState = XlWindowState.xlMinimized
        Catch ex As Exception
            '' have seen this to throw an error on some machines
        End Try
        ' Brings this form back in front after Excel opens.
        Activate()
        Dim Column As Integer = 0
        Dim Row = 0
        ' Sheet row 1 holds headers, so Row 0 reads sheet row 2; reading stops at the first empty
        ' cell in column A, so a blank row ends the template.
        Dim RowOffset = 2
        Try
            Do While ConvertToString(mExcelWorksheet.Range("A" & Row + RowOffset).Value) <> ""
                If HasCancelled = True Then Exit Do
                Dim MyInfo As ParameterInfo
                MyInfo.TemplateName = ConvertToString(mExcelWorksheet.Range("A" & Row + RowOffset).Value)
                If CurrentTemplateList.Contains(MyInfo.TemplateName) = False Then CurrentTemplateList.Add(MyInfo.TemplateName)
                MyInfo.GUID = ConvertToString(mExcelWorksheet.Range("B" & Row + RowOffset).Value)
                MyInfo.Name = ConvertToString(mExcelWorksheet.Range("C" & Row + RowOffset).Value)
                MyInfo.DataType = ConvertToString(mExcelWorksheet.Range("D" & Row + RowOffset).Value)
                MyInfo.GroupNumber = ConvertToString(mExcelWorksheet.Range("E" & Row + RowOffset).Value)
                MyInfo.GroupName = ConvertToString(mExcelWorksheet.Range("F" & Row + RowOffset).Value)
                MyInfo.Visible = ConvertToString(mExcelWorksheet.Range("G" & Row + RowOffset).Value)
                If MyInfo.Visible.ToLower = "true" Then
                    MyInfo.Visible = "1"
                ElseIf MyInfo.Visible.ToLower = "false" Then
                    MyInfo.Visible = "0"
                End If
                If MyInfo.Visible = "" Then MyInfo.Visible = "1"
                MyInfo.InstanceOrType = ConvertToString(mExcelWorksheet.Range("H" & Row + RowOffset).Value)
                ' Uppercased before the mapping; the comparisons still match because each one
                ' lowercases the value again.
                MyInfo.GroupUnder = ConvertToString(mExcelWorksheet.Range("I" & Row + RowOffset).Value).ToUpper
                If MyInfo.GroupUnder.ToLower = "true" Then
                    MyInfo.GroupUnder = ""
                ElseIf MyInfo.GroupUnder.ToLower = "electrical - loads" Then
                    MyInfo.GroupUnder = "ELECTRICAL_LOADS"
                ElseIf MyInfo.GroupUnder.ToLower = "mechanical - airflow" Then
                    MyInfo.GroupUnder = "MECHANICAL_AIRFLOW"
                ElseIf MyInfo.GroupUnder.ToLower = "mechanical - loads" Then
                    MyInfo.GroupUnder = "MECHANICAL_LOADS"
                ElseIf MyInfo.GroupUnder.ToLower = "identity data" Then
                    MyInfo.GroupUnder = "IDENTITY_DATA"
                ElseIf MyInfo.GroupUnder.ToLower = "false" Then
                    MyInfo.GroupUnder = ""
                End If
                MyInfo.GroupUnder = MyInfo.GroupUnder.ToUpper.Replace("_", "")
                MyInfo.Source = ConvertToString(mExcelWorksheet.Range("J" & Row + RowOffset).Value)
                ' Source is read here, between GroupUnder and ParamToReplace, while the text
                ' reader handles it later; the list and combo-box rules are the same.
                If SPFilesListFromTemplate.Contains(MyInfo.Source) = False Then SPFilesListFromTemplate.Add(MyInfo.Source)
                Dim SourceAlreadyInList As Boolean = False
                For Each Item As String In SPFilePathBox.Items
                    If Item.ToLower = MyInfo.Source.ToLower Then
                        SourceAlreadyInList = True
                        Exit For
                    End If
                Next
                If Not SourceAlreadyInList And MyInfo.Source.EndsWith(".txt") Then SPFilePathBox.Items.Add(MyInfo.Source)
                MyInfo.ParamToReplace = ConvertToString(mExcelWorksheet.Range("K" & Row + RowOffset).Value)
                MyInfo.MapToElecConnector = ConvertToString(mExcelWorksheet.Range("L" & Row + RowOffset).Value)
                If MyInfo.MapToElecConnector.ToLower = "true" Then
                    MyInfo.MapToElecConnector = "1"
                ElseIf MyInfo.MapToElecConnector.ToLower = "false" Then
                    MyInfo.MapToElecConnector = "0"
                End If
                If MyInfo.MapToElecConnector = "" Then MyInfo.MapToElecConnector = "0"
                Try
                    MyInfo.Data = ConvertToString(mExcelWorksheet.Range("M" & Row + RowOffset).Value)
                Catch ex As Exception
                End Try
                Try
                    MyInfo.Formula = ConvertToString(mExcelWorksheet.Range("N" & Row + RowOffset).Value)
                Catch ex As Exception
                End Try
                Try
                    MyInfo.SortOrder = ConvertToString(mExcelWorksheet.Range("O" & Row + RowOffset).Value)
                Catch ex As Exception
                End Try
                Try
                    MyInfo.Tooltip = ConvertToString(mExcelWorksheet.Range("P" & Row + RowOffset).Value)
                Catch ex As Exception
                End Try
                Try
                    ' Unlike the text reader, an empty cell leaves UserModifiable empty instead of
                    ' "1".
                    MyInfo.UserModifiable = ConvertToString(mExcelWorksheet.Range("Q" & Row + RowOffset).Value)
                Catch ex As Exception
                End Try
                AllParametersFromTemplateList.Add(MyInfo)
                Row += 1
            Loop

            ScheduleTypeListBox.Items.Clear()
            For Each MySTring In CurrentTemplateList
                ScheduleTypeListBox.Items.Add(MySTring)
            Next
            If ScheduleTypeListBox.Items.Count > 0 Then ScheduleTypeListBox.SetSelected(0, True)
            Try
                Dim mWindow As Window
                ' Workbook windows are made visible again before closing; any error from this is
                ' ignored.
                For Each mWindow In mExcelWorkbook.Windows
                    mWindow.Visible = True
                Next
            Catch ex As Exception
            End Try
            mExcelApplication.ScreenUpdating = True
            ' Closes without saving, so the source workbook is not changed by the read.
            mExcelWorkbook.Close(False)
            mExcelWorkbook = Nothing
            ' Excel is only quit when no other workbooks are open in that instance.
            If mExcelApplication.Workbooks.Count = 0 Then
                mExcelApplication.Quit()
                mExcelApplication = Nothing
            End If
        Catch ex As Exception
            MsgBox(ex.Message, vbApplicationModal, Nothing)
            Try
                If mExcelWorkbook IsNot Nothing Then mExcelWorkbook.Close(False)
                mExcelWorkbook = Nothing
                If mExcelApplication IsNot Nothing AndAlso mExcelApplication.Workbooks.Count = 0 Then
                    mExcelApplication.Quit()
                    mExcelApplication = Nothing
                End If
            Catch ex2 As Exception
            End Try
            WaitLabel.Visible = False
            Exit Sub
        End Try
        Dim ExcelFilePath As String = MyTemplatesFilePath
        ' Replaces the ".xlsx" extension with ".rfps": "C:\T\Sched.xlsx" becomes
        ' "C:\T\Sched.rfps"; from here on the form works from the text path.
        MyTemplatesFilePath = MyTemplatesFilePath.Substring(0, MyTemplatesFilePath.Length - 5) & ".rfps"
        ' Cleared while the combo box is changed in code, so any handler that checks
        ' DoneInitializing returns early.
        DoneInitializing = False
        CurrentTemplateFileBox.Items.Add(MyTemplatesFilePath)
        CurrentTemplateFileBox.Text = MyTemplatesFilePath
        DoneInitializing = True

        ' Runs after MyTemplatesFilePath has been switched to the .rfps path, using the rows
        ' parsed from the workbook.
        TransferAllParametersToText()

        Dim IniPathString As String = RFToolsFilesPath & "RFSettings.ini"
        ' Saves the new path under ParameterSchedulerTemplatePath so later sessions load the text
        ' template.
        FileRoutines.WriteorCreateValueAndIni(IniPathString, "ParameterSchedulerTemplatePath", MyTemplatesFilePath)

        ' The workbook is copied as "<name>_Backup.xlsx" before it is deleted; a failed delete is
        ' ignored and leaves the original in place.
        File.Copy(ExcelFilePath, ExcelFilePath.Substring(0, ExcelFilePath.Length - 5) & "_Backup.xlsx", True)
        Try
            File.Delete(ExcelFilePath)
        Catch ex As Exception
        End Try

        MsgBox("Your template file has been converted from Excel to a text based file for increased performance.", vbApplicationModal, "Template Converted")

        WaitLabel.Visible = False
    End Sub

    ''' <summary>
    ''' Returns "" for Nothing so callers can compare cells and call string methods without a null
    ''' check; other values go through VB's Object-to-String conversion, so a numeric cell holding 1
    ''' comes back as "1".
    ''' </summary>
    Private Function ConvertToString(MyObject As Object) As String

        Dim MyString As String = ""
        If MyObject Is Nothing Then Return MyString
        Return CType(MyObject, String)

    End Function

End Class
