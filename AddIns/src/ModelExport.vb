Imports System.DirectoryServices.AccountManagement

Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

''' <summary>
''' Opens the model export window as a modal dialog, either from a normal Revit command or from a
''' call by the custom toolbox. Both paths give the window the Revit handle and the same
''' "RFProjects" tag. Execute reports success once the window closes.
''' </summary>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual), _
Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual), _
Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.UsingCommandData)> _
Public Class ModelExport
	Implements Autodesk.Revit.UI.IExternalCommand

	Public Declare Function SetForegroundWindow Lib "user32" (ByVal hWnd As Long) As Long
	Private Declare Auto Function SetProcessWorkingSetSize Lib "kernel32.dll" (ByVal procHandle As IntPtr, ByVal min As Integer, ByVal max As Integer) As Boolean

	Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute

		' Users whose Windows domain matches neither listed name are stopped with an error box
		' unless the message already contains "RFProjects", and then the window never opens.
		If Not (Environment.UserDomainName.ToUpper.Contains("GARNETRA") Or Environment.UserDomainName.ToUpper = "TT") Then
			If message.Contains("RFProjects") = False Then
				MsgBox("Error: Currupt user credentials.", MsgBoxStyle.ApplicationModal + MsgBoxStyle.OkOnly, "ERROR CODE: ID-10-T")
				Exit Function
			End If
		End If

		Dim uiApp As UIApplication = revit.Application
		Dim uiDoc As UIDocument = uiApp.ActiveUIDocument
		Dim RevDoc As Document = uiApp.ActiveUIDocument.Document

		' ShowDialog blocks until the form closes, so the success result follows the window
		' closing, not the outcome of any export.
		Dim eForm As New ExportForm(revit, "RFProjects")
		eForm.ShowDialog()
		Return Result.Succeeded
	End Function
	''
	'' Start custom toolbox calls
	Public Sub ExecuteCustomToolbox(ByVal Message As String, ByVal revitUIApp As UIApplication)
		If Message.Contains("RFCustomToolbox") Then
			' This is the same gate as the other toolbox entries: the marker text plus the running
			' process's id.
			If Message.Contains(Process.GetCurrentProcess.Id.ToString) Then
				Dim eForm As New ExportForm(revitUIApp, "RFProjects")
				eForm.ShowDialog()
			Else
				MessageBox.Show("Revit Call Error", "Revit Call Error")
			End If
		Else
			MessageBox.Show("Error in Tool Request", "Error in Tool Request")
		End If
	End Sub
	'' End custom toolbox calls
	''

End Class
