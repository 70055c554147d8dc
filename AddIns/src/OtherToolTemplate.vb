Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.NoCommandData)> _
Public Class OtherToolTemplate
    Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData, _
                            ByRef message As String, ByVal elements As ElementSet) As Result _
                            Implements IExternalCommand.Execute

        Dim UIApp As UIApplication = revit.Application
        Dim CurrentDoc As Document = UIApp.ActiveUIDocument.Document

        ' Manual transaction mode means the command must open its own transaction before it
        ' changes the model. Here it starts and commits the transaction with no change in between,
        ' so the document is left as it was.
        Dim acTrans As New Transaction(CurrentDoc, "OtherTool2")

        acTrans.Start()

        acTrans.Commit()
        Return Result.Succeeded
    End Function
End Class
