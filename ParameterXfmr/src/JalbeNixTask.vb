''' <summary>One line of JalbeNixTaskList.txt: the model to open, the tool to run on it and the run's flags.</summary>
Public Class JalbeNixTask
    Public ModelName, CentralPath, RevitVersion, ProjectGUID, ModelGUID, Tool, RFFunction, FunctionParameters, CSFilePath, Creator, BIM360CloudRegion As String
    Public OpenDetached, SyncBeforeClose, LeaveOpen As Boolean
End Class
