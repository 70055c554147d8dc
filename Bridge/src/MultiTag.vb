Imports System.Runtime.CompilerServices
Imports Autodesk.Revit
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Reflection

''' <summary>
''' Forwards seven Revit external commands to one class, Revit.GARRILOR.MultiTag, in the
''' separately loaded 2027AddIns.dll. The commands differ only in the selector string each puts
''' in the message slot. Every Execute runs the same fixed order of steps: read
''' FileRoutines.GetInquiry, build the local library path from this assembly's own location, get
''' the share path from CommonRoutines, let FileRoutines.GetFileUpdates refresh the local file,
''' then load it and call MultiTag's Execute by reflection. Nothing is shared between commands
''' or between runs, since each call builds its own CommonRoutines and argument array, and the
''' tool's Result goes back to Revit unchanged.
''' </summary>
<TransactionAttribute(TransactionMode.Manual)>
<RegenerationAttribute(RegenerationOption.Manual)>
<JournalingAttribute(JournalingMode.NoCommandData)>
Public Class UpdateMultiTagMechHex
    Implements IExternalCommand

    ''' <summary>
    ''' The Result comes from the loaded MultiTag tool, not from this method, and errors raised
    ''' while updating, loading or invoking are not caught here, so they reach Revit directly.
    ''' </summary>
    Public Function Execute(ByVal revit As ExternalCommandData,
                        ByRef message As String,
                        ByVal elements As ElementSet) _
                    As Result Implements IExternalCommand.Execute

        Dim iqu As Integer = FileRoutines.GetInquiry()

        ' GetInquiry is asked on every run, and only the value 3 is acted on. For 3 the If
        ' branch is empty, so nothing is copied, loaded or invoked, and Execute ends without a
        ' Return, which gives Revit the default Result. Any other value, 0 or a negative one
        ' included, takes the Else path.
        If iqu = 3 Then
        Else
            ' This is the full name including the namespace, and CreateInstance matches it
            ' case-sensitively, so renaming or moving MultiTag inside the library breaks every
            ' command here.
            Dim workingClassName As String = "Revit.GARRILOR.MultiTag"

            ' Derives the library path from the bridge's own location, so a path ending in
            ' \2027Bridge.dll becomes the same folder ending in \2027AddIns.dll. Replace is
            ' case-sensitive and changes every occurrence. If the bridge file is not named
            ' exactly 2027Bridge.dll, the path is left unchanged and points back at the bridge
            ' itself.
            Dim updatingDllFilePath As String = GetType(UpdateMultiTagMechHex).Assembly.Location.Replace("2027Bridge.dll", "2027AddIns.dll")
            Dim cr As New CommonRoutines
            ' Asks for the share location of the same file name. A new CommonRoutines is made
            ' on every run and is used for nothing else.
            Dim revitAddinsPath As String = cr.GetNetworkPathForDll("2027AddIns.dll")

            ' Takes the local target first and the share path second. This call must come
            ' before LoadFrom so that the load below reads whatever file this step leaves at
            ' updatingDllFilePath.
            Call FileRoutines.GetFileUpdates(updatingDllFilePath, revitAddinsPath)

            ' LoadFrom loads by file path rather than through this assembly's references, so
            ' the bridge needs no compile-time link to 2027AddIns.dll and the tool is reached
            ' only through reflection.
            Dim updatingAssemblyFile As Assembly = Assembly.LoadFrom(updatingDllFilePath)

            ' CreateInstance uses the public parameterless constructor. It returns Nothing
            ' when no type of that name exists, and in that case the GetType call below throws
            ' a NullReferenceException.
            Dim workingClass As Object = updatingAssemblyFile.CreateInstance(workingClassName)
            ' New Object(2) holds three items, indexes 0 to 2, in the same order as this
            ' method's own parameters; a different count or order leaves InvokeMember with no
            ' matching Execute to call.
            Dim parameters As Object() = New Object(2) {}
            parameters(0) = revit
            ' Puts the selector MechHex in the message slot in place of the caller's message;
            ' this string is the only thing that sets this command apart from the other six.
            parameters(1) = "MechHex"
            parameters(2) = elements

            ' Makes a late-bound call by name. InvokeMember returns Object, which VB converts
            ' to Result on assignment, and any other return type raises InvalidCastException.
            ' Any ByRef change the tool makes lands in parameters(1), which is not copied back
            ' to message.
            Dim GetResult As Result = workingClass.GetType().InvokeMember("Execute",
                BindingFlags.InvokeMethod, Nothing, workingClass, parameters)
            Return GetResult

        End If

    End Function

End Class

''' <summary>
''' Repeats UpdateMultiTagMechHex step for step with the selector MechKey, so any change to the
''' update or load steps has to be made in every class here.
''' </summary>
<TransactionAttribute(TransactionMode.Manual)>
<RegenerationAttribute(RegenerationOption.Manual)>
<JournalingAttribute(JournalingMode.NoCommandData)>
Public Class UpdateMultiTagMechKey
    Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData,
                        ByRef message As String,
                        ByVal elements As ElementSet) _
                    As Result Implements IExternalCommand.Execute

        Dim iqu As Integer = FileRoutines.GetInquiry()

        If iqu = 3 Then
        Else
            Dim workingClassName As String = "Revit.GARRILOR.MultiTag"

            ' GetType(UpdateMultiTagMechKey) only picks the assembly, and all seven classes
            ' sit in the same bridge assembly, so they all resolve to the same 2027AddIns.dll
            ' path.
            Dim updatingDllFilePath As String = GetType(UpdateMultiTagMechKey).Assembly.Location.Replace("2027Bridge.dll", "2027AddIns.dll")
            Dim cr As New CommonRoutines
            Dim revitAddinsPath As String = cr.GetNetworkPathForDll("2027AddIns.dll")

            Call FileRoutines.GetFileUpdates(updatingDllFilePath, revitAddinsPath)

            Dim updatingAssemblyFile As Assembly = Assembly.LoadFrom(updatingDllFilePath)

            Dim workingClass As Object = updatingAssemblyFile.CreateInstance(workingClassName)
            Dim parameters As Object() = New Object(2) {}
            parameters(0) = revit
            parameters(1) = "MechKey"
            parameters(2) = elements

            Dim GetResult As Result = workingClass.GetType().InvokeMember("Execute",
                BindingFlags.InvokeMethod, Nothing, workingClass, parameters)
            Return GetResult

        End If

    End Function

End Class

''' <summary>
''' Sends the selector Light2; nothing else in the sequence differs from the other MultiTag
''' commands.
''' </summary>
<TransactionAttribute(TransactionMode.Manual)>
<RegenerationAttribute(RegenerationOption.Manual)>
<JournalingAttribute(JournalingMode.NoCommandData)>
Public Class UpdateMultiTagLight2
    Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData,
                        ByRef message As String,
                        ByVal elements As ElementSet) _
                    As Result Implements IExternalCommand.Execute

        Dim iqu As Integer = FileRoutines.GetInquiry()

        If iqu = 3 Then
        Else
            Dim workingClassName As String = "Revit.GARRILOR.MultiTag"

            Dim updatingDllFilePath As String = GetType(UpdateMultiTagLight2).Assembly.Location.Replace("2027Bridge.dll", "2027AddIns.dll")
            Dim cr As New CommonRoutines
            Dim revitAddinsPath As String = cr.GetNetworkPathForDll("2027AddIns.dll")

            Call FileRoutines.GetFileUpdates(updatingDllFilePath, revitAddinsPath)

            Dim updatingAssemblyFile As Assembly = Assembly.LoadFrom(updatingDllFilePath)

            Dim workingClass As Object = updatingAssemblyFile.CreateInstance(workingClassName)
            Dim parameters As Object() = New Object(2) {}
            parameters(0) = revit
            parameters(1) = "Light2"
            parameters(2) = elements

            Dim GetResult As Result = workingClass.GetType().InvokeMember("Execute",
                BindingFlags.InvokeMethod, Nothing, workingClass, parameters)
            Return GetResult

        End If

    End Function

End Class

''' <summary>
''' Sends the selector Light3, and whatever Result MultiTag returns for it is the one Revit
''' sees.
''' </summary>
<TransactionAttribute(TransactionMode.Manual)>
<RegenerationAttribute(RegenerationOption.Manual)>
<JournalingAttribute(JournalingMode.NoCommandData)>
Public Class UpdateMultiTagLight3
    Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData,
                        ByRef message As String,
                        ByVal elements As ElementSet) _
                    As Result Implements IExternalCommand.Execute

        Dim iqu As Integer = FileRoutines.GetInquiry()

        If iqu = 3 Then
        Else
            Dim workingClassName As String = "Revit.GARRILOR.MultiTag"

            Dim updatingDllFilePath As String = GetType(UpdateMultiTagLight3).Assembly.Location.Replace("2027Bridge.dll", "2027AddIns.dll")
            Dim cr As New CommonRoutines
            Dim revitAddinsPath As String = cr.GetNetworkPathForDll("2027AddIns.dll")

            Call FileRoutines.GetFileUpdates(updatingDllFilePath, revitAddinsPath)

            Dim updatingAssemblyFile As Assembly = Assembly.LoadFrom(updatingDllFilePath)

            Dim workingClass As Object = updatingAssemblyFile.CreateInstance(workingClassName)
            Dim parameters As Object() = New Object(2) {}
            parameters(0) = revit
            parameters(1) = "Light3"
            parameters(2) = elements

            Dim GetResult As Result = workingClass.GetType().InvokeMember("Execute",
                BindingFlags.InvokeMethod, Nothing, workingClass, parameters)
            Return GetResult

        End If

    End Function

End Class

''' <summary>
''' Sends the selector LightTypeSwitch as one unbroken string through the same argument slot.
''' </summary>
<TransactionAttribute(TransactionMode.Manual)>
<RegenerationAttribute(RegenerationOption.Manual)>
<JournalingAttribute(JournalingMode.NoCommandData)>
Public Class UpdateMultiTagLightTypeSwitch
    Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData,
                        ByRef message As String,
                        ByVal elements As ElementSet) _
                    As Result Implements IExternalCommand.Execute

        Dim iqu As Integer = FileRoutines.GetInquiry()

        If iqu = 3 Then
        Else
            Dim workingClassName As String = "Revit.GARRILOR.MultiTag"

            Dim updatingDllFilePath As String = GetType(UpdateMultiTagLightTypeSwitch).Assembly.Location.Replace("2027Bridge.dll", "2027AddIns.dll")
            Dim cr As New CommonRoutines
            Dim revitAddinsPath As String = cr.GetNetworkPathForDll("2027AddIns.dll")

            Call FileRoutines.GetFileUpdates(updatingDllFilePath, revitAddinsPath)

            Dim updatingAssemblyFile As Assembly = Assembly.LoadFrom(updatingDllFilePath)

            Dim workingClass As Object = updatingAssemblyFile.CreateInstance(workingClassName)
            Dim parameters As Object() = New Object(2) {}
            parameters(0) = revit
            parameters(1) = "LightTypeSwitch"
            parameters(2) = elements

            Dim GetResult As Result = workingClass.GetType().InvokeMember("Execute",
                BindingFlags.InvokeMethod, Nothing, workingClass, parameters)
            Return GetResult

        End If

    End Function

End Class

''' <summary>
''' Sends the selector LightCktSwitch; the bridge does not check the string, so a misspelling is
''' only seen by the tool.
''' </summary>
<TransactionAttribute(TransactionMode.Manual)>
<RegenerationAttribute(RegenerationOption.Manual)>
<JournalingAttribute(JournalingMode.NoCommandData)>
Public Class UpdateMultiTagLightCktSwitch
    Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData,
                        ByRef message As String,
                        ByVal elements As ElementSet) _
                    As Result Implements IExternalCommand.Execute

        Dim iqu As Integer = FileRoutines.GetInquiry()

        If iqu = 3 Then
        Else
            Dim workingClassName As String = "Revit.GARRILOR.MultiTag"

            Dim updatingDllFilePath As String = GetType(UpdateMultiTagLightCktSwitch).Assembly.Location.Replace("2027Bridge.dll", "2027AddIns.dll")
            Dim cr As New CommonRoutines
            Dim revitAddinsPath As String = cr.GetNetworkPathForDll("2027AddIns.dll")

            Call FileRoutines.GetFileUpdates(updatingDllFilePath, revitAddinsPath)

            Dim updatingAssemblyFile As Assembly = Assembly.LoadFrom(updatingDllFilePath)

            Dim workingClass As Object = updatingAssemblyFile.CreateInstance(workingClassName)
            Dim parameters As Object() = New Object(2) {}
            parameters(0) = revit
            parameters(1) = "LightCktSwitch"
            parameters(2) = elements

            Dim GetResult As Result = workingClass.GetType().InvokeMember("Execute",
                BindingFlags.InvokeMethod, Nothing, workingClass, parameters)
            Return GetResult

        End If

    End Function

End Class

''' <summary>
''' Sends the selector LightType. Its spelling and case reach the tool exactly as written,
''' because this code never trims or changes the string.
''' </summary>
<TransactionAttribute(TransactionMode.Manual)>
<RegenerationAttribute(RegenerationOption.Manual)>
<JournalingAttribute(JournalingMode.NoCommandData)>
Public Class UpdateMultiTagLightType
    Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData,
                        ByRef message As String,
                        ByVal elements As ElementSet) _
                    As Result Implements IExternalCommand.Execute

        Dim iqu As Integer = FileRoutines.GetInquiry()

        If iqu = 3 Then
        Else
            Dim workingClassName As String = "Revit.GARRILOR.MultiTag"

            Dim updatingDllFilePath As String = GetType(UpdateMultiTagLightType).Assembly.Location.Replace("2027Bridge.dll", "2027AddIns.dll")
            Dim cr As New CommonRoutines
            Dim revitAddinsPath As String = cr.GetNetworkPathForDll("2027AddIns.dll")

            Call FileRoutines.GetFileUpdates(updatingDllFilePath, revitAddinsPath)

            Dim updatingAssemblyFile As Assembly = Assembly.LoadFrom(updatingDllFilePath)

            Dim workingClass As Object = updatingAssemblyFile.CreateInstance(workingClassName)
            Dim parameters As Object() = New Object(2) {}
            parameters(0) = revit
            parameters(1) = "LightType"
            parameters(2) = elements

            Dim GetResult As Result = workingClass.GetType().InvokeMember("Execute",
                BindingFlags.InvokeMethod, Nothing, workingClass, parameters)
            Return GetResult

        End If

    End Function

End Class
