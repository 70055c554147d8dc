Option Strict Off
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Windows.Forms

<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.NoCommandData)> _
Public Class InspectSelection : Implements IExternalCommand
    Public Function Execute(ByVal revit As ExternalCommandData, _
                            ByRef message As String, ByVal elements As ElementSet) As Result _
                            Implements IExternalCommand.Execute

        ' Gets the active document and its current selection. The command never starts a
        ' transaction, so it only reads the model and reports through message boxes.
        Dim UIapp As UIApplication = revit.Application
        Dim UIdoc As UIDocument = UIapp.ActiveUIDocument
        Dim Currentdoc As Document = UIapp.ActiveUIDocument.Document
        Dim IThing As Element
        Dim acSelElements As ICollection(Of ElementId) = UIdoc.Selection.GetElementIds
        Dim FinalReducedList As New ElementSet
        ' Turns each selected id into its element. With nothing selected the set stays empty and
        ' the Else branch shows the prompt instead.
        For Each SelectedID As ElementId In acSelElements
            FinalReducedList.Insert(Currentdoc.GetElement(SelectedID))
        Next

        If FinalReducedList.Size > 0 Then
            For Each IThing In FinalReducedList
                ' Each element has its own Try, so an exception on one element is shown as a
                ' message and the loop goes on to the next selected element.
                Try
                    Dim InitialWall As Wall = TryCast(IThing, Wall)

                    Dim InitialSweep As WallSweep = TryCast(IThing, WallSweep)
                    If InitialWall IsNot Nothing Then
                        ' The layers come from the wall's type, not the wall instance, so every
                        ' wall of the same type reports the same structure.
                        Dim comStruc As CompoundStructure = _
                            InitialWall.WallType.GetCompoundStructure()
                        Dim allLayers As IList(Of CompoundStructureLayer) = comStruc.GetLayers()
                        Dim thickLayer As Double
                        Dim thickLayerID As ElementId
                        ' Each pass overwrites both variables, so after the loop they hold the
                        ' material id and width of the last layer in the list.
                        For Each layer As CompoundStructureLayer In allLayers
                            thickLayerID = layer.MaterialId
                            thickLayer = layer.Width
                        Next layer

                        ' Get geometry of wall and iterate through faces
                        Dim geoOptions As New Options()
                        ' Asks for references on the returned faces, which a face needs before it
                        ' can serve as a reference for other API calls.
                        geoOptions.ComputeReferences = True
                        Dim vWallGeometry As GeometryElement = InitialWall.Geometry(geoOptions)
                        Dim geoObj As GeometryObject
                        For Each geoObj In vWallGeometry
                            ' Test geo object for solid
                            Dim wallAsSolid As Solid = TryCast(geoObj, Solid)
                            ' Skips geometry objects that are not solids, such as curves or nested
                            ' instances, because only solids expose faces.
                            If wallAsSolid Is Nothing Then
                                Continue For
                            End If

                            ' iterate through all faces in solid
                            For Each face As Face In wallAsSolid.Faces
                                ' Shows one message box per face, so a plain box-shaped wall solid
                                ' with six faces stops the user six times.
                                If TypeOf face Is PlanarFace Then
                                    Dim PlanerFace As PlanarFace = TryCast(face, PlanarFace)
                                    MsgBox("Found Planar Face")
                                Else
                                    MsgBox("Found non-Planar Face")
                                End If

                            Next face
                        Next geoObj
                    End If
                    ' Shown once per selected element, whether or not that element was a wall.
                    MsgBox("Now What?")
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try

            Next

        Else
            MsgBox("No elements selected.", MsgBoxStyle.ApplicationModal, "Select Elements")
        End If

        Return Result.Succeeded
    End Function
End Class
