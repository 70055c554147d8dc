Imports SendKeys
Imports System.Windows.Forms

Imports System.IO.File
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

''' <summary>
''' Opens the air-handler wizard from a separate assembly that is loaded at run time from the same
''' folder as this add-in's own file.
''' </summary>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual), _
Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual), _
Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.UsingCommandData)> _
Public Class AHUWizard
	Implements Autodesk.Revit.UI.IExternalCommand

	Public Declare Function SetForegroundWindow Lib "user32" (ByVal hWnd As Long) As Long

	Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute

		Dim extcmdFile As [String] = GetType(AHUWizard).Assembly.Location
		' The other file name is derived by text replacement; if the current file name does not
		' contain "2027AddIns.dll", the path stays unchanged.
		Dim domainFile As String = extcmdFile.Replace("2027AddIns.dll", "2013AHUCreator.dll")
		Dim frmClass As String = "Revit.GARRILOR.frmAHU"
		Dim addIn As Reflection.Assembly = Reflection.Assembly.LoadFrom(domainFile)
		' The type is looked up without regard to case and is built with the command data as its
		' only constructor argument.
		Dim frm As Object = addIn.CreateInstance(frmClass, True, _
			Reflection.BindingFlags.InvokeMethod, Nothing, _
			New Object() {revit}, Nothing, Nothing)
		' Show is late-bound and modeless, so the command returns while the wizard stays open.
		frm.show()
		Return Result.Succeeded
	End Function

End Class
