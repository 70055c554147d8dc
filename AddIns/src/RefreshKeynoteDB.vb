' Refreshes the keynote database for the active Revit model by running an external updater. It
' queues Revit's keynote command and derives the project keynote file name as EditKeynotes does.
' It creates that file from a default if missing and writes its path to a fixed settings file. It
' then brings the local updater executable into line with the network copy before launching it,
' and returns Result.Failed only when the executable is still absent.
Imports System.IO
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class RefreshKeynoteDB
    Implements IExternalCommand
    Public Declare Function SetForegroundWindow Lib "user32" (ByVal hWnd As Long) As Long

    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute

        Dim uiApp As UIApplication = revit.Application
        Dim doc As Document = uiApp.ActiveUIDocument.Document
        ' PostCommand only queues Revit's keynote command; it runs after this external command has
        ' returned, not at this line.
        uiApp.PostCommand(RevitCommandId.LookupPostableCommandId(PostableCommand.KeynoteReference))

        Dim targetModelCentralPath As String = Nothing
        If doc.IsWorkshared AndAlso doc.GetWorksharingCentralModelPath IsNot Nothing Then targetModelCentralPath = ModelPathUtils.ConvertModelPathToUserVisiblePath(doc.GetWorksharingCentralModelPath)
        Dim targetModelFullPath = doc.PathName

        ' An empty or absent central path falls back to the document's own path.
        Dim ModelPath As String = If(targetModelCentralPath <> Nothing, targetModelCentralPath, targetModelFullPath)

        Dim pos1 As Integer
        Dim pos2 As Integer
        For pos1 = 1 To Len(ModelPath)
            If Mid(ModelPath, pos1, 1) = "\" Or Mid(ModelPath, pos1, 1) = "/" Then
                pos2 = pos1
            End If
        Next pos1
        Dim ProjectNumber As String = ""
        If pos2 > 0 Then
            ProjectNumber = Mid(ModelPath, pos2 + 1, Len(ModelPath))
            ' Example: a model file named 12345.rvt yields 12345; with no separator in the path
            ' the name stays empty.
            ProjectNumber = Left(ProjectNumber, Len(ProjectNumber) - 4)
        End If


        'Get Keynote path and make sure local keynote file is current
        Dim genTools As New GeneralTools
        Dim centralSharedPath As String = genTools.GetOrSetCentralSharedFilesFolderPath(doc)
        ' build the keynote text file name
        Dim keynoteTextName As String = centralSharedPath & "Revit_Keynotes_" & ProjectNumber & ".txt"

        ' A failure here is only reported; the path is still written and the updater still runs.
        Try
            '
            If Not File.Exists(keynoteTextName) Then
                Dim defFile As String = "\\fileserver.example\Share\Common\Standards\RevitCommittee\Tools\Keynoting\Default_Revit_Keynotes.txt"
                If File.Exists(defFile) Then
                    File.Copy(defFile, keynoteTextName, True)
                Else
                    File.WriteAllText(keynoteTextName, My.Resources.Default_Revit_Keynotes, System.Text.Encoding.Unicode)
                End If
            End If
        Catch ex As Exception
            MsgBox("Unable to create default keynotes file.  Error: " & ex.Message, MsgBoxStyle.ApplicationModal, "File Create Error")
        End Try


        Dim KeynoteIniStream As IO.FileStream
        Dim KeynoteIniWriter As IO.StreamWriter
        ' '
        Dim Keypath As String = "C:\Revit\Common\KeynotePath.ini"
        ' '
        KeynoteIniStream = New IO.FileStream(Keypath, IO.FileMode.Create, IO.FileAccess.Write)
        KeynoteIniWriter = New IO.StreamWriter(KeynoteIniStream, System.Text.Encoding.Unicode)
        KeynoteIniWriter.WriteLine(keynoteTextName)
        ' Closing the writer also closes the underlying stream, flushing the line before the
        ' updater is launched.
        KeynoteIniWriter.Close()

        Dim FileH As String = "C:\Revit\Common\UpdateKeynoteDB.exe"
        Dim cOrgPath As String = "C:\Revit\Common\UpdateKeynoteDB.exe"
        ' The network folder comes from an INI lookup and is joined without a separator, so the
        ' stored value must end with one.
        Dim cNetPath As String = FileRoutines.GetValueFromIni("CommonAddinsNetworkPath") & "UpdateKeynoteDB.exe"
        Dim Debug1 As String = ""

        ' Any difference in last-write time, older or newer, copies the network file over the
        ' local one; equal times leave it alone.
        If Dir(cOrgPath) <> "" Then
            Debug1 = "A1"
            Dim cDate1 As Date = File.GetLastWriteTime(cOrgPath)
            Debug1 = "A2"
            Try
                ' GetLastWriteTime returns a fixed earliest time rather than throwing for a
                ' missing file, so a missing network copy reaches the copy step, whose failure is
                ' caught below.
                Dim cDate2 As Date = File.GetLastWriteTime(cNetPath)
                Debug1 = "A3"
                Select Case cDate1.CompareTo(cDate2)
                    Case -1
                        Debug1 = "A4"
                        FileCopy(cNetPath, cOrgPath)
                    Case 1
                        Debug1 = "A5"
                        FileCopy(cNetPath, cOrgPath)
                    Case 0
                End Select
            Catch myError As Exception
                ' Debug1 shows how far the step got: A2 means reading the network time failed, A4
                ' or A5 that the copy failed with the local file older or newer.
                MsgBox("Error Code: " & Debug1 & ".  Invalid network path:" & cNetPath)
            End Try
        Else
            ' With no local copy, the network copy is fetched only if Dir finds it.
            If Dir(cNetPath) <> "" Then
                FileCopy(cNetPath, cOrgPath)
            End If
        End If
        '
        If Not File.Exists(FileH) Then
            message = "Unable to find " & FileH
            MsgBox(message, MsgBoxStyle.ApplicationModal, "Refresh Keynotes")
            Return Result.Failed
        End If
        Dim RetVal = Shell(FileH, AppWinStyle.MaximizedFocus)
        '
        Return Result.Succeeded

    End Function

End Class
