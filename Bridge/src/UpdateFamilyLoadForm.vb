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
''' The short attribute names resolve to the same TransactionAttribute, RegenerationAttribute
''' and JournalingAttribute used by the other commands.
''' </summary>
<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.NoCommandData)>
Public Class UpdateFamilyLoadForm
    Implements IExternalCommand

    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        'dim stuff 
        Dim UUseCase, UProgram As String

        'check for license
        Dim iStat As Integer = GetInquiry()
        ' Status 3 is the only value that returns early; the licence form is modal, so the
        ' user closes it before the command ends.
        If iStat = 3 Then Return Nothing

        'what are we? This is in the revit.uidll! Need both though because current is bridge or we may run a command just in the bridge someday
        'Try to open main dll add in from Bridge dll add in: Revit.UIDLL or Revit.Commands...
        UUseCase = "Revit.GARRILOR.FamilyLoadForm"

        ' The local library is expected beside the bridge file, under the name produced by
        ' swapping "2027Bridge.dll" for "2027Addins.dll".
        UProgram = System.Reflection.Assembly.GetExecutingAssembly.Location.Replace("2027Bridge.dll", "2027Addins.dll")

        Dim UpdateProgramNetwork As String
        Dim MyCommonRoutines As New CommonRoutines
        ' This network path is looked up even when the local file is missing, although it is
        ' only used in the Else branch.
        UpdateProgramNetwork = MyCommonRoutines.GetNetworkPathForDll("2027Addins.dll")

        ' Dir returns an empty string when no normal file exists at the path, so a missing
        ' library shows the notice instead of loading.
        If Dir(UProgram, vbNormal) = "" Then
            ' When this branch is taken the function reaches its end with no Return, so it
            ' yields the default value of Result.
            MsgBox("This tool has not been completed yet and will be updated at a later time.")
        Else
            'now get file updates if UpdaterPath...
            GetFileUpdates(UProgram, UpdateProgramNetwork)

            'LoadFrom usecase, program
            Dim asmbly = System.Reflection.Assembly.LoadFrom(UProgram)
            ' The object is built from the FamilyLoadForm type name, which must match the
            ' class name in the loaded library exactly.
            Dim usecaseobject = asmbly.CreateInstance(UUseCase) 'with usecase, i.e. Revit.Commands.Updatetagger

            ' Revit gets back whatever the loaded Execute returns, after it is converted from
            ' Object to Result.
            Dim args As Object() = New Object() {revit, message, elements}
            Dim res = usecaseobject.GetType().InvokeMember("Execute", System.Reflection.BindingFlags.InvokeMethod, Nothing, usecaseobject, args)
            message = CStr(args(1))
            Return res
        End If



    End Function
End Class
