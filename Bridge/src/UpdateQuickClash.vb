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
''' Revit honours these attributes for the class: manual transactions, manual regeneration, and
''' no command data in journals.
''' </summary>
<TransactionAttribute(TransactionMode.Manual), RegenerationAttribute(RegenerationOption.Manual), JournalingAttribute(JournalingMode.NoCommandData)>
Public Class UpdateQuickClash
    Implements IExternalCommand

    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        'dim stuff 
        Dim UUseCase, UProgram As String

        'check for license
        Dim iStat As Integer = GetInquiry()
        ' A status of 3 ends the command before any path is built or any library is touched.
        If iStat = 3 Then Return Nothing

        'what are we? This is in the revit.uidll! Need both though because current is bridge or we may run a command just in the bridge someday
        'Try to open main dll add in from Bridge dll add in: Revit.UIDLL or Revit.Commands...
        UUseCase = "Revit.GARRILOR.QuickClash"

        ' QuickClash is loaded from the ParameterXfmr library, the same library file as the
        ' parameter modifier command.
        UProgram = System.Reflection.Assembly.GetExecutingAssembly.Location.Replace("2027Bridge.dll", "2027ParameterXfmr.dll")
        Dim UpdateProgramNetwork As String
        Dim MyCommonRoutines As New CommonRoutines
        ' This path names the same ParameterXfmr file that the local path above was built
        ' with.
        UpdateProgramNetwork = MyCommonRoutines.GetNetworkPathForDll("2027ParameterXfmr.dll")

        'now get file updates if UpdaterPath...
        GetFileUpdates(UProgram, UpdateProgramNetwork)

        'LoadFrom usecase, program
        Dim asmbly = System.Reflection.Assembly.LoadFrom(UProgram)
        ' The type name includes the namespace Revit.GARRILOR, which must be the namespace of
        ' the class inside the loaded library.
        Dim usecaseobject = asmbly.CreateInstance(UUseCase) 'with usecase, i.e. Revit.Commands.Updatetagger

        ' The loaded Execute receives the Revit data, the fixed text "RFProjects", and the
        ' element set, and its return value is passed back to Revit.
        Return usecaseobject.GetType().InvokeMember("Execute", System.Reflection.BindingFlags.InvokeMethod, Nothing, usecaseobject, New Object() {revit, "RFProjects", elements})

    End Function
End Class
