Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

''' <summary>
''' The ribbon's Options button: opens RFOptionsForm, where the toolbar name, the network settings file and the
''' ShowButton_ settings that the ribbon reads at start-up are kept.
''' </summary>
<TransactionAttribute(TransactionMode.Manual)>
Public Class RFOptions
    Implements IExternalCommand

    Public Function Execute(revit As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim OptionsForm As New RFOptionsForm
        OptionsForm.ShowDialog()
        Return Result.Succeeded
    End Function

End Class

''' <summary>
''' The ribbon's Licensing button (ShowButton_Licensing): shows the licence information.
''' </summary>
<TransactionAttribute(TransactionMode.Manual)>
Public Class Licensing
    Implements IExternalCommand

    Public Function Execute(revit As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim licinfo As New LicenseInfoForm
        licinfo.ShowDialog()
        Return Result.Succeeded
    End Function

End Class
