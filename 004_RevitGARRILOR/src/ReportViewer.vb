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
Public Class ReportViewer

    Private StringToWrite As String
    Private DoneInitializing As Boolean = False
    Private MyApp As UIApplication
    Private MyUIDoc As UIDocument
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property MyDoc As Document
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property MyListOfSheets As List(Of ElementId) = New List(Of ElementId)

    ''' <summary>
    ''' Both constructors leave the form in the same state and differ only in where the
    ''' UIApplication comes from.
    ''' </summary>
    Public Sub New(ReceivedString As String, ReceivedRevitData As ExternalCommandData)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        MyApp = ReceivedRevitData.Application

        DoneInitializing = True
        StringToWrite = ReceivedString

    End Sub

    Public Sub New(ReceivedString As String, ReceivedUIApplication As UIApplication)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        MyApp = ReceivedUIApplication

        DoneInitializing = True
        StringToWrite = ReceivedString

    End Sub

    ''' <summary>
    ''' Hides the browser while loading. It opens a fresh blank document and writes the string, then
    ''' also assigns DocumentText, which loads the same HTML again.
    ''' </summary>
    Private Sub WriteHTML(ReceivedString As String)

        WebBrowser1.Hide()

        WebBrowser1.Navigate("about:blank")
        WebBrowser1.Document.OpenNew(True)
        WebBrowser1.Document.Write(ReceivedString)

        WebBrowser1.DocumentText = ReceivedString

        WebBrowser1.Show()

    End Sub

    Private Sub PrintButton_Click(sender As Object, e As EventArgs) Handles PrintButton.Click
        WebBrowser1.ShowPrintDialog()
    End Sub


    Private Sub PrintPreviewButton_Click(sender As Object, e As EventArgs) Handles PrintPreviewButton.Click
        WebBrowser1.ShowPrintPreviewDialog()


    End Sub

    Private Sub ReportViewer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub ReportViewer_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        ' The HTML is written here, on Shown, rather than in a constructor, so the browser is
        ' filled only once the form is on screen.
        WriteHTML(StringToWrite)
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
                Dim MyQuickClash As New QuickClash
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
