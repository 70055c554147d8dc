Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

''' <summary>Asks the user about the training and logs the answer in Documents\RFTools Files\TrainingSurvey.log.</summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class TrainingSurvey
    Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim Answer As String = InputBox("How useful was the training (1 to 5)? Add any comments after the number.", "Training Survey")
        If Answer = "" Then Return Result.Cancelled
        Dim LogFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\RFTools Files\"
        FileIO.FileSystem.CreateDirectory(LogFolder)
        FileRoutines.WriteorCreateLog(LogFolder & "TrainingSurvey.log", revit.Application.Application.Username & vbTab & Answer)
        MsgBox("Thank you for your answer.", MsgBoxStyle.ApplicationModal, "Training Survey")
        Return Result.Succeeded
    End Function
End Class
