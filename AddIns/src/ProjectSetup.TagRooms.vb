Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB.Analysis
Imports Autodesk.Revit.ApplicationServices.Application
Imports Autodesk.Revit.UI.Events
Imports System.IO
Imports System.Collections.ObjectModel
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Mechanical
Imports System.Text.RegularExpressions
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports Autodesk.Revit.DB.Structure
Imports System.Net.Requests
Imports System.DirectoryServices.AccountManagement
Imports Microsoft.Office.Interop
Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Gathers tag types and options from a dialog, resolves the chosen tag type, then tags rooms
    ''' or spaces in each selected view inside one transaction, per chosen source document, with
    ''' optional purging of existing or orphaned tags first.
    ''' </summary>
    Private Sub ManageViewsTagRoomsButton_Click(sender As Object, e As EventArgs) Handles ManageViewsTagRoomsButton.Click
        'Get a list of families from a selected category
        Dim mySpaceTagList As New List(Of String)
        ' Each entry comes back formatted as "Family: Type", which the split further down depends
        ' on.
        mySpaceTagList = GetFamilyTypeListFromCategory(BuiltInCategory.OST_MEPSpaceTags, MyDoc)

        Dim myRoomTagList As New List(Of String)
        myRoomTagList = GetFamilyTypeListFromCategory(BuiltInCategory.OST_RoomTags, MyDoc)

        Using ManageData As New RoomTagOptions
        ManageData.RoomTagTypeComboBox.Items.Clear()
        ManageData.RoomTagTypeComboBox.Items.AddRange(myRoomTagList.ToArray)
        ManageData.SpaceTagTypeComboBox.Items.Clear()
        ManageData.SpaceTagTypeComboBox.Items.AddRange(mySpaceTagList.ToArray)
        ManageData.ListBox_Links.Items.Clear()
        For Each mylink As String In LinkedModelComboBox.Items
            ManageData.ListBox_Links.Items.Add(mylink)
        Next
        ' Preselects the link whose name matches the main form's combo text; if none matches,
        ' nothing is selected.
        ManageData.ListBox_Links.SelectedItem = LinkedModelComboBox.Text
        If mySpaceTagList.Count > 0 Then
            ManageData.SpaceTagTypeComboBox.Text = mySpaceTagList.Item(0)
        End If
        If myRoomTagList.Count > 0 Then
            ManageData.RoomTagTypeComboBox.Text = myRoomTagList.Item(0)
        Else
            ' The dialog still opens after this warning, so the user can cancel or switch to space
            ' tagging.
            MsgBox("There are no room tags loaded in this project.  Please load a room tag before continuing.",, "No Room Tags Loaded")
        End If

        ManageData.ShowDialog()

        ' StatusCancel is read from the dialog after it closes; a cancelled dialog leaves the
        ' model untouched because no transaction has started yet.
        If ManageData.StatusCancel = True Then Exit Sub
        ' Room and linked-room modes need a room tag type, so an empty room tag choice stops here;
        ' space mode needs a space tag type in the same way.
        If (ManageData.TagHostSpacesRadioButton.Checked = False And ManageData.RoomTagTypeComboBox.Text = "") Or (ManageData.TagHostSpacesRadioButton.Checked = True And ManageData.SpaceTagTypeComboBox.Text = "") Then
            MsgBox("Please select a tag type.",, "No Tag Type Selected")
            Exit Sub
        End If
        Dim delimiter() As String = {": "}
        Dim TagFamilyTypeString() As String
        If ManageData.TagHostSpacesRadioButton.Checked = True Then
            ' Splitting "Room Tag: Standard" on ": " gives family "Room Tag" and type "Standard";
            ' both parts are used to find the matching FamilySymbol.
            TagFamilyTypeString = ManageData.SpaceTagTypeComboBox.Text.Split(delimiter, StringSplitOptions.None)
        Else
            TagFamilyTypeString = ManageData.RoomTagTypeComboBox.Text.Split(delimiter, StringSplitOptions.None)
        End If

        Dim TagFamilyString As String = TagFamilyTypeString(0)
        Dim TagTypeString As String = If(TagFamilyTypeString.Length > 1, TagFamilyTypeString(1).Trim, "")

        Dim collector As FilteredElementCollector
        If ManageData.TagHostSpacesRadioButton.Checked = True Then
            collector = New FilteredElementCollector(MyDoc).OfCategory(BuiltInCategory.OST_MEPSpaceTags)
        Else
            collector = New FilteredElementCollector(MyDoc).OfCategory(BuiltInCategory.OST_RoomTags)
        End If

        Dim iteratorByClass As ElementClassFilter
        ' Restricting the tag category to FamilySymbol leaves only loadable tag types, whose
        ' Family.Name can be compared.
        iteratorByClass = New ElementClassFilter(GetType(FamilySymbol))

        Dim collection As ICollection(Of Element)
        collection = collector.WherePasses(iteratorByClass).ToElements()

        Dim myTagTypeElement As Element = Nothing
        ' The first symbol of the chosen family is kept as a fallback, and an exact
        ' family-and-type match replaces it and ends the search; with types A then B and B chosen,
        ' A is held first and B then wins. If no family matches, the value stays Nothing and new
        ' tags keep their default type.
        For Each myElement As Element In collection
            Try
                Dim tempFamilySymbol As FamilySymbol = TryCast(myElement, FamilySymbol)
                Dim Temp_familyName As String = tempFamilySymbol.Family.Name
                If Temp_familyName = TagFamilyString And myTagTypeElement Is Nothing Then
                    myTagTypeElement = myElement
                End If
                If Temp_familyName = TagFamilyString And myElement.Name = TagTypeString Then
                    myTagTypeElement = myElement
                    Exit For
                End If
            Catch ex As Exception
                ' Any exception here is shown as "Error 4" and the search goes on with the next
                ' symbol.
                MsgBox("Error 4:  " & ex.Message.ToString)
            End Try
        Next

        ' One transaction covers every link and every view, so all deletions and new tags are
        ' committed together at the end of the handler.
        Dim myTransaction As New Transaction(MyDoc, "Room/Space Tagger")
        myTransaction.Start()

        Dim TagsTagged As Integer = 0
        Try
            Dim Temp_List As New List(Of ElementId)
            Dim Purged_List As New List(Of ElementId)

            Temp_List.Clear()
            ' For host rooms or host spaces the link selection is replaced with a single
            ' "CurrentDocument" entry, so the loop below runs exactly once for the host model.
            If ManageData.TagHostRoomsRadioButton.Checked = True Or ManageData.TagHostSpacesRadioButton.Checked = True Then
                ManageData.ListBox_Links.SelectedItems.Clear()
                ManageData.ListBox_Links.Items.Add("CurrentDocument")
                ManageData.ListBox_Links.SelectedItem = "CurrentDocument"
            End If
            ' Each selected name is resolved to a document, and that document supplies the rooms
            ' to tag when linked rooms are chosen.
            For Each LinkDocName As String In ManageData.ListBox_Links.SelectedItems
                Dim LinkDoc As Document = GetDocumentFromDocumentName(LinkDocName)


                Dim linkcollectorTemp As New FilteredElementCollector(MyDoc)
                ' All link instances in the host are scanned to find the one whose document
                ' matches LinkDoc; that instance's id is needed to build linked room tag
                ' references and to match existing linked tags.
                Dim myRevitLinkInstances As IList(Of Element) = linkcollectorTemp.OfCategory(BuiltInCategory.OST_RvtLinks).OfClass(GetType(RevitLinkInstance)).ToElements()

                Dim MyLinkInstance As RevitLinkInstance = Nothing
                For Each myREV As Element In myRevitLinkInstances
                    Try
                        Dim tempLinkInstance As RevitLinkInstance = TryCast(myREV, RevitLinkInstance)

                        If Not tempLinkInstance Is Nothing Then
                            Dim LinkDocument As Document = tempLinkInstance.GetLinkDocument()
                            If LinkDocument IsNot Nothing Then
                                Try
                                    ' Documents match when they are the same document or, when
                                    ' workshared, have the same worksharing central GUID; if reading
                                    ' it throws, the titles are compared instead.
                                    If LinkDocument.Equals(LinkDoc) OrElse (LinkDoc.IsWorkshared AndAlso LinkDocument.WorksharingCentralGUID = LinkDoc.WorksharingCentralGUID) Then
                                        MyLinkInstance = tempLinkInstance
                                        Exit For
                                    End If
                                Catch ex As Exception
                                    If LinkDocument.Title = LinkDoc.Title Then
                                        MyLinkInstance = tempLinkInstance
                                        Exit For
                                    End If
                                End Try
                            End If
                        End If
                    Catch ex As Exception

                    End Try
                Next

                ' A linked model with no link instance in the host cannot be tagged.
                If ManageData.TagLinkedRoomsRadioButton.Checked = True And MyLinkInstance Is Nothing Then
                    Continue For
                End If
                ' The link transform gives the rotation angle and origin, and the XYZ is added to
                ' each location as an offset before rotating, so tag points land in host
                ' coordinates.
                Dim RoomLinkTransform As Transform = GetLinkTransform(LinkDoc)
                Dim RoomLinkXYZ As XYZ = GetLinkTransformXYZ(LinkDoc)

                Dim myColl As FilteredElementCollector
                ' Host modes read rooms or spaces from the host model itself; linked mode reads
                ' rooms from the linked document.
                If ManageData.TagHostRoomsRadioButton.Checked = True Or ManageData.TagHostSpacesRadioButton.Checked = True Then
                    myColl = New FilteredElementCollector(MyDoc)
                Else
                    myColl = New FilteredElementCollector(LinkDoc)
                End If

                Dim myElements As ICollection(Of Element)
                If ManageData.TagHostSpacesRadioButton.Checked = True Then
                    Dim ElementFilter As New ElementCategoryFilter(BuiltInCategory.OST_MEPSpaces)
                    myElements = myColl.WherePasses(ElementFilter).ToElements
                Else
                    Dim ElementFilter As New ElementCategoryFilter(BuiltInCategory.OST_Rooms)
                    myElements = myColl.WherePasses(ElementFilter).ToElements
                End If

                Dim myViewIds As New List(Of ElementId)

                ' Several cells in one row give the same view id, so each id is added only once;
                ' with three cells of one row selected, one view is tagged. Rows whose first cell
                ' is empty are skipped.
                For Each dgvc As DataGridViewCell In ManageViewsDataGridView.SelectedCells
                    Dim selectCellValue As String = ""

                    selectCellValue = CStr(ManageViewsDataGridView.Rows(dgvc.RowIndex).Cells(0).EditedFormattedValue)
                    If selectCellValue = "" Then
                        Continue For
                    End If
                    Dim MyElementId As New ElementId(CInt(selectCellValue))
                    If myViewIds.Contains(MyElementId) = False Then
                        myViewIds.Add(MyElementId)
                    End If
                Next

                ProgressBottomLabel.Text = "Tagging Elements.."
                ' The maximum equals the number of unique view ids, and the value rises once per
                ' id even for skipped views, so the bar ends full.
                ProgressBarBottom.Maximum = myViewIds.Count
                ProgressBarBottom.Value = 0
                ProgressBottomLabel.Visible = True
                ProgressBarBottom.Visible = True
                ProgressBottomLabel.Refresh()


                For Each myID As ElementId In myViewIds
                    ProgressBarBottom.Value += 1
                    ProgressBarBottom.Refresh()
                    ' Lets the form repaint the progress bar while the long loop holds the UI
                    ' thread.
                    System.Windows.Forms.Application.DoEvents()

                    ' An id that does not resolve to a View leaves tempView as Nothing, and that
                    ' view is skipped.
                    Dim tempView As View = CType(MyDoc.GetElement(myID), View)

                    If tempView Is Nothing Then
                        Continue For
                    End If
                    ' Views of any type not listed here, such as floor, ceiling and area plans,
                    ' sections and elevations, go on to tagging.
                    If tempView.ViewType = ViewType.Walkthrough Or
                            tempView.ViewType = ViewType.Undefined Or
                            tempView.ViewType = ViewType.ThreeD Or
                            tempView.ViewType = ViewType.SystemBrowser Or
                            tempView.ViewType = ViewType.Schedule Or
                            tempView.ViewType = ViewType.Report Or
                            tempView.ViewType = ViewType.Rendering Or
                            tempView.ViewType = ViewType.ProjectBrowser Or
                            tempView.ViewType = ViewType.Report Or
                            tempView.ViewType = ViewType.PanelSchedule Or
                            tempView.ViewType = ViewType.LoadsReport Or
                            tempView.ViewType = ViewType.Legend Or
                            tempView.ViewType = ViewType.Internal Or
                            tempView.ViewType = ViewType.DrawingSheet Or
                            tempView.ViewType = ViewType.DraftingView Or
                            tempView.ViewType = ViewType.Detail Or
                            tempView.ViewType = ViewType.CostReport Or
                            tempView.ViewType = ViewType.ColumnSchedule Then
                        Continue For
                    End If

                    ' A collector scoped to the view returns only elements visible in that view,
                    ' so only tags shown in this view are purged or checked.
                    Dim myViewCollector As New FilteredElementCollector(MyDoc, tempView.Id)
                    Dim myTagElements As IList(Of Element)
                    If ManageData.TagHostSpacesRadioButton.Checked = True Then
                        myTagElements = myViewCollector.OfCategory(BuiltInCategory.OST_MEPSpaceTags).ToElements()
                    Else
                        myTagElements = myViewCollector.OfCategory(BuiltInCategory.OST_RoomTags).ToElements()
                    End If

                    ' Purge Existing Tags if selected

                    If ManageData.PurgeExistingCheckBox.Checked = True Then
                        If Purged_List.Contains(tempView.Id) = False Then
                            If ManageData.TagHostSpacesRadioButton.Checked = True Then
                                ' Every visible tag of the active kind is deleted; the For Each
                                ' casts each element to SpaceTag or RoomTag to match the category
                                ' collected.
                                For Each myRoomTag As SpaceTag In myTagElements
                                    MyDoc.Delete(myRoomTag.Id)
                                Next
                            Else
                                For Each myTag As RoomTag In myTagElements
                                    MyDoc.Delete(myTag.Id)
                                Next
                            End If
                            Purged_List.Add(tempView.Id)
                        End If
                        ' After deleting, the tag list is read again so the later steps do not
                        ' reach deleted tags.
                        If ManageData.TagHostSpacesRadioButton.Checked = True Then
                            myTagElements = myViewCollector.OfCategory(BuiltInCategory.OST_MEPSpaceTags).ToElements()
                        Else
                            myTagElements = myViewCollector.OfCategory(BuiltInCategory.OST_RoomTags).ToElements()
                        End If
                    End If
                    Temp_List.Clear()

                    ' Remove Orphaned Tags if selected
                    If ManageData.RemoveOrphanedTagsCheckBox.Checked = True Then
                        If Temp_List.Contains(tempView.Id) = False Then
                            If ManageData.TagHostSpacesRadioButton.Checked = True Then
                                For Each myRoomTag As SpaceTag In myTagElements
                                    If myRoomTag.IsOrphaned = True Then
                                        MyDoc.Delete(myRoomTag.Id)
                                    End If
                                Next
                            Else
                                For Each myTag As RoomTag In myTagElements
                                    ' Room tags are removed when orphaned or placed outside their
                                    ' room; space tags are removed only when orphaned.
                                    If myTag.IsOrphaned = True Or myTag.IsInRoom = False Then
                                        MyDoc.Delete(myTag.Id)
                                    End If
                                Next
                            End If
                            Temp_List.Add(tempView.Id)
                        End If
                        If ManageData.TagHostSpacesRadioButton.Checked = True Then
                            ' Read again after the orphan pass for the same reason as after the
                            ' purge.
                            myTagElements = myViewCollector.OfCategory(BuiltInCategory.OST_MEPSpaceTags).ToElements()
                        Else
                            myTagElements = myViewCollector.OfCategory(BuiltInCategory.OST_RoomTags).ToElements()
                        End If
                    End If

                    Dim myRoomTagElements As New List(Of RoomTag)
                    myRoomTagElements.Clear()
                    Dim mySpaceTagElements As New List(Of SpaceTag)
                    mySpaceTagElements.Clear()

                    For Each myHostElement As Element In myElements
                        Dim found As Boolean = False
                        ' When unchecked, found stays False and every room or space gets a new tag
                        ' in this view, even if it already has one.
                        If ManageData.TagAllNotTaggedCheckBox.Checked = True Then
                            'Look for existing tag related to this host element
                            ' If tag found go to next spacetag
                            If ManageData.TagHostSpacesRadioButton.Checked = True Then
                                For Each myRoomTag As SpaceTag In myTagElements
                                    If myRoomTag Is Nothing Then Continue For

                                    If myRoomTag.Space Is Nothing Then
                                        Continue For
                                    Else
                                        ' A host space counts as tagged when any visible space tag
                                        ' points to it; tags with no space are ignored.
                                        If myRoomTag.Space.Id = myHostElement.Id Then
                                            found = True
                                            Exit For
                                        End If
                                    End If
                                Next
                            ElseIf ManageData.TagHostRoomsRadioButton.Checked = True Then
                                For Each myRoomTag As RoomTag In myTagElements
                                    If myRoomTag Is Nothing Then Continue For

                                    If myRoomTag.Room Is Nothing Then
                                        Continue For
                                    Else
                                        If myRoomTag.Room.Id = myHostElement.Id Then
                                            found = True
                                            Exit For
                                        End If
                                    End If
                                Next
                            ElseIf ManageData.TagLinkedRoomsRadioButton.Checked = True Then
                                ' A linked room counts as tagged only if the tag uses the same
                                ' link instance and the same linked room id and sits inside the
                                ' room; a matching tag outside its room ends the search with found
                                ' False, so a new tag is placed.
                                For Each myRoomTag As RoomTag In myTagElements
                                    If myRoomTag Is Nothing Then Continue For

                                    'get room property
                                    Dim myRoomTagRoomIdProperty As LinkElementId = myRoomTag.TaggedRoomId
                                    If myRoomTagRoomIdProperty Is Nothing Then
                                        Continue For
                                    End If
                                    'Check link instance
                                    If MyLinkInstance IsNot Nothing Then
                                        If myRoomTagRoomIdProperty.LinkInstanceId = MyLinkInstance.Id Then
                                            'Then check for linked room element id match with host element id
                                            If myRoomTagRoomIdProperty.LinkedElementId = myHostElement.Id Then
                                                'Lastly check for a Room Tag in Room status
                                                If myRoomTag.IsInRoom = True Then
                                                    found = True
                                                End If
                                                Exit For
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        End If

                        If found = False Then
                            If ManageData.TagHostSpacesRadioButton.Checked = True Then

                                Dim myMEPSpace As Space = TryCast(myHostElement, Space)

                                ' Spaces whose location is not a point are skipped and get no tag.
                                Dim myMEPLocationPoint As LocationPoint = TryCast(myMEPSpace.Location, LocationPoint)
                                If myMEPLocationPoint Is Nothing Then
                                    Continue For
                                End If

                                ' The angle is the direction of the transform's X basis in plan;
                                ' for BasisX (0,1,0) Atan2(1,0) gives 90 degrees.
                                Dim ViewTaggrotationAngle As Double = Math.Atan2(RoomLinkTransform.BasisX.Y, RoomLinkTransform.BasisX.X)

                                Dim ViewTagOrigin As XYZ = RoomLinkTransform.Origin

                                Dim myViewTagTransform As Transform = Transform.CreateRotationAtPoint(XYZ.BasisZ, ViewTaggrotationAngle, ViewTagOrigin)

                                ' The offset is added and Z set to 0, then the point is turned
                                ' about the link origin; a point (10,0) with zero offset turned 90
                                ' degrees about (0,0,0) becomes (0,10).
                                Dim myMEPSpaceLocationXYZ As New XYZ(myMEPLocationPoint.Point.X + RoomLinkXYZ.X, myMEPLocationPoint.Point.Y + RoomLinkXYZ.Y, 0)
                                myMEPSpaceLocationXYZ = myViewTagTransform.OfPoint(myMEPSpaceLocationXYZ)

                                Dim myMEPUv_XY As New UV(myMEPSpaceLocationXYZ.X, myMEPSpaceLocationXYZ.Y)

                                Dim MEPSpaceTag As SpaceTag
                                Try
                                    ' If creation throws, this space is skipped and no tag is
                                    ' recorded for it.
                                    MEPSpaceTag = MyDoc.Create.NewSpaceTag(myMEPSpace, myMEPUv_XY, tempView)
                                Catch ex As Exception
                                    Continue For
                                End Try

                                ' if tagging with Rooms or Spaces we can change the type and just pass this.
                                If myTagTypeElement IsNot Nothing Then
                                    ' Tags are created with a default type and then switched to
                                    ' the resolved tag type when one was found.
                                    MEPSpaceTag.ChangeTypeId(myTagTypeElement.Id)
                                End If

                                ' Recorded so the check after the loop can remove new tags that
                                ' the view does not show.
                                mySpaceTagElements.Add(MEPSpaceTag)

                            Else

                                Dim myRoomElement As Room = TryCast(myHostElement, Room)

                                ' Rooms without a point location are skipped, as for spaces.
                                Dim myRoomLocationPoint As LocationPoint = TryCast(myRoomElement.Location, LocationPoint)

                                If myRoomLocationPoint Is Nothing Then
                                    Continue For
                                End If
                                Dim ViewTaggrotationAngle As Double = Math.Atan2(RoomLinkTransform.BasisX.Y, RoomLinkTransform.BasisX.X)

                                Dim ViewTagOrigin As XYZ = RoomLinkTransform.Origin

                                Dim myViewTagTransform As Transform = Transform.CreateRotationAtPoint(XYZ.BasisZ, ViewTaggrotationAngle, ViewTagOrigin)

                                ' Same offset, zero Z and rotation about the link origin as for
                                ' spaces, so room tags are placed by the same rule.
                                Dim myRoomLocationXYZ As New XYZ(myRoomLocationPoint.Point.X + RoomLinkXYZ.X, myRoomLocationPoint.Point.Y + RoomLinkXYZ.Y, 0)
                                myRoomLocationXYZ = myViewTagTransform.OfPoint(myRoomLocationXYZ)

                                Dim myRoomUV_XY As New UV(myRoomLocationXYZ.X, myRoomLocationXYZ.Y)

                                Dim RoomLinkElementID As LinkElementId
                                ' A host room is referenced by its own id; a linked room is
                                ' referenced by the link instance id plus its id inside the linked
                                ' document.
                                If ManageData.TagHostRoomsRadioButton.Checked = True Then
                                    RoomLinkElementID = New LinkElementId(myRoomElement.Id)
                                Else
                                    RoomLinkElementID = New LinkElementId(MyLinkInstance.Id, myRoomElement.Id)
                                End If
                                Dim myElementIdID As ElementId = RoomLinkElementID.LinkedElementId
                                Dim myHostElementId As ElementId = RoomLinkElementID.HostElementId

                                Dim RoomTag As RoomTag
                                Try
                                    ' A failed room tag creation skips this room without ending
                                    ' the loop over rooms.
                                    RoomTag = MyDoc.Create.NewRoomTag(RoomLinkElementID, myRoomUV_XY, tempView.Id)
                                Catch ex As Exception
                                    Continue For
                                End Try

                                ' if tagging with Rooms or Spaces we can change the type and just pass this.
                                If myTagTypeElement IsNot Nothing Then
                                    RoomTag.ChangeTypeId(myTagTypeElement.Id)
                                End If

                                myRoomTagElements.Add(RoomTag)
                            End If

                        End If
                    Next

                    ' The view is collected again after tagging; any newly created tag that this
                    ' view-scoped collector does not return is deleted, so only tags the view
                    ' shows are kept.
                    Dim tempColllector As New FilteredElementCollector(MyDoc, tempView.Id)
                    Dim mylist As New List(Of Element)

                    mylist.Clear()
                    If ManageData.TagHostSpacesRadioButton.Checked = True Then

                        Dim tempElementIdList As IList(Of ElementId) = tempColllector.OfCategory(BuiltInCategory.OST_MEPSpaceTags).ToElementIds()
                        For Each myMEPSpaceTag As SpaceTag In mySpaceTagElements
                            If tempElementIdList.Contains(myMEPSpaceTag.Id) = False Then
                                mylist.Add(myMEPSpaceTag) ' since no batch delete am deleting after the fact.
                            End If
                        Next
                    Else
                        Dim tempElementIdList As IList(Of ElementId) = tempColllector.OfCategory(BuiltInCategory.OST_RoomTags).ToElementIds()
                        For Each myRoomTag As RoomTag In myRoomTagElements
                            If tempElementIdList.Contains(myRoomTag.Id) = False Then
                                mylist.Add(myRoomTag) ' since no batch delete am deleting after the fact.
                            End If
                        Next
                    End If
                    For Each remove As Element In mylist
                        MyDoc.Delete(remove.Id)
                    Next

                Next
            Next

        Catch ex As Exception
            ' Any error ends the tagging loops and is reported, but the code after it still runs,
            ' so work done before the error is committed.
            MsgBox("Error: " & ex.Message)
        End Try

        ' The progress display is reset and hidden whether tagging finished or stopped on an
        ' error.
        ProgressBottomLabel.Text = "Idle..."
        ProgressBarBottom.Value = 0
        ProgressBottomLabel.Visible = False
        ProgressBarBottom.Visible = False

        ' Committed after the reset, so all purges, orphan removals and new tags from every view
        ' and link are saved together.
        myTransaction.Commit()

        MsgBox("Done tagging elements in the views selected.",, "Tag All")
        End Using
    End Sub
    ''' <summary>
    ''' Collects every element type in the given category of the given document and returns its
    ''' names as "Family: Type" strings, in collector order; a category with no loaded types yields
    ''' an empty list.
    ''' </summary>
    Private Function GetFamilyTypeListFromCategory(ByVal MyBIC As BuiltInCategory, ByVal CurrentDocument As Document) As List(Of String)
        Dim collector As New FilteredElementCollector(CurrentDocument)

        ' Create category Filter
        Dim mcategoeyFilter As New ElementCategoryFilter(MyBIC)

        'element type filter
        Dim mytypeFilter As New ElementClassFilter(GetType(ElementType))

        'combined filters
        Dim myLogicalAndFilter As New LogicalAndFilter(mcategoeyFilter, mytypeFilter)

        Dim myfamilycollection As ICollection(Of Element)

        ' Combining a category filter with an ElementType class filter returns tag types and
        ' leaves out placed tag instances.
        myfamilycollection = collector.WherePasses(myLogicalAndFilter).ToElements()

        'Build Windows Form Combobox List
        Dim myObjectTypeList As New List(Of String)
        Dim myGeneralTools As New GeneralTools
        For Each e As Element In myfamilycollection
            Dim mystr As String = myGeneralTools.GetFamilyStringFromElement(e, CurrentDocument)
            Dim myTypeStr As String = myGeneralTools.GetTypeStringFromElement(e, CurrentDocument)
            ' The ": " separator here is the delimiter the click handler splits on to recover
            ' family and type names.
            myObjectTypeList.Add(mystr & ": " & myTypeStr)
        Next
        Return myObjectTypeList
    End Function
End Class
