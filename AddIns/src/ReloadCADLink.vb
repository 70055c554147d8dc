Imports System.Diagnostics
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.Attributes
Imports System.Windows.Forms

<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.NoCommandData)> _
Public Class ReloadCADLink : Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData, _
                     ByRef message As String, ByVal elements As ElementSet) As Result _
                     Implements IExternalCommand.Execute

        Dim MyApp As Autodesk.Revit.UI.UIApplication = revit.Application
        RunNextTasks(MyApp)

        Return Result.Succeeded
    End Function

    Public Sub ExecuteCustomToolbox(ByVal Message As String, ByVal revitUIApp As Autodesk.Revit.UI.UIApplication)

        If Message.Contains("RFCustomToolbox") Then
            If Message.Contains(Process.GetCurrentProcess.Id.ToString) Then
                RunNextTasks(revitUIApp)
                Exit Sub
            Else
                MessageBox.Show("Revit Call Error", "Revit Call Error")
                Exit Sub
            End If
        End If
        MessageBox.Show("Error in Tool Request", "Error in Tool Request")
    End Sub
    ''' <summary>
    ''' Finds the external file reference for the single selected element by the same path and
    ''' category-name test that the open command uses. When that reference is a CAD link type, it
    ''' reloads the link.
    ''' </summary>
    Private Sub RunNextTasks(ByVal MyApp As Autodesk.Revit.UI.UIApplication)

        Dim UIapp As UIApplication = MyApp
        Dim UIdoc As UIDocument = UIapp.ActiveUIDocument
        Dim Currentdoc As Document = UIapp.ActiveUIDocument.Document
        Dim SelectedElement As Element
        Dim acSelElements As ICollection(Of ElementId) = UIdoc.Selection.GetElementIds
        Dim FinalReducedList As New ElementSet
        For Each SelectedID As ElementId In acSelElements
            FinalReducedList.Insert(Currentdoc.GetElement(SelectedID))
        Next

        ' Exactly one selected element is required. Zero or several elements end the routine with
        ' a message, so the outer loop runs only once.
        If FinalReducedList.IsEmpty Then
            MsgBox("Select a linked AutoCAD element first to reload it.", MsgBoxStyle.ApplicationModal, "Reload CAD Link")
            Exit Sub
        ElseIf FinalReducedList.Size > 1 Then
            MsgBox("More than one element selected.  Please select only one element.", MsgBoxStyle.ApplicationModal, "Open Link")
            Exit Sub
        End If

        For Each SelectedElement In FinalReducedList
            ' Reset for each selected element, so the check after the inner loop sees only this
            ' element's result.
            Dim vMatchedPath As String = Nothing
            Dim ExternalRefIds As ICollection(Of ElementId) = ExternalFileUtils.GetAllExternalFileReferences(Currentdoc)

            For Each vElementId As ElementId In ExternalRefIds
                ' Get the ExternalFileReference associated with this id
                Dim ref_ As ExternalFileReference = ExternalFileUtils.GetExternalFileReference(Currentdoc, vElementId)

                ' Get some properties of the ExternalFileReference. All have the same properties
                Dim myType As ExternalFileReferenceType = ref_.ExternalFileReferenceType
                Dim modelPath As ModelPath = ref_.GetAbsolutePath()
                Dim userVisiblePath As String = ModelPathUtils.ConvertModelPathToUserVisiblePath(modelPath)

                ' Matches when the selected element's category name equals the file name of the
                ' reference's user-visible path. For example, category "Site.dwg" matches "C:\Cad\Site.dwg".
                ' The first match ends the search.
                If String.Equals(System.IO.Path.GetFileName(userVisiblePath), SelectedElement.Category.Name, StringComparison.OrdinalIgnoreCase) Then
                    ' we found the matching CAD link
                    Dim LinkedElement As Element = Currentdoc.GetElement(vElementId)

                    ' The matched reference may belong to a non-CAD element. In that case the cast
                    ' gives Nothing and the match is recorded without any reload or confirmation.
                    Dim LinkedCadType As CADLinkType = TryCast(LinkedElement, CADLinkType)
                    If LinkedCadType IsNot Nothing Then
                        ' Manual transaction mode means the reload needs its own transaction.
                        ' Committing it records the change as one undoable step named "Reload
                        ' Link".
                        Dim vReloadTransaction As New Transaction(Currentdoc, "Reload Link")
                        vReloadTransaction.Start()
                        Dim vLoadResult As LinkLoadResult = LinkedCadType.Reload()
                        If Not LinkLoadResult.IsCodeSuccess(vLoadResult.LoadResult) Then
                            vReloadTransaction.RollBack()
                            MsgBox("Could not reload link.", MsgBoxStyle.ApplicationModal, "Reload Link")
                        Else
                            vReloadTransaction.Commit()

                            MsgBox("Done Reloading Link.", MsgBoxStyle.ApplicationModal, "Reload Link")
                        End If
                    End If

                    ' A path is recorded on any match, so the "Could not find link" message
                    ' appears only when no reference file name equals the category name.
                    vMatchedPath = userVisiblePath
                    Exit For
                End If
            Next vElementId

            If vMatchedPath Is Nothing Then
                MsgBox("Could not find link associated with selected element.", MsgBoxStyle.ApplicationModal, "Reload CAD Link")
                Exit Sub
            End If

        Next

    End Sub
End Class
