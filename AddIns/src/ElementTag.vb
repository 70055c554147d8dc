Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System
Imports System.Linq
Imports System.Windows
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
''' <summary>
''' Opens the ElementTagger dialog on two paths: as a Revit external command, which passes the
''' command data and message through, or as a toolbox request, which must carry a marker and the
''' current process id first. Each call builds a new dialog. The command path reports success
''' whatever happens in the dialog.
''' </summary>
<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.UsingCommandData)> Public Class ElementTag
	Implements Autodesk.Revit.UI.IExternalCommand

	<DllImport("user32", EntryPoint:="SetForegroundWindow", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)> public shared function SetForegroundWindow(byval hWnd as long) as long
	End function

	Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
		Dim etf As New ElementTagger(revit, message)
		etf.ShowDialog()
		etf.Dispose()

		Return Result.Succeeded
	End Function
	Public Sub ExecuteCustomToolbox(ByVal Message As String, ByVal revitUIApp As UIApplication)

		If Message.Contains("RFCustomToolbox") Then
			' Only a request that contains this Revit process's id as decimal text opens the
			' dialog. Any other request gets the call error below.
			If Message.Contains(System.Diagnostics.Process.GetCurrentProcess.Id.ToString) Then
				Dim etf As New ElementTagger(revitUIApp, "RFProjects")
				etf.ShowDialog()
				etf.Dispose()

			Else
				System.Windows.Forms.MessageBox.Show("Revit Call Error", "Revit Call Error")
			End If

		Else
			' This runs when the request lacks the toolbox marker, before the process id is
			' checked.
			System.Windows.Forms.MessageBox.Show("Error in Tool Request", "Error in Tool Request")
		End If

	End Sub


End Class
