' Opens Windows Explorer on the project's shared files folder, the folder GeneralTools resolves
' for the active document. Execute serves Revit's command button and ExecuteCustomToolbox serves
' toolbox requests, both doing the same folder lookup and launch.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class OpenProjectFolder
    Implements IExternalCommand
    Public Declare Function SetForegroundWindow Lib "user32" (ByVal hWnd As Long) As Long

    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        '
        Dim uiApp As UIApplication = revit.Application
        Dim doc As Document = uiApp.ActiveUIDocument.Document

        Dim genTools As New GeneralTools
        Dim centralSharedPath As String = genTools.GetOrSetCentralSharedFilesFolderPath(doc)
        ' Shell starts Explorer and returns at once, so the command completes without waiting for
        ' the window.
        Shell("C:\WINDOWS\explorer.exe """ & centralSharedPath & "", vbNormalFocus)
        '
        Return Result.Succeeded
        '
    End Function
    Public Sub ExecuteCustomToolbox(ByVal Message As String, ByVal revitUIApp As UIApplication)
        '
        If Message.Contains("RFCustomToolbox") Then
            ' The request must name RFCustomToolbox and contain the current process ID as a
            ' substring; otherwise a message box reports the bad call and no folder is opened.
            If Message.Contains(Diagnostics.Process.GetCurrentProcess.Id.ToString) Then
                '
                Dim doc As Document = revitUIApp.ActiveUIDocument.Document

                Dim genTools As New GeneralTools
                Dim centralSharedPath As String = genTools.GetOrSetCentralSharedFilesFolderPath(doc)
                Shell("C:\WINDOWS\explorer.exe """ & centralSharedPath & "", vbNormalFocus)
            Else
                MessageBox.Show("Revit Call Error", "Revit Call Error")
            End If
        Else
            MessageBox.Show("Error in Tool Request", "Error in Tool Request")
        End If
    End Sub

End Class
