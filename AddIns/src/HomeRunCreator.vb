Imports Autodesk.Revit.UI
Imports System.IO
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.Attributes
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Diagnostics


''' <summary>
''' Manual transaction mode means RunNextTasks opens and commits its own Transaction, so the wiring
''' it draws, reshapes and deletes is one undo step.
''' </summary>
<Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)>
<Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class HomeRunCreator
    Implements IExternalCommand
    ''' <summary>
    ''' The ribbon entry point passes straight to RunNextTasks and always reports success, since
    ''' that routine shows its own messages.
    ''' </summary>
    Public Function Execute(revit As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim uiApp As Autodesk.Revit.UI.UIApplication = revit.Application
        RunNextTasks(uiApp)
        Return Result.Succeeded
    End Function
    Public Declare Function SetForegroundWindow Lib "user32" (ByVal hWnd As Long) As Long
    ''' <summary>
    ''' Alternate entry point: work runs only when the message carries the "RFCustomToolbox" marker
    ''' and the id of the current Revit process, otherwise an error box is shown and nothing
    ''' changes.
    ''' </summary>
    Public Sub ExecuteCustomToolbox(Message As String, revitUIApp As Autodesk.Revit.UI.UIApplication)
        If Message.Contains("RFCustomToolbox") Then
            If Message.Contains(Diagnostics.Process.GetCurrentProcess.Id.ToString()) Then
                RunNextTasks(revitUIApp)
            Else
                MessageBox.Show("Revit Call Error", "Revit Call Error")
            End If
        Else
            MessageBox.Show("Error in Tool Request", "Error in Tool Request")
        End If

    End Sub
    ''' <summary>
    ''' Runs three passes in one transaction: wire every circuit in the active view, read options
    ''' from the HomerunOptions dialog, then reshape each wire with a free end into a homerun and
    ''' optionally delete the rest.
    ''' </summary>
    Private Sub RunNextTasks(MyApp As Autodesk.Revit.UI.UIApplication)
        Dim doc As Document = MyApp.ActiveUIDocument.Document
        Dim t As Transaction
        t = New Transaction(doc, "Create Wiring and Homeruns")
        Dim uidoc As UIDocument = MyApp.ActiveUIDocument
        Dim activeView As Autodesk.Revit.DB.View = uidoc.Document.ActiveView
        t.Start()
        Try

        Dim viewFilter = New FilteredElementCollector(doc, activeView.Id)
        ' Collects elements of the electrical-circuit category, or of the category with the
        ' numeric id shown, that are visible in the active view, so only this view's circuits are
        ' wired.
        Dim elementsAtt As ICollection(Of Element) = viewFilter.WherePasses(New LogicalOrFilter(New ElementCategoryFilter(BuiltInCategory.OST_ElectricalCircuit), New ElementCategoryFilter(CType(-2008152, BuiltInCategory)))).ToElements

        'Attach all elements in view to new homeruns
        For Each MyEnt As Element In elementsAtt
            ' Each collected element that is an ElectricalSystem is asked for arc wiring in
            ' the active view.
            Dim eSystem As Electrical.ElectricalSystem = TryCast(MyEnt, Electrical.ElectricalSystem)
            If Not eSystem Is Nothing Then eSystem.NewWires(activeView, Electrical.WiringType.Arcs)
        Next


        ' This collection runs after NewWires, so it holds the wires just created as well as any
        ' already in the view.
        Dim wireFilter = New FilteredElementCollector(doc, activeView.Id)
        Dim wiresMulti As ICollection(Of Element) = wireFilter.WherePasses(New ElementCategoryFilter(BuiltInCategory.OST_Wire)).ToElements

        Dim MultiplierString As String = "1"
        Dim OffsetDlg As New HomerunOptions
        Dim HomerunsOnly As Boolean = True
        ' The dialog opens while the transaction is running; cancelling it does not stop the
        ' command, it only keeps the default multiplier "1" and homeruns-only mode.
        OffsetDlg.ShowDialog()
        Dim OverrideOffset As Boolean = OffsetDlg.OverrideOffset
        Dim OffX As Double = 0
        Dim OffY As Double = 0
        ' Offsets are read only when override is ticked; blank fields stay 0 and other text is
        ' parsed as a Double, giving 0 when it is not a number.
        If OverrideOffset = True Then
            If Not OffsetDlg.OffsetX = "" Then Double.TryParse(OffsetDlg.OffsetX, OffX)
            If Not OffsetDlg.OffsetY = "" Then Double.TryParse(OffsetDlg.OffsetY, OffY)
        End If
        If Not OffsetDlg.SelectedCancel Then
            MultiplierString = OffsetDlg.SelectedMultiplier
            HomerunsOnly = OffsetDlg.SelectedHomerunsOnly
        End If
        ' A blank multiplier falls back to 1, and text that CDbl cannot parse also ends up as 1
        ' below.
        If MultiplierString = "" Then MultiplierString = 1
        Dim Multiplier As Double
        Try
            Multiplier = CDbl(MultiplierString)
        Catch ex As Exception
            Multiplier = 1
        End Try
        Dim ScaleStandard As Integer = activeView.Scale
        ' Sizes are relative to a 1:96 view, e.g. a 1:48 view gives Scale 0.5, so offsets and wire
        ' legs are half as long in model units and keep the same printed size.
        Dim Scale As Double = ScaleStandard / 96 '1/8"=1'=96

        For Each wire As Element In wiresMulti
            Dim oneWire As Electrical.Wire = TryCast(wire, Electrical.Wire)
            If Not oneWire Is Nothing Then
                Dim WirConnectors As ConnectorManager = oneWire.ConnectorManager
                Dim WirConnectorSet As ConnectorSet = Nothing
                If Not WirConnectors Is Nothing Then
                    Try
                        WirConnectorSet = WirConnectors.Connectors
                    Catch
                    End Try
                End If
                ' Set when the wire has an unconnected connector, which marks it as a homerun; it
                ' decides deletion at the end.
                Dim WireUnattached As Boolean = False
                If Not WirConnectorSet Is Nothing Then
                    For Each conn As Connector In WirConnectorSet
                        ' Only the first free connector triggers reshaping; the Exit For below
                        ' skips the wire's remaining connectors.
                        If Not conn.IsConnected Then
                            'Find element wire is attached to
                            WireUnattached = True
                            Dim AttachedElement As Element = Nothing
                            ' Searches the connected end for a referenced connector owned by
                            ' something other than the wire itself; if several qualify, the last
                            ' one found is kept.
                            For Each cc As Connector In WirConnectorSet
                                If cc.IsConnected Then
                                    Dim Refs As ConnectorSet = cc.AllRefs
                                    For Each cVal As Connector In Refs
                                        If cVal.Owner.UniqueId.ToString <> oneWire.UniqueId.ToString Then
                                            AttachedElement = doc.GetElement(cVal.Owner.UniqueId) 'This is the attached element
                                        Else
                                            Dim tmpStrng As String = ""
                                        End If
                                    Next
                                End If
                            Next

                            Dim ElementLocation As XYZ = Nothing
                            Dim dAngle As Double = 0
                            ' The offset target is computed only when an attached element was
                            ' found and override is on; otherwise ElementLocation stays Nothing
                            ' and vertex 2 keeps its place.
                            If Not AttachedElement Is Nothing And OverrideOffset = True Then
                                Dim GTools As New GeneralTools
                                Dim EleX As Double = CDbl(GTools.GetParameterOrPropertyValue(AttachedElement, "Location.X", doc, "Either", doc))
                                Dim EleY As Double = CDbl(GTools.GetParameterOrPropertyValue(AttachedElement, "Location.Y", doc, "Either", doc))
                                Dim EleZ As Double = CDbl(GTools.GetParameterOrPropertyValue(AttachedElement, "Location.Z", doc, "Either", doc))
                                Dim CentrePoint As XYZ = New XYZ(EleX, EleY, EleZ)
                                Dim ptlocation As LocationPoint = TryCast(AttachedElement.Location, LocationPoint)
                                If Not ptlocation Is Nothing Then
                                    ''Must be a point
                                Else
                                    ' For line-based elements the rotation follows the curve
                                    ' direction, e.g. a curve from (0,0) to (0,5) gives atan2(5,0)
                                    ' = π/2.
                                    Dim crvlocation As LocationCurve = TryCast(AttachedElement.Location, LocationCurve)
                                    If Not crvlocation Is Nothing Then
                                        Dim eCurve As Curve = crvlocation.Curve
                                        If eCurve.IsBound = True Then
                                            Dim crvPoint As XYZ = crvlocation.Curve.GetEndPoint(1)
                                            If Not crvPoint Is Nothing Then
                                                dAngle = Math.Atan2(crvlocation.Curve.GetEndPoint(1).Y - crvlocation.Curve.GetEndPoint(0).Y, crvlocation.Curve.GetEndPoint(1).X - crvlocation.Curve.GetEndPoint(0).X)
                                            End If
                                        Else
                                            ''Curve is unbounded
                                        End If
                                    Else
                                    End If
                                End If
                                Dim OrientDir As XYZ = New XYZ
                                Dim HandDir As XYZ = New XYZ
                                Dim MyTransform As Transform = Nothing
                                Dim _options As Options = doc.Application.Create.NewGeometryOptions
                                Dim fam As Autodesk.Revit.DB.FamilyInstance = TryCast(AttachedElement, FamilyInstance)
                                Try
                                    ' For family instances the angle comes from HandOrientation
                                    ' instead, replacing any curve angle found above.
                                    If Not fam Is Nothing Then
                                        OrientDir = fam.FacingOrientation
                                        HandDir = fam.HandOrientation
                                        ' When facing has no horizontal part, the hand direction
                                        ' is turned −90° in plan, (x,y) to (y,−x), and reversed
                                        ' for a flipped work plane and again for flipped facing;
                                        ' e.g. hand (1,0) becomes (0,−1), angle −π/2, or after one
                                        ' flip (0,1), angle π/2.
                                        If Math.Abs(OrientDir.X) < 0.0001 And Math.Abs(OrientDir.Y) < 0.0001 Then
                                            HandDir = New XYZ(HandDir.Y, -HandDir.X, HandDir.Z)
                                            OrientDir = New XYZ(HandDir.Y, -HandDir.X, HandDir.Z)
                                            If fam.CanFlipWorkPlane Then
                                                If fam.IsWorkPlaneFlipped Then
                                                    HandDir = New XYZ(-HandDir.X, -HandDir.Y, HandDir.Z)
                                                    OrientDir = New XYZ(-HandDir.X, -HandDir.Y, HandDir.Z)
                                                End If
                                            End If
                                            Try
                                                If fam.FacingFlipped Then
                                                    HandDir = New XYZ(-HandDir.X, -HandDir.Y, HandDir.Z)
                                                    OrientDir = New XYZ(-HandDir.X, -HandDir.Y, HandDir.Z)
                                                End If
                                            Catch Exc As Exception
                                                Dim tmppString As String = ""
                                            End Try
                                        End If
                                        dAngle = Math.Atan2(HandDir.Y, HandDir.X)
                                    Else
                                    End If
                                Catch Exc As Exception
                                End Try
                                ' The dialog offset is scaled, added to the element centre, then
                                ' rotated about that centre by dAngle; e.g. OffX 1, OffY 0, Scale
                                ' 1 and dAngle π/2 put the point 1 foot along +Y from the centre.
                                ElementLocation = New XYZ(EleX + OffX * Scale, EleY + OffY * Scale, EleZ)
                                MyTransform = Transform.CreateRotationAtPoint(XYZ.BasisZ, dAngle, CentrePoint)
                                ElementLocation = MyTransform.OfPoint(ElementLocation)

                            End If
                            ' Only three-vertex wires are reshaped: vertex 2 is the end moved to
                            ' the element, vertex 0 the free end and vertex 1 the bend between
                            ' them.
                            If oneWire.NumberOfVertices = 3 Then
                                Try
                                    ' Direction from vertex 2 toward vertex 0, the way the homerun
                                    ' leaves the element.
                                    Dim vctVector As XYZ = oneWire.GetVertex(0) - oneWire.GetVertex(2)
                                    vctVector = vctVector.Normalize
                                    Dim AngleDif As Double = 15 * (Math.PI / 180)
                                    Dim MyAngle As Double = Math.Atan2(vctVector.Y, vctVector.X)


                                    Dim OutVector As XYZ

                                    'This should make the line horizontal, vertical, or at an angle that is 15 degress
                                    Dim FinalAngle As Double = 0
                                    ' Snaps the direction to the nearest multiple of 15°, e.g. 0.5
                                    ' rad / 0.2618 rounds to 2, giving 30°; on the exact-multiple
                                    ' branch the direction is kept and FinalAngle stays 0.
                                    If (MyAngle Mod AngleDif) = 0 Then
                                        OutVector = New XYZ(vctVector.X, vctVector.Y, 0).Normalize
                                    Else
                                        FinalAngle = Math.Round(MyAngle / AngleDif) * AngleDif
                                        OutVector = New XYZ(Math.Cos(FinalAngle), Math.Sin(FinalAngle), 0)
                                    End If
                                    vctVector = OutVector
                                    'to find side to place the side wire based on the wiring direction angle, we find which side its placed on in regard to the circuit angle
                                    '-----------
                                    Dim angleToCompare = FinalAngle - dAngle
                                    If angleToCompare < -Math.PI Then angleToCompare += 2 * Math.PI
                                    If angleToCompare > Math.PI Then angleToCompare -= 2 * Math.PI
                                    Dim zOverride As Double = 1
                                    If angleToCompare < 0 Then zOverride = -1

                                    ' E.g. multiplier 2 in a 1:48 view gives WireScale 2 × 0.5 =
                                    ' 1.
                                    Dim WireScale As Double = Multiplier * Scale
                                    If Not ElementLocation Is Nothing Then
                                        ' Vertex 2 is placed first because the other two vertices
                                        ' are computed from its new position.
                                        oneWire.SetVertex(2, ElementLocation) 'set the bottom point
                                    End If

                                    ' With WireScale 1, direction (1,0) and zOverride 1, vertex 1
                                    ' lands at vertex 2 plus (1.6, −1.3) and vertex 0 at vertex 2
                                    ' plus (3.2, 0), so the arc bends to one side and ends twice
                                    ' as far along the run.
                                    oneWire.SetVertex(1, oneWire.GetVertex(2) + WireScale * 1.6 * vctVector - WireScale * 1.3 * zOverride * New XYZ(-vctVector.Y, vctVector.X, 0)) 'set the second point
                                    oneWire.SetVertex(0, oneWire.GetVertex(2) + WireScale * 3.2 * vctVector) 'set the side point of the wire
                                Catch e As Exception
                                    Dim tmpString As String = ""
                                End Try

                            Else
                                Dim DebugString As String = ""
                            End If
                            Exit For
                        End If
                    Next
                    ' In homeruns-only mode each wire with no free connector is deleted, leaving
                    ' only homeruns; wiresMulti was filled by ToElements before the loop, so
                    ' deleting here does not change the list being walked.
                    If HomerunsOnly = True Then
                        If WireUnattached = False Then doc.Delete(wire.Id)
                    End If
                End If
            End If
        Next
        ' Wiring, reshaping and deletions are committed together.
        t.Commit()
        MsgBox("Done creating homeruns", vbOKOnly + vbApplicationModal, "Home Run Creator")
        Finally
            If t.GetStatus() = TransactionStatus.Started Then t.RollBack()
            t.Dispose()
        End Try
    End Sub
End Class
