Imports System.Runtime.InteropServices
Imports System.Windows.Forms.Application
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB

''' <summary>
''' Runs the RefreshKeynoteDB command with this command's data and elements, and always reports
''' success.
''' </summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.[Manual])>
<Journaling(JournalingMode.UsingCommandData)>
Public Class OtherTool2 : Implements Autodesk.Revit.UI.IExternalCommand

    Public Function Execute(revit As ExternalCommandData,
                         ByRef message As String,
                         elements As ElementSet) As Autodesk.Revit.UI.Result _
                         Implements IExternalCommand.Execute

        ' A fixed message code is passed in place of the caller's message, and the returned
        ' result is ignored, so this command reports Succeeded whatever that call returns.
        Call New RefreshKeynoteDB().Execute(revit, "DLRUD", elements)
        Return Result.Succeeded
    End Function
End Class
