Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

''' <summary>The Parameter Transformer (the bridge's Updateparametermodifier, toolbox "parametertransformer"): opens ParameterXfmrForm.</summary>
<Transaction(TransactionMode.Manual)>
Public Class parametermodifier
    Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        ExecuteCustomToolbox(message, revit.Application)
        Return Result.Succeeded
    End Function

    Public Sub ExecuteCustomToolbox(ByVal message As String, ByVal uiapp As UIApplication)
        Using MyForm As New ParameterXfmrForm(uiapp, message)
            MyForm.ShowDialog()
        End Using
    End Sub
End Class
