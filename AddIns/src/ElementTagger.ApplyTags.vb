Imports Autodesk.Revit.DB

Partial Public Class ElementTagger
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Gathers element-view pairs according to the scope radio buttons, builds the list of tag
    ''' settings to apply, then creates one tag per pair and setting inside a single transaction.
    ''' There are four scopes: all elements in the active view, all elements in views picked through
    ''' ViewTemplateSelectorForm, the current selection repeated in each picked view, and the
    ''' current selection in the active view. The two all-elements scopes can also add elements from
    ''' loaded link documents whose bounding boxes overlap each view. Each pair is checked with
    ''' CheckIfElementShouldBeTagged and placed at the point from GetPointForTagInsertion. Per-tag
    ''' exceptions are collected and reported after the commit, and a modeless notice ends the run.
    ''' </summary>
    Private Sub ButtonApplyTags_Click(sender As Object, e As EventArgs) Handles ButtonApplyTags.Click 'Add tags to all views of selected views

        ' The button is enabled before any work starts, so it stays enabled even when the view
        ' picker is cancelled and the sub exits early.
        CancelButton.Enabled = True
        'Get the element collections for links
        Dim LinkInstanceCollector As New FilteredElementCollector(MyDoc)
        ' Every link instance in the host is collected once here. Both link branches below search
        ' this list for the instance that matches each link document.
        Dim AllLinkedInstanceElementCollection As IList(Of Element) = LinkInstanceCollector.OfCategory(BuiltInCategory.OST_RvtLinks).OfClass(GetType(RevitLinkInstance)).ToElements

        ' A separate collector is needed because filter calls narrow the collector they are
        ' applied to. Reusing LinkInstanceCollector would stack the RevitLinkType filter on top of
        ' the RevitLinkInstance one.
        Dim LinkedElementCollector As New FilteredElementCollector(MyDoc)

        Dim IncludeLinksFlag As Boolean = CheckBoxIncludeLinks.Checked

        ' Host elements carry this transform in their pair. Linked elements carry the transform
        ' that GetLinkTransform returns for their own link document.
        Dim MyDocTransform As Transform = GetLinkTransform(MyDoc)


        'Get elements in selected view(s), meaning from all selected views via the views listbox. 

        'Save off elements from selected views
        Dim ElementsToTagListViewPair As New List(Of ElementViewPair)
        ' Used only to fetch the element set that GetBoundingBoxOfView receives in the link
        ' branches.
        Dim MyGeneralTool As New GeneralTools


        ' Stays Nothing when links are off. It is read only inside the IncludeLinksFlag branches,
        ' which are skipped in that case.
        Dim LinkedElementSetInTheSelViews As ElementSet = Nothing

        ' Filled only when links are included. Each entry is a loaded document matched to a link
        ' type by name.
        Dim ValidLinkDocs As New DocumentSet 'List of link docs
        If IncludeLinksFlag Then
            'Populate list of link docs based on link instances in the project, then get their elements for tagging
            Dim LinkTypeCollection As IList(Of Element) = LinkedElementCollector.OfCategory(BuiltInCategory.OST_RvtLinks).OfClass(GetType(RevitLinkType)).ToElements
            ' Any failure while matching one link type (for example, a non-link element in the
            ' list) is caught, so that type is skipped and the rest are still processed.
            For Each Link As Element In LinkTypeCollection
                Try
                    Dim LinkType As RevitLinkType = TryCast(Link, RevitLinkType)
                    ' Searches the application's open documents and keeps the first one whose
                    ' title is the link type name, with or without its extension. For example, a
                    ' type named "ArchModel.rvt" matches a document titled "ArchModel".
                    For Each Doc As Document In MyApp.Application.Documents
                        If LinkType.Name = Doc.Title OrElse System.IO.Path.GetFileNameWithoutExtension(LinkType.Name) = Doc.Title Then
                            ValidLinkDocs.Insert(Doc)
                            Exit For
                        End If
                    Next
                Catch ex As Exception
                End Try
            Next

            'Get elements in Overall selection of linked view elements
            LinkedElementSetInTheSelViews = MyGeneralTool.GetElementSetFromCategory(MyDoc, BuiltInCategory.OST_Levels)

        End If

        ' Scope one: every element in the active view. The linked elements are then added by
        ' bounding-box overlap.
        If RadioButtonAllInView.Checked And RadioButtonAllElements.Checked Then 'Add tags to all elements

            'Get elements in selected view only, not derived elements
            Dim fec As FilteredElementCollector = New FilteredElementCollector(MyDoc, MyDoc.ActiveView.Id)

            ' A collector scoped to a view id returns only elements visible in that view.
            ' Excluding element types leaves only instances that can be tagged.
            Dim ElementCollection As ICollection(Of Element) = fec.WhereElementIsNotElementType().ToElements()

            Dim MyView As Autodesk.Revit.DB.View = MyUIDoc.Document.ActiveView 'Active view
            ' Every host element in the view is queued. Filtering by category or condition happens
            ' later, in CheckIfElementShouldBeTagged.
            For Each Elem As Element In ElementCollection
                Dim MyElementViewPair As ElementViewPair
                MyElementViewPair.Elem = Elem
                MyElementViewPair.View = MyView
                MyElementViewPair.MyDocTransform = MyDocTransform
                ElementsToTagListViewPair.Add(MyElementViewPair)
            Next


            'Handle tag for link elements
            If IncludeLinksFlag Then
                'Get bounds box for view
                Dim BoundsBox As BoundingBoxXYZ = GetBoundingBoxOfView(MyView, LinkedElementSetInTheSelViews)

                'Move through link docs to get all elements in each
                For Each LinkDoc As Document In ValidLinkDocs
                    ' The whole link document is collected, not only one view. The overlap test
                    ' below cuts it down to what falls in the active view's box.
                    Dim LinkFEC As New FilteredElementCollector(LinkDoc)
                    ' View-independent elements are kept, so annotation and view-specific items
                    ' owned by the link's own views are left out.
                    Dim LinkElementCollector As ICollection(Of Element) = LinkFEC.WhereElementIsNotElementType().WhereElementIsViewIndependent().ToElements
                    Dim LinkInstanceTransform As Transform = Nothing
                    Dim LinkInstanceElement As RevitLinkInstance = Nothing

                    'Check Link Instance
                    For Each LEL As Element In AllLinkedInstanceElementCollection
                        ' The instance and transform stay Nothing if no instance links this
                        ' document. The pairs are then queued without a link
                        ' instance, and no link reference is made for them later.
                        Try
                            'Need to get the link instance
                            Dim LInst As RevitLinkInstance = TryCast(LEL, RevitLinkInstance)
                            If LInst Is Nothing Then
                                Continue For
                            End If
                            ' The first instance in collector order that links this document
                            ' wins. Other instances of the same link are not used.
                            If LinkDoc.Equals(LInst.GetLinkDocument()) Then
                                LinkInstanceElement = LInst
                                LinkInstanceTransform = GetLinkTransform(LinkDoc)
                                Exit For
                            End If

                        Catch ex As Exception

                        End Try
                    Next


                    'Move through elements and see if they should be included in the active view
                    For Each Elem As Element In LinkElementCollector
                        'Include the element if any part of it is contained within the active view's bounds box
                        'Create the ElementViewPair
                        Dim MyElementViewPair As ElementViewPair

                        'Only add elements that have geometry to be put in the bounds box collector

                        MyElementViewPair.Elem = Elem
                        MyElementViewPair.View = MyView
                        ' Elements with no box in this view, or a zero-size box whose Min and Max
                        ' almost coincide, are never queued.
                        Dim ElemBoundsBox As BoundingBoxXYZ = Elem.BoundingBox(MyView)
                        If ElemBoundsBox IsNot Nothing AndAlso LinkInstanceElement IsNot Nothing Then ElemBoundsBox = TransformBoxToHost(ElemBoundsBox, LinkInstanceElement.GetTotalTransform())
                        Dim AddElement As Boolean = False
                        If ElemBoundsBox IsNot Nothing Then
                            ' When the view box is known, only overlapping elements are queued.
                            ' When GetBoundingBoxOfView returned Nothing, every element with a
                            ' real box is queued.
                            If Not ElemBoundsBox.Min.IsAlmostEqualTo(ElemBoundsBox.Max) Then
                                'Add to list
                                If BoundsBox IsNot Nothing Then
                                    'Test to see if element's bounds box overlaps with the view's bounds box
                                    If BoundingBoxesOverlap(ElemBoundsBox, BoundsBox) Then
                                        AddElement = True
                                        MyElementViewPair.MyDocTransform = LinkInstanceTransform
                                        MyElementViewPair.LinkInstance = LinkInstanceElement
                                        ElementsToTagListViewPair.Add(MyElementViewPair)
                                    End If
                                Else
                                    AddElement = True
                                    MyElementViewPair.MyDocTransform = LinkInstanceTransform
                                    MyElementViewPair.LinkInstance = LinkInstanceElement
                                    ElementsToTagListViewPair.Add(MyElementViewPair)
                                End If

                            End If

                        Else
                            AddElement = False
                        End If


                    Next

                Next

            End If


        ElseIf RadioButtonSelectMultipleViews.Checked And RadioButtonAllElements.Checked Then 'Add tags to all selected views

            'Process user selection into application level form
            Dim View_Template_Names As New List(Of String)

            'Get all views
            Dim MyInitialViewFEC As New FilteredElementCollector(MyDoc)
            ' Collects every element in the Views category. Non-View elements and templates are
            ' filtered out in the loops below.
            Dim MyElemViewFilter As New ElementCategoryFilter(BuiltInCategory.OST_Views)
            Dim MyInitialViewCollector As ICollection(Of Element) = MyInitialViewFEC.WherePasses(MyElemViewFilter).ToElements


            ' Builds the list of names shown in the picker from non-template views only, so
            ' templates can't be chosen.
            For Each elem As Element In MyInitialViewCollector

                Dim MyView As Autodesk.Revit.DB.View = Nothing
                If TypeOf elem Is Autodesk.Revit.DB.View Then
                    MyView = TryCast(elem, Autodesk.Revit.DB.View)
                    If MyView.IsTemplate Then
                        Continue For
                    End If
                    View_Template_Names.Add(MyView.Name)
                End If

            Next

            ' ShowDialog blocks until the picker closes. Nothing has been changed in the model
            ' yet, so a cancel can simply exit.
            Dim MyNonTemplateViewSelectionForm As New ViewTemplateSelectorForm
            MyNonTemplateViewSelectionForm.ViewTemplateListBox.Items.Clear()
            MyNonTemplateViewSelectionForm.ViewTemplateListBox.Items.AddRange(View_Template_Names.ToArray)
            MyNonTemplateViewSelectionForm.Text = "Multi-Select Views"
            MyNonTemplateViewSelectionForm.ShowDialog()
            If MyNonTemplateViewSelectionForm.StatusCancel = True Then
                Exit Sub
            End If
            Dim SelectedViewsFromForm As New List(Of String)
            ' The picked names are mapped back to views by exact name match in the loop below.
            SelectedViewsFromForm = MyNonTemplateViewSelectionForm.FinalListOfSelectedValues

            For Each StringName As String In SelectedViewsFromForm
                'Need to find the element associated with the name
                Dim MyView As Autodesk.Revit.DB.View = Nothing

                ' The first non-template view with a matching name is used. If two views share a
                ' name, only the first one is tagged.
                For Each elem As Element In MyInitialViewCollector
                    If TypeOf elem Is Autodesk.Revit.DB.View Then
                        Dim CandidateView As Autodesk.Revit.DB.View = TryCast(elem, Autodesk.Revit.DB.View)
                        If CandidateView.IsTemplate Then
                            Continue For
                        End If
                        If StringName = CandidateView.Name Then
                            MyView = CandidateView
                            Exit For
                        End If
                    End If
                Next
                ' A name with no matching view is skipped and the remaining names are still
                ' processed.
                If MyView Is Nothing Then
                    Continue For
                End If

                'Add elements of the view
                Dim fec As FilteredElementCollector = New FilteredElementCollector(MyDoc, MyView.Id)

                ' Same per-view gathering as the active-view scope, but run once for each picked
                ' view, so an element visible in two picked views gets two pairs.
                Dim ElementCollection As ICollection(Of Element) = fec.WhereElementIsNotElementType().ToElements()

                For Each Elem As Element In ElementCollection
                    Dim MyElementViewPair As ElementViewPair
                    MyElementViewPair.Elem = Elem
                    MyElementViewPair.View = MyView
                    MyElementViewPair.MyDocTransform = MyDocTransform
                    ElementsToTagListViewPair.Add(MyElementViewPair)
                Next

                'Add tags for linked elements...
                If IncludeLinksFlag Then
                    'Get bounds box for view
                    Dim BoundsBox As BoundingBoxXYZ = GetBoundingBoxOfView(MyView, LinkedElementSetInTheSelViews)

                    'Move through link docs to get all elements in each
                    For Each LinkDoc As Document In ValidLinkDocs
                        ' Collected per view and per link, since the overlap test below depends on
                        ' this view's box.
                        Dim LinkFEC As New FilteredElementCollector(LinkDoc)
                        Dim LinkElementCollector As ICollection(Of Element) = LinkFEC.WhereElementIsNotElementType().WhereElementIsViewIndependent().ToElements
                        Dim LinkInstanceElement As RevitLinkInstance = Nothing
                        Dim LinkInstanceTransform As Transform = Nothing

                        'Check Link Instance
                        For Each LEL As Element In AllLinkedInstanceElementCollection
                            Try
                                'Need to get the link instance
                                Dim LInst As RevitLinkInstance = TryCast(LEL, RevitLinkInstance)
                                If LInst Is Nothing Then
                                    Continue For
                                End If
                                If LinkDoc.Equals(LInst.GetLinkDocument()) Then
                                    LinkInstanceElement = LInst
                                    LinkInstanceTransform = GetLinkTransform(LinkDoc)
                                    Exit For
                                End If

                            Catch ex As Exception

                            End Try
                        Next


                        'Move through elements and see if they should be included in the view
                        For Each Elem As Element In LinkElementCollector
                            'Include the element if any part of it is contained within the view's bounds box
                            'Create the ElementViewPair
                            Dim MyElementViewPair As ElementViewPair

                            'Only add elements that have geometry to be put in the bounds box collector

                            MyElementViewPair.Elem = Elem
                            MyElementViewPair.View = MyView
                            ' Same filter as the active-view scope: elements with missing or
                            ' zero-size boxes are dropped, and overlap is required only when the
                            ' view box exists.
                            Dim ElemBoundsBox As BoundingBoxXYZ = Elem.BoundingBox(MyView)
                            If ElemBoundsBox IsNot Nothing AndAlso LinkInstanceElement IsNot Nothing Then ElemBoundsBox = TransformBoxToHost(ElemBoundsBox, LinkInstanceElement.GetTotalTransform())
                            Dim AddElement As Boolean = False
                            If ElemBoundsBox IsNot Nothing Then
                                If Not ElemBoundsBox.Min.IsAlmostEqualTo(ElemBoundsBox.Max) Then
                                    'Add to list
                                    If BoundsBox IsNot Nothing Then
                                        'Test to see if element's bounds box overlaps with the view's bounds box
                                        If BoundingBoxesOverlap(ElemBoundsBox, BoundsBox) Then
                                            AddElement = True
                                            MyElementViewPair.MyDocTransform = LinkInstanceTransform
                                            MyElementViewPair.LinkInstance = LinkInstanceElement
                                            ElementsToTagListViewPair.Add(MyElementViewPair)
                                        End If
                                    Else
                                        AddElement = True
                                        MyElementViewPair.MyDocTransform = LinkInstanceTransform
                                        MyElementViewPair.LinkInstance = LinkInstanceElement
                                        ElementsToTagListViewPair.Add(MyElementViewPair)
                                    End If

                                End If

                            Else
                                AddElement = False
                            End If


                        Next

                    Next

                End If

            Next ' For each string name through list of string names
            'Update label
            LabelNumElementsSelected.Text = ElementsToTagListViewPair.Count & " Elements in Selection"
            ' Refresh repaints the label right away, because the UI thread stays busy until
            ' tagging finishes.
            LabelNumElementsSelected.Refresh()
        ElseIf RadioButtonSelectMultipleViews.Checked And RadioButtonCurrentSelection.Checked Then 'Add tags to all selected elements in selected views

            'Process user selection into application level form
            Dim View_Template_Names As New List(Of String)

            'Get all views
            Dim MyInitialViewFEC As New FilteredElementCollector(MyDoc)
            ' View gathering and picking work exactly as in scope two.
            Dim MyElemViewFilter As New ElementCategoryFilter(BuiltInCategory.OST_Views)
            Dim MyInitialViewCollector As ICollection(Of Element) = MyInitialViewFEC.WherePasses(MyElemViewFilter).ToElements


            For Each elem As Element In MyInitialViewCollector

                Dim MyView As Autodesk.Revit.DB.View = Nothing
                If TypeOf elem Is Autodesk.Revit.DB.View Then
                    MyView = TryCast(elem, Autodesk.Revit.DB.View)
                    If MyView.IsTemplate Then
                        Continue For
                    End If
                    View_Template_Names.Add(MyView.Name)
                End If

            Next

            Dim MyNonTemplateViewSelectionForm As New ViewTemplateSelectorForm
            MyNonTemplateViewSelectionForm.ViewTemplateListBox.Items.Clear()
            MyNonTemplateViewSelectionForm.ViewTemplateListBox.Items.AddRange(View_Template_Names.ToArray)
            MyNonTemplateViewSelectionForm.Text = "Multi-Select Views"
            MyNonTemplateViewSelectionForm.ShowDialog()
            ' Cancelling the picker leaves the model untouched, since no transaction has started
            ' yet.
            If MyNonTemplateViewSelectionForm.StatusCancel = True Then
                Exit Sub
            End If
            Dim SelectedViewsFromForm As New List(Of String)
            SelectedViewsFromForm = MyNonTemplateViewSelectionForm.FinalListOfSelectedValues

            For Each StringName As String In SelectedViewsFromForm
                'Need to find the element associated with the name
                Dim MyView As Autodesk.Revit.DB.View = Nothing

                ' The first non-template view whose name matches is used, and names with no match
                ' are skipped.
                For Each elem As Element In MyInitialViewCollector
                    If TypeOf elem Is Autodesk.Revit.DB.View Then
                        Dim CandidateView As Autodesk.Revit.DB.View = TryCast(elem, Autodesk.Revit.DB.View)
                        If CandidateView.IsTemplate Then
                            Continue For
                        End If
                        If StringName = CandidateView.Name Then
                            MyView = CandidateView
                            Exit For
                        End If
                    End If
                Next
                If MyView Is Nothing Then
                    Continue For
                End If

                Dim CurrentSelectView As Autodesk.Revit.DB.View = MyView

                ' The selection is read fresh for each view. Ids that no longer resolve to an
                ' element are skipped.
                For Each SelectedElemID As ElementId In MyUIDoc.Selection.GetElementIds()
                    Dim SelElement As Element = MyDoc.GetElement(SelectedElemID)
                    If SelElement IsNot Nothing Then
                        'Add element to tag collector and view to instance collector
                        Dim MyElementViewPair As ElementViewPair
                        MyElementViewPair.Elem = SelElement
                        MyElementViewPair.View = CurrentSelectView
                        MyElementViewPair.MyDocTransform = MyDocTransform
                        ElementsToTagListViewPair.Add(MyElementViewPair)
                    End If
                Next

            Next

            'Update label
            LabelNumElementsSelected.Text = ElementsToTagListViewPair.Count & " Elements in Selection"
            ' Repaints now, before the blocking tag loop starts.
            LabelNumElementsSelected.Refresh()
        Else 'Only tag selected elements in the current view

            Dim MyView As Autodesk.Revit.DB.View = MyUIDoc.Document.ActiveView 'Active view
            ' Only selected host elements are paired with the active view, so the selection
            ' decides exactly what is tagged.
            For Each SelectedElemID As ElementId In MyUIDoc.Selection.GetElementIds()
                Dim SelElement As Element = MyDoc.GetElement(SelectedElemID)
                If SelElement IsNot Nothing Then
                    'Add element to tag collector and view to instance collector
                    Dim MyElementViewPair As ElementViewPair
                    MyElementViewPair.Elem = SelElement
                    MyElementViewPair.View = MyView
                    MyElementViewPair.MyDocTransform = MyDocTransform
                    ElementsToTagListViewPair.Add(MyElementViewPair)
                End If
            Next

        End If

        'Collect tag information from the checklist box
        Dim TagCreationCollection As New List(Of TagCreationProperty)
        ' Preset entries are added first, then the current-settings entry, so for each element the
        ' presets are applied before the live settings.
        TagCreationCollection.Clear()

        ' A stored property is used only if its preset is selected in ListBoxPresets and its
        ' description is checked in CheckedListBoxTags.
        For Each MyTagCreationProperty As TagCreationProperty In AllTagCreationProperties
            If ListBoxPresets.SelectedItems.Contains(MyTagCreationProperty.PresetName) Then
                If CheckedListBoxTags.CheckedItems.Contains(MyTagCreationProperty.TagPresetDescription) Then
                    ' The tag type id is resolved now, once per property, so the tag loop can skip
                    ' properties whose id is Nothing.
                    MyTagCreationProperty.TypeID = GetTagIDFromLoadedTags(MyTagCreationProperty)
                    TagCreationCollection.Add(MyTagCreationProperty)
                End If
            End If
        Next

        ' This literal entry in the checked list stands for the form's live controls. When it is
        ' checked, a property is built from them and used like a preset.
        If CheckedListBoxTags.CheckedItems.Contains("<Current Selected Settings>") Then
            TagCreationCollection.Add(GetCurrentSettings())
        End If

        ' One transaction holds every tag made in this run, so the run is a single undo step named
        ' "Element Tagger".
        Dim t As Transaction = New Transaction(MyDoc, "Element Tagger")
        'Get information from the form and populate these various properties
        Dim ErrorCollection As New List(Of String)
        ErrorCollection.Clear()

        ' Each distinct view in the pairs is made active once, in pair order, and then the
        ' original view is restored. This has to happen before t.Start, because the active view
        ' can't be switched while the document is modifiable.
        If RadioButtonSelectMultipleViews.Checked Then
            Dim ViewCollection As New List(Of Autodesk.Revit.DB.View)
            Dim CurrentView As Autodesk.Revit.DB.View = MyUIDoc.Document.ActiveView
            For Each elementViewPair As ElementViewPair In ElementsToTagListViewPair
                If Not ViewCollection.Contains(elementViewPair.View) Then
                    ViewCollection.Add(elementViewPair.View)
                    MyUIDoc.ActiveView = elementViewPair.View
                End If
            Next
            'Activate the current view again
            MyUIDoc.ActiveView = CurrentView

        End If

        t.Start()
        ' The bar counts pairs, not tags. A pair that gets several tags or none still advances it
        ' by one.
        ProgressBar1.Maximum = ElementsToTagListViewPair.Count
        ProgressBar1.Value = 0
        ProgressBar1.Visible = True
        CancelButton.Visible = True
        HasCancelled = False 'Set flag before running subroutine
        Me.Refresh()

        ' The 1-based position of the current pair. It drives the progress bar and the throttled
        ' repaint.
        Dim TempCounter As Integer = 0

        'Reset list of purged elements
        ListOfPurgedElements.Clear()

        ' Outer loop over pairs, inner loop over tag properties. With 100 pairs and 2 properties,
        ' up to 200 tags can be made.
        For Each elementViewPair As ElementViewPair In ElementsToTagListViewPair
            TempCounter += 1
            ProgressBar1.Value = TempCounter

            ' Every fifth pair, the bar is repainted and pending window messages are processed.
            ' This keeps the form responsive and lets HasCancelled change before the check below.
            If TempCounter Mod 5 = 0 Then
                ProgressBar1.Refresh()
                Application.DoEvents()
            End If

            ' On cancel, the loop stops, but tags from earlier pairs stay and are committed below.
            ' For example, a cancel seen at pair 10 keeps the tags for pairs 1 to 9.
            If HasCancelled = True Then
                MsgBox("User Cancelled.", vbOKOnly, "User Cancelled")
                HasCancelled = False
                ProgressBar1.Visible = False
                CancelButton.Visible = False
                ProgressBar1.Value = 0
                Me.Refresh()
                Exit For
            End If

            For Each MyTagCreationProperty As TagCreationProperty In TagCreationCollection
                'Check to see if MyTagCreationProperty is valid and compare it to the element 
                'Need to run setup to get correct properties, such as tag identifier
                Dim TagTypeID As ElementId = MyTagCreationProperty.TypeID
                ' A property with no resolved tag type is skipped for every element.
                If TagTypeID Is Nothing Then
                    Continue For
                End If
                If CheckIfElementShouldBeTagged(elementViewPair, MyTagCreationProperty, TagTypeID) Then
                    'Use MyTagCreationProperty to tag the element 

                    'Calculate placement point
                    Dim PointForTagInsertion As XYZ = GetPointForTagInsertion(elementViewPair, MyTagCreationProperty)
                    ' No insertion point means no tag for this pair and property. Other properties
                    ' are still tried.
                    If PointForTagInsertion Is Nothing Then
                        Continue For
                    End If
                    Dim TagOrient As TagOrientation
                    If MyTagCreationProperty.Orientation = "Vertical" Then
                        TagOrient = TagOrientation.Vertical
                    Else
                        TagOrient = TagOrientation.Horizontal
                    End If
                    Dim DebugCounter As String = "0"
                    Try
                        Dim TagFamilyType As Element = MyDoc.GetElement(TagTypeID)

                        ' For elements from a link, the reference is turned into a link reference
                        ' through the matched instance, so the tag in the host view can point at
                        ' the linked element.
                        Dim refTest As New Reference(elementViewPair.Elem)
                        If elementViewPair.LinkInstance IsNot Nothing Then
                            refTest = refTest.CreateLinkReference(elementViewPair.LinkInstance)
                        End If

                        Dim IT As IndependentTag
                        ' A tag type whose category id equals this fixed value is created in
                        ' multicategory mode. All other tag types use category mode.
                        If TagFamilyType.Category.Id.Value = -2005022 Then
                            IT = IndependentTag.Create(MyDoc, elementViewPair.View.Id, refTest, False, TagMode.TM_ADDBY_MULTICATEGORY, TagOrient, PointForTagInsertion)
                            'The IndependentTag.Create method for Room tags needs to be false
                        Else
                            ' The tag is created in the pair's own view, so in the multi-view
                            ' scopes tags go into each picked view, not the active one.
                            IT = IndependentTag.Create(MyDoc, elementViewPair.View.Id, refTest, False, TagMode.TM_ADDBY_CATEGORY, TagOrient, PointForTagInsertion)
                        End If


                        DebugCounter = "1"
                        'Test if type is valid and then update
                        If IT.IsValidType(TagTypeID) = True Then
                            ' Applies the requested tag type. If the type isn't valid for the new
                            ' tag, the tag is deleted at once, so no tag with the wrong type
                            ' remains, and the leader settings are skipped.
                            IT.ChangeTypeId(TagTypeID)
                        Else
                            MyDoc.Delete(IT.Id)
                            Continue For
                        End If
                        'Handle leader location

                        DebugCounter = "2"
                        ' The leader end condition is set after HasLeader, so it applies to the
                        ' leader state just chosen.
                        IT.HasLeader = MyTagCreationProperty.HasLeader
                        DebugCounter = "3"
                        If MyTagCreationProperty.LeaderType = "Attached End" Then
                            IT.LeaderEndCondition = LeaderEndCondition.Attached
                        Else
                            IT.LeaderEndCondition = LeaderEndCondition.Free
                        End If
                    Catch ex As Exception
                        ' Only distinct messages are kept. If 50 elements fail with the same
                        ' message, the report shows it once.
                        If Not ErrorCollection.Contains(ex.Message) Then
                            ErrorCollection.Add(ex.Message)
                        End If
                    End Try


                End If

            Next

        Next

        'Turn off the Progress Bar
        CancelButton.Visible = False
        ' The progress UI is hidden whether the loop finished or was cancelled.
        ProgressBar1.Visible = False
        ProgressBar1.Value = 0

        ' The commit runs after cancels and caught errors too, so every tag created so far is
        ' kept.
        t.Commit()
        Dim ErrorReport As String
        If ErrorCollection.Count > 0 Then
            For Each ErrorString As String In ErrorCollection
                ' Each distinct error message goes on its own line. The dialog appears only when
                ' at least one exception was caught.
                ErrorReport += ErrorString & ControlChars.NewLine
            Next
            MsgBox("One or more elements generated the following error(s)" & ControlChars.NewLine & ControlChars.NewLine & ErrorReport, vbOKOnly, "Tag Creation Errors")
        End If
        ' The notice is shown whether or not any tags were made, including when there were no
        ' pairs at all.
        Dim MyModelessForm As ModelessMessage = New ModelessMessage("Finished Creating Tags." & ControlChars.NewLine & ControlChars.NewLine & "Note: This message can be ignored and will automatically close.", "Finished Creating Tags", 0.75, 3)
        'Shows in lower right corner of the screen

        MyModelessForm.StartPosition = FormStartPosition.Manual
        Try
            ' Places the notice flush with the bottom-right corner of the working area. For
            ' example, an area with Right 1920 and Bottom 1040 and a 300x120 form gives a location
            ' of (1620, 920).
            Dim screen1 As Rectangle = Screen.GetWorkingArea(MyModelessForm)
            MyModelessForm.Location = New System.Drawing.Point(screen1.Right - (MyModelessForm.Size.Width), screen1.Bottom - MyModelessForm.Size.Height)
        Catch ex As Exception
            Dim ex1 As String = ex.Message
        End Try

        ' Show, unlike ShowDialog, returns at once, so the handler ends without waiting for the
        ' notice to close.
        MyModelessForm.Show()


    End Sub

    ''' <summary>
    ''' Returns the axis-aligned box, in host coordinates, that encloses the given link box.
    ''' </summary>
    Private Function TransformBoxToHost(Box As BoundingBoxXYZ, LinkTransform As Transform) As BoundingBoxXYZ
        Dim Total As Transform = LinkTransform.Multiply(Box.Transform)
        Dim MinPt As XYZ = Nothing
        Dim MaxPt As XYZ = Nothing
        For Each X As Double In New Double() {Box.Min.X, Box.Max.X}
            For Each Y As Double In New Double() {Box.Min.Y, Box.Max.Y}
                For Each Z As Double In New Double() {Box.Min.Z, Box.Max.Z}
                    Dim P As XYZ = Total.OfPoint(New XYZ(X, Y, Z))
                    If MinPt Is Nothing Then
                        MinPt = P
                        MaxPt = P
                    Else
                        MinPt = New XYZ(Math.Min(MinPt.X, P.X), Math.Min(MinPt.Y, P.Y), Math.Min(MinPt.Z, P.Z))
                        MaxPt = New XYZ(Math.Max(MaxPt.X, P.X), Math.Max(MaxPt.Y, P.Y), Math.Max(MaxPt.Z, P.Z))
                    End If
                Next
            Next
        Next
        Dim Result As New BoundingBoxXYZ
        Result.Min = MinPt
        Result.Max = MaxPt
        Return Result
    End Function


    ''' <summary>
    ''' A tag property built from the form's live controls, as the "&lt;Current Selected Settings&gt;" entry
    ''' and the preset save use it.
    ''' </summary>
    Private Function GetCurrentSettings() As TagCreationProperty
        Dim MyTagCreationProperty As New TagCreationProperty
        MyTagCreationProperty.Category = ComboBoxCategory.Text
        MyTagCreationProperty.FamilyType = ComboBoxTagType.Text
        MyTagCreationProperty.HasLeader = CheckBoxLeader.Checked
        If RadioButtonAttachedEnd.Checked Then
            ' These strings are compared again in the tag loop. Any value other than "Attached
            ' End" gives a free-end leader.
            MyTagCreationProperty.LeaderType = "Attached End"
        Else
            MyTagCreationProperty.LeaderType = "Free End"
        End If

        MyTagCreationProperty.OffsetFrom = ComboBoxOffsetFrom.Text
        MyTagCreationProperty.OffsetUnits = ComboBoxUnits.Text
        ' Offsets, factors and the base scale are copied as raw text. Parsing happens wherever
        ' the property is used.
        MyTagCreationProperty.OffsetX = TextBoxOffsetX.Text
        MyTagCreationProperty.OffsetXOperand = ComboBoxOffsetXOperation.Text

        MyTagCreationProperty.OffsetXParameter = TextBoxOffsetXParameter.Text
        MyTagCreationProperty.XFactor = TextBoxFactorX.Text


        MyTagCreationProperty.OffsetY = TextBoxOffsetY.Text
        MyTagCreationProperty.OffsetYOperand = ComboBoxOffsetYOperation.Text

        MyTagCreationProperty.OffsetYParameter = TextBoxOffsetYParameter.Text
        MyTagCreationProperty.Yfactor = TextBoxFactorY.Text


        ' Only the exact text "Vertical" gives a vertical tag in the tag loop. Anything else
        ' is treated as horizontal.
        MyTagCreationProperty.Orientation = ComboBoxOrientation.Text
        MyTagCreationProperty.RelativeToRotation = CheckBoxRelativeRotation.Checked

        MyTagCreationProperty.OnlyTagIf = CheckBoxOnlyTagIf.Checked

        MyTagCreationProperty.Param1 = TextBoxParam1.Text
        MyTagCreationProperty.Param1Operator = ComboBoxCompareOperator1.Text
        MyTagCreationProperty.CompareValue1 = TextBoxValueToCheck1.Text
        MyTagCreationProperty.Param2 = TextBoxParam2.Text
        MyTagCreationProperty.Param2Operator = ComboBoxCompareOperator2.Text
        MyTagCreationProperty.CompareValue2 = TextBoxValueToCheck2.Text

        MyTagCreationProperty.Rotation180DegreeLimit = CheckBox180degreeLimit.Checked
        MyTagCreationProperty.RotationSameSideLimit = CheckBoxSameSideLimit.Checked
        MyTagCreationProperty.ParametersAreDistanceType = CheckBoxParametersAreDistanceType.Checked

        MyTagCreationProperty.UseScaleFactor = CheckBoxScale.Checked
        MyTagCreationProperty.BaseScaleFactor = TextBoxBaseScale.Text

        ' Records whether the OR radio button is chosen for combining the parameter
        ' conditions.
        MyTagCreationProperty.UseORforParams = RadioButtonOR.Checked

        ' Resolves the tag type the same way as for the presets. A Nothing result means this
        ' entry never produces tags.
        MyTagCreationProperty.TypeID = GetTagIDFromLoadedTags(MyTagCreationProperty)

        MyTagCreationProperty.Param3 = TextBoxParam3.Text
        MyTagCreationProperty.Param3Operator = ComboBoxCompareOperator3.Text
        MyTagCreationProperty.CompareValue3 = TextBoxValueToCheck3.Text
        MyTagCreationProperty.Param4 = TextBoxParam4.Text
        MyTagCreationProperty.Param4Operator = ComboBoxCompareOperator4.Text
        MyTagCreationProperty.CompareValue4 = TextBoxValueToCheck4.Text
        Return MyTagCreationProperty
    End Function

End Class
