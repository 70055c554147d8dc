Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports System.ComponentModel
Imports System.Threading.Tasks
Imports System.Threading
Imports Microsoft.Office.Interop.Excel


Partial Public Class DraftXL
    Inherits System.Windows.Forms.Form

#Region "Definitions and Initializers"
    ''' <summary>
    ''' Constructors
    ''' </summary>
    Public Sub New(ReceivedApp As UIApplication, messageString As String)
        ' The form builds only when the message contains the marker text; otherwise Exit Sub skips
        ' InitializeComponent and RunStartupTasks, so no controls are created.
        If messageString.Contains("RFProjects") = False Then
            MsgBox("Unable to initialize form.", MsgBoxStyle.ApplicationModal, "ERROR CODE: ID-10-T")
            Exit Sub
        Else
            ' The application, its active UI document and that document are cached together, so
            ' all three come from the same active document.
            MyApp = ReceivedApp
            MyUIDoc = MyApp.ActiveUIDocument
            MyDoc = MyApp.ActiveUIDocument.Document
            ' DoneInitializing stays False for the whole of InitializeComponent, so any code that
            ' reads it while the designer sets up controls sees False.
            DoneInitializing = False
            InitializeComponent()
            DoneInitializing = True
        End If

        ' RunStartupTasks runs only after the controls exist, because InitializeComponent has
        ' already returned.
        RunStartupTasks()
    End Sub

    ''' <summary>
    ''' Takes the command data directly and keeps it in revit, then follows the same setup order as
    ''' the other constructor, with no marker check.
    ''' </summary>
    Public Sub New(RevitData As ExternalCommandData)
        revit = RevitData
        MyApp = revit.Application
        MyUIDoc = MyApp.ActiveUIDocument
        MyDoc = MyApp.ActiveUIDocument.Document
        DoneInitializing = False
        InitializeComponent()
        DoneInitializing = True
        RunStartupTasks()
    End Sub

    Public HasCancelled As Boolean = False

    Private ListOfTextElementsToMove As New List(Of TextElementToMove)


#End Region

#Region "Properties"

    ''' <summary>
    ''' A list of all defined Excel named ranges
    ''' </summary>
    Public ListOfExcelNamedRanges As New List(Of String)

    ''' <summary>
    ''' A list of the excel sheet names
    ''' </summary>
    Public ListOfExcelSheets As New List(Of String)

#End Region

#Region "Timers"

#End Region

#Region "Drawing Commands"

    Public GlobalListOfDrawingCommands As New List(Of DrawingCommand)
    Dim _lockObject As New Object

#End Region

    Private WithEvents ReadRangeDataBackgroundWorker As BackgroundWorker

#Region "Multithreading"

    ''' <summary>
    ''' Holds only the tasks started by the most recent split of GlobalExcelRange, because the
    ''' DoWork handler clears it before adding new ones.
    ''' </summary>
    Public MyTasks As New List(Of Tasks.Task)

    Dim weOwnExcel As Boolean = False

    ''' <summary>
    ''' Splits GlobalExcelRange into at most eight row blocks that span all its columns and starts
    ''' one task per block; the tasks are left in MyTasks and are not awaited here.
    ''' </summary>
    Private Function ReadRangeDataBackgroundWorker_DoWork(sender As Object, e As DoWorkEventArgs) As Object(,) Handles ReadRangeDataBackgroundWorker.DoWork

        'Deconstruct the range
        Dim waithandles As New List(Of Threading.WaitHandle)
        Dim ListOfTasksToRun As New List(Of Object)

        ' With zero rows, n becomes 0, the loop never runs and no tasks are started.
        Dim CountOfRows As Integer = GlobalExcelRange.Rows.Count

        'Decide on the number of groups to make
        Dim n As Integer = 8
        ' With fewer than eight rows, each row gets its own group, because
        ' Math.Ceiling(CountOfRows / n) is then 1.
        If CountOfRows < 8 Then n = CountOfRows

        'Build ranges for each group
        Dim StartIndex As Integer = 1
        Dim EndIndex As Integer
        Dim ColumnCount As Integer = GlobalExcelRange.Columns.Count
        For Counter2 As Integer = 1 To n
            'Establish ranges
            EndIndex = StartIndex - 1 + Math.Ceiling(CountOfRows / n)
            ' Clamps the last block, so 19-21 becomes 19-20 for 20 rows; the eighth pass then has
            ' StartIndex 21 > EndIndex 20 and adds nothing, which leaves seven blocks.
            If EndIndex > CountOfRows Then EndIndex = CountOfRows

            'Build a new range object
            If StartIndex <= EndIndex Then
                ' Cells indexes relative to GlobalExcelRange, so the block is measured from the
                ' range's own top-left corner, not from the sheet's A1.
                Dim SpecificRange As Object = GlobalExcelRange.Worksheet.Range(GlobalExcelRange.Cells(StartIndex, 1), GlobalExcelRange.Cells(EndIndex, ColumnCount))
                ListOfTasksToRun.Add(SpecificRange)
            End If

            ' The next block starts right after this one, so blocks never overlap and never leave
            ' gaps.
            StartIndex = EndIndex + 1
        Next

        ' Clearing first keeps tasks from an earlier run out of this run's set.
        MyTasks.Clear()
        For Each obj As Object In ListOfTasksToRun
            Dim ThreadDelegate As New GetDrawingCommandsFromExcelRangeMultiThreadDelegate(AddressOf GetDrawingCommandsFromExcelRange)
            ' The For Each variable is new on each pass, so each lambda captures its own block
            ' rather than the last one.
            Dim t As Threading.Tasks.Task(Of List(Of DrawingCommand)) = Task.Run(Function() ThreadDelegate(obj, False, Nothing))
            Me.MyTasks.Add(t)
        Next
    End Function

    Private Sub ReadRangeDataBackgroundWorker_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles ReadRangeDataBackgroundWorker.ProgressChanged
    End Sub

#End Region

End Class
