Imports System.Data.SqlTypes
Imports System.DirectoryServices.AccountManagement
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI


Partial Public Class PSched2
    Inherits System.Windows.Forms.Form

    ' <summary>
    '   Function to return the readable value of a Parameter
    '
    '   For Storage.Double, item function gets unit value from user document
    '
    '   For Storage. ElementID, it uses the following logic
    '   	- Gets the element
    '   		- if returns null, returns the Value of the Parameter
    '   			- if returns an ElementObject item function gets the Name
    '   			- if query for Name returns null, uses approach as for no-element
    '   	For no-element (like -1 or 1200000) item function has to return an ID and Name in text
    '
    '   For Storage.Integer, item function check the name to try to return a meaningful name
    ' </summary>
    ' <param name="ParameterToReturn"></param>
    ' <param name="MyDoc"></param>
    ' <returns> String value of the Parameter, since datatypes can be different </returns>
    Public Function ReturnParameterValue(ByVal ParameterToReturn As Parameter, ByVal MyDoc As Document) As String
        ' Every branch writes into this one string and the single Return hands it back, so an
        ' unhandled storage type or an exception thrown before any assignment both yield "".
        Dim Myvalue As String = ""
        Try
            ' The Revit storage type decides how the raw value is read: Double gets unit
            ' conversion, ElementId is resolved to an element name, Integer may be translated from
            ' a code to text, and None and String are passed through.
            Select Case ParameterToReturn.StorageType
                Case StorageType.Double
                    ' Need to add something here to allow the user doc to control the # formatting
                    Dim Dvalue As Double = ParameterToReturn.AsDouble
                    ' A parameter with no value returns "" rather than the 0 that AsDouble
                    ' reports.
                    If ParameterToReturn.HasValue Then
                        Try
                            ' ConvertFromInternalUnits turns Revit's internal value into the
                            ' parameter's display unit; for example a length stored internally as
                            ' 10 feet whose unit is millimeters comes back as 3048.
                            Dim convertedDvalue As Double = UnitUtils.ConvertFromInternalUnits(Dvalue, ParameterToReturn.GetUnitTypeId)
                            ' The Double is turned into a string implicitly, with the current
                            ' culture and no rounding or unit symbol, so 3048 becomes "3048" and
                            ' fractional results can show many decimal places.
                            Myvalue = convertedDvalue
                        Catch
                            ' Reached when the parameter has no usable unit or the conversion
                            ' throws; the unconverted internal number is returned instead.
                            Myvalue = ParameterToReturn.AsDouble.ToString
                        End Try
                    Else
                        Myvalue = ""
                    End If

                ' ElementId values are turned into names so the user sees "Level 1" rather than a
                ' bare id.
                Case StorageType.ElementId
                    'Check for some known Element types whose ID isn't the helpful value to list
                    Try
                        Dim ForceIDdisplay As Boolean
                        Dim NewElement As Element
                        ForceIDdisplay = False
                        ' The name test is case-insensitive through ToLower. Names containing
                        ' "phase", "material" or "load classification" match anywhere in the text,
                        ' so "Phase Demolished" or "Structural Material" take this branch too.
                        ' These parameters show the element name alone, e.g. a level id 311 named
                        ' "Level 1" gives "Level 1". Every other ElementId parameter takes the
                        ' Else branch and shows the id as well.
                        If ForceIDdisplay Or ParameterToReturn.Definition.Name.ToLower = "level" Or ParameterToReturn.Definition.Name.ToLower = "reference level" Or ParameterToReturn.Definition.Name.ToLower = "upper limit" Or ParameterToReturn.Definition.Name.ToLower = "base level" Or ParameterToReturn.Definition.Name.ToLower = "base constraint" Or ParameterToReturn.Definition.Name.ToLower = "top constraint" Or ParameterToReturn.Definition.Name.ToLower = "schedule level" Or ParameterToReturn.Definition.Name.ToLower.Contains("load classification") Or ParameterToReturn.Definition.Name.ToLower = "phase created" Or ParameterToReturn.Definition.Name.ToLower.Contains("phase") Or ParameterToReturn.Definition.Name.ToLower = "scope box" Or ParameterToReturn.Definition.Name.ToLower = "target view" Or ParameterToReturn.Definition.Name.ToLower = "view template" Or ParameterToReturn.Definition.Name.ToLower = "underlay" Or ParameterToReturn.Definition.Name.ToLower.Contains("material") Then
                            NewElement = MyDoc.GetElement(ParameterToReturn.AsElementId)
                            ' GetElement returns Nothing for an id that has no element in this
                            ' document, including the invalid id -1.
                            If NewElement Is Nothing Then
                                ' With no element only the bare number is kept; "-1" is turned
                                ' into "none" just below.
                                Myvalue = ParameterToReturn.AsElementId.Value.ToString
                            Else
                                Myvalue = NewElement.Name
                            End If
                        Else
                            ' Parameters not in the list above keep the id visible, e.g. id 12345
                            ' on an element named "Standard" gives "ID:[12345] Standard".
                            NewElement = MyDoc.GetElement(ParameterToReturn.AsElementId)
                            If NewElement Is Nothing Then
                                ' With no element only the id is shown, e.g. "ID:[-1]", which the
                                ' check below also rewrites to "none".
                                Myvalue = "ID:[" & ParameterToReturn.AsElementId.Value.ToString & "]"
                            Else
                                Myvalue = "ID:[" & ParameterToReturn.AsElementId.Value.ToString & "] " & NewElement.Name
                            End If
                        End If
                        ' Quick thought experiment:  An element could have a name of 1200000? This removes most non-element vales, leaving... phase (but how to know)?
                        '  or maybe the issue is the phase elements are invalid ElementIDs?
                        If Myvalue = "-1" Or Myvalue = "ID:[-1]" Then Myvalue = "none" ' want to return the user-friendly value

                    Catch ex As Exception
                        ' We'll get here if the value of the parameter is not a valid ElementID number
                        Myvalue = "ID:[" & ParameterToReturn.AsElementId.Value.ToString & "]" ' this gives less context though
                    End Try

                ' By default the integer is shown as digits; only the workset, discipline, detail
                ' level and underlay orientation parameters, matched by lower-cased name, are
                ' translated into text.
                Case StorageType.Integer
                    ' Get the Integer value
                    Myvalue = ParameterToReturn.AsInteger.ToString

                    ' Check for some known issues where the IDs should be replaced with meaningful text
                    If ParameterToReturn.Definition.Name.ToLower = "workset" Then
                        ' Integer value for Workset is unique to each doc
                        Dim Matched As Boolean = False

                        ' One way to get this for all current Revit files is just to cycle through workset types
                        Dim FilWorksetColl As New FilteredWorksetCollector(MyDoc)
                        ' Worksets are searched one kind at a time in the order View, Standard,
                        ' User, Other, Family, and the first workset whose integer id equals the
                        ' parameter value supplies its name.
                        FilWorksetColl.OfKind(WorksetKind.ViewWorkset)
                        For Each MyWorkset As Workset In FilWorksetColl
                            If MyWorkset.Kind = WorksetKind.ViewWorkset Then
                                If ParameterToReturn.AsInteger = MyWorkset.Id.IntegerValue Then
                                    Myvalue = MyWorkset.Name ' gets the user-given name
                                    Matched = True
                                    Exit For
                                End If
                            End If
                        Next
                        ' The Matched flag stops later passes once a name is found; each pass
                        ' builds a fresh collector because OfKind narrows the collector it is
                        ' applied to.
                        If Matched = False Then
                            FilWorksetColl = New FilteredWorksetCollector(MyDoc)
                            FilWorksetColl.OfKind(WorksetKind.StandardWorkset)
                            For Each MyWorkset As Workset In FilWorksetColl
                                If MyWorkset.Kind = WorksetKind.StandardWorkset Then
                                    If ParameterToReturn.AsInteger = MyWorkset.Id.IntegerValue Then
                                        Myvalue = MyWorkset.Name ' gets the user-given name
                                        Matched = True
                                        Exit For
                                    End If
                                End If
                            Next
                        End If
                        If Matched = False Then
                            FilWorksetColl = New FilteredWorksetCollector(MyDoc)
                            FilWorksetColl.OfKind(WorksetKind.UserWorkset)
                            For Each MyWorkset As Workset In FilWorksetColl
                                If MyWorkset.Kind = WorksetKind.UserWorkset Then
                                    If ParameterToReturn.AsInteger = MyWorkset.Id.IntegerValue Then
                                        Myvalue = MyWorkset.Name ' gets the user-given name
                                        Matched = True
                                        Exit For
                                    End If
                                End If
                            Next
                        End If
                        If Matched = False Then
                            FilWorksetColl = New FilteredWorksetCollector(MyDoc)
                            FilWorksetColl.OfKind(WorksetKind.OtherWorkset)
                            For Each MyWorkset As Workset In FilWorksetColl
                                If MyWorkset.Kind = WorksetKind.OtherWorkset Then
                                    If ParameterToReturn.AsInteger = MyWorkset.Id.IntegerValue Then
                                        Myvalue = MyWorkset.Name ' gets the user-given name
                                        Matched = True
                                        Exit For
                                    End If
                                End If
                            Next
                        End If
                        ' Family worksets are the last pass; if nothing matched, the value stays
                        ' as the plain integer text set at the start of this branch.
                        If Matched = False Then
                            FilWorksetColl = New FilteredWorksetCollector(MyDoc)
                            FilWorksetColl.OfKind(WorksetKind.FamilyWorkset)
                            For Each MyWorkset As Workset In FilWorksetColl
                                If MyWorkset.Kind = WorksetKind.FamilyWorkset Then
                                    If ParameterToReturn.AsInteger = MyWorkset.Id.IntegerValue Then
                                        Myvalue = MyWorkset.Name ' gets the user-given name
                                        Matched = True
                                        Exit For
                                    End If
                                End If
                            Next
                        End If

                    Else : If ParameterToReturn.Definition.Name.ToLower = "discipline" Then
                            ' Each If compares against the current text, so once a code has been
                            ' replaced by a word no later comparison can match it; a code not
                            ' listed here, such as "32", is returned as the number.
                            If Myvalue = "1" Then Myvalue = "Architectural"
                            If Myvalue = "2" Then Myvalue = "Structural"
                            If Myvalue = "4" Then Myvalue = "Mechanical"
                            If Myvalue = "8" Then Myvalue = "Electrical"
                            If Myvalue = "16" Then Myvalue = "Plumbing"
                            If Myvalue = "4095" Then Myvalue = "Coordination"
                        Else : If ParameterToReturn.Definition.Name.ToLower = "detail level" Then
                                ' Detail level codes 1 to 3 map to Coarse, Medium and Fine; any
                                ' other value is returned as its digits.
                                If Myvalue = "1" Then Myvalue = "Coarse"
                                If Myvalue = "2" Then Myvalue = "Medium"
                                If Myvalue = "3" Then Myvalue = "Fine"
                            Else : If ParameterToReturn.Definition.Name.ToLower = "underlay orientation" Then
                                    ' Only 0 and 1 are translated here; other values stay numeric.
                                    If Myvalue = "0" Then Myvalue = "Plan"
                                    If Myvalue = "1" Then Myvalue = "Reflected Ceiling Plan"
                                End If
                            End If
                        End If
                    End If

                ' Parameters without a storage type can still have display text, so Revit's
                ' formatted value string is used.
                Case StorageType.None
                    Myvalue = ParameterToReturn.AsValueString
                Case StorageType.String
                    Myvalue = ParameterToReturn.AsString
            End Select
        Catch ex As Exception
            ' Any exception is swallowed; the function then returns whatever Myvalue held when the
            ' error happened, which is "" if nothing had been assigned yet.
            Dim errorstring As String = ""
        End Try
        Return Myvalue
    End Function
    ''' <summary>
    ''' Reads the same value as ReturnParameterValue but from a family document's FamilyManager,
    ''' through the family's current type, and applies the same unit conversion, element naming,
    ''' workset lookup and code translation rules.
    ''' </summary>
    Public Function ReturnFamilyParameterValue(ByVal ParameterToReturn As FamilyParameter, ByVal MyDoc As Document) As String
        ' Stays "" when the family has no current type, because the whole lookup below is skipped.
        Dim Myvalue As String = ""
        ' Family Parameters aren't instance-based, so you need to grab them from the row of interest
        '  Since you only need one row of cells per model element, pass in the row from the schedule later?
        '  At this point, return the family type parameter though
        ' look at the row of interest

        Dim currentType As FamilyType = MyDoc.FamilyManager.CurrentType
        ' Family parameter values exist per family type, so without a current type there is
        ' nothing to read.
        If currentType IsNot Nothing Then
            Try
                Select Case ParameterToReturn.StorageType
                    Case StorageType.Double
                        ' Need to add something here to allow the user doc to control the # formatting
                        Dim Dvalue As Double = currentType.AsDouble(ParameterToReturn).Value
                        ' The value comes back from the current type as a nullable Double; only
                        ' when it is present is it converted, otherwise "" is returned.
                        If currentType.AsDouble(ParameterToReturn).HasValue Then
                            Try
                                ' Same conversion as for element parameters: internal units in,
                                ' display units out, e.g. 10 feet internal to 3048 millimeters.
                                Dim convertedDvalue As Double = UnitUtils.ConvertFromInternalUnits(Dvalue, ParameterToReturn.GetUnitTypeId)
                                Myvalue = convertedDvalue
                            Catch
                                ' Fallback when conversion fails: the unconverted internal value
                                ' from the current type as text.
                                Myvalue = currentType.AsDouble(ParameterToReturn).ToString
                            End Try
                        Else
                            Myvalue = ""
                        End If

                    Case StorageType.ElementId
                        'Check for some known Element types whose ID isn't the helpful value to list
                        Try
                            Dim ForceIDdisplay As Boolean
                            ForceIDdisplay = False
                            ' Same case-insensitive name list as ReturnParameterValue; matching
                            ' parameters show only the element name, all others show "ID:[n]" with
                            ' the name after it.
                            If ForceIDdisplay Or ParameterToReturn.Definition.Name.ToLower = "level" Or ParameterToReturn.Definition.Name.ToLower = "reference level" Or ParameterToReturn.Definition.Name.ToLower = "upper limit" Or ParameterToReturn.Definition.Name.ToLower = "base level" Or ParameterToReturn.Definition.Name.ToLower = "base constraint" Or ParameterToReturn.Definition.Name.ToLower = "top constraint" Or ParameterToReturn.Definition.Name.ToLower = "schedule level" Or ParameterToReturn.Definition.Name.ToLower.Contains("load classification") Or ParameterToReturn.Definition.Name.ToLower = "phase created" Or ParameterToReturn.Definition.Name.ToLower.Contains("phase") Or ParameterToReturn.Definition.Name.ToLower = "scope box" Or ParameterToReturn.Definition.Name.ToLower = "target view" Or ParameterToReturn.Definition.Name.ToLower = "view template" Or ParameterToReturn.Definition.Name.ToLower = "underlay" Or ParameterToReturn.Definition.Name.ToLower.Contains("material") Then
                                ' Grab the element immediately for the interesting Elements
                                Dim NewElement As Element = MyDoc.GetElement(currentType.AsElementId(ParameterToReturn)) ' form with the family parameter
                                If NewElement Is Nothing Then
                                    ' No element for the id, so the bare id number is kept; "-1"
                                    ' is rewritten to "none" below.
                                    Myvalue = currentType.AsElementId(ParameterToReturn).Value.ToString
                                Else
                                    Myvalue = NewElement.Name
                                End If
                            Else
                                Dim NewElement As Element = MyDoc.GetElement(currentType.AsElementId(ParameterToReturn))
                                If NewElement Is Nothing Then
                                    Myvalue = "ID:[" & currentType.AsElementId(ParameterToReturn).Value.ToString & "]"
                                Else
                                    ' Shows both the id and the element name, e.g. "ID:[12345]
                                    ' Standard".
                                    Myvalue = "ID:[" & currentType.AsElementId(ParameterToReturn).Value.ToString & "] " & NewElement.Name
                                End If
                            End If
                            ' Quick thought experiment:  An element could have a name of 1200000? This removes most non-element vales, leaving... phase (but how to know)?
                            '  or maybe the issue is the phase elements are invalid ElementIDs?
                            If Myvalue = "-1" Or Myvalue = "ID:[-1]" Then
                                ' An invalid id, shown as "-1" or "ID:[-1]" depending on the
                                ' branch, is reported as "none".
                                Myvalue = "none" ' want to return the user-friendly value
                                ' what if this is a valid ElementID number, & the phase happens to be another ElementType?
                            End If

                        Catch ex As Exception
                            ' We'll get here if the value of the parameter is not a valid ElementID number
                            Myvalue = "ID:[" & currentType.AsElementId(ParameterToReturn).Value.ToString & "]" ' this gives less context though
                        End Try

                    ' Integer values from the current type get the same name-based translation as
                    ' element parameters; anything unmatched stays as digits.
                    Case StorageType.Integer
                        ' Get the Integer value
                        Myvalue = currentType.AsInteger(ParameterToReturn).ToString

                        ' Check for some known issues where the IDs should be replaced with meaningful text
                        If ParameterToReturn.Definition.Name.ToLower = "workset" Then
                            ' Integer value for Workset is unique to each doc
                            Dim Matched As Boolean = False

                            ' One way to get this for all current Revit files is just to cycle through workset types
                            Dim FilWorksetColl As New FilteredWorksetCollector(MyDoc)
                            ' Same workset search as for element parameters: View, Standard, User,
                            ' Other, then Family, stopping at the first id that equals the value.
                            FilWorksetColl.OfKind(WorksetKind.ViewWorkset)
                            For Each MyWorkset As Workset In FilWorksetColl
                                If MyWorkset.Kind = WorksetKind.ViewWorkset Then
                                    If currentType.AsInteger(ParameterToReturn) = MyWorkset.Id.IntegerValue Then
                                        Myvalue = MyWorkset.Name ' gets the user-given name
                                        Matched = True
                                        Exit For
                                    End If
                                End If
                            Next
                            If Matched = False Then
                                FilWorksetColl = New FilteredWorksetCollector(MyDoc)
                                FilWorksetColl.OfKind(WorksetKind.StandardWorkset)
                                For Each MyWorkset As Workset In FilWorksetColl
                                    If MyWorkset.Kind = WorksetKind.StandardWorkset Then
                                        If currentType.AsInteger(ParameterToReturn) = MyWorkset.Id.IntegerValue Then
                                            Myvalue = MyWorkset.Name ' gets the user-given name
                                            Matched = True
                                            Exit For
                                        End If
                                    End If
                                Next
                            End If
                            If Matched = False Then
                                FilWorksetColl = New FilteredWorksetCollector(MyDoc)
                                FilWorksetColl.OfKind(WorksetKind.UserWorkset)
                                For Each MyWorkset As Workset In FilWorksetColl
                                    If MyWorkset.Kind = WorksetKind.UserWorkset Then
                                        If currentType.AsInteger(ParameterToReturn) = MyWorkset.Id.IntegerValue Then
                                            Myvalue = MyWorkset.Name ' gets the user-given name
                                            Matched = True
                                            Exit For
                                        End If
                                    End If
                                Next
                            End If
                            If Matched = False Then
                                FilWorksetColl = New FilteredWorksetCollector(MyDoc)
                                FilWorksetColl.OfKind(WorksetKind.OtherWorkset)
                                For Each MyWorkset As Workset In FilWorksetColl
                                    If MyWorkset.Kind = WorksetKind.OtherWorkset Then
                                        If currentType.AsInteger(ParameterToReturn) = MyWorkset.Id.IntegerValue Then
                                            Myvalue = MyWorkset.Name ' gets the user-given name
                                            Matched = True
                                            Exit For
                                        End If
                                    End If
                                Next
                            End If
                            ' Last pass; if no workset matched, the integer text from the start of
                            ' this branch is returned.
                            If Matched = False Then
                                FilWorksetColl = New FilteredWorksetCollector(MyDoc)
                                FilWorksetColl.OfKind(WorksetKind.FamilyWorkset)
                                For Each MyWorkset As Workset In FilWorksetColl
                                    If MyWorkset.Kind = WorksetKind.FamilyWorkset Then
                                        If currentType.AsInteger(ParameterToReturn) = MyWorkset.Id.IntegerValue Then
                                            Myvalue = MyWorkset.Name ' gets the user-given name
                                            Matched = True
                                            Exit For
                                        End If
                                    End If
                                Next
                            End If
                        Else : If ParameterToReturn.Definition.Name.ToLower = "discipline" Then
                                ' Same discipline codes as for element parameters; unlisted codes
                                ' stay numeric.
                                If Myvalue = "1" Then Myvalue = "Architectural"
                                If Myvalue = "2" Then Myvalue = "Structural"
                                If Myvalue = "4" Then Myvalue = "Mechanical"
                                If Myvalue = "8" Then Myvalue = "Electrical"
                                If Myvalue = "16" Then Myvalue = "Plumbing"
                                If Myvalue = "4095" Then Myvalue = "Coordination"
                            Else : If ParameterToReturn.Definition.Name.ToLower = "detail level" Then
                                    If Myvalue = "1" Then Myvalue = "Coarse"
                                    If Myvalue = "2" Then Myvalue = "Medium"
                                    If Myvalue = "3" Then Myvalue = "Fine"
                                Else : If ParameterToReturn.Definition.Name.ToLower = "underlay orientation" Then
                                        If Myvalue = "0" Then Myvalue = "Plan"
                                        If Myvalue = "1" Then Myvalue = "Reflected Ceiling Plan"
                                    End If
                                End If
                            End If
                        End If

                    Case StorageType.None
                        ' Formatted text from the current type for parameters without a storage
                        ' type.
                        Myvalue = currentType.AsValueString(ParameterToReturn)
                    Case StorageType.String
                        Myvalue = currentType.AsString(ParameterToReturn)
                End Select
            Catch ex As Exception
                ' Errors are swallowed, so the caller receives whatever was assigned before the
                ' failure, or "".
                Dim errorstring As String = ""
            End Try
        End If
        ' Returns "" when there is no current type, when the storage type is not handled, or when
        ' an error occurred before any value was set.
        Return Myvalue
    End Function
    ''' <summary>
    ''' Opens the family behind a placed family instance and gathers, for each family parameter, its
    ''' shared-parameter GUID text and formula; anything that is not a FamilyInstance yields an
    ''' empty list.
    ''' </summary>
    Private Function GetFormulaListFromElement(ByVal currentElement As Element) As List(Of FamilyFormulaPair)
        ' initialize as empty list
        Dim FormulaListFromElement As New List(Of FamilyFormulaPair)
        Try
            ' TryCast gives Nothing instead of throwing, so non-family elements simply skip to the
            ' empty return.
            Dim ElementBasedOnFamily As FamilyInstance = TryCast(currentElement, FamilyInstance)

            If ElementBasedOnFamily IsNot Nothing Then
                ' EditFamily opens the instance's family as a separate document; that family
                ' document, not MyDoc, is what the parameters are read from.
                Dim MyFamily As Document = MyDoc.EditFamily(ElementBasedOnFamily.Symbol.Family)
                Dim fpItr As FamilyParameterSetIterator = MyFamily.FamilyManager.Parameters.GetEnumerator
                ' Walks every family parameter of the opened family, one pair per parameter in
                ' iterator order.
                While fpItr.MoveNext
                    Dim fp As FamilyParameter = fpItr.Current
                    Try
                        ' Each pair is filled field by field and then added to the list.
                        Dim NewFormulaPair As FamilyFormulaPair
                        ' if it doesn't have a GUID, this fails
                        Try
                            ' Only shared parameters have a GUID; for the others this access
                            ' throws and the placeholder below is stored instead.
                            NewFormulaPair.Guid = fp.GUID.ToString
                        Catch ex As Exception
                            NewFormulaPair.Guid = "<Not Shared>"
                        End Try
                        ' The formula text is copied as the family reports it, with no evaluation.
                        NewFormulaPair.Formula = fp.Formula
                        FormulaListFromElement.Add(NewFormulaPair)
                    Catch ex As Exception
                        ' A failure on one parameter skips only that parameter; the loop carries
                        ' on with the next one.
                        Dim NewParameterString As String = "" ' this parameter didn't have GUID, so skip
                    End Try

                End While
                ' The family document is closed with False, so nothing read or changed in it is
                ' saved back.
                MyFamily.Close(False)
            End If
        Catch ex As Exception
            ' Any error, for example from opening the family, is shown to the user, and the list
            ' collected so far is still returned.
            MsgBox("Error: " & ex.Message)
        End Try
        Return FormulaListFromElement
    End Function
    ''' <summary>
    ''' Rebuilds CurrentParameterList from every schedule selected in ListBoxSchedules and toggles
    ''' NoFoundParametersLabel depending on whether anything was found.
    ''' </summary>
    Private Sub GetCurrentParameterListFromSelectedSchedules()
        ' Clearing and hiding happen before the Try, so an exception from these two calls reaches
        ' the caller instead of the message box.
        CurrentParameterList.Clear()
        NoFoundParametersLabel.Visible = False
        Try
            Dim SelectedSchedule As ViewSchedule = Nothing
            ' Each selected item is read as a schedule name; parameters from several schedules are
            ' appended one after another, and the same parameter found in two schedules is added
            ' twice.
            For Each PotentialItemName As String In Me.ListBoxSchedules.SelectedItems
                SelectedSchedule = Nothing
                ' Find the associated schedule view
                Dim FEc As New FilteredElementCollector(MyDoc)
                ' All schedule views in the document are collected again for every selected name.
                Dim ElementCollectionCriteria As New ElementClassFilter(GetType(ViewSchedule))
                Dim FilteredElemCollector As ICollection(Of Element) = FEc.WherePasses(ElementCollectionCriteria).ToElements
                For Each NewSchedule As ViewSchedule In FilteredElemCollector
                    ' The match is an exact, case-sensitive name comparison, and the first
                    ' schedule with that name is taken.
                    If PotentialItemName = NewSchedule.Name Then
                        SelectedSchedule = NewSchedule
                        Exit For
                    End If
                Next
                ' When no schedule has been found, that name is skipped and the loop moves on.
                If SelectedSchedule Is Nothing Then
                    ' skip
                    Continue For
                End If
                Dim currentParameterList_Inner As New List(Of ParameterInfo)
                ' The empty list created on the line above is replaced by the list this call
                ' returns.
                currentParameterList_Inner = GetAllScheduledSharedParametersFromSchedule(SelectedSchedule)
                For Each currentParameter As ParameterInfo In currentParameterList_Inner
                    ' A missing DataType is set to "", so every entry added to
                    ' CurrentParameterList has a non-null DataType string.
                    If currentParameter.DataType Is Nothing Then currentParameter.DataType = ""
                    CurrentParameterList.Add(currentParameter)
                Next
            Next
            ' Zero parameters after all selected schedules have been scanned, including when
            ' nothing is selected, shows the not-found label.
            If CurrentParameterList.Count = 0 Then
                NoFoundParametersLabel.Visible = True
            End If
        Catch ex As Exception
            ' Errors during the scan are shown in a message box; entries added before the error
            ' stay in CurrentParameterList.
            MsgBox(ex.Message)
        End Try
    End Sub
End Class
