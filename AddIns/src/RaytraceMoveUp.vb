Imports Autodesk.Revit.UI
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports System.Diagnostics
Imports System.Windows.Forms

''' <summary>
''' Opens SelectOpenDocument with the mode string "Up", leaving all model work to the dialog;
''' an exception from it is reported through message and Execute returns Failed.
''' </summary>
<Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)>
<Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class RaytraceMoveUp
    Implements IExternalCommand
    Public Function Execute(revit As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim MyRaytrace As New SelectOpenDocument(revit, "Up")
        Try
            MyRaytrace.ShowDialog()
        Catch ex As Exception
            message = ex.Message
            Return Result.Failed
        End Try
        Return Result.Succeeded
    End Function
    ''' <summary>
    ''' The dialog opens, given the UIApplication, only when the message has the "RFCustomToolbox"
    ''' marker and this Revit process's id; otherwise one of two error boxes is shown.
    ''' </summary>
    Public Sub ExecuteCustomToolbox(Message As String, revitUIApp As Autodesk.Revit.UI.UIApplication)
        If Message.Contains("RFCustomToolbox") Then
            If Message.Contains(Diagnostics.Process.GetCurrentProcess.Id.ToString()) Then
                Dim MyRaytrace As New SelectOpenDocument(revitUIApp, "Up")
                Try
                    MyRaytrace.ShowDialog()
                Catch ex As Exception
                    MessageBox.Show(ex.Message, "RaytraceMoveUp")
                End Try
            Else
                MessageBox.Show("Revit Call Error", "Revit Call Error")
            End If
        Else
            MessageBox.Show("Error in Tool Request", "Error in Tool Request")
        End If
    End Sub
End Class
