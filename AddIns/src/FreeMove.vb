Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection


Imports VB = Microsoft.VisualBasic

''' <summary>
''' Moves the selected elements in plan by the offset between two picked points, ignoring any height
''' difference. Both Execute and the toolbox entry lead to RunNextTasks, which reads the selection,
''' opens one transaction, asks for two points and moves each element. Each element's location is
''' recorded before any move and checked again just before its own move, so a coordinate that an
''' earlier move already shifted is not shifted twice. Tags and conduits are left where they are.
''' </summary>
<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.UsingCommandData)>
Public Class FreeMove
	Implements IExternalCommand


	Public Declare Function SetForegroundWindow Lib "user32" (ByVal hWnd As Long) As Long
	Private Declare Auto Function SetProcessWorkingSetSize Lib "kernel32.dll" (ByVal procHandle As IntPtr, ByVal min As Integer, ByVal max As Integer) As Boolean


	Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, _
	ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) _
	As Autodesk.Revit.UI.Result _
	Implements Autodesk.Revit.UI.IExternalCommand.Execute

		Dim uiApp As UIApplication = revit.Application
		RunNextTasks(uiApp)
	End Function
	''
	'' Start custom toolbox calls
	Public Sub ExecuteCustomToolbox(ByVal Message As String, ByVal revitUIApp As UIApplication)
		If Message.Contains("RFCustomToolbox") Then
			' The message must contain both the marker text and the id of the running Revit
			' process; any other request only shows an error box.
			If Message.Contains(Process.GetCurrentProcess.Id.ToString) Then
				RunNextTasks(revitUIApp)
			Else
				MessageBox.Show("Revit Call Error", "Revit Call Error")
			End If
		Else
			MessageBox.Show("Error in Tool Request", "Error in Tool Request")
		End If
	End Sub
	'' End custom toolbox calls
	''

	Private Sub RunNextTasks(ByVal MyApp As UIApplication)
		Dim RevUIDoc As UIDocument = MyApp.ActiveUIDocument
		Dim RevDoc As Document = MyApp.ActiveUIDocument.Document

		Dim RevElem As Element
		Dim RevSelSet As Collections.Generic.ICollection(Of ElementId)
		Dim RevElemSet As ElementSet
		Dim RevTrans As Transaction
		Dim RevPrompt As ObjectSnapTypes
		Dim pfrom As XYZ
		Dim pto As XYZ

		' One fixed user and machine pair gets a Yes/No prompt first; Yes ends the command before
		' the selection is read, so nothing moves.
		If (Environment.UserName.ToLower = "testuser" And Environment.MachineName = "TABLET-EXAMPLE01") Then
			Dim mbr = MessageBox.Show("Access Granted.  Enter Alternate Universe?", "Hidden Door", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
			If mbr = DialogResult.Yes Then
				Exit Sub
			End If
		End If
		RevSelSet = RevUIDoc.Selection.GetElementIds
		RevElemSet = New ElementSet
		For Each RevElemId In RevSelSet
			RevElemSet.Insert(RevDoc.GetElement(RevElemId))
		Next

		' The transaction is created before the empty check but started only after it, so an empty
		' selection exits with no open transaction.
		RevTrans = New Transaction(RevDoc, "Dehost")

		If RevElemSet.IsEmpty = True Then
			MsgBox("Select elements first.", MsgBoxStyle.ApplicationModal, "Free Move")
			Exit Sub
		End If

		' It is started before picking so both cancel paths can roll it back; PickPoint throws
		' when the user presses Esc, which lands in the Catch blocks below.
		RevTrans.Start()
		' You can change the ObjectSnapTypes to get more freedom in picking points.
		RevPrompt = ObjectSnapTypes.Endpoints Or ObjectSnapTypes.Midpoints _
		Or ObjectSnapTypes.Nearest Or ObjectSnapTypes.WorkPlaneGrid _
		Or ObjectSnapTypes.Intersections Or ObjectSnapTypes.Centers
		Try
			pfrom = MyApp.ActiveUIDocument.Selection.PickPoint(RevPrompt, "Click to enter move start point")
		Catch ex As Exception
			RevTrans.RollBack()
			MsgBox("User has canceled.", MsgBoxStyle.ApplicationModal, "User Canceled")
			Exit Sub
		End Try
		Try
			pto = MyApp.ActiveUIDocument.Selection.PickPoint(RevPrompt, "Click to enter move end point")
		Catch ex As Exception
			RevTrans.RollBack()
			MsgBox("User has canceled.", MsgBoxStyle.ApplicationModal, "User Canceled")
			Exit Sub
		End Try

		Dim xyzCollection() As XYZ
		Dim iCounter As Integer
		iCounter = 0
		' Entry i holds the starting location of the i-th element in RevElemSet, and elements
		' without a point location get the origin.
		ReDim Preserve xyzCollection(iCounter)

		For Each RevElem In RevElemSet
			Dim l1 As LocationPoint = TryCast(RevElem.Location, LocationPoint)
			ReDim Preserve xyzCollection(iCounter)
			If l1 Is Nothing Then
				xyzCollection(iCounter) = New XYZ(0, 0, 0)
			Else
				xyzCollection(iCounter) = New XYZ(l1.Point.X, l1.Point.Y, l1.Point.Z)
			End If
			iCounter += 1
		Next

		Dim MoveVector As Autodesk.Revit.DB.XYZ
		iCounter = 0

		' This loop walks RevElemSet in the same order as the loop above and advances iCounter for
		' every element, skipped ones included, so xyzCollection(iCounter) always belongs to
		' RevElem.
		Try
		For Each RevElem In RevElemSet
			Dim IndeTag As IndependentTag = TryCast(RevElem, IndependentTag)
			Dim RevWire As Electrical.Wire = TryCast(RevElem, Electrical.Wire)
			Dim cndt As Electrical.Conduit = TryCast(RevElem, Electrical.Conduit)

			If IndeTag Is Nothing And cndt Is Nothing Then

				' Only the plan offset is used, e.g. picks at (1, 2, 5) and (4, 6, 0) give (3, 4,
				' 0).
				MoveVector = New XYZ(pto.X - pfrom.X, pto.Y - pfrom.Y, 0)

				Dim l0 As LocationPoint = TryCast(RevElem.Location, LocationPoint)
				Dim xyzLocation As XYZ
				If l0 Is Nothing Then
					xyzLocation = New XYZ(0, 0, 0)
				Else
					xyzLocation = New XYZ(l0.Point.X, l0.Point.Y, l0.Point.Z)
				End If

				' If an earlier move in this loop has already shifted this element by more than
				' 0.01 in X, the X part is dropped; in the example, an element already at X + 3 is
				' moved by (0, 4, 0). Elements without a point location read the origin both times
				' and are never trimmed.
				If Math.Abs(xyzLocation.X - xyzCollection(iCounter).X) > 0.01 Then
					MoveVector = New XYZ(0, MoveVector.Y, MoveVector.Z)
				End If

				If Math.Abs(xyzLocation.Y - xyzCollection(iCounter).Y) > 0.01 Then
					MoveVector = New XYZ(MoveVector.X, 0, MoveVector.Z)
				End If


				' Wires are moved through their location curve, and every other element goes
				' through ElementTransformUtils.
				If RevWire Is Nothing Then
					ElementTransformUtils.MoveElement(RevDoc, RevElem.Id, MoveVector)
				Else
					Dim lc As LocationCurve = TryCast(RevElem.Location, LocationCurve)
					lc.Move(MoveVector)
				End If
			Else

			End If
			iCounter += 1

		Next
		Catch
			RevTrans.RollBack()
			Throw
		End Try


		RevTrans.Commit()

	End Sub

End Class
