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

        Dim foo As Array = IO.File.ReadAllLines(INIPathToRead)
        ' The lines are copied into lists, so clearing foo afterwards leaves Myarray and its
        ' text unchanged.
        Dim arrayofstrings As New List(Of String)(foo)

        Dim Myarray As List(Of String) = New List(Of String)
        Myarray.AddRange(arrayofstrings)
        Array.Clear(foo, 0, foo.Length)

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

End Module
