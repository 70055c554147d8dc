Imports Autodesk.Revit
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Electrical
Imports SysWinForm = System.Windows.Forms
Imports System.ComponentModel

''' <summary>
''' Dialog that lists the circuits of the current selection and, on Merge, moves the selected
''' elements onto the picked circuit. Otherwise it reports "PickPanel" through StatusCommand so the
''' caller can run a panel pick instead.
''' </summary>
Public Class SelectedCircuits
    ''' <summary>
    ''' Revit application passed to the constructor. Both the constructor and the Merge handler read
    ''' the active document and the current selection through it.
    ''' </summary>
    Dim MyApp As UIApplication
    ''' <summary>
    ''' Circuit element ids as strings, filled in the same order as CircuitsListBox. Index i here is
    ''' therefore the circuit shown at list box index i, and the Merge handler relies on that match.
    ''' </summary>
    Dim CircuitsList(100) As String
    ''' <summary>
    ''' Backing field for StatusCommand. It is set to "" in the constructor and to "PickPanel" only
    ''' by SelectPanelButton_Click.
    ''' </summary>
    Dim StatusCommandVariable As String

    ''' <summary>
    ''' Runs in two transactions. The first takes each selected element off every circuit that is
    ''' not the chosen one and disconnects its wires. The second adds the remaining selection to the
    ''' chosen circuit.
    ''' </summary>
    Private Sub CktMergeButton_Click(sender As Object, e As EventArgs) Handles CktMergeButton.Click
        ' SelectedIndex is -1 only when nothing is picked. The constructor preselects index 0
        ' whenever the list has entries.
        If (CircuitsListBox.SelectedIndex = -1) Then
            MsgBox("Select a circuit to merge to.")
            Exit Sub
        End If
        Dim uidoc As UIDocument
        Dim myDoc As Document

        'Set the UIDocument object to the active project file. This is the Revit model
        'that the user sees on their screen.
        uidoc = MyApp.ActiveUIDocument

        'Set thisDoc to the active project file object. This is the Revit model that the user
        'sees on their screen.
        myDoc = MyApp.ActiveUIDocument.Document

        'Element variable for looping through the selected elements.
        Dim electricalelement As Element

        'Set a new IDlist variable to the list of elements selected in your drawing.
        Dim elGenIDList As System.Collections.Generic.ICollection(Of ElementId) =
            uidoc.Selection.GetElementIds

        'Set a new elementset for storing all the elements to add
        Dim electricalElementSet As New ElementSet
        ' The selection is read again at click time, so the set holds whatever is selected now,
        ' not what was selected when the dialog opened.
        For Each elementId1 In elGenIDList
            electricalElementSet.Insert(myDoc.GetElement(elementId1))
        Next
        'Only one circuit can be merged into at a time.  Which one is selected in the list box?
        Dim iCircuitSelection As Integer = CircuitsListBox.SelectedIndex

        'Start a transaction
        Dim t1 As New Transaction(myDoc, "Merge Circuits")
        ' Removals and wire disconnects are committed before any adding starts, so the second pass
        ' reads circuit membership after the removals.
        t1.Start()
        ' Elements that are not FamilyInstances are skipped here and also in the second pass.
        For Each electricalelement In electricalElementSet
            'Keep looping until elements are moved off of selected circuit
            'Does the input element have a circuit connected?
            If TypeOf electricalelement Is Autodesk.Revit.DB.FamilyInstance Then
                Dim newFamilyInstance As FamilyInstance = TryCast(electricalelement, FamilyInstance)
                Dim myMEPModel = newFamilyInstance.MEPModel
                Dim MEPSystems As HashSet(Of ElectricalSystem) = If(myMEPModel Is Nothing, Nothing, CType(myMEPModel.GetElectricalSystems, HashSet(Of ElectricalSystem)))
                ' A Nothing result means the element has no MEP model (furniture, say) or belongs
                ' to no system, and nothing is removed for it.
                If (MEPSystems Is Nothing) Then
                Else
                    'Element is conected to a system!
                    For Each elSystem In MEPSystems
                        ' Ids are compared as strings against the entry stored by the constructor.
                        ' Example: if the chosen circuit's id string is "4711" and the element is
                        ' on systems "4711" and "5020", only system "5020" is processed.
                        If ((elSystem).Id.Value.ToString <> CircuitsList(iCircuitSelection)) Then
                            'Element is on the wrong circuit.  Change it to new circuit
                            'Remove it from the original circuit
                            Try
                                ' The whole selected set is passed, not just the current element,
                                ' so every selected member of this system is taken off it in one
                                ' call.
                                elSystem.RemoveFromCircuit(electricalElementSet)
                                'Find all wires that are connected to the relocated element and disconnect them.
                                Dim collector As FilteredElementCollector = New FilteredElementCollector(myDoc)
                                Dim InstanceCollection As System.Collections.Generic.ICollection(Of Element)
                                Dim ecf As New ElementCategoryFilter(BuiltInCategory.OST_Wire)
                                ' Collects every wire in the document. Each one is checked for a
                                ' connector attached to the element being moved.
                                InstanceCollection = collector.WherePasses(ecf).ToElements
                                For Each instance In InstanceCollection
                                    'Is the instance a wire?
                                    Dim tryWire As Electrical.Wire = TryCast(instance, Electrical.Wire)
                                    ' Reset for each wire. It records that one connection to the
                                    ' element was cut, so scanning stops for this wire.
                                    Dim wasWire As Boolean = False
                                    If (Not (tryWire Is Nothing)) Then
                                        'Yes, the item is a wire.
                                        'Get the connectors of the wire
                                        Dim connectorManager As ConnectorManager = tryWire.ConnectorManager
                                        Dim connectors As ConnectorSet = Nothing
                                        If (Not (connectorManager Is Nothing)) Then
                                            Try
                                                connectors = connectorManager.Connectors
                                            Catch
                                            End Try
                                        End If
                                        If Not (connectors Is Nothing) Then
                                            ' Connectors are checked in order. Only the first
                                            ' connection found that belongs to the element is
                                            ' disconnected on each wire.
                                            For Each wireConnector As Connector In connectors
                                                'Does each connector have objects connected to it?
                                                If (wireConnector.IsConnected) Then
                                                    'Yes, item has object connected to it.
                                                    Dim refs As ConnectorSet = wireConnector.AllRefs()
                                                    'For every connector, verify if each connected item is the element to add to the system.
                                                    'Is connected item the element to add?
                                                    For Each refConnector As Connector In refs
                                                        If (refConnector.IsConnected) Then
                                                            ' A match means this wire end touches the element
                                                            ' being moved.
                                                            If (refConnector.Owner.Id = electricalelement.Id) Then
                                                                wasWire = True
                                                                wireConnector.DisconnectFrom(refConnector)
                                                                Exit For
                                                            End If
                                                        End If
                                                    Next
                                                    ' Leaves the connector loop for this wire after one
                                                    ' disconnect. Scanning then moves on to the next
                                                    ' wire.
                                                    If (wasWire) Then
                                                        Exit For
                                                    End If
                                                End If
                                            Next
                                        End If

                                    End If
                                Next
                            Catch
                                ' Any exception during removal or wire scanning only shows this
                                ' message. The loop continues with the next system, and the
                                ' transaction is still committed.
                                MsgBox("Error removing stuff")
                            End Try
                        End If
                    Next
                End If
            End If
        Next

        ' Commits the removals. The same Transaction object is then restarted for the adding pass.
        t1.Commit()
        ' Everything done from here until CommitMerge belongs to this second transaction.
        t1.Start()

        ' Finds the first selected element that still lies on the chosen circuit. That element
        ' supplies the ElectricalSystem object to add to.
        For Each electricalelement In electricalElementSet
            If TypeOf electricalelement Is Autodesk.Revit.DB.FamilyInstance Then
                Dim newFamilyInstance As FamilyInstance = TryCast(electricalelement, FamilyInstance)
                Dim myMEPModel = newFamilyInstance.MEPModel
                Dim MEPSystems As HashSet(Of ElectricalSystem) = If(myMEPModel Is Nothing, Nothing, CType(myMEPModel.GetElectricalSystems, HashSet(Of ElectricalSystem)))
                If (MEPSystems Is Nothing) Then
                Else
                    'Element is conected to a system!
                    For Each elSystem In MEPSystems
                        ' Only the chosen circuit matches, because all other circuits were removed
                        ' in the first pass.
                        If ((elSystem).Id.Value.ToString = CircuitsList(iCircuitSelection)) Then
                            'elsystem is the system to merge to
                            'electricalelementset holds all the elements to add to the circuit
                            Dim passSet = electricalElementSet
                            ' passSet is the same ElementSet object as electricalElementSet, so
                            ' each Erase below also shrinks the selection set itself. The loop walks
                            ' a copy, as a set must not change while it is walked.
                            For Each passElement As Element In passSet.Cast(Of Element).ToList()
                                If (TypeOf passElement Is FamilyInstance) Then
                                    'Is the element already connected to the system?  If so, erase it from the set.
                                    If (elSystem.Elements.Contains(passElement)) Then
                                        ' Members already on the circuit are dropped so that
                                        ' AddToCircuit receives only new members.
                                        passSet.Erase(passElement)
                                    Else
                                        'Is there at least one electrical connector allowing the element to be connected to a system?
                                        Dim HasConnector = HasElectricalConnector(TryCast(passElement, FamilyInstance))
                                        If Not (HasConnector) Then
                                            ' Elements without an electrical connector cannot join
                                            ' a circuit and are dropped.
                                            passSet.Erase(passElement)
                                        End If
                                    End If

                                End If
                            Next
                            ' Empty when every selected instance was already on the circuit or had
                            ' no electrical connector.
                            If (passSet.IsEmpty) Then
                                MsgBox("No electrical elements to add.")
                                'Else proceed, since passSet only contains elements to add.
                            Else

                                Try
                                    ' AddToCircuit reports failure either by returning False or by
                                    ' throwing. The two cases show different messages.
                                    If Not (elSystem.AddToCircuit(passSet)) Then
                                        MsgBox("Tried unsuccessfully to add elements.  You may have selected a light fixture connected to a switch system.  This is a known limitation in the Revit API.  Also, connector poles must be compatible")
                                    Else
                                        MsgBox("Successfully added elements!")
                                    End If
                                Catch
                                    MsgBox("Could not add all elements to circuit.  Verify connector voltage and poles match.")
                                End Try
                            End If
                            ' Leaves both loops after the first match, so AddToCircuit runs at
                            ' most once per click.
                            GoTo CommitMerge
                        End If
                    Next
                End If
            End If
        Next
' Reached either through the GoTo or after the loops finish with no selected element on the chosen
' circuit. In both cases the second transaction is committed and the dialog closes.
CommitMerge:
        t1.Commit()
        Me.Close()
    End Sub
    ''' <summary>
    ''' Returns True as soon as one connector reports the electrical domain. It returns False when
    ''' the element has no MEP model, has no electrical connector, or the connector lookup throws.
    ''' </summary>
    Private Shared Function HasElectricalConnector(fi As FamilyInstance) As Boolean
        Dim ReturnCode As Boolean = False

        Dim mepmodel = fi.MEPModel

        If (mepmodel Is Nothing) Then
            Return ReturnCode
        End If

        Dim cm As ConnectorManager

        cm = mepmodel.ConnectorManager
        Try

            Dim elConnector As Connector
            ' An exception while enumerating keeps the value gathered so far. It is False unless
            ' an electrical connector was already found.
            For Each elConnector In cm.Connectors()
                If (elConnector.Domain = DB.Domain.DomainElectrical) Then
                    ReturnCode = True
                    Exit For
                End If
            Next

        Catch ex As Exception

        End Try

        Return ReturnCode

    End Function
    ''' <summary>
    ''' Like HasElectricalConnector, but only counts connectors that are not yet connected. It
    ''' returns True only when at least one unused connector is electrical.
    ''' </summary>
    Private Shared Function VerifyUnusedConnectors(ByVal fi As FamilyInstance) As Boolean
        Dim ReturnCode As Boolean = False

        Dim mepmodel = fi.MEPModel

        ' Double check that a MEPModel exists before trying to use it.
        If (mepmodel Is Nothing) Then
            Return ReturnCode
        End If

        Dim cm As ConnectorManager = mepmodel.ConnectorManager
        Dim uc As ConnectorSet

        Try
            ' If reading UnusedConnectors throws, the result is False.
            uc = cm.UnusedConnectors
        Catch e As Exception
            Return ReturnCode
        End Try

        ' Verify that there is at Least 1 UnusedConnector
        If (Not uc Is Nothing) Then
            ' An empty set skips the loop, and the result stays False.
            If (Not uc.IsEmpty) Then
                For Each cntr As Connector In uc
                    If cntr.Domain = DB.Domain.DomainElectrical Then
                        ReturnCode = True
                        Exit For
                    End If
                Next
            End If
        End If
        Return ReturnCode
    End Function

    ''' <summary>
    ''' Builds the circuit list from the current selection before the dialog is shown. Circuit
    ''' family instances add every system they belong to, and selected circuit elements add
    ''' themselves.
    ''' </summary>
    Sub New(ByVal revitUIApp As UIApplication)
        'Set member variable to Revit UI application.
        MyApp = revitUIApp
        InitializeComponent()
        ' Clears the status, so "PickPanel" is seen only after SelectPanelButton is used.
        StatusCommand = ""

        'Set a UIDocument object to the active UI Revit document.
        'The UIDocument object is the Revit document seen visually on your monitor.
        Dim UIdoc As UIDocument = MyApp.ActiveUIDocument

        'Set a Document object to the UIDocument above.
        Dim myDoc As Document = MyApp.ActiveUIDocument.Document

        'Fill in the circuits list with unique selected circuits.
        Dim numberCircuits As Integer = 0
        Dim cktName As String = ""
        Dim electricalelement As Element

        'Set a new IDlist variable to the list of elements selected in your drawing.
        Dim elGenIDList As System.Collections.Generic.ICollection(Of ElementId) = UIdoc.Selection.GetElementIds
        Dim electricalElementSet As New ElementSet
        ' The selection is read once here. The Merge handler reads it again on its own.
        For Each elementId1 In elGenIDList
            electricalElementSet.Insert(myDoc.GetElement(elementId1))
        Next

        ' Each circuit is added once, however many selected elements share it. The loop walks a copy,
        ' as the Erase below must not change the set while it is walked.
        For Each electricalelement In electricalElementSet.Cast(Of Element).ToList()

            If TypeOf electricalelement Is Autodesk.Revit.DB.FamilyInstance Then
                Dim newFamilyInstance As FamilyInstance = TryCast(electricalelement, FamilyInstance)
                Dim myMEPModel = newFamilyInstance.MEPModel

                Dim MEPSystems As HashSet(Of ElectricalSystem) = If(myMEPModel Is Nothing, Nothing, CType(myMEPModel.GetElectricalSystems, HashSet(Of ElectricalSystem)))
                If (MEPSystems Is Nothing) Then
                Else
                    'Element is conected to a system!
                    For Each elSystem In MEPSystems
                        Dim i As Integer
                        ' The search runs one slot past the last filled entry. That slot is still
                        ' Nothing and does not match a real id, so a new id leaves i at
                        ' numberCircuits + 1.
                        For i = 0 To numberCircuits
                            If CircuitsList(i) = elSystem.Id.Value.ToString Then
                                Exit For
                            End If
                        Next
                        ' Example: with ids "A" and "B" stored, numberCircuits is 2. A new id "C"
                        ' ends the search with i = 3, so it is stored at index 2 and
                        ' numberCircuits becomes 3.
                        If (i > numberCircuits) Then
                            ' It is a new circuit added to the list
                            CircuitsList(numberCircuits) = elSystem.Id.Value.ToString
                            ' The list shows the panel name and circuit number joined by "-",
                            ' while CircuitsList keeps the id at the same index.
                            cktName = elSystem.PanelName + "-" + elSystem.CircuitNumber
                            numberCircuits = numberCircuits + 1
                            CircuitsListBox.Items.Add(cktName)
                        End If
                    Next
                End If
            ElseIf (electricalelement.Category.Id.Value = BuiltInCategory.OST_ElectricalCircuit) Then
                'Not an electrical family instance?  Could be electrical system?
                Dim circuit As ElectricalSystem = TryCast(electricalelement, ElectricalSystem)
                ' Same search as above, applied to a circuit element that was selected directly.
                Dim i As Integer
                For i = 0 To numberCircuits
                    If CircuitsList(i) = circuit.Id.Value.ToString Then
                        Exit For
                    End If
                Next
                If (i > numberCircuits) Then
                    ' It is a new circuit added to the list
                    CircuitsList(numberCircuits) = circuit.Id.Value.ToString
                    numberCircuits += 1
                    cktName = circuit.PanelName + "-" + circuit.CircuitNumber
                    CircuitsListBox.Items.Add(cktName)
                End If
            Else
                ' Drops elements that are neither family instances nor circuits from this local
                ' set.
                electricalElementSet.Erase(electricalelement)
            End If
        Next
        ' Preselecting the first entry lets Merge run without an explicit pick. An empty list
        ' leaves SelectedIndex at -1.
        If (CircuitsListBox.Items.Count > 0) Then
            CircuitsListBox.SelectedIndex = 0
        End If
    End Sub

    Private Sub SelectPanelButton_Click(sender As Object, e As EventArgs) Handles SelectPanelButton.Click
        ' The caller reads StatusCommand after the dialog closes to learn that a panel pick was
        ' asked for.
        StatusCommandVariable = "PickPanel"
        Close()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Hidden from designer serialization so the form designer does not write this runtime value
    ''' into InitializeComponent.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property StatusCommand() As String
        Get
            Return StatusCommandVariable
        End Get
        Set(ByVal value As String)
            StatusCommandVariable = value
        End Set
    End Property
End Class
