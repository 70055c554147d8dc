''' <summary>A model that JalbeNix opens once for all of its tasks, with the options taken from its first task.</summary>
Public Class JalbeNixModel
    Public ModelName, CentralPath, RevitVersion, ProjectGUID, ModelGUID, BIM360CloudRegion, WorksetStatus As String
    Public OpenDetached, SyncBeforeClose, LeaveOpen As Boolean
End Class
