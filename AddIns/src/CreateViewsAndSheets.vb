Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.Application
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB

''' <summary>
''' Opens the project-setup form from two entry points. The direct command shows it only when
''' the caller passes a fixed message code or runs under one of the listed Windows user domains.
''' The toolbox entry shows it only when the request message carries a keyword and this
''' process's id. Callers failing either check get a message box and no form.
''' </summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.[Manual])>
<Journaling(JournalingMode.UsingCommandData)>
Public Class CreateViewsAndSheets : Implements Autodesk.Revit.UI.IExternalCommand

    Public Declare Function SetForegroundWindow Lib "user32" (
                                 ByVal hWnd As Long) As Long

    Public Function Execute(revit As ExternalCommandData,
                     ByRef message As String,
                     elements As ElementSet) As Autodesk.Revit.UI.Result _
                     Implements IExternalCommand.Execute


        Dim uiApp As UIApplication = revit.Application
        Dim doc As Document = uiApp.ActiveUIDocument.Document

        ' The user domain name is upper-cased before comparing, so the domain check ignores
        ' case. Callers who fail see a missing-components notice, yet the command still
        ' reports Succeeded.
        If message = "DLRUD" Or System.Environment.UserDomainName.ToUpper.Contains("GARNETRA") Or System.Environment.UserDomainName.ToUpper = "TT" Then
            Dim MyForm As New ProjectSetup(revit, message)
            MyForm.ShowDialog()
        Else
            MsgBox("Unable to load components.  Verify that you have the latest version, or contact support for more information.", MsgBoxStyle.OkOnly, "Missing Components")
        End If
        Return Result.Succeeded
    End Function

    ''' <summary>
    ''' The message must contain both the RFCustomToolbox keyword and this process's id as text.
    ''' A wrong id gives a call-error box; a missing keyword gives a request-error box.
    ''' </summary>
    Public Sub ExecuteCustomToolbox(ByVal Message As String, ByVal revitUIApp As UIApplication)
        If Message.Contains("RFCustomToolbox") Then
            If Message.Contains(Process.GetCurrentProcess.Id.ToString()) Then
                Dim MyForm As New ProjectSetup(revitUIApp, "RFProjects")
                MyForm.ShowDialog()
            Else
                MessageBox.Show("Revit Call Error", "Revit Call Error")
            End If
        Else
            MessageBox.Show("Error in Tool Request", "Error in Tool Request")
        End If

    End Sub

End Class
