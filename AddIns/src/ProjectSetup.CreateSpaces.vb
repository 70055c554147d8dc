Imports System.IO
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Architecture

Imports Autodesk.Revit.DB.Analysis


Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form

    ' Space Tools Tab

    Private Sub CreateSpacesButton_Click(sender As Object, e As EventArgs) Handles CreateSpacesButton.Click

        Dim TargetModel As Document


        Dim exSpaces As ICollection(Of Element)
        ' Collected before the transaction starts and used only by the purge below. The copy
        ' methods take their own collection of existing spaces later.
        exSpaces = ReturnElementCollectionFromCategory(BuiltInCategory.OST_MEPSpaces, MyDoc)

        Dim lcSpace As Element

        Dim st As Transaction
        ' One transaction wraps the purge and whichever creation branch runs. RunSpaceCopy and
        ' RunRoomCopy open none of their own, so everything is committed together at the end of
        ' this handler.
        st = New Transaction(MyDoc, "Space Create")

        st.Start()

        ProgressLabel.Text = ""
        ProgressLabel.Visible = True

        SpaceProgressBar.Value = 0
        SpaceProgressBar.Visible = True


        'delete exisitng spaces if checked
        If PurgeExistingSpacesCheckBox.Checked Then

            ' Each delete has its own Try, so a space that cannot be deleted is silently left in
            ' place and the remaining ones are still processed.
            For Each lcSpace In exSpaces
                Try
                    MyDoc.Delete(lcSpace.Id)
                Catch ex As Exception

                End Try
            Next

        End If

        Dim nCr As Autodesk.Revit.Creation.Document

        Dim ActiveViewPhase As Phase
        Dim ActiveViewPhaseParameter As Parameter


        Dim levelsInProject As ICollection(Of Element)
        Dim levelListStruct() As LevelMap
        Dim levelListCount As Integer
        Dim currentView As View
        Dim addLevel As Boolean


        Dim MyLevel As Level


        If CopyLinkedSpacesRadio.Checked Then

            ' If the helper returns early, for example with no linked model selected, control
            ' still comes back here and the transaction is committed, so any purge above is kept.
            RunSpaceCopy()

        ElseIf CopyLinkedRoomsRadio.Checked = True Or CopyCurrentModelRoomsRadioButton.Checked = True Then

            RunRoomCopy()

        ElseIf SpacesAutoCreateRadioButton.Checked Then

            ' The creation object of the active UI document; NewSpaces2 below is called on it once
            ' per level.
            nCr = MyApp.ActiveUIDocument.Document.Create

            'Gets the phase of the active view by grabbing the Phase parameter from the active view
            ActiveViewPhaseParameter = MyDoc.ActiveView.Parameter(BuiltInParameter.VIEW_PHASE)

            ' A view with no phase parameter gets only the message below. The transaction is still
            ' committed, so deletions made by the purge remain.
            If ActiveViewPhaseParameter IsNot Nothing Then

                ActiveViewPhase = MyDoc.GetElement(ActiveViewPhaseParameter.AsElementId)

                levelsInProject = ReturnElementCollectionFromCategory(BuiltInCategory.OST_Levels, MyDoc)

                levelListCount = 0
                ReDim levelListStruct(0)
                currentView = MyDoc.ActiveView

                If levelsInProject IsNot Nothing Then
                    ' The maximum is the number of levels, but the value only advances when
                    ' NewSpaces2 succeeds, so the bar can stop short of full.
                    SpaceProgressBar.Maximum = levelsInProject.Count
                End If

                For Each lcSpace In levelsInProject
                    ' TryCast gives Nothing for a non-Level element. That case falls into the Try
                    ' below, where the failure is swallowed.
                    MyLevel = TryCast(lcSpace, Level)
                    Try
                        ' Creates spaces for the enclosed regions of one level in the active
                        ' view's phase. A level that throws is skipped without any report.
                        nCr.NewSpaces2(MyLevel, ActiveViewPhase, currentView)
                        SpaceProgressBar.Value += 1
                        ProgressLabel.Text = "Processing Spaces for Each Level"
                        SpaceProgressBar.Refresh()
                        ProgressLabel.Refresh()
                        ' Lets the form repaint the bar and label between levels, because the
                        ' whole loop runs on the UI thread.
                        Application.DoEvents()

                    Catch ex As Exception

                    End Try

                Next

            Else
                MsgBox("Please open a view first that is set to the Phase on which to create all the new spaces", vbApplicationModal, "Open a View with a Phase Setting.")
            End If


        Else


        End If


        ' Commits every deletion and creation made in any branch, including the no-op Else branch,
        ' unless a linked copy was asked for with no linked model selected.
        If (CopyLinkedSpacesRadio.Checked Or CopyLinkedRoomsRadio.Checked) And LinkedModelComboBox.Text = "" Then
            st.RollBack()
        Else
            st.Commit()
        End If

        ProgressLabel.Text = ""
        ProgressLabel.Visible = False

        SpaceProgressBar.Visible = False

        ' Shown on every path, even when nothing was created or the user was sent back with a
        ' message.
        MsgBox("Done creating spaces.  Verify spaces in a space schedule.  If spaces were not created, verify the linked model is 'Room Bounding' and that a space tag exists in the project.", vbApplicationModal, "Space Creation")

    End Sub

    ''' <summary>
    ''' Creates a host space at the location of each room in the chosen source model, which is
    ''' either the host itself or a linked document. For each room it finds the host level nearest
    ''' to the room's level after the link's vertical offset and moves the point by the link's
    ''' offset and rotation. Unless asked to check, it does not test whether a space already exists
    ''' there. It then copies number, name, limits and offsets. It runs inside the caller's
    ''' transaction.
    ''' </summary>
    Private Sub RunRoomCopy()

        Dim currentStep As String
        ' currentStep is advanced through labelled stages so the reported error shows where the
        ' failure happened.
        currentStep = "S1"


        Dim wrongPhase As Boolean
        Dim currentXform As Transform
        Dim zVect As XYZ

        Dim currentVal As Integer = 0
        Dim outString As String
        outString = ""
        ' errorCount counts every failed room, but outString keeps only the most recent error's
        ' message.
        Dim errorCount As Integer = 0

        Try


            Dim TargetModel As Document

            If CopyCurrentModelRoomsRadioButton.Checked Then

                TargetModel = MyDoc

            Else

                ' An empty selection exits before any room is read. The caller still commits its
                ' transaction.
                If LinkedModelComboBox.Text = "" Then
                    MsgBox("Select a linked model.", vbApplicationModal, "No Linked Model Selected")
                    Exit Sub
                End If

                TargetModel = GetDocumentFromDocumentName(LinkedModelComboBox.Text)

            End If
            currentStep = "S2"

            ' Starts empty, so when no link matches below, no room phase is remapped and every
            ' room keeps the active view's phase.
            Dim phaseMap As New Dictionary(Of ElementId, ElementId)

            Dim existingSpacesCollector As ICollection(Of Element)
            ' A single snapshot taken before the loop. Spaces created in this loop are not in it,
            ' so two rooms whose points fall in the same place both get a space.
            existingSpacesCollector = New FilteredElementCollector(MyDoc) _
                    .WherePasses(New ElementCategoryFilter(BuiltInCategory.OST_MEPSpaces)) _
                    .ToElements()


            Dim lcRoom As Element


            Dim linkedModels As IList(Of Element) = New FilteredElementCollector(MyDoc) _
                        .OfCategory(BuiltInCategory.OST_RvtLinks) _
                        .OfClass(GetType(RevitLinkType)) _
                        .ToElements()

            currentStep = "S3"

            ' Takes the phase map of a link type whose name, with or without its extension, is an
            ' open document's title and whose document's file name equals the combo box text. The last such match wins,
            ' and failures are ignored.
            For Each lcRoom In linkedModels
                Try
                    Dim linkedModel As RevitLinkType
                    linkedModel = TryCast(lcRoom, RevitLinkType)
                    Dim lcDoc As Document

                    For Each currentDoc As Document In MyApp.Application.Documents

                        If linkedModel.Name = currentDoc.Title OrElse Path.GetFileNameWithoutExtension(linkedModel.Name) = currentDoc.Title Then

                            If Path.GetFileName(currentDoc.PathName).ToLower = LinkedModelComboBox.Text.ToLower Then
                                phaseMap = linkedModel.GetPhaseMap()
                                Exit For
                            End If

                        End If


                    Next

                Catch ex As Exception

                End Try
            Next

            Dim targetView As View3D

            currentStep = "S4"

            targetView = Nothing

            ' zVect supplies the X/Y shift for room points and the Z shift added to level
            ' elevations. currentXform supplies the rotation angle and the rotation centre.
            zVect = GetLinkTransformXYZ(TargetModel)
            currentXform = GetLinkTransform(TargetModel)

            currentStep = "S5"
            Dim fec As FilteredElementCollector
            fec = New FilteredElementCollector(TargetModel)


            Dim categoryFilter As ElementCategoryFilter
            categoryFilter = New ElementCategoryFilter(BuiltInCategory.OST_Rooms)

            currentStep = "S6"

            Dim lcElements As ICollection(Of Element)
            ' Every element of the Rooms category in the source model. Each becomes at most one
            ' host space.
            lcElements = fec.WherePasses(categoryFilter).ToElements()


            Dim levelsInProject As ICollection(Of Element)
            levelsInProject = ReturnElementCollectionFromCategory(BuiltInCategory.OST_Levels, MyDoc)

            currentStep = "S7"

            If lcElements IsNot Nothing Then
                SpaceProgressBar.Maximum = lcElements.Count
            End If

            currentStep = "S8"

            Dim matchPhases As Boolean
            ' Read once, so changing the checkbox while the loop runs has no effect.
            matchPhases = OnlyRoomsOfSamePhaseCheckBox.Checked

            For Each roomElement As Element In lcElements

                Dim sourcePhase As Element = Nothing
                Dim ActiveViewPhase As Phase = Nothing
                Dim linkedPhase As Phase = Nothing
                Dim phaseMapped As Boolean = False

                Try
                    ' Each room starts from the active view's phase, and linkedPhase keeps that
                    ' value for the comparison made later. If the view has no phase parameter,
                    ' both stay Nothing.
                    sourcePhase = MyDoc.GetElement(MyDoc.ActiveView.Parameter(BuiltInParameter.VIEW_PHASE).AsElementId)

                    ActiveViewPhase = TryCast(sourcePhase, Phase)
                    linkedPhase = ActiveViewPhase

                Catch ex As Exception

                End Try


                '1st step find matching phase object in this model


                For Each pair As KeyValuePair(Of ElementId, ElementId) In phaseMap

                    Try
                        ' Replaces ActiveViewPhase with the host phase whose map value equals the
                        ' room's phase. The code treats keys as host phase ids and values as
                        ' source phase ids.
                        If pair.Value = roomElement.Parameter(BuiltInParameter.ROOM_PHASE).AsElementId Then
                            sourcePhase = MyDoc.GetElement(pair.Key)
                            ActiveViewPhase = TryCast(sourcePhase, Phase)
                            phaseMapped = True
                            Exit For
                        End If

                    Catch ex As Exception

                    End Try


                Next
                ' Progress advances before the room is checked, so skipped rooms still move the
                ' bar.
                currentVal = currentVal + 1
                SpaceProgressBar.Value = currentVal
                ProgressLabel.Text = "Processing Room/Space " & currentVal & "/" & lcElements.Count
                SpaceProgressBar.Refresh()
                ProgressLabel.Refresh()
                Application.DoEvents()


                Dim currentRoom As Room
                currentRoom = TryCast(roomElement, Room)

                currentStep = "S9"

                Dim lp As LocationPoint
                lp = TryCast(currentRoom.Location, LocationPoint)

                currentStep = "S10"

                ' A room without a point location, such as an unplaced room, is skipped without
                ' counting an error.
                If lp Is Nothing Then
                    Continue For
                End If


                currentStep = "S11"
                Try


                    Dim LcLvl As Element

                    Dim nvLevel As Level
                    ' cVal = -1 marks "no level yet". Distances are never negative, so the first
                    ' level is always taken and later ones replace it only when strictly closer.
                    Dim cVal As Double = -1

                    currentStep = "S12"

                    For Each LcLvl In levelsInProject

                        Dim nvCheck As Level
                        nvCheck = TryCast(LcLvl, Level)
                        Dim checkDist As Double

                        ' Example: host levels at 0, 12 and 24, a room level at 10 and zVect.Z of
                        ' 3 give a target of 13. The distances are 13, 1 and 11, so the level at
                        ' 12 is chosen.
                        checkDist = Math.Abs(nvCheck.ProjectElevation - (currentRoom.Level.ProjectElevation + zVect.Z))


                        If cVal = -1 Or checkDist < cVal Then
                            nvLevel = nvCheck
                            cVal = checkDist
                        End If
                    Next

                    currentStep = "S13"

                    Dim linkAngle As Double
                    ' The link's rotation about Z is taken from its X basis vector. For example,
                    ' BasisX = (0, 1, 0) gives Atan2(1, 0) = π/2, a quarter turn.
                    linkAngle = Math.Atan2(currentXform.BasisX.Y, currentXform.BasisX.X)

                    currentStep = "S14"
                    Dim pLoc As XYZ
                    ' The point is shifted in X and Y by the link offset, and its Z is replaced by
                    ' the matched host level's elevation, so the space lands on that level.
                    pLoc = New XYZ(lp.Point.X + zVect.X, lp.Point.Y + zVect.Y, nvLevel.ProjectElevation)


                    currentStep = "S15"

                    Dim org As XYZ
                    org = currentXform.Origin

                    currentStep = "S16"

                    Dim axis As Line
                    axis = Line.CreateBound(New XYZ(org.X, org.Y, 0), New XYZ(org.X, org.Y, 1))

                    currentStep = "S17"
                    Dim lcTrans As Transform
                    ' Rotates the shifted point by the link angle about the transform origin. With
                    ' angle 0 the point is unchanged.
                    lcTrans = Transform.CreateRotationAtPoint(XYZ.BasisZ, linkAngle, org)

                    pLoc = lcTrans.OfPoint(pLoc)

                    currentStep = "S18"
                    Dim pLoc2 As UV
                    ' NewSpace takes a plan point, so only X and Y of the rotated point are kept.
                    pLoc2 = New UV(pLoc.X, pLoc.Y)


                    currentStep = "S19"
                    'check to see if the space exists

                    Dim SpaceExists As Boolean
                    SpaceExists = False

                    Dim p1 As XYZ
                    Dim useCreateSpace As Boolean
                    useCreateSpace = CreateSpacesIfDontExistCheckBox.Checked

                    If useCreateSpace Then

                        For Each Space2 In existingSpacesCollector

                            Dim existingSpace As Mechanical.Space
                            existingSpace = TryCast(Space2, Mechanical.Space)

                            ' The full 3D point, at the level elevation, is tested against each
                            ' existing space. The first hit stops the search and skips this room.
                            If existingSpace.IsPointInSpace(pLoc) Then
                                SpaceExists = True
                                Exit For

                            End If
                        Next

                    End If

                    If SpaceExists Then
                        Continue For
                    End If

                    currentStep = "S20"

                    Dim createMatched As Mechanical.Space
                    Dim StringValue As String
                    createMatched = Nothing

                    ' With matching on, a space is created only when the room's own phase, mapped
                    ' to the host for a linked model, equals the active view phase.
                    ' With matching off, the mapped phase is passed to NewSpace when there is one.
                    If matchPhases Then


                        If ActiveViewPhase IsNot Nothing And linkedPhase IsNot Nothing Then
                            If (TargetModel Is MyDoc AndAlso roomElement.Parameter(BuiltInParameter.ROOM_PHASE).AsElementId = linkedPhase.Id) OrElse (TargetModel IsNot MyDoc AndAlso phaseMapped AndAlso ActiveViewPhase.Id = linkedPhase.Id) Then
                                createMatched = MyDoc.Create.NewSpace(nvLevel, pLoc2)

                            End If

                        End If

                    Else

                        If ActiveViewPhase IsNot Nothing Then
                            createMatched = MyDoc.Create.NewSpace(nvLevel, ActiveViewPhase, pLoc2)
                        Else
                            createMatched = MyDoc.Create.NewSpace(nvLevel, pLoc2)
                        End If

                    End If

                    ' No space is created when the phases differ, and such a room is skipped
                    ' without counting an error.
                    If createMatched Is Nothing Then

                        Continue For

                    End If

                    currentStep = "S21"


                    createMatched.Number = currentRoom.Number

                    createMatched.Name = currentRoom.Name.ToString


                    currentStep = "S22"

                    ' InStr returns the position of the number inside the name, and any non-zero
                    ' value counts as True. The name then loses as many trailing characters as the
                    ' number has. For example, "Office 101" with number "101" becomes "Office".
                    If InStr(createMatched.Name, createMatched.Number.ToString) Then

                        createMatched.Name = currentRoom.Name.Substring(0, Len(currentRoom.Name) - Len(currentRoom.Number.ToString())).Trim

                    End If

                    currentStep = "S23"
                    Dim nvLevel2 As Level
                    ' Reuses the nearest-level search for the room's upper limit. A room with no
                    ' upper limit makes the space's upper limit its own level; this happens on the
                    ' first pass, before any distance is measured.
                    cVal = -1
                    For Each LcLvl In levelsInProject

                        Dim nvCheck As Level
                        nvCheck = TryCast(LcLvl, Level)

                        If currentRoom.UpperLimit Is Nothing Then
                            nvLevel2 = createMatched.Level
                            Exit For
                        End If

                        Dim checkDist As Double
                        checkDist = Math.Abs(nvCheck.ProjectElevation - (currentRoom.UpperLimit.ProjectElevation + zVect.Z))

                        If cVal = -1 Or checkDist < cVal Then
                            nvLevel2 = nvCheck
                            cVal = checkDist
                        End If
                    Next


                    ' nvLevel2 is still Nothing only when the host has no levels, and then the
                    ' upper limit is left as created.
                    If nvLevel2 Is Nothing Then
                    Else
                        createMatched.UpperLimit = nvLevel2
                    End If

                    currentStep = "S24"
                    createMatched.BaseOffset = currentRoom.BaseOffset

                    currentStep = "S25"
                    ' A LimitOffset the space rejects is ignored, and the space keeps the rest of
                    ' its copied values.
                    Try
                        createMatched.LimitOffset = currentRoom.LimitOffset
                    Catch ex As System.Exception
                        Dim StringValue3 As String = ""
                    End Try

                    currentStep = "S26"
                    Try
                        ' A failure to set this parameter is ignored, and the room is not counted
                        ' as an error.
                        createMatched.Parameter(BuiltInParameter.ROOM_CALCULATION_TYPE).Set(1)
                    Catch ex As System.Exception
                        Dim StringValue2 As String
                    End Try

                Catch ex As Exception
                    ' Any failure from the level search onward lands here. A space created before
                    ' the failure stays in the model with whatever values were already set.
                    errorCount = errorCount + 1
                    outString = ("Error Code " & currentStep & ": " & ex.Message)
                End Try

            Next

            If errorCount > 0 Then
                MsgBox(errorCount & " errors transferring parameter data were encountered.  Please verify in a space schedule whether the spaces were created properly.  Contact support if this continues to occur." & vbCrLf & vbCrLf & outString, vbApplicationModal, "Errors Encountered")
            End If

        Catch ex As Exception
            ' A failure outside the per-room Try ends the whole loop. Spaces made up to that point
            ' remain and are committed by the caller.
            MsgBox("Error: " & ex.Message, vbApplicationModal)
        End Try

        ' Resets progress for the next run. Hiding the bar and label is left to the caller.
        SpaceProgressBar.Value = 0
        ProgressLabel.Text = ""
        Me.Refresh()


    End Sub


    ''' <summary>
    ''' Copies every space from the selected linked model into the host. It places each one on the
    ''' nearest host level at the link-shifted and rotated point, and it skips points already inside
    ''' an existing host space when asked to. It then transfers the space's number, name, offsets
    ''' and HVAC and lighting properties. Unlike RunRoomCopy, it does no phase mapping and always
    ''' creates in the default phase. It runs inside the caller's transaction.
    ''' </summary>
    Private Sub RunSpaceCopy()

        Dim currentVal As Integer
        currentVal = 0

        Dim currentStep As String
        currentStep = "E1"
        Dim outString As String = ""
        Try


            ' Only linked models are supported here. An empty selection returns before anything is
            ' created.
            If LinkedModelComboBox.Text = "" Then
                MsgBox("Select a linked model.", vbApplicationModal, "No Linked Model Selected")
                Exit Sub
            End If

            Dim TargetModel As Document
            TargetModel = GetDocumentFromDocumentName(LinkedModelComboBox.Text)

            Dim targetView As View3D
            targetView = Nothing

            Dim currentXform As Transform
            currentXform = GetLinkTransform(TargetModel)

            Dim zVect As XYZ
            zVect = GetLinkTransformXYZ(TargetModel)

            Dim fec As FilteredElementCollector

            fec = New FilteredElementCollector(TargetModel)

            Dim categoryFilter As ElementCategoryFilter
            categoryFilter = New ElementCategoryFilter(BuiltInCategory.OST_MEPSpaces)

            Dim lcElements As ICollection(Of Element)
            ' The source spaces. Each produces at most one host space.
            lcElements = fec.WherePasses(categoryFilter).ToElements()

            If lcElements IsNot Nothing Then
                SpaceProgressBar.Maximum = lcElements.Count
            End If

            Dim levelsInProject As ICollection(Of Element)
            levelsInProject = ReturnElementCollectionFromCategory(BuiltInCategory.OST_Levels, MyDoc)

            ' A snapshot of host spaces, taken after any purge in the caller. Spaces created
            ' during this loop are not added to it.
            Dim existingSpacesCollector As ICollection(Of Element)
            existingSpacesCollector = New FilteredElementCollector(MyDoc) _
                    .WherePasses(New ElementCategoryFilter(BuiltInCategory.OST_MEPSpaces)) _
                    .ToElements()
            currentStep = "E2"

            Dim errorCount As Integer
            ' errorCount counts failures from both the inner and outer Try blocks, while outString keeps
            ' only the last message.
            errorCount = 0

            For Each lcRoom As Element In lcElements

                currentVal = currentVal + 1
                SpaceProgressBar.Value = currentVal
                ProgressLabel.Text = "Processing Space " & currentVal & "/" & lcElements.Count
                SpaceProgressBar.Refresh()
                ProgressLabel.Refresh()
                Application.DoEvents()

                Dim currentRoom As Mechanical.Space
                ' The TryCast gives Nothing for a non-space element. The next line then throws
                ' outside the inner Try, and the outer Catch ends the loop.
                currentRoom = TryCast(lcRoom, Mechanical.Space)

                Dim lp As LocationPoint
                lp = TryCast(currentRoom.Location, LocationPoint)

                If lp Is Nothing Then
                    Continue For
                End If

                currentStep = "E3"
                Try

                    Dim LcLvl As Element

                    Dim nvLevel As Level
                    Dim cVal As Double = -1


                    ' The same nearest-level search as in RunRoomCopy, using the source space's
                    ' level elevation plus the link's Z offset.
                    For Each LcLvl In levelsInProject

                        Dim nvCheck As Level
                        nvCheck = TryCast(LcLvl, Level)
                        Dim checkDist As Double

                        checkDist = Math.Abs(nvCheck.ProjectElevation - (currentRoom.Level.ProjectElevation + zVect.Z))


                        If cVal = -1 Or checkDist < cVal Then
                            nvLevel = nvCheck
                            cVal = checkDist
                        End If
                    Next


                    Dim linkAngle As Double
                    linkAngle = Math.Atan2(currentXform.BasisX.Y, currentXform.BasisX.X)

                    Dim pLoc As XYZ
                    ' Shifted by the link offset in X and Y, at the matched level's elevation,
                    ' then rotated about the link origin, as in RunRoomCopy.
                    pLoc = New XYZ(lp.Point.X + zVect.X, lp.Point.Y + zVect.Y, nvLevel.ProjectElevation)


                    Dim org As XYZ
                    org = currentXform.Origin

                    Dim axis As Line
                    axis = Line.CreateBound(New XYZ(org.X, org.Y, 0), New XYZ(org.X, org.Y, 1))

                    Dim lcTrans As Transform
                    lcTrans = Transform.CreateRotationAtPoint(XYZ.BasisZ, linkAngle, org)

                    pLoc = lcTrans.OfPoint(pLoc)

                    Dim pLoc2 As UV
                    pLoc2 = New UV(pLoc.X, pLoc.Y)

                    'check to see if the space exists

                    Dim SpaceExists As Boolean
                    SpaceExists = False

                    Dim p1 As XYZ
                    Dim useCreateSpace As Boolean
                    useCreateSpace = CreateSpacesIfDontExistCheckBox.Checked
                    currentStep = "E4"

                    ' When the checkbox is off, a space is created even if one already exists at
                    ' the point.
                    If useCreateSpace Then

                        For Each Space2 In existingSpacesCollector

                            Dim existingSpace As Mechanical.Space
                            existingSpace = TryCast(Space2, Mechanical.Space)

                            If existingSpace.IsPointInSpace(pLoc) Then
                                SpaceExists = True
                                Exit For

                            End If
                        Next

                    End If

                    If SpaceExists Then
                        Continue For
                    End If

                    currentStep = "E5"

                    Dim newRoom As Mechanical.Space
                    ' No phase is passed, so the space is created in the default phase whatever
                    ' the source space's phase was.
                    newRoom = MyDoc.Create.NewSpace(nvLevel, pLoc2)


                    currentStep = "E6"
                    newRoom.Number = currentRoom.Number
                    currentStep = "E7"
                    newRoom.Name = currentRoom.Name.ToString

                    currentStep = "E8"

                    ' Same trailing-number strip as in RunRoomCopy. For example, "Lab 204" with
                    ' number "204" becomes "Lab".
                    If InStr(newRoom.Name, newRoom.Number.ToString) Then

                        newRoom.Name = currentRoom.Name.Substring(0, Len(currentRoom.Name) - Len(currentRoom.Number.ToString())).Trim

                    End If

                    currentStep = "E9"
                    ' From here to E19, a failing property aborts the rest of this space's
                    ' transfer through the outer Catch. The space itself stays in the model.
                    newRoom.BaseOffset = currentRoom.BaseOffset
                    currentStep = "E10"
                    newRoom.CeilingReflectance = currentRoom.CeilingReflectance
                    currentStep = "E11"
                    newRoom.ConditionType = currentRoom.ConditionType
                    currentStep = "E12"
                    newRoom.DesignCoolingLoad = currentRoom.DesignCoolingLoad
                    currentStep = "E13"
                    newRoom.DesignExhaustAirflow = currentRoom.DesignExhaustAirflow
                    currentStep = "E14"
                    newRoom.DesignHVACLoadperArea = currentRoom.DesignHVACLoadperArea
                    currentStep = "E15"
                    newRoom.DesignOtherLoadperArea = currentRoom.DesignOtherLoadperArea
                    currentStep = "E16"
                    newRoom.DesignReturnAirflow = currentRoom.DesignReturnAirflow
                    currentStep = "E17"
                    newRoom.DesignSupplyAirflow = currentRoom.DesignSupplyAirflow
                    currentStep = "E18"
                    newRoom.FloorReflectance = currentRoom.FloorReflectance
                    currentStep = "E19"

                    ' Failures in this block are counted and reported, but the properties set
                    ' earlier are kept.
                    Try
                        newRoom.LightingCalculationWorkplane = currentRoom.LightingCalculationWorkplane
                        currentStep = "E20"
                        newRoom.LimitOffset = currentRoom.LimitOffset
                        currentStep = "E21"
                        newRoom.ReturnAirflow = currentRoom.ReturnAirflow
                        currentStep = "E22"
                        newRoom.SpaceType = currentRoom.SpaceType
                        currentStep = "E23"

                        ' The upper limit is set to the nearest host level only when the source
                        ' space has one. Otherwise the new space keeps its default.
                        If currentRoom.UpperLimit IsNot Nothing Then
                            Dim nvLevel2 As Level = Nothing
                            cVal = -1
                            For Each LcLvl In levelsInProject
                                Dim nvCheck As Level
                                nvCheck = TryCast(LcLvl, Level)
                                Dim checkDist As Double
                                checkDist = Math.Abs(nvCheck.ProjectElevation - (currentRoom.UpperLimit.ProjectElevation + zVect.Z))
                                If cVal = -1 Or checkDist < cVal Then
                                    nvLevel2 = nvCheck
                                    cVal = checkDist
                                End If
                            Next
                            If nvLevel2 IsNot Nothing Then
                                newRoom.UpperLimit = nvLevel2
                            End If
                        End If

                        currentStep = "E24"
                        newRoom.WallReflectance = currentRoom.WallReflectance
                        currentStep = "E25"
                        newRoom.LightingLoadUnit = currentRoom.LightingLoadUnit

                        currentStep = "E26"
                        newRoom.OccupancyUnit = currentRoom.OccupancyUnit

                        currentStep = "E27"
                        ' Only the occupancy value that matches the copied unit is transferred.
                        ' The other value is left at its default.
                        If newRoom.OccupancyUnit = OccupancyUnit.AreaPerPerson Then
                            newRoom.AreaperPerson = currentRoom.AreaperPerson
                        ElseIf newRoom.OccupancyUnit = OccupancyUnit.Person Then
                            newRoom.NumberofPeople = currentRoom.NumberofPeople
                        End If

                        currentStep = "E28"
                        newRoom.PowerLoadUnit = currentRoom.PowerLoadUnit

                        currentStep = "E29"
                        ' The design power load is copied only when the new space's power load
                        ' unit was set to Space.
                        If newRoom.PowerLoadUnit = BaseLoadOn.Space Then
                            newRoom.DesignPowerLoad = currentRoom.DesignPowerLoad
                        End If

                        ' The choice is made from the new space's own BaseHeatLoadOn, which is not
                        ' copied from the source.
                        currentStep = "E30"
                        'Only set these if the value is set to be Space, not Surface
                        If newRoom.BaseHeatLoadOn = BaseLoadOn.Space Then
                            newRoom.LatentHeatGainperPerson = currentRoom.LatentHeatGainperPerson
                            newRoom.SensibleHeatGainperPerson = currentRoom.SensibleHeatGainperPerson
                        End If


                        currentStep = "E31"

                        ' This parameter is set last. Its failure lands in the inner Catch and is
                        ' counted.
                        newRoom.Parameter(BuiltInParameter.ROOM_CALCULATION_TYPE).Set(1)

                    Catch ex As Exception
                        errorCount = errorCount + 1
                        outString = "Error Code:" & currentStep & " - " & ex.Message
                    End Try


                Catch ex As Exception
                    errorCount = errorCount + 1
                    outString = "Error Code:" & currentStep & " - " & ex.Message
                End Try


            Next

            ' One summary message covers all failed spaces. It shows the count and only the last
            ' error's step label and message.
            If errorCount > 0 Then
                MsgBox(errorCount & " errors transferring parameter data were encountered.  Please verify in a space schedule whether the spaces were created properly.  Contact support if this continues to occur." & vbCrLf & vbCrLf & outString, vbApplicationModal, "Errors Encountered")
            End If

        Catch ex As Exception
            MsgBox("Error: " & ex.Message, vbApplicationModal)
        End Try

    End Sub

End Class
