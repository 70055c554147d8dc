Imports Autodesk.Revit
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.IO

''' <summary>
''' Holds the report HTML from the constructor and writes it into the browser once the form is
''' shown. Callers set MyDoc and MyListOfSheets before the sheet export runs, and must make the
''' export button visible, because the designer hides it.
''' </summary>
Partial Public Class ReportViewer

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property MyDoc As Document
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property MyListOfSheets As List(Of ElementId) = New List(Of ElementId)

    ''' <summary>
    ''' Both constructors leave the form in the same state and differ only in where the
    ''' UIApplication comes from.
    ''' </summary>
    Public Sub New(ReceivedString As String, ReceivedRevitData As ExternalCommandData)

        Me.New(ReceivedString, ReceivedRevitData.Application)

    End Sub

    Private Sub PrintClashSheetsButton_Click(sender As Object, e As EventArgs) Handles PrintClashSheetsButton.Click

        Dim Filter As String
        Dim Dialog As SaveFileDialog
        Dim result As DialogResult
        Filter = "PDF Files|*.pdf"

        Dialog = New SaveFileDialog
        With Dialog
            ' The D2 format pads month and day to two digits (3 becomes "03"), so the default
            ' names sort by date.
            .FileName = Date.Now.Year.ToString & "-" & Date.Now.Month.ToString("D2") & "-" & Date.Now.Day.ToString("D2") & " " & "ClashSheets.pdf"
            .Filter = Filter
        End With

        result = Dialog.ShowDialog
        If result = DialogResult.OK Then
            Try
                ' QuickClash is in 2027ParameterXfmr, which builds on this library, so it is loaded by name.
                Dim MyQuickClash As Object = Reflection.Assembly.LoadFrom(Path.Combine(Path.GetDirectoryName(GetType(ReportViewer).Assembly.Location), "2027ParameterXfmr.dll")).CreateInstance("Revit.GARRILOR.QuickClash")
                MyQuickClash.PrintClashSheets(MyListOfSheets, MyDoc, Dialog.FileName)

                ' The PDF is opened only if the export actually produced the file.
                If File.Exists(Dialog.FileName) Then
                    Call FileRoutines.OpenPathOrWebLink(Dialog.FileName)
                End If
            Catch ex As Exception
                ' Any exception from the export or from opening the file shows the target path and
                ' the full exception text.
                MsgBox("Cannot Save File: " & Dialog.FileName & vbCrLf & "Error: " & ex.ToString)
            End Try

        Else
        End If

    End Sub
End Class
