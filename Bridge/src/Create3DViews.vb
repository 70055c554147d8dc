Imports System.Runtime.CompilerServices
Imports Autodesk.Revit
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Reflection

''' <summary>
''' Forwards six Revit commands to Revit.GARRILOR.Create3DViews in 2027AddIns.dll, each naming a
''' mode through the string argument: an empty string, LevelOnly, DrawBox - ShowCutPlane,
''' DrawBox, SelectedItems or Ceiling. Each run checks the GetInquiry status and refreshes the
''' local library from its share location through FileRoutines.GetFileUpdates. It then loads the
''' library with Assembly.LoadFrom, creates the class by name and invokes its Execute with
''' Revit's command data, the mode string and the element set. The tool's Result goes straight
''' back to Revit, and nothing is kept between runs.
''' </summary>
<TransactionAttribute(TransactionMode.Manual)>
<RegenerationAttribute(RegenerationOption.Manual)>
<JournalingAttribute(JournalingMode.NoCommandData)>
Public Class UpdateCreate3DViews
    Implements IExternalCommand

    ''' <summary>
    ''' TransactionMode.Manual means Revit opens no transaction around this Execute. The loaded
    ''' tool receives the same ExternalCommandData, so any model change it makes needs a
    ''' transaction it starts itself.
    ''' </summary>
    Public Function Execute(ByVal revit As ExternalCommandData,
                            ByRef message As String,
                            ByVal elements As ElementSet) _
                        As Result Implements IExternalCommand.Execute

        ' The status check comes before any file work, so when it stops the command, the share
        ' is never contacted and the library is not loaded in that run.
        Dim iqu As Integer = FileRoutines.GetInquiry()

        ' Only 3 stops the command, and any other value, even an unexpected one, goes on to
        ' update and invoke.
        If iqu = 3 Then
        Else
            Dim workingClassName As String = "Revit.GARRILOR.Create3DViews"

            ' Uses the assembly holding this class, which is the bridge. Only the file name is
            ' swapped and the folder is kept, so the updated library has to sit beside the
            ' bridge file.
            Dim updatingDllFilePath As String = GetType(UpdateCreate3DViews).Assembly.Location.Replace("2027Bridge.dll", "2027AddIns.dll")
            Dim cr As New CommonRoutines
            Dim revitAddinsPath As String = cr.GetNetworkPathForDll("2027AddIns.dll")

            ' The update is attempted on every run that passes the status check, not once per
            ' session.
            Call FileRoutines.GetFileUpdates(updatingDllFilePath, revitAddinsPath)

            Dim updatingAssemblyFile As Assembly = Assembly.LoadFrom(updatingDllFilePath)

            ' The class is found by name only at run time, so compiling this bridge cannot
            ' catch a renamed or removed Create3DViews.
            Dim workingClass As Object = updatingAssemblyFile.CreateInstance(workingClassName)
            Dim parameters As Object() = New Object(2) {}
            parameters(0) = revit
            ' Passes an empty string, while each sibling command passes a named mode; what an
            ' empty mode does is decided inside the tool, not here.
            parameters(1) = ""
            parameters(2) = elements

            ' Execute is looked up by name on the created object's runtime type, with
            ' arguments matched to the three-item array. An exception raised inside the tool
            ' reaches Revit wrapped in a TargetInvocationException.
            Dim GetResult As Result = workingClass.GetType().InvokeMember("Execute",
                BindingFlags.InvokeMethod, Nothing, workingClass, parameters)
            Return GetResult

        End If

    End Function

End Class

''' <summary>
''' Passes LevelOnly to the same Create3DViews entry point; apart from that string and the class
''' named in GetType, it matches UpdateCreate3DViews step for step.
''' </summary>
<TransactionAttribute(TransactionMode.Manual)>
<RegenerationAttribute(RegenerationOption.Manual)>
<JournalingAttribute(JournalingMode.NoCommandData)>
Public Class UpdateCreate3DViewsLevelOnly
    Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData,
                            ByRef message As String,
                            ByVal elements As ElementSet) _
                        As Result Implements IExternalCommand.Execute

        Dim iqu As Integer = FileRoutines.GetInquiry()

        If iqu = 3 Then
        Else
            Dim workingClassName As String = "Revit.GARRILOR.Create3DViews"

            Dim updatingDllFilePath As String = GetType(UpdateCreate3DViewsLevelOnly).Assembly.Location.Replace("2027Bridge.dll", "2027AddIns.dll")
            Dim cr As New CommonRoutines
            Dim revitAddinsPath As String = cr.GetNetworkPathForDll("2027AddIns.dll")

            Call FileRoutines.GetFileUpdates(updatingDllFilePath, revitAddinsPath)

            Dim updatingAssemblyFile As Assembly = Assembly.LoadFrom(updatingDllFilePath)

            ' A fresh Create3DViews object is made on each run, so this instance carries no
            ' state over from an earlier click.
            Dim workingClass As Object = updatingAssemblyFile.CreateInstance(workingClassName)
            Dim parameters As Object() = New Object(2) {}
            parameters(0) = revit
            parameters(1) = "LevelOnly"
            parameters(2) = elements

            Dim GetResult As Result = workingClass.GetType().InvokeMember("Execute",
                BindingFlags.InvokeMethod, Nothing, workingClass, parameters)
            Return GetResult

        End If

    End Function

End Class

''' <summary>
''' Passes DrawBox - ShowCutPlane, spaces and hyphen included, as one string; nothing here trims
''' or changes it, so the tool receives exactly those characters.
''' </summary>
<TransactionAttribute(TransactionMode.Manual)>
<RegenerationAttribute(RegenerationOption.Manual)>
<JournalingAttribute(JournalingMode.NoCommandData)>
Public Class UpdateCreate3DViewsDrawBoxShowCutPlane
    Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData,
                            ByRef message As String,
                            ByVal elements As ElementSet) _
                        As Result Implements IExternalCommand.Execute

        Dim iqu As Integer = FileRoutines.GetInquiry()

        If iqu = 3 Then
        Else
            Dim workingClassName As String = "Revit.GARRILOR.Create3DViews"

            Dim updatingDllFilePath As String = GetType(UpdateCreate3DViewsDrawBoxShowCutPlane).Assembly.Location.Replace("2027Bridge.dll", "2027AddIns.dll")
            Dim cr As New CommonRoutines
            Dim revitAddinsPath As String = cr.GetNetworkPathForDll("2027AddIns.dll")

            Call FileRoutines.GetFileUpdates(updatingDllFilePath, revitAddinsPath)

            Dim updatingAssemblyFile As Assembly = Assembly.LoadFrom(updatingDllFilePath)

            Dim workingClass As Object = updatingAssemblyFile.CreateInstance(workingClassName)
            Dim parameters As Object() = New Object(2) {}
            parameters(0) = revit
            parameters(1) = "DrawBox - ShowCutPlane"
            parameters(2) = elements

            Dim GetResult As Result = workingClass.GetType().InvokeMember("Execute",
                BindingFlags.InvokeMethod, Nothing, workingClass, parameters)
            Return GetResult

        End If

    End Function

End Class

''' <summary>
''' Passes DrawBox, which is a separate string from the DrawBox - ShowCutPlane passed by the
''' previous command.
''' </summary>
<TransactionAttribute(TransactionMode.Manual)>
<RegenerationAttribute(RegenerationOption.Manual)>
<JournalingAttribute(JournalingMode.NoCommandData)>
Public Class UpdateCreate3DViewsDrawBox
    Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData,
                            ByRef message As String,
                            ByVal elements As ElementSet) _
                        As Result Implements IExternalCommand.Execute

        Dim iqu As Integer = FileRoutines.GetInquiry()

        If iqu = 3 Then
        Else
            Dim workingClassName As String = "Revit.GARRILOR.Create3DViews"

            Dim updatingDllFilePath As String = GetType(UpdateCreate3DViewsDrawBox).Assembly.Location.Replace("2027Bridge.dll", "2027AddIns.dll")
            Dim cr As New CommonRoutines
            Dim revitAddinsPath As String = cr.GetNetworkPathForDll("2027AddIns.dll")

            Call FileRoutines.GetFileUpdates(updatingDllFilePath, revitAddinsPath)

            Dim updatingAssemblyFile As Assembly = Assembly.LoadFrom(updatingDllFilePath)

            Dim workingClass As Object = updatingAssemblyFile.CreateInstance(workingClassName)
            Dim parameters As Object() = New Object(2) {}
            parameters(0) = revit
            parameters(1) = "DrawBox"
            parameters(2) = elements

            Dim GetResult As Result = workingClass.GetType().InvokeMember("Execute",
                BindingFlags.InvokeMethod, Nothing, workingClass, parameters)
            Return GetResult

        End If

    End Function

End Class

''' <summary>
''' Passes SelectedItems. Revit's element set is forwarded unchanged at index 2, together with
''' the command data through which the tool can reach the active document.
''' </summary>
<TransactionAttribute(TransactionMode.Manual)>
<RegenerationAttribute(RegenerationOption.Manual)>
<JournalingAttribute(JournalingMode.NoCommandData)>
Public Class UpdateCreate3DViewsSelectedItems
    Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData,
                            ByRef message As String,
                            ByVal elements As ElementSet) _
                        As Result Implements IExternalCommand.Execute

        Dim iqu As Integer = FileRoutines.GetInquiry()

        If iqu = 3 Then
        Else
            Dim workingClassName As String = "Revit.GARRILOR.Create3DViews"

            Dim updatingDllFilePath As String = GetType(UpdateCreate3DViewsSelectedItems).Assembly.Location.Replace("2027Bridge.dll", "2027AddIns.dll")
            Dim cr As New CommonRoutines
            ' Every command here asks for the same file name, so all six refresh and load the
            ' one library.
            Dim revitAddinsPath As String = cr.GetNetworkPathForDll("2027AddIns.dll")

            Call FileRoutines.GetFileUpdates(updatingDllFilePath, revitAddinsPath)

            Dim updatingAssemblyFile As Assembly = Assembly.LoadFrom(updatingDllFilePath)

            Dim workingClass As Object = updatingAssemblyFile.CreateInstance(workingClassName)
            Dim parameters As Object() = New Object(2) {}
            parameters(0) = revit
            parameters(1) = "SelectedItems"
            parameters(2) = elements

            Dim GetResult As Result = workingClass.GetType().InvokeMember("Execute",
                BindingFlags.InvokeMethod, Nothing, workingClass, parameters)
            Return GetResult

        End If

    End Function

End Class

''' <summary>
''' Passes Ceiling. Like the other five, it returns whatever Result the tool produced, or the
''' default Result when GetInquiry gives 3.
''' </summary>
<TransactionAttribute(TransactionMode.Manual)>
<RegenerationAttribute(RegenerationOption.Manual)>
<JournalingAttribute(JournalingMode.NoCommandData)>
Public Class UpdateCreate3DViewsCeiling
    Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData,
                            ByRef message As String,
                            ByVal elements As ElementSet) _
                        As Result Implements IExternalCommand.Execute

        Dim iqu As Integer = FileRoutines.GetInquiry()

        If iqu = 3 Then
        Else
            Dim workingClassName As String = "Revit.GARRILOR.Create3DViews"

            Dim updatingDllFilePath As String = GetType(UpdateCreate3DViewsCeiling).Assembly.Location.Replace("2027Bridge.dll", "2027AddIns.dll")
            Dim cr As New CommonRoutines
            Dim revitAddinsPath As String = cr.GetNetworkPathForDll("2027AddIns.dll")

            Call FileRoutines.GetFileUpdates(updatingDllFilePath, revitAddinsPath)

            Dim updatingAssemblyFile As Assembly = Assembly.LoadFrom(updatingDllFilePath)

            Dim workingClass As Object = updatingAssemblyFile.CreateInstance(workingClassName)
            Dim parameters As Object() = New Object(2) {}
            parameters(0) = revit
            parameters(1) = "Ceiling"
            parameters(2) = elements

            Dim GetResult As Result = workingClass.GetType().InvokeMember("Execute",
                BindingFlags.InvokeMethod, Nothing, workingClass, parameters)
            Return GetResult

        End If

    End Function

End Class
