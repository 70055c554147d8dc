Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

''' <summary>Takes the selected elements off the circuits they are on.</summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class RemoveFromCkt
    Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        ' The toolbox checks the licence before it calls ExecuteCustomToolbox; the External Tools entry checks it here.
        If GetInquiry() = 3 Then Return Result.Cancelled
        RemoveSelection(revit.Application)
        Return Result.Succeeded
    End Function

    Public Sub ExecuteCustomToolbox(ByVal Message As String, ByVal revitUIApp As UIApplication)
        If Not Message.Contains("RFCustomToolbox") Then
            MessageBox.Show("Error in Tool Request", "Error in Tool Request")
        ElseIf Not Message.Contains(Diagnostics.Process.GetCurrentProcess.Id.ToString) Then
            MessageBox.Show("Revit Call Error", "Revit Call Error")
        Else
            RemoveSelection(revitUIApp)
        End If
    End Sub

    Private Sub RemoveSelection(ByVal MyApp As UIApplication)
        Dim Doc As Document = MyApp.ActiveUIDocument.Document
        Dim Selected As New ElementSet
        For Each Id In MyApp.ActiveUIDocument.Selection.GetElementIds()
            If TypeOf Doc.GetElement(Id) Is FamilyInstance AndAlso CType(Doc.GetElement(Id), FamilyInstance).MEPModel IsNot Nothing Then Selected.Insert(Doc.GetElement(Id))
        Next
        If Selected.IsEmpty Then
            MsgBox("Select elements on a circuit first.", MsgBoxStyle.ApplicationModal, "Remove From Circuit")
            Exit Sub
        End If
        Using Trans As New Transaction(Doc, "Remove From Circuit")
            Trans.Start()
            For Each Circuit In Selected.SelectMany(Function(e) CType(e, FamilyInstance).MEPModel.GetElectricalSystems()).Distinct().ToList()
                If Circuit.Elements.Any(Function(e) Selected.Contains(e)) Then Circuit.RemoveFromCircuit(Selected)
            Next
            Trans.Commit()
        End Using
    End Sub
End Class
