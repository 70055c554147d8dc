Imports System.IO

''' <summary>
''' Dialog that runs one of several geometry tasks, chosen by a mode string. When it is built, it
''' snapshots the user's selection and the open documents and fills the list with document file
''' names. On OK it maps the chosen name back to a Document and runs the matching routine inside its
''' own transaction on the active document. Each routine closes the form and shows a summary when it
''' finishes.
''' </summary>
Public Class SelectOpenDocument
#Region "Initialization"
    ''' <summary>
    ''' The host application, used again to reach the active UI document and, through its
    ''' Application property, the set of open documents.
    ''' </summary>
    Private MyApp As Autodesk.Revit.UI.UIApplication
    Private MyUIDoc As Autodesk.Revit.UI.UIDocument
    ''' <summary>
    ''' The active document. Every transaction in this class is opened on it, so all moves, tags and
    ''' new instances land here, whatever document is picked in the list.
    ''' </summary>
    Private MyDoc As Autodesk.Revit.DB.Document
    ''' <summary>
    ''' Open documents captured at startup. The list box shows only their file names, so each
    ''' routine walks this set again and matches on Path.GetFileName to recover the Document, taking
    ''' the first match.
    ''' </summary>
    Private docs As Autodesk.Revit.DB.DocumentSet
    ''' <summary>
    ''' Elements selected when the form was built. Selection changes made while the form is open are
    ''' not seen.
    ''' </summary>
    Private SelectedElements As Autodesk.Revit.DB.ElementSet
    ''' <summary>
    ''' Mode string from the caller. "RaytraceCopyWindows", "RoomTag", "MoveClosestWall" and "Up"
    ''' each pick their own routine; any other value ends in a downward move.
    ''' </summary>
    Private MoveOptions As String
    ''' <summary>
    ''' Both constructors must set the three Revit fields and build the controls before
    ''' RunStartupTasks runs, because it reads the selection through MyUIDoc and writes to the
    ''' labels, combo box and list box.
    ''' </summary>
    Public Sub New(ByVal ReceivedApp As Autodesk.Revit.UI.UIApplication, ByVal ReceivedMoveOptions As String)
        MyApp = ReceivedApp
        MyUIDoc = MyApp.ActiveUIDocument()
        MyDoc = MyApp.ActiveUIDocument.Document
        InitializeComponent()
        RunStartupTasks(ReceivedMoveOptions)
    End Sub
    ''' <summary>
    ''' Same setup as the other constructor, except that the application is taken from the command
    ''' data handed to an external command.
    ''' </summary>
    Public Sub New(ByVal ReceivedRevitData As Autodesk.Revit.UI.ExternalCommandData, ByVal ReceivedMoveOptions As String)
        InitializeComponent()
        MyApp = ReceivedRevitData.Application
        MyUIDoc = MyApp.ActiveUIDocument()
        MyDoc = MyApp.ActiveUIDocument.Document
        RunStartupTasks(ReceivedMoveOptions)
    End Sub
    Private Sub RunStartupTasks(ByVal MoveOptions As String)
        Me.MoveOptions = MoveOptions
        Dim DefaultView As Autodesk.Revit.DB.View = MyDoc.ActiveView()
        ' The ids are resolved against MyDoc, so SelectedElements only ever holds elements of the
        ' active document.
        Dim SelectedIDs As ICollection(Of Autodesk.Revit.DB.ElementId) = MyUIDoc.Selection.GetElementIds()
        SelectedElements = New Autodesk.Revit.DB.ElementSet()
        For Each ElementIDItem As Autodesk.Revit.DB.ElementId In SelectedIDs
            ' The set is filled in selection order; elements are neither checked nor filtered
            ' here, and each routine skips the ones it cannot handle.
            SelectedElements.Insert(MyDoc.GetElement(ElementIDItem))
        Next
        ' Window-copy mode shows the extra controls and fills the combo box with the host's window
        ' types. Each entry is written as "Family: Type" so that HostWindowClosestWall can find
        ' the chosen type again by building the same text.
        If MoveOptions = "RaytraceCopyWindows" Then
            Me.Text = "Window Copy"
            Label1.Text = "Select link with windows to copy:"
            WindowLabel.Visible = True
            WindowComboBox.Visible = True
            WindowCheckBox.Visible = True
            PanelCheckBox.Visible = True
            WindowComboBox.Items.Clear()
            Dim ElementCollection As ICollection(Of Autodesk.Revit.DB.Element)
            Dim ElementCollector1 As New Autodesk.Revit.DB.FilteredElementCollector(MyDoc)
            Dim FamCatFilter1 As New Autodesk.Revit.DB.ElementCategoryFilter(Autodesk.Revit.DB.BuiltInCategory.OST_Windows)
            Dim FamTypeFilter1 As New Autodesk.Revit.DB.ElementClassFilter(GetType(Autodesk.Revit.DB.ElementType))
            ' The category filter and the ElementType class filter are joined with AND, so only
            ' window types come back, not placed windows.
            Dim LogFilter1 As Autodesk.Revit.DB.LogicalAndFilter = New Autodesk.Revit.DB.LogicalAndFilter(FamCatFilter1, FamTypeFilter1)
            ElementCollection = ElementCollector1.WherePasses(LogFilter1).ToElements()
            Dim count1 As Integer = 0
            Dim strArray() As String
            For Each SymbolItem As Autodesk.Revit.DB.Element In ElementCollection
                ' Only elements that are both in the Windows category and castable to FamilySymbol
                ' reach the list.
                If SymbolItem.Category.Id.Value = Autodesk.Revit.DB.BuiltInCategory.OST_Windows Then
                    Dim FamSymItem As Autodesk.Revit.DB.FamilySymbol = TryCast(SymbolItem, Autodesk.Revit.DB.FamilySymbol)
                    If FamSymItem IsNot Nothing Then
                        Dim parentFamilyName As String = ""
                        ' When the family name cannot be read, the entry is the bare type name
                        ' with no prefix.
                        Try
                            parentFamilyName = FamSymItem.Family.Name & ": "
                        Catch ex As Exception

                        End Try
                        ' The array grows by one slot per type. It stays Nothing when no window
                        ' type is found, and the check below uses that to warn instead of filling
                        ' the combo box.
                        ReDim Preserve strArray(count1)
                        strArray(count1) = parentFamilyName & FamSymItem.Name
                        count1 += 1
                    End If
                End If
            Next
            If strArray Is Nothing Then
                ' The warning does not close the form; the document list is still filled below.
                MsgBox("There are no Windows loaded in the project.  Please load a window into the project before running this tool.", MsgBoxStyle.ApplicationModal, "Missing Windows")
            Else
                WindowComboBox.Items.AddRange(strArray)
                ' Preselects the first type so that a type is chosen by default.
                WindowComboBox.SelectedIndex = 0
            End If
        ElseIf MoveOptions = "RoomTag" Then
            Me.Text = "Room Tagger"
            Label1.Text = "Select link with Rooms to tag:"
        ElseIf SelectedElements.IsEmpty Then
            'If the form is opened before any elements are selected then invite the user to go back and select elements.
            MsgBox("Select elements first.", MsgBoxStyle.ApplicationModal)
            ' Close is called before the list is filled, and Exit Sub keeps the rest of startup
            ' from running.
            Me.Close()
            Exit Sub
        End If
        ' This is the snapshot that every routine later searches by file name.
        docs = MyApp.Application.Documents()
        DocumentListBox.Items.Clear()
        For Each D As Autodesk.Revit.DB.Document In docs
            ' In window-copy mode the active document is left out, since windows are copied from
            ' another document into it; the comparison is by full path.
            If MoveOptions = "RaytraceCopyWindows" Then
                If D.PathName = MyDoc.PathName Then
                Else
                    DocumentListBox.Items.Add(Path.GetFileName(D.PathName))
                End If
            Else
                DocumentListBox.Items.Add(Path.GetFileName(D.PathName))
            End If
        Next
        ' Preselects the first document so that OK works without a click whenever any document is
        ' open.
        If DocumentListBox.Items.Count > 0 Then
            DocumentListBox.SelectedIndex = 0
        End If
    End Sub
    ''' <summary>
    ''' Dispatches on MoveOptions once a document is showing in the list. Each branch runs one
    ''' routine, which opens and closes its own transaction.
    ''' </summary>
    Private Sub SelectDocButton_Click(sender As Object, e As EventArgs) Handles SelectDocButton.Click
        If DocumentListBox.Text = "" Then
            MsgBox("A Revit document must be selected before continuing.", MsgBoxStyle.ApplicationModal, "Select document")
        ElseIf MoveOptions = "RaytraceCopyWindows" Then
            Call HostWindowClosestWall()
        ElseIf MoveOptions = "MoveClosestWall" Then
            Call MoveClosestWall()
        ElseIf MoveOptions = "RoomTag" Then
            Call RoomTagCreator()
        ElseIf MoveOptions = "Up" Then
            Call MoveDirection("Up")
        Else
            Call MoveDirection("Down")
        End If
    End Sub
#End Region
#Region "Room Tagger"
    ''' <summary>
    ''' Tags every room of the picked document in the active view of the active document, placing
    ''' each tag at the room's location point. All tags are made in one transaction, and it is
    ''' committed even if an error stops the loop partway, so rooms tagged before the error keep
    ''' their tags.
    ''' </summary>
    Private Sub RoomTagCreator()
        Dim Trans1 As New Autodesk.Revit.DB.Transaction(MyDoc, "Room Tagger")
        ' The transaction starts before the selection check, so the early exit below has to roll
        ' it back.
        Trans1.Start()
        Dim Succeeded As Integer = 0
        Try
            If DocumentListBox.SelectedItem Is Nothing Then
                MsgBox("Please select a document first.", MsgBoxStyle.ApplicationModal)
                Trans1.RollBack()
                Exit Sub
            End If
            Dim selectedProject As String = DocumentListBox.SelectedItem
            Dim doc As Autodesk.Revit.DB.Document = Nothing
            ' Find the selected project in the open documents
            For Each item As Autodesk.Revit.DB.Document In docs
                ' The list holds file names only, so the first open document with that file name
                ' is used.
                If Path.GetFileName(item.PathName) = selectedProject Then
                    doc = item
                    ' Create a filtered element collector to retrieve all elements of Rooms category
                    Dim collector As New Autodesk.Revit.DB.FilteredElementCollector(item)
                    Dim filterRooms As New Autodesk.Revit.DB.ElementCategoryFilter(Autodesk.Revit.DB.BuiltInCategory.OST_Rooms)
                    ' The category filter alone is applied, so anything in the Rooms category
                    ' comes back; the TryCast below does the Room cast.
                    Dim Elements As ICollection(Of Autodesk.Revit.DB.Element) = collector.WherePasses(filterRooms).ToElements()
                    Dim uidoc As Autodesk.Revit.UI.UIDocument = MyApp.ActiveUIDocument
                    ' Tags go into the view open in the active document, not into a view of the
                    ' picked document.
                    Dim ActView As Autodesk.Revit.DB.View = uidoc.Document.ActiveView
                    Dim LinkInst As Autodesk.Revit.DB.RevitLinkInstance = GetLinkInstanceForDocument(item)
                    ' Iterate through the rooms and tag each one in the active view
                    For Each room As Autodesk.Revit.DB.Element In Elements
                        Dim loadedRoom As Autodesk.Revit.DB.Architecture.Room = TryCast(room, Autodesk.Revit.DB.Architecture.Room)
                        ' Rooms without a LocationPoint are skipped and get no tag.
                        Dim roomLoc As Autodesk.Revit.DB.LocationPoint = TryCast(loadedRoom.Location, Autodesk.Revit.DB.LocationPoint)
                        If roomLoc Is Nothing Then
                            Continue For
                        End If

                        Dim RoomPoint As Autodesk.Revit.DB.XYZ = roomLoc.Point
                        Dim RoomLinkId As New Autodesk.Revit.DB.LinkElementId(loadedRoom.Id)
                        If LinkInst IsNot Nothing Then
                            RoomPoint = LinkInst.GetTransform().OfPoint(RoomPoint)
                            RoomLinkId = New Autodesk.Revit.DB.LinkElementId(LinkInst.Id, loadedRoom.Id)
                        End If
                        ' Only X and Y of the room point are used for the tag position.
                        Dim uv As New Autodesk.Revit.DB.UV(RoomPoint.X, RoomPoint.Y)
                        ' The room's id is wrapped in a LinkElementId, with the link instance id
                        ' when the room is in a link, and the tag is placed in the active view by its id.
                        Dim roomTag1 As Autodesk.Revit.DB.Architecture.RoomTag = uidoc.Document.Create.NewRoomTag(RoomLinkId, uv, ActView.Id)
                    Next
                    ' Stops after the first document whose file name matches.
                    Exit For
                End If
            Next
        Catch ex As Exception
            ' The message reports the error, but control still reaches the commit below, so tags
            ' made before the error are kept.
            MsgBox("Error: " & ex.Message, MsgBoxStyle.ApplicationModal)
        End Try
        Trans1.Commit()
        ' The form closes before the summary box appears, so the message shows with the dialog
        ' already gone.
        Me.Close()
        MsgBox("Done tagging elements.", MsgBoxStyle.ApplicationModal, "Room Tagger")
    End Sub
#End Region
#Region "Move Direction"
    ''' <summary>
    ''' Drops or lifts each selected element onto the nearest geometry of the picked document,
    ''' straight along Z. The picked document's 3D view is found first, because ReferenceIntersector
    ''' casts rays through a 3D view. Each element with a point location is then moved within one
    ''' transaction, and any casting error rolls back every move made so far.
    ''' </summary>
    Private Sub MoveDirection(ByVal DirectionName As String)
        If DocumentListBox.SelectedItem Is Nothing Then
            MsgBox("Please select a document first.", MsgBoxStyle.ApplicationModal)
            Exit Sub
        End If
        Dim selectedProject As String
        selectedProject = DocumentListBox.SelectedItem
        Dim doc As Autodesk.Revit.DB.Document = Nothing
        Dim view As Autodesk.Revit.DB.View3D = Nothing
        ' Find the selected project in the open documents
        For Each item As Autodesk.Revit.DB.Document In docs
            If Path.GetFileName(item.PathName) = selectedProject Then
                ' doc stays Nothing when no open document has the listed file name.
                doc = item
                ' Create a filtered element collector to retrieve all elements of Views category
                Dim collector As New Autodesk.Revit.DB.FilteredElementCollector(item)
                Dim filterViews As New Autodesk.Revit.DB.ElementCategoryFilter(Autodesk.Revit.DB.BuiltInCategory.OST_Views)
                Dim Elements As ICollection(Of Autodesk.Revit.DB.Element) = collector.WherePasses(filterViews).ToElements()
                ' The loop keeps the last non-template 3D view it sees and stops early at one
                ' whose name contains "{3D". InStr returns a 1-based position or 0, and a nonzero
                ' value counts as True. With views "South" then "{3D}", the loop stops at "{3D}";
                ' with only "South" and "North", view ends as "North" and the warning below is
                ' shown.
                For Each viewItem As Autodesk.Revit.DB.Element In Elements
                    If TypeOf viewItem Is Autodesk.Revit.DB.View3D Then
                        If DirectCast(viewItem, Autodesk.Revit.DB.View3D).IsTemplate Then
                        Else
                            view = TryCast(viewItem, Autodesk.Revit.DB.View3D)
                            If InStr(view.Name, "{3D") Then Exit For
                        End If
                    End If
                Next
                ' With no 3D view there is nothing to cast against, so the form closes and nothing
                ' is moved.
                If view Is Nothing Then
                    MsgBox("Unable to find a 3D view in the file " & item.PathName & ".  Create a default 3D view containing '{3D' in the name with all elements visible and try again.", MsgBoxStyle.ApplicationModal, "Default 3D view missing")
                    Me.Close()
                    Exit Sub
                ElseIf InStr(view.Name, "{3D") < 1 Then
                    MsgBox("Unable to find default 3D view containing '{3D' in the name." & vbCrLf & vbCrLf & "Using view '" & view.Name & "'." & vbCrLf & vbCrLf & "If this tool doesn't work as expected, create a new default 3D view with all elements visible.", MsgBoxStyle.ApplicationModal, "Default 3D view missing")
                End If
                ' Stops at the first document whose file name matches.
                Exit For
            End If
        Next
        ' The transaction is on the active document, because the elements being moved live there.
        Dim RayTransaction As New Autodesk.Revit.DB.Transaction(MyDoc, "Ray Cast Move")
        RayTransaction.Start()
        Dim n As Autodesk.Revit.DB.XYZ = Autodesk.Revit.DB.XYZ.BasisZ
        Dim x As Autodesk.Revit.DB.XYZ = -Autodesk.Revit.DB.XYZ.BasisZ
        Dim RayDirection As Autodesk.Revit.DB.XYZ
        ' n points up and x points down; DirectionName picks which of them becomes the ray
        ' direction.
        If DirectionName = "Up" Then
            RayDirection = n
        Else
            RayDirection = x
        End If
        For Each ItemElement As Autodesk.Revit.DB.Element In SelectedElements
            ' Elements located by a curve, or with no location at all, are skipped.
            Dim MyLocation As Autodesk.Revit.DB.LocationPoint = TryCast(ItemElement.Location, Autodesk.Revit.DB.LocationPoint)
            If MyLocation Is Nothing Then
                Continue For
            End If
            Dim MyLocationPoint As Autodesk.Revit.DB.XYZ = New Autodesk.Revit.DB.XYZ(MyLocation.Point.X, MyLocation.Point.Y, MyLocation.Point.Z)
            ' The offset depends only on doc, so every element in the loop gets the same value.
            Dim LinkTransform As Autodesk.Revit.DB.XYZ = GetLinkTransformXYZ(doc)
            ' Subtracting the link origin expresses the point in the picked document's
            ' coordinates, where the rays are cast. For example, an element at (10, 4, 3) with the
            ' link placed at origin (100, 0, 0) is cast from (-90, 4, 3). Only the translation of
            ' the link is applied.
            MyLocationPoint = New Autodesk.Revit.DB.XYZ(MyLocationPoint.X - LinkTransform.X, MyLocationPoint.Y - LinkTransform.Y, MyLocationPoint.Z - LinkTransform.Z)
            Try
                ' Fallback category, used when the element's category id matches no
                ' BuiltInCategory value.
                Dim CategoryTempBIC As Autodesk.Revit.DB.BuiltInCategory = Autodesk.Revit.DB.BuiltInCategory.OST_ElectricalEquipment
                ' Scans every BuiltInCategory value for the one equal to the element's category
                ' id, so the filter below can be built from the enum.
                Dim allCategories As Array = [Enum].GetValues(GetType(Autodesk.Revit.DB.BuiltInCategory))
                For Each item As Autodesk.Revit.DB.BuiltInCategory In allCategories
                    If ItemElement.Category.Id.Value = item Then
                        CategoryTempBIC = item
                        Exit For
                    End If
                Next
                ' The True argument inverts the filter, so rays ignore geometry of the element's
                ' own category and the element cannot stop its own ray.
                Dim catFilter As New Autodesk.Revit.DB.ElementCategoryFilter(CategoryTempBIC, True)
                Dim refIntersector As New Autodesk.Revit.DB.ReferenceIntersector(catFilter,
                                                       Autodesk.Revit.DB.FindReferenceTarget.All, view)
                ' FindNearest returns the closest hit along the ray from the point, or Nothing
                ' when the ray hits nothing; elements with no hit stay where they are.
                Dim scope As Autodesk.Revit.DB.ReferenceWithContext = refIntersector.FindNearest(MyLocationPoint, RayDirection)
                If scope IsNot Nothing Then
                    Dim reference As Autodesk.Revit.DB.Reference = scope.GetReference()
                    Dim point As Autodesk.Revit.DB.XYZ = reference.GlobalPoint
                    ' Only the height changes. For example, a ray cast from Z 3.0 that hits at Z
                    ' 0.5 gives a move of (0, 0, -2.5). The hit and the start share the picked
                    ' document's coordinates, so the link offset cancels out here.
                    Dim MoveVector As New Autodesk.Revit.DB.XYZ(0, 0, point.Z - MyLocationPoint.Z)
                    ItemElement.Location.Move(MoveVector)
                End If
            Catch ex As Exception
                ' A failure on any element undoes the moves already made for earlier elements.
                MsgBox("There was an error accessing a valid 3D view.  If you continue to receive this error, contact support.", MsgBoxStyle.ApplicationModal, "Ray Cast Move")
                RayTransaction.RollBack()
                Exit Sub
            End Try
        Next
        ' All moves commit together, only after every element has been handled.
        RayTransaction.Commit()
        Me.Close()
        ' The summary names the view used, so the user can tell when a fallback view was taken.
        MsgBox("Done moving elements.  Verify new element locations in a 3D view." & vbCrLf & vbCrLf & "Used 3D view named '" & view.Name & "' for raytracing.  Create a new default 3D view in the geometry model if experiencing unexpected results.", MsgBoxStyle.ApplicationModal, "Raytrace Move")
    End Sub
#End Region
#Region "Move Closest Wall"
    ''' <summary>
    ''' Moves each selected family instance sideways onto the nearest wall face of the picked
    ''' document. Two horizontal rays are cast in opposite directions, square to the instance's hand
    ''' orientation. The closest wall hit from either ray sets the move, and only X and Y change.
    ''' </summary>
    Private Sub MoveClosestWall()
        If DocumentListBox.SelectedItem Is Nothing Then
            MsgBox("Please select a document first.", MsgBoxStyle.ApplicationModal)
            Exit Sub
        End If
        Dim selectedProject As String
        selectedProject = DocumentListBox.SelectedItem
        Dim doc As Autodesk.Revit.DB.Document = Nothing
        Dim view As Autodesk.Revit.DB.View3D = Nothing
        ' Find the selected project in the open documents
        For Each item As Autodesk.Revit.DB.Document In docs
            If Path.GetFileName(item.PathName) = selectedProject Then
                doc = item
                ' Create a filtered element collector to retrieve all elements of Views category
                Dim collector As New Autodesk.Revit.DB.FilteredElementCollector(item)
                Dim filterViews As New Autodesk.Revit.DB.ElementCategoryFilter(Autodesk.Revit.DB.BuiltInCategory.OST_Views)
                Dim Elements As ICollection(Of Autodesk.Revit.DB.Element) = collector.WherePasses(filterViews).ToElements()
                For Each viewItem As Autodesk.Revit.DB.Element In Elements
                    If TypeOf viewItem Is Autodesk.Revit.DB.View3D Then
                        If DirectCast(viewItem, Autodesk.Revit.DB.View3D).IsTemplate Then
                        Else
                            view = TryCast(viewItem, Autodesk.Revit.DB.View3D)
                            If InStr(view.Name, "{3D") Then Exit For
                        End If
                    End If
                Next
                If view Is Nothing Then
                    MsgBox("Unable to find a 3D view in the file " & item.PathName & ".  Create a default 3D view with '{3D' in the name with all elements visible and try again.", MsgBoxStyle.ApplicationModal, "Default 3D view missing")
                    Me.Close()
                    Exit Sub
                ElseIf InStr(view.Name, "{3D") < 1 Then
                    MsgBox("Unable to find default 3D view with '{3D' in the name." & vbCrLf & vbCrLf & "Using view '" & view.Name & "'." & vbCrLf & vbCrLf & "If this tool doesn't work as expected, create a new default 3D view with all elements visible.", MsgBoxStyle.ApplicationModal, "Default 3D view missing")
                End If
                Exit For
            End If
        Next
        ' One transaction on the active document covers every element, so a casting error in the
        ' loop rolls back all the moves.
        Dim RayTransaction As New Autodesk.Revit.DB.Transaction(MyDoc, "Host to Closest")
        RayTransaction.Start()
        Dim n As Autodesk.Revit.DB.XYZ = Autodesk.Revit.DB.XYZ.BasisZ
        Dim x As Autodesk.Revit.DB.XYZ = -Autodesk.Revit.DB.XYZ.BasisZ
        ' Start value only; the ray direction is replaced for each element.
        Dim RayDirection As Autodesk.Revit.DB.XYZ = x
        For Each ItemElement As Autodesk.Revit.DB.Element In SelectedElements
            Dim MyLocation As Autodesk.Revit.DB.LocationPoint = TryCast(ItemElement.Location, Autodesk.Revit.DB.LocationPoint)
            If MyLocation Is Nothing Then
                Continue For
            End If
            Dim MyLocationPoint As Autodesk.Revit.DB.XYZ = New Autodesk.Revit.DB.XYZ(MyLocation.Point.X, MyLocation.Point.Y, MyLocation.Point.Z)
            Dim MyDirection As New Autodesk.Revit.DB.XYZ()
            Dim MyFaminst As Autodesk.Revit.DB.FamilyInstance = TryCast(ItemElement, Autodesk.Revit.DB.FamilyInstance)
            ' HandOrientation exists only on FamilyInstance, so other elements with a point
            ' location are skipped.
            If MyFaminst Is Nothing Then
                Continue For
            End If
            MyDirection = MyFaminst.HandOrientation
            ' Rotates the hand orientation 90 degrees counterclockwise about Z. Hand (1, 0, 0)
            ' gives a ray direction of (0, 1, 0), and hand (0, 1, 0) gives (-1, 0, 0).
            Dim MyNewDirection As Autodesk.Revit.DB.XYZ = New Autodesk.Revit.DB.XYZ(-MyDirection.Y, MyDirection.X, MyDirection.Z)
            RayDirection = MyNewDirection
            Dim LinkTransform As Autodesk.Revit.DB.XYZ = GetLinkTransformXYZ(doc)
            ' Same link shift as in MoveDirection, putting the point in the picked document's
            ' coordinates.
            MyLocationPoint = New Autodesk.Revit.DB.XYZ(MyLocationPoint.X - LinkTransform.X, MyLocationPoint.Y - LinkTransform.Y, MyLocationPoint.Z - LinkTransform.Z)
            ' The start point is moved back 0.04 against the first ray, toward the side the second
            ' ray covers. For example, point (10, 5, 3) with direction (0, 1, 0) gives (10, 4.96,
            ' 3). Both rays start from this point.
            Dim NewLocationPoint As Autodesk.Revit.DB.XYZ = New Autodesk.Revit.DB.XYZ(MyLocationPoint.X - (RayDirection.X * 0.04), MyLocationPoint.Y - (RayDirection.Y * 0.04), MyLocationPoint.Z)
            Dim mySearchResults As IList
            Try
                Dim refIntersector As New Autodesk.Revit.DB.ReferenceIntersector(view)
                ' Find returns every hit along the ray, not just the nearest, so hits on elements
                ' that are not walls can be filtered out below.
                mySearchResults = refIntersector.Find(NewLocationPoint, RayDirection)
            Catch ex As Exception
                MsgBox("There was an error accessing a valid 3D view.  If you continue to receive this error, contact support." & vbCrLf & "Error: " & ex.Message, MsgBoxStyle.ApplicationModal, "Raytrace Move")
                RayTransaction.RollBack()
                Exit Sub
            End Try
            ' Reverses the horizontal direction so the second ray covers the other side; in the
            ' example above, (0, 1, 0) becomes (0, -1, 0).
            Dim MyNewNewDirection As New Autodesk.Revit.DB.XYZ(-RayDirection.X, -RayDirection.Y, RayDirection.Z)
            RayDirection = MyNewNewDirection
            Try
                Dim refIntersector2 As New Autodesk.Revit.DB.ReferenceIntersector(view)
                Dim mySearchResults2 As IList = refIntersector2.Find(NewLocationPoint, RayDirection)
                For Each Item As Object In mySearchResults2
                    ' Hits from the second ray are appended to the first ray's list, so the scan
                    ' below sees both sides together.
                    mySearchResults.Add(Item)
                Next
            Catch ex As Exception
                MsgBox("There was an error accessing a valid 3D view.  If you continue to receive this error, contact support." & vbCrLf & "Error: " & ex.Message, MsgBoxStyle.ApplicationModal, "Raytrace Move")
                RayTransaction.RollBack()
                Exit Sub
            End Try
            ' With no hits from either ray, the element stays put.
            If mySearchResults.Count > 0 Then
                Dim firstResult As Autodesk.Revit.DB.ReferenceWithContext = TryCast(mySearchResults(0), Autodesk.Revit.DB.ReferenceWithContext)
                Dim firstReference As Autodesk.Revit.DB.Reference = firstResult.GetReference
                Dim TargetPoint As Autodesk.Revit.DB.XYZ = Nothing
                Dim firstDis As Double = 0
                Dim iEval As Integer = 0
                Dim myBestElement As Autodesk.Revit.DB.Element = Nothing
                ' Scans every hit from both rays and keeps the closest one that lies on a wall.
                For iEval = 0 To mySearchResults.Count - 1
                    Dim ResultEval As Autodesk.Revit.DB.ReferenceWithContext = TryCast(mySearchResults(iEval), Autodesk.Revit.DB.ReferenceWithContext)
                    Dim RefEval As Autodesk.Revit.DB.Reference = ResultEval.GetReference
                    ' Hits are resolved in the picked document, since its view produced them.
                    Dim ElemItem As Autodesk.Revit.DB.Element = doc.GetElement(RefEval.ElementId)
                    If ElemItem.Category.Id.Value = Autodesk.Revit.DB.BuiltInCategory.OST_Walls Then
                        Dim PointItem As Autodesk.Revit.DB.XYZ = RefEval.GlobalPoint
                        ' Hits without a global point cannot be measured and are passed over.
                        If PointItem Is Nothing Then
                            Continue For
                        End If
                        ' Distance in plan only, with Z ignored. For example, a hit at (13, 4, 9)
                        ' measured from (10, 4, 3) counts as 3.
                        Dim newDistance As Double = Math.Sqrt((NewLocationPoint.X - PointItem.X) * (NewLocationPoint.X - PointItem.X) + (NewLocationPoint.Y - PointItem.Y) * (NewLocationPoint.Y - PointItem.Y))
                        ' The first wall hit always sets firstDis; later hits replace it only when
                        ' they are closer and more than 0.01 away. For hits at 2.5, 0.005 and 1.2
                        ' in that order, 2.5 is taken first, 0.005 is rejected and 1.2 is kept.
                        If firstDis = 0 Or ((newDistance > 0.01) And (newDistance < firstDis)) Then
                            firstResult = TryCast(mySearchResults(iEval), Autodesk.Revit.DB.ReferenceWithContext)
                            firstReference = firstResult.GetReference
                            myBestElement = doc.GetElement(firstReference.ElementId)
                            TargetPoint = firstReference.GlobalPoint
                            firstDis = newDistance
                        End If
                    End If
                Next
                Dim HostElement As Autodesk.Revit.DB.Element = doc.GetElement(firstReference)
                ' TargetPoint stays Nothing when no hit belongs to a wall, and then the element is
                ' not moved.
                If TargetPoint IsNot Nothing Then
                    ' The vector is measured from the link-shifted point, so the move puts the
                    ' element's plan position at the hit plus the link origin. For example:
                    ' element at host (10, 4), link origin (100, 0), link-space point (-90, 4),
                    ' hit at (-90, 7); the move is (0, 3) and the element ends at host (10, 7).
                    Dim NewSlopeVector As New Autodesk.Revit.DB.XYZ(TargetPoint.X - MyLocationPoint.X, TargetPoint.Y - MyLocationPoint.Y, 0)
                    ItemElement.Location.Move(NewSlopeVector)
                End If
            End If
        Next


        RayTransaction.Commit()
        Me.Close()
        ' The summary also notes that elements in groups or with constraints are not moved, since
        ' Location.Move leaves them in place.
        MsgBox("Done moving elements.  Verify new element locations in a Floor plan view.  Note that model elements in groups or with constraints will not be moved by this tool." & vbCrLf & vbCrLf & "Used 3D view named '" & view.Name & "' for raytracing.  Create a new default 3D view in the geometry model if experiencing unexpected results.", MsgBoxStyle.ApplicationModal, "Raytrace Move")
    End Sub
#End Region
#Region "Host Simple Window"
    ''' <summary>
    ''' Copies windows and/or curtain panels from the picked document into the active one as new
    ''' instances of the window type named in the combo box. Each source element gives a point in
    ''' host coordinates, and two horizontal rays through that point find the nearest host wall. A
    ''' new instance is placed there, hosted by that wall, sized from the source's Height and Width,
    ''' and then moved vertically to the target height. All copies share one transaction.
    ''' </summary>
    Private Sub HostWindowClosestWall()
        Dim panels As Boolean = PanelCheckBox.Checked
        Dim windows As Boolean = WindowCheckBox.Checked
        ' Unlike the other routines, there is no null check here; a document is always preselected
        ' at startup when any is listed.
        Dim selectedProject As String = DocumentListBox.SelectedItem
        Dim doc As Autodesk.Revit.DB.Document = Nothing
        Dim view As Autodesk.Revit.DB.View3D = Nothing
        Dim GenTools As New GeneralTools
        Dim ResultsSet As Autodesk.Revit.DB.ElementSet
        Dim element As Autodesk.Revit.DB.Element
        Dim TargetPoint As Autodesk.Revit.DB.XYZ
        ' Find the selected project in the open documents
        For Each item As Autodesk.Revit.DB.Document In docs
            If Path.GetFileName(item.PathName) = selectedProject Then
                doc = item
                Dim linkElementCollection As ICollection(Of Autodesk.Revit.DB.Element)
                Dim linkElementCollector As New Autodesk.Revit.DB.FilteredElementCollector(doc)
                Dim CatFilter1 As New Autodesk.Revit.DB.ElementCategoryFilter(Autodesk.Revit.DB.BuiltInCategory.OST_Windows)
                Dim CatFilter2 As New Autodesk.Revit.DB.ElementCategoryFilter(Autodesk.Revit.DB.BuiltInCategory.OST_CurtainWallPanels)
                ' If both boxes are clear, the routine stops before anything is collected or
                ' started.
                If windows = False And panels = False Then
                    MsgBox("Select windows or panels to copy.", MsgBoxStyle.ApplicationModal, "Missing Selection")
                    Exit Sub
                End If
                ' When one box is clear, both filters are set to the other category, so the OR
                ' below reduces to a single category. For example, windows off and panels on gives
                ' Panels OR Panels.
                If windows = False Then
                    CatFilter1 = CatFilter2
                End If
                If panels = False Then
                    CatFilter2 = CatFilter1
                End If
                Dim SumCatFilter1 As Autodesk.Revit.DB.LogicalOrFilter = New Autodesk.Revit.DB.LogicalOrFilter(CatFilter1, CatFilter2)
                ' The True argument inverts the class filter, so types are excluded and only
                ' placed instances come back.
                Dim TypeFilter1 As New Autodesk.Revit.DB.ElementClassFilter(GetType(Autodesk.Revit.DB.ElementType), True)
                Dim SumFilter1 As Autodesk.Revit.DB.LogicalAndFilter = New Autodesk.Revit.DB.LogicalAndFilter(SumCatFilter1, TypeFilter1)
                linkElementCollection = linkElementCollector.WherePasses(SumFilter1).ToElements()
                ' Holds the source instances. It is only built when the list entry matches an open
                ' document.
                ResultsSet = New Autodesk.Revit.DB.ElementSet()
                ResultsSet.Clear()
                For Each SymbolItem As Autodesk.Revit.DB.Element In linkElementCollection
                    element = SymbolItem
                    ResultsSet.Insert(element)
                Next
                Exit For
            End If
        Next
        ' This message also appears when the checked categories have no placed instances in the
        ' picked document, panels included.
        If ResultsSet.IsEmpty Then
            MsgBox("No windows found in file.", MsgBoxStyle.ApplicationModal, "Window Check")
            Exit Sub
        End If
        Dim ElementCollection As ICollection(Of Autodesk.Revit.DB.Element)
        Dim ElementCollector1 As New Autodesk.Revit.DB.FilteredElementCollector(MyDoc)
        ' The 3D view is searched in the active document, not the picked one, because the rays
        ' here are cast against the host's walls. The view-choosing rules are the same as in the
        ' other routines.
        Dim FamCatFilter1 As New Autodesk.Revit.DB.ElementCategoryFilter(Autodesk.Revit.DB.BuiltInCategory.OST_Views)
        ElementCollection = ElementCollector1.WherePasses(FamCatFilter1).ToElements()
        For Each item As Autodesk.Revit.DB.Element In ElementCollection
            If TypeOf item Is Autodesk.Revit.DB.View3D Then
                If DirectCast(item, Autodesk.Revit.DB.View3D).IsTemplate Then
                Else
                    view = TryCast(item, Autodesk.Revit.DB.View3D)
                    If InStr(view.Name, "{3D") Then Exit For
                End If
            End If
        Next
        If view Is Nothing Then
            MsgBox("Unable to find a 3D view in the file " & MyDoc.PathName & ".  Create a default 3D view with '{3D' in the name with all elements visible and try again.", MsgBoxStyle.ApplicationModal, "Default 3D view missing")
            Me.Close()
            Exit Sub
        ElseIf InStr(view.Name, "{3D") < 1 Then
            MsgBox("Unable to find a default 3D view with '{3D' in the name in the file " & MyDoc.PathName & ".  Attempting to use view named '" & view.Name & "'.  If this tool doesn't work as expected, create a new default 3D view with all elements visible.", MsgBoxStyle.ApplicationModal, "Default 3D view missing")
        End If

        ' The transaction opens only after a view is found, so the early exits above have nothing
        ' to roll back.
        Dim RayTransaction As New Autodesk.Revit.DB.Transaction(MyDoc, "Copy Windows")
        RayTransaction.Start()
        Dim n As Autodesk.Revit.DB.XYZ = Autodesk.Revit.DB.XYZ.BasisZ
        Dim x As Autodesk.Revit.DB.XYZ = -Autodesk.Revit.DB.XYZ.BasisZ
        ' Start value only; it is replaced by each element's ray direction.
        Dim RayDirection As Autodesk.Revit.DB.XYZ = x

        'Collect the window types loaded in the current project.
        Dim ResultsSet2 As ICollection(Of Autodesk.Revit.DB.Element)
        ' The host's window types, which are matched against the combo box text.
        Dim HostWindowTypes As New Autodesk.Revit.DB.ElementSet
        HostWindowTypes.Clear()
        Dim ElementCollector2 As New Autodesk.Revit.DB.FilteredElementCollector(MyDoc)
        Dim FamCatFilter2 As New Autodesk.Revit.DB.ElementCategoryFilter(Autodesk.Revit.DB.BuiltInCategory.OST_Windows)
        Dim FamTypeFilter2 As New Autodesk.Revit.DB.ElementClassFilter(GetType(Autodesk.Revit.DB.ElementType))
        Dim LogFilter2 As Autodesk.Revit.DB.LogicalAndFilter = New Autodesk.Revit.DB.LogicalAndFilter(FamCatFilter2, FamTypeFilter2)
        ResultsSet2 = ElementCollector2.WherePasses(LogFilter2).ToElements()
        For Each SymbolItem As Autodesk.Revit.DB.Element In ResultsSet2
            If SymbolItem.Category.Id.Value = Autodesk.Revit.DB.BuiltInCategory.OST_Windows Then
                HostWindowTypes.Insert(SymbolItem)
            End If
        Next

        Dim FamTypeTemp As Autodesk.Revit.DB.FamilySymbol = Nothing
        Try
            For Each elem As Autodesk.Revit.DB.Element In HostWindowTypes
                element = elem
                Dim holdFamilyTemp As Autodesk.Revit.DB.FamilySymbol = TryCast(element, Autodesk.Revit.DB.FamilySymbol)
                If holdFamilyTemp Is Nothing Then
                    Continue For
                End If
                Dim parentFamilyName As String = ""
                Try
                    parentFamilyName = holdFamilyTemp.Family.Name & ": "
                Catch ex As Exception

                End Try
                ' Rebuilds the same "Family: Type" text used to fill the combo box, so a match is
                ' found only when the box text still equals one of those entries.
                If parentFamilyName & holdFamilyTemp.Name = WindowComboBox.Text Then
                    FamTypeTemp = holdFamilyTemp
                    Exit For
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        ' When no type matches, the transaction is rolled back and the form stays open so that
        ' another type can be chosen.
        If FamTypeTemp Is Nothing Then
            MsgBox("Cannot find window type listed in the text box.  Please select the name of a window type in the project.", MsgBoxStyle.ApplicationModal, "Window Type Missing")
            RayTransaction.RollBack()
        Else
            ProgressBar1.Visible = True
            ' One step per source element. Elements skipped with Continue For do not advance the
            ' bar, so it can stop short of full.
            ProgressBar1.Maximum = ResultsSet.Size
            ProgressBar1.Value = 0
            ' The loop runs on the UI thread, so Refresh is needed to redraw the bar between
            ' elements.
            Me.Refresh()
            For Each elem As Autodesk.Revit.DB.Element In ResultsSet
                element = elem
                'Instead of elemCenter... pull the middle point from Panels.
                Dim CenterFromPanels As Boolean = False
                ' Windows carry a point location; curtain panels do not and fall to the branch
                ' below.
                Dim MyLocation As Autodesk.Revit.DB.LocationPoint = TryCast(element.Location, Autodesk.Revit.DB.LocationPoint)
                Dim MyLocationPoint As Autodesk.Revit.DB.XYZ = Nothing
                If MyLocation IsNot Nothing Then
                    MyLocationPoint = New Autodesk.Revit.DB.XYZ(MyLocation.Point.X, MyLocation.Point.Y, MyLocation.Point.Z)
                Else
                    Try
                        ' The panel is read through its bounding box in the host's 3D view. If any
                        ' step throws, MyLocationPoint stays Nothing and the element is skipped.
                        Dim winParam As Autodesk.Revit.DB.Panel = TryCast(element, Autodesk.Revit.DB.Panel)
                        MyLocation = TryCast(winParam.Location, Autodesk.Revit.DB.LocationPoint)
                        'Scheduling element center is the bounding box center.
                        Dim bounds As Autodesk.Revit.DB.BoundingBoxXYZ = winParam.BoundingBox(view)
                        ' The centre of the box becomes the source point, and CenterFromPanels
                        ' records that its Z is a mid-height rather than a base height.
                        MyLocationPoint = New Autodesk.Revit.DB.XYZ((bounds.Max.X + bounds.Min.X) / 2, (bounds.Max.Y + bounds.Min.Y) / 2, (bounds.Max.Z + bounds.Min.Z) / 2)
                        CenterFromPanels = True
                    Catch ex As Exception

                    End Try
                End If
                If MyLocationPoint Is Nothing Then
                    Continue For
                End If
                Dim LinkTransform As Autodesk.Revit.DB.XYZ = GetLinkTransformXYZ(doc)
                ' Adding the link origin maps the source point into host coordinates, the opposite
                ' sign to the other routines, which map host points into the picked document. For
                ' example, a window at (5, 2, 3) in a link placed at (100, 0, 0) becomes (105, 2,
                ' 3).
                MyLocationPoint = New Autodesk.Revit.DB.XYZ(MyLocationPoint.X + LinkTransform.X, MyLocationPoint.Y + LinkTransform.Y, MyLocationPoint.Z + LinkTransform.Z)
                Dim MyDirection As New Autodesk.Revit.DB.XYZ()
                ' Panel derives from FamilyInstance in the Revit API, so both windows and panels
                ' pass this cast and supply a hand orientation.
                Dim MyFaminst As Autodesk.Revit.DB.FamilyInstance = TryCast(element, Autodesk.Revit.DB.FamilyInstance)
                If MyFaminst Is Nothing Then
                    Continue For
                End If
                MyDirection = MyFaminst.HandOrientation
                ' Same 90-degree counterclockwise rotation as in MoveClosestWall, making the ray
                ' square to the source element's hand orientation.
                Dim MyNewDirection As Autodesk.Revit.DB.XYZ = New Autodesk.Revit.DB.XYZ(-MyDirection.Y, MyDirection.X, MyDirection.Z)
                RayDirection = MyNewDirection
                Dim mySearchResults As IList
                Try
                    Dim refIntersector As New Autodesk.Revit.DB.ReferenceIntersector(view)
                    ' Here the ray starts at the source point itself, with no back-off.
                    mySearchResults = refIntersector.Find(MyLocationPoint, RayDirection)
                Catch ex As Exception
                    MsgBox("There was an error accessing a valid 3D view.  If you continue to receive this error, contact support." & vbCrLf & "Error: " & ex.Message, MsgBoxStyle.ApplicationModal, "Raytrace Move")
                    RayTransaction.RollBack()
                    Exit Sub
                End Try
                ' Second ray in the opposite plan direction. RayDirection keeps this reversed direction,
                ' and the face search below compares against it.
                Dim MyNewNewDirection As New Autodesk.Revit.DB.XYZ(-RayDirection.X, -RayDirection.Y, RayDirection.Z)
                RayDirection = MyNewNewDirection
                Try
                    Dim refIntersector2 As New Autodesk.Revit.DB.ReferenceIntersector(view)
                    Dim mySearchResults2 As IList = refIntersector2.Find(MyLocationPoint, RayDirection)
                    For Each Item As Object In mySearchResults2
                        ' Both rays' hits are merged into one list before the closest wall is
                        ' chosen.
                        mySearchResults.Add(Item)
                    Next
                Catch ex As Exception
                    MsgBox("There was an error accessing a valid 3D view.  If you continue to receive this error, contact support." & vbCrLf & "Error: " & ex.Message, MsgBoxStyle.ApplicationModal, "Raytrace Move")
                    RayTransaction.RollBack()
                    Exit Sub
                End Try
                If mySearchResults.Count > 0 Then
                    Dim firstResult As Autodesk.Revit.DB.ReferenceWithContext = TryCast(mySearchResults(0), Autodesk.Revit.DB.ReferenceWithContext)
                    Dim firstReference As Autodesk.Revit.DB.Reference = firstResult.GetReference
                    Dim firstDis As Double = 0
                    Dim iEval As Integer = 0
                    Dim myBestElement As Autodesk.Revit.DB.Element = Nothing
                    For iEval = 0 To mySearchResults.Count - 1
                        Dim ResultEval As Autodesk.Revit.DB.ReferenceWithContext = TryCast(mySearchResults(iEval), Autodesk.Revit.DB.ReferenceWithContext)
                        Dim RefEval As Autodesk.Revit.DB.Reference = ResultEval.GetReference
                        ' Hits are resolved in the active document, where the rays were cast.
                        Dim ElemItem As Autodesk.Revit.DB.Element = MyDoc.GetElement(RefEval.ElementId)
                        If ElemItem.Category.Id.Value = Autodesk.Revit.DB.BuiltInCategory.OST_Walls Then
                            Dim PointItem As Autodesk.Revit.DB.XYZ = RefEval.GlobalPoint
                            Dim newDistance As Double = Math.Sqrt((MyLocationPoint.X - PointItem.X) * (MyLocationPoint.X - PointItem.X) + (MyLocationPoint.Y - PointItem.Y) * (MyLocationPoint.Y - PointItem.Y))
                            ' Same rule as in MoveClosestWall: the first wall hit always counts,
                            ' and later hits must be closer and more than 0.01 away.
                            If firstDis = 0 Or ((newDistance > 0.01) And (newDistance < firstDis)) Then
                                firstResult = TryCast(mySearchResults(iEval), Autodesk.Revit.DB.ReferenceWithContext)
                                firstReference = firstResult.GetReference
                                myBestElement = MyDoc.GetElement(firstReference.ElementId)
                                ' TargetPoint is declared outside the loop, so it carries the last
                                ' value set when a later element's hits include no wall.
                                TargetPoint = firstReference.GlobalPoint
                                firstDis = newDistance
                            End If
                        End If
                    Next
                    If myBestElement Is Nothing Then
                        GoTo NextElement
                    End If
                    Dim HostElement As Autodesk.Revit.DB.Element = MyDoc.GetElement(firstReference)
                    Dim NewSlopeVector As New Autodesk.Revit.DB.XYZ(TargetPoint.X - MyLocationPoint.X, TargetPoint.Y - MyLocationPoint.Y, 0)
                    Dim HostFace As Autodesk.Revit.DB.PlanarFace = Nothing

                    Dim opt As Autodesk.Revit.DB.Options = MyDoc.Application.Create.NewGeometryOptions()
                    ' ComputeReferences is set so that the returned faces carry references.
                    opt.ComputeReferences = True
                    Dim geomElement As Autodesk.Revit.DB.GeometryElement = myBestElement.Geometry(opt)

                    ' Looks through the planar faces of the chosen wall's solids for the face
                    ' whose normal points, in plan, closest to RayDirection, which now holds the reversed
                    ' second-ray direction.
                    For Each geomObj As Autodesk.Revit.DB.GeometryObject In geomElement
                        Dim geomSolid As Autodesk.Revit.DB.Solid = TryCast(geomObj, Autodesk.Revit.DB.Solid)
                        If geomSolid Is Nothing Then
                            Continue For
                        Else
                            ' Reset for each solid and larger than any wrapped difference, which
                            ' is at most π, so the first acceptable face of each solid is always
                            ' taken.
                            Dim smallestAngle As Double = 10
                            For Each geomFace As Autodesk.Revit.DB.Face In geomSolid.Faces
                                If TypeOf geomFace Is Autodesk.Revit.DB.PlanarFace Then
                                    Dim PlanarFace1 As Autodesk.Revit.DB.PlanarFace = TryCast(geomFace, Autodesk.Revit.DB.PlanarFace)
                                    ' Plan angles come from Atan2 and their difference is wrapped
                                    ' into 0..π. A ray at 170 degrees against a normal at -170
                                    ' degrees differs by 340 degrees, which wraps to 20.
                                    Dim NewDiff As Double = Math.Abs(Math.Atan2(RayDirection.Y, RayDirection.X) - Math.Atan2(PlanarFace1.FaceNormal.Y, PlanarFace1.FaceNormal.X))
                                    If NewDiff > Math.PI Then
                                        NewDiff = Math.Abs(NewDiff - Math.PI * 2)
                                    End If
                                    ' Faces with a purely vertical normal are skipped, as are
                                    ' faces whose origin Z is exactly -1.
                                    If NewDiff < smallestAngle And Not (PlanarFace1.FaceNormal.X = 0 And PlanarFace1.FaceNormal.Y = 0) And Not (PlanarFace1.Origin.Z = -1) Then
                                        HostFace = PlanarFace1
                                        smallestAngle = NewDiff
                                    End If
                                End If
                            Next
                        End If
                    Next

                    ' The chosen normal turned 90 degrees clockwise about Z; a normal of (1, 0, 0)
                    ' gives (0, -1, 0).
                    Dim FaceNormal As New Autodesk.Revit.DB.XYZ(HostFace.FaceNormal.Y, -HostFace.FaceNormal.X, HostFace.FaceNormal.Z)
                    Dim NewReferencePoint As Autodesk.Revit.DB.XYZ = FaceNormal

                    Try
                        ' Height and Width come back as strings, and the comparisons below convert
                        ' them to numbers. A value under 0.25 skips the element.
                        Dim FormHeight As String = GenTools.GetParameterValuebyName(element, "Height", MyDoc, "Either")
                        If FormHeight < 0.25 Then
                            ' Jumping to NextElement still counts the element on the progress bar.
                            GoTo NextElement
                        End If
                        Dim FormWidth As String = GenTools.GetParameterValuebyName(element, "Width", MyDoc, "Either")
                        If FormWidth < 0.25 Then
                            GoTo NextElement
                        End If
                        If CenterFromPanels Then
                            ' For panels the point is lowered by half the height, moving it from
                            ' the box centre to the bottom of the opening. For example, a centre Z
                            ' of 12.0 with height 4 gives 10.0.
                            TargetPoint = New Autodesk.Revit.DB.XYZ(TargetPoint.X, TargetPoint.Y, TargetPoint.Z - FormHeight / 2)
                        End If
                        ' Placed at the wall hit point as an instance hosted by that wall.
                        Dim MyFaminstNew As Autodesk.Revit.DB.FamilyInstance = MyDoc.Create.NewFamilyInstance(TargetPoint, FamTypeTemp, myBestElement, Autodesk.Revit.DB.Structure.StructuralType.NonStructural)
                        Dim newElement As Autodesk.Revit.DB.Element = MyDoc.GetElement(MyFaminstNew.Id)
                        ' Copies the source size onto the new instance, passing the running
                        ' transaction and a "BottomLeft" option to GeneralTools.
                        GenTools.WriteElementParameters(newElement, "Instance", True, "Height", FormHeight, RayTransaction, MyDoc, "BottomLeft")
                        GenTools.WriteElementParameters(newElement, "Instance", True, "Width", FormWidth, RayTransaction, MyDoc, "BottomLeft")
                        'Adjust for fuzzy placment logic
                        Try
                            Dim countTemp As Integer = 0
                            Dim ElevTemp As Double
                            ' Moves the instance vertically by the remaining gap, at most five
                            ' times, until it is within 0.0001 of TargetPoint.Z. For example, a
                            ' target of 10.0 with the instance placed at 9.6 gives a first move of
                            ' +0.4, and the loop ends once the gap is small enough.
                            Do
                                Dim MyLocationUse1 As Autodesk.Revit.DB.LocationPoint = TryCast(MyFaminstNew.Location, Autodesk.Revit.DB.LocationPoint)
                                ElevTemp = TargetPoint.Z - MyLocationUse1.Point.Z
                                Dim MoveWin As New Autodesk.Revit.DB.XYZ(0, 0, ElevTemp)
                                Autodesk.Revit.DB.ElementTransformUtils.MoveElement(MyDoc, MyFaminstNew.Id, MoveWin)
                                countTemp += 1
                                MyLocationUse1 = TryCast(MyFaminstNew.Location, Autodesk.Revit.DB.LocationPoint)
                                ElevTemp = TargetPoint.Z - MyLocationUse1.Point.Z
                            Loop While countTemp < 5 And Math.Abs(ElevTemp) > 0.0001
                        Catch ex As Exception

                        End Try
                    Catch ex As Exception
                        ' Errors while reading sizes or placing an instance are shown for that
                        ' element, and the loop goes on, so the other copies still commit.
                        MsgBox(ex.Message, MsgBoxStyle.ApplicationModal)
                    End Try
                End If
NextElement:
                'Add to progress bar
                ProgressBar1.Value = ProgressBar1.Value + 1
                Me.Refresh()

            Next


            ' All copies commit together.
            RayTransaction.Commit()
            Me.Close()
            MsgBox("Done copying elements.  Verify new element locations in a Floor plan View." & vbCrLf & vbCrLf & "Used 3D view named '" & view.Name & "' for raytracing.", MsgBoxStyle.ApplicationModal, "Window copy")
        End If

    End Sub
    ''' <summary>
    ''' Returns the centroid of the first triangle in the face's triangulation: the three vertices
    ''' are summed, scaled by one third, and the loop exits. For vertices (0, 0, 0), (3, 0, 0) and
    ''' (0, 3, 0) it returns (1, 1, 0). A face with no triangles returns the origin.
    ''' </summary>
    Private Function GetPointOnFace(face As Autodesk.Revit.DB.PlanarFace) As Autodesk.Revit.DB.XYZ
        Dim sum As New Autodesk.Revit.DB.XYZ(0, 0, 0)
        Dim mesh As Autodesk.Revit.DB.Mesh = face.Triangulate()
        For i As Integer = 0 To mesh.NumTriangles - 1
            Dim triangle As Autodesk.Revit.DB.MeshTriangle = mesh.Triangle(i)
            sum += triangle.Vertex(0)
            sum += triangle.Vertex(1)
            sum += triangle.Vertex(2)
            sum *= 0.333333333333333
            Exit For
        Next
        Return sum
    End Function
    ''' <summary>
    ''' Closes without making changes, since transactions are started only by the routines the OK
    ''' handler runs.
    ''' </summary>
    Private Sub CancelButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub
    Private Sub exampeFaceHost()


    End Sub
#End Region
#Region "Host Closest Wall"
    ''' <summary>
    ''' For each selected family instance, places a new instance of the same type on the nearest
    ''' wall of the picked document, found by the same two-ray search. A wall face in the active
    ''' document is used directly as the host. In another document, a temporary reference plane
    ''' through the hit point serves as the host and is deleted once the instance exists.
    ''' </summary>
    Private Sub HostClosestWall()
        If DocumentListBox.SelectedItem Is Nothing Then
            MsgBox("Please select a document first.", MsgBoxStyle.ApplicationModal)
            Exit Sub
        End If
        Dim selectedProject As String
        selectedProject = DocumentListBox.SelectedItem
        Dim doc As Autodesk.Revit.DB.Document = Nothing
        Dim view As Autodesk.Revit.DB.View3D = Nothing
        ' Find the selected project in the open documents
        For Each item As Autodesk.Revit.DB.Document In docs
            If Path.GetFileName(item.PathName) = selectedProject Then
                doc = item
                ' Create a filtered element collector to retrieve all elements of Views category
                Dim collector As New Autodesk.Revit.DB.FilteredElementCollector(item)
                Dim filterViews As New Autodesk.Revit.DB.ElementCategoryFilter(Autodesk.Revit.DB.BuiltInCategory.OST_Views)
                Dim Elements As ICollection(Of Autodesk.Revit.DB.Element) = collector.WherePasses(filterViews).ToElements()
                For Each viewItem As Autodesk.Revit.DB.Element In Elements
                    If TypeOf viewItem Is Autodesk.Revit.DB.View3D Then
                        If DirectCast(viewItem, Autodesk.Revit.DB.View3D).IsTemplate Then
                        Else
                            view = TryCast(viewItem, Autodesk.Revit.DB.View3D)
                            If InStr(view.Name, "{3D") Then Exit For
                        End If
                    End If
                Next
                If view Is Nothing Then
                    MsgBox("Unable to find a 3D view in the file " & item.PathName & ".  Create a default 3D view with '{3D' in the name with all elements visible and try again.", MsgBoxStyle.ApplicationModal, "Default 3D view missing")
                    Me.Close()
                    Exit Sub
                ElseIf InStr(view.Name, "{3D") < 1 Then
                    MsgBox("Unable to find a default 3D view with '{3D' in the name in the file " & item.PathName & ".  Attempting to use view named '" & view.Name & "'.  If this tool doesn't work as expected, create a new default 3D view with all elements visible.", MsgBoxStyle.ApplicationModal, "Default 3D view missing")
                End If
                Exit For
            End If
        Next
        Dim RayTransaction As New Autodesk.Revit.DB.Transaction(MyDoc, "Host to Closest")
        RayTransaction.Start()
        Dim n As Autodesk.Revit.DB.XYZ = Autodesk.Revit.DB.XYZ.BasisZ
        Dim x As Autodesk.Revit.DB.XYZ = -Autodesk.Revit.DB.XYZ.BasisZ
        Dim RayDirection As Autodesk.Revit.DB.XYZ = x
        Dim TargetPoint As Autodesk.Revit.DB.XYZ
        For Each ItemElement As Autodesk.Revit.DB.Element In SelectedElements
            Dim MyLocation As Autodesk.Revit.DB.LocationPoint = TryCast(ItemElement.Location, Autodesk.Revit.DB.LocationPoint)
            If MyLocation Is Nothing Then
                Continue For
            End If
            ' No link offset is applied here; the rays start at the element's point exactly as
            ' given in the active document.
            Dim MyLocationPoint As Autodesk.Revit.DB.XYZ = New Autodesk.Revit.DB.XYZ(MyLocation.Point.X, MyLocation.Point.Y, MyLocation.Point.Z)
            Dim MyDirection As New Autodesk.Revit.DB.XYZ()
            Dim MyFaminst As Autodesk.Revit.DB.FamilyInstance = TryCast(ItemElement, Autodesk.Revit.DB.FamilyInstance)
            If MyFaminst Is Nothing Then
                Continue For
            End If
            MyDirection = MyFaminst.HandOrientation
            Dim MyNewDirection As Autodesk.Revit.DB.XYZ = New Autodesk.Revit.DB.XYZ(-MyDirection.Y, MyDirection.X, MyDirection.Z)
            RayDirection = MyNewDirection
            Dim mySearchResults As IList
            Try
                Dim refIntersector As New Autodesk.Revit.DB.ReferenceIntersector(view)
                mySearchResults = refIntersector.Find(MyLocationPoint, RayDirection)
            Catch ex As Exception
                MsgBox("There was an error accessing a valid 3D view.  If you continue to receive this error, contact support." & vbCrLf & "Error: " & ex.Message, MsgBoxStyle.ApplicationModal, "Raytrace Move")
                RayTransaction.RollBack()
                Exit Sub
            End Try
            Dim MyNewNewDirection As New Autodesk.Revit.DB.XYZ(-RayDirection.X, -RayDirection.Y, RayDirection.Z)
            RayDirection = MyNewNewDirection
            Try
                Dim refIntersector2 As New Autodesk.Revit.DB.ReferenceIntersector(view)
                Dim mySearchResults2 As IList = refIntersector2.Find(MyLocationPoint, RayDirection)
                For Each Item As Object In mySearchResults2
                    mySearchResults.Add(Item)
                Next
            Catch ex As Exception
                MsgBox("There was an error accessing a valid 3D view.  If you continue to receive this error, contact support." & vbCrLf & "Error: " & ex.Message, MsgBoxStyle.ApplicationModal, "Raytrace Move")
                RayTransaction.RollBack()
                Exit Sub
            End Try
            If mySearchResults.Count > 0 Then
                Dim firstResult As Autodesk.Revit.DB.ReferenceWithContext = TryCast(mySearchResults(0), Autodesk.Revit.DB.ReferenceWithContext)
                Dim firstReference As Autodesk.Revit.DB.Reference = firstResult.GetReference
                Dim firstDis As Double = 0
                Dim iEval As Integer = 0
                Dim myBestElement As Autodesk.Revit.DB.Element = Nothing
                For iEval = 0 To mySearchResults.Count - 1
                    Dim ResultEval As Autodesk.Revit.DB.ReferenceWithContext = TryCast(mySearchResults(iEval), Autodesk.Revit.DB.ReferenceWithContext)
                    Dim RefEval As Autodesk.Revit.DB.Reference = ResultEval.GetReference
                    ' Hits are resolved in the picked document, whose 3D view cast the rays.
                    Dim ElemItem As Autodesk.Revit.DB.Element = doc.GetElement(RefEval.ElementId)
                    If ElemItem.Category.Id.Value = Autodesk.Revit.DB.BuiltInCategory.OST_Walls Then
                        Dim PointItem As Autodesk.Revit.DB.XYZ = RefEval.GlobalPoint
                        Dim newDistance As Double = Math.Sqrt((MyLocationPoint.X - PointItem.X) * (MyLocationPoint.X - PointItem.X) + (MyLocationPoint.Y - PointItem.Y) * (MyLocationPoint.Y - PointItem.Y))
                        If firstDis = 0 Or ((newDistance > 0.01) And (newDistance < firstDis)) Then
                            firstResult = TryCast(mySearchResults(iEval), Autodesk.Revit.DB.ReferenceWithContext)
                            firstReference = firstResult.GetReference
                            myBestElement = doc.GetElement(firstReference.ElementId)
                            TargetPoint = firstReference.GlobalPoint
                            firstDis = newDistance
                        End If
                    End If
                Next
                Dim HostElement As Autodesk.Revit.DB.Element = doc.GetElement(firstReference)
                Dim NewSlopeVector As New Autodesk.Revit.DB.XYZ(TargetPoint.X - MyLocationPoint.X, TargetPoint.Y - MyLocationPoint.Y, 0)
                Dim HostFace As Autodesk.Revit.DB.PlanarFace = Nothing

                Dim opt As Autodesk.Revit.DB.Options = MyDoc.Application.Create.NewGeometryOptions()
                opt.ComputeReferences = True
                Dim geomElement As Autodesk.Revit.DB.GeometryElement = myBestElement.Geometry(opt)
                ' A wall with no geometry under these options is reported, and no instance is made
                ' for that element.
                If geomElement Is Nothing Then
                    MsgBox("Unable to find geometry to analyze for current element:" & ItemElement.Name, MsgBoxStyle.ApplicationModal, "Geometry Missing")
                Else
                    For Each geomObj As Autodesk.Revit.DB.GeometryObject In geomElement
                        Dim geomSolid As Autodesk.Revit.DB.Solid = TryCast(geomObj, Autodesk.Revit.DB.Solid)
                        If geomSolid Is Nothing Then
                            Continue For
                        Else
                            Dim smallestAngle As Double = 10
                            For Each geomFace As Autodesk.Revit.DB.Face In geomSolid.Faces
                                If TypeOf geomFace Is Autodesk.Revit.DB.PlanarFace Then
                                    Dim PlanarFace1 As Autodesk.Revit.DB.PlanarFace = TryCast(geomFace, Autodesk.Revit.DB.PlanarFace)
                                    Dim NewDiff As Double = Math.Abs(Math.Atan2(RayDirection.Y, RayDirection.X) - Math.Atan2(PlanarFace1.FaceNormal.Y, PlanarFace1.FaceNormal.X))
                                    If NewDiff > Math.PI Then
                                        NewDiff = Math.Abs(NewDiff - Math.PI * 2)
                                    End If
                                    If NewDiff < smallestAngle And Not (PlanarFace1.FaceNormal.X = 0 And PlanarFace1.FaceNormal.Y = 0) And Not (PlanarFace1.Origin.Z = -1) Then
                                        HostFace = PlanarFace1
                                        smallestAngle = NewDiff
                                    End If
                                End If
                            Next
                        End If
                    Next

                    ' The face normal turned 90 degrees counterclockwise, so (1, 0, 0) gives (0,
                    ' 1, 0). This direction lies along the face and is passed as the new
                    ' instance's reference direction.
                    Dim FaceNormal As New Autodesk.Revit.DB.XYZ(-HostFace.FaceNormal.Y, HostFace.FaceNormal.X, HostFace.FaceNormal.Z)
                    Dim NewReferencePoint As Autodesk.Revit.DB.XYZ = FaceNormal

                    Try
                        Dim MyFaminstNew As Autodesk.Revit.DB.FamilyInstance
                        ' A matching path means the wall hit is in the active document, so its
                        ' face reference can host the instance directly.
                        If MyDoc.PathName = doc.PathName Then
                            MyFaminstNew = MyDoc.Create.NewFamilyInstance(firstReference, TargetPoint, NewReferencePoint, MyFaminst.Symbol)
                        Else
                            ' The plane runs from the hit point to the hit point plus the
                            ' along-face direction, with BasisZ as the cut vector, in the active
                            ' view.
                            Dim ReferencePoint As Autodesk.Revit.DB.XYZ = TargetPoint + NewReferencePoint
                            Dim RefPointVector As Autodesk.Revit.DB.XYZ = Autodesk.Revit.DB.XYZ.BasisZ
                            Dim FoundRef As Autodesk.Revit.DB.ReferencePlane = MyDoc.Create.NewReferencePlane(TargetPoint, ReferencePoint, RefPointVector, MyDoc.ActiveView)
                            MyFaminstNew = MyDoc.Create.NewFamilyInstance(FoundRef.GetReference, TargetPoint, NewReferencePoint, MyFaminst.Symbol)
                            ' The plane is needed only while the instance is created, so it is
                            ' removed within the same transaction.
                            MyDoc.Delete(FoundRef.Id)
                        End If
                    Catch ex As Exception
                        ' An error is reported for that element only, and the loop continues with
                        ' the next one.
                        MsgBox(ex.Message)
                    End Try
                End If
            End If
        Next
        RayTransaction.Commit()
        Me.Close()
        MsgBox("Done creating elements.  Verify new element locations in a Floor plan View." & vbCrLf & vbCrLf & "Used 3D view named '" & view.Name & "' for raytracing.", MsgBoxStyle.ApplicationModal, "Raytrace Move")
    End Sub
#End Region
#Region "Additional Functions"
    ''' <summary>
    ''' Returns the origin of the first link instance in the active document whose linked file path
    ''' is contained in MyLink's path name, or (0, 0, 0) when no instance matches.
    ''' </summary>
    Private Function GetLinkTransformXYZ(ByVal MyLink As Autodesk.Revit.DB.Document) As Autodesk.Revit.DB.XYZ
        'First - Pull link instance transform and apply.
        Dim PointTransformNew As New Autodesk.Revit.DB.XYZ(0.0, 0.0, 0.0)
        Dim ElementCollection As ICollection(Of Autodesk.Revit.DB.Element)
        Dim ElementCollector1 As New Autodesk.Revit.DB.FilteredElementCollector(MyDoc)
        Dim FamCatFilter1 As New Autodesk.Revit.DB.ElementCategoryFilter(Autodesk.Revit.DB.BuiltInCategory.OST_RvtLinks)
        ElementCollection = ElementCollector1.WherePasses(FamCatFilter1).ToElements()
        For Each item As Autodesk.Revit.DB.Element In ElementCollection
            ' The links category also holds link types; the TryCast to Instance keeps only placed
            ' instances.
            Dim RevitLinkInstance As Autodesk.Revit.DB.Instance = TryCast(item, Autodesk.Revit.DB.Instance)
            If RevitLinkInstance IsNot Nothing Then
                Dim instType As Autodesk.Revit.DB.Element = MyDoc.GetElement(RevitLinkInstance.GetTypeId)
                Dim pathName1 As String = ""
                ' Scans every external reference of the active document for the one that is this
                ' instance's type, and reads its absolute path in user-visible form.
                For Each ExRefId As Autodesk.Revit.DB.ElementId In Autodesk.Revit.DB.ExternalFileUtils.GetAllExternalFileReferences(MyDoc)
                    If ExRefId = instType.Id Then
                        Dim refEl As Autodesk.Revit.DB.Element = MyDoc.GetElement(ExRefId)
                        Dim extFileRef As Autodesk.Revit.DB.ExternalFileReference = Autodesk.Revit.DB.ExternalFileUtils.GetExternalFileReference(MyDoc, ExRefId)
                        Dim refType As Autodesk.Revit.DB.ExternalFileReferenceType = extFileRef.ExternalFileReferenceType
                        Dim modPath As Autodesk.Revit.DB.ModelPath = extFileRef.GetAbsolutePath()
                        Dim userVisiblePath1 As String = Autodesk.Revit.DB.ModelPathUtils.ConvertModelPathToUserVisiblePath(modPath)
                        pathName1 = userVisiblePath1
                    End If
                Next
                ' This is a substring test, not equality: the link's full path name only has to
                ' contain pathName1.
                If MyLink.PathName.Contains(pathName1) Then
                    ' Only the origin of the transform is returned; its rotation is not passed on
                    ' to the callers.
                    Dim LinkTransform As Autodesk.Revit.DB.Transform = RevitLinkInstance.GetTransform()
                    PointTransformNew = New Autodesk.Revit.DB.XYZ(LinkTransform.Origin.X, LinkTransform.Origin.Y, LinkTransform.Origin.Z)
                    ' When a link is placed more than once, the first matching instance wins.
                    Exit For
                End If
            End If
        Next
        Return PointTransformNew
    End Function
    Private Function GetLinkInstanceForDocument(ByVal MyLink As Autodesk.Revit.DB.Document) As Autodesk.Revit.DB.RevitLinkInstance
        Dim LinkCollector As New Autodesk.Revit.DB.FilteredElementCollector(MyDoc)
        For Each LinkItem As Autodesk.Revit.DB.Element In LinkCollector.OfClass(GetType(Autodesk.Revit.DB.RevitLinkInstance)).ToElements()
            Dim LinkInst As Autodesk.Revit.DB.RevitLinkInstance = TryCast(LinkItem, Autodesk.Revit.DB.RevitLinkInstance)
            If LinkInst IsNot Nothing AndAlso LinkInst.GetLinkDocument() IsNot Nothing AndAlso LinkInst.GetLinkDocument().Equals(MyLink) Then
                Return LinkInst
            End If
        Next
        Return Nothing
    End Function
#End Region

End Class
