Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.ApplicationServices

Partial Public Class ElementTagger
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Elements whose existing tags have already been handled. CheckIfElementShouldBeTagged deletes
    ''' an element's old tags only while the element is absent from this list, and adds it in the
    ''' same step, so deletion happens at most once per element while the list lives. It must be
    ''' created before that method runs, or the first Contains call throws and the method returns
    ''' False.
    ''' </summary>
    Dim ListOfPurgedElements As List(Of Element)

    'determine the bounding box for a view
    Private Function GetBoundingBoxOfView(ByVal MyView As View, ByVal ListOfLevels As ElementSet) As BoundingBoxXYZ

        ' Plan views get their box from the view range plus either the crop box or the extent of
        ' visible elements. 3D views return their section box, and section views return their crop
        ' box mapped into model coordinates. Any other view type returns Nothing, which callers
        ' must handle. ListOfLevels is read only for plan views whose clip planes have no level,
        ' and must then hold at least one Level.
        Dim MyPlanView As ViewPlan = TryCast(MyView, ViewPlan)
        If MyPlanView Is Nothing Then
            Dim MyView3D As View3D = TryCast(MyView, View3D)
            If MyView3D Is Nothing = False Then
                Return MyView3D.GetSectionBox
            Else
                Dim MySectionView As ViewSection = TryCast(MyView, ViewSection)
                If MySectionView Is Nothing = False Then
                    Dim MyBoundingBox As BoundingBoxXYZ = MySectionView.CropBox
                    ' The crop box's Min and Max are in its own local coordinates, and OfPoint
                    ' maps both corners through its Transform into model coordinates before they
                    ' are stored back.
                    Dim FirstPoint As XYZ = MyBoundingBox.Transform.OfPoint(MyBoundingBox.Min)
                    Dim SecondPoint As XYZ = MyBoundingBox.Transform.OfPoint(MyBoundingBox.Max)
                    ' Only X decides the order, so Y or Z can still run from larger to smaller:
                    ' corners (10,5,0) and (2,8,3) become Min (2,8,3) and Max (10,5,0).
                    ' BoundingBoxesOverlap takes Math.Min and Math.Max per axis, so it accepts
                    ' such boxes.
                    If FirstPoint.X <= SecondPoint.X Then
                        MyBoundingBox.Min = FirstPoint
                        MyBoundingBox.Max = SecondPoint
                    Else
                        MyBoundingBox.Min = SecondPoint
                        MyBoundingBox.Max = FirstPoint
                    End If
                    Return MyBoundingBox
                Else
                    Return Nothing
                End If
            End If

        Else
            'determine the level associated with the bottom of the view
            Dim MyViewRange As PlanViewRange = MyPlanView.GetViewRange

            ' The bottom clip plane's level and its offset fix the lower Z limit of the box.
            Dim MyLevelId As ElementId = MyViewRange.GetLevelId(PlanViewPlane.BottomClipPlane)
            Dim MyOffset As Double = MyViewRange.GetOffset(PlanViewPlane.BottomClipPlane)
            Dim MyBottomLevel As Level = TryCast(MyDoc.GetElement(MyLevelId), Level)
            Dim AddHeight As Double = 0
            ' When the bottom plane has no level element, the lowest level in ListOfLevels is used
            ' instead, and AddHeight lowers the result by a further 20.
            If MyBottomLevel Is Nothing Then
                AddHeight = 1
                ' -1 marks that no level has been seen yet, so the first level always replaces it.
                ' Each entry of ListOfLevels is cast to Level, and a non-Level entry makes the
                ' elevation read throw.
                Dim ElevationOfLowestLevel As Double = -1
                For Each MyLevel As Element In ListOfLevels
                    Dim NewMyLevel As Level = TryCast(MyLevel, Level)
                    If ElevationOfLowestLevel = -1 Or NewMyLevel.ProjectElevation < ElevationOfLowestLevel Then
                        ElevationOfLowestLevel = NewMyLevel.ProjectElevation
                        MyBottomLevel = NewMyLevel
                    End If
                Next

            End If
            ' Example: a bottom level at elevation 10 with offset -1 gives 9. In the fallback case
            ' AddHeight is 1, giving 10 - 1 - 20 = -11, in the document's internal length units.
            Dim BottomElevation As Double = MyBottomLevel.ProjectElevation + MyOffset - (AddHeight * 20)

            'determine the level associated with the top of the view
            Dim MyTopLevelId As ElementId = MyViewRange.GetLevelId(PlanViewPlane.TopClipPlane)
            Dim MyTopOffset As Double = MyViewRange.GetOffset(PlanViewPlane.TopClipPlane)
            Dim MyTopLevel As Level = TryCast(MyDoc.GetElement(MyTopLevelId), Level)
            Dim AddHeight2 As Double = 0
            If MyTopLevel Is Nothing Then
                'the top level was not set
                'use an elevation over that of the highest level
                AddHeight2 = 1
                Dim ElevationOfHighestLevel As Double = -1
                For Each MyLevel As Element In ListOfLevels
                    Dim NewMyLevel As Level = TryCast(MyLevel, Level)
                    If ElevationOfHighestLevel = -1 Or NewMyLevel.ProjectElevation > ElevationOfHighestLevel Then
                        ElevationOfHighestLevel = NewMyLevel.ProjectElevation
                        MyTopLevel = NewMyLevel
                    End If
                Next
            End If
            ' This mirrors the bottom case but raises the fallback by 20. A highest level at 30
            ' with offset 2 and no top level gives 30 + 2 + 20 = 52.
            Dim TopElevation As Double = MyTopLevel.ProjectElevation + MyTopOffset + (AddHeight2 * 20)
            ' The offsets can put the top below the bottom. Swapping keeps BottomElevation the
            ' smaller, so bottom 15 and top 12 become 12 and 15, and the returned Min.Z never
            ' exceeds Max.Z.
            If TopElevation < BottomElevation Then
                Dim Temp As Double = TopElevation
                TopElevation = BottomElevation
                BottomElevation = Temp
            End If
            'Also determine the X and Y width of the view.  We need only the Z values from the plan view
            'get the crop box of the view itself
            If MyView.CropBoxActive = True Then
                ' With an active crop box the plan extent comes straight from it, so the element
                ' scan below is not needed.
                Dim MyBoundingBox As BoundingBoxXYZ = MyView.CropBox
                'we have the crop box data.  But then Z values are wrong.  They need to be set based upon the bounds of the view
                MyBoundingBox.Min = New XYZ(MyBoundingBox.Min.X, MyBoundingBox.Min.Y, BottomElevation)
                MyBoundingBox.Max = New XYZ(MyBoundingBox.Max.X, MyBoundingBox.Max.Y, TopElevation)
                Return MyBoundingBox
            Else
                'for now, set all of the X and Y values to large but finite values
                Dim MinX As Double = -100
                ' These defaults survive only if no visible element yields a usable box. After the
                ' margin below, X and Y then run from -110 to 310.
                Dim MaxX As Double = 300
                Dim MinY As Double = -100
                Dim MaxY As Double = 300

                ' The first usable element box replaces the defaults outright instead of being
                ' merged with them, so the defaults never widen the result.
                Dim FirstRun As Boolean = True
                Try

                    'determine the bounding box of the elements visible in the view
                    Dim MyCollector As New FilteredElementCollector(MyDoc, MyView.Id)
                    'in the following line, it is possible to provide no categories and you'll get all of the elements of all categories
                    Dim MyElems As IList(Of Element) = MyCollector.ToElements
                    For Each MyElem As Element In MyElems

                        ' Elements without a category are skipped and add nothing to the extent.
                        If MyElem.Category Is Nothing Then
                        Else
                            Dim bb As BoundingBoxXYZ = MyElem.BoundingBox(MyView)
                            ' Missing boxes, and boxes whose corners nearly coincide, are skipped
                            ' so that point-like elements do not stretch the extent.
                            If bb Is Nothing Then Continue For
                            If bb.Min.IsAlmostEqualTo(bb.Max) = True Then Continue For
                            If FirstRun = True Then
                                MinX = bb.Min.X
                                MaxX = bb.Max.X
                                MinY = bb.Min.Y
                                MaxY = bb.Max.Y
                                FirstRun = False
                            Else
                                If bb.Max.X > MaxX Then MaxX = bb.Max.X
                                If bb.Min.X < MinX Then MinX = bb.Min.X
                                If bb.Max.Y > MaxY Then MaxY = bb.Max.Y
                                If bb.Min.Y < MinY Then MinY = bb.Min.Y
                            End If
                        End If
                    Next
                Catch ex As Exception
                    ' An exception ends the scan. The extents gathered so far, or the defaults if
                    ' there are none, are still used.
                    Dim message As String = ""
                End Try
                'add a little bit on all sides
                MinX = MinX - 10
                MaxX = MaxX + 10
                MinY = MinY - 10
                MaxY = MaxY + 10

                ' Example: element extents of X 0 to 50 and Y 5 to 40 end as X -10 to 60 and Y -5
                ' to 50, with Z taken from the view range.
                Dim MyNewBoundingBox As New BoundingBoxXYZ
                MyNewBoundingBox.Min = New XYZ(MinX, MinY, BottomElevation)
                MyNewBoundingBox.Max = New XYZ(MaxX, MaxY, TopElevation)
                Return MyNewBoundingBox
            End If
        End If
    End Function

    'check if the two bounding boxes overlap
    Private Function BoundingBoxesOverlap(ByVal BoundingBoxA As BoundingBoxXYZ, ByVal BoundingBoxB As BoundingBoxXYZ) As Boolean
        'create A and B boxes having min values on all axes less than their respective max values
        'define A_Min_X as being the smaller value of A.Min_X and A.Max_X
        Dim A_Min_X As Double = Math.Min(BoundingBoxA.Min.X, BoundingBoxA.Max.X)
        ' Normalising every axis lets boxes whose Min and Max are swapped on some axis, such as
        ' those from the section branch of GetBoundingBoxOfView, be compared correctly.
        Dim A_Min_Y As Double = Math.Min(BoundingBoxA.Min.Y, BoundingBoxA.Max.Y)
        Dim A_Min_Z As Double = Math.Min(BoundingBoxA.Min.Z, BoundingBoxA.Max.Z)
        Dim A_Max_X As Double = Math.Max(BoundingBoxA.Min.X, BoundingBoxA.Max.X)
        Dim A_Max_Y As Double = Math.Max(BoundingBoxA.Min.Y, BoundingBoxA.Max.Y)
        Dim A_Max_Z As Double = Math.Max(BoundingBoxA.Min.Z, BoundingBoxA.Max.Z)

        ' B is normalised the same way, so the order of the arguments does not matter.
        Dim B_Min_X As Double = Math.Min(BoundingBoxB.Min.X, BoundingBoxB.Max.X)
        Dim B_Min_Y As Double = Math.Min(BoundingBoxB.Min.Y, BoundingBoxB.Max.Y)
        Dim B_Min_Z As Double = Math.Min(BoundingBoxB.Min.Z, BoundingBoxB.Max.Z)
        Dim B_Max_X As Double = Math.Max(BoundingBoxB.Min.X, BoundingBoxB.Max.X)
        Dim B_Max_Y As Double = Math.Max(BoundingBoxB.Min.Y, BoundingBoxB.Max.Y)
        Dim B_Max_Z As Double = Math.Max(BoundingBoxB.Min.Z, BoundingBoxB.Max.Z)

        'here's the logic to see if A Overlaps B in the X direction
        If (A_Min_X = B_Min_X And A_Max_X = B_Max_X) Or
       (A_Min_X > B_Min_X And A_Min_X < B_Max_X) Or
       (A_Max_X > B_Min_X And A_Max_X < B_Max_X) Or
       (B_Min_X > A_Min_X And B_Min_X < A_Max_X) Or
       (B_Max_X > A_Min_X And B_Max_X < A_Max_X) Then
            ' Each axis uses the same tests, which pass when both extents coincide or when an end
            ' of one box lies strictly inside the other. Y is tested only once X overlaps, and Z
            ' only once Y does. Because the comparisons are otherwise strict, boxes that only meet
            ' at a face, such as A from 0 to 10 and B from 10 to 20 on X, do not count as
            ' overlapping.
            If (A_Min_Y = B_Min_Y And A_Max_Y = B_Max_Y) Or
           (A_Min_Y > B_Min_Y And A_Min_Y < B_Max_Y) Or
           (A_Max_Y > B_Min_Y And A_Max_Y < B_Max_Y) Or
           (B_Min_Y > A_Min_Y And B_Min_Y < A_Max_Y) Or
           (B_Max_Y > A_Min_Y And B_Max_Y < A_Max_Y) Then
                'the projection of boxes A and B overlap on the X and Y axes.
                'check to see if they overlap on the Z axis
                If (A_Min_Z = B_Min_Z And A_Max_Z = B_Max_Z) Or
               (A_Min_Z > B_Min_Z And A_Min_Z < B_Max_Z) Or
               (A_Max_Z > B_Min_Z And A_Max_Z < B_Max_Z) Or
               (B_Min_Z > A_Min_Z And B_Min_Z < A_Max_Z) Or
               (B_Max_Z > A_Min_Z And B_Max_Z < A_Max_Z) Then
                    'they do overlap on Z
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Else
            ' Failing on any one axis is enough to return False.
            Return False
        End If
    End Function

    ''' <summary>
    ''' Looks up the loaded tag type named by CurrentTagCreationProperty.FamilyType among the family
    ''' symbols of its category, matching the text "[FamilyName]TypeName". For example, family Door
    ''' Tag with type Standard matches "[Door Tag]Standard". The first exact, case-sensitive match
    ''' is returned. Nothing is returned when the category cannot be resolved or no type matches.
    ''' </summary>
    Private Function GetTagIDFromLoadedTags(CurrentTagCreationProperty As TagCreationProperty) As ElementId
        'the called function GetCategoryFromString will not work on a tag category
        Dim MyTagCategory As Category = GetCategoryFromString(CurrentTagCreationProperty.Category)
        If MyTagCategory Is Nothing Then
            Return Nothing
        End If
        'create a filter set:
        Dim categoryFilter As New ElementCategoryFilter(MyTagCategory.Id)
        Dim typesFilter As New ElementClassFilter(GetType(FamilySymbol))

        'use an LogicalAndFilter to see if a tag is contained within it
        Dim logicAndFilter As New LogicalAndFilter(categoryFilter, typesFilter)

        ' create the collector against the project with the combined filter and find the results
        Dim collector As New FilteredElementCollector(MyDoc)
        ' Collects family symbols, which are types rather than placed instances, in the tag
        ' category across the whole document.
        Dim collection As ICollection(Of Element) = collector.WherePasses(logicAndFilter).ToElements
        Dim ListCount As Integer = 0
        For Each MyFamilySymbol As Element In collection
            Try
                Dim MyElementType As ElementType = TryCast(MyFamilySymbol, ElementType)
                If MyElementType Is Nothing = False Then
                    If CurrentTagCreationProperty.FamilyType = "[" + MyElementType.FamilyName + "]" + MyElementType.Name Then
                        Return MyFamilySymbol.Id
                    End If
                End If
            Catch ex As Exception
                ' An error on one symbol is reported, and the search continues with the next one.
                MsgBox("Error 2f:  " + ex.Message.ToString)
            End Try
        Next
        Return Nothing
    End Function


    ''' <summary>
    ''' Decides whether a new tag of type CurrentTagElementID should be placed on the element in its
    ''' view. In delete mode it also deletes the element's existing tags in that view when the
    ''' answer is yes. It first rejects mismatched tag and element categories, then scans the view's
    ''' tags according to the two checkboxes, then tests up to four parameter conditions with
    ''' PassCheck. MyDoc.Delete changes the model, so calls need an open transaction. Any exception
    ''' makes the result False.
    ''' </summary>
    Private Function CheckIfElementShouldBeTagged(CurrentElementViewPair As ElementViewPair, CurrentTagCreationProperty As TagCreationProperty, CurrentTagElementID As ElementId) As Boolean

        Dim MyGeneralTools As New GeneralTools
        Dim CurrentValue As String = ""
        Dim CurrentValue2 As String = ""
        Dim CurrentValue3 As String = ""
        Dim CurrentValue4 As String = ""


        ' Each flag holds the result of one condition stage, and AllParams1dAreMet is the final
        ' result returned at the end.
        Dim AllParams1aAreMet As Boolean = False
        Dim AllParams1bAreMet As Boolean = False
        Dim AllParams1cAreMet As Boolean = False
        Dim AllParams1dAreMet As Boolean = False

        Try
            'check if the proposed Tag ID is relevant to the element CurrentElementViewPair.Elem
            'This is determined according to the category of the current tag
            Dim MyTagElement As Element = MyDoc.GetElement(CurrentTagElementID)
            ' The tag type and the element must both exist and have categories. Otherwise no tag
            ' is placed.
            If MyTagElement Is Nothing = True Then
                Return False
            End If
            If MyTagElement.Category Is Nothing = True Then
                Return False
            End If
            Dim MyTagElementCategoryName As String = MyTagElement.Category.Name.ToString
            If CurrentElementViewPair.Elem.Category Is Nothing = True Then
                Return False
            End If

            Dim StringToCompare As String = CurrentElementViewPair.Elem.Category.Name.ToString

            ' The category-name comparison below relies on English names, so it runs only under
            ' the two English language settings. In any other language, every tag category is
            ' accepted for every element category.
            Dim CurrentLanguage As LanguageType = MyApp.Application.Language

            ' A tag type whose category id is -2005022 skips the name comparison and is accepted
            ' for any element category.
            If MyTagElement.Category.Id.Value <> -2005022 Then
                If CurrentLanguage = LanguageType.English_GB Or CurrentLanguage = LanguageType.English_USA Then
                    ' These pairs are accepted explicitly because the general rule below would
                    ' reject them. For example, "Duct Accessories" without its last letter is
                    ' "Duct Accessorie", which "Duct Accessory Tags" does not contain.
                    If StringToCompare = "Analytical Foundation Slabs" And MyTagElementCategoryName = "Analytical Slab Foundation Tags" Then
                    ElseIf StringToCompare = "Assemblies" And MyTagElementCategoryName = "Assembly Tags" Then
                    ElseIf StringToCompare = "Duct Accessories" And MyTagElementCategoryName = "Duct Accessory Tags" Then
                    ElseIf StringToCompare = "Pipe Accessories" And MyTagElementCategoryName = "Pipe Accessory Tags" Then
                    ElseIf StringToCompare = "Structural Trusses" And MyTagElementCategoryName = "Structural Truss Tags" Then
                    ElseIf StringToCompare = "HVAC Zones" And MyTagElementCategoryName = "Zone Tags" Then
                    Else
                        ' General rule: the tag category name must contain the element category
                        ' name minus its last character. "Doors" gives "Door", which is found in
                        ' "Door Tags", so it passes, while "Walls" against "Door Tags" returns
                        ' False. Names of one character or fewer skip the test.
                        If StringToCompare.Length > 1 And MyTagElementCategoryName.Length > 1 Then
                            If MyTagElementCategoryName.Contains(StringToCompare.Substring(0, StringToCompare.Length - 1)) = False Then
                                Return False
                            End If
                        End If
                    End If
                End If
            End If

            Dim TagAlreadyExistsForElement As Boolean = False
            Dim ListOfTagsToBeDeleted As New List(Of ElementId)

            ' Collects only tag instances visible in the element's own view, so tags in other
            ' views do not affect the decision.
            Dim MyCollector2 As FilteredElementCollector = New FilteredElementCollector(MyDoc, CurrentElementViewPair.View.Id).OfClass(GetType(IndependentTag))
            Dim MyElems As ICollection(Of Element) = MyCollector2.WhereElementIsNotElementType.ToElements
            For Each MyTag As IndependentTag In MyElems

                If MyTag Is Nothing = True Then Continue For

                ' Only the first tagged id of each tag is checked. A tag on an element in a linked
                ' model has the invalid local id -1, so the linked element's id is taken from
                ' GetTaggedElementIds instead.
                Dim MyTagSet As HashSet(Of ElementId) = MyTag.GetTaggedLocalElementIds
                If MyTagSet.Count > 0 Then
                    Dim ListOfID As New List(Of ElementId)
                    ListOfID.AddRange(MyTagSet)
                    Dim MyElemId As ElementId = ListOfID(0)
                    If MyElemId = New ElementId(-1) Then
                        Dim MyTagSet2 As HashSet(Of LinkElementId) = MyTag.GetTaggedElementIds
                        If MyTagSet2.Count > 0 Then
                            Dim ListOfID2 As New List(Of LinkElementId)
                            ListOfID2.AddRange(MyTagSet2)
                            Dim MyElemLinkElementId As LinkElementId = ListOfID2(0)
                            MyElemId = MyElemLinkElementId.LinkedElementId
                        End If
                    End If

                    ' When the element is already tagged, only-untagged mode rejects it at once,
                    ' and delete mode queues the tag for deletion. With neither box checked, only
                    ' an existing tag of the same type rejects it, so a tag of a different type
                    ' can still be placed.
                    If MyElemId = CurrentElementViewPair.Elem.Id Then
                        TagAlreadyExistsForElement = True
                        If CheckBoxOnlyUntagged.Checked = True Then
                            Return False
                        ElseIf CheckBoxDeleteExistingTags.Checked = True Then
                            ' A tag is queued once, even if it is met again.
                            If ListOfTagsToBeDeleted.Contains(MyTag.Id) = False Then
                                ListOfTagsToBeDeleted.Add(MyTag.Id)
                            End If
                        Else
                            If MyTag.GetTypeId = CurrentTagElementID Then
                                Return False
                            End If
                        End If
                    End If
                End If

            Next

            ' An element with nothing to delete is also recorded as handled. Deletion requires the
            ' element to be absent from the list, so tags found on it during a later call are not
            ' deleted.
            If ListOfTagsToBeDeleted.Count = 0 Then
                If ListOfPurgedElements.Contains(CurrentElementViewPair.Elem) = False Then
                    ListOfPurgedElements.Add(CurrentElementViewPair.Elem)
                End If
            End If


            ' With OnlyTagIf off, the conditions are skipped, and every element that got this far
            ' passes.
            If CurrentTagCreationProperty.OnlyTagIf = True Then

                ' An empty first parameter means no condition is set. Queued tags are deleted if
                ' the element is not yet in ListOfPurgedElements, and the element is accepted.
                If CurrentTagCreationProperty.Param1 = "" Then
                    If CheckBoxDeleteExistingTags.Checked = True Then
                        If ListOfTagsToBeDeleted.Count > 0 Then
                            If ListOfPurgedElements.Contains(CurrentElementViewPair.Elem) = False Then
                                ListOfPurgedElements.Add(CurrentElementViewPair.Elem)
                                MyDoc.Delete(ListOfTagsToBeDeleted)
                            End If
                        End If
                    End If
                    Return True
                Else
                    'get the parameter value of the given instance or type
                    CurrentValue = MyGeneralTools.GetParameterOrPropertyValue(CurrentElementViewPair.Elem, CurrentTagCreationProperty.Param1, MyDoc, "Either", MyDoc)
                    If CurrentValue Is Nothing = True Then
                        CurrentValue = ""
                    End If
                    If CurrentValue Is Nothing = False Then
                        AllParams1aAreMet = PassCheck(CurrentTagCreationProperty.Param1Operator, CurrentValue, CurrentTagCreationProperty.CompareValue1)
                    End If

                    '20220112 created simplification here
                    If CurrentTagCreationProperty.Param2 = "" Or AllParams1aAreMet = False Then
                        ' When Param2 is empty, Param1 decides alone. If Param1 fails and Param2
                        ' is set, AND mode returns False here, while OR mode falls through to test
                        ' Param2. If Param1 passes and Param2 is set, this block is skipped.
                        If AllParams1aAreMet = True Then
                            If CheckBoxDeleteExistingTags.Checked = True Then
                                If ListOfTagsToBeDeleted.Count > 0 Then
                                    If ListOfPurgedElements.Contains(CurrentElementViewPair.Elem) = False Then
                                        ListOfPurgedElements.Add(CurrentElementViewPair.Elem)
                                        MyDoc.Delete(ListOfTagsToBeDeleted)
                                    End If
                                End If
                            End If
                            Return AllParams1aAreMet
                        ElseIf CurrentTagCreationProperty.Param2 = "" And AllParams1aAreMet = False Then
                            Return AllParams1aAreMet
                        Else
                            If CurrentTagCreationProperty.UseORforParams = False Then
                                Return AllParams1aAreMet
                            End If
                        End If
                    End If

                    ' In OR mode, a passing Param1 makes the Param2 stage pass without reading
                    ' Param2. In AND mode, Param2 is read and must pass. Example: in OR mode, if
                    ' Param1 fails and Param2 passes, evaluation continues to Param3.
                    If AllParams1aAreMet = True And CurrentTagCreationProperty.UseORforParams = True Then AllParams1bAreMet = True

                    If AllParams1bAreMet = False Then
                        CurrentValue2 = MyGeneralTools.GetParameterOrPropertyValue(CurrentElementViewPair.Elem, CurrentTagCreationProperty.Param2, MyDoc, "Either", MyDoc)
                        If CurrentValue2 Is Nothing = True Then
                            CurrentValue2 = ""
                        End If
                        If CurrentValue2 Is Nothing = False Then
                            AllParams1bAreMet = PassCheck(CurrentTagCreationProperty.Param2Operator, CurrentValue2, CurrentTagCreationProperty.CompareValue2)
                        End If
                    End If

                    If AllParams1bAreMet = True Then
                        ' Param3 and Param4 are always combined with AND, whatever UseORforParams
                        ' says. An empty name counts as passed, and Param4 is still tested when
                        ' Param3 is empty.
                        If CurrentTagCreationProperty.Param3 = "" Then
                            AllParams1cAreMet = True
                        Else
                            CurrentValue3 = MyGeneralTools.GetParameterOrPropertyValue(CurrentElementViewPair.Elem, CurrentTagCreationProperty.Param3, MyDoc, "Either", MyDoc)
                            If CurrentValue3 Is Nothing = True Then
                                CurrentValue3 = ""
                            End If
                            If CurrentValue3 Is Nothing = False Then
                                AllParams1cAreMet = PassCheck(CurrentTagCreationProperty.Param3Operator, CurrentValue3, CurrentTagCreationProperty.CompareValue3)
                            End If
                        End If

                        If AllParams1cAreMet = True Then
                            If CurrentTagCreationProperty.Param4 = "" Then
                                AllParams1dAreMet = True
                            Else
                                CurrentValue4 = MyGeneralTools.GetParameterOrPropertyValue(CurrentElementViewPair.Elem, CurrentTagCreationProperty.Param4, MyDoc, "Either", MyDoc)
                                If CurrentValue4 Is Nothing = True Then
                                    CurrentValue4 = ""
                                End If
                                If CurrentValue4 Is Nothing = False Then
                                    AllParams1dAreMet = PassCheck(CurrentTagCreationProperty.Param4Operator, CurrentValue4, CurrentTagCreationProperty.CompareValue4)
                                End If
                            End If
                        End If
                    End If

                End If


            Else
                AllParams1dAreMet = True
            End If

            ' Existing tags are deleted only in delete mode, only when the element passes every
            ' condition, and only the first time the element is seen, because it is added to
            ' ListOfPurgedElements in the same step.
            If AllParams1dAreMet = True Then
                If CheckBoxDeleteExistingTags.Checked = True Then
                    If ListOfTagsToBeDeleted.Count > 0 Then
                        If ListOfPurgedElements.Contains(CurrentElementViewPair.Elem) = False Then
                            ListOfPurgedElements.Add(CurrentElementViewPair.Elem)
                            MyDoc.Delete(ListOfTagsToBeDeleted)
                        End If
                    End If
                End If
            End If

            Return AllParams1dAreMet

        Catch ex As Exception
            ' Any exception ends the check with False, so the element gets no new tag. One example
            ' is a non-numeric value in a numeric comparison in PassCheck.
            Dim message As String = ""
            Return False
        End Try


    End Function

    ''' <summary>
    ''' Compares an element's parameter value with a condition value according to the operator name,
    ''' and serves all four conditions. Text operators ignore
    ''' case by lowering both sides. Ordering operators compare as numbers when the condition value
    ''' parses as a Decimal, converting both sides with CDbl and treating an empty value as 0.
    ''' Otherwise they fall back to Visual Basic string comparison of the raw texts. Any
    ''' unrecognised operator is treated as "equals".
    ''' </summary>
    Private Function PassCheck(CompareOperator As String, ValueToCheck As String, CompareValue As String) As Boolean

        Dim ConditionIsMet As Boolean = False
        If CompareOperator = "contains" Then
            ' An empty condition value is contained in, begins and ends every text. So "contains",
            ' "begins with" and "ends with" then always pass, and their negations always fail.
            If ValueToCheck.ToLower.Contains(CompareValue.ToLower) Then
                ConditionIsMet = True
            End If
        ElseIf CompareOperator = "begins with" Then
            If ValueToCheck.ToLower.StartsWith(CompareValue.ToLower) Then
                ConditionIsMet = True
            End If
        ElseIf CompareOperator = "does not begin with" Then
            If ValueToCheck.ToLower.StartsWith(CompareValue.ToLower) Then
            Else
                ConditionIsMet = True
            End If
        ElseIf CompareOperator = "ends with" Then
            If ValueToCheck.ToLower.EndsWith(CompareValue.ToLower) Then
                ConditionIsMet = True
            End If
        ElseIf CompareOperator = "does not end with" Then
            If ValueToCheck.ToLower.EndsWith(CompareValue.ToLower) Then
            Else
                ConditionIsMet = True
            End If
        ElseIf CompareOperator = "is greater than" Then
            Dim NewNum As Decimal
            Dim ContainsNumber As Boolean = Decimal.TryParse(CompareValue, NewNum)
            If ContainsNumber = True Then
                ' "is greater than" with value "12" and condition "5" passes here, though as text
                ' "12" sorts before "5". A value that is not a number, such as "abc", makes CDbl
                ' throw, and the caller then returns False.
                If ValueToCheck = "" Then ValueToCheck = "0"
                If CDbl(ValueToCheck) > CDbl(CompareValue) Then
                    ConditionIsMet = True
                End If
            Else
                ' Without a numeric condition value, the raw texts are compared with no lowering,
                ' unlike in the text operators above.
                If ValueToCheck > CompareValue Then
                    ConditionIsMet = True
                End If
            End If
        ElseIf CompareOperator = "is greater than or equal to" Then
            Dim NewNum As Decimal
            Dim ContainsNumber As Boolean = Decimal.TryParse(CompareValue, NewNum)
            If ContainsNumber = True Then
                If ValueToCheck = "" Then ValueToCheck = "0"
                If CDbl(ValueToCheck) >= CDbl(CompareValue) Then
                    ConditionIsMet = True
                End If
            Else
                If ValueToCheck >= CompareValue Then
                    ConditionIsMet = True
                End If
            End If
        ElseIf CompareOperator = "is less than" Then
            Dim NewNum As Decimal
            Dim ContainsNumber As Boolean = Decimal.TryParse(CompareValue, NewNum)
            If ContainsNumber = True Then
                If ValueToCheck = "" Then ValueToCheck = "0"
                If CDbl(ValueToCheck) < CDbl(CompareValue) Then
                    ConditionIsMet = True
                End If
            Else
                If ValueToCheck < CompareValue Then
                    ConditionIsMet = True
                End If
            End If
        ElseIf CompareOperator = "is less than or equal to" Then
            Dim NewNum As Decimal
            Dim ContainsNumber As Boolean = Decimal.TryParse(CompareValue, NewNum)
            If ContainsNumber = True Then
                If ValueToCheck = "" Then ValueToCheck = "0"
                If CDbl(ValueToCheck) <= CDbl(CompareValue) Then
                    ConditionIsMet = True
                End If
            Else
                If ValueToCheck <= CompareValue Then
                    ConditionIsMet = True
                End If
            End If
        ElseIf CompareOperator = "does not equal" Then
            ' The default "equals" check below trims both sides, so " ABC " equals "abc". This
            ' test does not trim, so "abc " and "abc" count as different here.
            If ValueToCheck.ToLower <> CompareValue.ToLower Then
                ConditionIsMet = True
            End If
        ElseIf CompareOperator = "does not contain" Then
            If ValueToCheck.ToLower.Contains(CompareValue.ToLower) Then
            Else
                ConditionIsMet = True
            End If
        Else
            'by default now assume that the operator is "equals"
            If ValueToCheck.ToLower.Trim = CompareValue.ToLower.Trim Then
                ConditionIsMet = True
            End If
        End If
        Return ConditionIsMet

    End Function

End Class
