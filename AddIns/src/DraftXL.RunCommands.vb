Imports System.IO
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Microsoft.Office.Interop
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Threading


Partial Public Class DraftXL
    Inherits System.Windows.Forms.Form

    ' variables added for multithreading
    ''' <summary>
    ''' Set just before the background worker starts, together with a cleared
    ''' GlobalListOfDrawingCommands and a False CompletedAllThreads.
    ''' </summary>
    Dim GlobalExcelRange As Object
    ''' <summary>
    ''' Passed to InitializeExcel as the window state for the Excel window.
    ''' </summary>
    Private Const xlMinimized As Integer = -4140


    ''' <summary>
    ''' Runs one project entry end to end: read commands from Excel, remove duplicates and merge
    ''' lines twice, optionally write a DXF file, then draw on a Revit drafting view and realign its
    ''' text.
    ''' </summary>
    Private Sub RunDrawingCommandsFromDXLFile(CurrentDraftXLProjectFile As DraftXLProjectFile)

        SetForegroundWindow(Handle)

        Dim MyGeneralTools As New GeneralTools
        Dim ListOfDrawingCommands As New List(Of DrawingCommand)

        Dim FullSourceName As String
        FullSourceName = CurrentDraftXLProjectFile.Source
        ' Only a leading %UserProfile% token is expanded, e.g. "%UserProfile%\Data\a.xlsx" becomes
        ' the profile folder followed by "\Data\a.xlsx"; the check is case-sensitive, so a
        ' differently cased token is left as is.
        If CurrentDraftXLProjectFile.Source.StartsWith("%UserProfile%") = True Then
            Dim MyUserProfile As String
            MyUserProfile = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)
            FullSourceName = CurrentDraftXLProjectFile.Source.Replace("%UserProfile%", MyUserProfile)
        End If

        Try

            ' If the file does not exist, nothing is read and ListOfDrawingCommands is set to
            ' Nothing, so no drawing or DXF file is written.
            If File.Exists(FullSourceName) = True Then
                Dim MyFileInfo As New System.IO.FileInfo(FullSourceName)
                Dim FileIsLocked As Boolean = False

                Try
                    ' If the lock check throws, FileIsLocked stays False, and Excel is then closed
                    ' rather than released.
                    FileIsLocked = IsFileLocked(MyFileInfo)
                Catch CheckFileException As Exception
                    'Do nothing
                End Try

                'Open the Excel file identified in the DraftXL data file.
                If CurrentDraftXLProjectFile.Range.Contains("_[") = True And CurrentDraftXLProjectFile.Range.Contains(":") = True Then
                    'Common procedure to read the Excel file.
                    Dim ExcelFileName As String

                    ExcelFileName = FullSourceName
                    InitializeExcel(ExcelFileName, True, xlMinimized, CheckBoxOpenReadOnly.Checked)
                    ' A range is parsed as "Sheet_[Address]", e.g. "Sheet1_[A1:D20]":
                    ' IndexOf("_[") is 6, so SheetName is "Sheet1" and RangeName is Substring(8,
                    ' 15 - 6 - 3 = 6) = "A1:D20"; the trailing bracket is dropped because of the
                    ' extra 1 in the length.
                    Dim SheetName As String = CurrentDraftXLProjectFile.Range.Substring(0, CurrentDraftXLProjectFile.Range.IndexOf("_["))
                    Dim RangeName As String = CurrentDraftXLProjectFile.Range.Substring(CurrentDraftXLProjectFile.Range.IndexOf("_[") + 2, CurrentDraftXLProjectFile.Range.Length - CurrentDraftXLProjectFile.Range.IndexOf("_[") - 3)

                    Dim MyExcelSheet As Microsoft.Office.Interop.Excel.Worksheet

                    ' Every sheet is checked and the last one whose name matches wins; if none
                    ' matches, mExcelWorksheet is not assigned here.
                    For Each MyExcelSheet In mExcelWorkbook.Worksheets
                        If MyExcelSheet.Name = SheetName Then
                            mExcelWorksheet = MyExcelSheet
                        End If
                    Next
                    Dim MyExcelRange As Microsoft.Office.Interop.Excel.Range
                    MyExcelRange = mExcelWorksheet.Range(RangeName)
                    If MyExcelRange Is Nothing Then
                        MsgBox("Error reading specified range", MsgBoxStyle.ApplicationModal, "Read error")
                        Exit Sub
                    End If
                    Dim UseMultiThreadProcessing As Boolean = CheckBoxUseMultipleThreads.Checked
                    ' use the columns to add stuff to the GlobalListOfDrawingCommands and use the Task.Result to show progress


                    ProgCurrent = 0
                    ' The progress bar is sized in rows; only the multithreaded path updates it,
                    ' from ProgCurrent.
                    ProgressBar1.Maximum = MyExcelRange.Rows.Count
                    ProgressLabel.Text = "Creating drawing commands from Excel file..." & mExcelWorkbook.Name

                    ' Must run before either read path, because GlobalXLImportOptions is passed
                    ' into the range reader.
                    SetGlobalXLImportOptionsFromDXLFile(CurrentDraftXLProjectFile)

                    If UseMultiThreadProcessing = False Then

                        ' The single-threaded path reads the whole range on the UI thread and
                        ' returns its list directly.
                        ListOfDrawingCommands = GetDrawingCommandsFromExcelRange(MyExcelRange,
                                                                                 False, GlobalXLImportOptions)
                    Else


                        ' Clearing the shared list first keeps commands from an earlier run out of
                        ' this one's results.
                        GlobalListOfDrawingCommands.Clear()
                        GlobalExcelRange = MyExcelRange
                        CompletedAllThreads = False

                        ' A fresh worker is created on each run; because the field is WithEvents,
                        ' any handlers tied to it by Handles clauses attach to the new instance as
                        ' well.
                        ReadRangeDataBackgroundWorker = New System.ComponentModel.BackgroundWorker
                        ReadRangeDataBackgroundWorker.RunWorkerAsync()

                        ' Waits until CompletedAllThreads or HasCancelled is set; DoEvents keeps
                        ' the form responsive so a cancel can be clicked, and the 100 ms sleep
                        ' limits polling to about ten times a second.
                        Do While HasCancelled = False
                            If CompletedAllThreads = True Then Exit Do
                            ' ProgCurrent is read under the same lock object that guards it, so
                            ' the bar shows a consistent count.
                            SyncLock (_lockObject)
                                ProgressBar1.Value = ProgCurrent
                            End SyncLock
                            ProgressBar1.Refresh()
                            System.Windows.Forms.Application.DoEvents()
                            Thread.Sleep(100)
                        Loop

                        ' Results are merged in task order, and tasks returning Nothing are
                        ' skipped; after a cancel, Result still waits for each task to finish.
                        For Each MyTask As Task(Of List(Of DrawingCommand)) In MyTasks
                            If MyTask.Result Is Nothing = False Then
                                For Each AList In MyTask.Result
                                    GlobalListOfDrawingCommands.Add(AList)
                                Next
                            End If

                        Next  'Each MyTask

                        ' This assigns the shared list itself rather than a copy; the Distinct
                        ' call further down builds a new list, so later steps do not change
                        ' GlobalListOfDrawingCommands.
                        ListOfDrawingCommands = GlobalListOfDrawingCommands

                    End If
                    ' end else block
                    'Release the com object on all sheets and ranges before you release the com object on the workbook
                    mExcelApplication.ScreenUpdating = True
                    ' Screen updating and the workbook windows are restored before Excel is
                    ' released or closed, so an Excel instance left open is visible to the user.
                    Dim w As Microsoft.Office.Interop.Excel.Window
                    For Each w In mExcelWorkbook.Windows
                        w.Visible = True
                    Next

                    ' A workbook found locked goes through ReleaseExcel(False); otherwise Excel is
                    ' closed without saving.
                    If FileIsLocked = True Then
                        ReleaseExcel(False)
                    Else
                        CloseExcelWithoutSave()
                    End If
                    ' COM references are released after Excel is closed or released, and any error
                    ' during release is ignored.
                    Try
                        Runtime.InteropServices.Marshal.ReleaseComObject(w)

                        Runtime.InteropServices.Marshal.ReleaseComObject(MyExcelRange)

                        Runtime.InteropServices.Marshal.ReleaseComObject(MyExcelSheet)
                    Catch MyArePendingException As Exception
                        'Do nothing
                    End Try

                Else
                    'Read named range directly from workbook
                    ListOfDrawingCommands = GetDrawingCommandsFromExcelNamedRange(CurrentDraftXLProjectFile)

                    ' The named-range path ends with the same locked-or-close choice as the
                    ' range-address path.
                    If FileIsLocked = True Then
                        ReleaseExcel(False)
                    Else
                        CloseExcelWithoutSave()
                    End If
                End If

            Else
                'Excel file does not exist
                ListOfDrawingCommands = Nothing
            End If
        Catch MyException As Exception
            'Give control back to user after error is thrown.
            System.Windows.Forms.Application.DoEvents()
            ' After the message, the list is discarded so no drawing or DXF file is written from
            ' a partial read.
            MsgBox(MyException.Message, MsgBoxStyle.ApplicationModal, "Error")
            ListOfDrawingCommands = Nothing
            Try
                Me.mExcelApplication.ScreenUpdating = True
                For Each w As Microsoft.Office.Interop.Excel.Window In mExcelWorkbook.Windows
                    w.Visible = True
                Next
                ReleaseExcel(False)
            Catch excel_exception As Exception
                'Do nothing
            End Try
        End Try

        ' end of conditional to create ListOfDrawingCommands from either Excel range or named range

        System.Windows.Forms.Application.DoEvents()
        SetForegroundWindow(Handle)

        'Begin Revit code
        If ListOfDrawingCommands Is Nothing Then
            ' Excel must have canceled
            ProgressBar1.Value = 0
            ProgressLabel.Text = ""
            ' This branch runs when the source is missing, reading failed, or a read function
            ' returned Nothing; an empty list takes the Else branch instead.
            MsgBox("No Valid Elements Found to Import: " & CurrentDraftXLProjectFile.Range, MsgBoxStyle.ApplicationModal, "Import Incomplete")
        Else
            ProgressBar1.Value = 0
            ProgressLabel.Text = "Optimizing Commands..."

            Me.Refresh()

            ' Duplicates are removed using the default equality of DrawingCommand.
            ListOfDrawingCommands = ListOfDrawingCommands.Distinct.ToList

            ProgressLabel.Text = "Optimizing Commands....."
            ' A single pass only lets a line absorb overlaps met in list order against its current
            ' extent.
            ListOfDrawingCommands = MergeDrawingCommandLines(ListOfDrawingCommands)
            ' The second pass rescans lines that were already widened, so overlaps missed in the
            ' first pass can be joined, and lines that became covered are dropped as contained.
            ListOfDrawingCommands = MergeDrawingCommandLines(ListOfDrawingCommands)
            ProgressBar1.Value = 0
            ProgressLabel.Text = "Creating CAD .dxf file..." & CurrentDraftXLProjectFile.CADFile

            Me.Refresh()
            ' The DXF file is written from the merged list whether or not a Revit view is named.
            If CurrentDraftXLProjectFile.CADFile <> "" Then
                WriteDXFFromDrawingCommands(ListOfDrawingCommands, CurrentDraftXLProjectFile.CADFile)
            End If

            ProgressBar1.Value = 0
            ProgressLabel.Text = ""

            ' Without a view name, nothing is drawn in Revit, but the progress reset and the
            ' small-line warning below still run.
            If CurrentDraftXLProjectFile.RevitView <> "" Then

                Dim MyNewDraftingView As Autodesk.Revit.DB.View
                MyNewDraftingView = CreateOrReplaceDraftingView(MyDoc, MyUIDoc, CurrentDraftXLProjectFile.RevitView, True)
                If MyNewDraftingView Is Nothing = False Then
                    ' The active view is switched only when a view came back; the drawing call
                    ' still receives MyNewDraftingView as returned.
                    MyUIDoc.ActiveView = MyNewDraftingView
                End If
                ' Revit only allows model changes inside an open transaction, so line styles are
                ' fetched or created and commands are drawn between Start and Commit.
                Using MyTransaction As New Transaction(MyDoc, "Draw on drafting view")

                    ListOfTextElementsToMove.Clear()
                    MyTransaction.Start()
                    GlobalThickLineStyle = GetOrCreateThickLineStyle(MyDoc)
                    GlobalMediumLineStyle = GetOrCreateNormalLineStyle(MyDoc)
                    GlobalThinLineStyle = GetOrCreateThinLineStyle(MyDoc)
                    CreateDraftingViewFromDrawingCommands(ListOfDrawingCommands, MyNewDraftingView, MyDoc, MyUIDoc)
                    MyTransaction.Commit()

                End Using

                'Adjust the text notes to be centered according to the extents.

                Dim MyFinalTransaction As New Transaction(MyDoc, "Drafting View Alignment")
                ' The alignment runs in a second transaction after the first one commits, so the
                ' new notes exist with their laid-out extents when BoundingBox is read.
                MyFinalTransaction.Start()
                For Each MyTextElementToMove In ListOfTextElementsToMove
                    Dim MyElement As Element
                    MyElement = MyDoc.GetElement(MyTextElementToMove.TextElementID)
                    Dim MyTextNote As TextNote
                    MyTextNote = TryCast(MyElement, TextNote)
                    ' Ids that no longer resolve to a TextNote are skipped entirely, including the
                    ' final move below.
                    If MyTextNote Is Nothing Then
                        'Nothing to do
                    Else
                        Dim MyBoundingBoxXYZ As BoundingBoxXYZ
                        MyBoundingBoxXYZ = MyTextNote.BoundingBox(MyNewDraftingView)
                        Dim MyTextOrigin As XYZ
                        MyTextOrigin = MyTextNote.Coord

                        ' Without a bounding box, only the final move from TextOriginalLocation to
                        ' TextNewLocation is applied.
                        If MyBoundingBoxXYZ Is Nothing = False Then
                            ' At 90 degrees, codes 2/5/8 take their Y reference from the box
                            ' middle and 1/4/7 from the box bottom; separately, 4/5/6 take their X
                            ' reference from the box middle and 7/8/9 from its right edge; e.g.
                            ' code 5 gets both a Y move and an X move.
                            If MyTextElementToMove.TextAngle = 90 Then
                                If MyTextElementToMove.Justification = 2 Or MyTextElementToMove.Justification = 5 Or
                                   MyTextElementToMove.Justification = 8 Then
                                    'Align text center horizontally with bottom of cell
                                    Dim MyNewXYZ As New XYZ(MyTextElementToMove.TextNewLocation.X,
                                                            (MyBoundingBoxXYZ.Max.Y + MyBoundingBoxXYZ.Min.Y) / 2 + 0.0020833333333333333,
                                                            MyTextOrigin.Z)
                                    ' Each MoveAtoB call passes the computed reference point
                                    ' together with the target TextNewLocation.
                                    MyGeneralTools.MoveAtoB(MyDoc, MyTextNote, MyNewXYZ, MyTextElementToMove.TextNewLocation)
                                ElseIf MyTextElementToMove.Justification = 1 Or MyTextElementToMove.Justification = 4 Or
                                       MyTextElementToMove.Justification = 7 Then
                                    'Align text top of bounding box with top of cell
                                    Dim MyNewXYZ As New XYZ(MyTextElementToMove.TextNewLocation.X, MyBoundingBoxXYZ.Min.Y + 0.004583333333333333,
                                                            MyTextOrigin.Z)
                                    MyGeneralTools.MoveAtoB(MyDoc, MyTextNote, MyNewXYZ, MyTextElementToMove.TextNewLocation)
                                End If

                                ' This X check is separate from the Y check above, so one note can
                                ' receive two moves.
                                If MyTextElementToMove.Justification = 4 Or MyTextElementToMove.Justification = 5 Or MyTextElementToMove.Justification = 6 Then
                                    'Align text to vertical center of bounding box
                                    Dim MyNewXYZ As New XYZ((MyBoundingBoxXYZ.Max.X + MyBoundingBoxXYZ.Min.X) / 2,
                                                            MyTextElementToMove.TextNewLocation.Y, MyTextElementToMove.TextNewLocation.Z)
                                    MyGeneralTools.MoveAtoB(MyDoc, MyTextNote, MyNewXYZ, MyTextElementToMove.TextNewLocation)
                                ElseIf MyTextElementToMove.Justification = 7 Or MyTextElementToMove.Justification = 8 Or MyTextElementToMove.Justification = 9 Then
                                    'Align text right with the right side of bounding box
                                    Dim MyNewXYZ As New XYZ(MyBoundingBoxXYZ.Max.X + 0.0016666666666666668, MyTextElementToMove.TextNewLocation.Y,
                                                            MyTextElementToMove.TextNewLocation.Z)
                                    MyGeneralTools.MoveAtoB(MyDoc, MyTextNote, MyNewXYZ, MyTextElementToMove.TextNewLocation)
                                End If

                            ElseIf MyTextElementToMove.TextAngle = -90 Then  'angle equals 270
                                'Rotated text (rotated counterclockwise)
                                'text direction is reversed: from top to bottom
                                If MyTextElementToMove.Justification = 2 Or MyTextElementToMove.Justification = 5 Or
                                   MyTextElementToMove.Justification = 8 Then
                                    ' At -90 degrees the groups are mirrored: 2/5/8 use the box
                                    ' middle Y and 3/6/9 the box bottom; for X, 4/5/6 use the box
                                    ' middle, 1/2/3 the right edge plus the offset, and 7/8/9 the
                                    ' left edge minus the offset.
                                    Dim MyNewXYZ As New XYZ(MyTextElementToMove.TextNewLocation.X,
                                                            (MyBoundingBoxXYZ.Max.Y + MyBoundingBoxXYZ.Min.Y) / 2 + 0.0020833333333333333,
                                                            MyTextOrigin.Z)
                                    MyGeneralTools.MoveAtoB(MyDoc, MyTextNote, MyNewXYZ, MyTextElementToMove.TextNewLocation)
                                ElseIf MyTextElementToMove.Justification = 3 Or MyTextElementToMove.Justification = 6 Or
                                       MyTextElementToMove.Justification = 9 Then
                                    Dim MyNewXYZ As New XYZ(MyTextElementToMove.TextNewLocation.X,
                                                            MyBoundingBoxXYZ.Min.Y + 0.004583333333333333,
                                                            MyTextOrigin.Z)
                                    MyGeneralTools.MoveAtoB(MyDoc, MyTextNote, MyNewXYZ, MyTextElementToMove.TextNewLocation)
                                End If
                                If MyTextElementToMove.Justification = 4 Or MyTextElementToMove.Justification = 5 Or MyTextElementToMove.Justification = 6 Then
                                    Dim MyNewXYZ As New XYZ((MyBoundingBoxXYZ.Max.X + MyBoundingBoxXYZ.Min.X) / 2,
                                                            MyTextElementToMove.TextNewLocation.Y,
                                                            MyTextElementToMove.TextNewLocation.Z)
                                    MyGeneralTools.MoveAtoB(MyDoc, MyTextNote, MyNewXYZ, MyTextElementToMove.TextNewLocation)
                                ElseIf MyTextElementToMove.Justification = 1 Or MyTextElementToMove.Justification = 2 Or MyTextElementToMove.Justification = 3 Then
                                    Dim MyNewXYZ As New XYZ(MyBoundingBoxXYZ.Max.X + 0.0016666666666666668,
                                                            MyTextElementToMove.TextNewLocation.Y,
                                                            MyTextElementToMove.TextNewLocation.Z)
                                    MyGeneralTools.MoveAtoB(MyDoc, MyTextNote, MyNewXYZ, MyTextElementToMove.TextNewLocation)
                                ElseIf MyTextElementToMove.Justification = 7 Or MyTextElementToMove.Justification = 8 Or MyTextElementToMove.Justification = 9 Then
                                    Dim MyNewXYZ As New XYZ(MyBoundingBoxXYZ.Min.X - 0.0016666666666666668,
                                                            MyTextElementToMove.TextNewLocation.Y,
                                                            MyTextElementToMove.TextNewLocation.Z)
                                    MyGeneralTools.MoveAtoB(MyDoc, MyTextNote, MyNewXYZ, MyTextElementToMove.TextNewLocation)
                                End If
                            Else
                                'Text angle is 0 degrees
                                'Justification/rotation is based on the bottom left
                                ' (ignore max textbox width for now)

                                If MyTextElementToMove.Justification = 4 Or MyTextElementToMove.Justification = 5 Or MyTextElementToMove.Justification = 6 Then
                                    ' Any other angle is treated as 0 degrees: X stays at the text
                                    ' origin, 4/5/6 use the box middle Y plus a small offset,
                                    ' 7/8/9 use the box bottom plus a larger one, and 1/2/3 get no
                                    ' move here.
                                    Dim MyNewXYZ As New XYZ(MyTextOrigin.X, (MyBoundingBoxXYZ.Max.Y + MyBoundingBoxXYZ.Min.Y) / 2 + 0.0020833333333333333,
                                                            MyTextOrigin.Z)
                                    MyGeneralTools.MoveAtoB(MyDoc, MyTextNote, MyNewXYZ, MyTextElementToMove.TextNewLocation)
                                ElseIf MyTextElementToMove.Justification = 7 Or MyTextElementToMove.Justification = 8 Or MyTextElementToMove.Justification = 9 Then
                                    Dim MyNewXYZ As New XYZ(MyTextOrigin.X, MyBoundingBoxXYZ.Min.Y + 0.004583333333333333,
                                                            MyTextOrigin.Z)
                                    MyGeneralTools.MoveAtoB(MyDoc, MyTextNote, MyNewXYZ, MyTextElementToMove.TextNewLocation)
                                End If

                            End If
                        End If

                        ' Every resolved text note gets this move, whether or not it was moved
                        ' above.
                        MyGeneralTools.MoveAtoB(MyDoc, MyDoc.GetElement(MyTextElementToMove.TextElementID), MyTextElementToMove.TextOriginalLocation, MyTextElementToMove.TextNewLocation)
                    End If
                Next

                ' After commit, the open UI view that shows the active view is zoomed to fit;
                ' other open views are left unchanged.
                MyFinalTransaction.Commit()
                Dim ListOfOpenUIViews As IList(Of UIView)
                ListOfOpenUIViews = MyUIDoc.GetOpenUIViews

                For Each MyUIView As UIView In ListOfOpenUIViews
                    If MyUIView.ViewId = MyDoc.ActiveView.Id Then
                        MyUIView.ZoomToFit()
                        Exit For
                    End If
                Next
            End If

            ' Resetting HasCancelled here means a cancel does not carry over into the next run.
            HasCancelled = False
            ProgressBar1.Value = 0
            ProgressLabel.Text = ""
            If GotSmallLineError = True Then
                MsgBox("Some lines were too small for Revit to create and were omitted.",
                   MsgBoxStyle.ApplicationModal, "Revit doesn't know how to draw small lines")
            End If
        End If

        'End Revit code

    End Sub
    ''' <summary>
    ''' Returns a new list in which each line is widened by overlapping lines of the same color on
    ''' the same horizontal or vertical, and lines contained in an already kept line are dropped;
    ''' non-line commands pass through in order.
    ''' </summary>
    Private Function MergeDrawingCommandLines(ByVal MyDrawingCommandList As List(Of DrawingCommand)) As List(Of DrawingCommand)

        'input is the list of imported drawing commands; all lines and text
        'output should have all lines merged so that there are no lines that lie in the same plane that overlap or are adjacent

        Dim MyMergeDrawingCommandList As New List(Of DrawingCommand)

        For Each MyDrawingCommand In MyDrawingCommandList

            ' Only commands whose TypeName is exactly "Line" take part in merging.
            If MyDrawingCommand.TypeName = "Line" Then

                Dim X1 As Double = MyDrawingCommand.Input1
                Dim Y1 As Double = MyDrawingCommand.Input2
                Dim X2 As Double = MyDrawingCommand.Input3
                Dim Y2 As Double = MyDrawingCommand.Input4
                ' Lines are matched by color only; style and pattern play no part in the
                ' comparison.
                Dim MyLineColor As Integer = MyDrawingCommand.Input7

                'if the line is not contained in an existing line of equal color, add to list
                Dim IsLineContained As Boolean = False
                ' The containment check looks only at lines already kept in the output, so the
                ' first of two identical lines is kept and the second is dropped.
                For Each MyMergedDrawingCommand In MyMergeDrawingCommandList
                    If MyMergedDrawingCommand.TypeName = "Line" Then


                        Dim XX1 As Double = MyMergedDrawingCommand.Input1
                        Dim YY1 As Double = MyMergedDrawingCommand.Input2
                        Dim XX2 As Double = MyMergedDrawingCommand.Input3
                        Dim YY2 As Double = MyMergedDrawingCommand.Input4

                        Dim XXMyLineStyle As String = MyMergedDrawingCommand.Input5
                        Dim XXMyLinePattern As String = MyMergedDrawingCommand.Input6
                        Dim XXMyLineColor As Integer = MyMergedDrawingCommand.Input7
                        If MyLineColor = XXMyLineColor Then
                            ' A vertical line counts as contained when Y1 <= YY1 and Y2 >= YY2,
                            ' which assumes Y1 is the upper end; horizontal lines assume X1 <= X2.
                            If X1 = XX1 And X2 = XX2 And X1 = X2 And Y2 >= YY2 And Y1 <= YY1 Then
                                'line X values are the same and the line lies within the existing line
                                IsLineContained = True
                                Exit For
                            ElseIf Y1 = YY1 And Y2 = YY2 And Y1 = Y2 And X1 >= XX1 And X2 <= XX2 Then
                                'line Y values are the same and the line lies within the existing line
                                IsLineContained = True
                                Exit For
                            End If
                        End If
                        ' end of else for different colors
                    End If
                    ' end of if for lines only
                Next
                'end for mergemylinelist

                If IsLineContained = False Then

                    Dim NewX2 As Double = X2
                    Dim NewY1 As Double = Y1
                    Dim NewX1 As Double = X1
                    Dim NewY2 As Double = Y2
                    ' The widening scan covers the whole input list, so a line can grow from
                    ' neighbors that come after it; the line itself never matches, because the
                    ' extension tests need a strictly greater or smaller endpoint.
                    For Each MyMergedDrawingCommand In MyDrawingCommandList

                        If MyMergedDrawingCommand.TypeName = "Line" Then

                            Dim XX1 As Double = MyMergedDrawingCommand.Input1
                            Dim YY1 As Double = MyMergedDrawingCommand.Input2
                            Dim XX2 As Double = MyMergedDrawingCommand.Input3
                            Dim YY2 As Double = MyMergedDrawingCommand.Input4
                            Dim XXMyLineStyle As String = MyMergedDrawingCommand.Input5
                            Dim XXMyLinePattern As String = MyMergedDrawingCommand.Input6
                            Dim XXMyLineColor As Integer = MyMergedDrawingCommand.Input7
                            If MyLineColor = XXMyLineColor Then
                                ' Vertical example, X=2: the current line runs from Y 5 down to 1
                                ' and another from 8 down to 4; YY2=4 lies within 1..5 and YY1=8 >
                                ' 5, so NewY1 becomes 8.
                                If X1 = XX1 And X2 = XX2 And X1 = X2 Then
                                    'line X values are the same
                                    If YY2 >= NewY2 And YY2 <= NewY1 And YY1 > NewY1 Then
                                        'extend the first point of the line
                                        NewY1 = YY1
                                        MyDrawingCommand.Input2 = NewY1
                                    ElseIf YY1 >= NewY2 And YY1 <= NewY1 And YY2 < NewY2 Then
                                        'extend the second point of the line
                                        NewY2 = YY2
                                        MyDrawingCommand.Input4 = NewY2
                                    End If
                                ElseIf Y1 = YY1 And Y2 = YY2 And Y1 = Y2 Then
                                    'line Y values are the same
                                    If XX1 >= NewX1 And XX1 <= NewX2 And XX2 > NewX2 Then
                                        'second line point within existing line
                                        'extend existing line length 
                                        NewX2 = XX2
                                        MyDrawingCommand.Input3 = NewX2

                                    ElseIf XX2 >= NewX1 And XX2 <= NewX2 And XX1 < NewX1 Then
                                        'First line point within existing line
                                        'extend existing line length 
                                        NewX1 = XX1
                                        MyDrawingCommand.Input1 = NewX1
                                    End If
                                End If
                                ' end of else for non adjacent lines on one plane
                            End If
                            ' end of else for different colors
                        End If
                        ' end of if for lines only

                    Next
                    ' The widened line is added once; later lines that fall inside its new extent
                    ' are treated as contained and skipped.
                    MyMergeDrawingCommandList.Add(MyDrawingCommand)
                End If
                ' end if for line is not already in list 
            Else
                'Add all drawing commands that are not lines
                MyMergeDrawingCommandList.Add(MyDrawingCommand)

            End If
        Next
        'MyDrawingCommandlist has an object of imported drawing commands, whether copied or altered, make a list 
        'return the new object
        Return MyMergeDrawingCommandList
    End Function
End Class
