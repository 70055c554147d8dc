Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Events
Imports Autodesk.Revit.UI
Imports System.Diagnostics
Imports System
Imports System.Collections.Generic
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.NoCommandData)> _
Public Class ShowSelection : Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData, _
                            ByRef message As String, ByVal elements As ElementSet) As Result _
                            Implements IExternalCommand.Execute

        ' Builds the element set from the current selection ids so that ShowElements can bring
        ' those elements into view.
        Dim UIapp As UIApplication = revit.Application
        Dim UIdoc As UIDocument = UIapp.ActiveUIDocument
        Dim Currentdoc As Document = UIapp.ActiveUIDocument.Document
        Dim acSelElements As ICollection(Of ElementId) = UIdoc.Selection.GetElementIds
        Dim FinalReducedList As New ElementSet
        For Each SelectedID As ElementId In acSelElements
            FinalReducedList.Insert(Currentdoc.GetElement(SelectedID))
        Next
        ' An empty selection gets a prompt and the command still returns Succeeded.
        If FinalReducedList.Size > 0 Then
            UIdoc.ShowElements(FinalReducedList)
        Else
            MsgBox("No elements selected.", MsgBoxStyle.ApplicationModal, "Select Elements")
        End If
        Return Result.Succeeded
    End Function

    Public Sub ExecuteCustomToolbox(ByVal Message As String, ByVal revitUIApp As UIApplication)
        ' The request must pass two checks. The message must contain the "RFCustomToolbox" marker
        ' and it must contain the current process id. For example, running as process 4120, the
        ' message "RFCustomToolbox 4120" passes both checks.
        If Message.Contains("RFCustomToolbox") Then
            If Message.Contains(Process.GetCurrentProcess.Id.ToString) Then
                ' Repeats the selection and show logic of Execute, but uses the application passed
                ' in rather than the command data.
                Dim vUIDoc As UIDocument = revitUIApp.ActiveUIDocument
                Dim vDoc As Document = revitUIApp.ActiveUIDocument.Document
                Dim acSelElements As ICollection(Of ElementId) = vUIDoc.Selection.GetElementIds
                Dim FinalReducedList As New ElementSet
                For Each SelectedID As ElementId In acSelElements
                    FinalReducedList.Insert(vDoc.GetElement(SelectedID))
                Next
                If FinalReducedList.Size > 0 Then
                    vUIDoc.ShowElements(FinalReducedList)
                Else
                    MsgBox("No elements selected.", MsgBoxStyle.ApplicationModal, "Select Elements")
                End If
                Exit Sub
            Else
                ' Reached when the marker is present but the process id text is not found in the
                ' message.
                MessageBox.Show("Revit Call Error", "Revit Call Error")
                Exit Sub
            End If
        End If
        ' Reached only when the marker is missing, because both inner branches exit early.
        MessageBox.Show("Error in Tool Request", "Error in Tool Request")
    End Sub

End Class
