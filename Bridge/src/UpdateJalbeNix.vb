Imports Autodesk.Revit.UI

''' <summary>
''' Run by the ribbon's StartJalbeNixHandler: checks the licence like the other Update* commands, then
''' loads 2027ParameterXfmr.dll from this folder and runs its JalbeNix task runner.
''' </summary>
Public Class UpdateJalbeNix

    Public Function Execute(ByVal uiapp As UIApplication) As Result
        If GetInquiry() = 3 Then Return Result.Cancelled

        Dim clsPath As String = GetType(UpdateJalbeNix).Assembly.Location.Replace("2027Bridge.dll", "2027ParameterXfmr.dll")
        Dim cm As New CommonRoutines
        GetFileUpdates(clsPath, cm.GetNetworkPathForDll("2027ParameterXfmr.dll"))

        Dim objInstance = System.Reflection.Assembly.LoadFrom(clsPath).CreateInstance("Revit.GARRILOR.JalbeNix")
        Return objInstance.GetType().InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, objInstance, New Object() {uiapp})
    End Function

End Class
