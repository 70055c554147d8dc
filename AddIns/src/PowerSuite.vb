Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports System.ComponentModel
Imports System.IO
Imports System.Text
Imports Microsoft.Win32
Imports Revit.GARRILOR.GeneralTools

''' <summary>
''' Manual transaction mode leaves transactions to the command itself; this one opens none, because
''' it only reads the model and writes to files, the registry and other windows.
''' </summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)> _
Public Class PowerSuite
    Implements IExternalCommand
    ''' <summary>
    ''' WM_CLOSE and the GW_ values are Win32 message and GetWindow command codes that go with the
    ''' user32 declarations below.
    ''' </summary>
    Const WM_CLOSE As Integer = &H10
    Const GW_CHILD As Integer = 5
    Const GW_HWNDFIRST As Integer = 0
    Const GW_HWNDLAST As Integer = 1
    Const GW_HWNDNEXT As Integer = 2
    Const GW_HWNDPREV As Integer = 3
    Const GW_MAX As Integer = 5
    Const GW_OWNER As Integer = 4

    ''' <summary>
    ''' Win32 window functions bound through Declare; the aliases ending in A are the ANSI entry
    ''' points, so their string arguments are marshalled as ANSI text.
    ''' </summary>
    Private Declare Function FindWindow Lib "user32" Alias "FindWindowA" (ByVal lpClassName As String, ByVal lpWindowName As String) As Long
    ''' <summary>
    ''' Two SetForegroundWindow overloads exist. The call in Execute passes the IntPtr returned by
    ''' FindWindowByTitle, so VB resolves it to the private IntPtr form.
    ''' </summary>
    Public Declare Function SetForegroundWindow Lib "user32" (ByVal hWnd As Long) As Long
    Private Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As IntPtr) As Long
    Private Declare Function getwindow Lib "user32" Alias "GetWindow" (ByVal hwnd As Long, ByVal wCmd As Long) As Long
    Private Declare Function GetWindowText Lib "user32" Alias "GetWindowTextA" (ByVal hwnd As Long, ByVal lpString As String, ByVal cch As Long) As Long
    Private Declare Function GetWindowTextLength Lib "user32" Alias "GetWindowTextLengthA" (ByVal hwnd As Long) As Long
    Public Declare Function EndTask Lib "user32.dll" (ByVal hWnd As IntPtr) As Integer
    ''' <summary>
    ''' Progress dialog shown while the worker copies the database from the network. DoWork reports
    ''' progress that fills its progress bar and byte boxes. The completion handler closes it and sets this
    ''' field to Nothing, so it serves one copy per command instance.
    ''' </summary>
    Dim NewNetworkForm As New NetworkUpdateForm
    ' Error raised by the network copy, if any; set by the completion handler.
    Dim NetworkCopyError As Exception
    ''' <summary>
    ''' Declared WithEvents so that assigning a new BackgroundWorker in Execute attaches the DoWork
    ''' and RunWorkerCompleted handlers through their Handles clauses.
    ''' </summary>
    Public WithEvents BackgroundWorker As BackgroundWorker
    ''' <summary>
    ''' Runs the whole command in a fixed order. It gathers circuits, electrical equipment and
    ''' flagged fixtures from the active document, writes RevitCircuits.dat and RevitPanels.dat, and
    ''' has ExportMech write RevitEquipment.dat. It then works out the project's database path,
    ''' creates that database by copying if it is missing, rewrites Power Suite.ini and opens the
    ''' database. Every path that returns reports Succeeded, including the one where no database was
    ''' found.
    ''' </summary>
    Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim MyGenTools As New GeneralTools
        MyGenTools.ClearAccessWarnings()
        Dim uiApp As UIApplication = revit.Application
        Dim CurrentDoc As Document = uiApp.ActiveUIDocument.Document

        ' Each query gets its own FilteredElementCollector, because filters applied to a collector
        ' narrow that same collector and cannot be undone for a different category.
        Dim IDCollector As New FilteredElementCollector(CurrentDoc)
        ' Collects electrical circuit elements together with those of a second category given by
        ' raw id. The circuit loop later writes rows only for systems whose type is PowerCircuit.
        Dim circuits As ICollection(Of Element) = IDCollector.WherePasses(New LogicalOrFilter(New ElementCategoryFilter(BuiltInCategory.OST_ElectricalCircuit),
                                                                                            New ElementCategoryFilter(CType(-2008152, BuiltInCategory)))).ToElements

        Dim FiltCol As FilteredElementCollector = New FilteredElementCollector(CurrentDoc)
        ' devices starts as every placed electrical equipment instance. The fixture loop below
        ' appends flagged fixtures to it, so both kinds go through the same panel-file loop.
        Dim devices As ICollection(Of Element) = FiltCol.OfCategory(BuiltInCategory.OST_ElectricalEquipment).WhereElementIsNotElementType().ToElements()
        Dim elem As Element
        Dim FilteredCol As FilteredElementCollector = New FilteredElementCollector(CurrentDoc)
        Dim fixtures As ICollection(Of Element) = FilteredCol.OfCategory(BuiltInCategory.OST_ElectricalFixtures).WhereElementIsNotElementType().ToElements()

        ' A fixture is exported when the first parameter whose name contains "export for calc", in
        ' any letter case, holds a nonzero integer. Instance parameters are searched first. The
        ' type is searched only when the instance has no such parameter, so an instance value of 0
        ' overrides a type value of 1.
        For Each elem In fixtures
            Dim myPSIterator As ParameterSetIterator = elem.Parameters.GetEnumerator
            Dim ExportFound As Boolean = False
            Do While myPSIterator.MoveNext
                Dim thisparam As Parameter = myPSIterator.Current
                If Not thisparam.Definition Is Nothing Then
                    If thisparam.Definition.Name.ToLower.Contains("export for calc") Then
                        Dim ExportVal As Boolean = False
                        Try
                            ' CBool treats any nonzero integer as True. If reading the value
                            ' throws, the catch leaves the fixture out, and the flag still counts
                            ' as found.
                            ExportVal = CBool(thisparam.AsInteger)
                            If ExportVal Then devices.Add(elem)
                        Catch ex As Exception
                            Dim mystring As String = ex.Message
                        End Try
                        ' Marking the flag as found, even when its value was False or unreadable,
                        ' stops the type-level search below for this fixture.
                        ExportFound = True
                        Exit Do
                    End If
                End If
            Loop
            If Not ExportFound Then
                ' Falls back to the element's type parameters. Nothing comes back when no type can
                ' be resolved, and the fixture is then not exported.
                Dim myPSTypeIterator As ParameterSetIterator = GetTypeParameterSetIterator(elem, CurrentDoc)
                If Not myPSTypeIterator Is Nothing Then
                    Do While myPSTypeIterator.MoveNext
                        Dim thisparam As Parameter = myPSTypeIterator.Current
                        If Not thisparam.Definition Is Nothing Then
                            If thisparam.Definition.Name.ToLower.Contains("export for calc") Then
                                Dim ExportVal As Boolean = False
                                Try
                                    ExportVal = CBool(thisparam.AsInteger)
                                    If ExportVal Then devices.Add(elem)
                                Catch ex As Exception
                                    Dim mystring As String = ex.Message
                                End Try
                                Exit Do
                            End If
                        End If
                    Loop
                End If
            End If
        Next

        ' Both export files live in a fixed folder that must already exist; otherwise the
        ' FileStream constructor throws and the command stops. FileMode.Create truncates the
        ' previous export, and Encoding.Unicode writes UTF-16 text preceded by a byte order mark.
        Dim FilePath As String = "C:\Revit\Common\RevitCircuits.dat"
        Dim FileStream As System.IO.FileStream = New System.IO.FileStream(FilePath, System.IO.FileMode.Create, System.IO.FileAccess.Write)
        Dim StreamW As StreamWriter = New StreamWriter(FileStream, Encoding.Unicode)
        ' Header of the circuit file. Every line, header and rows alike, ends with a tab, so each
        ' has one empty last field. The row writer further down must keep exactly this column
        ' order.
        StreamW.WriteLine("Panel" & vbTab & "CircuitNumber" & vbTab & "Voltage" & vbTab & "Rating" & vbTab & "Poles" & vbTab & "LoadName" & vbTab & "ApparentLoad" & vbTab & "LoadClassification" & vbTab & "Length" & vbTab & "WireSize" & vbTab & "VoltageDrop" & vbTab & "Runs" & vbTab & "Hots" & vbTab & "Neutrals" & vbTab & "Grounds" & vbTab & "WireType" & vbTab & "ApparentLoadPhaseA" & vbTab & "ApparentLoadPhaseB" & vbTab & "ApparentLoadPhaseC" & vbTab & "CktParentID" & vbTab & "CktID" & vbTab)
        Dim FilePath2 As String = "C:\Revit\Common\RevitPanels.dat"
        Dim FileStream2 As System.IO.FileStream = New System.IO.FileStream(FilePath2, System.IO.FileMode.Create, System.IO.FileAccess.Write)
        Dim StreamW2 As StreamWriter = New StreamWriter(FileStream2, Encoding.Unicode)
        Try
        ' Header of the panel file: 32 named columns, each followed by a tab. Both row builders in
        ' the equipment loop fill these columns by position, so adding a field means editing this
        ' header and both row strings together.
        StreamW2.WriteLine("DeviceName" & vbTab &
                           "LoadName" & vbTab &
                           "TypeName" & vbTab &
                           "FamilyName" & vbTab &
                           "ParentDevice" & vbTab &
                           "UniqueID" & vbTab &
                           "BusAmps" & vbTab &
                           "AmpRating" & vbTab &
                           "Main" & vbTab &
                           "Mounting" & vbTab &
                           "MaxNumPoles" & vbTab &
                           "ISCRating" & vbTab &
                           "Enclosure" & vbTab &
                           "BreakerTrip" & vbTab &
                           "Voltage" & vbTab &
                           "Poles" & vbTab &
                           "Comments" & vbTab &
                           "Modifications" & vbTab &
                           "PhaseALoad" & vbTab &
                           "PhaseBLoad" & vbTab &
                           "PhaseCLoad" & vbTab &
                           "3DLocation" & vbTab &
                           "WorksetID" & vbTab &
                           "ElementID" & vbTab &
                           "FeederDistance" & vbTab &
                           "ApparentLoad" & vbTab &
                           "ParentElementID" & vbTab &
                           "SubFeedLugs" & vbTab &
                           "ScheduleLevel" & vbTab &
                           "IGGnd" & vbTab &
                           "NeutralRating" & vbTab &
                           "STMain" & vbTab
                           )
        ' A synthetic root row named Utility is written first, so devices without a feeding panel
        ' have a parent to point at. Counting the tabs, the "3" lands in the sixteenth column,
        ' under the Poles heading, and every other column is empty.
        StreamW2.WriteLine("Utility" & vbTab &
                    vbTab &
                    vbTab &
                    vbTab &
                    vbTab &
                    vbTab &
                    vbTab &
                    vbTab &
                    vbTab &
                    vbTab &
                    vbTab &
                    vbTab &
                    vbTab &
                    vbTab &
                    vbTab &
                    "3" & vbTab
                    )
        Dim circ As Electrical.ElectricalSystem
        ' Counter for circuits whose number reads "<unnamed>". They get 1, 2, 3 and so on in
        ' collector order, so such numbers are unique within one run but may differ between runs.
        Dim CktNum As Integer = 1
        For Each elem In circuits
            circ = TryCast(elem, Electrical.ElectricalSystem)
            ' Only power circuits produce a row; the system type is compared by its enum name as
            ' text.
            If circ.SystemType.ToString = "PowerCircuit" Then
                Dim PanelName As String = "Not found"
                Dim CircNum As String = "Not found"
                Dim CircVoltage As String = "Not found"
                Dim CircRating As String = ""
                Dim CircApparentLoadPhaseA As String = ""
                Dim CircApparentLoadPhaseB As String = ""
                Dim CircApparentLoadPhaseC As String = ""
                Dim CircPoles As String = ""
                Dim LoadName As String = "Not found"
                Dim DemandLoad As String = ""
                Dim CircLoadClass As String = ""
                Dim CircLength As String = ""
                Dim CircFeederDistance As String = ""
                Dim CircSize As String = ""
                Dim CircRuns As String = ""
                Dim CircHots As String = ""
                Dim CircNeutrals As String = ""
                Dim CircGrounds As String = ""
                Dim CircWireType As String = ""
                Dim PanelID As String = ""
                Dim CCID As String = ""
                PanelName = circ.PanelName
                ' A circuit not connected to a panel reports an empty panel name. It is filed
                ' under Utility, which matches the synthetic root row of the panel file.
                If PanelName = vbNullString Then PanelName = "Utility"
                CircNum = circ.CircuitNumber
                If CircNum = "<unnamed>" Then
                    CircNum = CStr(CktNum)
                    CktNum += 1
                End If
                ' Voltage, apparent load and the three phase loads are all divided by 10.76391 and
                ' rounded to whole numbers. For example, a raw value of 1291.67 gives 1291.67 /
                ' 10.76391 ≈ 120.0002, which is written as "120".
                CircVoltage = CStr(Math.Round(Val(circ.Voltage) / 10.76391, 0))
                CircRating = circ.Rating
                CircPoles = circ.PolesNumber
                LoadName = circ.LoadName
                DemandLoad = CStr(Math.Round(Val(circ.ApparentLoad) / 10.76391, 0))
                CircApparentLoadPhaseA = CStr(Math.Round(Val(circ.ApparentLoadPhaseA) / 10.76391, 0))
                CircApparentLoadPhaseB = CStr(Math.Round(Val(circ.ApparentLoadPhaseB) / 10.76391, 0))
                CircApparentLoadPhaseC = CStr(Math.Round(Val(circ.ApparentLoadPhaseC) / 10.76391, 0))

                CircLoadClass = circ.LoadClassifications.ToString
                ' Length and base-equipment id are read in one Try. When the circuit has no base
                ' equipment, reading its Id fails, and the catch then blanks the length as well as
                ' the panel id, even though the length itself was read.
                Try
                    CircLength = circ.Length
                    CircFeederDistance = ""
                    PanelID = circ.BaseEquipment.Id.Value.ToString()
                Catch ex As Exception
                    CircLength = ""
                    CircFeederDistance = ""
                    PanelID = ""
                End Try
                ' Wire size and wire type are always written empty. The feeder-distance value,
                ' also empty, sits under the VoltageDrop heading.
                CircSize = ""
                CircRuns = CStr(circ.RunsNumber)
                CircHots = CStr(circ.HotConductorsNumber)
                CircNeutrals = CStr(circ.NeutralConductorsNumber)
                CircGrounds = CStr(circ.GroundConductorsNumber)
                CCID = circ.Id.Value.ToString()


                ' Fields follow the header by position. Length gets CircLength, WireSize gets
                ' CircSize, VoltageDrop gets CircFeederDistance, CktParentID gets the base
                ' equipment's id and CktID gets the circuit's own id.
                StreamW.WriteLine(PanelName + vbTab + CircNum + vbTab + CircVoltage + vbTab + CircRating + vbTab + CircPoles + vbTab + LoadName + vbTab + DemandLoad + vbTab + CircLoadClass + vbTab + CircLength + vbTab + CircSize + vbTab + CircFeederDistance + vbTab + CircRuns + vbTab + CircHots + vbTab + CircNeutrals + vbTab + CircGrounds + vbTab + CircWireType + vbTab + CircApparentLoadPhaseA + vbTab + CircApparentLoadPhaseB + vbTab + CircApparentLoadPhaseC + vbTab + PanelID + vbTab + CCID + vbTab)
            End If
        Next 'end circuits loop

        ' Shared parameter names used to build a name for fixtures that have no Panel Name
        ' parameter; the two labels below are the fall-backs.
        Dim TagParameterName As String = "Tag |G|"
        Dim TagNumberParameterName As String = "Tag Number |G|"

        ' LabelUtils returns the user-visible names of the built-in Type Mark and Mark parameters
        ' in Revit's current language, so LookupParameter by name finds them on any language
        ' install.
        Dim defaulttag1 As String = LabelUtils.GetLabelFor(BuiltInParameter.ALL_MODEL_TYPE_MARK) 'Type Mark
        Dim defaulttag2 As String = LabelUtils.GetLabelFor(BuiltInParameter.ALL_MODEL_MARK) 'Mark
        ' Names already written to the panel file. A repeated name gets the element id appended,
        ' which keeps DeviceName unique across rows. For example, a second "LP-1" with element id
        ' 202 becomes "LP-1_202".
        Dim MyDeviceList As New List(Of String)

        For Each elem In devices
            ' Only family instances are handled, since the Symbol and MEPModel read below exist on
            ' FamilyInstance.
            If TypeOf (elem) Is FamilyInstance Then
                Dim DevPanelName As String
                Dim DeviceName As String = "not found"
                Dim DevType As String = "Not found"
                Dim DevTypeName As String = ""
                Dim DevFamilyName As String = ""
                Dim DevAmpRating As String
                Dim DevBusAmps As String = ""
                Dim DevMainAmps As String = ""
                Dim DevMain As String = ""
                Dim DevMounting As String = ""
                Dim DevMaxDeviceNoPoles As String = ""
                Dim DevIASCRating As String = ""
                Dim DevEnclosure As String = ""
                Dim DevVoltage As String
                Dim DevPoles As String
                Dim DevComments As String = ""
                Dim DevModifications As String = ""
                Dim DevLoadName As String
                Dim DevPhaseALoad As String = ""
                Dim DevPhaseBLoad As String = ""
                Dim DevPhaseCLoad As String = ""
                Dim DevAL As String = ""
                Dim DevLength As String = ""
                Dim DevWireSize As String = ""
                Dim DevWireType As String
                Dim DevLocation As String
                Dim DevWorksetID As String = ""
                Dim DevElementID As String
                Dim DevCktParentID As String
                Dim DevFeedThruLugs As String = ""
                Dim DevIsoBar As String = ""
                Dim ScheduleLevel As String = ""
                Dim STMain As String = ""
                Dim NeutralAmpRating As String = ""
                Dim CurrentDeviceFamilyInstance As FamilyInstance = TryCast(elem, FamilyInstance)
                DevTypeName = CurrentDeviceFamilyInstance.Symbol.Name
                DevFamilyName = CurrentDeviceFamilyInstance.Symbol.Family.Name

                ' Instance parameters are matched by exact display name. Each one is read inside
                ' its own Try, so a parameter that throws, for example one without a definition,
                ' is skipped without losing the others.
                Dim GenIterator As ParameterSetIterator = elem.Parameters.GetEnumerator
                Do While GenIterator.MoveNext
                    Dim thisparam As Parameter = GenIterator.Current
                    Try
                        Select Case thisparam.Definition.Name
                            Case "Panel Name"
                                ' An empty Panel Name becomes "[UNNAMED]_" followed by the element
                                ' id, and the duplicate check then runs on that result.
                                DeviceName = thisparam.AsString
                                If DeviceName = "" Then DeviceName = "[UNNAMED]_" & elem.Id.ToString
                                If MyDeviceList.Contains(DeviceName) Then DeviceName &= "_" & elem.Id.ToString
                                MyDeviceList.Add(DeviceName)
                            Case "Main Amps |G|"
                                DevMainAmps = thisparam.AsDouble.ToString
                            Case "Bus Amps |G|"
                                DevBusAmps = thisparam.AsDouble.ToString
                            Case "Main Type |G|"
                                DevMain = thisparam.AsString
                            Case "Mounting |G|"
                                DevMounting = thisparam.AsString
                            Case "Max #1 Pole Breakers"
                                DevMaxDeviceNoPoles = thisparam.AsInteger.ToString
                            Case "AIC Rating |G|"
                                DevIASCRating = thisparam.AsString
                            Case "Enclosure"
                                DevEnclosure = thisparam.AsString
                            Case "Comments"
                                DevComments = thisparam.AsString
                            Case "Modifications"
                                DevModifications = thisparam.AsString
                            Case "Apparent Load Phase A"
                                DevPhaseALoad = thisparam.AsValueString
                            Case "Apparent Load Phase B"
                                DevPhaseBLoad = thisparam.AsValueString
                            Case "Apparent Load Phase C"
                                DevPhaseCLoad = thisparam.AsValueString
                            Case "Total Connected"
                                DevAL = thisparam.AsValueString
                            Case "Workset"
                                DevWorksetID = thisparam.AsInteger.ToString
                            Case "Feed-Thru Lugs |G|"
                                DevFeedThruLugs = thisparam.AsInteger.ToString
                            Case "Iso Ground Bar |G|"
                                DevIsoBar = thisparam.AsInteger.ToString
                            Case "NeutralRating"
                                ' A stored 0 is written as "100%". Any other value is multiplied
                                ' by 100, so 1.5 becomes "150%" and 0.5 becomes "50%".
                                If thisparam.AsDouble = 0 Then
                                    NeutralAmpRating = "100%"
                                Else
                                    NeutralAmpRating = CStr(thisparam.AsDouble * 100) & "%"
                                End If
                            Case "STMain"
                                STMain = thisparam.AsInteger.ToString
                            Case "Schedule Level"
                                ' Schedule Level holds an element id, and the referenced element's
                                ' Name parameter supplies the text. An id that resolves to no
                                ' element leaves ScheduleLevel empty.
                                Dim myFoundElement As Element = CurrentDoc.GetElement(thisparam.AsElementId)
                                If myFoundElement Is Nothing Then

                                Else
                                    Dim myPSIterator As ParameterSet = myFoundElement.Parameters

                                    For Each myParam1 As Parameter In myPSIterator
                                        Dim thisparamdefname1 As String = myParam1.Definition.Name
                                        Select Case thisparamdefname1
                                            Case "Name"
                                                ScheduleLevel = myParam1.AsString
                                        End Select
                                    Next
                                End If
                        End Select
                    Catch ex As Exception
                    End Try
                Loop

                ' Joins the main amps number with the main type text: "225" and "MCB" give "225
                ' MCB". When there is no main-type value, the result ends in a space.
                DevMainAmps &= " " & DevMain
                ' Type parameters are read after the instance ones, so a type-level Feed-Thru Lugs
                ' or Bus Amps value replaces the instance value. A KVA type parameter also
                ' overwrites the BusAmps column.
                Dim PSTypeIterator As ParameterSetIterator = CurrentDeviceFamilyInstance.Symbol.Parameters.GetEnumerator
                Do While PSTypeIterator.MoveNext
                    Dim thisparam As Parameter = PSTypeIterator.Current
                    Select Case thisparam.Definition.Name
                        Case "Feed-Thru Lugs |G|"
                            DevFeedThruLugs = thisparam.AsInteger.ToString
                        Case "Bus Amps |G|"
                            DevBusAmps = thisparam.AsDouble.ToString
                        ' For example, a Double value of 107639.1 gives 107639.1 × 0.09290304 /
                        ' 1000 ≈ 9.999999, which rounds to 10.0 and is written as "10". A KVA
                        ' stored as another type is written as its display string instead.
                        Case "KVA |G|"
                            If thisparam.StorageType = StorageType.Double Then 'Parameter is a double and value is feet2
                                DevBusAmps = CStr(Math.Round(thisparam.AsDouble * 0.09290304 / 1000, 1)) 'Convert to meters2, then convert from W/m2 to kW
                            Else
                                DevBusAmps = thisparam.AsValueString
                            End If
                    End Select
                Loop

                ' Coordinates come back as text from the shared tools, then are converted to feet
                ' and rounded to one decimal. If a conversion throws, that coordinate and the ones
                ' after it stay as returned.
                Dim Xloc As String = MyGenTools.GetParameterOrPropertyValue(elem, "Location.X", CurrentDoc, "Either", CurrentDoc)
                Dim Yloc As String = MyGenTools.GetParameterOrPropertyValue(elem, "Location.Y", CurrentDoc, "Either", CurrentDoc)
                Dim Zloc As String = MyGenTools.GetParameterOrPropertyValue(elem, "Location.Z", CurrentDoc, "Either", CurrentDoc)
                Try
                    Xloc = CStr(Math.Round(MyGenTools.ConvertProjectUnitsToFeet(Xloc, CurrentDoc), 1))
                    Yloc = CStr(Math.Round(MyGenTools.ConvertProjectUnitsToFeet(Yloc, CurrentDoc), 1))
                    Zloc = CStr(Math.Round(MyGenTools.ConvertProjectUnitsToFeet(Zloc, CurrentDoc), 1))
                Catch ex As Exception
                    Dim MyString As String = ""
                End Try
                ' All three coordinates go into one column as "X,Y,Z", for example "12.5,40,0".
                DevLocation = Xloc & "," & Yloc & "," & Zloc
                DevElementID = elem.Id.Value.ToString()
                Dim mechequip As MEPModel = CurrentDeviceFamilyInstance.MEPModel
                ' The circuits connected to this device. Nothing, or a set holding only circuits
                ' the device feeds, ends in the single Utility row written further down.
                Dim ckts As System.Collections.Generic.HashSet(Of Electrical.ElectricalSystem) = mechequip.GetElectricalSystems()
                ' A device still named "not found" had no Panel Name parameter. Electrical
                ' fixtures then get "tag-number", built from the type's tag and the instance's tag
                ' number, or from Type Mark and Mark when those shared parameters are missing; for
                ' example "RCP" and "12" give "RCP-12". Equipment of other categories keeps "not
                ' found".
                If DeviceName = "not found" Then
                    ' Compares the category id's integer value with the enum value.
                    If elem.Category.Id.Value = BuiltInCategory.OST_ElectricalFixtures Then
                        Dim atag1 As String = ""
                        Dim pPtypemark As Parameter = CurrentDeviceFamilyInstance.Symbol.LookupParameter(TagParameterName)
                        If Not pPtypemark Is Nothing Then
                            atag1 = pPtypemark.AsString
                        Else
                            pPtypemark = CurrentDeviceFamilyInstance.Symbol.LookupParameter(defaulttag1)
                            If Not pPtypemark Is Nothing Then atag1 = pPtypemark.AsString
                        End If
                        Dim atag2 As String = ""
                        Dim pPinstancemark As Parameter = CurrentDeviceFamilyInstance.LookupParameter(TagNumberParameterName)
                        If Not pPinstancemark Is Nothing Then
                            atag2 = pPinstancemark.AsString
                        Else
                            pPinstancemark = CurrentDeviceFamilyInstance.LookupParameter(defaulttag2)
                            If Not pPinstancemark Is Nothing Then atag2 = pPinstancemark.AsString
                        End If
                        DeviceName = atag1 & "-" & atag2
                    End If
                End If
                Dim FoundCkt As Boolean = False
                If ckts Is Nothing Then

                Else
                    Dim thisckt As Electrical.ElectricalSystem
                    For Each thisckt In ckts
                        DevPanelName = thisckt.PanelName
                        DevCktParentID = thisckt.CircuitNumber

                        ' A circuit whose panel name equals this device's name is one the device
                        ' itself feeds, so it is skipped. Each remaining circuit, one feeding the
                        ' device, yields its own row, so a device fed by two circuits appears
                        ' twice.
                        If DevPanelName = DeviceName Then
                        Else
                            Try
                                ' DevWireType receives the feeding panel's element id and is
                                ' written under ParentElementID. When the circuit has no base
                                ' equipment, both this id and the length are blanked.
                                DevLength = CStr(thisckt.Length)
                                DevWireType = thisckt.BaseEquipment.Id.Value.ToString
                            Catch ex As Exception
                                DevLength = ""
                                DevWireType = ""
                            End Try
                            ' Uses the same 10.76391 scaling as the circuit file, so a circuit
                            ' shows the same voltage in both files.
                            DevVoltage = CStr(Math.Round(Val(thisckt.Voltage) / 10.76391, 0))
                            DevAmpRating = CStr(thisckt.Rating)
                            DevPoles = CStr(thisckt.PolesNumber)
                            DevLoadName = thisckt.LoadName
                            If DevPanelName = vbNullString Then DevPanelName = "Utility"

                            ' The circuit rating fills both the AmpRating column, through
                            ' DevWireSize, and the BreakerTrip column.
                            DevWireSize = DevAmpRating

                            ' Fields follow the 32-column header by position. DevMainAmps goes
                            ' under Main, DevLength under FeederDistance, DevAL under
                            ' ApparentLoad, DevWireType under ParentElementID, DevFeedThruLugs
                            ' under SubFeedLugs and DevIsoBar under IGGnd.
                            Dim myoutstr As String = DeviceName & vbTab & DevLoadName & vbTab & DevTypeName & vbTab & DevFamilyName & vbTab & DevPanelName & vbTab & elem.UniqueId & vbTab & DevBusAmps & vbTab & DevWireSize & vbTab & DevMainAmps & vbTab & DevMounting & vbTab & DevMaxDeviceNoPoles & vbTab & DevIASCRating & vbTab & DevEnclosure & vbTab & DevAmpRating & vbTab & DevVoltage & vbTab & DevPoles & vbTab & DevComments & vbTab & DevModifications & vbTab & DevPhaseALoad & vbTab & DevPhaseBLoad & vbTab & DevPhaseCLoad & vbTab & DevLocation & vbTab & DevWorksetID & vbTab & DevElementID & vbTab & DevLength & vbTab & DevAL & vbTab & DevWireType & vbTab & DevFeedThruLugs & vbTab & ScheduleLevel & vbTab & DevIsoBar & vbTab & NeutralAmpRating & vbTab & STMain & vbTab
                            ' A line break inside parameter text, such as a multi-line Comments
                            ' value, would split the row. CRLF is first collapsed to CR, and every
                            ' CR then becomes a space, so "A" CRLF "B" is written as "A B".
                            myoutstr = myoutstr.Replace(vbCrLf, vbCr)
                            myoutstr = myoutstr.Replace(vbCr, " ")
                            StreamW2.WriteLine(myoutstr)
                            FoundCkt = True
                        End If
                    Next
                End If
                ' Reached when the device has no circuits or only circuits it feeds. The LoadName,
                ' BreakerTrip, Voltage, Poles and ParentElementID columns are left empty, and the
                ' Utility parent links the device to the synthetic root row.
                If Not FoundCkt Then
                    'Write the line anyway in case this device is connected to a utility panel
                    DevPanelName = "Utility"
                    Dim myoutstr As String = DeviceName & vbTab & vbTab & DevTypeName & vbTab & DevFamilyName & vbTab & DevPanelName & vbTab & elem.UniqueId & vbTab & DevBusAmps & vbTab & DevWireSize & vbTab & DevMainAmps & vbTab & DevMounting & vbTab & DevMaxDeviceNoPoles & vbTab & DevIASCRating & vbTab & DevEnclosure & vbTab & vbTab & vbTab & vbTab & DevComments & vbTab & DevModifications & vbTab & DevPhaseALoad & vbTab & DevPhaseBLoad & vbTab & DevPhaseCLoad & vbTab & DevLocation & vbTab & DevWorksetID & vbTab & DevElementID & vbTab & DevLength & vbTab & DevAL & vbTab & vbTab & DevFeedThruLugs & vbTab & ScheduleLevel & vbTab & DevIsoBar & vbTab & NeutralAmpRating & vbTab & STMain & vbTab
                    myoutstr = myoutstr.Replace(vbCrLf, vbCr)
                    myoutstr = myoutstr.Replace(vbCr, " ")
                    StreamW2.WriteLine(myoutstr)
                End If
            End If
        Next 'end equipment loop
        Finally
        ' Closing both writers flushes the two files to disk before ExportMech runs and before the
        ' database is opened.
        StreamW.Close()
        StreamW2.Close()
        End Try
        ' Writes the third export file, for mechanical equipment, from the same active document.
        ExportMech(revit)

        Dim myModelPath As String
        Dim PrimaryFolder As String
        Dim SecondaryFolder As String
        Dim DatabaseFilePath As String
        Dim myCentralPath As String = Nothing
        ' For a workshared model, the central model's path supplies the database name, so every
        ' local copy of one central shares the same database. Otherwise the model's own path is
        ' used.
        If CurrentDoc.IsWorkshared Then
            If CurrentDoc.GetWorksharingCentralModelPath IsNot Nothing Then myCentralPath = ModelPathUtils.ConvertModelPathToUserVisiblePath(CurrentDoc.GetWorksharingCentralModelPath)
        End If
        Dim myFilePath As String = CurrentDoc.PathName
        ' VB compares a String with Nothing as if it were "", so an empty central path also falls
        ' back to the file path.
        If myCentralPath <> Nothing Then
            myModelPath = myCentralPath
        Else
            myModelPath = myFilePath
        End If
        Dim myPos As Integer
        Dim myIndex As Integer
        ' Finds the last "\" or "/" in the path. For "\\srv\Jobs\Tower.rvt", the folder part is
        ' "\\srv\Jobs\", and the name part, after dropping its last four characters, is "Tower".
        ' An empty path leaves both parts empty. The name is expected to carry a four-character
        ' extension such as ".rvt".
        For myIndex = 1 To Len(myModelPath)
            If Mid(myModelPath, myIndex, 1) = "\" Or Mid(myModelPath, myIndex, 1) = "/" Then
                myPos = myIndex
            End If
        Next
        PrimaryFolder = ""
        SecondaryFolder = ""
        If (myPos > 0) Then
            PrimaryFolder = Mid(myModelPath, 1, myPos)
            SecondaryFolder = Mid(myModelPath, myPos + 1, Len(myModelPath))
            SecondaryFolder = Left(SecondaryFolder, Len(SecondaryFolder) - 4)
        End If
        ' The project folder comes from the shared tools and replaces the folder parsed above;
        ' only the name part of the parse is kept.
        PrimaryFolder = MyGenTools.GetOrSetCentralSharedFilesFolderPath(CurrentDoc)
        ' When that folder cannot be reached, the user picks one. A leading %UserProfile% token is
        ' expanded to the profile folder, and a trailing backslash is added. An empty choice falls
        ' back to a fixed folder under Documents, which is created if it is absent.
        If Not Directory.Exists(PrimaryFolder) Then
            MsgBox("This tool cannot access the project central folder path.  Use the following dialog to select an alternate folder for storing project settings for all users on this project.", MsgBoxStyle.ApplicationModal, "Central Folder Not Accessible")
            Dim newBaseFolder As String = MyGenTools.GetAndStoreUserSelectedProjectFilesPath(CurrentDoc)
            If newBaseFolder.StartsWith("%UserProfile%") Then
                Dim userfolder As String = System.Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)
                newBaseFolder = newBaseFolder.Replace("%UserProfile%", userfolder)
            End If
            If newBaseFolder <> "" Then
                PrimaryFolder = newBaseFolder
                If Right(PrimaryFolder, 1) <> "\" Then PrimaryFolder &= "\"
            Else
                Dim MyDocsFolder As String = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
                Dim DefaultDeviceFolderPath As String = MyDocsFolder & "\BradeRia Files\"
                FileIO.FileSystem.CreateDirectory(DefaultDeviceFolderPath)
                PrimaryFolder = MyDocsFolder & "\BradeRia Files\"
            End If
        End If
        ' A model with no path (never saved) leaves DatabaseFilePath empty. "Tower" gives the
        ' project folder followed by "Power Suite_Tower.accdb".
        If Len(SecondaryFolder) > 0 Then
            DatabaseFilePath = PrimaryFolder & "Power Suite_" & SecondaryFolder & ".accdb"
        Else
            DatabaseFilePath = ""
        End If

        Dim localpath As String
        Dim networkpath As String = ""
        ' The database is created only when it is missing; an existing project database is never
        ' overwritten here. Sources are tried in this order: a .mde in the project folder, then
        ' the network copy, then a copy already in C:\Revit\Common.
        If Dir(DatabaseFilePath) = "" Then
            ' An older .accde for this project triggers a notice that a new file will be created
            ' and that settings must be imported from it. The old file is left in place.
            Dim UserSettingsFile As String = PrimaryFolder & "Power Suite_" & SecondaryFolder & ".accde"
            If Not Dir(UserSettingsFile) = "" Then
                MsgBox("ACTION REQUIRED: A new version of the Power Suite will be downloaded for your project that is compatible with 64bit office users.  Once it opens, you will need to use the 'Import Devices...' button in the options tab to import any settings in your previous file: " & UserSettingsFile, MsgBoxStyle.ApplicationModal, "IMPORTANT UPGRADE!")
            End If

            ' A Power Suite.mde found in the project folder is copied under the new .accdb name.
            localpath = PrimaryFolder & "Power Suite.mde"
            If Dir(localpath) <> "" Then
                FileCopy(localpath, DatabaseFilePath)
            Else
                ' The network folder is read from an INI value. DoWork reads the same value again,
                ' so the check here and the copy there use one source.
                networkpath = GetValueFromIni("DatabasesNetworkPath") & "Power Suite.accdb"
                If Dir(networkpath) <> "" Then
                    ' The worker copies the network file to C:\Revit\Common\Power Suite.accdb
                    ' while ShowDialog blocks here. Once the completion handler closes the dialog,
                    ' the staged local file is copied to the project path.
                    BackgroundWorker = New BackgroundWorker
                    BackgroundWorker.WorkerReportsProgress = True
                    BackgroundWorker.RunWorkerAsync()
                    NewNetworkForm.Label1.Text = "Loading latest version of Power Suite from the network.  Please wait..."
                    NewNetworkForm.Text = "Power Suite New Project Initialization"
                    NewNetworkForm.ShowDialog()
                    Try
                        If NetworkCopyError IsNot Nothing Then Throw NetworkCopyError
                        FileCopy("C:\Revit\Common\Power Suite.accdb", DatabaseFilePath)
                    Catch ex As Exception
                        MsgBox("Unable to copy file from [" & networkpath & "] to [" & DatabaseFilePath & "]" & vbCrLf & ex.Message, MsgBoxStyle.ApplicationModal, "Unable to copy")
                    End Try
                Else 'Can't find the network drive.  Attempt to copy the local file
                    ' Used when the network file cannot be found: a copy already staged in
                    ' C:\Revit\Common is copied instead. If that copy is missing too, nothing is
                    ' created.
                    networkpath = "C:\Revit\Common\Power Suite.accdb"
                    If Dir(networkpath) <> "" Then
                        Try
                            FileCopy(networkpath, DatabaseFilePath)
                        Catch ex As Exception
                            MsgBox("Unable to copy file from [" & networkpath & "] to [" & DatabaseFilePath & "]" & vbCrLf & ex.Message, MsgBoxStyle.ApplicationModal, "Unable to copy")
                        End Try
                    End If
                End If
            End If
        End If

        '********List of versions:
        Dim CompatiblePSVersion As Double = 0.2
        ' Version values recorded in Power Suite.ini; CompatiblePSVersion is declared on the line
        ' above.
        Dim CompatiblePSRelease As Integer = 1
        Dim LatestPSVersion As Double = 0.2
        Dim LatestPSRelease As Integer = 1

        ' Rewritten on every run in UTF-16, one "[Key]=value" line each. CurrentPSFile records the
        ' database path chosen above, which may be empty. Doubles are converted with the current
        ' culture, so 0.2 is written as "0,2" where a comma is the decimal separator.
        Dim FilePath3 As String = "C:\Revit\Common\Power Suite.ini"
        Dim FileStream3 As System.IO.FileStream = New System.IO.FileStream(FilePath3, System.IO.FileMode.Create, System.IO.FileAccess.Write)
        Dim StreamW3 As StreamWriter = New StreamWriter(FileStream3, Encoding.Unicode)
        StreamW3.WriteLine("[RevitVersion]=" & uiApp.Application.VersionNumber)
        StreamW3.WriteLine("[CompatiblePSVersion]=" & CompatiblePSVersion)
        StreamW3.WriteLine("[CompatiblePSRelease]=" & CompatiblePSRelease)
        StreamW3.WriteLine("[LatestPSVersion]=" & LatestPSVersion)
        StreamW3.WriteLine("[LatestPSRelease]=" & LatestPSRelease)
        StreamW3.WriteLine("[CurrentPSFile]=" & DatabaseFilePath)
        StreamW3.Close()

        ' The registry change and the opening happen only when the database file now exists. An
        ' empty path is tested first, as Dir("") gives a file of the current folder.
        If DatabaseFilePath <> "" AndAlso Not Dir(DatabaseFilePath) = "" Then
            ' Opens the per-user security key named here for writing, creating it if absent, and
            ' sets VBAWarnings to 1 before the database is opened.
            Dim regKey As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Office\12.0\Access\Security", True)
            If regKey Is Nothing Then regKey = Registry.CurrentUser.CreateSubKey("Software\Microsoft\Office\12.0\Access\Security")
            If Not regKey Is Nothing Then
                regKey.SetValue("VBAWarnings", 1)
                regKey.Close()
            End If

            OpenPathOrWebLink(DatabaseFilePath)

            ' Waits half a second for the database window to appear. It then brings to the front
            ' the first process whose main window title starts with "Power Suite". If none is
            ' found, the handle passed is zero.
            Threading.Thread.Sleep(500)
            Dim FileID As IntPtr = FindWindowByTitle("Power Suite")
            SetForegroundWindow(FileID)
        Else
            ' Shown when every copy source was missing or the database path was empty.
            MsgBox("Could not find the database on your computer or the network drive.  Contact Jordan Blake for more information.", MsgBoxStyle.ApplicationModal)
        End If
        Dim myID As IntPtr = FindWindowByTitle("Autodesk Revit MEP")
        Return Result.Succeeded

    End Function

    ''' <summary>
    ''' Returns an iterator over the element's type parameters. For a FamilyInstance these come from
    ''' its symbol; for any other element, from the element found through GetTypeId. It returns
    ''' Nothing when the type resolves to no element or anything throws, so callers must test for
    ''' Nothing.
    ''' </summary>
    Private Function GetTypeParameterSetIterator(ByVal CurrentElem As Element, ByVal MyDoc As Document) As ParameterSetIterator
        Try
            Dim CurrentDeviceFamilyInstance As FamilyInstance = TryCast(CurrentElem, FamilyInstance)
            If Not CurrentDeviceFamilyInstance Is Nothing Then
                Return CurrentDeviceFamilyInstance.Symbol.Parameters.GetEnumerator
            Else
                Dim eid As ElementId = CurrentElem.GetTypeId()
                If Not eid Is Nothing Then
                    Dim ElemType As Element = CurrentElem.Document.GetElement(eid)
                    If Not ElemType Is Nothing Then
                        Dim myPs As ParameterSet = ElemType.Parameters
                        Return myPs.GetEnumerator
                    End If
                End If
            End If
        Catch ex As Exception
            Dim mystring As String = ""
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Runs on the worker thread and copies the network database byte by byte into the local
    ''' staging file, updating the dialog every 1000 bytes. For a 5,000,000-byte file, FileLength is
    ''' 4,999,999 and the total box shows "5000". At i = 2,500,000 the bar shows CInt(250,000,000 /
    ''' 4,999,999) = 50.
    ''' </summary>
    Private Sub BackgroundWorker_DoWork(sender As Object, e As DoWorkEventArgs) Handles BackgroundWorker.DoWork
        Dim SourcePath As String = GetValueFromIni("DatabasesNetworkPath") & "Power Suite.accdb"
        ' Specify the destination file path in the local C: directory
        Dim DestinationPath As String = "C:\Revit\Common\Power Suite.accdb"

        Dim DestFileInfo As FileInfo = New FileInfo(DestinationPath)

        ' Create the source and destination streams
        Dim SourceStream As FileStream = New FileStream(SourcePath, FileMode.Open)
        Dim DestinationStream As FileStream = Nothing
        Try
        ' FileMode.Create replaces any copy staged by an earlier run.
        DestinationStream = New FileStream(DestinationPath, FileMode.Create)
        ' FileLength is the index of the last byte, so the loop from 0 to FileLength copies
        ' exactly Length bytes.
        Dim FileLength As Long = SourceStream.Length - 1
        BackgroundWorker.ReportProgress(0, New String() {CStr(Math.Round(FileLength / 1000, 0)), Nothing})
        For i As Long = 0 To FileLength
            ' Read the next byte from the source stream and write it to the destination
            DestinationStream.WriteByte(CByte(SourceStream.ReadByte()))
            ' Progress is refreshed only on multiples of 1000, at 0, 1000, 2000 and so on, to
            ' limit dialog redraws.
            If i Mod 1000 = 0 Then
                BackgroundWorker.ReportProgress(CInt((i * 100) / FileLength), New String() {Nothing, CStr(Math.Round(i / 1000, 0))})
            End If
        Next

        ' Resets the bar and closes both streams. Closing the destination flushes the staged file
        ' before RunWorkerCompleted lets Execute copy it onward.
        BackgroundWorker.ReportProgress(0)
        Finally
        SourceStream.Close()
        If DestinationStream IsNot Nothing Then DestinationStream.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Closing the dialog ends the ShowDialog call in Execute, which then copies the staged file
    ''' unless the copy raised an error.
    ''' The field is cleared afterwards.
    ''' </summary>
    Private Sub BackgroundWorker_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles BackgroundWorker.RunWorkerCompleted
        NetworkCopyError = e.Error
        NewNetworkForm.Close()
        NewNetworkForm = Nothing
    End Sub
    ''' <summary>
    ''' Applies the worker's progress to the dialog on the thread that owns it.
    ''' </summary>
    Private Sub BackgroundWorker_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles BackgroundWorker.ProgressChanged
        If NewNetworkForm Is Nothing Then Return
        NewNetworkForm.ProgressBar1.Value = e.ProgressPercentage
        Dim Texts() As String = TryCast(e.UserState, String())
        If Texts IsNot Nothing Then
            If Texts(0) IsNot Nothing Then NewNetworkForm.TotalBytesBox.Text = Texts(0)
            If Texts(1) IsNot Nothing Then NewNetworkForm.BytesReadBox.Text = Texts(1)
        End If
        NewNetworkForm.Refresh()
    End Sub
    ''' <summary>
    ''' Writes RevitEquipment.dat, with one row per mechanical equipment instance that has at least
    ''' one electrical connector. Values come first from type parameters, then from instance
    ''' parameters, then from every connected circuit. When there are several circuits, each circuit
    ''' column joins their values with ";".
    ''' </summary>
    Public Sub ExportMech(ByVal revit As ExternalCommandData)
        Dim uiApp As UIApplication = revit.Application
        Dim CurrentDoc As Document = uiApp.ActiveUIDocument.Document
        Dim FiltCol As FilteredElementCollector = New FilteredElementCollector(CurrentDoc)
        ' Unlike the other collectors, this one also returns element types; the FamilyInstance
        ' test below drops them.
        Dim mechs As ICollection(Of Element) = FiltCol.OfCategory(BuiltInCategory.OST_MechanicalEquipment).ToElements()
        Dim elem As Element
        Dim FilePath As String = "C:\Revit\Common\RevitEquipment.dat"
        Dim FileStream As System.IO.FileStream = New System.IO.FileStream(FilePath, System.IO.FileMode.Create, System.IO.FileAccess.Write)
        Dim StreamW As StreamWriter = New StreamWriter(FileStream, Encoding.Unicode)
        Try
        ' The header has 35 columns, and the row at the end fills them by position. Several
        ' variables feed columns of another name: DevLevel fills Num, DevUniqueID Description,
        ' DevContinuous FLA, DevNonCoincident MCA, DevDemandFactor MOCP, DevLoadCount WattageHeat
        ' and DevFullCategory ApparentLoad. Likewise DevNumber fills ConnectorCount,
        ' DevCircuitDistance CircuitNumber, DevMain BreakerRating, DevAmpRating Runs,
        ' DevPolesString Hots, DevWireType Neutrals, DevConduitType Grounds, DevGFCI WireType and
        ' DevBAS CFM.
        StreamW.WriteLine("Equip" & vbTab &
                          "Num" & vbTab &
                          "TypeName" & vbTab &
                          "FamilyName" & vbTab &
                          "UniqueId" & vbTab &
                          "Description" & vbTab &
                          "HP" & vbTab &
                          "FLA" & vbTab &
                          "MCA" & vbTab &
                          "MOCP" & vbTab &
                          "WattageHeat" & vbTab &
                          "ApparentLoad" & vbTab &
                          "ConnectorCount" & vbTab &
                          "parentName" & vbTab &
                          "CircuitNumber" & vbTab &
                          "myVoltage" & vbTab &
                          "BreakerRating" & vbTab &
                          "Poles" & vbTab &
                          "myLoadName" & vbTab &
                          "PhaseALoad" & vbTab &
                          "PhaseBLoad" & vbTab &
                          "PhaseCLoad" & vbTab &
                          "CktApparentLoad" & vbTab &
                          "Length" & vbTab &
                          "WireSize" & vbTab &
                          "VoltageDrop" & vbTab &
                          "Runs" & vbTab &
                          "Hots" & vbTab &
                          "Neutrals" & vbTab &
                          "Grounds" & vbTab &
                          "WireType" & vbTab &
                          "CFM" & vbTab &
                          "3DLocation" & vbTab &
                          "WorksetID" & vbTab &
                          "ElementID" & vbTab
                          )
        For Each elem In mechs
            If TypeOf (elem) Is FamilyInstance Then
                Dim mechequip As MEPModel
                Dim DevNumber As Integer = 0
                Dim DevType As String = ""
                Dim DeviceName As String = ""
                Dim DevEquip As String = ""
                Dim DevLevel As String = ""
                Dim DevUniqueID As String = ""
                Dim DevHPRating As String = ""
                Dim DevContinuous As String = ""
                Dim DevNonCoincident As String = ""
                Dim DevDemandFactor As String = ""
                Dim DevLoadCount As String = ""
                Dim DevPanelName As String = ""
                Dim DevCircuitDistance As String = ""
                Dim DevVoltage As String = ""
                Dim DevMain As String = ""
                Dim DevPoles As String = ""
                Dim DevLoadName As String = ""
                Dim DevPhaseALoad As String = ""
                Dim DevPhaseBLoad As String = ""
                Dim DevPhaseCLoad As String = ""
                Dim DevDemandLoad As String = ""
                Dim DevFullCategory As String = ""
                Dim DevLength As String = ""
                Dim DevWireSize As String = ""
                Dim DevVoltDrop As String = ""
                Dim DevAmpRating As String = ""
                Dim DevPolesString As String = ""
                Dim DevWireType As String = ""
                Dim DevConduitType As String = ""
                Dim DevGFCI As String = ""
                Dim CurrentDeviceFamilyInstance As FamilyInstance = TryCast(elem, FamilyInstance)
                If Not CurrentDeviceFamilyInstance Is Nothing Then
                    mechequip = CurrentDeviceFamilyInstance.MEPModel
                    If Not mechequip Is Nothing Then
                        Dim ckts As System.Collections.Generic.HashSet(Of Electrical.ElectricalSystem) = mechequip.GetElectricalSystems()
                        Dim thisckt As Electrical.ElectricalSystem
                        Dim cmmgr As ConnectorManager
                        ' Equipment whose connector manager cannot be read is skipped and gets no
                        ' row.
                        Try
                            cmmgr = mechequip.ConnectorManager
                        Catch ex As Exception

                            Continue For
                        End Try
                        Dim connectors As ConnectorSet = Nothing
                        If Not cmmgr Is Nothing Then
                            Try
                                connectors = cmmgr.Connectors
                            Catch ex As Exception

                            End Try
                        End If
                        ' Only equipment with a connector in the electrical domain is exported;
                        ' units with purely mechanical connectors are skipped.
                        Dim HasElecConnectors As Boolean = False
                        If Not connectors Is Nothing Then
                            For Each con As Connector In connectors
                                If con.Domain = Domain.DomainElectrical Then
                                    HasElecConnectors = True
                                    Exit For
                                End If
                            Next
                        End If
                        If Not HasElecConnectors Then Continue For
                        ' The TypeName column gets the symbol's name, and FamilyName gets the
                        ' family's name.
                        DeviceName = CurrentDeviceFamilyInstance.Symbol.Name
                        DevType = CurrentDeviceFamilyInstance.Symbol.Family.Name
                        ' Coordinates are rounded to 0.1 in Revit's internal feet, without the
                        ' project-unit conversion used in the panel file. The level name is
                        ' appended as a fourth field, for example "12.3,45.6,0,Level 1". The
                        ' element is expected to have a point location.
                        Dim loc = CType(elem.Location, LocationPoint)
                        Dim Xloc As String = Math.Round(loc.Point.X, 1)
                        Dim Yloc As String = Math.Round(loc.Point.Y, 1)
                        Dim Zloc As String = Math.Round(loc.Point.Z, 1)
                        Dim ScheduleLevelString As String
                        Dim Level As Element
                        Try
                            Level = CurrentDoc.GetElement(elem.LevelId)
                            If Not Level Is Nothing Then
                                ScheduleLevelString = Level.Name.ToString()
                            Else
                                ScheduleLevelString = ""
                            End If
                        Catch ex As Exception
                            ScheduleLevelString = ""
                        End Try
                        Dim DevLocation As String = Xloc & "," & Yloc & "," & Zloc & "," & ScheduleLevelString
                        Dim DevElementID As String = elem.Id.Value.ToString()
                        Dim DevWorksetName As String = ""
                        Dim DevBAS As String = ""
                        Try
                            ' Num starts from the instance Mark; the parameter loops below may
                            ' replace it.
                            DevLevel = CurrentDeviceFamilyInstance.Parameter(BuiltInParameter.ALL_MODEL_MARK).AsString
                        Catch ex As Exception

                        End Try
                        ' Type parameters are read first and instance parameters second. For FLA,
                        ' MCA, MOCP, WattageHeat and ApparentLoad, the instance value therefore
                        ' wins. HP keeps the first non-empty value found, Equip fills in only when
                        ' Type Mark was empty, and an instance Num replaces the Mark.
                        Dim PSIterator As ParameterSetIterator = CurrentDeviceFamilyInstance.Symbol.Parameters.GetEnumerator
                        Do While PSIterator.MoveNext
                            Dim thisparam As Parameter = PSIterator.Current
                            Dim thisparamdefname As String = thisparam.Definition.Name
                            Select Case thisparamdefname
                                Case "Mark"
                                    DevLevel = thisparam.AsString
                                Case "Description"
                                    DevUniqueID = thisparam.AsString
                                Case "HP"
                                    If DevHPRating = "" Then DevHPRating = thisparam.AsString
                                Case "FLA"
                                    DevContinuous = thisparam.AsValueString
                                Case "MCA"
                                    DevNonCoincident = thisparam.AsValueString
                                Case "MOCP"
                                    DevDemandFactor = thisparam.AsValueString
                                Case "WattageHeat"
                                    DevLoadCount = thisparam.AsValueString
                                Case "Type Mark"
                                    DevEquip = thisparam.AsString
                                Case "ApparentLoad"
                                    DevFullCategory = thisparam.AsValueString
                                Case "Apparent Load"
                                    DevFullCategory = thisparam.AsValueString
                            End Select
                        Loop
                        Dim InstanceParameterSet As ParameterSetIterator = elem.Parameters.GetEnumerator
                        Do While InstanceParameterSet.MoveNext
                            Dim thisparam As Parameter = InstanceParameterSet.Current
                            Dim thisparamdefname As String = thisparam.Definition.Name
                            Select Case thisparamdefname
                                Case "Equip"
                                    If DevEquip = "" Then DevEquip = thisparam.AsString
                                Case "Num"
                                    DevLevel = thisparam.AsString
                                Case "ApparentLoad"
                                    DevFullCategory = thisparam.AsValueString
                                Case "Apparent Load"
                                    DevFullCategory = thisparam.AsValueString
                                Case "WattageHeat"
                                    DevLoadCount = thisparam.AsValueString
                                Case "Flow"
                                    DevBAS = thisparam.AsValueString
                                Case "Workset"
                                    DevWorksetName = thisparam.AsInteger.ToString
                                Case "HP"
                                    If DevHPRating = "" Then DevHPRating = thisparam.AsString
                                Case "FLA"
                                    DevContinuous = thisparam.AsValueString
                                Case "MCA"
                                    DevNonCoincident = thisparam.AsValueString
                                Case "MOCP"
                                    DevDemandFactor = thisparam.AsValueString
                            End Select
                        Loop
                        If ckts Is Nothing Then
                            'No circuits were found attached to the current equipment instance
                        Else
                            ' DevNumber counts circuits and is written as ConnectorCount. The
                            ' first circuit sets each circuit field, and every later circuit
                            ' appends ";" plus its value. A device on LP-1 circuit 3 and LP-2
                            ' circuit 5 therefore gets "LP-1;LP-2" and "3;5".
                            For Each thisckt In ckts
                                DevNumber += 1
                                Dim thisNum As Integer = 0
                                ' thisNum counts the elements the circuit serves.
                                Dim thisElemIterator As ElementSet = thisckt.Elements
                                For Each thisElem As Element In thisElemIterator
                                    'Iterate through all elements to get a count
                                    thisNum += 1
                                Next
                                If DevNumber = 1 Then
                                    ' If a circuit property throws, the fields after it keep
                                    ' whatever they held before.
                                    Try
                                        DevPanelName = thisckt.PanelName
                                        DevCircuitDistance = thisckt.CircuitNumber
                                        DevVoltage = CStr(Math.Round(Val(thisckt.Voltage) / 10.76391, 0))
                                        DevMain = CStr(thisckt.Rating)
                                        DevPoles = CStr(thisckt.PolesNumber)
                                        DevLoadName = thisckt.LoadName
                                        DevDemandLoad = CStr(Math.Round(Val(thisckt.ApparentLoad) / 10.76391, 0))
                                        DevPhaseALoad = CStr(Math.Round(Val(thisckt.ApparentLoadPhaseA) / 10.76391, 0))
                                        DevPhaseBLoad = CStr(Math.Round(Val(thisckt.ApparentLoadPhaseB) / 10.76391, 0))
                                        DevPhaseCLoad = CStr(Math.Round(Val(thisckt.ApparentLoadPhaseC) / 10.76391, 0))
                                        If DevPanelName = vbNullString Then DevPanelName = "Utility"
                                        DevLength = CStr(thisckt.Length)
                                        DevWireSize = ""
                                        DevVoltDrop = ""
                                        DevAmpRating = CStr(thisckt.RunsNumber)
                                        DevPolesString = CStr(thisckt.HotConductorsNumber)
                                        DevWireType = CStr(thisckt.NeutralConductorsNumber)
                                        DevConduitType = CStr(thisckt.GroundConductorsNumber)
                                        DevGFCI = ""
                                        ' When the first circuit serves only this element, the
                                        ' ApparentLoad column is replaced by the circuit's load in
                                        ' VA. For example, 16145.865 / 10.76391 = 1500 gives "1500
                                        ' VA".
                                        If thisNum = 1 Then
                                            DevFullCategory = CStr(Math.Round(Val(thisckt.ApparentLoad) / 10.76391, 0)) & " VA"
                                        End If
                                    Catch ex As Exception

                                    End Try

                                Else
                                    Try
                                        DevPanelName &= ";" & thisckt.PanelName
                                        DevCircuitDistance &= ";" & thisckt.CircuitNumber
                                        DevVoltage &= ";" & CStr(Math.Round(Val(thisckt.Voltage) / 10.76391, 0))
                                        DevMain &= ";" & CStr(thisckt.Rating)
                                        DevPoles &= ";" & CStr(thisckt.PolesNumber)
                                        DevLoadName &= ";" & thisckt.LoadName
                                        DevDemandLoad &= ";" & CStr(Math.Round(Val(thisckt.ApparentLoad) / 10.76391, 0))
                                        DevPhaseALoad &= ";" & CStr(Math.Round(Val(thisckt.ApparentLoadPhaseA) / 10.76391, 0))
                                        DevPhaseBLoad &= ";" & CStr(Math.Round(Val(thisckt.ApparentLoadPhaseB) / 10.76391, 0))
                                        DevPhaseCLoad &= ";" & CStr(Math.Round(Val(thisckt.ApparentLoadPhaseC) / 10.76391, 0))
                                        If thisckt.PanelName = vbNullString Then DevPanelName &= "Utility"
                                        DevLength &= ";" & CStr(thisckt.Length)
                                        DevWireSize &= ";"
                                        DevVoltDrop &= ";"
                                        DevAmpRating &= ";" & CStr(thisckt.RunsNumber)
                                        DevPolesString &= ";" & CStr(thisckt.HotConductorsNumber)
                                        DevWireType &= ";" & CStr(thisckt.NeutralConductorsNumber)
                                        DevConduitType &= ";" & CStr(thisckt.GroundConductorsNumber)
                                        DevGFCI &= ";"
                                        ' Later circuits always append their load to ApparentLoad,
                                        ' whatever their element count.
                                        DevFullCategory &= ";" & CStr(Math.Round(Val(thisckt.ApparentLoad) / 10.76391, 0)) & " VA"
                                    Catch ex As Exception

                                    End Try

                                End If
                            Next

                        End If
                        ' The description is cut to its first 100 characters plus "...", so at
                        ' most 103 characters reach the file.
                        If Len(DevUniqueID) > 100 Then DevUniqueID = Mid(DevUniqueID, 1, 100) & "..."
                        ' Unlike the panel rows, these rows are written without replacing line
                        ' breaks inside parameter text.
                        StreamW.WriteLine(DevEquip & vbTab & DevLevel & vbTab & DeviceName & vbTab & DevType & vbTab & elem.UniqueId & vbTab & DevUniqueID & vbTab & DevHPRating & vbTab & DevContinuous & vbTab & DevNonCoincident & vbTab & DevDemandFactor & vbTab & DevLoadCount & vbTab & DevFullCategory & vbTab & DevNumber & vbTab & DevPanelName & vbTab & DevCircuitDistance & vbTab & DevVoltage & vbTab & DevMain & vbTab & DevPoles & vbTab & DevLoadName & vbTab & DevPhaseALoad & vbTab & DevPhaseBLoad & vbTab & DevPhaseCLoad & vbTab & DevDemandLoad & vbTab & DevLength & vbTab & DevWireSize & vbTab & DevVoltDrop & vbTab & DevAmpRating & vbTab & DevPolesString & vbTab & DevWireType & vbTab & DevConduitType & vbTab & DevGFCI & vbTab & DevBAS & vbTab & DevLocation & vbTab & DevWorksetName & vbTab & DevElementID & vbTab)
                    End If
                End If
            End If
        Next
        Finally
        ' Closing the writer flushes RevitEquipment.dat before control returns to Execute.
        StreamW.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Returns the main window handle of the first running process whose main window title starts
    ''' with Title, in the order Process.GetProcesses lists them. Processes without a main window
    ''' have an empty title and never match. When nothing matches, Nothing converts to IntPtr.Zero.
    ''' </summary>
    Function FindWindowByTitle(ByVal Title As String) As IntPtr
        Dim prs() As Process = Process.GetProcesses
        For Each proc In prs
            If proc.MainWindowTitle.StartsWith(Title) Then
                Return proc.MainWindowHandle
            End If
        Next
        Return Nothing
    End Function

End Class
