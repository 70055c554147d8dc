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
            ' The dialog is modal. Any exception it raises is discarded, and the command reports
            ' Succeeded either way.
            SelectOpenDocForm.ShowDialog()
        Catch ex As Exception

        End Try

        Return Result.Succeeded
    End Function
End Class
