Imports System.IO
Imports Autodesk.Revit.DB

Partial Public Class PLink

    ''' <summary>
    ''' The auto-sync updater (GUID AA43510F-...) that the Auto-Updates button registers: after a committed change to
    ''' linked elements it pushes their parameter-set values across each link, from source to destination, or back
    ''' from the destination when that is what changed, and links added elements by the saved match rules. Nested in
    ''' PLink, as it works through the linker's own routines on a linker made for the changed model.
    ''' </summary>
    Public Class PlinkUpdater
        Implements IUpdater

        ReadOnly MyUpdaterId As UpdaterId

        Public Sub New(ActiveAddInId As AddInId)
            MyUpdaterId = New UpdaterId(ActiveAddInId, New Guid("AA43510F-38CB-4980-844C-72174A674DFF"))
        End Sub

        Public Sub Execute(data As UpdaterData) Implements IUpdater.Execute
            Using Linker As New PLink(data.GetDocument(), "RFProjects")
                Linker.LoadMapsWithoutForm()
                Linker.SyncChangedElements(data.GetModifiedElementIds(), data.GetAddedElementIds())
            End Using
        End Sub

        Public Function GetAdditionalInformation() As String Implements IUpdater.GetAdditionalInformation
            Return "Parameter Linker: keeps the parameter values of linked elements in step."
        End Function

        Public Function GetChangePriority() As ChangePriority Implements IUpdater.GetChangePriority
            Return ChangePriority.FloorsRoofsStructuralWalls
        End Function

        Public Function GetUpdaterId() As UpdaterId Implements IUpdater.GetUpdaterId
            Return MyUpdaterId
        End Function

        Public Function GetUpdaterName() As String Implements IUpdater.GetUpdaterName
            Return "Parameter Linker Auto-Update"
        End Function
    End Class

    ''' <summary>What Load reads, for a linker that is not shown: the open models and the maps file.</summary>
    Friend Sub LoadMapsWithoutForm()
        For Each EachDoc As Document In MyApp.Application.Documents
            Dim NewDocNameMap As New DocumentNameMap With {.CentralName = GetDocCentralName(EachDoc), .LocalDocName = Path.GetFileName(EachDoc.PathName), .DocumentSource = EachDoc}
            If Not GlobalDocsMapList.Contains(NewDocNameMap) Then GlobalDocsMapList.Add(NewDocNameMap)
        Next
        Dim CurrentFilePath As String = GetPLinkFilePath()
        Dim AllParamMapsAndRules As List(Of Object) = ReadElementAndParameterMapsFromTextFile(CurrentFilePath)
        DateMapsFileLastModified = New FileInfo(CurrentFilePath).LastWriteTime
        If AllParamMapsAndRules Is Nothing Then Exit Sub
        AllParameterMaps = CType(AllParamMapsAndRules(0), List(Of ParameterMap))
        OrigParameterMaps = New List(Of ParameterMap)(AllParameterMaps)
        AllElementMaps = CType(AllParamMapsAndRules(1), List(Of ElementMap))
        OrigElementMaps = New List(Of ElementMap)(AllElementMaps)
        AllMatchElementRules = CType(AllParamMapsAndRules(2), List(Of MatchElementsRule))
        OrigMatchElementRules = New List(Of MatchElementsRule)(AllMatchElementRules)
    End Sub

    ''' <summary>The update alone (the PLinker command's "UpdateOnly"): every link's values pushed, as Update All does.</summary>
    Friend Sub RunUpdateOnly()
        LoadMapsWithoutForm()
        UpdateAllElementMapsButton_Click(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Links added elements by the match rules, then copies the values of each link whose source changed (or, when
    ''' only its destination changed, back from the destination) inside the change that is being committed.
    ''' </summary>
    Private Sub SyncChangedElements(Modified As ICollection(Of ElementId), Added As ICollection(Of ElementId))
        If Added.Count > 0 And AllMatchElementRules.Count > 0 Then AddLinksFromSavedRules(False)
        Dim Changed As New List(Of String)
        For Each Id As ElementId In Modified.Concat(Added)
            Changed.Add(Id.ToString())
        Next
        For Each Map As ElementMap In AllElementMaps.ToList()
            Dim SourceDoc As Document = GetDocumentFromDocumentName(Map.SourceDocumentName)
            Dim DestinationDoc As Document = GetDocumentFromDocumentName(Map.DestinationDocumentName)
            Dim SourceChanged As Boolean = SourceDoc.Equals(MyDoc) And Changed.Contains(Map.SourceID)
            Dim DestinationChanged As Boolean = DestinationDoc.Equals(MyDoc) And Changed.Contains(Map.DestinationID)
            If SourceChanged Then
                AllParameterMaps = FillParameterValuePairsFromElement(SourceDoc.GetElement(Map.SourceUniqueID), SourceDoc, AllParameterMaps, Map.SourceParameterSet)
                SetElementParametersFromMappedValues(DestinationDoc.GetElement(Map.DestinationUniqueID), DestinationDoc, AllParameterMaps, Map.DestinationParameterSet, Nothing)
            ElseIf DestinationChanged Then
                AllParameterMaps = FillParameterValuePairsFromElement(DestinationDoc.GetElement(Map.DestinationUniqueID), DestinationDoc, AllParameterMaps, Map.DestinationParameterSet)
                SetElementParametersFromMappedValues(SourceDoc.GetElement(Map.SourceUniqueID), SourceDoc, AllParameterMaps, Map.SourceParameterSet, Nothing)
            End If
        Next
    End Sub
End Class
