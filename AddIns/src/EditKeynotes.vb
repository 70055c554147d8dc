' Launches an external keynote editor for the active Revit model after making sure that model's
' keynote text file exists. The project number is the model's file name, taken from the central
' model path when the model is workshared and from its own path otherwise, with the last four
' characters dropped. That number names the keynote file inside the folder GeneralTools returns. A
' missing file is seeded from a shared default or the embedded resource, the editor's settings
' file is pointed at it, and then the executable is started.
Imports System.IO
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class EditKeynotes
    Implements IExternalCommand
    Public Declare Function SetForegroundWindow Lib "user32" (ByVal hWnd As Long) As Long

    ''' <summary>
    ''' Revit calls this when the command runs; errors inside the outer Try are shown in a message
    ''' box and returned through message with Result.Failed.
    ''' </summary>
    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        Try
            ' '
            Dim uiApp As UIApplication = revit.Application
            Dim doc As Document = uiApp.ActiveUIDocument.Document

            Dim targetModelCentralPath As String = Nothing
            ' Only a workshared model with a central path gets one; using the central location
            ' lets every local copy of the same central model resolve to the same keynote file.
            If doc.IsWorkshared AndAlso doc.GetWorksharingCentralModelPath IsNot Nothing Then targetModelCentralPath = ModelPathUtils.ConvertModelPathToUserVisiblePath(doc.GetWorksharingCentralModelPath)
            Dim targetModelFullPath = doc.PathName

            ' In VB a string compared to Nothing is compared as empty, so an empty central path
            ' also falls back to the document's own path, which is empty for an unsaved model.
            Dim ModelPath As String = If(targetModelCentralPath <> Nothing, targetModelCentralPath, targetModelFullPath)

            Dim pos1 As Integer
            Dim pos2 As Integer
            ' Mid is one-based; after the loop pos2 holds the position of the last backslash or
            ' forward slash, or stays 0 when there is none.
            For pos1 = 1 To Len(ModelPath)
                If Mid(ModelPath, pos1, 1) = "\" Or Mid(ModelPath, pos1, 1) = "/" Then
                    pos2 = pos1
                End If
            Next pos1

            Dim ProjectNumber As String = ""
            If pos2 > 0 Then
                ' Example: for X:\Jobs\12345.rvt the last separator is at 8, Mid gives 12345.rvt
                ' and Left then drops four characters to leave 12345. With no separator the number
                ' stays empty and the file becomes Revit_Keynotes_.txt.
                ProjectNumber = Mid(ModelPath, pos2 + 1, Len(ModelPath))
                ProjectNumber = Left(ProjectNumber, Len(ProjectNumber) - 4)
            End If

            'Get Keynote path and make sure local keynote file is current
            Dim genTools As New GeneralTools
            ' The returned folder is joined directly to the file name, so the file lands inside it
            ' only when the folder string ends with a separator.
            Dim centralSharedPath As String = genTools.GetOrSetCentralSharedFilesFolderPath(doc)
            ' build the keynote text file name
            Dim keynoteTextName As String = centralSharedPath & "Revit_Keynotes_" & ProjectNumber & ".txt"

            ' Seeding failures are reported but do not stop the command, so the editor still
            ' launches even if the keynote file could not be created.
            Try
                '
                If Not File.Exists(keynoteTextName) Then
                    ' The shared default file is preferred; the copy embedded in the assembly's
                    ' resources is used only when that file cannot be found.
                    Dim defFile As String = "\\fileserver.example\Share\Common\Standards\RevitCommittee\Tools\Keynoting\Default_Revit_Keynotes.txt"
                    If File.Exists(defFile) Then
                        File.Copy(defFile, keynoteTextName, True)
                    Else
                        ' Encoding.Unicode writes UTF-16 little-endian with a byte order mark, the
                        ' same encoding used when the settings file is rewritten below.
                        File.WriteAllText(keynoteTextName, My.Resources.Default_Revit_Keynotes, System.Text.Encoding.Unicode)
                    End If
                End If
            Catch ex As Exception
                MsgBox("Unable to create default keynotes file.  Error: " & ex.Message, MsgBoxStyle.ApplicationModal, "File Create Error")
            End Try

            Dim FolderPath As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
            ' Dir returns an empty string when the file is absent, which is treated as the editor
            ' never having run on this machine.
            If Dir(FolderPath & "\Keynote Manager\Keynote Manager.ini") <> "" Then
                Dim allText() As String
                '
                Dim sFileOrg As String = FolderPath & "\Keynote Manager\Keynote Manager.ini"
                '
                Dim Output_File_List As New List(Of String)
                allText = File.ReadAllLines(sFileOrg)
                '
                Dim List1 As New List(Of String)(allText)
                Output_File_List.AddRange(List1)
                '
                Array.Clear(allText, 0, allText.Length)
                '
                For Line As Integer = 0 To Output_File_List.Count - 1
                    ' Any line beginning with LastUsed matches; only the first is replaced, and if
                    ' none exists the file is written back unchanged.
                    If Left(Output_File_List(Line), 8) = "LastUsed" Then
                        Output_File_List(Line) = "LastUsed=" & keynoteTextName
                        Exit For
                    End If
                Next
                ' write it back out to same file 
                allText = Output_File_List.ToArray
                Dim arrayAsIEnumerable As IEnumerable(Of String) = allText
                File.WriteAllLines(sFileOrg, arrayAsIEnumerable, System.Text.Encoding.Unicode)
            Else
                ' This branch only informs the user; the editor is still launched afterwards.
                MsgBox("Keynote Manager is running for the first time on this computer.  When the Keynote manager is done installing, close it and re-run from Revit." & vbCrLf & vbCrLf &
                "Leave the box that says 'I'm and Emc2 employee' unchecked and agree to the terms to finish the install.  Contact Alex Morgan if this message appears more than one time.")
            End If
            ' Shell Keynote Manager
            '
            Dim keynoteManagerPath As String = "C:\Revit\Common\Keynote Manager.exe"
            '
            Dim RetVal = Shell(keynoteManagerPath, AppWinStyle.NormalFocus)
            '
            Return Result.Succeeded
        Catch ex As Exception
            MsgBox("Error: " + ex.Message)
            message = ex.Message
            Return Result.Failed
        End Try
    End Function


End Class
