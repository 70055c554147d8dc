Imports System.ComponentModel
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

Partial Public Class ElementTagger
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the model point where a tag for the element should go in its view, or Nothing when
    ''' no base point can be found. A base point is found first, then shifted by the pair's document
    ''' transform. A bounding-box anchor replaces it if the settings ask for one. X and Y offsets
    ''' built from the settings and optional parameters are then added. Last, the point is rotated
    ''' to follow the element when relative rotation is on.
    ''' </summary>
    Private Function GetPointForTagInsertion(CurrentElementViewPair As ElementViewPair, CurrentTagCreationProperty As TagCreationProperty) As XYZ

        ' PointToTag holds the base point after the document transform; the relative-rotation step
        ' at the end pivots around it.
        Dim PointToTag As XYZ
        Dim LocationPointToTagStart As XYZ

        'Get the approximate insertion point of the tag, based on if we want the tag attached to a point-based element or to the midpoint of a curve
        Dim LocPoint As LocationPoint = TryCast(CurrentElementViewPair.Elem.Location, LocationPoint)
        ' Stays zero unless a bound curve or a family instance supplies an angle; zero skips the
        ' unrotate transform built further down.
        Dim CurrentElementRotationAngle As Double
        CurrentElementRotationAngle = 0
        Dim TagRotationAngle As Double
        Dim FacingOrientation As New XYZ
        Dim HandOrientation As New XYZ
        Dim FamBasedTransform As Transform = Nothing
        Dim FamBasedBox As BoundingBoxXYZ = Nothing
        Dim IsVerticalFacing As Boolean

        If LocPoint Is Nothing Then
            Dim CurveLoc As LocationCurve = TryCast(CurrentElementViewPair.Elem.Location, LocationCurve)

            If CurveLoc Is Nothing Then
            Else
                ' A bound curve has real end points, so the tag starts from its first end point
                ' and the angle is the plan direction from start to end. For example, start (0,0)
                ' and end (0,10) give Atan2(10, 0) = π/2.
                If CurveLoc.Curve.IsBound = True Then
                    LocationPointToTagStart = New XYZ(CurveLoc.Curve.GetEndPoint(0).X, CurveLoc.Curve.GetEndPoint(0).Y, CurveLoc.Curve.GetEndPoint(0).Z)
                    If CurveLoc.Curve.GetEndPoint(1) Is Nothing Then
                    Else
                        CurrentElementRotationAngle = Math.Atan2((CurveLoc.Curve.GetEndPoint(1).Y - CurveLoc.Curve.GetEndPoint(0).Y), (CurveLoc.Curve.GetEndPoint(1).X - CurveLoc.Curve.GetEndPoint(0).X))
                    End If
                Else
                    ' An unbound curve has no end points, so only an Arc supplies a point, its
                    ' centre; any other unbound curve leaves the point unset for the fallbacks
                    ' below.
                    Dim ArcInstance As Arc = TryCast(CurveLoc.Curve, Arc)
                    If ArcInstance IsNot Nothing Then
                        LocationPointToTagStart = New XYZ(ArcInstance.Center.X, ArcInstance.Center.Y, ArcInstance.Center.Z)
                    End If
                End If

            End If
        Else
            ' Point-based elements start from their insertion point; their angle comes later from
            ' the family instance orientation, not from the location.
            LocationPointToTagStart = New XYZ(LocPoint.Point.X, LocPoint.Point.Y, LocPoint.Point.Z)
        End If

        ' The fallbacks run in order, and each one runs only when all earlier ones left the point
        ' unset; an exception inside one is swallowed so the next still gets a chance.
        If LocationPointToTagStart Is Nothing Then

            Try
                Dim FabricationElem As FabricationPart = TryCast(CurrentElementViewPair.Elem, FabricationPart)
                If FabricationElem IsNot Nothing Then
                    LocationPointToTagStart = FabricationElem.Origin

                End If
            Catch ex As Exception
                Dim ErrMessage As String
                ErrMessage = ""
            End Try

        End If

        ' Family instances with no usable location fall back to the origin of their total
        ' transform.
        If LocationPointToTagStart Is Nothing Then

            Try
                Dim FamilyInstanceElem As FamilyInstance = TryCast(CurrentElementViewPair.Elem, FamilyInstance)

                If FamilyInstanceElem IsNot Nothing Then
                    LocationPointToTagStart = FamilyInstanceElem.GetTotalTransform().Origin
                End If
            Catch ex As Exception

            End Try

        End If

        ' Floors, ceilings and revision clouds use the centre of their bounding box in this view.
        ' For example, Min (0,0,0) and Max (10,4,1) give (5,2,0.5). An element with no box in the
        ' view leaves the point unset.
        If LocationPointToTagStart Is Nothing Then
            Try

                Dim FloorElem As Floor = TryCast(CurrentElementViewPair.Elem, Floor)
                Dim CeilingElem As Ceiling = TryCast(CurrentElementViewPair.Elem, Ceiling)
                Dim CloudElem As RevisionCloud = TryCast(CurrentElementViewPair.Elem, RevisionCloud)

                If FloorElem IsNot Nothing Then

                    Dim BoundingBoxActiveView As BoundingBoxXYZ = CurrentElementViewPair.Elem.get_BoundingBox(CurrentElementViewPair.View)
                    If BoundingBoxActiveView IsNot Nothing Then
                        Try
                            LocationPointToTagStart = (BoundingBoxActiveView.Min + BoundingBoxActiveView.Max) / 2.0
                        Catch ex As Exception
                            Dim ErrorMessage As String
                            ErrorMessage = ""
                        End Try
                    End If

                ElseIf CeilingElem IsNot Nothing Then

                    Dim BoundingBoxActiveView As BoundingBoxXYZ = CurrentElementViewPair.Elem.get_BoundingBox(CurrentElementViewPair.View)
                    If BoundingBoxActiveView IsNot Nothing Then
                        Try
                            LocationPointToTagStart = (BoundingBoxActiveView.Min + BoundingBoxActiveView.Max) / 2.0
                        Catch ex As Exception
                            Dim ErrorMessage As String
                            ErrorMessage = ""
                        End Try
                    End If

                ElseIf CloudElem IsNot Nothing Then
                    Dim BoundingBoxActiveView As BoundingBoxXYZ = CurrentElementViewPair.Elem.get_BoundingBox(CurrentElementViewPair.View)
                    If BoundingBoxActiveView IsNot Nothing Then
                        Try
                            LocationPointToTagStart = (BoundingBoxActiveView.Min + BoundingBoxActiveView.Max) / 2.0
                        Catch ex As Exception
                            Dim ErrorMessage As String
                            ErrorMessage = ""
                        End Try
                    End If
                End If
            Catch ex As Exception

            End Try
        End If


        ' With no base point there is nothing to place, so the caller gets Nothing.
        If LocationPointToTagStart Is Nothing Then
             Return Nothing
        End If

        Dim Opt As Options
        Opt = MyDoc.Application.Create.NewGeometryOptions()

        ' Only family instances supply facing and hand directions; other elements keep the angle
        ' taken from their curve, or zero.
        Dim CurrentFamilyInstance As FamilyInstance = TryCast(CurrentElementViewPair.Elem, FamilyInstance)

        Try
            If CurrentFamilyInstance IsNot Nothing Then
                FacingOrientation = CurrentFamilyInstance.FacingOrientation
                HandOrientation = CurrentFamilyInstance.HandOrientation
                ' A facing vector with X and Y both under 0.0001 has no plan direction. In that
                ' case the hand vector is turned a quarter turn in plan, (x,y) becoming (y,-x),
                ' and then reversed for a flipped work plane or flipped facing. For example, hand
                ' (1,0,0) becomes (0,-1,0).
                If Math.Abs(FacingOrientation.X) < 0.0001 And Math.Abs(FacingOrientation.Y) < 0.0001 Then
                    HandOrientation = New XYZ(HandOrientation.Y, -HandOrientation.X, HandOrientation.Z)
                    FacingOrientation = New XYZ(HandOrientation.Y, -HandOrientation.X, HandOrientation.Z)
                    IsVerticalFacing = True

                    If CurrentFamilyInstance.CanFlipWorkPlane = True Then
                        If CurrentFamilyInstance.IsWorkPlaneFlipped = True Then
                            HandOrientation = New XYZ(-HandOrientation.X, -HandOrientation.Y, HandOrientation.Z)
                            FacingOrientation = New XYZ(-HandOrientation.X, -HandOrientation.Y, HandOrientation.Z)
                        End If
                    End If

                    ' Reading FacingFlipped may throw for some instances; the error is ignored and
                    ' the orientation stays as computed so far.
                    Try
                        If CurrentFamilyInstance.FacingFlipped = True Then
                            HandOrientation = New XYZ(-HandOrientation.X, -HandOrientation.Y, HandOrientation.Z)
                            FacingOrientation = New XYZ(-HandOrientation.X, -HandOrientation.Y, HandOrientation.Z)
                        End If
                    Catch ex As Exception
                        Dim ErrorMessage As String
                        ErrorMessage = ""
                    End Try
                End If
                ' The instance angle is the plan angle of the hand direction, in radians from -π
                ' to π; hand (0,1,0) gives π/2.
                CurrentElementRotationAngle = Math.Atan2(HandOrientation.Y, HandOrientation.X)
            End If

            ' TagRotationAngle keeps the element angle for the offset swap and the final rotation
            ' steps.
            TagRotationAngle = CurrentElementRotationAngle

            ' For a rotated element the geometry is turned back by the negative angle about the
            ' base point. This makes its bounding box line up with the element's own axes instead
            ' of the world axes. Angles under 0.000001 count as none.
            If Math.Abs(CurrentElementRotationAngle) > 0.000001 Then
                FamBasedTransform = Transform.CreateRotationAtPoint(XYZ.BasisZ, -CurrentElementRotationAngle, LocationPointToTagStart)
            End If

            Opt.ComputeReferences = True
            Dim Geom As Autodesk.Revit.DB.GeometryElement = CurrentElementViewPair.Elem.Geometry(Opt)

            ' Any failure while reading orientation or geometry leaves FamBasedBox as Nothing, and
            ' every bounding-box anchor option then keeps the base point.
            If Geom IsNot Nothing Then
                If FamBasedTransform IsNot Nothing Then
                    Dim FamBasedGeom As Autodesk.Revit.DB.GeometryElement = Geom.GetTransformed(FamBasedTransform)
                    FamBasedBox = FamBasedGeom.GetBoundingBox()
                Else
                    FamBasedBox = Geom.GetBoundingBox()
                End If
            End If

        Catch ex As Exception
            Dim ErrorMessage As String
            ErrorMessage = ""

        End Try


        Dim CurrentTransform As Transform

        ' Elements without a document transform are handled with the identity, so the translation
        ' and rotation below do nothing.
        If CurrentElementViewPair.MyDocTransform Is Nothing Then
            CurrentTransform = Transform.Identity
        Else
            CurrentTransform = CurrentElementViewPair.MyDocTransform

        End If


        ' Only the transform's origin is added here as a translation; its rotation is applied
        ' separately below.
        Dim TransformationForElem As New XYZ(CurrentTransform.Origin.X, CurrentTransform.Origin.Y, CurrentTransform.Origin.Z)

        PointToTag = New XYZ(LocationPointToTagStart.X + TransformationForElem.X, LocationPointToTagStart.Y + TransformationForElem.Y, LocationPointToTagStart.Z + TransformationForElem.Z)

        Dim TransformationLinkVal As Double
        ' The transform's rotation is read from the plan direction of its X basis. BasisX (0,1,0)
        ' gives π/2, and the shifted point is then turned by that angle about the transform
        ' origin. The identity gives 0 and leaves the point unchanged.
        TransformationLinkVal = Math.Atan2(CurrentTransform.BasisX.Y, CurrentTransform.BasisX.X)

        Dim RotateAboutPoint As XYZ
        RotateAboutPoint = CurrentTransform.Origin
        Dim TrueNorthTransform As Transform = Transform.CreateRotationAtPoint(XYZ.BasisZ, TransformationLinkVal, RotateAboutPoint)
        PointToTag = TrueNorthTransform.OfPoint(PointToTag)


        ' ReturnPoint defaults to the base point and is replaced below only when a bounding-box
        ' anchor is chosen and a geometry box exists.
        Dim ReturnPoint As XYZ = PointToTag

        'Offset tag point a specified X distance based on user input
        Dim PointTagWithOffsetX As XYZ = Nothing

        ' RotatedLeft and RotatedRight hold the alternative anchors that the same-side limit
        ' switches to for elements turned roughly +90 or -90 degrees.
        Dim RotatedLeft As XYZ = Nothing
        Dim RotatedBottomLeft As XYZ = Nothing
        Dim RotatedBottomCenter As XYZ = Nothing
        Dim RotatedRight As XYZ = Nothing
        Dim RotatedBottomRight As XYZ = Nothing
        Dim RotatedLeftCenter As XYZ = Nothing
        Dim RotatedRightCenter As XYZ = Nothing
        Dim RotatedCenter As XYZ = Nothing

        Dim TopRight As XYZ = Nothing
        Dim TopCenter As XYZ = Nothing
        Dim TopLeft As XYZ = Nothing

        ' The anchors are corners, edge midpoints and the centre of the unrotated geometry box,
        ' shifted and turned by the same document transform as the base point. Top means max Y and
        ' max Z, and bottom means min Y and min Z. For example, Min (0,0,0), Max (4,2,3) and the
        ' identity transform give
        ' TopCenter (2,2,3) and RotatedLeftCenter (0,1,1.5).
        If FamBasedBox IsNot Nothing Then

            TopLeft = New XYZ(FamBasedBox.Min.X + TransformationForElem.X, FamBasedBox.Max.Y + TransformationForElem.Y, FamBasedBox.Max.Z + TransformationForElem.Z)
            TopCenter = New XYZ(((FamBasedBox.Min.X + FamBasedBox.Max.X) / 2) + TransformationForElem.X, FamBasedBox.Max.Y + TransformationForElem.Y, FamBasedBox.Max.Z + TransformationForElem.Z)
            TopRight = New XYZ((FamBasedBox.Max.X) + TransformationForElem.X, FamBasedBox.Max.Y + TransformationForElem.Y, FamBasedBox.Max.Z + TransformationForElem.Z)
            RotatedLeftCenter = New XYZ(FamBasedBox.Min.X + TransformationForElem.X, ((FamBasedBox.Min.Y + FamBasedBox.Max.Y) / 2) + TransformationForElem.Y, ((FamBasedBox.Min.Z + FamBasedBox.Max.Z) / 2) + TransformationForElem.Z)
            RotatedCenter = New XYZ(((FamBasedBox.Min.X + FamBasedBox.Max.X) / 2) + TransformationForElem.X, ((FamBasedBox.Min.Y + FamBasedBox.Max.Y) / 2) + TransformationForElem.Y, ((FamBasedBox.Min.Z + FamBasedBox.Max.Z) / 2) + TransformationForElem.Z)
            RotatedRightCenter = New XYZ(FamBasedBox.Max.X + TransformationForElem.X, ((FamBasedBox.Min.Y + FamBasedBox.Max.Y) / 2) + TransformationForElem.Y, ((FamBasedBox.Min.Z + FamBasedBox.Max.Z) / 2) + TransformationForElem.Z)

            RotatedBottomLeft = New XYZ(FamBasedBox.Min.X + TransformationForElem.X, FamBasedBox.Min.Y + TransformationForElem.Y, FamBasedBox.Min.Z + TransformationForElem.Z)
            RotatedBottomCenter = New XYZ(((FamBasedBox.Min.X + FamBasedBox.Max.X) / 2) + TransformationForElem.X, FamBasedBox.Min.Y + TransformationForElem.Y, FamBasedBox.Min.Z + TransformationForElem.Z)
            RotatedBottomRight = New XYZ(FamBasedBox.Max.X + TransformationForElem.X, FamBasedBox.Min.Y + TransformationForElem.Y, FamBasedBox.Min.Z + TransformationForElem.Z)

            TopLeft = TrueNorthTransform.OfPoint(TopLeft)
            TopCenter = TrueNorthTransform.OfPoint(TopCenter)
            TopRight = TrueNorthTransform.OfPoint(TopRight)
            RotatedLeftCenter = TrueNorthTransform.OfPoint(RotatedLeftCenter)
            RotatedCenter = TrueNorthTransform.OfPoint(RotatedCenter)
            RotatedRightCenter = TrueNorthTransform.OfPoint(RotatedRightCenter)
            RotatedBottomLeft = TrueNorthTransform.OfPoint(RotatedBottomLeft)
            RotatedBottomCenter = TrueNorthTransform.OfPoint(RotatedBottomCenter)
            RotatedBottomRight = TrueNorthTransform.OfPoint(RotatedBottomRight)

        End If


        ' The centre of the element's box in this view is the pivot for the extra half turn at the
        ' end; it stays at the origin when the element has no box in the view.
        Dim curElemBoundingBox As BoundingBoxXYZ
        curElemBoundingBox = CurrentElementViewPair.Elem.get_BoundingBox(CurrentElementViewPair.View)

        Dim BoxCenter As New XYZ
        If curElemBoundingBox IsNot Nothing Then
            BoxCenter = New XYZ((curElemBoundingBox.Max.X + curElemBoundingBox.Min.X) / 2, (curElemBoundingBox.Max.Y + curElemBoundingBox.Min.Y) / 2, (curElemBoundingBox.Max.Z + curElemBoundingBox.Min.Z) / 2)
        End If

        ' OffsetFrom must match one of these exact strings; any other value, including empty, uses
        ' the base point with no alternative anchors. Each case also pairs the anchor with the
        ' RotatedRight and RotatedLeft points used when the element is turned about +90 or -90
        ' degrees.
        If CurrentTagCreationProperty.OffsetFrom = "Bounding Box: Top Left" Then
            If FamBasedBox IsNot Nothing Then
                ReturnPoint = TopLeft
                RotatedRight = TopRight
                RotatedLeft = RotatedBottomLeft
            End If
        ElseIf CurrentTagCreationProperty.OffsetFrom = "Bounding Box: Top Center" Then

            If FamBasedBox IsNot Nothing Then
                ReturnPoint = TopCenter
                RotatedRight = RotatedRightCenter
                RotatedLeft = RotatedLeftCenter
            End If
        ElseIf CurrentTagCreationProperty.OffsetFrom = "Bounding Box: Top Right" Then
            If FamBasedBox IsNot Nothing Then
                ReturnPoint = TopRight
                RotatedRight = RotatedBottomRight
                RotatedLeft = TopLeft
            End If

        ElseIf CurrentTagCreationProperty.OffsetFrom = "Bounding Box: Middle Left" Then
            If FamBasedBox IsNot Nothing Then
                ReturnPoint = RotatedLeftCenter
                RotatedRight = TopCenter
                RotatedLeft = RotatedBottomCenter
            End If

        ElseIf CurrentTagCreationProperty.OffsetFrom = "Bounding Box: Middle Center" Then
            ' Middle Center uses the same point for every rotation case, so the same-side limit
            ' only swaps the offsets.
            If FamBasedBox IsNot Nothing Then
                ReturnPoint = RotatedCenter
                RotatedRight = RotatedCenter
                RotatedLeft = RotatedCenter
            End If

        ElseIf CurrentTagCreationProperty.OffsetFrom = "Bounding Box: Middle Right" Then
            If FamBasedBox IsNot Nothing Then
                ReturnPoint = RotatedRightCenter
                RotatedRight = RotatedBottomCenter
                RotatedLeft = TopCenter
            End If

        ElseIf CurrentTagCreationProperty.OffsetFrom = "Bounding Box: Bottom Left" Then
            If FamBasedBox IsNot Nothing Then
                ReturnPoint = RotatedBottomLeft
                RotatedRight = TopLeft
                RotatedLeft = RotatedBottomRight
            End If

        ElseIf CurrentTagCreationProperty.OffsetFrom = "Bounding Box: Bottom Center" Then
            If FamBasedBox IsNot Nothing Then
                ReturnPoint = RotatedBottomCenter
                RotatedRight = RotatedLeftCenter
                RotatedLeft = RotatedRightCenter
            End If

        ElseIf CurrentTagCreationProperty.OffsetFrom = "Bounding Box: Bottom Right" Then
            If FamBasedBox IsNot Nothing Then
                ReturnPoint = RotatedBottomRight
                RotatedRight = RotatedBottomLeft
                RotatedLeft = TopRight
            End If
        Else
            ReturnPoint = PointToTag
            RotatedLeft = Nothing
            RotatedRight = Nothing
        End If

        ' GenTools reads element parameter values and converts them for the parameter-driven
        ' offsets.
        Dim GenTools As New GeneralTools
        PointTagWithOffsetX = New XYZ

        ' Empty settings are replaced by neutral values, no offset and a factor of one, before the
        ' text is turned into numbers. The replacements are written back into the settings object.
        If CurrentTagCreationProperty.OffsetX = "" Then CurrentTagCreationProperty.OffsetX = "0"
        If CurrentTagCreationProperty.XFactor = "" Then CurrentTagCreationProperty.XFactor = "1"

        Dim XFromParameter As Double
        Dim StrXFromParameter As String

        Dim OffsetX As Double
        ' Offset text that is not a number throws here, and the outer handler then sets the X
        ' offset to zero.
        Try
            OffsetX = CurrentTagCreationProperty.OffsetX
            Try
                ' With scaling on, the offset grows with the view scale relative to the base
                ' scale. For example, view scale 96 over base 48 doubles an offset of 1 to 2. A
                ' base scale of zero leaves the offset unchanged.
                If CurrentTagCreationProperty.UseScaleFactor = True Then
                    Dim BaseScaleVal As Double
                    Dim CurrentScaleFactor As Double
                    BaseScaleVal = CurrentTagCreationProperty.BaseScaleFactor
                    If BaseScaleVal = 0 Then
                        CurrentScaleFactor = 1
                    Else
                        CurrentScaleFactor = CurrentElementViewPair.View.Scale / BaseScaleVal
                    End If

                    OffsetX = OffsetX * CurrentScaleFactor
                End If
            Catch ex As Exception
                Dim ErrorMessage As String
                ErrorMessage = ""
            End Try

            ' With no parameter named, the X offset is just the converted constant. Otherwise the
            ' parameter value is turned into feet when flagged as a distance, multiplied by
            ' XFactor, and combined with the constant by the chosen operand.
            If CurrentTagCreationProperty.OffsetXParameter = "" Then

                XFromParameter = ConvertSelectedUnitsToFeet(CurrentTagCreationProperty.OffsetUnits, OffsetX)

            Else
                Try
                    StrXFromParameter = GenTools.GetParameterOrPropertyValue(CurrentElementViewPair.Elem, CurrentTagCreationProperty.OffsetXParameter, MyDoc, "Either", MyDoc)
                    If CurrentTagCreationProperty.ParametersAreDistanceType Then
                        StrXFromParameter = GenTools.ConvertProjectUnitsToFeet(StrXFromParameter, MyDoc)

                    End If
                    ' For example, with constant 1, parameter 3 and factor 2: Plus gives 7, Minus
                    ' gives -5, Times gives 6, and Divided By gives (1/3)*2 ≈ 0.667. An operand
                    ' that matches none of these leaves the offset at zero.
                    If CurrentTagCreationProperty.OffsetXOperand = "Plus" Then
                        XFromParameter = ConvertSelectedUnitsToFeet(CurrentTagCreationProperty.OffsetUnits, OffsetX) + (CDbl(StrXFromParameter) * CDbl(CurrentTagCreationProperty.XFactor))
                    ElseIf CurrentTagCreationProperty.OffsetXOperand = "Minus" Then
                        XFromParameter = ConvertSelectedUnitsToFeet(CurrentTagCreationProperty.OffsetUnits, OffsetX) - (CDbl(StrXFromParameter) * CDbl(CurrentTagCreationProperty.XFactor))
                    ElseIf CurrentTagCreationProperty.OffsetXOperand = "Times" Then
                        XFromParameter = (ConvertSelectedUnitsToFeet(CurrentTagCreationProperty.OffsetUnits, OffsetX) * CDbl(StrXFromParameter) * CDbl(CurrentTagCreationProperty.XFactor))
                    ElseIf CurrentTagCreationProperty.OffsetXOperand = "Divided By" Then
                        If CDbl(StrXFromParameter) = 0 Then
                            XFromParameter = ConvertSelectedUnitsToFeet(CurrentTagCreationProperty.OffsetUnits, OffsetX)
                        Else
                            XFromParameter = (ConvertSelectedUnitsToFeet(CurrentTagCreationProperty.OffsetUnits, OffsetX) / CDbl(StrXFromParameter) * CDbl(CurrentTagCreationProperty.XFactor))
                        End If
                    End If
                Catch ex As Exception
                    ' If reading or converting the parameter fails, the constant offset is used
                    ' alone.
                    XFromParameter = ConvertSelectedUnitsToFeet(CurrentTagCreationProperty.OffsetUnits, OffsetX)
                End Try


            End If

        Catch ex As Exception
            XFromParameter = 0
        End Try

        ' The offset step below reads ReturnPoint's coordinates, so a missing point ends the
        ' method with Nothing.
        If ReturnPoint Is Nothing Then
            Return Nothing
        End If

        ' The Y offset follows the same steps as X, using the Y settings, and falls back to zero
        ' on the same failures.
        If CurrentTagCreationProperty.OffsetY = "" Then CurrentTagCreationProperty.OffsetY = "0"
        If CurrentTagCreationProperty.Yfactor = "" Then CurrentTagCreationProperty.Yfactor = "1"

        Dim YFromParameter As Double
        Dim StrYFromParameter As String

        Dim OffsetY As Double
        Try
            OffsetY = CurrentTagCreationProperty.OffsetY

            Try
                If CurrentTagCreationProperty.UseScaleFactor = True Then
                    Dim BaseScaleVal As Double
                    Dim CurrentScaleFactor As Double
                    BaseScaleVal = CurrentTagCreationProperty.BaseScaleFactor
                    If BaseScaleVal = 0 Then
                        CurrentScaleFactor = 1
                    Else
                        CurrentScaleFactor = CurrentElementViewPair.View.Scale / BaseScaleVal
                    End If

                    OffsetY = OffsetY * CurrentScaleFactor
                End If
            Catch ex As Exception
                Dim ErrorMessage As String
                ErrorMessage = ""
            End Try
            If CurrentTagCreationProperty.OffsetYParameter = "" Then
                YFromParameter = ConvertSelectedUnitsToFeet(CurrentTagCreationProperty.OffsetUnits, OffsetY)
            Else
                Try
                    StrYFromParameter = GenTools.GetParameterOrPropertyValue(CurrentElementViewPair.Elem, CurrentTagCreationProperty.OffsetYParameter, MyDoc, "Either", MyDoc)
                    If CurrentTagCreationProperty.ParametersAreDistanceType Then
                        StrYFromParameter = GenTools.ConvertProjectUnitsToFeet(StrYFromParameter, MyDoc)

                    End If
                    If CurrentTagCreationProperty.OffsetYOperand = "Plus" Then
                        YFromParameter = ConvertSelectedUnitsToFeet(CurrentTagCreationProperty.OffsetUnits, OffsetY) + (CDbl(StrYFromParameter) * CDbl(CurrentTagCreationProperty.Yfactor))
                    ElseIf CurrentTagCreationProperty.OffsetYOperand = "Minus" Then
                        YFromParameter = ConvertSelectedUnitsToFeet(CurrentTagCreationProperty.OffsetUnits, OffsetY) - (CDbl(StrYFromParameter) * CDbl(CurrentTagCreationProperty.Yfactor))
                    ElseIf CurrentTagCreationProperty.OffsetYOperand = "Times" Then
                        YFromParameter = (ConvertSelectedUnitsToFeet(CurrentTagCreationProperty.OffsetUnits, OffsetY) * CDbl(StrYFromParameter) * CDbl(CurrentTagCreationProperty.Yfactor))
                    ElseIf CurrentTagCreationProperty.OffsetYOperand = "Divided By" Then
                        If CDbl(StrYFromParameter) = 0 Then
                            YFromParameter = ConvertSelectedUnitsToFeet(CurrentTagCreationProperty.OffsetUnits, OffsetY)
                        Else
                            YFromParameter = (ConvertSelectedUnitsToFeet(CurrentTagCreationProperty.OffsetUnits, OffsetY) / CDbl(StrYFromParameter) * CDbl(CurrentTagCreationProperty.Yfactor))
                        End If
                    End If
                Catch ex As Exception
                    YFromParameter = ConvertSelectedUnitsToFeet(CurrentTagCreationProperty.OffsetUnits, OffsetY)
                End Try

            End If
        Catch ex As Exception
            YFromParameter = 0
        End Try

        ' With the same-side limit on, an element turned between 45 and 135 degrees is handled in
        ' one of two ways. With no alternative anchor, the X offset is mirrored. Otherwise the
        ' point moves to RotatedRight and (x, y) becomes (y, -x); for example, offsets (2, 1)
        ' become (1, -2).
        If CurrentTagCreationProperty.RotationSameSideLimit = True And TagRotationAngle > Math.PI / 4 And TagRotationAngle < 3 * Math.PI / 4 Then
            If RotatedRight Is Nothing Then
                XFromParameter = -XFromParameter
                YFromParameter = YFromParameter
            Else
                ReturnPoint = RotatedRight
                Dim XFromParameterStorage As Double
                XFromParameterStorage = XFromParameter
                XFromParameter = YFromParameter
                YFromParameter = -XFromParameterStorage
            End If
        ElseIf CurrentTagCreationProperty.RotationSameSideLimit = True And TagRotationAngle < -Math.PI / 4 And TagRotationAngle > -3 * Math.PI / 4 Then
            If RotatedLeft Is Nothing Then
                XFromParameter = XFromParameter
                YFromParameter = -YFromParameter
            Else
                ReturnPoint = RotatedLeft
                Dim XFromParameterStorage As Double
                XFromParameterStorage = XFromParameter
                XFromParameter = -YFromParameter
                YFromParameter = XFromParameterStorage
            End If
        End If

        ' In views whose up direction is world Z, such as sections and elevations, the Y offset
        ' raises the point and the X offset runs along the view's right direction. In all other
        ' views both offsets are added in plan X and Y.
        If CurrentElementViewPair.View.UpDirection.IsAlmostEqualTo(XYZ.BasisZ) = True Then
            PointTagWithOffsetX = New XYZ(ReturnPoint.X, ReturnPoint.Y, ReturnPoint.Z + YFromParameter) + (XFromParameter * CurrentElementViewPair.View.RightDirection)
        Else
            PointTagWithOffsetX = New XYZ(ReturnPoint.X + XFromParameter, ReturnPoint.Y + YFromParameter, ReturnPoint.Z)
        End If

        Dim OffsetPointX As XYZ

        ' The offset point is rotated about the base point by the element angle, undoing the
        ' earlier unrotation of the box, so anchors and offsets follow the element.
        If CurrentTagCreationProperty.RelativeToRotation = True Then
            Dim AdditionalRotateAngle As Double = 0

            ' With either limit on, an angle beyond ±90 degrees gets an extra half turn back.
            ' Angles are rounded to 5 decimals first, so exactly 90 degrees does not count. The
            ' half turn is skipped when the same-side limit is on and the angle is still within
            ' 135 degrees. For example, 2.5 rad with only the 180-degree limit gives -π, and 2.0
            ' rad with the same-side limit gives none.
            If CurrentTagCreationProperty.Rotation180DegreeLimit = True Or CurrentTagCreationProperty.RotationSameSideLimit = True Then

                If Math.Round(TagRotationAngle, 5) > Math.Round(Math.PI / 2, 5) Then
                    If CurrentTagCreationProperty.RotationSameSideLimit = True And TagRotationAngle < 3 * Math.PI / 4 Then

                    Else
                        AdditionalRotateAngle = -Math.PI
                    End If
                ElseIf Math.Round(TagRotationAngle, 5) < Math.Round(-Math.PI / 2, 5) Then
                    If CurrentTagCreationProperty.RotationSameSideLimit = True And TagRotationAngle > -3 * Math.PI / 4 Then

                    Else
                        AdditionalRotateAngle = Math.PI
                    End If
                End If
            End If

            Dim RotateTransform As Transform
            RotateTransform = Transform.CreateRotationAtPoint(XYZ.BasisZ, TagRotationAngle, PointToTag)
            OffsetPointX = RotateTransform.OfPoint(PointTagWithOffsetX)
            PointTagWithOffsetX = OffsetPointX

            ' The extra half turn pivots on the centre of the element's view box, not the base
            ' point, moving the tag to the opposite side of the element.
            If AdditionalRotateAngle <> 0 Then
                Dim RotateTransform2 As Transform
                RotateTransform2 = Transform.CreateRotationAtPoint(XYZ.BasisZ, AdditionalRotateAngle, BoxCenter)
                OffsetPointX = RotateTransform2.OfPoint(PointTagWithOffsetX)
                PointTagWithOffsetX = OffsetPointX

            End If
        End If

        ' Without relative rotation the result is simply the chosen anchor plus the offsets.
        Return PointTagWithOffsetX
    End Function

    ''' <summary>
    ''' Looks up a category by name across every document open in the application. A top-level
    ''' category matches its own name, and a subcategory matches "Parent: Child", with a colon and
    ''' one space. The first match in document and category order is returned. Errors on a single
    ''' category are ignored so the search goes on, and Nothing comes back when no name matches.
    ''' </summary>
    Private Function GetCategoryFromString(CurrentCategory As String) As Category
        Dim CurrentCat As Category = Nothing
        For Each Doc As Document In MyApp.Application.Documents
            For Each ParentCategory As Category In Doc.Settings.Categories
                Try
                    If ParentCategory.Name = CurrentCategory Then
                        CurrentCat = ParentCategory
                        Return CurrentCat
                    Else
                        For Each CurCat As Category In ParentCategory.SubCategories
                            Try
                                If ParentCategory.Name & ": " & CurCat.Name = CurrentCategory Then
                                    CurrentCat = CurCat
                                    Return CurrentCat
                                End If
                            Catch ex As Exception
                                Dim ErrorMessage As String
                                ErrorMessage = ""
                            End Try
                        Next

                    End If
                Catch ex As Exception
                    Dim ErrorMessage As String
                    ErrorMessage = ""
                End Try
            Next
        Next

        Return CurrentCat
    End Function


    ''' <summary>
    ''' Turns all four condition rows and GroupBox6 on or off together with the checkbox, then calls
    ''' StartedCustomEdit, as the rotation handler below also does.
    ''' </summary>
    Private Sub CheckBoxOnlyTagIf_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxOnlyTagIf.CheckedChanged
        LabelParam1.Enabled = CheckBoxOnlyTagIf.Checked
        TextBoxParam1.Enabled = CheckBoxOnlyTagIf.Checked
        ComboBoxCompareOperator1.Enabled = CheckBoxOnlyTagIf.Checked
        TextBoxValueToCheck1.Enabled = CheckBoxOnlyTagIf.Checked
        LabelParam2.Enabled = CheckBoxOnlyTagIf.Checked
        TextBoxParam2.Enabled = CheckBoxOnlyTagIf.Checked
        ComboBoxCompareOperator2.Enabled = CheckBoxOnlyTagIf.Checked
        TextBoxValueToCheck2.Enabled = CheckBoxOnlyTagIf.Checked
        LabelParam3.Enabled = CheckBoxOnlyTagIf.Checked
        TextBoxParam3.Enabled = CheckBoxOnlyTagIf.Checked
        ComboBoxCompareOperator3.Enabled = CheckBoxOnlyTagIf.Checked
        TextBoxValueToCheck3.Enabled = CheckBoxOnlyTagIf.Checked
        LabelParam4.Enabled = CheckBoxOnlyTagIf.Checked
        TextBoxParam4.Enabled = CheckBoxOnlyTagIf.Checked
        ComboBoxCompareOperator4.Enabled = CheckBoxOnlyTagIf.Checked
        TextBoxValueToCheck4.Enabled = CheckBoxOnlyTagIf.Checked
        GroupBox6.Enabled = CheckBoxOnlyTagIf.Checked
        StartedCustomEdit()
    End Sub

    ''' <summary>
    ''' The 180-degree and same-side limits are read only when relative rotation is on, so they are
    ''' editable only while it is checked.
    ''' </summary>
    Private Sub CheckBoxRelativeRotation_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxRelativeRotation.CheckedChanged
        CheckBox180degreeLimit.Enabled = CheckBoxRelativeRotation.Checked
        CheckBoxSameSideLimit.Enabled = CheckBoxRelativeRotation.Checked
        StartedCustomEdit()
    End Sub
End Class
