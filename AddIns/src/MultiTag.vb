Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

''' <summary>
''' Tags the selection in the active view with the tag type the mode names: mechanical equipment for MechHex and
''' MechKey, lighting fixtures for Light2, Light3, LightType, LightTypeSwitch and LightCktSwitch. Each tag is placed
''' at its element's insertion point, by category and horizontal, as the circuit tag placer does.
''' </summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class MultiTag
    Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim UIDoc As UIDocument = revit.Application.ActiveUIDocument
        Dim Doc As Document = UIDoc.Document
        Dim Mode As String = message, Mech As Boolean = Mode.StartsWith("Mech")
        Dim Cat As BuiltInCategory = If(Mech, BuiltInCategory.OST_MechanicalEquipment, BuiltInCategory.OST_LightingFixtures)
        Dim TagType As Element = New FilteredElementCollector(Doc).OfCategory(If(Mech, BuiltInCategory.OST_MechanicalEquipmentTags, BuiltInCategory.OST_LightingFixtureTags)).OfClass(GetType(FamilySymbol)).FirstOrDefault(Function(s) s.Name = Mode)
        If TagType Is Nothing Then
            MsgBox("Load the tag type " & message & " first.", MsgBoxStyle.ApplicationModal, "Multi Tag")
            Return Result.Cancelled
        End If
        Dim Tagged As Integer = 0
        Using Trans As New Transaction(Doc, "Multi Tag " & message)
            Trans.Start()
            For Each Id As ElementId In UIDoc.Selection.GetElementIds()
                Dim Elem As Element = Doc.GetElement(Id)
                Dim Loc As LocationPoint = TryCast(Elem.Location, LocationPoint)
                If Loc Is Nothing OrElse Elem.Category Is Nothing OrElse Elem.Category.Id.Value <> Cat Then Continue For
                IndependentTag.Create(Doc, Doc.ActiveView.Id, New Reference(Elem), False, TagMode.TM_ADDBY_CATEGORY, TagOrientation.Horizontal, Loc.Point).ChangeTypeId(TagType.Id)
                Tagged += 1
            Next
            Trans.Commit()
        End Using
        If Tagged = 0 Then MsgBox("Select " & If(Mech, "mechanical equipment", "lighting fixtures") & " first.", MsgBoxStyle.ApplicationModal, "Multi Tag")
        Return Result.Succeeded
    End Function
End Class
