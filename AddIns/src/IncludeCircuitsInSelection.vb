' Extends the current Revit selection with the electrical circuits connected to the selected
' elements. Both entry points, Revit's Execute and the toolbox-style ExecuteCustomToolbox, first
' check a caller condition and then hand the UI application to RunNextTasks. That routine gathers
' the circuits of the selected family instances, writes the enlarged selection back and shows a
' brief modeless notice in the lower right of the screen.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.UI
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class IncludeCircuitsInSelection
    Implements IExternalCommand

    ''' <summary>
    ''' Unless the user domain contains GARNETRA or equals TT, the incoming message must contain
    ''' RFProjects; otherwise a dialog is shown and the function exits without running the tasks.
    ''' </summary>
    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        '
        If Not (Environment.UserDomainName.ToUpper.Contains("GARNETRA") Or Environment.UserDomainName.ToUpper = "TT") Then
            If Not message.Contains("RFProjects") Then
                TaskDialog.Show("Invalid Initialization", "Program was not initialized correctly.  Try re-installing the application.  Please contact support if you continue to receive this message.")
                Exit Function
            End If
        End If
        '
        Dim uiApp As UIApplication = revit.Application
        '
        RunNextTasks(uiApp)
        Return Result.Succeeded
    End Function
    ''' <summary>
    ''' Runs the same work when the request text carries the RFCustomToolbox marker and the current
    ''' Revit process ID, matched as a substring; each failed check shows its own message box.
    ''' </summary>
    Public Sub ExecuteCustomToolbox(ByVal Message As String, ByVal revitUIApp As UIApplication)
        '
        If Message.Contains("RFCustomToolbox") Then
            If Message.Contains(Diagnostics.Process.GetCurrentProcess.Id.ToString) Then
                RunNextTasks(revitUIApp)
            Else
                MessageBox.Show("Revit Call Error", "Revit Call Error")
            End If
        Else
            MessageBox.Show("Error in Tool Request", "Error in Tool Request")
        End If
    End Sub
    Private Sub RunNextTasks(ByVal MyApp As UIApplication)
        '
        Dim uiDoc As UIDocument = MyApp.ActiveUIDocument
        Dim doc As Document = uiDoc.Document
        ' This collection is extended below and passed back to SetElementIds, so the original
        ' selection is kept and the circuits are appended to it.
        Dim currElementIDs As ICollection(Of ElementId) = uiDoc.Selection.GetElementIds()
        ' Revit element IDs
        Dim CircuitIds As New List(Of ElementId)
        Dim currElementId As ElementId
        For Each currElementId In currElementIDs
            '
            Try
                Dim currentElement As Element = doc.GetElement(currElementId)
                '
                If currentElement IsNot Nothing Then
                    '
                    Dim familyInstance As FamilyInstance = TryCast(currentElement, FamilyInstance)
                    '
                    If familyInstance IsNot Nothing Then
                        Dim mep As Autodesk.Revit.DB.MEPModel = familyInstance.MEPModel
                        If mep IsNot Nothing Then
                            Dim electricalSystemSet As HashSet(Of ElectricalSystem) = mep.GetElectricalSystems
                            Dim nameList As New List(Of String)
                            If electricalSystemSet Is Nothing Then
                                ' Exit Try leaves this element without adding anything when it has
                                ' no electrical systems.
                                Exit Try
                            End If
                            For Each electricalSystem As ElectricalSystem In electricalSystemSet
                                ' The Contains check keeps each circuit once even when several
                                ' selected fixtures share it.
                                If Not CircuitIds.Contains(electricalSystem.Id) Then
                                    CircuitIds.Add(electricalSystem.Id)
                                End If
                            Next electricalSystem
                        End If
                    End If
                End If
            Catch ex As Exception
                Dim ems As String = ""
            End Try
        Next
        ' add the new filtered IDs to selection
        For Each id As ElementId In CircuitIds
            currElementIDs.Add(id)
        Next
        '
        Dim trans As New Transaction(doc, "Include Circuits in Selection")
        trans.Start()
        uiDoc.Selection.SetElementIds(currElementIDs)
        trans.Commit()
        '
        Dim msg As String = "Added " & CircuitIds.Count & " circuits to selection."
        Dim msgForm As New ModelessMessage(msg, "Include Circuits in Selection", 0.8, 4)
        '
        msgForm.StartPosition = FormStartPosition.Manual
        ' Placing the form at the bottom right of its screen's working area may fail; the error is
        ' ignored and the form shows at its default location.
        Try
            Dim wa = Screen.GetWorkingArea(msgForm)
            msgForm.Location = New System.Drawing.Point(wa.Right - msgForm.Size.Width, wa.Bottom - msgForm.Size.Height)
        Catch ex As Exception
            Dim msg2 As String = ex.Message
        End Try


        msgForm.Show()

        '
    End Sub

End Class
