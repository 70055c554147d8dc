Imports System.Runtime.CompilerServices
Imports Autodesk.Revit
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Reflection

''' <summary>
''' Forwards three Revit commands to different classes in 2027AddIns.dll: ShowSelection,
''' CktNameAndRating and FamilyParamScheduler. Each takes the same path as the other bridge
''' commands: a GetInquiry status check, a FileRoutines.GetFileUpdates refresh of the local
''' library from the path CommonRoutines gives, Assembly.LoadFrom, creation of the named class
''' and a reflection call to its Execute. Unlike the tagging and 3D-view commands, the first two
''' pass Revit's own message on instead of a mode string.
''' </summary>
<TransactionAttribute(TransactionMode.Manual)>
<RegenerationAttribute(RegenerationOption.Manual)>
<JournalingAttribute(JournalingMode.NoCommandData)>
Public Class UpdateShowSelection
    Implements IExternalCommand

    ''' <summary>
    ''' Revit hands in message, and it is passed on as the tool's second argument; any value the
    ''' tool writes back to parameters(1) is copied into message for Revit.
    ''' </summary>
    Public Function Execute(ByVal revit As ExternalCommandData,
                      ByRef message As String,
                      ByVal elements As ElementSet) _
                  As Result Implements IExternalCommand.Execute

        Dim iqu As Integer = FileRoutines.GetInquiry()

        If iqu = 3 Then
        Else
            ' The class created differs for each command in this file, so each command depends
            ' on a different name being present in the library.
            Dim workingClassName As String = "Revit.GARRILOR.ShowSelection"

            Dim updatingDllFilePath As String = GetType(UpdateShowSelection).Assembly.Location.Replace("2027Bridge.dll", "2027AddIns.dll")
            Dim cr As New CommonRoutines
            Dim revitAddinsPath As String = cr.GetNetworkPathForDll("2027AddIns.dll")

            Call FileRoutines.GetFileUpdates(updatingDllFilePath, revitAddinsPath)

            Dim updatingAssemblyFile As Assembly = Assembly.LoadFrom(updatingDllFilePath)

            Dim workingClass As Object = updatingAssemblyFile.CreateInstance(workingClassName)
            Dim parameters As Object() = New Object(2) {}
            parameters(0) = revit
            ' Forwards the caller's message exactly as received rather than a selector, so the
            ' tool sees whatever Revit placed there before the call.
            parameters(1) = message
            parameters(2) = elements

            Dim GetResult As Result = workingClass.GetType().InvokeMember("Execute",
                BindingFlags.InvokeMethod, Nothing, workingClass, parameters)
            message = CStr(parameters(1))
            Return GetResult

        End If

    End Function

End Class

<TransactionAttribute(TransactionMode.Manual)>
<RegenerationAttribute(RegenerationOption.Manual)>
<JournalingAttribute(JournalingMode.NoCommandData)>
Public Class UpdateCktNameAndRating
    Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData,
                     ByRef message As String,
                     ByVal elements As ElementSet) _
                 As Result Implements IExternalCommand.Execute

        Dim iqu As Integer = FileRoutines.GetInquiry()

        If iqu = 3 Then
        Else
            ' CktNameAndRating has its own entry class, but all commands load the same local
            ' 2027AddIns.dll, so refreshing it for one refreshes the file the others load.
            Dim workingClassName As String = "Revit.GARRILOR.CktNameAndRating"

            Dim updatingDllFilePath As String = GetType(UpdateCktNameAndRating).Assembly.Location.Replace("2027Bridge.dll", "2027AddIns.dll")
            Dim cr As New CommonRoutines
            Dim revitAddinsPath As String = cr.GetNetworkPathForDll("2027AddIns.dll")

            Call FileRoutines.GetFileUpdates(updatingDllFilePath, revitAddinsPath)

            Dim updatingAssemblyFile As Assembly = Assembly.LoadFrom(updatingDllFilePath)

            Dim workingClass As Object = updatingAssemblyFile.CreateInstance(workingClassName)
            Dim parameters As Object() = New Object(2) {}
            parameters(0) = revit
            parameters(1) = message
            parameters(2) = elements

            Dim GetResult As Result = workingClass.GetType().InvokeMember("Execute",
               BindingFlags.InvokeMethod, Nothing, workingClass, parameters)
            message = CStr(parameters(1))
            Return GetResult

        End If

    End Function

End Class

''' <summary>
''' Unlike its two neighbours, this command passes the fixed string RFProjects in the message
''' slot.
''' </summary>
<TransactionAttribute(TransactionMode.Manual)>
<RegenerationAttribute(RegenerationOption.Manual)>
<JournalingAttribute(JournalingMode.NoCommandData)>
Public Class UpdateFamilyParamScheduler
    Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData,
                      ByRef message As String,
                      ByVal elements As ElementSet) _
                  As Result Implements IExternalCommand.Execute

        Dim iqu As Integer = FileRoutines.GetInquiry()

        If iqu = 3 Then
        Else
            Dim workingClassName As String = "Revit.GARRILOR.FamilyParamScheduler"

            Dim updatingDllFilePath As String = GetType(UpdateFamilyParamScheduler).Assembly.Location.Replace("2027Bridge.dll", "2027AddIns.dll")
            Dim cr As New CommonRoutines
            Dim revitAddinsPath As String = cr.GetNetworkPathForDll("2027AddIns.dll")

            Call FileRoutines.GetFileUpdates(updatingDllFilePath, revitAddinsPath)

            Dim updatingAssemblyFile As Assembly = Assembly.LoadFrom(updatingDllFilePath)

            ' If the class is missing from the library, CreateInstance gives Nothing, and the
            ' next GetType call fails before anything is invoked.
            Dim workingClass As Object = updatingAssemblyFile.CreateInstance(workingClassName)
            Dim parameters As Object() = New Object(2) {}
            parameters(0) = revit
            parameters(1) = "RFProjects"
            parameters(2) = elements

            ' The returned Object is converted to Result for Revit. The Return sits inside the
            ' Else, so a status of 3 still leaves this function without one.
            Dim GetResult As Result = workingClass.GetType().InvokeMember("Execute",
                BindingFlags.InvokeMethod, Nothing, workingClass, parameters)
            Return GetResult
        End If

    End Function

End Class
