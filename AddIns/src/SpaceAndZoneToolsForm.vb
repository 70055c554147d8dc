Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB.Events
Imports System.IO

Partial Public Class SpaceAndZoneToolsForm
    ''' <summary>
    ''' Drives a Revit window that edits MEP spaces, HVAC zones and space energy parameters in the
    ''' active document. Each button handler follows one pattern: collect elements of a category
    ''' through GetElementSetFromCategory, open a named Transaction on MyDoc, change or delete
    ''' elements, commit, then show a message. The load step fills the level mapper grid, which
    ''' GenerateLevelIDsButton_Click later reads to write 'Energy Level ID' on every space.
    ''' SetSpaceNumbers_Click joins that value with two other text parameters into each space
    ''' number. Parameters that are missing are made by CreateSpaceParameters, which binds shared
    ''' text parameters to the space category through a temporary shared parameter file.
    ''' </summary>
    Dim MyApp As UIApplication
    Dim MyUIDoc As UIDocument
    ''' <summary>
    ''' MyDoc is the document that every collector, transaction and parameter binding in this class
    ''' works on. It is set once in a constructor, so the handlers keep acting on that document even
    ''' if another document becomes active later.
    ''' </summary>
    Dim MyDoc As Document

    ''' <summary>
    ''' Pairs a level's name with the ID derived from it, such as "L03". Form_Load fills an array of
    ''' these at the same time as the grid rows, but later handlers read the grid, not the array.
    ''' </summary>
    Public Structure LevelMap
        Public Property LevelName As String
        Public Property LevelID As String
    End Structure

    ''' <summary>
    ''' Used when the form is opened from an external command. The controls are built first, then
    ''' the application, UI document and document are taken from the command data.
    ''' </summary>
    Public Sub New(ByVal RevitData As ExternalCommandData)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        MyApp = RevitData.Application
        MyUIDoc = MyApp.ActiveUIDocument
        MyDoc = MyApp.ActiveUIDocument.Document

    End Sub

    ''' <summary>
    ''' Opens the form only when messageString contains the expected token. Otherwise it shows an
    ''' error box and returns before InitializeComponent, so no controls exist and MyApp, MyUIDoc
    ''' and MyDoc stay Nothing.
    ''' </summary>
    Public Sub New(ByVal ReceivedApp As UIApplication, ByVal messageString As String)

        ' The check is a plain substring test, so any caller string that contains the token
        ' passes.
        If Not messageString.Contains("RFProjects") Then
            MsgBox("Unable to initialize form.", MsgBoxStyle.ApplicationModal, "ERROR CODE: ID-10-T")
            Exit Sub
        End If

        MyApp = ReceivedApp
        MyUIDoc = MyApp.ActiveUIDocument
        MyDoc = MyApp.ActiveUIDocument.Document

        ' This call is required by the designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Fills the level mapper grid with one row per level: the read-only level name and an editable
    ''' ID that GenerateLevelIDsButton_Click writes to spaces.
    ''' </summary>
    Private Sub SpaceAndZoneToolsForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load


        Dim Level As Element
        Dim LevelSet As Autodesk.Revit.DB.ElementSet
        LevelSet = GetElementSetFromCategory(BuiltInCategory.OST_Levels)
        Dim LevelMap(0) As LevelMap
        Dim LevelNum As String
        Dim LevelCount As Integer = 0

        'Populate Level Mapper
        For Each Level In LevelSet
            Try
                ' Example: "Level 3" becomes "LEVEL 3", then " 3" with "LEVEL" removed, then "3"
                ' after Trim; StringToInteger gives 3 and padding gives "L03". A name with no
                ' digits, such as "Roof", gives 0 and so "L00", not "LXX". "LXX" appears only if
                ' this line throws.
                LevelNum = "L" & IntegerToStringWithZeros(StringToInteger(Trim(UCase(Level.Name).Replace("LEVEL", ""))), 2)
            Catch ex As Exception
                LevelNum = "LXX"
            End Try
            ' ReDim Preserve grows the array by one slot per level and keeps earlier entries.
            ' LevelCount starts at 0, so the first pass keeps the single slot made by Dim
            ' LevelMap(0).
            ReDim Preserve LevelMap(LevelCount)
            LevelMap(LevelCount).LevelName = Level.Name
            LevelMap(LevelCount).LevelID = LevelNum
            ' Cell 0 holds the exact level name and cell 1 the ID. GenerateLevelIDsButton_Click
            ' matches spaces on cell 0, so the name must stay as Revit reports it.
            DataGridView1.Rows.Add({Level.Name, LevelNum})
            LevelCount = LevelCount + 1
        Next

        DataGridView1.Refresh()

    End Sub

    ''' <summary>
    ''' Inside one transaction this optionally deletes every existing zone, works out a phase and
    ''' collects the spaces. It then commits and opens SelectOpenDocumentForSpaces for the user, and
    ''' shows "Done." after that dialog closes.
    ''' </summary>
    Private Sub CreateZonePerSpaceButton_Click(sender As Object, e As EventArgs) Handles CreateZonePerSpaceButton.Click

        Dim MyElement As Element
        Dim MyElementSet As Autodesk.Revit.DB.ElementSet
        MyElementSet = GetElementSetFromCategory(BuiltInCategory.OST_HVAC_Zones)
        Dim MyTransaction As Autodesk.Revit.DB.Transaction = New Autodesk.Revit.DB.Transaction(MyDoc, "Zone Create")
        MyTransaction.Start()
        Dim MyCreator As Autodesk.Revit.Creation.Document
        Dim MyPhase As Autodesk.Revit.DB.Phase = Nothing
        Dim MyPhaseParam As Parameter

        ' Deletion uses the zone set collected before the transaction started. The set is not
        ' re-read afterwards, so later code in this handler still holds the deleted elements.
        If PurgeZonesCheckBox.Checked Then
            For Each MyElement In MyElementSet
                MyDoc.Delete(MyElement.Id)
            Next
        End If

        MyCreator = MyApp.ActiveUIDocument.Document.Create

        ' The phase comes from the active view's phase parameter. If the view has no such
        ' parameter, or the lookup throws, control moves to the catch block below.
        MyPhaseParam = MyDoc.ActiveView.Parameter(BuiltInParameter.VIEW_PHASE)
        Try
            MyPhase = MyDoc.GetElement(MyPhaseParam.AsElementId())
        Catch ex As Exception
            MyElementSet = GetElementSetFromCategory(BuiltInCategory.OST_Phases)

            ' Fallback: walk all phases and stop at the first whose name contains "new", ignoring
            ' case. If none matches, MyPhase is left as the last phase visited. If there are no
            ' phases, it stays Nothing.
            For Each MyElement In MyElementSet
                MyPhase = MyDoc.GetElement(MyElement.Id)
                If MyElement.Name.ToLower.Contains("new") Then Exit For
            Next
        End Try

        MyElementSet = GetElementSetFromCategory(BuiltInCategory.OST_MEPSpaces)

        ' The commit must come before ShowDialog, so the purge is saved and no transaction is open
        ' while the other dialog works on the document.
        MyTransaction.Commit()

        Dim MyOpenDoc As SelectOpenDocumentForSpaces
        MyOpenDoc = New SelectOpenDocumentForSpaces(MyApp)
        MyOpenDoc.ShowDialog()

        MsgBox("Done.", MsgBoxStyle.ApplicationModal, "Space and Zone Tools")

    End Sub

    ''' <summary>
    ''' Returns every non-type element of one built-in category in MyDoc, for example all placed
    ''' spaces or all levels. It queries the document again on each call, so a call made after
    ''' deletions or new bindings sees the current state.
    ''' </summary>
    Public Function GetElementSetFromCategory(ByVal CategoryToFilter As BuiltInCategory) As Autodesk.Revit.DB.ElementSet

        Dim CurrentElement As Autodesk.Revit.DB.Element
        Dim MyElementSet As ElementSet = New ElementSet
        Dim Collector As ICollection(Of Element)
        MyElementSet.Clear()

        Dim elemCollector As FilteredElementCollector
        elemCollector = New FilteredElementCollector(MyDoc)
        ' create filters for specific criteria
        Dim elemFilterCategory As ElementCategoryFilter
        elemFilterCategory = New ElementCategoryFilter(CategoryToFilter)
        Dim elemFilterClass As ElementFilter
        ' The second argument True inverts the class filter. It therefore excludes ElementType
        ' objects, and the AND with the category filter leaves only instances of the category.
        elemFilterClass = New ElementClassFilter(GetType(ElementType), True)

        Dim elemLogicAndFilter As LogicalAndFilter
        elemLogicAndFilter = New LogicalAndFilter(elemFilterCategory, elemFilterClass)

        Collector = elemCollector.WherePasses(elemLogicAndFilter).ToElements()
        For Each CurrentElement In Collector
            ' A second check keeps only elements whose category id equals the requested built-in
            ' category's numeric value. This drops anything the collector returned from a
            ' subcategory.
            If CurrentElement.Category.Id.Value = CategoryToFilter Then
                MyElementSet.Insert(CurrentElement)
            End If
        Next

        Return MyElementSet

    End Function

    ''' <summary>
    ''' Keeps only the characters 0-9 from the text and parses what is left. For example "Rm 12b3"
    ''' gives "123" and then 123, and "007" gives 7.
    ''' </summary>
    Private Function StringToInteger(ByVal ValueToConvert As String) As Integer

        Dim ReturnInteger As Integer = 0
        Dim Count As Integer
        Dim AssembledString As String = ""

        For Count = 1 To Len(ValueToConvert)
            If Mid(ValueToConvert, Count, 1) = "1" Or Mid(ValueToConvert, Count, 1) = "2" Or Mid(ValueToConvert, Count, 1) = "3" Or Mid(ValueToConvert, Count, 1) = "4" Or Mid(ValueToConvert, Count, 1) = "5" Or Mid(ValueToConvert, Count, 1) = "6" Or Mid(ValueToConvert, Count, 1) = "7" Or Mid(ValueToConvert, Count, 1) = "8" Or Mid(ValueToConvert, Count, 1) = "9" Or Mid(ValueToConvert, Count, 1) = "0" Then
                AssembledString = AssembledString & Mid(ValueToConvert, Count, 1)
            End If
        Next

        ' CInt throws when no digits were found or when the digit string is too large for an
        ' Integer. The catch leaves ReturnInteger at 0 in both cases.
        Try
            ReturnInteger = CInt(AssembledString)
        Catch ex As Exception  'Return zero if symbol not found
        End Try

        Return ReturnInteger

    End Function

    ''' <summary>
    ''' Left-pads ValueToUse with zeros to at least Digits characters. For example (7, 2) gives
    ''' "07", (5, 3) gives "005", and (123, 2) stays "123" because no power of ten exceeds it.
    ''' Callers pass the Integer 2, which VB converts to the String "2".
    ''' </summary>
    Private Function IntegerToStringWithZeros(ByVal ValueToUse As Integer, ByVal Digits As String) As String

        Dim ReturnString As String = ValueToUse
        Dim Count As Integer

        ' A Digits value of zero, a negative number or non-numeric text fails this test, so the
        ' number comes back unpadded.
        If Val(Digits) > 0 Then
            For Count = 2 To CInt(Digits)
                If ValueToUse < 10 ^ (Count - 1) Then
                    ReturnString = "0" & ReturnString
                End If
            Next
        End If

        Return ReturnString

    End Function

    ''' <summary>
    ''' Returns the display text of the parameter whose name matches ParameterName, ignoring case.
    ''' The element's own parameters are searched first; if that gives no text and the element is a
    ''' FamilyInstance, its type (Symbol) is searched. An empty string means no match or an empty
    ''' value.
    ''' </summary>
    Private Function GetParameterValuebyName(ByVal currentElement As Element, ByVal ParameterName As String) As String

        Dim currentParameter As Parameter
        Dim ParamSetInterator As ParameterSetIterator
        Dim ReturnValue As String = ""

        ParamSetInterator = currentElement.Parameters.GetEnumerator()

        ' The loop does not stop at a match. When two parameters share the name, the last one the
        ' iterator yields wins.
        Do While ParamSetInterator.MoveNext()
            currentParameter = ParamSetInterator.Current
            If UCase(currentParameter.Definition.Name) = UCase(ParameterName) Then
                ReturnValue = ReturnParameterValue(currentParameter)
            End If
        Loop

        ' The type is tried only when the instance search produced "". A matching instance
        ' parameter whose value is empty therefore also falls through to the type.
        If ReturnValue = "" Then
            Dim CurrentInstance As FamilyInstance = TryCast(currentElement, FamilyInstance)
            If CurrentInstance IsNot Nothing Then

                currentElement = CurrentInstance.Symbol
                ParamSetInterator = currentElement.Parameters.GetEnumerator()

                Do While ParamSetInterator.MoveNext()
                    currentParameter = ParamSetInterator.Current
                    If UCase(currentParameter.Definition.Name) = UCase(ParameterName) Then
                        ReturnValue = ReturnParameterValue(currentParameter)
                    End If
                Loop

            End If

        End If

        Return ReturnValue

    End Function

    ''' <summary>
    ''' Turns any parameter value into text by its storage type. Doubles go through unit conversion,
    ''' ElementIds become their numeric value, and StorageType.None uses AsValueString. Any
    ''' exception leaves the result as "".
    ''' </summary>
    Private Function ReturnParameterValue(ByVal ParameterToReturn As Parameter) As String

        Dim ReturnString As String = ""

        Try
            Select Case ParameterToReturn.StorageType
                Case StorageType.Double
                    Dim ParamValue As Double
                    ParamValue = ParameterToReturn.AsDouble
                    Try
                        Dim ParamValueConverted As Double
                        ' This converts from Revit internal units into the parameter's own unit.
                        ' Parameters without a unit make GetUnitTypeId or the conversion throw,
                        ' and the catch then returns the raw internal double as text.
                        ParamValueConverted = UnitUtils.ConvertFromInternalUnits(ParamValue, ParameterToReturn.GetUnitTypeId)
                        ' Assigning a Double to a String uses VB conversion under the current
                        ' culture, so the decimal separator follows the user's regional settings.
                        ReturnString = ParamValueConverted
                    Catch ex As Exception
                        ReturnString = ParameterToReturn.AsDouble.ToString
                    End Try
                Case StorageType.ElementId
                    ReturnString = ParameterToReturn.AsElementId.Value.ToString
                Case StorageType.Integer
                    ReturnString = ParameterToReturn.AsInteger.ToString
                Case StorageType.None
                    ReturnString = ParameterToReturn.AsValueString
                Case StorageType.String
                    ReturnString = ParameterToReturn.AsString
            End Select
        Catch ex As Exception

        End Try

        Return ReturnString

    End Function

    ''' <summary>
    ''' Sets every matching parameter on an element to ParamValueToSet, converted to fit each
    ''' parameter's storage type. "Type" searches a FamilyInstance's Symbol, "Instance" searches the
    ''' element itself, and "Both" does type first, then instance. Any other text sets nothing.
    ''' ExactNameMatch chooses between a whole-name match and a substring match, both ignoring case.
    ''' Must be called while MyTransaction is started.
    ''' </summary>
    Public Sub WriteElementParameters(ByVal currentElement As Element, ByVal TypeInstanceOrBoth As String, ByVal ExactNameMatch As Boolean, ByVal ParamNameToSet As String, ByVal ParamValueToSet As String, ByVal MyTransaction As Autodesk.Revit.DB.Transaction)

        Dim currentParameter As Parameter
        Dim ParamSetInterator As ParameterSetIterator
        Dim ConvertedValueToSet As Double
        Dim Converter As New GeneralTools


        ' Only FamilyInstance elements have a Symbol to edit. For other elements, such as spaces
        ' or zones, the type branch does nothing even when "Type" or "Both" is asked for.
        If TypeInstanceOrBoth = "Type" Or TypeInstanceOrBoth = "Both" Then
            Dim CurrentInstance As FamilyInstance = TryCast(currentElement, FamilyInstance)
            If CurrentInstance IsNot Nothing Then

                ParamSetInterator = CurrentInstance.Symbol.Parameters.GetEnumerator()

                Do While ParamSetInterator.MoveNext()
                    currentParameter = ParamSetInterator.Current
                    If ExactNameMatch = True Then
                        If UCase(currentParameter.Definition.Name) = UCase(ParamNameToSet) Then
                            Select Case currentParameter.StorageType
                                Case StorageType.Double
                                    Try
                                        ' The text is parsed to a Double by GeneralTools, then
                                        ' converted from the parameter's unit into Revit internal
                                        ' units before Set.
                                        ConvertedValueToSet = UnitUtils.ConvertToInternalUnits(Converter.RegionalConvertToDBLFromText(ParamValueToSet), currentParameter.GetUnitTypeId)
                                        currentParameter.Set(ConvertedValueToSet)
                                    Catch ex As Exception
                                        MsgBox("Could not set selected parameter.  It may be protected (grayed out) or of a different input type.  '" & currentParameter.Definition.Name & "' expected input type is double.", MsgBoxStyle.ApplicationModal, "Parameter Setting Error")
                                        ' On the first failed Set the whole caller transaction is
                                        ' rolled back, which undoes every change it made so far,
                                        ' including earlier elements in the caller's loop. The
                                        ' method then returns without trying the remaining
                                        ' parameters.
                                        MyTransaction.RollBack()
                                        Exit Sub
                                    End Try
                                Case StorageType.ElementId
                                    Try
                                        currentParameter.Set(New ElementId(CLng(ParamValueToSet)))
                                    Catch ex As Exception
                                        MsgBox("Could not set selected parameter.  It may be protected (grayed out) or of a different input type.  '" & currentParameter.Definition.Name & "' expected input type is an ElementId.", MsgBoxStyle.ApplicationModal, "Parameter Setting Error")
                                        MyTransaction.RollBack()
                                        Exit Sub
                                    End Try
                                Case StorageType.Integer
                                    Try
                                        currentParameter.Set(CInt(ParamValueToSet))
                                    Catch ex As Exception
                                        MsgBox("Could not set selected parameter.  It may be protected (grayed out) or of a different input type.  '" & currentParameter.Definition.Name & "' expected input type is an integer.", MsgBoxStyle.ApplicationModal, "Parameter Setting Error")
                                        MyTransaction.RollBack()
                                        Exit Sub
                                    End Try
                                Case StorageType.None
                                    Try
                                        currentParameter.Set(ParamValueToSet)
                                    Catch ex As Exception
                                        MsgBox("Could not set selected parameter.  It may be protected (grayed out) or of a different input type.  '" & currentParameter.Definition.Name & "' expected input type is none.", MsgBoxStyle.ApplicationModal, "Parameter Setting Error")
                                        MyTransaction.RollBack()
                                        Exit Sub
                                    End Try
                                Case StorageType.String
                                    Try
                                        currentParameter.Set(ParamValueToSet)
                                    Catch ex As Exception
                                        MsgBox("Could not set selected parameter.  It may be protected (grayed out) or of a different input type.  '" & currentParameter.Definition.Name & "' expected input type is string.", MsgBoxStyle.ApplicationModal, "Parameter Setting Error")
                                        MyTransaction.RollBack()
                                        Exit Sub
                                    End Try
                            End Select
                        End If
                    Else
                        ' InStr returns the 1-based position of the match or 0, and VB treats a
                        ' nonzero value as True. Every parameter whose name contains the text is
                        ' set, so "Name" would also hit, for example, "Type Name".
                        If InStr(UCase(currentParameter.Definition.Name), UCase(ParamNameToSet)) Then
                            Select Case currentParameter.StorageType
                                Case StorageType.Double
                                    Try
                                        ConvertedValueToSet = UnitUtils.ConvertToInternalUnits(Converter.RegionalConvertToDBLFromText(ParamValueToSet), currentParameter.GetUnitTypeId)
                                        currentParameter.Set(ConvertedValueToSet)
                                    Catch ex As Exception
                                        MsgBox("Could not set selected parameter.  It may be protected (grayed out) or of a different input type.  '" & currentParameter.Definition.Name & "' expected input type is double.", MsgBoxStyle.ApplicationModal, "Parameter Setting Error")
                                        MyTransaction.RollBack()
                                        Exit Sub
                                    End Try
                                Case StorageType.ElementId
                                    Try
                                        currentParameter.Set(New ElementId(CLng(ParamValueToSet)))
                                    Catch ex As Exception
                                        MsgBox("Could not set selected parameter.  It may be protected (grayed out) or of a different input type.  '" & currentParameter.Definition.Name & "' expected input type is ElementId.", MsgBoxStyle.ApplicationModal, "Parameter Setting Error")
                                        MyTransaction.RollBack()
                                        Exit Sub
                                    End Try
                                Case StorageType.Integer
                                    Try
                                        currentParameter.Set(CInt(ParamValueToSet))
                                    Catch ex As Exception
                                        MsgBox("Could not set selected parameter.  It may be protected (grayed out) or of a different input type.  '" & currentParameter.Definition.Name & "' expected input type is an integer.", MsgBoxStyle.ApplicationModal, "Parameter Setting Error")
                                        MyTransaction.RollBack()
                                        Exit Sub
                                    End Try
                                Case StorageType.None
                                    Try
                                        currentParameter.Set(ParamValueToSet)
                                    Catch ex As Exception
                                        MsgBox("Could not set selected parameter.  It may be protected (grayed out) or of a different input type.  '" & currentParameter.Definition.Name & "' expected input type is none.", MsgBoxStyle.ApplicationModal, "Parameter Setting Error")
                                        MyTransaction.RollBack()
                                        Exit Sub
                                    End Try
                                Case StorageType.String
                                    Try
                                        currentParameter.Set(ParamValueToSet)
                                    Catch ex As Exception
                                        MsgBox("Could not set selected parameter.  It may be protected (grayed out) or of a different input type.  '" & currentParameter.Definition.Name & "' expected input type is string.", MsgBoxStyle.ApplicationModal, "Parameter Setting Error")
                                        MyTransaction.RollBack()
                                        Exit Sub
                                    End Try
                            End Select
                        End If
                    End If
                Loop

            End If

        End If

        ' Spaces and zones reach only this branch, because callers in this class always pass
        ' "Instance".
        If TypeInstanceOrBoth = "Instance" Or TypeInstanceOrBoth = "Both" Then
            ParamSetInterator = currentElement.Parameters.GetEnumerator()

            Do While ParamSetInterator.MoveNext()
                currentParameter = ParamSetInterator.Current
                If ExactNameMatch = True Then
                    If UCase(currentParameter.Definition.Name) = UCase(ParamNameToSet) Then
                        Select Case currentParameter.StorageType
                            Case StorageType.Double
                                Try
                                    ConvertedValueToSet = UnitUtils.ConvertToInternalUnits(Converter.RegionalConvertToDBLFromText(ParamValueToSet), currentParameter.GetUnitTypeId)
                                    currentParameter.Set(ConvertedValueToSet)
                                Catch ex As Exception
                                    MsgBox("Could not set selected parameter.  It may be protected (grayed out) or of a different input type.  '" & currentParameter.Definition.Name & "' expected input type is double.", MsgBoxStyle.ApplicationModal, "Parameter Setting Error")
                                    MyTransaction.RollBack()
                                    Exit Sub
                                End Try
                            Case StorageType.ElementId
                                Try
                                    currentParameter.Set(New ElementId(CLng(ParamValueToSet)))
                                Catch ex As Exception
                                    MsgBox("Could not set selected parameter.  It may be protected (grayed out) or of a different input type.  '" & currentParameter.Definition.Name & "' expected input type is ElementId.", MsgBoxStyle.ApplicationModal, "Parameter Setting Error")
                                    MyTransaction.RollBack()
                                    Exit Sub
                                End Try
                            Case StorageType.Integer
                                Try
                                    currentParameter.Set(CInt(ParamValueToSet))
                                Catch ex As Exception
                                    MsgBox("Could not set selected parameter.  It may be protected (grayed out) or of a different input type.  '" & currentParameter.Definition.Name & "' expected input type is an integer.", MsgBoxStyle.ApplicationModal, "Parameter Setting Error")
                                    MyTransaction.RollBack()
                                    Exit Sub
                                End Try
                            Case StorageType.None
                                Try
                                    currentParameter.Set(ParamValueToSet)
                                Catch ex As Exception
                                    MsgBox("Could not set selected parameter.  It may be protected (grayed out) or of a different input type.  '" & currentParameter.Definition.Name & "' expected input type is none.", MsgBoxStyle.ApplicationModal, "Parameter Setting Error")
                                    MyTransaction.RollBack()
                                    Exit Sub
                                End Try
                            Case StorageType.String
                                Try
                                    currentParameter.Set(ParamValueToSet)
                                Catch ex As Exception
                                    MsgBox("Could not set selected parameter.  It may be protected (grayed out) or of a different input type.  '" & currentParameter.Definition.Name & "' expected input type is string.", MsgBoxStyle.ApplicationModal, "Parameter Setting Error")
                                    MyTransaction.RollBack()
                                    Exit Sub
                                End Try
                        End Select
                    End If
                Else
                    If InStr(UCase(currentParameter.Definition.Name), UCase(ParamNameToSet)) Then
                        Select Case currentParameter.StorageType
                            Case StorageType.Double
                                Try
                                    ConvertedValueToSet = UnitUtils.ConvertToInternalUnits(Converter.RegionalConvertToDBLFromText(ParamValueToSet), currentParameter.GetUnitTypeId)
                                    currentParameter.Set(ConvertedValueToSet)
                                Catch ex As Exception
                                    MsgBox("Could not set selected parameter.  It may be protected (grayed out) or of a different input type.  '" & currentParameter.Definition.Name & "' expected input type is double.", MsgBoxStyle.ApplicationModal, "Parameter Setting Error")
                                    MyTransaction.RollBack()
                                    Exit Sub
                                End Try
                            Case StorageType.ElementId
                                Try
                                    currentParameter.Set(New ElementId(CLng(ParamValueToSet)))
                                Catch ex As Exception
                                    MsgBox("Could not set selected parameter.  It may be protected (grayed out) or of a different input type.  '" & currentParameter.Definition.Name & "' expected input type is ElementId.", MsgBoxStyle.ApplicationModal, "Parameter Setting Error")
                                    MyTransaction.RollBack()
                                    Exit Sub
                                End Try
                            Case StorageType.Integer
                                Try
                                    currentParameter.Set(CInt(ParamValueToSet))
                                Catch ex As Exception
                                    MsgBox("Could not set selected parameter.  It may be protected (grayed out) or of a different input type.  '" & currentParameter.Definition.Name & "' expected input type is an integer.", MsgBoxStyle.ApplicationModal, "Parameter Setting Error")
                                    MyTransaction.RollBack()
                                    Exit Sub
                                End Try
                            Case StorageType.None
                                Try
                                    currentParameter.Set(ParamValueToSet)
                                Catch ex As Exception
                                    MsgBox("Could not set selected parameter.  It may be protected (grayed out) or of a different input type.  '" & currentParameter.Definition.Name & "' expected input type is none.", MsgBoxStyle.ApplicationModal, "Parameter Setting Error")
                                    MyTransaction.RollBack()
                                    Exit Sub
                                End Try
                            Case StorageType.String
                                Try
                                    currentParameter.Set(ParamValueToSet)
                                Catch ex As Exception
                                    MsgBox("Could not set selected parameter.  It may be protected (grayed out) or of a different input type.  '" & currentParameter.Definition.Name & "' expected input type is string.", MsgBoxStyle.ApplicationModal, "Parameter Setting Error")
                                    MyTransaction.RollBack()
                                    Exit Sub
                                End Try
                        End Select
                    End If
                End If
            Loop

        End If

        Exit Sub

    End Sub

    ''' <summary>
    ''' Optionally deletes all spaces, then either hands over to SelectOpenDocumentForSpaces
    ''' (copy-rooms mode) or places spaces automatically on every level. The auto mode uses the
    ''' active view's phase and the active view itself.
    ''' </summary>
    Private Sub CreateSpacesButton_Click(sender As Object, e As EventArgs) Handles CreateSpacesButton.Click

        Dim MyElement As Element
        Dim MyElementSet As Autodesk.Revit.DB.ElementSet
        MyElementSet = GetElementSetFromCategory(BuiltInCategory.OST_MEPSpaces)

        Dim MyTransaction As Autodesk.Revit.DB.Transaction = New Autodesk.Revit.DB.Transaction(MyDoc, "Space Create")
        MyTransaction.Start()
        Dim MyCreator As Autodesk.Revit.Creation.Document
        Dim MyPhase As Autodesk.Revit.DB.Phase
        Dim MyPhaseParam As Parameter

        ' The purge runs before the mode is checked, so existing spaces are deleted in both modes
        ' when the box is ticked.
        If PurgeSpacesCheckBox.Checked Then
            For Each MyElement In MyElementSet
                MyDoc.Delete(MyElement.Id)
            Next
        End If

        ' Copy-rooms mode commits the purge first and then shows the other dialog with no open
        ' transaction. It returns early, so the closing message below is not shown in this mode.
        If CopyArchitectRoomsRadio.Checked Then
            MyTransaction.Commit()
            Dim MyOpenDoc As SelectOpenDocumentForSpaces = New SelectOpenDocumentForSpaces(MyApp)
            MyOpenDoc.ShowDialog()
            Exit Sub
        End If

        MyCreator = MyApp.ActiveUIDocument.Document.Create

        MyPhaseParam = MyDoc.ActiveView.Parameter(BuiltInParameter.VIEW_PHASE)
        ' Unlike the zone handler, there is no fallback here. A view without a phase parameter
        ' rolls back the open transaction, including any purge, and ends the handler.
        If MyPhaseParam Is Nothing Then
            MyTransaction.RollBack()
            MsgBox("The active view has no phase. Open a plan view and try again.", MsgBoxStyle.ApplicationModal, "Space and Zone Tools")
            Exit Sub
        End If
        MyPhase = MyDoc.GetElement(MyPhaseParam.AsElementId())

        If SpacesAutoCreateRadioButton.Checked Then

            MyElementSet = GetElementSetFromCategory(BuiltInCategory.OST_Levels)
            Dim LevelMap(0) As LevelMap
            Dim LevelCount As Integer = 0

            Dim SpaceView As Autodesk.Revit.DB.View = MyDoc.ActiveView
            Dim NewSpaceLevel As Autodesk.Revit.DB.Level

            For Each MyElement In MyElementSet
                ' Each collected element is cast to Level. NewSpaces2 is asked to place spaces on
                ' that level in the active view.
                NewSpaceLevel = TryCast(MyElement, Level)
                Try
                    ' A failure on one level is swallowed so the remaining levels are still tried.
                    ' A level that gets no spaces is therefore silent.
                    MyCreator.NewSpaces2(NewSpaceLevel, MyPhase, SpaceView)
                Catch ex As Exception
                End Try
            Next


        Else
            'Autodesk.Revit.Creation.Document.NewSpace creates a single space associated with the view level at uv.
            'Autodesk.Revit.Creation.Document.NewSpaces2 creates spaces at selected level(s) in view at uv(s).

        End If

        MyTransaction.Commit()

        MsgBox("Done creating spaces.  Verify spaces in a space schedule and run the Autodesk space renaming tool as needed.  If spaces were not created, verify the linked model is 'Room Bounding' and that a space tag exists in the project.", MsgBoxStyle.ApplicationModal, "Space and Zone Tools")

    End Sub


    ''' <summary>
    ''' Deletes every zone named "default" in any letter case, in a single transaction.
    ''' </summary>
    Private Sub DeleteDefaultZoneButton_Click(sender As Object, e As EventArgs) Handles DeleteDefaultZoneButton.Click

        Dim MyElement As Element
        Dim MyElementSet As Autodesk.Revit.DB.ElementSet
        MyElementSet = GetElementSetFromCategory(BuiltInCategory.OST_HVAC_Zones)
        Dim MyTransaction As Autodesk.Revit.DB.Transaction = New Autodesk.Revit.DB.Transaction(MyDoc, "Delete Default Zone")
        MyTransaction.Start()

        For Each MyElement In MyElementSet
            If MyElement.Name.ToLower = "default" Then MyDoc.Delete(MyElement.Id)
        Next

        MyTransaction.Commit()

        MsgBox("Done", MsgBoxStyle.ApplicationModal, "Delete Default Zone")

    End Sub

    ''' <summary>
    ''' Sets each space's Number to 'Energy Level ID' + 'Energy Zone Type' + the padded 'Energy
    ''' Order Number'. Any of the three shared parameters that is missing is created first. For
    ''' example, "L03", "C" and "5" give "L03C05". An empty order number gives "L03C".
    ''' </summary>
    Private Sub SetSpaceNumbers_Click(sender As Object, e As EventArgs) Handles SetSpaceNumbers.Click

        Dim MyElementSet As Autodesk.Revit.DB.ElementSet
        MyElementSet = GetElementSetFromCategory(BuiltInCategory.OST_MEPSpaces)

        Dim LevelIDNew As String = "Energy Level ID"
        Dim ZoneTypeNew As String = "Energy Zone Type"
        Dim RoomNumberNew As String = "Energy Order Number"
        Dim LevelIDParam As Parameter = Nothing
        Dim ZoneTypeParam As Parameter = Nothing
        Dim RoomNumberParam As Parameter = Nothing
        Dim MyElement As Element

        ' Only the first space is checked. A parameter bound to the space category exists on every
        ' space, so one sample shows whether each of the three is missing. With no spaces, all
        ' three stay Nothing and all are created.
        For Each MyElement In MyElementSet
            Try
                LevelIDParam = MyElement.LookupParameter(LevelIDNew)
            Catch ex As Exception

            End Try

            Try
                ZoneTypeParam = MyElement.LookupParameter(ZoneTypeNew)
            Catch ex As Exception

            End Try

            Try
                RoomNumberParam = MyElement.LookupParameter(RoomNumberNew)
            Catch ex As Exception

            End Try
            Exit For
        Next

        Dim MyTransaction As Autodesk.Revit.DB.Transaction = New Autodesk.Revit.DB.Transaction(MyDoc, "Set Space Numbers")
        ' Binding new project parameters changes the document, so the transaction must be open
        ' before CreateSpaceParameters runs.
        MyTransaction.Start()

        If LevelIDParam Is Nothing Then
            CreateSpaceParameters(LevelIDNew)
        End If

        If ZoneTypeParam Is Nothing Then
            CreateSpaceParameters(ZoneTypeNew)
        End If

        If RoomNumberParam Is Nothing Then
            CreateSpaceParameters(RoomNumberNew)
        End If

        ' Spaces are collected again after binding, so each lookup below sees the parameters that
        ' were just added.
        MyElementSet = GetElementSetFromCategory(BuiltInCategory.OST_MEPSpaces)

        Dim CurrentElement As Element
        Dim CurrentSpace As Autodesk.Revit.DB.Mechanical.Space

        For Each CurrentElement In MyElementSet
            CurrentSpace = TryCast(CurrentElement, Mechanical.Space)
            LevelIDParam = CurrentElement.LookupParameter(LevelIDNew)
            ZoneTypeParam = CurrentElement.LookupParameter(ZoneTypeNew)
            RoomNumberParam = CurrentElement.LookupParameter(RoomNumberNew)
            Dim RoomNumberString As String
            ' The order number keeps only its digits and is padded to two. For example "5" gives
            ' "05", "12a" gives "12", and text without digits gives "00".
            If RoomNumberParam.AsString = "" Then
                RoomNumberString = ""
            Else
                RoomNumberString = IntegerToStringWithZeros(StringToInteger(RoomNumberParam.AsString), 2)
            End If
            ' Concatenation uses AsString, so this builds the number only from text-valued
            ' parameters, which is the type CreateSpaceParameters binds.
            CurrentSpace.Number = LevelIDParam.AsString & ZoneTypeParam.AsString & RoomNumberString
        Next

        MyTransaction.Commit()

        MsgBox("Finished setting each space 'Number' by concatenating parameters '" & LevelIDNew & "' + '" & ZoneTypeNew & "' + '" & RoomNumberNew & "'.", MsgBoxStyle.ApplicationModal, "Finished")

    End Sub

    ''' <summary>
    ''' Creates and binds one shared text parameter, as an instance parameter on the space category.
    ''' A temporary shared parameter file receives the new definition, so the user's own shared
    ''' parameter file is left unchanged.
    ''' </summary>
    Private Sub CreateSpaceParameters(ByVal NewParamName As String)

        Dim ActiveApp As Autodesk.Revit.ApplicationServices.Application = MyDoc.Application
        Dim MyCategory As Category
        Dim MyElementSet As Autodesk.Revit.DB.ElementSet
        MyElementSet = GetElementSetFromCategory(BuiltInCategory.OST_MEPSpaces)
        ' The category is taken from the first space found. The loop exits after one element.
        For Each MyElement As Element In MyElementSet
            MyCategory = MyElement.Category
            Exit For
        Next

        'Get current shared parameter file from Revit
        Dim CurrentFile As String = ActiveApp.SharedParametersFilename
        ' GetTempFileName makes a unique empty file. Appending ".txt" gives a different path,
        ' which File.Create then makes as an empty file for Revit to use.
        Dim BaseTempFileName As String = System.IO.Path.GetTempFileName()
        Dim TempFileName As String = BaseTempFileName & ".txt"
        Using File.Create(TempFileName)
        End Using
        ' While this path is set, GetOrCreateSharedParamsFile opens the temp file, and the group
        ' and definition are written there.
        ActiveApp.SharedParametersFilename = TempFileName

        'Bind parameters and then set them back to the original
        BindSharedParam(MyDoc, MyCategory, NewParamName, "GARRILOR Params Group", SpecTypeId.String.Text, True, True)

        'Set the original shared parameter file back in the project
        ActiveApp.SharedParametersFilename = CurrentFile
        ' The user's shared parameter path is restored before the temp files are deleted. The
        ' binding already made in the document stays after the files are gone.
        System.IO.File.Delete(TempFileName)
        System.IO.File.Delete(BaseTempFileName)

    End Sub

    ''' <summary>
    ''' Ensures a parameter named paramName is bound to cat. It returns True when the parameter was
    ''' already bound with the same data type and binding kind, or when a new binding was stored. It
    ''' returns False on a type or kind mismatch, a failed insert, or any exception.
    ''' </summary>
    Public Shared Function BindSharedParam(ByVal doc As Document, ByVal cat As Category, ByVal paramName As String, ByVal grpName As String, ByVal paramType As ForgeTypeId, ByVal visible As Boolean, ByVal instanceBinding As Boolean) As Boolean

        Try
            Dim app As Autodesk.Revit.ApplicationServices.Application = doc.Application

            'Check if already bound (may have bindings, but not the same category)
            Dim catSet As CategorySet = app.Create.NewCategorySet()
            ' When the name is already bound to other categories, paramDef keeps that existing
            ' definition, so it is reused rather than a second one being made.
            Dim paramDef As Definition = Nothing

            Dim bindingMapIterator As DefinitionBindingMapIterator = doc.ParameterBindings.ForwardIterator
            While bindingMapIterator.MoveNext()
                Dim paramDef1 As Definition = bindingMapIterator.Key
                Dim binding As ElementBinding = bindingMapIterator.Current

                ' Names are compared ignoring case under the current culture, so "energy level id"
                ' matches "Energy Level ID".
                If paramName.Equals(paramDef1.Name, StringComparison.CurrentCultureIgnoreCase) Then
                    paramDef = paramDef1
                    If binding.Categories.Contains(cat) Then
                        ' A same-named parameter already on this category but with another data
                        ' type, or bound as type versus instance, is reported as failure and left
                        ' as it is.
                        If paramType <> paramDef1.GetDataType Then
                            Return False
                        End If

                        'parameter is already bound to given category
                        If instanceBinding Then
                            If binding.GetType() <> GetType(InstanceBinding) Then
                                Return False
                            End If
                        Else
                            If binding.GetType() <> GetType(TypeBinding) Then
                                Return False
                            End If
                        End If
                        Return True
                    Else
                        ' Categories the existing binding already covers are copied into catSet.
                        ' The rebinding below then keeps them and adds cat instead of replacing
                        ' them.
                        For Each itm In binding.Categories
                            catSet.Insert(itm)
                        Next
                    End If
                End If
            End While

            'Else definition does not exist as bound parameter - get definition from shared params file or create it
            Dim SPDFile As Autodesk.Revit.DB.DefinitionFile = GetOrCreateSharedParamsFile(app)
            ' The file and group are fetched even when an existing definition will be reused. In
            ' that case only the new-definition path depends on them.
            Dim SPGrp As Autodesk.Revit.DB.DefinitionGroup = GetOrCreateSharedParamsGroup(SPDFile, grpName)
            Dim paramDef0 As Autodesk.Revit.DB.Definition
            If paramDef Is Nothing Then
                paramDef0 = GetOrCreateSharedParamDefinition(SPGrp, paramType, paramName, visible)
            Else
                paramDef0 = paramDef
            End If
            ' catSet now holds the new category plus any categories carried over from an existing
            ' binding of the same name.
            catSet.Insert(cat)

            'Bind the definition to the categories
            Dim newBind As Autodesk.Revit.DB.Binding = Nothing
            If instanceBinding Then
                newBind = app.Create.NewInstanceBinding(catSet)
            Else
                ' Only instance binding is built. On this path newBind stays Nothing after the
                ' message.
                MsgBox("This program was not written to handle 'type parameter' binding", MsgBoxStyle.ApplicationModal, Nothing)
            End If
            ' Insert succeeds for a definition with no binding yet. For one already bound
            ' elsewhere it returns False, and ReInsert then replaces that binding with the merged
            ' category set.
            If doc.ParameterBindings.Insert(paramDef0, newBind) Then Return True
            If doc.ParameterBindings.ReInsert(paramDef0, newBind) Then Return True
            Return False

        Catch ex As Exception
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Returns the application's current shared parameter file as a DefinitionFile. If no path is
    ''' set, it first creates an empty Unicode text file in My Documents and registers it as the
    ''' shared parameter file. Errors show a message and return Nothing.
    ''' </summary>
    Public Shared Function GetOrCreateSharedParamsFile(ByVal app As Autodesk.Revit.ApplicationServices.Application) As Autodesk.Revit.DB.DefinitionFile
        Dim sSharedParamsFile As String = String.Empty
        Try
            'Open Revit Shared Param TXT file and create if it doesn't exists
            sSharedParamsFile = app.SharedParametersFilename
            ' The file is created only when Revit has no path set. A path that is set but points
            ' to a missing file is passed straight to OpenSharedParameterFile.
            If System.String.Empty = sSharedParamsFile Then
                sSharedParamsFile = System.Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments) & "\MyRevitSharedParams.txt"

                Dim fileStream As New System.IO.FileStream(sSharedParamsFile, _
                            System.IO.FileMode.Create, _
                            System.IO.FileAccess.Write)
                Dim streamWriter As New System.IO.StreamWriter(fileStream, _
                              System.Text.Encoding.Unicode)
                streamWriter.Close()

                app.SharedParametersFilename = sSharedParamsFile
            End If
            ' CreateSpaceParameters always sets a path before this runs, so in that flow this
            ' opens the empty temp file.
            Return app.OpenSharedParameterFile()
        Catch ex As System.Exception
            System.Windows.Forms.MessageBox.Show("ERROR: Failed to get or create Shared Params File: " & ex.Message)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the named group from the shared parameter file, creating it when Item returns
    ''' Nothing. Errors, including a Nothing defFile, show a message and return Nothing.
    ''' </summary>
    Public Shared Function GetOrCreateSharedParamsGroup(ByVal defFile As Autodesk.Revit.DB.DefinitionFile, ByVal grpName As String) As Autodesk.Revit.DB.DefinitionGroup
        ' Get or create Shared Parameters Group
        Try
            Dim defGrp As Autodesk.Revit.DB.DefinitionGroup = defFile.Groups.Item(grpName)
            If defGrp Is Nothing Then
                defGrp = defFile.Groups.Create(grpName)
            End If
            Return defGrp
        Catch ex As System.Exception
            System.Windows.Forms.MessageBox.Show(String.Format("ERROR: Failed to get or create Shared Params Group: {0}", ex.Message))
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the named definition in the group, creating it with the given data type and
    ''' visibility when it is absent. An existing definition is returned as it is, even if its type
    ''' differs from parType. Errors show a message and return Nothing.
    ''' </summary>
    Public Shared Function GetOrCreateSharedParamDefinition(ByVal defGrp As Autodesk.Revit.DB.DefinitionGroup, _
               ByVal parType As ForgeTypeId, _
               ByVal parName As String, _
               ByVal visible As Boolean) As Autodesk.Revit.DB.Definition
        Try
            Dim paramDef As Autodesk.Revit.DB.Definition
            paramDef = defGrp.Definitions.Item(parName)
            If paramDef Is Nothing Then
                Dim opt As ExternalDefinitionCreationOptions = New ExternalDefinitionCreationOptions(parName, parType)
                opt.Visible = visible
                paramDef = defGrp.Definitions.Create(opt)
            End If
            Return paramDef
        Catch ex As System.Exception
            System.Windows.Forms.MessageBox.Show(String.Format("ERROR: Failed to get or create Shared Params Definition: {0}", ex.Message))
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' The mapper label, grid and apply button are shown and hidden together, so the level IDs can
    ''' only be applied while the mapping is visible.
    ''' </summary>
    Private Sub GenerateLevelsCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles GenerateLevelsCheckBox.CheckedChanged

        LevelMapLabel.Visible = GenerateLevelsCheckBox.Checked
        DataGridView1.Visible = GenerateLevelsCheckBox.Checked
        GenerateLevelIDsButton.Visible = GenerateLevelsCheckBox.Checked

    End Sub

    ''' <summary>
    ''' Writes each space's 'Energy Level ID' from the level mapper grid, creating the parameter
    ''' first if the sampled space lacks it. A space whose level name matches no grid row gets
    ''' "LXX".
    ''' </summary>
    Private Sub GenerateLevelIDsButton_Click(sender As Object, e As EventArgs) Handles GenerateLevelIDsButton.Click

        Dim MyElement As Element
        Dim MyElementSet As Autodesk.Revit.DB.ElementSet

        Dim MyTransaction As Autodesk.Revit.DB.Transaction = New Autodesk.Revit.DB.Transaction(MyDoc, "Set Space Level ID")
        MyTransaction.Start()
        Dim LevelIDNew As String = "Energy Level ID"
        Dim LevelIDParam As Parameter = Nothing
        Dim MyCreator As Autodesk.Revit.Creation.Document
        MyCreator = MyApp.ActiveUIDocument.Document.Create

        MyElementSet = GetElementSetFromCategory(BuiltInCategory.OST_MEPSpaces)

        ' Only the first space is sampled, as in SetSpaceNumbers_Click, since a category binding
        ' appears on every space.
        For Each MyElement In MyElementSet
            Try
                LevelIDParam = MyElement.LookupParameter(LevelIDNew)
            Catch ex As Exception

            End Try
            Exit For
        Next

        If LevelIDParam Is Nothing Then
            CreateSpaceParameters(LevelIDNew)
        End If

        Dim LevelValue As String
        Dim CurrentSpace As Autodesk.Revit.DB.Mechanical.Space

        For Each MyElement In MyElementSet
            LevelValue = "LXX"
            CurrentSpace = TryCast(MyElement, Mechanical.Space)
            For I = 0 To DataGridView1.Rows.Count - 1
                ' Matching is by exact level name against grid column 0. The ID comes from column
                ' 1, which the user may have edited after load. The first matching row wins.
                If MyDoc.GetElement(MyElement.LevelId).Name = DataGridView1.Rows(I).Cells(0).Value Then
                    LevelValue = DataGridView1.Rows(I).Cells(1).Value
                    Exit For
                End If
            Next
            ' An exact, instance-only write goes through WriteElementParameters. If a write fails,
            ' that method rolls back this handler's transaction, so no level ID from this run is
            ' kept.
            WriteElementParameters(MyDoc.GetElement(MyElement.Id), "Instance", True, LevelIDNew, LevelValue, MyTransaction)
            If MyTransaction.GetStatus() <> TransactionStatus.Started Then Exit Sub
        Next

        MyTransaction.Commit()

        MsgBox("Done.", MsgBoxStyle.ApplicationModal, "Space and Zone Tools")

    End Sub

    ''' <summary>
    ''' Renames every zone after the Number of the first space in its Spaces set, in one
    ''' transaction. A zone with no spaces is given an empty name.
    ''' </summary>
    Private Sub UpdateZoneNamesButton_Click(sender As Object, e As EventArgs) Handles UpdateZoneNamesButton.Click

        Dim MyElement As Element
        Dim MyElementSet As Autodesk.Revit.DB.ElementSet
        MyElementSet = GetElementSetFromCategory(BuiltInCategory.OST_HVAC_Zones)
        Dim MyTransaction As Autodesk.Revit.DB.Transaction = New Autodesk.Revit.DB.Transaction(MyDoc, "Zone Rename")
        MyTransaction.Start()
        Dim ThisZone As Mechanical.Zone
        Dim aSpace As Mechanical.Space
        Dim SpaceSet As Autodesk.Revit.DB.Mechanical.Spaceset
        Dim NewZoneName As String
        Dim ParamName As String

        For Each MyElement In MyElementSet
            ThisZone = TryCast(MyElement, Mechanical.Zone)
            SpaceSet = New Autodesk.Revit.DB.Mechanical.SpaceSet
            SpaceSet = ThisZone.Spaces
            NewZoneName = ""
            ' Only the first space the set yields is used, so for a zone holding several spaces
            ' the name depends on the set's iteration order.
            For Each aSpace In SpaceSet
                NewZoneName = aSpace.Number
                Exit For
            Next
            ParamName = "Name"
            ' The name is written through the zone's "Name" parameter with an exact match, so
            ' parameters that merely contain "Name" are not touched.
            WriteElementParameters(MyDoc.GetElement(ThisZone.Id), "Instance", True, ParamName, NewZoneName, MyTransaction)
            If MyTransaction.GetStatus() <> TransactionStatus.Started Then Exit Sub
        Next

        MyTransaction.Commit()

        MsgBox("Done renaming zones.", MsgBoxStyle.ApplicationModal, "Space and Zone Tools")

    End Sub

End Class
