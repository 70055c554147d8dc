Imports System.DirectoryServices.AccountManagement

Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

''' <summary>
''' Opens the family parameter scheduler window modally, either from a Revit command or from the
''' custom toolbox. The command path checks the Windows domain first. The toolbox path relies only
''' on the marker and the process id in its message.
''' </summary>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual), _
Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual), _
Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.UsingCommandData)> _
Public Class FamilyParamScheduler
	Implements Autodesk.Revit.UI.IExternalCommand

	Public Declare Function SetForegroundWindow Lib "user32" _
		(ByVal hWnd As Long) As Long

	Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute

		' Outside the two listed domains, the window opens only when the message already contains
		' "RFProjects"; otherwise an error box appears and nothing else runs.
		If Not (Environment.UserDomainName.ToUpper.Contains("GARNETRA") Or Environment.UserDomainName.ToUpper = "TT") Then
			If message.Contains("RFProjects") = False Then
				MsgBox("Error: Currupt user credentials.", MsgBoxStyle.ApplicationModal + MsgBoxStyle.OkOnly, "ERROR CODE: ID-10-T")
				Exit Function
			End If
		End If

		' The command path passes the command data without a tag, while the toolbox path below
		' passes the UI application and "RFProjects".
		Dim fForm As New PSched2(revit)

		fForm.ShowDialog()
		Return Result.Succeeded
	End Function
	''
	'' Start custom toolbox calls
	Public Sub ExecuteCustomToolbox(ByVal Message As String, ByVal revitUIApp As UIApplication)
		If Message.Contains("RFCustomToolbox") Then
			If Message.Contains(Process.GetCurrentProcess.Id.ToString) Then
				Dim fForm As New PSched2(revitUIApp, "RFProjects")
				fForm.ShowDialog()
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
