Imports System.IO
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection

''' <summary>
''' Opens the Parameter Linker (PLink) as DXL opens DraftXL: from the command that the bridge's UpdatePLinker loads
''' ("RFProjects", or "UpdateOnly" on licence status 3, which runs the update of all links alone) and from the
''' custom toolbox. The form closes when the user is to pick in the model (its StatusCommand says what for); the
''' command does the pick, hands the result back and shows the form again.
''' </summary>
<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.UsingCommandData)>
Public Class PLinker
    Implements IExternalCommand

    Public Function Execute(revit As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim Linker As New PLink(revit, message)
        If message = "UpdateOnly" Then
            Linker.RunUpdateOnly()
            Linker.Dispose()
        Else
            RunLinker(Linker, revit.Application)
        End If
        Return Result.Succeeded
    End Function

    Public Sub ExecuteCustomToolbox(ByVal Message As String, ByVal revitUIApp As UIApplication)
        If Message.Contains("RFCustomToolbox") Then
            If Message.Contains(Process.GetCurrentProcess.Id.ToString()) Then
                RunLinker(New PLink(revitUIApp, "RFProjects"), revitUIApp)
            Else
                MessageBox.Show("Revit Call Error", "Revit Call Error")
            End If
        Else
            MessageBox.Show("Error in Tool Request", "Error in Tool Request")
        End If
    End Sub

    ''' <summary>Shows the form until it closes without asking for a pick; a cancelled pick returns to it unchanged.</summary>
    Private Sub RunLinker(Linker As PLink, App As UIApplication)
        ' The tree selections as the form closes (a hidden form's trees may lose them).
        AddHandler Linker.FormClosing, Sub() ChosenNodes = {Linker.TreeView1.SelectedNode, Linker.TreeView2.SelectedNode}
        Do
            Linker.ShowDialog()
            Dim Status As String = If(Linker.StatusCommand, "")
            Try
                Select Case Status
                    Case "PickElement1", "PickLinkElement1", "PickElement2", "PickLinkElement2"
                        Dim Picked As Element = PickedElements(App.ActiveUIDocument, Status.Contains("Link"), False)(0)
                        Dim Map As PLink.ElementMap = Linker.PickedElementsElementMap
                        If Status.EndsWith("1") Then
                            Map.SourceUniqueID = Picked.UniqueId : Map.SourceID = Picked.Id.ToString() : Map.SourceDocumentName = DocName(Picked.Document)
                        Else
                            Map.DestinationUniqueID = Picked.UniqueId : Map.DestinationID = Picked.Id.ToString() : Map.DestinationDocumentName = DocName(Picked.Document)
                        End If
                        Linker.PickedElementsElementMap = Map
                    Case "PickMultiple", "PickLinkMultiple"
                        Dim Maps As New List(Of PLink.ElementMap)
                        For Each Picked As Element In PickedElements(App.ActiveUIDocument, Status.Contains("Link"), True)
                            Maps.Add(New PLink.ElementMap With {.DestinationUniqueID = Picked.UniqueId, .DestinationID = Picked.Id.ToString(), .DestinationDocumentName = DocName(Picked.Document)})
                        Next
                        Linker.PickedListOfElementsElementMap = Maps
                        Dim Map As PLink.ElementMap = Linker.PickedElementsElementMap
                        Map.DestinationUniqueID = "<Multiple Elements Selected>"
                        Linker.PickedElementsElementMap = Map
                    Case "GetCreationLocation"
                        PlaceMatchingElement(Linker, App)
                        Linker.StatusCommand = "DoneGetCreationLocation"
                    Case Else
                        Exit Do
                End Select
            Catch ex As Autodesk.Revit.Exceptions.OperationCanceledException
                Linker.StatusCommand = ""
            End Try
        Loop
        Linker.Dispose()
    End Sub

    Private ChosenNodes As TreeNode()

    ''' <summary>The element (or elements) the user picks in the model, or in a linked model.</summary>
    Private Function PickedElements(UIDoc As UIDocument, InLink As Boolean, Several As Boolean) As List(Of Element)
        Dim Kind As ObjectType = If(InLink, ObjectType.LinkedElement, ObjectType.Element)
        Dim Refs As IList(Of Reference) = If(Several, UIDoc.Selection.PickObjects(Kind, "Select elements"), New List(Of Reference) From {UIDoc.Selection.PickObject(Kind, "Select an element")})
        Dim Picked As New List(Of Element)
        For Each Ref As Reference In Refs
            If InLink Then
                Picked.Add(CType(UIDoc.Document.GetElement(Ref.ElementId), RevitLinkInstance).GetLinkDocument().GetElement(Ref.LinkedElementId))
            Else
                Picked.Add(UIDoc.Document.GetElement(Ref.ElementId))
            End If
        Next
        Return Picked
    End Function

    ''' <summary>The name the linker keeps a model by: the file name of its central model, else of the model itself.</summary>
    Private Function DocName(Doc As Document) As String
        Dim FullName As String = Doc.PathName
        If Doc.IsWorkshared AndAlso Doc.GetWorksharingCentralModelPath() IsNot Nothing Then FullName = ModelPathUtils.ConvertModelPathToUserVisiblePath(Doc.GetWorksharingCentralModelPath())
        Return Path.GetFileName(FullName)
    End Function

    ''' <summary>
    ''' For the match row picked in the form that has a value on one side only: places an element of the family (or
    ''' type) chosen in the tree of the empty side at a point the user picks, with that side's match parameter (and
    ''' second parameter, for "value, value2") set to the row's value, so the saved rules link it.
    ''' </summary>
    Private Sub PlaceMatchingElement(Linker As PLink, App As UIApplication)
        If Linker.ParameterMatchesDataGridView.SelectedCells.Count = 0 Then Exit Sub
        Dim Row As DataGridViewRow = Linker.ParameterMatchesDataGridView.Rows(Linker.ParameterMatchesDataGridView.SelectedCells(0).RowIndex)
        Dim OnSource As Boolean = CStr(Row.Cells(0).EditedFormattedValue) = ""
        Dim ModelName As String = If(OnSource, Linker.Model1ComboBox.Text, Linker.Model2ComboBox.Text)
        Dim Values As String() = CStr(Row.Cells(If(OnSource, 2, 1)).EditedFormattedValue).Split({", "}, 2, StringSplitOptions.None)
        Dim ParamNames As String() = If(OnSource, {Linker.Elem1ParameterComboBox.Text, Linker.Elem1ParameterComboBox2.Text}, {Linker.Elem2ParameterCombobox.Text, Linker.Elem2ParameterCombobox2.Text})
        Dim Doc As Document = App.ActiveUIDocument.Document
        If DocName(Doc) <> ModelName Then
            MsgBox("Elements can only be placed in the active model.  Open '" & ModelName & "' to place this element.", MsgBoxStyle.ApplicationModal, "Place Matching Element")
            Exit Sub
        End If
        Dim Node As TreeNode = ChosenNodes(If(OnSource, 0, 1))
        If Node Is Nothing OrElse Node.Level = 0 Then Exit Sub
        Dim FamilyName As String = If(Node.Level = 1, Node.Text, Node.Parent.Text)
        Dim Symbol As FamilySymbol = New FilteredElementCollector(Doc).OfClass(GetType(FamilySymbol)).Cast(Of FamilySymbol)().FirstOrDefault(Function(S) S.FamilyName = FamilyName AndAlso (Node.Level = 1 OrElse S.Name = Node.Text))
        If Symbol Is Nothing Then Exit Sub
        Dim Point As XYZ = App.ActiveUIDocument.Selection.PickPoint("Pick the location of the new element")
        Dim Tools As New GeneralTools
        Using Trans As New Transaction(Doc, "Place Matching Element")
            Trans.Start()
            Dim NewElement As FamilyInstance = Doc.Create.NewFamilyInstance(Point, Symbol, Autodesk.Revit.DB.Structure.StructuralType.NonStructural)
            For i As Integer = 0 To Math.Min(1, Values.Length - 1)
                If ParamNames(i) <> "" Then Tools.WriteElementParameters(NewElement, "Instance", True, ParamNames(i), Values(i), Trans, Doc, "BottomLeft")
            Next
            Trans.Commit()
        End Using
    End Sub
End Class
