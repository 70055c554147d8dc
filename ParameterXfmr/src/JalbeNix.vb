Imports System.IO
Imports System.Runtime.InteropServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Events

''' <summary>
''' Reads the tab-separated task file from the user's Documents folder, groups its tasks by model,
''' opens each model that matches the running host version, runs every task for that model, and then
''' decides whether to close documents and end the host process. Execute is the entry point;
''' RunAllJalbeNixTasks and RunAllTasksForModel do the work, and the two event handlers answer
''' dialogs and failures while tasks run. Every method rebuilds the same monthly log path from the
''' Documents folder and the current year and month.
''' </summary>
Public Class JalbeNix

    ''' <summary>
    ''' Cache for the host's main window handle, filled lazily by RevitWndHandle; IntPtr.Zero means
    ''' either not looked up yet or no visible main window was found.
    ''' </summary>
    Private _hWndRevit As IntPtr = IntPtr.Zero

    <DllImport("user32.dll", EntryPoint:="SendMessage", CharSet:=CharSet.Auto, SetLastError:=True)>
    Private Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal msg As Integer, ByVal wParam As Integer, ByVal lParam As IntPtr) As IntPtr
    End Function

    ''' <summary>
    ''' PostMessage puts the message on the window's queue and returns without waiting for it to be
    ''' handled, which is how Execute asks the host window to close while its own call is still
    ''' running.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="PostMessage", CharSet:=CharSet.Auto, SetLastError:=True)>
    Private Shared Function PostMessage(ByVal hWnd As IntPtr, ByVal msg As Integer, ByVal wParam As Integer, ByVal lParam As IntPtr) As IntPtr
    End Function

    ''' <summary>
    ''' Window message posted to the host's main window to ask it to close; it is held as UInteger
    ''' and converted with CInt at the call site because the import takes an Integer.
    ''' </summary>
    Private Shared WM_CLOSE As UInteger = 16

    ' handle of the main window of the current process
    Private ReadOnly Property RevitWndHandle As IntPtr
        Get
            ' The process is queried only while nothing is cached, so a zero handle is looked up
            ' again on every access and a non-zero one is kept for the life of this object.
            ' Process.MainWindowHandle is zero when the process has no visible main window, and
            ' the rest of the class uses that to tell an unattended launch from an interactive
            ' one.
            If _hWndRevit = IntPtr.Zero Then
                Dim CurrentProcess As Process = Process.GetCurrentProcess()
                _hWndRevit = CurrentProcess.MainWindowHandle
            End If
            Return _hWndRevit
        End Get
    End Property

    ' function to start the automation
    Public Function Execute(uiapp As UIApplication) As Result

        ' set log file and create folder if it doesn't exist
        Dim DocumentsPath As String = Nothing
        ' The log folder and the task file both live under the user's Documents folder;
        ' DocumentsPath keeps the Documents root and is reused below to find the task list.
        DocumentsPath = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        Dim myrftoolslogfolder = DocumentsPath & "\RFTools Files\JalbeNix\Logs\"
        ' CreateDirectory creates every missing folder in the path and does nothing when the
        ' folder already exists, so repeating it on each call has no effect after the first.
        Microsoft.VisualBasic.FileIO.FileSystem.CreateDirectory(myrftoolslogfolder)
        ' One log file per month: the name is the year, a dash and the month without zero padding,
        ' so any March gives a name ending in -3_JalbeNixLog.txt, and every method of this
        ' class writes to that same file during the month.
        Dim stJalbeNixLogPath As String = myrftoolslogfolder & DateTime.Now.Year.ToString & "-" & DateTime.Now.Month.ToString & "_JalbeNixLog.txt"

        ' Set when the host has no visible main window; at the end of Execute it makes the process
        ' be killed instead of left running.
        Dim shutdownrevit = False

        'see if Revit is running as a foreground process.  If not, shut it down after processing.
        Dim wndhandle As IntPtr = RevitWndHandle
        ' IntPtr.ToString gives "0" for a zero handle, so this test equals a comparison with
        ' IntPtr.Zero; a zero handle is taken as an unattended launch with no user to close the
        ' host.
        If wndhandle.ToString = "0" Then
            shutdownrevit = True
        End If


        'Time to make the donuts!
        Dim ModelsHaveBeenOpened As Boolean = False
        ' Anything not caught by an inner handler is logged as ERROR RUNNING AUTOMATION and
        ' execution carries on to the shutdown logic after this Try, so a failure while loading or
        ' running tasks still ends an unattended host.
        Try

            'load tasks and models
            Dim RFATaskFilePath As String = DocumentsPath & "\RFTools Files\JalbeNix\JalbeNixTaskList.txt"
            ' Built fresh on each run from the task file. Every non-header line that parses
            ' becomes one task, including tasks for other host versions; those are filtered out
            ' later in RunAllJalbeNixTasks. When the task file does not exist, none of the
            ' block below runs: no handlers are attached and no model is opened.
            Dim ListOfAllRFAutumationTasks As New List(Of JalbeNixTask)
            ListOfAllRFAutumationTasks.Clear()

            'if the TaskList file already exists, add the tasks to the list
            If IO.File.Exists(RFATaskFilePath) Then

                'if other tasks are already open, add those into the task payload too
                Dim AllTasks As String() = System.IO.File.ReadAllLines(RFATaskFilePath)
                ' ReadAllLines has already loaded the whole file into memory, so the later removal
                ' of processed lines from the file does not change what this loop sees.
                For Each CurrentLine In AllTasks
                    ' Run following code on the necessary lines

                    Dim TaskParamArray() As String = CurrentLine.Split(vbTab)
                    ' Fields are tab-separated in a fixed order: model name, central path,
                    ' version, project GUID, model GUID, tool, function, function parameters, C#
                    ' file path, creator, open-detached flag, cloud region, sync flag, leave-open
                    ' flag. Each variable starts empty or False so a short line keeps defaults for
                    ' its missing trailing fields.
                    Dim CurrentModelName As String = ""
                    Dim CurrentCentralModelPath As String = ""
                    Dim CurrentRevitVersion As String = ""
                    Dim CurrentProjectGUID As String = ""
                    Dim CurrentModelGUID As String = ""
                    Dim CurrentTool As String = ""
                    Dim CurrentRFFunction As String = ""
                    Dim CurrentFunctionParameters As String = ""
                    Dim CurrentCSFilePath As String = ""
                    Dim CurrentCreator As String = ""
                    Dim CurrentOpenDetached As Boolean = False
                    Dim CurrentBIM360Region As String = ""
                    Dim CurrentSyncBeforeClose As Boolean = False
                    Dim CurrentLeaveOpen As Boolean = False
                    ' A line that throws while being read is dropped by the empty Catch below, so
                    ' a malformed task never reaches the queue and leaves no log entry.
                    Try
                        ' Each Length test guards the next index. A line with three fields, such
                        ' as Tower, Tower.rvt and 2027 separated by tabs, sets only the name, path
                        ' and version, leaving tool, parameters and all flags at their defaults.
                        CurrentModelName = TaskParamArray(0)
                        If TaskParamArray.Length > 1 Then
                            CurrentCentralModelPath = TaskParamArray(1)
                        End If
                        If TaskParamArray.Length > 2 Then
                            CurrentRevitVersion = TaskParamArray(2)
                        End If
                        If TaskParamArray.Length > 3 Then
                            CurrentProjectGUID = TaskParamArray(3)
                        End If
                        If TaskParamArray.Length > 4 Then
                            CurrentModelGUID = TaskParamArray(4)
                        End If
                        If TaskParamArray.Length > 5 Then
                            CurrentTool = TaskParamArray(5)
                        End If
                        If TaskParamArray.Length > 6 Then
                            CurrentRFFunction = TaskParamArray(6)
                        End If
                        If TaskParamArray.Length > 7 Then
                            CurrentFunctionParameters = TaskParamArray(7)
                        End If
                        If TaskParamArray.Length > 8 Then
                            CurrentCSFilePath = TaskParamArray(8)
                        End If
                        If TaskParamArray.Length > 9 Then
                            CurrentCreator = TaskParamArray(9)
                        End If
                        If TaskParamArray.Length > 10 Then
                            Dim CurrentOpenDetachedText As String = TaskParamArray(10)
                            ' Flags accept only the exact texts "1" or "True"; "true", "yes" or
                            ' anything else leaves the flag False. The sync and leave-open columns
                            ' below follow the same rule.
                            If CurrentOpenDetachedText = "1" Or CurrentOpenDetachedText = "True" Then
                                CurrentOpenDetached = True
                            End If
                        End If
                        If TaskParamArray.Length > 11 Then
                            CurrentBIM360Region = TaskParamArray(11)
                        End If
                        If TaskParamArray.Length > 12 Then
                            Dim CurrentSyncBeforeCloseText As String = TaskParamArray(12)
                            If CurrentSyncBeforeCloseText = "1" Or CurrentSyncBeforeCloseText = "True" Then
                                CurrentSyncBeforeClose = True
                            End If
                        End If
                        If TaskParamArray.Length > 13 Then
                            Dim CurrentLeaveOpenText As String = TaskParamArray(13)
                            If CurrentLeaveOpenText = "1" Or CurrentLeaveOpenText = "True" Then
                                CurrentLeaveOpen = True

                                'if we try to leave a model open of a different version, remember to leave Revit open.
                                If CurrentRevitVersion = uiapp.Application.VersionNumber Then
                                    ModelsHaveBeenOpened = True
                                End If
                            End If
                        End If

                        ' do not read the column header line
                        If CurrentModelName <> "ModelName" Then

                            ' Only a first field of exactly ModelName marks the header; every
                            ' other line, including one with an empty name, becomes a task with
                            ' its fields copied unchanged.
                            Dim CurrentJalbeNixTask As New JalbeNixTask
                            CurrentJalbeNixTask.ModelName = CurrentModelName
                            CurrentJalbeNixTask.CentralPath = CurrentCentralModelPath
                            CurrentJalbeNixTask.RevitVersion = CurrentRevitVersion
                            CurrentJalbeNixTask.ProjectGUID = CurrentProjectGUID
                            CurrentJalbeNixTask.ModelGUID = CurrentModelGUID
                            CurrentJalbeNixTask.Tool = CurrentTool
                            CurrentJalbeNixTask.RFFunction = CurrentRFFunction
                            CurrentJalbeNixTask.FunctionParameters = CurrentFunctionParameters
                            CurrentJalbeNixTask.CSFilePath = CurrentCSFilePath
                            CurrentJalbeNixTask.Creator = CurrentCreator
                            CurrentJalbeNixTask.OpenDetached = CurrentOpenDetached
                            CurrentJalbeNixTask.BIM360CloudRegion = CurrentBIM360Region
                            CurrentJalbeNixTask.SyncBeforeClose = CurrentSyncBeforeClose
                            CurrentJalbeNixTask.LeaveOpen = CurrentLeaveOpen
                            ListOfAllRFAutumationTasks.Add(CurrentJalbeNixTask)

                        End If
                    Catch ex As Exception
                        ' do nothing
                    End Try

                Next


                '***DO THE WORK
                'setup event handling to suppress error messages
                'Suppress message boxes that pop up during processing.
                AddHandler uiapp.DialogBoxShowing, AddressOf AppDialogShowingHandler
                'setup event handling to suppress error messages
                'Suppress failures that pop up during processing.
                AddHandler uiapp.Application.FailuresProcessing, AddressOf Application_FailuresProcessing

                'process tasks
                Dim ListOfIssues As New List(Of String)
                ' The dialog and failure handlers are attached before any model is opened so that
                ' prompts raised while opening, exporting and syncing are answered in code; they
                ' stay attached through the close-down block below.
                ListOfIssues = RunAllJalbeNixTasks(uiapp, ListOfAllRFAutumationTasks)

                ' When no same-version model is to be left open, every document is closed and the
                ' host window is asked to close. Linked documents and the active document are
                ' skipped in the first pass; the active one is relinquished and closed in a second
                ' step.
                If ModelsHaveBeenOpened = False Then
                    ' The whole close-down runs inside one Try, so an error outside the
                    ' per-document handlers, such as uiapp.ActiveUIDocument being Nothing when no
                    ' document is active, is logged as ERROR CLOSING REVIT and skips the close
                    ' request to the window.
                    Try
                        ' CLOSE ALL MODELS TO RELEASE FILES
                        ' --------------------
                        Dim MyRelinquishOptions = New RelinquishOptions(True)
                        '   relinquish all elements that user has borrowed in the project.
                        '' close project which user has borrowed elements 
                        For Each d As Autodesk.Revit.DB.Document In uiapp.Application.Documents
                            ' Each document has its own Try so one failed close does not stop the
                            ' others; messages containing "referenced object" are not logged, and
                            ' every other error is logged as RELINQUISH ERROR even when it came
                            ' from Close.
                            Try
                                ' checked if IsLinked
                                If (d.IsLinked.Equals(False)) Then

                                    'don't close the current model
                                    If d.PathName <> uiapp.ActiveUIDocument.Document.PathName Then

                                        'don't close the current model...check to see...
                                        'edge case, can't do this with the unshared model!
                                        If d.IsWorkshared Then
                                            Try
                                                ' RelinquishOptions(True) releases everything this
                                                ' user has borrowed in the document; a failure here
                                                ' is discarded and the document is closed anyway.
                                                WorksharingUtils.RelinquishOwnership(d, MyRelinquishOptions, Nothing)
                                            Catch ex As Exception
                                                Dim myerror As String = ""
                                            End Try
                                        End If

                                        ' Close(False) closes without saving, so edits made by
                                        ' tasks are dropped unless a task asked for a sync before
                                        ' this point.
                                        d.Close(False)
                                        'delay for a second
                                        Threading.Thread.Sleep(1000)
                                    End If
                                End If

                            Catch ex As Exception
                                Dim closeerror As String = ""
                                If Not ex.Message.Contains("referenced object") Then
                                    WriteorCreateLog(stJalbeNixLogPath, "[Revit " & uiapp.Application.VersionNumber & ": RELINQUISH ERROR]" & vbTab & ex.Message)
                                End If
                            End Try

                        Next

                        ' close active project
                        If Not uiapp.ActiveUIDocument.Document Is Nothing Then
                            'edge case, can't do this with the unshared model!
                            Dim ActiveUIDoc As Autodesk.Revit.DB.Document = uiapp.ActiveUIDocument.Document
                            ' The active document gets the same relinquish-then-close steps; a
                            ' relinquish error is logged under the same "referenced object" rule,
                            ' while any error from Close is swallowed without a log entry.
                            If ActiveUIDoc.IsWorkshared Then
                                Try
                                    WorksharingUtils.RelinquishOwnership(uiapp.ActiveUIDocument.Document, MyRelinquishOptions, Nothing)
                                Catch ex As Exception
                                    Dim activeerror As String = ""
                                    If Not ex.Message.Contains("referenced object") Then
                                        WriteorCreateLog(stJalbeNixLogPath, "[Revit " & uiapp.Application.VersionNumber & ": RELINQUISH ERROR]" & vbTab & ex.Message)
                                    End If
                                End Try
                            End If
                            Try
                                uiapp.ActiveUIDocument.Document.Close(False)
                            Catch ex As Exception
                            End Try
                        End If
                        'delay for a second
                        Threading.Thread.Sleep(1000)

                        ' going to close Revit, make sure to close all Revit docs
                        wndhandle = RevitWndHandle
                        ' The handle is read again through the property. A non-zero handle means a
                        ' window can receive the close request; in an unattended run it stays zero
                        ' and the process is ended by Kill below instead.
                        If wndhandle.ToString <> "0" Then
                            ' Posting rather than sending lets Execute finish and return before
                            ' the host handles the close request; both message arguments are zero.
                            PostMessage(RevitWndHandle, CInt(WM_CLOSE), CInt(IntPtr.Zero), IntPtr.Zero)
                        End If
                    Catch ex As Exception
                        Dim closingerror As String = ""
                        WriteorCreateLog(stJalbeNixLogPath, "[Revit " & uiapp.Application.VersionNumber & ": ERROR CLOSING REVIT]" & vbTab & ex.Message)
                    End Try
                End If

                'remove event handlers
                RemoveHandler uiapp.DialogBoxShowing, AddressOf AppDialogShowingHandler
                ' The same handler methods are removed that were added, so dialogs and failures
                ' later in the session are handled by the host in the usual way again.
                RemoveHandler uiapp.Application.FailuresProcessing, AddressOf Application_FailuresProcessing
            End If

        Catch ex As Exception
            ' The version number in each log prefix tells apart entries written by different
            ' installed host versions that share the one monthly log file.
            WriteorCreateLog(stJalbeNixLogPath, "[Revit " & uiapp.Application.VersionNumber & ": ERROR RUNNING AUTOMATION]" & vbTab & ex.Message)
            ' A failed run hands dialogs and failures back to the host as the end of the block does.
            RemoveHandler uiapp.DialogBoxShowing, AddressOf AppDialogShowingHandler
            RemoveHandler uiapp.Application.FailuresProcessing, AddressOf Application_FailuresProcessing
        End Try

        'close this instance of Revit if this is what opened it
        If shutdownrevit = True Then
            ' Unattended path: the process is killed whether or not models were left open; the
            ' leave-open flag only decides whether an explanatory line is logged first.
            Try
                Dim curProc As Process = System.Diagnostics.Process.GetCurrentProcess()
                If Not curProc Is Nothing Then
                    If ModelsHaveBeenOpened = True Then
                        WriteorCreateLog(stJalbeNixLogPath, "[Revit " & uiapp.Application.VersionNumber & ": INITIATING REVIT CLOSE SINCE IT WAS INITIATED AS A BACKGROUND PROCESS BY THE TASK SCHEDULER OPTION TO RUN EVEN IF LOGGED OFF]" & vbTab)
                    End If
                    ' Kill ends the process without the host's normal shutdown, so anything not
                    ' already synced or saved by a task is lost.
                    curProc.Kill()
                End If
            Catch ex As Exception
                WriteorCreateLog(stJalbeNixLogPath, "[Revit " & uiapp.Application.VersionNumber & ": ERROR CLOSING REVIT]" & vbTab & ex.Message.ToString)
            End Try
        Else
            'this is running as a foreground process and will therefore not quit itself.
            'open the log file for the user
            OpenPathOrWebLink(stJalbeNixLogPath)
            ' Interactive path: after the log is opened for the user, the process is still killed
            ' unless a same-version model was left open. That includes the case where the task
            ' file did not exist, because ModelsHaveBeenOpened then stays False.
            If ModelsHaveBeenOpened = False Then
                Try
                    ' The same kill as the unattended path; any error here is discarded without a
                    ' log entry.
                    Dim curProc As Process = System.Diagnostics.Process.GetCurrentProcess()
                    If Not curProc Is Nothing Then
                        curProc.Kill()
                    End If
                Catch ex As Exception
                    ' do nothing
                End Try
            End If
        End If

        ' return success at this point
        ' if I got this far, I at least got the report generated.
        Return Autodesk.Revit.UI.Result.Succeeded

    End Function

    'run all tasks by looking through the entire list of tasks and find all tasks for each model that has at least 1 task
    Private Function RunAllJalbeNixTasks(uiapp As UIApplication, ByVal ListOfAllJalbeNixTasks As List(Of JalbeNixTask)) As List(Of String)

        ' Messages added here are also written to the log as they are added, so the returned list
        ' repeats the log entries for invalid model paths and failed local copies.
        Dim ListOfIssues As New List(Of String)

        'start by gathering the list of all monitored models
        Dim FirstLaunch As Boolean = False

        'set log file and create folder if it doesn't exist
        Dim DocumentsPath As String = Nothing
        ' Same monthly log path as in Execute, rebuilt locally; DocumentsPath keeps the
        ' Documents root, which is also where new local copies are created below.
        DocumentsPath = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        Dim myrftoolslogfolder = DocumentsPath & "\RFTools Files\JalbeNix\Logs\"
        Microsoft.VisualBasic.FileIO.FileSystem.CreateDirectory(myrftoolslogfolder)
        Dim stJalbeNixLogPath As String = myrftoolslogfolder & DateTime.Now.Year.ToString & "-" & DateTime.Now.Month.ToString & "_JalbeNixLog.txt"

        'start by gathering a list of the latest coordination model from each monitored model
        Dim ListOfAllModels As New List(Of JalbeNixModel)
        ListOfAllModels.Clear()

        'get the list of unique coordination models
        For Each MyTask As JalbeNixTask In ListOfAllJalbeNixTasks
            ' Only tasks whose version text equals the running host's VersionNumber are handled;
            ' tasks for other versions are never removed by this host, because line removal
            ' happens only for tasks it runs.
            If MyTask.RevitVersion = uiapp.Application.VersionNumber Then

                'make an RFModel data holder to add to the list of models
                Dim CurrentJalbeNixModel As JalbeNixModel
                ' The model record copies the identity fields and the per-model flags from this
                ' task, so a model carries the options of the first task seen for it.
                CurrentJalbeNixModel = GetJalbeNixModelFromTask(MyTask)

                'check to see if I've already added the model to the list of models to open & automate
                Dim FoundMatch As Boolean = False
                For Each MyCurrentJalbeNixModel As JalbeNixModel In ListOfAllModels
                    ' Two tasks refer to the same model when central path, model GUID, name,
                    ' project GUID and version all match. A Print Sheets task and a Run C# Code
                    ' task for the same cloud model give one entry, so the model is opened once
                    ' and both tasks run in it, with open-detached, sync-flag and leave-open taken
                    ' from whichever task came first.
                    If MyCurrentJalbeNixModel.CentralPath = CurrentJalbeNixModel.CentralPath And
                        MyCurrentJalbeNixModel.ModelGUID = CurrentJalbeNixModel.ModelGUID And
                        MyCurrentJalbeNixModel.ModelName = CurrentJalbeNixModel.ModelName And
                        MyCurrentJalbeNixModel.ProjectGUID = CurrentJalbeNixModel.ProjectGUID And
                        MyCurrentJalbeNixModel.RevitVersion = CurrentJalbeNixModel.RevitVersion Then
                        FoundMatch = True
                        Exit For
                    End If
                Next

                'add the unique model to the list if this is the first time I've found it
                If FoundMatch = False Then
                    ListOfAllModels.Add(CurrentJalbeNixModel)
                End If

            End If
        Next

        'open each unique coordination model
        Dim CurrentModel As Document = Nothing
        ' CurrentModel trails the loop by one model: each pass closes the previous model only
        ' after the next one has been opened and activated, and then hands the new model to
        ' CurrentModel unless it is to be left open. The last model is handled after the loop.
        For Each CurrentJalbeNixModel In ListOfAllModels

            'the model to work on
            Dim MyCurrentModel As Document = Nothing
            Dim ActiveUIDoc As UIDocument = Nothing

            ' set the open options
            Dim MyOpenOptions As New OpenOptions
            ' Detaching keeps worksets but cuts the model off from its central file, which is why
            ' a detached model is never synchronised later in RunAllTasksForModel.
            If CurrentJalbeNixModel.OpenDetached = True Then
                MyOpenOptions.DetachFromCentralOption = DetachFromCentralOption.DetachAndPreserveWorksets
            Else
                MyOpenOptions.DetachFromCentralOption = DetachFromCentralOption.DoNotDetach
            End If

            'set workset configuration
            Dim myWorksetConfig As WorksetConfiguration = New WorksetConfiguration(WorksetConfigurationOption.OpenAllWorksets)
            ' WorksetStatus comes from markers in the task's function field: "None" opens with all
            ' worksets closed, "LastViewed" restores the last-viewed set, and anything else,
            ' including the default "All", opens every workset.
            If CurrentJalbeNixModel.WorksetStatus = "None" Then
                myWorksetConfig = New WorksetConfiguration(WorksetConfigurationOption.CloseAllWorksets)
            ElseIf CurrentJalbeNixModel.WorksetStatus = "LastViewed" Then
                myWorksetConfig = New WorksetConfiguration(WorksetConfigurationOption.OpenLastViewed)
            End If

            MyOpenOptions.SetOpenWorksetsConfiguration(myWorksetConfig)

            ' IF MODEL IS BIM360 HANDLE DIFFERENTLY
            If CurrentJalbeNixModel.ProjectGUID <> "" And CurrentJalbeNixModel.ModelGUID <> "" Then

                ' Both GUIDs must be non-empty to take the cloud route. A malformed GUID string
                ' makes the Guid constructor throw; nothing in this method catches it, so the run
                ' of all remaining models ends in Execute's Catch.
                Dim ProjectGuid As Guid = New Guid(CurrentJalbeNixModel.ProjectGUID)
                Dim ModelGuid As Guid = New Guid(CurrentJalbeNixModel.ModelGUID)
                'set cloud path to be US, if model GUID provided to screen out international models by default.
                Dim CloudRegion As String = ModelPathUtils.CloudRegionUS
                ' The region comes from the task, and an empty value falls back to the US region
                ' constant; the text is passed unchanged to ConvertCloudGUIDsToCloudPath.
                If CurrentJalbeNixModel.ModelGUID <> "" Then
                    CloudRegion = CurrentJalbeNixModel.BIM360CloudRegion
                    If CloudRegion = "" Then
                        CloudRegion = ModelPathUtils.CloudRegionUS
                    End If
                End If
                ' The cloud open uses DefaultOpenFromCloudCallback, the API's standard handler for
                ' conflicts met while opening a cloud model, so no user choice is needed.
                Dim CloudPath As ModelPath = ModelPathUtils.ConvertCloudGUIDsToCloudPath(CloudRegion, ProjectGuid, ModelGuid)

                'setup callback to handle issues opening file
                Dim MyCloudCallback As IOpenFromCloudCallback = New DefaultOpenFromCloudCallback

                'open the working model with options
                ActiveUIDoc = uiapp.OpenAndActivateDocument(CloudPath, MyOpenOptions, False, MyCloudCallback)
            Else

                'figure out the name of the local model if this is an active working model session.
                If File.Exists(CurrentJalbeNixModel.CentralPath) Then

                    ' Setup conversion variable for the central file's path to a model path.
                    Dim CentralModelPath As ModelPath = ModelPathUtils.ConvertUserVisiblePathToModelPath(CurrentJalbeNixModel.CentralPath)


                    'tell it to always generate a new local
                    'get the current user path
                    Try
                        ' BasicFileInfo.Extract reads the file's header information without
                        ' opening the model and reports whether the path is a central model that
                        ' needs a local copy; a non-central file is opened directly from its own
                        ' path.
                        Dim FileInfoDataCheck As BasicFileInfo = BasicFileInfo.Extract(CurrentJalbeNixModel.CentralPath)

                        Dim IsCentralModel As Boolean = FileInfoDataCheck.IsCentral
                        If IsCentralModel = True Then
                            ' A new local is made in the Documents folder with the user name
                            ' appended. For a central named Tower.rvt and the host user name u1,
                            ' Substring drops the last four characters to give Tower, and the
                            ' local becomes Tower_u1.rvt; the code assumes the last four
                            ' characters are the extension.
                            Dim filenameraw As String = Path.GetFileName(CurrentJalbeNixModel.CentralPath)
                            filenameraw = filenameraw.Substring(0, filenameraw.Length - 4)
                            Dim userid As String = "_" & uiapp.Application.Username & ".rvt"
                            Dim newfilepath As String = DocumentsPath & "\" & filenameraw & userid
                            ' The local path becomes a ModelPath before the existence check so the
                            ' delete-failure branch can replace it with the central's ModelPath.
                            Dim mymodeldetach As ModelPath = ModelPathUtils.ConvertUserVisiblePathToModelPath(newfilepath)
                            ' An earlier local at that path is deleted so CreateNewLocal starts
                            ' from the current central. If the old file cannot be deleted, the
                            ' target falls back to the central path itself.
                            If File.Exists(newfilepath) Then
                                Try
                                    File.Delete(newfilepath)
                                Catch ex As Exception
                                    mymodeldetach = CentralModelPath
                                End Try
                            End If
                            ' After a successful CreateNewLocal the open below uses the local's
                            ' path; if anything in this Try throws, CentralModelPath still holds
                            ' the central and the open proceeds from there after the error is
                            ' logged.
                            WorksharingUtils.CreateNewLocal(CentralModelPath, mymodeldetach)
                            CentralModelPath = mymodeldetach
                        End If
                    Catch ex As Exception
                        ' The failure is returned as an issue and logged; the model is still
                        ' opened afterwards from the central path.
                        Dim myerrormessage As String = "[Revit " & uiapp.Application.VersionNumber & ": TASK ERROR]" & vbTab & "Unable to create new local of: " & CurrentJalbeNixModel.CentralPath & " ERROR TEXT: " & ex.Message
                        ListOfIssues.Add(myerrormessage)
                        WriteorCreateLog(stJalbeNixLogPath, myerrormessage)
                    End Try


                    'open the working model with options
                    ActiveUIDoc = uiapp.OpenAndActivateDocument(CentralModelPath, MyOpenOptions, False)
                Else
                    ' A local path that does not exist is recorded as an issue and no model is
                    ' opened, so ActiveUIDoc stays Nothing and the tasks below receive a Nothing
                    ' document.
                    Dim myerrormessage As String = "[Revit " & uiapp.Application.VersionNumber & ": TASK ERROR]" & vbTab & "Model path not valid: " & CurrentJalbeNixModel.CentralPath
                    ListOfIssues.Add(myerrormessage)
                    WriteorCreateLog(stJalbeNixLogPath, myerrormessage)
                    FirstLaunch = True
                End If
            End If

            'this is the doc to run items in
            If Not ActiveUIDoc Is Nothing Then
                ' MyCurrentModel stays Nothing only when the path check failed; an exception
                ' thrown by OpenAndActivateDocument itself is not caught in this method, so it
                ' stops the remaining models and surfaces in Execute's Catch.
                MyCurrentModel = ActiveUIDoc.Document
            End If
            'started an open model to work on, remember to close Revit if it was open in batch mode
            FirstLaunch = True

            ' ------------------
            ' Run tasks for model
            '
            RunAllTasksForModel(uiapp, MyCurrentModel, CurrentJalbeNixModel, ListOfAllJalbeNixTasks)

            'then close the model
            If Not CurrentModel Is Nothing Then
                ' Closes the model from the previous pass, which is no longer the active document
                ' now that this pass's model has been activated; any error is discarded.
                Try
                    CurrentModel.Close(False)
                    CurrentModel = Nothing
                Catch ex As Exception
                    Dim myerror As String = ""
                End Try
            End If

            'set the current model to the working model, if the model should not be left open
            If CurrentJalbeNixModel.LeaveOpen = False Then
                ' A leave-open model is never put in CurrentModel, so neither the next pass nor
                ' the final block closes it. With models A (close), B (leave open) and C (close),
                ' A is closed after B opens, B stays open, and C is closed after the loop.
                CurrentModel = MyCurrentModel
            End If

        Next

        'If the last model opened should not be left open, close it.
        If Not CurrentModel Is Nothing Then
            ' The final model is relinquished before closing so its borrowed elements are
            ' released; errors containing "referenced object" are left out of the log, and a
            ' failed Close is discarded.
            If CurrentModel.IsWorkshared = True Then
                ' relinquish anything that might still be checked out
                Try
                    Dim relinquishOptions2 As RelinquishOptions = New RelinquishOptions(True)
                    WorksharingUtils.RelinquishOwnership(CurrentModel, relinquishOptions2, Nothing)
                Catch ex As Exception
                    Dim myerror As String = ""
                    If Not ex.Message.Contains("referenced object") Then
                        WriteorCreateLog(stJalbeNixLogPath, "[Revit " & uiapp.Application.VersionNumber & ": RELINQUISH ERROR]" & vbTab & ex.Message)
                    End If
                End Try
            End If

            Try
                CurrentModel.Close(False)
            Catch ex As Exception
            End Try
        End If

        ' Returned to Execute even when empty; it holds only the invalid-path and failed-local
        ' messages.
        Return ListOfIssues

    End Function

    ''' <summary>
    ''' Runs, in file order, every task whose model identity matches CurrentJalbeNixModel,
    ''' dispatching on the exact Tool text, then optionally syncs, logs completion and removes the
    ''' task's line from the task file. An unknown or misspelled tool runs nothing, but the task is
    ''' still logged as completed and removed. CurrentModel is Nothing when the model failed to
    ''' open.
    ''' </summary>
    Private Sub RunAllTasksForModel(uiapp As UIApplication, ByVal CurrentModel As Document, ByVal CurrentJalbeNixModel As JalbeNixModel, ByVal ListOfAllJalbeNixTasks As List(Of JalbeNixTask))

        'set log file and create folder if it doesn't exist
        Dim DocumentsPath As String = Nothing
        DocumentsPath = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        Dim myrftoolslogfolder = DocumentsPath & "\RFTools Files\JalbeNix\Logs\"
        Microsoft.VisualBasic.FileIO.FileSystem.CreateDirectory(myrftoolslogfolder)
        Dim stJalbeNixLogPath As String = myrftoolslogfolder & DateTime.Now.Year.ToString & "-" & DateTime.Now.Month.ToString & "_JalbeNixLog.txt"

        ' write log entries for each task as we go...
        For Each AutomationTask As JalbeNixTask In ListOfAllJalbeNixTasks

            'check to see if the task belongs to the current model
            Dim TaskJalbeNixModel As JalbeNixModel
            ' Identity is rebuilt for each task with the same five-field comparison used when the
            ' model list was made, so exactly the tasks grouped under this model run here, in
            ' their order in the file.
            TaskJalbeNixModel = GetJalbeNixModelFromTask(AutomationTask)
            If TaskJalbeNixModel.CentralPath = CurrentJalbeNixModel.CentralPath And
            TaskJalbeNixModel.ModelGUID = CurrentJalbeNixModel.ModelGUID And
            TaskJalbeNixModel.ModelName = CurrentJalbeNixModel.ModelName And
            TaskJalbeNixModel.ProjectGUID = CurrentJalbeNixModel.ProjectGUID And
            TaskJalbeNixModel.RevitVersion = CurrentJalbeNixModel.RevitVersion Then

                'handle special strings for sync before close or leave open or open detached
                Dim SyncBeforeClose As String
                ' The three flags are written back as "1" or "0", texts the task file parser
                ' accepts as True and False.
                If AutomationTask.SyncBeforeClose Then
                    SyncBeforeClose = "1"
                Else
                    SyncBeforeClose = "0"
                End If

                Dim LeaveOpen As String
                If AutomationTask.LeaveOpen = False Then
                    LeaveOpen = "0"
                Else
                    LeaveOpen = "1"
                End If

                Dim OpenDetached As String
                If AutomationTask.OpenDetached Then
                    OpenDetached = "1"
                Else
                    OpenDetached = "0"
                End If
                ' Rebuilds the task line in the file's column order with tab separators and two
                ' trailing tabs. The same string is logged at the start and at completion and is
                ' handed to RemoveLineFromJalbeNixFile to take this task out of the task file.
                Dim currenttaskstring As String = AutomationTask.ModelName & vbTab & AutomationTask.CentralPath & vbTab & AutomationTask.RevitVersion & vbTab & AutomationTask.ProjectGUID & vbTab & AutomationTask.ModelGUID & vbTab & AutomationTask.Tool & vbTab & AutomationTask.RFFunction & vbTab & AutomationTask.FunctionParameters & vbTab & AutomationTask.CSFilePath & vbTab & AutomationTask.Creator & vbTab & OpenDetached & vbTab & AutomationTask.BIM360CloudRegion & vbTab & SyncBeforeClose & vbTab & LeaveOpen & vbTab & vbTab
                WriteorCreateLog(stJalbeNixLogPath, "[Revit " & uiapp.Application.VersionNumber & ": STARTING TASK]" & vbTab & currenttaskstring)

                'run the current task for this model
                'process tasks by being one of 4 types of tasks:

                'If the Tool is export RVT/choose views to export RVT plus the appropriate checks for previous RFProjects tools do it...
                If Not CurrentModel Is Nothing Then


                    'do we want to model check?
                    If AutomationTask.Tool = "RVT/NWC Export" Then

                        'set my vars
                        Dim ExportCurrentModel As String = ""
                        ' Export parameters are one comma-separated row of 13 fields: current
                        ' model, link names, RVT export, remove CAD links, links subfolder,
                        ' subfolder name, NWC export, shared coordinates, whole model, split
                        ' levels, view names, include links, output folder.
                        Dim GetAllLinksChecked As String = ""
                        Dim ExportRVTFile As String = ""
                        Dim RemoveCADLinks As String = ""
                        Dim CreateLinksSubfolder As String = ""
                        Dim LinkSubfolderName As String = ""
                        Dim ExportNWCFile As String = ""
                        Dim ExportNWCSharedCoordinates As String = ""
                        Dim ExportWholeModel As String = ""
                        Dim ExportNWCSplitLevels As String = ""
                        Dim GetAllViewsChecked As String = ""
                        Dim DoExportAllLinkedFiles As String = ""
                        Dim RVTOutputFolder As String = ""

                        ' TextFieldParser reads only the first row of the parameter text and
                        ' honours quotes, so a field holding several names must be quoted, for
                        ' example two link names joined by a comma inside quotes, to stay one
                        ' field before it is split on commas again below.
                        Using MyReader As New Microsoft.VisualBasic.FileIO.TextFieldParser(New StringReader(AutomationTask.FunctionParameters))
                            MyReader.Delimiters = New String() {","}
                            MyReader.HasFieldsEnclosedInQuotes = True
                            Dim currentRowPart As String() = MyReader.ReadFields()
                            ' A row with fewer than 13 fields skips the export without any log
                            ' entry; fields after the thirteenth are ignored.
                            If currentRowPart.Length > 12 Then

                                'perform export RVT (if we already did this, it saved automatically....)
                                ExportCurrentModel = currentRowPart(0)
                                GetAllLinksChecked = currentRowPart(1)
                                ExportRVTFile = currentRowPart(2)
                                RemoveCADLinks = currentRowPart(3)
                                CreateLinksSubfolder = currentRowPart(4)
                                LinkSubfolderName = currentRowPart(5)

                                ' export views as NWC
                                ExportNWCFile = currentRowPart(6)
                                ExportNWCSharedCoordinates = currentRowPart(7)
                                ExportWholeModel = currentRowPart(8)

                                '   export Part and Level (split levels)
                                ExportNWCSplitLevels = currentRowPart(9)
                                GetAllViewsChecked = currentRowPart(10)
                                '   export linked files and save location
                                DoExportAllLinkedFiles = currentRowPart(11)
                                RVTOutputFolder = currentRowPart(12)

                                'Fill in data
                                Dim MyExportForm As New ExportForm(uiapp, "RFProjects")

                                'Part 1, set options for export inputs
                                '==================================
                                'set whether or not we're trying to export on the current model.
                                If ExportCurrentModel = "0" Then
                                    ' The form is not shown here; each option is written to its
                                    ' controls and RunExportTask acts on them. For this box "0"
                                    ' clears it and any other text ticks it.
                                    MyExportForm.CurrentModelCheckBox.Checked = False
                                Else
                                    MyExportForm.CurrentModelCheckBox.Checked = True
                                End If

                                '  - select all links on that given workset.
                                '     -list from parts of [all], nothing is checked
                                '       -populate list with all links in model
                                '       -select links inputted in code by name from list
                                '       -check for boxes using code from 1
                                For LinkRow = 0 To MyExportForm.LinksCheckedListBox.Items.Count - 1
                                    ' Every link is unticked first so only the names from the task
                                    ' end up ticked, whatever state the form started in.
                                    MyExportForm.LinksCheckedListBox.SetItemChecked(LinkRow, False)
                                Next
                                'get the indices of the checked boxes
                                Dim ListOfCheckedLinks As New List(Of Integer)
                                Dim MyLinksArray() As String = GetAllLinksChecked.Split(","c)
                                ' Each list item is compared with every requested name, and
                                ' "[ALL]" matches every item. IndexOf returns the first item with
                                ' the same text, so two identically named links resolve to the
                                ' same index and only the first is ticked.
                                For Each item As String In MyExportForm.LinksCheckedListBox.Items
                                    For Each linkitem In MyLinksArray
                                        'if it matches or if all links are set to be checked (only one option anyhow...), check the next item
                                        If item = linkitem Or linkitem = "[ALL]" Then
                                            ListOfCheckedLinks.Add(MyExportForm.LinksCheckedListBox.Items.IndexOf(item))
                                            Exit For
                                        End If
                                    Next
                                Next
                                'set the links as checked
                                For Each itemindex In ListOfCheckedLinks
                                    MyExportForm.LinksCheckedListBox.SetItemChecked(itemindex, True)
                                Next

                                'Export Part 2, set options for export inputs
                                '==================================
                                'Export RVT option
                                '  - go through export options and tick the check box if it should be selected - 0 = not selected
                                If ExportRVTFile = "0" Then
                                    ' Defaults differ by field: current model, RVT export, shared
                                    ' coordinates and whole model treat only "0" as off, while
                                    ' remove CAD links, links subfolder, NWC, split levels and
                                    ' include links treat only "1" as on. An empty field therefore
                                    ' ticks the first group and clears the second.
                                    MyExportForm.ExportRVTCheckBox.Checked = False
                                Else
                                    MyExportForm.ExportRVTCheckBox.Checked = True
                                End If

                                '  - remove cad links box is ticked or not
                                If RemoveCADLinks = "1" Then
                                    MyExportForm.RemoveCADLinksCheckBox.Checked = True
                                Else
                                    MyExportForm.RemoveCADLinksCheckBox.Checked = False
                                End If

                                '  - links subfolder box is ticked or not, with its name
                                If CreateLinksSubfolder = "1" Then
                                    MyExportForm.CreateLinksSubfolderCheckBox.Checked = True
                                Else
                                    MyExportForm.CreateLinksSubfolderCheckBox.Checked = False
                                End If
                                If LinkSubfolderName <> "" Then
                                    ' An empty subfolder name leaves the form's existing text in
                                    ' place rather than blanking it.
                                    MyExportForm.LinkSubfolderTextBox.Text = LinkSubfolderName
                                End If

                                'Export NWC option
                                '  - export NWC is checked or not
                                If ExportNWCFile = "1" Then
                                    MyExportForm.ExportNWCCheckBox.Checked = True
                                Else
                                    MyExportForm.ExportNWCCheckBox.Checked = False
                                End If


                                '  - coordinates = shared or not
                                If ExportNWCSharedCoordinates = "0" Then
                                    ' Shared and internal coordinates are set as a pair so exactly
                                    ' one is on; "0" chooses internal coordinates.
                                    MyExportForm.RadioButtonSharedCoordinates.Checked = False
                                    MyExportForm.RadioButtonInternalCoordinates.Checked = True
                                Else
                                    MyExportForm.RadioButtonSharedCoordinates.Checked = True
                                    MyExportForm.RadioButtonInternalCoordinates.Checked = False
                                End If
                                '  - whole project or selected views
                                If ExportWholeModel = "0" Then
                                    ' "0" switches to the selected-views list filled below; any
                                    ' other text exports the whole project.
                                    MyExportForm.WholeProjectRadioButton.Checked = False
                                    MyExportForm.SelectedViewsRadioButton.Checked = True
                                Else
                                    MyExportForm.WholeProjectRadioButton.Checked = True
                                    MyExportForm.SelectedViewsRadioButton.Checked = False
                                End If

                                '  - split levels if applicable
                                If ExportNWCSplitLevels = "1" Then
                                    MyExportForm.AutoSplitLevelsCheckBox.Checked = True
                                Else
                                    MyExportForm.AutoSplitLevelsCheckBox.Checked = False
                                End If
                                'turn off all the views for viewnamescheckedlistbox
                                For ViewRow = 0 To MyExportForm.ViewNamesCheckedListBox.Items.Count - 1
                                    ' Views follow the same pattern as links: all are unticked,
                                    ' then names from the eleventh field are ticked, with no
                                    ' "[ALL]" shortcut, and names must match the list text
                                    ' exactly.
                                    MyExportForm.ViewNamesCheckedListBox.SetItemChecked(ViewRow, False)
                                Next
                                'set only the views checked during the automation and load those
                                'get the indices of the checked boxes
                                Dim ListOfCheckedViews As New List(Of Integer)
                                Dim MyViewsArray() As String = GetAllViewsChecked.Split(","c)
                                For Each item As String In MyExportForm.ViewNamesCheckedListBox.Items
                                    For Each viewitem In MyViewsArray
                                        'if it matches, check the next item
                                        If item = viewitem Then
                                            ListOfCheckedViews.Add(MyExportForm.ViewNamesCheckedListBox.Items.IndexOf(item))
                                            Exit For
                                        End If
                                    Next
                                Next
                                'set the views as checked
                                For Each itemindex In ListOfCheckedViews
                                    MyExportForm.ViewNamesCheckedListBox.SetItemChecked(itemindex, True)
                                Next


                                'Export other options
                                '  - IncludeNWCLinksCheckBox.Checked = apply IncludeNWCLinksCheckBoxValue
                                '  - save location = choose the folder given in the task
                                If DoExportAllLinkedFiles = "1" Then
                                    MyExportForm.IncludeNWCLinksCheckBox.Checked = True
                                Else
                                    MyExportForm.IncludeNWCLinksCheckBox.Checked = False
                                End If
                                If RVTOutputFolder <> "" Then
                                    ' The folder is added as an item before it becomes the combo
                                    ' box text, so it is among the choices; an empty field keeps
                                    ' whatever location the form already holds.
                                    MyExportForm.SaveLocationComboBox.Items.Add(RVTOutputFolder)
                                    MyExportForm.SaveLocationComboBox.Text = RVTOutputFolder
                                End If

                                ' An empty return is treated as success; any other text is logged
                                ' as a TASK ERROR, and the task still counts as completed below.
                                Dim ErrorMessage As String = MyExportForm.RunExportTask()
                                If ErrorMessage <> "" Then
                                    'send the error message to the text log file
                                    Dim MyError As String = ""
                                    WriteorCreateLog(stJalbeNixLogPath, "[Revit " & uiapp.Application.VersionNumber & ": TASK ERROR]" & vbTab & ErrorMessage)

                                End If

                            End If
                        End Using

                    ElseIf AutomationTask.Tool = "Open Project Folder" Then
                        Dim RFProjFolder As String
                        ' Uses the active document rather than CurrentModel; since this branch
                        ' runs only when the model opened, the active document is the one
                        ' OpenAndActivateDocument just activated.
                        Dim myDoc As Document = uiapp.ActiveUIDocument.Document
                        'find the project folder using the gen tools
                        Dim MyGeneralTools As New GeneralTools
                        ' GeneralTools supplies the project folder for this document; a Nothing
                        ' result is passed to Explorer as an empty argument.
                        RFProjFolder = MyGeneralTools.GetOrSetCentralSharedFilesFolderPath(myDoc)
                        ' The folder is quoted so a path with spaces reaches Explorer as a single path.
                        Dim ExplorerStartInfo As New ProcessStartInfo("C:\WINDOWS\explorer.exe")
                        ExplorerStartInfo.Arguments = """" & If(RFProjFolder, "") & """"
                        ExplorerStartInfo.WindowStyle = ProcessWindowStyle.Normal
                        Process.Start(ExplorerStartInfo)

                    ElseIf AutomationTask.Tool = "Run C# Code" Then

                        ' check to see that the C# file exists and load it
                        If IO.File.Exists(AutomationTask.CSFilePath) Then
                            ' Only the file's existence is checked before this Try; reading,
                            ' compiling and running all happen inside it, so a compile error or an
                            ' exception from the script is logged as ERROR IN C# CODE and the task
                            ' still completes.
                            Try
                                ' Get file path from the task
                                Dim filePath As String = AutomationTask.CSFilePath
                                ' Read all text from the file
                                Dim fileContent As String = System.IO.File.ReadAllText(filePath)

                                ' Compile and run C# code from string
                                Dim compiledCodeResult As String = CompilerRunner.CompileAndRunCSharpCode(fileContent, uiapp)

                            Catch ex As Exception
                                Dim passingerror As String = ""
                                'send the error message to the text log file
                                WriteorCreateLog(stJalbeNixLogPath, "[Revit " & CurrentModel.Application.VersionNumber & ": ERROR IN C# CODE]" & vbTab & ex.Message)
                            End Try

                        Else
                            'return an error message, file not found
                            WriteorCreateLog(stJalbeNixLogPath, "[Revit " & uiapp.Application.VersionNumber & ": C# File Missing]" & vbTab & AutomationTask.CSFilePath & " does not exist.")
                        End If

                        'If the Tool is just open and continue
                    ElseIf AutomationTask.Tool = "Open" Then
                        'just load the model.  The code above...


                        'If the Tool is print sheets to PDF in the appropriate places
                    ElseIf AutomationTask.Tool = "Print Sheets" Then

                        'define print variables
                        Dim SheetSelectionMethod As String = "AllSheets"
                        ' Print Sheets parameters are one comma-separated row of at least 24
                        ' fields, plus an optional 25th that turns on the dated subfolder. These
                        ' starting values matter only for that optional field, because a shorter
                        ' row skips printing and a full row overwrites the rest.
                        Dim PrintSetSelected As String = ""
                        Dim ExportLinksSeparately As String = "0"
                        Dim NewFolderCreatedForDatePrint As String = "0"
                        Dim SheetCombinationMethod As String = "AllSheetsCombined"
                        Dim NumberOfDivisionsForGroupPrint As String = "0"
                        Dim MyOutputFilePath As String = ""
                        Dim PaperSizeMethod As String = "UseSheetSize"
                        Dim ZoomMethod As String = "Zoom"
                        Dim PercentZoom As String = "100"
                        Dim CenterOnPage As String = "Center"
                        Dim PaperOrientationMethod As String = "Auto"
                        Dim RasterQuality As String = ""
                        Dim ColorMode As String = ""
                        Dim ColorPrinting As String = "Vector"
                        Dim HavePDFAndJSONShowViewLinksBlue As String = "1"
                        Dim HavePDFAndJSONHideReferencePlane As String = "1"
                        Dim HavePDFAndJSONHideUnreferencedViewTags As String = "1"
                        Dim HavePDFAndJSONMaskCoincidentLines As String = "0"
                        Dim HavePDFAndJSONHideScopeBoxes As String = "1"
                        Dim HavePDFAndJSONHideCropBoundaries As String = "1"
                        Dim HavePDFAndJSONReplaceHalftoneWithThinLines As String = "0"
                        Dim PDFQuality As String = "DPI600"
                        Dim PlaceInDatedFolder As String = "0"
                        Dim ExportFullModel As String = "0"

                        Using MyReader As New Microsoft.VisualBasic.FileIO.TextFieldParser(New StringReader(AutomationTask.FunctionParameters))
                            MyReader.Delimiters = New String() {","}
                            MyReader.HasFieldsEnclosedInQuotes = True
                            Dim currentRowPart As String() = MyReader.ReadFields()
                            ' Field order: selection method, prefixes or set name, links
                            ' separately, combination method, group division count, output file
                            ' path, paper size, zoom, zoom percent, centering, orientation, raster
                            ' quality, color mode, vector or raster, seven PDF display flags,
                            ' quality, dated folder, full model.
                            If currentRowPart.Length > 23 Then
                                SheetSelectionMethod = currentRowPart(0)
                                PrintSetSelected = currentRowPart(1)
                                ExportLinksSeparately = currentRowPart(2)
                                SheetCombinationMethod = currentRowPart(3)
                                NumberOfDivisionsForGroupPrint = currentRowPart(4)
                                MyOutputFilePath = currentRowPart(5)
                                PaperSizeMethod = currentRowPart(6)
                                ZoomMethod = currentRowPart(7)
                                PercentZoom = currentRowPart(8)
                                CenterOnPage = currentRowPart(9)
                                PaperOrientationMethod = currentRowPart(10)
                                RasterQuality = currentRowPart(11)
                                ColorMode = currentRowPart(12)
                                ColorPrinting = currentRowPart(13)
                                HavePDFAndJSONShowViewLinksBlue = currentRowPart(14)
                                HavePDFAndJSONHideReferencePlane = currentRowPart(15)
                                HavePDFAndJSONHideUnreferencedViewTags = currentRowPart(16)
                                HavePDFAndJSONMaskCoincidentLines = currentRowPart(17)
                                HavePDFAndJSONHideScopeBoxes = currentRowPart(18)
                                HavePDFAndJSONHideCropBoundaries = currentRowPart(19)
                                HavePDFAndJSONReplaceHalftoneWithThinLines = currentRowPart(20)
                                PDFQuality = currentRowPart(21)
                                PlaceInDatedFolder = currentRowPart(22)
                                ExportFullModel = currentRowPart(23)
                                ' The dated subfolder is switched on only by the optional 25th
                                ' field; when it is absent the default "0" keeps the output in the
                                ' folder of the output path.
                                If currentRowPart.Length > 24 Then
                                    NewFolderCreatedForDatePrint = currentRowPart(24)
                                End If

                                'make dated folder if it doesn't exist and needs to...
                                Try
                                    'create PDF print folder
                                    Dim MyFileInfo As IO.FileInfo = New IO.FileInfo(MyOutputFilePath)
                                    ' Only the directory of the output path is used as the export
                                    ' folder; its file name becomes the PDF base name below. An
                                    ' empty output path makes FileInfo throw, and the Catch at the
                                    ' end of this Try logs it as TASK ERROR WHILE PRINTING TO PDF.
                                    Dim dir As IO.DirectoryInfo = MyFileInfo.Directory
                                    Dim MyFolderPath = dir.FullName

                                    ' The folder is created if missing and given a trailing
                                    ' backslash because folder and file names are later joined by
                                    ' plain concatenation for the log lines.
                                    If MyFolderPath <> "" Then
                                        Microsoft.VisualBasic.FileIO.FileSystem.CreateDirectory(MyFolderPath)

                                        ' If it does not already end with a slash ("\"), then add one
                                        If (Right(MyFolderPath, 1) <> "\") Then
                                            MyFolderPath = MyFolderPath & "\"
                                        End If

                                        ' place in a dated folder if requested
                                        If NewFolderCreatedForDatePrint = "1" Then
                                            ' The dated subfolder is named year-month-day with
                                            ' month and day padded to two digits, so every run on
                                            ' the same day writes to the same subfolder.
                                            MyFolderPath = MyFolderPath & DateTime.Now.Year.ToString & "-" & (DateTime.Now.Month).ToString("D2") & "-" & (DateTime.Now.Day).ToString("D2") & "\"
                                            Microsoft.VisualBasic.FileIO.FileSystem.CreateDirectory(MyFolderPath)
                                        End If

                                    End If

                                    ' One PDFExportOptions instance serves every export in this
                                    ' task and only FileName changes between exports, so each
                                    ' option set here applies to every file, including those
                                    ' printed from linked models.
                                    Dim CurrentSheetExportOptions As New PDFExportOptions

                                    'Revit print sheets options
                                    CurrentSheetExportOptions.StopOnError = False

                                    'use the inputs
                                    If ColorPrinting = "Raster" Then
                                        ' Only the exact text "Raster" forces raster output;
                                        ' anything else, including the default "Vector", leaves
                                        ' vector processing.
                                        CurrentSheetExportOptions.AlwaysUseRaster = True
                                    Else
                                        CurrentSheetExportOptions.AlwaysUseRaster = False
                                    End If

                                    ' "Color" and "Grayscale" are matched exactly; any other text,
                                    ' including an empty field, gives black lines.
                                    If ColorMode = "Color" Then
                                        CurrentSheetExportOptions.ColorDepth = Autodesk.Revit.DB.ColorDepthType.Color
                                    ElseIf ColorMode = "Grayscale" Then
                                        CurrentSheetExportOptions.ColorDepth = Autodesk.Revit.DB.ColorDepthType.GrayScale
                                    Else
                                        CurrentSheetExportOptions.ColorDepth = Autodesk.Revit.DB.ColorDepthType.BlackLine
                                    End If

                                    CurrentSheetExportOptions.ExportQuality = Autodesk.Revit.DB.PDFExportQualityType.DPI600

                                    ' The base name is the output path's file name; the extension
                                    ' test is case-insensitive, so a path ending in Set.PDF gives
                                    ' the base name Set.
                                    CurrentSheetExportOptions.FileName = MyFileInfo.Name

                                    'strip out the file extension if it was tacked onto the filename
                                    If CurrentSheetExportOptions.FileName.ToLower.EndsWith(".pdf") Then
                                        CurrentSheetExportOptions.FileName = CurrentSheetExportOptions.FileName.Substring(0, CurrentSheetExportOptions.FileName.Length - 4)
                                    End If

                                    ' Hide flags treat only "0" as off, so an empty or unexpected
                                    ' value hides crop boundaries, reference planes, scope boxes
                                    ' and unreferenced view tags; mask coincident lines and
                                    ' halftone replacement treat only "1" as on.
                                    If HavePDFAndJSONHideCropBoundaries = "0" Then
                                        CurrentSheetExportOptions.HideCropBoundaries = False
                                    Else
                                        CurrentSheetExportOptions.HideCropBoundaries = True
                                    End If

                                    If HavePDFAndJSONHideReferencePlane = "0" Then
                                        CurrentSheetExportOptions.HideReferencePlane = False
                                    Else
                                        CurrentSheetExportOptions.HideReferencePlane = True
                                    End If

                                    If HavePDFAndJSONHideScopeBoxes = "0" Then
                                        CurrentSheetExportOptions.HideScopeBoxes = False
                                    Else
                                        CurrentSheetExportOptions.HideScopeBoxes = True
                                    End If

                                    If HavePDFAndJSONHideUnreferencedViewTags = "0" Then
                                        CurrentSheetExportOptions.HideUnreferencedViewTags = False
                                    Else
                                        CurrentSheetExportOptions.HideUnreferencedViewTags = True
                                    End If

                                    If HavePDFAndJSONMaskCoincidentLines = "1" Then
                                        CurrentSheetExportOptions.MaskCoincidentLines = True
                                    Else
                                        CurrentSheetExportOptions.MaskCoincidentLines = False
                                    End If

                                    'set export to the centre by default
                                    CurrentSheetExportOptions.OriginOffsetX = 0
                                    CurrentSheetExportOptions.OriginOffsetY = 0

                                    'fit full paper size by default
                                    CurrentSheetExportOptions.PaperFormat = Autodesk.Revit.DB.ExportPaperFormat.Default

                                    ' let the paper orientation follow the sheet
                                    CurrentSheetExportOptions.PaperOrientation = Autodesk.Revit.DB.PageOrientationType.Auto

                                    'center the paper placement
                                    CurrentSheetExportOptions.PaperPlacement = Autodesk.Revit.DB.PaperPlacementType.Center

                                    'set raster quality, 300dpi by default
                                    If RasterQuality = "Low" Then
                                        ' Low, Medium and Presentation are matched exactly; any
                                        ' other text uses High.
                                        CurrentSheetExportOptions.RasterQuality = Autodesk.Revit.DB.RasterQualityType.Low
                                    ElseIf RasterQuality = "Medium" Then
                                        CurrentSheetExportOptions.RasterQuality = Autodesk.Revit.DB.RasterQualityType.Medium
                                    ElseIf RasterQuality = "Presentation" Then
                                        CurrentSheetExportOptions.RasterQuality = Autodesk.Revit.DB.RasterQualityType.Presentation
                                    Else
                                        CurrentSheetExportOptions.RasterQuality = Autodesk.Revit.DB.RasterQualityType.High
                                    End If


                                    If HavePDFAndJSONReplaceHalftoneWithThinLines = "1" Then
                                        CurrentSheetExportOptions.ReplaceHalftoneWithThinLines = True
                                    Else
                                        CurrentSheetExportOptions.ReplaceHalftoneWithThinLines = False
                                    End If


                                    'set view links blue
                                    If HavePDFAndJSONShowViewLinksBlue = "0" Then
                                        ' View links stay blue unless the field is exactly "0".
                                        CurrentSheetExportOptions.ViewLinksInBlue = False
                                    Else
                                        CurrentSheetExportOptions.ViewLinksInBlue = True
                                    End If

                                    'set 100% zoom
                                    CurrentSheetExportOptions.ZoomPercentage = 100
                                    CurrentSheetExportOptions.ZoomType = Autodesk.Revit.DB.ZoomType.Zoom

                                    'run the printing
                                    SheetCombinationMethod = currentRowPart(3)
                                    ' The combination method and division count are read again
                                    ' from the fourth and fifth fields; they hold the same values
                                    ' assigned when the row was parsed.
                                    NumberOfDivisionsForGroupPrint = currentRowPart(4)

                                    ' With Combine on, each Export call writes one PDF holding
                                    ' every sheet in its list; the per-sheet modes get one file
                                    ' per sheet because they pass one-sheet lists.
                                    CurrentSheetExportOptions.Combine = True 'whatever, always try to combine...

                                    Dim MySheetList As New List(Of ElementId)
                                    ' All ViewSheet elements are collected and those that cannot
                                    ' be printed are dropped; the rest are sorted by sheet number
                                    ' as text, so A10 sorts before A2.
                                    Dim coll As ICollection(Of Element) = New FilteredElementCollector(CurrentModel).WherePasses(New ElementClassFilter(GetType(Autodesk.Revit.DB.ViewSheet), False)).ToElements()
                                    Dim SheetList = New List(Of Autodesk.Revit.DB.ViewSheet)
                                    For Each x As Autodesk.Revit.DB.Element In coll
                                        Dim sht As Autodesk.Revit.DB.ViewSheet = TryCast(x, Autodesk.Revit.DB.ViewSheet)
                                        If sht.CanBePrinted Then
                                            SheetList.Add(sht)
                                        End If
                                    Next
                                    'Order the list by sheet number
                                    SheetList = (From c In SheetList Order By c.SheetNumber).ToList()

                                    'check if only printing sheets that begin with specific strings
                                    If SheetSelectionMethod = "SheetsThatStartWith" Then
                                        'narrow down to only sheets that start with...
                                        Dim SheetPrefixes As String() = PrintSetSelected.Split(",")
                                        ' Prefix selection keeps the sorted order and trims each
                                        ' prefix, so "A, S" keeps A101 and S201 but drops M301,
                                        ' and an empty prefix field keeps every sheet. The prefix
                                        ' list must be quoted in the parameter row to hold more
                                        ' than one prefix.
                                        For Each SheetItem As Autodesk.Revit.DB.Element In SheetList
                                            If PrintSetSelected <> "" Then
                                                Dim ElemAsSheet = TryCast(SheetItem, Autodesk.Revit.DB.ViewSheet)
                                                For Each myprefix In SheetPrefixes
                                                    If ElemAsSheet.SheetNumber.StartsWith(myprefix.Trim) Then
                                                        MySheetList.Add(SheetItem.Id)
                                                        Exit For
                                                    End If
                                                Next

                                            Else
                                                MySheetList.Add(SheetItem.Id)
                                            End If
                                        Next
                                    ElseIf SheetSelectionMethod = "PrintSetNamed" Then
                                        'get the specific print set
                                        'load the PDF print set
                                        Dim collector As New FilteredElementCollector(CurrentModel)
                                        ' Print sets are matched by exact name, and the first
                                        ' match wins.
                                        Dim sheetSets As List(Of ViewSheetSet) = collector.OfClass(GetType(ViewSheetSet)).Cast(Of ViewSheetSet)().ToList()
                                        Dim FoundViewSheetSet As ViewSheetSet = Nothing
                                        For Each MyViewSheetSet As ViewSheetSet In sheetSets
                                            If MyViewSheetSet.Name = PrintSetSelected Then
                                                FoundViewSheetSet = MyViewSheetSet
                                                Exit For
                                            End If
                                        Next
                                        'add that to my list of sheets to print instead
                                        If Not FoundViewSheetSet Is Nothing Then
                                            ' Sheets follow the set's own order rather than the
                                            ' sheet-number sort, and any non-sheet views in the
                                            ' set are skipped.
                                            For Each currentView As View In FoundViewSheetSet.OrderedViewList
                                                Dim addSheet As ViewSheet = TryCast(currentView, ViewSheet)
                                                If Not addSheet Is Nothing Then
                                                    MySheetList.Add(addSheet.Id)
                                                End If
                                            Next

                                        Else
                                            ' A missing set is logged and every printable sheet is
                                            ' printed instead, so the task still produces output.
                                            WriteorCreateLog(stJalbeNixLogPath, "[Revit " & uiapp.Application.VersionNumber & ": TASK ERROR: UNABLE TO FIND SHEET SET NAMED: " & PrintSetSelected & ", SO PRINTING ALL SHEETS IN MODEL]")
                                            For Each SheetItem As Autodesk.Revit.DB.Element In SheetList
                                                MySheetList.Add(SheetItem.Id)
                                            Next
                                        End If
                                    Else
                                        'in all other case, print all sheets
                                        'just set to print everything
                                        For Each SheetItem As Autodesk.Revit.DB.Element In SheetList
                                            ' Any other selection method, including the default
                                            ' AllSheets, prints every printable sheet in
                                            ' sheet-number order.
                                            MySheetList.Add(SheetItem.Id)
                                        Next
                                    End If

                                    'depending on if printing all sheets separately or as a group of sheets, then print them complete
                                    If SheetCombinationMethod = "IndividualSheets" Then
                                        ' The base name is kept in a local because FileName is
                                        ' overwritten for each sheet. With base Set and sheets
                                        ' A101 and A102 this mode writes A101 - Set.pdf and A102 -
                                        ' Set.pdf; the reverse mode writes Set - A101.pdf,
                                        ' number-only writes A101.pdf, and number-and-name writes
                                        ' A101 - Floor Plan.pdf for a sheet named Floor Plan.
                                        Dim PDFFileName As String = CurrentSheetExportOptions.FileName
                                        For Each CurrentSheetId As ElementId In MySheetList
                                            'print each Sheet
                                            Dim MySingleSheetList As New List(Of ElementId)
                                            MySingleSheetList.Add(CurrentSheetId)
                                            ' The ids come from this document's own collector, but
                                            ' lookup and cast are still checked so a missing or
                                            ' non-sheet element is skipped rather than exported.
                                            Dim currentsheet = CurrentModel.GetElement(CurrentSheetId)
                                            If Not currentsheet Is Nothing Then
                                                Dim SheetElement = TryCast(currentsheet, ViewSheet)
                                                If Not SheetElement Is Nothing Then
                                                    CurrentSheetExportOptions.FileName = SheetElement.SheetNumber & " - " & PDFFileName
                                                    ' Export writes into MyFolderPath under the options'
                                                    ' FileName; the log line rebuilds the full path with
                                                    ' a .pdf extension for the record.
                                                    CurrentModel.Export(MyFolderPath, MySingleSheetList, CurrentSheetExportOptions)
                                                    'log message
                                                    WriteorCreateLog(stJalbeNixLogPath, "[Revit " & uiapp.Application.VersionNumber & ": FINISHED PRINTING PDF TO FILE: " & MyFolderPath & CurrentSheetExportOptions.FileName & ".pdf]")
                                                End If
                                            End If
                                        Next
                                    ElseIf SheetCombinationMethod = "IndividualSheetsReverseName" Then
                                        'this one is a little different...rework filenames
                                        Dim PDFFileName2 As String = CurrentSheetExportOptions.FileName
                                        For Each CurrentSheetId As ElementId In MySheetList
                                            'print each Sheet
                                            Dim MySingleSheetList As New List(Of ElementId)
                                            MySingleSheetList.Add(CurrentSheetId)
                                            Dim currentsheet = CurrentModel.GetElement(CurrentSheetId)
                                            If Not currentsheet Is Nothing Then
                                                Dim SheetElement = TryCast(currentsheet, ViewSheet)
                                                If Not SheetElement Is Nothing Then
                                                    CurrentSheetExportOptions.FileName = PDFFileName2 & " - " & SheetElement.SheetNumber
                                                    CurrentModel.Export(MyFolderPath, MySingleSheetList, CurrentSheetExportOptions)
                                                    'log message
                                                    WriteorCreateLog(stJalbeNixLogPath, "[Revit " & uiapp.Application.VersionNumber & ": FINISHED PRINTING PDF TO FILE: " & MyFolderPath & CurrentSheetExportOptions.FileName & ".pdf]")
                                                End If
                                            End If
                                        Next
                                    ElseIf SheetCombinationMethod = "IndividualSheetsNumOnly" Then
                                        'this one is a little different...rework filenames
                                        For Each CurrentSheetId As ElementId In MySheetList
                                            'print each Sheet
                                            Dim MySingleSheetList As New List(Of ElementId)
                                            MySingleSheetList.Add(CurrentSheetId)
                                            Dim currentsheet = CurrentModel.GetElement(CurrentSheetId)
                                            If Not currentsheet Is Nothing Then
                                                Dim SheetElement = TryCast(currentsheet, ViewSheet)
                                                If Not SheetElement Is Nothing Then
                                                    CurrentSheetExportOptions.FileName = SheetElement.SheetNumber
                                                    CurrentModel.Export(MyFolderPath, MySingleSheetList, CurrentSheetExportOptions)
                                                    'log message
                                                    WriteorCreateLog(stJalbeNixLogPath, "[Revit " & uiapp.Application.VersionNumber & ": FINISHED PRINTING PDF TO FILE: " & MyFolderPath & CurrentSheetExportOptions.FileName & ".pdf]")
                                                End If
                                            End If
                                        Next
                                    ElseIf SheetCombinationMethod = "IndividualSheetsNumAndName" Then
                                        'this one is a little different...rework filenames
                                        For Each CurrentSheetId As ElementId In MySheetList
                                            'print each Sheet
                                            Dim MySingleSheetList As New List(Of ElementId)
                                            MySingleSheetList.Add(CurrentSheetId)
                                            Dim currentsheet = CurrentModel.GetElement(CurrentSheetId)
                                            If Not currentsheet Is Nothing Then
                                                Dim SheetElement = TryCast(currentsheet, ViewSheet)
                                                If Not SheetElement Is Nothing Then
                                                    CurrentSheetExportOptions.FileName = SheetElement.SheetNumber & " - " & SheetElement.Name
                                                    CurrentModel.Export(MyFolderPath, MySingleSheetList, CurrentSheetExportOptions)
                                                    'log message
                                                    WriteorCreateLog(stJalbeNixLogPath, "[Revit " & uiapp.Application.VersionNumber & ": FINISHED PRINTING PDF TO FILE: " & MyFolderPath & CurrentSheetExportOptions.FileName & ".pdf]")
                                                End If
                                            End If
                                        Next
                                    ElseIf SheetCombinationMethod = "GroupSheets" Then

                                        ' Group modes split the sheets by the first N characters
                                        ' of the sheet number, where N is the fifth field. With N
                                        ' = 1 and sheets A101, A102 and S201 the groups are A and
                                        ' S, giving A - Set.pdf and S - Set.pdf; the reverse mode
                                        ' gives Set - A.pdf and Set - S.pdf.
                                        Dim TempPDFFileName As String = CurrentSheetExportOptions.FileName


                                        Dim TempNumberOfDivisionsForGroupPrint As Integer = 0
                                        ' An unparseable count stays 0, and a count of 0 or below
                                        ' prints all selected sheets into one file with the base
                                        ' name.
                                        Try
                                            TempNumberOfDivisionsForGroupPrint = Integer.Parse(NumberOfDivisionsForGroupPrint)
                                        Catch ex As Exception
                                        End Try

                                        If TempNumberOfDivisionsForGroupPrint > 0 Then
                                            ' Get each sheet and make a list according to the sheets list...it's awful.
                                            Dim SheetSetList As New Dictionary(Of String, List(Of ElementId))
                                            ' Only ids that resolve to ViewSheet elements are
                                            ' grouped; the key is the leading characters of the
                                            ' sheet number as text, so A-101 with N = 2 falls in
                                            ' group A-.
                                            For Each CurrentSheetId As ElementId In MySheetList
                                                Dim currentsheet = CurrentModel.GetElement(CurrentSheetId)
                                                If Not currentsheet Is Nothing Then
                                                    Dim SheetElement = TryCast(currentsheet, ViewSheet)
                                                    If Not SheetElement Is Nothing Then
                                                        ' Substring throws when a sheet number is shorter
                                                        ' than N, for example sheet A1 with N = 3; that
                                                        ' exception ends the whole print task through the
                                                        ' outer Catch, including any linked-model printing.
                                                        Dim SheetNumString As String = SheetElement.SheetNumber.Substring(0, TempNumberOfDivisionsForGroupPrint)
                                                        ' Groups are created the first time their key is
                                                        ' seen, so within a group the sheets keep the order
                                                        ' of MySheetList.
                                                        If Not SheetSetList.ContainsKey(SheetNumString) Then
                                                            SheetSetList.Add(SheetNumString, New List(Of ElementId))
                                                        End If
                                                        SheetSetList.Item(SheetNumString).Add(SheetElement.Id)
                                                    End If
                                                End If
                                            Next
                                            For Each SheetSet In SheetSetList
                                                'export the current sheet set and name it using the first 
                                                Dim currentsheetList As List(Of ElementId) = New List(Of ElementId)
                                                For Each CurrentSheetId In SheetSet.Value
                                                    currentsheetList.Add(CurrentSheetId)
                                                Next

                                                'export current sheet list 
                                                CurrentSheetExportOptions.FileName = SheetSet.Key & " - " & TempPDFFileName
                                                ' Each group is one Export call, so a group's sheets
                                                ' share one PDF; FileName is rebuilt for every group
                                                ' from the base name kept in TempPDFFileName.
                                                CurrentModel.Export(MyFolderPath, currentsheetList, CurrentSheetExportOptions)
                                                'log message
                                                WriteorCreateLog(stJalbeNixLogPath, "[Revit " & uiapp.Application.VersionNumber & ": FINISHED PRINTING PDF TO FILE: " & MyFolderPath & CurrentSheetExportOptions.FileName & ".pdf]")
                                            Next
                                        Else
                                            CurrentModel.Export(MyFolderPath, MySheetList, CurrentSheetExportOptions)
                                            'log message
                                            WriteorCreateLog(stJalbeNixLogPath, "[Revit " & uiapp.Application.VersionNumber & ": FINISHED PRINTING PDF TO FILE: " & MyFolderPath & CurrentSheetExportOptions.FileName & ".pdf]")
                                        End If
                                    ElseIf SheetCombinationMethod = "GroupSheetsReverseName" Then

                                        Dim TempPDFFileName As String = CurrentSheetExportOptions.FileName


                                        Dim TempNumberOfDivisionsForGroupPrint As Integer = 0
                                        Try
                                            TempNumberOfDivisionsForGroupPrint = Integer.Parse(NumberOfDivisionsForGroupPrint)
                                        Catch ex As Exception
                                        End Try

                                        ' The reverse group mode differs only in putting the base
                                        ' name before the group key.
                                        If TempNumberOfDivisionsForGroupPrint > 0 Then
                                            ' Get each sheet and make a list according to the sheets list...it's awful.
                                            Dim SheetSetList As New Dictionary(Of String, List(Of ElementId))
                                            For Each CurrentSheetId As ElementId In MySheetList
                                                Dim currentsheet = CurrentModel.GetElement(CurrentSheetId)
                                                If Not currentsheet Is Nothing Then
                                                    Dim SheetElement = TryCast(currentsheet, ViewSheet)
                                                    If Not SheetElement Is Nothing Then
                                                        Dim SheetNumString As String = SheetElement.SheetNumber.Substring(0, TempNumberOfDivisionsForGroupPrint)
                                                        If Not SheetSetList.ContainsKey(SheetNumString) Then
                                                            SheetSetList.Add(SheetNumString, New List(Of ElementId))
                                                        End If
                                                        SheetSetList.Item(SheetNumString).Add(SheetElement.Id)
                                                    End If
                                                End If
                                            Next
                                            For Each SheetSet In SheetSetList
                                                'export the current sheet set and name it using the first 
                                                Dim currentsheetList As List(Of ElementId) = New List(Of ElementId)
                                                For Each CurrentSheetId In SheetSet.Value
                                                    currentsheetList.Add(CurrentSheetId)
                                                Next

                                                'export current sheet list 
                                                CurrentSheetExportOptions.FileName = TempPDFFileName & " - " & SheetSet.Key
                                                CurrentModel.Export(MyFolderPath, currentsheetList, CurrentSheetExportOptions)
                                                'log message
                                                WriteorCreateLog(stJalbeNixLogPath, "[Revit " & uiapp.Application.VersionNumber & ": FINISHED PRINTING PDF TO FILE: " & MyFolderPath & CurrentSheetExportOptions.FileName & ".pdf]")
                                            Next
                                        Else
                                            CurrentModel.Export(MyFolderPath, MySheetList, CurrentSheetExportOptions)
                                            'log message
                                            WriteorCreateLog(stJalbeNixLogPath, "[Revit " & uiapp.Application.VersionNumber & ": FINISHED PRINTING PDF TO FILE: " & MyFolderPath & CurrentSheetExportOptions.FileName & ".pdf]")
                                        End If
                                    Else
                                        ' Any other combination method, including
                                        ' AllSheetsCombined, prints every selected sheet into one
                                        ' PDF with the base name.
                                        CurrentModel.Export(MyFolderPath, MySheetList, CurrentSheetExportOptions)
                                        'log message
                                        WriteorCreateLog(stJalbeNixLogPath, "[Revit " & uiapp.Application.VersionNumber & ": FINISHED PRINTING PDF TO FILE: " & MyFolderPath & CurrentSheetExportOptions.FileName & ".pdf]")
                                    End If

                                    ' if export links separately, then print the sheets of each linked model
                                    '=========================
                                    If ExportLinksSeparately = "1" Then

                                        'grab a list of links
                                        '==================================================================================================================
                                        Dim LinkedModels As DocumentSet = GetLinkedDocuments(CurrentModel)

                                        ' Linked models are printed only when the third field is
                                        ' exactly "1". Each link is handled in its own Try with
                                        ' its own name and sheets, so a failure in one link is
                                        ' logged and the next link still prints.
                                        For Each LinkedModel As Document In LinkedModels

                                            Try
                                                'set the file name to be the linked model name
                                                CurrentSheetExportOptions.FileName = GetDocCentralName(LinkedModel)

                                                'strip out the file extension if it was tacked onto the filename
                                                If CurrentSheetExportOptions.FileName.ToLower.EndsWith(".rvt") Then
                                                    ' The link's file name, taken from its central path
                                                    ' when workshared, becomes the base name with a
                                                    ' trailing .rvt removed, so a link Tower.rvt prints
                                                    ' as Tower.pdf or, in per-sheet mode, A101 -
                                                    ' Tower.pdf.
                                                    CurrentSheetExportOptions.FileName = CurrentSheetExportOptions.FileName.Substring(0, CurrentSheetExportOptions.FileName.Length - 4)
                                                End If

                                                'make a list of sheets to print
                                                '==================================================================================================================
                                                Dim MyLinkSheetList As New List(Of ElementId)
                                                ' Links always print every printable sheet sorted by
                                                ' number; the prefix and print-set choices made for
                                                ' the host model are not applied to linked models.
                                                Dim SheetColl As ICollection(Of Element) = New FilteredElementCollector(LinkedModel).WherePasses(New ElementClassFilter(GetType(Autodesk.Revit.DB.ViewSheet), False)).ToElements()
                                                Dim MyLinkSheetElementList As New List(Of Autodesk.Revit.DB.ViewSheet)
                                                For Each x As Autodesk.Revit.DB.Element In SheetColl
                                                    Dim sht As ViewSheet = TryCast(x, ViewSheet)
                                                    If sht.CanBePrinted Then
                                                        MyLinkSheetElementList.Add(sht)
                                                    End If
                                                Next
                                                'Order the list by sheet number
                                                MyLinkSheetElementList = (From c In MyLinkSheetElementList Order By c.SheetNumber).ToList()

                                                For Each LinkedSheet As Autodesk.Revit.DB.Element In MyLinkSheetElementList
                                                    MyLinkSheetList.Add(LinkedSheet.Id)
                                                Next

                                                'print linked sheets
                                                If SheetCombinationMethod = "IndividualSheets" Then
                                                    'this one is a little different...rework filenames
                                                    Dim PDFFileName As String = CurrentSheetExportOptions.FileName
                                                    For Each CurrentSheetId As ElementId In MyLinkSheetList
                                                        'print each Sheet
                                                        Dim MySingleSheetList As New List(Of ElementId)
                                                        MySingleSheetList.Add(CurrentSheetId)
                                                        Dim currentsheet = LinkedModel.GetElement(CurrentSheetId)
                                                        If Not currentsheet Is Nothing Then
                                                            Dim SheetElement = TryCast(currentsheet, ViewSheet)
                                                            If Not SheetElement Is Nothing Then
                                                                CurrentSheetExportOptions.FileName = SheetElement.SheetNumber & " - " & PDFFileName
                                                                ' Linked sheets are exported through the linked
                                                                ' document itself, into the same folder as the host
                                                                ' model's PDFs.
                                                                LinkedModel.Export(MyFolderPath, MySingleSheetList, CurrentSheetExportOptions)
                                                                'log message
                                                                WriteorCreateLog(stJalbeNixLogPath, "[Revit " & uiapp.Application.VersionNumber & ": FINISHED PRINTING PDF TO FILE: " & MyFolderPath & CurrentSheetExportOptions.FileName & ".pdf]")
                                                            End If
                                                        End If
                                                    Next
                                                ElseIf SheetCombinationMethod = "IndividualSheetsReverseName" Then
                                                    'this one is a little different...rework filenames
                                                    Dim PDFFileName2 As String = CurrentSheetExportOptions.FileName
                                                    For Each CurrentSheetId As ElementId In MyLinkSheetList
                                                        'print each Sheet
                                                        Dim MySingleSheetList As New List(Of ElementId)
                                                        MySingleSheetList.Add(CurrentSheetId)
                                                        Dim currentsheet = LinkedModel.GetElement(CurrentSheetId)
                                                        If Not currentsheet Is Nothing Then
                                                            Dim SheetElement = TryCast(currentsheet, ViewSheet)
                                                            If Not SheetElement Is Nothing Then
                                                                CurrentSheetExportOptions.FileName = PDFFileName2 & " - " & SheetElement.SheetNumber
                                                                LinkedModel.Export(MyFolderPath, MySingleSheetList, CurrentSheetExportOptions)
                                                                'log message
                                                                WriteorCreateLog(stJalbeNixLogPath, "[Revit " & uiapp.Application.VersionNumber & ": FINISHED PRINTING PDF TO FILE: " & MyFolderPath & CurrentSheetExportOptions.FileName & ".pdf]")
                                                            End If
                                                        End If
                                                    Next
                                                ElseIf SheetCombinationMethod = "IndividualSheetsNumOnly" Then
                                                    'this one is a little different...rework filenames
                                                    For Each CurrentSheetId As ElementId In MyLinkSheetList
                                                        'print each Sheet
                                                        Dim MySingleSheetList As New List(Of ElementId)
                                                        MySingleSheetList.Add(CurrentSheetId)
                                                        Dim currentsheet = LinkedModel.GetElement(CurrentSheetId)
                                                        If Not currentsheet Is Nothing Then
                                                            Dim SheetElement = TryCast(currentsheet, ViewSheet)
                                                            If Not SheetElement Is Nothing Then
                                                                CurrentSheetExportOptions.FileName = SheetElement.SheetNumber
                                                                LinkedModel.Export(MyFolderPath, MySingleSheetList, CurrentSheetExportOptions)
                                                                'log message
                                                                WriteorCreateLog(stJalbeNixLogPath, "[Revit " & uiapp.Application.VersionNumber & ": FINISHED PRINTING PDF TO FILE: " & MyFolderPath & CurrentSheetExportOptions.FileName & ".pdf]")
                                                            End If
                                                        End If
                                                    Next
                                                ElseIf SheetCombinationMethod = "IndividualSheetsNumAndName" Then
                                                    'this one is a little different...rework filenames
                                                    For Each CurrentSheetId As ElementId In MyLinkSheetList
                                                        'print each Sheet
                                                        Dim MySingleSheetList As New List(Of ElementId)
                                                        MySingleSheetList.Add(CurrentSheetId)
                                                        Dim currentsheet = LinkedModel.GetElement(CurrentSheetId)
                                                        If Not currentsheet Is Nothing Then
                                                            Dim SheetElement = TryCast(currentsheet, ViewSheet)
                                                            If Not SheetElement Is Nothing Then
                                                                CurrentSheetExportOptions.FileName = SheetElement.SheetNumber & " - " & SheetElement.Name
                                                                LinkedModel.Export(MyFolderPath, MySingleSheetList, CurrentSheetExportOptions)
                                                                'log message
                                                                WriteorCreateLog(stJalbeNixLogPath, "[Revit " & uiapp.Application.VersionNumber & ": FINISHED PRINTING PDF TO FILE: " & MyFolderPath & CurrentSheetExportOptions.FileName & ".pdf]")
                                                            End If
                                                        End If
                                                    Next

                                                ElseIf SheetCombinationMethod = "GroupSheets" Then

                                                    ' Group naming for a link starts from the link's
                                                    ' base name and reuses the division count parsed
                                                    ' from the host task's row.
                                                    Dim TempPDFFileName As String = CurrentSheetExportOptions.FileName


                                                    Dim TempNumberOfDivisionsForGroupPrint As Integer = 0
                                                    Try
                                                        TempNumberOfDivisionsForGroupPrint = Integer.Parse(NumberOfDivisionsForGroupPrint)
                                                    Catch ex As Exception
                                                    End Try

                                                    ' A sheet number shorter than N in a link still
                                                    ' throws in Substring, but only this link's Try
                                                    ' catches it, so other links keep printing.
                                                    If TempNumberOfDivisionsForGroupPrint > 0 Then
                                                        ' Get each sheet and make a list according to the sheets list...it's awful.
                                                        Dim SheetSetList As New Dictionary(Of String, List(Of ElementId))
                                                        For Each CurrentSheetId As ElementId In MyLinkSheetList
                                                            Dim currentsheet = LinkedModel.GetElement(CurrentSheetId)
                                                            If Not currentsheet Is Nothing Then
                                                                Dim SheetElement = TryCast(currentsheet, ViewSheet)
                                                                If Not SheetElement Is Nothing Then
                                                                    Dim SheetNumString As String = SheetElement.SheetNumber.Substring(0, TempNumberOfDivisionsForGroupPrint)
                                                                    If Not SheetSetList.ContainsKey(SheetNumString) Then
                                                                        SheetSetList.Add(SheetNumString, New List(Of ElementId))
                                                                    End If
                                                                    SheetSetList.Item(SheetNumString).Add(SheetElement.Id)
                                                                End If
                                                            End If
                                                        Next
                                                        For Each SheetSet In SheetSetList
                                                            'export the current sheet set and name it using the first 
                                                            Dim currentsheetList As List(Of ElementId) = New List(Of ElementId)
                                                            'for the current document (linked model name)
                                                            For Each CurrentSheetId In SheetSet.Value
                                                                currentsheetList.Add(CurrentSheetId)
                                                            Next

                                                            'export current sheet list 
                                                            CurrentSheetExportOptions.FileName = SheetSet.Key & " - " & TempPDFFileName
                                                            LinkedModel.Export(MyFolderPath, currentsheetList, CurrentSheetExportOptions)
                                                            'log message
                                                            WriteorCreateLog(stJalbeNixLogPath, "[Revit " & uiapp.Application.VersionNumber & ": FINISHED PRINTING PDF TO FILE: " & MyFolderPath & CurrentSheetExportOptions.FileName & ".pdf]")
                                                        Next
                                                    Else
                                                        LinkedModel.Export(MyFolderPath, MyLinkSheetList, CurrentSheetExportOptions)
                                                        'log message
                                                        WriteorCreateLog(stJalbeNixLogPath, "[Revit " & uiapp.Application.VersionNumber & ": FINISHED PRINTING PDF TO FILE: " & MyFolderPath & CurrentSheetExportOptions.FileName & ".pdf]")
                                                    End If

                                                ElseIf SheetCombinationMethod = "GroupSheetsReverseName" Then

                                                    Dim TempPDFFileName As String = CurrentSheetExportOptions.FileName


                                                    Dim TempNumberOfDivisionsForGroupPrint As Integer = 0
                                                    Try
                                                        TempNumberOfDivisionsForGroupPrint = Integer.Parse(NumberOfDivisionsForGroupPrint)
                                                    Catch ex As Exception
                                                    End Try

                                                    If TempNumberOfDivisionsForGroupPrint > 0 Then
                                                        ' Get each sheet and make a list according to the sheets list...it's awful.
                                                        Dim SheetSetList As New Dictionary(Of String, List(Of ElementId))
                                                        For Each CurrentSheetId As ElementId In MyLinkSheetList
                                                            Dim currentsheet = LinkedModel.GetElement(CurrentSheetId)
                                                            If Not currentsheet Is Nothing Then
                                                                Dim SheetElement = TryCast(currentsheet, ViewSheet)
                                                                If Not SheetElement Is Nothing Then
                                                                    Dim SheetNumString As String = SheetElement.SheetNumber.Substring(0, TempNumberOfDivisionsForGroupPrint)
                                                                    If Not SheetSetList.ContainsKey(SheetNumString) Then
                                                                        SheetSetList.Add(SheetNumString, New List(Of ElementId))
                                                                    End If
                                                                    SheetSetList.Item(SheetNumString).Add(SheetElement.Id)
                                                                End If
                                                            End If
                                                        Next
                                                        For Each SheetSet In SheetSetList
                                                            'export the current sheet set and name it using the first 
                                                            Dim currentsheetList As List(Of ElementId) = New List(Of ElementId)
                                                            'for the current document (linked model name)
                                                            For Each CurrentSheetId In SheetSet.Value
                                                                currentsheetList.Add(CurrentSheetId)
                                                            Next

                                                            'export current sheet list 
                                                            CurrentSheetExportOptions.FileName = TempPDFFileName & " - " & SheetSet.Key
                                                            LinkedModel.Export(MyFolderPath, currentsheetList, CurrentSheetExportOptions)
                                                            'log message
                                                            WriteorCreateLog(stJalbeNixLogPath, "[Revit " & uiapp.Application.VersionNumber & ": FINISHED PRINTING PDF TO FILE: " & MyFolderPath & CurrentSheetExportOptions.FileName & ".pdf]")
                                                        Next
                                                    Else
                                                        LinkedModel.Export(MyFolderPath, MyLinkSheetList, CurrentSheetExportOptions)
                                                        'log message
                                                        WriteorCreateLog(stJalbeNixLogPath, "[Revit " & uiapp.Application.VersionNumber & ": FINISHED PRINTING PDF TO FILE: " & MyFolderPath & CurrentSheetExportOptions.FileName & ".pdf]")
                                                    End If
                                                Else
                                                    ' Any other combination method prints all of the
                                                    ' link's sheets into one PDF named after the link.
                                                    LinkedModel.Export(MyFolderPath, MyLinkSheetList, CurrentSheetExportOptions)
                                                    'log message
                                                    WriteorCreateLog(stJalbeNixLogPath, "[Revit " & uiapp.Application.VersionNumber & ": FINISHED PRINTING PDF TO FILE: " & MyFolderPath & CurrentSheetExportOptions.FileName & ".pdf]")
                                                End If
                                            Catch ex As Exception
                                                'log message for linked xref error
                                                WriteorCreateLog(stJalbeNixLogPath, "[Revit " & uiapp.Application.VersionNumber & ": TASK ERROR WHILE PRINTING TO PDF]" & vbTab & ex.Message)
                                            End Try
                                        Next
                                    End If
                                Catch ex As Exception
                                    'log message for error fo entire loop
                                    WriteorCreateLog(stJalbeNixLogPath, "[Revit " & uiapp.Application.VersionNumber & ": TASK ERROR WHILE PRINTING TO PDF]" & vbTab & ex.Message)
                                End Try

                            End If
                        End Using

                    ElseIf AutomationTask.Tool = "Display Clashes" Then

                        'define print variables
                        Dim SheetSelectionMethod As String = "AllSheets"
                        ' Display Clashes parameters: selection method, prefixes or set name,
                        ' sheets-and-views flag, combination method, group division count, output
                        ' path, full-model flag, dated-folder flag. A row with fewer than 8 fields
                        ' does nothing beyond the transaction's start, cleanup and rollback.
                        Dim MySheetNames As String = ""
                        Dim ExportSheetsAndOrSheetViews As String = "0"
                        Dim PlaceInDatedFolderCheck As String = "0"
                        Dim ExportFullModelCheck As String = "0"
                        Dim SheetCombinationMethod As String = "AllSheetsCombined"
                        Dim NumberOfDivisionsForGroupPrint As String = "0"
                        Dim MyOutputFilePath As String = ""

                        'start a transaction for later rollback without save
                        Dim t As New Transaction(CurrentModel, "Show Clashes In View")
                        ' Everything the clash tool changes in the model happens inside this
                        ' transaction, which is rolled back after the cleanup, so clash markers
                        ' and temporary view settings do not persist and a later sync saves none
                        ' of them.
                        t.Start()

                        Using MyReader As New Microsoft.VisualBasic.FileIO.TextFieldParser(New StringReader(AutomationTask.FunctionParameters))
                            MyReader.Delimiters = New String() {","}
                            MyReader.HasFieldsEnclosedInQuotes = True
                            Dim currentRowPart As String() = MyReader.ReadFields()
                            If currentRowPart.Length > 7 Then
                                SheetSelectionMethod = currentRowPart(0)
                                MySheetNames = currentRowPart(1)
                                ExportSheetsAndOrSheetViews = currentRowPart(2)
                                SheetCombinationMethod = currentRowPart(3)
                                NumberOfDivisionsForGroupPrint = currentRowPart(4)
                                MyOutputFilePath = currentRowPart(5)
                                ExportFullModelCheck = currentRowPart(6)
                                PlaceInDatedFolderCheck = currentRowPart(7)

                                'export it now as part of the printing tasks
                                Try

                                    'create PDF print folder
                                    Dim MyFileInfo As IO.FileInfo = New IO.FileInfo(MyOutputFilePath)
                                    ' As in Print Sheets, the output path's directory is the
                                    ' export folder and its file name, without .pdf, is the base
                                    ' name for the report and the PDFs.
                                    Dim dir As IO.DirectoryInfo = MyFileInfo.Directory
                                    Dim MyFolderPath = dir.FullName

                                    If MyFolderPath <> "" Then
                                        Microsoft.VisualBasic.FileIO.FileSystem.CreateDirectory(MyFolderPath)

                                        ' If it does not already end with a slash ("\"), then add one
                                        If (Right(MyFolderPath, 1) <> "\") Then
                                            MyFolderPath = MyFolderPath & "\"
                                        End If

                                        ' place in a dated folder if requested
                                        If PlaceInDatedFolderCheck = "1" Then
                                            ' Here the dated subfolder is switched on by the
                                            ' eighth field.
                                            MyFolderPath = MyFolderPath & DateTime.Now.Year.ToString & "-" & (DateTime.Now.Month).ToString("D2") & "-" & (DateTime.Now.Day).ToString("D2") & "\"
                                            Microsoft.VisualBasic.FileIO.FileSystem.CreateDirectory(MyFolderPath)
                                        End If

                                    End If


                                    'define print variables
                                    SheetCombinationMethod = currentRowPart(3)
                                    NumberOfDivisionsForGroupPrint = currentRowPart(4)


                                    'run the printing
                                    Dim MySheetList As New List(Of ElementId)

                                    'save list of sheets to a List
                                    Dim coll As ICollection(Of Element) = New FilteredElementCollector(CurrentModel).WherePasses(New ElementClassFilter(GetType(Autodesk.Revit.DB.ViewSheet), False)).ToElements()

                                    Dim SheetList = New List(Of Autodesk.Revit.DB.ViewSheet)
                                    For Each x As Autodesk.Revit.DB.Element In coll
                                        ' Same printable-sheet collection and sheet-number sort as
                                        ' Print Sheets; here the sort also sets the order in which
                                        ' sheets are clashed and counted in progress messages.
                                        Dim sht As Autodesk.Revit.DB.ViewSheet = TryCast(x, Autodesk.Revit.DB.ViewSheet)
                                        If sht.CanBePrinted Then
                                            SheetList.Add(sht)
                                        End If
                                    Next
                                    'Order the list by sheet number before beginning the clash detection function
                                    SheetList = (From c In SheetList Order By c.SheetNumber).ToList()

                                    'check if only printing sheets that begin with specific strings
                                    If SheetSelectionMethod = "SheetsThatStartWith" Then
                                        'narrow down to only sheets that start with...
                                        Dim SheetPrefixes As String() = MySheetNames.Split(",")
                                        For Each SheetItem As Autodesk.Revit.DB.Element In SheetList
                                            ' Prefix and print-set selection work exactly as in
                                            ' Print Sheets, using the second field.
                                            If MySheetNames <> "" Then
                                                Dim ElemAsSheet = TryCast(SheetItem, Autodesk.Revit.DB.ViewSheet)
                                                For Each myprefix In SheetPrefixes
                                                    If ElemAsSheet.SheetNumber.StartsWith(myprefix.Trim) Then
                                                        MySheetList.Add(SheetItem.Id)
                                                        Exit For
                                                    End If
                                                Next

                                            Else
                                                MySheetList.Add(SheetItem.Id)
                                            End If
                                        Next
                                    ElseIf SheetSelectionMethod = "PrintSetNamed" Then
                                        'get the specific print set
                                        'load the PDF print set
                                        Dim collector As New FilteredElementCollector(CurrentModel)
                                        Dim sheetSets As List(Of ViewSheetSet) = collector.OfClass(GetType(ViewSheetSet)).Cast(Of ViewSheetSet)().ToList()
                                        Dim FoundViewSheetSet As ViewSheetSet = Nothing
                                        For Each MyViewSheetSet As ViewSheetSet In sheetSets
                                            If MyViewSheetSet.Name = MySheetNames Then
                                                FoundViewSheetSet = MyViewSheetSet
                                                Exit For
                                            End If
                                        Next
                                        'add that to my list of sheets to print instead
                                        If Not FoundViewSheetSet Is Nothing Then
                                            For Each currentView As View In FoundViewSheetSet.OrderedViewList
                                                Dim addSheet As ViewSheet = TryCast(currentView, ViewSheet)
                                                If Not addSheet Is Nothing Then
                                                    MySheetList.Add(addSheet.Id)
                                                End If
                                            Next

                                        Else
                                            WriteorCreateLog(stJalbeNixLogPath, "[Revit " & uiapp.Application.VersionNumber & ": TASK ERROR: UNABLE TO FIND SHEET SET NAMED: " & MySheetNames & ", SO PRINTING ALL SHEETS IN MODEL]")
                                            For Each SheetItem As Autodesk.Revit.DB.Element In SheetList
                                                MySheetList.Add(SheetItem.Id)
                                            Next
                                        End If
                                    Else
                                        'in all other case, print all sheets
                                        'just set to print everything
                                        For Each SheetItem As Autodesk.Revit.DB.Element In SheetList
                                            MySheetList.Add(SheetItem.Id)
                                        Next
                                    End If


                                    'set options for HTML generation
                                    'set export file name from PDF file name
                                    Dim ExportFileName As String = MyFileInfo.Name
                                    ' The base name is fixed before any printing: it names the
                                    ' HTML report, and the per-sheet loops below overwrite
                                    ' ExportFileName, so the report path has to be built before
                                    ' they run.
                                    If ExportFileName.ToLower.EndsWith(".pdf") Then
                                        ExportFileName = ExportFileName.Substring(0, ExportFileName.Length - 4)
                                    End If
                                    'path of each printed clash file
                                    Dim PrintFilePath As String = ""
                                    'clash detect and export the files
                                    Dim MyQuickClash As New QuickClash
                                    ' Progress pop-ups are shown only when the host has a visible
                                    ' main window; unattended runs record progress in the log
                                    ' only.
                                    Dim ShowOutputMessages As Boolean = True
                                    If RevitWndHandle.ToString = "0" Then
                                        ShowOutputMessages = False
                                    End If
                                    If ShowOutputMessages = True Then
                                        Dim mymessagenow As String = "Starting Clash Operations"
                                        Dim myform As New ModelessMessage(mymessagenow, "Clash Status Update", 0.75, 4)
                                        myform.StartPosition = System.Windows.Forms.FormStartPosition.Manual
                                        Try
                                            ' The pop-up is placed at the bottom-right of its
                                            ' screen's working area by subtracting its size from
                                            ' the area's right and bottom edges; a positioning
                                            ' error leaves its Location unchanged.
                                            Dim workingArea As System.Drawing.Rectangle = System.Windows.Forms.Screen.GetWorkingArea(myform)
                                            myform.Location = New System.Drawing.Point(workingArea.Right - myform.Size.Width, workingArea.Bottom - myform.Size.Height)
                                        Catch ex As Exception
                                            'could be handled uniquely depending on error type if this error check becomes an issue...
                                            Dim MyStringError As String = ex.Message
                                        End Try
                                        myform.Show()
                                    End If

                                    WriteorCreateLog(stJalbeNixLogPath, "[Revit " & uiapp.Application.VersionNumber & ": STARTING CLASH OPERATIONS]")

                                    'try to run the code. if it fails, send a log message
                                    Dim MyClashOptions As New QuickClashOptions(uiapp, "RFProjects")
                                    Dim CheckedCategories As New List(Of Autodesk.Revit.DB.Category)
                                    ' Categories come from the ticked items of the category list
                                    ' built by QuickClashOptions; names that GetCategoryFromString
                                    ' cannot resolve are skipped.
                                    For Each listItem2 As String In MyClashOptions.CategoryCheckedListBox.CheckedItems
                                        'below is a list of lookup equipment in this ugly form instead of previous ugliness
                                        Dim compareFamCategory As Autodesk.Revit.DB.Category = MyClashOptions.GetCategoryFromString(listItem2)
                                        If Not compareFamCategory Is Nothing Then
                                            CheckedCategories.Add(compareFamCategory)
                                        End If
                                    Next
                                    Dim BIMrListOfParamIDs As New List(Of ElementId)
                                    BIMrListOfParamIDs.Clear()
                                    For Each CheckedCategory In CheckedCategories
                                        BIMrListOfParamIDs.Add(CheckedCategory.Id)
                                    Next
                                    'if there's no analyticals for a category in a model, this code will not load for any of the sheets.
                                    If BIMrListOfParamIDs.Count = 0 Then
                                        ' With no categories there is nothing to clash, so the
                                        ' whole RunAllTasksForModel call ends here; later tasks
                                        ' for this model, the sync, the completion entry and the
                                        ' removal of this task's line do not run.
                                        WriteorCreateLog(stJalbeNixLogPath, "[Revit " & uiapp.Application.VersionNumber & ": NO CATEGORIES TO CLASH AGAINST ARE SELECTED IN YOUR DEFAULTS.  OPEN THE DISPLAY CLASHES TOOL TO SET DEFAULTS.]")
                                        'exit the task as there is nothing that can be done
                                        t.RollBack()
                                        Exit Sub
                                    End If

                                    ' Only elements in the chosen categories take part in the
                                    ' clash.
                                    MyClashOptions.MyMultiCategoryFilter = New ElementMulticategoryFilter(BIMrListOfParamIDs)

                                    Dim CurrentDocSet As DocumentSet = New DocumentSet()

                                    'set the list of docs to clash as both all linked docs and the local model.
                                    CurrentDocSet = GetLinkedDocuments(CurrentModel)
                                    'add code to add all docs in current doc set to the list of docs to clash
                                    MyClashOptions.ListOfDocsToClash.Clear()
                                    For Each CurDoc As Document In CurrentDocSet
                                        MyClashOptions.ListOfDocsToClash.Add(CurDoc)
                                    Next
                                    ' The document set holds each loaded linked document once; the
                                    ' host model is added last so elements are clashed across all
                                    ' links and the model itself.
                                    MyClashOptions.ListOfDocsToClash.Add(CurrentModel)

                                    'list of sheets that have clashes in them
                                    Dim MasterSheetIdList As New List(Of ElementId)
                                    Dim MyPrintCount As Integer = 0
                                    ' Every selected sheet is visited, and the clash counts from
                                    ' its viewports decide whether it goes into MasterSheetIdList.
                                    For Each CurrentSheetId As ElementId In MySheetList
                                        'clash each Sheet
                                        MyPrintCount = MyPrintCount + 1
                                        Dim SheetElement As Autodesk.Revit.DB.ViewSheet = CurrentModel.GetElement(CurrentSheetId)

                                        Dim AllViewportsToActivateCount As Integer = 0
                                        Dim CurrentViewportsToActivateCount As Integer = 0

                                        ' Every viewport on the sheet is clashed in turn; the
                                        ' counters restart for each sheet, and only
                                        ' CurrentViewportsToActivateCount decides whether the
                                        ' sheet is kept.
                                        Dim ViewportsToActivateIdList As ICollection(Of ElementId) = SheetElement.GetAllViewports()
                                        Dim MyViewportsToActivateCount As Integer = 0
                                        For Each MyViewportsToActivate In ViewportsToActivateIdList
                                            MyViewportsToActivateCount = MyViewportsToActivateCount + 1
                                            ' A viewport whose view id does not resolve to a View
                                            ' is skipped and adds nothing to the count.
                                            Dim MyViewport As Viewport = CurrentModel.GetElement(MyViewportsToActivate)
                                            Dim MyViewportViewId As ElementId = MyViewport.ViewId
                                            Dim MyViewportView As View = CurrentModel.GetElement(MyViewportViewId)
                                            If Not MyViewportView Is Nothing Then
                                                Dim MyResult As String = ""
                                                ' The result is the clash count as text or "-1".
                                                ' "-1" stops checking the sheet's remaining
                                                ' viewports, and text that is not a whole number is
                                                ' ignored. Results 2, 0 and 3 give a sheet total of
                                                ' 5; results 2 then -1 leave 2 and the sheet is
                                                ' still kept.
                                                MyResult = MyClashOptions.ClashViewAndActivateTempViewTemplate(MyViewportView)
                                                If MyResult <> "-1" Then
                                                    'add count of running totals of clashes regardless
                                                    Dim ClashCountNumber As Integer = 0
                                                    Try
                                                        ClashCountNumber = CInt(MyResult)
                                                        AllViewportsToActivateCount = AllViewportsToActivateCount + ClashCountNumber
                                                        CurrentViewportsToActivateCount = CurrentViewportsToActivateCount + ClashCountNumber
                                                    Catch ex As Exception
                                                        Dim IgnoredText As String = ""
                                                    End Try
                                                Else
                                                    Exit For
                                                End If
                                            End If
                                        Next

                                        ' The per-sheet log entry is written whether or not any
                                        ' clash was found.
                                        WriteorCreateLog(stJalbeNixLogPath, "[Revit " & uiapp.Application.VersionNumber & ": FINISHED CLASHING SHEET " & SheetElement.SheetNumber & "]")
                                        If ShowOutputMessages = True Then
                                            ' Progress text shows position over total, for example
                                            ' (3/12), and a new pop-up is made for each sheet;
                                            ' DoEvents lets it paint while this loop keeps the
                                            ' thread busy.
                                            Dim mymessagenow As String = "Finished clashing sheet (" & MyPrintCount & "/" & MySheetList.Count & ") " & SheetElement.SheetNumber & vbNewLine & vbNewLine & "--You can ignore this message.  It will close itself.--" & vbNewLine & vbNewLine & "A copy of progress updates is also included in the RF Automator Log file."
                                            Dim myform As New ModelessMessage(mymessagenow, "Clash Status Update", 0.75, 4)
                                            myform.StartPosition = System.Windows.Forms.FormStartPosition.Manual
                                            Try
                                                Dim workingArea As System.Drawing.Rectangle = System.Windows.Forms.Screen.GetWorkingArea(myform)
                                                myform.Location = New System.Drawing.Point(workingArea.Right - myform.Size.Width, workingArea.Bottom - myform.Size.Height)
                                            Catch ex As Exception
                                                'could be handled uniquely depending on error type if this error check becomes an issue...
                                                Dim MyStringError As String = ex.Message
                                            End Try
                                            myform.Show()
                                            System.Windows.Forms.Application.DoEvents()
                                        End If

                                        'only keep the sheets with actual clashes in them for the report
                                        If CurrentViewportsToActivateCount > 0 Then
                                            ' A sheet is kept only when its viewports reported at
                                            ' least one clash; a total of 0 leaves it out of the
                                            ' clash-only print.
                                            MasterSheetIdList.Add(SheetElement.Id)
                                        End If

                                    Next

                                    'generate the html file from all generated clashes that are in the current model session and save it to a data variable
                                    Dim MyHTMLData = MyClashOptions.GenerateHTMLFromCurrentClashes()
                                    ' The report is written before any printing; FileMode.Create
                                    ' replaces an earlier report of the same name, and
                                    ' Encoding.Unicode writes the text as UTF-16.
                                    Dim MyHTMLReportFilePath As String = MyFolderPath & ExportFileName & "-Report.html"
                                    'Make the filestream and filewriter objects and clear the file if it exists
                                    Dim MyHTMLFileStream As FileStream = New FileStream(MyHTMLReportFilePath, FileMode.Create, FileAccess.Write)
                                    Dim MyHTMLFileWriter As StreamWriter = New StreamWriter(MyHTMLFileStream, System.Text.Encoding.Unicode)

                                    'write the entries to the file.
                                    MyHTMLFileWriter.WriteLine(MyHTMLData)
                                    ' Closing the writer also closes the underlying file stream,
                                    ' so the report is complete on disk before the PDFs are
                                    ' printed.
                                    MyHTMLFileWriter.Close()

                                    'modify MySheetList if we only want to print sheets with clashes
                                    If ExportFullModelCheck <> "1" Then
                                        'replace the sheet list with only the list of sheets that have clashes in it
                                        MySheetList.Clear()
                                        ' Unless the full-model flag is exactly "1", the print
                                        ' list is replaced by the clashing sheets in their
                                        ' original order; with no clashes the list becomes empty.
                                        For Each sheetwithclash As ElementId In MasterSheetIdList
                                            MySheetList.Add(sheetwithclash)
                                        Next
                                    End If

                                    'print the clashing sheets
                                    If SheetCombinationMethod = "IndividualSheets" Then
                                        ' File naming follows the Print Sheets modes, but the full
                                        ' path with .pdf is built here and passed to
                                        ' QuickClash.PrintClashSheets; printing happens while the
                                        ' transaction is still open, before the rollback below.
                                        Dim OriginalFileName As String = ExportFileName
                                        MyPrintCount = 0
                                        For Each CurrentSheetId As ElementId In MySheetList
                                            MyPrintCount = MyPrintCount + 1
                                            Dim MySingleSheetList As New List(Of ElementId)
                                            MySingleSheetList.Add(CurrentSheetId)
                                            Dim currentsheet = CurrentModel.GetElement(CurrentSheetId)
                                            If Not currentsheet Is Nothing Then
                                                Dim SheetElement = TryCast(currentsheet, ViewSheet)
                                                If Not SheetElement Is Nothing Then
                                                    ExportFileName = SheetElement.SheetNumber & " - " & OriginalFileName
                                                    PrintFilePath = MyFolderPath & ExportFileName & ".pdf"
                                                    MyQuickClash.PrintClashSheets(MySingleSheetList, CurrentModel, PrintFilePath)
                                                    WriteorCreateLog(stJalbeNixLogPath, "[Revit " & uiapp.Application.VersionNumber & ": FINISHED PRINTING PDF TO FILE: " & MyFolderPath & ExportFileName & ".pdf]")
                                                    If ShowOutputMessages = True Then
                                                        ' Per-file progress counts printed sheets against
                                                        ' the size of the print list.
                                                        Dim mymessagenow As String = "Finished printing file (" & MyPrintCount & "/" & MySheetList.Count & ") " & PrintFilePath & vbNewLine & vbNewLine & "--You can ignore this message.  It will close itself.--" & vbNewLine & vbNewLine & "A copy of progress updates is also included in the RF Automator Log file."
                                                        Dim myform As New ModelessMessage(mymessagenow, "Clash Status Update", 0.75, 4)
                                                        myform.StartPosition = System.Windows.Forms.FormStartPosition.Manual
                                                        Try
                                                            Dim workingArea As System.Drawing.Rectangle = System.Windows.Forms.Screen.GetWorkingArea(myform)
                                                            myform.Location = New System.Drawing.Point(workingArea.Right - myform.Size.Width, workingArea.Bottom - myform.Size.Height)
                                                        Catch ex As Exception
                                                            Dim MyStringError As String = ex.Message
                                                        End Try
                                                        myform.Show()
                                                        System.Windows.Forms.Application.DoEvents()
                                                    End If
                                                End If
                                            End If
                                        Next
                                    ElseIf SheetCombinationMethod = "IndividualSheetsReverseName" Then
                                        Dim OriginalFileName As String = ExportFileName
                                        MyPrintCount = 0
                                        For Each CurrentSheetId As ElementId In MySheetList
                                            MyPrintCount = MyPrintCount + 1
                                            Dim MySingleSheetList As New List(Of ElementId)
                                            MySingleSheetList.Add(CurrentSheetId)
                                            Dim currentsheet = CurrentModel.GetElement(CurrentSheetId)
                                            If Not currentsheet Is Nothing Then
                                                Dim SheetElement = TryCast(currentsheet, ViewSheet)
                                                If Not SheetElement Is Nothing Then
                                                    ExportFileName = OriginalFileName & " - " & SheetElement.SheetNumber
                                                    PrintFilePath = MyFolderPath & ExportFileName & ".pdf"
                                                    MyQuickClash.PrintClashSheets(MySingleSheetList, CurrentModel, PrintFilePath)
                                                    WriteorCreateLog(stJalbeNixLogPath, "[Revit " & uiapp.Application.VersionNumber & ": FINISHED PRINTING PDF TO FILE: " & MyFolderPath & ExportFileName & ".pdf]")
                                                    If ShowOutputMessages = True Then
                                                        Dim mymessagenow As String = "Finished printing file (" & MyPrintCount & "/" & MySheetList.Count & ") " & PrintFilePath & vbNewLine & vbNewLine & "--You can ignore this message.  It will close itself.--" & vbNewLine & vbNewLine & "A copy of progress updates is also included in the RF Automator Log file."
                                                        Dim myform As New ModelessMessage(mymessagenow, "Clash Status Update", 0.75, 4)
                                                        myform.StartPosition = System.Windows.Forms.FormStartPosition.Manual
                                                        Try
                                                            Dim workingArea As System.Drawing.Rectangle = System.Windows.Forms.Screen.GetWorkingArea(myform)
                                                            myform.Location = New System.Drawing.Point(workingArea.Right - myform.Size.Width, workingArea.Bottom - myform.Size.Height)
                                                        Catch ex As Exception
                                                            Dim MyStringError As String = ex.Message
                                                        End Try
                                                        myform.Show()
                                                        System.Windows.Forms.Application.DoEvents()
                                                    End If
                                                End If
                                            End If
                                        Next
                                    ElseIf SheetCombinationMethod = "IndividualSheetsNumOnly" Then
                                        MyPrintCount = 0
                                        For Each CurrentSheetId As ElementId In MySheetList
                                            MyPrintCount = MyPrintCount + 1
                                            Dim MySingleSheetList As New List(Of ElementId)
                                            MySingleSheetList.Add(CurrentSheetId)
                                            Dim currentsheet = CurrentModel.GetElement(CurrentSheetId)
                                            If Not currentsheet Is Nothing Then
                                                Dim SheetElement = TryCast(currentsheet, ViewSheet)
                                                If Not SheetElement Is Nothing Then
                                                    ExportFileName = SheetElement.SheetNumber
                                                    PrintFilePath = MyFolderPath & ExportFileName & ".pdf"
                                                    MyQuickClash.PrintClashSheets(MySingleSheetList, CurrentModel, PrintFilePath)
                                                    WriteorCreateLog(stJalbeNixLogPath, "[Revit " & uiapp.Application.VersionNumber & ": FINISHED PRINTING PDF TO FILE: " & MyFolderPath & ExportFileName & ".pdf]")
                                                    If ShowOutputMessages = True Then
                                                        Dim mymessagenow As String = "Finished printing file (" & MyPrintCount & "/" & MySheetList.Count & ") " & PrintFilePath & vbNewLine & vbNewLine & "--You can ignore this message.  It will close itself.--" & vbNewLine & vbNewLine & "A copy of progress updates is also included in the RF Automator Log file."
                                                        Dim myform As New ModelessMessage(mymessagenow, "Clash Status Update", 0.75, 4)
                                                        myform.StartPosition = System.Windows.Forms.FormStartPosition.Manual
                                                        Try
                                                            Dim workingArea As System.Drawing.Rectangle = System.Windows.Forms.Screen.GetWorkingArea(myform)
                                                            myform.Location = New System.Drawing.Point(workingArea.Right - myform.Size.Width, workingArea.Bottom - myform.Size.Height)
                                                        Catch ex As Exception
                                                            Dim MyStringError As String = ex.Message
                                                        End Try
                                                        myform.Show()
                                                        System.Windows.Forms.Application.DoEvents()
                                                    End If
                                                End If
                                            End If
                                        Next
                                    ElseIf SheetCombinationMethod = "IndividualSheetsNumAndName" Then
                                        MyPrintCount = 0
                                        For Each CurrentSheetId As ElementId In MySheetList
                                            MyPrintCount = MyPrintCount + 1
                                            Dim MySingleSheetList As New List(Of ElementId)
                                            MySingleSheetList.Add(CurrentSheetId)
                                            Dim currentsheet = CurrentModel.GetElement(CurrentSheetId)
                                            If Not currentsheet Is Nothing Then
                                                Dim SheetElement = TryCast(currentsheet, ViewSheet)
                                                If Not SheetElement Is Nothing Then
                                                    ExportFileName = SheetElement.SheetNumber & " - " & SheetElement.Name
                                                    PrintFilePath = MyFolderPath & ExportFileName & ".pdf"
                                                    MyQuickClash.PrintClashSheets(MySingleSheetList, CurrentModel, PrintFilePath)
                                                    WriteorCreateLog(stJalbeNixLogPath, "[Revit " & uiapp.Application.VersionNumber & ": FINISHED PRINTING PDF TO FILE: " & MyFolderPath & ExportFileName & ".pdf]")
                                                    If ShowOutputMessages = True Then
                                                        Dim mymessagenow As String = "Finished printing file (" & MyPrintCount & "/" & MySheetList.Count & ") " & PrintFilePath & vbNewLine & vbNewLine & "--You can ignore this message.  It will close itself.--" & vbNewLine & vbNewLine & "A copy of progress updates is also included in the RF Automator Log file."
                                                        Dim myform As New ModelessMessage(mymessagenow, "Clash Status Update", 0.75, 4)
                                                        myform.StartPosition = System.Windows.Forms.FormStartPosition.Manual
                                                        Try
                                                            Dim workingArea As System.Drawing.Rectangle = System.Windows.Forms.Screen.GetWorkingArea(myform)
                                                            myform.Location = New System.Drawing.Point(workingArea.Right - myform.Size.Width, workingArea.Bottom - myform.Size.Height)
                                                        Catch ex As Exception
                                                            Dim MyStringError As String = ex.Message
                                                        End Try
                                                        myform.Show()
                                                        System.Windows.Forms.Application.DoEvents()
                                                    End If
                                                End If
                                            End If
                                        Next
                                    ElseIf SheetCombinationMethod = "GroupSheets" Then
                                        Dim TempPDFFileName As String = ExportFileName
                                        Dim TempNumberOfDivisionsForGroupPrint As Integer = 0
                                        Try
                                            TempNumberOfDivisionsForGroupPrint = Integer.Parse(NumberOfDivisionsForGroupPrint)
                                        Catch ex As Exception
                                        End Try

                                        ' Group mode has the same leading-character grouping and
                                        ' the same Substring limit as in Print Sheets; a sheet
                                        ' number shorter than N ends the task through the Catch
                                        ' below.
                                        If TempNumberOfDivisionsForGroupPrint > 0 Then
                                            ' Get each sheet and make a list according to the sheets list
                                            Dim SheetSetList As New Dictionary(Of String, List(Of ElementId))
                                            For Each CurrentSheetId As ElementId In MySheetList
                                                Dim currentsheet = CurrentModel.GetElement(CurrentSheetId)
                                                If Not currentsheet Is Nothing Then
                                                    Dim SheetElement = TryCast(currentsheet, ViewSheet)
                                                    If Not SheetElement Is Nothing Then
                                                        Dim SheetNumString As String = SheetElement.SheetNumber.Substring(0, TempNumberOfDivisionsForGroupPrint)
                                                        If Not SheetSetList.ContainsKey(SheetNumString) Then
                                                            SheetSetList.Add(SheetNumString, New List(Of ElementId))
                                                        End If
                                                        SheetSetList.Item(SheetNumString).Add(SheetElement.Id)
                                                    End If
                                                End If
                                            Next
                                            ' MyPrintCount is reset so progress now counts groups
                                            ' rather than sheets.
                                            MyPrintCount = 0
                                            For Each SheetSet In SheetSetList
                                                MyPrintCount = MyPrintCount + 1
                                                Dim currentsheetList As List(Of ElementId) = New List(Of ElementId)
                                                For Each CurrentSheetId In SheetSet.Value
                                                    currentsheetList.Add(CurrentSheetId)
                                                Next

                                                ExportFileName = SheetSet.Key & " - " & TempPDFFileName
                                                PrintFilePath = MyFolderPath & ExportFileName & ".pdf"
                                                MyQuickClash.PrintClashSheets(currentsheetList, CurrentModel, PrintFilePath)
                                                WriteorCreateLog(stJalbeNixLogPath, "[Revit " & uiapp.Application.VersionNumber & ": FINISHED PRINTING PDF TO FILE: " & MyFolderPath & ExportFileName & ".pdf]")
                                                If ShowOutputMessages = True Then
                                                    Dim mymessagenow As String = "Finished printing file (" & MyPrintCount & "/" & SheetSetList.Count & ") " & PrintFilePath & vbNewLine & vbNewLine & "--You can ignore this message.  It will close itself.--" & vbNewLine & vbNewLine & "A copy of progress updates is also included in the RF Automator Log file."
                                                    Dim myform As New ModelessMessage(mymessagenow, "Clash Status Update", 0.75, 4)
                                                    myform.StartPosition = System.Windows.Forms.FormStartPosition.Manual
                                                    Try
                                                        Dim workingArea As System.Drawing.Rectangle = System.Windows.Forms.Screen.GetWorkingArea(myform)
                                                        myform.Location = New System.Drawing.Point(workingArea.Right - myform.Size.Width, workingArea.Bottom - myform.Size.Height)
                                                    Catch ex As Exception
                                                        Dim MyStringError As String = ex.Message
                                                    End Try
                                                    myform.Show()
                                                    System.Windows.Forms.Application.DoEvents()
                                                End If
                                            Next
                                        Else
                                            ' A zero or unparseable division count prints all
                                            ' sheets into one file with the base name.
                                            PrintFilePath = MyFolderPath & ExportFileName & ".pdf"
                                            MyQuickClash.PrintClashSheets(MySheetList, CurrentModel, PrintFilePath)
                                            WriteorCreateLog(stJalbeNixLogPath, "[Revit " & uiapp.Application.VersionNumber & ": FINISHED PRINTING PDF TO FILE: " & MyFolderPath & ExportFileName & ".pdf]")
                                            If ShowOutputMessages = True Then
                                                Dim mymessagenow As String = "Finished printing file " & PrintFilePath & vbNewLine & vbNewLine & "--You can ignore this message.  It will close itself.--" & vbNewLine & vbNewLine & "A copy of progress updates is also included in the RF Automator Log file."
                                                Dim myform As New ModelessMessage(mymessagenow, "Clash Status Update", 0.75, 4)
                                                myform.StartPosition = System.Windows.Forms.FormStartPosition.Manual
                                                Try
                                                    Dim workingArea As System.Drawing.Rectangle = System.Windows.Forms.Screen.GetWorkingArea(myform)
                                                    myform.Location = New System.Drawing.Point(workingArea.Right - myform.Size.Width, workingArea.Bottom - myform.Size.Height)
                                                Catch ex As Exception
                                                    Dim MyStringError As String = ex.Message
                                                End Try
                                                myform.Show()
                                                System.Windows.Forms.Application.DoEvents()
                                            End If
                                        End If
                                    ElseIf SheetCombinationMethod = "GroupSheetsReverseName" Then
                                        Dim TempPDFFileName As String = ExportFileName
                                        Dim TempNumberOfDivisionsForGroupPrint As Integer = 0
                                        Try
                                            TempNumberOfDivisionsForGroupPrint = Integer.Parse(NumberOfDivisionsForGroupPrint)
                                        Catch ex As Exception
                                        End Try

                                        If TempNumberOfDivisionsForGroupPrint > 0 Then
                                            ' Get each sheet and make a list according to the sheets list
                                            Dim SheetSetList As New Dictionary(Of String, List(Of ElementId))
                                            For Each CurrentSheetId As ElementId In MySheetList
                                                Dim currentsheet = CurrentModel.GetElement(CurrentSheetId)
                                                If Not currentsheet Is Nothing Then
                                                    Dim SheetElement = TryCast(currentsheet, ViewSheet)
                                                    If Not SheetElement Is Nothing Then
                                                        Dim SheetNumString As String = SheetElement.SheetNumber.Substring(0, TempNumberOfDivisionsForGroupPrint)
                                                        If Not SheetSetList.ContainsKey(SheetNumString) Then
                                                            SheetSetList.Add(SheetNumString, New List(Of ElementId))
                                                        End If
                                                        SheetSetList.Item(SheetNumString).Add(SheetElement.Id)
                                                    End If
                                                End If
                                            Next
                                            MyPrintCount = 0
                                            For Each SheetSet In SheetSetList
                                                MyPrintCount = MyPrintCount + 1
                                                Dim currentsheetList As List(Of ElementId) = New List(Of ElementId)
                                                For Each CurrentSheetId In SheetSet.Value
                                                    currentsheetList.Add(CurrentSheetId)
                                                Next

                                                ExportFileName = TempPDFFileName & " - " & SheetSet.Key
                                                PrintFilePath = MyFolderPath & ExportFileName & ".pdf"
                                                MyQuickClash.PrintClashSheets(currentsheetList, CurrentModel, PrintFilePath)
                                                WriteorCreateLog(stJalbeNixLogPath, "[Revit " & uiapp.Application.VersionNumber & ": FINISHED PRINTING PDF TO FILE: " & MyFolderPath & ExportFileName & ".pdf]")
                                                If ShowOutputMessages = True Then
                                                    Dim mymessagenow As String = "Finished printing file (" & MyPrintCount & "/" & SheetSetList.Count & ") " & PrintFilePath & vbNewLine & vbNewLine & "--You can ignore this message.  It will close itself.--" & vbNewLine & vbNewLine & "A copy of progress updates is also included in the RF Automator Log file."
                                                    Dim myform As New ModelessMessage(mymessagenow, "Clash Status Update", 0.75, 4)
                                                    myform.StartPosition = System.Windows.Forms.FormStartPosition.Manual
                                                    Try
                                                        Dim workingArea As System.Drawing.Rectangle = System.Windows.Forms.Screen.GetWorkingArea(myform)
                                                        myform.Location = New System.Drawing.Point(workingArea.Right - myform.Size.Width, workingArea.Bottom - myform.Size.Height)
                                                    Catch ex As Exception
                                                        Dim MyStringError As String = ex.Message
                                                    End Try
                                                    myform.Show()
                                                    System.Windows.Forms.Application.DoEvents()
                                                End If
                                            Next
                                        Else
                                            PrintFilePath = MyFolderPath & ExportFileName & ".pdf"
                                            MyQuickClash.PrintClashSheets(MySheetList, CurrentModel, PrintFilePath)
                                            WriteorCreateLog(stJalbeNixLogPath, "[Revit " & uiapp.Application.VersionNumber & ": FINISHED PRINTING PDF TO FILE: " & MyFolderPath & ExportFileName & ".pdf]")
                                            If ShowOutputMessages = True Then
                                                Dim mymessagenow As String = "Finished printing file " & PrintFilePath & vbNewLine & vbNewLine & "--You can ignore this message.  It will close itself.--" & vbNewLine & vbNewLine & "A copy of progress updates is also included in the RF Automator Log file."
                                                Dim myform As New ModelessMessage(mymessagenow, "Clash Status Update", 0.75, 4)
                                                myform.StartPosition = System.Windows.Forms.FormStartPosition.Manual
                                                Try
                                                    Dim workingArea As System.Drawing.Rectangle = System.Windows.Forms.Screen.GetWorkingArea(myform)
                                                    myform.Location = New System.Drawing.Point(workingArea.Right - myform.Size.Width, workingArea.Bottom - myform.Size.Height)
                                                Catch ex As Exception
                                                    Dim MyStringError As String = ex.Message
                                                End Try
                                                myform.Show()
                                                System.Windows.Forms.Application.DoEvents()
                                            End If
                                        End If
                                    Else
                                        ' Any other combination method prints one combined PDF
                                        ' with the base name.
                                        PrintFilePath = MyFolderPath & ExportFileName & ".pdf"
                                        MyQuickClash.PrintClashSheets(MySheetList, CurrentModel, PrintFilePath)
                                        WriteorCreateLog(stJalbeNixLogPath, "[Revit " & uiapp.Application.VersionNumber & ": FINISHED PRINTING PDF TO FILE: " & MyFolderPath & ExportFileName & ".pdf]")
                                        If ShowOutputMessages = True Then
                                            Dim mymessagenow As String = "Finished printing file " & PrintFilePath & vbNewLine & vbNewLine & "--You can ignore this message.  It will close itself.--" & vbNewLine & vbNewLine & "A copy of progress updates is also included in the RF Automator Log file."
                                            Dim myform As New ModelessMessage(mymessagenow, "Clash Status Update", 0.75, 4)
                                            myform.StartPosition = System.Windows.Forms.FormStartPosition.Manual
                                            Try
                                                Dim workingArea As System.Drawing.Rectangle = System.Windows.Forms.Screen.GetWorkingArea(myform)
                                                myform.Location = New System.Drawing.Point(workingArea.Right - myform.Size.Width, workingArea.Bottom - myform.Size.Height)
                                            Catch ex As Exception
                                                Dim MyStringError As String = ex.Message
                                            End Try
                                            myform.Show()
                                            System.Windows.Forms.Application.DoEvents()
                                        End If
                                    End If

                                Catch ex As Exception
                                    'log message for error
                                    WriteorCreateLog(stJalbeNixLogPath, "[Revit " & uiapp.Application.VersionNumber & ": TASK ERROR WHILE PRINTING TO PDF]" & vbTab & ex.Message)
                                End Try

                            End If

                        End Using

                        'remove the clash results and temporary view settings from all views
                        Dim ViewCollector As ICollection(Of Element) = New FilteredElementCollector(CurrentModel).WherePasses(New ElementCategoryFilter(BuiltInCategory.OST_Views)).WhereElementIsNotElementType().ToElements()
                        ' Cleanup visits every non-type view element and, for a dependent view,
                        ' uses the primary view's spatial field manager; only a manager holding a
                        ' result schema named RF Clashes is cleared and deleted, and errors for a
                        ' view are discarded so the rest are still cleaned.
                        For Each TempCurView As Autodesk.Revit.DB.View In ViewCollector
                            Try
                                Dim MyMainView As Autodesk.Revit.DB.View
                                ' GetPrimaryViewId gives an id with value -1 when the view is not
                                ' dependent, so the view's own manager is used.
                                If TempCurView.GetPrimaryViewId.Value <> -1 Then
                                    MyMainView = CurrentModel.GetElement(TempCurView.GetPrimaryViewId)
                                Else
                                    MyMainView = TempCurView
                                End If
                                Dim FieldManager As Autodesk.Revit.DB.Analysis.SpatialFieldManager = Autodesk.Revit.DB.Analysis.SpatialFieldManager.GetSpatialFieldManager(MyMainView)
                                If FieldManager IsNot Nothing Then
                                    Dim resultIDs As List(Of Integer) = FieldManager.GetRegisteredResults()
                                    For Each id As Integer In resultIDs
                                        Dim schema As Autodesk.Revit.DB.Analysis.AnalysisResultSchema = FieldManager.GetResultSchema(id)
                                        If schema.Name = "RF Clashes" Then
                                            FieldManager.Clear()
                                            Try
                                                CurrentModel.Delete(FieldManager.Id)
                                            Catch ex As Exception
                                                Dim ErrorMessage As String = ex.Message
                                            End Try
                                            ' Temporary view properties are turned off on the view
                                            ' being visited, which may be a dependent view even
                                            ' when the cleared manager belonged to its primary
                                            ' view.
                                            TempCurView.DisableTemporaryViewMode(TemporaryViewMode.TemporaryViewProperties)
                                            Exit For
                                        End If
                                    Next
                                End If
                            Catch ex As Exception
                            End Try
                        Next

                        'rollback the transaction so the temporary clash views are not kept
                        t.RollBack()

                    End If

                    'then sync the model at the end if there is a task to do that
                    If AutomationTask.SyncBeforeClose = True Then
                        'Sync if sync before close with a central model path if it's the right Revit version
                        If AutomationTask.OpenDetached = True Then
                            'can't sync a detached model.
                            WriteorCreateLog(stJalbeNixLogPath, "[Revit " & CurrentModel.Application.VersionNumber & ": UNABLE TO SYNC]" & vbTab & "Model was opened detached, so option to sync is ignored.  Use the RVT/NWC export options to save detached copies of models.")
                        Else
                            ' The sync runs after whichever tool ran, even an unknown one, but
                            ' only when the model opened; a detached model is only logged because
                            ' it is no longer tied to a central file. Each task with the flag set
                            ' syncs again, so several such tasks on one model sync several times.
                            SyncCurrentModel(CurrentModel, stJalbeNixLogPath)
                        End If
                    End If

                End If

                'append to log the completion of the task
                WriteorCreateLog(stJalbeNixLogPath, "[Revit " & uiapp.Application.VersionNumber & ": COMPLETED TASK]" & vbTab & currenttaskstring)

                'remove each task from the file as it gets processed, just in case something goes wrong during a build.
                Dim RFATaskFilePath = DocumentsPath & "\RFTools Files\JalbeNix\JalbeNixTaskList.txt"
                ' The completion entry and the line removal are reached for every matching task,
                ' including when the model failed to open or the tool name matched nothing.
                RemoveLineFromJalbeNixFile(RFATaskFilePath, currenttaskstring)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Clashes the given sheets in CurrentModel, writes an HTML report when any sheet has clashes,
    ''' and prints only the clashing sheets into one PDF named ClashSheets- plus the options' file
    ''' name. PDFExportPath is joined by plain concatenation, so it must end with a backslash: a
    ''' folder ending in Out\ and file name Set give Out\ClashSheets-Set.pdf and
    ''' ClashSheets-Set-Report.html. The caller's MySheetList is cleared and refilled with the
    ''' clashing sheets.
    ''' </summary>
    Public Sub PrintClashFromExportTask(uiapp As UIApplication, CurrentModel As Document, ReceivedPDFExportOptions As PDFExportOptions, MySheetList As List(Of ElementId), PDFExportPath As String)

        'copy file name mods from original print code
        Dim ClashedDocMainPrintPath As String = "ClashSheets-" & ReceivedPDFExportOptions.FileName

        'second, print the list of sheets to the folder with files
        'set the log path and name
        Dim DocumentsPath As String = Nothing
        DocumentsPath = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        Dim myrftoolslogfolder = DocumentsPath & "\RFTools Files\JalbeNix\Logs\"
        Microsoft.VisualBasic.FileIO.FileSystem.CreateDirectory(myrftoolslogfolder)
        Dim stJalbeNixLogPath As String = myrftoolslogfolder & DateTime.Now.Year.ToString & "-" & DateTime.Now.Month.ToString & "_JalbeNixLog.txt"

        'start a transaction for later rollback without save
        Using t As New Transaction(CurrentModel, "Show Clashes In View")
            ' Starting the transaction before clashing keeps the clash markers and temporary view
            ' settings in place while the sheets print; the rollback at the end removes them from
            ' the model.
            t.Start()
            ' Errors from clashing, report writing or printing are logged, and the view cleanup
            ' and rollback below still run.
            Try
                'go through and clash all sheets in the list and save the sheets with clashes
                Dim MyClashOptions As New QuickClashOptions(uiapp, "RFProjects")
                Dim CheckedCategories As New List(Of Autodesk.Revit.DB.Category)
                For Each listItem2 As String In MyClashOptions.CategoryCheckedListBox.CheckedItems
                    'below is a list of lookup equipment in this ugly form instead of previous ugliness
                    Dim compareFamCategory As Autodesk.Revit.DB.Category = MyClashOptions.GetCategoryFromString(listItem2)
                    If Not compareFamCategory Is Nothing Then
                        CheckedCategories.Add(compareFamCategory)
                    End If
                Next
                Dim BIMrListOfParamIDs As New List(Of ElementId)
                BIMrListOfParamIDs.Clear()
                For Each CheckedCategory In CheckedCategories
                    BIMrListOfParamIDs.Add(CheckedCategory.Id)
                Next
                'if there's no analyticals for a category in a model, this code will not load for any of the sheets.
                If BIMrListOfParamIDs.Count = 0 Then
                    WriteorCreateLog(stJalbeNixLogPath, "[Revit " & uiapp.Application.VersionNumber & ": NO CATEGORIES TO CLASH AGAINST ARE SELECTED IN YOUR DEFAULTS.  OPEN THE DISPLAY CLASHES TOOL TO SET DEFAULTS.]")
                    'exit the task as there is nothing that can be done
                    Exit Sub
                End If

                MyClashOptions.MyMultiCategoryFilter = New ElementMulticategoryFilter(BIMrListOfParamIDs)

                Dim CurrentDocSet As DocumentSet = New DocumentSet()

                'set the list of docs to clash as both all linked docs and the local model.
                CurrentDocSet = GetLinkedDocuments(CurrentModel)
                'add code to add all docs in current doc set to the list of docs to clash
                MyClashOptions.ListOfDocsToClash.Clear()
                For Each CurDoc As Document In CurrentDocSet
                    MyClashOptions.ListOfDocsToClash.Add(CurDoc)
                Next
                MyClashOptions.ListOfDocsToClash.Add(CurrentModel)

                'list of sheets that have clashes in them
                Dim MasterSheetIdList As New List(Of ElementId)
                Dim MyPrintCount As Integer = 0
                ' Clashes are counted per sheet the same way as in the Display Clashes task; "-1"
                ' stops the sheet's remaining viewports.
                For Each CurrentSheetId As ElementId In MySheetList
                    MyPrintCount = MyPrintCount + 1
                    Dim SheetElement As Autodesk.Revit.DB.ViewSheet = CurrentModel.GetElement(CurrentSheetId)
                    ' Ids that do not resolve to a sheet are skipped here rather than clashed.
                    If Not SheetElement Is Nothing Then
                        Dim AllViewportsToActivateCount As Integer = 0
                        Dim CurrentViewportsToActivateCount As Integer = 0

                        Dim ViewportsToActivateIdList As ICollection(Of ElementId) = SheetElement.GetAllViewports()
                        Dim MyViewportsToActivateCount As Integer = 0
                        For Each MyViewportsToActivate In ViewportsToActivateIdList
                            MyViewportsToActivateCount = MyViewportsToActivateCount + 1
                            Dim MyViewport As Viewport = CurrentModel.GetElement(MyViewportsToActivate)
                            Dim MyViewportViewId As ElementId = MyViewport.ViewId
                            Dim MyViewportView As View = CurrentModel.GetElement(MyViewportViewId)
                            If Not MyViewportView Is Nothing Then
                                Dim MyResult As String = ""
                                MyResult = MyClashOptions.ClashViewAndActivateTempViewTemplate(MyViewportView)
                                If MyResult <> "-1" Then
                                    'add count of running totals of clashes regardless
                                    Dim ClashCountNumber As Integer = 0
                                    Try
                                        ClashCountNumber = CInt(MyResult)
                                        AllViewportsToActivateCount = AllViewportsToActivateCount + ClashCountNumber
                                        CurrentViewportsToActivateCount = CurrentViewportsToActivateCount + ClashCountNumber
                                    Catch ex As Exception
                                        Dim IgnoredText As String = ""
                                    End Try
                                Else
                                    Exit For
                                End If
                            End If
                        Next

                        'only print the sheets with actual clashes in them
                        If CurrentViewportsToActivateCount > 0 Then
                            MasterSheetIdList.Add(SheetElement.Id())
                        End If
                    End If
                Next

                'generate the html file from all generated clashes that are in the current model session and save it to a data variable
                If MasterSheetIdList.Count > 0 Then
                    ' The report is written only when at least one sheet clashed; otherwise no
                    ' HTML file is created.
                    Dim MyHTMLData = MyClashOptions.GenerateHTMLFromCurrentClashes()
                    ' The report name is PDFExportPath, then ClashSheets- and the base name, then
                    ' -Report.html.
                    Dim MyHTMLReportFilePath As String = PDFExportPath & ClashedDocMainPrintPath & "-Report.html"
                    'Make the filestream and filewriter objects and clear the file if it exists
                    Dim MyHTMLFileStream As FileStream = New FileStream(MyHTMLReportFilePath, FileMode.Create, FileAccess.Write)
                    Dim MyHTMLFileWriter As StreamWriter = New StreamWriter(MyHTMLFileStream, System.Text.Encoding.Unicode)

                    'write the entries to the file.
                    MyHTMLFileWriter.WriteLine(MyHTMLData)
                    MyHTMLFileWriter.Close()
                End If

                'only print sheets with clashes
                MySheetList.Clear()
                ' MySheetList is the caller's list, changed in place, so the caller sees only the
                ' clashing sheets afterwards.
                For Each sheetwithclash As ElementId In MasterSheetIdList
                    MySheetList.Add(sheetwithclash)
                Next

                'generate the appropriate print settings
                Dim ClashedDocMainPrintPath2 As String = PDFExportPath & ClashedDocMainPrintPath & ".pdf"

                'print the clashing sheets
                Dim MyQuickClash = New QuickClash
                ' All clashing sheets go into one PDF; with no clashing sheets the list handed
                ' over is empty.
                MyQuickClash.PrintClashSheets(MySheetList, CurrentModel, ClashedDocMainPrintPath2)


            Catch ex As Exception
                'log message for error
                WriteorCreateLog(stJalbeNixLogPath, "[Revit " & uiapp.Application.VersionNumber & ": TASK ERROR WHILE PRINTING TO PDF]" & vbTab & ex.Message)
            End Try

            'remove the clash results and temporary view settings from all views
            Dim collector As ICollection(Of Element) = New FilteredElementCollector(CurrentModel).WherePasses(New ElementCategoryFilter(BuiltInCategory.OST_Views)).WhereElementIsNotElementType().ToElements()
            ' Same cleanup as in the Display Clashes task, run whether or not the clash work above
            ' succeeded, before the rollback.
            For Each TempCurView As Autodesk.Revit.DB.View In collector
                Try
                    Dim MyMainView As Autodesk.Revit.DB.View
                    If TempCurView.GetPrimaryViewId.Value <> -1 Then
                        MyMainView = CurrentModel.GetElement(TempCurView.GetPrimaryViewId)
                    Else
                        MyMainView = TempCurView
                    End If
                    Dim FieldManager As Autodesk.Revit.DB.Analysis.SpatialFieldManager = Autodesk.Revit.DB.Analysis.SpatialFieldManager.GetSpatialFieldManager(MyMainView)
                    If FieldManager IsNot Nothing Then
                        Dim resultIDs As List(Of Integer) = FieldManager.GetRegisteredResults()
                        For Each id As Integer In resultIDs
                            Dim schema As Autodesk.Revit.DB.Analysis.AnalysisResultSchema = FieldManager.GetResultSchema(id)
                            If schema.Name = "RF Clashes" Then
                                FieldManager.Clear()
                                Try
                                    CurrentModel.Delete(FieldManager.Id)
                                Catch ex As Exception
                                    Dim ErrorMessage As String = ex.Message
                                End Try
                                TempCurView.DisableTemporaryViewMode(TemporaryViewMode.TemporaryViewProperties)
                                Exit For
                            End If
                        Next
                    End If
                Catch ex As Exception
                End Try
            Next

            'rollback the transaction so the temporary clash views are not kept
            t.RollBack()

        End Using

    End Sub
    ''' <summary>
    ''' Returns the loaded documents behind the model's Revit link instances, each once. An instance
    ''' whose link is not loaded gives Nothing and is skipped, and an element that fails the cast or
    ''' lookup is skipped by the Catch.
    ''' </summary>
    Private Function GetLinkedDocuments(ByVal MyCurrentDocument As Document) As DocumentSet

        ' Collect the linked revit models

        Dim ListOfDocumentsWithinThisDoc As DocumentSet = New DocumentSet

        Dim LinkedFileCollector As FilteredElementCollector = New FilteredElementCollector(MyCurrentDocument)

        Dim ListOfCoordinationModelPaths As New List(Of String)

        ' Filtering by both the links category and the RevitLinkInstance class leaves out link
        ' types and other elements in that category.
        Dim linkedfilecoll As IList(Of Element) = LinkedFileCollector.OfCategory(Autodesk.Revit.DB.BuiltInCategory.OST_RvtLinks).
            OfClass(GetType(Autodesk.Revit.DB.RevitLinkInstance)).ToElements()
        For Each curElement As Element In linkedfilecoll

            ' discriminate between the link types
            Try
                Dim pLinkInstance As RevitLinkInstance = TryCast(curElement, RevitLinkInstance)
                Dim pLinkDoc As Document = pLinkInstance.GetLinkDocument()
                If Not pLinkDoc Is Nothing Then
                    'filter out linked copies of linked models to avoid double reload later
                    If ListOfCoordinationModelPaths.Contains(pLinkDoc.GetHashCode()) = False Then
                        ' Several instances of the same link share one loaded document, so
                        ' tracking each document by its hash code keeps it from being inserted
                        ' into the set twice.
                        ListOfDocumentsWithinThisDoc.Insert(pLinkDoc)
                        ListOfCoordinationModelPaths.Add(pLinkDoc.GetHashCode())
                    End If
                End If
            Catch ex As Exception
                Dim myerror As String = ""
                ' probably a CAD link in the model
            End Try

        Next

        Return ListOfDocumentsWithinThisDoc

    End Function

    ''' <summary>
    ''' Returns the file name only, preferring the central model path for workshared documents and
    ''' falling back to the document's own path; a workshared document whose central path ends in
    ''' Tower.rvt gives Tower.rvt.
    ''' </summary>
    Private Function GetDocCentralName(ByVal CurrentDoc As Document) As String

        Dim myfilename As String

        'get model central path if it's a workshared file and save it to the definitive list
        If CurrentDoc.IsWorkshared Then
            ' A workshared document may have no central path, in which case the document's own
            ' path is used below.
            If Not CurrentDoc.GetWorksharingCentralModelPath() Is Nothing Then
                myfilename = ModelPathUtils.ConvertModelPathToUserVisiblePath(CurrentDoc.GetWorksharingCentralModelPath())
            End If
        End If

        'if the central path isn't found, set it to the file save name if it exists
        If myfilename = Nothing Then
            myfilename = CurrentDoc.PathName
        End If

        'trim right until last index of path separator '\'
        'This way we can have a cleaner name for the file
        If myfilename <> Nothing Then
            ' Path.GetFileName keeps the extension, so callers that want a base name strip .rvt
            ' themselves, as the linked-model printing does.
            myfilename = Path.GetFileName(myfilename)
        End If

        Return myfilename
    End Function

    ''' <summary>
    ''' Synchronises a workshared model with central, relinquishing every kind of borrowed element
    ''' and workset, or saves a non-workshared model in place. Errors, including saving a model that
    ''' has never been saved to a file, are logged as TASK ERROR ON SYNC and not rethrown.
    ''' </summary>
    Private Sub SyncCurrentModel(ByVal CurrentModel As Document, ByVal JalbeNixLogPath As String)

        Try
            'setup the sync options or the generic options to be used for models that aren't workshared
            Dim CentralTransactOptions As TransactWithCentralOptions = New TransactWithCentralOptions()
            Dim syncOptions As SynchronizeWithCentralOptions = New SynchronizeWithCentralOptions()
            ' relinquish anything that might still be checked out
            Dim relinquishOptions2 As RelinquishOptions = New RelinquishOptions(True)
            ' RelinquishOptions(True) already turns on all five flags; setting them again makes
            ' the relinquish scope explicit.
            relinquishOptions2.CheckedOutElements = True
            relinquishOptions2.FamilyWorksets = True
            relinquishOptions2.StandardWorksets = True
            relinquishOptions2.UserWorksets = True
            relinquishOptions2.ViewWorksets = True
            syncOptions.SetRelinquishOptions(relinquishOptions2)

            'sync the model
            If CurrentModel.IsWorkshared Then
                CurrentModel.SynchronizeWithCentral(CentralTransactOptions, syncOptions)
            Else
                Dim nwc_savopt As New SaveOptions()
                ' Default SaveOptions save the non-workshared model at its current path.
                CurrentModel.Save(nwc_savopt)
            End If
        Catch ex As Exception
            WriteorCreateLog(JalbeNixLogPath, "[Revit " & CurrentModel.Application.VersionNumber & ": TASK ERROR ON SYNC]" & vbTab & ex.Message)
        End Try

    End Sub

    'get an jalbenix model from the list of started tasks for data holding...
    Private Function GetJalbeNixModelFromTask(ByVal CurrentJalbeNixTask As JalbeNixTask) As JalbeNixModel

        ' Builds the per-model record from a task; the identity fields copied here are the ones
        ' compared when grouping tasks into models.
        Dim CurrentModelToAutomate As New JalbeNixModel
        CurrentModelToAutomate.CentralPath = CurrentJalbeNixTask.CentralPath
        CurrentModelToAutomate.ModelGUID = CurrentJalbeNixTask.ModelGUID
        CurrentModelToAutomate.ModelName = CurrentJalbeNixTask.ModelName
        CurrentModelToAutomate.ProjectGUID = CurrentJalbeNixTask.ProjectGUID
        CurrentModelToAutomate.RevitVersion = CurrentJalbeNixTask.RevitVersion
        CurrentModelToAutomate.OpenDetached = CurrentJalbeNixTask.OpenDetached
        CurrentModelToAutomate.BIM360CloudRegion = CurrentJalbeNixTask.BIM360CloudRegion
        CurrentModelToAutomate.SyncBeforeClose = CurrentJalbeNixTask.SyncBeforeClose
        CurrentModelToAutomate.LeaveOpen = CurrentJalbeNixTask.LeaveOpen
        ' Nothing GUIDs and region become empty strings so the cloud-or-local test and the
        ' identity comparisons work on strings; name, path and version are not normalised this
        ' way.
        If CurrentModelToAutomate.ModelGUID Is Nothing Then CurrentModelToAutomate.ModelGUID = ""
        If CurrentModelToAutomate.ProjectGUID Is Nothing Then CurrentModelToAutomate.ProjectGUID = ""
        If CurrentModelToAutomate.BIM360CloudRegion Is Nothing Then CurrentModelToAutomate.BIM360CloudRegion = ""
        CurrentModelToAutomate.WorksetStatus = "All"
        ' Workset status is read from markers inside the function field; when both markers appear,
        ' WorksetsClosed wins. Tasks read from the file always carry at least an empty function
        ' string.
        If CurrentJalbeNixTask.RFFunction.Contains("[WorksetsClosed]") Then
            CurrentModelToAutomate.WorksetStatus = "None"
        ElseIf CurrentJalbeNixTask.RFFunction.Contains("[WorksetsLastViewed]") Then
            CurrentModelToAutomate.WorksetStatus = "LastViewed"
        End If

        Return CurrentModelToAutomate

    End Function


    ''' <summary>
    ''' Answers every dialog the host raises while the handler is attached, so the run never waits
    ''' for a click. Only task dialogs are logged, with their message text; other dialog kinds are
    ''' answered without a log entry.
    ''' </summary>
    Private Sub AppDialogShowingHandler(sender As Object, args As DialogBoxShowingEventArgs)
        'for now, just dismiss every popup
        Dim DialogBoxId As String = args.DialogId
        ' TryCast gives Nothing for dialogs that are not task dialogs, so no message text is read
        ' for them.
        Dim tds As TaskDialogShowingEventArgs = TryCast(args, TaskDialogShowingEventArgs)

        Dim MyMessage As String = ""

        If Not tds Is Nothing Then
            MyMessage = tds.Message

            'set log file and create folder if it doesn't exist
            Dim DocumentsPath As String = Nothing
            ' The log path is built only for task dialogs, inside the branch that writes to it.
            DocumentsPath = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
            Dim myrftoolslogfolder = DocumentsPath & "\RFTools Files\JalbeNix\Logs\"
            Microsoft.VisualBasic.FileIO.FileSystem.CreateDirectory(myrftoolslogfolder)
            Dim stJalbeNixLogPath As String = myrftoolslogfolder & DateTime.Now.Year.ToString & "-" & DateTime.Now.Month.ToString & "_JalbeNixLog.txt"

            'log message for ignoring dialog box
            Try
                ' A logging failure is swallowed so the dialog is still answered below.
                WriteorCreateLog(stJalbeNixLogPath, "[SUPPRESS DIALOG]" & vbTab & MyMessage)
            Catch ex As Exception
            End Try

        End If

        ' The same result code is returned for every dialog, whatever buttons it offers.
        args.OverrideResult(1)
    End Sub
    ''' <summary>
    ''' Logs every failure message, deletes warnings, and resolves errors with the first resolution
    ''' type they support from a fixed order, then asks the host to go on with the commit. The
    ''' processing result set for the last message in the list is the one left in place.
    ''' </summary>
    Private Sub Application_FailuresProcessing(sender As Object, e As Autodesk.Revit.DB.Events.FailuresProcessingEventArgs)
        Dim FailAccess As Autodesk.Revit.DB.FailuresAccessor = e.GetFailuresAccessor
        ' GetFailureMessages lists every failure posted in the transaction being processed; each
        ' is logged and handled in turn.
        Dim FailureList As IEnumerable(Of Autodesk.Revit.DB.FailureMessageAccessor) = FailAccess.GetFailureMessages

        For Each FaliureItem As Autodesk.Revit.DB.FailureMessageAccessor In FailureList

            'set log file and create folder if it doesn't exist
            Dim DocumentsPath As String = Nothing
            ' The log path is rebuilt for every failure message, so each message also repeats the
            ' folder creation.
            DocumentsPath = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
            Dim myrftoolslogfolder = DocumentsPath & "\RFTools Files\JalbeNix\Logs\"
            Microsoft.VisualBasic.FileIO.FileSystem.CreateDirectory(myrftoolslogfolder)
            Dim stJalbeNixLogPath As String = myrftoolslogfolder & DateTime.Now.Year.ToString & "-" & DateTime.Now.Month.ToString & "_JalbeNixLog.txt"

            'log message for ignoring popup on screen error message
            Try
                ' Logging has its own Try so a failure to read or write the message does not stop
                ' the failure from being handled.
                Dim MyMessage As String = FaliureItem.GetDescriptionText
                WriteorCreateLog(stJalbeNixLogPath, "[SUPPRESS ERROR]" & vbTab & MyMessage)
            Catch ex As Exception
            End Try

            'set up a pipeline that glosses over warnings, deletes them, and prevents them from popping up.
            Dim severity As Autodesk.Revit.DB.FailureSeverity = FaliureItem.GetSeverity
            ' Deleting a warning removes it from this transaction's failures so no warning prompt
            ' appears; Continue lets processing go on.
            If severity = FailureSeverity.Warning Then
                FailAccess.DeleteWarning(FaliureItem)
                e.SetProcessingResult(Autodesk.Revit.DB.FailureProcessingResult.Continue)
            Else
                ' Resolution order when several are offered: delete elements, detach, quit edit
                ' mode, skip, default, unlock constraints, others, save, fix, show. A failure
                ' offering both delete and detach is resolved by deleting, so this handler can
                ' remove elements from the model.
                If FaliureItem.HasResolutionOfType(Autodesk.Revit.DB.FailureResolutionType.DeleteElements) Then
                    FaliureItem.SetCurrentResolutionType(Autodesk.Revit.DB.FailureResolutionType.DeleteElements)
                ElseIf FaliureItem.HasResolutionOfType(Autodesk.Revit.DB.FailureResolutionType.DetachElements) Then
                    FaliureItem.SetCurrentResolutionType(Autodesk.Revit.DB.FailureResolutionType.DetachElements)
                ElseIf FaliureItem.HasResolutionOfType(Autodesk.Revit.DB.FailureResolutionType.QuitEditMode) Then
                    FaliureItem.SetCurrentResolutionType(Autodesk.Revit.DB.FailureResolutionType.QuitEditMode)
                ElseIf FaliureItem.HasResolutionOfType(Autodesk.Revit.DB.FailureResolutionType.SkipElements) Then
                    FaliureItem.SetCurrentResolutionType(Autodesk.Revit.DB.FailureResolutionType.SkipElements)
                ElseIf FaliureItem.HasResolutionOfType(Autodesk.Revit.DB.FailureResolutionType.Default) Then
                    FaliureItem.SetCurrentResolutionType(Autodesk.Revit.DB.FailureResolutionType.Default)
                ElseIf FaliureItem.HasResolutionOfType(Autodesk.Revit.DB.FailureResolutionType.UnlockConstraints) Then
                    FaliureItem.SetCurrentResolutionType(Autodesk.Revit.DB.FailureResolutionType.UnlockConstraints)
                ElseIf FaliureItem.HasResolutionOfType(Autodesk.Revit.DB.FailureResolutionType.Others) Then
                    FaliureItem.SetCurrentResolutionType(Autodesk.Revit.DB.FailureResolutionType.Others)
                ElseIf FaliureItem.HasResolutionOfType(Autodesk.Revit.DB.FailureResolutionType.SaveDocument) Then
                    FaliureItem.SetCurrentResolutionType(Autodesk.Revit.DB.FailureResolutionType.SaveDocument)
                ElseIf FaliureItem.HasResolutionOfType(Autodesk.Revit.DB.FailureResolutionType.FixElements) Then
                    FaliureItem.SetCurrentResolutionType(Autodesk.Revit.DB.FailureResolutionType.FixElements)
                ElseIf FaliureItem.HasResolutionOfType(Autodesk.Revit.DB.FailureResolutionType.ShowElements) Then
                    FaliureItem.SetCurrentResolutionType(Autodesk.Revit.DB.FailureResolutionType.ShowElements)
                End If

                FailAccess.ResolveFailure(FaliureItem)

                Dim opt As Autodesk.Revit.DB.FailureHandlingOptions = FailAccess.GetFailureHandlingOptions
                ' ClearAfterRollback clears the failures if the transaction ends up rolled back,
                ' and ProceedWithCommit tells the host to go on committing with the chosen
                ' resolutions applied.
                opt.SetClearAfterRollback(True)
                FailAccess.SetFailureHandlingOptions(opt)
                e.SetProcessingResult(Autodesk.Revit.DB.FailureProcessingResult.ProceedWithCommit)

            End If
        Next

    End Sub

End Class
