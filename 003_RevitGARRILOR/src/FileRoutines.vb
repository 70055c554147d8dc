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
Module FileRoutines
    Const VersionYear As Integer = 2027
    ''' <summary>
    ''' Yearnum is passed to the licence check as the text "27".
    ''' </summary>
    Const Yearnum As Integer = 27

    '****************************************************************************************
    'get a value from an update .ini file

    Function GetValueFromUpdateIni(ParameterName As String, INIPathToRead As String) As String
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
    Function FileInUse(ByVal sFile As String) As Boolean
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


End Module
