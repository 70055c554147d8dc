Imports System.DirectoryServices.AccountManagement
Imports System.IO

Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

''' <summary>
''' Opens the shared family folder in Windows Explorer, using a path read from the add-in's ini
''' settings, or shows a message when the folder cannot be reached.
''' </summary>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual), _
Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual), _
Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.UsingCommandData)> _
Public Class FamilyLoadForm
    Implements Autodesk.Revit.UI.IExternalCommand

    Public Declare Function SetForegroundWindow Lib "user32" _
        (ByVal hWnd As Long) As Long

    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        ' The folder path comes from the ini value stored under this key.
        Dim RLPath As String = FileRoutines.GetValueFromIni("FamiliesNetworkPath1")
        Try
            ' An empty or malformed path makes DirectoryInfo throw, which ends in the same message
            ' as a folder that does not exist.
            Dim pDir As New System.IO.DirectoryInfo(RLPath)
            If pDir.Exists Then
                Shell("C:\WINDOWS\explorer.exe" & " " & """" & RLPath, AppWinStyle.NormalFocus)
            Else
                MsgBox("Cannot locate family folder on network drive.")
            End If
        Catch ex As Exception
            MsgBox("Cannot locate family folder on network drive.")
        End Try
        ' Success is reported in every case, including when the folder could not be found.
        Return Result.Succeeded
    End Function

End Class
