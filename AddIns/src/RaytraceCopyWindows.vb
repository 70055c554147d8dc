Imports Autodesk.Revit.UI
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports System.Diagnostics
Imports System.Windows.Forms

''' <summary>
''' Both entry points open RaytraceElementCopy in the "RaytraceCopyWindows" mode and leave all model
''' work to that dialog; if it throws, Execute returns Failed with the error text in message.
''' </summary>
<Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)>
<Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class RaytraceCopyWindows
    Implements IExternalCommand
    Public Function Execute(revit As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim CopyWindowsDialog As New RaytraceElementCopy(revit, "RaytraceCopyWindows")
        Try
            CopyWindowsDialog.ShowDialog()
        Catch ex As Exception
            message = ex.Message
            Return Result.Failed
        End Try
        Return Result.Succeeded
    End Function
    ''' <summary>
    ''' Opens the same dialog, built from the UIApplication instead of command data, only when the
    ''' message holds the "RFCustomToolbox" marker and this Revit process's id; otherwise an error
    ''' box is shown and no dialog opens.
    ''' </summary>
    Public Sub ExecuteCustomToolbox(Message As String, revitUIApp As Autodesk.Revit.UI.UIApplication)
        If Message.Contains("RFCustomToolbox") Then
            If Message.Contains(Diagnostics.Process.GetCurrentProcess.Id.ToString()) Then
                Dim CopyWindowsDialog As New RaytraceElementCopy(revitUIApp, "RaytraceCopyWindows")
                Try
                    CopyWindowsDialog.ShowDialog()
                Catch ex As Exception
                    MessageBox.Show(ex.Message, "RaytraceCopyWindows")
                End Try
            Else
                MessageBox.Show("Revit Call Error", "Revit Call Error")
            End If
        Else
            MessageBox.Show("Error in Tool Request", "Error in Tool Request")
        End If
    End Sub
End Class
