Imports SendKeys
Imports System.Windows.Forms

Imports System.IO.File
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

''' <summary>
''' Shows the space and zone tools window modally, either from a Revit command or from the custom
''' toolbox after the usual marker and process id check. Exceptions thrown while the window runs
''' appear in a message box instead of passing to Revit.
''' </summary>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual), _
Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual), _
Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.UsingCommandData)> _
Public Class SpaceAndZoneTools
	Implements Autodesk.Revit.UI.IExternalCommand

	Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute

		Dim SZForm As New SpaceAndZoneToolsForm(revit)
		Try
			' Any exception from the dialog ends with "Load Cancelled" plus its text, and the
			' command still reports success.
			SZForm.ShowDialog()
		Catch ex As Exception
			MsgBox("Load Cancelled. " & ex.Message)
		Finally
			SZForm.Dispose()
		End Try
		Return Result.Succeeded

	End Function
	''
	'' Start custom toolbox calls
	Public Sub ExecuteCustomToolbox(ByVal Message As String, ByVal revitUIApp As UIApplication)
		If Message.Contains("RFCustomToolbox") Then
			If Message.Contains(Process.GetCurrentProcess.Id.ToString) Then
				' The toolbox path passes the UI application and the "RFProjects" tag, unlike
				' Execute, which passes only the command data.
				Dim SZForm As New SpaceAndZoneToolsForm(revitUIApp, "RFProjects")
				Try
					SZForm.ShowDialog()
				Catch ex As Exception
					MsgBox("Load Cancelled. " & ex.Message)
				Finally
					SZForm.Dispose()
				End Try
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
