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
''' The attributes leave transaction and regeneration control to the code and record no command
''' data in the journal.
''' </summary>
<TransactionAttribute(TransactionMode.Manual), RegenerationAttribute(RegenerationOption.Manual), JournalingAttribute(JournalingMode.NoCommandData)>
Public Class UpdateIncludeCircuitsInSelection
    Implements IExternalCommand

    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        'dim stuff 
        Dim UUseCase, UProgram As String

        'check for license
        Dim iStat As Integer = GetInquiry()
        ' The command returns at once on status 3, after the licence form from GetInquiry has
        ' been closed.
        If iStat = 3 Then Return Nothing

        'what are we? This is in the revit.uidll! Need both though because current is bridge or we may run a command just in the bridge someday
        'Try to open main dll add in from Bridge dll add in: Revit.UIDLL or Revit.Commands...
        UUseCase = "Revit.GARRILOR.IncludeCircuitsInSelection"

        ' The library path is based on the assembly that holds Updateparametermodifier, then
        ' "2027Bridge.dll" is swapped for "2027Addins.dll".
        UProgram = GetType(Updateparametermodifier).Assembly.Location.Replace("2027Bridge.dll", "2027Addins.dll")

        Dim UpdateProgramNetwork As String
        Dim MyCommonRoutines As New CommonRoutines
        ' The network location is resolved by the same Addins file name as the local path, so
        ' the update step works on one library.
        UpdateProgramNetwork = MyCommonRoutines.GetNetworkPathForDll("2027Addins.dll")

        'now get file updates if UpdaterPath...
        GetFileUpdates(UProgram, UpdateProgramNetwork)

        'LoadFrom usecase, program
        Dim asmbly = System.Reflection.Assembly.LoadFrom(UProgram)
        ' The IncludeCircuitsInSelection class is looked up in the Addins library, not in the
        ' ParameterXfmr library used by the parameter tool.
        Dim usecaseobject = asmbly.CreateInstance(UUseCase) 'with usecase, i.e. Revit.Commands.Updatetagger

        ' As with the parameter modifier, "RFProjects" is passed as the second argument in
        ' place of the caller's message.
        Return usecaseobject.GetType().InvokeMember("Execute", System.Reflection.BindingFlags.InvokeMethod, Nothing, usecaseobject, New Object() {revit, "RFProjects", elements})

    End Function
End Class
