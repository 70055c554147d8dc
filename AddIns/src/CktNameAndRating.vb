Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.UI

''' <summary>
''' Spare rating and rename: the selected spare circuits (circuits with nothing on them) are named SPARE and get the
''' breaker rating the user enters.
''' </summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class CktNameAndRating
    Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        RenameSpares(revit.Application)
        Return Result.Succeeded
    End Function

    Public Sub ExecuteCustomToolbox(ByVal Message As String, ByVal revitUIApp As UIApplication)
        If Not Message.Contains("RFCustomToolbox") Then
            MessageBox.Show("Error in Tool Request", "Error in Tool Request")
        ElseIf Not Message.Contains(Diagnostics.Process.GetCurrentProcess.Id.ToString) Then
            MessageBox.Show("Revit Call Error", "Revit Call Error")
        Else
            RenameSpares(revitUIApp)
        End If
    End Sub

    Private Sub RenameSpares(ByVal MyApp As UIApplication)
        Dim Doc As Document = MyApp.ActiveUIDocument.Document
        Dim Spares = MyApp.ActiveUIDocument.Selection.GetElementIds().Select(Function(i) TryCast(Doc.GetElement(i), ElectricalSystem)).Where(Function(c) c IsNot Nothing AndAlso c.Elements.IsEmpty).ToList()
        If Spares.Count = 0 Then
            MsgBox("Select spare circuits first.", MsgBoxStyle.ApplicationModal, "Spare Rating Rename")
            Exit Sub
        End If
        Dim Rating As Double
        If Not Double.TryParse(InputBox("Breaker rating (A) of the " & Spares.Count & " spare circuits:", "Spare Rating Rename", "20"), Rating) Then Exit Sub
        Using Trans As New Transaction(Doc, "Spare Rating Rename")
            Trans.Start()
            For Each Spare In Spares
                Spare.LoadName = "SPARE"
                Spare.Rating = Rating
            Next
            Trans.Commit()
        End Using
    End Sub
End Class
