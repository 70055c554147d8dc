Option Explicit On

Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports System.Windows
Imports System.Windows.Media.Animation
Imports System.Windows.Media.Media3D

Public Class MainWindow
    'constants
    Private Const VersionYear As String = "2027"
    'folder references
    Private UserAppDataPath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
    Private AppDataPath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
    Private PerUserAddinFolder As String = UserAppDataPath & "\Autodesk\Revit\Addins\" & VersionYear & "\"
    Private PerUserInstallFolder As String = UserAppDataPath & "\Autodesk\Revit\Addins\" & VersionYear & "\LorvoVex" & VersionYear & ".bundle\Contents\"
    Private PerComputerInstallFolder As String = AppDataPath & "\Autodesk\ApplicationPlugins\LorvoVex" & VersionYear & ".bundle\Contents\"
    Private AutodeskAppStoreInstallFolder As String = UserAppDataPath & "\Autodesk\ApplicationPlugins\LorvoVex" & VersionYear & ".bundle\Contents\"

    'progress data
    Private ProgMax As Integer
    Private ProgCurrent As Integer
    Private LabelMessage As String
    Private ProgressMessage As String
    Private CancelDisable As Boolean
    Private UpdateCancelled As Boolean
    Private ShowForceUpdate As Boolean

    Private CurrentVersion_ParameterXfmr As String
    Private CurrentVersion_AddIns As String
    Private CurrentVersion_Bridge As String
    Private CurrentVersion_Ribbon As String
    Private CurrentVersion_CodeAnalysis_CSharp As String
    Private CurrentVersion_CodeAnalysis As String

    Private WebVersion_ParameterXfmr As String
    Private WebVersion_AddIns As String
    Private WebVersion_Bridge As String
    Private WebVersion_Ribbon As String
    Private WebVersion_CodeAnalysis_CSharp As String
    Private WebVersion_CodeAnalysis As String

    Private PerformForceUpdate As Boolean
    Private QuietInstall As Boolean

    'download
    Private WithEvents _
        MyFileDownload As WebFileDownloader
    'Background Worker
    Public WithEvents BackgroundWorker As BackgroundWorker

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        RotateStory()
        ' Add any initialization after the InitializeComponent() call.
        Dim MyArgs() As String = System.Environment.GetCommandLineArgs()
        QuietInstall = False
        PerformForceUpdate = False
        For Each Arg As String In MyArgs
            If Arg.ToLower.Contains("quiet") Then
                QuietInstall = True
                Me.Hide()
            End If
            If Arg.ToLower.Contains("force") Then
                PerformForceUpdate = True
            End If
        Next

        'Use background worker
        BackgroundWorker = New BackgroundWorker()
        BackgroundWorker.RunWorkerAsync()
    End Sub


    Private Sub RotateStory()
        '3-D animation stuff
        '3-D ROTATION
        Dim myAngleRotation As AxisAngleRotation3D = Me.myAngleRotation


        For Each myVisual As Object In MainViewport3D.Children
            If myVisual.GetType Is GetType(ModelVisual3D) Then
                With CType(myVisual, ModelVisual3D)
                    myAngleRotation.Axis = New Vector3D(0, 1, 0)
                    Dim _3dTrans As New RotateTransform3D
                    _3dTrans.Rotation = myAngleRotation
                    .Transform = _3dTrans
                    Dim myAngleBuilder As New DoubleAnimation()
                    myAngleBuilder.From = myAngleRotation.Angle + 360
                    myAngleBuilder.To = myAngleRotation.Angle
                    myAngleBuilder.AutoReverse = False
                    myAngleBuilder.RepeatBehavior = RepeatBehavior.Forever
                    myAngleBuilder.Duration = New Duration(TimeSpan.FromSeconds(10))
                    Dim myStoryboard As New Storyboard()
                    myStoryboard.Children.Add(myAngleBuilder)
                    Storyboard.SetTargetName(myAngleBuilder, "myAngleRotation")
                    Storyboard.SetTargetProperty(myAngleBuilder, New PropertyPath(AxisAngleRotation3D.AngleProperty))
                    myStoryboard.Begin(Me)
                End With
            End If
        Next
    End Sub

    Private Sub _Downloader_FileDownloadSizeObtained(ByVal iFileSize As Long) Handles MyFileDownload.FileDownloadSizeObtained
        ProgMax = Convert.ToInt32(iFileSize)
        ProgCurrent = 0
        Me.Dispatcher.BeginInvoke(New Action(AddressOf UpdateUI))
    End Sub


    Private Sub _Downloader_FileDownloadComplete() Handles _
          MyFileDownload.FileDownloadComplete
        ProgCurrent = 0
        LabelMessage = "Comparing Version Information"
        ProgressMessage = ""
        CancelDisable = True
        Me.Dispatcher.BeginInvoke(New Action(AddressOf UpdateUI))
    End Sub

    Private Sub _Downloader_FileDownloadFailed(ByVal ex As Exception) Handles _
    MyFileDownload.FileDownloadFailed
        If Not QuietInstall Then MsgBox("An error has occured during download: " & ex.Message)
    End Sub


    Private Sub _Downloader_AmountDownloadedChanged(ByVal iNewProgress As Long) Handles _
          MyFileDownload.AmountDownloadedChanged
        ProgressMessage = WebFileDownloader.FormatFileSize(iNewProgress) & " of " & WebFileDownloader.FormatFileSize(ProgMax) & " downloaded"
        ProgCurrent = Convert.ToInt32(iNewProgress)
        Me.Dispatcher.BeginInvoke(New Action(AddressOf UpdateUI))
    End Sub

    Private Sub _Downloader_FileDownloadStopped() Handles _
          MyFileDownload.FileDownloadStopped
        UpdateCancelled = True
        CancelDisable = True
        LabelMessage = "Update Cancelled"
        ProgCurrent = 0
        Me.Dispatcher.BeginInvoke(New Action(AddressOf UpdateUI))
    End Sub


    Private Sub BackgroundWorker_DoWork(sender As Object, e As DoWorkEventArgs) Handles BackgroundWorker.DoWork
        'Starting process
        UpdateCancelled = False
        ShowForceUpdate = False

        ProgCurrent = 0 'Automatically initializes value with zero
        ProgMax = 100  'Sets the value of progressbar maximum
        ProgressMessage = "Waiting..."
        Dim UserDocumentsPath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        Dim UpdateTempFolder As String = PerUserInstallFolder & "Updates\"
        'check to see if we have a local file
        My.Computer.FileSystem.CreateDirectory(UpdateTempFolder)
        Dim LocalIniFile As String = UpdateTempFolder & "Updates" & VersionYear & ".ini"
        If IO.File.Exists(LocalIniFile) Then
            CurrentVersion_ParameterXfmr = GetValueFromUpdateIni(VersionYear & "ParameterXfmr", LocalIniFile)
            CurrentVersion_AddIns = GetValueFromUpdateIni(VersionYear & "AddIns", LocalIniFile)
            CurrentVersion_Bridge = GetValueFromUpdateIni(VersionYear & "Bridge", LocalIniFile)
            CurrentVersion_Ribbon = GetValueFromUpdateIni(VersionYear & "Ribbon", LocalIniFile)
            CurrentVersion_CodeAnalysis_CSharp = GetValueFromUpdateIni("CodeAnalysis_CSharp", LocalIniFile)
            CurrentVersion_CodeAnalysis = GetValueFromUpdateIni("CodeAnalysis", LocalIniFile)

        Else
            CreateNewUpdateIni()
            CurrentVersion_ParameterXfmr = "1.0.0.00"
            CurrentVersion_AddIns = "1.0.0.00"
            CurrentVersion_Bridge = "1.0.0.00"
            CurrentVersion_Ribbon = "1.0.0.00"
            CurrentVersion_CodeAnalysis_CSharp = "1.0.0.00"
            CurrentVersion_CodeAnalysis = "1.0.0.00"
        End If
        'download web ini file
        Dim WebIniFile As String = UpdateTempFolder & "WebUpdates" & VersionYear & ".ini"
        Try
            MyFileDownload = New WebFileDownloader
            MyFileDownload.DownloadFile("https://www.toolsupdates.example/updates/WebUpdates" & VersionYear & ".ini", WebIniFile)
        Catch ex As Exception
            MsgBox("Error retrieving updates: " & ex.Message, , "Unable To Connect To Web Updates")

        End Try

        If IO.File.Exists(WebIniFile) Then
            WebVersion_ParameterXfmr = GetValueFromUpdateIni(VersionYear & "ParameterXfmr", WebIniFile)
            WebVersion_AddIns = GetValueFromUpdateIni(VersionYear & "AddIns", WebIniFile)
            WebVersion_Bridge = GetValueFromUpdateIni(VersionYear & "Bridge", WebIniFile)
            WebVersion_Ribbon = GetValueFromUpdateIni(VersionYear & "Ribbon", WebIniFile)
            WebVersion_CodeAnalysis_CSharp = GetValueFromUpdateIni("CodeAnalysis_CSharp", WebIniFile)
            WebVersion_CodeAnalysis = GetValueFromUpdateIni("CodeAnalysis", WebIniFile)

        Else
            WebVersion_ParameterXfmr = "1.0.0.00"
            WebVersion_AddIns = "1.0.0.00"
            WebVersion_Bridge = "1.0.0.00"
            WebVersion_Ribbon = "1.0.0.00"
            WebVersion_CodeAnalysis_CSharp = "1.0.0.00"
            WebVersion_CodeAnalysis = "1.0.0.00"
        End If

        Dim UpdateToPerUser As Boolean = False
        Dim FilesToUpdate() As String 'List of files that need to be updated
        Dim FilesToUpdateCount As Integer
        Dim ErrorMessageDisplayed As Boolean


        Do
            ReDim Preserve FilesToUpdate(0)
            FilesToUpdateCount = 0
            If IsNewerVersion(WebVersion_ParameterXfmr, CurrentVersion_ParameterXfmr) Or PerformForceUpdate Or UpdateToPerUser Then
                ReDim Preserve FilesToUpdate(FilesToUpdateCount)
                FilesToUpdate(FilesToUpdateCount) = VersionYear & "ParameterXfmr.dll"
                FilesToUpdateCount += 1
            End If
            If IsNewerVersion(WebVersion_AddIns, CurrentVersion_AddIns) Or PerformForceUpdate Or UpdateToPerUser Then
                ReDim Preserve FilesToUpdate(FilesToUpdateCount)
                FilesToUpdate(FilesToUpdateCount) = VersionYear & "AddIns.dll"
                FilesToUpdateCount += 1
            End If
            If IsNewerVersion(WebVersion_Bridge, CurrentVersion_Bridge) Or PerformForceUpdate Or UpdateToPerUser Then
                ReDim Preserve FilesToUpdate(FilesToUpdateCount)
                FilesToUpdate(FilesToUpdateCount) = VersionYear & "Bridge.dll"
                FilesToUpdateCount += 1
            End If
            If IsNewerVersion(WebVersion_Ribbon, CurrentVersion_Ribbon) Or PerformForceUpdate Then
                ReDim Preserve FilesToUpdate(FilesToUpdateCount)
                FilesToUpdate(FilesToUpdateCount) = VersionYear & "Ribbon.dll"
                FilesToUpdateCount += 1
            End If
            If IsNewerVersion(WebVersion_CodeAnalysis_CSharp, CurrentVersion_CodeAnalysis_CSharp) Or PerformForceUpdate Then
                ReDim Preserve FilesToUpdate(FilesToUpdateCount)
                FilesToUpdate(FilesToUpdateCount) = "Microsoft.CodeAnalysis.CSharp.dll"
                FilesToUpdateCount += 1
            End If
            If IsNewerVersion(WebVersion_CodeAnalysis, CurrentVersion_CodeAnalysis) Or PerformForceUpdate Then
                ReDim Preserve FilesToUpdate(FilesToUpdateCount)
                FilesToUpdate(FilesToUpdateCount) = "Microsoft.CodeAnalysis.dll"
                FilesToUpdateCount += 1
            End If

            ErrorMessageDisplayed = False

            If FilesToUpdateCount = 0 Then
                'Completing process
                LabelMessage = "All Files Are Up To Date"
                ProgressMessage = "File versions: " & CurrentVersion_ParameterXfmr & ", " & CurrentVersion_AddIns & ", " & CurrentVersion_Bridge & ", " & CurrentVersion_Ribbon & ", " & CurrentVersion_CodeAnalysis_CSharp & ", " & CurrentVersion_CodeAnalysis
                CancelDisable = True
                ShowForceUpdate = True
                Me.Dispatcher.BeginInvoke(New Action(AddressOf UpdateUI))

                If QuietInstall Then
                    Me.Dispatcher.BeginInvoke(New Action(AddressOf CloseUI))
                End If
                Exit Sub

            Else


                Try
                    Dim FolderToInstall As String
                    'determine if we have the addin installed here for per user
                    If IO.File.Exists(PerUserAddinFolder & "LorvoVex" & VersionYear & ".addin") Then
                        FolderToInstall = PerUserInstallFolder
                    ElseIf IO.File.Exists(PerComputerInstallFolder & "LorvoVex" & VersionYear & ".addin") Then
                        FolderToInstall = PerComputerInstallFolder
                    Else
                        FolderToInstall = AutodeskAppStoreInstallFolder
                    End If


                    If Not UpdateToPerUser Then
                        'determine if file is a readonly
                        'we perform this check to see if the per user updated file exists
                        If IO.File.Exists(PerUserInstallFolder & "UpdatedLibraries\" & VersionYear & "Bridge.dll") Then
                            'skip letting it check perform checks on those files because we already know the update is going to per user
                            UpdateToPerUser = True
                            Continue Do
                        Else
                            'else make sure we can open the files
                            Try
                                File.Open(FolderToInstall & VersionYear & "ParameterXfmr.dll", FileMode.Open, FileAccess.ReadWrite, FileShare.None).Close()
                            Catch ex As Exception
                                If TypeOf ex Is UnauthorizedAccessException OrElse ex.Message.ToLower.Contains("is denied.") Then
                                    UpdateToPerUser = True
                                    Continue Do
                                Else
                                    'do nothing
                                End If

                            End Try
                            Try
                                File.Open(FolderToInstall & VersionYear & "AddIns.dll", FileMode.Open, FileAccess.ReadWrite, FileShare.None).Close()
                            Catch ex As Exception
                                If TypeOf ex Is UnauthorizedAccessException OrElse ex.Message.ToLower.Contains("is denied.") Then
                                    UpdateToPerUser = True
                                    Continue Do
                                Else
                                    'do nothing
                                End If

                            End Try
                            Try
                                File.Open(FolderToInstall & VersionYear & "Bridge.dll", FileMode.Open, FileAccess.ReadWrite, FileShare.None).Close()
                            Catch ex As Exception
                                If TypeOf ex Is UnauthorizedAccessException OrElse ex.Message.ToLower.Contains("is denied.") Then
                                    UpdateToPerUser = True
                                    Continue Do
                                Else
                                    'do nothing
                                End If

                            End Try
                            Try
                                File.Open(FolderToInstall & "Microsoft.CodeAnalysis.CSharp.dll", FileMode.Open, FileAccess.ReadWrite, FileShare.None).Close()
                            Catch ex As Exception
                                If TypeOf ex Is UnauthorizedAccessException OrElse ex.Message.ToLower.Contains("is denied.") Then
                                    UpdateToPerUser = True
                                    Continue Do
                                Else
                                    'do nothing
                                End If
                            End Try
                            Try
                                File.Open(FolderToInstall & "Microsoft.CodeAnalysis.dll", FileMode.Open, FileAccess.ReadWrite, FileShare.None).Close()
                            Catch ex As Exception
                                If TypeOf ex Is UnauthorizedAccessException OrElse ex.Message.ToLower.Contains("is denied.") Then
                                    UpdateToPerUser = True
                                    Continue Do
                                Else
                                    'do nothing
                                End If
                            End Try

                        End If

                    End If
                    'File Downloading process
                    MyFileDownload = New WebFileDownloader
                    Dim FilesDownloaded As New List(Of String)
                    Dim FileCount As Integer = 1
                    For Each itm As String In FilesToUpdate
                        If UpdateCancelled Then Exit For
                        CancelDisable = False
                        LabelMessage = "Downloading file " & FileCount & " of " & FilesToUpdate.Length
                        Me.Dispatcher.BeginInvoke(New Action(AddressOf UpdateUI))

                        If MyFileDownload.DownloadFileWithProgress("https://www.toolsupdates.example/updates/" & itm, UpdateTempFolder & itm) Then
                            FilesDownloaded.Add(itm)
                        End If
                        FileCount += 1
                    Next
                    If UpdateCancelled Then Exit Sub
                    Try
                        'create folders if they don't exist
                        My.Computer.FileSystem.CreateDirectory(FolderToInstall)
                        If UpdateToPerUser Then My.Computer.FileSystem.CreateDirectory(PerUserInstallFolder & "UpdatedLibraries\")
                    Catch ex As Exception
                        'folder already exists or we simply cannot create it.
                    End Try

                    FileCount = 1
                    For Each itm As String In FilesDownloaded
                        Dim DestinationFile As String
                        'add a do loop in to check to see if the file is able to be copies
                        While True
                            LabelMessage = "Updating File " & FileCount & " of " & FilesToUpdate.Length
                            Me.Dispatcher.BeginInvoke(New Action(AddressOf UpdateUI))
                            DestinationFile = FolderToInstall & itm
                            Dim UpdateLibraryFile As String = PerUserInstallFolder & "UpdatedLibraries\" & itm
                            'we continue replacing the 2027 ribbon if an updated file exists
                            If (UpdateToPerUser Or IO.File.Exists(UpdateLibraryFile)) AndAlso Not itm.Contains("2027Ribbon") Then DestinationFile = UpdateLibraryFile
                            If Not (IO.File.Exists(DestinationFile) Or UpdateToPerUser) Then
                                If Not QuietInstall Then MsgBox("Unable to locate the install folder on this computer.  Verify that the tools are installed correctly or contact support@toolsupdates.example if the problem persists.", , "Install Files not Found")
                                ErrorMessageDisplayed = True
                                FileCount += 1
                                Continue For
                            End If
                            Dim SkipDueToLockedFile As Boolean = False
                            Try
                                Dim FileNum As Short = FreeFile()
                                FileOpen(FileNum, DestinationFile, OpenMode.Binary, OpenAccess.ReadWrite, OpenShare.LockReadWrite)
                                FileClose(FileNum)
                            Catch ex As Exception
                                If TypeOf ex Is UnauthorizedAccessException OrElse ex.Message.ToLower.Contains("is denied.") Then
                                    If UpdateToPerUser Or itm.Contains("2027Ribbon") Then
                                        'we will attempt to replace the 2027Ribbon.dll even if it is protected
                                        'skip this error
                                    Else
                                        'file is locked by Revit
                                        UpdateToPerUser = True
                                        Continue Do
                                    End If
                                ElseIf TypeOf ex Is IOException Then
                                    SkipDueToLockedFile = True
                                End If
                            End Try
                            If SkipDueToLockedFile Then
                                LabelMessage = "Keep this window open and close Revit to continue..."
                                Me.Dispatcher.BeginInvoke(New Action(AddressOf UpdateUI))
                                System.Threading.Thread.Sleep(3000)
                            Else
                                Exit While
                            End If
                        End While
                        Try
                            'copy file and replace
                            File.Copy(UpdateTempFolder & itm, DestinationFile, True)
                            'if successful, update the local ini file
                            If itm.Contains("2027ParameterXfmr") Then
                                WriteValueToIni(LocalIniFile, VersionYear & "ParameterXfmr", WebVersion_ParameterXfmr)
                            ElseIf itm.Contains("2027AddIns") Then
                                WriteValueToIni(LocalIniFile, VersionYear & "AddIns", WebVersion_AddIns)
                            ElseIf itm.Contains("2027Bridge") Then
                                WriteValueToIni(LocalIniFile, VersionYear & "Bridge", WebVersion_Bridge)
                            ElseIf itm.Contains("2027Ribbon") Then
                                WriteValueToIni(LocalIniFile, VersionYear & "Ribbon", WebVersion_Ribbon)
                            ElseIf itm.Contains("Microsoft.CodeAnalysis.CSharp") Then
                                WriteValueToIni(LocalIniFile, "CodeAnalysis_CSharp", WebVersion_CodeAnalysis_CSharp)
                            ElseIf itm.Contains("Microsoft.CodeAnalysis") Then
                                WriteValueToIni(LocalIniFile, "CodeAnalysis", WebVersion_CodeAnalysis)
                            End If
                        Catch ex As Exception
                            If UpdateToPerUser = False Then
                                UpdateToPerUser = True
                                'this file is locked
                                If Not QuietInstall Then MsgBox("Failed to update using the default method.  This could be caused by lack of admin privileges.  The updater will now attempt the update using an alternate method.", , "Update Alternate Method")
                                Continue Do
                            Else
                                'if we have already attempted all updated files as per user, we go back
                                If itm.Contains("2027Ribbon") Then
                                    If Not ErrorMessageDisplayed Then
                                        If Not QuietInstall Then
                                            If PerformForceUpdate = False Then

                                                MsgBox("Tools have been updated, but the ribbon interface has not.  You may need administrator privileges to update this file." & vbNewLine & vbNewLine &
                                                       "THIS UPDATER WILL NOW RETRY THE FILE UPDATE AS ADMINISTRATOR." & vbNewLine & vbNewLine &
                                                       "You may also try re-installing the latest version of the application from www.toolsupdates.example" & vbNewLine & vbNewLine & ex.Message)
                                                WriteValueToIni(LocalIniFile, VersionYear & "Ribbon", WebVersion_Ribbon)

                                                'relaunch updater as adminstrator
                                                Dim NewProcess As New ProcessStartInfo()
                                                Dim WhereTheExeIs As String = GetType(MainWindow).Assembly.Location
                                                'Indicate that the process should be elevated
                                                'Started as "Run as administrator"
                                                NewProcess.Verb = "runas"
                                                'Indicate that shell should be used
                                                NewProcess.UseShellExecute = True
                                                'Set the file name of the new process to the
                                                'full name of the executable
                                                NewProcess.FileName = WhereTheExeIs
                                                NewProcess.Arguments = " -force"

                                                'Start the process provided the user lets it
                                                'Else returns nothing.
                                                System.Diagnostics.Process.Start(NewProcess)
                                                QuietInstall = True
                                            Else
                                                MsgBox("Tools have been updated, but the ribbon interface has not." & vbNewLine & vbNewLine &
                                                       "You may try re-installing the latest version of the application from www.toolsupdates.example" & vbNewLine & vbNewLine & ex.Message)
                                            End If
                                        End If

                                        WriteValueToIni(LocalIniFile, VersionYear & "Ribbon", WebVersion_Ribbon)
                                    Else
                                        If Not QuietInstall Then MsgBox("There was an error updating the file " & itm & ".  Try running the Update again or contact support@toolsupdates.example if the problem persists.  You may also try re-installing the latest version of the applications from www.toolsupdates.example" & vbNewLine & vbNewLine & ex.Message)
                                        ErrorMessageDisplayed = True
                                    End If


                                Else
                                    If Not QuietInstall Then MsgBox("There was an error updating the file " & itm & ".  Try running the Update again or contact support@toolsupdates.example if the problem persists.  You may also try re-installing the latest version of the applications from www.toolsupdates.example" & vbNewLine & vbNewLine & ex.Message)
                                    ErrorMessageDisplayed = True
                                End If

                            End If
                        End Try
                        FileCount += 1
                    Next

                Catch ex As Exception
                    If Not QuietInstall Then MsgBox("Error: " & ex.Message)
                End Try
            End If
            Exit Do
        Loop

        If ErrorMessageDisplayed Then
            LabelMessage = "Update Completed With Errors"
        Else
            LabelMessage = "Finished Update"
        End If

        Me.Dispatcher.BeginInvoke(New Action(AddressOf UpdateUI))

        If QuietInstall Then
            Me.Dispatcher.BeginInvoke(New Action(AddressOf CloseUI))
        End If
    End Sub
    Private Delegate Sub CloseUIDelegate()
    Private Sub CloseUI()
        Me.Close()
    End Sub

    Private Delegate Sub UpdateUIDelegate()
    Private Sub UpdateUI()
        ProgBar.Value = ProgCurrent
        ProgBar.Maximum = ProgMax
        Label1.Content = LabelMessage
        lblProgress.Content = ProgressMessage
        CancelButton.IsEnabled = Not CancelDisable
        ForceUpdateButton.IsEnabled = ShowForceUpdate

        If LabelMessage = "Update Completed With Errors" Then
            If Not QuietInstall Then
                MsgBox("Update Completed With Errors", , "RF Tools Updater")
                QuietInstall = True
            End If
            Me.Close()

        ElseIf LabelMessage = "Finished Update" Then
            If Not QuietInstall Then
                MsgBox("Finished Update", , "RF Tools Updater")
                QuietInstall = True
            End If
            Me.Close()
        End If

    End Sub

    Private Sub BackgroundWorker_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles BackgroundWorker.RunWorkerCompleted
    End Sub

    Private Sub CancelButton_Click_1(sender As Object, e As RoutedEventArgs) Handles CancelButton.Click
        If Not MyFileDownload Is Nothing Then
            MyFileDownload.StopDownload()
        End If
    End Sub


    Private Sub LinkLabel_MouseDown(sender As Object, e As Input.MouseButtonEventArgs) Handles LinkLabel.MouseDown
        Try
            System.Diagnostics.Process.Start("www.toolsupdates.example")
        Catch ex As Exception
            MsgBox("Unable to open web page.  Please go to www.toolsupdates.example", , "Web error")
        End Try

    End Sub


    Private Sub ForceUpdateButton_Click(sender As Object, e As RoutedEventArgs) Handles ForceUpdateButton.Click
        PerformForceUpdate = True
        BackgroundWorker.RunWorkerAsync()
    End Sub

    Private Sub ProxyLabel_MouseDown(sender As Object, e As Input.MouseButtonEventArgs) Handles ProxyLabel.MouseDown
        Dim f As New ProxySettings
        f.ShowDialog()
    End Sub
End Class
''' <summary>
''' The updater's version check, kept out of the window so that it runs where WPF does not: number by number
''' (1.10.0.00 is newer than 1.9.0.00), or as text where either is no version (a key an ini lacks).
''' </summary>
Public Module UpdateVersions
    Public Function IsNewerVersion(webVersion As String, currentVersion As String) As Boolean
        Dim webParsed As System.Version = Nothing
        Dim currentParsed As System.Version = Nothing
        If System.Version.TryParse(webVersion, webParsed) AndAlso System.Version.TryParse(currentVersion, currentParsed) Then
            Return webParsed > currentParsed
        End If
        Return String.CompareOrdinal(If(webVersion, ""), If(currentVersion, "")) > 0
    End Function
End Module
