Imports System.IO
Imports System.Reflection
Imports System.ComponentModel
Imports System.Threading
Imports System.Threading.Tasks
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop
Imports Autodesk.Revit
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.ApplicationServices.Application
Imports Autodesk.Revit.ApplicationServices.ControlledApplication
Imports Autodesk.Revit.DB.Events
Imports Autodesk.Revit.Exceptions
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.DB.Architecture
Imports System.Windows
Imports System.Windows.Forms
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports System.Collections.Generic


Partial Public Class DraftXL
    Inherits System.Windows.Forms.Form

#Region "Local Methods"
    Private Function GetDraftXLFilePath() As String
        ' here we store these and push the info into a hidden parameter in the Revit project
        Dim DraftXLFilePath As String
        ' Stays empty unless the document is workshared and has a central model, and an empty
        ' value makes the local file path be used below.
        Dim RevitModelPath As String = ""

        Dim lastSlashLocation As Integer

        Dim ThisFileName As String
        Dim MainFilePath, ReferenceFilePath As String
        Dim ProjectFileName As String

        Dim MyProjectFilesPath As String

        ' If the worksharing information cannot be read, the method gives up and returns an empty
        ' string instead of a file path.
        Try
            If MyDoc.IsWorkshared Then
                Dim MyCentralModelPath = MyDoc.GetWorksharingCentralModelPath
                If MyCentralModelPath IsNot Nothing Then
                    RevitModelPath = ModelPathUtils.ConvertModelPathToUserVisiblePath(MyCentralModelPath)
                End If
            End If
        Catch ex As Exception
            MsgBox("Unable to access current document.  Please close the tool and try again." & vbNewLine & vbNewLine & "Error thrown: " & ex.Message, MsgBoxStyle.ApplicationModal, "Revit Document Not Accessible")
            Return ""
        End Try

        ThisFileName = MyDoc.PathName

        'If this is a workshared project, we want to put the central file path in the project info.

        If RevitModelPath <> Nothing Then
            MainFilePath = RevitModelPath
        Else
            MainFilePath = ThisFileName
        End If
        ' Preferring the central path means every user of a workshared project resolves the same
        ' folder and name rather than their own local copy. The loop keeps the position of the
        ' last back or forward slash; for C:\Jobs\Tower.rvt it ends at 8.
        For lastslash = 1 To Len(MainFilePath)
            If Mid(MainFilePath, lastslash, 1) = "\" Or Mid(MainFilePath, lastslash, 1) = "/" Then
                lastSlashLocation = lastslash
            End If
        Next lastslash

        ' With no slash at all, for example an empty path, both the folder and the project name
        ' stay empty.
        ReferenceFilePath = ""
        ProjectFileName = ""

        If lastSlashLocation > 0 Then
            ' Continuing the example, the folder becomes C:\Jobs\ (trailing slash kept) and the
            ' name Tower.rvt, and dropping the last four characters leaves Tower; a four-character
            ' extension is assumed.
            ReferenceFilePath = Mid(MainFilePath, 1, lastSlashLocation)
            ProjectFileName = Mid(MainFilePath, lastSlashLocation + 1, Len(MainFilePath))

            'strip off .rvt from filename
            ProjectFileName = Strings.Left(ProjectFileName, Len(ProjectFileName) - 4)
        End If

        Try

            ' The schema is rebuilt on every call with a fixed GUID, name, field and access levels
            ' that must stay identical to those in GetAndStoreUserSelectedProjectFilesPath, so
            ' both methods read and write the same stored field; anyone may read it, but writing
            ' is limited to the vendor id.
            Dim SchemaBuilder1 As New SchemaBuilder(New Guid("DF0080CB-DA99-40DC-9415-E53F280AA1FD"))
            SchemaBuilder1.SetReadAccessLevel(AccessLevel.Public)
            SchemaBuilder1.SetWriteAccessLevel(AccessLevel.Vendor)
            SchemaBuilder1.SetVendorId("RUSH")
            Dim FieldBuilder1 As FieldBuilder = SchemaBuilder1.AddSimpleField("RFSharedFilesPath", GetType(String))
            SchemaBuilder1.SetSchemaName("RFProjects")
            Dim CustomSchema As Schema = SchemaBuilder1.Finish()
            Dim Entity1 As Entity = New Entity(CustomSchema)

            Dim field As Field = CustomSchema.GetField("RFSharedFilesPath")

            ' Stops before any path is worked out when the document has no project information.
            If MyDoc.ProjectInformation Is Nothing Then
                MsgBox("No open project model found.  Please close this tool and open from a project.", MsgBoxStyle.ApplicationModal, "Project Model Not Found")
                Exit Function
            End If

            ' Now let's try to read the value from the project information. 
            Dim pi_ent As Entity = MyDoc.ProjectInformation.GetEntity(CustomSchema)

            ' Both checks are needed because an element that never stored this schema gives back
            ' an entity that has no schema.
            If pi_ent IsNot Nothing Then
                If pi_ent.Schema IsNot Nothing Then
                    ' Try to get value of a field in a try block in case anything goes wrong...
                    Try
                        If field IsNot Nothing Then
                            MyProjectFilesPath = pi_ent.Get(Of String)(field)
                            'Now, if this value already stored something, we use it. Otherwise, we use the logic of finding it through the main path to the model.
                            If MyProjectFilesPath IsNot Nothing Then
                                ' A stored value such as %UserProfile%\Settings becomes the same
                                ' folder under whichever user is running the tool.
                                If MyProjectFilesPath.StartsWith("%UserProfile%") Then
                                    Dim strUserPath As String
                                    strUserPath = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)
                                    MyProjectFilesPath = MyProjectFilesPath.Replace("%UserProfile%", strUserPath)
                                End If
                                ' The stored folder replaces the one derived from the model path.
                                ' A backslash is added because the file name is appended directly
                                ' to this value later.
                                ReferenceFilePath = MyProjectFilesPath
                                'Add a trailing slash if not there
                                If Strings.Right(ReferenceFilePath, 1) <> "\" Then
                                    ReferenceFilePath = ReferenceFilePath & "\"
                                End If
                            End If

                        End If
                    Catch ex As Exception
                    End Try

                End If
            End If

        Catch ex As Exception
        End Try

        If MyProjectFilesPath Is Nothing Then MyProjectFilesPath = ""

        ' The user is asked only when nothing was stored and the model's folder does not exist; a
        ' reachable model folder is used as is and nothing is stored for it.
        If MyProjectFilesPath = "" Then
            If (Directory.Exists(ReferenceFilePath) = False) Then
                MsgBox("This tool cannot access the project central folder path.  Use the following dialog to select an alternate folder for storing project settings for all users on this project.", MsgBoxStyle.ApplicationModal, "Central Folder Not Accessible")
                ' The user's choice is saved to the project information inside that call, so later
                ' runs read it above. An empty result means the user cancelled both dialogs.
                MyProjectFilesPath = GetAndStoreUserSelectedProjectFilesPath(MyDoc)
                If MyProjectFilesPath <> "" Then
                    If MyProjectFilesPath.StartsWith("%UserProfile%") Then
                        Dim strUserPath As String
                        strUserPath = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)
                        MyProjectFilesPath = MyProjectFilesPath.Replace("%UserProfile%", strUserPath)
                    End If
                    ReferenceFilePath = MyProjectFilesPath
                    'Add a trailing slash if not there
                    If Strings.Right(ReferenceFilePath, 1) <> "\" Then
                        ReferenceFilePath = ReferenceFilePath & "\"
                    End If
                Else
                    ' Last fallback: a per-user folder under My Documents, so the list is not
                    ' shared with other users of the project.
                    Dim RFtoolsPath As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)

                    'See if there is a folder in My Documents for the RFTools files.  If not, create one...

                    Dim NewDirectoryPath As String = RFtoolsPath & "\RFTools Files\"

                    If (Directory.Exists(NewDirectoryPath) = False) Then
                        'need to create a new subfolder
                        Try
                            ' A failure here is only reported; the path is still used, and
                            ' creation is tried again further down.
                            FileIO.FileSystem.CreateDirectory(NewDirectoryPath)
                        Catch ex As Exception
                            MsgBox("Unable to create folder: " & NewDirectoryPath)
                        End Try

                    End If
                    'We are just going to the RFtools directory as is...
                    ReferenceFilePath = NewDirectoryPath

                End If

            End If
        End If

        'Need to swap here for UGLY PATH

        If Environment.UserDomainName.ToUpper = "TT" Then
            'need to swap to Ugly Path
            If ReferenceFilePath.ToLower.Contains("data1") Then
                ' For one domain, paths containing data1 (compared in lower case) are converted by
                ' FileRoutines before the existence check and before the file name is built.
                ReferenceFilePath = FileRoutines.ConvertNetworkProjectPathToGarnetraDFSPath(ReferenceFilePath)
            End If
        End If

        ' Whatever folder was chosen is created if missing. A failure is only reported, and the
        ' path is returned anyway, so later reads and writes of the list file may fail there.
        If (Directory.Exists(ReferenceFilePath) = False) Then
            'need to create a new subfolder
            Try
                FileIO.FileSystem.CreateDirectory(ReferenceFilePath)
            Catch ex As Exception
                MsgBox("Unable to create folder: " & ReferenceFilePath)
            End Try
        End If

        ' For example, folder C:\Jobs\ and project Tower give
        ' C:\Jobs\DraftXLProjectFiles_Tower.txt.
        DraftXLFilePath = ReferenceFilePath & "DraftXLProjectFiles_" & ProjectFileName & ".txt"

        ProjectPathLabel.Text = "Project Converted Files History Saved To: " & DraftXLFilePath

        Return DraftXLFilePath

    End Function

    ''' <summary>
    ''' Asks for a shared settings folder, first with a folder browser and then, if that is
    ''' cancelled, with a file dialog used as a folder picker. The choice is written into the
    ''' project information and returned. An empty string means both dialogs were cancelled. The
    ''' returned value may carry the %UserProfile% marker, which the caller expands.
    ''' </summary>
    Private Function GetAndStoreUserSelectedProjectFilesPath(MyDoc As Autodesk.Revit.DB.Document) As String

        Dim ReferenceFilePath = ""

        Dim MyfolderBrowser As New FolderBrowserDialog()
        MyfolderBrowser.Description = "Press Cancel to use the alternate browser."
        Dim Result As DialogResult = MyfolderBrowser.ShowDialog()

        If Result = DialogResult.OK Then
            ReferenceFilePath = MyfolderBrowser.SelectedPath

            ' Extensible storage can only be written inside an open transaction. The commit runs
            ' even when storing failed, after the message is shown.
            Dim trans As Transaction = New Transaction(MyDoc, "StoreProjectPath")
            trans.Start()

            Try

                Dim SchemaBuilder1 As New SchemaBuilder(New Guid("DF0080CB-DA99-40DC-9415-E53F280AA1FD"))
                SchemaBuilder1.SetReadAccessLevel(AccessLevel.Public)
                SchemaBuilder1.SetWriteAccessLevel(AccessLevel.Vendor)
                SchemaBuilder1.SetVendorId("RUSH")
                Dim FieldBuilder1 As FieldBuilder = SchemaBuilder1.AddSimpleField("RFSharedFilesPath", GetType(String))
                SchemaBuilder1.SetSchemaName("RFProjects")
                Dim CustomSchema As Schema = SchemaBuilder1.Finish()
                Dim Entity1 As Entity = New Entity(CustomSchema)

                Dim field As Field = CustomSchema.GetField("RFSharedFilesPath")

                'Use a UserProfile marker in case the user name is different.
                Dim strUserProfile As String = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)
                ' The profile prefix is swapped for the marker so that each reader resolves the
                ' folder under their own profile. For example, <profile>\Settings is stored as
                ' %UserProfile%\Settings.
                If ReferenceFilePath.StartsWith(strUserProfile) Then
                    'we want to replace with a UserProfile placeholder
                    ReferenceFilePath = ReferenceFilePath.Replace(strUserProfile, "%UserProfile%")
                End If

                Entity1.[Set](Of String)(field, ReferenceFilePath)
                ' Setting the entity replaces any entity of this schema that the project
                ' information already held, so only the latest choice is kept.
                MyDoc.ProjectInformation.SetEntity(Entity1)

            Catch ex As Exception
                MsgBox("Unable to store path information.  If this is the first time running the tools, try restarting Revit to correct the issue.  If you continue to receive this message, contact support.", MsgBoxStyle.ApplicationModal, "Unable To Store")
            End Try

            trans.Commit()

        Else

            'fallback to file browser as we cannot find the Source. 
            ' get a file path by browsing to it
            Dim browser As OpenFileDialog = New OpenFileDialog()
            browser.CheckPathExists = True
            browser.ShowReadOnly = False
            browser.ReadOnlyChecked = True
            browser.CheckFileExists = False
            browser.ValidateNames = False
            ' The placeholder name, with file-existence and name validation turned off, lets the
            ' user press Open while inside a folder without choosing a file.
            browser.FileName = "[CURRENT FOLDER]"
            browser.Filter = "Folders Only|Folders"
            browser.Title = "Set common folder path for storing project settings.  Choose one folder for all project users."

            Dim Result2 As DialogResult = browser.ShowDialog()

            If Result2 = DialogResult.OK Then
                Dim SelectedFilePath As String = browser.FileName
                Dim Selection As FileInfo = New FileInfo(SelectedFilePath)
                ' Only the folder part of the returned name is kept. For example,
                ' ...\Settings\[CURRENT FOLDER] gives ...\Settings.
                Dim ParentDir = Selection.Directory
                ReferenceFilePath = ParentDir.FullName

                'lets save this into the Project Information to save time on subsequent loads. 

                Dim trans As Transaction = New Transaction(MyDoc, "StoreProjectPath")
                ' Same transaction and storage steps as the folder-browser branch, so both
                ' branches leave the same stored value.
                trans.Start()

                Try

                    Dim SchemaBuilder1 As New SchemaBuilder(New Guid("DF0080CB-DA99-40DC-9415-E53F280AA1FD"))
                    SchemaBuilder1.SetReadAccessLevel(AccessLevel.Public)
                    SchemaBuilder1.SetWriteAccessLevel(AccessLevel.Vendor)
                    SchemaBuilder1.SetVendorId("RUSH")
                    Dim FieldBuilder1 As FieldBuilder = SchemaBuilder1.AddSimpleField("RFSharedFilesPath", GetType(String))
                    SchemaBuilder1.SetSchemaName("RFProjects")
                    Dim CustomSchema As Schema = SchemaBuilder1.Finish()
                    Dim Entity1 As Entity = New Entity(CustomSchema)

                    Dim field As Field = CustomSchema.GetField("RFSharedFilesPath")

                    'Use a UserProfile marker in case the user name is different.
                    Dim strUserProfile As String = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)
                    If ReferenceFilePath.StartsWith(strUserProfile) Then
                        'we want to replace with a UserProfile placeholder
                        ReferenceFilePath = ReferenceFilePath.Replace(strUserProfile, "%UserProfile%")
                    End If

                    Entity1.[Set](Of String)(field, ReferenceFilePath)
                    MyDoc.ProjectInformation.SetEntity(Entity1)

                Catch ex As Exception
                    MsgBox("Unable to store path information.  If this is the first time running the tools, try restarting Revit to correct the issue.  If you continue to receive this message, contact support.", MsgBoxStyle.ApplicationModal, "Unable To Store")
                End Try

                trans.Commit()

            End If

        End If
        Return ReferenceFilePath
    End Function
    ''' <summary>
    ''' Builds the same list file name as GetDraftXLFilePath, still named after the central model
    ''' when one exists, but always in the per-user My Documents folder; it never reads stored
    ''' settings and never asks the user.
    ''' </summary>
    Private Function GetLocalDraftXLFilePath() As String
        Dim DraftXLFilePath As String
        Dim RevitModelPath As String
        Dim CurrentFilePath As String

        Dim lastSlashLocation As Integer

        Dim MainFilePath, ReferenceFilePath As String
        Dim ProjectFileName As String

        Dim SharedProjectFilePath As String

        If MyDoc.IsWorkshared Then
            Dim MyCentralModelPath = MyDoc.GetWorksharingCentralModelPath
            If MyCentralModelPath IsNot Nothing Then
                RevitModelPath = ModelPathUtils.ConvertModelPathToUserVisiblePath(MyCentralModelPath)
            End If
        End If


        CurrentFilePath = MyDoc.PathName

        'If this is a workshared project, we want to put the central file path in the project info.

        If RevitModelPath <> Nothing Then
            MainFilePath = RevitModelPath
        Else
            MainFilePath = CurrentFilePath
        End If
        ' Same last-slash scan and .rvt stripping as in GetDraftXLFilePath, so both methods
        ' produce the same project name.
        For lastslash = 1 To Len(MainFilePath)
            If Mid(MainFilePath, lastslash, 1) = "\" Or Mid(MainFilePath, lastslash, 1) = "/" Then
                lastSlashLocation = lastslash
            End If
        Next lastslash

        ReferenceFilePath = ""
        ProjectFileName = ""

        If lastSlashLocation > 0 Then
            ReferenceFilePath = Mid(MainFilePath, 1, lastSlashLocation)
            ProjectFileName = Mid(MainFilePath, lastSlashLocation + 1, Len(MainFilePath))

            'strip off .rvt from filename
            ProjectFileName = Strings.Left(ProjectFileName, Len(ProjectFileName) - 4)
        End If

        Dim RFtoolsPath As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)

        'See if there is a folder in My Documents for the RFTools files.  If not, create one...

        Dim MyDirectoryPath As String = RFtoolsPath & "\RFTools Files\"

        ' Creating a folder that already exists does nothing. Unlike the shared path method, a
        ' failure here is not caught and reaches the caller.
        FileIO.FileSystem.CreateDirectory(MyDirectoryPath)

        'We are just going to the RFtools directory as is...

        SharedProjectFilePath = MyDirectoryPath

        ' For project Tower this gives <My Documents>\RFTools Files\DraftXLProjectFiles_Tower.txt.
        DraftXLFilePath = SharedProjectFilePath & "DraftXLProjectFiles_" & ProjectFileName & ".txt"

        Return DraftXLFilePath

    End Function

    ''' <summary>
    ''' Reads the entries from the given list file through GetDraftXLProjectFilesFromTxt. When that
    ''' returns Nothing, the grid keeps its current rows, but the Discard and Apply button
    ''' highlights are still cleared.
    ''' </summary>
    Private Sub RefreshDataGridWithProjectFiles(DraftXLFilePath As String)
        'Take the DraftXL text project file path, and look for the RevitFileNames in this file.
        Dim MyDraftXLProjectFileList = GetDraftXLProjectFilesFromTxt(DraftXLFilePath)
        If MyDraftXLProjectFileList IsNot Nothing Then
            FillDataGridWithProjectFiles(MyDraftXLProjectFileList)
        End If
        DiscardButton.BackColor = System.Drawing.Color.Empty
        ApplyChangesButton.BackColor = System.Drawing.Color.Empty
    End Sub

    Private Sub FillDataGridWithProjectFiles(MyDraftXLProjectFileList As List(Of DraftXL.DraftXLProjectFile))
        ' The grid is rebuilt from scratch, so the rows always mirror the list passed in.
        DataGridView1.Rows.Clear()

        For Each iFile In MyDraftXLProjectFileList
            Dim CompareStr As String = ""


            Dim MyStrSourceFile As String = iFile.Source
            ' The marker is expanded only for the existence and date checks; the Source column
            ' still shows the stored form with the marker.
            If iFile.Source.StartsWith("%UserProfile%") Then
                Dim strUserPath As String

                strUserPath = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)

                MyStrSourceFile = iFile.Source.Replace("%UserProfile%", strUserPath)
            End If

            If Not File.Exists(MyStrSourceFile) Then
                CompareStr = "File Not Found"
            Else
                Try


                    Dim fInfo As New FileInfo(MyStrSourceFile)
                    'Get Last WriteTime 
                    Dim systemdate As Date = fInfo.LastWriteTime

                    ' The stored stamp is split on underscores into six numeric parts. Fewer
                    ' parts, or parts that do not form a valid date, throw and leave the status as
                    ' Unknown.
                    Dim FilePart1 As String() = iFile.DateUpdated.Split("_")
                    Dim YearPart As String = FilePart1(0)
                    Dim MonthPart As String = FilePart1(1)
                    Dim DayPart As String = FilePart1(2)

                    Dim HourPart As String = FilePart1(3)
                    Dim MinutePart As String = FilePart1(4)
                    Dim SecondPart As String = FilePart1(5)
                    Dim filedate As Date = New Date(YearPart, MonthPart, DayPart, HourPart, MinutePart, SecondPart)

                    ' DateDiff returns filedate minus systemdate in seconds. It is negative when
                    ' the source was written after the stamp, so the row reads Not Current; an
                    ' equal or later stamp reads Current.
                    If DateDiff("s", systemdate, filedate) < 0 Then
                        CompareStr = "Not Current"
                    Else
                        CompareStr = "Current"
                    End If

                Catch ex As Exception
                    CompareStr = "Unknown"
                End Try

            End If

            ' The status goes in the first cell, and the rest follow the grid's column order, so
            ' adding a field means changing this call and the grid columns together.
            DataGridView1.Rows.Add(CompareStr, iFile.Source, iFile.Range, iFile.RevitView, iFile.CADFile, iFile.DateUpdated,
                                   iFile.FontBaseSize, iFile.FontNumerator, iFile.FontDenominator, iFile.FontUnits,
                                   iFile.CellWidthScale, iFile.CellHeightScale, iFile.TextboxWidthScale, iFile.ViewFactorScale,
                                   iFile.LineStyleThin, iFile.LineStyleMedium, iFile.LineStyleThick, iFile.UseShading, iFile.UseColors)
        Next

        ' Only Current is shown green; Not Current, File Not Found and Unknown are all shown red.
        For MyRow = 0 To DataGridView1.Rows.Count - 1
            If DataGridView1.Rows(MyRow).Cells(0).Value = "Current" Then
                DataGridView1.Rows(MyRow).Cells(0).Style.ForeColor = System.Drawing.Color.Green
            Else
                DataGridView1.Rows(MyRow).Cells(0).Style.ForeColor = System.Drawing.Color.Red
            End If
        Next

    End Sub
    ''' <summary>
    ''' Opens the source workbook, finds the named range, and converts its rows into drawing
    ''' commands. An empty list comes back when the range name is blank or the source file is
    ''' missing.
    ''' </summary>
    Private Function GetDrawingCommandsFromExcelNamedRange(CurrentDraftXLProjectFile As DraftXLProjectFile) As List(Of DrawingCommand)
        'Open the Excel file and store the objects
        'Here we just pass the named range into a reader.

        Dim MyListOfDrawingCommands As New List(Of DrawingCommand)

        If CurrentDraftXLProjectFile.Range <> "" Then

            Dim NamedRange As String = CurrentDraftXLProjectFile.Range
            If NamedRange <> "" Then

                Dim strSourcePath As String = CurrentDraftXLProjectFile.Source

                If CurrentDraftXLProjectFile.Source.StartsWith("%UserProfile%") Then
                    Dim strUserPath As String

                    strUserPath = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)

                    strSourcePath = CurrentDraftXLProjectFile.Source.Replace("%UserProfile%", strUserPath)
                End If


                If File.Exists(strSourcePath) Then
                    Dim ExcelFile As String = strSourcePath


                    ' InitializeExcel is relied on to set mExcelApplication and mExcelWorkbook,
                    ' which are used below. Read-only opening follows the checkbox.
                    InitializeExcel(ExcelFile, True, xlMinimized, CheckBoxOpenReadOnly.Checked)

                    Dim SheetNum As Integer


                    'Get the range from the sheets


                    Dim RangeObject As Excel.Range = Nothing

                    ' Workbook names are indexed from 1. The first name that matches and whose
                    ' reference resolves wins; a match that throws, such as a broken reference, is
                    ' skipped and the search goes on.
                    For j As Integer = 1 To mExcelWorkbook.Names.Count

                        If mExcelWorkbook.Names(j).Name = NamedRange Then

                            Try
                                ' The sheet is found from the name's own range, and its RefersTo
                                ' text (for example =Sheet1!$A$1:$F$40) is then resolved again as
                                ' a range on that sheet.
                                SheetNum = mExcelWorkbook.Names(j).RefersToRange.Worksheet.index

                                Dim NamedRangeStr As String = mExcelWorkbook.Names(j).RefersTo.ToString
                                Dim MySheetName As String = mExcelWorkbook.Worksheets(SheetNum).Name

                                RangeObject = mExcelWorkbook.Worksheets(SheetNum).Range(NamedRangeStr)
                            Catch ex As Exception
                                Continue For
                            End Try

                            Exit For

                        End If


                    Next

                    ' Reached when no name matched, or every matching name failed to resolve.
                    If RangeObject Is Nothing Then
                        MsgBox("Error reading range " & NamedRange & vbNewLine & vbNewLine &
                               "Choose a different named range, or use the Name Manager in Excel to correct the Named Range settings.", MsgBoxStyle.ApplicationModal, "DraftXL Error")
                        Exit Function
                    End If

                    Dim UseMultipleThreads As Boolean = CheckBoxUseMultipleThreads.Checked

                    ' Progress is reset and scaled to the range's row count, so the updates
                    ' written to ProgCurrent during the build map directly onto the bar.
                    ProgCurrent = 0


                    ProgressBar1.Maximum = RangeObject.Rows.Count
                    ProgressLabel.Text = "Creating drawing commands from Excel file..." & mExcelWorkbook.Name

                    ' GlobalXLImportOptions must be filled from this entry before either the
                    ' single-threaded or the threaded build reads it.
                    SetGlobalXLImportOptionsFromDXLFile(CurrentDraftXLProjectFile)

                    If Not UseMultipleThreads Then

                        MyListOfDrawingCommands = GetDrawingCommandsFromExcelRange(RangeObject, False, GlobalXLImportOptions)

                    Else

                        ' The threaded build shares state through fields: the result list is
                        ' emptied and GlobalExcelRange and CompletedAllThreads are set before the
                        ' worker starts, since the loop below waits for CompletedAllThreads or
                        ' HasCancelled to be set elsewhere.
                        GlobalListOfDrawingCommands.Clear()

                        GlobalExcelRange = RangeObject
                        CompletedAllThreads = False

                        ReadRangeDataBackgroundWorker = New BackgroundWorker()
                        ReadRangeDataBackgroundWorker.RunWorkerAsync()

                        ' Polls on the UI thread every 100 ms. ProgCurrent is read under
                        ' _lockObject, and DoEvents keeps the form responsive so clicks such as
                        ' cancel can be processed.
                        Do
                            If HasCancelled Then
                                Exit Do
                            Else
                                If CompletedAllThreads Then Exit Do

                                SyncLock _lockObject
                                    ProgressBar1.Value = ProgCurrent
                                End SyncLock
                                ProgressBar1.Refresh()
                                Windows.Forms.Application.DoEvents()
                                System.Threading.Thread.Sleep(100)
                            End If
                        Loop

                        ' Reading each task's Result waits for that task to finish, so this still
                        ' waits for running tasks after a cancel. Tasks that return Nothing are
                        ' skipped.
                        For Each MyTask As Task(Of List(Of DrawingCommand)) In MyTasks
                            If MyTask.Result IsNot Nothing Then
                                For Each MyDC As DrawingCommand In MyTask.Result
                                    GlobalListOfDrawingCommands.Add(MyDC)
                                Next
                            End If
                        Next

                        ' The returned list is the shared GlobalListOfDrawingCommands itself, so
                        ' the next threaded call's Clear also empties what this call returned.
                        MyListOfDrawingCommands = GlobalListOfDrawingCommands
                    End If

                    ' Screen updating is turned back on and every workbook window is made visible
                    ' once reading is done.
                    mExcelApplication.ScreenUpdating = True

                    Dim MyWindow As Microsoft.Office.Interop.Excel.Window = Nothing
                    For Each MyWindow In mExcelWorkbook.Windows
                        MyWindow.Visible = True
                    Next

                    Try


                        ' Releases the COM references held here; any error during release is
                        ' ignored.
                        Marshal.ReleaseComObject(MyWindow)
                        Marshal.ReleaseComObject(RangeObject)

                    Catch
                    End Try


                End If


            End If
        Else
            ' Shown when the entry has no range name, and the empty list is returned.
            MsgBox("Please select a named range to export.")
        End If

        Return MyListOfDrawingCommands
    End Function

    ''' <summary>
    ''' Reads the cells of an Excel range (late bound) into drawing commands, in inches from the sheet's top-left
    ''' corner with Y negative downwards: an MText for each cell text (over its merged block), a Line for each
    ''' bordered edge (Input7: 1 thin, 2 medium, 3 thick, 4 double) and a Rectangle for each filled cell. Points
    ''' are scaled so that the base font size becomes the set text height, times the view scale and cell factors.
    ''' Options left empty (the threaded calls) are the form's global ones.
    ''' </summary>
    Private Function GetDrawingCommandsFromExcelRange(ByVal XLRange As Object, ByVal IsMultiThread As Boolean, ByVal CurrentXLImportOptions As XLImportOptions) As List(Of DrawingCommand)
        Dim Opt As XLImportOptions = If(CurrentXLImportOptions.FontSize Is Nothing, GlobalXLImportOptions, CurrentXLImportOptions)
        Dim TextHeight As Double = If(Opt.InchesVsMm = "mm", CDbl(Opt.FontSizeNumerator), CDbl(Opt.FontSizeNumerator) / CDbl(Opt.FontDenominator))
        Dim PerPoint As Double = If(Opt.InchesVsMm = "mm", TextHeight / 25.4, TextHeight) / CDbl(Opt.FontSize) * CDbl(Opt.ViewScaleFactor)
        Dim Kx As Double = PerPoint * CDbl(Opt.CellWidthScale), Ky As Double = PerPoint * CDbl(Opt.CellHeight)
        Dim N = Function(Value As Double) CStr(Math.Round(Value, 6))
        Dim Commands As New List(Of DrawingCommand)
        For R As Integer = 1 To XLRange.Rows.Count
            For C As Integer = 1 To XLRange.Columns.Count
                Dim Cell As Object = XLRange.Cells(R, C)
                Dim L As Double = Cell.Left * Kx, Rt As Double = (Cell.Left + Cell.Width) * Kx
                Dim T As Double = -Cell.Top * Ky, B As Double = -(Cell.Top + Cell.Height) * Ky
                Dim Edges As Double(,) = {{8, L, T, Rt, T}, {9, L, B, Rt, B}, {7, L, T, L, B}, {10, Rt, T, Rt, B}}
                For E As Integer = 0 To 3
                    Dim Edge As Object = Cell.Borders(CInt(Edges(E, 0)))
                    Dim Kind As Integer = If(Edge.LineStyle = -4142, 0, If(Edge.LineStyle = -4119, 4, If(Edge.Weight = -4138, 2, If(Edge.Weight = 4, 3, 1))))
                    If Kind > 0 Then Commands.Add(New DrawingCommand With {.TypeName = "Line", .Input1 = N(Edges(E, 1)), .Input2 = N(Edges(E, 2)), .Input3 = N(Edges(E, 3)), .Input4 = N(Edges(E, 4)), .Input5 = CStr(Edge.Color), .Input6 = "0", .Input7 = CStr(Kind)})
                Next
                If Cell.Interior.Pattern <> -4142 Then
                    Commands.Add(New DrawingCommand With {.TypeName = "Rectangle", .Input1 = N(L), .Input2 = N(T), .Input3 = N(T - B), .Input4 = N(Rt - L), .Input5 = CStr(Cell.Interior.Color), .Input6 = "", .Input7 = "0", .Input8 = "0", .Input9 = "0", .Input10 = "0", .Input11 = "True"})
                End If
                Dim Text As String = CStr(Cell.Text)
                If Text <> "" Then
                    ' The text fills its merged block: the column of the justification code is 1 left, 2 right, 3 centre
                    ' (numbers right when general), its row 0 top, 1 middle, 2 bottom; the insertion is that anchor.
                    Dim Area As Object = Cell.MergeArea
                    Dim AL As Double = Area.Left * Kx, AR As Double = (Area.Left + Area.Width) * Kx
                    Dim AT As Double = -Area.Top * Ky, AB As Double = -(Area.Top + Area.Height) * Ky
                    Dim H As Integer = Cell.HorizontalAlignment, V As Integer = Cell.VerticalAlignment, O As Integer = Cell.Orientation
                    Dim Col As Integer = If(H = -4108, 3, If(H = -4152 Or (H = 1 And IsNumeric(Text)), 2, 1))
                    Dim Row As Integer = If(V = -4160, 0, If(V = -4108, 1, 2))
                    Dim F As Object = Cell.Font
                    Commands.Add(New DrawingCommand With {.TypeName = "MText", .Input1 = N(If(Col = 1, AL, If(Col = 2, AR, (AL + AR) / 2))), .Input2 = N(If(Row = 0, AT, If(Row = 1, (AT + AB) / 2, AB))),
                        .Input3 = N(F.Size / CDbl(Opt.FontSize) * TextHeight), .Input4 = N((AR - AL) * CDbl(Opt.TextBoxWidth)), .Input5 = CStr(Row * 3 + Col),
                        .Input6 = CStr(If(Math.Abs(O) <= 90, O, 0)), .Input7 = Text, .Input8 = CStr(F.Bold), .Input9 = CStr(F.Italic), .Input10 = CStr(F.Underline <> -4142),
                        .Input11 = CStr(F.Name), .Input12 = N(AT), .Input13 = N(AB), .Input14 = N(AL), .Input15 = N(AR), .Input16 = CStr(F.Color)})
                End If
            Next
            SyncLock _lockObject
                ProgCurrent += 1
            End SyncLock
        Next
        Return Commands
    End Function

    ''' <summary>The history entry a grid row shows (its columns after the status one, in the file's order).</summary>
    Private Function GetDraftXLProjectFileFromSelectedDataGridRow(ByVal Row As DataGridViewRow) As DraftXLProjectFile
        Dim V = Function(Index As Integer) CStr(If(Row.Cells(Index).Value, ""))
        Return New DraftXLProjectFile With {.Source = V(1), .Range = V(2), .RevitView = V(3), .CADFile = V(4), .DateUpdated = V(5),
            .FontBaseSize = V(6), .FontNumerator = V(7), .FontDenominator = V(8), .FontUnits = V(9), .CellWidthScale = V(10),
            .CellHeightScale = V(11), .TextboxWidthScale = V(12), .ViewFactorScale = V(13), .LineStyleThin = V(14),
            .LineStyleMedium = V(15), .LineStyleThick = V(16), .UseShading = V(17), .UseColors = V(18)}
    End Function

    ''' <summary>
    ''' Deletes the (non-template) drafting view of that name, first leaving it when it is the active view, as the
    ''' host cannot delete the view it shows.
    ''' </summary>
    Private Sub DeleteDraftingView(ByVal MyDoc As Document, ByVal MyUIDoc As UIDocument, ByVal ViewName As String)
        For Each DraftingView As ViewDrafting In New FilteredElementCollector(MyDoc).OfClass(GetType(ViewDrafting))
            If DraftingView.IsTemplate Or DraftingView.Name <> ViewName Then Continue For
            If MyDoc.ActiveView.Id = DraftingView.Id Then
                Dim OtherView = MyUIDoc.GetOpenUIViews().FirstOrDefault(Function(v) v.ViewId <> DraftingView.Id)
                If OtherView IsNot Nothing Then MyUIDoc.ActiveView = MyDoc.GetElement(OtherView.ViewId)
            End If
            Using DeleteTransaction As New Transaction(MyDoc, "Delete drafting view")
                DeleteTransaction.Start()
                MyDoc.Delete(DraftingView.Id)
                DeleteTransaction.Commit()
            End Using
            Exit For
        Next
    End Sub

#End Region

End Class
