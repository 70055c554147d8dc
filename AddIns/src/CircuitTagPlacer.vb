Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Electrical
Imports System.ComponentModel
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit
''' <summary>
''' Form that tags electrical fixtures. It holds the command data and the active document handles
''' for the constructor, the button handler and the loader to share.
''' </summary>
Public Class CircuitTagPlacer
    Private revit As ExternalCommandData
    Private MyApp As UIApplication
    Private MyUIDoc As UIDocument
    Private MyDoc As Document
    Private docs As DocumentSet
    Private SelectedElements As ICollection(Of ElementId)
    ''' <summary>
    ''' Stores the command data before InitializeComponent, then reads the active document. It
    ''' refuses to continue when nothing is preselected, showing a message and closing the form.
    ''' </summary>
    Sub New(ByVal RevitData As ExternalCommandData)

        ' This call is required by the designer.
        revit = RevitData
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        MyApp = revit.Application
        MyUIDoc = MyApp.ActiveUIDocument
        MyDoc = MyApp.ActiveUIDocument.Document

        ' Read only here, for the empty-selection check; the button handler reads the live
        ' selection again each pass.
        SelectedElements = MyUIDoc.Selection.GetElementIds
        If SelectedElements.Count = 0 Then
            MsgBox("Select elements first.", , "Electrical Fixture Circuit Tagger")
            Close()
        Else
        End If
    End Sub

    ''' <summary>
    ''' Reads the offsets, closes the form and opens one transaction for all tags. If the user had a
    ''' selection, it tags that selection once. Otherwise it loops: pick one element, tag it, clear
    ''' the selection and pick again. Cancelling the pick jumps to FinishUp, which commits every tag
    ''' placed so far.
    ''' </summary>
    Private Sub PlaceTagsButton_Click(sender As Object, e As EventArgs) Handles PlaceTagsButton.Click
        Dim HorizontalOffsetValue As Double, VerticalOffsetValue As Double

        ' Val reads leading numeric text and stops at the first character that is not part of a
        ' number. Text like "abc" gives 0, so no offset is applied in that direction.
        HorizontalOffsetValue = Val(HorizontalOffset.Text)
        VerticalOffsetValue = Val(VerticalOffset.Text)
        Close()

        Dim t As New Transaction(MyDoc, "Circuit Tag Placement")
        Dim v As View = MyUIDoc.Document.ActiveView

        Try
            Dim filter As ElementClassFilter = New ElementClassFilter(GetType(FamilySymbol))
            Dim CurrentScale As Integer, ScaleFactor As Double
            CurrentScale = v.Scale
            ' Offsets are scaled by view scale over 96. Scale 96 gives 1.0 and scale 48 gives 0.5,
            ' so a 2.1 vertical offset becomes 2.1 or 1.05 model units.
            ScaleFactor = CurrentScale / 96
            Dim bIsFailure As Boolean = False

            'Pre-collect the family symbols for quick lookup later. 
            Dim fec As FilteredElementCollector = New FilteredElementCollector(MyDoc).OfCategory(BuiltInCategory.OST_ElectricalFixtureTags)
            ' Collected here only to prime the list; it is collected again for each fixture before
            ' the symbol search.
            Dim eList As ICollection(Of Element) = fec.WherePasses(filter).ToElements()

            ' Returns before the transaction starts, so nothing has to be committed or rolled
            ' back.
            If FamilyTypeComboBox.Text = "" Then
                MsgBox("Please select a tag type.", , "No Tag Type Selected")
                Exit Sub
            End If

            t.Start()


            ' The combo text is in the "Family: Type" form built by GetFamilyTypeListFromCategory.
            ' Text without ": " leaves Parts with one entry, so Parts(1) throws and the outer
            ' Catch reports it.
            Dim Parts() As String = FamilyTypeComboBox.Text.Split(New String() {": "}, StringSplitOptions.None)
            Dim DesiredFamilyName As String = Parts(0)
            Dim DesiredTypeName As String = Parts(1).Trim

            ' Stays False when a selection already existed, so the loop at Again runs once. It is
            ' set True on the first interactive pick, which makes the handler repeat.
            Dim PickingInteractively As Boolean = False
Again:
            If PickingInteractively = True Then
                ' Clears the previous pick so the next pass sees an empty selection and prompts
                ' again.
                MyUIDoc.Selection.SetElementIds(New List(Of ElementId))
            End If
            Dim MyPickedObject As Reference = Nothing
            If MyUIDoc.Selection.GetElementIds.Count = 0 Then
                PickingInteractively = True
                Try
                    ' PickObject throws when the user cancels. The Catch treats that as the end of
                    ' the session.
                    MyPickedObject = MyUIDoc.Selection.PickObject(ObjectType.Element, "Select Element")

                    Dim WorkingElements As ICollection(Of ElementId) = MyUIDoc.Selection.GetElementIds
                    WorkingElements.Add(MyPickedObject.ElementId)
                    MyUIDoc.Selection.SetElementIds(WorkingElements)
                Catch ex As Exception
                    GoTo FinishUp
                End Try
            Else

            End If

            For Each ID As ElementId In MyUIDoc.Selection.GetElementIds
                Dim SelectedElement As Element = MyDoc.GetElement(ID)
                'Check that LocationPoint is not Nothing
                Dim locPoint As LocationPoint = TryCast(SelectedElement.Location, LocationPoint)
                ' Elements placed by a curve or without a location have no LocationPoint and are
                ' skipped, since the tag point is derived from that point.
                If locPoint Is Nothing Then Continue For
                Dim DependentTagged As Boolean = False
                'Kluge to avoid creating duplicate tags on elements tagged by other host tags
                '
                If UntaggedOnlyCheckBox.Checked = True Then
                    ' Only consulted when the checkbox is ticked; otherwise every fixture gets a
                    ' new tag even if one exists.
                    DependentTagged = CheckForDependentTag(SelectedElement)

                End If

                'Next, Check if element has a dependent tag. If so, skip.
                'Not directly compatible with shared nested components; just shows highest nest tag, not all tags.

                If DependentTagged = False Then

                    Dim OriginalPoint As New XYZ(locPoint.Point.X, locPoint.Point.Y, locPoint.Point.Z)
                    ' Keeps the unshifted insertion point; the bounding-box correction below
                    ' compares the shifted tag point against it.
                    Dim BaseMovementPoint As New XYZ(locPoint.Point.X, locPoint.Point.Y, locPoint.Point.Z)
                    fec = Nothing
                    ' Only electrical fixtures get a tag collector; any other category leaves fec
                    ' Nothing and is skipped at the next check.
                    If SelectedElement.Category.Id.Value = BuiltInCategory.OST_ElectricalFixtures Then
                        fec = New FilteredElementCollector(MyDoc).OfCategory(BuiltInCategory.OST_ElectricalFixtureTags)
                    Else

                    End If
                    If fec Is Nothing Then Continue For
                    eList = fec.WherePasses(filter).ToElements()
                    Dim symbol As FamilySymbol = Nothing
                    Dim ThisTag As IndependentTag

                    ' The first symbol of the wanted family is kept as a fallback. An exact
                    ' family-and-type match replaces it and ends the search, so a renamed type
                    ' still gets a tag from the right family.
                    For Each tagSymbol As Element In eList
                        Try
                            Dim MyFamilySymbol As FamilySymbol = TryCast(tagSymbol, FamilySymbol)
                            Dim MyFamily As Family = MyFamilySymbol.Family
                            Dim FamilyName As String = MyFamily.Name
                            Dim SymbolName As String = tagSymbol.Name
                            If FamilyName = DesiredFamilyName And symbol Is Nothing Then
                                symbol = tagSymbol
                            End If
                            If FamilyName = DesiredFamilyName And SymbolName = DesiredTypeName Then
                                symbol = tagSymbol
                                Exit For
                            End If
                        Catch ex As Exception
                            MsgBox("Error 4:  " & ex.Message.ToString)
                        End Try

                    Next
                    If symbol IsNot Nothing Then
                        Try
                            Dim RadAnglePlane As Double = 0
                            ' A selected element that is not a FamilyInstance leaves MyElement
                            ' Nothing. The orientation reads then throw and are reported by this
                            ' block's Catch.
                            Dim MyElement As FamilyInstance = TryCast(SelectedElement, FamilyInstance)
                            Dim MyLocation As New XYZ
                            MyLocation = MyElement.FacingOrientation
                            Dim MyOrient As New XYZ
                            MyOrient = MyElement.HandOrientation
                            ' The angle comes from the hand orientation, turned half a turn, and
                            ' turned back when the work plane is flipped. For hand (1,0)
                            ' unflipped, the angle is π.
                            RadAnglePlane = Math.Atan2(MyOrient.Y, MyOrient.X)
                            RadAnglePlane = RadAnglePlane + Math.PI
                            If MyElement.IsWorkPlaneFlipped = True Then
                                RadAnglePlane = RadAnglePlane - Math.PI
                            End If

                            Dim InitialPoint As XYZ = New XYZ
                            InitialPoint = OriginalPoint

                            Dim ZChange As Double = 0
                            Dim HorizontalTranslation As Double = ScaleFactor * HorizontalOffsetValue
                            Dim VerticalTranslation As Double = ScaleFactor * VerticalOffsetValue
                            ' Rotates the (horizontal, vertical) offset by the angle. With angle
                            ' π, scale factor 1, vertical 2.1 and horizontal 0: cos π = -1 and sin
                            ' π ≈ 0, so X is unchanged and Y drops by 2.1. A flipped work plane
                            ' gives angle 0, and Y rises by 2.1 instead.
                            OriginalPoint = New XYZ(OriginalPoint.X + (HorizontalTranslation * Math.Cos(RadAnglePlane) - VerticalTranslation * Math.Sin(RadAnglePlane)), OriginalPoint.Y - ScaleFactor * ZChange + (VerticalTranslation * Math.Cos(RadAnglePlane) + HorizontalTranslation * Math.Sin(RadAnglePlane)), OriginalPoint.Z)
                            Dim ThisRef As Reference = New Reference(SelectedElement)
                            ' Creates a horizontal tag with no leader in the active view, by
                            ' category, at the shifted point. ChangeTypeId then swaps in the
                            ' chosen symbol, because creation uses the category default.
                            ThisTag = IndependentTag.Create(MyUIDoc.Document, v.Id, ThisRef, False, TagMode.TM_ADDBY_CATEGORY, TagOrientation.Horizontal, OriginalPoint)

                            'Make sure tag has the right symbol loaded.
                            ThisTag.ChangeTypeId(symbol.Id)

                            'Revit assumes the origin of a tag is the upper left corner of the text, not the BB
                            'This assumption, however, is approximately correct for the 3/32" text in our titleblocks (which has a BB about half as tall as the text)
                            '
                            'This bit of code calculates the correctional move needed to properly place the tag so the origin is the center of the BB

                            Dim BB As BoundingBoxXYZ = ThisTag.BoundingBox(v)
                            ' The tag's bounding box in this view drives a second move. The
                            ' corrective constants are multiplied by the same scale factor as the
                            ' offsets.
                            Dim Viewheight As Double = 1.461227 * ScaleFactor
                            Dim TagOffset As XYZ

                            'Horizontal or sideways tag? Based on <OriginalPoint>.
                            '
                            If OriginalPoint.X < BaseMovementPoint.X Then
                                TagOffset = New XYZ(BB.Max(0) - Viewheight / 2.7, 0, 0)
                            Else
                                TagOffset = New XYZ(BB.Min(0) + Viewheight / 2.7, 0, 0)
                            End If
                            'Vertical or diagonal tag?
                            '
                            'This function is likely broken. Need to determine if x and y normal translations should have scale factor applied.

                            If OriginalPoint.Y < BaseMovementPoint.Y Then
                                TagOffset = New XYZ(TagOffset.X, BB.Max(1) - Viewheight / 2, 0)
                            Else
                                TagOffset = New XYZ(TagOffset.X, BB.Min(1) + Viewheight / 2, 0)
                            End If

                            ' Moves the tag by the gap from the reference point to the intended
                            ' point. Because TagOffset.Z is 0, the move carries the fixture's Z as
                            ' well.
                            Dim MoveDirectionVector As XYZ = New XYZ(OriginalPoint.X - TagOffset.X, OriginalPoint.Y - TagOffset.Y, OriginalPoint.Z - TagOffset.Z)
                            ' Pinned tags are left where creation put them.
                            If ThisTag.Pinned = False Then
                                ElementTransformUtils.MoveElement(MyDoc, ThisTag.Id, MoveDirectionVector)
                            End If
                            OriginalPoint = InitialPoint

                        Catch ex As Exception
                            MsgBox("Error 5:  " & ex.Message.ToString)
                        End Try

                    End If

                End If

            Next
            ' Repeats only in interactive mode; a preselected set is tagged in one pass.
            If PickingInteractively = True Then GoTo Again


        Catch ex As Exception
            MsgBox("Error 5:  " & ex.Message.ToString)
        End Try
FinishUp:
        ' Reached after cancelling a pick or after the outer Catch. When the handler left through
        ' the Exit Sub above, this line is never reached.
        t.Commit()
    End Sub


    ''' <summary>
    ''' Finds tags that depend on the element. It deletes the element inside a sub-transaction and
    ''' rolls the deletion back. Delete returns the element plus everything removed with it, so a
    ''' count above 1 means dependents exist. It must run inside the handler's open transaction.
    ''' </summary>
    Private Function CheckForDependentTag(e As Element) As Boolean
        Dim TestTrans As SubTransaction = New SubTransaction(MyDoc)
        TestTrans.Start()
        Dim DeleteList As ICollection(Of ElementId) = MyDoc.Delete(e.Id)
        TestTrans.RollBack()
        'Loop through the set to check for a dependent tag. Since hierarchy may exist (tagged non-first-order element) a simple <if> statement may not work.
        '
        If Not DeleteList Is Nothing Then
            ' A count of 1 is the element alone, so it has no dependents and the result is False.
            If DeleteList.Count > 1 Then
                For Each deletedElementid As ElementId In DeleteList
                    ' Read after the rollback, so the dependent elements exist again and their
                    ' category can be checked.
                    Dim deletedElement As Element = MyDoc.GetElement(deletedElementid)
                    If Not deletedElement Is Nothing Then
                        ' Any dependent electrical-fixture tag, at any depth in the returned set,
                        ' counts as already tagged.
                        If deletedElement.Category.Id.Value = BuiltInCategory.OST_ElectricalFixtureTags Then
                            Return True
                        End If
                    End If
                Next


            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Ensures a default tag family is present, then fills the tag-type list and preselects a
    ''' circuit tag type.
    ''' </summary>
    Private Sub CircuitTagPlacer_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim t As Transaction = Nothing
        Try
            Dim filter As ElementClassFilter = New ElementClassFilter(GetType(FamilySymbol))

            Dim DefaultTagFound As Boolean = False

            'Pre-collect the family symbols for quick lookup later. 
            Dim fec As FilteredElementCollector = New FilteredElementCollector(MyDoc).OfCategory(BuiltInCategory.OST_ElectricalFixtureTags)
            Dim eList As ICollection(Of Element) = fec.WherePasses(filter).ToElements()

            Dim DefaultTagName As String = "Electrical Fixture Tag"
            ' Certain user domains use the "(G)" family name as their default.
            If Environment.UserDomainName.ToUpper.Contains("GARNETRA") Or Environment.UserDomainName.ToUpper = "ZQ" Then
                DefaultTagName = "Electrical Fixture Tag (G)"
            End If

            For Each TagElement As Element In eList
                Try
                    Dim v As FamilySymbol = TryCast(TagElement, FamilySymbol)
                    Dim MyFamily As Family = v.Family
                    Dim FamilyName As String = MyFamily.Name
                    ' DefaultTagFound becomes True when the default family is found. The load
                    ' below runs only when it stays False.
                    If FamilyName = DefaultTagName Then
                        DefaultTagFound = True
                    End If
                Catch ex As Exception
                    MsgBox("Error 2:  " & ex.Message.ToString)
                End Try
            Next
            If DefaultTagFound = False Then
                t = New Transaction(MyDoc, "Load Tag")
                t.Start()

                'Otherwise, Load a Tag...
                Dim MyMyDocumentsLocation As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
                Dim RFToolsFolder As String = MyMyDocumentsLocation & "\RFTools Files\"
                FileIO.FileSystem.CreateDirectory(RFToolsFolder)
                Dim TagLocation As String = RFToolsFolder & DefaultTagName & ".rfa"

                ' Writes the embedded family file under whichever default name was chosen,
                ' overwriting any earlier copy, then loads it inside its own committed
                ' transaction.
                System.IO.File.WriteAllBytes(TagLocation, My.Resources.Electrical_Fixture_Tag__G_)

                'Install an error trap in case the file can't be found 
                If Dir(TagLocation) <> "" Then
                    MyDoc.LoadFamily(TagLocation)
                Else
                    MsgBox("Cannot find tag at location: " & TagLocation, , "Attempting to Load Tag Family")
                End If
                t.Commit()
            End If
            Dim Mycat As BuiltInCategory = BuiltInCategory.OST_ElectricalFixtureTags
            Dim MyUseableList As List(Of String)
            MyUseableList = New List(Of String)
            ' The list holds one "Family: Type" string for each element type of the category
            ' Mycat.
            MyUseableList = GetFamilyTypeListFromCategory(Mycat, MyDoc)
            FamilyTypeComboBox.Items.Clear()
            FamilyTypeComboBox.Items.AddRange(MyUseableList.ToArray)
            Dim LastIndex As Integer = FamilyTypeComboBox.Items.Count - 1
            ' Selects the first circuit entry of either default family. If none matches, the combo
            ' keeps empty text and PlaceTagsButton refuses to run.
            For i = 0 To LastIndex

                If FamilyTypeComboBox.Items.Item(i).ToString.StartsWith("Electrical Fixture Tag (G): Circuit") _
                Or FamilyTypeComboBox.Items.Item(i).ToString.StartsWith("Electrical Fixture Tag: Circuit") Then
                    FamilyTypeComboBox.SelectedIndex = i
                    Exit For
                End If
            Next i

        Catch ex As Exception
            If t IsNot Nothing AndAlso t.GetStatus = TransactionStatus.Started Then
                t.RollBack()
            End If
            MsgBox(ex.Message.ToString, , "Loading Tag Types")
        End Try
    End Sub
    ''' <summary>
    ''' Collects element types of the given category and formats each as "Family: Type".
    ''' PlaceTagsButton_Click splits the selected entry back on ": ", so the separator here and
    ''' there must stay the same.
    ''' </summary>
    Private Function GetFamilyTypeListFromCategory(MyBIC As BuiltInCategory,
                                           CurrentDocument As Document) As List(Of String)

        'Get all the elements with the category
        Dim categoryFilter As ElementFilter = New ElementCategoryFilter(MyBIC)
        Dim classFilter As ElementFilter = New ElementClassFilter(GetType(ElementType))
        Dim logicalAndFilter As LogicalAndFilter = New LogicalAndFilter(categoryFilter, classFilter)
        Dim fec As FilteredElementCollector = New FilteredElementCollector(CurrentDocument)
        Dim eList As ICollection(Of Element) = fec.WherePasses(logicalAndFilter).ToElements()


        Dim MyFamilyTypeList As New List(Of String)
        Dim MyGeneralTools As GeneralTools = New GeneralTools
        For Each e As Element In eList

            Dim MyFamilyString As String = MyGeneralTools.GetFamilyStringFromElement(e, CurrentDocument)
            Dim MyFamilyTypeString As String = MyGeneralTools.GetTypeStringFromElement(e, CurrentDocument)
            MyFamilyTypeList.Add(MyFamilyString & ": " & MyFamilyTypeString)
        Next


        Return MyFamilyTypeList

    End Function

End Class
