Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.NoCommandData)> _
Public Class RoomTagger : Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData, _
                            ByRef message As String, ByVal elements As ElementSet) As Result _
                            Implements IExternalCommand.Execute

        ' Hands the command data and the "RoomTag" mode string to the picker form, which does the
        ' actual work.
        Dim SelectOpenDocForm As New SelectOpenDocument(revit, "RoomTag")
        Try
            ' The dialog is modal. Any exception it raises is passed back to Revit through the
            ' message, and the command reports Failed.
            SelectOpenDocForm.ShowDialog()
        Catch ex As Exception
            message = ex.Message
            Return Result.Failed
        End Try

        Return Result.Succeeded
    End Function
End Class
