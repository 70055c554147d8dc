Imports Autodesk.Revit.UI
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Analysis
Imports Autodesk.Revit.ApplicationServices.Application

Partial Public Class ReportViewer
    Inherits System.Windows.Forms.Form

#Region "DataGrid"
    ''' <summary>
    ''' Builds the whole model-review report as an ordered list of HTML fragments. It first gathers
    ''' every element set once: power-connected electrical equipment, mechanical equipment, duct
    ''' terminals, equipment-connection fixtures, sheets, annotations, schedules, images and duct
    ''' accessories. It then runs each check in turn and appends one IssueStringPair per section.
    ''' The first fragment opens the HTML document and outer table and the last one closes them, so
    ''' the fragments only form a valid page when joined in list order. The method updates Label1
    ''' and ProgressBar1 directly, so it has to run on the form's UI thread.
    ''' </summary>
    Private Function GetQAQCReportString(ReceivedUIApp As UIApplication) As List(Of IssueStringPair)
        ' Each section writes its html into SingleIssueStringPair and then adds it to this list. A
        ' check section takes its HasIssues from CountCheck. Headings, the opening frame and the
        ' closing fragment are always added with HasIssues set to True.
        Dim ListOfIssueStringPairs As New List(Of IssueStringPair)
        Dim SingleIssueStringPair As New IssueStringPair

        ' The label and bar are shown before any collection work starts. The collectors below
        ' block the message loop, so Refresh is called explicitly to paint them now rather than
        ' when the method returns.
        Label1.Text = "Performing Model Review..."
        ' Maximum must equal the number of ProgressBar1.Value += 1 steps in the method. There are
        ' sixteen, one for each check section. Adding a check with another increment without
        ' raising this value would push Value past Maximum, and a WinForms ProgressBar rejects
        ' that with an exception.
        ProgressBar1.Maximum = 16
        ProgressBar1.Value = 0

        Label1.Visible = True
        Label1.Refresh()
        ProgressBar1.Visible = True
        ProgressBar1.Refresh()

        Dim GenTools As New GeneralTools()

        'PARAMETER DEFINITIONS

        'ELECTRICAL
        Dim ElecEqupMainAmpsParaName As String = "Main Amps |G|"
        ' These names are matched exactly by LookupParameter and GetParameterOrPropertyValue. They
        ' must be spelled, spaced and suffixed with the literal " |G|" exactly as the parameters
        ' appear in the project. A mismatch finds no parameter and changes what the checks report.
        Dim ElecEqupMainTypeParaName As String = "Main Type |G|"
        ' Tag |G| and Tag Number |G| together form the "Tag-Tag Number" key of an equipment
        ' connection. For example, Tag "EF" and Tag Number "3" display as "EF-3". The matching
        ' checks pair that key with a mechanical item's Type Mark and Mark.
        Dim ElecEqupTagSpaceNumberParaName As String = "Tag |G|"
        Dim ElecEquiNumberParaName As String = "Tag Number |G|"
        Dim ElecEqupBreakerSizeParaName As String = "Breaker Size |G|"
        Dim AirTermAirFlowParaName As String = "Air Terminal Air Flow |G|"
        Dim AirFlowParaName As String = "Heating Coil Airflow |G|"

        ' Phase Tag |G| is prefixed to the displayed name in most electrical and matching rows
        ' whenever it holds text. For example, "Phase 2" and panel "LP-1" display as "Phase 2:
        ' LP-1". Elements without the parameter show the bare name.
        Dim ElecEquipSheetGroupParameterName As String = "Phase Tag |G|"
        ' GetLabelFor returns the display name of the built-in panel-name parameter in Revit's
        ' current UI language. LookupParameter by this label therefore finds it in whatever
        ' language the session runs. Type Mark, Mark and Level below are resolved the same way.
        Dim PanelNameLabel As String = LabelUtils.GetLabelFor(BuiltInParameter.RBS_ELEC_PANEL_NAME)

        ' These are the expected Main Type values. MLO is the default for every panelboard, and
        ' MCB replaces it when the feeding equipment's family is the transformer part type tested
        ' in the Main Type check. The comparison is a case-insensitive substring test, so "MCB
        ' 225A" satisfies "MCB".
        Dim MLOstring As String = "MLO"
        Dim MCBstring As String = "MCB"
        ' Feeder |G| on an equipment connection is read as text. A value ending in "M", in either
        ' case, marks it as a motor feeder for the motor-feeder check.
        Dim EqupConnSheetGroupParameterName As String = "Feeder |G|"

        ' Both override values are read as display text and converted with CDbl. A non-zero result
        ' in either one flags a motor-feeder connection.
        Dim FLAOverrideParaName As String = "FLA Override"
        Dim ApparentLoadParaName As String = "Apparent Load Override"

        ' Written in green in the first cell of a section's table whenever that section's
        ' CountCheck stays False.
        Dim NoIssuesText As String = "No Issues Found."

        'BOOLEANS
        Dim CountCheck As Boolean = False

        ' WINDOW_TYPE_ID's label is used as the Type Mark lookup name on mechanical equipment
        ' types. MarkLabel and LevelLabel come from the built-in Mark and level parameters.
        ' Because these are labels, LookupParameter matches them by display name in the session's
        ' language, not by built-in id.
        Dim TypeMarkLabel As String = LabelUtils.GetLabelFor(BuiltInParameter.WINDOW_TYPE_ID)
        Dim MarkLabel As String = LabelUtils.GetLabelFor(BuiltInParameter.ALL_MODEL_MARK)
        Dim LevelLabel As String = LabelUtils.GetLabelFor(BuiltInParameter.FAMILY_LEVEL_PARAM)

        'GET DOCUMENT
        Dim CurrDoc As Document
        ' The combo-box text picks which document supplies mechanical equipment and duct
        ' terminals. The literal "<Current Model>" selects MyDoc, and any other text is passed to
        ' GetDocumentFromDocumentName. Every other collector below always reads MyDoc, so the
        ' electrical, sheet and damper checks ignore this choice.
        If MechModelComboBox.Text = "<Current Model>" Then
            CurrDoc = MyDoc
        Else
            CurrDoc = GetDocumentFromDocumentName(MechModelComboBox.Text)
        End If

        'ELEMENTS
        Dim ElecEquipFilteredElementCollector As New FilteredElementCollector(MyDoc)
        ' Collects electrical equipment instances from MyDoc. WhereElementIsNotElementType drops
        ' family types, so only placed equipment is examined.
        Dim ElecEquipCollector As IList(Of Element) = ElecEquipFilteredElementCollector.OfCategory(BuiltInCategory.OST_ElectricalEquipment) _
            .WhereElementIsNotElementType() _
            .ToElements()
        Dim ElecEquipReturnList As New List(Of Element)
        ' Keeps only family instances whose MEP model has at least one electrical-domain connector
        ' of a power system type. Equipment whose only connectors are of other electrical system
        ' types never reaches ElecEquipReturnList, so no electrical check considers it. Every element
        ' kept is a FamilyInstance with a non-null MEPModel. Later loops read MEPModel from these
        ' elements without a null test.
        For Each Element As Element In ElecEquipCollector
            Dim FI As FamilyInstance = TryCast(Element, FamilyInstance)
            If FI IsNot Nothing Then
                Dim MEP As MEPModel = FI.MEPModel
                If MEP IsNot Nothing Then
                    ' Systems is read here but the decision to keep the element rests only on the
                    ' connector scan below.
                    Dim Systems As HashSet(Of ElectricalSystem) = CType(MEP.GetElectricalSystems(), HashSet(Of ElectricalSystem))
                    Dim connMgrTerm As ConnectorManager
                    ' Reading ConnectorManager can throw for some families. Such an element is
                    ' skipped entirely instead of aborting the report.
                    Try
                        connMgrTerm = MEP.ConnectorManager
                    Catch ex As Exception
                        Continue For
                    End Try
                    Dim connSetTerm As ConnectorSet = Nothing
                    If Not (connMgrTerm Is Nothing) Then
                        ' If reading Connectors throws, connSetTerm stays Nothing. CheckToAdd then
                        ' remains False and the element is not added.
                        Try
                            connSetTerm = connMgrTerm.Connectors
                        Catch ex As Exception
                            Dim ok As String = ""
                        End Try
                    End If
                    Dim CheckToAdd As Boolean = False
                    If Not (connSetTerm Is Nothing) Then
                        For Each IOConn As Connector In connSetTerm
                            If IOConn.Domain = Domain.DomainElectrical Then
                                ' The three system-type tests use Or, so all of them are
                                ' evaluated. The first qualifying connector sets CheckToAdd and
                                ' ends the scan through Exit For.
                                If IOConn.ElectricalSystemType = ElectricalSystemType.PowerCircuit Or IOConn.ElectricalSystemType = ElectricalSystemType.PowerBalanced Or IOConn.ElectricalSystemType = ElectricalSystemType.PowerUnBalanced Then
                                    CheckToAdd = True
                                    Exit For
                                End If
                            End If
                        Next
                    End If
                    If CheckToAdd = True Then
                        ElecEquipReturnList.Add(Element)
                    End If
                End If
            End If
        Next

        'COLLECT ELEMENTS FOR MULTIPLE CHECKS

        Dim MechEquipmentCollector As New FilteredElementCollector(CurrDoc)
        ' Mechanical equipment and duct terminals come from CurrDoc, the document chosen in
        ' MechModelComboBox. These two lists may therefore belong to a different document than
        ' every other list here.
        Dim MechEquipmentList As IList(Of Element) = MechEquipmentCollector.OfCategory(BuiltInCategory.OST_MechanicalEquipment) _
            .WhereElementIsNotElementType() _
            .ToElements()

        Dim DuctTerminalCollector As New FilteredElementCollector(CurrDoc)
        Dim DuctTerminalList As IList(Of Element) = DuctTerminalCollector.OfCategory(BuiltInCategory.OST_DuctTerminal) _
            .WhereElementIsNotElementType() _
            .ToElements()

        ' Panel schedule graphics are the panel schedules placed on sheets. Their names feed the
        ' "Not On Sheets" check. Their OwnerViewId, the sheet each one sits on, lets the
        ' empty-sheet check treat that sheet as not empty.
        Dim PanelScheduleGraphicsCollector As New FilteredElementCollector(MyDoc)
        Dim PanelScheduleGraphicsList As IList(Of Element) = PanelScheduleGraphicsCollector.OfCategory(BuiltInCategory.OST_PanelScheduleGraphics) _
            .WhereElementIsNotElementType() _
            .ToElements()

        Dim ElementTypeFilter As New ElementClassFilter(GetType(ElementType))

        Dim PanelScheduleViewCollector As New FilteredElementCollector(MyDoc)
        ' OfClass returns every PanelScheduleView, including templates. Both panel-schedule checks
        ' skip templates through IsPanelScheduleTemplate.
        Dim PanelScheduleViewList As IList(Of Element) = PanelScheduleViewCollector.OfClass(GetType(PanelScheduleView)) _
            .ToElements()


        Dim ElecFixtureCollector As New FilteredElementCollector(MyDoc)
        Dim ElecFixtureList As IList(Of Element) = ElecFixtureCollector.OfCategory(BuiltInCategory.OST_ElectricalFixtures) _
            .WhereElementIsNotElementType() _
            .ToElements()
        Dim MechEquipConnXReturnList As New List(Of Element)
        ' Equipment connections are recognised only by family name, which must contain both
        ' "equipment" and "connection" in any case. For example, "Equipment Connection - 3Ph"
        ' qualifies and "Connection Box" does not. The resulting MechEquipConnXReturnList drives
        ' the motor-feeder, breaker-size and three matching checks.
        For Each Element As Element In ElecFixtureList
            Dim Family As String = GenTools.GetFamilyStringFromElement(Element, MyDoc)


            If Family.ToLower.Contains("equipment") = True And Family.ToLower.Contains("connection") = True Then
                MechEquipConnXReturnList.Add(Element)
            End If
        Next


        ' Applies the same power-connector filter as ElecEquipReturnList to mechanical equipment from
        ' CurrDoc. Only the items kept here are required to have a matching equipment connection.
        Dim MechEquipElecReturnList As New List(Of Element)
        For Each Element As Element In MechEquipmentList
            Dim FI As FamilyInstance = TryCast(Element, FamilyInstance)
            If FI IsNot Nothing Then
                Dim MEP As MEPModel = FI.MEPModel
                If MEP IsNot Nothing Then
                    Dim Systems As HashSet(Of ElectricalSystem) = CType(MEP.GetElectricalSystems(), HashSet(Of ElectricalSystem))
                    Dim connMgrTerm As ConnectorManager
                    Try
                        connMgrTerm = MEP.ConnectorManager
                    Catch ex As Exception
                        Continue For
                    End Try
                    Dim connSetTerm As ConnectorSet = Nothing
                    If Not (connMgrTerm Is Nothing) Then
                        Try
                            connSetTerm = connMgrTerm.Connectors
                        Catch ex As Exception
                            Dim ok As String = ""
                        End Try
                    End If
                    Dim CheckToAdd As Boolean = False
                    If Not (connSetTerm Is Nothing) Then
                        For Each IOConn As Connector In connSetTerm
                            If IOConn.Domain = Domain.DomainElectrical Then
                                If IOConn.ElectricalSystemType = ElectricalSystemType.PowerCircuit Or IOConn.ElectricalSystemType = ElectricalSystemType.PowerBalanced Or IOConn.ElectricalSystemType = ElectricalSystemType.PowerUnBalanced Then
                                    CheckToAdd = True
                                    Exit For
                                End If
                            End If
                        Next
                    End If
                    If CheckToAdd = True Then
                        MechEquipElecReturnList.Add(Element)
                    End If
                End If
            End If
        Next

        ' Sheets, views, generic annotations, schedule graphics and raster images all come from
        ' MyDoc and serve only the production checks. The OwnerViewId of annotations, schedules
        ' and images is what ties each of them to a sheet.
        Dim SheetCollector As New FilteredElementCollector(MyDoc)
        Dim SheetList As IList(Of Element) = SheetCollector.OfCategory(BuiltInCategory.OST_Sheets) _
            .WhereElementIsNotElementType() _
            .ToElements()

        Dim ViewCollector As New FilteredElementCollector(MyDoc)
        Dim ViewList As IList(Of Element) = ViewCollector.OfCategory(BuiltInCategory.OST_Views) _
            .WhereElementIsNotElementType() _
            .ToElements()

        Dim GenAnnoCollector As New FilteredElementCollector(MyDoc)
        Dim GenAnnoList As IList(Of Element) = GenAnnoCollector.OfCategory(BuiltInCategory.OST_GenericAnnotation) _
        .WhereElementIsNotElementType() _
        .ToElements()

        ' Schedule graphics are schedule instances placed on sheets. The empty-sheet check
        ' inspects them as ScheduleSheetInstance to tell title-block revision schedules from real
        ' schedules.
        Dim ScheduleGraphicsCollector As New FilteredElementCollector(MyDoc)
        Dim ScheduleGraphicsList As IList(Of Element) = ScheduleGraphicsCollector.OfCategory(BuiltInCategory.OST_ScheduleGraphics) _
            .WhereElementIsNotElementType() _
            .ToElements()

        Dim RasterImageCollector As New FilteredElementCollector(MyDoc)
        Dim RasterImageList As IList(Of Element) = RasterImageCollector.OfCategory(BuiltInCategory.OST_RasterImages) _
            .WhereElementIsNotElementType() _
            .ToElements()

        ' Duct accessories feed the fire/smoke damper check. Unlike mechanical equipment, they are
        ' always collected from MyDoc.
        Dim DuctAccessoryCollector As New FilteredElementCollector(MyDoc)
        Dim DuctAccessoryList As IList(Of Element) = DuctAccessoryCollector.OfCategory(BuiltInCategory.OST_DuctAccessory) _
            .WhereElementIsNotElementType() _
            .ToElements()


        ' The path of MyDoc is printed under the report title in the first fragment.
        Dim FilePath As String = MyDoc.PathName
        'ELECTRICAL
        Dim html As String = "<HTML>"
        html &= "<head><meta http-equiv=""Content-Type"" content=""text/html; charset=utf-8""><style type=""text/css"">BODY { border-style:none;} .RoundedShadow{border-radius: 14px;box-shadow: 4px 4px 10px #888888;}.SquareShadow{box-shadow: 4px 4px 10px #888888;} </style>"
        html &= "<TITLE>MEP Model QA/QC Report</TITLE></head><BODY bgcolor=""#ffffff"">"
        ' This outer table and its tbody stay open across all fragments, and only the final
        ' fragment emits the closing tags. Each section must therefore contribute complete tr rows
        ' and nothing else.
        html &= "<div align=""center""><table bgcolor=""#ffffff"" style=""text-align: Left; width: 100%;"" border=""0"" cellpadding=""3"" cellspacing=""0"">"
        html &= "<tbody>"
        html &= "<tr>"
        html &= "<td style=""width: 100%; vertical-align: CENTER;"">"
        ' The title cell combines the report name, the file path and a pointer to the other
        ' reports in one centred heading.
        html &= "<h1 align=""center"" style=""" & "font-family:" & "Arial;font-size:11pt;font-weight:normal"">" & "<b>MEP Model QA/QC Report</b>" & "<BR>" & "<span style="" font-size:8pt; "">" & FilePath & "<BR>" & "Please also reference the <b>Parameter Linker</b> and the electrical <b>Power Suite</b> reports for additional coordination items." & "</span>" & "</h1>"
        html &= "</td>"
        html &= "</tr>"

        html &= "<tr>"
        html &= "<td style=""width: 100%; vertical-align: CENTER;"">"
        html &= "<h1 align=""left"" style=""" & "font-family:" & "Arial;font-size:11pt;font-weight:normal"">" & "<b>ELECTRICAL</b>" & "<hr>" & "</h1>"
        html &= "</td>"
        html &= "</tr>"

        ' The opening frame and the ELECTRICAL heading form the first pair. Like every heading and
        ' the closing fragment, it is stored with HasIssues True regardless of findings.
        SingleIssueStringPair.IssueString = html
        SingleIssueStringPair.HasIssues = True
        ListOfIssueStringPairs.Add(SingleIssueStringPair)
        ' Clearing html after each Add keeps sections from leaking into one another. Every section
        ' follows the same order: header row, inner table with column titles, data rows, optional
        ' "No Issues" row, closing tags, store, then clear.
        html = ""


        ' Padding is the left padding, in pixels, of every paragraph. CellWidthPercent 20 gives
        ' five equal columns that fill 100%. Sections with fewer data columns pad with borderless
        ' empty cells to keep that grid, while the mechanical-match table uses 20, 20, 40 and 20
        ' instead.
        Dim Padding As Integer = 10
        Dim CellWidthPercent As Integer = 20

        html &= "<tr>"
        html &= "<td style=""width: 100%; vertical-align: CENTER;"">"
        ' The first check after a heading has no leading BR. Later checks start their title with
        ' BR to leave a gap after the previous table.
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:10pt;font-weight:normal"">" & "<u>Electrical Equipment " & "<b>Not Connected</b>" & "</u></p>"
        html &= "</td>"
        html &= "</tr>"

        html &= "<tr>"
        html &= "<td style=""width: 100%; vertical-align: CENTER; padding-left: 30px;"">"
        ' The nested table is indented 30px inside the outer cell. border-collapse merges the 1px
        ' black borders of neighbouring cells into single lines.
        html &= "<table style=""width: 100%; vertical-align: CENTER; border-collapse: collapse; "">"
        html &= "<tbody>"

        html &= "<tr>"
        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & "<b>Name</b>" & "</p>"
        html &= "</td>"
        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & "<b>Level</b>" & "</p>"
        html &= "</td>"
        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & "<b>Family and Type</b>" & "</p>"
        html &= "</td>"
        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & "<b>Element ID</b>" & "</p>"
        html &= "</td>"

        ' This fifth, borderless cell keeps the five-by-20% layout while only four columns carry
        ' data.
        html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 0px;" & """>" & "</td>"

        html &= "</tr>"

        ' CountCheck becomes this section's HasIssues and decides whether the green "No Issues
        ' Found." row is written. It is reset at the start of every section.
        CountCheck = False

        'COLLECT ELEMENTS WITHOUT ELECTRICAL SYSTEM
        Dim ElecEquipNoSystemList As New List(Of Element)
        ' Equipment counts as connected only if one of its electrical systems has a BaseEquipment
        ' other than itself, that is, a circuit feeding it from elsewhere. Systems whose base
        ' equipment is the element itself are circuits it supplies. A panel feeding ten circuits
        ' but fed by none therefore still lands in ElecEquipNoSystemList.
        For Each ee As Element In ElecEquipReturnList
            Dim FI As FamilyInstance = TryCast(ee, FamilyInstance)
            Dim HaveConnChecked As Boolean = False
            If FI IsNot Nothing Then
                Dim MEP As MEPModel = FI.MEPModel
                Dim Systems As HashSet(Of ElectricalSystem) = CType(MEP.GetElectricalSystems(), HashSet(Of ElectricalSystem))
                If Systems IsNot Nothing Then
                    For Each Sys In Systems
                        ' An exception while reading a system's BaseEquipment is swallowed and the
                        ' next system is tried. One unreadable circuit therefore does not decide
                        ' the result for the whole element.
                        Try
                            If Sys.BaseEquipment IsNot Nothing Then
                                If Sys.BaseEquipment.Id <> FI.Id Then
                                    HaveConnChecked = True
                                    Exit For
                                End If
                            End If
                        Catch ex As Exception

                        End Try
                    Next
                End If
                If HaveConnChecked = False Then
                    ElecEquipNoSystemList.Add(ee)
                End If
            End If
        Next

        ' Each row shows the panel name (with any phase prefix), the level, the family and type,
        ' and the element id. If the panel-name parameter is missing, LoadValueString stays
        ' Nothing, which VB concatenation renders as an empty cell.
        For Each EENS As Element In ElecEquipNoSystemList
            CountCheck = True
            Dim LoadValueString As String
            Dim ParameterTest = EENS.LookupParameter(PanelNameLabel)
            If ParameterTest IsNot Nothing Then
                LoadValueString = ParameterTest.AsString()
            End If


            'PHASE TAG
            Dim PhaseTypeTest As Parameter = EENS.LookupParameter(ElecEquipSheetGroupParameterName)
            ' AsString can return Nothing, and VB string comparison treats Nothing as equal to "".
            ' An unset phase tag therefore leaves the name without a prefix, just like an empty
            ' one.
            If PhaseTypeTest IsNot Nothing Then
                Dim Phase As String = PhaseTypeTest.AsString
                If Phase <> "" Then
                    LoadValueString = Phase & ": " & LoadValueString
                End If
            End If

            ' Level and "Family and Type" are fetched through GeneralTools by display name, with
            ' MyDoc passed for both document arguments.
            Dim LevelName As String = GenTools.GetParameterOrPropertyValue(EENS, LevelLabel, MyDoc, "Either", MyDoc)

            Dim FamilyTypeStr = GenTools.GetParameterOrPropertyValue(EENS, "Family and Type", MyDoc, "Either", MyDoc)

            html &= "<tr>"
            html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
            html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "" & "font-family:Arial;font-size:9pt;font-weight:normal" & """>" & LoadValueString & "</p>"
            html &= "</td>"
            html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
            html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "" & "font-family:Arial;font-size:9pt;font-weight:normal" & """>" & LevelName & "</p>"
            html &= "</td>"
            html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
            html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "" & "font-family:Arial;font-size:9pt;font-weight:normal" & """>" & FamilyTypeStr & "</p>"
            html &= "</td>"
            html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
            html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "" & "font-family:Arial;font-size:9pt;font-weight:normal" & """>" & EENS.Id.ToString & "</p>"
            html &= "</td>"

            html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 0px;" & """>" & "</td>"

            html &= "</tr>"
        Next

        ' The green message goes in the first of four bordered cells. The other three stay empty
        ' so the row matches the header's bordered columns.
        If CountCheck = False Then
            html &= "<tr>"
            html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>" & "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:8pt;font-weight:normal"">"
            html &= "<span style=""color:green;"">" & NoIssuesText & "</span>" & "</p>" & "</td>"
            html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>" & "</td>"
            html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>" & "</td>"
            html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>" & "</td>"
            html &= "</tr>"
        End If

        html &= "</tbody>"
        html &= "</table>"
        html &= "</td>"
        html &= "</tr>"

        SingleIssueStringPair.IssueString = html
        SingleIssueStringPair.HasIssues = CountCheck
        ListOfIssueStringPairs.Add(SingleIssueStringPair)
        html = ""

        'MAIN NOT SAME AS CIRCUIT RATING

        ProgressBar1.Value += 1
        ' The increment just above advances the bar by one of its sixteen steps. Refresh repaints
        ' the bar, and DoEvents lets Windows handle pending messages, including user input, so the
        ' form stays responsive between checks.
        ProgressBar1.Refresh()
        System.Windows.Forms.Application.DoEvents()

        html &= "<tr>"
        html &= "<td style=""width: 100%; vertical-align: CENTER;"">"
        ' The column title and section title both use ElecEqupMainAmpsParaName. Renaming the
        ' parameter updates the report text too, except for the "Main Type |G|" title, which is a
        ' literal.
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:10pt;font-weight:normal"">" & "<u>" & "<BR>Electrical Equipment " & "<b>" & ElecEqupMainAmpsParaName & "</b>" & " Different Than Circuit Rating" & "</u></p>"
        html &= "</td>"
        html &= "</tr>"

        html &= "<tr>"
        html &= "<td style=""width: 100%; vertical-align: CENTER; padding-left: 30px;"">"
        html &= "<table style=""width: 100%; vertical-align: CENTER; border-collapse: collapse; "">"
        html &= "<tbody>"

        html &= "<tr>"
        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & "<b>Name</b>" & "</p>"
        html &= "</td>"
        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & "<b>" & ElecEqupMainAmpsParaName & "</b>" & "</p>"
        html &= "</td>"
        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & "<b>Main Type |G|</b>" & "</p>"
        html &= "</td>"
        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & "<b>" & "Circuit Rating" & "</b>" & "</p>"
        html &= "</td>"
        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & "<b>Element ID</b>" & "</p>"
        html &= "</td>"

        html &= "</tr>"

        CountCheck = False


        ' Compares Main Amps with the rating of the feeding circuit. ElecEquipPara starts at 0 and
        ' ActualRating at -1. An element without the parameter (0 vs -1) or without a feeding
        ' circuit (value vs -1) is therefore always listed. For example, Main Amps 225 on a 225 A
        ' feeder is equal and skipped, while 225 on a 200 A feeder is listed with 200 as the
        ' rating.
        For Each ELED As Element In ElecEquipReturnList

            Dim Flag As Boolean = False
            Dim FI As FamilyInstance = TryCast(ELED, FamilyInstance)
            If FI IsNot Nothing Then
                Dim ElecEquipPara As Double = 0
                Dim ActualRating As Double = -1

                ' Main Amps is looked up on the instance first. If the instance has none, the type
                ' is tried, so a type-level parameter also works.
                Dim param As Parameter = FI.LookupParameter(ElecEqupMainAmpsParaName)
                If param Is Nothing Then
                    param = FI.Symbol.LookupParameter(ElecEqupMainAmpsParaName)
                End If


                If param IsNot Nothing Then
                    ' The comparison with Sys.Rating below is an exact double equality. Any value
                    ' that is not numerically identical counts as a mismatch.
                    ElecEquipPara = param.AsDouble()
                    Dim MEP As MEPModel = FI.MEPModel
                    Dim Systems As HashSet(Of ElectricalSystem) = CType(MEP.GetElectricalSystems(), HashSet(Of ElectricalSystem))
                    If Systems IsNot Nothing Then
                        ' Only the first system whose BaseEquipment differs from the element, its
                        ' feeding circuit, supplies ActualRating. The loop stops there.
                        For Each Sys In Systems
                            Try
                                If Sys.BaseEquipment IsNot Nothing Then
                                    If Sys.BaseEquipment.Id <> FI.Id Then
                                        ActualRating = Sys.Rating
                                        Exit For
                                    End If
                                End If
                            Catch ex As Exception

                            End Try
                        Next
                    End If
                End If
                If ElecEquipPara <> ActualRating Then
                    ' The Name column shows the panel name. The Main Amps column shows the
                    ' parameter's display value from GeneralTools, not the raw double compared
                    ' above.
                    Dim ElecEquipPhaseTag As String = GenTools.GetParameterOrPropertyValue(ELED, PanelNameLabel, MyDoc, "Either", MyDoc)
                    Dim ElecEquipNumberTag As String = GenTools.GetParameterOrPropertyValue(ELED, ElecEqupMainAmpsParaName, MyDoc, "Either", MyDoc)
                    Dim ElecMainTypeTag As String = GenTools.GetParameterOrPropertyValue(ELED, ElecEqupMainTypeParaName, MyDoc, "Either", MyDoc)
                    Dim ActualString As String
                    ' The -1 starting value becomes an empty Circuit Rating cell, so "no feeding
                    ' circuit" reads differently from a real rating.
                    If ActualRating = -1 Then
                        ActualString = ""
                    Else
                        ActualString = CStr(ActualRating)
                    End If

                    ' The phase prefix applies only to the displayed name and never affects the
                    ' comparison above.
                    Dim PhaseTypeTest As Parameter = ELED.LookupParameter(ElecEquipSheetGroupParameterName)
                    If PhaseTypeTest IsNot Nothing Then
                        Dim Phase As String = PhaseTypeTest.AsString
                        If Phase <> "" Then
                            ElecEquipPhaseTag = Phase & ": " & ElecEquipPhaseTag
                        End If
                    End If


                    CountCheck = True
                    html &= "<tr>"
                    html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
                    html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & ElecEquipPhaseTag & "</p>"
                    html &= "</td>"
                    html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
                    html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & ElecEquipNumberTag & "</p>"
                    html &= "</td>"
                    html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
                    html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & ElecMainTypeTag & "</p>"
                    html &= "</td>"
                    html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
                    html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & ActualString & "</p>"
                    html &= "</td>"
                    html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
                    html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & FI.Id.ToString & "</p>"
                    html &= "</td>"

                    html &= "</tr>"
                End If
            End If
        Next

        If CountCheck = False Then
            html &= "<tr>"
            html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>" & "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:8pt;font-weight:normal"">"
            html &= "<span style=""color:green;"">" & NoIssuesText & "</span>" & "</p>" & "</td>"
            html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>" & "</td>"
            html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>" & "</td>"
            html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>" & "</td>"
            html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>" & "</td>"
            html &= "</tr>"
        End If

        html &= "</tbody>"
        html &= "</table>"
        html &= "</td>"
        html &= "</tr>"

        ' The same stored object and list receive this section's html and CountCheck, exactly as
        ' in the previous section.
        SingleIssueStringPair.IssueString = html
        SingleIssueStringPair.HasIssues = CountCheck
        ListOfIssueStringPairs.Add(SingleIssueStringPair)
        html = ""

        'PANEL SCHEDULE NOT ON SHEETS

        ProgressBar1.Value += 1
        ProgressBar1.Refresh()
        System.Windows.Forms.Application.DoEvents()

        html &= "<tr>"
        html &= "<td style=""width: 100%; vertical-align: CENTER;"">"
        ' Lists non-template panel schedule views that have no placed instance on any sheet.
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:10pt;font-weight:normal"">" & "<u>" & "<BR>" & "<b>Panel Schedule</b>" & " Not On Sheets" & "</u></p>"
        html &= "</td>"
        html &= "</tr>"

        html &= "<tr>"
        html &= "<td style=""width: 100%; vertical-align: CENTER; padding-left: 30px;"">"
        html &= "<table style=""width: 100%; vertical-align: CENTER; border-collapse: collapse; "">"
        html &= "<tbody>"

        html &= "<tr>"
        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & "<b>" & PanelNameLabel & "</b>" & "</p>"
        html &= "</td>"
        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & "<b>Schedule Name</b>" & "</p>"
        html &= "</td>"

        html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 0px;" & """>" & "</td>"
        html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 0px;" & """>" & "</td>"
        html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 0px;" & """>" & "</td>"
        html &= "</tr>"

        CountCheck = False

        ' Builds the list of names of panel schedules placed on sheets. The next loop treats a
        ' schedule view as placed when some placed instance has exactly its Name. The check
        ' therefore depends on a placed instance carrying its view's name, and List.Contains
        ' compares case-sensitively.
        Dim ScheduleNameList As New List(Of String)
        For Each SchedE As Element In PanelScheduleGraphicsList
            ScheduleNameList.Add(SchedE.Name)
        Next

        For Each EPSV As PanelScheduleView In PanelScheduleViewList

            'Skip Templates
            Dim IsTemplate As Boolean = EPSV.IsPanelScheduleTemplate

            ' Templates are not real schedules and cannot be placed on sheets, so they are
            ' excluded before the name test.
            If IsTemplate = True Then
                Continue For
            End If

            If ScheduleNameList.Contains(EPSV.Name) = False Then
                html &= "<tr>"

                ' GetPanel gives the id of the panel the schedule belongs to. When GetElement
                ' finds nothing, the panel name stays empty and no phase tag is added.
                Dim PanelId As ElementId = EPSV.GetPanel
                Dim PanelName As String = ""
                Dim PanelElement As Element = Nothing
                If PanelId IsNot Nothing Then
                    PanelElement = MyDoc.GetElement(PanelId)
                    If PanelElement IsNot Nothing Then
                        PanelName = PanelElement.Name
                    End If
                End If

                'PHASE TAG
                If PanelElement IsNot Nothing Then
                    Dim PhaseTypeTest As Parameter = PanelElement.LookupParameter(ElecEquipSheetGroupParameterName)
                    If PhaseTypeTest IsNot Nothing Then
                        Dim Phase As String = PhaseTypeTest.AsString
                        If Phase <> "" Then
                            PanelName = Phase & ": " & PanelName
                        End If
                    End If
                End If

                ' A row is written for every unplaced schedule, so one panel with two unplaced
                ' schedules appears twice.
                CountCheck = True

                html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
                html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "" & "font-family:Arial;font-size:9pt;font-weight:normal" & """>" & PanelName & "</p>"
                html &= "</td>"
                html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
                html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "" & "font-family:Arial;font-size:9pt;font-weight:normal" & """>" & EPSV.Name & "</p>"
                html &= "</td>"
                html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 0px;" & """>" & "</td>"
                html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 0px;" & """>" & "</td>"
                html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 0px;" & """>" & "</td>"
                html &= "</tr>"
            End If
        Next
        If CountCheck = False Then
            html &= "<tr>"
            html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>" & "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:8pt;font-weight:normal"">"
            html &= "<span style=""color:green;"">" & NoIssuesText & "</span>" & "</p>" & "</td>"
            html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>" & "</td>"
            html &= "</tr>"
        End If

        html &= "</tbody>"
        html &= "</table>"
        html &= "</td>"
        html &= "</tr>"

        SingleIssueStringPair.IssueString = html
        SingleIssueStringPair.HasIssues = CountCheck
        ListOfIssueStringPairs.Add(SingleIssueStringPair)
        html = ""

        'MISSING SCHEDULE
        ProgressBar1.Value += 1
        ProgressBar1.Refresh()
        System.Windows.Forms.Application.DoEvents()

        html &= "<tr>"
        html &= "<td style=""width: 100%; vertical-align: CENTER;"">"
        ' Lists loaded panelboards that have no panel schedule view at all.
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:10pt;font-weight:normal"">" & "<u>" & "<BR>Panel with Load But " & "<b>Missing Panel Schedule</b>" & "</u></p>"
        html &= "</td>"
        html &= "</tr>"

        html &= "<tr>"
        html &= "<td style=""width: 100%; vertical-align: CENTER; padding-left: 30px;"">"
        html &= "<table style=""width: 100%; vertical-align: CENTER; border-collapse: collapse; "">"
        html &= "<tbody>"

        html &= "<tr>"
        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & "<b>Name</b>" & "</p>"
        html &= "</td>"

        html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & "<b>" & "Element ID" & "</b>" & "</p>"
        html &= "</td>"

        html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 0px;" & """>" & "</td>"
        html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 0px;" & """>" & "</td>"
        html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 0px;" & """>" & "</td>"
        html &= "</tr>"

        CountCheck = False

        ' Collects the panel ids of all non-template schedule views. The loop below uses this list
        ' to find panelboards that no schedule refers to.
        Dim PanelsInSchedules As New List(Of ElementId)
        For Each EPSV As PanelScheduleView In PanelScheduleViewList

            'Skip Templates
            Dim IsTemplate As Boolean = EPSV.IsPanelScheduleTemplate

            If IsTemplate = True Then
                Continue For
            End If

            Dim EIDer As ElementId = EPSV.GetPanel
            PanelsInSchedules.Add(EIDer)
        Next

        ' Lists only equipment whose family part type is the panelboard code, that is absent from
        ' PanelsInSchedules, and whose total-load parameter is non-zero. An unloaded panelboard
        ' without a schedule is therefore not reported.
        For Each EESC As Element In ElecEquipReturnList
            Dim FI As FamilyInstance = TryCast(EESC, FamilyInstance)
            If FI IsNot Nothing Then
                ' The part type is read from the family (FI.Symbol.Family), not the instance, so
                ' all instances of a family give the same answer.
                Dim FamilyCheck As Parameter = FI.Symbol.Family.Parameter(BuiltInParameter.FAMILY_CONTENT_PART_TYPE)
                If FamilyCheck IsNot Nothing Then
                    Dim ContentTypeInteger As Integer = FamilyCheck.AsInteger
                    Dim ContentTypeString As String = FamilyCheck.AsValueString
                    If ContentTypeInteger = 14 Then 'Panelboards
                        If PanelsInSchedules.Contains(EESC.Id) = False Then
                            ' If the built-in total-load parameter is absent, the panelboard is
                            ' skipped without a row.
                            Dim LoadParaTest As Parameter = EESC.Parameter(BuiltInParameter.RBS_ELEC_PANEL_TOTALLOAD_PARAM)
                            If LoadParaTest IsNot Nothing Then
                                Dim LoadValue As Double = LoadParaTest.AsDouble
                                If LoadValue <> 0 Then

                                    ' The row shows the element's Name with any phase prefix, plus
                                    ' its id.
                                    Dim IDStringer As String = EESC.Name

                                    Dim PhaseTypeTest As Parameter = EESC.LookupParameter(ElecEquipSheetGroupParameterName)
                                    If PhaseTypeTest IsNot Nothing Then
                                        Dim Phase As String = PhaseTypeTest.AsString
                                        If Phase <> "" Then
                                            IDStringer = Phase & ": " & IDStringer
                                        End If
                                    End If

                                    CountCheck = True
                                    html &= "<tr>"
                                    html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
                                    html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "" & "font-family:Arial;font-size:9pt;font-weight:normal" & """>" & IDStringer & "</p>"
                                    html &= "</td>"
                                    html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
                                    html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "" & "font-family:Arial;font-size:9pt;font-weight:normal" & """>" & EESC.Id.ToString & "</p>"
                                    html &= "</td>"
                                    html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 0px;" & """>" & "</td>"
                                    html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 0px;" & """>" & "</td>"
                                    html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 0px;" & """>" & "</td>"
                                    html &= "</tr>"

                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next

        If CountCheck = False Then
            html &= "<tr>"
            html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>" & "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:8pt;font-weight:normal"">"
            html &= "<span style=""color:green;"">" & NoIssuesText & "</span>" & "</p>" & "</td>"
            html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>" & "</td>"
            html &= "</tr>"
        End If

        html &= "</tbody>"
        html &= "</table>"
        html &= "</td>"
        html &= "</tr>"

        SingleIssueStringPair.IssueString = html
        SingleIssueStringPair.HasIssues = CountCheck
        ListOfIssueStringPairs.Add(SingleIssueStringPair)
        html = ""

        'CIRCUIT LOAD NAME NOT MATCHING PANEL
        ProgressBar1.Value += 1
        ProgressBar1.Refresh()
        System.Windows.Forms.Application.DoEvents()

        html &= "<tr>"
        html &= "<td style=""width: 100%; vertical-align: CENTER;"">"
        ' Checks that each piece of equipment's feeding circuit names the equipment in its Load
        ' Name.
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:10pt;font-weight:normal"">" & "<u>" & "<BR>Electrical Equipment Circuit " & "<b>Load Name</b>" & " Does Not Contain the Panel Name" & "</u></p>"
        html &= "</td>"
        html &= "</tr>"

        html &= "<tr>"
        html &= "<td style=""width: 100%; vertical-align: CENTER; padding-left: 30px;"">"
        html &= "<table style=""width: 100%; vertical-align: CENTER; border-collapse: collapse; "">"
        html &= "<tbody>"

        html &= "<tr>"
        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & "<b>Name</b>" & "</p>"
        html &= "</td>"
        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & "<b>" & "Circuit Load Name" & "</b>" & "</p>"
        html &= "</td>"
        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & "<b>" & "Panel" & "</b>" & "</p>"
        html &= "</td>"
        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & "<b>" & "Circuit Number" & "</b>" & "</p>"
        html &= "</td>"
        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & "<b>Element ID" & "</b>" & "</p>"
        html &= "</td>"
        html &= "</tr>"

        CountCheck = False

        ' For each piece of equipment, reads its feeding circuit's LoadName and lists the
        ' equipment when that text does not contain its panel name, compared in lower case.
        ' For example, panel name "LP-1A" with load name "PANEL lp-1a" matches, while load name "LP-1"
        ' does not contain "lp-1a" and is listed. Equipment with no feeding circuit produces no
        ' row.
        For Each ELED As Element In ElecEquipReturnList
            Dim Flag As Boolean = False
            Dim FI As FamilyInstance = TryCast(ELED, FamilyInstance)
            If FI IsNot Nothing Then

                Dim MEP As MEPModel = FI.MEPModel
                Dim Systems As HashSet(Of ElectricalSystem) = CType(MEP.GetElectricalSystems(), HashSet(Of ElectricalSystem))
                If Systems IsNot Nothing Then
                    For Each Sys In Systems
                        Try
                            If Sys.BaseEquipment IsNot Nothing Then
                                If Sys.BaseEquipment.Id <> FI.Id Then
                                    Dim LoadNameStr As String = Sys.LoadName
                                    Dim EquipmentMark As String = GenTools.GetParameterOrPropertyValue(ELED, PanelNameLabel, MyDoc, "Either", MyDoc)
                                    ' If LoadName is Nothing, ToLower throws. The Catch then
                                    ' swallows the error and the loop moves on to the next system.
                                    If LoadNameStr.ToLower.Contains(("" & EquipmentMark).ToLower) <> True Then
                                        ' The Name column shows the same panel name that the
                                        ' Contains test above uses.
                                        Dim CircuitLoadName As String = LoadNameStr
                                        Dim PanelName As String = Sys.PanelName
                                        Dim CircuitNumber As String = Sys.CircuitNumber
                                        CountCheck = True
                                        html &= "<tr>"

                                        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
                                        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "" & "font-family:Arial;font-size:9pt;font-weight:normal" & """>" & EquipmentMark & "</p>"
                                        html &= "</td>"
                                        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
                                        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "" & "font-family:Arial;font-size:9pt;font-weight:normal" & """>" & CircuitLoadName & "</p>"
                                        html &= "</td>"
                                        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
                                        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "" & "font-family:Arial;font-size:9pt;font-weight:normal" & """>" & PanelName & "</p>"
                                        html &= "</td>"
                                        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
                                        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "" & "font-family:Arial;font-size:9pt;font-weight:normal" & """>" & CircuitNumber & "</p>"
                                        html &= "</td>"
                                        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
                                        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "" & "font-family:Arial;font-size:9pt;font-weight:normal" & """>" & ELED.Id.ToString & "</p>"
                                        html &= "</td>"


                                        html &= "</tr>"
                                    End If
                                    ' This Exit For sits outside the mismatch test, so the loop
                                    ' ends at the first feeding circuit whether or not it matched.
                                    ' Each element yields at most one row.
                                    Exit For
                                End If
                            End If
                        Catch ex As Exception

                        End Try
                    Next
                End If
            End If
        Next

        If CountCheck = False Then
            html &= "<tr>"
            html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>" & "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:8pt;font-weight:normal"">"
            html &= "<span style=""color:green;"">" & NoIssuesText & "</span>" & "</p>" & "</td>"
            html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>" & "</td>"
            html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>" & "</td>"
            html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>" & "</td>"
            html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>" & "</td>"
            html &= "</tr>"
        End If

        html &= "</tbody>"
        html &= "</table>"
        html &= "</td>"
        html &= "</tr>"

        SingleIssueStringPair.IssueString = html
        SingleIssueStringPair.HasIssues = CountCheck
        ListOfIssueStringPairs.Add(SingleIssueStringPair)
        html = ""

        'MAIN TYPE DEFAULT

        ProgressBar1.Value += 1
        ProgressBar1.Refresh()
        System.Windows.Forms.Application.DoEvents()

        html &= "<tr>"
        html &= "<td style=""width: 100%; vertical-align: CENTER;"">"
        ' The section title and the rule line are two parts of one paragraph, closed by the
        ' closing p tag that follows the rule text.
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:10pt;font-weight:normal"">" & "<u>" & "<BR>Electrical Equipment " & "<b>" & ElecEqupMainTypeParaName & "</b>" & " Does Not Match Default" & "</u><br>"
        html &= "<span style="" font-size:8pt; "">" & "Rule: Panelboards fed from a transformer should be set to " & MCBstring & "</span></p>"
        html &= "</td>"
        html &= "</tr>"

        html &= "<tr>"
        html &= "<td style=""width: 100%; vertical-align: CENTER; padding-left: 30px;"">"
        html &= "<table style=""width: 100%; vertical-align: CENTER; border-collapse: collapse; "">"
        html &= "<tbody>"

        html &= "<tr>"
        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & "<b>Name</b>" & "</p>"
        html &= "</td>"
        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & "<b>" & "Fed From" & "</b>" & "</p>"
        html &= "</td>"
        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & "<b>" & ElecEqupMainTypeParaName & "</b>" & "</p>"
        html &= "</td>"
        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & "<b>" & "Default Main Type" & "</b>" & "</p>"
        html &= "</td>"
        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & "<b>Element ID</b>" & "</p>"
        html &= "</td>"
        html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 0px;" & """>" & "</td>"
        html &= "</tr>"

        CountCheck = False

        ' The expected Main Type starts as MLO and becomes MCB only when the first feeding
        ' circuit's base equipment is a transformer-type family. The panelboard is listed when its
        ' Main Type text does not contain the expected value, ignoring case. For example, a
        ' transformer-fed panel with "MLO" is listed with MCB as the default, while a panel fed
        ' from another panel with "MLO 400A" passes. Unfed panelboards expect MLO and show an
        ' empty Fed From.
        For Each EESC As Element In ElecEquipReturnList
            Dim FI As FamilyInstance = TryCast(EESC, FamilyInstance)
            If FI IsNot Nothing Then
                Dim FamilyCheck As Parameter = FI.Symbol.Family.Parameter(BuiltInParameter.FAMILY_CONTENT_PART_TYPE)
                If FamilyCheck IsNot Nothing Then
                    Dim ContentTypeInteger As Integer = FamilyCheck.AsInteger
                    Dim ContentTypeString As String = FamilyCheck.AsValueString
                    If ContentTypeInteger = 14 Then 'Panelboard
                        Dim ECmainType As String = GenTools.GetParameterOrPropertyValue(EESC, ElecEqupMainTypeParaName, MyDoc, "Either", MyDoc)
                        Dim MainCBorNot As String = MLOstring
                        Dim HostName As String = ""
                        'CHECK WHO FEED
                        Dim MEP As MEPModel = FI.MEPModel
                        ' The feeding circuit is found the same way as elsewhere: the first system
                        ' whose BaseEquipment is not the panelboard itself.
                        Dim Systems As HashSet(Of ElectricalSystem) = CType(MEP.GetElectricalSystems(), HashSet(Of ElectricalSystem))
                        If Systems IsNot Nothing Then
                            For Each Sys In Systems
                                Try
                                    If Sys.BaseEquipment IsNot Nothing Then
                                        If Sys.BaseEquipment.Id <> FI.Id Then
                                            ' The host is fetched from MyDoc by id so its panel
                                            ' name can fill Fed From. HostName is captured before
                                            ' the part-type test, so it is shown even when the
                                            ' host is not a transformer.
                                            Dim HostElement As Element = MyDoc.GetElement(Sys.BaseEquipment.Id)
                                            If HostElement IsNot Nothing Then
                                                HostName = GenTools.GetParameterOrPropertyValue(HostElement, PanelNameLabel, MyDoc, "Either", MyDoc)
                                                Dim HostFI As FamilyInstance = TryCast(HostElement, FamilyInstance)
                                                Dim HostFamilyCheck As Parameter = HostFI.Symbol.Family.Parameter(BuiltInParameter.FAMILY_CONTENT_PART_TYPE)
                                                If HostFamilyCheck IsNot Nothing Then
                                                    Dim HostContentTypeInteger As Integer = HostFamilyCheck.AsInteger
                                                    Dim HostContentTypeString As String = HostFamilyCheck.AsValueString
                                                    If HostContentTypeInteger = 15 Then 'Transformers
                                                        MainCBorNot = MCBstring
                                                    End If
                                                End If
                                            End If
                                            ' Only the first feeding circuit is considered. If it
                                            ' has no base equipment, the expected type stays MLO.
                                            Exit For
                                        End If
                                    End If
                                Catch ex As Exception

                                End Try
                            Next
                        End If
                        ' A missing Main Type becomes "", which contains neither MLO nor MCB, so
                        ' such panelboards are always listed.
                        If ECmainType Is Nothing Then
                            ECmainType = ""
                        End If
                        If ECmainType.ToLower.Contains(MainCBorNot.ToLower) <> True Then

                            ' Unlike the first two checks, this row names the panelboard by
                            ' element Name rather than by the panel-name parameter.
                            Dim EquipmentMark As String = EESC.Name

                            'PHASE TAG
                            Dim PhaseTypeTest As Parameter = EESC.LookupParameter(ElecEquipSheetGroupParameterName)
                            If PhaseTypeTest IsNot Nothing Then
                                Dim Phase As String = PhaseTypeTest.AsString
                                If Phase <> "" Then
                                    EquipmentMark = Phase & ": " & EquipmentMark
                                End If
                            End If

                            CountCheck = True
                            html &= "<tr>"
                            html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
                            html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "" & "font-family:Arial;font-size:9pt;font-weight:normal" & """>" & EquipmentMark & "</p>"
                            html &= "</td>"
                            html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
                            html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "" & "font-family:Arial;font-size:9pt;font-weight:normal" & """>" & HostName & "</p>"
                            html &= "</td>"
                            html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
                            html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "" & "font-family:Arial;font-size:9pt;font-weight:normal" & """>" & ECmainType & "</p>"
                            html &= "</td>"
                            html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
                            html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "" & "font-family:Arial;font-size:9pt;font-weight:normal" & """>" & MainCBorNot & "</p>"
                            html &= "</td>"
                            html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
                            html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "" & "font-family:Arial;font-size:9pt;font-weight:normal" & """>" & EESC.Id.ToString & "</p>"
                            html &= "</td>"

                            html &= "</tr>"
                        End If
                    End If
                End If
            End If
        Next

        If CountCheck = False Then
            html &= "<tr>"
            html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>" & "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:8pt;font-weight:normal"">"
            html &= "<span style=""color:green;"">" & NoIssuesText & "</span>" & "</p>" & "</td>"
            html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>" & "</td>"
            html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>" & "</td>"
            html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>" & "</td>"
            html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>" & "</td>"
            html &= "</tr>"
        End If

        html &= "</tbody>"
        html &= "</table>"
        html &= "</td>"
        html &= "</tr>"

        SingleIssueStringPair.IssueString = html
        SingleIssueStringPair.HasIssues = CountCheck
        ListOfIssueStringPairs.Add(SingleIssueStringPair)
        html = ""

        'MOTOR FEEDERS ON POTENTIALLY NON-MOTOR LOADS
        ProgressBar1.Value += 1
        ProgressBar1.Refresh()
        System.Windows.Forms.Application.DoEvents()

        html &= "<tr>"
        html &= "<td style=""width: 100%; vertical-align: CENTER;"">"
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:10pt;font-weight:normal"">" & "<u>" & "<BR>Equipment Connection Potentially " & "<b>Misusing a Motor Feeder</b>" & "</u><br>"
        ' The rule line explains why overrides matter, and the code below applies it literally:
        ' any non-zero override on an "M" feeder is reported.
        html &= "<span style="" font-size:8pt; "">" & "Rule: Equipment Connection with overridden FLA or Apparent Load may indicate that non-motor loads are present and not eligible to use a motor-specific feeder ending in 'M'</span></p>"
        html &= "</td>"
        html &= "</tr>"

        html &= "<tr>"
        html &= "<td style=""width: 100%; vertical-align: CENTER; padding-left: 30px;"">"
        html &= "<table style=""width: 100%; vertical-align: CENTER; border-collapse: collapse; "">"
        html &= "<tbody>"

        html &= "<tr>"
        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & "<b>Tag-Tag Number |G|</b>" & "</p>"
        html &= "</td>"
        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & "<b>Feeder</b>" & "</p>"
        html &= "</td>"
        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & "<b>Possible Correction</b>" & "</p>"
        html &= "</td>"
        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & "<b>Element ID</b>" & "</p>"
        html &= "</td>"

        html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 0px;" & """>" & "</td>"

        html &= "</tr>"

        CountCheck = False


        ' Checks equipment connections for a possibly misused motor feeder. A connection is
        ' skipped when its Tag is Nothing, when Feeder is empty, or when Feeder does not end in
        ' "M" in either case. Survivors are listed if either override parses to a non-zero number.
        ' For example, Feeder "F12M" with FLA Override "8.5" is listed with "F12" as the
        ' correction, while the same feeder with both overrides blank is skipped.
        For Each EEX As Element In MechEquipConnXReturnList

            Dim Flag As Boolean = False
            Dim FI As FamilyInstance = TryCast(EEX, FamilyInstance)
            If FI IsNot Nothing Then
                Dim NumberString As String = GenTools.GetParameterOrPropertyValue(EEX, ElecEqupTagSpaceNumberParaName, MyDoc, "Either", MyDoc)
                If NumberString Is Nothing Then
                    NumberString = ""
                Else
                    Dim FeederString As String = GenTools.GetParameterOrPropertyValue(EEX, EqupConnSheetGroupParameterName, MyDoc, "Either", MyDoc)
                    ' A Feeder value of Nothing also compares equal to "" here, so it takes the
                    ' Continue For and is skipped.
                    If FeederString <> "" Then
                        If FeederString.ToUpper.EndsWith("M") = False Then
                            Continue For
                        End If
                    Else
                        Continue For
                    End If

                    'FEEDER TYPE MATCHES

                    Dim FLAoverride As String = GenTools.GetParameterOrPropertyValue(EEX, FLAOverrideParaName, MyDoc, "Either", MyDoc)
                    Dim FLAoverrideValue As Double = 0
                    ' CDbl follows the current culture. Text it cannot convert, such as a number
                    ' carrying extra characters, is caught and leaves the value at 0, so it does
                    ' not count as an override.
                    If FLAoverride <> "" Then
                        Try
                            FLAoverrideValue = CDbl(FLAoverride)
                        Catch ex As Exception
                            Dim OK As String = ""
                        End Try
                    End If

                    Dim ApparentLoad As String = GenTools.GetParameterOrPropertyValue(EEX, ApparentLoadParaName, MyDoc, "Either", MyDoc)
                    Dim ApparentLoadValue As Double = 0
                    If ApparentLoad <> "" Then
                        Try
                            ApparentLoadValue = CDbl(ApparentLoad)
                        Catch ex As Exception
                            Dim OK As String = ""
                        End Try
                    End If

                    ' Either override alone is enough. A negative value is also non-zero and is
                    ' listed.
                    If FLAoverrideValue <> 0 Or ApparentLoadValue <> 0 Then

                        'OK, PROBLEM VALUES
                        Dim TagTagNumber As String = NumberString & "-" & GenTools.GetParameterOrPropertyValue(EEX, ElecEquiNumberParaName, MyDoc, "Either", MyDoc)

                        ' The Tag-Tag Number cell joins Tag and Tag Number with a hyphen.
                        CountCheck = True
                        html &= "<tr>"

                        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
                        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "" & "font-family:Arial;font-size:9pt;font-weight:normal" & """>" & TagTagNumber & "</p>"
                        html &= "</td>"
                        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
                        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "" & "font-family:Arial;font-size:9pt;font-weight:normal" & """>" & FeederString & "</p>"
                        html &= "</td>"
                        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
                        ' The correction drops the final character, which the filter above
                        ' guarantees is "M" or "m". FeederString is non-empty here, so Substring
                        ' always gets a valid length.
                        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "" & "font-family:Arial;font-size:9pt;font-weight:normal" & """>" & FeederString.Substring(0, FeederString.Length - 1) & "</p>"
                        html &= "</td>"
                        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
                        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "" & "font-family:Arial;font-size:9pt;font-weight:normal" & """>" & EEX.Id.ToString & "</p>"
                        html &= "</td>"
                        html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 0px;" & """>" & "</td>"
                        html &= "</tr>"
                    End If

                End If
            End If
        Next

        If CountCheck = False Then
            html &= "<tr>"
            html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>" & "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:8pt;font-weight:normal"">"
            html &= "<span style=""color:green;"">" & NoIssuesText & "</span>" & "</p>" & "</td>"
            html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>" & "</td>"
            html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>" & "</td>"
            html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>" & "</td>"
            html &= "</tr>"
        End If

        html &= "</tbody>"
        html &= "</table>"
        html &= "</td>"
        html &= "</tr>"

        SingleIssueStringPair.IssueString = html
        SingleIssueStringPair.HasIssues = CountCheck
        ListOfIssueStringPairs.Add(SingleIssueStringPair)
        html = ""

        'BEGIN MEP COORDINATION

        ProgressBar1.Value += 1
        ProgressBar1.Refresh()
        System.Windows.Forms.Application.DoEvents()

        html &= "<tr>"
        html &= "<td style=""width: 100%; vertical-align: CENTER;"">"
        ' Heading for the checks that pair electrical equipment connections with mechanical
        ' equipment. It has no progress step of its own.
        html &= "<h1 align=""left"" style=""" & "font-family:" & "Arial;font-size:11pt;font-weight:normal"">" & "<br><br><b>MEP COORDINATION</b>" & "<hr>" & "</h1>"
        html &= "</td>"
        html &= "</tr>"

        SingleIssueStringPair.IssueString = html
        SingleIssueStringPair.HasIssues = True
        ListOfIssueStringPairs.Add(SingleIssueStringPair)
        html = ""

        'MAIN BREAKER SIZE MATCHES CIRCUIT RATING

        html &= "<tr>"
        html &= "<td style=""width: 100%; vertical-align: CENTER;"">"
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:10pt;font-weight:normal"">" & "<u>" & "Equipment Connection " & "<b>" & ElecEqupBreakerSizeParaName & "</b>" & " Does Not Match Circuit Rating" & "</u></p>"
        html &= "</td>"
        html &= "</tr>"

        html &= "<tr>"
        html &= "<td style=""width: 100%; vertical-align: CENTER; padding-left: 30px;"">"
        html &= "<table style=""width: 100%; vertical-align: CENTER; border-collapse: collapse; "">"
        html &= "<tbody>"

        html &= "<tr>"
        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & "<b>Tag-Tag Number |G|</b>" & "</p>"
        html &= "</td>"
        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & "<b>" & ElecEqupBreakerSizeParaName & "</b>" & "</p>"
        html &= "</td>"
        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & "<b>" & "Panel-Circuit Number" & "</b>" & "</p>"
        html &= "</td>"
        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & "<b>" & "Circuit Rating" & "</b>" & "</p>"
        html &= "</td>"
        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & "<b>Element ID</b>" & "</p>"
        html &= "</td>"

        html &= "</tr>"

        CountCheck = False


        ' Follows the same pattern as the Main Amps check, but uses Breaker Size on equipment
        ' connections. Breaker Size is looked up on the instance, then the type, and compared
        ' exactly with the first feeding circuit's Rating, with -1 when the connection is unfed. A
        ' connection without Breaker Size compares 0 with -1 and is listed. For example, 30 on a
        ' 30 A circuit is skipped, while 30 on a 20 A circuit is listed.
        For Each EEX As Element In MechEquipConnXReturnList

            Dim FLAG As Boolean = False
            Dim FI As FamilyInstance = TryCast(EEX, FamilyInstance)
            If FI IsNot Nothing Then
                Dim ElecEquipPara As Double = 0
                Dim ActualRating As Double = -1
                Dim TagCircNum As String = ""

                Dim param As Parameter = FI.LookupParameter(ElecEqupBreakerSizeParaName)
                If param Is Nothing Then
                    param = FI.Symbol.LookupParameter(ElecEqupBreakerSizeParaName)
                End If


                If param IsNot Nothing Then
                    ElecEquipPara = param.AsDouble()
                    Dim MEP As MEPModel = FI.MEPModel
                    Dim Systems As HashSet(Of ElectricalSystem) = CType(MEP.GetElectricalSystems(), HashSet(Of ElectricalSystem))
                    If Systems IsNot Nothing Then
                        For Each Sys In Systems
                            Try
                                If Sys.BaseEquipment IsNot Nothing Then
                                    If Sys.BaseEquipment.Id <> FI.Id Then
                                        ActualRating = Sys.Rating
                                        ' Panel-Circuit Number joins PanelName and CircuitNumber
                                        ' with a hyphen, so panel "LP-1" circuit "12" shows
                                        ' "LP-1-12". It stays empty when the connection is unfed.
                                        TagCircNum = Sys.PanelName & "-" & Sys.CircuitNumber
                                        Exit For
                                    End If
                                End If
                            Catch ex As Exception

                            End Try
                        Next
                    End If
                End If
                If ElecEquipPara <> ActualRating Then
                    ' The displayed breaker size comes from GeneralTools as display text, while
                    ' the comparison above used the raw double.
                    Dim TagTagNumber As String = GenTools.GetParameterOrPropertyValue(EEX, ElecEqupTagSpaceNumberParaName, MyDoc, "Either", MyDoc) & "-" & GenTools.GetParameterOrPropertyValue(EEX, ElecEquiNumberParaName, MyDoc, "Either", MyDoc)
                    Dim BreakerSize As String = GenTools.GetParameterOrPropertyValue(EEX, ElecEqupBreakerSizeParaName, MyDoc, "Either", MyDoc)
                    Dim ActualString As String
                    If ActualRating = -1 Then
                        ActualString = ""
                    Else
                        ActualString = CStr(ActualRating)
                    End If
                    CountCheck = True
                    html &= "<tr>"

                    html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
                    html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & TagTagNumber & "</p>"
                    html &= "</td>"
                    html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
                    html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & BreakerSize & "</p>"
                    html &= "</td>"
                    html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
                    html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & TagCircNum & "</p>"
                    html &= "</td>"
                    html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
                    html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & ActualString & "</p>"
                    html &= "</td>"
                    html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
                    html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & EEX.Id.ToString & "</p>"
                    html &= "</td>"

                    html &= "</tr>"
                End If
            End If
        Next

        If CountCheck = False Then
            html &= "<tr>"
            html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>" & "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:8pt;font-weight:normal"">"
            html &= "<span style=""color:green;"">" & NoIssuesText & "</span>" & "</p>" & "</td>"
            html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>" & "</td>"
            html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>" & "</td>"
            html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>" & "</td>"
            html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>" & "</td>"
            html &= "</tr>"
        End If

        html &= "</tbody>"
        html &= "</table>"
        html &= "</td>"
        html &= "</tr>"

        SingleIssueStringPair.IssueString = html
        SingleIssueStringPair.HasIssues = CountCheck
        ListOfIssueStringPairs.Add(SingleIssueStringPair)
        html = ""

        'MATCHING MECHANICAL

        ProgressBar1.Value += 1
        ProgressBar1.Refresh()
        System.Windows.Forms.Application.DoEvents()

        html &= "<tr>"
        html &= "<td style=""width: 100%; vertical-align: CENTER;"">"
        ' Lists power-connected mechanical equipment for which no equipment connection carries the
        ' same tag pair.
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:10pt;font-weight:normal"">" & "<u>" & "<BR>Mechanical Equipment with Electrical Connector but " & "<b>No Matching Electrical Equipment Connection</b>" & "</u></p>"
        html &= "</td>"
        html &= "</tr>"

        html &= "<tr>"
        html &= "<td style=""width: 100%; vertical-align: CENTER; padding-left: 30px;"">"
        html &= "<table style=""width: 100%; vertical-align: CENTER; border-collapse: collapse; "">"
        html &= "<tbody>"

        html &= "<tr>"
        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & "<b>Type Mark</b>" & "</p>"
        html &= "</td>"
        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & "<b>Mark</b>" & "</p>"
        html &= "</td>"
        ' Family and Type gets double width, 40%, so the four columns sum to 100% without a spacer
        ' cell.
        html &= "<td style=""width: " & CellWidthPercent * 2 & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & "<b>Family and Type</b>" & "</p>"
        html &= "</td>"
        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & "<b>Element ID</b>" & "</p>"
        html &= "</td>"

        html &= "</tr>"

        CountCheck = False


        ' For each mechanical item with a power connector, looks for an equipment connection whose
        ' Tag equals the item's Type Mark and whose Tag Number equals its Mark, both compared in
        ' lower case. For example, an item with Type Mark "AHU" and Mark "1" is matched by a
        ' connection with Tag "ahu" and Tag Number "1". Every connection is scanned for every item
        ' until a match is found.
        For Each EEX As Element In MechEquipElecReturnList
            Dim FI As FamilyInstance = TryCast(EEX, FamilyInstance)

            Dim PhaseCircTag As String = ""
            ' Here PhaseCircTag holds the Type Mark read from the type, and ConNumTag holds the
            ' instance Mark. FI is not null-tested because MechEquipElecReturnList only holds
            ' FamilyInstances.
            Dim CircuitTypeParam As Parameter = FI.Symbol.LookupParameter(TypeMarkLabel)
            If CircuitTypeParam IsNot Nothing Then
                PhaseCircTag = CircuitTypeParam.AsString()
            End If

            Dim ConNumTag As String = ""
            Dim ConNumParam As Parameter = EEX.LookupParameter(MarkLabel)
            If ConNumParam IsNot Nothing Then
                ConNumTag = ConNumParam.AsString
            End If

            ' An unset value from AsString is normalised to "" so ToLower can run. As a result, an
            ' item with both keys unset matches a connection whose Tag and Tag Number are also
            ' unset.
            If PhaseCircTag Is Nothing Then
                PhaseCircTag = ""
            End If

            If ConNumTag Is Nothing Then
                ConNumTag = ""
            End If

            Dim CorrectElecCount As Boolean = False

            For Each CONELE As Element In MechEquipConnXReturnList
                Dim MycFI As FamilyInstance = TryCast(CONELE, FamilyInstance)
                Dim TrueFamType As String = ""
                ' Tag is read only from the connection's type (Symbol), while Tag Number comes
                ' from the instance. A Tag stored at instance level is not seen here.
                Dim FamTypeParam As Parameter = MycFI.Symbol.LookupParameter(ElecEqupTagSpaceNumberParaName)
                If FamTypeParam IsNot Nothing Then
                    TrueFamType = FamTypeParam.AsString
                End If
                Dim TypeMark As String = ""
                Dim trueTypeMarkParam As Parameter = CONELE.LookupParameter(ElecEquiNumberParaName)
                If trueTypeMarkParam IsNot Nothing Then
                    TypeMark = trueTypeMarkParam.AsString
                End If
                If TrueFamType Is Nothing Then
                    TrueFamType = ""
                End If
                If TypeMark Is Nothing Then
                    TypeMark = ""
                End If
                ' Both parts must match together. A connection with the right Tag but a different
                ' Tag Number does not count.
                If PhaseCircTag.ToLower = TrueFamType.ToLower And ConNumTag.ToLower = TypeMark.ToLower Then
                    CorrectElecCount = True
                    Exit For
                End If
            Next

            If CorrectElecCount = False Then
                Dim FamilyType As String = GenTools.GetParameterOrPropertyValue(EEX, "Family and Type", MyDoc, "Either", MyDoc)

                'PHASE
                Dim PhaseTypeTest As Parameter = EEX.LookupParameter(ElecEquipSheetGroupParameterName)
                If PhaseTypeTest IsNot Nothing Then
                    Dim Phase As String = PhaseTypeTest.AsString
                    If Phase <> "" Then
                        ' The phase prefix is added after matching, so it changes only the
                        ' displayed Type Mark, never the comparison.
                        PhaseCircTag = Phase & ": " & PhaseCircTag
                    End If
                End If


                CountCheck = True
                html &= "<tr>"

                html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
                html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & PhaseCircTag & "</p>"
                html &= "</td>"
                html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
                html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & ConNumTag & "</p>"
                html &= "</td>"
                html &= "<td style=""width: " & CellWidthPercent * 2 & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
                html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & FamilyType & "</p>"
                html &= "</td>"
                html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
                html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & EEX.Id.ToString & "</p>"
                html &= "</td>"

                html &= "</tr>"
            End If
        Next

        If CountCheck = False Then
            html &= "<tr>"
            html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>" & "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:8pt;font-weight:normal"">"
            html &= "<span style=""color:green;"">" & NoIssuesText & "</span>" & "</p>" & "</td>"
            html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>" & "</td>"
            html &= "<td style=""" & "width: " & CellWidthPercent * 2 & "%" & "; vertical-align: top; border: 1px solid black;" & """>" & "</td>"
            html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>" & "</td>"
            html &= "</tr>"
        End If

        html &= "</tbody>"
        html &= "</table>"
        html &= "</td>"
        html &= "</tr>"

        SingleIssueStringPair.IssueString = html
        SingleIssueStringPair.HasIssues = CountCheck
        ListOfIssueStringPairs.Add(SingleIssueStringPair)
        html = ""

        'CIRCUIT LOAD CONNECTION NO E-equip no connection TAG
        ProgressBar1.Value += 1
        ProgressBar1.Refresh()
        System.Windows.Forms.Application.DoEvents()

        html &= "<tr>"
        html &= "<td style=""width: 100%; vertical-align: CENTER;"">"
        ' Lists equipment connections for which no mechanical equipment carries the same tag pair,
        ' the reverse of the previous check.
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:10pt;font-weight:normal"">" & "<u>" & "<BR>Electrical Equipment Connection " & "<b>Without a Matching Mechanical</b>" & " Equipment" & "</u></p>"
        html &= "</td>"
        html &= "</tr>"

        html &= "<tr>"
        html &= "<td style=""width: 100%; vertical-align: CENTER; padding-left: 30px;"">"
        html &= "<table style=""width: 100%; vertical-align: CENTER; border-collapse: collapse; "">"
        html &= "<tbody>"

        html &= "<tr>"
        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & "<b>Tag-Tag Number |G|</b>" & "</p>"
        html &= "</td>"

        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & "<b>Element ID</b>" & "</p>"
        html &= "</td>"

        html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 0px;" & """>" & "</td>"
        html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 0px;" & """>" & "</td>"
        html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 0px;" & """>" & "</td>"

        html &= "</tr>"

        CountCheck = False

        ' Each equipment connection's Tag (from its type) and Tag Number (from its instance) are
        ' looked up among mechanical equipment by Type Mark and Mark, ignoring case. The search
        ' runs over MechEquipmentList, every mechanical instance from CurrDoc, not just those with
        ' power connectors. A match with equipment that has no electrical connector therefore
        ' still counts.
        For Each EEX As Element In MechEquipConnXReturnList
            Dim ECS As FamilyInstance = TryCast(EEX, FamilyInstance)

            Dim PhaseCircTag As String = ""
            Dim CircuitTypeParam As Parameter = ECS.Symbol.LookupParameter(ElecEqupTagSpaceNumberParaName)
            If CircuitTypeParam IsNot Nothing Then
                PhaseCircTag = CircuitTypeParam.AsString()
            End If

            Dim ConNumTag As String = ""
            Dim ConNumParam As Parameter = EEX.LookupParameter(ElecEquiNumberParaName)
            If ConNumParam IsNot Nothing Then
                ConNumTag = ConNumParam.AsString
            End If

            If PhaseCircTag Is Nothing Then
                PhaseCircTag = ""
            End If

            If ConNumTag Is Nothing Then
                ConNumTag = ""
            End If

            Dim CorrectElecCount As Boolean = False

            For Each MECS As Element In MechEquipmentList
                Dim MycFI As FamilyInstance = TryCast(MECS, FamilyInstance)
                Dim TrueFamType As String = ""
                ' Type Mark is read from the mechanical type and Mark from the instance, mirroring
                ' how the previous check read them.
                Dim FamTypeParam As Parameter = MycFI.Symbol.LookupParameter(TypeMarkLabel)
                If FamTypeParam IsNot Nothing Then
                    TrueFamType = FamTypeParam.AsString
                End If
                Dim TypeMark As String = ""
                Dim trueTypeMarkParam As Parameter = MECS.LookupParameter(MarkLabel)
                If trueTypeMarkParam IsNot Nothing Then
                    TypeMark = trueTypeMarkParam.AsString
                End If
                If TrueFamType Is Nothing Then
                    TrueFamType = ""
                End If
                If TypeMark Is Nothing Then
                    TypeMark = ""
                End If
                If TrueFamType.ToLower = PhaseCircTag.ToLower And TypeMark.ToLower = ConNumTag.ToLower Then
                    CorrectElecCount = True
                    Exit For
                End If
            Next

            If CorrectElecCount = False Then
                CountCheck = True
                html &= "<tr>"

                html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
                ' The first column shows the connection's own key, so an unmatched "EF-3" appears
                ' as typed on the connection.
                html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & PhaseCircTag & "-" & ConNumTag & "</p>"
                html &= "</td>"


                html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
                html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & EEX.Id.ToString & "</p>"
                html &= "</td>"

                html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 0px;" & """>" & "</td>"
                html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 0px;" & """>" & "</td>"
                html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 0px;" & """>" & "</td>"
                html &= "</tr>"
            End If
        Next

        If CountCheck = False Then
            html &= "<tr>"
            html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>" & "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:8pt;font-weight:normal"">"
            html &= "<span style=""color:green;"">" & NoIssuesText & "</span>" & "</p>" & "</td>"
            html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>" & "</td>"
            html &= "</tr>"
        End If

        html &= "</tbody>"
        html &= "</table>"
        html &= "</td>"
        html &= "</tr>"

        SingleIssueStringPair.IssueString = html
        SingleIssueStringPair.HasIssues = CountCheck
        ListOfIssueStringPairs.Add(SingleIssueStringPair)
        html = ""

        'CIRCUIT LOAD CONNECTION NO E-equip no connection LOAD NAME
        ProgressBar1.Value += 1
        ProgressBar1.Refresh()
        System.Windows.Forms.Application.DoEvents()

        html &= "<tr>"
        html &= "<td style=""width: 100%; vertical-align: CENTER;"">"
        ' Checks that each equipment connection's feeding circuit mentions the connection's Tag in
        ' its Load Name.
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:10pt;font-weight:normal"">" & "<u>" & "<BR>Equipment Connection " & "<b>Circuit Load Name</b>" & " Does Not Contain Tag |G|" & "</u></p>"
        html &= "</td>"
        html &= "</tr>"

        html &= "<tr>"
        html &= "<td style=""width: 100%; vertical-align: CENTER; padding-left: 30px;"">"
        html &= "<table style=""width: 100%; vertical-align: CENTER; border-collapse: collapse; "">"
        html &= "<tbody>"

        html &= "<tr>"
        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & "<b>Tag-Tag Number |G|</b>" & "</p>"
        html &= "</td>"
        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & "<b>Panel-Circuit Number</b>" & "</p>"
        html &= "</td>"
        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & "<b>" & "Circuit Load Name" & "</b>" & "</p>"
        html &= "</td>"
        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & "<b>" & "Element ID" & "</b>" & "</p>"
        html &= "</td>"

        html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 0px;" & """>" & "</td>"
        html &= "</tr>"

        CountCheck = False

        ' Lists connections whose feeding circuit's LoadName does not contain their Tag, compared
        ' in lower case. Connections whose Tag is Nothing are skipped. A connection with no
        ' feeding circuit keeps LoadNameStr empty, so it is listed with a blank Panel-Circuit and
        ' load name whenever its Tag has text. For example, Tag "EF" with load name "EF-3 EXHAUST"
        ' passes, while load name "FAN 3" is listed.
        For Each ELED As Element In MechEquipConnXReturnList
            Dim Flag As Boolean = False
            Dim FI As FamilyInstance = TryCast(ELED, FamilyInstance)
            If FI IsNot Nothing Then
                Dim PanelCircuit As String = ""
                Dim NumberString As String = GenTools.GetParameterOrPropertyValue(ELED, ElecEqupTagSpaceNumberParaName, MyDoc, "Either", MyDoc)
                If NumberString Is Nothing Then
                    NumberString = ""
                Else
                    Dim LoadNameStr As String = ""
                    Dim MEP As MEPModel = FI.MEPModel
                    Dim Systems As HashSet(Of ElectricalSystem) = CType(MEP.GetElectricalSystems(), HashSet(Of ElectricalSystem))
                    If Systems IsNot Nothing Then
                        For Each Sys In Systems
                            Try
                                If Sys.BaseEquipment IsNot Nothing Then
                                    If Sys.BaseEquipment.Id <> FI.Id Then
                                        ' Only the first feeding circuit supplies LoadName and
                                        ' Panel-Circuit. An exception while reading it is
                                        ' swallowed and the next system is tried.
                                        LoadNameStr = Sys.LoadName
                                        PanelCircuit = Sys.PanelName & "-" & Sys.CircuitNumber
                                        Exit For
                                    End If
                                End If
                            Catch ex As Exception

                            End Try
                        Next
                    End If
                    ' A Nothing LoadName from the circuit is treated as empty before the Contains
                    ' test.
                    If LoadNameStr Is Nothing Then
                        LoadNameStr = ""
                    End If
                    If LoadNameStr.ToLower.Contains(NumberString.ToLower) <> True Then
                        ' The Tag-Tag Number cell reuses the Tag read above and fetches Tag Number
                        ' only for rows being written.
                        Dim TagTagNumber As String = NumberString & "-" & GenTools.GetParameterOrPropertyValue(ELED, ElecEquiNumberParaName, MyDoc, "Either", MyDoc)
                        CountCheck = True
                        html &= "<tr>"

                        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
                        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "" & "font-family:Arial;font-size:9pt;font-weight:normal" & """>" & TagTagNumber & "</p>"
                        html &= "</td>"
                        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
                        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "" & "font-family:Arial;font-size:9pt;font-weight:normal" & """>" & PanelCircuit & "</p>"
                        html &= "</td>"
                        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
                        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "" & "font-family:Arial;font-size:9pt;font-weight:normal" & """>" & LoadNameStr & "</p>"
                        html &= "</td>"
                        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
                        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "" & "font-family:Arial;font-size:9pt;font-weight:normal" & """>" & ELED.Id.ToString & "</p>"
                        html &= "</td>"

                        html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 0px;" & """>" & "</td>"
                        html &= "</tr>"
                    End If
                End If
            End If
        Next

        If CountCheck = False Then
            html &= "<tr>"
            html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>" & "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:8pt;font-weight:normal"">"
            html &= "<span style=""color:green;"">" & NoIssuesText & "</span>" & "</p>" & "</td>"
            html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>" & "</td>"
            html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>" & "</td>"
            html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>" & "</td>"
            html &= "</tr>"
        End If

        html &= "</tbody>"
        html &= "</table>"
        html &= "</td>"
        html &= "</tr>"

        SingleIssueStringPair.IssueString = html
        SingleIssueStringPair.HasIssues = CountCheck
        ListOfIssueStringPairs.Add(SingleIssueStringPair)
        html = ""


        'BEGIN MECHANICAL

        ProgressBar1.Value += 1
        ProgressBar1.Refresh()
        System.Windows.Forms.Application.DoEvents()

        html &= "<tr>"
        html &= "<td style=""width: 100%; vertical-align: CENTER;"">"
        ' Heading for the airflow checks on mechanical equipment and duct terminals.
        html &= "<h1 align=""left"" style=""" & "font-family:" & "Arial;font-size:11pt;font-weight:normal"">" & "<br><br><b>MECHANICAL</b>" & "<hr>" & "</h1>"
        html &= "</td>"
        html &= "</tr>"

        SingleIssueStringPair.IssueString = html
        SingleIssueStringPair.HasIssues = True
        ListOfIssueStringPairs.Add(SingleIssueStringPair)
        html = ""

        'VAV WITH NO CFM
        html &= "<tr>"
        html &= "<td style=""width: 100%; vertical-align: CENTER;"">"
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:10pt;font-weight:normal"">" & "<u>" & "VAV with 0 CFM Inlet Connector Flow" & "</u></p>"
        html &= "</td>"
        html &= "</tr>"

        html &= "<tr>"
        html &= "<td style=""width: 100%; vertical-align: CENTER; padding-left: 30px;"">"
        html &= "<table style=""width: 100%; vertical-align: CENTER; border-collapse: collapse; "">"
        html &= "<tbody>"

        html &= "<tr>"
        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & "<b>Type Mark-Mark</b>" & "</p>"
        html &= "</td>"
        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & "<b>Family and Type</b>" & "</p>"
        html &= "</td>"
        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & "<b>Level</b>" & "</p>"
        html &= "</td>"
        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & "<b>Connector Flow (CFM)</b>" & "</p>"
        html &= "</td>"
        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & "<b>Element ID</b>" & "</p>"
        html &= "</td>"

        html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 0px;" & """>" & "</td>"
        html &= "</tr>"

        CountCheck = False

        ' Checks VAV units among mechanical equipment from CurrDoc. A family name containing "vav"
        ' in any case selects the item, and the flow of its inward HVAC connectors is then read.
        ' An item is listed when that flow is exactly 0, including when it has no inward duct
        ' connector, no MEP model or no connector manager. An item is not listed when reading
        ' ConnectorManager throws, because that skips it.
        For Each ECS As Element In MechEquipmentList
            Dim FI As FamilyInstance = TryCast(ECS, FamilyInstance)
            If FI IsNot Nothing Then

                ' Selection is by family name only. A VAV family named without "vav" is never
                ' checked, and any family containing those letters is.
                Dim FamilyString As String = GenTools.GetFamilyStringFromElement(ECS, MyDoc)

                If FamilyString.ToLower.Contains("vav") = True Then

                    Dim FlowAmount As Double = 0

                    Dim MEP As MEPModel = FI.MEPModel
                    If MEP IsNot Nothing Then
                        Dim connMgr As ConnectorManager
                        Try
                            connMgr = MEP.ConnectorManager
                        Catch ex As Exception
                            Continue For
                        End Try
                        Dim connSet As ConnectorSet = Nothing
                        If connMgr IsNot Nothing Then
                            Try
                                connSet = connMgr.Connectors
                            Catch ex As Exception
                                Dim ok As String = ""
                            End Try
                        End If
                        If connSet IsNot Nothing Then
                            For Each ElecConn As Connector In connSet

                                'IS IT DUCT?
                                If ElecConn.Domain = Domain.DomainHvac Then
                                    ' AssignedFlowDirection In picks the inlet. If there are
                                    ' several inward connectors, each overwrites FlowAmount, so
                                    ' the last one read decides.
                                    If ElecConn.AssignedFlowDirection = FlowDirectionType.In Then
                                        'INPUT FOR VAV
                                        FlowAmount = ElecConn.Flow
                                        ' Connector.Flow is in Revit's internal units, cubic feet
                                        ' per second. Converting to CubicFeetPerMinute multiplies
                                        ' by 60, so 0.5 internal becomes 30 CFM. Zero stays zero,
                                        ' so the test below does not depend on the conversion.
                                        FlowAmount = UnitUtils.ConvertFromInternalUnits(FlowAmount, UnitTypeId.CubicFeetPerMinute)

                                    End If
                                End If

                            Next
                        End If
                    End If

                    If FlowAmount = 0 Then

                        Dim CircuitName As String = ""
                        ' The first column joins the type's Type Mark and the instance Mark with a
                        ' hyphen, so "VAV" and "2-01" give "VAV-2-01". Unset values appear as
                        ' empty on either side of the hyphen.
                        Dim FamilyCircuitName As Parameter = FI.Symbol.LookupParameter(TypeMarkLabel)
                        If FamilyCircuitName IsNot Nothing Then
                            CircuitName = FamilyCircuitName.AsString
                        End If
                        Dim InstanceNumber As String = ""
                        Dim InstanceCircNumberParam As Parameter = FI.LookupParameter(MarkLabel)
                        If InstanceCircNumberParam IsNot Nothing Then
                            InstanceNumber = InstanceCircNumberParam.AsString
                        End If
                        If CircuitName Is Nothing Then
                            CircuitName = ""
                        End If
                        If InstanceNumber Is Nothing Then
                            InstanceNumber = ""
                        End If

                        'TYPE MARK
                        Dim TagTagNumber As String = GenTools.GetParameterOrPropertyValue(FI, "Family and Type", MyDoc, "Either", MyDoc)
                        ' Level is resolved by its localized label through GeneralTools. Because
                        ' MyDoc is passed even though the unit may come from CurrDoc, the Level
                        ' column depends on how GeneralTools handles that document argument.
                        Dim Spacens As String = GenTools.GetParameterOrPropertyValue(FI, LevelLabel, MyDoc, "Either", MyDoc)

                        CountCheck = True
                        html &= "<tr>"

                        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
                        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & CircuitName & "-" & InstanceNumber & "</p>"
                        html &= "</td>"
                        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
                        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & TagTagNumber & "</p>"
                        html &= "</td>"
                        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
                        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & Spacens & "</p>"
                        html &= "</td>"
                        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
                        ' FlowAmount is always 0 when this row is written, so the column shows the
                        ' failing value.
                        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & FlowAmount & "</p>"
                        html &= "</td>"
                        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
                        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & FI.Id.ToString & "</p>"
                        html &= "</td>"

                        html &= "</tr>"
                    End If
                End If
            End If
        Next

        If CountCheck = False Then
            html &= "<tr>"
            html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>" & "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:8pt;font-weight:normal"">"
            html &= "<span style=""color:green;"">" & NoIssuesText & "</span>" & "</p>" & "</td>"
            html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>" & "</td>"
            html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>" & "</td>"
            html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>" & "</td>"
            html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>" & "</td>"
            html &= "</tr>"
        End If

        html &= "</tbody>"
        html &= "</table>"
        html &= "</td>"
        html &= "</tr>"

        SingleIssueStringPair.IssueString = html
        SingleIssueStringPair.HasIssues = CountCheck
        ListOfIssueStringPairs.Add(SingleIssueStringPair)
        html = ""

        'DIFFUSERS WITH NO CFM
        ProgressBar1.Value += 1
        ProgressBar1.Refresh()
        System.Windows.Forms.Application.DoEvents()

        html &= "<tr>"
        html &= "<td style=""width: 100%; vertical-align: CENTER;"">"
        ' Lists duct terminals whose duct connector flow reads zero.
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:10pt;font-weight:normal"">" & "<u>" & "<br>Diffuser with 0 CFM Connector Flow" & "</u></p>"
        html &= "</td>"
        html &= "</tr>"

        html &= "<tr>"
        html &= "<td style=""width: 100%; vertical-align: CENTER; padding-left: 30px;"">"
        html &= "<table style=""width: 100%; vertical-align: CENTER; border-collapse: collapse; "">"
        html &= "<tbody>"

        html &= "<tr>"
        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & "<b>Family and Type</b>" & "</p>"
        html &= "</td>"
        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & "<b>Level</b>" & "</p>"
        html &= "</td>"
        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & "<b>Connector Flow (CFM)</b>" & "</p>"
        html &= "</td>"
        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & "<b>Element ID</b>" & "</p>"
        html &= "</td>"

        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 0px;" & """>" & "</td>"
        html &= "</tr>"

        CountCheck = False

        ' Checks every duct terminal from CurrDoc, with no family-name filter. Unlike the VAV
        ' check, it reads every HVAC-domain connector regardless of flow direction, and the last
        ' one read sets FlowAmount. A terminal is listed when that converted flow is exactly 0,
        ' including terminals with no duct connector or a null MEP model.
        For Each ECS As Element In DuctTerminalList
            Dim FI As FamilyInstance = TryCast(ECS, FamilyInstance)
            If FI IsNot Nothing Then

                Dim FlowAmount As Double = 0
                Dim MEP As MEPModel = FI.MEPModel
                If MEP IsNot Nothing Then
                    Dim connMgr As ConnectorManager
                    Try
                        connMgr = MEP.ConnectorManager
                    Catch ex As Exception
                        ' A terminal whose ConnectorManager throws is skipped without a row, the
                        ' same as in the VAV check.
                        Continue For
                    End Try
                    Dim connSet As ConnectorSet = Nothing
                    If connMgr IsNot Nothing Then
                        Try
                            connSet = connMgr.Connectors
                        Catch ex As Exception
                            Dim ok As String = ""
                        End Try
                    End If
                    If connSet IsNot Nothing Then
                        For Each ElecConn As Connector In connSet

                            'IS IT DUCT?
                            If ElecConn.Domain = Domain.DomainHvac Then

                                ' Uses the same internal-to-CFM conversion as the VAV check. A
                                ' terminal with two duct connectors is judged only by the later
                                ' one.
                                FlowAmount = ElecConn.Flow
                                FlowAmount = UnitUtils.ConvertFromInternalUnits(FlowAmount, UnitTypeId.CubicFeetPerMinute)

                            End If
                        Next
                    End If
                End If

                If FlowAmount = 0 Then

                    Dim TagTagNumber As String = GenTools.GetParameterOrPropertyValue(FI, "Family and Type", MyDoc, "Either", MyDoc)
                    Dim Spacens As String = GenTools.GetParameterOrPropertyValue(FI, LevelLabel, MyDoc, "Either", MyDoc)

                    CountCheck = True
                    html &= "<tr>"

                    html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
                    html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & TagTagNumber & "</p>"
                    html &= "</td>"
                    html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
                    html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & Spacens & "</p>"
                    html &= "</td>"
                    html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
                    html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & FlowAmount & "</p>"
                    html &= "</td>"
                    html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
                    html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & FI.Id.ToString & "</p>"
                    html &= "</td>"

                    html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 0px;" & """>" & "</td>"
                    html &= "</tr>"
                End If
            End If
        Next

        If CountCheck = False Then
            html &= "<tr>"
            html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>" & "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:8pt;font-weight:normal"">"
            html &= "<span style=""color:green;"">" & NoIssuesText & "</span>" & "</p>" & "</td>"
            html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>" & "</td>"
            html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>" & "</td>"
            html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>" & "</td>"
            html &= "</tr>"
        End If

        html &= "</tbody>"
        html &= "</table>"
        html &= "</td>"
        html &= "</tr>"

        SingleIssueStringPair.IssueString = html
        SingleIssueStringPair.HasIssues = CountCheck
        ListOfIssueStringPairs.Add(SingleIssueStringPair)
        html = ""


        'BEGIN PRODUCTION

        ProgressBar1.Value += 1
        ProgressBar1.Refresh()
        System.Windows.Forms.Application.DoEvents()

        html &= "<tr>"
        html &= "<td style=""width: 100%; vertical-align: CENTER;"">"
        ' Heading for sheet-level checks. Everything in this part reads MyDoc.
        html &= "<h1 align=""left"" style=""" & "font-family:" & "Arial;font-size:11pt;font-weight:normal"">" & "<br><br><b>PRODUCTION</b>" & "<hr>" & "</h1>"
        html &= "</td>"
        html &= "</tr>"

        SingleIssueStringPair.IssueString = html
        SingleIssueStringPair.HasIssues = True
        ListOfIssueStringPairs.Add(SingleIssueStringPair)
        html = ""

        'SHEET NO SCALE
        html &= "<tr>"
        html &= "<td style=""width: 100%; vertical-align: CENTER;"">"
        ' The rule line below documents the name test on generic annotation families that the loop
        ' beneath applies.
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:10pt;font-weight:normal"">" & "<u>" & "Plan Sheets " & "<b>Missing Scale or North Arrow</b>" & "</u><br>"
        html &= "<span style="" font-size:8pt; "">" & "Rule: Generic Annotation name contains ""North"" or ""Scale""" & "</span></p>"
        html &= "</td>"
        html &= "</tr>"

        html &= "<tr>"
        html &= "<td style=""width: 100%; vertical-align: CENTER; padding-left: 30px;"">"
        html &= "<table style=""width: 100%; vertical-align: CENTER; border-collapse: collapse; "">"
        html &= "<tbody>"

        html &= "<tr>"
        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & "<b>Sheet Number</b>" & "</p>"
        html &= "</td>"
        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & "<b>Sheet Name</b>" & "</p>"
        html &= "</td>"
        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & "<b>Scale</b>" & "</p>"
        html &= "</td>"
        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & "<b>North Arrow</b>" & "</p>"
        html &= "</td>"

        html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 0px;" & """>" & "</td>"
        html &= "</tr>"

        CountCheck = False

        ' Records the owning view of every generic annotation whose family name contains "north"
        ' or "scale" in any case. A family whose name contains both words is added to both lists.
        ' An annotation placed inside a plan view has that view as its owner, not the sheet, so
        ' only annotations placed directly on a sheet pass the test below.
        Dim NorthList As New List(Of ElementId)
        Dim ScaleList As New List(Of ElementId)
        For Each GAelem As Element In GenAnnoList
            Dim FI As FamilyInstance = TryCast(GAelem, FamilyInstance)
            If FI IsNot Nothing Then
                Dim FamilyName As String = GenTools.GetFamilyStringFromElement(GAelem, MyDoc)
                If FamilyName.ToLower.Contains("north") = True Then
                    NorthList.Add(FI.OwnerViewId)
                End If
                If FamilyName.ToLower.Contains("scale") = True Then
                    ScaleList.Add(FI.OwnerViewId)
                End If
            End If
        Next

        ' A sheet is checked only when its SHEET_SCHEDULED yes/no value does not read 0 and it
        ' carries at least one plan-type view whose name lacks "diagram" and "riser". For example,
        ' a sheet holding only a floor plan named "Level 2 Power Riser" and a section is not
        ' checked at all.
        For Each SHE As Element In SheetList

            'CHECK IF SHEET HAS VIEWS ON IT, SKIP UNLESS HAS PLAN VIEW
            Dim HasPlanView As Boolean = False


            Dim SHT As ViewSheet = TryCast(SHE, ViewSheet)


            ' The label is re-read for every sheet. Elements of the sheets category are
            ' ViewSheets, so SHT is used without a null test. A value of 0 means the empty Then
            ' branch skips the sheet, while a sheet lacking the parameter falls into Else and is
            ' checked.
            Dim IsIssuedPara As String = LabelUtils.GetLabelFor(BuiltInParameter.SHEET_SCHEDULED)
            Dim SheetIssuedTest As Parameter = SHT.LookupParameter(IsIssuedPara)
            ' AndAlso short-circuits, so AsInteger is never called on a missing parameter.
            If SheetIssuedTest IsNot Nothing AndAlso SheetIssuedTest.AsInteger = 0 Then

            Else

                ' GetAllPlacedViews returns the ids of views placed on the sheet. Each one is
                ' fetched from MyDoc, and its ViewType and Name decide whether it counts as a
                ' plan.
                Dim ViewsOnSheet As ISet(Of ElementId) = SHT.GetAllPlacedViews
                For Each EIDV As ElementId In ViewsOnSheet
                    Dim Viewed As View = MyDoc.GetElement(EIDV)
                    ' Only AreaPlan, CeilingPlan, EngineeringPlan and FloorPlan qualify. Drafting
                    ' views, sections, 3D views and legends never make a sheet eligible.
                    If Viewed.ViewType = ViewType.AreaPlan Or Viewed.ViewType = ViewType.CeilingPlan Or Viewed.ViewType = ViewType.EngineeringPlan Or Viewed.ViewType = ViewType.FloorPlan Then
                        ' The name filter is lower-case Contains, so "Riser", "RISER" and "Power
                        ' Diagram 2" all disqualify a view.
                        If Viewed.Name.ToLower.Contains("diagram") = False And Viewed.Name.ToLower.Contains("riser") = False Then
                            HasPlanView = True
                            Exit For
                        End If
                    End If

                Next

                If HasPlanView = True Then

                    Dim ScaleCheck As Boolean = False
                    Dim NorthCheck As Boolean = False

                    ' Sheet ids are compared with the annotation owner ids. A sheet passes only
                    ' with a north annotation and a scale annotation placed directly on it.
                    If NorthList.Contains(SHE.Id) = True Then
                        NorthCheck = True
                    End If

                    If ScaleList.Contains(SHE.Id) = True Then
                        ScaleCheck = True
                    End If

                    ' A row is written when either annotation is missing. Each column shows a
                    ' green mark when the annotation is present and a red X when absent, so a
                    ' sheet missing only the north arrow shows green under Scale and red under
                    ' North Arrow.
                    If ScaleCheck = False Or NorthCheck = False Then
                        CountCheck = True
                        ' ChrW builds the green mark glyph, and the UTF-8 content type declared in
                        ' the head lets it display.
                        Dim GoodScale As String = "<span style=""color:green;""><b>" & "" & ChrW(&H2713) & "" & "</b></span>"
                        If ScaleCheck = False Then
                            GoodScale = "<span style=""color:red;""><b>" & "X" & "</b></span>"
                        End If
                        Dim GoodNorth As String = "<span style=""color:green;""><b>" & "" & ChrW(&H2713) & "" & "</b></span>"
                        If NorthCheck = False Then
                            GoodNorth = "<span style=""color:red;""><b>" & "X" & "</b></span>"
                        End If
                        html &= "<tr>"

                        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
                        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & SHT.SheetNumber & "</p>"
                        html &= "</td>"
                        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
                        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & SHT.Name & "</p>"
                        html &= "</td>"
                        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
                        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & GoodScale & "</p>"
                        html &= "</td>"
                        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
                        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & GoodNorth & "</p>"
                        html &= "</td>"

                        html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 0px;" & """>" & "</td>"
                        html &= "</tr>"

                    End If
                End If

            End If
        Next

        If CountCheck = False Then
            html &= "<tr>"
            html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>" & "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:8pt;font-weight:normal"">"
            html &= "<span style=""color:green;"">" & NoIssuesText & "</span>" & "</p>" & "</td>"
            html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>" & "</td>"
            html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>" & "</td>"
            html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>" & "</td>"
            html &= "</tr>"
        End If

        html &= "</tbody>"
        html &= "</table>"
        html &= "</td>"
        html &= "</tr>"

        SingleIssueStringPair.IssueString = html
        SingleIssueStringPair.HasIssues = CountCheck
        ListOfIssueStringPairs.Add(SingleIssueStringPair)
        html = ""

        'EMPTY SHEETS
        ProgressBar1.Value += 1
        ProgressBar1.Refresh()
        System.Windows.Forms.Application.DoEvents()

        html &= "<tr>"
        html &= "<td style=""width: 100%; vertical-align: CENTER;"">"
        ' Lists scheduled sheets that carry nothing placed on them.
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:10pt;font-weight:normal"">" & "<u>" & "<BR>" & "Empty Sheets" & "</u></p>"
        html &= "</td>"
        html &= "</tr>"

        html &= "<tr>"
        html &= "<td style=""width: 100%; vertical-align: CENTER; padding-left: 30px;"">"
        html &= "<table style=""width: 100%; vertical-align: CENTER; border-collapse: collapse; "">"
        html &= "<tbody>"

        html &= "<tr>"
        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & "<b>Sheet Number</b>" & "</p>"
        html &= "</td>"
        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & "<b>Sheet Name</b>" & "</p>"
        html &= "</td>"

        html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 0px;" & """>" & "</td>"
        html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 0px;" & """>" & "</td>"
        html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 0px;" & """>" & "</td>"
        html &= "</tr>"

        CountCheck = False

        ' Checks for empty sheets among those not excluded by SHEET_SCHEDULED. A sheet with no
        ' placed views is listed unless it owns a placed panel schedule, a schedule other than a
        ' title-block revision schedule, or a raster image. HasPlanView is reused here as the
        ' "sheet is empty" flag and is set only after all three exemptions fail. For example, a
        ' sheet with only a title block and its revision schedule is listed, while one with an
        ' image is not.
        For Each SHE As Element In SheetList
            Dim SHT As ViewSheet = TryCast(SHE, ViewSheet)
            Dim HasPlanView As Boolean = False

            Dim IsIssuedPara As String = LabelUtils.GetLabelFor(BuiltInParameter.SHEET_SCHEDULED)
            Dim SheetIssuedTest As Parameter = SHT.LookupParameter(IsIssuedPara)
            ' Uses the same SHEET_SCHEDULED exclusion as the previous check, so both checks skip
            ' exactly the same sheets.
            If SheetIssuedTest IsNot Nothing AndAlso SheetIssuedTest.AsInteger = 0 Then

            Else

                Dim PlacedViews As ISet(Of ElementId) = SHT.GetAllPlacedViews
                ' A sheet with any placed view is never listed here, even if that view shows
                ' nothing.
                If PlacedViews.Count = 0 Then

                    'CHECK OTHER CATEGORIES
                    Dim PanelSchedOK As Boolean = False
                    ' Panel schedules placed on a sheet are owned by it, so a matching OwnerViewId
                    ' means the sheet is in use.
                    For Each elem As Element In PanelScheduleGraphicsList
                        If elem.OwnerViewId = SHE.Id Then
                            PanelSchedOK = True
                            Exit For
                        End If
                    Next

                    If PanelSchedOK = True Then
                        ' This Continue For sits outside the inner loop. It moves to the next
                        ' sheet, and the sheet is not reported.
                        Continue For
                    End If

                    Dim ScheduleOK As Boolean = False
                    For Each elem As Element In ScheduleGraphicsList
                        If elem.OwnerViewId = SHE.Id Then
                            Dim ScheduleCheck As ScheduleSheetInstance = TryCast(elem, ScheduleSheetInstance)
                            ' Revision schedules built into the title block are ignored; otherwise
                            ' any sheet whose title block shows one would count as non-empty. This
                            ' Continue For targets the inner schedule loop, so scanning goes on to
                            ' the next schedule instance rather than the next sheet.
                            If ScheduleCheck IsNot Nothing AndAlso ScheduleCheck.IsTitleblockRevisionSchedule = True Then
                                Continue For
                            End If
                            ScheduleOK = True
                            Exit For
                        End If
                    Next

                    If ScheduleOK = True Then
                        Continue For
                    End If

                    ' Raster images are the last exemption. A sheet reaching the line below has no
                    ' views, no panel schedule, no other schedule and no image.
                    Dim ImagesOK As Boolean = False
                    For Each elem As Element In RasterImageList
                        If elem.OwnerViewId = SHE.Id Then
                            ImagesOK = True
                            Exit For
                        End If
                    Next

                    If ImagesOK = True Then
                        Continue For
                    End If


                    HasPlanView = True
                End If

                If HasPlanView = True Then
                    CountCheck = True
                    html &= "<tr>"

                    html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
                    html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & SHT.SheetNumber & "</p>"
                    html &= "</td>"
                    html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
                    html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & SHT.Name & "</p>"
                    html &= "</td>"

                    html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 0px;" & """>" & "</td>"
                    html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 0px;" & """>" & "</td>"
                    html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 0px;" & """>" & "</td>"
                    html &= "</tr>"
                End If
            End If

        Next

        If CountCheck = False Then
            html &= "<tr>"
            html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>" & "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:8pt;font-weight:normal"">"
            html &= "<span style=""color:green;"">" & NoIssuesText & "</span>" & "</p>" & "</td>"
            html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>" & "</td>"
            html &= "</tr>"
        End If

        html &= "</tbody>"
        html &= "</table>"
        html &= "</td>"
        html &= "</tr>"

        SingleIssueStringPair.IssueString = html
        SingleIssueStringPair.HasIssues = CountCheck
        ListOfIssueStringPairs.Add(SingleIssueStringPair)
        html = ""


        'BEGIN LIFE SAFETY
        ProgressBar1.Value += 1
        ProgressBar1.Refresh()
        System.Windows.Forms.Application.DoEvents()

        html &= "<tr>"
        html &= "<td style=""width: 100%; vertical-align: CENTER;"">"
        ' Heading for life-safety checks.
        html &= "<h1 align=""left"" style=""" & "font-family:" & "Arial;font-size:11pt;font-weight:normal"">" & "<br><br><b>LIFE SAFETY</b>" & "<hr>" & "</h1>"
        html &= "</td>"
        html &= "</tr>"

        SingleIssueStringPair.IssueString = html
        SingleIssueStringPair.HasIssues = True
        ListOfIssueStringPairs.Add(SingleIssueStringPair)
        html = ""

        'DAMPER WITH NO CIRCUIT
        html &= "<tr>"
        html &= "<td style=""width: 100%; vertical-align: CENTER;"">"
        ' The rule line states the name tests that the loop below applies.
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:10pt;font-weight:normal"">" & "<u>" & "<b>Fire/Smoke Damper</b>" & " with No Electrical Circuit" & "</u><br>"
        html &= "<span style="" font-size:8pt; "">" & "Rule: Duct Accessory Family Name contains ""Damper"" and Type Name contains ""Fire"" and ""Smoke""" & "</span></p>"
        html &= "</td>"
        html &= "</tr>"

        html &= "<tr>"
        html &= "<td style=""width: 100%; vertical-align: CENTER; padding-left: 30px;"">"
        html &= "<table style=""width: 100%; vertical-align: CENTER; border-collapse: collapse; "">"
        html &= "<tbody>"

        html &= "<tr>"
        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & "<b>Mark</b>" & "</p>"
        html &= "</td>"
        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & "<b>Family and Type</b>" & "</p>"
        html &= "</td>"
        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & "<b>Level</b>" & "</p>"
        html &= "</td>"
        html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
        html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & "<b>Element ID</b>" & "</p>"
        html &= "</td>"

        html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 0px;" & """>" & "</td>"
        html &= "</tr>"

        CountCheck = False

        ' Checks duct accessories from MyDoc. The family name must contain "damper" and the type
        ' name both "fire" and "smoke", in any case. For example, a type "Fire/Smoke 24x12"
        ' qualifies, while "Fire Only" does not. A qualifying damper is listed when none of its
        ' electrical systems has a BaseEquipment other than the damper itself, the same
        ' feeding-circuit test as the Not Connected check.
        For Each ECS As Element In DuctAccessoryList
            Dim FI As FamilyInstance = TryCast(ECS, FamilyInstance)

            If FI IsNot Nothing Then
                Dim FamilyString As String = GenTools.GetFamilyStringFromElement(ECS, MyDoc)

                If FamilyString.ToLower.Contains("damper") Then
                    Dim TypeString As String = GenTools.GetTypeStringFromElement(ECS, MyDoc)

                    ' A damper whose type name comes back as Nothing is skipped without a row.
                    If TypeString IsNot Nothing Then

                        ' Both words are required, tested with And on lower-case text. A type
                        ' naming only one of them never reaches the circuit test.
                        If TypeString.ToLower.Contains("fire") And TypeString.ToLower.Contains("smoke") Then

                            'OK MOVE ON FOR DAMPER
                            Dim HasRealCirc As Boolean = False
                            Dim MEP As MEPModel = FI.MEPModel
                            Dim Systems As HashSet(Of ElectricalSystem) = CType(MEP.GetElectricalSystems(), HashSet(Of ElectricalSystem))
                            If Systems IsNot Nothing Then
                                For Each Sys In Systems
                                    Try
                                        If Sys.BaseEquipment IsNot Nothing Then
                                            If Sys.BaseEquipment.Id <> FI.Id Then

                                                ' One feeding circuit is enough to clear the damper.
                                                ' Circuits whose base equipment is the damper itself
                                                ' do not count.
                                                HasRealCirc = True
                                                Exit For
                                            End If
                                        End If
                                    Catch ex As Exception

                                    End Try
                                Next
                            End If

                            If HasRealCirc = False Then
                                CountCheck = True

                                Dim TagTagNumber As String = ""
                                ' Mark is read from the instance. An unset Mark comes back as
                                ' Nothing and shows as an empty cell.
                                Dim TypeMarkParam As Parameter = FI.LookupParameter(MarkLabel)
                                If TypeMarkParam IsNot Nothing Then
                                    TagTagNumber = TypeMarkParam.AsString
                                End If

                                Dim FamilyType As String = GenTools.GetParameterOrPropertyValue(FI, "Family and Type", MyDoc, "Either", MyDoc)

                                Dim LevelName As String = GenTools.GetParameterOrPropertyValue(FI, LevelLabel, MyDoc, "Either", MyDoc)


                                html &= "<tr>"

                                html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
                                html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & TagTagNumber & "</p>"
                                html &= "</td>"
                                html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
                                html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & FamilyType & "</p>"
                                html &= "</td>"
                                html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
                                html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & LevelName & "</p>"
                                html &= "</td>"
                                html &= "<td style=""width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>"
                                html &= "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:9pt;font-weight:normal"">" & FI.Id.ToString & "</p>"
                                html &= "</td>"

                                html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 0px;" & """>" & "</td>"
                                html &= "</tr>"
                            End If

                        End If
                    End If

                End If
            End If
        Next

        If CountCheck = False Then
            html &= "<tr>"
            html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>" & "<p style=""" & "padding:" & "0px 0px 0px " & Padding & "px;" & "font-family:Arial;font-size:8pt;font-weight:normal"">"
            html &= "<span style=""color:green;"">" & NoIssuesText & "</span>" & "</p>" & "</td>"
            html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>" & "</td>"
            html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>" & "</td>"
            html &= "<td style=""" & "width: " & CellWidthPercent & "%" & "; vertical-align: top; border: 1px solid black;" & """>" & "</td>"
            html &= "</tr>"
        End If

        html &= "</tbody>"
        html &= "</table>"
        html &= "</td>"
        html &= "</tr>"

        SingleIssueStringPair.IssueString = html
        SingleIssueStringPair.HasIssues = CountCheck
        ListOfIssueStringPairs.Add(SingleIssueStringPair)
        html = ""

        'END OF LOOP
        ProgressBar1.Value += 1
        ' This final increment brings Value to sixteen, equal to Maximum, just before the bar and
        ' label are hidden.
        ProgressBar1.Refresh()
        System.Windows.Forms.Application.DoEvents()

        ''END OF REPORT----------------------------
        'HIDE PROGRESS BAR
        Label1.Visible = False
        ProgressBar1.Visible = False

        ' Closes the tbody, the outer table, the div, the body and the html element opened in the
        ' first fragment. This piece must stay last in the list for the joined fragments to be
        ' well formed.
        html &= "</tbody>"
        html &= "</table></div>"
        html &= "</BODY></HTML>"


        SingleIssueStringPair.IssueString = html
        SingleIssueStringPair.HasIssues = True
        ListOfIssueStringPairs.Add(SingleIssueStringPair)
        html = ""

        ' Returns 22 pairs in the order written: the opening frame with the ELECTRICAL heading,
        ' four further headings, sixteen check sections and the closing fragment.
        Return ListOfIssueStringPairs


    End Function
#End Region

End Class
