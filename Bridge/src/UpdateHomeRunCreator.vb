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
''' The attributes have the same meaning as on the other update commands: manual transactions
''' and regeneration, with no journal data.
''' </summary>
<TransactionAttribute(TransactionMode.Manual), RegenerationAttribute(RegenerationOption.Manual), JournalingAttribute(JournalingMode.NoCommandData)>
Public Class UpdateHomeRunCreator
    Implements IExternalCommand

    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        'dim stuff 
        Dim UUseCase, UProgram As String

        'check for license
        Dim iStat As Integer = GetInquiry()
        ' Nothing converts to the default value of the Result enum, so the command ends
        ' without loading anything when the status is 3.
        If iStat = 3 Then Return Nothing

        'what are we? This is in the revit.uidll! Need both though because current is bridge or we may run a command just in the bridge someday
        'Try to open main dll add in from Bridge dll add in: Revit.UIDLL or Revit.Commands...
        UUseCase = "Revit.GARRILOR.HomeRunCreator"

        ' GetExecutingAssembly is the running bridge file itself, so the tool library must sit
        ' in the same folder with "2027Addins.dll" in place of "2027Bridge.dll".
        UProgram = System.Reflection.Assembly.GetExecutingAssembly.Location.Replace("2027Bridge.dll", "2027Addins.dll")

        Dim UpdateProgramNetwork As String
        Dim MyCommonRoutines As New CommonRoutines
        ' The network path is resolved from the same file name that the local path was built
        ' with, so both point to one library.
        UpdateProgramNetwork = MyCommonRoutines.GetNetworkPathForDll("2027Addins.dll")

        'now get file updates if UpdaterPath...
        GetFileUpdates(UProgram, UpdateProgramNetwork)

        'LoadFrom usecase, program
        Dim asmbly = System.Reflection.Assembly.LoadFrom(UProgram)
        ' The object is built with its parameterless constructor, so the named type must have
        ' one for this to succeed.
        Dim usecaseobject = asmbly.CreateInstance(UUseCase) 'with usecase, i.e. Revit.Commands.Updatetagger

        ' The result of the HomeRunCreator run is passed straight back to Revit, and arguments
        ' are matched to its Execute by position.
        Dim args As Object() = New Object() {revit, message, elements}
        Dim res = usecaseobject.GetType().InvokeMember("Execute", System.Reflection.BindingFlags.InvokeMethod, Nothing, usecaseobject, args)
        message = CStr(args(1))
        Return res

    End Function
End Class
