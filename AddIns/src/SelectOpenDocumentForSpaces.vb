Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

Public Class SelectOpenDocumentForSpaces

    Private MyApp As Autodesk.Revit.UI.UIApplication
    Private MyUIDoc As Autodesk.Revit.UI.UIDocument
    ''' <summary>
    ''' Active document. Every new space is created here, and the link offset and the level list are
    ''' both read from it.
    ''' </summary>
    Private MyDoc As Autodesk.Revit.DB.Document
    ''' <summary>
    ''' Every document open in the session. The constructor fills the list box from it, and both
    ''' copy routines search it again by file name to find the chosen source.
    ''' </summary>
    Private docs As Autodesk.Revit.DB.DocumentSet

    Dim SelectedElements As Autodesk.Revit.DB.ElementSet

    ''' <summary>
    ''' Fills the list with the file name of each open document except the active one (compared by
    ''' full path), then preselects the first entry so OK can run without a click.
    ''' </summary>
    Public Sub New(ReceivedUIApp As Autodesk.Revit.UI.UIApplication)
        ' This call is required by the designer.
        InitializeComponent()
        MyApp = ReceivedUIApp
        MyUIDoc = MyApp.ActiveUIDocument
        MyDoc = MyApp.ActiveUIDocument.Document
        Dim MyActiveView As Autodesk.Revit.DB.View = MyDoc.ActiveView

        Dim doc As Document = Nothing

        ' Add any initialization after the InitializeComponent() call.
        Me.docs = MyApp.Application.Documents

        ' If two open documents share a file name, both are listed, but the copy routines always
        ' take the first one in the set whose name matches.
        Me.DocumentListBox.Items.Clear()
        For Each doc In Me.docs
            If doc.PathName <> MyDoc.PathName Then
                Me.DocumentListBox.Items.Add(System.IO.Path.GetFileName(doc.PathName))
            End If
        Next
        If Me.DocumentListBox.Items.Count > 0 Then
            Me.DocumentListBox.SelectedIndex = 0
        End If
        Me.ProgressLabel.Text = ""

    End Sub
    ''' <summary>
    ''' Does the same as the UIApplication constructor, but takes the application from the external
    ''' command data.
    ''' </summary>
    Public Sub New(RevitData As Autodesk.Revit.UI.ExternalCommandData)
        Dim MyData = RevitData
        ' This call is required by the designer.
        InitializeComponent()
        MyApp = MyData.Application
        MyUIDoc = MyApp.ActiveUIDocument
        MyDoc = MyApp.ActiveUIDocument.Document
        Dim MyActiveView As Autodesk.Revit.DB.View = MyDoc.ActiveView

        Dim doc As Document = Nothing

        ' Add any initialization after the InitializeComponent() call.
        Me.docs = MyData.Application.Application.Documents

        Me.DocumentListBox.Items.Clear()
        For Each doc In Me.docs
            If doc.PathName <> MyDoc.PathName Then
                Me.DocumentListBox.Items.Add(System.IO.Path.GetFileName(doc.PathName))
            End If
        Next
        If Me.DocumentListBox.Items.Count > 0 Then
            Me.DocumentListBox.SelectedIndex = 0
        End If
        Me.ProgressLabel.Text = ""

    End Sub


    ''' <summary>
    ''' Rooms is checked by default, so spaces are copied only when the Spaces radio button is
    ''' chosen.
    ''' </summary>
    Private Sub SelectDocButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectDocButton.Click
        If SpaceRadioButton.Checked = True Then
            RunSpaceCopy()
        Else
            RunRoomCopy()
        End If
    End Sub

    ''' <summary>
    ''' Copies rooms from the chosen document as MEP spaces in one transaction. Each space is placed
    ''' at the room's point plus the link offset, on the nearest level by elevation, with number,
    ''' name, upper limit and offsets copied.
    ''' </summary>
    Private Sub RunRoomCopy()
        Dim MyTransaction As New Autodesk.Revit.DB.Transaction(MyDoc)
        ' The transaction starts before the selection check, so that early exit rolls it back
        ' rather than leaving it open.
        MyTransaction.Start("Copy Rooms")

        Dim ProgressCounter As Integer = 0

        Try
            If Me.DocumentListBox.SelectedItem Is Nothing Then
                MsgBox("Please select a document first.")
                MyTransaction.RollBack()
                Exit Sub
            End If
            Dim DocSelected As String = Me.DocumentListBox.SelectedItem

            Dim LinkedDocument As Document = Nothing
            Dim LinkedView3D As View3D = Nothing
            For Each doc As Document In Me.docs
                If System.IO.Path.GetFileName(doc.PathName) = DocSelected Then
                    LinkedDocument = doc

                    ' This is the origin of the matching link instance in the active model, or
                    ' zero if none matches. Only the translation is applied, never the rotation.
                    Dim MyLinkedTransform = GetLinkTransformXYZ(LinkedDocument)

                    Dim collector As New FilteredElementCollector(doc)
                    Dim SourceRooms As ICollection(Of Element) = collector.WherePasses(New ElementCategoryFilter(BuiltInCategory.OST_Rooms)).ToElements()

                    ' The level list is built once for the whole run, because the active model's
                    ' levels do not change while spaces are added.
                    Dim LevelSet As ElementSet = GetElementSetFromCategory(BuiltInCategory.OST_Levels)

                    ' The bar's maximum is the total room count, so the counter below steps it
                    ' from 1 up to exactly that maximum.
                    SpaceProgressBar.Maximum = SourceRooms.Count

                    Dim thisRoom As Autodesk.Revit.DB.Element
                    For Each thisRoom In SourceRooms
                        ProgressCounter += 1
                        SpaceProgressBar.Value = ProgressCounter
                        ProgressLabel.Text = "Processing Room/Space " & ProgressCounter & "/" & SourceRooms.Count
                        ' Refresh and DoEvents let the label and bar repaint while the loop runs
                        ' on the UI thread.
                        Refresh()
                        Windows.Forms.Application.DoEvents()

                        Dim targetRoom As Autodesk.Revit.DB.Architecture.Room =
                           TryCast(thisRoom, Autodesk.Revit.DB.Architecture.Room)

                        ' A room without a point location (for example, one that is unplaced) has
                        ' no insertion point, so it is skipped.
                        Dim spaceExtents As LocationPoint = TryCast(targetRoom.Location, LocationPoint)
                        If spaceExtents Is Nothing Then Continue For
                        Dim spacelocation As New UV(spaceExtents.Point.X + MyLinkedTransform.X,
                                                    spaceExtents.Point.Y + MyLinkedTransform.Y)
                        Try
                            ' The -1 starting value marks "nothing chosen yet". Real differences
                            ' are never negative, so the first level always wins and later ones
                            ' replace it only when closer.
                            Dim firstLevelElevation As Double = -1
                            Dim firstLevel As Autodesk.Revit.DB.Level
                            For Each thisLevel As Element In LevelSet
                                Dim levelToCheck As Level = TryCast(thisLevel, Level)
                                ' Nearest level is chosen by absolute elevation difference. For
                                ' example, a source level at 10 with a link Z offset of 2 gives
                                ' 12; target levels at 0, 11 and 15 differ by 12, 1 and 3, so the
                                ' level at 11 is chosen.
                                Dim checkElevation = Math.Abs(levelToCheck.Elevation - (targetRoom.Level.ProjectElevation + MyLinkedTransform.Z))
                                If (firstLevelElevation = -1) Or checkElevation < firstLevelElevation Then
                                    firstLevel = levelToCheck
                                    firstLevelElevation = checkElevation
                                End If
                            Next

                            Dim CheckRoomBeforeInsert As Boolean = False
                            ' With the box ticked, the room's shifted point is tested against
                            ' every existing space, at the height of the chosen level.
                            If CheckBox1.Checked Then

                                Dim collector2 As New FilteredElementCollector(MyDoc)
                                Dim MySpaces2 As ICollection(Of Element) = collector2.WherePasses(New ElementCategoryFilter(BuiltInCategory.OST_MEPSpaces)).ToElements()

                                For Each SpaceInModel In MySpaces2
                                    Dim TestSpace As Autodesk.Revit.DB.Mechanical.Space =
                                            TryCast(SpaceInModel, Autodesk.Revit.DB.Mechanical.Space)
                                    If TestSpace.IsPointInSpace(New XYZ(spaceExtents.Point.X + MyLinkedTransform.X,
                                                                        spaceExtents.Point.Y + MyLinkedTransform.Y,
                                                                        firstLevel.ProjectElevation)) Then
                                        CheckRoomBeforeInsert = True
                                        Exit For
                                    End If
                                Next
                                ' This Continue For sits outside the inner loop, so it skips to
                                ' the next source room and creates nothing for this one.
                                If CheckRoomBeforeInsert Then Continue For

                            End If


                            ' NewSpace places the space on the matched level at the shifted XY
                            ' point.
                            Dim newSpace As Autodesk.Revit.DB.Mechanical.Space = MyDoc.Create.NewSpace(firstLevel, spacelocation)
                            newSpace.Number = targetRoom.Number
                            newSpace.Name = targetRoom.Name.ToString
                            ' InStr returns the position of the number in the name, and any
                            ' non-zero position counts as True. The name then loses as many
                            ' trailing characters as the number has. For example, "Office 101"
                            ' with number "101" becomes "Office".
                            If InStr(newSpace.Name, newSpace.Number.ToString) Then newSpace.Name = targetRoom.Name.Substring(0, Len(targetRoom.Name) - Len(targetRoom.Number.ToString)).Trim


                            ' The sentinel is reset so the same nearest-elevation search can be
                            ' reused for the upper limit.
                            firstLevelElevation = -1
                            Dim upperLevel As Autodesk.Revit.DB.Level
                            For Each thisLevel As Element In LevelSet
                                Dim levelToCheck As Level = TryCast(thisLevel, Level)
                                ' If the source room has no upper limit, the new space's own level
                                ' is used as its upper limit.
                                If targetRoom.UpperLimit Is Nothing Then
                                    upperLevel = newSpace.Level
                                    Exit For
                                End If
                                Dim checkElevation = Math.Abs(levelToCheck.Elevation - (targetRoom.UpperLimit.ProjectElevation + MyLinkedTransform.Z))
                                If (firstLevelElevation = -1) Or checkElevation < firstLevelElevation Then
                                    upperLevel = levelToCheck
                                    firstLevelElevation = checkElevation
                                End If
                            Next

                            If upperLevel IsNot Nothing Then
                                newSpace.UpperLimit = upperLevel
                            End If
                            ' The offsets are copied after the upper limit is set, so LimitOffset
                            ' is measured from the level just assigned.
                            newSpace.BaseOffset = targetRoom.BaseOffset
                            newSpace.LimitOffset = targetRoom.LimitOffset

                            ' If this parameter is missing or cannot be set, the failure is
                            ' ignored and the space is kept.
                            Try
                                newSpace.get_Parameter(BuiltInParameter.ROOM_AREA_SCHEME_NAME).Set(1)
                            Catch ex As Exception

                            End Try


                        Catch ex As Exception
                            ' A failure on one room is reported and the loop goes on, so the rest
                            ' of the batch is still created in the same transaction.
                            MsgBox(ex.Message)
                        End Try
                    Next
                    ' Only the first document with a matching file name is processed.
                    Exit For
                End If
            Next
        Catch ex As Exception
            MsgBox("Error: " & ex.Message)
        End Try
        SpaceProgressBar.Value = 0
        ProgressLabel.Text = ""
        Refresh()
        ' The commit runs on every path that reaches here, including after the outer error
        ' message, so any spaces already created are kept.
        MyTransaction.Commit()
        Me.Close()
        ' This confirmation is shown once the form has closed, whether or not any room failed.
        MsgBox("Done Copying elements.  Verify new spaces in a space schedule.", MsgBoxStyle.ApplicationModal, "Raytrace Move")
    End Sub

    ''' <summary>
    ''' Returns a fresh set, built on each call, of the active document's non-type elements whose
    ''' own category is exactly the requested one.
    ''' </summary>
    Public Function GetElementSetFromCategory(CategoryToFilter As BuiltInCategory) As ElementSet
        Dim ReturnElementSet As New ElementSet
        ReturnElementSet.Clear()

        Dim collector As New FilteredElementCollector(MyDoc)

        Dim filter As ElementCategoryFilter = New ElementCategoryFilter(CategoryToFilter)
        ' The inverted class filter drops ElementType objects, so for levels only actual level
        ' instances remain and level types are left out.
        Dim instance As ElementClassFilter = New ElementClassFilter(GetType(ElementType), True)
        Dim andFilter As LogicalAndFilter = New LogicalAndFilter(filter, instance)
        Dim ElemList As ICollection(Of Element) = collector.WherePasses(andFilter).ToElements()

        Dim elem As Element

        For Each elem In ElemList
            ' The category Id value is compared with the enum value, so only elements whose
            ' category is exactly the one asked for are kept.
            If elem.Category.Id.Value = CategoryToFilter Then
                ReturnElementSet.Insert(elem)
            End If
        Next
        GetElementSetFromCategory = ReturnElementSet
    End Function

    ''' <summary>
    ''' Copies MEP spaces from the chosen document as new spaces in the active one. It uses the same
    ''' offset, level matching, duplicate check and name handling as the room copy, and also copies
    ''' the heating, cooling, airflow, lighting and occupancy values.
    ''' </summary>
    Private Sub RunSpaceCopy()
        Try
            ' No transaction is open yet at this point, so leaving early needs no rollback.
            If Me.DocumentListBox.SelectedItem Is Nothing Then
                MsgBox("Please select a document first.")
                Exit Sub
            End If
            Dim DocSelected As String = Me.DocumentListBox.SelectedItem

            Dim LinkedDocument As Document = Nothing
            Dim LinkedView3D As View3D = Nothing
            For Each doc As Document In Me.docs
                If System.IO.Path.GetFileName(doc.PathName) = DocSelected Then
                    LinkedDocument = doc

                    Dim MyLinkedTransform = GetLinkTransformXYZ(LinkedDocument)

                    Dim collector As New FilteredElementCollector(doc)
                    Dim MySpaces As ICollection(Of Element) = collector.WherePasses(New ElementCategoryFilter(BuiltInCategory.OST_MEPSpaces)).ToElements()


                    ' The transaction opens only after the source document is found, and it is
                    ' committed once, after all of its spaces have been processed.
                    Dim MyTransaction As New Autodesk.Revit.DB.Transaction(MyDoc)
                    MyTransaction.Start("Copy Spaces")

                    Dim thisRoom As Autodesk.Revit.DB.Element
                    For Each thisRoom In MySpaces

                        Dim targetSpace As Autodesk.Revit.DB.Mechanical.Space =
                           TryCast(thisRoom, Autodesk.Revit.DB.Mechanical.Space)

                        ' A source space without a point location is skipped.
                        Dim spaceExtents As LocationPoint = TryCast(targetSpace.Location, LocationPoint)
                        If spaceExtents Is Nothing Then Continue For
                        Dim spacelocation As New UV(spaceExtents.Point.X + MyLinkedTransform.X,
                                                    spaceExtents.Point.Y + MyLinkedTransform.Y)
                        Try

                            ' The level set is rebuilt for every source space. The result is the
                            ' same each time, since the run adds spaces but no levels.
                            Dim LevelSet As ElementSet = GetElementSetFromCategory(BuiltInCategory.OST_Levels)


                            Dim firstLevelElevation As Double = -1
                            Dim firstLevel As Autodesk.Revit.DB.Level
                            For Each thisLevel As Element In LevelSet
                                Dim levelToCheck As Level = TryCast(thisLevel, Level)
                                Dim checkElevation = Math.Abs(levelToCheck.Elevation - (targetSpace.Level.ProjectElevation + MyLinkedTransform.Z))
                                ' The nearest-elevation choice works the same way as in the room
                                ' copy, using the source space's level plus the link Z offset.
                                If firstLevelElevation = -1 Or checkElevation < firstLevelElevation Then
                                    firstLevel = levelToCheck
                                    firstLevelElevation = checkElevation
                                End If
                            Next

                            Dim CheckRoomBeforeInsert As Boolean = False
                            If CheckBox1.Checked = True Then

                                Dim collector2 As New FilteredElementCollector(MyDoc)
                                Dim MySpaces2 As ICollection(Of Element) = collector2.WherePasses(New ElementCategoryFilter(BuiltInCategory.OST_MEPSpaces)).ToElements()

                                For Each SpaceInModel In MySpaces2
                                    Dim TestSpace As Autodesk.Revit.DB.Mechanical.Space = TryCast(SpaceInModel, Autodesk.Revit.DB.Mechanical.Space)
                                    If TestSpace.IsPointInSpace(New XYZ(spaceExtents.Point.X + MyLinkedTransform.X,
                                                                        spaceExtents.Point.Y + MyLinkedTransform.Y,
                                                                        firstLevel.ProjectElevation)) Then
                                        CheckRoomBeforeInsert = True
                                        Exit For
                                    End If
                                Next
                                ' This skips the current source space when an existing space
                                ' already contains its shifted point.
                                If CheckRoomBeforeInsert Then Continue For

                            End If


                            Dim newSpace As Autodesk.Revit.DB.Mechanical.Space = MyDoc.Create.NewSpace(firstLevel, spacelocation)
                            newSpace.Number = targetSpace.Number
                            newSpace.Name = targetSpace.Name.ToString
                            ' Trailing number characters are stripped here just as in the room
                            ' copy.
                            If InStr(newSpace.Name, newSpace.Number.ToString) Then newSpace.Name = targetSpace.Name.Substring(0, Len(targetSpace.Name) - Len(targetSpace.Number.ToString)).Trim

                            newSpace.BaseOffset = targetSpace.BaseOffset
                            newSpace.CeilingReflectance = targetSpace.CeilingReflectance
                            newSpace.ConditionType = targetSpace.ConditionType
                            newSpace.DesignCoolingLoad = targetSpace.DesignCoolingLoad
                            newSpace.DesignExhaustAirflow = targetSpace.DesignExhaustAirflow
                            newSpace.DesignHVACLoadperArea = targetSpace.DesignHVACLoadperArea
                            newSpace.DesignOtherLoadperArea = targetSpace.DesignOtherLoadperArea
                            newSpace.DesignReturnAirflow = targetSpace.DesignReturnAirflow
                            newSpace.DesignSupplyAirflow = targetSpace.DesignSupplyAirflow
                            newSpace.FloorReflectance = targetSpace.FloorReflectance
                            newSpace.LightingCalculationWorkplane = targetSpace.LightingCalculationWorkplane
                            newSpace.LimitOffset = targetSpace.LimitOffset
                            newSpace.ReturnAirflow = targetSpace.ReturnAirflow
                            newSpace.SpaceType = targetSpace.SpaceType
                            ' As in the room path, the upper limit is matched by elevation to a
                            ' level in the active model.
                            firstLevelElevation = -1
                            Dim upperLevel As Autodesk.Revit.DB.Level = Nothing
                            If targetSpace.UpperLimit IsNot Nothing Then
                                For Each thisLevel As Element In LevelSet
                                    Dim levelToCheck As Level = TryCast(thisLevel, Level)
                                    Dim checkElevation = Math.Abs(levelToCheck.Elevation - (targetSpace.UpperLimit.ProjectElevation + MyLinkedTransform.Z))
                                    If firstLevelElevation = -1 Or checkElevation < firstLevelElevation Then
                                        upperLevel = levelToCheck
                                        firstLevelElevation = checkElevation
                                    End If
                                Next
                            End If
                            If upperLevel IsNot Nothing Then
                                newSpace.UpperLimit = upperLevel
                            End If
                            newSpace.WallReflectance = targetSpace.WallReflectance
                            ' The unit settings are copied before the values that follow them.
                            newSpace.LightingLoadUnit = targetSpace.LightingLoadUnit
                            newSpace.OccupancyUnit = targetSpace.OccupancyUnit

                            ' Each of these values has its own Try, so if one assignment throws,
                            ' only that value is skipped and the others are still copied.
                            Try
                                newSpace.AreaperPerson = targetSpace.AreaperPerson
                            Catch ex As Exception

                            End Try

                            Try
                                newSpace.NumberofPeople = targetSpace.NumberofPeople
                            Catch ex As Exception

                            End Try
                            newSpace.PowerLoadUnit = targetSpace.PowerLoadUnit
                            Try
                                newSpace.DesignPowerLoad = targetSpace.DesignPowerLoad
                            Catch ex As Exception

                            End Try
                            Try
                                newSpace.LatentHeatGainperPerson = targetSpace.LatentHeatGainperPerson
                            Catch ex As Exception

                            End Try
                            Try
                                newSpace.SensibleHeatGainperPerson = targetSpace.SensibleHeatGainperPerson
                            Catch ex As Exception

                            End Try

                            Try
                                ' As in the room copy, a failure to set this parameter is ignored.
                                newSpace.get_Parameter(BuiltInParameter.ROOM_AREA_SCHEME_NAME).Set(1)
                            Catch ex As Exception

                            End Try


                        Catch ex As Exception
                            ' Reports a per-space failure and moves on to the next source space.
                            MsgBox(ex.Message)
                        End Try
                    Next
                    MyTransaction.Commit()
                    Exit For

                End If
            Next
            ' The form closes after the loop, even if no listed document matched.
            Me.Close()
            MsgBox("Done Copying elements.  Verify new spaces in a space schedule.", MsgBoxStyle.ApplicationModal, "Raytrace Move")
        Catch ex As Exception
            MsgBox("Error: " & ex.Message)
        End Try
    End Sub

    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub


    ''' <summary>
    ''' Finds the first Revit link instance in the active model whose loaded document is the given
    ''' document, and returns that instance's transform origin. If none matches, for example
    ''' when the document is only open and not linked, it returns zero.
    ''' </summary>
    Private Function GetLinkTransformXYZ(MyLink As Document) As XYZ
        Dim LinkLocation As New XYZ(0, 0, 0)

        Dim isLinkInstancesCollector As New FilteredElementCollector(MyDoc)
        Dim linkInstancesList As ICollection(Of Element) = isLinkInstancesCollector.WherePasses(New ElementCategoryFilter(BuiltInCategory.OST_RvtLinks)).ToElements()


        For Each thisLink As Element In linkInstancesList
            Dim instanceType = TryCast(thisLink, Instance)
            If Not instanceType Is Nothing Then
                Dim SimpleInstanceLinkType As Autodesk.Revit.DB.Element = MyDoc.GetElement(instanceType.GetTypeId())
                Dim SimpleLinkType As String = SimpleInstanceLinkType.Name

                ' The link whose loaded document is MyLink matches; the first such link in
                ' collector order is the one used.
                If TryCast(instanceType, RevitLinkInstance)?.GetLinkDocument()?.Equals(MyLink) = True Then
                    Dim LinkTransform As Transform = instanceType.GetTransform()
                    LinkLocation = New XYZ(LinkTransform.Origin.X, LinkTransform.Origin.Y, LinkTransform.Origin.Z)
                    Exit For
                End If
            End If

        Next

        Return LinkLocation
    End Function

End Class
