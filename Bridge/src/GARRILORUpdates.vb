' Revit external commands that each launch a matching command class, named without the Update
' prefix, from a sibling add-in assembly, and refresh that assembly first. Each Execute calls
' GetInquiry. It builds the sibling path by swapping the file name inside this assembly's own
' Location, asks CommonRoutines for the network path of the same file name, and hands both paths
' to GetFileUpdates. It then loads the local file with Assembly.LoadFrom, creates the
' "Revit.GARRILOR." type by name and invokes its Execute by reflection with the same
' ExternalCommandData and ElementSet. Every command except UpdatePLinker does nothing when
' GetInquiry returns 3. The middle argument is either Revit's message, copied back afterwards, or
' a fixed string.
Imports System.IO
Imports System.Windows.Forms

Imports Autodesk.Revit
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

''' <summary>
''' Launches Revit.GARRILOR.ModelExport and passes the fixed string "RFProjects" where Revit's
''' message would go, so any message the target sets is never handed back to Revit. With
''' TransactionMode.Manual, Revit opens no transaction around this command, so the loaded command
''' must open and commit its own.
''' </summary>
<TransactionAttribute(TransactionMode.Manual)>
<RegenerationAttribute(RegenerationOption.Manual)>
<JournalingAttribute(JournalingMode.UsingCommandData)>
Public Class UpdateModelExport
    Implements IExternalCommand

    ''' <summary>
    ''' Execute is assigned only on the Inquiry &lt;&gt; 3 path. When GetInquiry returns 3, nothing
    ''' is updated, loaded or run, and the function returns Result's default value.
    ''' </summary>
    Public Function Execute(revit As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute

        Dim Inquiry = GetInquiry()

        ' Only the exact value 3 skips the launch; every other inquiry value proceeds through
        ' update, load and invoke in that order.
        If Inquiry <> 3 Then

            Dim clsName As String = "Revit.GARRILOR.ModelExport"
            ' String.Replace is ordinal and case-sensitive, and it replaces every occurrence. For
            ' example, "...\2027Bridge.dll" becomes "...\2027AddIns.dll" in the same folder. If
            ' the location lacks that exact text, the path is left unchanged and still names this
            ' bridge assembly.
            Dim clsPath As String = GetType(UpdateModelExport).Assembly.Location.Replace("2027Bridge.dll", "2027AddIns.dll")
            Dim nwPath As String

            'Get the path for the dll file.
            Dim cm As New CommonRoutines
            ' The network copy is looked up by bare file name, while the local target is a full
            ' path. GetFileUpdates receives the local path first and the network path second.
            nwPath = cm.GetNetworkPathForDll("2027AddIns.dll")

            'Update the program.
            GetFileUpdates(clsPath, nwPath)

            ' The update call has to come before this line, because LoadFrom reads whatever file
            ' sits at clsPath at this moment. A missing or unreadable file throws here, and the
            ' exception leaves Execute uncaught.
            Dim objAssembly As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(clsPath)
            ' CreateInstance needs the full namespace-qualified type name and a public
            ' parameterless constructor. If no type of that name exists it returns Nothing, and
            ' the GetType call below then throws a NullReferenceException.
            Dim objInstance = objAssembly.CreateInstance(clsName)
            ' An upper bound of 2 gives three slots, matching the target Execute's parameters in
            ' order: command data, message, element set.
            Dim args2(2) As Object
            args2(0) = revit
            args2(1) = "RFProjects"
            args2(2) = elements
            ' InvokeMember finds a public method named Execute at run time by name and argument
            ' types, so the target needs no compile-time link to this assembly. An exception
            ' inside the target arrives wrapped in a TargetInvocationException. Converting the
            ' returned Object to Result implicitly requires Option Strict Off.
            Dim result2 As Result = objInstance.GetType().InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod,
                                                                Nothing, objInstance, args2)

            ' Assigning to the function name sets the return value, so the target's Result reaches
            ' Revit unchanged.
            Execute = result2

        End If

    End Function

End Class

''' <summary>
''' Launches Revit.GARRILOR.ElementTag through the same sequence as UpdateModelExport, including the
''' fixed "RFProjects" argument in the message slot.
''' </summary>
<TransactionAttribute(TransactionMode.Manual)>
<RegenerationAttribute(RegenerationOption.Manual)>
<JournalingAttribute(JournalingMode.UsingCommandData)>
Public Class UpdateElementTag
    Implements IExternalCommand

    Public Function Execute(revit As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute

        ' With an inquiry value of 3, this command returns without running ElementTag or updating
        ' its assembly.
        Dim Inquiry = GetInquiry()

        If Inquiry <> 3 Then

            Dim clsName As String = "Revit.GARRILOR.ElementTag"
            Dim clsPath As String = GetType(UpdateElementTag).Assembly.Location.Replace("2027Bridge.dll", "2027AddIns.dll")
            Dim nwPath As String

            'Get the path for the dll file.
            Dim cm As New CommonRoutines
            nwPath = cm.GetNetworkPathForDll("2027AddIns.dll")

            'Update the program.
            GetFileUpdates(clsPath, nwPath)

            Dim objAssembly As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(clsPath)
            Dim objInstance = objAssembly.CreateInstance(clsName)
            Dim args2(2) As Object
            args2(0) = revit
            ' Fixed text goes in the message slot, so nothing is read back from args2(1) after the
            ' call.
            args2(1) = "RFProjects"
            args2(2) = elements
            Dim result2 As Result = objInstance.GetType().InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod,
                                                                Nothing, objInstance, args2)

            Execute = result2

        End If

    End Function

End Class

''' <summary>
''' Launches Revit.GARRILOR.FreeMove and forwards Revit's own message, so the target can report text
''' back to Revit.
''' </summary>
<TransactionAttribute(TransactionMode.Manual)>
<RegenerationAttribute(RegenerationOption.Manual)>
<JournalingAttribute(JournalingMode.UsingCommandData)>
Public Class UpdateFreeMove
    Implements IExternalCommand

    Public Function Execute(revit As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute

        ' As in the other gated commands, an inquiry value of 3 leaves Execute unassigned.
        Dim Inquiry = GetInquiry()

        If Inquiry <> 3 Then


            Dim clsName As String = "Revit.GARRILOR.FreeMove"
            Dim clsPath As String = GetType(UpdateFreeMove).Assembly.Location.Replace("2027Bridge.dll", "2027AddIns.dll")
            Dim nwPath As String

            'Get the path for the dll file.
            Dim cm As New CommonRoutines
            nwPath = cm.GetNetworkPathForDll("2027AddIns.dll")

            'Update the program.
            GetFileUpdates(clsPath, nwPath)

            Dim objAssembly As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(clsPath)
            Dim objInstance = objAssembly.CreateInstance(clsName)
            Dim args2(2) As Object
            args2(0) = revit
            ' The caller's message is the slot's starting value. If the target's second parameter
            ' is ByRef, InvokeMember writes the target's final string back into this same array
            ' slot.
            args2(1) = message
            args2(2) = elements
            Dim result2 As Result = objInstance.GetType().InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod,
                                                                Nothing, objInstance, args2)
            ' Copying args2(1) back into the ByRef message is the only way the target's text
            ' reaches Revit. Without this line, Revit would see the message it passed in.
            message = CStr(args2(1))

            Execute = result2

        End If

    End Function

End Class

''' <summary>
''' Message-forwarding launcher for Revit.GARRILOR.CircuitTagForSchedule; it follows UpdateFreeMove
''' step for step.
''' </summary>
<TransactionAttribute(TransactionMode.Manual)>
<RegenerationAttribute(RegenerationOption.Manual)>
<JournalingAttribute(JournalingMode.UsingCommandData)>
Public Class UpdateCircuitTagForSchedule
    Implements IExternalCommand

    Public Function Execute(revit As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute

        Dim Inquiry = GetInquiry()

        If Inquiry <> 3 Then

            Dim clsName As String = "Revit.GARRILOR.CircuitTagForSchedule"
            ' The type used for GetType only selects which assembly's Location is read, and here
            ' that is this class's own assembly.
            Dim clsPath As String = GetType(UpdateCircuitTagForSchedule).Assembly.Location.Replace("2027Bridge.dll", "2027AddIns.dll")
            Dim nwPath As String

            'Get the path for the dll file.
            Dim cm As New CommonRoutines
            nwPath = cm.GetNetworkPathForDll("2027AddIns.dll")

            'Update the program.
            GetFileUpdates(clsPath, nwPath)

            Dim objAssembly As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(clsPath)
            Dim objInstance = objAssembly.CreateInstance(clsName)
            Dim args2(2) As Object
            args2(0) = revit
            args2(1) = message
            args2(2) = elements
            Dim result2 As Result = objInstance.GetType().InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod,
                                                                Nothing, objInstance, args2)
            ' Reads back the message slot after the target returns, so any text the target set
            ' reaches Revit.
            message = CStr(args2(1))

            Execute = result2

        End If

    End Function

End Class

''' <summary>
''' Message-forwarding launcher for Revit.GARRILOR.RaytraceMoveToClosestWall.
''' </summary>
<TransactionAttribute(TransactionMode.Manual)>
<RegenerationAttribute(RegenerationOption.Manual)>
<JournalingAttribute(JournalingMode.UsingCommandData)>
Public Class UpdateRaytraceMoveToClosestWall
    Implements IExternalCommand

    Public Function Execute(revit As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute

        Dim Inquiry = GetInquiry()

        If Inquiry <> 3 Then

            Dim clsName As String = "Revit.GARRILOR.RaytraceMoveToClosestWall"
            Dim clsPath As String = GetType(UpdateRaytraceMoveToClosestWall).Assembly.Location.Replace("2027Bridge.dll", "2027AddIns.dll")
            Dim nwPath As String

            'Get the path for the dll file.
            Dim cm As New CommonRoutines
            nwPath = cm.GetNetworkPathForDll("2027AddIns.dll")

            'Update the program.
            GetFileUpdates(clsPath, nwPath)

            ' The assembly is loaded again on every run from the path that GetFileUpdates was just
            ' given.
            Dim objAssembly As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(clsPath)
            Dim objInstance = objAssembly.CreateInstance(clsName)
            Dim args2(2) As Object
            args2(0) = revit
            args2(1) = message
            args2(2) = elements
            Dim result2 As Result = objInstance.GetType().InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod,
                                                                Nothing, objInstance, args2)
            ' The message copy-back happens only after a normal return; if InvokeMember throws,
            ' this line is skipped.
            message = CStr(args2(1))

            Execute = result2

        End If

    End Function

End Class

''' <summary>
''' Message-forwarding launcher for Revit.GARRILOR.RaytraceElementCreatorSub.
''' </summary>
<TransactionAttribute(TransactionMode.Manual)>
<RegenerationAttribute(RegenerationOption.Manual)>
<JournalingAttribute(JournalingMode.UsingCommandData)>
Public Class UpdateRaytraceElementCreatorSub
    Implements IExternalCommand

    Public Function Execute(revit As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute

        Dim Inquiry = GetInquiry()

        If Inquiry <> 3 Then

            Dim clsName As String = "Revit.GARRILOR.RaytraceElementCreatorSub"
            Dim clsPath As String = GetType(UpdateRaytraceElementCreatorSub).Assembly.Location.Replace("2027Bridge.dll", "2027AddIns.dll")
            Dim nwPath As String

            'Get the path for the dll file.
            Dim cm As New CommonRoutines
            nwPath = cm.GetNetworkPathForDll("2027AddIns.dll")

            'Update the program.
            GetFileUpdates(clsPath, nwPath)

            Dim objAssembly As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(clsPath)
            ' The type name must match the target assembly's namespace and class exactly, or the
            ' invoke step below fails.
            Dim objInstance = objAssembly.CreateInstance(clsName)
            Dim args2(2) As Object
            args2(0) = revit
            args2(1) = message
            args2(2) = elements
            Dim result2 As Result = objInstance.GetType().InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod,
                                                                Nothing, objInstance, args2)
            message = CStr(args2(1))

            Execute = result2

        End If

    End Function

End Class

''' <summary>
''' Message-forwarding launcher for Revit.GARRILOR.OpenSelectedLink.
''' </summary>
<TransactionAttribute(TransactionMode.Manual)>
<RegenerationAttribute(RegenerationOption.Manual)>
<JournalingAttribute(JournalingMode.UsingCommandData)>
Public Class UpdateOpenSelectedLink
    Implements IExternalCommand

    Public Function Execute(revit As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute

        Dim Inquiry = GetInquiry()

        If Inquiry <> 3 Then


            Dim clsName As String = "Revit.GARRILOR.OpenSelectedLink"
            ' This spells the file 2027Addins.dll. Replace copies the inserted text as written,
            ' and Windows file names are case-insensitive by default, so it names the same file as
            ' 2027AddIns.dll.
            Dim clsPath As String = GetType(UpdateOpenSelectedLink).Assembly.Location.Replace("2027Bridge.dll", "2027Addins.dll")
            Dim nwPath As String

            'Get the path for the dll file.
            Dim cm As New CommonRoutines
            ' The network lookup gets the same spelling as the local path, so both paths passed to
            ' GetFileUpdates end in identical text.
            nwPath = cm.GetNetworkPathForDll("2027Addins.dll")

            'Update the program.
            GetFileUpdates(clsPath, nwPath)

            Dim objAssembly As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(clsPath)
            Dim objInstance = objAssembly.CreateInstance(clsName)
            Dim args2(2) As Object
            args2(0) = revit
            args2(1) = message
            args2(2) = elements
            Dim result2 As Result = objInstance.GetType().InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod,
                                                                Nothing, objInstance, args2)
            message = CStr(args2(1))

            Execute = result2

        End If

    End Function

End Class

''' <summary>
''' Message-forwarding launcher for Revit.GARRILOR.ReloadCADLink.
''' </summary>
<TransactionAttribute(TransactionMode.Manual)>
<RegenerationAttribute(RegenerationOption.Manual)>
<JournalingAttribute(JournalingMode.UsingCommandData)>
Public Class UpdateReloadCADLink
    Implements IExternalCommand

    Public Function Execute(revit As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute

        Dim Inquiry = GetInquiry()

        If Inquiry <> 3 Then


            Dim clsName As String = "Revit.GARRILOR.ReloadCADLink"
            Dim clsPath As String = GetType(UpdateReloadCADLink).Assembly.Location.Replace("2027Bridge.dll", "2027Addins.dll")
            Dim nwPath As String

            'Get the path for the dll file.
            Dim cm As New CommonRoutines
            nwPath = cm.GetNetworkPathForDll("2027Addins.dll")

            'Update the program.
            GetFileUpdates(clsPath, nwPath)

            ' The local path is loaded after the update, as in every command here.
            Dim objAssembly As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(clsPath)
            Dim objInstance = objAssembly.CreateInstance(clsName)
            Dim args2(2) As Object
            args2(0) = revit
            args2(1) = message
            args2(2) = elements
            Dim result2 As Result = objInstance.GetType().InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod,
                                                                Nothing, objInstance, args2)
            message = CStr(args2(1))

            Execute = result2

        End If

    End Function

End Class

''' <summary>
''' Message-forwarding launcher for Revit.GARRILOR.OtherTool2.
''' </summary>
<TransactionAttribute(TransactionMode.Manual)>
<RegenerationAttribute(RegenerationOption.Manual)>
<JournalingAttribute(JournalingMode.UsingCommandData)>
Public Class UpdateOtherTool2
    Implements IExternalCommand

    Public Function Execute(revit As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute

        Dim Inquiry = GetInquiry()

        If Inquiry <> 3 Then

            Dim clsName As String = "Revit.GARRILOR.OtherTool2"
            Dim clsPath As String = GetType(UpdateOtherTool2).Assembly.Location.Replace("2027Bridge.dll", "2027Addins.dll")
            Dim nwPath As String

            'Get the path for the dll file.
            Dim cm As New CommonRoutines
            nwPath = cm.GetNetworkPathForDll("2027Addins.dll")

            'Update the program.
            GetFileUpdates(clsPath, nwPath)

            Dim objAssembly As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(clsPath)
            Dim objInstance = objAssembly.CreateInstance(clsName)
            Dim args2(2) As Object
            args2(0) = revit
            args2(1) = message
            args2(2) = elements
            Dim result2 As Result = objInstance.GetType().InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod,
                                                                Nothing, objInstance, args2)
            ' Copies the target's final message back for Revit.
            message = CStr(args2(1))

            Execute = result2

        End If

    End Function

End Class

''' <summary>
''' Message-forwarding launcher for Revit.GARRILOR.SetRevitIniValues.
''' </summary>
<TransactionAttribute(TransactionMode.Manual)>
<RegenerationAttribute(RegenerationOption.Manual)>
<JournalingAttribute(JournalingMode.UsingCommandData)>
Public Class UpdateSetRevitIniValues
    Implements IExternalCommand

    Public Function Execute(revit As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute

        Dim Inquiry = GetInquiry()

        If Inquiry <> 3 Then

            Dim clsName As String = "Revit.GARRILOR.SetRevitIniValues"
            Dim clsPath As String = GetType(UpdateSetRevitIniValues).Assembly.Location.Replace("2027Bridge.dll", "2027Addins.dll")
            Dim nwPath As String

            'Get the path for the dll file.
            Dim cm As New CommonRoutines
            nwPath = cm.GetNetworkPathForDll("2027Addins.dll")

            'Update the program.
            GetFileUpdates(clsPath, nwPath)

            Dim objAssembly As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(clsPath)
            Dim objInstance = objAssembly.CreateInstance(clsName)
            Dim args2(2) As Object
            args2(0) = revit
            args2(1) = message
            args2(2) = elements
            ' Passing the same ExternalCommandData and ElementSet lets the target work on the
            ' session and selection that Revit gave this command.
            Dim result2 As Result = objInstance.GetType().InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod,
                                                                Nothing, objInstance, args2)
            message = CStr(args2(1))

            Execute = result2

        End If

    End Function

End Class

''' <summary>
''' Launches Revit.GARRILOR.CreateViewsAndSheets with the fixed string "DLRUD" in the message slot.
''' </summary>
<TransactionAttribute(TransactionMode.Manual)>
<RegenerationAttribute(RegenerationOption.Manual)>
<JournalingAttribute(JournalingMode.UsingCommandData)>
Public Class UpdateCreateViewsAndSheets
    Implements IExternalCommand

    Public Function Execute(revit As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute

        Dim Inquiry = GetInquiry()

        If Inquiry <> 3 Then


            Dim clsName As String = "Revit.GARRILOR.CreateViewsAndSheets"
            ' Every class in this file lives in the same assembly, so GetType(UpdateOtherTool2)
            ' yields the same Location, and the same derived path, as this class's own type would.
            Dim clsPath As String = GetType(UpdateOtherTool2).Assembly.Location.Replace("2027Bridge.dll", "2027Addins.dll")
            Dim nwPath As String

            'Get the path for the dll file.
            Dim cm As New CommonRoutines
            nwPath = cm.GetNetworkPathForDll("2027Addins.dll")

            'Update the program.
            GetFileUpdates(clsPath, nwPath)

            Dim objAssembly As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(clsPath)
            Dim objInstance = objAssembly.CreateInstance(clsName)
            Dim args2(2) As Object
            args2(0) = revit
            ' Because fixed text is passed, Revit's message is left exactly as it arrived.
            args2(1) = "DLRUD"
            args2(2) = elements
            Dim result2 As Result = objInstance.GetType().InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod,
                                                                Nothing, objInstance, args2)

            Execute = result2

        End If

    End Function

End Class

''' <summary>
''' Launches Revit.GARRILOR.DXL with the fixed string "DLRUD", the same argument
''' UpdateCreateViewsAndSheets sends.
''' </summary>
<TransactionAttribute(TransactionMode.Manual)>
<RegenerationAttribute(RegenerationOption.Manual)>
<JournalingAttribute(JournalingMode.UsingCommandData)>
Public Class UpdateDXL
    Implements IExternalCommand

    Public Function Execute(revit As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute

        Dim Inquiry = GetInquiry()

        If Inquiry <> 3 Then

            Dim clsName As String = "Revit.GARRILOR.DXL"
            Dim clsPath As String = GetType(UpdateDXL).Assembly.Location.Replace("2027Bridge.dll", "2027Addins.dll")
            Dim nwPath As String

            'Get the path for the dll file.
            Dim cm As New CommonRoutines
            nwPath = cm.GetNetworkPathForDll("2027Addins.dll")

            'Update the program.
            GetFileUpdates(clsPath, nwPath)

            Dim objAssembly As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(clsPath)
            Dim objInstance = objAssembly.CreateInstance(clsName)
            Dim args2(2) As Object
            args2(0) = revit
            ' Nothing is read back from args2(1) here, so any message the target sets is dropped.
            args2(1) = "DLRUD"
            args2(2) = elements
            Dim result2 As Result = objInstance.GetType().InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod,
                                                                Nothing, objInstance, args2)

            Execute = result2

        End If

    End Function

End Class

''' <summary>
''' This is the only command here that runs its target even when GetInquiry returns 3; the inquiry
''' value chooses the second argument instead of gating the launch.
''' </summary>
<TransactionAttribute(TransactionMode.Manual)>
<RegenerationAttribute(RegenerationOption.Manual)>
<JournalingAttribute(JournalingMode.UsingCommandData)>
Public Class UpdatePLinker
    Implements IExternalCommand

    Public Function Execute(revit As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute

        ' The inquiry is read first but used only to pick the argument below.
        Dim Inquiry = GetInquiry()

        Dim clsName As String = "Revit.GARRILOR.PLinker"
        Dim clsPath As String = GetType(UpdatePLinker).Assembly.Location.Replace("2027Bridge.dll", "2027Addins.dll")
        Dim nwPath As String

        'Get the path for the dll file.
        Dim cm As New CommonRoutines
        nwPath = cm.GetNetworkPathForDll("2027Addins.dll")

        'Update the program.
        GetFileUpdates(clsPath, nwPath)

        Dim objAssembly As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(clsPath)
        Dim objInstance = objAssembly.CreateInstance(clsName)
        Dim args2(2) As Object
        args2(0) = revit
        ' An inquiry of 3 sends "UpdateOnly" and any other value sends "RFProjects". The message
        ' slot is not copied back in either case.
        If Inquiry = 3 Then
            args2(1) = "UpdateOnly"
        Else
            args2(1) = "RFProjects"
        End If
        args2(2) = elements
        Dim result2 As Result = objInstance.GetType().InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod,
                                                                Nothing, objInstance, args2)

        ' Every path reaches this assignment, so this command always returns the target's Result
        ' rather than a default.
        Execute = result2

    End Function

End Class

''' <summary>
''' Message-forwarding launcher for Revit.GARRILOR.RaytraceMoveDown.
''' </summary>
<TransactionAttribute(TransactionMode.Manual)>
<RegenerationAttribute(RegenerationOption.Manual)>
<JournalingAttribute(JournalingMode.UsingCommandData)>
Public Class UpdateRaytraceMoveDown
    Implements IExternalCommand

    Public Function Execute(revit As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute

        Dim Inquiry = GetInquiry()

        If Inquiry <> 3 Then

            Dim clsName As String = "Revit.GARRILOR.RaytraceMoveDown"
            Dim clsPath As String = GetType(UpdateRaytraceMoveDown).Assembly.Location.Replace("2027Bridge.dll", "2027Addins.dll")
            Dim nwPath As String

            'Get the path for the dll file.
            Dim cm As New CommonRoutines
            nwPath = cm.GetNetworkPathForDll("2027Addins.dll")

            'Update the program.
            GetFileUpdates(clsPath, nwPath)

            Dim objAssembly As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(clsPath)
            Dim objInstance = objAssembly.CreateInstance(clsName)
            Dim args2(2) As Object
            args2(0) = revit
            args2(1) = message
            args2(2) = elements
            Dim result2 As Result = objInstance.GetType().InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod,
                                                                Nothing, objInstance, args2)
            ' Copies the target's final message back for Revit.
            message = CStr(args2(1))

            Execute = result2

        End If

    End Function

End Class

''' <summary>
''' Message-forwarding launcher for Revit.GARRILOR.RaytraceMoveUp, with the same gate, update, load
''' and copy-back sequence.
''' </summary>
<TransactionAttribute(TransactionMode.Manual)>
<RegenerationAttribute(RegenerationOption.Manual)>
<JournalingAttribute(JournalingMode.UsingCommandData)>
Public Class UpdateRaytraceMoveUp
    Implements IExternalCommand

    Public Function Execute(revit As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute

        Dim Inquiry = GetInquiry()

        If Inquiry <> 3 Then

            Dim clsName As String = "Revit.GARRILOR.RaytraceMoveUp"
            Dim clsPath As String = GetType(UpdateRaytraceMoveUp).Assembly.Location.Replace("2027Bridge.dll", "2027Addins.dll")
            Dim nwPath As String

            'Get the path for the dll file.
            Dim cm As New CommonRoutines
            nwPath = cm.GetNetworkPathForDll("2027Addins.dll")

            'Update the program.
            GetFileUpdates(clsPath, nwPath)

            Dim objAssembly As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(clsPath)
            Dim objInstance = objAssembly.CreateInstance(clsName)
            Dim args2(2) As Object
            args2(0) = revit
            args2(1) = message
            args2(2) = elements
            Dim result2 As Result = objInstance.GetType().InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod,
                                                                Nothing, objInstance, args2)
            message = CStr(args2(1))

            Execute = result2

        End If

    End Function

End Class


''' <summary>
''' Message-forwarding launcher for Revit.GARRILOR.CADLineWeightFile.
''' </summary>
<TransactionAttribute(TransactionMode.Manual)>
<RegenerationAttribute(RegenerationOption.Manual)>
<JournalingAttribute(JournalingMode.UsingCommandData)>
Public Class UpdateCADLineWeightFile
    Implements IExternalCommand

    Public Function Execute(revit As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute

        Dim Inquiry = GetInquiry()

        If Inquiry <> 3 Then


            Dim clsName As String = "Revit.GARRILOR.CADLineWeightFile"
            ' The path comes from UpdateOtherTool2's assembly, which is this same assembly, so the
            ' result matches the other commands.
            Dim clsPath As String = GetType(UpdateOtherTool2).Assembly.Location.Replace("2027Bridge.dll", "2027Addins.dll")
            Dim nwPath As String

            'Get the path for the dll file.
            Dim cm As New CommonRoutines
            nwPath = cm.GetNetworkPathForDll("2027Addins.dll")

            'Update the program.
            GetFileUpdates(clsPath, nwPath)

            Dim objAssembly As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(clsPath)
            Dim objInstance = objAssembly.CreateInstance(clsName)
            Dim args2(2) As Object
            args2(0) = revit
            args2(1) = message
            args2(2) = elements
            Dim result2 As Result = objInstance.GetType().InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod,
                                                                Nothing, objInstance, args2)
            ' Copies the target's final message back before returning its Result.
            message = CStr(args2(1))

            Execute = result2

        End If

    End Function

End Class
