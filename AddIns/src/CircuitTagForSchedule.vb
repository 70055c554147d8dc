Imports System.Runtime.InteropServices
Imports System.Windows.Forms.Application
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Electrical

''' <summary>
''' Writes a feeder tag onto every power circuit in the active document. The tag is the
''' circuit's breaker rating and its hot-plus-neutral conductor count, joined by a period. A
''' manual transaction is opened before the user chooses between overwriting every tag or
''' filling only empty ones. Cancel rolls the transaction back untouched; otherwise every write
''' is committed together and a completion message follows. Many other circuit values are read
''' into local strings along the way, but only the rating and the conductor count reach the
''' written tag.
''' </summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.[Manual])>
<Journaling(JournalingMode.UsingCommandData)>
Public Class CircuitTagForSchedule : Implements Autodesk.Revit.UI.IExternalCommand

    Public Declare Function SetForegroundWindow Lib "user32" (
                                 ByVal hWnd As Long) As Long

    ''' <summary>
    ''' Returns Cancelled only when the user presses Cancel; every other path returns Succeeded,
    ''' even when no circuit carries a FeederTag parameter.
    ''' </summary>
    Public Function Execute(revit As ExternalCommandData,
                     ByRef message As String,
                     elements As ElementSet) As Autodesk.Revit.UI.Result _
                     Implements IExternalCommand.Execute


        Dim uiApp As UIApplication = revit.Application
        Dim Doc As Document = uiApp.ActiveUIDocument.Document
        ' The collector spans the whole document, not the active view or the selection, so
        ' every circuit in the model is visited.
        Dim fec As New FilteredElementCollector(Doc)
        Dim FECollection = fec.OfCategory(BuiltInCategory.OST_ElectricalCircuit).ToElements
        Dim Element As Element
        Dim tx As New Transaction(Doc, "Set Circuit FeederTag")
        tx.Start()
        ' Numbers handed out to circuits whose number reads "<unnamed>". It starts at 1 and
        ' rises once per such circuit, in collection order.
        Dim counter As Integer = 1


        ' Yes overwrites every FeederTag and No writes only where the tag is empty. The answer
        ' is checked again for each parameter inside the loop below.
        Dim myDialogResult = MessageBox.Show("Update ALL circuit feeder tags?" & vbNewLine & vbNewLine & " Press 'No' to update only unassigned feeder tags", _
                                             "Assign Circuit Feeder Tags", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)

        If myDialogResult = Windows.Forms.DialogResult.Cancel Then
            ' The transaction was started before the prompt, so it must be rolled back here or
            ' it would be left open when the command exits.
            tx.RollBack()
            Return Result.Cancelled
        End If

        For Each Element In FECollection
            Dim Circuit As ElectricalSystem = TryCast(Element, ElectricalSystem)
            ' Only circuits whose system type text is exactly PowerCircuit are tagged; other
            ' circuits in the category pass through untouched.
            If Circuit.SystemType.ToString = "PowerCircuit" Then


                Dim panelname = "", circuitnumber = "", voltage = "", rating = "", poles = "", load_classification = "", _
                    load_name = "", load_length = "", demand_load = "", catalogcable = "", wire_size = "", cableform = "", _
                    phaseA = "", phaseB = "", phaseC = "", parentID As String = ""


                panelname = "Not found"
                circuitnumber = "Not found"
                voltage = "Not found"
                rating = ""
                poles = "Not found"
                load_name = ""
                demand_load = ""
                load_length = ""
                catalogcable = ""
                wire_size = ""
                cableform = ""
                phaseA = ""
                phaseB = ""
                phaseC = ""

                'This is the ID for the panel circuits modeled in children
                parentID = ""


                panelname = Circuit.PanelName
                ' A circuit with no panel name is recorded as "Utility" rather than left
                ' empty.
                If panelname = Nothing Then panelname = "Utility"
                circuitnumber = Circuit.CircuitNumber
                If circuitnumber = "<unnamed>" Then
                    ' Unnamed circuits take the running counter instead; the third unnamed
                    ' circuit met gets "3".
                    circuitnumber = counter
                    counter = counter + 1
                End If
                ' The raw value is divided by 10.76391 and rounded to a whole number. For
                ' example, a reading of 2582.3 gives about 239.9, stored as "240". The three
                ' phase loads below use the same scaling.
                voltage = Math.Round(Val(Circuit.Voltage) / 10.76391, 0)
                rating = Circuit.Rating
                poles = Circuit.PolesNumber
                load_name = Circuit.LoadName
                demand_load = Math.Round(Val(Circuit.ApparentLoad) / 10.76391, 0)
                phaseA = Math.Round(Val(Circuit.ApparentLoadPhaseA) / 10.76391, 0)
                phaseB = Math.Round(Val(Circuit.ApparentLoadPhaseB) / 10.76391, 0)
                phaseC = Math.Round(Val(Circuit.ApparentLoadPhaseC) / 10.76391, 0)
                load_classification = Circuit.LoadClassifications.ToString
                ' If reading the length or the base equipment id throws, all three values are
                ' blanked and processing of the circuit continues.
                Try
                    load_length = Circuit.Length
                    cableform = ""
                    parentID = CType(Circuit, MEPSystem).BaseEquipment.Id.Value.ToString()
                Catch ex As Exception
                    load_length = ""
                    cableform = ""
                    parentID = ""
                End Try



                catalogcable = ""
                wire_size = Circuit.RunsNumber
                Dim hots = Circuit.HotConductorsNumber
                Dim neutrals = Circuit.NeutralConductorsNumber
                Dim Ground = Circuit.GroundConductorsNumber
                Dim CircuitItemNumber = Circuit.Id.Value.ToString()
                ' Ground conductors are left out of the count. For example, 3 hots and 1
                ' neutral give 4, so a circuit rated 20 gets the tag "20.4".
                Dim conductors As Integer = Val(hots) + neutrals

                ' Walks every parameter of the circuit and acts only on the one whose
                ' definition name is FeederTag.
                Dim pso As ParameterSetIterator = Element.Parameters.GetEnumerator
                While pso.MoveNext
                    Dim para As Parameter = TryCast(pso.Current, Parameter)
                    Dim pname = para.Definition.Name
                    Select Case pname
                        Case "FeederTag"
                            Dim s = rating & "." & conductors
                            If myDialogResult = Windows.Forms.DialogResult.Yes Then
                                Dim creturn = para.Set(s)
                            ElseIf para.AsString = "" Then
                                Dim creturn = para.Set(s)
                            End If
                    End Select
                End While

            End If
        Next
        ' A single commit after the loop, so every tag written in this run lands as one
        ' change.
        tx.Commit()
        MsgBox("Done setting circuit feeder tags.", MsgBoxStyle.OkOnly, "Circuit Tag")
        Return Result.Succeeded
    End Function

End Class
