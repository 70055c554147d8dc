Imports Autodesk.Revit.UI
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports System.Diagnostics
Imports System.Windows.Forms

''' <summary>
''' Both entry points open SelectOpenDocument with the mode string "MoveClosestWall", and that
''' dialog carries out the work; Execute reports failure with the exception message if it throws,
''' and ExecuteCustomToolbox shows that message.
''' </summary>
<Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)>
<Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class RaytraceMoveToClosestWall
    Implements IExternalCommand
    Public Function Execute(revit As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim MyRaytrace As New SelectOpenDocument(revit, "MoveClosestWall")
        Try
            MyRaytrace.ShowDialog()
        Catch ex As Exception
            message = ex.Message
            Return Result.Failed
        End Try
        Return Result.Succeeded
    End Function
    ''' <summary>
    ''' Runs only when the message contains the "RFCustomToolbox" marker and the current Revit
    ''' process id, passing the UIApplication to the dialog; any other message shows an error box
    ''' instead.
    ''' </summary>
    Public Sub ExecuteCustomToolbox(Message As String, revitUIApp As Autodesk.Revit.UI.UIApplication)
        If Message.Contains("RFCustomToolbox") Then
            If Message.Contains(Diagnostics.Process.GetCurrentProcess.Id.ToString()) Then
                Dim MyRaytrace As New SelectOpenDocument(revitUIApp, "MoveClosestWall")
                Try
                    MyRaytrace.ShowDialog()
                Catch ex As Exception
                    MessageBox.Show(ex.Message, "RaytraceMoveToClosestWall")
                End Try
            Else
                MessageBox.Show("Revit Call Error", "Revit Call Error")
            End If
        Else
            MessageBox.Show("Error in Tool Request", "Error in Tool Request")
        End If
    End Sub
End Class
