' Installs, detects and removes a Revit add-in for the current user from a WPF window, and can
' also run unattended. The constructor starts a spinning 3D animation, reads the command line for
' a quiet flag, and enables Uninstall when a manifest exists in either the per-machine or the
' per-user location. RunInstaller writes the embedded resources into the per-user bundle folder
' through FileCopyIfRevitClosed, which waits while a target file is locked. It then writes the
' manifest into the per-user add-ins folder. Uninstall deletes only a manifest, and quiet mode
' hides the final success and error messages and closes the window when done.
Imports System.Threading
Imports System.IO
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Media.Effects
Imports System.Windows.Media.Media3D
Imports System.Windows.Media.Animation
Imports Microsoft.Win32
Imports System.Windows.Controls
Class MainWindow

    Private Delegate Sub UpdateUIDelegate()
    Private UserAppDataPath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
    Private AppDataPath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
    Private MyDocsPath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal)
    Const VersionYear As Integer = 2027    'changes for each new Revit version
    ''' <summary>
    ''' Two-digit form of the version year, e.g. 2027 - 2000 = 27.
    ''' </summary>
    Const Yearnum = VersionYear - 2000  'changes for each new Revit version
    ''' <summary>
    ''' The versioned per-user folder Revit scans for .addin manifests, e.g.
    ''' %AppData%\Autodesk\Revit\Addins\2027\. The manifest is written here, not inside the bundle,
    ''' and the constructor and uninstall look for it here.
    ''' </summary>
    Private PerUserAddinFolder As String = UserAppDataPath & "\Autodesk\Revit\Addins\" & VersionYear.ToString & "\"
    ''' <summary>
    ''' E.g. %AppData%\Autodesk\Revit\Addins\2027\LorvoVex2027.bundle\. The trailing backslash is
    ''' relied on by every path joined to it.
    ''' </summary>
    Private PerUserInstallFolder As String = UserAppDataPath & "\Autodesk\Revit\Addins\" & VersionYear.ToString & "\LorvoVex" & VersionYear.ToString & ".bundle\"
    ''' <summary>
    ''' Same path the constructor, RunInstaller and UninstallButton_Click build locally as
    ''' AddinPathName for the per-machine manifest.
    ''' </summary>
    Private PerComputerInstallFolder As String = AppDataPath & "\Autodesk\ApplicationPlugins\LorvoVex" & VersionYear.ToString & ".bundle\Contents\"

    Private ProgMax, ProgCurrent As Integer
    Dim LabelMessage, ProgressMessage As String
    Dim CancelDisable As Boolean
    Dim UpdateCancelled As Boolean
    Dim QuietInstall As Boolean

    ''' <summary>
    ''' Builds the window, then decides between interactive use and a quiet run that installs and
    ''' closes before the user ever sees the window.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        RotateStory()
        Dim Params = System.Environment.GetCommandLineArgs() 'first param will be path/installer.exe.  Parse remaining params for various commands below
        QuietInstall = False
        ' Every argument is tested, including the executable path in slot 0, so any argument
        ' containing "quiet" in any letter case switches on quiet mode.
        For Each param In Params
            If param.ToLower.Contains("quiet") Then
                QuietInstall = True
                Me.Hide()
            End If
        Next
        Dim AddinPathName = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) & "\Autodesk\ApplicationPlugins\LorvoVex" & VersionYear.ToString & ".bundle\Contents\"
        Try
            ' The per-machine manifest is checked first and the per-user one second, so Uninstall
            ' is enabled if either exists and disabled only when both are absent.
            If File.Exists(AddinPathName & "LorvoVex" & VersionYear & ".addin") Then
                UninstallButton.IsEnabled = True
            Else
                If File.Exists(PerUserAddinFolder & "LorvoVex" & VersionYear & ".addin") Then
                    UninstallButton.IsEnabled = True
                Else
                    UninstallButton.IsEnabled = False
                End If
            End If
        Catch ex As Exception
            If QuietInstall = False Then
                MsgBox("There was an error locating the addin.  Try Running the Update again or contact support@addinvendor.example if the problem persists." & vbCrLf & ex.Message)
            End If
        End Try
        ' A quiet run installs synchronously inside the constructor and then closes the window.
        If QuietInstall Then
            RunInstaller()
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Spins the 3D content around the vertical axis. Only children whose runtime type is exactly
    ''' ModelVisual3D are handled, because GetType Is compares exact types and skips subclasses.
    ''' </summary>
    Private Sub RotateStory()
        ' Every model gets the same AxisAngleRotation3D instance, so all of them turn together.
        Dim myAngleRotationX As AxisAngleRotation3D = myAngleRotation

        For Each mym3dModel As Visual3D In MainViewport3D.Children
            If mym3dModel.GetType Is GetType(ModelVisual3D) Then
                Dim mymvModel As ModelVisual3D = mym3dModel
                myAngleRotationX.Axis = New Vector3D(0, 1, 0)
                Dim myRotateTransform As New RotateTransform3D()
                myRotateTransform.Rotation = myAngleRotationX

                mymvModel.Transform = myRotateTransform
                Dim myAnimation As New DoubleAnimation()
                ' Animating from Angle + 360 down to Angle gives one full turn every 10 seconds,
                ' repeated forever; with Angle 0 the value runs 360 to 0.
                myAnimation.From = myAngleRotationX.Angle + 360
                myAnimation.[To] = myAngleRotationX.Angle
                myAnimation.AutoReverse = False
                myAnimation.RepeatBehavior = RepeatBehavior.Forever
                myAnimation.Duration = New Duration(TimeSpan.FromSeconds(10))
                Dim myStoryboard As New Storyboard()
                myStoryboard.Children.Add(myAnimation)
                ' The animation is bound by name, so "myAngleRotation" must be registered in the
                ' window's name scope, which Begin(Me) searches.
                Storyboard.SetTargetName(myAnimation, "myAngleRotation")
                Storyboard.SetTargetProperty(myAnimation, New PropertyPath(AxisAngleRotation3D.AngleProperty))
                myStoryboard.Begin(Me)


            End If
        Next

    End Sub

    Private Sub LinkLabel_MouseDown(sender As Object, e As MouseButtonEventArgs) Handles LinkLabel.MouseDown
        Try
            System.Diagnostics.Process.Start("www.addinvendor.example")

        Catch ex As Exception
            MsgBox("Unable to open web page.  Please go to www.addinvendor.example", , "Web error")
        End Try
    End Sub

    Private Sub EmailLabel_MouseDown(sender As Object, e As MouseButtonEventArgs) Handles EmailLabel.MouseDown
        Try
            System.Diagnostics.Process.Start("mailto:support@addinvendor.example?subject=ZenvaRex Revit Tools Question/Comment")
        Catch ex As Exception
            MsgBox("Unable to open an email program.", , "Email error")
        End Try
    End Sub

    ''' <summary>
    ''' Installs step by step while advancing the progress bar. Any failed or cancelled copy raises
    ''' an IOException that jumps to the shared Catch, so later files are skipped.
    ''' </summary>
    Private Sub RunInstaller()

        lblProgress.Visibility = System.Windows.Visibility.Visible
        ProgBar.Visibility = System.Windows.Visibility.Visible
        Dim AddinPathName = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) & "\Autodesk\ApplicationPlugins\LorvoVex" & VersionYear.ToString & ".bundle\Contents\"
        Try
            ' The per-machine manifest is removed before the per-user install begins. If it cannot
            ' be deleted, the install stops here with a message, even in quiet mode.
            If File.Exists(AddinPathName & "LorvoVex" & VersionYear & ".addin") = True Then
                File.Delete(AddinPathName & "LorvoVex" & VersionYear & ".addin")
            End If
        Catch ex As Exception
            MsgBox("Another version of this software has already been installed.  Please uninstall previous version before continuing." & vbCrLf & ex.Message)
            Exit Sub
        End Try

        Try
            ' A leftover UpdatedLibraries folder is removed recursively. Failure is ignored so it
            ' cannot block the install.
            If Directory.Exists(PerUserInstallFolder & "UpdatedLibraries") Then
                Try
                    Directory.Delete(PerUserInstallFolder & "UpdatedLibraries", True)
                Catch ex As Exception
                    'don't care if delete fails
                End Try
            End If
            Dim BasePath As String = PerUserInstallFolder
            ' Creating the bundle folder also creates its parents, including PerUserAddinFolder,
            ' so the later manifest write has a folder to land in. FileCopyIfRevitClosed does not
            ' create folders itself.
            My.Computer.FileSystem.CreateDirectory(BasePath)
            My.Computer.FileSystem.CreateDirectory(BasePath & "Contents\Help\Resources")


            ' Fourteen increments follow, matching this maximum, before the bar is set to full.
            ProgBar.Maximum = 14
            ProgBar.Value = 0

            ProgBar.Value += 1
            'Code to run the updates
            If Not FileCopyIfRevitClosed(BasePath & "Contents\" & VersionYear.ToString & "AddIns.dll", My.Resources._2027AddIns) Then Throw New IOException("Install was cancelled or a file could not be written.")
            ProgBar.Value += 1
            If Not FileCopyIfRevitClosed(BasePath & "Contents\" & VersionYear.ToString & "Bridge.dll", My.Resources._2027Bridge) Then Throw New IOException("Install was cancelled or a file could not be written.")
            ProgBar.Value += 1
            If Not FileCopyIfRevitClosed(BasePath & "Contents\" & VersionYear.ToString & "ParameterXfmr.dll", My.Resources._2027ParameterXfmr) Then Throw New IOException("Install was cancelled or a file could not be written.")
            ProgBar.Value += 1
            If Not FileCopyIfRevitClosed(BasePath & "Contents\" & VersionYear.ToString & "Ribbon.dll", My.Resources._2027Ribbon) Then Throw New IOException("Install was cancelled or a file could not be written.")
            ProgBar.Value += 1
            If Not FileCopyIfRevitClosed(BasePath & "Contents\Microsoft.CodeAnalysis.CSharp.dll", My.Resources.Microsoft_CodeAnalysis_CSharp) Then Throw New IOException("Install was cancelled or a file could not be written.")
            ProgBar.Value += 1
            If Not FileCopyIfRevitClosed(BasePath & "Contents\Microsoft.CodeAnalysis.dll", My.Resources.Microsoft_CodeAnalysis) Then Throw New IOException("Install was cancelled or a file could not be written.")
            ProgBar.Value += 1
            ' The manifest is written last among the binary files, so Revit does not find a
            ' manifest until the assemblies it loads are already in place.
            If Not FileCopyIfRevitClosed(PerUserAddinFolder & "LorvoVex" & VersionYear & ".addin", My.Resources.WelvoRia) Then Throw New IOException("Install was cancelled or a file could not be written.")
            ProgBar.Value += 1
            ' Text resources go through WriteAllText and image resources through Save. Neither
            ' checks for locks, and any exception lands in the Catch below.
            System.IO.File.WriteAllText(BasePath & "Contents\Help\LorvoVex" & VersionYear & "Help.htm", My.Resources.WelvoRiaHelp)
            ProgBar.Value += 1
            System.IO.File.WriteAllText(BasePath & "Contents\Help\Resources\appstore-combined.min.css", My.Resources.appstore_combined_min)
            My.Resources.mqdefault_1_.Save(BasePath & "Contents\Help\Resources\mqdefault(1).jpg")
            ProgBar.Value += 1
            My.Resources.mqdefault_2_.Save(BasePath & "Contents\Help\Resources\mqdefault(2).jpg")
            My.Resources.mqdefault_3_.Save(BasePath & "Contents\Help\Resources\mqdefault(3).jpg")
            My.Resources.mqdefault.Save(BasePath & "Contents\Help\Resources\mqdefault.jpg")
            ProgBar.Value += 1
            If Not FileCopyIfRevitClosed(BasePath & "Contents\Help\Resources\LorvoVexUserGuide.pdf", My.Resources.LorvoVexUserGuide) Then Throw New IOException("Install was cancelled or a file could not be written.")
            ProgBar.Value += 1
            My.Resources.resized_5a683c65_cade_40b7_b128_a94a48d22d7d_.Save(BasePath & "Contents\Help\Resources\resized_5c3ce96d-8238-4642-83b6-a7aa0b4a84c2_.png")
            System.IO.File.WriteAllBytes(BasePath & "Contents\Help\Resources\RFT.ico", My.Resources.RFTico)
            My.Resources.ZenvaRexLogo_2561.Save(BasePath & "Contents\Help\Resources\ZenvaRexLogo 256.png")
            ProgBar.Value += 1
            ' Runs only after every file has been written.
            FileRoutines.CreateNewUpdateIni()
            ProgBar.Value += 1
            lblProgress.Content = "Complete."
            ProgBar.Value = ProgBar.Maximum

            ' Install stays disabled only after a successful run. The Catch path leaves it enabled
            ' so the user can retry.
            InstallButton.IsEnabled = False
            If QuietInstall Then
                'nothing
            Else
                ProgBar.Value = 0
                MsgBox("Install completed successfully.  In the new 'RF Tools' ribbon in Revit, use the 'Licensing/Activation' button to activate a purchased license.", , "Install Completed")
            End If
        Catch ex As Exception
            If QuietInstall Then
                'nothing
            Else
                MsgBox("Error installing files.  If the problem persists you may need to run the installer as administrator (right-click, 'Run as administrator') or contact support@addinvendor.example " & vbCrLf & vbCrLf & ex.Message)
            End If

            ProgBar.Visibility = System.Windows.Visibility.Hidden
            lblProgress.Visibility = System.Windows.Visibility.Hidden
        End Try

    End Sub


    Private Sub InstallButton_Click(sender As Object, e As RoutedEventArgs) Handles InstallButton.Click

        RunInstaller()

    End Sub

    ''' <summary>
    ''' Writes a byte resource to MyPath and returns True, or returns False if the user cancels or
    ''' the write throws. A file that does not yet exist skips the lock check entirely.
    ''' </summary>
    Private Function FileCopyIfRevitClosed(MyPath As String, MyResource As Byte()) As Boolean
        Dim FileInUseResult As MsgBoxResult
        ' Loops until the file is free. Each pass asks the user to close Revit, and Cancel leaves
        ' with False after resetting the progress display.
        While File.Exists(MyPath) AndAlso FileRoutines.FileInUse(MyPath)
            FileInUseResult = MsgBox("Please close Revit and press OK to continue.  If Revit is not open, you may need to run the installer as administrator (right-click, 'Run as administrator') in order to copy files.", MsgBoxStyle.OkCancel, "Revit Files In Use or Locked")
            If FileInUseResult = MsgBoxResult.Ok Then
                ' The five-second sleep runs on the UI thread, so the window stops responding
                ' while it waits before the lock is checked again.
                If FileRoutines.FileInUse(MyPath) Then Thread.Sleep(5000)
            Else
                lblProgress.Content = "User cancelled."
                ProgBar.Value = 0
                Return False
            End If
        End While
        Try
            ' Overwrites any existing file and assumes the containing folder already exists.
            File.WriteAllBytes(MyPath, MyResource)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Sub CloseButton_Click(sender As Object, e As RoutedEventArgs) Handles CloseButton.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Removes only the manifest that makes Revit load the add-in. The bundle files and the user's
    ''' preferences folder under Documents are left behind. Only the first manifest found,
    ''' per-machine before per-user, is deleted per click, and the button is then disabled.
    ''' </summary>
    Private Sub UninstallButton_Click(sender As Object, e As RoutedEventArgs) Handles UninstallButton.Click
        Dim AddinPathName = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) & "\Autodesk\ApplicationPlugins\LorvoVex" & VersionYear.ToString & ".bundle\Contents\"

        Try
            If File.Exists(AddinPathName & "LorvoVex" & VersionYear & ".addin") = True Then
                File.Delete(AddinPathName & "LorvoVex" & VersionYear & ".addin")
                MsgBox("The RF Tools ribbon has been removed and will no longer start up with Revit." & vbCrLf & vbCrLf & "Note: User preferences and templates have not been deleted.  You can choose to rename or delete the folder here: " & MyDocsPath & "\RFTools Files", , "Uninstall Successful")
                UninstallButton.IsEnabled = False
            Else
                If File.Exists(PerUserAddinFolder & "LorvoVex" & VersionYear & ".addin") Then
                    File.Delete(PerUserAddinFolder & "LorvoVex" & VersionYear & ".addin")
                    MsgBox("The RF Tools ribbon has been removed and will no longer start up with Revit." & vbCrLf & vbCrLf & "Note: User preferences and templates have not been deleted.  You can choose to rename or delete the folder here: " & MyDocsPath & "\RFTools Files", , "Uninstall Successful")
                    UninstallButton.IsEnabled = False
                Else
                    ' Reached only when neither location holds a manifest; the button is left as
                    ' it was.
                    MsgBox("The RF Tools ribbon could not be found in the default install location and does not appear to be installed.", , "Uninstall Aborted")
                End If
            End If

        Catch ex As Exception
            MsgBox("There was an error removing the addin.  You may need to run the installer as administrator (right-click, 'Run as administrator') or contact support@addinvendor.example if the problem persists." & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the license agreement page through the shell, with a message box if that fails.
    ''' </summary>
    Private Sub LinkLabel_Copy_MouseDown(sender As Object, e As MouseButtonEventArgs) Handles LinkLabel_Copy.MouseDown
        Try
            System.Diagnostics.Process.Start("https://apps.autodesk.com/en/eula")
        Catch ex As Exception
            MsgBox("Unable to open web page.  Please go to www.addinvendor.example", , "Web error")
        End Try
    End Sub

End Class
