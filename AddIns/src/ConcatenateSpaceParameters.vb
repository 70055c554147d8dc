Imports Autodesk.Revit.UI
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB

''' <summary>
''' Manual transaction mode means the command opens and commits its own Transaction, so every
''' renumbered space lands in one undoable step.
''' </summary>
<Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)>
<Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class ConcatenateSpaceParameters
    Implements IExternalCommand
    Public Function Execute(revit As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim uiApp As Autodesk.Revit.UI.UIApplication = revit.Application
        Dim ActiveDoc As Autodesk.Revit.DB.Document = uiApp.ActiveUIDocument.Document

        Dim SpaceTransaction As Autodesk.Revit.DB.Transaction
        SpaceTransaction = New Transaction(ActiveDoc, "Concatenate Space Parameters")
        ' The transaction has to be running before any parameter Set call below, and it stays open
        ' across the whole loop.
        SpaceTransaction.Start()

        'Get all the spaces
        Dim collector As New FilteredElementCollector(ActiveDoc)
        Dim ECF As New ElementCategoryFilter(BuiltInCategory.OST_MEPSpaces)
        ' Passing True inverts the class filter, so the AND keeps space instances from the
        ' category and drops their element types.
        Dim ECFT As New ElementClassFilter(GetType(ElementType), True)
        Dim ECFand As New LogicalAndFilter(ECF, ECFT)
        collector.WherePasses(ECFand)
        ' Any exception ends the loop early, is shown to the user, and rolls back every change
        ' made so far.
        Try
            For Each oElem As Element In collector
                Dim HVACSpace As Mechanical.Space = TryCast(oElem, Mechanical.Space)
                If Not HVACSpace Is Nothing Then
                    'Lookup parameters
                    Dim HVACSystem As String = ""
                    Dim EnergyLevel As String = ""
                    Dim HVACMechanicalZone As String = ""
                    Dim EnergyZoneType As String = ""
                    Dim EnergyOrderNumber As String = ""
                    Dim Comments As String = ""
                    Dim NumberCurrent As String = ""

                    Dim parm1 As Parameter = HVACSpace.LookupParameter("HVAC System")
                    Dim parm2 As Parameter = HVACSpace.LookupParameter("Energy Level ID")
                    Dim parm3 As Parameter = HVACSpace.LookupParameter("HVAC Mechanical Zone")
                    Dim parm4 As Parameter = HVACSpace.LookupParameter("Energy Zone Type")
                    Dim parm5 As Parameter = HVACSpace.LookupParameter("Energy Order Number")
                    Dim parm6 As Parameter = HVACSpace.LookupParameter("Comments")
                    Dim parm7 As Parameter = HVACSpace.LookupParameter("Number")

                    ' Each part starts as an empty string, so a space without that parameter
                    ' contributes nothing to the new number.
                    If Not parm1 Is Nothing Then
                        HVACSystem = parm1.AsString
                    End If
                    If Not parm2 Is Nothing Then
                        EnergyLevel = parm2.AsString
                    End If
                    If Not parm3 Is Nothing Then
                        HVACMechanicalZone = parm3.AsString
                    End If
                    If Not parm4 Is Nothing Then
                        EnergyZoneType = parm4.AsString
                    End If
                    If Not parm5 Is Nothing Then
                        EnergyOrderNumber = parm5.AsString
                    End If
                    If Not parm6 Is Nothing Then
                        Comments = parm6.AsString
                    End If

                    ' Parts are joined with fixed separators, e.g. System "AHU1", Level "L2", Zone
                    ' "Z3", Type "C", Order "05", Comments "" give "AHU1 L2-Z3 C05 " with a
                    ' trailing space; empty parts still leave their separators behind.
                    Dim NewNumber As String = HVACSystem + " " + EnergyLevel + "-" + HVACMechanicalZone + " " + EnergyZoneType + EnergyOrderNumber + " " + Comments
                    ' Spaces without a Number parameter have their values read but are left
                    ' unchanged.
                    If Not parm7 Is Nothing Then
                        parm7.Set(NewNumber)
                    End If
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message, vbOKOnly + vbApplicationModal, "Error")
            SpaceTransaction.RollBack()
            message = ex.Message
            Return Result.Failed
        End Try

        SpaceTransaction.Commit()

        ' The completion message appears only when no error interrupted the loop.
        MsgBox("Completed concatenation of Number = 'HVAC System' + 'Energy Level ID' + 'HVAC Mechanical Zone' + 'Energy Zone Type' + 'Energy Order Number' + 'Comments' for all spaces in the model.", vbOKOnly + vbApplicationModal, "Completed.")

        ' Success is reported only when every space was processed without error.
        Return Result.Succeeded
    End Function
End Class
