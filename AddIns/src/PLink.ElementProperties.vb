Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Mechanical

Partial Public Class PLink
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the pick list of names for one side of the mapping. It returns fixed property names,
    ''' then room and space parameter names prefixed "Room: " and "Space: ", then every instance and
    ''' type parameter name, with no name repeated. SourceOrDestination picks which id and document
    ''' of each map entry is used, and any value other than "Destination" means the source side.
    ''' When UseElementList is False, the resolved elements are appended to MyElementList, so the
    ''' caller's list is changed.
    ''' </summary>
    Public Function GetListOfPropertiesAndParametersFromElementMap(ByVal ElementMapList As List(Of ElementMap), ByVal SourceOrDestination As String, ByVal UseElementList As Boolean, ByVal MyElementList As List(Of Element)) As String()
        ' GetRoomFromXYZ reads this cache, so it must be filled before the element loop below
        ' runs.
        FillListOfDocumentsWithRooomSpaceLists()
        ' Upper bound -1 gives an empty array. It collects the family strings already processed,
        ' so that each distinct string is handled once.
        Dim ArrayOfTypes(-1) As String
        Dim TypeCount As Integer = 0
        Dim ArrayOfProperties(-1) As String
        Dim PropertiesCount As Integer = 0
        Dim MyGeneralTools As New GeneralTools
        If (Not UseElementList) Then
            ' No input elements gives a one-element array whose only entry is empty, not a
            ' zero-length array.
            If (ElementMapList.Count = 0) Then
                ReDim Preserve ArrayOfProperties(PropertiesCount)
                ArrayOfProperties(PropertiesCount) = ""
                Return ArrayOfProperties
            End If
        Else
            If (MyElementList.Count = 0) Then
                ReDim Preserve ArrayOfProperties(PropertiesCount)
                ArrayOfProperties(PropertiesCount) = ""
                Return ArrayOfProperties
            End If
        End If

        'Add Standard Types
        ReDim Preserve ArrayOfProperties(PropertiesCount)
        ArrayOfProperties(PropertiesCount) = "Type"
        ' Every append follows the same pattern: grow the array to index PropertiesCount, write
        ' there, then increment. This keeps PropertiesCount equal to the array length throughout
        ' the method.
        PropertiesCount = PropertiesCount + 1
        ReDim Preserve ArrayOfProperties(PropertiesCount)
        ArrayOfProperties(PropertiesCount) = "Family"
        PropertiesCount = PropertiesCount + 1
        ReDim Preserve ArrayOfProperties(PropertiesCount)
        ArrayOfProperties(PropertiesCount) = "Family and Type"
        PropertiesCount = PropertiesCount + 1
        ReDim Preserve ArrayOfProperties(PropertiesCount)
        ArrayOfProperties(PropertiesCount) = "Space.Boundary"
        PropertiesCount = PropertiesCount + 1
        ReDim Preserve ArrayOfProperties(PropertiesCount)
        ArrayOfProperties(PropertiesCount) = "Property.Host"
        PropertiesCount = PropertiesCount + 1
        ReDim Preserve ArrayOfProperties(PropertiesCount)
        ArrayOfProperties(PropertiesCount) = "Category"
        PropertiesCount = PropertiesCount + 1
        ReDim Preserve ArrayOfProperties(PropertiesCount)
        ArrayOfProperties(PropertiesCount) = "Property.IsWorkPlaneFlipped"
        PropertiesCount = PropertiesCount + 1
        ReDim Preserve ArrayOfProperties(PropertiesCount)
        ArrayOfProperties(PropertiesCount) = "Rotation.Degrees"
        PropertiesCount = PropertiesCount + 1
        ReDim Preserve ArrayOfProperties(PropertiesCount)
        ArrayOfProperties(PropertiesCount) = "Location.X"
        PropertiesCount = PropertiesCount + 1
        ReDim Preserve ArrayOfProperties(PropertiesCount)
        ArrayOfProperties(PropertiesCount) = "SharedCoordinates.X"
        PropertiesCount = PropertiesCount + 1
        ReDim Preserve ArrayOfProperties(PropertiesCount)
        ArrayOfProperties(PropertiesCount) = "Location.Y"
        PropertiesCount = PropertiesCount + 1
        ReDim Preserve ArrayOfProperties(PropertiesCount)
        ArrayOfProperties(PropertiesCount) = "SharedCoordinates.Y"
        PropertiesCount = PropertiesCount + 1
        ReDim Preserve ArrayOfProperties(PropertiesCount)
        ArrayOfProperties(PropertiesCount) = "Location.Z"
        PropertiesCount = PropertiesCount + 1
        ReDim Preserve ArrayOfProperties(PropertiesCount)
        ArrayOfProperties(PropertiesCount) = "SharedCoordinates.Z"
        PropertiesCount = PropertiesCount + 1

        ReDim Preserve ArrayOfProperties(PropertiesCount)
        ArrayOfProperties(PropertiesCount) = "Geometry.Center.X"
        PropertiesCount = PropertiesCount + 1
        ReDim Preserve ArrayOfProperties(PropertiesCount)
        ArrayOfProperties(PropertiesCount) = "Geometry.Center.Y"
        PropertiesCount = PropertiesCount + 1
        ReDim Preserve ArrayOfProperties(PropertiesCount)
        ArrayOfProperties(PropertiesCount) = "Geometry.Center.Z"
        PropertiesCount = PropertiesCount + 1

        ReDim Preserve ArrayOfProperties(PropertiesCount)
        ArrayOfProperties(PropertiesCount) = "Element.Pinned"
        PropertiesCount = PropertiesCount + 1
        ReDim Preserve ArrayOfProperties(PropertiesCount)
        ArrayOfProperties(PropertiesCount) = "Location.EndPointX"
        PropertiesCount = PropertiesCount + 1
        ReDim Preserve ArrayOfProperties(PropertiesCount)
        ArrayOfProperties(PropertiesCount) = "Location.EndPointY"
        PropertiesCount = PropertiesCount + 1
        ReDim Preserve ArrayOfProperties(PropertiesCount)
        ArrayOfProperties(PropertiesCount) = "Location.EndPointZ"
        PropertiesCount = PropertiesCount + 1
        ReDim Preserve ArrayOfProperties(PropertiesCount)
        ArrayOfProperties(PropertiesCount) = "View.VisualStyle"
        PropertiesCount = PropertiesCount + 1
        ReDim Preserve ArrayOfProperties(PropertiesCount)
        ArrayOfProperties(PropertiesCount) = "Project.FilePath"
        PropertiesCount = PropertiesCount + 1

        ReDim Preserve ArrayOfProperties(PropertiesCount)
        ArrayOfProperties(PropertiesCount) = "Worksharing.CreatedBy"
        PropertiesCount = PropertiesCount + 1
        ReDim Preserve ArrayOfProperties(PropertiesCount)
        ArrayOfProperties(PropertiesCount) = "Worksharing.CurrentOwner"
        PropertiesCount = PropertiesCount + 1
        ReDim Preserve ArrayOfProperties(PropertiesCount)
        ArrayOfProperties(PropertiesCount) = "Worksharing.LastUpdateInCentralBy"
        PropertiesCount = PropertiesCount + 1
        ReDim Preserve ArrayOfProperties(PropertiesCount)
        ArrayOfProperties(PropertiesCount) = "GUID"
        PropertiesCount = PropertiesCount + 1
        ReDim Preserve ArrayOfProperties(PropertiesCount)
        ArrayOfProperties(PropertiesCount) = "ElementID"
        PropertiesCount = PropertiesCount + 1
        ReDim Preserve ArrayOfProperties(PropertiesCount)
        ArrayOfProperties(PropertiesCount) = "Electrical Connector Circuits"
        PropertiesCount = PropertiesCount + 1
        ReDim Preserve ArrayOfProperties(PropertiesCount)
        ArrayOfProperties(PropertiesCount) = "[Category]->Family-Type"
        PropertiesCount = PropertiesCount + 1



        ' The fixed names above are 30 entries, so PropertiesCount is 30 here. These flags make
        ' each optional block run until it first succeeds, and the end-of-method extras are
        ' decided from them.
        Dim IncludesView As Boolean = False
        Dim IncludesViewReference As Boolean = False
        Dim IncludesRoom As Boolean = False
        Dim IncludeSpace As Boolean = False
        Dim IncludeWall As Boolean = False

        If (Not UseElementList) Then
            For Each ElementMapEntry In ElementMapList
                Dim MyElement As Element
                Dim MyElementDoc As Document
                ' Any value other than the exact text "Destination" resolves the source side of
                ' the map entry.
                If SourceOrDestination = "Destination" Then
                    MyElementDoc = Me.GetDocumentFromDocumentName(ElementMapEntry.DestinationDocumentName)
                    MyElement = MyElementDoc.GetElement(ElementMapEntry.DestinationUniqueID)
                Else
                    MyElementDoc = Me.GetDocumentFromDocumentName(ElementMapEntry.SourceDocumentName)
                    MyElement = MyElementDoc.GetElement(ElementMapEntry.SourceUniqueID)
                End If
                ' Entries whose id no longer resolves to an element are skipped silently and add
                ' no names.
                If (MyElement Is Nothing) Then Continue For
                MyElementList.Add(MyElement)
            Next
        End If




        ' Set once the first Wall is seen, so "Wall.Width" appears at most once.
        Dim IncludeWallThickness As Boolean = False

        For Each MyElement In MyElementList
            Dim ElementTypeString As String = MyGeneralTools.GetFamilyStringFromElement(MyElement, Me.MyDoc)

            ' Elements whose family string was already recorded are skipped entirely. Only the
            ' first element of each type adds room, space and parameter names; its string is
            ' recorded further down, after those blocks.
            If ArrayOfTypes IsNot Nothing AndAlso Array.IndexOf(ArrayOfTypes, ElementTypeString) > -1 Then
                Continue For
            End If

            ' If not already checked -> Check if element is a wall and add Width Parameter
            If IncludeWallThickness = False Then
                Dim WallParameter As Wall = TryCast(MyElement, Wall)
                If WallParameter IsNot Nothing Then
                    ReDim Preserve ArrayOfProperties(PropertiesCount)
                    ArrayOfProperties(PropertiesCount) = "Wall.Width"
                    PropertiesCount = PropertiesCount + 1
                    IncludeWallThickness = True
                End If
            End If

            ' Check if it is a view -> if yes, then the sheet number parameter is added later
            If IncludesView = False Then
                Dim ViewParameter As View = TryCast(MyElement, View)
                If ViewParameter IsNot Nothing Then
                    IncludesView = True
                End If
            End If

            ' Check if category is a View reference
            If IncludesViewReference = False Then
                Try
                    If (MyElement.Category IsNot Nothing) Then
                        ' Matches the category's display name against this exact text, not a
                        ' built-in category id.
                        If (MyElement.Category.Name.ToString = "View Reference") Then
                            IncludesViewReference = True
                        End If
                    End If
                Catch ex As Exception
                    ' An exception from reading the category is discarded and the flag stays
                    ' False, so later elements are still checked.
                    Dim a As String = ex.Message
                End Try
            End If

            ' Check if it is a TextNote and an extra text property is added 
            If IncludeWall = False Then
                ' IncludeWall tracks TextNotes here, not walls. It makes "Property.Text" be added
                ' once, for the first TextNote found.
                Dim TextNoteParameter As TextNote = TryCast(MyElement, TextNote)
                If TextNoteParameter IsNot Nothing Then
                    ReDim Preserve ArrayOfProperties(PropertiesCount)
                    ArrayOfProperties(PropertiesCount) = "Property.Text"
                    PropertiesCount = PropertiesCount + 1
                    IncludeWall = True
                End If
            End If

            ' Check Circuit Parameters
            Dim ReferenceLevel As String = LabelUtils.GetLabelFor(BuiltInParameter.RBS_FAMILY_CONTENT_HOST_REFERENCE_LEVEL_PARAM)
            ' LabelUtils.GetLabelFor gives the label Revit shows for a built-in parameter, so
            ' these entries match the names that real parameters carry in the current language.
            ' The labels are fetched again for every element, but the IndexOf guards below add
            ' each only once.
            Dim ReferenceLevelNumeric As String = LabelUtils.GetLabelFor(BuiltInParameter.RBS_FAMILY_CONTENT_HOST_REFERENCE_LEVEL_NUMERIC_PARAM)
            Dim ApparentLoad As String = LabelUtils.GetLabelFor(BuiltInParameter.RBS_ELEC_APPARENT_LOAD)
            ' VoltageDropPercentTotal holds the label of RBS_CIRCUIT_NEUTRAL_WIRE_TYPE_PARAM.
            Dim LoadClassification As String = LabelUtils.GetLabelFor(BuiltInParameter.RBS_ELEC_LOAD_CLASSIFICATION_PARAM)
            Dim VoltageDropPercent As String = LabelUtils.GetLabelFor(BuiltInParameter.RBS_CIRCUIT_VD_PERCENT)
            Dim VoltageDropPercentTotal As String = LabelUtils.GetLabelFor(BuiltInParameter.RBS_CIRCUIT_NEUTRAL_WIRE_TYPE_PARAM)

            ' The three "Circuit." entries are added on the first element whatever its kind, so
            ' they appear even when no electrical element is in the list.
            If (Not Array.IndexOf(ArrayOfProperties, "Circuit." & LoadClassification) > -1) Then
                ReDim Preserve ArrayOfProperties(PropertiesCount)
                ArrayOfProperties(PropertiesCount) = "Circuit." & LoadClassification
                PropertiesCount = PropertiesCount + 1
            End If
            If (Not Array.IndexOf(ArrayOfProperties, "Circuit." & VoltageDropPercent) > -1) Then
                ReDim Preserve ArrayOfProperties(PropertiesCount)
                ArrayOfProperties(PropertiesCount) = "Circuit." & VoltageDropPercent
                PropertiesCount = PropertiesCount + 1
            End If
            If (Not Array.IndexOf(ArrayOfProperties, "Circuit." & VoltageDropPercentTotal) > -1) Then
                ReDim Preserve ArrayOfProperties(PropertiesCount)
                ArrayOfProperties(PropertiesCount) = "Circuit." & VoltageDropPercentTotal
                PropertiesCount = PropertiesCount + 1
            End If

            ' Change according to DNAs language
            If (Not Array.IndexOf(ArrayOfProperties, ReferenceLevel) > -1) Then
                ' Unlike the circuit entries, this label carries no prefix, so it collides with a
                ' real parameter of the same name. The later parameter loops then skip that
                ' parameter as a duplicate.
                ReDim Preserve ArrayOfProperties(PropertiesCount)
                ArrayOfProperties(PropertiesCount) = ReferenceLevel
                PropertiesCount = PropertiesCount + 1

            End If
            If (Not Array.IndexOf(ArrayOfProperties, ReferenceLevelNumeric) > -1) Then
                ReDim Preserve ArrayOfProperties(PropertiesCount)
                ArrayOfProperties(PropertiesCount) = ReferenceLevelNumeric
                PropertiesCount = PropertiesCount + 1
            End If

            If (Not Array.IndexOf(ArrayOfProperties, ApparentLoad) > -1) Then
                ReDim Preserve ArrayOfProperties(PropertiesCount)
                ArrayOfProperties(PropertiesCount) = ApparentLoad
                PropertiesCount = PropertiesCount + 1
            End If


            ' The block runs while a room or a space is still missing, and only for elements
            ' that are not view-specific.
            If ((IncludeSpace = False Or IncludesRoom = False) And (MyElement.ViewSpecific = False)) Then


                ' Add Room Properites
                If IncludesRoom = False Then
                    Dim MyElementRoom As Room
                    ' WorksetFound becomes True only when reading the Room property did not throw.
                    ' The location-based fallback runs only for elements whose lookup succeeded
                    ' but returned no room.
                    Dim WorksetFound As Boolean = False
                    Dim MyFamilyInstanceRoom As FamilyInstance = TryCast(MyElement, FamilyInstance)
                    If MyFamilyInstanceRoom IsNot Nothing Then
                        Try
                            MyElementRoom = MyFamilyInstanceRoom.Room
                            WorksetFound = True
                        Catch ex As Exception
                            Dim a As String = ""
                        End Try
                    Else
                        ' Spaces are asked for their own Room. Elements that are neither
                        ' FamilyInstance nor Space leave WorksetFound False and never reach the
                        ' fallback.
                        Dim MySpaceRoom As Mechanical.Space = TryCast(MyElement, Mechanical.Space)
                        If MySpaceRoom IsNot Nothing Then
                            Try
                                MyElementRoom = MySpaceRoom.Room
                                WorksetFound = True
                            Catch ex As Exception
                                Dim a As String = ""
                            End Try
                        End If
                    End If
                    ' Uses the element's insertion point. For curve-based elements it uses the
                    ' curve's start point, GetEndPoint(0). Elements with neither location kind
                    ' leave XYZ2 unset and the search is skipped.
                    If MyElementRoom Is Nothing And WorksetFound = True Then
                        ' check if element is within a room regardless on 
                        Dim MyElementRoomLocationPoint As LocationPoint = TryCast(MyElement.Location, LocationPoint)
                        Dim XYZ2 As XYZ
                        If MyElementRoomLocationPoint Is Nothing Then
                            Dim MyElementRoomLocationCurve As LocationCurve = TryCast(MyElement.Location, LocationCurve)
                            If MyElementRoomLocationCurve Is Nothing Then
                            Else
                                XYZ2 = New XYZ(MyElementRoomLocationCurve.Curve.GetEndPoint(0).X, MyElementRoomLocationCurve.Curve.GetEndPoint(0).Y, MyElementRoomLocationCurve.Curve.GetEndPoint(0).Z)
                            End If
                        Else
                            XYZ2 = New XYZ(MyElementRoomLocationPoint.Point.X, MyElementRoomLocationPoint.Point.Y, MyElementRoomLocationPoint.Point.Z)
                        End If
                        If XYZ2 IsNot Nothing Then
                            ' Searches the cached documents by phase and then by exact room
                            ' location point, after shifting the point by each document's offset.
                            MyElementRoom = GetRoomFromXYZ(XYZ2)
                            If MyElementRoom Is Nothing Then
                                ' The extra link-instance search below runs only for Spaces, after
                                ' GetRoomFromXYZ found nothing.
                                Dim MySpaceRoom As Mechanical.Space = TryCast(MyElement, Mechanical.Space)
                                If MySpaceRoom IsNot Nothing Then
                                    For Each MyLinkedDocument In Me.ListOfLinkedDocs
                                        Dim RelevantDocument As Document = MyLinkedDocument
                                        Dim FilteredElementClass = New FilteredElementCollector(Me.MyDoc)
                                        ' Link instances are collected from the host document
                                        ' again for every linked document in the set.
                                        Dim MyElementList2 As IList(Of Element) = FilteredElementClass.OfCategory(BuiltInCategory.OST_RvtLinks).OfClass(GetType(RevitLinkInstance)).ToElements()
                                        Dim TransformElement As Transform
                                        For Each MyElement3 In MyElementList2
                                            Try
                                                Dim MyRevitLinkInstance As RevitLinkInstance = TryCast(MyElement3, RevitLinkInstance)
                                                If MyRevitLinkInstance IsNot Nothing Then
                                                    ' A linked document is paired with the first link
                                                    ' instance whose linked document it is.
                                                    If RelevantDocument.Equals(MyRevitLinkInstance.GetLinkDocument()) Then
                                                        TransformElement = MyRevitLinkInstance.GetTotalTransform()
                                                        Exit For
                                                    End If
                                                End If
                                            Catch ex As Exception
                                                Dim a As String = ""
                                            End Try
                                        Next
                                        Dim XYZ2CorrectionTranslation As XYZ = Nothing
                                        If TransformElement IsNot Nothing And XYZ2 IsNot Nothing Then
                                            ' Only the transform's origin is subtracted, so any
                                            ' rotation of the link is not applied. Example: point
                                            ' (100, 50, 0) with link origin (20, 10, 0) gives (80,
                                            ' 40, 0) in link coordinates.
                                            XYZ2CorrectionTranslation = New XYZ(XYZ2.X - TransformElement.Origin.X, XYZ2.Y - TransformElement.Origin.Y, XYZ2.Z - TransformElement.Origin.Z)
                                        End If
                                        If XYZ2CorrectionTranslation IsNot Nothing Then
                                            Dim MyRoomOrSpaceList2 As ICollection(Of Element) = Me.ReturnElementCollectionFromCategory(BuiltInCategory.OST_Rooms, RelevantDocument)
                                            For Each MyRoom2 In MyRoomOrSpaceList2
                                                Try
                                                    Dim MyRoomX As Room = TryCast(MyRoom2, Room)
                                                    Dim MyLocationXPoint As LocationPoint = TryCast(MyRoom2.Location, LocationPoint)

                                                    Dim MyRoomCurrentXYZ As XYZ = New XYZ(MyLocationXPoint.Point.X, MyLocationXPoint.Point.Y, MyLocationXPoint.Point.Z)
                                                    ' A room matches only when its location point equals
                                                    ' the shifted point within Revit's tolerance; a
                                                    ' point elsewhere inside the room does not match. A
                                                    ' later match in a later document replaces an
                                                    ' earlier one.
                                                    If XYZ2CorrectionTranslation.IsAlmostEqualTo(MyRoomCurrentXYZ) Then
                                                        MyElementRoom = MyRoomX
                                                    End If

                                                Catch ex As Exception
                                                    ' A room without a location point leaves
                                                    ' MyLocationXPoint as Nothing. The exception from
                                                    ' reading its Point is caught here, and that room is
                                                    ' skipped.
                                                    Dim a As String = ""
                                                End Try

                                            Next

                                        End If

                                    Next
                                End If
                            End If
                        End If
                    End If
                    If MyElementRoom IsNot Nothing Then

                        ' The "Room: " prefix keeps room parameter names apart from the element's
                        ' own parameters with the same name. Duplicates are checked against the
                        ' prefixed form.
                        For Each MyParameter As Parameter In MyElementRoom.Parameters
                            If (MyParameter.Definition IsNot Nothing) Then
                                If ArrayOfProperties IsNot Nothing AndAlso Array.IndexOf(ArrayOfProperties, "Room: " & MyParameter.Definition.Name) > -1 Then
                                    Continue For
                                End If
                                ReDim Preserve ArrayOfProperties(PropertiesCount)
                                ArrayOfProperties(PropertiesCount) = "Room: " & MyParameter.Definition.Name
                                PropertiesCount = PropertiesCount + 1
                            End If
                        Next
                        ' Set only when a room was found, so room names come from the first
                        ' element that resolves to a room, and later elements are tried until one
                        ' does.
                        IncludesRoom = True
                    End If
                End If
                If IncludeSpace = False Then
                    ' Space names are gathered only from family instances. Other elements never
                    ' set IncludeSpace.
                    Dim ElementRoomParameter As FamilyInstance = TryCast(MyElement, FamilyInstance)
                    If ElementRoomParameter IsNot Nothing Then
                        Try
                            Dim ElementSpace As Space = ElementRoomParameter.Space
                            If ElementSpace Is Nothing Then
                                Dim MyDocumentRoom As Document = Me.MyDoc
                                Dim MyLocationPointRoom As LocationPoint = TryCast(MyElement.Location, LocationPoint)
                                Dim XYZRoom As XYZ

                                If MyLocationPointRoom Is Nothing Then
                                    Dim MyLocationCurveRoom As LocationCurve = TryCast(MyElement.Location, LocationCurve)
                                    If MyLocationCurveRoom Is Nothing Then
                                    Else
                                        XYZRoom = New XYZ(MyLocationCurveRoom.Curve.GetEndPoint(0).X, MyLocationCurveRoom.Curve.GetEndPoint(0).Y, MyLocationCurveRoom.Curve.GetEndPoint(0).Z)
                                    End If
                                Else
                                    XYZRoom = New XYZ(MyLocationPointRoom.Point.X, MyLocationPointRoom.Point.Y, MyLocationPointRoom.Point.Z)
                                End If
                                ' Falls back to a lookup by the same point rule as the room
                                ' search: the insertion point, or the start of the location curve.
                                If XYZRoom IsNot Nothing Then ElementSpace = GetSpaceFromXYZ(XYZRoom)
                            End If
                            If ElementSpace IsNot Nothing Then
                                For Each MyParameter As Parameter In ElementSpace.Parameters
                                    If (MyParameter.Definition IsNot Nothing) Then
                                        If ArrayOfProperties IsNot Nothing AndAlso Array.IndexOf(ArrayOfProperties, "Space: " & MyParameter.Definition.Name) > -1 Then
                                            Continue For
                                        End If
                                        ReDim Preserve ArrayOfProperties(PropertiesCount)
                                        ArrayOfProperties(PropertiesCount) = "Space: " & MyParameter.Definition.Name
                                        PropertiesCount = PropertiesCount + 1
                                    End If
                                Next
                                ' Space parameters are taken from one space only, the first one
                                ' found.
                                IncludeSpace = True
                            End If
                        Catch ex As Exception
                            ' Any exception in the space lookup is discarded with IncludeSpace
                            ' still False, so the next element gets another try.
                            Dim a As String = ""
                        End Try
                    End If
                End If
            End If

            ' The family string is recorded only after the room and space work. An element skipped
            ' at the top of the loop therefore never adds anything.
            ReDim Preserve ArrayOfTypes(TypeCount)
            ArrayOfTypes(TypeCount) = ElementTypeString
            TypeCount = TypeCount + 1

            ' Add All Parameters for the current Element
            For Each MyParameter As Parameter In MyElement.Parameters
                ' Parameters without a definition are ignored. Names are compared against
                ' everything collected so far, including the fixed names and labels. A parameter
                ' called "Category", for example, does not produce a second entry.
                If (MyParameter.Definition IsNot Nothing) Then
                    If ArrayOfProperties IsNot Nothing AndAlso Array.IndexOf(ArrayOfProperties, MyParameter.Definition.Name) > -1 Then
                        Continue For
                    End If
                    ReDim Preserve ArrayOfProperties(PropertiesCount)
                    ArrayOfProperties(PropertiesCount) = MyParameter.Definition.Name
                    PropertiesCount = PropertiesCount + 1

                End If
            Next
            ' Type parameters are added after instance parameters, with the same duplicate check.
            ' A Nothing iterator means no type parameters are added for this element.
            Dim SpecificTypeParameterIterator As ParameterSetIterator = MyGeneralTools.GetTypeParameterSetIterator(MyElement, MyDoc)
            If (SpecificTypeParameterIterator IsNot Nothing) Then
                While SpecificTypeParameterIterator.MoveNext
                    Dim SpecificTypeParameter As Parameter = CType(SpecificTypeParameterIterator.Current, Parameter)
                    If (SpecificTypeParameter.Definition IsNot Nothing) Then
                        If ArrayOfProperties IsNot Nothing AndAlso Array.IndexOf(ArrayOfProperties, SpecificTypeParameter.Definition.Name) > -1 Then
                            ' Continue While moves the iterator on, so a duplicate does not stall
                            ' the loop.
                            Continue While
                        End If
                        ReDim Preserve ArrayOfProperties(PropertiesCount)
                        ArrayOfProperties(PropertiesCount) = SpecificTypeParameter.Definition.Name
                        PropertiesCount = PropertiesCount + 1
                    End If
                End While
            End If
        Next
        ' Add Sheet Number if view is included
        If IncludesView = True And (Array.IndexOf(ArrayOfProperties, "Sheet Number") > -1) = False Then
            ' "Sheet Number" is appended once, after all parameters, if any view was seen and no
            ' parameter already supplied the name.
            ReDim Preserve ArrayOfProperties(PropertiesCount)
            ArrayOfProperties(PropertiesCount) = "Sheet Number"
            PropertiesCount = PropertiesCount + 1
        End If

        ' Add Owner View if ViewReference is included
        If IncludesViewReference = True And (Array.IndexOf(ArrayOfProperties, "OwnerView") > -1) = False Then
            ' "OwnerView" is added only when an element in the "View Reference" category was seen.
            ReDim Preserve ArrayOfProperties(PropertiesCount)
            ArrayOfProperties(PropertiesCount) = "OwnerView"
            PropertiesCount = PropertiesCount + 1
        End If
        ' The array is exactly PropertiesCount long and in insertion order: fixed names first,
        ' then names in the order elements were processed.
        Return ArrayOfProperties
    End Function
    ''' <summary>
    ''' Returns the first room containing or located at the point, searching the cached documents in
    ''' order. It returns Nothing when the point is Nothing or nothing matches. The cache must
    ''' already be filled by FillListOfDocumentsWithRooomSpaceLists.
    ''' </summary>
    Private Function GetRoomFromXYZ(ByVal CurrentXYZ As XYZ) As Element
        If CurrentXYZ Is Nothing Then Return Nothing
        Dim MyRoom As Room = Nothing
        For Each CurrentDocumentAndRoom As DocumentWithRooomSpaceLists In Me.ListofDocumentsWithRooomSpaceLists
            Dim RelevantDocument As Document = CurrentDocumentAndRoom.DocumentElement

            ' DocumentTransform is subtracted as a plain offset, moving host coordinates into the
            ' document's own. Example: point (10, 5, 0) with offset (2, 1, 0) is tested at (8, 4,
            ' 0).
            Dim CurrentDocumentTransformXYZ As XYZ = New XYZ(CurrentXYZ.X - (CurrentDocumentAndRoom.DocumentTransform.X),
                                                             CurrentXYZ.Y - (CurrentDocumentAndRoom.DocumentTransform.Y),
                                                             CurrentXYZ.Z - (CurrentDocumentAndRoom.DocumentTransform.Z))

            ' Every phase is tried with GetRoomAtPoint, and the first room found in any phase is
            ' returned at once.
            For Each MyPhase As Element In CurrentDocumentAndRoom.ListOfPhases
                MyRoom = RelevantDocument.GetRoomAtPoint(CurrentDocumentTransformXYZ, MyPhase)
                If MyRoom IsNot Nothing Then Return MyRoom
            Next
            If MyRoom Is Nothing Then
                ' Fallback for a point that no phase places inside a room: it accepts a room only
                ' when the point coincides with that room's location point.
                For Each MyCurrentRoom In CurrentDocumentAndRoom.ListOfRooms
                    Try
                        Dim MyRoomX As Room = TryCast(MyCurrentRoom, Room)
                        Dim MyLocationX As LocationPoint = TryCast(MyCurrentRoom.Location, LocationPoint)
                        ' Rooms without a location point are skipped, not compared.
                        If MyLocationX Is Nothing Then Continue For
                        Dim MyRoomCurrentXYZ As XYZ = New XYZ(MyLocationX.Point.X, MyLocationX.Point.Y, MyLocationX.Point.Z)
                        If CurrentDocumentTransformXYZ.IsAlmostEqualTo(MyRoomCurrentXYZ) Then
                            MyRoom = MyRoomX
                            Return MyRoom
                        End If
                    Catch ex As Exception
                        ' An exception while testing one room is discarded, and the search
                        ' continues with the next room and then the next document.
                        Dim a As String = ""
                    End Try
                Next
            End If
        Next

        ' Reached only when no document matched, so the result is Nothing.
        Return MyRoom
    End Function

End Class
