Option Explicit On


Imports System
Imports System.Diagnostics
Imports System.Drawing

Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.ExternalService
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection

Imports System.Collections
Imports System.Linq
Imports System.Runtime
Imports System.Security.Cryptography
Imports System.IO
Imports System.Math
Imports System.Media

Partial Public Class DraftXL
    Inherits System.Windows.Forms.Form
    ' Modeless form to support Revit API

    ' Notes on running Revit from Visual studio:
    ' Set Build -> Output path To the Revit  Addin folder
    ' (typically C:\ProgramData\Autodesk\Revit\Addins\2018) or any Rfa or other folder.
    ' Easiest is to Set Revit As the executable With command arguments if needed.  Not much more needed here but it will start
    ' Revit and attach the debugger Revit can be stopped And restarted without having to close and restart Visual studio.


    ''' <summary>
    ''' Creates one unbordered text note in CurrentView and, for rotated or vertically grouped
    ''' justifications, queues a record of its current and target coordinates. Justification is a
    ''' string compared with integers, so "5" converts and matches 5. Codes 1, 4 and 7 give Left, 2,
    ''' 5 and 8 give Right, 3, 6 and 9 give Center, and any other number gives Left. The bounds
    ''' TopY, BottomY, LeftX and RightX are each divided by 12 before use. The caller must have a
    ''' Revit transaction open.
    ''' </summary>
    Private Function DrawTextOnView(ByVal InsertionPoint As XYZ, ByVal LineWidth As Double, ByVal Justification As String, MyAngle As Double,
                                    ByVal MyText As String, ByVal CurrentView As Autodesk.Revit.DB.View, ByVal MyDoc As Document, ByVal TextTypeID As ElementId,
                                    ByVal TopY As Double, ByVal BottomY As Double, ByVal LeftX As Double, ByVal RightX As Double) As TextNote

        'This was an effort to capture text width from Excel and see if it matched AutoCAD in all cases.  In the end it was abandoned because it was not worth the effort.
        'It was prehaps 95% accurate but that is not good enough to count on.

        'Text values:
        '   = 0	Left (Left aligned)
        '	= 1	Center (Center aligned)
        '	= 2	Right (Right aligned)
        '	= 3	Justify (Multiline text only; lines other than the last line are stretched to fit the width of the text box.)

        Dim MyTextNoteOptions As New TextNoteOptions()
        Dim TempTextLength As Double
        Dim TempTextLocation As XYZ
        Dim TempText As String

        Dim TextNote As TextNote
        Dim TempTextElementToMove As TextElementToMove
        ' The text note type decides the font and size used for the note.
        MyTextNoteOptions.TypeId = TextTypeID

        'This is not likely to be used because rotating text requires that the bottom left point be centered at the top or bottom right point and that 
        'a sufficient cad space be used to find the bottom left corner of where the text will end up to adjust for square orientation prior to rotating.  
        'It is unlikely that there will be sufficient space to rotate the text in this manner.
        MyTextNoteOptions.Rotation = CDbl((MyAngle * System.Math.PI / 180))
        ' The rotation set above converts degrees to radians, so 90 becomes π/2 ≈ 1.5708. With
        ' readability off, a -90 note keeps the rotation it was given instead of being turned to
        ' read upright.
        MyTextNoteOptions.KeepRotatedTextReadable = False


        'Adjust insertion point for text depending on the text alightment relative to the insertion point.  Revit always uses the bottom left point.
        'The specified insertion point is wherever you find it is easiest to place it on the drawing.  If you change the insertion point, the original 
        'location relative to the Excel cell will be stored in order to reposition the text after all of the Text has been placed.
        '
        If Justification = 1 Then
            ' The three rows of codes repeat the same Left, Right, Center cycle. Which row a code
            ' sits in (1-3, 4-6 or 7-9) only matters for the vertical target chosen later.
            MyTextNoteOptions.HorizontalAlignment = HorizontalTextAlignment.Left
        ElseIf Justification = 2 Then
            MyTextNoteOptions.HorizontalAlignment = HorizontalTextAlignment.Right
        ElseIf Justification = 3 Then
            MyTextNoteOptions.HorizontalAlignment = HorizontalTextAlignment.Center
        ElseIf Justification = 4 Then
            MyTextNoteOptions.HorizontalAlignment = HorizontalTextAlignment.Left
        ElseIf Justification = 5 Then
            MyTextNoteOptions.HorizontalAlignment = HorizontalTextAlignment.Right
        ElseIf Justification = 6 Then
            MyTextNoteOptions.HorizontalAlignment = HorizontalTextAlignment.Center
        ElseIf Justification = 7 Then
            MyTextNoteOptions.HorizontalAlignment = HorizontalTextAlignment.Left
        ElseIf Justification = 8 Then
            MyTextNoteOptions.HorizontalAlignment = HorizontalTextAlignment.Right
        ElseIf Justification = 9 Then
            MyTextNoteOptions.HorizontalAlignment = HorizontalTextAlignment.Center
        Else
            MyTextNoteOptions.HorizontalAlignment = HorizontalTextAlignment.Left
        End If

        'Text is always placed by Revit from the bottom left corner or lower left corner.
        InsertionPoint -= New XYZ(0, 1 / 480, 0) / 12


        ' The insertion point was shifted down in Y by (1/480)/12 = 1/5760 before this call. The
        ' note is created unrotated in position, with the rotation taken from the options.
        TextNote = TextNote.Create(MyDoc, CurrentView.Id, InsertionPoint, LineWidth, MyText, MyTextNoteOptions)

        'In order to get the exact same placement of the text in Revit, I cannot position it while drawing.  Instead, it was necessary 
        'to adjust the original insertion point to accomodate the justification and the text rotation and then reposition the text boxes en-masse 
        'after all the text has been placed on the cad drawing.  Once the text has been moved, the text is rotated if necessary.
        If MyAngle = 90 Then
            ' At 90 degrees every justification gets a record, and the target starts at the
            ' created coordinate. Codes that no branch below matches, such as 3, keep a target
            ' equal to the original position.
            TempTextElementToMove = New TextElementToMove
            TempTextLocation = TextNote.Coord
            TempTextElementToMove.TextNewLocation = TempTextLocation
            TempTextElementToMove.TextElementID = TextNote.Id
            TempTextElementToMove.Justification = Justification
            TempTextElementToMove.TextAngle = MyAngle
            TempTextElementToMove.TextOriginalLocation = TempTextLocation

            ' The first group of tests sets the target Y and the second sets the target X, so a
            ' single code can change both.
            If Justification = 2 Or Justification = 5 Or Justification = 8 Then      'Text is right center justified and needs to be placed the right distance from the right edge to allow the text to rotate without overlaping the bottom of the page.
                ' Worked example: with TopY 24 and BottomY 12, the target Y is (24 + 12) / 2 / 12
                ' = 1.5.
                TempTextElementToMove.TextNewLocation = New XYZ(TempTextLocation.X, (TopY + BottomY) / 2 / 12, TempTextLocation.Z)    'When vertically centered, we should be okay here.
            ElseIf Justification = 1 Or Justification = 4 Or Justification = 7 Then 'Text is left top justified. and needs to be placed the right distance from the top to allow the text to rotate without over writing  the edge of the page.
                TempTextElementToMove.TextNewLocation = New XYZ(TempTextLocation.X, BottomY / 12, TempTextLocation.Z)   'The paper can be zoomed with lines connecting.  Lowest one should be acceptable.
            End If

            ' This is a problem.  Depending on where the Bottom Y Is relative to the left X, adjusting Left X is not always possible.  
            ' But it isn't usually the problem because the placement of the text horizontally is not usually critical.
            If Justification = 4 Or Justification = 5 Or Justification = 6 Then   'Not critical.
                ' Continuing the example with code 5, LeftX 0 and RightX 48, the target becomes X
                ' = (0 + 48) / 2 / 12 = 2 and Y = 1.5. Code 7 instead gives Y = BottomY / 12 and X
                ' = RightX / 12.
                TempTextElementToMove.TextNewLocation = New XYZ((LeftX + RightX) / 2 / 12, TempTextElementToMove.TextNewLocation.Y, TempTextElementToMove.TextNewLocation.Z)
            ElseIf Justification = 7 Or Justification = 8 Or Justification = 9 Then     'Probabaly don't want to move if Left X specified is to the left of the Bottom Y.
                TempTextElementToMove.TextNewLocation = New XYZ(RightX / 12, TempTextElementToMove.TextNewLocation.Y, TempTextElementToMove.TextNewLocation.Z)
            End If

            ' Once the text is placed in the correct location relative to it's original location, we can only rotate the box.
            ' But this means that the text now extends beyond the right edge of the box so rotating clockwise, you cannot see what text is in each box.
            ListOfTextElementsToMove.Add(TempTextElementToMove)
        ElseIf MyAngle = -90 Then
            ' At -90 the Y test uses 3, 6 and 9 for the bottom edge where 90 used 1, 4 and 7, and
            ' the X choice uses RightX for 1-3 and LeftX for 7-9.
            TempTextElementToMove = New TextElementToMove
            TempTextLocation = TextNote.Coord
            TempTextElementToMove.TextNewLocation = TempTextLocation
            TempTextElementToMove.TextElementID = TextNote.Id
            TempTextElementToMove.Justification = Justification
            TempTextElementToMove.TextAngle = MyAngle
            TempTextElementToMove.TextOriginalLocation = TempTextLocation

            ' Code 5 at -90 therefore gets the midpoint in both Y and X, the same as at 90.
            If Justification = 2 Or Justification = 5 Or Justification = 8 Then      'Text is right center justified and needs to be placed the right distance from the right edge to allow the text to rotate without overlaping the bottom of the page.
                TempTextElementToMove.TextNewLocation = New XYZ(TempTextLocation.X, (TopY + BottomY) / 2 / 12, TempTextLocation.Z)    'When vertically centered, we should be okay here.
            ElseIf Justification = 3 Or Justification = 6 Or Justification = 9 Then 'Text is left top justified. and needs to be placed the right distance from the top to allow the text to rotate without over writing  the edge of the page.
                TempTextElementToMove.TextNewLocation = New XYZ(TempTextLocation.X, BottomY / 12, TempTextLocation.Z)   'The paper can be zoomed with lines connecting.  Lowest one should be acceptable.
            End If

            ' This is a problem.  Depending on where the Bottom Y Is relative to the left X, adjusting Left X is not always possible.  
            ' But it isn't usually the problem because the placement of the text horizontally is not usually critical.
            If Justification = 4 Or Justification = 5 Or Justification = 6 Then   'Not critical.
                TempTextElementToMove.TextNewLocation = New XYZ((LeftX + RightX) / 2 / 12, TempTextElementToMove.TextNewLocation.Y, TempTextElementToMove.TextNewLocation.Z)
            ElseIf Justification = 1 Or Justification = 2 Or Justification = 3 Then     'Probabaly don't want to move if Left X specified is to the left of the Bottom Y.
                ' Code 1 at -90 keeps its created Y and moves only in X, to RightX / 12.
                TempTextElementToMove.TextNewLocation = New XYZ(RightX / 12, TempTextElementToMove.TextNewLocation.Y, TempTextElementToMove.TextNewLocation.Z)
            ElseIf Justification = 7 Or Justification = 8 Or Justification = 9 Then     'Probabaly don't want to move if Left X specified is to the left of the Bottom Y.
                ' Worked example: code 9 with BottomY 12 and LeftX 6 gives a target of (0.5, 1.0).
                TempTextElementToMove.TextNewLocation = New XYZ(LeftX / 12, TempTextElementToMove.TextNewLocation.Y, TempTextElementToMove.TextNewLocation.Z)
            End If

            ' Once the text is placed in the correct location relative to it's original location, we can only rotate the box.
            ' But this means that the text now extends beyond the right edge of the box so rotating clockwise, you cannot see what text is in each box.
            ListOfTextElementsToMove.Add(TempTextElementToMove)
        Else
            ' At any other angle only X is kept. Codes 4-6 target the vertical middle and 7-9
            ' target BottomY, while 1-3 add no record and stay where they were created.
            If Justification = 4 Or Justification = 5 Or Justification = 6 Then

                Dim TempTextLocation2 As XYZ
                Dim TempTextElementToMove2 As TextElementToMove
                TempTextLocation2 = TextNote.Coord
                TempTextElementToMove2 = New TextElementToMove
                TempTextElementToMove2.TextElementID = TextNote.Id
                TempTextElementToMove2.TextOriginalLocation = TempTextLocation2

                ' With TopY 30 and BottomY 18, the target Y is (30 + 18) / 2 / 12 = 2.
                TempTextElementToMove2.TextNewLocation = New XYZ(TempTextLocation2.X, (TopY + BottomY) / 2 / 12, TempTextLocation2.Z)
                TempTextElementToMove2.Justification = Justification
                TempTextElementToMove2.TextAngle = MyAngle
                ListOfTextElementsToMove.Add(TempTextElementToMove2)
            ElseIf Justification = 7 Or Justification = 8 Or Justification = 9 Then
                Dim TempTextLocation1 As XYZ
                Dim TempTextElementToMove1 As TextElementToMove
                TempTextLocation1 = TextNote.Coord
                TempTextElementToMove1 = New TextElementToMove
                TempTextElementToMove1.TextElementID = TextNote.Id
                TempTextElementToMove1.TextOriginalLocation = TempTextLocation1

                ' With BottomY 18, the target Y is 18 / 12 = 1.5.
                TempTextElementToMove1.TextNewLocation = New XYZ(TempTextLocation1.X, BottomY / 12, TempTextLocation1.Z)
                TempTextElementToMove1.Justification = Justification
                TempTextElementToMove1.TextAngle = MyAngle
                ListOfTextElementsToMove.Add(TempTextElementToMove1)
            End If

        End If
        ' Setting the text-box visibility parameter to 0 turns off the note's border.
        If Not TextNote Is Nothing Then TextNote.Parameter(BuiltInParameter.TEXT_BOX_VISIBILITY).Set(0)
        ' The note is returned whether or not a move record was queued.
        Return TextNote
    End Function

    ''' <summary>
    ''' Returns a drafting view named ViewName, either an existing non-template view emptied of
    ''' text, lines and detail components, or a new one. Both values of ReplaceExisting lead to the
    ''' same reuse and clearing of an existing view. The result is Nothing when no drafting view
    ''' type exists, when naming fails or when an exception reaches the outer handler. The MyDoc
    ''' parameter hides the field, but DeleteAllLineworkInView uses the field, so both must be the
    ''' same document.
    ''' </summary>
    Private Function CreateOrReplaceDraftingView(MyDoc As Document, MyUIDoc As UIDocument, ViewName As String, ReplaceExisting As Boolean) As Autodesk.Revit.DB.View

        Dim ViewFound As Autodesk.Revit.DB.View
        Dim ViewFamilyTypeFound As ViewFamilyType
        Dim ViewTransaction As Transaction

        Dim ErrorCode As String

        ' The active view cannot be changed while a transaction is open, so any switch away from
        ' the target view has to happen here, first.
        If MyDoc.ActiveView.Name = ViewName Then
            Dim tUIViews = MyUIDoc.GetOpenUIViews()
            For Each tview In tUIViews
                ' Any open view other than the active one is accepted, and a failure to switch is
                ' ignored.
                If tview.ViewId <> MyDoc.ActiveView.Id Then
                    Try
                        MyUIDoc.ActiveView = MyDoc.GetElement(tview.ViewId)
                    Catch ex As Exception
                    End Try
                    ' Only the first candidate view is tried, whether or not the switch worked.
                    Exit For
                End If
            Next
        End If

        ' All deleting, creating and renaming below happens inside this single transaction.
        ViewTransaction = New Transaction(MyDoc, "Create drafting view")
        ' The error code is updated as the method progresses, so the message in the outer handler
        ' shows the last step reached.
        ErrorCode = "0"
        Try
            Try
                ' If the transaction fails to start, the method still goes on; later changes to
                ' the document then depend on Revit accepting them outside a transaction.
                ViewTransaction.Start()
            Catch ex As Exception
                MsgBox("Unable to start Revit transaction: Create drafting view.  Attempting to continue anyway.",
                       MsgBoxStyle.ApplicationModal, Title:="Transation Start Failed")
            End Try
            Dim CurrentViews As FilteredElementCollector
            CurrentViews = New FilteredElementCollector(MyDoc)
            Dim tElementFilter As New Autodesk.Revit.DB.ElementCategoryFilter(BuiltInCategory.OST_Views)
            Dim ListOfCurrentViews As ICollection(Of Element)
            ' The Views category also holds templates and non-view elements, which the type test
            ' and the IsTemplate test below skip.
            ListOfCurrentViews = CurrentViews.WherePasses(tElementFilter).ToElements
            ErrorCode = "A1"

            For Each TempElement In ListOfCurrentViews
                If TypeOf (TempElement) Is Autodesk.Revit.DB.View Then
                    Dim tv As Autodesk.Revit.DB.View = TryCast(TempElement, Autodesk.Revit.DB.View)
                    ErrorCode = "A2"
                    ' Template views are never matched, so a template with the same name does not
                    ' stop a new view from being created.
                    If tv.IsTemplate = False Then
                        If tv.Name = ViewName Then
                            ' Each branch clears the matched view and commits; they differ only in
                            ' the error codes recorded.
                            If ReplaceExisting = True Then
                                If MyDoc.ActiveView.Name = ViewName Then
                                    ErrorCode = "A3"
                                    DeleteAllLineworkInView(tv)
                                    ErrorCode = "A3B"

                                    ' The commit happens before the return, so the cleared content
                                    ' is saved even though the outer Try is left early.
                                    ViewTransaction.Commit()

                                    ErrorCode = "A4"
                                    Return tv
                                Else
                                    ErrorCode = "A5"
                                    DeleteAllLineworkInView(tv)
                                    ErrorCode = "A6"

                                    ViewTransaction.Commit()

                                    Return tv
                                End If
                            Else
                                ErrorCode = "A7"
                                DeleteAllLineworkInView(tv)
                                ErrorCode = "A8"

                                ViewTransaction.Commit()

                                Return tv
                            End If
                        End If
                    End If
                End If
            Next
            ErrorCode = "A9"
            Dim ErrorFound As Boolean = False

            Dim MyFilteredElementCollector As FilteredElementCollector
            MyFilteredElementCollector = New FilteredElementCollector(MyDoc)
            ' The loop that follows takes the first drafting view family type found, in collector
            ' order.
            Dim FamilyTypesCollection As ICollection(Of Element) = MyFilteredElementCollector.OfClass(GetType(ViewFamilyType)).ToElements
            ErrorCode = "A10"
            For Each ViewFamilyTypeTemp As Element In FamilyTypesCollection
                Dim ViewFamilyType1 As ViewFamilyType
                ViewFamilyType1 = TryCast(ViewFamilyTypeTemp, ViewFamilyType)
                If ViewFamilyType1 IsNot Nothing Then
                    ErrorCode = "A11"

                    ' Only a Drafting family type can be passed to ViewDrafting.Create.
                    If ViewFamilyType1.ViewFamily = ViewFamily.Drafting Then
                        ErrorCode = "A12"

                        ViewFamilyTypeFound = ViewFamilyType1
                        Exit For
                    End If
                End If
            Next
            ErrorCode = "A13"
            ' Nothing has changed in the document at this point, so rolling back only closes the
            ' transaction.
            If ViewFamilyTypeFound Is Nothing Then
                MsgBox("Unable to create drafting view in this project.  Try creating a default drafting view manually to initialize default settings.", MsgBoxStyle.ApplicationModal, Title:="Unable to Create Drafting View")
                ViewTransaction.RollBack()
                Return Nothing
            End If

            ' So at this time, We have a current view that is accessed normally and a view family type used to create the view.

            ' so we need to create the view now
            Dim myNewView As ViewDrafting
            ' The new view gets a name chosen by Revit first; it is renamed just below.
            myNewView = ViewDrafting.Create(MyDoc, ViewFamilyTypeFound.Id)

            ErrorCode = "A14"
            Try
                ' Revit rejects names that are already used or that contain characters it does not
                ' allow. On failure the new view is deleted in the same transaction, so no view
                ' with the automatic name is left behind.
                myNewView.Name = ViewName
            Catch ex As Exception
                MyDoc.Delete(myNewView.Id)
                ErrorFound = True
                Autodesk.Revit.UI.TaskDialog.Show("Error Code: " & ErrorCode & vbCrLf, "Error Code: " & ErrorCode & vbCrLf & ex.Message)
            End Try

            Try
                ' The commit runs even after a failed rename, and in that case it saves only the
                ' deletion.
                ViewTransaction.Commit()
            Catch ex As Exception
                MsgBox("Unable to end Revit transaction.  Attempting to continue anyway.",
                       MsgBoxStyle.ApplicationModal, Title:="Transation End Failed")
            End Try

            ErrorCode = "Z1"

            ' When ErrorFound is set, the function falls through its end and returns Nothing.
            If ErrorFound = False Then
                ViewFound = myNewView
                Return ViewFound
            End If
        Catch ex As Exception
            ' A transaction that is still open is rolled back here, so partial changes are not
            ' kept in the document.
            If ViewTransaction.GetStatus() = TransactionStatus.Started Then ViewTransaction.RollBack()
            ViewTransaction.Dispose()
            MsgBox("Error creating drafting view.  Please send this message to support for more information. Error code: " & ErrorCode & vbCrLf & ex.Message, MsgBoxStyle.ApplicationModal, Title:="Error Creating View")
        End Try
    End Function

    Private Sub DeleteAllLineworkInView(ByVal CurrentView As Autodesk.Revit.DB.View)

        Dim TextNotesToRemove As ICollection(Of ElementId)
        Dim CurveElementsToRemove As ICollection(Of ElementId)
        Dim FilteredElementFromCollector As FilteredElementCollector
        Dim ColumnLinesToRemove As ICollection(Of ElementId)

        'Delete text
        FilteredElementFromCollector = New FilteredElementCollector(MyDoc, CurrentView.Id)
        ' A new collector is built for each element kind, because filters on one collector combine
        ' and would otherwise intersect with the earlier class filter.
        TextNotesToRemove = FilteredElementFromCollector.OfClass(GetType(TextNote)).ToElementIds()
        For Each NoteID As ElementId In TextNotesToRemove
            MyDoc.Delete(NoteID)
        Next

        'Delete Lines
        FilteredElementFromCollector = New FilteredElementCollector(MyDoc, CurrentView.Id)
        ' CurveElement covers the detail and model curves owned by this view.
        CurveElementsToRemove = FilteredElementFromCollector.OfClass(GetType(CurveElement)).ToElementIds()
        For Each LineID As ElementId In CurveElementsToRemove
            MyDoc.Delete(LineID)
        Next

        'Delete detail components
        FilteredElementFromCollector = New FilteredElementCollector(MyDoc, CurrentView.Id)
        ' Detail components are matched by category rather than class, through the document's
        ' category table. Like every deletion here, this needs an open transaction on the field
        ' MyDoc.
        ColumnLinesToRemove = FilteredElementFromCollector.OfCategoryId(MyDoc.Settings _
                         .Categories(BuiltInCategory.OST_DetailComponents).Id).ToElementIds()
        For Each ColumnID As ElementId In ColumnLinesToRemove
            MyDoc.Delete(ColumnID)
        Next
    End Sub

    Private Sub SelectFileButton_Click(sender As Object, e As EventArgs) Handles SelectFileButton.Click
        Dim tw As String = ""
        Dim tSelectedFileDialogResults As ItemSelectionDialogResult

        Try
            ' Reading worksharing data from MyDoc shows early whether the document is still
            ' reachable; the catch block ends the handler before the file dialog opens.
            If MyDoc.IsWorkshared Then
                If MyDoc.GetWorksharingCentralModelPath IsNot Nothing Then
                    tw = ModelPathUtils.ConvertModelPathToUserVisiblePath(MyDoc.GetWorksharingCentralModelPath)
                End If
            Else


            End If

        Catch ex As Exception
            MsgBox("Unable to access current document.  Please close the tool and try again." &
                       vbCrLf & vbCrLf &
                   "Error thrown: " & ex.Message, Title:="Revit Document Not Accessible")
            Exit Sub
        End Try
        ' The Revit file dialog is used here with an Excel filter plus an all-files option.
        Dim tx As New FileOpenDialog("Excel files|*.xls;*.xlsx;*.xlsm|All files (*.*)|*.*")
        tSelectedFileDialogResults = tx.Show
        If tSelectedFileDialogResults = ItemSelectionDialogResult.Confirmed Then
            Dim s As String = ""
            Try
                ' Setting the text box raises its TextChanged handler, which reads the workbook
                ' before the view name below is suggested.
                s = ModelPathUtils.ConvertModelPathToUserVisiblePath(tx.GetSelectedModelPath)
                ExcelFileNameTextBox.Text = s
                Dim fi As New FileInfo(ExcelFileNameTextBox.Text)
                Dim fname As String = fi.Name
                Dim tempPeriod As Integer = fname.LastIndexOfAny(CStr(".").ToCharArray)
                ' The name is the part before the last period, so "Plan.Data.xlsx" gives
                ' "Plan.Data". A name with no period makes Substring(0, -1) throw, and the outer
                ' catch reports the file as not loadable.
                Dim SuggestedNameOfView As String = fname.Substring(0, tempPeriod)
                Try
                    If ListBox1.SelectedItem IsNot Nothing Then
                        ' The first character of the selected list item is dropped: with file
                        ' "Plan.xlsx" and item "XSheet1", the suggested view name is
                        ' "Plan_Sheet1". Any error here is ignored and the name is left unchanged.
                        RevitViewNameTextBox.Text = SuggestedNameOfView & "_" & Strings.Right(ListBox1.SelectedItem.ToString, Len(ListBox1.SelectedItem.ToString) - 1)
                    Else
                        RevitViewNameTextBox.Text = SuggestedNameOfView
                    End If
                Catch ex As Exception
                End Try
                ' Reached only when the path and name steps did not throw.
                GroupBox1.Enabled = True
            Catch ex As Exception
                MsgBox("Cannot load File: " & s & vbCrLf & "Error: " & ex.ToString, Title:=Nothing)
            End Try
        End If
        ' Brings the form back to the front after the modal dialog.
        SetForegroundWindow(MyBase.Handle)
    End Sub

    Private Sub ExcelFileNameTextBox_TextChanged(sender As Object, e As EventArgs) Handles ExcelFileNameTextBox.TextChanged
        GroupBox1.Enabled = True
        Dim workingstring As String = ExcelFileNameTextBox.Text
        ' Only a leading %UserProfile% is checked, but Replace then expands every occurrence of it
        ' with the user profile folder.
        If workingstring.StartsWith("%UserProfile%") = True Then
            Dim defaultletter As String = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)
            workingstring = workingstring.Replace("%UserProfile%", defaultletter)
            ' Assigning the expanded path raises this handler again, and that second run does the
            ' refresh; leaving here prevents reading the file twice.
            ExcelFileNameTextBox.Text = workingstring
            Exit Sub
        End If
        SetForegroundWindow(MyBase.Handle)
        Try
            ' Errors from reading the workbook are shown to the user and not passed on, so the
            ' form stays open.
            RefreshExcelFile()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.ApplicationModal,
                   Title:="Check Excel installation.  Error reading Excel Information.")
        End Try

        ' Pending window messages are processed so the form repaints before it is brought to the
        ' front again.
        System.Windows.Forms.Application.DoEvents()
        SetForegroundWindow(MyBase.Handle)
    End Sub

    Private Sub ExcelFileNameTextBox_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles ExcelFileNameTextBox.KeyDown
        ' Ctrl+A selects all text in the path box.
        If e.Control AndAlso e.KeyCode = System.Windows.Forms.Keys.A Then
            ' Suppressing the key press keeps the control from handling Ctrl+A any further once
            ' the selection is made.
            e.SuppressKeyPress = True
            ExcelFileNameTextBox.SelectAll()
        End If
    End Sub


    Private Sub CloseExcelWithoutSave()
        'Note, to get around a problem where close may ask if you want to save, 
        'Set DisplayAlerts = False before you close.  
        'No save will be done when Excel is closed.  
        'To make sure that Excel closes even if invisible, call application.Quit
        Try
            ' False closes the workbook without saving changes. If this throws, for example when
            ' no workbook was opened, the outer catch skips the process cleanup entirely.
            mExcelWorkbook.Close(False)
            ReleaseExcel(False)
            Dim ExcelProcesses() As System.Diagnostics.Process
            ' Every process named Excel is listed, including ones not started by this form.
            ExcelProcesses = System.Diagnostics.Process.GetProcessesByName("Excel")
            Dim ExcelProcess As System.Diagnostics.Process
            For Each ExcelProcess In ExcelProcesses
                ' Only IDs recorded in ExcelProcessIDsOnStartup are kept, so an Excel instance
                ' started by anything after that snapshot is also ended.
                If ExcelProcessIDsOnStartup.Contains(ExcelProcess.Id) = True Then
                    'Leave this one alone.
                Else
                    Try
                        ' A garbage collection runs once for each process about to be killed, and
                        ' any failure is ignored.
                        System.GC.Collect()
                    Catch ex As Exception
                    End Try
                    ' Kill ends the process at once without a save prompt. An exception here ends
                    ' the loop through the outer catch, leaving the remaining processes running.
                    ExcelProcess.Kill()
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Reports whether the file can be opened for reading with no sharing. Any IOException counts
    ''' as locked, and that includes FileNotFoundException, so a missing file also returns True;
    ''' other exception types, such as access denied, reach the caller.
    ''' </summary>
    Protected Overridable Function IsFileLocked(ByVal file As FileInfo) As Boolean
        Dim stream As FileStream = Nothing

        Try
            ' FileShare.None fails whenever another process, such as Excel, has the file open in
            ' any mode.
            stream = file.Open(FileMode.Open, FileAccess.Read, FileShare.None)
        Catch ioex As IOException
            Return True
        Finally
            If stream IsNot Nothing Then
                ' The stream is closed in Finally, so a successful test never leaves the file held
                ' open.
                stream.Close()
            End If
        End Try

        ' Reached only when the exclusive open succeeded and the stream has been closed.
        Return False
    End Function


End Class
