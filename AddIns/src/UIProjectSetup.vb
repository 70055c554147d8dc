Option Strict On

Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Microsoft.VisualBasic.FileIO

Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds one HTML page as a single string: a title block, a count line, a header row and one
    ''' bordered row per collected revision entry. It then hands the page to ReportViewer and shows
    ''' it modally, so the caller must fill GlobalListOfRevisionToReport first.
    ''' </summary>
    Private Sub DisplayRevisionReport()
        Dim strFilename As String = MyDoc.PathName
        ' Percentage width applied to every cell; there are thirteen columns, so 13 × 8 gives 104
        ' percent of the inner table's width.
        Dim strCellWidth As String = "8"
        Dim strHTML As String = "<HTML>"
        strHTML &= "<head><meta http-equiv=""Content-Type"" content=""text/html; charset=utf-8""><style type=""text/css"">BODY { border-style:none;} .RoundedShadow{border-radius: 14px;box-shadow: 4px 4px 10px #888888;}.SquareShadow{box-shadow: 4px 4px 10px #888888;} </style>"
        strHTML &= "<TITLE>RF Revision Report</TITLE></head><BODY bgcolor=""#ffffff"">"
        strHTML &= "<div align=""center""><table style=""width: 100%; vertical-align: CENTER; border-collapse: collapse; "" bgcolor=""#ffffff"" style=""text-align: Left; width: 100%;"" border=""0"" cellpadding=""3"" cellspacing=""0"">"
        strHTML &= "<tbody>"
        strHTML &= "<tr>"
        strHTML &= "<td style=""width: 100%; vertical-align: CENTER;"">"
        ' The document path goes into the heading as it is, with no escaping, and is followed by a
        ' smaller-font subtitle span inside the h1.
        strHTML &= "<h1 align=""center"" style=""font-family:Arial;font-size:11pt;font-weight:normal""><b><i><span style=""color:red;"">R</span><span style=""color:blue;"">F</span></i> Revision Report</b><BR><span style="" font-size:8pt; "">" & strFilename & "</h1>"
        strHTML &= "</td>"
        strHTML &= "</tr>"
        strHTML &= "<tr>"
        strHTML &= "<td style=""width: 100%; vertical-align: CENTER;"">"
        ' The count covers every entry in the list, so it always matches the number of data rows
        ' written below.
        strHTML &= "<h1 align=""left"" style=""font-family:Arial;font-size:11pt;font-weight:normal""><b>REVISION CLOUDS FOUND: " & CStr(GlobalListOfRevisionToReport.Count) & "</b><hr></h1>"
        strHTML &= "</td>"
        strHTML &= "</tr>"
        strHTML &= "<tr>"
        strHTML &= "<td style=""width: 100%; vertical-align: CENTER;"">"
        ' A nested table inside the outer layout cell holds the header row and the data rows; it
        ' is closed by the first pair of table tags after the loop.
        strHTML &= "<div align=""center""><table style=""width: 100%; vertical-align: CENTER; border-collapse: collapse; "" bgcolor=""#ffffff"" style=""text-align: Left; width: 100%;"" border=""0"" cellpadding=""3"" cellspacing=""0"">"
        strHTML &= "<tbody>"
        strHTML &= "<tr>"
        strHTML &= "<td style=""width: " & strCellWidth & "%; vertical-align: CENTER; border: 1px solid black;"">"
        strHTML &= "SHEET NUMBER"
        strHTML &= "</td>"
        strHTML &= "<td style=""width: " & strCellWidth & "%; vertical-align: CENTER; border: 1px solid black;"">"
        strHTML &= "SHEET NAME"
        strHTML &= "</td>"
        strHTML &= "<td style=""width: " & strCellWidth & "%; vertical-align: CENTER; border: 1px solid black;"">"
        strHTML &= "DETAIL NUMBER"
        strHTML &= "</td>"
        strHTML &= "<td style=""width: " & strCellWidth & "%; vertical-align: CENTER; border: 1px solid black;"">"
        strHTML &= "VIEW TITLE"
        strHTML &= "</td>"
        strHTML &= "<td style=""width: " & strCellWidth & "%; vertical-align: CENTER; border: 1px solid black;"">"
        strHTML &= "ELEMENTID"
        strHTML &= "</td>"
        strHTML &= "<td style=""width: " & strCellWidth & "%; vertical-align: CENTER; border: 1px solid black;"">"
        strHTML &= "REVISION NUMBER"
        strHTML &= "</td>"
        strHTML &= "<td style=""width: " & strCellWidth & "%; vertical-align: CENTER; border: 1px solid black;"">"
        strHTML &= "REVISION DESCRIPTION"
        strHTML &= "</td>"
        strHTML &= "<td style=""width: " & strCellWidth & "%; vertical-align: CENTER; border: 1px solid black;"">"
        strHTML &= "REVISION DATE"
        strHTML &= "</td>"
        strHTML &= "<td style=""width: " & strCellWidth & "%; vertical-align: CENTER; border: 1px solid black;"">"
        strHTML &= "ISSUED TO"
        strHTML &= "</td>"
        strHTML &= "<td style=""width: " & strCellWidth & "%; vertical-align: CENTER; border: 1px solid black;"">"
        strHTML &= "ISSUED BY"
        strHTML &= "</td>"
        strHTML &= "<td style=""width: " & strCellWidth & "%; vertical-align: CENTER; border: 1px solid black;"">"
        strHTML &= "MARK"
        strHTML &= "</td>"
        strHTML &= "<td style=""width: " & strCellWidth & "%; vertical-align: CENTER; border: 1px solid black;"">"
        strHTML &= "COMMENTS"
        strHTML &= "</td>"
        strHTML &= "<td style=""width: " & strCellWidth & "%; vertical-align: CENTER; border: 1px solid black;"">"
        strHTML &= "CREATED BY"
        strHTML &= "</td>"
        strHTML &= "</tr>"

        ' Rows are sorted by sheet number, then by detail number, both compared as text, so sheet
        ' "A10" comes before "A2". Field values are written into cells without HTML escaping.
        For Each ItemOfRev As RevisionToReport In (From c As RevisionToReport In GlobalListOfRevisionToReport Order By c.SheetNumber, c.ViewportDetailNumber)
            strHTML &= "<tr>"
            strHTML &= "<td style=""width: " & strCellWidth & "%; vertical-align: CENTER; border: 1px solid black;"">"
            strHTML &= ItemOfRev.SheetNumber
            strHTML &= "</td>"
            strHTML &= "<td style=""width: " & strCellWidth & "%; vertical-align: CENTER; border: 1px solid black;"">"
            strHTML &= ItemOfRev.SheetName
            strHTML &= "</td>"
            strHTML &= "<td style=""width: " & strCellWidth & "%; vertical-align: CENTER; border: 1px solid black;"">"
            strHTML &= ItemOfRev.ViewportDetailNumber
            strHTML &= "</td>"
            strHTML &= "<td style=""width: " & strCellWidth & "%; vertical-align: CENTER; border: 1px solid black;"">"
            strHTML &= ItemOfRev.TempTitleOnSheet
            strHTML &= "</td>"
            strHTML &= "<td style=""width: " & strCellWidth & "%; vertical-align: CENTER; border: 1px solid black;"">"
            strHTML &= ItemOfRev.ElementID
            strHTML &= "</td>"
            strHTML &= "<td style=""width: " & strCellWidth & "%; vertical-align: CENTER; border: 1px solid black;"">"
            strHTML &= ItemOfRev.RevisionNumber
            strHTML &= "</td>"
            strHTML &= "<td style=""width: " & strCellWidth & "%; vertical-align: CENTER; border: 1px solid black;"">"
            strHTML &= ItemOfRev.RevisionName
            strHTML &= "</td>"
            strHTML &= "<td style=""width: " & strCellWidth & "%; vertical-align: CENTER; border: 1px solid black;"">"
            strHTML &= ItemOfRev.RevisionDate
            strHTML &= "</td>"
            strHTML &= "<td style=""width: " & strCellWidth & "%; vertical-align: CENTER; border: 1px solid black;"">"
            strHTML &= ItemOfRev.IssuedTo
            strHTML &= "</td>"
            strHTML &= "<td style=""width: " & strCellWidth & "%; vertical-align: CENTER; border: 1px solid black;"">"
            strHTML &= ItemOfRev.IssuedBy
            strHTML &= "</td>"
            strHTML &= "<td style=""width: " & strCellWidth & "%; vertical-align: CENTER; border: 1px solid black;"">"
            strHTML &= ItemOfRev.Mark
            strHTML &= "</td>"
            strHTML &= "<td style=""width: " & strCellWidth & "%; vertical-align: CENTER; border: 1px solid black;"">"
            strHTML &= ItemOfRev.Comments
            strHTML &= "</td>"
            strHTML &= "<td style=""width: " & strCellWidth & "%; vertical-align: CENTER; border: 1px solid black;"">"
            strHTML &= ItemOfRev.CreatedBy
            strHTML &= "</td>"
            strHTML &= "</tr>"
        Next

        strHTML &= "</tbody>"
        strHTML &= "</table>"
        strHTML &= "</td>"
        strHTML &= "</tr>"
        strHTML &= "</tbody>"
        strHTML &= "</table>"

        ' display in modal minimal Viewer Form

        Dim frmViewer As New ReportViewer(strHTML, MyApp)
        frmViewer.Text = "Revion Report"

        frmViewer.MechModelComboBox.Visible = False
        frmViewer.Label2.Visible = False
        frmViewer.CheckBoxHideNonIssues.Visible = False

        ' Blocks until the viewer is closed, so the report window must be dismissed before control
        ' returns to this form.
        frmViewer.ShowDialog()
    End Sub

    ''' <summary>
    ''' Collects every revision-cloud instance owned by the given view and builds one record per
    ''' cloud. Each record holds the sheet and viewport context passed in plus the cloud's revision
    ''' parameters. A record is appended to the shared list only when its "number: description" pair
    ''' matches the revision chosen in the combo box. No value is ever assigned to the return value.
    ''' </summary>
    Private Function AddToGlobalRevisionListFromView(ViewToReport As View, SheetName As String, SheetNumber As String, ViewportDetailNumber As String, TempTitleOnSheet As String) As Object

        ' The collector is scoped to the view's id, so only clouds owned by that view are
        ' returned. The class filter with inverted False keeps RevisionCloud elements, and the
        ' instance filter drops element types.
        Dim AllRevisionCloudPaths As ICollection(Of Element) = New FilteredElementCollector(MyDoc, ViewToReport.Id).WherePasses(New ElementClassFilter(GetType(Autodesk.Revit.DB.RevisionCloud), False)).WhereElementIsNotElementType.ToElements

        For Each RevCloud As Element In AllRevisionCloudPaths
            ' The class filter above guarantees every element is a RevisionCloud, so this cast
            ' always succeeds.
            Dim NewRevisionCloud As Autodesk.Revit.DB.RevisionCloud = TryCast(RevCloud, Autodesk.Revit.DB.RevisionCloud)

            Dim NewRevision As RevisionToReport
            ' A VB local declared inside a loop without an initializer keeps its value from the
            ' previous pass, so this reset clears every field left over from the prior cloud.
            NewRevision = Nothing
            NewRevision.ElementID = RevCloud.Id.ToString
            NewRevision.SheetNumber = SheetNumber
            NewRevision.SheetName = SheetName
            NewRevision.ViewportDetailNumber = ViewportDetailNumber
            ' When no sheet title is supplied, the view's own name is used. TempTitleOnSheet is a
            ' local copy, so the change lasts only for the rest of this call.
            If TempTitleOnSheet = "" Then TempTitleOnSheet = ViewToReport.Name
            NewRevision.TempTitleOnSheet = TempTitleOnSheet

            Dim RevName As String = ""
            ' Every parameter read below follows the same pattern: a missing parameter leaves an
            ' empty string, while a parameter that exists but has no string value gives whatever
            ' AsString returns.
            Dim ParamValue As Parameter = NewRevisionCloud.Parameter(BuiltInParameter.REVISION_CLOUD_REVISION_DESCRIPTION)
            If Not ParamValue Is Nothing Then RevName = ParamValue.AsString
            NewRevision.RevisionName = RevName

            Dim RevNumber As String = ""
            ParamValue = NewRevisionCloud.Parameter(BuiltInParameter.REVISION_CLOUD_REVISION_NUM)
            If Not ParamValue Is Nothing Then RevNumber = ParamValue.AsString
            NewRevision.RevisionNumber = RevNumber

            Dim RevDate As String = ""
            ParamValue = NewRevisionCloud.Parameter(BuiltInParameter.REVISION_CLOUD_REVISION_DATE)
            If Not ParamValue Is Nothing Then RevDate = ParamValue.AsString
            NewRevision.RevisionDate = RevDate

            Dim IssuedTo As String = ""
            ParamValue = NewRevisionCloud.Parameter(BuiltInParameter.REVISION_CLOUD_REVISION_ISSUED_TO)
            If Not ParamValue Is Nothing Then IssuedTo = ParamValue.AsString
            NewRevision.IssuedTo = IssuedTo

            Dim IssuedBy As String = ""
            ParamValue = NewRevisionCloud.Parameter(BuiltInParameter.REVISION_CLOUD_REVISION_ISSUED_BY)
            If Not ParamValue Is Nothing Then IssuedBy = ParamValue.AsString
            NewRevision.IssuedBy = IssuedBy

            Dim Mark As String = ""
            ParamValue = NewRevisionCloud.Parameter(BuiltInParameter.ALL_MODEL_MARK)
            If Not ParamValue Is Nothing Then Mark = ParamValue.AsString
            NewRevision.Mark = Mark

            Dim Comments As String = ""
            ParamValue = NewRevisionCloud.Parameter(BuiltInParameter.ALL_MODEL_INSTANCE_COMMENTS)
            If Not ParamValue Is Nothing Then Comments = ParamValue.AsString
            NewRevision.Comments = Comments

            Dim CreatedBy As String = "" 'try get create info
            ' Creator information comes from worksharing data. Any exception leaves CreatedBy
            ' empty, so the cloud is still reported, just without a creator.
            Try
                Dim CloudInfo As WorksharingTooltipInfo = WorksharingUtils.GetWorksharingTooltipInfo(MyDoc, NewRevisionCloud.Id)
                CreatedBy = CloudInfo.Creator
            Catch ex As Exception
                Dim ss As String = ""
            End Try
            NewRevision.CreatedBy = CreatedBy

            ' Builds the same text the revision combo box displays. For example, number "3" with
            ' description "Issued for Permit" gives "3: Issued for Permit", and only an exact
            ' match of the combo text keeps the record.
            Dim CombinedCheck As String = NewRevision.RevisionNumber & ": " & NewRevision.RevisionName

            If RevisionToManageComboBox.Text = CombinedCheck Then
                ' RevisionToReport is a structure, so Add stores a copy. Resetting NewRevision on
                ' the next pass cannot change entries already in the list.
                GlobalListOfRevisionToReport.Add(NewRevision)
            End If
        Next
    End Function

    Private Sub PhasedSpacesLinkLabel_LinkClicked(sender As Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles PhasedSpacesLinkLabel.LinkClicked
        ' Shows the instructions in an application-modal message box and changes nothing in the
        ' model.
        MsgBox("Due to Revit API limitations, ALL spaces will be created on the current view phase.  To create spaces on same phase as rooms, make sure you have phase mapping set up on your projects.  Open a view for each needed phase, and use the 'Only rooms in phase of current view' option in this tool for each of those views/phases.", MsgBoxStyle.ApplicationModal, "Phased Spaces Instructions")
    End Sub

    ''' <summary>
    ''' Marks the computed-position cell of every row that already has a real value, runs the
    ''' selected-cell computation, then clears the selection again. The linked-view lists are
    ''' refreshed only when viewport-location management is switched on.
    ''' </summary>
    Private Sub RecalcViewportPositionsForNewOrigin()
        ' Starting from an empty selection means the selection handed to RunComputeSelected is
        ' made up only of the cells marked in this loop.
        ManageViewsDataGridView.ClearSelection()
        Dim bolAtLeastOne As Boolean = False

        For Each RowItem As System.Windows.Forms.DataGridViewRow In ManageViewsDataGridView.Rows

            ' Column index 9 is the cell tested. Rows where it is Nothing, empty, or the "<not
            ' computed>" placeholder are skipped, so only rows with an existing value are
            ' recomputed.
            If Not RowItem.Cells(9).Value Is Nothing Then
                Dim CheckVal As String = RowItem.Cells(9).Value.ToString
                If CheckVal <> "" And CheckVal <> "<not computed>" Then
                    RowItem.Cells(9).Selected = True
                    bolAtLeastOne = True
                End If
            End If

        Next

        ' With no qualifying rows, nothing is computed and the grid is left with its selection
        ' cleared.
        If bolAtLeastOne = True Then
            RunComputeSelected()
            ManageViewsDataGridView.ClearSelection()
            ' Called only when the checkbox is checked, so the argument passed here is always
            ' True.
            If ManageViewportLocationsCheckBox.Checked = True Then RefreshLinkedViewsLists(ManageViewportLocationsCheckBox.Checked)
        End If

    End Sub

    ''' <summary>
    ''' The button's caption stores the layout state. When the caption reads Hide, the first column
    ''' takes all 100 units of width and the second gets 0. Otherwise both are set back to 50 each,
    ''' and the caption flips to describe the next click.
    ''' </summary>
    Private Sub MaximizeButton_Click(sender As Object, e As EventArgs) Handles MaximizeButton.Click
        Dim tlpColumns As System.Windows.Forms.TableLayoutColumnStyleCollection
        tlpColumns = TableLayoutPanel1.ColumnStyles

        If MaximizeButton.Text = "Hide 'per Project'" Then
            MaximizeButton.Text = "Show 'per Project'"
            tlpColumns(0).Width = 100.0F
            tlpColumns(1).Width = 0.0F
        Else
            MaximizeButton.Text = "Hide 'per Project'"
            tlpColumns(0).Width = 50.0F
            tlpColumns(1).Width = 50.0F
        End If

    End Sub


    Private Sub ComboBox_OriginSelector_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_OriginSelector.SelectedIndexChanged
        ' Skipped while DoneInitializing is False, so setting the initial origin does not run the
        ' coordinate report.
        If DoneInitializing = True Then RefreshCoordinateReport()
    End Sub

    Private Sub ShowLinkViewLocationsCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles ShowLinkViewLocationsCheckBox.CheckedChanged
        ' Passes the new checked state straight through, and only after initialization has
        ' finished.
        If DoneInitializing = True Then ToggleShowLinkedViewLocations(ShowLinkViewLocationsCheckBox.Checked)
    End Sub

    ''' <summary>
    ''' Linear search that returns the sheet of the first viewport whose view id matches. It returns
    ''' Nothing when no viewport shows the view or when the sheet id does not resolve to a
    ''' ViewSheet. Every item in the list must be a Viewport, or the loop's cast fails at run time;
    ''' the doc argument is used only to resolve the sheet id.
    ''' </summary>
    Private Function GetSheetForView(doc As Document, viewports As List(Of Element), viewId As ElementId) As ViewSheet
        ' Gets Revit Sheet associated with given View Id
        For Each vp As Viewport In viewports
            If vp.ViewId = viewId Then
                Dim sheet As ViewSheet = TryCast(doc.GetElement(vp.SheetId), ViewSheet)
                Return sheet
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' The elements of the collector that pass the filter, less the ids given to leave out (none when Nothing).
    ''' </summary>
    Private Function GetElementsFromCollection(Collector As FilteredElementCollector, Filter As ElementFilter, ExcludedIds As ICollection(Of ElementId)) As ICollection(Of Element)
        If ExcludedIds IsNot Nothing AndAlso ExcludedIds.Count > 0 Then Collector = Collector.Excluding(ExcludedIds)
        Return Collector.WherePasses(Filter).ToElements()
    End Function

#Region "Support Classes"
    ''' <summary>
    ''' Groups a source document with the views and group types selected to be copied from it.
    ''' </summary>
    Public Structure DocumentWithViewsToCopy
        Public DocumentToCopyFrom As Document
        Public MyListOfViews As List(Of View)
        Public MyListOfGroupTypes As List(Of GroupType)
    End Structure

    ''' <summary>
    ''' Text settings describing one view to insert: preset, view name, view type and model path.
    ''' </summary>
    Public Structure InsertViewsProperty
        Public PresetName As String
        Public ViewName As String
        Public ViewType As String
        Public ModelPath As String
    End Structure

    ''' <summary>
    ''' Number and name for a sheet to be created.
    ''' </summary>
    Public Structure SheetInfoToCreate
        Public Number As String
        Public Name As String
    End Structure

    ''' <summary>
    ''' Text description of a view to create, with up to four view template names and the number of
    ''' the sheet it should be placed on.
    ''' </summary>
    Public Structure ViewInfoToCreate
        Public Name As String
        Public LevelName As String
        Public SubDisciplineOverride As String
        Public ViewTemplateName1 As String
        Public ViewTemplateName2 As String
        Public ViewTemplateName3 As String
        Public ViewTemplateName4 As String
        Public ViewType As String
        Public PlaceOnSheetNum As String
    End Structure

    ''' <summary>
    ''' One row of view-management data, stored entirely as strings, including the viewport anchor,
    ''' the X and Y position, and the title offsets.
    ''' </summary>
    Public Structure ViewInfoToManage
        Public ID As String
        Public Name As String
        Public SheetNum As String
        Public ScopeBox As String
        Public Scale As String
        Public Level As String
        Public ViewType As String
        Public Phase As String
        Public PhaseFilter As String
        Public Anchor As String
        Public X As String
        Public Y As String
        Public Title As String
        Public ViewportType As String
        Public ViewTitleLineLength As String
        Public ViewTitleOffsetX As String
        Public ViewTitleOffsetY As String

    End Structure

    ''' <summary>
    ''' One revision-cloud row in the report. Every field is text, and empty strings stand in for
    ''' parameters that are missing.
    ''' </summary>
    Public Structure RevisionToReport
        Public ElementID As String

        Public SheetName As String

        Public SheetNumber As String
        Public ViewportDetailNumber As String
        Public TempTitleOnSheet As String

        Public RevisionName As String
        Public RevisionNumber As String
        Public RevisionDate As String
        Public IssuedTo As String
        Public IssuedBy As String
        Public Mark As String
        Public Comments As String
        Public CreatedBy As String

    End Structure

    ''' <summary>
    ''' Links a level name to its id text; unlike the other structures, it uses auto-properties
    ''' instead of fields.
    ''' </summary>
    Public Structure LevelMap
        Public Property LevelName As String
        Public Property LevelID As String
    End Structure
#End Region

End Class

Public Class MyCopyHandler
    ' This class implements IDuplicateTypeNamesHandler interface defined in the Revit API and 
    ' provides implementation of IDuplicateTypeNamesHandler.OnDuplicateTypeNamesFound that 
    ' returns DuplicateTypeAction.UseDestinationTypes option instead of default option DuplicateTypeAction.Abort.
    Implements Autodesk.Revit.DB.IDuplicateTypeNamesHandler

    ''' <summary>
    ''' The args are never looked at, so every name conflict during a copy resolves the same way and
    ''' never aborts the operation.
    ''' </summary>
    Public Function OnDuplicateTypeNamesFound(ByVal args As Autodesk.Revit.DB.DuplicateTypeNamesHandlerArgs) As Autodesk.Revit.DB.DuplicateTypeAction Implements Autodesk.Revit.DB.IDuplicateTypeNamesHandler.OnDuplicateTypeNamesFound
        Return Autodesk.Revit.DB.DuplicateTypeAction.UseDestinationTypes
    End Function


End Class
