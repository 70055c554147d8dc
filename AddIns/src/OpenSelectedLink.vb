Imports System.Diagnostics
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.Attributes
Imports System.Windows.Forms
Imports System.IO

<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.NoCommandData)> _
Public Class OpenSelectedLink : Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData, _
                     ByRef message As String, ByVal elements As ElementSet) As Result _
                     Implements IExternalCommand.Execute

        Dim MyApp As Autodesk.Revit.UI.UIApplication = revit.Application
        ' Both entry points lead to RunNextTasks, which uses whichever application object it is
        ' given.
        RunNextTasks(MyApp)

        Return Result.Succeeded
    End Function

    Public Sub ExecuteCustomToolbox(ByVal Message As String, ByVal revitUIApp As Autodesk.Revit.UI.UIApplication)

        If Message.Contains("RFCustomToolbox") Then
            ' Runs the task only when the message has the marker and the current process id.
            ' Otherwise it shows one of the two error boxes below.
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
        ' a message, so the outer loop below runs only once.
        If FinalReducedList.IsEmpty Then
            MsgBox("Select a linked AutoCAD element first to open it for editing in AutoCAD.", MsgBoxStyle.ApplicationModal, "Open CAD Link")
            Exit Sub
        ElseIf FinalReducedList.Size > 1 Then
            MsgBox("More than one element selected.  Please select only one element.", MsgBoxStyle.ApplicationModal, "Open Link")
            Exit Sub
        End If

        Dim vMatchedPath As String
        ' vMatchedPath starts as Nothing and is set only on a match, which is how the check after
        ' the inner loop detects that nothing matched.
        For Each SelectedElement In FinalReducedList
            ' Gets the ids of every element in the document that refers to an external file. Each
            ' id is then tested in turn.
            Dim ExternalRefIds As ICollection(Of ElementId) = ExternalFileUtils.GetAllExternalFileReferences(Currentdoc)

            For Each vElementId As ElementId In ExternalRefIds
                ' Get the ExternalFileReference associated with this id
                Dim vElement As Element = Currentdoc.GetElement(vElementId)
                Dim ref_ As ExternalFileReference = ExternalFileUtils.GetExternalFileReference(Currentdoc, vElementId)

                ' Get some properties of the ExternalFileReference. All have the same properties
                Dim myType As ExternalFileReferenceType = ref_.ExternalFileReferenceType
                Dim modelPath As ModelPath = ref_.GetAbsolutePath()
                ' Converts the stored path into the plain text form shown to users, so that its
                ' file name can be compared.
                Dim userVisiblePath As String = ModelPathUtils.ConvertModelPathToUserVisiblePath(modelPath)

                ' A reference matches when its file name equals the selected element's category name.
                ' For example, category "Site.dwg" matches the path "C:\Cad\Site.dwg". The first
                ' match wins.
                If String.Equals(System.IO.Path.GetFileName(userVisiblePath), SelectedElement.Category.Name, StringComparison.OrdinalIgnoreCase) Then
                    vMatchedPath = userVisiblePath
                    Exit For
                End If
            Next vElementId

            If vMatchedPath Is Nothing Then
                MsgBox("Could not find link associated with selected element.", MsgBoxStyle.ApplicationModal, "Open Link")
                Exit Sub
            End If

            ' Dir returns an empty string for a path that does not exist, so the file is opened
            ' only when it is present on disk.
            If Dir(vMatchedPath) <> "" Then
                ' we found a folder path that exists, so we will open that one.
                Call FileRoutines.OpenPathOrWebLink(vMatchedPath)
            Else
                MsgBox("Could not find linked path: " & vbCrLf & vMatchedPath, MsgBoxStyle.ApplicationModal, "Open Link")
            End If

        Next

    End Sub
End Class
