Option Strict Off
Imports Autodesk.Revit
Imports System.Threading
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports System.Collections.ObjectModel
Imports System.Collections.Generic
Imports Autodesk
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB.Events
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Drawing
Imports System.IO
Imports System.Runtime.InteropServices

Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form

    Dim MyDocsPath As String 'will equal "C:\Users\<user>\My Documents" or whatever it "My Documents" for that user is, even if it is redirected to some other drive
    Dim RFToolsFilesPath As String 'this is the folder where settings are stored relative to the specific user
    Dim MyTemplatesFilePath As String 'this is the full path to the Excel workbook with preset configurations for each project

    'this is the list AllViewstoManage. It shadows the datagridview


    Public Sub New(revit As ExternalCommandData, message As String)

        Dim MyCommandData As ExternalCommandData = revit

        ' ActiveUIDocument is Nothing when no project is open, so the next two lines need a
        ' document open when the command runs.
        MyApp = revit.Application
        MyUIDoc = MyApp.ActiveUIDocument
        MyDoc = MyApp.ActiveUIDocument.Document

        ' This call is required by the designer.
        If message = "DLRUD" Or Environment.UserDomainName.ToUpper.Contains("GARNETRA") Or Environment.UserDomainName.ToUpper = "CORP" Then InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        RunStartupTasks()

    End Sub


    ''' <summary>
    ''' Finds the template path to use and stores it back in RFSettings.ini, then fills
    ''' CurrentPresetsFileBox with the current path and the previous one. The path is found in this
    ''' order: the path stored in RFSettings.ini, then a shared network copy for the matching
    ''' domain, then the local RFTools folder. DoneInitializing is kept False until the box is
    ''' filled, so handlers that test it skip the changes made here.
    ''' </summary>
    Private Sub RunStartupTasks()

        DoneInitializing = False

        'Number 1: Make sure the RFTools folder, "files" subfolder and RFSettings.ini file 
        MyDocsPath = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        ' GetFolderPath returns the folder with no trailing backslash, so one is added before the
        ' folder name. The trailing backslash on RFToolsFilesPath lets later file names be added
        ' to it directly.
        RFToolsFilesPath = MyDocsPath & "\RFTools Files\"
        ' This does not fail when the folder already exists, so it is safe to run on every start.
        FileIO.FileSystem.CreateDirectory(RFToolsFilesPath)
        Dim IniPath As String = RFToolsFilesPath & "RFSettings.ini"
        ' Used to switch between real paths and the %UserProfile% token. A stored path then works
        ' for whichever Windows profile reads the ini.
        Dim UserProfilePath As String = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)

        'Number 2: Determine what the current template file path is to the Excel Workbook
        If IO.File.Exists(IniPath) Then
            'if there is an existing PresetTemplates Excelworkbook file path stored in RFSettings.ini, read it. Otherwise, use the path defined in the line above: 
            MyTemplatesFilePath = ReadValueFromIni("InsertViewsTemplatePath", IniPath)


            'expand the %UserProfile% placeholder
            If MyTemplatesFilePath.StartsWith("%UserProfile%") Then
                ' Example: "%UserProfile%\Documents\RFTools Files\InsertViewsTemplates.txt"
                ' becomes "C:\Users\<user>\Documents\RFTools Files\InsertViewsTemplates.txt".
                MyTemplatesFilePath = MyTemplatesFilePath.Replace("%UserProfile%", UserProfilePath)
            End If


            'if still nothing, we need to make sure the file path to MyPresetTemplates.xlsx is defined in the .ini file even if it is never used or changed by the users.
            'otherwise, it is possible to have ini files that don't contain a template path, which will definitely lead to problems
            If MyTemplatesFilePath = "" Then
                'check to see if the company standard excel file exists
                If Environment.UserDomainName.ToUpper = "CORP" Then
                    ' The two shared locations are tried in order, and the first one that exists
                    ' wins. If neither exists, the path is left unresolved for the check below.
                    If IO.File.Exists("\\corp.example\Shared\Common\Standards\RevitCommittee\Tools\AddIns\Resources\Common\InsertViewsTemplates - GARNETRA.txt") Then
                        MyTemplatesFilePath = "\\corp.example\Shared\Common\Standards\RevitCommittee\Tools\AddIns\Resources\Common\InsertViewsTemplates - GARNETRA.txt"

                    ElseIf IO.File.Exists("\\fileserver.example\Data\GARNETRA RESOURCE\STANDARDS\Revit\Tools\AddIns\Resources\Common\InsertViewsTemplates - GARNETRA.txt") Then
                        MyTemplatesFilePath = "\\fileserver.example\Data\GARNETRA RESOURCE\STANDARDS\Revit\Tools\AddIns\Resources\Common\InsertViewsTemplates - GARNETRA.txt"

                    End If
                    ' This catches both cases: no share copy was found, or the share was found but
                    ' the file is gone. Either way the path falls back to the per-user folder.
                    If IO.File.Exists(MyTemplatesFilePath) = False Then
                        'default to the old C drive location, which has probably already been made
                        MyTemplatesFilePath = RFToolsFilesPath & "InsertViewsTemplates.txt"
                    End If
                Else
                    'default to the old C drive location for all other domains
                    MyTemplatesFilePath = RFToolsFilesPath & "InsertViewsTemplates.txt"

                End If

                'need to write something to the ini file to avoid blanks
                'this covers the bases of a missing or blank excel file path to the templates excel file
                Dim TempIniString As String = MyTemplatesFilePath

                ' Reverse of the expansion above, so the ini holds the token and not this user's
                ' profile folder. StartsWith is case-sensitive here, so a path whose profile part
                ' differs in letter case is stored in full.
                If MyTemplatesFilePath.StartsWith(UserProfilePath) Then
                    TempIniString = MyTemplatesFilePath.Replace(UserProfilePath, "%UserProfile%")
                End If
                ' Once the value is stored, the next start reads a non-blank path and skips this
                ' whole fallback block.
                WriteorCreateValueAndIni(IniPath, "InsertViewsTemplatePath", TempIniString)

            End If


        Else 'if RFSettings.ini doesn't exist (because the file is missing or Revit was restarted, then write to it
            ' There is no settings file to read, so the fallback resolution is the same as the
            ' blank-value case above, and its result is written out.
            If Environment.UserDomainName.ToUpper = "CORP" Then
                If IO.File.Exists("\\corp.example\Shared\Common\Standards\RevitCommittee\Tools\AddIns\Resources\Common\InsertViewsTemplates - GARNETRA.txt") Then
                    MyTemplatesFilePath = "\\corp.example\Shared\Common\Standards\RevitCommittee\Tools\AddIns\Resources\Common\InsertViewsTemplates - GARNETRA.txt"

                ElseIf IO.File.Exists("\\fileserver.example\Data\GARNETRA RESOURCE\STANDARDS\Revit\Tools\AddIns\Resources\Common\InsertViewsTemplates - GARNETRA.txt") Then
                    MyTemplatesFilePath = "\\fileserver.example\Data\GARNETRA RESOURCE\STANDARDS\Revit\Tools\AddIns\Resources\Common\InsertViewsTemplates - GARNETRA.txt"

                End If

                If IO.File.Exists(MyTemplatesFilePath) = False Then
                    'default to the old C drive location, which has probably already been made
                    MyTemplatesFilePath = RFToolsFilesPath & "InsertViewsTemplates.txt"
                End If
            Else
                'default to the old C drive location for all other domains
                MyTemplatesFilePath = RFToolsFilesPath & "InsertViewsTemplates.txt"
            End If

            'need to write something to the ini file to avoid blanks
            'this covers the bases of a missing or blank excel file path to the templates excel file
            Dim TempIniString As String = MyTemplatesFilePath
            If MyTemplatesFilePath.StartsWith(UserProfilePath) Then
                TempIniString = MyTemplatesFilePath.Replace(UserProfilePath, "%UserProfile%")
            End If
            WriteorCreateValueAndIni(IniPath, "InsertViewsTemplatePath", TempIniString)


        End If

        'this makes sure that GARNETRA users do not accidentally download the file to their desktop and create a file path that will keep the setup from working (C:\Users\<user>\Desktop)
        If Environment.UserDomainName.ToUpper = "CORP" Then
            ' Maps an older host prefix to the shared standards folder. Only the value in memory
            ' changes; the ini keeps the old path. The whole path comes back lowercased, which
            ' does not matter for case-insensitive Windows paths.
            If MyTemplatesFilePath.ToLower.Contains("\\datahost.example\revit") Then
                MyTemplatesFilePath = MyTemplatesFilePath.ToLower.Replace("\\datahost.example\revit", "\\corp.example\shared\Common\Standards\RevitCommittee")
            End If

        End If

        'Number 4: maybe set the current template file path as the last used template file path, based on sub name.
        Dim MyPreviousTempletePath As String = ReadValueFromIni("InsertViewsTemplatePreviousPath", IniPath)

        'expand the %UserProfile% placeholder
        If MyPreviousTempletePath.StartsWith("%UserProfile%") Then
            ' The previous path is stored in the same token form as the current one, so it is
            ' expanded the same way.
            MyPreviousTempletePath = MyPreviousTempletePath.Replace("%UserProfile%", UserProfilePath)
        End If
        'Number 5: Clear the list of Presets in the Presets File drop down menu
        CurrentPresetsFileBox.Items.Clear()



        'Number 6: Create the list of Presets in the Presets File drop down menu, its most recent used value in settings and choose one
        CurrentPresetsFileBox.Items.Add(MyTemplatesFilePath)
        ' Nothing stops duplicates: if the previous path equals the current one, the drop-down
        ' shows the same entry twice.
        If MyPreviousTempletePath <> "" Then
            CurrentPresetsFileBox.Items.Add(MyPreviousTempletePath)
        End If

        'select the one from Settings (finally!)
        CurrentPresetsFileBox.Text = MyTemplatesFilePath

        ' From here on, handlers that test DoneInitializing react to user actions.
        DoneInitializing = True

    End Sub

    ''' <summary>
    ''' Tries to open the file for read/write with no sharing. Any IOException counts as locked, and
    ''' this includes FileNotFoundException, because it derives from IOException. So a missing file
    ''' also returns True. Other exceptions, such as access denied, are passed on to the caller. The
    ''' Finally block closes a stream that did open, so the check does not itself hold the file.
    ''' </summary>
    Protected Overridable Function IsFileLocked(ByVal file As FileInfo) As Boolean
        Dim fs As FileStream = Nothing
        Try
            fs = file.Open(FileMode.Open, FileAccess.ReadWrite, FileShare.None)
        Catch ex As IOException
            Return True
        Finally
            If fs IsNot Nothing Then
                fs.Close()
            End If
        End Try

        Return False
    End Function


    ''' <summary>
    ''' Late-bound COM references typed as Object. Option Strict Off allows member calls on them,
    ''' such as .Workbooks and .Close. ReleaseExcel frees them.
    ''' </summary>
    Private mExcelApplication As Object
    Private mExcelWorkbook As Object
    Private mExcelWorksheet As Object


    ''' <summary>
    ''' Binds the three Excel fields to strXlsFile. It reuses a running Excel that already holds the
    ''' file, or starts a new one, then reuses or opens the workbook and takes its first worksheet.
    ''' Failures are reported by message box and cleared through ReleaseExcel, not passed on as
    ''' exceptions. Callers must therefore check mExcelWorksheet for Nothing before using it.
    ''' ReleaseExcel should follow each successful call.
    ''' </summary>
    Public Sub InitializeExcel(strXlsFile As String, visible As Boolean, windowState As Integer, Optional openReadOnly As Boolean = False)
        ' On this early return the fields are untouched, so they keep whatever an earlier call
        ' left.
        If String.IsNullOrWhiteSpace(strXlsFile) OrElse Not System.IO.File.Exists(strXlsFile) Then
            MsgBox("Could not locate file: " & strXlsFile, vbApplicationModal, "Missing File")
            Return
        End If

        'The thing about running Excel from C#, Vb, Python and any other .net language is that it runs
        'in a single thread apartment.
        If Thread.CurrentThread.GetApartmentState() <> ApartmentState.STA Then
            ' Only a warning; setup goes on even when the thread is not STA.
            Dim strError As String = "Warning: Excel automation is being called from a multi-thread process which could cause instabilities in Revit."
            MsgBox(strError, vbApplicationModal, "Multi-Thread Warning")
        End If

        Try

            'Smart Excel binding:
            mExcelApplication = ExcelHelper.GetExcelApplicationForOpenWorkbook(strXlsFile)

            ' When no running Excel holds the workbook, a new instance is created from the
            ' registered ProgID.
            If mExcelApplication Is Nothing Then
                ' Made through its ProgId by CreateObject (Type.GetTypeFromProgID has no COM to ask under Mono).
                mExcelApplication = CreateObject("Excel.Application")
                If mExcelApplication Is Nothing Then
                    ' This HResult is the same one the COMException handler below checks, so an
                    ' unregistered Excel shows the "Excel Not Installed" message.
                    Throw New COMException("Excel is not installed or may need to use the Online Repair to correct the Windows Registry.", -2147221164)
                End If
                weOwnExcel = True
            End If

            'Revit has been known to pop dialog errors. Tell Excel not to display alerts.
            ExcelHelper.SafeSet(mExcelApplication, "DisplayAlerts", False)
            'Tell excel not to query the user to update links to other workbooks.
            ExcelHelper.SafeSet(mExcelApplication, "AskToUpdateLinks", False)
            'Tell excel not to ask to open files that appear to contain macros or unsafe content upon opening.
            ExcelHelper.SafeSet(mExcelApplication, "AutomationSecurity", 3)

            'Smart Excel binding:
            mExcelWorkbook = ExcelHelper.TryFindOpenWorkbook(mExcelApplication, strXlsFile)
            ' The open call goes through InvokeMember with positional arguments: file path,
            ' UpdateLinks and ReadOnly, in that order for Workbooks.Open.
            If mExcelWorkbook Is Nothing Then
                'get Workbooks collection as a late-bound object
                Dim wbs = mExcelApplication.Workbooks
                Try
                    mExcelWorkbook = wbs.GetType().InvokeMember(
                                    "Open",
                                    Reflection.BindingFlags.InvokeMethod,
                                    Nothing, wbs,
                                    New Object() {
                                    strXlsFile,       ' File path
                                    1,                ' UpdateLinks
                                    openReadOnly})    ' ReadOnly
                Finally
                    ' Inside Finally, so the Workbooks collection reference is released even when
                    ' Open throws.
                    ExcelHelper.FinalReleaseCom(wbs)
                End Try
            End If

            ' The AskToUpdateLinks and DisplayAlerts prevents Excel pop-up's!
            ExcelHelper.SafeSet(mExcelApplication, "Visible", visible)
            ' Screen updating stays off until ReleaseExcel turns it back on.
            ExcelHelper.SafeSet(mExcelApplication, "ScreenUpdating", False)
            ExcelHelper.SafeSet(mExcelApplication, "WindowState", windowState)

            ' Worksheets.Item is 1-based, so index 1 is the first sheet in tab order.
            Dim wss = ExcelHelper.InvokePropGet(mExcelWorkbook, "Worksheets", Nothing)
            Try
                ' If this fails, mExcelWorksheet stays Nothing and no message is shown.
                mExcelWorksheet = ExcelHelper.InvokePropGet(wss, "Item", New Object() {1})
            Catch ex As Exception
                Dim src As String = ""
            Finally
                ' The Worksheets collection is a separate COM object, so it is released once the
                ' sheet has been taken from it.
                ExcelHelper.FinalReleaseCom(wss)
            End Try

        Catch ex As COMException
            ' Each known HResult gets its own repair hint. Any other COM error falls back to the
            ' general message.
            Select Case ex.HResult
                Case -2147319779
                    MsgBox("Excel type library is not registered on this computer." & vbCrLf & "Try: Office Online Repair in windows control panel to correct the Windows Registry.", vbApplicationModal, "Excel Not Registered")
                Case -2147221164
                    MsgBox("Excel is not correctly installed or registered (class not registered)." & vbCrLf & "Try: Office Online Repair in windows control panel to correct the Windows Registry.", vbApplicationModal, "Excel Not Installed")
                Case -2147319765
                    MsgBox("Excel automation element not found (32 vs 64 bit version mismatch or corrupted registration)." & vbCrLf & "Try: Office Online Repair in windows control panel to correct the Windows Registry.", vbApplicationModal, "Excel Automation Error")
                Case Else
                    MsgBox("Unable to initialize Microsoft Excel." & vbCrLf & vbCrLf & "Error: " & ex.Message, vbApplicationModal, "Excel Not Communicating")
            End Select
            ' Clears whatever was bound before the failure, so no half-set Excel state is left in
            ' the fields.
            ReleaseExcel()
        Catch ex As Exception
            MsgBox("Unable to initialize Microsoft Excel." & vbCrLf & vbCrLf & "Error: " & ex.Message, vbApplicationModal, "Excel Not Communicating")
            ReleaseExcel()
        End Try

    End Sub


    ''' <summary>
    ''' Frees the COM references in order: worksheet, then workbook, then application, child before
    ''' parent. With the default closeWorkbook = False the workbook stays open in Excel and only the
    ''' reference is dropped. Excel is not quit here. Every field ends as Nothing, and weOwnExcel
    ''' ends as False.
    ''' </summary>
    Public Sub ReleaseExcel(Optional closeWorkbook As Boolean = False)
        Try
            If mExcelApplication IsNot Nothing Then
                ' Undoes the ScreenUpdating = False set in InitializeExcel before the application
                ' reference is dropped.
                ExcelHelper.SafeSet(mExcelApplication, "ScreenUpdating", True)
            End If

            If mExcelWorksheet IsNot Nothing Then
                ExcelHelper.FinalReleaseCom(mExcelWorksheet)
                mExcelWorksheet = Nothing
            End If

            If mExcelWorkbook IsNot Nothing Then
                Try
                    If closeWorkbook Then
                        ' Close with SaveChanges = False throws away edits made through
                        ' automation.
                        mExcelWorkbook.GetType().InvokeMember(
                            "Close",
                            Reflection.BindingFlags.InvokeMethod,
                            Nothing, mExcelWorkbook,
                            New Object() {
                            False})   ' Save Changes = no.
                    End If
                Finally
                    ExcelHelper.FinalReleaseCom(mExcelWorkbook)
                    mExcelWorkbook = Nothing
                End Try
            End If

            If mExcelApplication IsNot Nothing Then
                Try
                    If weOwnExcel Then
                        ' If we launched it, we don't quit, we release!
                    End If
                Finally
                    ExcelHelper.FinalReleaseCom(mExcelApplication)
                    mExcelApplication = Nothing
                    weOwnExcel = False
                End Try
            End If
        Finally
            ' Two rounds of collect and wait-for-finalizers, so COM wrappers freed in the first
            ' round are finalized and their references to the Excel process are released.
            GC.Collect()
            GC.WaitForPendingFinalizers()
            GC.Collect()
            GC.WaitForPendingFinalizers()

        End Try
    End Sub


    ''' <summary>
    ''' Closes the bound workbook without saving, then frees all references through ReleaseExcel.
    ''' Any exception, including from fields that are Nothing, ends the method quietly.
    ''' </summary>
    Private Sub CloseExcelWithoutSave()
        'this sub closes any currently existant Excel process and workbook without saving
        Try
            mExcelWorkbook.Close(False)
            ' Counted after the close, so Excel quits only when this was its last open workbook.
            ' Workbooks the user opened separately keep Excel running.
            If mExcelApplication.Workbooks.Count = 0 Then
                mExcelApplication.Quit()
            End If

        Catch ex As Exception
            Dim currenterror As String = ex.Message

        Finally
            ReleaseExcel()
        End Try

    End Sub

    ''' <summary>
    ''' Draws each tab header by hand. The selected tab gets a white fill with 14 px bold Arial; the
    ''' others get a WhiteSmoke fill with 12 px regular Arial. In both cases the text is black. The
    ''' check is an exact equality on e.State, so a state that combines Selected with other flags
    ''' takes the unselected branch.
    ''' </summary>
    Private Sub TabControl1_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles TabControl1.DrawItem
        ' Get the item from the collection.
        Dim g As Graphics = e.Graphics

        Dim brush As Brush
        Dim tp As TabPage = TabControl1.TabPages(e.Index)

        ' Text is centred in the tab's own rectangle from GetTabRect, while the fill uses
        ' e.Bounds.
        Dim br As Rectangle = TabControl1.GetTabRect(e.Index)

        Dim selectedTextFont As New Font("Arial", 14, FontStyle.Bold, GraphicsUnit.Pixel)

        If e.State = DrawItemState.Selected Then
            ' Draw a different background color, and don't paint a focus rectangle.
            brush = New SolidBrush(System.Drawing.Color.Black)
            g.FillRectangle(Brushes.White, e.Bounds)
            '  Use e.Bounds
        Else
            brush = New SolidBrush(System.Drawing.Color.Black)
            e.DrawBackground() 'Draw normal buttons normally;
            g.FillRectangle(Brushes.WhiteSmoke, e.Bounds)

            ' Replaces the bold font set above, so unselected tabs are drawn smaller and regular.
            selectedTextFont.Dispose()
            selectedTextFont = New Font("Arial", 12, FontStyle.Regular, GraphicsUnit.Pixel)
        End If

        Dim sf As New StringFormat
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center


        ' Draw the text.
        g.DrawString(tp.Text, selectedTextFont, brush, br, sf)
        sf.Dispose()
        brush.Dispose()
        selectedTextFont.Dispose()

    End Sub


    ''' <summary>
    ''' Puts a single selected cell straight into edit mode, so one click is enough to type. The
    ''' edit does not start when whole rows are selected, or while startup or a grid refresh is
    ''' running.
    ''' </summary>
    Private Sub UnplacedRoomsDataGrid_CellEnter(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles UnplacedRoomsDataGrid.CellEnter
        If Not DoneInitializing Then Exit Sub

        If UnplacedRoomsDataGrid.SelectedRows.Count = 0 And UnplacedRoomsDataGrid.SelectedCells.Count = 1 Then UnplacedRoomsDataGrid.BeginEdit(True)

    End Sub


    ''' <summary>
    ''' Clicking a row header commits any open cell edit before the row selection changes.
    ''' </summary>
    Private Sub UnplacedRoomsDataGrid_RowHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles UnplacedRoomsDataGrid.RowHeaderMouseClick
        UnplacedRoomsDataGrid.EndEdit()

    End Sub


    ''' <summary>
    ''' DoubleBuffered is a protected member of Control, so it is set through reflection with
    ''' NonPublic to cut flicker when the grid redraws.
    ''' </summary>
    Private Sub SetDataGridViewBuffer(ByVal MyDataGridView As System.Windows.Forms.DataGridView)
        ' Set Private instance to buffer if asked.
        Dim dgvType As Type = MyDataGridView.GetType()
        Dim pi As System.Reflection.PropertyInfo = dgvType.GetProperty("DoubleBuffered", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic)
        pi.SetValue(MyDataGridView, True, Nothing)
    End Sub

    ''' <summary>
    ''' Call before filling many grids. It suspends layout and turns off column auto-size, so widths
    ''' are not worked out again for every added row. Each call must be paired with
    ''' SetDataGridViewsBackToDynamic, because SuspendLayout calls stack.
    ''' </summary>
    Private Sub SetDataGridViewstoStaticTemprorarily()


        ManageViewsDataGridView.SuspendLayout()
        ManageViewsDataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        SetDataGridViewBuffer(ManageViewsDataGridView)

        ManageSheetsDataGridView.SuspendLayout()
        ManageSheetsDataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        SetDataGridViewBuffer(ManageSheetsDataGridView)

        LevelDataGrid.SuspendLayout()
        LevelDataGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        SetDataGridViewBuffer(LevelDataGrid)

        ViewsToCreateDataGrid.SuspendLayout()
        ViewsToCreateDataGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        SetDataGridViewBuffer(ViewsToCreateDataGrid)

        ViewsPerLevelDataGrid.SuspendLayout()
        ViewsPerLevelDataGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        SetDataGridViewBuffer(ViewsPerLevelDataGrid)

        ViewsPerProjectDataGrid.SuspendLayout()
        ViewsPerProjectDataGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        SetDataGridViewBuffer(ViewsPerProjectDataGrid)

        SheetsToCreateDataGrid.SuspendLayout()
        SheetsToCreateDataGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        SetDataGridViewBuffer(SheetsToCreateDataGrid)

        SheetsPerLevelDataGrid.SuspendLayout()
        SheetsPerLevelDataGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        SetDataGridViewBuffer(SheetsPerLevelDataGrid)

        SheetsPerProjectDataGrid.SuspendLayout()
        SheetsPerProjectDataGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        SetDataGridViewBuffer(SheetsPerProjectDataGrid)

        WorksetsDataGridView.SuspendLayout()
        WorksetsDataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        SetDataGridViewBuffer(WorksetsDataGridView)

        SelectParentViewsDataGridView.SuspendLayout()
        SelectParentViewsDataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        SetDataGridViewBuffer(SelectParentViewsDataGridView)

    End Sub

    ''' <summary>
    ''' Resumes layout and sets AllCells, which sizes each column once to fit the data already
    ''' loaded.
    ''' </summary>
    Private Sub SetDataGridViewsBackToDynamic()
        ManageViewsDataGridView.ResumeLayout()
        ManageViewsDataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells

        ManageSheetsDataGridView.ResumeLayout()
        ManageSheetsDataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells

        LevelDataGrid.ResumeLayout()
        LevelDataGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells

        ViewsToCreateDataGrid.ResumeLayout()
        ViewsToCreateDataGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells

        ViewsPerLevelDataGrid.ResumeLayout()
        ViewsPerLevelDataGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells

        ViewsPerProjectDataGrid.ResumeLayout()
        ViewsPerProjectDataGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells

        SheetsToCreateDataGrid.ResumeLayout()
        SheetsToCreateDataGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells

        SheetsPerLevelDataGrid.ResumeLayout()
        SheetsPerLevelDataGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells

        SheetsPerProjectDataGrid.ResumeLayout()
        SheetsPerProjectDataGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells

        WorksetsDataGridView.ResumeLayout()
        WorksetsDataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells

        SelectParentViewsDataGridView.ResumeLayout()
        SelectParentViewsDataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells

    End Sub

    Private Sub ProjectSetup_Load(sender As Object, e As EventArgs) Handles Me.Load

    End Sub

    ''' <summary>
    ''' Builds the list of recent preset workbooks from three ini slots and always includes the
    ''' default workbook. Slot 1 is replaced with the default and saved back when it is blank or its
    ''' file is missing. Slots 2 and 3 are listed whenever they are non-blank, even if their files
    ''' are gone. Example: slot 1 points at a deleted file, slot 2 is "D:\a.xlsx" and slot 3 is
    ''' blank. The result is {default, "D:\a.xlsx"}.
    ''' </summary>
    Public Function GetRecentTemplatesListFromIni() As List(Of String)
        ' These locals hide the fields of the same names, so this function works even before
        ' RunStartupTasks has set them.
        Dim MyDocsPath As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        Dim RFToolsFilesPath As String = MyDocsPath & "\RFTools Files\"
        FileIO.FileSystem.CreateDirectory(RFToolsFilesPath)

        Dim MyPresetTemplatesFilePath1 As String = ""
        Dim MyPresetTemplatesFilePath2 As String = ""
        Dim MyPresetTemplatesFilePath3 As String = ""

        Dim IniPath As String = RFToolsFilesPath & "RFSettings.ini"
        Dim PresetsXLFile As String

        ' Uses the same domain tests as the constructor to pick which default workbook name to
        ' use.
        If Environment.UserDomainName.ToUpper.Contains("GARNETRA") Or Environment.UserDomainName.ToUpper = "CORP" Then
            PresetsXLFile = RFToolsFilesPath + "View And Sheet Creator Data-GARNETRA.xlsx"
        Else
            PresetsXLFile = RFToolsFilesPath + "View And Sheet Creator Data.xlsx"
        End If

        Dim myFileListBeforeSort As New List(Of String)

        Try
            If IO.File.Exists(IniPath) Then
                MyPresetTemplatesFilePath1 = ReadValueFromIni("ProjectSetupTemplatePath1", IniPath)
                MyPresetTemplatesFilePath2 = ReadValueFromIni("ProjectSetupTemplatePath2", IniPath)
                MyPresetTemplatesFilePath3 = ReadValueFromIni("ProjectSetupTemplatePath3", IniPath)

            End If

            'now deal with the fact that one of these could be blank, missing or internally invalid
            If MyPresetTemplatesFilePath1 = "" Or IO.File.Exists(MyPresetTemplatesFilePath1) = False Then
                'User 1 might not be on this machine
                'maybe create, save value
                MyPresetTemplatesFilePath1 = PresetsXLFile
                WriteorCreateValueAndIni(IniPath, "ProjectSetupTemplatePath1", MyPresetTemplatesFilePath1)
            End If

            If MyPresetTemplatesFilePath1 <> "" Then
                myFileListBeforeSort.Add(MyPresetTemplatesFilePath1)
            End If
            If MyPresetTemplatesFilePath2 <> "" Then
                myFileListBeforeSort.Add(MyPresetTemplatesFilePath2)
            End If
            If MyPresetTemplatesFilePath3 <> "" Then
                myFileListBeforeSort.Add(MyPresetTemplatesFilePath3)
            End If

            ' Makes sure the default is in the list, appended last, when slot 1 was valid but
            ' pointed somewhere else.
            If Not myFileListBeforeSort.Contains(PresetsXLFile) Then
                'soemthing is wrong because the user 1 file path is not included.
                myFileListBeforeSort.Add(PresetsXLFile)

            End If

            ' Assigning to the function name sets the return value.
            GetRecentTemplatesListFromIni = myFileListBeforeSort

        Catch
            ' If reading or writing the ini fails, the paths gathered so far are kept, and the
            ' default is still added so the list is never empty.
            If Not myFileListBeforeSort.Contains(PresetsXLFile) Then
                'soemthing is wrong because the user 1 file path is not included.
                myFileListBeforeSort.Add(PresetsXLFile)

            End If

            GetRecentTemplatesListFromIni = myFileListBeforeSort

        End Try

    End Function

    ''' <summary>
    ''' Fills LinkedModelSheetsDataGridView with the number and name of every non-template sheet in
    ''' the linked model named in LinkedModelComboBox. The grid is cleared and rebuilt on every
    ''' call. Does nothing when no model is chosen.
    ''' </summary>
    Private Sub RefreshLinkedSheetsLists()
        If LinkedModelComboBox.Text = "" Then Exit Sub

        Dim LinkedModel As Document = GetDocumentFromDocumentName(LinkedModelComboBox.Text)
        Dim LinkedSheetCollection = ReturnElementCollectionFromCategory(BuiltInCategory.OST_Sheets, LinkedModel)

        'clear the current sheets from the LinkedModelSheetsDataGridView and add them back in. Note: it clears the grid entirely for simplicity's sake
        DoneInitializing = False
        LinkedModelSheetsDataGridView.Rows.Clear()
        DoneInitializing = True

        For Each a In LinkedSheetCollection
            ' The category collection may hold elements that are not sheets; TryCast returns
            ' Nothing for these and they are skipped.
            Dim myRevitSheet = TryCast(a, ViewSheet)
            If myRevitSheet Is Nothing Then
                Continue For
            End If

            Try
                ' A failure reading IsTemplate is ignored, and the sheet is then still added
                ' below.
                If myRevitSheet.IsTemplate Then
                    Continue For 'dont include templated views in the main list, they will show up when the Show Templated Views checkbox is checked
                End If
            Catch ex As Exception
                Dim errorstring As String = ""
            End Try

            Try

                Dim MySheetNumber As String = myRevitSheet.SheetNumber
                Dim MySheetName1 As String = myRevitSheet.Name

                ' Any sheet whose number or name cannot be read is left out, and the loop moves
                ' on.
                LinkedModelSheetsDataGridView.Rows.Add(MySheetNumber, MySheetName1)

            Catch ex As Exception
                Dim errorstring As String = ""
            End Try

        Next

        'sort by number
        LinkedModelSheetsDataGridView.Sort(LinkedModelSheetsDataGridView.Columns(0), System.ComponentModel.ListSortDirection.Ascending)

        LinkedModelSheetsDataGridView.Refresh()

    End Sub

End Class
