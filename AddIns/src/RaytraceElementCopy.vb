Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.IO
''' <summary>
''' Dialog that drives four actions from one form: the MoveOptions string passed to the constructor
''' decides which one the OK button runs. The action is window and panel copying, room tagging,
''' snapping to the closest wall, or, for any other string, dropping elements straight down. The
''' user's selection is captured once at startup. The document list holds file names only, so every
''' action finds its source document again by comparing Path.GetFileName against the chosen item.
''' </summary>
Public Class RaytraceElementCopy
    Dim MyApp As UIApplication
    Dim MyUIDoc As UIDocument
    Dim MyDoc As Document
    ''' <summary>
    ''' Filled in RunStartupTasks from Application.Documents. Every later lookup of the chosen
    ''' document walks this same set, so the list box and the lookups stay consistent.
    ''' </summary>
    Dim docs As DocumentSet
    ''' <summary>
    ''' Snapshot of the host selection taken when the dialog opens. MoveDown and MoveClosestWall
    ''' move exactly these elements, even if the selection in Revit changes while the dialog is
    ''' open.
    ''' </summary>
    Dim SelectedElements As ElementSet
    ''' <summary>
    ''' Compared as an exact string: "RaytraceCopyWindows", "MoveClosestWall" and "RoomTag" select
    ''' their actions, and any other value, including an empty one, falls through to MoveDown.
    ''' </summary>
    Dim MoveOptions As String
    ''' <summary>
    ''' True only while HostWindowClosestWall has its transaction open. CancelButton_Click reads it
    ''' to decide between closing the form and asking the running loop to stop.
    ''' </summary>
    Dim ProcessStarted As Boolean
    ''' <summary>
    ''' Set by CancelButton_Click and polled inside the placement loop after each DoEvents call. It
    ''' is reset to False at the start of every HostWindowClosestWall run, so an earlier cancel does
    ''' not abort a new run.
    ''' </summary>
    Dim ProcessCancelled As Boolean
    ''' <summary>
    ''' Reads the active document before InitializeComponent. That is still safe, because only
    ''' RunStartupTasks touches controls and it runs after the controls exist.
    ''' </summary>
    Public Sub New(ByVal ReceivedApp As UIApplication, ByVal ReceivedMoveOptions As String)
        'This New Sub is only used for debugging.
        MyApp = ReceivedApp
        MyUIDoc = MyApp.ActiveUIDocument
        MyDoc = MyApp.ActiveUIDocument.Document
        InitializeComponent()
        RunStartupTasks(ReceivedMoveOptions)
    End Sub

    ''' <summary>
    ''' Both constructors must call InitializeComponent before RunStartupTasks, since startup writes
    ''' to labels, combo boxes and the document list box.
    ''' </summary>
    Public Sub New(ByVal ReceivedRevitData As ExternalCommandData, ByVal ReceivedMoveOptions As String)
        ' This is the New Sub that Revit will use when calling this form.  There is
        ' code in ExternalCommand that refers to this module.

        InitializeComponent()
        MyApp = ReceivedRevitData.Application
        MyUIDoc = MyApp.ActiveUIDocument
        MyDoc = MyApp.ActiveUIDocument.Document
        RunStartupTasks(ReceivedMoveOptions)
    End Sub

    ''' <summary>
    ''' Prepares the dialog for the chosen mode. It captures the selection and, in window mode,
    ''' shows the hidden window controls and fills the host window-type combo box. It then lists the
    ''' open documents and preselects the first one, which triggers RefreshListBoxes through the
    ''' SelectedIndexChanged handler.
    ''' </summary>
    Private Sub RunStartupTasks(ReceivedMoveOptions As String)

        MoveOptions = ReceivedMoveOptions

        Dim CurrentView As Autodesk.Revit.DB.View
        CurrentView = MyDoc.ActiveView

        Dim SelectedIDs As ICollection(Of ElementId)
        ' GetElementIds returns ids in the host document, so each id is resolved with
        ' MyDoc.GetElement before it is stored in the set.
        SelectedIDs = MyUIDoc.Selection.GetElementIds()
        SelectedElements = New ElementSet
        For Each MyID As ElementId In SelectedIDs
            SelectedElements.Insert(MyDoc.GetElement(MyID))
        Next

        'Create a filtered element collector and filters for the window types to list.
        If MoveOptions = "RaytraceCopyWindows" Then
            ' The designer hides these four controls. Only window mode makes them visible, so the
            ' other modes show just the document list and the source-type lists.
            Me.Text = "Ray Cast Window Copy"
            Label1.Text = "Select link with Elements to copy:"
            WindowLabel.Visible = True
            WindowComboBox.Visible = True
            WindowCheckBox.Visible = True
            PanelCheckBox.Visible = True

            WindowComboBox.Items.Clear()


            Dim ListOfWindowTypes As ICollection(Of Element)
            ' Category filter AND ElementClassFilter(ElementType) keeps window types, not placed
            ' windows, from the host model. These types are the candidates for the new windows
            ' that HostWindowClosestWall creates.
            Dim collector As New Autodesk.Revit.DB.FilteredElementCollector(MyDoc)
            Dim GZFilter As New Autodesk.Revit.DB.ElementCategoryFilter(BuiltInCategory.OST_Windows)
            Dim ClassFilter As New Autodesk.Revit.DB.ElementClassFilter(GetType(ElementType))
            Dim Filter1 As New Autodesk.Revit.DB.LogicalAndFilter(GZFilter, ClassFilter)
            ListOfWindowTypes = collector.WherePasses(Filter1).ToElements()

            Dim MyWindowTypeList() As String
            Dim i As Integer = 0
            'Add list of elements to listbox.
            For Each MyElement As Autodesk.Revit.DB.Element In ListOfWindowTypes
                ' in Revit versions this kludge does help increase stability.
                If MyElement.Category.Id.Value = BuiltInCategory.OST_Windows Then
                    ' Only FamilySymbol types are listed. Any other ElementType in the window
                    ' category is skipped, so it can never be matched later by name.
                    Dim ThisWindowType As FamilySymbol
                    ThisWindowType = TryCast(MyElement, FamilySymbol)
                    If ThisWindowType Is Nothing Then Continue For
                    Dim FamName As String = ""
                    ' If the family name cannot be read, the prefix stays empty and the entry is
                    ' just the type name. The later match in HostWindowClosestWall builds names
                    ' the same way, so both sides stay in step.
                    Try
                        FamName = ThisWindowType.Family.Name & ": "
                    Catch ex As System.Exception
                    End Try

                    ' The array grows by one slot per accepted type. It stays Nothing when no type
                    ' qualifies, and that is the empty test used just below. Example: three
                    ' qualifying types give indices 0, 1 and 2.
                    ReDim Preserve MyWindowTypeList(i)
                    MyWindowTypeList(i) = FamName & MyElement.Name
                    i = i + 1
                End If
            Next

            If MyWindowTypeList Is Nothing Then
                ' The message is informational only: startup continues, the combo box stays empty,
                ' and HostWindowClosestWall later reports that no matching type was found.
                MsgBox("There are no Windows loaded in the project.  Please load a window into the project before running this tool.", vbApplicationModal, "Missing Windows")
            Else
                WindowComboBox.Items.AddRange(MyWindowTypeList)
                'Select the default item in the combobox 
                Dim MySelectedIndex As Integer
                ' IndexOf needs an exact "Family: Type" match with this text. When that type is
                ' not loaded, the first entry added is chosen instead, so the combo box always has
                ' a selection whenever it has items.
                MySelectedIndex = WindowComboBox.Items.IndexOf("Window Energy Modeling - Instance: Exterior - Vision")
                If -1 <> MySelectedIndex Then
                    WindowComboBox.SelectedIndex = MySelectedIndex
                Else
                    WindowComboBox.SelectedIndex = 0
                End If
            End If
        End If

        ' Every document open in the Revit session is offered, which includes loaded link
        ' documents as well as the active model.
        docs = MyApp.Application.Documents
        DocumentListBox.Items.Clear()
        For Each doc As Document In docs
            If MoveOptions = "RaytraceCopyWindows" Then
                ' In window mode the host is left out by comparing full paths, because copying
                ' windows from the host into itself has no source link. The other modes may pick
                ' the host itself.
                If doc.PathName <> MyDoc.PathName Then
                    DocumentListBox.Items.Add(Path.GetFileName(doc.PathName))
                End If
            Else
                ' Only the file name is shown. Two open documents with the same file name in
                ' different folders therefore look identical, and the lookups later take whichever
                ' matches first or last in the loop.
                DocumentListBox.Items.Add(Path.GetFileName(doc.PathName))
            End If
        Next
        'Set the default item in the listbox 
        If DocumentListBox.Items.Count > 0 Then
            ' Setting SelectedIndex raises SelectedIndexChanged, so the source-type lists are
            ' filled for the first document before the dialog is shown.
            DocumentListBox.SelectedIndex = 0
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds both source-type lists from the chosen document and preselects every entry.
    ''' HostWindowClosestWall then copies all types unless the user deselects some.
    ''' </summary>
    Private Sub RefreshListBoxes()
        If DocumentListBox.SelectedItem Is Nothing Then
            MsgBox("Please select a document first.")
            Exit Sub
        End If
        ' The item is the file name added in RunStartupTasks, and it is compared below against
        ' Path.GetFileName of each open document.
        Dim docname As String = DocumentListBox.SelectedItem

        ' Clear list box.
        Dim MyDocument As Autodesk.Revit.DB.Document = Nothing
        For Each doc As Document In docs
            ' This loop has no Exit For, so if several open documents share the file name each one
            ' clears and refills the lists, and the last match decides what is shown.
            If Path.GetFileName(doc.PathName) = docname Then
                MyDocument = doc
                WindowTypeListBox.Items.Clear()
                'Create a filtered element collector and filters for the window types to list.


                Dim ListOfWindowTypes As ICollection(Of Element)
                Dim collector As New Autodesk.Revit.DB.FilteredElementCollector(MyDocument)
                Dim GZFilter As New Autodesk.Revit.DB.ElementCategoryFilter(BuiltInCategory.OST_Windows)
                Dim ClassFilter As New Autodesk.Revit.DB.ElementClassFilter(GetType(ElementType))
                Dim Filter1 As New Autodesk.Revit.DB.LogicalAndFilter(GZFilter, ClassFilter)
                ' Window types of the chosen document, filtered the same way as the host list in
                ' RunStartupTasks so that the "Family: Type" strings are built the same way.
                ListOfWindowTypes = collector.WherePasses(Filter1).ToElements()

                Dim MyWindowTypeList() As String
                Dim i As Integer = 0
                'Add list of elements to listbox.
                For Each MyElement As Autodesk.Revit.DB.Element In ListOfWindowTypes
                    ' in Revit versions this kludge does help increase stability.
                    If MyElement.Category.Id.Value = BuiltInCategory.OST_Windows Then
                        Dim ThisWindowType As FamilySymbol
                        ThisWindowType = TryCast(MyElement, FamilySymbol)
                        If ThisWindowType Is Nothing Then Continue For
                        Dim FamName As String = ""
                        Try
                            FamName = ThisWindowType.Family.Name & ": "
                        Catch ex As System.Exception
                        End Try

                        ReDim Preserve MyWindowTypeList(i)
                        MyWindowTypeList(i) = FamName & MyElement.Name
                        i = i + 1
                    End If
                Next

                ' An empty result leaves the cleared list box empty, and no element of that
                ' category will pass the name check in HostWindowClosestWall.
                If MyWindowTypeList Is Nothing Then
                Else
                    WindowTypeListBox.Items.AddRange(MyWindowTypeList)
                    ' MultiExtended selection lets every item be selected at once. Selecting all
                    ' of them means, by default, every window type in the link is copied.
                    WindowTypeListBox.SelectedIndex = 0
                    For x As Integer = 0 To WindowTypeListBox.Items.Count - 1
                        WindowTypeListBox.SetSelected(x, True)
                    Next
                End If

                CurtainPanelListBox.Items.Clear()
                'Create a filtered element collector and filters for the curtain panel types to list.


                Dim ListOfCurtainPanels As ICollection(Of Element)
                'Revit does not filter curtain panels very well when using the class or exclusion filter.
                ' The category filter followed by manually putting the system families into a list 
                ' is better.
                Dim collector2 As New Autodesk.Revit.DB.FilteredElementCollector(MyDocument)
                Dim GZFilter2 As New Autodesk.Revit.DB.ElementCategoryFilter(BuiltInCategory.OST_CurtainWallPanels)
                Dim ClassFilter2 As New Autodesk.Revit.DB.ElementClassFilter(GetType(PanelType))
                Dim Filter3 As New Autodesk.Revit.DB.LogicalAndFilter(GZFilter2, ClassFilter2)
                ' Curtain panel types are gathered with the category filter plus
                ' WhereElementIsElementType. The class test happens afterwards, one element at a
                ' time, through the FamilySymbol cast.
                ListOfCurtainPanels = collector2.WherePasses(GZFilter2).WhereElementIsElementType.ToElements()

                Dim MyCurtainPanelList() As String
                i = 0
                'Add list of elements to listbox.
                For Each MyElement As Autodesk.Revit.DB.Element In ListOfCurtainPanels
                    If MyElement.Category.Id.Value = BuiltInCategory.OST_CurtainWallPanels Then
                        Dim ThisCurtainPanel As FamilySymbol
                        ThisCurtainPanel = TryCast(MyElement, FamilySymbol)
                        ' Panel types that are not FamilySymbols never enter the list, so panels
                        ' of those types are never chosen for copying.
                        If ThisCurtainPanel Is Nothing Then Continue For
                        Dim FamName As String = ""
                        Try
                            FamName = ThisCurtainPanel.Family.Name & ": "
                        Catch ex As System.Exception
                        End Try

                        ReDim Preserve MyCurtainPanelList(i)
                        MyCurtainPanelList(i) = FamName & MyElement.Name
                        i = i + 1
                    End If
                Next

                If MyCurtainPanelList Is Nothing Then
                Else
                    CurtainPanelListBox.Items.AddRange(MyCurtainPanelList)
                    ' Same select-all default as the window list. The names are later compared
                    ' with each source panel's "Family: Type" string.
                    CurtainPanelListBox.SelectedIndex = 0
                    For x As Integer = 0 To CurtainPanelListBox.Items.Count - 1
                        CurtainPanelListBox.SetSelected(x, True)
                    Next
                End If

            End If
        Next

    End Sub

    ''' <summary>
    ''' Text is empty when no document is selected, so no action runs without a source document.
    ''' </summary>
    Private Sub SelectDocButton_Click(sender As Object, e As EventArgs) Handles SelectDocButton.Click
        If DocumentListBox.Text = "" Then
            MsgBox("A Revit document must be selected before continuing.", vbApplicationModal, "Select document")
            Exit Sub
        End If
        ' The branch order mirrors the MoveOptions values set by the calling command. Any
        ' unrecognised value runs MoveDown.
        If MoveOptions = "RaytraceCopyWindows" Then
            HostWindowClosestWall()
        ElseIf MoveOptions = "MoveClosestWall" Then
            MoveClosestWall()
        ElseIf MoveOptions = "RoomTag" Then
            RoomTagCreator()
        Else
            MoveDown()
        End If
    End Sub

    ''' <summary>
    ''' Places a room tag for every room of the chosen document into the host's active view, at each
    ''' room's location point. Everything runs in one transaction, so the whole batch appears as a
    ''' single undo step.
    ''' </summary>
    Private Sub RoomTagCreator()
        Dim Trans1 = New Transaction(MyDoc, "Room Tagger")
        ' The transaction is opened before the selection check, which is why the early exit below
        ' has to roll it back.
        Trans1.Start()
        Dim RoomCount As Integer = 0
        Try
            If DocumentListBox.SelectedItem Is Nothing Then
                MsgBox("Please select a document first.")
                Trans1.RollBack()
                Exit Sub
            End If
            Dim docname As String = DocumentListBox.SelectedItem

            Dim MyDocument As Autodesk.Revit.DB.Document = Nothing
            For Each doc As Document In docs
                If Path.GetFileName(doc.PathName) = docname Then
                    ' The rooms come from the chosen document, but the tags are created in the
                    ' active document's active view.
                    MyDocument = doc

                    'Create a filtered element collector and a filter for the rooms.

                    Dim collector As New Autodesk.Revit.DB.FilteredElementCollector(doc)

                    Dim GZFilter As New Autodesk.Revit.DB.ElementCategoryFilter(BuiltInCategory.OST_Rooms)

                    Dim ListOfRooms As ICollection(Of Element) = collector.WherePasses(GZFilter).ToElements()
                    Dim NewRoomTag As Autodesk.Revit.DB.Architecture.RoomTag
                    ' These locals shadow the form's MyUIDoc and MyDoc within this loop and are
                    ' read again from the active UI document.
                    Dim MyUIDoc = MyApp.ActiveUIDocument
                    Dim MyDoc = MyUIDoc.Document
                    Dim MyView As View = MyDoc.ActiveView
                    Dim RoomLink As RevitLinkInstance = Nothing
                    If doc.IsLinked Then RoomLink = GetRoomLinkInstance(doc)

                    For Each MyElement As Autodesk.Revit.DB.Element In ListOfRooms
                        Dim ThisRoom As Autodesk.Revit.DB.Architecture.Room
                        ThisRoom = TryCast(MyElement, Autodesk.Revit.DB.Architecture.Room)
                        Dim roomlocation As LocationPoint
                        ' Rooms without a LocationPoint, whose location casts to Nothing, get no
                        ' tag and are skipped silently.
                        roomlocation = TryCast(ThisRoom.Location, LocationPoint)
                        If roomlocation Is Nothing Then
                            Continue For
                        End If

                        ' Only the room point's X and Y are used, because NewRoomTag takes a plan
                        ' UV position and the view supplies the level.
                        Dim RoomPoint As XYZ = roomlocation.Point
                        If RoomLink IsNot Nothing Then RoomPoint = RoomLink.GetTotalTransform().OfPoint(RoomPoint)
                        Dim UVX As UV = New UV(RoomPoint.X, RoomPoint.Y)
                        ' For a linked source the LinkElementId carries the link instance id with the
                        ' room id; otherwise the room id alone resolves in the document the tag is created in.
                        Dim RoomLinkId As LinkElementId = New LinkElementId(ThisRoom.Id)
                        If RoomLink IsNot Nothing Then RoomLinkId = New LinkElementId(RoomLink.Id, ThisRoom.Id)
                        NewRoomTag = MyDoc.Create.NewRoomTag(RoomLinkId, UVX, MyView.Id)

                    Next

                    ' Only the first document whose file name matches is processed.
                    Exit For
                End If
            Next

        Catch ex As System.Exception
            ' Errors are reported but not rethrown. Commit still runs after this, so any tags
            ' created before the failure are kept.
            MsgBox("Error: " & ex.Message)
        End Try
        Trans1.Commit()
        ' The form closes before the confirmation box, so the message appears with the dialog
        ' already gone.
        Me.Close()
        MsgBox("Done tagging elements.", vbApplicationModal, "Room Tagger")
    End Sub
    ''' <summary>
    ''' Casts a ray straight down from each selected element through a 3D view of the chosen
    ''' document. Each element is moved vertically onto the chosen hit. All moves share one
    ''' transaction, and it is rolled back as a whole if the ray cast fails.
    ''' </summary>
    Private Sub MoveDown()
        If DocumentListBox.SelectedItem Is Nothing Then
            MsgBox("Please select a document first.")
            Exit Sub
        End If
        Dim docname As String = DocumentListBox.SelectedItem

        Dim MyElement As Autodesk.Revit.DB.Element
        Dim MyLinkDoc As Autodesk.Revit.DB.Document = Nothing
        Dim My3DView As Autodesk.Revit.DB.View3D = Nothing
        ' Get the link document and first 3D view that isn't a template.
        For Each doc As Document In docs
            If Path.GetFileName(doc.PathName) = docname Then
                MyLinkDoc = doc

                Dim ListOfViews As ICollection(Of Element)
                Dim collector As New Autodesk.Revit.DB.FilteredElementCollector(doc)

                Dim GZFilter As New Autodesk.Revit.DB.ElementCategoryFilter(BuiltInCategory.OST_Views)

                ListOfViews = collector.WherePasses(GZFilter).ToElements()


                ' Walks every view element and keeps the last non-template View3D it sees, unless
                ' one whose name contains "{3D" turns up first. Example: views "Section", "Site
                ' 3D" and "{3D}" in that order end on "{3D}". Without a "{3D" view the last plain
                ' 3D view is kept.
                For Each MyElement In ListOfViews
                    ' in Revit versions this check is necessary
                    If TypeOf (MyElement) Is View3D Then
                        Dim ThisView3D As Autodesk.Revit.DB.View3D
                        ThisView3D = TryCast(MyElement, Autodesk.Revit.DB.View3D)
                        If ThisView3D.IsTemplate = False Then
                            My3DView = TryCast(MyElement, Autodesk.Revit.DB.View3D)
                            ' InStr returns the 1-based position, or 0 when the text is missing,
                            ' so any non-zero position counts as True and stops the search.
                            If InStr(My3DView.Name, "{3D") Then
                                Exit For
                            End If

                        End If
                    End If
                Next
                'Warn user if no 3D view is named with the default {3D name.
                If My3DView Is Nothing Then
                    ' With no usable 3D view the dialog closes before any transaction starts, so
                    ' nothing in the model changes.
                    MsgBox("Unable to find a 3D view in the file " & doc.PathName & ".  Create a default 3D view containing '{3D' in the name with all elements visible and try again.", vbApplicationModal, "Default 3D view missing")
                    Me.Close()
                    Exit Sub
                Else
                    ' The fallback view still gets used. The message only warns, because the hits
                    ' depend on what that view shows.
                    If InStr(My3DView.Name, "{3D") < 1 Then
                        MsgBox("Unable to find default 3D view containing '{3D' in the name." &
                               vbCrLf & vbCrLf & "Using view '" & My3DView.Name & "'." & vbCrLf & vbCrLf & "If this tool doesn't work as expected, create a new default 3D view with all elements visible.", vbApplicationModal, "Default 3D view missing")
                    End If
                End If


                Exit For
            End If
        Next

        Dim GZTransaction = New Transaction(MyDoc, "Gravity Element Placement")
        GZTransaction.Start()

        ' Raycast down for every selected element.
        Dim SearchUp As Autodesk.Revit.DB.XYZ = XYZ.BasisZ
        Dim SearchDown As Autodesk.Revit.DB.XYZ = -XYZ.BasisZ
        Dim MySearchDirection As Autodesk.Revit.DB.XYZ = SearchDown

        ' Each selected element must have a LocationPoint. Line-based elements give Nothing here,
        ' and are left where they are.
        For Each MyElement In SelectedElements
            Dim LocationPt As LocationPoint = TryCast(MyElement.Location, Autodesk.Revit.DB.LocationPoint)
            If LocationPt Is Nothing Then Continue For
            Dim InsertXYZ As XYZ = New XYZ(LocationPt.Point.X, LocationPt.Point.Y, LocationPt.Point.Z)
            ' GetLinkTransformXYZ returns only the translation of the link instance's transform.
            ' Subtracting it moves the host point into the link's coordinates, and any rotation of
            ' the link is not taken into account.
            Dim LinkOrigin As XYZ = GetLinkTransformXYZ(MyLinkDoc)
            InsertXYZ = New XYZ(InsertXYZ.X - LinkOrigin.X, InsertXYZ.Y - LinkOrigin.Y, InsertXYZ.Z - LinkOrigin.Z)
            Dim hasIntersection As IList
            Try
                ' A new intersector is built for every element. Find returns every hit along the
                ' ray in the view's visible geometry, not just the nearest one.
                Dim referenceIntersector As New ReferenceIntersector(My3DView)
                hasIntersection = referenceIntersector.Find(InsertXYZ, MySearchDirection)
            Catch ex As System.Exception
                MsgBox("There was an error accessing a valid 3D view.  If you continue to receive this error, contact support.", MsgBoxStyle.OkOnly, "Raytrace Move Down")

                ' A failure rolls back the whole transaction, so elements already moved earlier in
                ' the loop return to their places too.
                GZTransaction.RollBack()
                Exit Sub
            End Try
            ' An element whose ray hits nothing is left where it is.
            If hasIntersection.Count > 0 Then
                ' Intersection exists.   
                Dim ContextualRefDown As ReferenceWithContext = TryCast(hasIntersection(0), ReferenceWithContext)
                Dim NearestReferenceDown As Reference = ContextualRefDown.GetReference()
                Dim GlobalXYZ As Autodesk.Revit.DB.XYZ
                Dim LowestDistance As Double = 0.0
                'Search the intersections for a solid object at the ceiling or floor level while ignoring member objects.  This doesn't affect
                ' elements with a height less than the maximum differential between the raycast and the member objects such as the floor.
                For i As Integer = 0 To hasIntersection.Count - 1
                    Dim context As ReferenceWithContext = TryCast(hasIntersection(i), ReferenceWithContext)
                    Dim reference As Reference = context.GetReference()
                    Dim hitpoint As XYZ = reference.GlobalPoint
                    Dim CurrentDistance As Double = InsertXYZ.Z - hitpoint.Z
                    ' LowestDistance starts at 0, so the first hit is always taken. Later hits
                    ' replace it only when they lie more than 1/100 below the start and closer
                    ' than the current best. Example: hits at distances 7, 0.005 and 2 end on 2,
                    ' because 0.005 fails the 1/100 test.
                    If LowestDistance = 0 Or (CurrentDistance > 1 / 100 And CurrentDistance < LowestDistance) Then
                        ContextualRefDown = TryCast(hasIntersection(i), ReferenceWithContext)
                        NearestReferenceDown = ContextualRefDown.GetReference()
                        GlobalXYZ = NearestReferenceDown.GlobalPoint
                        LowestDistance = CurrentDistance
                    End If

                Next
                Dim hitElement As Element = MyLinkDoc.GetElement(NearestReferenceDown)
                ' Both GlobalXYZ and InsertXYZ are in link coordinates, so their Z difference is
                ' the vertical offset. X and Y are not changed.
                Dim Move As XYZ = New XYZ(0, 0, GlobalXYZ.Z - InsertXYZ.Z)
                MyElement.Location.Move(Move)
            End If
        Next
        GZTransaction.Commit()
        Me.Close()
        MsgBox("Done moving elements.  Verify new element locations in a 3D View.", vbApplicationModal, "Raytrace Move")
    End Sub

    ''' <summary>
    ''' Snaps each selected family instance horizontally onto the nearest wall of the chosen
    ''' document. Rays are cast both ways along the instance's facing axis, found by turning its
    ''' hand orientation a quarter turn in plan. Only wall hits count, and the element moves in X
    ''' and Y only.
    ''' </summary>
    Private Sub MoveClosestWall()
        If DocumentListBox.SelectedItem Is Nothing Then
            MsgBox("Please select a document first.")
            Exit Sub
        End If
        Dim docname As String = DocumentListBox.SelectedItem

        Dim MyElement As Autodesk.Revit.DB.Element
        Dim MyLinkDoc As Autodesk.Revit.DB.Document = Nothing
        Dim My3DView As Autodesk.Revit.DB.View3D = Nothing
        ' Get the link document and first 3D view that isn't a template.
        For Each doc As Document In docs
            If Path.GetFileName(doc.PathName) = docname Then
                MyLinkDoc = doc

                Dim ListOfViews As ICollection(Of Element)
                Dim collector As New Autodesk.Revit.DB.FilteredElementCollector(doc)

                Dim GZFilter As New Autodesk.Revit.DB.ElementCategoryFilter(BuiltInCategory.OST_Views)

                ListOfViews = collector.WherePasses(GZFilter).ToElements()


                ' Same 3D-view search as in MoveDown: the last non-template 3D view wins unless
                ' one named with "{3D" is found first.
                For Each MyElement In ListOfViews
                    ' in Revit versions this check is necessary
                    If TypeOf (MyElement) Is View3D Then
                        Dim ThisView3D As Autodesk.Revit.DB.View3D
                        ThisView3D = TryCast(MyElement, Autodesk.Revit.DB.View3D)
                        If ThisView3D.IsTemplate = False Then
                            My3DView = TryCast(MyElement, Autodesk.Revit.DB.View3D)
                            If InStr(My3DView.Name, "{3D") Then
                                Exit For
                            End If

                        End If
                    End If
                Next
                'Warn user if no 3D view is named with the default {3D name.
                If My3DView Is Nothing Then
                    MsgBox("Unable to find a 3D view in the file " & doc.PathName & ".  Create a default 3D view with '{3D' in the name with all elements visible and try again.", vbApplicationModal, "Default 3D view missing")
                    Me.Close()
                    Exit Sub
                Else
                    If InStr(My3DView.Name, "{3D") < 1 Then
                        MsgBox("Unable to find default 3D view with '{3D' in the name." &
                               vbCrLf & vbCrLf & "Using view '" & My3DView.Name & "'." & vbCrLf & vbCrLf & "If this tool doesn't work as expected, create a new default 3D view with all elements visible.", vbApplicationModal, "Default 3D view missing")
                    End If
                End If


                Exit For
            End If
        Next

        Dim GZTransaction = New Transaction(MyDoc, "Host to Closest")
        GZTransaction.Start()

        ' Raycast in both horizontal directions for every selected element.
        Dim SearchUp As Autodesk.Revit.DB.XYZ = XYZ.BasisZ
        Dim SearchDown As Autodesk.Revit.DB.XYZ = -XYZ.BasisZ
        Dim MySearchDirection As Autodesk.Revit.DB.XYZ = SearchDown

        For Each MyElement In SelectedElements
            ' As in MoveDown, only elements with a LocationPoint have a start point for the rays.
            Dim LocationPt As LocationPoint = TryCast(MyElement.Location, Autodesk.Revit.DB.LocationPoint)
            If LocationPt Is Nothing Then Continue For

            Dim InsertXYZ As XYZ = New XYZ(LocationPt.Point.X, LocationPt.Point.Y, LocationPt.Point.Z)
            Dim ElementDirection As New XYZ

            Dim MyFamInst As Autodesk.Revit.DB.FamilyInstance
            MyFamInst = TryCast(MyElement, Autodesk.Revit.DB.FamilyInstance)
            ' HandOrientation needs a FamilyInstance, so selected elements that are not one are
            ' left where they are.
            If MyFamInst Is Nothing Then Continue For
            ElementDirection = MyFamInst.HandOrientation

            ' Turns the hand vector 90 degrees about Z, (x, y) to (-y, x). Example: hand (1, 0, 0)
            ' gives a first ray along (0, 1, 0).
            Dim xyz1 = New XYZ(-(ElementDirection.Y), (ElementDirection.X), (ElementDirection.Z))
            MySearchDirection = xyz1

            Dim LinkOrigin As XYZ = GetLinkTransformXYZ(MyLinkDoc)
            ' Converts the start point into link coordinates by the link's translation only, the
            ' same way as in MoveDown.
            InsertXYZ = New XYZ(InsertXYZ.X - LinkOrigin.X, InsertXYZ.Y - LinkOrigin.Y, InsertXYZ.Z - LinkOrigin.Z)

            Dim hasIntersection As IList
            Try
                Dim referenceIntersector As New ReferenceIntersector(My3DView)
                hasIntersection = referenceIntersector.Find(InsertXYZ, MySearchDirection)
            Catch ex As System.Exception
                MsgBox("There was an error accessing a valid 3D view.  If you continue to receive this error, contact support." & vbCrLf & "Error: " & ex.Message, MsgBoxStyle.OkOnly, "Raytrace Move")
                GZTransaction.RollBack()
                Exit Sub
            End Try

            ' Reverses the horizontal part for the second ray while keeping Z. Example: (0, 1, 0)
            ' becomes (0, -1, 0), so walls on both sides of the element are found.
            Dim xyz2 = New XYZ(-MySearchDirection.X, -MySearchDirection.Y, MySearchDirection.Z)
            MySearchDirection = xyz2
            Try
                Dim referenceIntersector2 As New ReferenceIntersector(My3DView)
                Dim hasIntersection2 As IList = referenceIntersector2.Find(InsertXYZ, MySearchDirection)
                For Each RI As Object In hasIntersection2
                    ' The hits of the second ray are appended to the first list, so the search
                    ' below treats both directions as one pool.
                    hasIntersection.Add(RI)
                Next

            Catch ex As System.Exception
                MsgBox("There was an error accessing a valid 3D view.  If you continue to receive this error, contact support." & vbCrLf & "Error: " & ex.Message, MsgBoxStyle.OkOnly, "Raytrace Move")
                GZTransaction.RollBack()
                Exit Sub
            End Try

            If hasIntersection.Count > 0 Then
                ' Intersection exists.   
                Dim ContextualRefDown As ReferenceWithContext = TryCast(hasIntersection(0), ReferenceWithContext)
                Dim NearestReferenceDown As Reference = ContextualRefDown.GetReference()
                Dim GlobalXYZ As Autodesk.Revit.DB.XYZ
                Dim LowestDistance As Double = 0.0
                Dim ClosestElement As Autodesk.Revit.DB.Element = Nothing
                'Find the element and location of the closest wall in the to-orientation (raycast direction).
                For i As Integer = 0 To hasIntersection.Count - 1
                    Dim context As ReferenceWithContext = TryCast(hasIntersection(i), ReferenceWithContext)
                    Dim reference As Reference = context.GetReference()
                    Dim checkelement As Autodesk.Revit.DB.Element
                    checkelement = MyLinkDoc.GetElement(reference.ElementId)
                    ' Hits on anything other than walls, such as floors or furniture in the link,
                    ' are ignored.
                    If checkelement.Category.Id.Value <> BuiltInCategory.OST_Walls Then
                        Continue For
                    End If
                    Dim Position As XYZ = reference.GlobalPoint()
                    If Position Is Nothing Then
                        Continue For
                    End If
                    ' Plan distance only, with Z left out. Example: start (0, 0) and hit (3, 4)
                    ' give 5.
                    Dim CurrentDistance As Double = Math.Sqrt(((InsertXYZ.X - Position.X) * (InsertXYZ.X - Position.X)) + ((InsertXYZ.Y - Position.Y) * (InsertXYZ.Y - Position.Y)))
                    ' VB's And binds tighter than Or, so this reads as "first candidate, or (more
                    ' than 1/100 away and closer than the best so far)". The first wall hit is
                    ' always accepted, whatever its distance.
                    If LowestDistance = 0 Or CurrentDistance > 1 / 100 And CurrentDistance < LowestDistance Then
                        ContextualRefDown = TryCast(hasIntersection(i), ReferenceWithContext)
                        NearestReferenceDown = ContextualRefDown.GetReference()
                        ClosestElement = MyLinkDoc.GetElement(NearestReferenceDown.ElementId)
                        GlobalXYZ = NearestReferenceDown.GlobalPoint
                        LowestDistance = CurrentDistance
                    End If
                Next
                If ClosestElement Is Nothing Then Continue For
                Dim hitElement As Element = MyLinkDoc.GetElement(NearestReferenceDown)
                ' The Z component is zero, so the element slides in plan onto the wall hit and
                ' keeps its height.
                Dim Move As XYZ = New XYZ(GlobalXYZ.X - InsertXYZ.X, GlobalXYZ.Y - InsertXYZ.Y, 0)
                'Move the element being moved horizontally only.  Add everything to the transaction, so that we can reset if there's an error.
                MyElement.Location.Move(Move)
            End If
        Next
        GZTransaction.Commit()
        Me.Close()
        ' The view name is reported because a fallback view may have been used, and the results
        ' depend on what that view shows.
        MsgBox("Done moving elements.  Verify new element locations in a Floor plan View." & vbCrLf & vbCrLf & "Used 3D view named '" & My3DView.Name & "' for raytracing.", vbApplicationModal, "Raytrace Move")
    End Sub

    ''' <summary>
    ''' Copies windows and curtain panels from the chosen link into the host. Each source element
    ''' whose type is selected is placed as the combo-box window type in the nearest host wall
    ''' within the tolerance box, with its Height and Width copied across. The single transaction is
    ''' rolled back on cancel and committed at the end.
    ''' </summary>
    Private Sub HostWindowClosestWall()
        ProcessCancelled = False
        Dim CopyPanels As Boolean = PanelCheckBox.Checked
        Dim CopyWindows As Boolean = WindowCheckBox.Checked
        ' No null check is made here. The OK handler has already refused to run when the document
        ' list shows no text.
        Dim docname As String = DocumentListBox.SelectedItem

        Dim MyElement As Autodesk.Revit.DB.Element
        Dim MyLinkDoc As Autodesk.Revit.DB.Document = Nothing
        Dim MyWindowSelection As Autodesk.Revit.DB.ElementSet
        Dim Tools As New GeneralTools
        ' Get windows in selected link.
        For Each doc As Document In docs
            If Path.GetFileName(doc.PathName) = docname Then
                MyLinkDoc = doc

                Dim collector As New Autodesk.Revit.DB.FilteredElementCollector(MyLinkDoc)

                Dim GZFilter As New Autodesk.Revit.DB.ElementCategoryFilter(BuiltInCategory.OST_Windows)
                Dim CWPFilter As New ElementCategoryFilter(BuiltInCategory.OST_CurtainWallPanels)
                ' With both boxes cleared there is nothing to collect, so the method leaves before
                ' opening a transaction.
                If CopyWindows = False And CopyPanels = False Then
                    MsgBox("Select windows or panels to copy.", vbApplicationModal, "Missing Selection")
                    Exit Sub
                End If
                ' When one category is unchecked, both filters become the other category, so the
                ' Or filter below matches just one. Example: windows unchecked gives Or(panels,
                ' panels).
                If CopyWindows = False Then GZFilter = CWPFilter
                If CopyPanels = False Then CWPFilter = GZFilter
                Dim GZPanelsAndWindowsFilter As New Autodesk.Revit.DB.LogicalOrFilter(GZFilter, CWPFilter)
                ' The second argument inverts the class filter, so only placed instances are kept
                ' and type elements are excluded.
                Dim ClassFilter As New Autodesk.Revit.DB.ElementClassFilter(GetType(ElementType), True)
                Dim FinalFilter As New Autodesk.Revit.DB.LogicalAndFilter(GZPanelsAndWindowsFilter, ClassFilter)
                Dim ListOfWindows As ICollection(Of Element) = collector.WherePasses(FinalFilter).ToElements()

                MyWindowSelection = New Autodesk.Revit.DB.ElementSet
                MyWindowSelection.Clear()
                For Each MyElement In ListOfWindows
                    MyWindowSelection.Insert(MyElement)
                Next

                Exit For
            End If
        Next

        ' If no windows exist then inform the user and exit the sub.
        If MyWindowSelection.IsEmpty = True Then
            MsgBox("No windows found in file.", vbApplicationModal, "Window Check")
            Exit Sub
        End If
        ' Begin transaction.

        Dim GZTransaction = New Transaction(MyDoc, "Copy Windows")
        GZTransaction.Start()
        ' From here on, Cancel sets ProcessCancelled instead of closing the form, and the loop
        ' stops on its next check.
        ProcessStarted = True
        ' Raycast Up and Down and do some distance calculations.
        Dim SearchUp As Autodesk.Revit.DB.XYZ = XYZ.BasisZ
        Dim SearchDown As Autodesk.Revit.DB.XYZ = -XYZ.BasisZ
        Dim MySearchDirection As Autodesk.Revit.DB.XYZ = SearchDown
        ' Get the windows in the main doc to be used as a base for copying.
        Dim MyWindowTypeSelection As Autodesk.Revit.DB.ElementSet
        MyWindowTypeSelection = New Autodesk.Revit.DB.ElementSet
        MyWindowTypeSelection.Clear()

        ' Fill MyWindowTypeSelection
        Dim collector2 As New Autodesk.Revit.DB.FilteredElementCollector(MyDoc)

        Dim GZFilter2 As New Autodesk.Revit.DB.ElementCategoryFilter(BuiltInCategory.OST_Windows)
        Dim ClassFilter2 As New Autodesk.Revit.DB.ElementClassFilter(GetType(ElementType))
        Dim Filter3 As New Autodesk.Revit.DB.LogicalAndFilter(GZFilter2, ClassFilter2)
        ' Host window types, collected the same way as for the combo box in RunStartupTasks, so
        ' the names built below can match its text.
        Dim ListOfWindows2 As ICollection(Of Element) = collector2.WherePasses(Filter3).ToElements()

        For Each MyElement In ListOfWindows2
            ' in Revit versions this kludge does help increase stability.
            If MyElement.Category.Id.Value = BuiltInCategory.OST_Windows Then
                MyWindowTypeSelection.Insert(MyElement)
            End If
        Next

        Dim ThisWindowType As FamilySymbol = Nothing

        Try
            For Each MyElement In MyWindowTypeSelection
                Dim MyTypeInstance As FamilySymbol
                MyTypeInstance = TryCast(MyElement, Autodesk.Revit.DB.FamilySymbol)
                If MyTypeInstance Is Nothing Then
                    Continue For
                Else

                    Dim FamName As String = ""
                    Try
                        FamName = MyTypeInstance.Family.Name & ": "
                    Catch ex As System.Exception
                    End Try
                    ' in Revit versions this kludge does help increase stability.
                    If FamName & MyTypeInstance.Name = WindowComboBox.Text Then
                        ThisWindowType = MyTypeInstance
                        Exit For
                    End If
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        ' Nothing has been created yet, so rolling back here leaves the model untouched.
        If ThisWindowType Is Nothing Then
            MsgBox("Cannot find window type listed in the text box.  Please select the name of a window type in the project.", vbApplicationModal, "Window Type Missing")
            ProcessStarted = False
            GZTransaction.RollBack()
            Exit Sub
        End If

        If Not ThisWindowType.IsActive Then
            ThisWindowType.Activate()
            MyDoc.Regenerate()
        End If

        ProgressBar1.Visible = True

        'Set properties of the progress bar.
        ProgressBar1.Maximum = MyWindowSelection.Size
        ProgressBar1.Value = 0
        ProgressBar1.Refresh()

        ' Get the total transform so that I can find real elevation of source model.
        Dim LinkOrigin As XYZ = GetLinkTransformXYZ(MyLinkDoc)

        ' Begin loop to place windows.
        Dim TypeIsSelected As Boolean
        Dim IterationCounter As Integer = 0
        For Each MyElement In MyWindowSelection
            IterationCounter += 1
            Try
                TypeIsSelected = False
                ' Set up rotation so that the hosting elements rotations are considered and allow placing the element on a wall.
                ' Get the location of the element.
                Dim MyFamInst As Autodesk.Revit.DB.FamilyInstance
                MyFamInst = TryCast(MyElement, Autodesk.Revit.DB.FamilyInstance)
                If MyFamInst IsNot Nothing Then
                    Dim ElementTypeName As String = MyFamInst.Symbol.Name
                    Dim ElementFamilyPrefix As String = MyFamInst.Symbol.Family.Name & ": "
                    ' The flag is True when the element's "Family: Type" is selected in an enabled
                    ' list, so True marks the element for copying. Example: a selected type
                    ' "Fixed: 36x48" sets it. An element that is not a FamilyInstance keeps False
                    ' and is skipped.
                    If PanelCheckBox.Checked And CurtainPanelListBox.SelectedItems.Contains(ElementFamilyPrefix & ElementTypeName) Then TypeIsSelected = True
                    If WindowCheckBox.Checked And WindowTypeListBox.SelectedItems.Contains(ElementFamilyPrefix & ElementTypeName) Then TypeIsSelected = True
                End If
                ' Skip the element if its type is not selected.
                If TypeIsSelected = False Then
                    ProgressBar1.Value += 1
                    ' Skipped elements still advance the bar. Redrawing every 20 and pumping
                    ' messages every 100 keeps the form responsive without slowing the loop.
                    If IterationCounter Mod 20 = 0 Then ProgressBar1.Refresh()
                    If IterationCounter Mod 100 = 0 Then System.Windows.Forms.Application.DoEvents()
                    Continue For
                End If

                Dim FailedWindow As Boolean = False
                ' Windows carry a LocationPoint. Curtain panels usually do not, so their transform
                ' origin is used as the source point instead.
                Dim MyLocationPt As LocationPoint = TryCast(MyElement.Location, Autodesk.Revit.DB.LocationPoint)
                Dim InsertXYZ As XYZ = Nothing
                If MyLocationPt IsNot Nothing Then
                    InsertXYZ = New XYZ(MyLocationPt.Point.X, MyLocationPt.Point.Y, MyLocationPt.Point.Z)
                Else

                    Try
                        Dim ThisPanel As Autodesk.Revit.DB.Panel
                        ThisPanel = TryCast(MyElement, Autodesk.Revit.DB.Panel)
                        If ThisPanel IsNot Nothing Then
                            InsertXYZ = ThisPanel.Transform.Origin
                            FailedWindow = True
                        End If
                    Catch ex As System.Exception
                    End Try
                End If
                ' Skip if no location found.
                If InsertXYZ Is Nothing Then

                    ProgressBar1.Value += 1
                    If IterationCounter Mod 20 = 0 Then ProgressBar1.Refresh()
                    If IterationCounter Mod 100 = 0 Then System.Windows.Forms.Application.DoEvents()
                    Continue For
                End If

                InsertXYZ = New XYZ(InsertXYZ.X + LinkOrigin.X, InsertXYZ.Y + LinkOrigin.Y, InsertXYZ.Z + LinkOrigin.Z)

                Dim ElementDirection As New XYZ
                ' The ray direction is taken from the source instance's hand orientation with the
                ' same quarter turn as in MoveClosestWall. That turned vector sets which way the
                ' tolerance box reaches.
                ElementDirection = MyFamInst.HandOrientation

                Dim xyz1 = New XYZ(-(ElementDirection.Y), (ElementDirection.X), (ElementDirection.Z))
                MySearchDirection = xyz1

                ' An empty tolerance box becomes 0. Text that is not a number makes CDbl throw,
                ' and the outer Catch then skips this element without advancing the bar.
                If ToleranceTextBox.Text = "" Then ToleranceTextBox.Text = CStr(0)
                Dim ToleranceDouble As Double = CDbl(ToleranceTextBox.Text)
                ' Builds opposite corners of a search box that reaches the tolerance distance both
                ' ways along the direction, plus 0.5 on each axis. Example: point (10, 20, 3),
                ' direction (0, 1, 0) and tolerance 1 give corners (10, 19, 3) and (10.5, 21.5,
                ' 3.5).
                Dim orthoToEdge As XYZ = InsertXYZ - MySearchDirection * ToleranceDouble
                Dim toEdge As XYZ = InsertXYZ + New XYZ(0.5, 0.5, 0.5) + MySearchDirection * ToleranceDouble

                ' Get any wall whose bounding box meets the tolerance box at the location of the window
                Dim bb As New Outline(New XYZ(Math.Min(orthoToEdge.X, toEdge.X), Math.Min(orthoToEdge.Y, toEdge.Y), Math.Min(orthoToEdge.Z, toEdge.Z)), New XYZ(Math.Max(orthoToEdge.X, toEdge.X), Math.Max(orthoToEdge.Y, toEdge.Y), Math.Max(orthoToEdge.Z, toEdge.Z)))
                Dim iFilter As New BoundingBoxIntersectsFilter(bb)
                ' Collects host wall instances whose bounding boxes intersect the search box. The
                ' walls come from MyDoc, not from the link.
                Dim bfec As FilteredElementCollector = New FilteredElementCollector(MyDoc).WhereElementIsNotElementType().WherePasses(New ElementCategoryFilter(BuiltInCategory.OST_Walls)).WherePasses(iFilter)
                Dim closestElement As Element = Nothing
                Dim lowestDist As Double = -1
                Dim IsFirstElement As Boolean = True
                For Each e As Element In bfec
                    Dim LocationCurve As LocationCurve = TryCast(e.Location, LocationCurve)
                    ' Walls without a bound location curve, or whose projection fails, keep this
                    ' point at (0, 0, 0), and their distance is measured from there.
                    Dim ptHit As XYZ = New XYZ()
                    If LocationCurve IsNot Nothing Then
                        If LocationCurve.Curve.IsBound Then
                            Dim ir As IntersectionResult = LocationCurve.Curve.Project(InsertXYZ)
                            If ir IsNot Nothing Then
                                If ir.XYZPoint IsNot Nothing Then
                                    ' The projected point takes the wall's plan position and the
                                    ' source element's height, so the new window lands on the wall
                                    ' line at the original elevation.
                                    ptHit = New XYZ(ir.XYZPoint.X, ir.XYZPoint.Y, InsertXYZ.Z)
                                End If
                            End If
                        End If
                    End If
                    ' The first wall is always taken, and a later one replaces it only when
                    ' strictly closer. orthoToEdge is reused to hold the placement point on the
                    ' winning wall.
                    If IsFirstElement = True Then
                        IsFirstElement = False
                        closestElement = e
                        orthoToEdge = ptHit
                        lowestDist = ptHit.DistanceTo(InsertXYZ)
                    Else
                        Dim CurrentDistanceCalculation As Double
                        CurrentDistanceCalculation = ptHit.DistanceTo(InsertXYZ)
                        If CurrentDistanceCalculation < lowestDist Then
                            closestElement = e
                            orthoToEdge = ptHit
                            lowestDist = CurrentDistanceCalculation
                        End If

                    End If
                Next

                If closestElement IsNot Nothing Then
                    Try
                        Dim NewWindow As Autodesk.Revit.DB.FamilyInstance

                        ' The source element's Height comes back as text. An empty result is
                        ' treated as 0 so that CDbl below does not fail on it.
                        Dim CurrentValue As String = Tools.GetParameterValuebyName(MyElement, "Height", MyDoc, "Either")
                        If CurrentValue = "" Then CurrentValue = "0"

                        ' Elements with a height or width below 1/4 are not copied. Example: a
                        ' width value of "0.2" skips the element.
                        If Not (CDbl(CurrentValue) < 1 / 4) Then
                            Dim WidthValue As String = Tools.GetParameterValuebyName(MyElement, "Width", MyDoc, "Either")
                            If WidthValue = "" Then WidthValue = "0"
                            If Not (CDbl(WidthValue) < 1 / 4) Then
                                ' The window is hosted on the chosen host wall at the projected
                                ' point, using the type chosen in the combo box.
                                NewWindow = MyDoc.Create.NewFamilyInstance(orthoToEdge, ThisWindowType, closestElement, Autodesk.Revit.DB.Structure.StructuralType.NonStructural)
                                Dim NewWindowLinked As Autodesk.Revit.DB.Element = MyDoc.GetElement(NewWindow.Id)
                                ' Height and Width from the source are written onto the new
                                ' instance so that it keeps the linked element's size instead of
                                ' the type's defaults.
                                Tools.WriteElementParameters(NewWindowLinked, "Instance", True, "Height", CurrentValue, GZTransaction, MyDoc, "BottomLeft")
                                Tools.WriteElementParameters(NewWindowLinked, "Instance", True, "Width", WidthValue, GZTransaction, MyDoc, "BottomLeft")

                                'Place Windows - try again if Z location isn't moved close enough to specified location.

                                Try
                                    ' Moves the new window by its remaining Z error up to five
                                    ' times, stopping early once the error is within 1/10000.
                                    ' Example: placed at Z 0 for a target of 3 gives one move of 3
                                    ' and then exits.
                                    Dim NewWindowZOffset As Integer = 0
                                    ' Z value is vanishing on windows hung on a wall.  This is a work-around to fix it.
                                    Do
                                        Dim CheckLoc As LocationPoint = TryCast(NewWindow.Location, Autodesk.Revit.DB.LocationPoint)
                                        Dim ZOffset As Double = orthoToEdge.Z - CheckLoc.Point.Z
                                        Dim zMove As XYZ = New XYZ(0, 0, ZOffset)
                                        Autodesk.Revit.DB.ElementTransformUtils.MoveElement(MyDoc, NewWindow.Id, zMove)
                                        NewWindowZOffset += 1
                                        Dim CheckLoc2 As LocationPoint = TryCast(NewWindow.Location, Autodesk.Revit.DB.LocationPoint)
                                        Dim ZOffset2 As Double = orthoToEdge.Z - CheckLoc2.Point.Z
                                        If NewWindowZOffset >= 5 Or Math.Abs(ZOffset2) <= 1 / 10000 Then Exit Do
                                    Loop

                                Catch ex As System.Exception
                                End Try
                            End If
                        End If

                    Catch ex As System.Exception
                        ' A placement error is reported for this element, and the loop goes on
                        ' with the next one inside the same transaction.
                        MsgBox(ex.Message)
                    End Try
                End If
                ProgressBar1.Value += 1
                ' The Cancel button's click is only handled while DoEvents runs, so a cancel takes
                ' effect at most ten elements later.
                If IterationCounter Mod 10 = 0 Then
                    ProgressBar1.Refresh()
                    System.Windows.Forms.Application.DoEvents()
                End If
                ' Exit this sub if the user cancels the process.
                If ProcessCancelled = True Then
                    ProcessStarted = False
                    ProgressBar1.Visible = False
                    ProgressBar1.Value = 0
                    GZTransaction.RollBack()
                    Exit Sub
                End If

            Catch ex As System.Exception
                Dim ProgressBarTest As String = ""
            End Try
        Next
        ProcessStarted = False
        ' The commit happens only after every source element has been visited. Closing the form
        ' afterwards ends the run.
        GZTransaction.Commit()
        Me.Close()
        MsgBox("Done copying elements.  Verify new element locations in a Floor plan View.", vbApplicationModal, "Window copy")

    End Sub

    ''' <summary>
    ''' Returns the centroid of the face's first mesh triangle. Example: vertices (0, 0, 0), (3, 0,
    ''' 0) and (0, 3, 0) give (1, 1, 0). A mesh with no triangles returns the zero vector.
    ''' </summary>
    Private Function GetPointOnFace(ByVal face As PlanarFace) As XYZ
        Dim point As XYZ = New XYZ(0.0, 0.0, 0.0)
        Dim mesh As Mesh = face.Triangulate()
        For i As Integer = 0 To mesh.NumTriangles - 1
            Dim triangle As MeshTriangle = mesh.Triangle(i)
            point = point + triangle.Vertex(0)
            point = point + triangle.Vertex(1)
            point = point + triangle.Vertex(2)

            ' The three vertices are summed and then scaled by one third to give the average. Exit
            ' For stops after the first triangle.
            point = point * 0.333333333333333
            Exit For
        Next

        ' there is no guarantee that the point is within the face boundary
        ' - computation is an LP, potentially very complicated
        ' there will need to be another sanity check outside the function

        Return point
    End Function
    ''' <summary>
    ''' While a copy run is active this only raises the flag, and the loop itself rolls back and
    ''' hides the progress bar. Otherwise the form closes at once.
    ''' </summary>
    Private Sub CancelButton_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        If ProcessStarted = True Then
            ProcessCancelled = True
        Else
            Me.Close()
        End If
    End Sub

    Private Sub exampeFaceHost()

    End Sub

    ''' <summary>
    ''' Like MoveClosestWall, it finds the nearest wall hit on either side of each selected family
    ''' instance. Instead of moving the element, it places a new instance of the same type on that
    ''' wall, facing along the wall face whose normal best matches the final ray direction. The
    ''' start point is used without the link offset.
    ''' </summary>
    Private Sub HostClosestWall()
        If DocumentListBox.SelectedItem Is Nothing Then
            MsgBox("Please select a document first.")
            Exit Sub
        End If
        Dim docname As String = DocumentListBox.SelectedItem

        Dim MyElement As Autodesk.Revit.DB.Element
        Dim MyLinkDoc As Autodesk.Revit.DB.Document = Nothing
        Dim My3DView As Autodesk.Revit.DB.View3D = Nothing
        ' Get the link document and first 3D view that isn't a template.
        For Each doc As Document In docs
            If Path.GetFileName(doc.PathName) = docname Then
                MyLinkDoc = doc

                Dim ListOfViews As ICollection(Of Element)
                Dim collector As New Autodesk.Revit.DB.FilteredElementCollector(doc)

                Dim GZFilter As New Autodesk.Revit.DB.ElementCategoryFilter(BuiltInCategory.OST_Views)

                ListOfViews = collector.WherePasses(GZFilter).ToElements()


                For Each MyElement In ListOfViews
                    ' in Revit versions this check is necessary
                    If TypeOf (MyElement) Is View3D Then
                        Dim ThisView3D As Autodesk.Revit.DB.View3D

                        ThisView3D = TryCast(MyElement, Autodesk.Revit.DB.View3D)
                        If ThisView3D.IsTemplate = False Then
                            My3DView = TryCast(MyElement, Autodesk.Revit.DB.View3D)
                            If InStr(My3DView.Name, "{3D") Then
                                Exit For
                            End If
                        End If

                    End If
                Next
                'Warn user if no 3D view is named with the default {3D name.
                If My3DView Is Nothing Then
                    MsgBox("Unable to find a 3D view in the file " & doc.PathName & ".  Create a default 3D view with '{3D' in the name with all elements visible and try again.", vbApplicationModal, "Default 3D view missing")
                    Me.Close()
                    Exit Sub
                Else
                    If InStr(My3DView.Name, "{3D") < 1 Then
                        MsgBox("Unable to find a default 3D view with '{3D' in the name in the file " & doc.PathName & ".  Attempting to use view named '" & My3DView.Name & "'.  If this tool doesn't work as expected, create a new default 3D view with all elements visible.", vbApplicationModal, "Default 3D view missing")
                    End If
                End If
                Exit For
            End If
        Next

        Dim GZTransaction = New Transaction(MyDoc, "Host to Closest")
        GZTransaction.Start()

        ' Raycast in both horizontal directions for every selected element.
        Dim SearchUp As Autodesk.Revit.DB.XYZ = XYZ.BasisZ
        Dim SearchDown As Autodesk.Revit.DB.XYZ = -XYZ.BasisZ
        Dim MySearchDirection As Autodesk.Revit.DB.XYZ = SearchDown

        For Each MyElement In SelectedElements
            Dim LocationPt As LocationPoint = TryCast(MyElement.Location, Autodesk.Revit.DB.LocationPoint)

            Dim InsertXYZ As XYZ = New XYZ(LocationPt.Point.X, LocationPt.Point.Y, LocationPt.Point.Z)
            Dim ElementDirection As New XYZ

            Dim MyFamInst As Autodesk.Revit.DB.FamilyInstance
            MyFamInst = TryCast(MyElement, Autodesk.Revit.DB.FamilyInstance)
            ' Each selected element must be a FamilyInstance, because its hand orientation and its
            ' Symbol are both used further down.
            ElementDirection = MyFamInst.HandOrientation


            Dim xyz1 = New XYZ(-(ElementDirection.Y), (ElementDirection.X), (ElementDirection.Z))
            MySearchDirection = xyz1

            Dim hasIntersection As IList
            Try
                Dim referenceIntersector As New ReferenceIntersector(My3DView)
                hasIntersection = referenceIntersector.Find(InsertXYZ, MySearchDirection)
            Catch ex As System.Exception
                MsgBox("There was an error accessing a valid 3D view.  If you continue to receive this error, contact support." & vbCrLf & "Error: " & ex.Message, MsgBoxStyle.OkOnly, "Raytrace Move")
                GZTransaction.RollBack()
                Exit Sub
            End Try

            Dim xyz2 = New XYZ(-MySearchDirection.X, -MySearchDirection.Y, MySearchDirection.Z)
            MySearchDirection = xyz2
            Try
                Dim referenceIntersector2 As New ReferenceIntersector(My3DView)
                Dim hasIntersection2 As IList = referenceIntersector2.Find(InsertXYZ, MySearchDirection)
                For Each RI As Object In hasIntersection2
                    hasIntersection.Add(RI)
                Next

            Catch ex As System.Exception
                MsgBox("There was an error accessing a valid 3D view.  If you continue to receive this error, contact support." & vbCrLf & "Error: " & ex.Message, MsgBoxStyle.OkOnly, "Raytrace Move")
                GZTransaction.RollBack()
                Exit Sub
            End Try

            If hasIntersection.Count > 0 Then
                ' Intersection exists.   
                Dim ContextualRefDown As ReferenceWithContext = TryCast(hasIntersection(0), ReferenceWithContext)
                Dim NearestReferenceDown As Reference = ContextualRefDown.GetReference()
                Dim GlobalXYZ As Autodesk.Revit.DB.XYZ
                Dim LowestDistance As Double = 0.0
                Dim ClosestElement As Autodesk.Revit.DB.Element = Nothing
                'For naming purposes, GlobalXYZ indicates a type of value held by the GlobalPoint object.
                For i As Integer = 0 To hasIntersection.Count - 1
                    Dim context As ReferenceWithContext = TryCast(hasIntersection(i), ReferenceWithContext)
                    Dim reference As Reference = context.GetReference()
                    Dim checkelement As Autodesk.Revit.DB.Element
                    checkelement = MyLinkDoc.GetElement(reference.ElementId)
                    If checkelement.Category.Id.Value <> BuiltInCategory.OST_Walls Then
                        Continue For
                    End If
                    Dim Position As XYZ = reference.GlobalPoint()
                    Dim CurrentDistance As Double = Math.Sqrt(((InsertXYZ.X - Position.X) * (InsertXYZ.X - Position.X)) + ((InsertXYZ.Y - Position.Y) * (InsertXYZ.Y - Position.Y)))
                    ' Same acceptance rule as in MoveClosestWall: the first wall hit is always
                    ' taken, and later ones only when more than 1/100 away and closer.
                    If LowestDistance = 0 Or CurrentDistance > 1 / 100 And CurrentDistance < LowestDistance Then
                        ContextualRefDown = TryCast(hasIntersection(i), ReferenceWithContext)
                        NearestReferenceDown = ContextualRefDown.GetReference()
                        ClosestElement = MyLinkDoc.GetElement(NearestReferenceDown.ElementId)
                        GlobalXYZ = NearestReferenceDown.GlobalPoint
                        LowestDistance = CurrentDistance
                    End If
                Next
                Dim hitElement As Element = MyLinkDoc.GetElement(NearestReferenceDown)
                Dim Move As XYZ = New XYZ(GlobalXYZ.X - InsertXYZ.X, GlobalXYZ.Y - InsertXYZ.Y, 0)
                'Typically raycasting should specify a direction due to the limited ability of raycasting to utilize 3 dimensional vectories at the time of this writing.
                ' Since a wall is selected in the correct direction the ReferencePoint is a suitable starting point for a wall family.
                ' Collect the planar face of the cuboid mass (wall).

                'Check for the closest face mass of the correct orientation.
                Dim ClosestPlanarFace As PlanarFace = Nothing
                Dim studoptions As Options = MyDoc.Application.Create.NewGeometryOptions()

                ' References are computed so that the faces of the wall solid can serve as
                ' placement references.
                studoptions.ComputeReferences = True
                ' The geometry is read from the wall as it exists in the chosen document, which is
                ' the same element that won the distance test.
                Dim geoElement As GeometryElement = ClosestElement.get_Geometry(studoptions)
                If geoElement Is Nothing Then
                    MsgBox("Unable to find geometry to analyze for current element:" & MyElement.Name, vbApplicationModal, "Geometry Missing")
                    Continue For
                End If
                For Each geoObject As GeometryObject In geoElement

                    Dim solid As Solid = TryCast(geoObject, Solid)
                    If solid Is Nothing Then
                        Continue For
                    End If
                    ' The best angle is reset for each solid, so a face in a later solid can
                    ' replace an earlier choice even if the earlier angle was smaller.
                    Dim AngleDifference As Double = 10
                    For Each face As Autodesk.Revit.DB.Face In solid.Faces
                        Dim atan1 As Double = 0
                        Dim atan2 As Double = 0
                        If TypeOf face Is PlanarFace Then

                            Dim planarFace As PlanarFace = TryCast(face, PlanarFace)

                            ' Planar face of wall.
                            atan1 = Math.Atan2(MySearchDirection.Y, MySearchDirection.X)
                            atan2 = Math.Atan2(planarFace.FaceNormal.Y, planarFace.FaceNormal.X)
                            Dim newangle As Double = Math.Abs(atan1 - atan2)
                            ' Wraps the angle difference into 0 to pi. Example: directions at 170
                            ' and -170 degrees differ by 340 degrees, which becomes 20.
                            If newangle > Math.PI Then newangle = Math.Abs(newangle - (2 * Math.PI))
                            ' Faces whose normal has no horizontal part, the tops and bottoms of
                            ' the wall, are excluded because their plan angle is meaningless.
                            If newangle < AngleDifference And (planarFace.FaceNormal.X <> 0 Or planarFace.FaceNormal.Y <> 0) Then
                                If planarFace.Origin.Z = -1 Then Continue For
                                ClosestPlanarFace = planarFace
                                AngleDifference = newangle

                            End If
                        End If
                    Next
                Next

                ' Now that the planar face has been found process with placing walls in the correct orientation.
                Dim NewDirection As XYZ = New XYZ(-ClosestPlanarFace.FaceNormal.Y, ClosestPlanarFace.FaceNormal.X, ClosestPlanarFace.FaceNormal.Z)
                Dim MyDirection As XYZ = NewDirection
                Try
                    Dim NewFamInst As FamilyInstance
                    ' When the source is the host itself, the wall face reference can host the
                    ' instance directly. For a link, a temporary reference plane along the face is
                    ' made at the hit point to act as the host.
                    If MyDoc.PathName = MyLinkDoc.PathName Then
                        NewFamInst = MyDoc.Create.NewFamilyInstance(NearestReferenceDown, GlobalXYZ, MyDirection, MyFamInst.Symbol)

                    Else

                        Dim EndOfFace As XYZ
                        EndOfFace = GlobalXYZ + NewDirection
                        Dim RefPlaneTempDirection As XYZ = XYZ.BasisZ
                        ' The plane runs from the hit point one unit along the face, with Z as its
                        ' cut vector, so it stands vertically in line with the wall face.
                        Dim refp As ReferencePlane = MyDoc.Create.NewReferencePlane(GlobalXYZ, EndOfFace, RefPlaneTempDirection, MyDoc.ActiveView)
                        NewFamInst = MyDoc.Create.NewFamilyInstance(refp.GetReference, GlobalXYZ, MyDirection, MyFamInst.Symbol)
                        MyDoc.Delete(refp.Id)
                    End If
                Catch ex As System.Exception
                    MsgBox(ex.Message)
                End Try
            End If
        Next
        GZTransaction.Commit()
        Me.Close()
        MsgBox("Done creating elements.  Verify new element locations in a Floor plan View." & vbCrLf & vbCrLf & "Used 3D view named '" & My3DView.Name & "' for raytracing.", vbApplicationModal, "Raytrace Move")
    End Sub

    ''' <summary>
    ''' Finds the link instance in the host whose file path occurs in the given document's path and
    ''' returns that instance's transform origin. If no instance passes the test, the zero vector is
    ''' returned. Rotation in the transform is not returned.
    ''' </summary>
    Private Function GetLinkTransformXYZ(MyLink As Document) As XYZ
        Dim GZTransform As New XYZ(0, 0, 0)

        ' Collect link instances.
        Dim collector As New Autodesk.Revit.DB.FilteredElementCollector(MyDoc)

        ' Collects every element in the host's RVT Links category. Only those that cast to
        ' Instance are examined below.
        Dim GZFilter As New Autodesk.Revit.DB.ElementCategoryFilter(BuiltInCategory.OST_RvtLinks)

        Dim ListOfLinks As ICollection(Of Element) = collector.WherePasses(GZFilter).ToElements()


        For Each MyElement As Autodesk.Revit.DB.Element In ListOfLinks
            Dim ThisLinkInstance As Autodesk.Revit.DB.Instance
            ThisLinkInstance = TryCast(MyElement, Autodesk.Revit.DB.Instance)
            If ThisLinkInstance IsNot Nothing Then
                Dim ThisElement As Autodesk.Revit.DB.Element = MyDoc.GetElement(ThisLinkInstance.GetTypeId())
                Dim ExternalPath As String = ""
                ' All external file references of the host are fetched again for each link
                ' instance, and the one whose id equals the instance's type id supplies the path.
                Dim eefrColl As System.Collections.Generic.ICollection(Of ElementId) = ExternalFileUtils.GetAllExternalFileReferences(MyDoc)
                'for each LinkType element, check its id, if it's the one you're looking for
                For Each eefrId As ElementId In eefrColl
                    If eefrId = ThisElement.Id Then

                        ' it's the one we are looking for
                        Dim linkType As Element = MyDoc.GetElement(eefrId)
                        Dim irava As ExternalFileReference = ExternalFileUtils.GetExternalFileReference(MyDoc, eefrId)
                        Dim irt As ExternalFileReferenceType = irava.ExternalFileReferenceType
                        ' if the external reference is a revit link:
                        Dim clmp As ModelPath = irava.GetAbsolutePath()
                        ' convert to understandable string
                        Dim vpToDisplay As String = ModelPathUtils.ConvertModelPathToUserVisiblePath(clmp)
                        ExternalPath = vpToDisplay
                    End If
                Next
                ' A substring test rather than equality, so the first link instance whose path
                ' occurs in the document's path wins. When one link is placed several times, the
                ' first instance found sets the offset.
                If MyLink.PathName.Contains(ExternalPath) = True Then
                    Dim MyTransform As Transform = ThisLinkInstance.GetTransform
                    GZTransform = New XYZ(MyTransform.Origin.X, MyTransform.Origin.Y, MyTransform.Origin.Z)
                    Exit For
                End If
            End If
        Next
        Return GZTransform
    End Function

    Private Function GetRoomLinkInstance(MyLink As Document) As RevitLinkInstance
        For Each LinkInst As RevitLinkInstance In New FilteredElementCollector(MyDoc).OfClass(GetType(RevitLinkInstance))
            Dim LinkDoc As Document = LinkInst.GetLinkDocument()
            If LinkDoc IsNot Nothing AndAlso LinkDoc.PathName = MyLink.PathName Then Return LinkInst
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Changing the source document rebuilds both type lists and selects every entry again, so
    ''' earlier deselections are lost.
    ''' </summary>
    Private Sub DocumentListBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles DocumentListBox.SelectedIndexChanged
        RefreshListBoxes()
    End Sub

    Private Sub WindowCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles WindowCheckBox.CheckedChanged
        ' Disabling the list only greys it out. HostWindowClosestWall also checks the box itself,
        ' so types left selected in a disabled list are ignored.
        WindowTypeListBox.Enabled = WindowCheckBox.Checked
    End Sub

    Private Sub PanelCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles PanelCheckBox.CheckedChanged
        CurtainPanelListBox.Enabled = PanelCheckBox.Checked
    End Sub
End Class
    
