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
''' Same attributes as the other commands, but unlike them this one runs no licence check before
''' loading its tool.
''' </summary>
<TransactionAttribute(TransactionMode.Manual), RegenerationAttribute(RegenerationOption.Manual), JournalingAttribute(JournalingMode.NoCommandData)>
Public Class UpdateAshraeViewer
    Implements IExternalCommand

    ''' <summary>
    ''' Execute goes straight to building the library path and never calls GetInquiry.
    ''' </summary>
    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        'dim stuff 
        Dim UUseCase, UProgram As String

        'what are we? This is in the revit.uidll! Need both though because current is bridge or we may run a command just in the bridge someday
        'Try to open main dll add in from Bridge dll add in: Revit.UIDLL or Revit.Commands...
        UUseCase = "ADNPlugin.Revit.RMEAshraeViewer.AshraeGraphicsCommand"

        ' Here the bridge file name is replaced by a library whose name is not built from the
        ' version year.
        UProgram = System.Reflection.Assembly.GetExecutingAssembly.Location.Replace("2027Bridge.dll", "ADNPlugin-RMEAshraeViewer.dll")

        Dim UpdateProgramNetwork As String
        Dim MyCommonRoutines As New CommonRoutines
        ' The network copy is resolved by the same library file name, and it is the source for
        ' the first-time copy below.
        UpdateProgramNetwork = MyCommonRoutines.GetNetworkPathForDll("ADNPlugin-RMEAshraeViewer.dll")

        ' On first use the library is copied from the network into the bridge folder; FileCopy
        ' throws if the network file cannot be read.
        If System.IO.File.Exists(UProgram) = False Then
            FileCopy(UpdateProgramNetwork, UProgram)
        End If

        ' The second check guards the load. If the library is still absent, the function ends
        ' without a Return and gives the default Result.
        If System.IO.File.Exists(UProgram) Then


            'now get file updates if UpdaterPath...
            GetFileUpdates(UProgram, UpdateProgramNetwork)

            'LoadFrom usecase, program
            Dim asmbly = System.Reflection.Assembly.LoadFrom(UProgram)
            ' The class name is the full type name in the ADNPlugin namespace, which differs
            ' from the Revit.GARRILOR names used by the other commands.
            Dim usecaseobject = asmbly.CreateInstance(UUseCase) 'with usecase, i.e. Revit.Commands.Updatetagger

            ' The viewer's Execute is called with the caller's own message, not "RFProjects",
            ' and its result goes back to Revit.
            Dim args As Object() = New Object() {revit, message, elements}
            Dim res = usecaseobject.GetType().InvokeMember("Execute", System.Reflection.BindingFlags.InvokeMethod, Nothing, usecaseobject, args)
            message = CStr(args(1))
            Return res
        End If

    End Function
End Class
