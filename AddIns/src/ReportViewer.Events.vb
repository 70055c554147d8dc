Partial Public Class ReportViewer
    Inherits System.Windows.Forms.Form

    Private Sub ReportViewer_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
    ''' <summary>
    ''' In QAQC mode, only sections with issues are shown on first display, joined with no
    ''' separator, whereas the handlers join with vbCrLf. Any other value is passed to WriteHTML
    ''' unchanged.
    ''' </summary>
    Private Sub ReportViewer_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        If StringToWrite = "QAQC" Then
            ListOFIssueStrings = GetQAQCReportString(MyApp)

            StringToWrite = ""
            For Each IssueStringPair As IssueStringPair In ListOFIssueStrings
                If IssueStringPair.HasIssues = True Then
                    StringToWrite = StringToWrite & IssueStringPair.IssueString
                End If
            Next
        End If

        WriteHTML(StringToWrite)
    End Sub

    Structure IssueStringPair
        Public IssueString As String
        Public HasIssues As Boolean
    End Structure

    ''' <summary>
    ''' A section is kept when it has issues or the box is unchecked. For example, with flags True,
    ''' False, True, checking the box keeps the first and third sections joined by one vbCrLf, and
    ''' unchecking keeps all three. The handler relies on ListOFIssueStrings having been filled
    ''' earlier.
    ''' </summary>
    Private Sub CheckBoxHideNonIssues_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxHideNonIssues.CheckedChanged

        If DoneInitializing = True AndAlso ListOFIssueStrings.Count > 0 Then
            StringToWrite = ""
            For Each IssueStringPair As IssueStringPair In ListOFIssueStrings
                If IssueStringPair.HasIssues = True Or CheckBoxHideNonIssues.Checked = False Then
                    ' The first kept section starts the text, so the output never begins with a
                    ' line break.
                    If StringToWrite = "" Then
                        StringToWrite = IssueStringPair.IssueString
                    Else
                        StringToWrite = StringToWrite & vbCrLf & IssueStringPair.IssueString
                    End If
                End If
            Next

            WriteHTML(StringToWrite)
        End If

    End Sub

    ''' <summary>
    ''' Choosing another model regenerates the report from MyApp, replaces the cached list, then
    ''' applies the same filter as the checkbox.
    ''' </summary>
    Private Sub MechModelComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles MechModelComboBox.SelectedIndexChanged
        If DoneInitializing = True Then

            ListOFIssueStrings = GetQAQCReportString(MyApp)

            StringToWrite = ""
            For Each IssueStringPair As IssueStringPair In ListOFIssueStrings
                If IssueStringPair.HasIssues = True Or CheckBoxHideNonIssues.Checked = False Then
                    If StringToWrite = "" Then
                        StringToWrite = IssueStringPair.IssueString
                    Else
                        StringToWrite = StringToWrite & vbCrLf & IssueStringPair.IssueString
                    End If
                End If
            Next

            WriteHTML(StringToWrite)
        End If
    End Sub

End Class
