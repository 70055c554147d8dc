Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection

''' <summary>
''' Merges the selection onto one of its circuits with the SelectedCircuits dialog; when the dialog asks for a panel
''' instead, the user picks a panel, which then feeds every circuit of the selection.
''' </summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class MergeCkts
    Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        ' The toolbox checks the licence before it calls ExecuteCustomToolbox; the External Tools entry checks it here.
        If GetInquiry() = 3 Then Return Result.Cancelled
        MergeSelection(revit.Application)
        Return Result.Succeeded
    End Function

    Public Sub ExecuteCustomToolbox(ByVal Message As String, ByVal revitUIApp As UIApplication)
        If Not Message.Contains("RFCustomToolbox") Then
            MessageBox.Show("Error in Tool Request", "Error in Tool Request")
        ElseIf Not Message.Contains(Diagnostics.Process.GetCurrentProcess.Id.ToString) Then
            MessageBox.Show("Revit Call Error", "Revit Call Error")
        Else
            MergeSelection(revitUIApp)
        End If
    End Sub

    Private Sub MergeSelection(ByVal MyApp As UIApplication)
        Dim Dialog As New SelectedCircuits(MyApp)
        Dialog.ShowDialog()
        If Dialog.StatusCommand <> "PickPanel" Then Exit Sub
        Dim Doc As Document = MyApp.ActiveUIDocument.Document
        Dim Panel As FamilyInstance
        Try
            Panel = TryCast(Doc.GetElement(MyApp.ActiveUIDocument.Selection.PickObject(ObjectType.Element, "Select the new panel").ElementId), FamilyInstance)
        Catch ex As Autodesk.Revit.Exceptions.OperationCanceledException
            Exit Sub
        End Try
        If Panel Is Nothing OrElse Panel.Category.Id.Value <> BuiltInCategory.OST_ElectricalEquipment Then
            MsgBox("Select a panel (electrical equipment).", MsgBoxStyle.ApplicationModal, "Merge Circuits")
            Exit Sub
        End If
        Dim Circuits As New List(Of ElectricalSystem)
        For Each Id In MyApp.ActiveUIDocument.Selection.GetElementIds()
            Dim Elem = Doc.GetElement(Id)
            If TypeOf Elem Is ElectricalSystem Then Circuits.Add(Elem)
            If TypeOf Elem Is FamilyInstance AndAlso CType(Elem, FamilyInstance).MEPModel IsNot Nothing Then Circuits.AddRange(CType(Elem, FamilyInstance).MEPModel.GetElectricalSystems())
        Next
        Using Trans As New Transaction(Doc, "Select Panel")
            Trans.Start()
            For Each Circuit In Circuits.Distinct()
                Circuit.SelectPanel(Panel)
            Next
            Trans.Commit()
        End Using
    End Sub
End Class
