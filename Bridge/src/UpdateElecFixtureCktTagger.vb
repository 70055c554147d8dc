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
''' Revit reads these attributes: the command opens its own transactions, triggers regeneration
''' itself, and writes no command data to journals.
''' </summary>
<TransactionAttribute(TransactionMode.Manual), RegenerationAttribute(RegenerationOption.Manual), JournalingAttribute(JournalingMode.NoCommandData)>
Public Class UpdateElecFixtureCktTagger
    Implements IExternalCommand

    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        'dim stuff 
        Dim UUseCase, UProgram As String

        'check for license
        Dim iStat As Integer = GetInquiry()
        ' Only status 3 stops the command, and GetInquiry has already shown the licence dialog
        ' by then; every other status lets it go on to load the tool.
        If iStat = 3 Then Return Nothing

        'what are we? This is in the revit.uidll! Need both though because current is bridge or we may run a command just in the bridge someday
        'Try to open main dll add in from Bridge dll add in: Revit.UIDLL or Revit.Commands...
        UUseCase = "Revit.GARRILOR.ElecFixtureCktTagger"

        ' The library path is the location of the assembly holding UpdateOtherTool2 with its
        ' file name swapped, so ...\Tools\X2027Bridge.dll becomes ...\Tools\X2027Addins.dll;
        ' if that text is not in the path, the path is left unchanged.
        UProgram = GetType(UpdateOtherTool2).Assembly.Location.Replace("2027Bridge.dll", "2027Addins.dll")

        Dim UpdateProgramNetwork As String
        Dim MyCommonRoutines As New CommonRoutines
        ' The network copy is found by bare file name, so this text must match the name used
        ' in the Replace above.
        UpdateProgramNetwork = MyCommonRoutines.GetNetworkPathForDll("2027Addins.dll")

        'now get file updates if UpdaterPath...
        GetFileUpdates(UProgram, UpdateProgramNetwork)

        'LoadFrom usecase, program
        Dim asmbly = System.Reflection.Assembly.LoadFrom(UProgram)
        ' CreateInstance returns Nothing unless the full type name, namespace included,
        ' matches a type in the loaded library.
        Dim usecaseobject = asmbly.CreateInstance(UUseCase) 'with usecase, i.e. Revit.Commands.Updatetagger

        ' The loaded Execute is late bound and gets the same three arguments; its return value
        ' becomes this command's Result, and the text it writes into message is copied back.
        Dim Args As Object() = {revit, message, elements}
        Dim UseCaseResult As Autodesk.Revit.UI.Result = usecaseobject.GetType().InvokeMember("Execute", System.Reflection.BindingFlags.InvokeMethod, Nothing, usecaseobject, Args)
        message = CStr(Args(1))
        Return UseCaseResult

    End Function
End Class
