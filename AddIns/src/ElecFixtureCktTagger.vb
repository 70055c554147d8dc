Imports Autodesk.Revit.UI
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB


''' <summary>
''' Manual transaction mode leaves any model changes to the CircuitTagPlacer dialog, which receives
''' the full command data.
''' </summary>
<Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)>
<Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class ElecFixtureCktTagger
    Implements IExternalCommand
    Public Function Execute(revit As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim MyCircuitTagPlacer As New CircuitTagPlacer(revit)
        ' Errors from the dialog are returned through message with a failed result, and the
        ' dialog is released once it closes.
        Try
            MyCircuitTagPlacer.ShowDialog()
        Catch ex As Exception
            message = ex.Message
            Return Result.Failed
        Finally
            MyCircuitTagPlacer.Dispose()
        End Try
        Return Result.Succeeded
    End Function
End Class
