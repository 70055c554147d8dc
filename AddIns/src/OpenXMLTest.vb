Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.Application
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB

''' <summary>
''' Shows a "Starting Test" message to callers who pass the message-code or user-domain check,
''' and a missing-components notice to everyone else. It never touches the document and always
''' reports Succeeded.
''' </summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.[Manual])>
<Journaling(JournalingMode.UsingCommandData)>
Public Class OpenXMLTest : Implements Autodesk.Revit.UI.IExternalCommand

    Public Declare Function SetForegroundWindow Lib "user32" (
                                 ByVal hWnd As Long) As Long

    Public Function Execute(revit As ExternalCommandData,
                     ByRef message As String,
                     elements As ElementSet) As Autodesk.Revit.UI.Result _
                     Implements IExternalCommand.Execute

        ' Passes when the message equals the fixed code or the upper-cased user domain
        ' contains or equals one of the listed names.
        If message = "DLRUD" Or System.Environment.UserDomainName.ToUpper.Contains("GARNETRA") Or System.Environment.UserDomainName.ToUpper = "TT" Then
            MsgBox("Starting Test")
        Else
            MsgBox("Unable to load components.  Verify that you have the latest version, or contact support for more information.", MsgBoxStyle.OkOnly, "Missing Components")
        End If
        Return Result.Succeeded
    End Function

End Class
