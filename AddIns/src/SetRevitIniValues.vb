Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.Attributes
Imports System.Windows.Forms

<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.NoCommandData)> _
Public Class SetRevitIniValues
    Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData, _
                         ByRef message As String, ByVal elements As ElementSet) As Result _
                         Implements IExternalCommand.Execute


        ' Nothing is read or written unless the user confirms with OK. Cancel skips everything and
        ' the command still returns Succeeded.
        Dim userResult As DialogResult = MessageBox.Show( _
            "This will change the Import Lineweights DWG settings in your ini files to match the standard network settings:", _
            "Update Ini Files", _
            MessageBoxButtons.OKCancel, _
            MessageBoxIcon.Information, _
            MessageBoxDefaultButton.Button1)

        If userResult = DialogResult.OK Then
            Dim RevitIniPath As String = Nothing
            ' Each lookup opens and scans the shared settings file again. A key that is missing
            ' there comes back as an empty string.
            Dim LookupTableLocation As String = GetValueFromNetworkIni("LookupTableLocation", revit.Application)
            Dim DataLibraryLocations As String = GetValueFromNetworkIni("DataLibraryLocations", revit.Application)

            Dim ImportLineweightsNameDWG As String = GetValueFromNetworkIni("ImportLineweightsNameDWG", revit.Application)

            ' The local settings file is under the user's roaming application data folder. Both
            ' writes below go to this same file, one after the other.
            RevitIniPath = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) _
                & "\Autodesk\Revit\Autodesk Revit " & revit.Application.Application.VersionNumber & "\Revit.ini"

            Dim iniWritten As Boolean = True
            If ImportLineweightsNameDWG <> "" Then
                iniWritten = WriteValueToRevitIni(RevitIniPath, "ImportLineweightsNameDWG", ImportLineweightsNameDWG)
            End If
            ' Writes a fixed value rather than one read from the shared file.
            iniWritten = WriteValueToRevitIni(RevitIniPath, "WorksharingDisplayFrequency", "61") AndAlso iniWritten

            If iniWritten Then
                MsgBox("Done modifying the Revit.ini files.  Please close Revit and re-open to have the changes take affect in the interface.")
            Else
                MsgBox("The Revit.ini file was not found at " & RevitIniPath & ".  No changes were made.")
            End If


        End If

        Return Result.Succeeded
    End Function

    ''' <summary>
    ''' Changes or adds one Name=Value line in a text file and rewrites the whole file. It returns
    ''' False and writes nothing when the file does not exist.
    ''' </summary>
    Function WriteValueToRevitIni(ByVal IniFilePath As String, ByVal ParameterName As String, _
                                  ByVal ValueToWrite As String) As Boolean
        If Dir(IniFilePath) <> "" Then
            Dim lines As New List(Of String)
            Dim allLines() As String

            allLines = System.IO.File.ReadAllLines(IniFilePath)

            lines.AddRange(allLines)

            ' Clearing the array does not affect the list, which already holds its own references
            ' to every line.
            Array.Clear(allLines, 0, allLines.Length)
            Dim i As Integer
            Dim LineToBeReplaced As Integer = -1
            Dim NumberOfLinesRemoved As Integer = 0

            For i = 0 To lines.Count - 1
                ' InStr gives the 1-based position of the text, or 0 when it is absent, so any
                ' nonzero result counts as a match. Only the first matching line is used.
                If InStr(lines(i), ParameterName & "=") Then
                    LineToBeReplaced = i
                    Exit For
                End If
            Next i
            ' Example: for lines "[Settings]" and "Foo=1", writing Foo with 2 replaces the second
            ' line with "Foo=2". Writing Bar with 3 adds "Bar=3" as the new last line.
            If LineToBeReplaced = -1 Then

                lines.Insert(lines.Count, ParameterName & "=" & ValueToWrite)
            Else
                lines(LineToBeReplaced) = ParameterName & "=" & ValueToWrite

            End If


            allLines = lines.ToArray
            ' The file is always written back as UTF-16, whatever encoding it had when it was
            ' read.
            System.IO.File.WriteAllLines(IniFilePath, allLines, System.Text.Encoding.Unicode)
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Finds the shared settings folder, picks the file name and returns the text after "Name=" on
    ''' the first matching line. It returns an empty string when the file is absent or no line
    ''' matches.
    ''' </summary>
    Function GetValueFromNetworkIni(ByVal ParameterName As String, MyApp As Autodesk.Revit.UI.UIApplication) As String
        ' this function gets parameter values from the Revit Ini Values.Ini file

        Dim vRevitProgramDataFolderPath As String = FileRoutines.GetValueFromIni(MyApp.Application.VersionNumber & "AddinsNetworkPath")
        ' When no folder is configured for this version, a fixed network folder built from the
        ' version number is used. Any folder value must end with a backslash, because the file
        ' name is joined to it directly.
        If vRevitProgramDataFolderPath = "" Then
            vRevitProgramDataFolderPath = "\\fileserver.example\Share\Common\Standards\RevitCommittee\Tools\AddIns\Resources\" & MyApp.Application.VersionNumber & "Addins\"
        End If
        ' Users in one particular domain are sent to a separate variant of the settings file.
        If Environment.UserDomainName.ToUpper = "CORPSH" Then
            vRevitProgramDataFolderPath = vRevitProgramDataFolderPath & "Revit ini ValuesShanghai.ini"
        Else
            vRevitProgramDataFolderPath = vRevitProgramDataFolderPath & "Revit ini Values.ini"
        End If


        GetValueFromNetworkIni = ""
        If Dir(vRevitProgramDataFolderPath) <> "" Then
            Dim lines As New List(Of String)
            Dim allLines() As String

            allLines = System.IO.File.ReadAllLines(vRevitProgramDataFolderPath)

            lines.AddRange(allLines)

            Array.Clear(allLines, 0, allLines.Length)
            Dim i As Integer

            For i = 0 To lines.Count - 1
                If InStr(lines(i), ParameterName & "=") Then
                    ' Mid is 1-based, so starting at the name length plus 2 skips the name and the
                    ' equals sign. For the line "ABC=12" with name "ABC", Mid starts at position 5
                    ' and returns "12".
                    GetValueFromNetworkIni = Mid(lines(i), Len(ParameterName) + 2)
                    Exit For
                End If
            Next i


        End If

        Return GetValueFromNetworkIni
    End Function
End Class
