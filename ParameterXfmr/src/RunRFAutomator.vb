Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

''' <summary>RF Automator (toolbox "rfautomator" and its ribbon button): runs the JalbeNix task list now.</summary>
<Transaction(TransactionMode.Manual)>
Public Class RunRFAutomator
    Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        ' The toolbox checks the licence before it calls ExecuteCustomToolbox; the button checks it here.
        If GetInquiry() = 3 Then Return Result.Cancelled
        ExecuteCustomToolbox(message, revit.Application)
        Return Result.Succeeded
    End Function

    Public Sub ExecuteCustomToolbox(ByVal message As String, ByVal uiapp As UIApplication)
        Dim MyJalbeNix As New JalbeNix
        MyJalbeNix.Execute(uiapp)
    End Sub
End Class
