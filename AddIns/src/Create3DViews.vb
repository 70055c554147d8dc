Imports System.Collections.Generic
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.IFC
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports Autodesk.Revit.Exceptions

''' <summary>
''' Manual transaction mode lets the command open and commit its own transactions.
''' Run3DSectionCommand uses one transaction per view it builds.
''' </summary>
<Autodesk.Revit.Attributes.Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class Create3DViews
    Implements IExternalCommand

    ''' <summary>
    ''' This is the entry point Revit calls. Whatever text message holds picks the mode, and with no
    ''' keyword the default mode builds one view per level. Succeeded is always returned, because
    ''' failures inside are reported with message boxes instead of a result code.
    ''' </summary>
    Public Function Execute(ByVal revit As ExternalCommandData,
    ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim MyApp As UIApplication = revit.Application

        Run3DSectionCommand(message, MyApp)

        Return Result.Succeeded
    End Function

    ''' <summary>
    ''' This entry is for callers that put a mode keyword in Message: LevelOnly, Ceiling, DrawBox,
    ''' SelectedItems or ShowCutPlane. Message is taken ByVal, so anything Run3DSectionCommand
    ''' writes to its ByRef parameter never reaches this caller.
    ''' </summary>
    Public Sub ExecuteCustomToolbox(ByVal Message As String, ByVal revitUIApp As UIApplication)
        Run3DSectionCommand(Message, revitUIApp)
    End Sub

    ''' <summary>
    ''' The method works in one pass. It checks the active view type and reads mode keywords from
    ''' message. It then works out an XY and Z extent from a dragged box, from the selection, or
    ''' from every element in the active view. For each level it then creates a 3D view, sets its
    ''' section box, name, detail, worksets and hidden categories, and makes it active. An exception
    ''' not caught locally ends the run with the outer message box, and views already committed stay
    ''' in the model.
    ''' </summary>
    Public Sub Run3DSectionCommand(ByRef message As String, ByVal MyApp As UIApplication)
        Try

            Dim uiDoc As UIDocument = MyApp.ActiveUIDocument
            Dim doc As Document = MyApp.ActiveUIDocument.Document

            Dim view As View3D

            'test to make sure that user is in a plan view, not 3d view, or elevation
            If doc.ActiveView.ViewType = ViewType.ColumnSchedule Or doc.ActiveView.ViewType = ViewType.CostReport Or doc.ActiveView.ViewType = ViewType.Detail Or doc.ActiveView.ViewType = ViewType.DraftingView Or doc.ActiveView.ViewType = ViewType.DrawingSheet Or doc.ActiveView.ViewType = ViewType.Elevation Or doc.ActiveView.ViewType = ViewType.Internal Or doc.ActiveView.ViewType = ViewType.Legend Or doc.ActiveView.ViewType = ViewType.LoadsReport Or doc.ActiveView.ViewType = ViewType.PanelSchedule Or doc.ActiveView.ViewType = ViewType.Report Or doc.ActiveView.ViewType = ViewType.ProjectBrowser Or doc.ActiveView.ViewType = ViewType.Rendering Or doc.ActiveView.ViewType = ViewType.Report Or doc.ActiveView.ViewType = ViewType.Schedule Or doc.ActiveView.ViewType = ViewType.Section Or doc.ActiveView.ViewType = ViewType.SystemBrowser Or doc.ActiveView.ViewType = ViewType.ThreeD Or doc.ActiveView.ViewType = ViewType.Undefined Or doc.ActiveView.ViewType = ViewType.Walkthrough Then
                ' Only plan-like view types get past this test, for example floor, ceiling and
                ' area plans. Every listed type stops the command before any transaction opens.
                MsgBox("Please activate a floor plan view to use this tool.", MsgBoxStyle.ApplicationModal, "Activate Compatible View")
                Exit Sub
            End If

            'set defaults
            Dim myPlanDepth As Integer = 4

            'set our variables for the area of the rectangle.

            Dim collector As FilteredElementCollector = New FilteredElementCollector(doc)
            Dim eleTypes As ICollection(Of Element) = collector.OfClass(GetType(ViewFamilyType)).ToElements()

            'get our view family 3d
            Dim vFamily3DID As ElementId
            Dim vFamily3DType As ViewFamilyType
            ' The first ViewFamilyType whose family is ThreeDimensional is taken. If the document
            ' has none, vFamily3DID is never assigned and stays Nothing.
            For Each e As Element In eleTypes
                Dim vFT As ViewFamilyType = TryCast(e, ViewFamilyType)

                If vFT.ViewFamily = ViewFamily.ThreeDimensional Then
                    vFamily3DID = vFT.Id
                    vFamily3DType = vFT
                    Exit For
                End If
            Next

            Dim genTools As New GeneralTools
            ' This collects elements of the link category. The loop below keeps only the bounding
            ' box of the first one as seen in the active view, then exits even if that call
            ' failed. ceilingBB stays Nothing when there are none, and it is used later to widen
            ' the XY extent in the level-based modes.
            Dim CeilingSet As ElementSet = genTools.GetElementSetFromCategory(doc, BuiltInCategory.OST_RvtLinks)
            Dim ceiling As Element
            Dim ceilingBB As BoundingBoxXYZ = Nothing

            For Each ceiling In CeilingSet
                Try
                    ceilingBB = ceiling.BoundingBox(doc.ActiveView)
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
                Exit For
            Next

            'get levels list
            Dim levelSet As ElementSet = genTools.GetElementSetFromCategory(doc, BuiltInCategory.OST_Levels)
            ' This loop variable is shared by the fallback-level searches in the view-range code
            ' and by the main per-level loop.
            Dim lev As Element

            'IF LEVEL IS CEILING ONLY
            Dim CeilingOnly As Boolean = False 'set condition as true if it's level only button. Checks message text if SectionBox command is run from external command

            'IF BUTTON IS CEILING
            Dim CeilingPlan As Boolean = False 'set condition as true if Ceiling button. Checks message text if SectionBox command is run from external command

            Dim DrawBox As Boolean = False 'set condition as true if Draw Button. Checks message text if SectionBox command is run from external command

            Dim ElementSelect As Boolean = False 'set condition as true if this is select elements then a section box. Checks message text if SectionBox command is run from external command

            Dim ShowCutPlane As Boolean = False 'set condition as true if user wants to two section plane for a complet cut plane in the stud walls

            'check if user chose to show the cut plane with button
            If message.Contains("ShowCutPlane") Then
                ShowCutPlane = True
            End If
            'check if user chose Level only existing view as template with button
            If message.Contains("LevelOnly") Then
                ' The keyword tests run in a fixed order and only the first match sets a mode, so
                ' a message holding both LevelOnly and Ceiling sets only CeilingOnly. ShowCutPlane
                ' is tested on its own and combines with any mode; for example "DrawBox
                ' ShowCutPlane" sets both DrawBox and ShowCutPlane. Contains is case-sensitive.
                ' With no keyword all mode flags stay False, which means one view per level.
                CeilingOnly = True
                'check if user chose Ceiling with button
            ElseIf message.Contains("Ceiling") Then
                CeilingPlan = True
            ElseIf message.Contains("DrawBox") Then
                DrawBox = True
            ElseIf message.Contains("SelectedItems") Then
                ElementSelect = True
            End If

            'get plan view range of current view if it's a plan view
            Dim myBoundingBox As BoundingBoxXYZ = Nothing
            Dim myPlanView As ViewPlan
            Dim myDepth As Double
            Dim myOffSet As Double
            ' myPlane is assigned only in the drawn-box branch. Elsewhere it stays Nothing, so the
            ' work-plane step later is skipped.
            Dim myPlane As Plane

            Dim myRevBottom As Double 'reverse naming is required for drawing a proper clip box
            ' After the branches below, myRevTop holds the lower Z and myRevBottom the higher.
            ' They become Min.Z and Max.Z of the box in the drawn and selected modes.
            Dim myRevTop As Double

            'set location variables
            Dim myLeft As Double, myRight As Double
            ' In the drawn and selected modes, myLeft and myRight hold the X extent, and
            ' myBottomClipPlane and myTopClipPlane hold the Y extent.
            Dim myTopClipPlane As Double, myBottomClipPlane As Double

            'AUTOMATIC WHEN SELECTION IS BASED ON LEVEL OR CEILING
            'if we're on a level then automatically get range, otherwise user defined
            Dim revSelPickBox As PickedBox = Nothing
            ' transOrigin is the pivot for both rotations: the un-rotation of the dragged corner
            ' here and the re-rotation of the finished section box later. It stays at zero outside
            ' drawn-box mode, where it is not used.
            Dim transOrigin As XYZ = XYZ.Zero
            If DrawBox = True Then
                'User draws new custom selection box
                'Modeless message to explain user instructions
                'Show result. Very IMPORTANT to Show and use positioning below so mouse clicks can pass thru the modeless message box
                Dim userInstructions = New ModelessMessage("Click and drag to select a region" & vbCrLf & vbCrLf & "Note: This message can be ignored and will automatically close.", "Select Region for 3D Section", 0.75, 3)
                ' A Manual start position is needed for the Location set below to take effect.
                userInstructions.StartPosition = FormStartPosition.Manual
                Try
                    ' This places the form in the bottom-right corner of the working area of its
                    ' screen. If that throws, the exception is discarded and the form opens at its
                    ' default place.
                    Dim scrrect As System.Drawing.Rectangle = Screen.GetWorkingArea(userInstructions)
                    userInstructions.Location = New System.Drawing.Point(scrrect.Right - userInstructions.Size.Width, scrrect.Bottom - userInstructions.Size.Height)

                Catch ex As Exception
                    Dim exceptionMessage As String = ex.Message

                End Try
                userInstructions.Show()

                Try
                    ' The code below treats Min and Max as two unordered corners. Cancelling the
                    ' pick, or any other failure, ends the command before any view is created.
                    revSelPickBox = MyApp.ActiveUIDocument.Selection.PickBox(PickBoxStyle.Directional)
                Catch ex As Exception
                    Dim exceptionMessage As String = ex.Message
                    Exit Sub
                End Try


                'this finds the angle of the current view, then rotates the selected area before it creates the section box and after the user draws it
                'This makes it so that no matter how the level is rotated, the section box will end up working 
                Dim acuteAngleToReturn As Double
                Dim Dir As XYZ = uiDoc.ActiveView.RightDirection
                ' This is the angle of the view's right direction in model XY, negated so the
                ' dragged box can be squared to the view's axes. Example: a RightDirection of
                ' (0,1,0) gives atan2(1,0) = π/2, so the angle is -π/2. An unrotated view gives 0
                ' and nothing moves.
                acuteAngleToReturn = -Math.Atan2(Dir.Y, Dir.X)

                'undo transform

                transOrigin = revSelPickBox.Min
                ' Only Max is rotated, about Min. Example: Min (0,0) and Max (10,5) with an angle
                ' of -π/2 give a new Max of (5,-10). After sorting below, X spans 0..5 and Y spans
                ' -10..0. Z of Max is kept.
                Dim transPoint As XYZ = RotatePointAroundAnother(transOrigin, revSelPickBox.Max, acuteAngleToReturn)
                revSelPickBox.Max = transPoint


                'bottom left to top right property does not exist, figure out which is which before assigning
                If (revSelPickBox.Min.X < revSelPickBox.Max.X) Then
                    ' Equal coordinates fall to the Else branch, which gives a box of zero width
                    ' on that axis.
                    myLeft = revSelPickBox.Min.X
                    myRight = revSelPickBox.Max.X
                Else
                    myRight = revSelPickBox.Min.X
                    myLeft = revSelPickBox.Max.X
                End If

                If (revSelPickBox.Min.Y < revSelPickBox.Max.Y) Then
                    myBottomClipPlane = revSelPickBox.Min.Y
                    myTopClipPlane = revSelPickBox.Max.Y
                Else
                    myTopClipPlane = revSelPickBox.Min.Y
                    myBottomClipPlane = revSelPickBox.Max.Y
                End If

                ' TryCast gives Nothing for a view that is not a ViewPlan. The Z values then stay
                ' zero and myPlane stays Nothing.
                myPlanView = TryCast(uiDoc.ActiveView, ViewPlan)

                'before doing anything, determine if view range is valid
                If (Not (myPlanView Is Nothing)) Then
                    Try
                        ' The Z extent of the drawn box comes from the plan's view range: the
                        ' bottom clip plane gives the lower value and the cut plane the upper.
                        ' Example: a level at 0 with bottom offset 0 and cut offset 4 gives
                        ' myRevTop 0 and myRevBottom 4, so the box spans Z 0..4.
                        Dim myViewRange As PlanViewRange = myPlanView.GetViewRange()
                        Dim levelId As ElementId = myViewRange.GetLevelId(PlanViewPlane.BottomClipPlane) 'need to adjust for empty model
                        Dim offset As Double = myViewRange.GetOffset(PlanViewPlane.BottomClipPlane)

                        'now get that level's elevation
                        Dim myLevel As Level
                        myLevel = doc.GetElement(levelId)
                        Dim fallbackFactor As Double = 0
                        ' When the bottom clip plane has no level, GetElement yields Nothing. The
                        ' lowest level is then used, and fallbackFactor 1 moves the value 20
                        ' further down. Example: a lowest level at 0 with offset 0 gives myRevTop
                        ' -20.
                        If myLevel Is Nothing Then
                            fallbackFactor = 1
                            Dim topLevel As Double = -1
                            For Each lev In levelSet

                                Dim loopLevel As Level
                                loopLevel = TryCast(lev, Level)
                                ' The -1 start value marks that no level has been taken yet. The
                                ' comparison then keeps the level with the lowest
                                ' ProjectElevation.
                                If topLevel = -1 Or loopLevel.ProjectElevation < topLevel Then
                                    topLevel = loopLevel.ProjectElevation
                                    myLevel = loopLevel
                                End If
                            Next
                        End If
                        myRevTop = myLevel.ProjectElevation + offset - (fallbackFactor * 20)

                        levelId = myViewRange.GetLevelId(PlanViewPlane.CutPlane) 'need to adjust for empty model
                        offset = myViewRange.GetOffset(PlanViewPlane.CutPlane)

                        'now get that level's elevation
                        myLevel = doc.GetElement(levelId)
                        fallbackFactor = 0
                        ' The cut plane gets the same fallback, but it picks the highest level and
                        ' adds 20. Example: a highest level at 30 with offset 0 gives myRevBottom
                        ' 50.
                        If myLevel Is Nothing Then
                            fallbackFactor = 1
                            Dim topLevel As Double = -1
                            For Each lev In levelSet

                                Dim loopLevel As Level
                                loopLevel = TryCast(lev, Level)
                                If topLevel = -1 Or loopLevel.ProjectElevation > topLevel Then
                                    topLevel = loopLevel.ProjectElevation
                                    myLevel = loopLevel
                                End If
                            Next
                        End If

                        myRevBottom = myLevel.ProjectElevation + offset + (fallbackFactor * 20)

                        'IMPORTANT For nice box have to add additional compensation of 20 to set the offset just far enough so that all elements below will be seen

                        If myRevBottom < myRevTop Then
                            'invert the clip planes and reverse bottom and top
                            Dim myTemp As Double = myRevBottom
                            ' The swap guarantees myRevTop is not above myRevBottom. Example: at a
                            ' level at 0, a bottom offset of 0 and a cut offset of -2 give 0 and
                            ' -2, which are swapped into the range -2..0.
                            myRevBottom = myRevTop
                            myRevTop = myTemp


                        End If

                        myDepth = myViewRange.GetOffset(PlanViewPlane.TopClipPlane)
                        Dim myTopLevel As Level = doc.GetElement(myViewRange.GetLevelId(PlanViewPlane.TopClipPlane))
                        ' The work plane sits at the top clip plane's elevation. Example: a top
                        ' clip level at 10 with offset 2 puts the plane at Z 12. If the top clip
                        ' plane has no level, the ProjectElevation read throws into the handler
                        ' below and myPlane stays Nothing.
                        myOffSet = myTopLevel.ProjectElevation + myDepth 'this is the plane elevation that we will set the workplane to for matchlines
                        Dim viewFrame As New Frame
                        viewFrame.Origin = New XYZ(0, 0, myOffSet)
                        viewFrame.BasisZ = uiDoc.ActiveView.ViewDirection
                        ' The plane's origin is (0,0,myOffSet) and its normal is the active view's
                        ' direction. Only the origin and BasisZ of the Frame are set.
                        myPlane = Plane.Create(viewFrame)

                    Catch ex As Exception
                        ' Read failures are reported but do not stop the run. Z values keep
                        ' whatever was assigned before the failure, or zero if none was.
                        MsgBox("Error reading view range of the current view.  Try changing your view range.  Please contact support if you continue to receive this message." & vbCrLf & vbCrLf & ex.Message, MsgBoxStyle.ApplicationModal, "View Range error")
                    End Try

                End If

                'SELECT ELEMENTS BUTTON
            ElseIf ElementSelect = True Then

                ' This mode never prompts. It works only from what was already selected before the
                ' command ran.
                Dim selIds As ICollection(Of ElementId) = uiDoc.Selection.GetElementIds()

                Dim selElements As New ElementSet

                For Each id As ElementId In selIds
                    selElements.Insert(doc.GetElement(id))
                Next
                If selElements.IsEmpty Then
                    MsgBox("Select elements first.", MsgBoxStyle.ApplicationModal, "3D View Creator")
                    Exit Sub
                End If

                Dim first As Boolean = True

                For Each selElement As Element In selElements

                    ' Elements without a category, and those with no bounding box in the active
                    ' view, are skipped. If every element is skipped, the extent variables are
                    ' never assigned and keep zero.
                    If selElement.Category Is Nothing Then
                        Continue For
                    End If

                    myBoundingBox = selElement.BoundingBox(doc.ActiveView)

                    If myBoundingBox Is Nothing Then
                        'does not actually need to be caught and usually occurs for one or
                        Continue For


                    End If

                    ' The first usable box seeds all six extents, and later boxes only widen them,
                    ' which gives the union. Example: boxes spanning X 0..5 and 3..9 give myLeft 0
                    ' and myRight 9. As in the view-range case, myRevTop takes the minimum Z and
                    ' myRevBottom the maximum.
                    If first = True Then
                        myLeft = myBoundingBox.Min.X
                        myRight = myBoundingBox.Max.X
                        myBottomClipPlane = myBoundingBox.Min.Y
                        myTopClipPlane = myBoundingBox.Max.Y
                        myRevTop = myBoundingBox.Min.Z
                        myRevBottom = myBoundingBox.Max.Z
                        first = False

                    Else
                        If myBoundingBox.Max.X > myRight Then
                            myRight = myBoundingBox.Max.X
                        End If
                        If myBoundingBox.Min.X < myLeft Then
                            myLeft = myBoundingBox.Min.X
                        End If
                        If myBoundingBox.Max.Y > myTopClipPlane Then
                            myTopClipPlane = myBoundingBox.Max.Y
                        End If
                        If myBoundingBox.Min.Y < myBottomClipPlane Then
                            myBottomClipPlane = myBoundingBox.Min.Y
                        End If
                        If myBoundingBox.Max.Z > myRevBottom Then
                            myRevBottom = myBoundingBox.Max.Z
                        End If
                        If myBoundingBox.Min.Z < myRevTop Then
                            myRevTop = myBoundingBox.Min.Z
                        End If
                    End If
                Next

            End If

            'finally if nothing is found then return defaults

            'COLLECT CROP REGIONS FROM CEILING ELEMENTS IF THE COMMAND IS BASED BASED ON LEVEL OR CEILING AND CROP REGIONS ARE ON
            Dim myElementCropMinX As Double = -100 'guess for the minimum
            ' These defaults stand when no element in the active view gives a box.
            Dim myElementCropMaxX As Double = 300 'guess for the maximum
            Dim myElementCropMinY As Double = -100 'guess for the minimum
            Dim myElementCropMaxY As Double = 300 'guess for the maximum
            Dim myCurrentLevelName As String = ""
            ' Only a plan tied to a level records the level name and computes this extent. Without
            ' a level, myCurrentLevelName stays empty, so every level gets a view even in a
            ' restricted mode, and the defaults are used without expansion.
            If doc.ActiveView.GenLevel IsNot Nothing Then
                myCurrentLevelName = doc.ActiveView.GenLevel.Name
                'only check crop regions at this point if we're based off current level or ceiling. Not when dra
                Dim firstCrop As Boolean = True
                Try
                    'only check crop region if boxes are not drawn boolean must be off
                    If revSelPickBox Is Nothing And ElementSelect = False Then 'if selection is not used
                        ' The collector is limited to the active view's id, so only elements in
                        ' that view add to the extent. Their boxes are unioned in the same way as
                        ' in the selection mode.
                        Dim CollectorViewCrop As New FilteredElementCollector(doc, doc.ActiveView.Id)
                        Dim viewElements As IList = CollectorViewCrop.ToElements()
                        For Each elt As Element In viewElements

                            If elt.Category Is Nothing Then
                                Continue For
                            End If

                            myBoundingBox = elt.BoundingBox(doc.ActiveView)

                            If myBoundingBox Is Nothing Then
                                'does not actually need to be caught and usually occurs for one or
                                Continue For


                            End If

                            If firstCrop = True Then
                                ' The first usable element seeds the extent, and ceilingBB is
                                ' merged once at that point so the link's box is covered too. If
                                ' no element qualifies, ceilingBB is never merged.
                                myElementCropMinX = myBoundingBox.Min.X
                                myElementCropMaxX = myBoundingBox.Max.X
                                myElementCropMinY = myBoundingBox.Min.Y
                                myElementCropMaxY = myBoundingBox.Max.Y
                                'transfer crop bounds if they exist
                                'possible failure if ceiling has offset, not sure if ceilings have crop regions though
                                If ceilingBB IsNot Nothing Then
                                    If ceilingBB.Min.X < myElementCropMinX Then
                                        myElementCropMinX = ceilingBB.Min.X
                                    End If
                                    If ceilingBB.Min.Y < myElementCropMinY Then
                                        myElementCropMinY = ceilingBB.Min.Y
                                    End If
                                    If ceilingBB.Max.X > myElementCropMaxX Then
                                        myElementCropMaxX = ceilingBB.Max.X
                                    End If
                                    If ceilingBB.Max.Y > myElementCropMaxY Then
                                        myElementCropMaxY = ceilingBB.Max.Y
                                    End If
                                End If
                                firstCrop = False
                            Else
                                If myBoundingBox.Max.X > myElementCropMaxX Then
                                    myElementCropMaxX = myBoundingBox.Max.X
                                End If
                                If myBoundingBox.Min.X < myElementCropMinX Then
                                    myElementCropMinX = myBoundingBox.Min.X
                                End If
                                If myBoundingBox.Max.Y > myElementCropMaxY Then
                                    myElementCropMaxY = myBoundingBox.Max.Y
                                End If
                                If myBoundingBox.Min.Y < myElementCropMinY Then

                                    myElementCropMinY = myBoundingBox.Min.Y
                                End If
                            End If
                        Next
                    End If
                Catch ex As Exception
                    ' Any failure during collection is swallowed. The extent keeps whatever was
                    ' gathered before it.
                    Dim errormessage As String = ""
                End Try


                'expand crop region 10 feet in all directions
                myElementCropMinX = myElementCropMinX - 10
                ' The extent grows by 10 feet, the Revit internal length unit, on every side.
                ' Example: X 0..50 and Y 0..30 become X -10..60 and Y -10..40. With no boxes
                ' found, the defaults become -110..310 on both axes.
                myElementCropMaxX = myElementCropMaxX + 10
                myElementCropMinY = myElementCropMinY - 10
                myElementCropMaxY = myElementCropMaxY + 10
            End If

            'now create boxes and crop regions for all levels in the model

            Using mTransactionView As New Transaction(doc, "Create view")

                ' There is one iteration per level. In the LevelOnly, Ceiling, DrawBox and
                ' SelectedItems modes, every level whose name differs from the active view's level
                ' is skipped, so only one view results.
                For Each lev In levelSet

                    Dim curLevel As Level
                    curLevel = TryCast(lev, Level)
                    If (CeilingOnly Or CeilingPlan Or DrawBox Or ElementSelect) And (myCurrentLevelName <> "") Then 'if ceiling only and current levels are not the same as we're traversing 
                        If curLevel.Name <> myCurrentLevelName Then Continue For 'select skip to next level if current level is not what we currently want
                    End If
                    'begin creating the view:
                    mTransactionView.Start()

                    ' Each processed level starts the transaction here and commits it at the end
                    ' of the iteration. Views from earlier levels are already committed if a later
                    ' one fails.
                    view = View3D.CreateIsometric(doc, vFamily3DID)


                    '=================================================================================================================================================
                    'begin to set the view properties in way to check out view type in case view or view template is checked out
                    Dim bStateChanged As Boolean = False
                    ' The view's type holds VIEW_TEMPLATE_FOR_ISO. In a workshared file the type
                    ' must first be checked out. A failed or empty checkout leaves
                    ' bCheckoutSuccess False, and the template handling below is then skipped.
                    Dim viewDependent As Element = doc.GetElement(view.GetTypeId())
                    Dim listId As List(Of ElementId) = New List(Of ElementId)
                    listId.Add(viewDependent.Id) ' view type
                    Dim bCheckoutSuccess As Boolean = False 'final check if checkout occurred or not. False means continue and attempt to change parameter. True means return to pervious state and abort functionality to avoid haging and from changing anything.

                    If doc.IsWorkshared Then
                        Try
                            Dim checkoutsList As ICollection(Of ElementId) = WorksharingUtils.CheckoutElements(doc, listId)

                            If checkoutsList.Count > 0 Then
                                bCheckoutSuccess = True
                            Else

                            End If
                        Catch ex As Exception

                        End Try
                    Else
                        bCheckoutSuccess = True
                    End If

                    'now continue
                    Dim param As Parameter
                    If bCheckoutSuccess = True Then
                        param = viewDependent.Parameter(BuiltInParameter.VIEW_TEMPLATE_FOR_ISO)

                        If Not param Is Nothing Then
                            ' If new views of this type get a template and the parameter is
                            ' writable, the flag is switched off. The view just made is then
                            ' deleted and a fresh one is created without the template.
                            ' bStateChanged records that the flag must be set back before commit.
                            If (param.AsInteger() = 1) Then

                                If Not param.IsReadOnly Then 'if this template is assigned and  it can be modified which means no dependency is present
                                    bStateChanged = True
                                    param.[Set](0)
                                    doc.Delete(view.Id) 'remove this view because dependency will present itself with this extra view 
                                    view = View3D.CreateIsometric(doc, vFamily3DID)
                                End If
                            End If
                        End If


                    End If
                    'end set to dependency checking
                    '=================================================================================================================================================

                    Try
                        ' A failure here shows a message, but building the view continues.
                        view.DetailLevel = ViewDetailLevel.Fine 'not able to on throw error, but can be nullified since it checks view type which will determon if set or disabled. So this part can throw error
                    Catch ex As Exception
                        MsgBox("Unable to set detail level.  Review your Type properties for 3D Views and make sure to uncheck 'New views are dependent on template'.", MsgBoxStyle.OkOnly, "Detail Level cannot be modified")
                    End Try


                    ' change the name of the view, so that we can access it and we know what it is.
                    ' delete views with the same name first:
                    Dim sViewSet As ElementSet = genTools.GetElementSetFromCategory(doc, BuiltInCategory.OST_Views)
                    Dim sViewElement As Element
                    Dim sNewViewName As String = ""
                    ' Example: level "L2" in the default mode gives "L2_Section Box_" followed by
                    ' the user name. The drawn and selected modes use one fixed name per user, so
                    ' each new custom view replaces that user's previous one.
                    If ElementSelect = True Or DrawBox = True Then
                        sNewViewName = "Custom_Section Box_" & MyApp.Application.Username.ToString
                    Else
                        If CeilingPlan = True Then
                            sNewViewName = curLevel.Name & "_RCP Section Box_" & MyApp.Application.Username.ToString
                        Else
                            sNewViewName = curLevel.Name & "_Section Box_" & MyApp.Application.Username.ToString
                        End If

                    End If

                    ' Only the first existing 3D view with the target name is deleted, which frees
                    ' the name before it is assigned below.
                    For Each sViewElement In sViewSet
                        Dim vie As View3D
                        vie = TryCast(sViewElement, View3D)
                        If Not vie Is Nothing Then
                            If vie.Name = sNewViewName Then
                                doc.Delete(sViewElement.Id)
                                Exit For
                            End If
                        End If
                    Next
                    view.Name = sNewViewName
                    mTransactionView.SetName("Create view " & view.Name)
                    Dim curSectionBox As New BoundingBoxXYZ
                    Dim offsetElevation As Double = curLevel.ProjectElevation
                    If CeilingPlan = True Then 'bump up ceiling bounding box to avoid half furred pipes from being cut by the bottom side of BXarch box
                        ' Example: a level at 10 in Ceiling mode puts the box bottom at 17.5.
                        offsetElevation = curLevel.ProjectElevation + 7.5
                    End If
                    If Not revSelPickBox Is Nothing Then
                        curSectionBox.Min = New XYZ(myLeft, myBottomClipPlane, myRevTop)
                    ElseIf ElementSelect = True Then
                        curSectionBox.Min = New XYZ(myLeft, myBottomClipPlane, myRevTop)
                    Else
                        ' In the level-based modes, the minimum corner takes X from
                        ' myElementCropMinX and Y from myElementCropMinY. Its Z is the level
                        ' elevation, raised in Ceiling mode.
                        curSectionBox.Min = New XYZ(myElementCropMinX, myElementCropMinY, offsetElevation)
                    End If
                    'crop minimum default at -100 if no element crops are present

                    'now use level elevation +10' for the ABOVE LEVEL field

                    Dim getTopElevation As Double = 0
                    Dim myTopAboveLevel As Level = Nothing
                    ' -1 marks that no higher level has been found yet; real differences are
                    ' always positive. Example: with levels at 0, 12 and 24, level 0 finds 12. The
                    ' topmost level has none above it, so its box top is its own elevation plus
                    ' 12.
                    Dim myTopAbovelevelElevation As Double = -1
                    For Each eltSub As Element In levelSet
                        Dim levelhigh As Level
                        levelhigh = TryCast(eltSub, Level)
                        If (levelhigh.ProjectElevation > curLevel.ProjectElevation) Then
                            If myTopAbovelevelElevation = -1 Then
                                myTopAboveLevel = levelhigh
                                myTopAbovelevelElevation = (levelhigh.ProjectElevation - curLevel.ProjectElevation)
                            ElseIf (levelhigh.ProjectElevation - curLevel.ProjectElevation) < myTopAbovelevelElevation Then
                                myTopAboveLevel = levelhigh
                                myTopAbovelevelElevation = (levelhigh.ProjectElevation - curLevel.ProjectElevation)
                            End If

                        End If
                    Next
                    If Not myTopAboveLevel Is Nothing Then
                        getTopElevation = myTopAboveLevel.ProjectElevation
                    Else
                        getTopElevation = curLevel.ProjectElevation + 12
                    End If

                    'adjust offset a little to let 1 full wall under the level
                    If CeilingPlan Or CeilingOnly Then getTopElevation = getTopElevation - 0.5

                    ' Example: a level at 10 with the next at 22 in Ceiling mode gives a top of
                    ' 21.5 over a bottom of 17.5. With levels only 5 apart (10 and 15), the top of
                    ' 14.5 falls below 17.5 and is replaced by 20.5, so the box keeps a positive
                    ' height.
                    If CeilingPlan Then
                        If getTopElevation < offsetElevation Then
                            getTopElevation = offsetElevation + 3
                        End If
                    End If
                    If Not revSelPickBox Is Nothing Then
                        curSectionBox.Max = New XYZ(myRight, myTopClipPlane, myRevBottom)
                        'transform bounding box to include rotation
                        Dim Dir As XYZ = uiDoc.ActiveView.RightDirection
                        Dim theta As Double = Math.Atan2(Dir.Y, Dir.X)
                        Dim rotateToReturn As Transform
                        rotateToReturn = Transform.CreateRotationAtPoint(XYZ.BasisZ, theta, transOrigin)
                        ' The box was built in the view's frame. Its transform is rotated by theta
                        ' about transOrigin, which undoes the earlier rotation. In the earlier
                        ' example, the corner (5,-10) maps back to (10,5).
                        curSectionBox.[Transform] = curSectionBox.[Transform].Multiply(rotateToReturn)

                    ElseIf ElementSelect = True Then
                        curSectionBox.Max = New XYZ(myRight, myTopClipPlane, myRevBottom)
                    Else
                        curSectionBox.Max = New XYZ(myElementCropMaxX, myElementCropMaxY, getTopElevation)
                    End If


                    ' This applies the computed corners, plus the rotation in drawn mode, as the
                    ' view's section box.
                    view.SetSectionBox(curSectionBox)

                    Try
                        'set workplane if in plan view
                        If Not myPlane Is Nothing Then
                            ' A new sketch plane is made for each view. Any failure while setting
                            ' it is swallowed, and ShowCutPlane decides whether the work plane is
                            ' shown.
                            Dim newSketchPlane As SketchPlane = SketchPlane.Create(doc, myPlane)
                            'set workplane
                            view.SketchPlane = newSketchPlane
                            If ShowCutPlane = True Then view.ShowActiveWorkPlane()

                        End If

                    Catch ex As Exception
                        Dim errormessage As String = ""
                    End Try

                    'And turn on all worksets:
                    Dim worksetCollection As FilteredWorksetCollector = New FilteredWorksetCollector(doc)
                    ' Every workset in the document is made visible in the new view.
                    For Each ws As Workset In worksetCollection
                        view.SetWorksetVisibility(ws.Id, WorksetVisibility.Visible)
                    Next

                    Try
                        ' Set Visibility/Graphics override for the view ...
                        view.Discipline = ViewDiscipline.Coordination 'setting this will allow show/hide of structural and mechanical categories
                        view.DisplayStyle = DisplayStyle.ShadingWithEdges
                    Catch ex As Exception
                        ' A failure to set discipline or display style is reported, and building
                        ' the view goes on.
                        MsgBox("Unable to set View properties.  Review your Type properties for 3D Views and make sure to uncheck 'New views are dependent on template'.", MsgBoxStyle.OkOnly, "View Properties cannot be modified")
                        'View does not exist... exit the subroutine
                    End Try

                    ' Each of the four categories is hidden in its own Try block. A category that
                    ' is missing or cannot be hidden is skipped without affecting the others.
                    Dim docCategories As Categories = doc.Settings.Categories

                    Try
                        'Revit Links
                        'Revit Links is an unreliable category with or without namespace on the 3rd party category
                        '-2006000 Revit Links
                        'hide revit links as they would interfere with subtraction calculation
                        Dim thisCategory As Category = docCategories.Item(CType(-2006000, BuiltInCategory))
                        If Not thisCategory Is Nothing Then
                            view.SetCategoryHidden(thisCategory.Id, True)
                        End If

                    Catch ex As Exception
                    End Try

                    Try
                        'Topography
                        Dim thisCategory As Category = docCategories.Item(BuiltInCategory.OST_Topography)
                        If Not thisCategory Is Nothing Then
                            view.SetCategoryHidden(thisCategory.Id, True)
                        End If
                    Catch ex As Exception
                    End Try

                    Try
                        'Levels
                        Dim thisCategory As Category = docCategories.Item(BuiltInCategory.OST_Levels)
                        If Not thisCategory Is Nothing Then
                            view.SetCategoryHidden(thisCategory.Id, True)
                        End If
                    Catch ex As Exception
                    End Try

                    Try
                        'Grids
                        Dim thisCategory As Category = docCategories.Item(BuiltInCategory.OST_Grids)
                        If Not thisCategory Is Nothing Then
                            view.SetCategoryHidden(thisCategory.Id, True)
                        End If
                    Catch ex As Exception
                    End Try

                    ' This sets the template flag back so the view type ends the command
                    ' unchanged. param is assigned only when the checkout succeeded, and
                    ' bStateChanged becomes True only on that path.
                    If bStateChanged = True Then
                        param.[Set](1)

                    End If

                    ' After each commit the new view is made active, so when several levels are
                    ' processed the last one built ends up active.
                    mTransactionView.Commit()

                    '===========================================================
                    uiDoc.ActiveView = view

                Next
            End Using

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' The point is rotated counterclockwise in XY about BasePoint by Angle in radians.
    ''' PointToRotate's Z is kept and BasePoint's Z is ignored. Example: base (1,1,0), point (2,1,3)
    ''' and angle π/2 give (1,2,3).
    ''' </summary>
    Private Function RotatePointAroundAnother(ByVal BasePoint As XYZ, PointToRotate As XYZ, ByVal Angle As Double) As XYZ
        Dim s As Double = Math.Sin(Angle)
        Dim c As Double = Math.Cos(Angle)

        'first translate the point we're rotating to the IP which resets our origin
        PointToRotate = New XYZ(PointToRotate.X - BasePoint.X, PointToRotate.Y - BasePoint.Y, PointToRotate.Z)

        'rotate our point
        PointToRotate = New XYZ(PointToRotate.X * c - PointToRotate.Y * s, PointToRotate.X * s + PointToRotate.Y * c, PointToRotate.Z)

        'translate our point back and we have the answer!
        PointToRotate = New XYZ(PointToRotate.X + BasePoint.X, PointToRotate.Y + BasePoint.Y, PointToRotate.Z)

        Return PointToRotate
    End Function
End Class
