#Region "Imports"

Imports System
Imports System.Collections.Generic
Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices

Imports Autodesk
Imports Autodesk.Revit
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection

#End Region

''' <summary>
''' A Module, so its members can be called from the command classes without qualification, as
''' GetInquiry and GetFileUpdates are.
''' </summary>
Public Module FileRoutines
    Const VersionYear As Integer = 2027
    ''' <summary>
    ''' Yearnum is passed to the licence check as the text "27".
    ''' </summary>
    Const Yearnum As Integer = 27

    '****************************************************************************************
    'get a value from an update .ini file

    Public Function GetValueFromUpdateIni(ParameterName As String, INIPathToRead As String) As String
        'First search in main location:
        Dim retval As String
        ' The empty string is the result for a missing file and for a name that no line
        ' matches.
        retval = ""
        Dim charToRemove As Char = Chr(34) '" character

        ' Dir gives an empty string when no normal file exists at the path, so a missing
        ' settings file returns "" without any read.
        If Dir(INIPathToRead, vbNormal) = "" Then
            Return retval
        End If

        Dim FileLines As Array = IO.File.ReadAllLines(INIPathToRead)
        ' The lines are copied into lists, so clearing FileLines afterwards leaves Myarray and its
        ' text unchanged.
        Dim arrayofstrings As New List(Of String)(FileLines)

        Dim Myarray As List(Of String) = New List(Of String)
        Myarray.AddRange(arrayofstrings)
        Array.Clear(FileLines, 0, FileLines.Length)

        Dim i As Integer
        For i = 0 To Myarray.Count - 1
            ' A line matches when it contains "[" & name & "]=" anywhere, and the first
            ' matching line wins.
            If InStr(Myarray.Item(i), "[" + ParameterName + "]=") Then
                ' The value begins after the bracket, the name, "]" and "=", so the 1-based
                ' start is Len(name)+4: for name "Path" and line "[Path]=X:\lib", Mid starts
                ' at 8 and returns "X:\lib"; this offset assumes the key starts the line.
                retval = Mid$(Myarray.Item(i), Len(ParameterName) + 4)  'return only the value (don't need length)
                Exit For
            End If
        Next i

        Return retval
    End Function


    'function to check if file is in use
    Public Function FileInUse(ByVal sFile As String) As Boolean
        'Initialize
        FileInUse = False

        'Check file exists
        If System.IO.File.Exists(sFile) Then
            ' The file is opened for read and write with an exclusive lock, so any other open
            ' handle, or missing access rights, makes the open throw and the result True.
            Try
                'Try to open file
                Dim f As Short
                ' FreeFile supplies an unused file number for the FileOpen call that follows.
                f = CShort(FreeFile())
                FileOpen(f, sFile, OpenMode.Binary, OpenAccess.ReadWrite, OpenShare.LockReadWrite)
                'If file opens ok, close it
                FileClose(f)
            Catch ex As Exception
                'There was an error opeing the file, so assume that it is in use
                FileInUse = True
            End Try

        End If
    End Function

    ''' <summary>
    ''' Returns the raw status so callers can decide, and only status 3 also shows the licence
    ''' form here.
    ''' </summary>
    Public Function GetInquiry() As Integer

        Dim istat As Integer
        'check license status
        istat = Mac2.get_status(CStr(Yearnum), False)

        '1=not signed in, go to revitstandalone
        '2=not licensed
        '3=bad version
        '4=not bridging
        '0=good!

        If istat = 3 Then
            'put up license info form
            Dim licinfo As New LicenseInfoForm
            ' ShowDialog blocks until the user closes the form, so the calling command returns
            ' only after that.
            licinfo.ShowDialog()
        End If

        ' The status goes back unchanged; the commands stop only on 3.
        Return istat  'continue

    End Function

    ''' <summary>
    ''' Each command calls this with the local library path first and the network library path
    ''' second, just before loading that library.
    ''' </summary>
    Public Sub GetFileUpdates(ByVal UpdaterPath As String, ByVal NetworkDLLPath As String)
        'now get file updates if UpdaterPath... 

    End Sub


    ''' <summary>
    ''' Stores one setting as a line "[ParameterName]=ValueToWrite". In an existing file, the first
    ''' line containing that bracketed key followed by "=" is replaced whole, or else the line is
    ''' appended. A missing file is created holding just this line. Either way the file is written
    ''' as UTF-16 (Encoding.Unicode), and the result is True whenever no exception escapes.
    ''' </summary>
    Public Function WriteorCreateValueAndIni(ByVal IniFilePath As String, ByVal ParameterName As String, ByVal ValueToWrite As String) As Boolean
        'does the INI file exist already? Has our paramter already a definition? Then change value! If Not, add param and value to end of ini
        Dim TempArray() As String

        Dim ContentList As New List(Of String)

        If File.Exists(IniFilePath) = True Then

            'the ini file already exists..
            'read it
            TempArray = File.ReadAllLines(IniFilePath)
            ' The lines are copied into a growable list so one can be appended or replaced.
            ' Clearing TempArray only blanks the old array, which is reassigned before the write.
            Dim InfoSource As New List(Of String)(TempArray) 'copy everything to this

            'use this new list as content source
            ContentList.AddRange(InfoSource)
            Array.Clear(TempArray, 0, TempArray.Length)
            Dim i As Integer

            'now look for our parameter and its value
            'we have our text data in ContentList now
            'our INI has to look like this:
            '[parameterdefinition]=value
            Dim PosDef As Integer = -1
            Dim m As Integer = 0

            ' InStr returns 0 when the key is absent, which If treats as False. The brackets and
            ' "=" stop "Name" from matching "[NameX]=". Only the first match is changed, so a
            ' later duplicate line keeps its old value.
            For i = 0 To ContentList.Count - 1
                'search the parameter position in our array
                If InStr(ContentList(i), "[" & ParameterName & "]=") Then
                    PosDef = i
                    Exit For
                End If
            Next

            If PosDef = -1 Then
                ' Inserting at Count appends the new setting after every existing line.
                ContentList.Insert(ContentList.Count, "[" & ParameterName & "]" & "=" & ValueToWrite)
            Else
                'we did find our parameter, so we change the value by replacing the complete line
                ContentList(PosDef) = "[" & ParameterName & "]" & "=" & ValueToWrite

            End If

            'write back
            TempArray = ContentList.ToArray
            File.WriteAllLines(IniFilePath, TempArray, Encoding.Unicode)
            WriteorCreateValueAndIni = True
        Else
            'Ini doesn't exist
            Directory.CreateDirectory(Path.GetDirectoryName(IniFilePath))

            'Create Param and fill in value
            ContentList.Add("[" & ParameterName & "]" & "=" & ValueToWrite)

            'now save the array
            TempArray = ContentList.ToArray
            File.WriteAllLines(IniFilePath, TempArray, Encoding.Unicode)
            WriteorCreateValueAndIni = True

        End If
    End Function

    ''' <summary>
    ''' Returns "" when the file does not exist or the key is absent. Dir returns "" for a path with
    ''' no match, which serves as the existence test.
    ''' </summary>
    Public Function ReadValueFromIni(ByVal ParameterName As String, ByVal INIPathToRead As String) As String
        Dim TempArray() As String
        ReadValueFromIni = ""

        If Dir(INIPathToRead) <> "" Then
            Dim ContentList As New List(Of String)

            'read ini file
            TempArray = File.ReadAllLines(INIPathToRead)
            Dim InfoSource As New List(Of String)(TempArray) 'copy everything to this

            'use this new list as content source
            ContentList.AddRange(InfoSource)
            Array.Clear(TempArray, 0, TempArray.Length)
            Dim i As Integer


            'now search for our parameter and get its value
            For i = 0 To ContentList.Count - 1
                'search the parameter position in our array
                If InStr(ContentList(i), "[" & ParameterName & "]=") Then
                    ' Mid is 1-based, and "[" + name + "]=" is Len(name)+3 characters long, so the
                    ' value starts at Len(name)+4. For "[ToolBarName]=RF Tools" that is 11+4 = 15,
                    ' giving "RF Tools". This assumes the key opens the line, as
                    ' WriteorCreateValueAndIni writes it.
                    ReadValueFromIni = Mid(ContentList(i), Len(ParameterName) + 4)
                    Exit For
                End If
            Next i
        End If
        Return ReadValueFromIni
    End Function

    ''' <summary>
    ''' The user folders that toolbox paths keep as system variables, so one toolbox folder serves every user;
    ''' the longer folders come first, as they lie inside the user profile.
    ''' </summary>
    Private ReadOnly SystemVariableFolders As String()() = {
        New String() {"%APPDATA%", Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)},
        New String() {"%LOCALAPPDATA%", Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)},
        New String() {"%USERPROFILE%", Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)}}

    Public Function ConvertPathToSystemVariables(ByVal PathToConvert As String) As String
        If String.IsNullOrEmpty(PathToConvert) Then Return PathToConvert
        For Each v As String() In SystemVariableFolders
            If v(1) <> "" AndAlso PathToConvert.StartsWith(v(1), StringComparison.OrdinalIgnoreCase) Then Return v(0) & PathToConvert.Substring(v(1).Length)
        Next
        Return PathToConvert
    End Function

    Public Function ConvertPathFromSystemVariables(ByVal PathToConvert As String) As String
        If String.IsNullOrEmpty(PathToConvert) Then Return PathToConvert
        For Each v As String() In SystemVariableFolders
            PathToConvert = Microsoft.VisualBasic.Replace(PathToConvert, v(0), v(1), 1, -1, CompareMethod.Text)
        Next
        Return Environment.ExpandEnvironmentVariables(PathToConvert)
    End Function

    ''' <summary>
    ''' Reads a toolbox item's settings file, "[Key]=value" lines as WriteorCreateValueAndIni writes them, into a
    ''' new item whose properties carry the keys' names: "True"/"False" fill the Boolean ones, and a "\n" written
    ''' in a label is its line break. Keys the item lacks are passed over.
    ''' </summary>
    Public Function GetToolboxEditItemFromIni(Of T As New)(ByVal IniFilePath As String) As T
        Dim Item As New T
        For Each Line As String In File.ReadAllLines(IniFilePath)
            Dim m = Text.RegularExpressions.Regex.Match(Line, "^\[(\w+)\]=(.*)$")
            Dim p = If(m.Success, GetType(T).GetProperty(m.Groups(1).Value), Nothing)
            If p Is Nothing Then Continue For
            Dim Value As String = m.Groups(2).Value
            If p.PropertyType Is GetType(String) Then
                p.SetValue(Item, If(p.Name = "Label", Value.Replace("\n", vbLf), Value))
            ElseIf Boolean.TryParse(Value, Nothing) Then
                p.SetValue(Item, Boolean.Parse(Value))
            End If
        Next
        Return Item
    End Function

    ''' <summary>
    ''' Opens a file, a folder, a web address or a mailto: link with whatever the system opens it with. Off Windows
    ''' that is the desktop's opener xdg-open, named here: Mono's shell start looks it up but does not run it.
    ''' </summary>
    Public Sub OpenPathOrWebLink(ByVal PathOrLink As String)
        If Environment.OSVersion.Platform = PlatformID.Unix Then Process.Start("xdg-open", """" & PathOrLink & """") Else Process.Start(PathOrLink)
    End Sub

    ''' <summary>
    ''' Adds one line, the date and time, a tab and the entry, to a log file, creating the file when missing.
    ''' </summary>
    Public Sub WriteorCreateLog(ByVal LogFilePath As String, ByVal LogEntry As String)
        File.AppendAllText(LogFilePath, DateTime.Now.ToString() & vbTab & LogEntry & vbCrLf, Text.Encoding.Unicode)
    End Sub

    ''' <summary>
    ''' The task schedulers are programs in the Updates folder beside these libraries: each is copied to
    ''' Documents\RFTools Files\JalbeNix (so the installed one stays free to update) and started from there.
    ''' </summary>
    Private Sub CopyAndOpenProgram(ByVal ProgramFileName As String)
        Dim LocalPath As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\RFTools Files\JalbeNix\" & ProgramFileName
        File.Copy(Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), "Updates", ProgramFileName), LocalPath, True)
        OpenPathOrWebLink(LocalPath)
    End Sub

    ''' <summary>
    ''' Takes a finished task out of the JalbeNix task list: the first line equal to TaskLine is removed and the
    ''' rest written back (UTF-16, as the task list is written).
    ''' </summary>
    Public Sub RemoveLineFromJalbeNixFile(ByVal TaskFilePath As String, ByVal TaskLine As String)
        If Not File.Exists(TaskFilePath) Then Exit Sub
        Dim Lines As New List(Of String)(File.ReadAllLines(TaskFilePath))
        If Lines.Remove(TaskLine) Then File.WriteAllLines(TaskFilePath, Lines, Encoding.Unicode)
    End Sub

    Public Sub CopyAndOpenRFAutomator()
        CopyAndOpenProgram("RFAutomator.exe")
    End Sub

    Public Sub CopyAndOpenCyneVan()
        CopyAndOpenProgram("CyneVan.exe")
    End Sub


    ''' <summary>
    ''' One entry of the translation table: the English text of a control or message, its translation into a
    ''' language, and the user's own improvement of that translation. Entries are equal when their language and
    ''' text are, so an edited entry replaces the one it edits.
    ''' </summary>
    Public Class TranslationMap
        Public Language As String
        Public Text As String
        Public Translation As String
        Public MyTranslationImprovement As String
        Public Overrides Function Equals(obj As Object) As Boolean
            Return TypeOf obj Is TranslationMap AndAlso CType(obj, TranslationMap).Language = Language AndAlso CType(obj, TranslationMap).Text = Text
        End Function
        Public Overrides Function GetHashCode() As Integer
            Return (Language & vbTab & Text).GetHashCode()
        End Function
    End Class

    Public GlobalTranslationMaps As List(Of TranslationMap)
    ''' <summary>The translation table's file: Documents\RFTools Files\RFTranslations.txt unless set otherwise.</summary>
    Public TranslationsFilePath As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\RFTools Files\RFTranslations.txt"
    Public PreferredLanguage As String = "English"

    ''' <summary>English and every language of the table, as read from its file (the language forms add and remove theirs).</summary>
    Public ListOfLanguages As New List(Of String) From {"English"}

    ''' <summary>
    ''' Reads the translation table (UTF-16 text): a "PreferredLanguage", tab, language line, then one line per entry:
    ''' language, text, translation and improvement, tab separated. A missing file gives an empty table.
    ''' </summary>
    Public Sub ReadTranslationMapsFromTextFile(ByVal FilePath As String)
        GlobalTranslationMaps = New List(Of TranslationMap)
        ListOfLanguages = New List(Of String) From {"English"}
        If Not File.Exists(FilePath) Then Exit Sub
        For Each Line As String In File.ReadAllLines(FilePath)
            Dim Fields As String() = (Line & vbTab & vbTab & vbTab).Split(CChar(vbTab))
            If Fields(0) = "PreferredLanguage" Then
                If Fields(1) <> "" Then PreferredLanguage = Fields(1)
            ElseIf Fields(0) <> "" And Fields(1) <> "" Then
                Dim Map As New TranslationMap With {.Language = Fields(0), .Text = Fields(1), .Translation = Fields(2), .MyTranslationImprovement = Fields(3)}
                GlobalTranslationMaps.Remove(Map)
                GlobalTranslationMaps.Add(Map)
                If Not ListOfLanguages.Contains(Map.Language) Then ListOfLanguages.Add(Map.Language)
            End If
        Next
    End Sub

    ''' <summary>Writes the preferred language and the table to TranslationsFilePath.</summary>
    Public Sub WriteTextFileFromMaps()
        Directory.CreateDirectory(Path.GetDirectoryName(TranslationsFilePath))
        Dim Lines As New List(Of String) From {"PreferredLanguage" & vbTab & PreferredLanguage}
        For Each Map In If(GlobalTranslationMaps, New List(Of TranslationMap))
            Lines.Add(Map.Language & vbTab & Map.Text & vbTab & Map.Translation & vbTab & Map.MyTranslationImprovement)
        Next
        File.WriteAllLines(TranslationsFilePath, Lines, Text.Encoding.Unicode)
    End Sub

    ''' <summary>The text in the preferred language (the user's improvement first), or the text itself when the table has none.</summary>
    Public Function TranslateThisText(ByVal TextToTranslate As String) As String
        If GlobalTranslationMaps Is Nothing Then ReadTranslationMapsFromTextFile(TranslationsFilePath)
        If PreferredLanguage = "English" Or String.IsNullOrEmpty(TextToTranslate) Then Return TextToTranslate
        Dim Index As Integer = GlobalTranslationMaps.IndexOf(New TranslationMap With {.Language = PreferredLanguage, .Text = TextToTranslate})
        If Index < 0 Then Return TextToTranslate
        Dim Map As TranslationMap = GlobalTranslationMaps(Index)
        Return If(Map.MyTranslationImprovement <> "", Map.MyTranslationImprovement, If(Map.Translation <> "", Map.Translation, TextToTranslate))
    End Function

    ''' <summary>
    ''' Translates the captions of a form and of all its controls (labels, buttons, boxes, tabs, grid column headers;
    ''' not what the user types or picks). ReadTranslations reads the table from its file first (on opening a form);
    ''' otherwise the table in memory is used (after editing it).
    ''' </summary>
    Public Sub TranslateThisForm(ByVal FormToTranslate As System.Windows.Forms.Control, ByVal ReadTranslations As Boolean)
        If ReadTranslations Or GlobalTranslationMaps Is Nothing Then ReadTranslationMapsFromTextFile(TranslationsFilePath)
        If TypeOf FormToTranslate Is System.Windows.Forms.Form Or TypeOf FormToTranslate Is System.Windows.Forms.Label Or TypeOf FormToTranslate Is System.Windows.Forms.ButtonBase Or
            TypeOf FormToTranslate Is System.Windows.Forms.GroupBox Or TypeOf FormToTranslate Is System.Windows.Forms.TabPage Then
            Dim Translated As String = TranslateThisText(FormToTranslate.Text)
            If Translated <> FormToTranslate.Text Then FormToTranslate.Text = Translated
        End If
        For Each Child As System.Windows.Forms.Control In FormToTranslate.Controls
            TranslateThisForm(Child, False)
        Next
        If TypeOf FormToTranslate Is System.Windows.Forms.DataGridView Then
            For Each Column As System.Windows.Forms.DataGridViewColumn In CType(FormToTranslate, System.Windows.Forms.DataGridView).Columns
                Column.HeaderText = TranslateThisText(Column.HeaderText)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Rewrites a project path on a data1 share (\\server\data1\...) to the same folder in the company's DFS
    ''' namespace (\\garnetra\dfs\data1\...); other paths are returned as they are.
    ''' </summary>
    Public Function ConvertNetworkProjectPathToGarnetraDFSPath(ByVal PathToConvert As String) As String
        Dim Index As Integer = PathToConvert.ToLower().IndexOf("\data1\")
        Return If(Index < 0, PathToConvert, "\\garnetra\dfs" & PathToConvert.Substring(Index))
    End Function

    ''' <summary>
    ''' The nearest reachable copy of a network resource: the path itself when it can be reached, else its DFS
    ''' namespace path when that can; otherwise the path unchanged.
    ''' </summary>
    Public Function ConvertPathToClosestTTNetworkResource(ByVal PathToConvert As String) As String
        If String.IsNullOrEmpty(PathToConvert) OrElse File.Exists(PathToConvert) OrElse Directory.Exists(PathToConvert) Then Return PathToConvert
        Dim DfsPath As String = ConvertNetworkProjectPathToGarnetraDFSPath(PathToConvert)
        Return If(File.Exists(DfsPath) OrElse Directory.Exists(DfsPath), DfsPath, PathToConvert)
    End Function

    ''' <summary>
    ''' Writes a fresh Updates\Updates2027.ini in the per-user bundle (the file the updater reads): each of the six
    ''' libraries at the base version 1.0.0.00, the one the updater takes for a missing file.
    ''' </summary>
    Public Sub CreateNewUpdateIni()
        Dim UpdatesFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Autodesk\Revit\Addins\" & VersionYear & "\LorvoVex" & VersionYear & ".bundle\Contents\Updates\"
        Directory.CreateDirectory(UpdatesFolder)
        Dim Keys() As String = {VersionYear & "ParameterXfmr", VersionYear & "AddIns", VersionYear & "Bridge", VersionYear & "Ribbon", "CodeAnalysis_CSharp", "CodeAnalysis"}
        File.WriteAllLines(UpdatesFolder & "Updates" & VersionYear & ".ini", Array.ConvertAll(Keys, Function(k) "[" & k & "]=1.0.0.00"), Text.Encoding.Unicode)
    End Sub

    ''' <summary>Sets one "[key]=value" line of an update .ini file, as WriteorCreateValueAndIni does.</summary>
    Public Sub WriteValueToIni(ByVal IniFilePath As String, ByVal ParameterName As String, ByVal ValueToWrite As String)
        WriteorCreateValueAndIni(IniFilePath, ParameterName, ValueToWrite)
    End Sub

    ''' <summary>
    ''' A path on a mapped network drive as its UNC path ("Z:\Jobs" -> "\\server\share\Jobs"), from the drive's
    ''' RemotePath that Windows keeps under HKEY_CURRENT_USER\Network; any other path comes back unchanged.
    ''' </summary>
    Public Function GetUNCPath(ByVal sFilePath As String) As String
        If sFilePath Is Nothing OrElse sFilePath.Length < 2 OrElse sFilePath.Chars(1) <> ":"c Then Return sFilePath
        Dim RemotePath As Object = Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Network\" & sFilePath.Chars(0), "RemotePath", Nothing)
        Return If(RemotePath Is Nothing, sFilePath, RemotePath.ToString().TrimEnd("\"c) & sFilePath.Substring(2))
    End Function

    ''' <summary>
    ''' Late-bound helpers for Excel automation (Excel is reached by ProgId, with no interop types needed).
    ''' </summary>
    Public Class ExcelHelper
        ''' <summary>The Excel that already has this workbook open (found through its file moniker), or Nothing.</summary>
        Public Shared Function GetExcelApplicationForOpenWorkbook(ByVal WorkbookPath As String) As Object
            Try
                Return Marshal.BindToMoniker(WorkbookPath).Application
            Catch
                Return Nothing
            End Try
        End Function

        ''' <summary>The workbook of that path among those the Excel has open, or Nothing.</summary>
        Public Shared Function TryFindOpenWorkbook(ByVal ExcelApplication As Object, ByVal WorkbookPath As String) As Object
            Try
                For Each Workbook As Object In ExcelApplication.Workbooks
                    If String.Equals(CStr(Workbook.FullName), Path.GetFullPath(WorkbookPath), StringComparison.OrdinalIgnoreCase) Then Return Workbook
                Next
            Catch
            End Try
            Return Nothing
        End Function

        ''' <summary>Sets a property, ignoring one this Excel version lacks or refuses.</summary>
        Public Shared Sub SafeSet(ByVal Target As Object, ByVal PropertyName As String, ByVal Value As Object)
            Try
                CallByName(Target, PropertyName, CallType.Let, Value)
            Catch
            End Try
        End Sub

        Public Shared Function InvokePropGet(ByVal Target As Object, ByVal PropertyName As String, ByVal Args As Object()) As Object
            Return CallByName(Target, PropertyName, CallType.Get, If(Args, New Object() {}))
        End Function

        ''' <summary>Releases a COM object's reference at once (nothing to do for a plain object).</summary>
        Public Shared Sub FinalReleaseCom(ByVal Target As Object)
            Try
                If Target IsNot Nothing AndAlso Marshal.IsComObject(Target) Then Marshal.FinalReleaseComObject(Target)
            Catch
            End Try
        End Sub
    End Class

    ''' <summary>
    ''' A company setting (a network folder...): from the network settings file that Documents\RFTools Files\RFSettings.ini
    ''' names, else from that file itself; "" when neither has it.
    ''' </summary>
    Public Function GetValueFromIni(ByVal ParameterName As String) As String
        Dim MyIniPath As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\RFTools Files\RFSettings.ini"
        Dim NetworkSettingsFile As String = ReadValueFromIni("NetworkSettingsFilePath", MyIniPath)
        Dim Value As String = If(NetworkSettingsFile <> "", ReadValueFromIni(ParameterName, NetworkSettingsFile), "")
        Return If(Value <> "", Value, ReadValueFromIni(ParameterName, MyIniPath))
    End Function

End Module
