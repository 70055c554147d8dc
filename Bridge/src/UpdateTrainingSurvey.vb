#Region "Imports"

Imports System
Imports System.Linq

Imports Autodesk.Revit
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.UI

#End Region

''' <summary>
''' Manual transactions and regeneration mean the loaded tool, not Revit, decides when to start
''' transactions and when to regenerate.
''' </summary>
<TransactionAttribute(TransactionMode.Manual), RegenerationAttribute(RegenerationOption.Manual), JournalingAttribute(JournalingMode.NoCommandData)>
Public Class UpdateTrainingSurvey
    Implements IExternalCommand

    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        'dim stuff 
        Dim UUseCase, UProgram As String

        'check for license
        Dim iStat As Integer = GetInquiry()
        ' The status comes from GetInquiry; other nonzero values such as 1 or 2 still let this
        ' command continue to the load.
        If iStat = 3 Then Return Nothing

        'what are we? This is in the revit.uidll! Need both though because current is bridge or we may run a command just in the bridge someday
        'Try to open main dll add in from Bridge dll add in: Revit.UIDLL or Revit.Commands...
        UUseCase = "Revit.GARRILOR.TrainingSurvey"

        ' The path swaps only the file name text, so a folder name that contains
        ' "2027Bridge.dll" would also be changed by Replace.
        UProgram = System.Reflection.Assembly.GetExecutingAssembly.Location.Replace("2027Bridge.dll", "2027Addins.dll")

        Dim UpdateProgramNetwork As String
        Dim MyCommonRoutines As New CommonRoutines
        ' GetFileUpdates receives this network path next, together with the local path, before
        ' the library is loaded.
        UpdateProgramNetwork = MyCommonRoutines.GetNetworkPathForDll("2027Addins.dll")

        'now get file updates if UpdaterPath...
        GetFileUpdates(UProgram, UpdateProgramNetwork)

        'LoadFrom usecase, program
        Dim asmbly = System.Reflection.Assembly.LoadFrom(UProgram)
        ' LoadFrom places the library in the process, so later runs of this command use the
        ' same loaded assembly.
        Dim usecaseobject = asmbly.CreateInstance(UUseCase) 'with usecase, i.e. Revit.Commands.Updatetagger

        ' InvokeMember finds the public Execute by name; the three arguments must fit its
        ' parameters in order, or the call throws.
        Dim args As Object() = New Object() {revit, message, elements}
        Dim res = usecaseobject.GetType().InvokeMember("Execute", System.Reflection.BindingFlags.InvokeMethod, Nothing, usecaseobject, args)
        message = CStr(args(1))
        Return res

    End Function
End Class
