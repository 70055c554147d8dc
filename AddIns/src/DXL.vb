Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.Application
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB

''' <summary>
''' Opens the DraftXL form from three entry points. The add-in command applies the message-code
''' and user-domain check. The startup entry opens it without any check. The toolbox entry
''' requires the keyword and this process's id in the message. The command passes its command
''' data, while the other two pass the UI application with a fixed project string.
''' </summary>
<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.[Manual])> _
<Journaling(JournalingMode.UsingCommandData)> _
Public Class DXL
    Implements Autodesk.Revit.UI.IExternalCommand

    Public Declare Function SetForegroundWindow Lib "user32" ( _
                                 ByVal hWnd As Long) As Long

    Public Function Execute(revit As ExternalCommandData, _
                     ByRef message As String, _
                     elements As ElementSet) As Autodesk.Revit.UI.Result _
                     Implements IExternalCommand.Execute

        ' Same check as the project-setup command: the fixed message code, or an upper-cased
        ' user domain that contains or equals one of the listed names. Anyone else sees the
        ' missing-components notice, and the command still returns Succeeded.
        If message = "DLRUD" Or System.Environment.UserDomainName.ToUpper.Contains("GARNETRA") Or System.Environment.UserDomainName.ToUpper = "TT" Then

            Dim MyForm As New DraftXL(revit)
            MyForm.ShowDialog()
        Else
            MsgBox("Unable to load components.  Verify that you have the latest version, or contact support for more information.", MsgBoxStyle.OkOnly, "Missing Components")
        End If

        Return Result.Succeeded
    End Function


    ''' <summary>
    ''' Applies no access check of its own and always returns Succeeded once the modal form is
    ''' closed.
    ''' </summary>
    Public Function ExecuteOnStartup(revitUIApp As UIApplication) As Autodesk.Revit.UI.Result

        Dim Newform As New DraftXL(revitUIApp, "RFProjects")
        Newform.ShowDialog()

        Return Result.Succeeded

    End Function

    ''' <summary>
    ''' Both substrings must appear. A wrong process id gives a call-error box and a missing
    ''' keyword gives a request-error box, with no form shown in either case.
    ''' </summary>
    Public Sub ExecuteCustomToolbox(ByVal Message As String, ByVal revitUIApp As UIApplication)

        If Message.Contains("RFCustomToolbox") Then
            If Message.Contains(Process.GetCurrentProcess.Id.ToString()) Then
                Dim MyForm As New DraftXL(revitUIApp, "RFProjects")
                MyForm.ShowDialog()

            Else
                MessageBox.Show("Revit Call Error", "Revit Call Error")
            End If
        Else
            MessageBox.Show("Error in Tool Request", "Error in Tool Request")
        End If

    End Sub

End Class
