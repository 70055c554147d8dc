Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports System.IO.Path
Imports System.Text.Json.Serialization
Imports System.Net.WebRequestMethods
Imports System.Windows.Documents
Imports System.Windows.Forms.VisualStyles.VisualStyleElement

Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form

#Region "Initialize Setup Form"

#End Region

#Region "Find Transforms and Points of Linked Models"

    ''' <summary>
    ''' Returns Transform.Identity when no link instance in the host matches, so a caller gets a
    ''' no-op transform rather than Nothing.
    ''' </summary>
    Private Function GetLinkTransform(ByVal MyLink As Document) As Transform
        'Cycle through the revit links to file the one that matches the selected link
        'Grab it's transformation value and pass it back to the calling command
        Dim tf As Transform = Transform.Identity
        Dim FEC As FilteredElementCollector = New FilteredElementCollector(MyDoc)
        Dim ECF As ElementCategoryFilter = New ElementCategoryFilter(BuiltInCategory.OST_RvtLinks)
        ' Collects every element in the host's link category; elements that are not instances are
        ' skipped by the TryCast below.
        Dim EC As ICollection(Of Element) = FEC.WherePasses(ECF).ToElements

        For Each elem As Element In EC
            Dim revitlink As Instance = TryCast(elem, Instance)
            If revitlink IsNot Nothing Then
                Dim typename As String
                ' The link's type element carries the link's name.
                Dim RevitLinkElem As Element = MyDoc.GetElement((revitlink.GetTypeId))
                typename = RevitLinkElem.Name
                ' A link is matched when its loaded document is the linked document, and the
                ' first such match wins.
                If TryCast(revitlink, RevitLinkInstance)?.GetLinkDocument()?.Equals(MyLink) = True Then

                    ' GetTotalTransform is used here, so the result also includes the type's own
                    ' transform, not just the instance placement.
                    tf = revitlink.GetTotalTransform()
                    Exit For

                End If
            End If
        Next
        Return tf

    End Function

    ''' <summary>
    ''' Does the same search as GetLinkTransform but returns only the translation of the instance
    ''' transform; without a match it returns (0,0,0).
    ''' </summary>
    Private Function GetLinkTransformXYZ(ByVal MyLink As Document) As XYZ
        'Cycle through the revit links to file the one that matches the selected link
        'Grab it's transformation value and pass it back to the calling command
        Dim tf As XYZ = New XYZ(0, 0, 0)
        Dim FEC As FilteredElementCollector = New FilteredElementCollector(MyDoc)
        Dim ECF As ElementCategoryFilter = New ElementCategoryFilter(BuiltInCategory.OST_RvtLinks)
        Dim EC As ICollection(Of Element) = FEC.WherePasses(ECF).ToElements

        For Each elem As Element In EC
            Dim revitlink As Instance = TryCast(elem, Instance)
            If revitlink IsNot Nothing Then
                Dim typename As String
                Dim RevitLinkElem As Element = MyDoc.GetElement((revitlink.GetTypeId))
                typename = RevitLinkElem.Name
                If TryCast(revitlink, RevitLinkInstance)?.GetLinkDocument()?.Equals(MyLink) = True Then

                    ' GetTransform here gives the instance transform alone, so the origin can
                    ' differ from GetTotalTransform's origin.
                    Dim LinkTransform As Transform = revitlink.GetTransform()
                    tf = New XYZ(LinkTransform.Origin.X, LinkTransform.Origin.Y, LinkTransform.Origin.Z)
                    Exit For

                End If
            End If
        Next
        Return tf

    End Function


#End Region

#Region "Update Space Number and Name"
    ''' <summary>
    ''' Copies the name and number of a room onto every host space, taking the room either from the
    ''' space's own Room property or from the selected linked model, all inside one transaction.
    ''' </summary>
    Private Sub UpdateSpaceNamesButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UpdateSpaceNamesButton.Click
        'This will pull the revit space name from the linked document by the XYz space center point
        If LinkedModelComboBox.Text = "" Then
            MsgBox("Select a linked model.", MsgBoxStyle.ApplicationModal, "No Linked Model Selected")
            ' Leaving before the transaction starts means no transaction is left open when no link
            ' is chosen.
            Exit Sub
        End If
        Dim MyTransaction As Transaction = New Transaction(MyDoc)
        MyTransaction.Start("Refresh Space Names")

        'Supporting Functions
        Dim GenFunctions As GeneralTools = New GeneralTools
        'Define the Model and Link
        Dim OtherDoc As Document = GetDocumentFromDocumentName(LinkedModelComboBox.Text)
        'Get all the rooms in the linked model
        Dim ListOfLinkedSeparationRooms As List(Of Element) = New List(Of Element)
        ' Every room of the linked model is gathered once here, for the exact location-point match
        ' at the end of GetRoomFromXYZ.
        ListOfLinkedSeparationRooms = ReturnElementCollectionFromCategory(BuiltInCategory.OST_Rooms, OtherDoc)

        'Get all the phases in the linked model
        Dim OtherDocPhasesCollector As FilteredElementCollector = New FilteredElementCollector(OtherDoc)
        Dim ListOfLinkedPhases As List(Of Element) = New List(Of Element)
        ' The linked model's phases, in collector order, are what GetRoomFromXYZ tries when the
        ' mapped phase finds no room.
        ListOfLinkedPhases = OtherDocPhasesCollector.OfClass(GetType(Phase)).ToElements()

        'Get phase map dictionary
        Dim LinkedDocs As DocumentSet = GetLinkedDocuments(MyDoc)
        ' Stays empty when no link instance matches, and then no phase lookup is done for any
        ' space.
        Dim PhaseMap As Dictionary(Of ElementId, ElementId) = New Dictionary(Of ElementId, ElementId)

        'Get Transformation Between 2 documents
        Dim Transformation As Transform

        Dim MyLinkCollector As New FilteredElementCollector(MyDoc)
        ' Walks the host's link instances to find the one whose loaded document is the linked
        ' model picked in the combo box.
        Dim Links As System.Collections.Generic.IList(Of Element) = MyLinkCollector.OfCategory(BuiltInCategory.OST_RvtLinks).OfClass(GetType(RevitLinkInstance)).ToElements()
        'For each link find the document that matches with the source document and linked space number
        For Each Element As Element In Links
            ' Errors on one link are swallowed so the search moves on to the next link.
            Try
                Dim RevitLink As RevitLinkInstance = TryCast(Element, RevitLinkInstance)
                If RevitLink IsNot Nothing Then

                    Dim OtherDoc2 As Document = RevitLink.GetLinkDocument()
                    If OtherDoc2 IsNot Nothing Then

                        Try
                            ' Workshared documents are matched by their worksharing central GUID,
                            ' so the instance of the chosen model is found even if the two
                            ' documents are reached by different names; others must be the same document.
                            If OtherDoc2.Equals(OtherDoc) OrElse (OtherDoc.IsWorkshared AndAlso OtherDoc2.WorksharingCentralGUID = OtherDoc.WorksharingCentralGUID) Then
                                Transformation = RevitLink.GetTotalTransform()
                                Dim LinkTypeID As ElementId = RevitLink.GetTypeId()
                                Dim Rlt As RevitLinkType = TryCast(MyDoc.GetElement(LinkTypeID), RevitLinkType)
                                ' The phase map of the link type maps host phase ids to linked
                                ' phase ids; it is used below to pick the linked phase that
                                ' matches each space's phase.
                                PhaseMap = Rlt.GetPhaseMap()
                                Exit For
                            End If
                        Catch ex As Exception
                            'This error occurs with very old files. Comparing by the project name, however will act the same.
                            If OtherDoc2.Title = OtherDoc.Title Then
                                ' Fallback match by document title when reading the central GUID
                                ' throws.
                                Transformation = RevitLink.GetTotalTransform()
                                Dim LinkTypeID As ElementId = RevitLink.GetTypeId()
                                Dim Rlt As RevitLinkType = TryCast(MyDoc.GetElement(LinkTypeID), RevitLinkType)
                                PhaseMap = Rlt.GetPhaseMap()
                                Exit For
                            End If
                        End Try
                    End If
                End If
            Catch ex As Exception
                Dim msg As String = ""

            End Try
        Next

        ' Room parameter values are read in the linked document's context.
        Dim CurrentDoc As Document = OtherDoc
        'Get all the spaces
        Dim ListOfRoomSpaces As ICollection(Of Element) = ReturnElementCollectionFromCategory(BuiltInCategory.OST_MEPSpaces, MyDoc)

        For Each RoomSpace As Element In ListOfRoomSpaces
            Dim RoomSpaceElem As Autodesk.Revit.DB.Mechanical.Space = TryCast(RoomSpace, Autodesk.Revit.DB.Mechanical.Space)
            Try
                Dim KeepGoing As Boolean = False
                Dim LinkedRoom As Autodesk.Revit.DB.Architecture.Room = Nothing

                If RoomSpaceElem IsNot Nothing Then
                    Try
                        ' Reading the space's Room property sets KeepGoing; when this read throws,
                        ' KeepGoing stays False and the space is neither looked up in the link nor
                        ' updated.
                        LinkedRoom = RoomSpaceElem.Room
                        KeepGoing = True
                    Catch ex As Exception
                        Dim msg As String = ""
                    End Try
                End If


                ' A linked search runs only when the space did not already resolve a room itself,
                ' so a room from the space's own Room property takes precedence.
                If LinkedRoom Is Nothing And KeepGoing = True Then

                    Dim LinkedPhaseID As ElementId = Nothing
                    If PhaseMap.Count > 0 Then
                        ' Looks up the space's phase in the map; when the host phase has no entry,
                        ' LinkedPhaseID stays Nothing and GetRoomFromXYZ goes straight to trying
                        ' every linked phase.
                        PhaseMap.TryGetValue(RoomSpace.Parameter(BuiltInParameter.ROOM_PHASE).AsElementId, LinkedPhaseID)
                    End If
                    ' The search point is the space's location point; spaces located by a curve
                    ' use its start point instead.
                    Dim LocationPointCorridor As LocationPoint = TryCast(RoomSpace.Location, LocationPoint)
                    Dim SearchPoint As XYZ
                    If LocationPointCorridor Is Nothing Then
                        Dim LocationCurveCorridor As LocationCurve = TryCast(RoomSpace.Location, LocationCurve)
                        If LocationCurveCorridor Is Nothing Then
                            ' Spaces that have neither a point nor a curve location cannot be
                            ' searched and are skipped.
                            Continue For
                        Else
                            SearchPoint = New XYZ(LocationCurveCorridor.Curve.GetEndPoint(0).X, LocationCurveCorridor.Curve.GetEndPoint(0).Y, LocationCurveCorridor.Curve.GetEndPoint(0).Z)
                        End If
                    Else

                        SearchPoint = New XYZ(LocationPointCorridor.Point.X, LocationPointCorridor.Point.Y, LocationPointCorridor.Point.Z)
                    End If
                    If SearchPoint IsNot Nothing Then
                        'Check room boundaries
                        If LinkedRoom Is Nothing Then
                            ' The point is moved into the link's coordinates by the inverse
                            ' link transform, so no further translation is passed on.
                            LinkedRoom = GetRoomFromXYZ(Transformation.Inverse.OfPoint(SearchPoint), OtherDoc, XYZ.Zero, ListOfLinkedSeparationRooms, ListOfLinkedPhases, LinkedPhaseID)
                        End If

                    End If
                End If

                ' Any exception while updating a space is caught below, so one failed space does
                ' not stop the others or the commit.
                If LinkedRoom IsNot Nothing Then

                    Dim RoomName As String = GenFunctions.GetParameterOrPropertyValue(LinkedRoom, "Name", CurrentDoc, "Instance", MyDoc)
                    Dim RoomNumber As String = GenFunctions.GetParameterOrPropertyValue(LinkedRoom, "Number", CurrentDoc, "Instance", MyDoc)
                    ' Spaces keep their name and number in the same built-in ROOM_NAME and
                    ' ROOM_NUMBER parameters that rooms use, so the copied values go straight into
                    ' these.
                    Dim NameParam As Parameter = RoomSpaceElem.Parameter(BuiltInParameter.ROOM_NAME)
                    NameParam.Set(RoomName)
                    Dim NumberParam As Parameter = RoomSpaceElem.Parameter(BuiltInParameter.ROOM_NUMBER)
                    NumberParam.Set(RoomNumber)
                End If

            Catch ex As Exception
                Dim msg As String = ""
            End Try

        Next

        ' The commit runs even when no space changed, so the transaction always ends and the
        ' finish message always shows.
        MyTransaction.Commit()
        MsgBox("Finished updating space names and numbers from linked room names and numbers.", MsgBoxStyle.ApplicationModal, "Refresh Space Names")
    End Sub

    ''' <summary>
    ''' Finds the linked room that contains a host point: it tries the mapped phase first, then each
    ''' linked phase in turn, then a room whose location point equals the point; it returns Nothing
    ''' when all three fail.
    ''' </summary>
    Private Function GetRoomFromXYZ(ByVal CurrentXYZ As XYZ, ByVal CurrentLinkedDocument As Document, ByVal DocumentTransform As XYZ, ByVal ListOfRooms As List(Of Element), ByVal ListOfPhases As List(Of Element), ByVal LinkedPhaseID As ElementId) As Element
        'This is where we will compare to other spaces
        Dim SearchRoom As Element = Nothing
        ' A Nothing point skips every search and Nothing is returned.
        If CurrentXYZ Is Nothing Then

        Else
            ' Lifts the point one unit on Z, so that a point lying on the floor plane is tested
            ' just above it.
            CurrentXYZ = CurrentXYZ + New XYZ(0, 0, 1)
            Dim ThisRoom As Autodesk.Revit.DB.Architecture.Room = Nothing
            ' Moves the point into the link's coordinates by translation only. For example, a
            ' space at (50,20,0) with a link origin of (10,5,0) becomes (40,15,1) after the lift
            ' above.
            Dim AdjustedCurrentXyz As XYZ = New XYZ(CurrentXYZ.X - DocumentTransform.X, CurrentXYZ.Y - DocumentTransform.Y, CurrentXYZ.Z - DocumentTransform.Z)

            'Try the stored phaseID first
            Dim LinkedPhase As Phase = Nothing
            ' A phase id is given only when the host phase had an entry in the link's phase map.
            If LinkedPhaseID IsNot Nothing Then
                LinkedPhase = CurrentLinkedDocument.GetElement(LinkedPhaseID)
            End If


            If LinkedPhase IsNot Nothing Then
                ' The first room found on the mapped phase is returned at once, and the phase list
                ' is not searched.
                ThisRoom = CurrentLinkedDocument.GetRoomAtPoint(AdjustedCurrentXyz, LinkedPhase)
                If ThisRoom IsNot Nothing Then
                    SearchRoom = ThisRoom
                    Return SearchRoom
                End If
            End If

            'Try other phases next
            For Each LinkedRoomPhase As Element In ListOfPhases
                ' Tries every linked phase in collector order; the first phase that yields a room
                ' decides the result.
                ThisRoom = CurrentLinkedDocument.GetRoomAtPoint(AdjustedCurrentXyz, LinkedRoomPhase)
                If ThisRoom IsNot Nothing Then
                    SearchRoom = ThisRoom
                    Return SearchRoom
                End If
            Next
            ' Reached only when no phase gave a room, so ThisRoom is always Nothing here.
            If ThisRoom Is Nothing Then

                'For Loop New Math
                For Each LinkedRoom As Element In ListOfRooms
                    ' Errors on one room are swallowed so the comparison carries on with the
                    ' remaining rooms.
                    Try
                        Dim LinkedRevitRoom As Autodesk.Revit.DB.Architecture.Room = TryCast(LinkedRoom, Autodesk.Revit.DB.Architecture.Room)
                        Dim LocationPointCorridor As LocationPoint = TryCast(LinkedRoom.Location, LocationPoint)
                        If LocationPointCorridor IsNot Nothing Then
                            Dim RootIntersectionPoint As XYZ = New XYZ(LocationPointCorridor.Point.X, LocationPointCorridor.Point.Y, LocationPointCorridor.Point.Z)

                            ' IsAlmostEqualTo allows a small tolerance, so only a room whose
                            ' insertion point nearly coincides with the adjusted point (with
                            ' its one-unit lift removed) is taken.
                            If (AdjustedCurrentXyz - New XYZ(0, 0, 1)).IsAlmostEqualTo(RootIntersectionPoint) Then

                                ThisRoom = LinkedRevitRoom
                                SearchRoom = ThisRoom
                                Return SearchRoom

                            End If
                        End If
                    Catch ex As Exception
                        'Do Nothing
                        Dim msg As String = ""
                    End Try
                Next
            End If
            ' Only reached when every search failed, so Nothing is returned.
            SearchRoom = ThisRoom
        End If

        Return SearchRoom
    End Function

#End Region

#Region "Create Unplaced Rooms"
    ''' <summary>
    ''' Creates one unplaced room on the active view's phase for each grid row that has a number or
    ''' a name, all in one transaction.
    ''' </summary>
    Private Sub CreateUnplacedRoomsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateUnplacedRoomsButton.Click
        Dim t As Transaction = New Transaction(MyDoc)
        t.Start("Create Unplaced Rooms")
        For Each row As DataGridViewRow In UnplacedRoomsDataGrid.Rows
            Dim RoomName As String
            ' Empty cells, such as those in a grid's blank new row, read as empty strings, so such
            ' rows fall through the check below and are skipped.
            If row.Cells(1).Value Is Nothing Then
                RoomName = ""
            Else
                RoomName = row.Cells(1).Value.ToString
            End If

            Dim RoomNumber As String
            If row.Cells(0).Value Is Nothing Then
                RoomNumber = ""
            Else
                RoomNumber = row.Cells(0).Value.ToString
            End If
            ' A row is used when at least one of the two values is present; a room may be created
            ' with an empty name or an empty number.
            If RoomNumber <> "" Or RoomName <> "" Then
                'Create a room
                Try

                    Dim CurrentView As View = MyDoc.ActiveView
                    ' The phase is read again for every row from the active view's Phase
                    ' parameter; NewRoom with only a phase creates a room that is not placed in
                    ' any plan.
                    Dim PhaseParameter As Parameter = CurrentView.Parameter(BuiltInParameter.VIEW_PHASE)
                    Dim CurrentPhase As Phase = TryCast(MyDoc.GetElement(PhaseParameter.AsElementId), Phase)
                    Dim NewRoom As Autodesk.Revit.DB.Architecture.Room = MyDoc.Create.NewRoom(CurrentPhase)
                    NewRoom.Name = RoomName
                    NewRoom.Number = RoomNumber
                Catch ex As Exception
                    ' The first failure stops the loop, but the transaction is still committed, so
                    ' rooms created from earlier rows are kept.
                    MsgBox("Unable to create rooms on phase of the current view.  Verify that you are in a view with a valid 'Phase' set", vbApplicationModal, "Unable to create rooms")
                    Exit For
                End Try
            End If
        Next

        t.Commit()
        MsgBox("Done Creating Unplaced Rooms." & vbCrLf & vbCrLf & "Use the Parameter Transformer or a Revit Schedule to modify any additional parameter data for your unplaced rooms.", MsgBoxStyle.ApplicationModal, "Created Unplaced Rooms")

    End Sub

#End Region

#Region "Edit Rooms in Excel"
    ''' <summary>
    ''' Copies the room template into a subfolder of My Documents, opens it in Excel, clears the old
    ''' rows, writes the grid's numbers and names from row 2 down, saves, and brings the workbook
    ''' window to the front.
    ''' </summary>
    Private Sub EditRoomsInExcelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditRoomsInExcelButton.Click

        ' Any error outside the inner handlers ends the whole export with a message box.
        Try
            'Get the path to the current users My Documents folder
            Dim MyDocumentsFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
            'Add RFTools Files to the path
            Dim RFToolsFilesPath As String = (MyDocumentsFolder & "\RFTools Files\")
            'Create the RFTools Files folder if it does not exist
            FileIO.FileSystem.CreateDirectory(RFToolsFilesPath)
            'Add the excel fil ename to the path with the folder name
            Dim ExcelFileName As String = RFToolsFilesPath & "RoomsToCreate.xlsx"
            'Add the file
            Try
                ' Overwrites the copy with the embedded template each time; if the write fails,
                ' for example because the file is still open, the existing file is used as it is.
                IO.File.WriteAllBytes(ExcelFileName, My.Resources.RoomsToCreate)
            Catch ex As Exception

            End Try
            InitializeExcel(ExcelFileName, True, xlMaximized, False)

            ' Prefers the worksheet named Sheet1; the loop does not stop at the match, so if
            ' several sheets match, the last one is kept.
            For Each sheet As Microsoft.Office.Interop.Excel.Worksheet In mExcelWorkbook.Worksheets
                If sheet.Name = "Sheet1" Then
                    mExcelWorksheet = sheet
                End If
            Next
            ' Falls back to the workbook's first worksheet when no sheet was found.
            If mExcelWorksheet Is Nothing Then
                For Each sheet As Microsoft.Office.Interop.Excel.Worksheet In mExcelWorkbook.Worksheets
                    mExcelWorksheet = sheet
                    Exit For
                Next
            End If
            mExcelWorksheet.Activate()


            'Clear any non-existing data that may have been memorized from prior imported data sets (removes old data from being added to near CSV export)
            Try
                mExcelWorksheet.Range("A2").Select()
                ' Goto with scroll set to True brings cell A1 into view at the top-left; failures
                ' here are ignored because they only affect the view.
                mExcelApplication.Goto(mExcelWorksheet.Range("A1"), True)
            Catch ex As Exception

            End Try
            Dim counter As Integer = 0
            ' Row 1 is left alone, and data starts in Excel row 2.
            Dim rowOffset As Integer = 2
            Try
                'Loop down to add as many rows as needed
                counter = 0
                Try
                    ' Walks down from row 2 while column A or B has a value, blanking both cells;
                    ' a run of 5 filled rows clears rows 2 to 6 and stops at row 7.
                    While (mExcelWorksheet.Range("A" + (counter + rowOffset).ToString).Value IsNot Nothing) Or (mExcelWorksheet.Range("B" + (counter + rowOffset).ToString).Value IsNot Nothing)
                        Dim RoomNumber As String = ""
                        If mExcelWorksheet.Range("A" + (counter + rowOffset).ToString).Value IsNot Nothing Then
                            RoomNumber = mExcelWorksheet.Range("A" + (counter + rowOffset).ToString).Value.ToString
                        End If
                        Dim RoomName As String = ""
                        If mExcelWorksheet.Range("B" + (counter + rowOffset).ToString).Value IsNot Nothing Then
                            RoomName = mExcelWorksheet.Range("B" + (counter + rowOffset).ToString).Value.ToString
                        End If
                        ' A cell whose value turns into an empty string counts as empty, so such a
                        ' row also ends the clearing.
                        If RoomNumber = "" And RoomName = "" Then
                            'Exit the loop if the last row is empty and reached the botton of the file
                            Exit While
                        End If
                        mExcelWorksheet.Range("A" + (counter + rowOffset).ToString).Value = ""
                        mExcelWorksheet.Range("B" + (counter + rowOffset).ToString).Value = ""
                        counter += 1
                    End While
                Catch ex As Exception
                    Dim msg As String = ""
                End Try
                ' Writing restarts at row 2, over the rows that were just cleared.
                counter = 0
                Dim CurrentRowID As Integer = 0
                ' Stops one short of the grid's row count, so the last grid row is never written;
                ' with 4 grid rows, rows 0 to 2 go to Excel rows 2 to 4.
                While CurrentRowID < UnplacedRoomsDataGrid.Rows.Count - 1

                    Dim RoomNumber As String
                    If UnplacedRoomsDataGrid.Rows(CurrentRowID).Cells(0).Value Is Nothing Then
                        RoomNumber = ""
                    Else
                        RoomNumber = UnplacedRoomsDataGrid.Rows(CurrentRowID).Cells(0).Value.ToString
                    End If
                    If RoomNumber.Length > 0 Then
                        ' Numbers made only of digits and spaces, once dots and commas are
                        ' removed, get a leading apostrophe so Excel keeps them as text. For
                        ' example, 1.10 is written as '1.10 and is not turned into 1.1, while
                        ' A-101 is written unchanged.
                        If System.Text.RegularExpressions.Regex.IsMatch(RoomNumber.Replace(".", "").Replace(",", ""), "^[0-9 ]+$") Then
                            RoomNumber = "'" & RoomNumber
                        End If
                    End If
                    mExcelWorksheet.Range("A" + (counter + rowOffset).ToString).Value = RoomNumber
                    ' The name cell's value is written as it is, so an empty grid cell leaves the
                    ' Excel cell blank.
                    mExcelWorksheet.Range("B" + (counter + rowOffset).ToString).Value = UnplacedRoomsDataGrid.Rows(CurrentRowID).Cells(1).Value
                    CurrentRowID += 1
                    counter += 1
                End While

            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
            'Finish code by saving and showing the Excel sheet.
            mExcelWorkbook.Save()
            ' Turns screen updating back on and makes every workbook window visible before the
            ' workbook is shown to the user.
            mExcelApplication.ScreenUpdating = True
            For Each xlWindow As Microsoft.Office.Interop.Excel.Window In mExcelWorkbook.Windows
                xlWindow.Visible = True
            Next
            ' A modeless notice is shown, so the add-in is not blocked while the user turns to
            ' Excel.
            Dim mm As ModelessMessage = New ModelessMessage("Finished Writing to Excel." & vbCrLf & vbCrLf &
                "Note: This message can be ignored and will automatically close.", "Finished Write to Excel", 0.75, 3)

            mm.Show()

            Dim fi As IO.FileInfo = New IO.FileInfo(ExcelFileName)
            ' The window is looked up by the file name alone, without the folder, and is then
            ' brought to the foreground.
            Dim hwndSpreadSheet As IntPtr = FindWindowByTitle(fi.Name)
            SetForegroundWindow(hwndSpreadSheet)
        Catch ex As Exception
            MsgBox(ex.Message)
            ReleaseExcel(False)
        End Try

    End Sub

#End Region

End Class
