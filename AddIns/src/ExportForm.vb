Imports System.ComponentModel
Imports System.IO
Imports System.Text
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Events
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Events
Imports Application = Autodesk.Revit.ApplicationServices.Application
Imports ComboBox = System.Windows.Forms.ComboBox
Imports TaskDialog = Autodesk.Revit.UI.TaskDialog
Imports View = Autodesk.Revit.DB.View

''' <summary>
''' Holds the export settings. RunExportTask walks the current model first and then each checked
''' link through the same stages: find the file, copy it, open it detached, optionally delete
''' imports, save it, and export NWC files. It checks for cancel between stages. Both constructors
''' fill the path list and the link and view lists. The option handlers only switch which controls
''' are enabled. The automation link turns the same settings into one text record instead of
''' exporting.
''' </summary>
Public Class ExportForm

    ''' <summary>
    ''' Set only by the ExternalCommandData constructor, which takes the UI application from it.
    ''' </summary>
    Private commandData As ExternalCommandData
    Dim MyApp As UIApplication
    Dim MyUIDoc As UIDocument
    Dim MyDoc As Document
    ''' <summary>
    ''' Stays False while code fills or reloads controls. The CheckedChanged and
    ''' SelectedIndexChanged handlers return early while it is False, so programmatic changes
    ''' neither toggle controls nor rewrite the ini file.
    ''' </summary>
    Dim DoneInitializing As Boolean
    ''' <summary>
    ''' Set by the Cancel button and reset at the start and end of RunExportTask. It is only seen
    ''' between export stages, after DoEvents has let the click through.
    ''' </summary>
    Dim HasCancelled As Boolean
    Dim MyDocsPath As String
    Dim RFToolsFilesPath As String
    ''' <summary>
    ''' Two most-recent export folders, mirrored in the ini keys ExportPathLastUsed1 and
    ''' ExportPathLastUsed2. Choosing a new folder moves slot 1 into slot 2.
    ''' </summary>
    Dim ExportPathLastUsed1 As String = ""
    Dim ExportPathLastUsed2 As String = ""
    ''' <summary>
    ''' Points to RFSettings.ini under the RFTools Files folder in My Documents once a constructor
    ''' has run.
    ''' </summary>
    Dim MyIniFilePath As String = ""
    ''' <summary>
    ''' Filled once by the constructor. RunExportTask walks it again, rebuilding each display name
    ''' so it can match the checked list items back to documents.
    ''' </summary>
    Dim ListOfLinkedDocs As DocumentSet = New DocumentSet

    ''' <summary>
    ''' Win32 ini reader, used here only to read the cloud cache folder from Revit.ini. It writes at
    ''' most nSize characters into the StringBuilder.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("kernel32.dll")>
    Private Shared Function GetPrivateProfileString(ByVal lpAppName As String,
                ByVal lpKeyName As String, ByVal lpDefault As String,
                ByVal lpReturnedString As StringBuilder,
                ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    End Function

    ''' <summary>
    ''' Hidden from designer serialization so the designer never writes a value for it. When True,
    ''' the export does not store its path in the model and keeps its event handlers attached
    ''' afterward.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property RunningAutomation As Boolean = False
    ''' <summary>
    ''' Polls for blocking windows every timer_interval milliseconds while a model is being
    ''' processed. It is created on the first RunExportTask call.
    ''' </summary>
    Dim timer1 As Timer
    Dim timer_interval As Integer = 1000
    Dim timer_attempts As Integer

    ''' <summary>
    ''' Constructor for unattended runs; it differs from the command constructor only in setting
    ''' RunningAutomation.
    ''' </summary>
    Public Sub New(uiapp As UIApplication, messageString As String)
        HasCancelled = False

        'Set data
        DoneInitializing = False

        ' Set Running Automation if called this way
        RunningAutomation = True

        'Establish starting app and doc
        MyApp = uiapp
        ' A document must be active in Revit, since both lines read ActiveUIDocument.
        MyUIDoc = MyApp.ActiveUIDocument
        MyDoc = MyApp.ActiveUIDocument.Document

        'Initialize the form
        InitializeComponent()

        'Make sure it came from a good button and not just running this .dll
        If Environment.UserDomainName.ToUpper <> "TT" Then
            ' Unless the user domain is TT, the form fills itself only when messageString contains
            ' RFProjects. Otherwise it shows an error and returns with empty lists and
            ' DoneInitializing still False, so the option handlers do nothing.
            If messageString.Contains("RFProjects") = False Then
                MsgBox("Unable to initialize form.", MsgBoxStyle.ApplicationModal + MsgBoxStyle.OkOnly, "ERROR CODE: ID-10-T")
                Exit Sub
            End If
        End If

        'Find or create the RF Tools Directory
        MyDocsPath = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        ' The folder is created if missing; CreateDirectory does nothing when it already exists.
        RFToolsFilesPath = MyDocsPath + "\RFTools Files\"
        FileIO.FileSystem.CreateDirectory(RFToolsFilesPath)
        MyIniFilePath = RFToolsFilesPath & "RFSettings.ini"

        'Read the ini file and check for stored export paths
        Dim MyUserProfile = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)
        ' Both slots stay empty when no ini file exists yet.
        If File.Exists(MyIniFilePath) Then
            ExportPathLastUsed1 = FileRoutines.ReadValueFromIni("ExportPathLastUsed1", MyIniFilePath)
            ExportPathLastUsed2 = FileRoutines.ReadValueFromIni("ExportPathLastUsed2", MyIniFilePath)
        End If

        ' On first use, slot 1 is seeded with the My Documents folder plus a trailing backslash
        ' and written back, so the combo box always has at least one entry.
        If ExportPathLastUsed1 = "" Then
            'Set the Export Path to MyDocuments and update the ini file
            ExportPathLastUsed1 = MyDocsPath & "\"
            FileRoutines.WriteorCreateValueAndIni(MyIniFilePath, "ExportPathLastUsed1", ExportPathLastUsed1)
        End If

        'Load starter save path into form
        SaveLocationComboBox.Items.Clear()
        ' Slot 1 is always listed, and slot 2 only when it has a value.
        SaveLocationComboBox.Items.Add(ExportPathLastUsed1)
        If ExportPathLastUsed2 <> "" Then
            SaveLocationComboBox.Items.Add(ExportPathLastUsed2)
        End If

        ' A path stored in the model's project information takes precedence over the ini history.
        ' It is added to the list if missing and shown as the current text.
        Dim storedExportPath As String = RetrieveStoredExportPath()
        If storedExportPath <> "" Then
            If SaveLocationComboBox.Items.Contains(storedExportPath) = False Then SaveLocationComboBox.Items.Add(storedExportPath)
            SaveLocationComboBox.Text = storedExportPath
        Else
            SaveLocationComboBox.Text = ExportPathLastUsed1
        End If

        'Number these later dupe links
        ListOfLinkedDocs = GetLinkedDocuments(MyDoc)
        ' Builds the display name for each link. When two links share a central file name, a
        ' workshared one gets its central GUID appended. For example, two links named Tower.rvt
        ' become Tower.rvt_<guid> each, while a unique name such as Site.rvt stays as it is.
        For Each LinkedDoc As Document In ListOfLinkedDocs
            Dim RepeatedName As Boolean = False
            Dim NameCount As Integer = 0
            Dim LinkDocName As String = GetDocCentralName(LinkedDoc)
            For Each xxLinkedDoc As Document In ListOfLinkedDocs
                Dim xxLinkDocName As String = GetDocCentralName(xxLinkedDoc)
                If xxLinkDocName = LinkDocName Then
                    NameCount += 1
                    If NameCount > 1 Then
                        RepeatedName = True
                        Exit For
                    End If
                End If
            Next
            If RepeatedName Then
                If LinkedDoc.IsWorkshared Then
                    Try
                        ' A repeated name that is not workshared is left unchanged, so the list
                        ' can hold two identical entries.
                        LinkDocName &= "_" & LinkedDoc.WorksharingCentralGUID.ToString
                    Catch ex As Exception
                        ' If the GUID cannot be read, the name gets a fixed suffix instead, so the
                        ' form still opens.
                        MsgBox("Error reading Central GUID of model '" & LinkDocName & "'" & vbCrLf & vbCrLf & ex.Message)
                        LinkDocName &= "_" & "ErrorReadingGUID"
                    End Try
                End If
            End If
            ' The list is sorted, so the new item's index is looked up instead of assumed to be
            ' last. Every link starts checked.
            LinksCheckedListBox.Items.Add(LinkDocName)
            LinksCheckedListBox.SetItemChecked(LinksCheckedListBox.Items.IndexOf(LinkDocName), True)
        Next

        'Get your list of views and load it
        Dim ViewCollection As FilteredElementCollector = New FilteredElementCollector(MyDoc).OfCategory(BuiltInCategory.OST_Views).OfClass(GetType(View3D))
        ' Only non-template 3D views are offered, because they are the only views the per-view NWC
        ' export looks up by name.
        For Each Vu As View3D In ViewCollection
            If Not Vu.IsTemplate Then ViewNamesCheckedListBox.Items.Add(Vu.Name)
        Next

        'We are done with the initialization now
        DoneInitializing = True
    End Sub

    ''' <summary>
    ''' Command-button constructor. It follows the same steps as the UIApplication constructor, but
    ''' RunningAutomation keeps its default of False, so exports from this form store their path in
    ''' the model.
    ''' </summary>
    Public Sub New(RevitData As ExternalCommandData, messageString As String)
        HasCancelled = False

        'Set data
        DoneInitializing = False
        commandData = RevitData
        ' The command data supplies the UI application; the active document must exist.
        MyApp = commandData.Application
        MyUIDoc = MyApp.ActiveUIDocument
        MyDoc = MyApp.ActiveUIDocument.Document

        'Initialize the form
        InitializeComponent()

        'Make sure it came from a good button and not just running this .dll
        If Environment.UserDomainName.ToUpper <> "TT" Then
            ' Applies the same domain and message gate as the other constructor. A failed check
            ' leaves the form unfilled.
            If messageString.Contains("RFProjects") = False Then
                MsgBox("Unable to initialize form.", MsgBoxStyle.ApplicationModal + MsgBoxStyle.OkOnly, "ERROR CODE: ID-10-T")
                Exit Sub
            End If
        End If


        'Find or create the RF Tools Directory
        MyDocsPath = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        RFToolsFilesPath = MyDocsPath + "\RFTools Files\"
        FileIO.FileSystem.CreateDirectory(RFToolsFilesPath)
        MyIniFilePath = RFToolsFilesPath & "RFSettings.ini"

        'Read the ini file and check for stored export paths
        Dim MyUserProfile = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)
        If File.Exists(MyIniFilePath) Then
            ExportPathLastUsed1 = FileRoutines.ReadValueFromIni("ExportPathLastUsed1", MyIniFilePath)
            ExportPathLastUsed2 = FileRoutines.ReadValueFromIni("ExportPathLastUsed2", MyIniFilePath)
        End If

        ' Seeds slot 1 with My Documents on first use, as in the other constructor.
        If ExportPathLastUsed1 = "" Then
            'Set the Export Path to MyDocuments and update the ini file
            ExportPathLastUsed1 = MyDocsPath & "\"
            FileRoutines.WriteorCreateValueAndIni(MyIniFilePath, "ExportPathLastUsed1", ExportPathLastUsed1)
        End If

        'Load starter save path into form
        SaveLocationComboBox.Items.Clear()
        SaveLocationComboBox.Items.Add(ExportPathLastUsed1)
        If ExportPathLastUsed2 <> "" Then
            SaveLocationComboBox.Items.Add(ExportPathLastUsed2)
        End If

        ' A path saved in the model wins over the ini history.
        Dim storedExportPath As String = RetrieveStoredExportPath()
        If storedExportPath <> "" Then
            If SaveLocationComboBox.Items.Contains(storedExportPath) = False Then SaveLocationComboBox.Items.Add(storedExportPath)
            SaveLocationComboBox.Text = storedExportPath
        Else
            SaveLocationComboBox.Text = ExportPathLastUsed1
        End If


        'Number these later dupe links
        ListOfLinkedDocs = GetLinkedDocuments(MyDoc)
        ' Builds the same display names as the other constructor. RunExportTask relies on
        ' rebuilding identical strings to find the checked links.
        For Each LinkedDoc As Document In ListOfLinkedDocs
            Dim RepeatedName As Boolean = False
            Dim NameCount As Integer = 0
            Dim LinkDocName As String = GetDocCentralName(LinkedDoc)
            For Each xxLinkedDoc As Document In ListOfLinkedDocs
                Dim xxLinkDocName As String = GetDocCentralName(xxLinkedDoc)
                If xxLinkDocName = LinkDocName Then
                    NameCount += 1
                    If NameCount > 1 Then
                        RepeatedName = True
                        Exit For
                    End If
                End If
            Next
            If RepeatedName Then
                If LinkedDoc.IsWorkshared Then
                    Try
                        LinkDocName &= "_" & LinkedDoc.WorksharingCentralGUID.ToString
                    Catch ex As Exception
                        MsgBox("Error reading Central GUID of model '" & LinkDocName & "'" & vbCrLf & vbCrLf & ex.Message)
                        LinkDocName &= "_" & "ErrorReadingGUID"
                    End Try
                End If
            End If
            LinksCheckedListBox.Items.Add(LinkDocName)
            LinksCheckedListBox.SetItemChecked(LinksCheckedListBox.Items.IndexOf(LinkDocName), True)
        Next

        'Get your list of views and load it
        Dim ViewCollection As FilteredElementCollector = New FilteredElementCollector(MyDoc).OfCategory(BuiltInCategory.OST_Views).OfClass(GetType(View3D))
        ' Lists non-template 3D views by name for the per-view NWC option.
        For Each Vu As View3D In ViewCollection
            If Not Vu.IsTemplate Then ViewNamesCheckedListBox.Items.Add(Vu.Name)
        Next

        'We are done with the initialization now
        DoneInitializing = True

    End Sub

    ''' <summary>
    ''' Callback for EnumWindows, run on each timer tick. For the first top-level window whose title
    ''' matches one of the watched titles, it enumerates the window's children to press a button.
    ''' </summary>
    Public Function EnumWindowsProc(hwnd As Integer, lParam As Integer) As Boolean
        Dim sb As New System.Text.StringBuilder(256)

        ' The title is read into a 256-character buffer; longer titles are cut to fit.
        Dim nRet As Integer = User32.GetWindowText(hwnd, sb, sb.Capacity)
        Dim WindowText As String = sb.ToString()

        ' Untitled windows are skipped. Returning True lets EnumWindows move on to the next
        ' window.
        If WindowText.Length = 0 Then Return True

        ' Matches a title containing "Elements Lost" or "Navisworks NWC Exporter", or a title that
        ' is exactly "revit" in any case. Every other window is passed over.
        If WindowText.Contains("Elements Lost") Or WindowText.Contains("Navisworks NWC Exporter") Or WindowText.ToLower = "revit" Then
        Else
            Return True
        End If

        ' Searches the matched window's children for a button to press.
        Dim nRet2 As Integer = User32.EnumChildWindows(hwnd, New User32.EnumWindowsProc(AddressOf EnumChildProc), 0)

        ' Returning False stops EnumWindows after the first matching window, so at most one window
        ' is handled per tick.
        Return False
    End Function

    ''' <summary>
    ''' Callback for EnumChildWindows. It presses the first child control whose text looks like a
    ''' confirm or close button.
    ''' </summary>
    Public Function EnumChildProc(hwnd As Integer, lParam As Integer) As Boolean
        Dim sb As New System.Text.StringBuilder(256)

        User32.GetWindowText(hwnd, sb, sb.Capacity)
        Dim WindowText As String = sb.ToString()

        If WindowText.Length = 0 Then Return True

        ' "Close" and "OK" are matched with exact case, while "yes" is matched in any case. For
        ' example, "Yes, continue" matches, but "ok" in lower case does not.
        If WindowText.Contains("Close") Or WindowText.Contains("OK") Or WindowText.ToLower.Contains("yes") Then
        Else
            Return True
        End If

        ' Imitates a click: the button is shown pressed, then gets a left-button down and up
        ' message, then the pressed state is set again.
        User32.SendMessage(hwnd, User32.BM_SETSTATE, 1, 0)
        User32.SendMessage(hwnd, User32.WM_LBUTTONDOWN, 0, 0)
        User32.SendMessage(hwnd, User32.WM_LBUTTONUP, 0, 0)
        User32.SendMessage(hwnd, User32.BM_SETSTATE, 1, 0)

        ' Stops after the first button pressed, so only one control is clicked per matching
        ' window.
        Return False
    End Function

    ''' <summary>
    ''' The timer is stopped while windows are enumerated and restarted afterward, so a slow
    ''' enumeration cannot overlap the next tick. Ticks only fire while messages are being pumped,
    ''' for example during DoEvents or inside a modal window's own message loop.
    ''' </summary>
    Public Sub timer1_Tick(sender As Object, e As EventArgs)
        timer1.Stop()

        User32.EnumWindows(New User32.EnumWindowsProc(AddressOf EnumWindowsProc), 0)
        timer1.Start()

    End Sub

    ''' <summary>
    ''' Runs the export and reports the elapsed time. Any text returned by RunExportTask is shown as
    ''' warnings.
    ''' </summary>
    Private Sub ExportButton_Click(sender As Object, e As EventArgs) Handles ExportButton.Click

        ' Covers only RunExportTask, from its start to its return.
        Dim watch As System.Diagnostics.Stopwatch = System.Diagnostics.Stopwatch.StartNew

        ' the code that you want to measure comes here
        Dim errors As String = RunExportTask()
        watch.Stop()


        ' A non-empty result means at least one warning or error. For example, a run of 1 hour 2
        ' minutes 5 seconds reads "0 days, 1 hours, 2 minutes, 5 seconds." followed by the
        ' collected messages.
        If errors <> "" Then
            MsgBox("Process Completed with Warnings:" & vbCrLf & "Elapsed time: " & watch.Elapsed.Days.ToString & " days, " & watch.Elapsed.Hours.ToString & " hours, " & watch.Elapsed.Minutes.ToString & " minutes, " & watch.Elapsed.Seconds.ToString & " seconds." & vbCrLf & errors, MsgBoxStyle.Exclamation, "Process Completed With Warnings")

        Else
            MsgBox("Process Completed." & vbCrLf & "Elapsed time: " & watch.Elapsed.Days.ToString & " days, " & watch.Elapsed.Hours.ToString & " hours, " & watch.Elapsed.Minutes.ToString & " minutes, " & watch.Elapsed.Seconds.ToString & " seconds.", MsgBoxStyle.ApplicationModal, "Process Completed")
        End If


    End Sub

    ''' <summary>
    ''' Exports the current model (if checked) and then every checked link, using the form's
    ''' options. It returns the collected warnings and errors, each on its own line, or an empty
    ''' string when nothing went wrong. A bad save path returns at once, before any file is touched.
    ''' </summary>
    Public Function RunExportTask() As String
        Dim errors As String = ""

        ' The timer is created once per form and reused on later runs; its Tick handler is added
        ' only when the timer is created.
        If timer1 Is Nothing Then
            timer1 = New Timer()
            AddHandler timer1.Tick, AddressOf timer1_Tick
        End If
        timer1.Interval = timer_interval
        HasCancelled = False

            'Find an element that is not from a link and ViewSpecific in the current view to show when done. Return an error if not found.
            Dim ElemId1 As ElementId = Nothing
        ' Looks for an element to bring back into view when the export ends. Any failure here is
        ' ignored and only skips that final step.
        Try

            ' The collector is limited to the active view and skips element types, so only
            ' instances drawn in that view are considered.
            Dim Collector1 As FilteredElementCollector = New FilteredElementCollector(MyDoc, MyUIDoc.ActiveView.Id).WhereElementIsNotElementType()
            For Each Elem1 As Element In Collector1
                    ' The first element that has a category, belongs to this view only, and is not
                    ' hidden is chosen.
                    If Elem1.Category IsNot Nothing Then
                        If Elem1.ViewSpecific Then
                        If Not Elem1.IsHidden(MyUIDoc.ActiveView) Then
                            ElemId1 = Elem1.Id
                            Exit For
                        End If
                    End If

                End If
            Next
        Catch ex As Exception

            End Try

        'Does this path/folder exist?
        Dim ExportPath As String = SaveLocationComboBox.Text
            ' The folder must already exist; it is never created here.
            If System.IO.Directory.Exists(ExportPath) = False Then
                errors = "Please select a valid save path.  Unable to locate the path specified: " & ExportPath
                Return errors
            End If

        'Make sure we have an export path path specified
        If ExportPath <> "" Then
            ' Adds a trailing backslash so file names can be appended directly, for example D:\Out
            ' becomes D:\Out\.
            If Strings.Right(ExportPath, 1) <> "\" Then ExportPath &= "\"
        Else
            errors = "Please select a valid save path.  No path specified."
            Return errors
        End If

        'IF RUNNING AUTOMATION, SKIP IF THIS IS DONE THROUGH MANUAL START
        If RunningAutomation = False Then
            ' Records the chosen folder in the open model, so the next manual run starts from it.
            ' Automated runs leave the model unchanged.
            SetStoredExportPath(ExportPath)
        End If

        'Retrieve options
        Dim ExportRVTChecked As Boolean = ExportRVTCheckBox.Checked
            Dim ExportNWCChecked As Boolean = ExportNWCCheckBox.Checked
            Dim SplitLevelsChecked As Boolean = AutoSplitLevelsCheckBox.Checked
            Dim ExportWholeProject As Boolean = WholeProjectRadioButton.Checked
            Dim IncludeNWCLinks As Boolean = IncludeNWCLinksCheckBox.Checked
            ' One options object serves every model. Only ExportScope and ViewId change per
            ' export, and ViewId keeps the last view set.
            Dim exportOptions As NavisworksExportOptions = New NavisworksExportOptions
            exportOptions.ConvertElementProperties = True
            If RadioButtonInternalCoordinates.Checked Then
                exportOptions.Coordinates = NavisworksCoordinates.Internal
            Else
                exportOptions.Coordinates = NavisworksCoordinates.Shared
            End If
            exportOptions.DivideFileIntoLevels = SplitLevelsChecked
            exportOptions.ExportLinks = IncludeNWCLinks
            exportOptions.FindMissingMaterials = False
            ' Detached workshared copies are saved as new central models with every workset
            ' editable, overwriting any file already at the target path.
            Dim saveAsOptions = New SaveAsOptions
            saveAsOptions.OverwriteExistingFile = True
            Dim wsOptions As New WorksharingSaveAsOptions()
            wsOptions.SaveAsCentral = True
            wsOptions.OpenWorksetsDefault = SimpleWorksetConfiguration.AllEditable
            saveAsOptions.SetWorksharingOptions(wsOptions)
            ' Default save options, used after SaveAs and for non-workshared copies.
            Dim sOpt As New SaveOptions

            Try
                'Create new doclist that aligns to the LinksCheckedListBox
                Dim ActualDocList As New DocumentSet
                ' Rebuilds each link's display name exactly as the constructor did, so checked
                ' list items can be mapped back to documents. A name that differs from the list
                ' text leaves that link unexported.
                For Each LinkedDoc As Document In ListOfLinkedDocs
                    Dim RepeatedName As Boolean = False
                    Dim NameCount As Integer = 0
                    Dim LinkDocName As String = GetDocCentralName(LinkedDoc)
                    For Each xxLinkedDoc As Document In ListOfLinkedDocs
                        Dim xxLinkDocName As String = GetDocCentralName(xxLinkedDoc)
                        If xxLinkDocName = LinkDocName Then
                            NameCount += 1
                            If NameCount > 1 Then
                                RepeatedName = True
                                Exit For
                            End If
                        End If
                    Next

                    If RepeatedName Then
                        If LinkedDoc.IsWorkshared Then
                            ' Unlike the constructor, this step is not wrapped in its own Try. A
                            ' failure here goes to the outer handler and ends the export.
                            LinkDocName &= "_" & LinkedDoc.WorksharingCentralGUID.ToString
                        End If
                    End If

                    ' Only links whose rebuilt name is checked are kept, in ListOfLinkedDocs
                    ' order.
                    If LinksCheckedListBox.CheckedItems.Contains(LinkDocName) Then
                        ActualDocList.Insert(LinkedDoc)
                    End If
                Next

                'Make docs a number for counting
                CancelButton.Visible = True
                ' Total used for the progress bar. For example, with the current model checked and
                ' three links checked, the total is 1 + 3 = 4.
                Dim ExportCount As Integer = 0
                If CurrentModelCheckBox.Checked = True Then
                    ExportCount = 1
                End If
                ExportCount += ActualDocList.Size
                ' The Export button is hidden during the run and Cancel is shown. Both are
                ' restored at the end whatever the outcome.
                ExportButton.Visible = False

                Dim ProgressCounter As Integer = 0
                ProgressBar1.Maximum = ExportCount
                ProgressBar1.Value = 0
                ProgressBar1.Visible = True
                ProgressLabel.Text = ""
                ProgressLabel.Visible = True
                ' Repaints the form so the progress controls appear before the long work starts.
                Me.Refresh()

                ' While the export runs, every Revit dialog is dismissed automatically and
                ' warnings are deleted.
                AddHandler MyApp.DialogBoxShowing, AddressOf AppDialogShowingHandler
                AddHandler MyApp.Application.FailuresProcessing, AddressOf Application_FailuresProcessing

                'Start loop for back end file ops.
                Dim MyLoginUserId = MyApp.Application.LoginUserId.ToString
                ' Default local cache folder for cloud models:
                ' LocalApplicationData\Autodesk\Revit\Autodesk Revit
                ' <version>\CollaborationCache\<login id>\.
                Dim ModelsRoot As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
                ModelsRoot &= "\Autodesk\Revit\Autodesk Revit " & MyApp.Application.VersionNumber & "\CollaborationCache\" & MyLoginUserId & "\"

            'Support the custom location setting for cache storage as per BIM360 file changes in late 2023
            Dim sRevitIni As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Autodesk\Revit\Autodesk Revit " & MyApp.Application.VersionNumber & "\Revit.ini"
            ' If Revit.ini names an existing CacheLocation folder under [CloudModelCache], the
            ' cache root is rebuilt under that folder. When the key is absent or names no existing
            ' folder, the default root is kept.
            If File.Exists(sRevitIni) Then
                Dim CacheFolder As StringBuilder = New StringBuilder(1024)
                GetPrivateProfileString("CloudModelCache", "CacheLocation", "", CacheFolder, 1024, sRevitIni)
                If Directory.Exists(CacheFolder.ToString) Then
                    ModelsRoot = CacheFolder.ToString & "\Autodesk Revit " & MyApp.Application.VersionNumber & "\CollaborationCache\" & MyLoginUserId & "\"
                End If
            End If

            ' The most recently opened export copy. It is closed once the next copy has been
            ' opened and activated, since Revit cannot close the active document.
            Dim LastDoc As Document = Nothing
                If CurrentModelCheckBox.Checked = True Then
                    ' Window polling runs only while a model is being processed, and is stopped
                    ' again after it.
                    timer1.Start()
                    ProgressCounter += 1
                    ' A cancel is recorded once in the errors and jumps straight to the cleanup at
                    ' CompletionPoint.
                    If HasCancelled Then
                        If errors.Contains("User Cancelled.") = False Then errors &= vbCrLf & "User Cancelled."
                        GoTo CompletionPoint
                    End If

                    ' The name comes from the central model path when there is one, otherwise from
                    ' the local path. For example, C:\Models\Tower.rvt gives Tower.rvt.
                    Dim MainFilePath As String = Nothing
                    If MyDoc.IsWorkshared Then
                        If MyDoc.GetWorksharingCentralModelPath IsNot Nothing Then
                            MainFilePath = ModelPathUtils.ConvertModelPathToUserVisiblePath(MyDoc.GetWorksharingCentralModelPath)
                        End If
                    End If
                    If MainFilePath = Nothing Then MainFilePath = MyDoc.PathName

                    'Inform the user which model we are working on
                    Dim MainFileName As String = Path.GetFileName(MainFilePath)
                    ' Progress text such as "Copying model 1 of 4: Tower.rvt".
                    ProgressLabel.Text = "Copying model " & ProgressCounter & " of " & ExportCount & ": " & MainFileName
                    ProgressLabel.Refresh()

                    'Find the starting model location for this cached model if exists
                    Dim ModelLocation As String
                    ' A cloud model is read from its cached copy at <cache root><project
                    ' GUID>\<model GUID>.rvt. Any other model is copied from the path of the open
                    ' document.
                    Dim MDP As ModelPath = Nothing
                    If MyDoc.IsWorkshared = True Then MDP = MyDoc.GetWorksharingCentralModelPath
                    Dim HasServerPath As Boolean = False

                    If MDP IsNot Nothing Then
                        If MDP.ServerPath Then
                            HasServerPath = True
                            'Format file location for Local Cloud Path
                            Dim MMProjectId As String = MDP.GetProjectGUID.ToString()
                            Dim MMModelId As String = MDP.GetModelGUID.ToString()
                            ModelLocation = ModelsRoot & MMProjectId & "\" & MMModelId & ".rvt"
                        Else
                            'This is an FTP or similar location not in the cache
                            ModelLocation = MyDoc.PathName
                        End If
                    Else
                        'This is a local file only, not a worksharing file
                        ModelLocation = MyDoc.PathName
                    End If

                    ' A missing source adds an "Unable to locate file" error and skips every stage
                    ' for this model.
                    If File.Exists(ModelLocation) Then

                        Dim ModelIsOpen As Boolean = False
                        Dim IsDetaching As Boolean = False

                        Dim LoadedDoc As Document
                        ' A copy is made and opened detached when an .rvt export is wanted, or
                        ' when the model is in the cloud. Otherwise the later stages work on the
                        ' open document itself.
                        If ExportRVTCheckBox.Checked Or HasServerPath Then
                        'copy the file
                        File.Copy(ModelLocation, ExportPath & MainFileName, True)
                            'Open it detached and close with Teighha
                            Dim ModelOpenOpts As New OpenOptions
                            ' Opens the copy detached from its central model, keeping worksets and
                            ' opening all of them, so nothing is synchronized back to the
                            ' original.
                            ModelOpenOpts.DetachFromCentralOption = DetachFromCentralOption.DetachAndPreserveWorksets
                            Dim OpenConfig As WorksetConfiguration = New WorksetConfiguration(WorksetConfigurationOption.OpenAllWorksets)
                            ModelOpenOpts.SetOpenWorksetsConfiguration(OpenConfig)
                            Dim NewModelPath As ModelPath = ModelPathUtils.ConvertUserVisiblePathToModelPath(ExportPath & MainFileName)
                            Try

                                ' The copy becomes the active document. This is what allows the
                                ' previous copy to be closed next.
                                Dim UIDoc1 As UIDocument = MyApp.OpenAndActivateDocument(NewModelPath, ModelOpenOpts, False)
                            LoadedDoc = UIDoc1.Document
                            ModelIsOpen = True

                        Catch ex As Exception
                                ' If opening fails, the original open document is used instead.
                                ' IsDetaching makes the CAD removal and save stages skip it, and
                                ' it is never stored as LastDoc, so it is never closed.
                                LoadedDoc = MyDoc
                                IsDetaching = True
                                If Not errors.Contains(ex.Message) Then errors &= vbCrLf & ex.Message
                            End Try

                        Else
                            LoadedDoc = MyDoc
                        End If

                        ' Closes the previously opened copy without saving. A failure to close is
                        ' ignored.
                        If LastDoc IsNot Nothing Then
                            Try
                                LastDoc.Close(False)
                            Catch ex As Exception
                                Dim junk As String = ""
                                'Revit couldn't close
                            End Try
                        End If

                    ' LastDoc is set only when a copy was opened, so the original document is
                    ' never closed.
                    If ModelIsOpen Then
                        LastDoc = LoadedDoc
                    End If

                    ' Lets the Cancel click and timer ticks be processed before the next stage.
                    System.Windows.Forms.Application.DoEvents()

                    If HasCancelled Then
                        If errors.Contains("User Cancelled.") = False Then errors &= vbCrLf & "User Cancelled."
                        GoTo CompletionPoint
                    End If

                    'Remove CADs if requested
                    If RemoveCADLinksCheckBox.Checked = True And Not IsDetaching Then
                        ' Every ImportInstance in the working document is collected, which covers
                        ' both linked and imported CAD.
                        Dim ImportList As New List(Of Element)

                        'Create and start transaction
                        Dim RevitTransaction = New Transaction(LoadedDoc, "RemoveCAD")
                        RevitTransaction.Start()

                        Dim IE = New FilteredElementCollector(LoadedDoc)
                        Dim ImportInstances As ICollection(Of Element)
                        Dim eleclassfilter As New ElementClassFilter(GetType(ImportInstance))
                        ImportInstances = IE.WherePasses(eleclassfilter).ToElements()

                        For Each collectedEle As Element In ImportInstances
                            ' The list check prevents queuing the same element twice.
                            If ImportList.Contains(collectedEle) = False Then ImportList.Add(collectedEle)
                        Next

                        'delete all the linked CADs and imported images
                        For Each tempele As Element In ImportList
                            Try
                                If tempele IsNot Nothing Then
                                    ' Deleting an element can also remove elements that depend on
                                    ' it.
                                    LoadedDoc.Delete(tempele.Id)
                                End If
                            Catch ex As Exception
                                Dim junk As String = ""
                            End Try
                        Next

                        'Commit transaction
                        RevitTransaction.Commit()

                    End If

                    Try

                        ' Skipped when .rvt export is off or the copy could not be opened. A cloud
                        ' model was still copied so that it could be opened for the NWC stage.
                        If ExportRVTChecked And Not IsDetaching Then
                            ProgressLabel.Text = "Saving detached model " & ProgressCounter & " of " & ExportCount & ": " & MainFileName
                            ProgressLabel.Refresh()
                            ' A detached workshared copy is written with SaveAs at the export path
                            ' as a new central model, then saved once more. A non-workshared copy
                            ' is saved in place, which is the export path whenever it was copied
                            ' there.
                            If LoadedDoc.IsWorkshared Then
                                LoadedDoc.SaveAs(ExportPath & MainFileName, saveAsOptions)
                                LoadedDoc.Save(sOpt)
                            Else
                                LoadedDoc.Save(sOpt)
                            End If

                        End If

                    Catch ex As Exception
                        ' Save errors are collected without repeating the same message, and the
                        ' NWC stage still runs.
                        If Not errors.Contains(ex.Message) Then errors &= vbCrLf & ex.Message
                    End Try

                    System.Windows.Forms.Application.DoEvents()

                    If HasCancelled Then
                            If errors.Contains("User Cancelled.") = False Then errors &= vbCrLf & "User Cancelled."
                            GoTo CompletionPoint
                        End If

                        'Export NWC if selected
                        Try
                            ' The NWC stage runs whether or not the .rvt save succeeded.
                            If ExportNWCChecked Then
                                ProgressLabel.Text = "Creating .nwc for model " & ProgressCounter & " of " & ExportCount & ": " & MainFileName
                                ProgressLabel.Refresh()

                                ' Whole-project export swaps the extension for nwc. For
                                ' example, Tower.rvt becomes Tower.nwc.
                                If ExportWholeProject Then

                                    exportOptions.ExportScope = NavisworksExportScope.Model
                                    LoadedDoc.Export(ExportPath, Path.ChangeExtension(MainFileName, "nwc"), exportOptions)
                                Else
                                    'Export only selected views
                                    exportOptions.ExportScope = NavisworksExportScope.View

                                    ' The checked view names come from the current model's list
                                    ' and are searched for by name in the document being exported.
                                    Dim ViewCollection = New FilteredElementCollector(LoadedDoc).OfCategory(BuiltInCategory.OST_Views).OfClass(GetType(View3D))
                                    'Export selected view
                                    For Each VName As String In ViewNamesCheckedListBox.CheckedItems
                                        Dim View3D1 As ElementId = Nothing
                                        For Each Vu As View3D In ViewCollection
                                            ' The first 3D view with a matching name is used.
                                            If VName = Vu.Name Then
                                                View3D1 = Vu.Id
                                                exportOptions.ViewId = View3D1
                                                Exit For
                                            End If
                                        Next

                                        If View3D1 IsNot Nothing Then
                                            ' One file per view, with the view name replacing the
                                            ' extension. For example, Tower.rvt with view Coord
                                            ' gives Tower-Coord.nwc.
                                            LoadedDoc.Export(ExportPath, MainFileName.Replace(".rvt", "-") & VName & ".nwc", exportOptions)
                                        Else
                                            ' A checked view that is missing in this model is
                                            ' reported once and skipped.
                                            Dim Myerror As String = "View: " & VName & " not found in model: " & MainFileName
                                            If errors.Contains(Myerror) = False Then errors &= vbCrLf & Myerror
                                        End If
                                    Next

                                End If

                            End If

                        Catch ex As Exception
                            If Not errors.Contains(ex.Message) Then errors &= vbCrLf & ex.Message
                        End Try

                Else

                    ' The model is skipped; the message gives both the file name and the path that
                    ' was tried.
                    errors &= vbCrLf & "Unable to locate file: " & MainFileName & vbCrLf & "At expected location: " & ModelLocation
                    End If

                    ' The bar moves forward once per model, whether it was exported or skipped.
                    ProgressBar1.Value += 1
                    ProgressBar1.Refresh()
                    System.Windows.Forms.Application.DoEvents()

                    timer1.Stop()

            End If

                'Subfolder for all links if selected
                If CreateLinksSubfolderCheckBox.Checked = True Then
                    ' Only links are redirected. The current model has already been written to the
                    ' root folder. For example, D:\Out\ plus "Linked Files" gives D:\Out\Linked
                    ' Files\.
                    If LinkSubfolderTextBox.Text <> "" Then
                        Try
                            FileIO.FileSystem.CreateDirectory(ExportPath & LinkSubfolderTextBox.Text)
                            ExportPath &= LinkSubfolderTextBox.Text
                            If ExportPath <> "" Then
                                If Strings.Right(ExportPath, 1) <> "\" Then ExportPath &= "\"
                            End If
                        Catch ex As Exception
                            ' If the folder cannot be created, the links go to the root export
                            ' folder instead.
                            errors &= vbCrLf & "Unable to create subfolder: " & LinkSubfolderTextBox.Text
                        End Try
                    End If
                End If

                'Loop through all linked documents
                For Each Doc1 As Document In ActualDocList
                    ' Each link has its own error handling, so one failure does not stop the
                    ' others.
                    Try
                        timer1.Start()

                        ProgressCounter += 1
                        ' The cancel message is appended without a duplicate check, and the run
                        ' jumps to cleanup.
                        If HasCancelled Then
                            errors &= vbCrLf & "User Cancelled."
                            GoTo CompletionPoint
                        End If

                        ' Same naming rule as for the current model: central path first, then
                        ' local path.
                        Dim FilePath As String = Nothing
                        If Doc1.IsWorkshared Then
                            If Doc1.GetWorksharingCentralModelPath IsNot Nothing Then
                                FilePath = ModelPathUtils.ConvertModelPathToUserVisiblePath(Doc1.GetWorksharingCentralModelPath)
                            End If
                        End If
                        If FilePath = Nothing Then FilePath = Doc1.PathName

                        Dim FileName As String = Path.GetFileName(FilePath)

                        'Check to see if there are duplicate link names and execute
                        Dim RepeatedName As Boolean = False
                        Dim NameCount As Integer = 0
                        ' Duplicates are counted among the checked links only. Two links named
                        ' Tower.rvt collide only if both are checked.
                        For Each xxLinkedDoc As Document In ActualDocList
                            Dim LinkDocName As String = Nothing
                            If xxLinkedDoc.IsWorkshared Then
                                If xxLinkedDoc.GetWorksharingCentralModelPath IsNot Nothing Then
                                    LinkDocName = ModelPathUtils.ConvertModelPathToUserVisiblePath(xxLinkedDoc.GetWorksharingCentralModelPath)
                                End If
                            End If
                            If LinkDocName = Nothing Then LinkDocName = xxLinkedDoc.PathName
                            LinkDocName = Path.GetFileName(LinkDocName)
                            If LinkDocName = FileName Then
                                NameCount += 1
                                If NameCount > 1 Then
                                    RepeatedName = True
                                    Exit For
                                End If
                            End If
                        Next

                        Dim CustomExportPath As String = ""
                        If RepeatedName Then

                            ' Each duplicate gets its own subfolder so the copies do not overwrite
                            ' each other. A workshared link uses the last 12 characters of its
                            ' central GUID, as in Link_<last GUID group>\. Any other link uses
                            ' Link_Duplicate\, numbered from the second one on, as in
                            ' Link_Duplicate2\.
                            Dim DupIndex As Integer = 0
                            For Each xxLinkedDoc As Document In ActualDocList
                                If xxLinkedDoc.Equals(Doc1) Then Exit For
                                If GetDocCentralName(xxLinkedDoc) = FileName Then DupIndex += 1
                            Next
                            CustomExportPath = "Link_Duplicate\"
                            If DupIndex > 0 Then CustomExportPath = "Link_Duplicate" & (DupIndex + 1) & "\"
                            If Doc1.IsWorkshared Then
                                CustomExportPath = "Link_" + Strings.Right(Doc1.WorksharingCentralGUID.ToString, 12) & "\"
                            End If

                            'Create Subdirectory if needed
                            Try
                                FileIO.FileSystem.CreateDirectory(ExportPath & CustomExportPath)
                            Catch ex As Exception
                                ' If the subfolder cannot be created, the path falls back to the
                                ' export folder itself.
                                errors &= vbCrLf & "Unable to create subfolder: " & CustomExportPath
                                CustomExportPath = ""
                            End Try
                        End If

                        Try


                        'Save a new copy of the model
                        ProgressLabel.Text = "Copying model " & ProgressCounter & " of " & ExportCount & ": " & FileName
                        ' Progress text counts on from the current model, for example "Copying
                        ' model 2 of 4: Site.rvt".
                        ProgressLabel.Refresh()

                            'Find the starting model location for this cached model if exists
                            Dim ModelLocation As String
                            Dim MDP As ModelPath = Nothing
                            If Doc1.IsWorkshared = True Then MDP = Doc1.GetWorksharingCentralModelPath
                            Dim HasServerPath As Boolean = False

                            If MDP IsNot Nothing Then
                                If MDP.ServerPath Then
                                    HasServerPath = True
                                    'Format file location for Local Cloud Path
                                    Dim MMProjectId As String = MDP.GetProjectGUID.ToString()
                                    Dim MMModelId As String = MDP.GetModelGUID.ToString()
                                    ' Cached cloud links live under a LinkedModels folder inside
                                    ' the project's cache folder, not next to the host model.
                                    ModelLocation = ModelsRoot & MMProjectId & "\LinkedModels\" & MMModelId & ".rvt"
                                Else
                                    'This is an FTP or similar location not in the cache
                                    ModelLocation = Doc1.PathName
                                End If
                            Else
                                'This is a local file only, not a worksharing file
                                ModelLocation = Doc1.PathName
                            End If

                            ' A missing source adds an error and skips this link.
                            If File.Exists(ModelLocation) Then

                                'copy the file
                                File.Copy(ModelLocation, ExportPath & CustomExportPath & FileName, True)

                                'Open it detached and close with Teighha
                                Dim ModelOpenOpts As New OpenOptions
                                ModelOpenOpts.DetachFromCentralOption = DetachFromCentralOption.DetachAndPreserveWorksets
                                Dim OpenConfig As WorksetConfiguration = New WorksetConfiguration(WorksetConfigurationOption.OpenAllWorksets)
                                ModelOpenOpts.SetOpenWorksetsConfiguration(OpenConfig)
                                Dim NewModelPath As ModelPath = ModelPathUtils.ConvertUserVisiblePathToModelPath(ExportPath & CustomExportPath & FileName)
                                ' Unlike the current model, a link copy is always opened from the
                                ' export folder. A failed open here goes to this link's error
                                ' handler.
                                Dim UIDoc1 As UIDocument = MyApp.OpenAndActivateDocument(NewModelPath, ModelOpenOpts, False)
                                Dim LoadedDoc As Document = UIDoc1.Document

                                'close the last model if needed
                                If LastDoc IsNot Nothing Then
                                    Try
                                        ' The previous copy can be closed now because the new one
                                        ' is the active document.
                                        LastDoc.Close(False)
                                    Catch ex As Exception
                                        Dim junk As String = ""
                                        'Revit couldn't close
                                End Try
                            End If

                            System.Windows.Forms.Application.DoEvents()

                            If HasCancelled Then
                                errors &= vbCrLf & "User Cancelled."
                                ' A cancel leaves the newly opened copy open, and it is not
                                ' recorded as LastDoc.
                                GoTo CompletionPoint
                            End If

                            'Remove CADs if requested
                            If RemoveCADLinksCheckBox.Checked = True Then
                                ' Removes every ImportInstance from the link copy in a single
                                ' transaction, as for the current model.
                                Dim ImportList As New List(Of Element)

                                'Create and start transaction
                                Dim RevitTransaction = New Transaction(LoadedDoc, "RemoveCAD")
                                RevitTransaction.Start()

                                Dim IE = New FilteredElementCollector(LoadedDoc)
                                Dim ImportInstances As ICollection(Of Element)
                                Dim eleclassfilter As New ElementClassFilter(GetType(ImportInstance))
                                ImportInstances = IE.WherePasses(eleclassfilter).ToElements()

                                For Each collectedEle As Element In ImportInstances
                                    If ImportList.Contains(collectedEle) = False Then ImportList.Add(collectedEle)
                                Next

                                'delete all the linked CADs and imported images
                                For Each tempele As Element In ImportList
                                    Try
                                        If tempele IsNot Nothing Then
                                            LoadedDoc.Delete(tempele.Id)
                                        End If
                                    Catch ex As Exception
                                        Dim junk As String = ""
                                    End Try
                                Next

                                'Commit transaction
                                RevitTransaction.Commit()
                            End If


                            Try

                                If ExportRVTChecked Then
                                    ProgressLabel.Text = "Saving detached model " & ProgressCounter & " of " & ExportCount & ": " & FileName
                                    ProgressLabel.Refresh()
                                    If LoadedDoc.IsWorkshared Then
                                        ' Detached workshared links are saved as new central
                                        ' models inside the link or duplicate subfolder.
                                        LoadedDoc.SaveAs(ExportPath & CustomExportPath & FileName, saveAsOptions)
                                        LoadedDoc.Save(sOpt)
                                    Else
                                        LoadedDoc.Save(sOpt)

                                    End If

                                End If

                            Catch ex As Exception
                                ' A failed save is recorded and the NWC stage still runs.
                                If Not errors.Contains(ex.Message) Then errors &= vbCrLf & ex.Message
                            End Try

                            System.Windows.Forms.Application.DoEvents()

                            If HasCancelled Then
                                errors &= vbCrLf & "User Cancelled."
                                GoTo CompletionPoint
                            End If

                            'Export NWC if selected
                            Try
                                If ExportNWCChecked Then
                                    ProgressLabel.Text = "Creating .nwc for model " & ProgressCounter & " of " & ExportCount & ": " & FileName
                                    ProgressLabel.Refresh()

                                    If ExportWholeProject Then
                                        exportOptions.ExportScope = NavisworksExportScope.Model
                                        ' The .nwc goes to the same folder as the link's .rvt
                                        ' copy.
                                        LoadedDoc.Export(ExportPath & CustomExportPath, Path.ChangeExtension(FileName, "nwc"), exportOptions)
                                    Else
                                        'Export only selected views
                                        exportOptions.ExportScope = NavisworksExportScope.View

                                        Dim ViewCollection = New FilteredElementCollector(LoadedDoc).OfCategory(BuiltInCategory.OST_Views).OfClass(GetType(View3D))
                                        'Export selected view
                                        For Each VName As String In ViewNamesCheckedListBox.CheckedItems
                                            Dim View3D1 As ElementId = Nothing
                                            For Each Vu As View3D In ViewCollection
                                                If VName = Vu.Name Then
                                                    View3D1 = Vu.Id
                                                    exportOptions.ViewId = View3D1
                                                    Exit For
                                                End If
                                            Next

                                            If View3D1 IsNot Nothing Then
                                                ' Per-view files are named <link name>-<view>.nwc in
                                                ' the same folder.
                                                LoadedDoc.Export(ExportPath & CustomExportPath, FileName.Replace(".rvt", "-") & VName & ".nwc", exportOptions)
                                            Else
                                                Dim Myerror As String = "View: " & VName & " not found in model: " & FileName
                                                If errors.Contains(Myerror) = False Then errors &= vbCrLf & Myerror
                                            End If
                                        Next

                                    End If

                                End If

                            Catch ex As Exception
                                ' Export failures are collected once per distinct message.
                                If Not errors.Contains(ex.Message) Then errors &= vbCrLf & ex.Message
                            End Try

                            'Turn off this line if you want to hold the last file open for removeto() to check like when debugging
                            LastDoc = LoadedDoc

                        Else

                            ' Reports the link name and the path that was tried.
                            errors &= vbCrLf & "Unable to locate file: " & FileName & vbCrLf & "At expected location: " & ModelLocation

                        End If

                    Catch ex As Exception
                        ' Covers failures in copying, opening or closing for this link.
                        errors &= vbCrLf & "Error saving model: " & FileName & "   :" & ex.Message
                    End Try

                    'Update Progress
                    ProgressBar1.Value += 1
                    ' Refreshes the bar and the form so progress shows while Revit is busy.
                    ProgressBar1.Refresh()
                    Me.Refresh()
                    System.Windows.Forms.Application.DoEvents()

                    ' Polling pauses between links and restarts at the top of the next one.
                    timer1.Stop()

                Catch ex As Exception
                    ' Catches anything the inner handler did not, so the loop goes on to the next
                    ' link.
                    If Not errors.Contains(ex.Message) Then errors &= vbCrLf & ex.Message
                End Try


            Next

' Reached after the last link or straight from any cancel check. The last opened copy is still
' open at this point.
CompletionPoint:
            ' Cleared so the next run starts uncancelled.
            HasCancelled = False

            ' Cleanup that runs only for a manual run; an automated run keeps both handlers
            ' attached.
            If RunningAutomation = False Then
                'Show Original Elements in current viewport if hidden
                If ElemId1 IsNot Nothing Then
                    Try
                        ' Brings the element found at the start back into view in the original
                        ' window.
                        MyUIDoc.ShowElements(ElemId1)
                        MyUIDoc.RefreshActiveView()
                    Catch ex As Exception
                        Dim junk As String = ""
                    End Try
                End If

                ' Stops the automatic dialog dismissal and warning deletion once a manual export
                ' is done.
                RemoveHandler MyApp.DialogBoxShowing, AddressOf AppDialogShowingHandler
                RemoveHandler MyApp.Application.FailuresProcessing, AddressOf Application_FailuresProcessing
            End If
        Catch ex As Exception
            ' A failure outside the per-link handlers ends the export here, keeping the errors
            ' gathered so far.
            errors &= vbCrLf & "Error saving. " & ex.Message
            If RunningAutomation = False Then
                RemoveHandler MyApp.DialogBoxShowing, AddressOf AppDialogShowingHandler
                RemoveHandler MyApp.Application.FailuresProcessing, AddressOf Application_FailuresProcessing
            End If
        End Try
        ' The form is restored on every path except the early returns for a bad save path, which
        ' happen before any of it changes.
        timer1.Stop()

        CancelButton.Visible = False
        ProgressBar1.Value = 0
        ProgressBar1.Visible = False
        ProgressLabel.Text = "Completed."
        ProgressLabel.Visible = False
        ExportButton.Visible = True

        ' An empty string tells the caller the run finished cleanly.
        Return errors

    End Function

    ''' <summary>
    ''' Uses a file dialog as a folder picker. The user browses to a folder and accepts the
    ''' placeholder name, and only that name's folder is kept.
    ''' </summary>
    Private Sub SaveBrowseButton_Click(sender As Object, e As EventArgs) Handles SaveBrowseButton.Click

        'Find a starting path
        Dim CurrentlySetPath As String = ""
        ' File checks and name validation are off, so the placeholder name is accepted in any
        ' folder.
        Dim browseDialog As New OpenFileDialog() With {
            .CheckPathExists = True,
            .ShowReadOnly = False,
            .ReadOnlyChecked = True,
            .CheckFileExists = False,
            .ValidateNames = False,
            .FileName = "[CURRENT FOLDER]",
            .Filter = "Folders Only|Folders",
            .Title = "Choose location to save all files."
        }
        Dim results As DialogResult
        Try
            ' If the dialog cannot be shown, a message explains why and results keeps its default,
            ' so nothing below runs.
            results = browseDialog.ShowDialog()
        Catch ex As Exception
            MsgBox("Autodesk Revit Version .Net Framework is not compatible with .NET framework required for browsing files on BIM360.  Autodesk fixed this in Revit 2019 and later.", MsgBoxStyle.OkOnly + MsgBoxStyle.ApplicationModal, ".NET Framework Mismatch")
        End Try


        ' For example, accepting "[CURRENT FOLDER]" inside D:\Out gives D:\Out\[CURRENT FOLDER].
        ' Its directory is D:\Out, which becomes D:\Out\.
        If results = DialogResult.OK Then

            Dim filePath As New FileInfo(browseDialog.FileName)
            Dim folderPath As DirectoryInfo = filePath.Directory
            CurrentlySetPath = folderPath.FullName

            If CurrentlySetPath <> "" Then
                If Strings.Right(CurrentlySetPath, 1) <> "\" Then CurrentlySetPath &= "\"
            Else
                MsgBox("No path specified.", MsgBoxStyle.ApplicationModal, "No Path Specified.")
                Exit Sub
            End If

            ' Shifts the history: the old slot 1 moves to slot 2 and the new folder takes slot 1.
            ' Both slots are written to the ini file.
            ExportPathLastUsed2 = ExportPathLastUsed1
            ExportPathLastUsed1 = CurrentlySetPath
            FileRoutines.WriteorCreateValueAndIni(MyIniFilePath, "ExportPathLastUsed1", ExportPathLastUsed1)
            FileRoutines.WriteorCreateValueAndIni(MyIniFilePath, "ExportPathLastUsed2", ExportPathLastUsed2)

            'Reload starter save path into form
            DoneInitializing = False
            ' DoneInitializing is cleared around the reload so the SelectedIndexChanged handler
            ' does not shift the history a second time.
            SaveLocationComboBox.Items.Clear()
            SaveLocationComboBox.Items.Add(ExportPathLastUsed1)
            If ExportPathLastUsed2 <> "" Then
                SaveLocationComboBox.Items.Add(ExportPathLastUsed2)
            End If
            SaveLocationComboBox.Text = ExportPathLastUsed1
            DoneInitializing = True
        End If


    End Sub

    ''' <summary>
    ''' While an export runs, every Revit dialog is answered automatically. The dialog id and
    ''' message are read but have no effect on the result.
    ''' </summary>
    Private Sub AppDialogShowingHandler(sender As Object, args As DialogBoxShowingEventArgs)

        Dim dialogId As String = args.DialogId

        Dim tArgs As TaskDialogShowingEventArgs = TryCast(args, TaskDialogShowingEventArgs)
        Dim tdMsg As String = ""

        If Not (tArgs Is Nothing) Then
            'Only applies to TaskDialogs
            'tArgs.Dialog has a lot of good info
            tdMsg = tArgs.Message
        End If

        ' Every dialog is closed with result 1, whatever it asked.
        args.OverrideResult(1)

    End Sub

    ''' <summary>
    ''' Deletes every warning raised during a transaction while exporting, so warnings cannot halt
    ''' the run. Errors are not touched.
    ''' </summary>
    Private Sub Application_FailuresProcessing(sender As Object, e As FailuresProcessingEventArgs)

        'This handler will delete all warnings.
        Dim fa As FailuresAccessor = e.GetFailuresAccessor()

        'Get all the warning messages
        Dim failureMessages As IEnumerable(Of FailureMessageAccessor) = fa.GetFailureMessages

        'Delete the Warnings
        For Each failureMessageAccessor As FailureMessageAccessor In failureMessages
            ' Only messages with warning severity are deleted.
            If failureMessageAccessor.GetSeverity = FailureSeverity.Warning Then
                fa.DeleteWarning(failureMessageAccessor)
            End If

        Next

        'Now that the warnings are gone, commit the transaction
        e.SetProcessingResult(FailureProcessingResult.Continue)
    End Sub

    ''' <summary>
    ''' Enables the scope options and coordinate choice only when NWC export is on.
    ''' </summary>
    Private Sub ExportNWCCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles ExportNWCCheckBox.CheckedChanged
        If DoneInitializing = False Then Exit Sub
        ScopeGroupBox.Enabled = ExportNWCCheckBox.Checked
        RadioButtonSharedCoordinates.Enabled = ExportNWCCheckBox.Checked
        RadioButtonInternalCoordinates.Enabled = ExportNWCCheckBox.Checked

    End Sub

    ''' <summary>
    ''' Enables the view list only in per-view mode.
    ''' </summary>
    Private Sub SelectedViewsRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles SelectedViewsRadioButton.CheckedChanged
        If DoneInitializing = False Then Exit Sub
        ViewNamesCheckedListBox.Enabled = SelectedViewsRadioButton.Checked
    End Sub

    Private Sub WholeProjectRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles WholeProjectRadioButton.CheckedChanged

    End Sub

    ''' <summary>
    ''' Returns each loaded linked document once. Several instances of the same link share one
    ''' document, and unloaded links, which have no document, are skipped. Any failure reading an
    ''' instance skips only that instance.
    ''' </summary>
    Private Function GetLinkedDocuments(MyCurrentDocument As Document) As DocumentSet

        Dim LinkDocList As New DocumentSet
        Dim LinkCollector As New FilteredElementCollector(MyCurrentDocument)
        Dim LinkSet As New List(Of String)
        Dim LinkElement As Element

            'Create a collection of linked models
            Dim LinkCollection As IList(Of Element) = LinkCollector.OfCategory(BuiltInCategory.OST_RvtLinks).OfClass(GetType(RevitLinkInstance)).ToElements()
            ' Only Revit link instances are visited.
            For Each LinkElement In LinkCollection
                Try
                    Dim RvtLinkElement As RevitLinkInstance = TryCast(LinkElement, RevitLinkInstance)
                    Dim LinkedDoc As Document = RvtLinkElement.GetLinkDocument
                    If LinkedDoc IsNot Nothing Then
                        ' Documents are compared by hash code, stored as text, so a document
                        ' placed many times is listed once.
                        If Not LinkSet.Contains(LinkedDoc.GetHashCode) Then
                            LinkDocList.Insert(LinkedDoc)
                            LinkSet.Add(LinkedDoc.GetHashCode)
                        End If
                    End If
                Catch ex As Exception
                    Dim junk As String = ""
                End Try
            Next

        Return LinkDocList

    End Function

    ''' <summary>
    ''' Returns the file name of the central model when the document is workshared and has a central
    ''' path, otherwise of its local path. For example, C:\Models\Tower.rvt gives Tower.rvt.
    ''' </summary>
    Private Function GetDocCentralName(CurrentDoc As Document) As String

        Dim DocPath As String
        If CurrentDoc.IsWorkshared Then
            If CurrentDoc.GetWorksharingCentralModelPath IsNot Nothing Then
                DocPath = ModelPathUtils.ConvertModelPathToUserVisiblePath(CurrentDoc.GetWorksharingCentralModelPath)
            End If
        End If
        ' Falls back to the local path when there is no central path.
        If DocPath = Nothing Then DocPath = CurrentDoc.PathName
        ' Only the file name is kept; folders are dropped.
        If DocPath <> Nothing Then DocPath = Path.GetFileName(DocPath)
        Return DocPath

    End Function

    ''' <summary>
    ''' Only raises the flag. RunExportTask stops at its next check, so the current save or export
    ''' finishes first.
    ''' </summary>
    Private Sub CancelButton_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        HasCancelled = True
    End Sub

    ''' <summary>
    ''' Checks every link in the list.
    ''' </summary>
    Private Sub ButtonCheckAll_Click(sender As Object, e As EventArgs) Handles ButtonCheckAll.Click
        For i As Integer = 0 To LinksCheckedListBox.Items.Count - 1
            LinksCheckedListBox.SetItemChecked(i, True)
        Next
    End Sub

    ''' <summary>
    ''' Unchecks every link; with nothing checked, only the current model can be exported.
    ''' </summary>
    Private Sub ButtonCheckNone_Click(sender As Object, e As EventArgs) Handles ButtonCheckNone.Click
        For i As Integer = 0 To LinksCheckedListBox.Items.Count - 1
            LinksCheckedListBox.SetItemChecked(i, False)
        Next
    End Sub

    ''' <summary>
    ''' Choosing an entry other than slot 1 shifts the history: slot 1 moves to slot 2, the choice
    ''' takes slot 1, and both are written to the ini file. The visible list itself is not rebuilt.
    ''' </summary>
    Private Sub SaveLocationComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SaveLocationComboBox.SelectedIndexChanged
        If DoneInitializing = False Then Exit Sub
        If SaveLocationComboBox.Text <> ExportPathLastUsed1 Then
            ExportPathLastUsed2 = ExportPathLastUsed1
            ExportPathLastUsed1 = SaveLocationComboBox.Text
            FileRoutines.WriteorCreateValueAndIni(MyIniFilePath, "ExportPathLastUsed1", ExportPathLastUsed1)
            FileRoutines.WriteorCreateValueAndIni(MyIniFilePath, "ExportPathLastUsed2", ExportPathLastUsed2)
        End If
    End Sub

    ''' <summary>
    ''' Enables the subfolder name only while the option is checked.
    ''' </summary>
    Private Sub CreateLinksSubfolderCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles CreateLinksSubfolderCheckBox.CheckedChanged
        If DoneInitializing = False Then Exit Sub
        LinkSubfolderTextBox.Enabled = CreateLinksSubfolderCheckBox.Checked
    End Sub

    ''' <summary>
    ''' Reads the last export path saved in the model's project information. It expands a leading
    ''' %UserProfile% to this user's profile folder and ensures a trailing backslash. Any failure,
    ''' or no saved value, returns an empty string.
    ''' </summary>
    Private Function RetrieveStoredExportPath() As String
        Dim LastExportPath As String = ""
        Try
            ' The GUID, field, access levels and names must match SetStoredExportPath exactly, or
            ' the saved entity cannot be read.
            Dim SchemaGuid As New Guid("DF008ACB-DA99-41DC-9415-E53F280AA1FD") 'I have this guid in the class JalbeNixSchema
            Dim schemaBuilder As New SchemaBuilder(SchemaGuid)
            schemaBuilder.SetReadAccessLevel(AccessLevel.Public)
            schemaBuilder.SetWriteAccessLevel(AccessLevel.Vendor)
            schemaBuilder.SetVendorId("RUSH")
            Dim ExportPathField As FieldBuilder = schemaBuilder.AddSimpleField("LastExportPath", GetType(String))
            schemaBuilder.SetSchemaName("RFProjectsExport")
            Dim ExportSchema As Schema = schemaBuilder.Finish()

            Dim NewExportSchemaEntity As Entity = New Entity(ExportSchema)
            Dim ExportPathField1 As Field = ExportSchema.GetField("LastExportPath")

            ' A model that never stored a path has no entity for this schema, and the method
            ' returns empty.
            Dim ExistingEntity As Entity = MyDoc.ProjectInformation.GetEntity(ExportSchema)
            If ExistingEntity IsNot Nothing Then
                If ExistingEntity.Schema IsNot Nothing Then
                    Try
                        ' For example, %UserProfile%\Exports is read back as <this user's
                        ' profile>\Exports\.
                        LastExportPath = ExistingEntity.Get(Of String)(ExportPathField1)

                        'Replace %UserProfile% code if needed for other users of this model/computer
                        If LastExportPath.StartsWith("%UserProfile%") Then
                            Dim UserProfilePath = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)
                            LastExportPath = LastExportPath.Replace("%UserProfile%", UserProfilePath)
                        End If

                        ' Adds a trailing backslash so the value compares equal to paths
                        ' normalized by RunExportTask.
                        If Strings.Right(LastExportPath, 1) <> "\" Then LastExportPath &= "\"

                    Catch ex As Exception
                    End Try
                End If
            End If

        Catch ex As Exception
        End Try
        Return LastExportPath
    End Function

    ''' <summary>
    ''' Saves the export folder in the model's project information, swapping the user's profile
    ''' folder for %UserProfile% so other users of the model get their own profile path.
    ''' </summary>
    Private Sub SetStoredExportPath(MyCustomProjectPath As String)

        'Don't take the hit of a transaction if we don't need to!
        Dim ExistingExportPathInModel As String = RetrieveStoredExportPath()
        ' Both sides are in expanded form, so an unchanged path skips the transaction completely.
        If ExistingExportPathInModel = MyCustomProjectPath Then Exit Sub
        ' The transaction is committed even if building or setting the entity fails; in that case
        ' nothing changes.
        Dim DBTrans As Transaction = New Transaction(MyDoc, "StoreExportPath")
        DBTrans.Start()
        Try
            Dim SchemaGuid As New Guid("DF008ACB-DA99-41DC-9415-E53F280AA1FD") 'I have this guid in the class JalbeNixSchema
            Dim schemaBuilder As New SchemaBuilder(SchemaGuid)
            schemaBuilder.SetReadAccessLevel(AccessLevel.Public)
            schemaBuilder.SetWriteAccessLevel(AccessLevel.Vendor)
            schemaBuilder.SetVendorId("RUSH")
            Dim ExportPathField As FieldBuilder = schemaBuilder.AddSimpleField("LastExportPath", GetType(String))
            schemaBuilder.SetSchemaName("RFProjectsExport")
            Dim ExportSchema As Schema = schemaBuilder.Finish()

            Dim NewExportSchemaEntity As Entity = New Entity(ExportSchema)
            Dim ExportPathField1 As Field = ExportSchema.GetField("LastExportPath")

            'Replace user information if needed for other users of this model/computer
            Dim UserProfilePath = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)
            ' For example, <profile>\Exports\ is stored as %UserProfile%\Exports\.
            If MyCustomProjectPath.StartsWith(UserProfilePath) Then
                MyCustomProjectPath = MyCustomProjectPath.Replace(UserProfilePath, "%UserProfile%")
            End If


            ' Writing the entity replaces any earlier value for this schema on the project
            ' information element.
            NewExportSchemaEntity.Set(Of String)(ExportPathField1, MyCustomProjectPath)
            MyDoc.ProjectInformation.SetEntity(NewExportSchemaEntity)

        Catch ex As Exception
            Dim junk As String = ""
        End Try
        ' Commits the change to the open document; it is saved only with that document.
        DBTrans.Commit()

    End Sub

    ''' <summary>
    ''' Checks every 3D view name.
    ''' </summary>
    Private Sub ButtonViewCheckAll_Click(sender As Object, e As EventArgs) Handles ButtonViewCheckAll.Click
        For i As Integer = 0 To ViewNamesCheckedListBox.Items.Count - 1
            ViewNamesCheckedListBox.SetItemChecked(i, True)
        Next
    End Sub

    ''' <summary>
    ''' Unchecks every view; the per-view export then writes no files.
    ''' </summary>
    Private Sub ButtonViewCheckNone_Click(sender As Object, e As EventArgs) Handles ButtonViewCheckNone.Click
        For i As Integer = 0 To ViewNamesCheckedListBox.Items.Count - 1
            ViewNamesCheckedListBox.SetItemChecked(i, False)
        Next
    End Sub

    ''' <summary>
    ''' Opens the exporter download page through FileRoutines. If that fails, the address is shown
    ''' in a message instead.
    ''' </summary>
    Private Sub LinkLabelGetNWC_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabelGetNWC.LinkClicked
        Try
            FileRoutines.OpenPathOrWebLink("https://www.autodesk.com/products/navisworks/3d-viewers")
        Catch ex As Exception
            MsgBox("Unable to open https://www.autodesk.com/products/navisworks/3d-viewers", MsgBoxStyle.ApplicationModal, "Web error")
        End Try
    End Sub

    ''' <summary>
    ''' Builds a tab-separated task record from the current model and every form setting and passes
    ''' it to the task template dialog. After the dialog closes, it opens the automator. Any failure
    ''' shows a message and nothing is launched.
    ''' </summary>
    Private Sub AutomateThisLinkLabel_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles AutomateThisLinkLabel.LinkClicked

        'These aren't all used but are being kept to standardize the output addto() statement when we have to copy and paste to another aspect of Modify Link
        Dim RevitApp As Application = MyApp.Application
        Dim ModelPath As String
        Try

            Dim MyCentralModelPath As ModelPath = Nothing
            Dim MyCloudModelPath As ModelPath = Nothing
            If MyDoc.IsWorkshared Then
                MyCentralModelPath = MyDoc.GetWorksharingCentralModelPath()
                ' The cloud path is only read for a workshared model that lives in the cloud.
                If MyDoc.IsModelInCloud Then
                    MyCloudModelPath = MyDoc.GetCloudModelPath()
                End If
            End If

            Dim cProjectGUID As String = ""
            Dim cModelGUID As String = ""
            Dim cRegion As String = ""

            'Get cloud model path and region
            Dim MyLoginUserId = MyApp.Application.LoginUserId.ToString
            Dim ModelsRoot As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
            ModelsRoot &= "\Autodesk\Revit\Autodesk Revit " & MyApp.Application.VersionNumber & "\CollaborationCache\" & MyLoginUserId & "\"

            Dim FoundModelPath As Boolean = False
            ' For a server-based central model, the project GUID, model GUID and region become
            ' fields of the record.
            If MyCentralModelPath IsNot Nothing Then
                If MyCentralModelPath.ServerPath Then
                    FoundModelPath = True
                    cProjectGUID = MyCentralModelPath.GetProjectGUID.ToString()
                    cModelGUID = MyCentralModelPath.GetModelGUID.ToString()
                    cRegion = MyCentralModelPath.Region
                    ModelPath = ModelsRoot & cProjectGUID & "\" & cModelGUID & ".rvt"
                Else
                    ModelPath = MyDoc.PathName
                End If
            Else
                ModelPath = MyDoc.PathName
            End If

            Dim MainFilePath As String = Nothing
            If MyDoc.IsWorkshared Then
                If MyDoc.GetWorksharingCentralModelPath IsNot Nothing Then
                    MainFilePath = ModelPathUtils.ConvertModelPathToUserVisiblePath(MyDoc.GetWorksharingCentralModelPath)
                End If
            End If
            If MainFilePath = Nothing Then MainFilePath = MyDoc.PathName
            Dim MainFileName As String = ""
            If MainFilePath <> Nothing Then MainFileName = Path.GetFileName(MainFilePath)

            'Make sure you have a directory to record this launch
            Dim sLogDir As String = Nothing
            ' Makes sure the JalbeNix folder under RFTools Files exists.
            sLogDir = MyDocsPath & "\RFTools Files\" & "JalbeNix\"
            Directory.CreateDirectory(sLogDir)

            Dim sLogFile As String = sLogDir & "ModelOpenHistory.txt"
            Dim sDateTime As String = Date.Now.ToString
            Dim sWindowsUser As String = Environment.UserName
            Dim sRevitVersion As String = RevitApp.VersionNumber
            Dim sRevitVer As String = RevitApp.VersionBuild
            Dim sComputerName As String = Environment.MachineName
            Dim sBIM360User As String = RevitApp.Username
            Dim sToolName As String = "RVT/NWC Export"
            Dim sDO As String = "AutomatedExport"
            Dim sResult As String = ""

            ' We have to concatenate the following property values in this order to be entered as the "address" value in #1000
            Dim sCurrentModel As String = ""
            Dim sLinks As String = ""
            Dim sDetachedVersions As String = ""
            Dim sRemoveCADLinks As String = ""
            Dim sCreateSubfolder As String = ""
            Dim sLinksSubfolder As String = ""
            Dim sNWCConvert As String = ""
            Dim sWholeProject As String = ""
            Dim sDivideLevels As String = ""
            Dim sConvertLinks As String = ""
            Dim sSharedCoords As String = ""
            Dim sIncludeViews As String = ""
            Dim sExportPath As String = ""

            ' Compile address string #1000 value
            If CurrentModelCheckBox.Checked = False Then
                sCurrentModel = "0"
            Else
                sCurrentModel = "1"
            End If

            ' Checked link display names are joined with commas, for example
            ' Site.rvt,Tower.rvt_<guid>.
            For Each sLinkName As String In LinksCheckedListBox.CheckedItems
                If sLinks = "" Then
                    sLinks = sLinkName
                Else
                    sLinks &= "," & sLinkName
                End If
            Next
            If ExportRVTCheckBox.Checked = False Then
                sDetachedVersions = "0"
            Else
                sDetachedVersions = "1"
            End If
            If RemoveCADLinksCheckBox.Checked = True Then
                sRemoveCADLinks = "1"
            Else
                sRemoveCADLinks = "0"
            End If
            If CreateLinksSubfolderCheckBox.Checked = True Then
                sCreateSubfolder = "1"
            Else
                sCreateSubfolder = "0"
            End If
            If LinkSubfolderTextBox.Text <> "" Then
                sLinksSubfolder = LinkSubfolderTextBox.Text
            End If
            If ExportNWCCheckBox.Checked = True Then
                sNWCConvert = "1"
            Else
                sNWCConvert = "0"
            End If
            If RadioButtonSharedCoordinates.Checked = False Then
                sSharedCoords = "0"
            Else
                sSharedCoords = "1"
            End If
            If WholeProjectRadioButton.Checked = False Then
                sWholeProject = "0"
            Else
                sWholeProject = "1"
            End If
            If AutoSplitLevelsCheckBox.Checked = True Then
                sDivideLevels = "1"
            Else
                sDivideLevels = "0"
            End If
            For Each sViewName As String In ViewNamesCheckedListBox.CheckedItems
                If sIncludeViews = "" Then
                    sIncludeViews = sViewName
                Else
                    sIncludeViews &= "," & sViewName
                End If
            Next
            If IncludeNWCLinksCheckBox.Checked = True Then
                sConvertLinks = "1"
            Else
                sConvertLinks = "0"
            End If
            ' This path is the last field of the settings record built next. The fields run in
            ' this order: current model, links, rvt, CAD removal, subfolder flag, subfolder name,
            ' nwc, shared coordinates, whole project, levels, views, convert links, path. The link
            ' list, view list and path are quoted. For example: 1,"Site.rvt",1,0,1,Linked
            ' Files,1,1,1,1,"",0,"D:\Out\".
            sExportPath = SaveLocationComboBox.Text

            'Remove Link Task
            sResult = sCurrentModel & ",""" & sLinks & """," & sDetachedVersions & "," & sRemoveCADLinks & "," & sCreateSubfolder & "," & sLinksSubfolder & "," & sNWCConvert & "," & sSharedCoords & "," & sWholeProject & "," & sDivideLevels & ",""" & sIncludeViews & """," & sConvertLinks & ",""" & sExportPath & """"

            Dim sAddress As String = ""
            Dim seventcounter As String = "0"
            Dim slocationcode As String = "0"
            Dim seventcode As String = "1"
            ' Fifteen tab-separated fields in a fixed order, ending with an empty field and a
            ' trailing tab. The settings record is the eighth field.
            Dim sExpansion As String = MainFileName & vbTab &
                MainFilePath & vbTab &
                sRevitVersion & vbTab &
                cProjectGUID & vbTab &
                cModelGUID & vbTab &
                sToolName & vbTab &
                sDO & vbTab &
                                   sResult & vbTab &
                                   sAddress & vbTab &
                                   sWindowsUser & vbTab &
                                   seventcounter & vbTab &
                                   cRegion & vbTab &
                                   slocationcode & vbTab &
                                   seventcode & vbTab &
                                   "" & vbTab
            'End Address Compilation

            Dim form1 As New JalbeNixTaskTemplate(sExpansion)
            ' The template dialog is modal, so the automator opens only after it closes.
            form1.ShowDialog()

            'Open the automator
            FileRoutines.CopyAndOpenRFAutomator()

        Catch ex As Exception
            ' Any failure while building the record or opening the dialogs ends up here.
            MsgBox("Failed to export automation task with error: " & vbCrLf & ex.Message, MsgBoxStyle.ApplicationModal)
        End Try

    End Sub

End Class
