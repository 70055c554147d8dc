Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

''' <summary>Opens RaytraceElementCopy in its element-creating mode, which creates the link's windows in the host walls.</summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class RaytraceElementCreatorSub
    Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim Creator As New RaytraceElementCopy(revit, "RaytraceCopyWindows")
        Creator.ShowDialog()
        Return Result.Succeeded
    End Function
End Class
