Imports System.IO
Imports System.Windows.Media.Animation
Imports System.Windows.Media.Media3D
Imports System.Windows
Imports System.Text

''' <summary>
''' Window that edits the add-in's settings INI. On load it reads the Documents copy, or the network
''' file that copy points to, into the controls. Save writes every control back to the Documents
''' copy, and Save As writes them to a chosen file. All reads and writes go through ReadValueFromIni
''' and WriteorCreateValueAndIni, which keep one "[Key]=value" line per setting.
''' </summary>
Public Class RFOptionsForm
    
    ''' <summary>
    ''' InitializeComponent must run first, because RotateStory uses MainViewport3D and
    ''' myAngleRotation, which only exist once the XAML has been loaded.
    ''' </summary>
    Sub New()
        InitializeComponent()
        RotateStory()
    End Sub
    Private Sub RotateStory()

        ' Both ModelVisual3D children pass the exact-type test. Each gets its own new
        ' RotateTransform3D, which replaces any transform set in the XAML, but all of them share
        ' the one AxisAngleRotation3D, so every visual follows the same animated angle.
        For Each v As Visual3D In MainViewport3D.Children
            If v.GetType Is GetType(System.Windows.Media.Media3D.ModelVisual3D) Then
               
                Dim mv As ModelVisual3D = v
                myAngleRotation.Axis = New Vector3D(0, 1, 0)

                Dim rt As New RotateTransform3D
                rt.Rotation = myAngleRotation
                mv.Transform = rt

                Dim myDoubleAnimation As New DoubleAnimation
                ' With the XAML's starting angle of 0, this runs from 360 down to 0. That is one
                ' full turn about the Y axis every 10 seconds (36 degrees per second), and
                ' RepeatBehavior.Forever restarts it for as long as the window lives.
                myDoubleAnimation.From = myAngleRotation.Angle + 360.0
                myDoubleAnimation.To = myAngleRotation.Angle
                myDoubleAnimation.AutoReverse = False
                myDoubleAnimation.RepeatBehavior = RepeatBehavior.Forever
                myDoubleAnimation.Duration = New Duration(TimeSpan.FromSeconds(10))

                Dim myStoryboard As New Storyboard()
                myStoryboard.Children.Add(myDoubleAnimation)

                ' The target is found by name through the window's name scope, where x:Name
                ' registered the rotation, which is why Begin is given Me.
                Storyboard.SetTargetName(myDoubleAnimation, "myAngleRotation")
                Storyboard.SetTargetProperty(myDoubleAnimation, New PropertyPath(AxisAngleRotation3D.AngleProperty))

                myStoryboard.Begin(Me)

            End If
        Next

    End Sub


    Private Sub SaveAsButton_Click(sender As Object, e As RoutedEventArgs) Handles SaveAsButton.Click

        Dim MyFileDialog As New System.Windows.Forms.SaveFileDialog()

        Dim MyFolder As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments)
        Dim MySubFolder As String = MyFolder & "\RFTools Files\"

        Try
            ' CreateDirectory does nothing when the folder already exists. Any other failure is
            ' swallowed here and surfaces later as an exception from the first file write into the
            ' missing folder.
            FileIO.FileSystem.CreateDirectory(MySubFolder)
        Catch ex As Exception

        End Try

        ' These two writes go to the Documents INI before the dialog opens, so the network-file
        ' choice is stored there even if the user then cancels.
        Dim MyIniPath As String = MySubFolder & "RFSettings.ini"

        'write INI data
        WriteorCreateValueAndIni(MyIniPath, "UseNetworkSettings", UseNetworkSettingCheckbox.IsChecked)
        WriteorCreateValueAndIni(MyIniPath, "NetworkSettingsFilePath", NetworkFilePathBox.Text)

        ' When the text box names an existing file, the dialog opens on it, so Save As offers that
        ' network file as the target. Otherwise it proposes RFSettings.ini in the Documents
        ' folder, and if neither exists the dialog keeps its own defaults.
        If File.Exists(NetworkFilePathBox.Text) Then
            MyFileDialog.InitialDirectory = FolderFromFileName(NetworkFilePathBox.Text)
            MyFileDialog.FileName = NameOnlyFromFullPath(NetworkFilePathBox.Text)

        ElseIf Directory.Exists(MySubFolder) Then

            MyFileDialog.InitialDirectory = MySubFolder
            MyFileDialog.FileName = "RFSettings.ini"
        End If

        MyFileDialog.Filter = "Ini|*.ini|All files (*.*)|*.*"
        Dim MyResult As System.Windows.Forms.DialogResult = MyFileDialog.ShowDialog()

        Select Case MyResult
            Case Is = System.Windows.Forms.DialogResult.OK
                ' Only OK writes anything; Cancel leaves the chosen file untouched.
                SaveSettingsToFile(MyFileDialog.FileName)

            Case Else

        End Select
    End Sub

    ''' <summary>
    ''' Save always targets Documents\RFTools Files\RFSettings.ini, whether or not the network
    ''' checkbox is on.
    ''' </summary>
    Private Sub SaveButton_Click(sender As Object, e As RoutedEventArgs) Handles SaveButton.Click
        
        Dim MyFolder As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments)
        Dim MySubFolder As String = MyFolder & "\RFTools Files\"
        
        Try
            FileIO.FileSystem.CreateDirectory(MySubFolder)
        Catch ex As Exception

        End Try

        Dim MyIniPath As String = MySubFolder & "RFSettings.ini"

        SaveSettingsToFile(MyIniPath)
        
    End Sub

    ''' <summary>
    ''' Each call rewrites the whole file, so this makes twenty-two full read-and-write passes. Keys
    ''' already present are updated in place and new ones appended. IsChecked reaches the String
    ''' parameter as "True" or "False", which the loader compares in lower case.
    ''' </summary>
    Private Sub SaveSettingsToFile(MyIniPath As String)
        WriteorCreateValueAndIni(MyIniPath, "UseNetworkSettings", UseNetworkSettingCheckbox.IsChecked)
        WriteorCreateValueAndIni(MyIniPath, "NetworkSettingsFilePath", NetworkFilePathBox.Text)

        WriteorCreateValueAndIni(MyIniPath, "ToolBarName", ToolbarNameTextbox.Text)


        WriteorCreateValueAndIni(MyIniPath, "ShowButton_ParameterTransformer", ParameterTransformerCheckbox.IsChecked)

        WriteorCreateValueAndIni(MyIniPath, "ShowButton_3DSections", _3DSectionsCheckbox.IsChecked)


        WriteorCreateValueAndIni(MyIniPath, "ShowButton_ParameterScheduler", ParameterSchedulerCheckbox.IsChecked)


        WriteorCreateValueAndIni(MyIniPath, "ShowButton_ProjectSetup", ProjectSetupCheckbox.IsChecked)


        WriteorCreateValueAndIni(MyIniPath, "ShowButton_ParameterLinker", ParameterLinkerCheckbox.IsChecked)


        WriteorCreateValueAndIni(MyIniPath, "ShowButton_DraftXL", DraftXLCheckbox.IsChecked)

        WriteorCreateValueAndIni(MyIniPath, "ShowButton_ProjectFolder", ProjectFolderCheckbox.IsChecked)


        WriteorCreateValueAndIni(MyIniPath, "ShowButton_RayCastTools", RaycastToolsCheckbox.IsChecked)

        WriteorCreateValueAndIni(MyIniPath, "ShowButton_ZoomSelection", ZoomSelectionCheckbox.IsChecked)


        WriteorCreateValueAndIni(MyIniPath, "ShowButton_OpenCADLink", OpenCADLinkCheckbox.IsChecked)


        WriteorCreateValueAndIni(MyIniPath, "ShowButton_Circuiting", CircuitingCheckbox.IsChecked)

        WriteorCreateValueAndIni(MyIniPath, "ShowButton_FreeMove", FreemoveCheckbox.IsChecked)

        WriteorCreateValueAndIni(MyIniPath, "ShowButton_GetUpdates", GetUpdatesCheckbox.IsChecked)

        WriteorCreateValueAndIni(MyIniPath, "ShowButton_Licensing", LicensingCheckbox.IsChecked)

        ' The key ShowButton_ExportRVTNWC does not follow the checkbox name.
        ' FillInCheckBoxesFromFile reads the same key, so both sides must change together.
        WriteorCreateValueAndIni(MyIniPath, "ShowButton_ExportRVTNWC", ModelExportCheckbox.IsChecked)

        WriteorCreateValueAndIni(MyIniPath, "ShowButton_QuickClash", ModelQuickClashCheckbox.IsChecked)


        WriteorCreateValueAndIni(MyIniPath, "ShowButton_ElementTag", ElementTagCheckbox.IsChecked)

        WriteorCreateValueAndIni(MyIniPath, "ShowButton_RFAutomator", RFAutomatorCheckbox.IsChecked)

        WriteorCreateValueAndIni(MyIniPath, "ShowButton_RunCS", RunCSCheckbox.IsChecked)
        ' Reached only after every write succeeded; a failed write throws before this message
        ' appears.
        MsgBox("Saved." & vbCrLf & vbCrLf & "Settings will take effect the next time Revit opens.", vbApplicationModal, "Saved")
    End Sub

    ''' <summary>
    ''' Keeps the trailing backslash. For "C:\a\b.ini" the last "\" is at index 4, so Substring(0,
    ''' 5) gives "C:\a\". With no backslash, LastIndexOfAny returns -1, the length becomes 0 and the
    ''' result is an empty string.
    ''' </summary>
    Public Function FolderFromFileName(ByVal FileFullPath As String) As String
        Dim LastIndex As Integer = FileFullPath.LastIndexOfAny("\")
        LastIndex += 1

        FolderFromFileName = FileFullPath.Substring(0, LastIndex)

    End Function
    ''' <summary>
    ''' Uses the same split point as FolderFromFileName. For "C:\a\b.ini" it takes Substring(5, 5),
    ''' giving "b.ini". Without a backslash the start is 0 and the whole string comes back.
    ''' </summary>
    Public Function NameOnlyFromFullPath(ByVal FileFullPath As String) As String
        Dim LastIndex As Integer = FileFullPath.LastIndexOfAny("\")
        LastIndex += 1
        NameOnlyFromFullPath = FileFullPath.Substring(LastIndex, Len(FileFullPath) - LastIndex)
    End Function


    ''' <summary>
    ''' Only fills the path box; nothing is written until Save or Save As. The start folder is
    ''' chosen the same way as in SaveAsButton_Click.
    ''' </summary>
    Private Sub BrowseButton_Click(sender As Object, e As RoutedEventArgs) Handles BrowseButton.Click

        Dim MyFileDialog As New System.Windows.Forms.OpenFileDialog()

        Dim MyFolder As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments)
        Dim MySubFolder As String = MyFolder & "\RFTools Files\"

        Try
            FileIO.FileSystem.CreateDirectory(MySubFolder)
        Catch ex As Exception

        End Try

        If File.Exists(NetworkFilePathBox.Text) Then
            MyFileDialog.InitialDirectory = FolderFromFileName(NetworkFilePathBox.Text)
            MyFileDialog.FileName = NameOnlyFromFullPath(NetworkFilePathBox.Text)

        ElseIf Directory.Exists(MySubFolder) Then

            MyFileDialog.InitialDirectory = MySubFolder
            MyFileDialog.FileName = "RFSettings.ini"
        End If

        MyFileDialog.Filter = "Ini|*.ini|All files (*.*)|*.*"
        Dim MyResult As System.Windows.Forms.DialogResult = MyFileDialog.ShowDialog()

        Select Case MyResult
            Case Is = System.Windows.Forms.DialogResult.OK
                NetworkFilePathBox.Text = MyFileDialog.FileName

            Case Else

        End Select

    End Sub

    ''' <summary>
    ''' Always starts from the Documents INI, because that file holds the network choice.
    ''' </summary>
    Private Sub RFOptionsForm_Loaded(sender As Object, e As RoutedEventArgs) Handles MyBase.Loaded


        Dim MyFolder As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments)
        Dim MySubFolder As String = MyFolder & "\RFTools Files\"

        Try
            FileIO.FileSystem.CreateDirectory(MySubFolder)
        Catch ex As Exception

        End Try

        Dim MyIniPath As String = MySubFolder & "RFSettings.ini"

        ' The path must be in the box before the checkbox is set below. Setting the checkbox
        ' raises UseNetworkSettingCheckbox_Checked, which disables the options and loads them from
        ' NetworkFilePathBox.Text.
        NetworkFilePathBox.Text = ReadValueFromIni("NetworkSettingsFilePath", MyIniPath)

        If ReadValueFromIni("UseNetworkSettings", MyIniPath).ToLower = "true" Then
            UseNetworkSettingCheckbox.IsChecked = True
            ' From here on MyIniPath is the network file, so the call below fills the controls
            ' from it a second time, after the Checked handler already did. When
            ' UseNetworkSettings is absent or not "true", the Documents file is used.
            MyIniPath = ReadValueFromIni("NetworkSettingsFilePath", MyIniPath)
        End If

        FillInCheckBoxesFromFile(MyIniPath)

    End Sub

    ''' <summary>
    ''' A missing file or missing key reads as "", so any value other than "false" (in any case)
    ''' leaves a box checked. Only an explicit "False" unchecks one. An empty toolbar name falls
    ''' back to "RF Tools".
    ''' </summary>
    Private Sub FillInCheckBoxesFromFile(ByVal MyIniFilePath As String)

        ToolbarNameTextbox.Text = ReadValueFromIni("ToolBarName", MyIniFilePath)
        If ToolbarNameTextbox.Text = "" Then
            ToolbarNameTextbox.Text = "RF Tools"
        End If


        If ReadValueFromIni("ShowButton_ParameterTransformer", MyIniFilePath).ToLower = "false" Then
            ParameterTransformerCheckbox.IsChecked = False
        Else
            ParameterTransformerCheckbox.IsChecked = True
        End If


        If ReadValueFromIni("ShowButton_3DSections", MyIniFilePath).ToLower = "false" Then
            _3DSectionsCheckbox.IsChecked = False
        Else
            _3DSectionsCheckbox.IsChecked = True
        End If


        If ReadValueFromIni("ShowButton_ParameterScheduler", MyIniFilePath).ToLower = "false" Then
            ParameterSchedulerCheckbox.IsChecked = False
        Else
            ParameterSchedulerCheckbox.IsChecked = True
        End If


        If ReadValueFromIni("ShowButton_ProjectSetup", MyIniFilePath).ToLower = "false" Then
            ProjectSetupCheckbox.IsChecked = False
        Else
            ProjectSetupCheckbox.IsChecked = True
        End If


        If ReadValueFromIni("ShowButton_ParameterLinker", MyIniFilePath).ToLower = "false" Then
            ParameterLinkerCheckbox.IsChecked = False
        Else
            ParameterLinkerCheckbox.IsChecked = True
        End If


        If ReadValueFromIni("ShowButton_DraftXL", MyIniFilePath).ToLower = "false" Then
            DraftXLCheckbox.IsChecked = False
        Else
            DraftXLCheckbox.IsChecked = True
        End If

        If ReadValueFromIni("ShowButton_ProjectFolder", MyIniFilePath).ToLower = "false" Then
            ProjectFolderCheckbox.IsChecked = False
        Else
            ProjectFolderCheckbox.IsChecked = True
        End If


        If ReadValueFromIni("ShowButton_RayCastTools", MyIniFilePath).ToLower = "false" Then
            RaycastToolsCheckbox.IsChecked = False
        Else
            RaycastToolsCheckbox.IsChecked = True
        End If

        If ReadValueFromIni("ShowButton_ZoomSelection", MyIniFilePath).ToLower = "false" Then
            ZoomSelectionCheckbox.IsChecked = False
        Else
            ZoomSelectionCheckbox.IsChecked = True
        End If


        If ReadValueFromIni("ShowButton_OpenCADLink", MyIniFilePath).ToLower = "false" Then
            OpenCADLinkCheckbox.IsChecked = False
        Else
            OpenCADLinkCheckbox.IsChecked = True
        End If


        If ReadValueFromIni("ShowButton_Circuiting", MyIniFilePath).ToLower = "false" Then
            CircuitingCheckbox.IsChecked = False
        Else
            CircuitingCheckbox.IsChecked = True
        End If

        If ReadValueFromIni("ShowButton_FreeMove", MyIniFilePath).ToLower = "false" Then
            FreemoveCheckbox.IsChecked = False
        Else
            FreemoveCheckbox.IsChecked = True
        End If

        If ReadValueFromIni("ShowButton_ElementTag", MyIniFilePath).ToLower = "false" Then
            ElementTagCheckbox.IsChecked = False
        Else
            ElementTagCheckbox.IsChecked = True
        End If

        If ReadValueFromIni("ShowButton_GetUpdates", MyIniFilePath).ToLower = "false" Then
            GetUpdatesCheckbox.IsChecked = False
        Else
            GetUpdatesCheckbox.IsChecked = True
        End If

        If ReadValueFromIni("ShowButton_Licensing", MyIniFilePath).ToLower = "false" Then
            LicensingCheckbox.IsChecked = False
        Else
            LicensingCheckbox.IsChecked = True
        End If


        If ReadValueFromIni("ShowButton_ExportRVTNWC", MyIniFilePath).ToLower = "false" Then
            ModelExportCheckbox.IsChecked = False
        Else
            ModelExportCheckbox.IsChecked = True
        End If


        If ReadValueFromIni("ShowButton_QuickClash", MyIniFilePath).ToLower = "false" Then
            ModelQuickClashCheckbox.IsChecked = False
        Else
            ModelQuickClashCheckbox.IsChecked = True
        End If


        If ReadValueFromIni("ShowButton_RFAutomator", MyIniFilePath).ToLower = "false" Then
            RFAutomatorCheckbox.IsChecked = False
        Else
            RFAutomatorCheckbox.IsChecked = True
        End If

        If ReadValueFromIni("ShowButton_RunCS", MyIniFilePath).ToLower = "false" Then
            RunCSCheckbox.IsChecked = False
        Else
            RunCSCheckbox.IsChecked = True
        End If

    End Sub


    ''' <summary>
    ''' Locks the options while the network file governs them and reloads them from that file when a
    ''' path is entered. With an empty path the boxes keep their current values.
    ''' </summary>
    Private Sub UseNetworkSettingCheckbox_Checked(sender As Object, e As RoutedEventArgs) Handles UseNetworkSettingCheckbox.Checked
        OptionsGroupbox.IsEnabled = Not UseNetworkSettingCheckbox.IsChecked
        If UseNetworkSettingCheckbox.IsChecked = True Then
            If Not NetworkFilePathBox.Text = "" Then


                FillInCheckBoxesFromFile(NetworkFilePathBox.Text)

            End If
        End If
    End Sub

    ''' <summary>
    ''' Re-enables editing but does not reload the Documents values, so the boxes keep whatever the
    ''' network file supplied until the user changes or saves them.
    ''' </summary>
    Private Sub UseNetworkSettingCheckbox_Unchecked(sender As Object, e As RoutedEventArgs) Handles UseNetworkSettingCheckbox.Unchecked
        OptionsGroupbox.IsEnabled = Not UseNetworkSettingCheckbox.IsChecked
    End Sub
End Class
