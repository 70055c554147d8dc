Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Windows.Forms
Imports System.Collections.Generic

Partial Public Class PLink
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Clears and refills the grid from AllElementMaps. HighlightAll selects every row afterwards.
    ''' SelectedMap, when found among the shown maps, becomes the selected and current row.
    ''' UpdateTriggers decides whether the registered updater is called first.
    ''' </summary>
    Private Sub TransferMapsToDataGrid(ByVal HighlightAll As Boolean, ByVal SelectedMap As ElementMap, ByVal UpdateTriggers As Boolean)

        ' Paired with SetDataGridViewsBackToDynamic at the end of this method, so the grid is
        ' switched back only once all rows and colours are in place.
        SetDataGridViewstoStaticTemprorarily()

        'Remove Updater Triggers
        If UpdateTriggers Then

            ' Any failure while checking or changing the updater is caught and dropped here, so
            ' the grid is still rebuilt.
            Try
                Dim thisUpdaterId As UpdaterId
                thisUpdaterId = New UpdaterId(MyApp.ActiveAddInId, New Guid("AA43510F-38CB-4980-844C-72174A674DFF"))

                ' The updater is only touched when an updater with this add-in id and GUID is
                ' registered. Otherwise the step is skipped with no error.
                If UpdaterRegistry.IsUpdaterRegistered(thisUpdaterId) = True Then

                    UpdateTriggerForUpdater(thisUpdaterId, True)

                End If
            Catch ex As Exception

                Dim errormessage As String = ex.Message

            End Try

        End If
        ' Rows are cleared first, so the indexes returned by Rows.Add below start at 0. The
        ' displayrow values kept for colouring and selection rely on this.
        ElementMapsDataGrid.Rows.Clear()

        ' -1 means SelectedMap was not met among the rows actually added, whether it was filtered
        ' out, skipped, or Nothing.
        Dim FoundSelectedMap As Integer = -1
        Dim gt As New GeneralTools

        ' Rows follow SortingParameter order. UpdateAllSortingParametersFromParameterName builds
        ' that value as shown value, "_", source unique id, then destination id, so maps that show
        ' the same value are ordered by their ids. For example, "Door A_x1..." sorts before "Door
        ' B_a0...".
        AllElementMaps.Sort(Function(c1, c2) c1.SortingParameter.CompareTo(c2.SortingParameter))


        Dim LastDescription As String = "<nothing>"
        ProgressBar1.Maximum = AllElementMaps.Count
        ProgressBar1.Value = 0
        ProgressTextBox.Text = "Reading " & AllElementMaps.Count & " Element Maps..."
        Dim I As Integer = 0
        Dim WasFormEnabled As Boolean = Me.Enabled
        Me.Enabled = False
        Try
        Application.DoEvents()
        For Each Map As ElementMap In AllElementMaps
            I += 1
            ProgressBar1.Value = I
            ' Repaints and pumps messages only every 20th map to keep the loop fast. With 45 maps,
            ' the UI updates at maps 20 and 40.
            If I Mod 20 = 0 Then
                ProgressBar1.Refresh()
                Application.DoEvents()
            End If
            Dim mapnameonly As String = ""
            If Not Map.SourceParameterSet Is Nothing Then
                Dim MapNameSplitStrings() As String = {"-["}
                ' The map name is the text before the first "-[". For example, "Walls-[Element2]"
                ' gives "Walls", while a set with no "-[" is used whole.
                Dim mapsplit() As String = Map.SourceParameterSet.Split(MapNameSplitStrings, StringSplitOptions.None)
                mapnameonly = mapsplit(0)
                ' Maps whose set is Nothing, or starts with "-[" and so gives an empty name, never
                ' get a row.
                If mapnameonly = "" Then
                    Continue For
                End If
            Else
                Continue For
            End If
            ' An empty filter box shows every map. Otherwise only maps whose name exactly equals
            ' the filter text pass.
            If ParameterSetFilterComboBox.Text <> "" And mapnameonly <> ParameterSetFilterComboBox.Text Then
                Continue For

            End If

            'Elements Found First!!!


            Dim SourceDoc As Document = GetDocumentFromDocumentName(Map.SourceDocumentName)
            ' GetElement with a unique id string returns Nothing when the element is not in that
            ' document. That case is handled below by the "<ELEMENT NOT FOUND>" text.
            Dim DestinationDoc As Document = GetDocumentFromDocumentName(Map.DestinationDocumentName)

            Dim ele1 As Element = SourceDoc.GetElement(Map.SourceUniqueID)
            Dim ele2 As Element = DestinationDoc.GetElement(Map.DestinationUniqueID)
            Dim ele1Value As String
            Dim ele2Value As String
            ' The headers of columns 2 and 7 follow the sort choice. They are rewritten for each
            ' map but always get the same text within one rebuild.
            If SortParametersComboBox.Text <> "" Then
                ElementMapsDataGrid.Columns(2).HeaderText = SortParametersComboBox.Text  'displays the displayed parameter in the datagrid row header
                ElementMapsDataGrid.Columns(7).HeaderText = SortParametersComboBox.Text  'displays the displayed parameter in the datagrid row destination header
                ' With a sort parameter chosen, the row shows that parameter's value. Otherwise it
                ' shows the category, family and type text, so the shown text is also what the
                ' sort was built from.
                ele1Value = gt.GetParameterOrPropertyValue(ele1, SortParametersComboBox.Text, SourceDoc, "Either", MyDoc)

            Else
                ElementMapsDataGrid.Columns(2).HeaderText = "[Category]->Family-Type" 'displays the displayed parameter in the datagrid row header
                ElementMapsDataGrid.Columns(7).HeaderText = "[Category]->Family-Type" 'displays the displayed parameter in the datagrid row source header
                ele1Value = gt.GetFamilyNameAndTypeString(ele1, SourceDoc)

            End If
            If SortParametersComboBox.Text <> "" Then
                ele2Value = gt.GetParameterOrPropertyValue(ele2, SortParametersComboBox.Text, DestinationDoc, "Either", MyDoc)

            Else

                ele2Value = gt.GetFamilyNameAndTypeString(ele2, DestinationDoc)

            End If

            ' This overrides whatever the lookups returned for a missing element. The id cells
            ' below stay empty for that side.
            If ele1 Is Nothing Then
                ele1Value = "<ELEMENT NOT FOUND>"
            End If

            If ele2 Is Nothing Then
                ele2Value = "<ELEMENT NOT FOUND>"
            End If


            Dim elementidnumber1 As String = ""
            If Not ele1 Is Nothing Then
                elementidnumber1 = ele1.Id.ToString
            End If

            Dim elementidnumber2 As String = ""
            If Not ele2 Is Nothing Then
                elementidnumber2 = ele2.Id.ToString
            End If

            ' The element row gets all ten columns. The returned index is kept so later parameter
            ' rows can recolour this row's set cells 4 and 5.
            Dim displayrow As Integer = ElementMapsDataGrid.Rows.Add({"ElementMap", Map.ShowParameters, ele1Value, elementidnumber1, Map.SourceParameterSet, Map.DestinationParameterSet, elementidnumber2, ele2Value, Map.SourceUniqueID, Map.DestinationUniqueID})


            If LastDescription <> "<nothing>" And LastDescription <> ele1Value Then

                Try

                Catch ex As Exception

                    Dim thiseror As String = ""

                End Try

            End If

            LastDescription = ele1Value

            ' Only the row of the map equal to SelectedMap is remembered. It is selected after the
            ' loop, once all rows exist.
            If Map.Equals(SelectedMap) Then

                FoundSelectedMap = displayrow

            End If

            'Draw Lines For Parameter Maps Next!!!
            If Not Map.ShowParameters.Contains("+") Then


                For Each Pmap As ParameterMap In AllParameterMaps

                    If Pmap.MapName = mapnameonly Then
                        ' Parameter maps with no first parameter name are skipped.
                        ' Element2ParameterName is not checked here.
                        If Pmap.Element1ParameterName Is Nothing Then
                            Continue For
                        End If
                        If Pmap.Element1ParameterName = "" Then
                            Continue For
                        End If
                        Dim closestring As String
                        Dim farstring As String
                        Dim displayrow2 As Integer
                        ' When the source set carries "[Element2]", the source element plays
                        ' element 2 in the parameter map. The names are therefore swapped:
                        ' Element2ParameterName is read from ele1 and Element1ParameterName from
                        ' ele2.
                        If Map.SourceParameterSet.Contains("[Element2]") Then 'make sure to get parameter from correct element in the map!

                            closestring = gt.GetParameterOrPropertyValue(ele1, Pmap.Element2ParameterName, SourceDoc, "Either", MyDoc)
                            farstring = gt.GetParameterOrPropertyValue(ele2, Pmap.Element1ParameterName, DestinationDoc, "Either", MyDoc)


                            ' An empty value is only marked "<PARAMETER MISSING>" when neither the
                            ' instance nor, for a family instance, its type has a parameter of
                            ' that name. A real empty value stays empty, and a side whose element
                            ' was not found also stays empty.
                            If closestring = "" And Not ele1 Is Nothing Then
                                Dim ele1param As Parameter = Nothing
                                ele1param = ele1.LookupParameter(Pmap.Element2ParameterName)
                                Dim ele1symbolparam As Parameter = Nothing
                                Dim ele1symbol As FamilyInstance
                                ele1symbol = TryCast(ele1, FamilyInstance)
                                If Not ele1symbol Is Nothing Then
                                    Dim realsymbol As FamilySymbol = ele1symbol.Symbol
                                    If Not realsymbol Is Nothing Then
                                        ele1symbolparam = ele1symbol.Symbol.LookupParameter(Pmap.Element2ParameterName)

                                    End If

                                End If

                                If ele1param Is Nothing And ele1symbolparam Is Nothing Then
                                    closestring = "<PARAMETER MISSING>"

                                End If

                            End If

                            If farstring = "" And Not ele2 Is Nothing Then
                                Dim ele2param As Parameter = Nothing
                                ele2param = ele2.LookupParameter(Pmap.Element1ParameterName)
                                Dim ele2symbolparam As Parameter = Nothing
                                Dim ele2symbol As FamilyInstance
                                ele2symbol = TryCast(ele2, FamilyInstance)
                                If Not ele2symbol Is Nothing Then
                                    Dim realsymbol As FamilySymbol = ele2symbol.Symbol
                                    If Not realsymbol Is Nothing Then
                                        ele2symbolparam = ele2symbol.Symbol.LookupParameter(Pmap.Element1ParameterName)

                                    End If

                                End If

                                If ele2param Is Nothing And ele2symbolparam Is Nothing Then
                                    farstring = "<PARAMETER MISSING>"

                                End If

                            End If

                            ' The parameter row puts the near parameter name in column 3 and the
                            ' far name in column 6, both values in the set columns 4 and 5, and
                            ' leaves the unique id columns empty.
                            displayrow2 = ElementMapsDataGrid.Rows.Add({"ParameterMap", "", "", Pmap.Element2ParameterName, closestring, farstring, Pmap.Element1ParameterName, ""})


                        Else


                            closestring = gt.GetParameterOrPropertyValue(ele1, Pmap.Element1ParameterName, SourceDoc, "Either", MyDoc)
                            farstring = gt.GetParameterOrPropertyValue(ele2, Pmap.Element2ParameterName, DestinationDoc, "Either", MyDoc)


                            If closestring = "" And Not ele1 Is Nothing Then
                                Dim ele1param As Parameter = Nothing
                                ele1param = ele1.LookupParameter(Pmap.Element1ParameterName)
                                Dim ele1symbolparam As Parameter = Nothing
                                Dim ele1symbol As FamilyInstance
                                ele1symbol = TryCast(ele1, FamilyInstance)
                                If Not ele1symbol Is Nothing Then
                                    Dim realsymbol As FamilySymbol = ele1symbol.Symbol
                                    If Not realsymbol Is Nothing Then
                                        ele1symbolparam = ele1symbol.Symbol.LookupParameter(Pmap.Element1ParameterName)

                                    End If

                                End If

                                If ele1param Is Nothing And ele1symbolparam Is Nothing Then
                                    closestring = "<PARAMETER MISSING>"

                                End If

                            End If

                            If farstring = "" And Not ele2 Is Nothing Then
                                Dim ele2param As Parameter = Nothing
                                ele2param = ele2.LookupParameter(Pmap.Element2ParameterName)
                                Dim ele2symbolparam As Parameter = Nothing
                                Dim ele2symbol As FamilyInstance
                                ele2symbol = TryCast(ele2, FamilyInstance)
                                If Not ele2symbol Is Nothing Then
                                    Dim realsymbol As FamilySymbol = ele2symbol.Symbol
                                    If Not realsymbol Is Nothing Then
                                        ele2symbolparam = ele2symbol.Symbol.LookupParameter(Pmap.Element2ParameterName)

                                    End If

                                End If

                                If ele2param Is Nothing And ele2symbolparam Is Nothing Then
                                    farstring = "<PARAMETER MISSING>"

                                End If

                            End If

                            ' Same row layout as the swapped case, but with Element1ParameterName
                            ' on the source side.
                            displayrow2 = ElementMapsDataGrid.Rows.Add({"ParameterMap", "", "", Pmap.Element1ParameterName, closestring, farstring, Pmap.Element2ParameterName, ""})

                        End If

                        Dim IsFarValueNumber As Boolean = False
                        Dim IsClosestValueNumber As Boolean = False
                        Dim AreValuesEqual As Boolean = False

                        ' The numeric test runs only when both value cells hold something.
                        ' Otherwise AreValuesEqual stays False and only plain equality can turn
                        ' the row green.
                        If Not ElementMapsDataGrid.Rows(displayrow2).Cells(4).Value Is Nothing And Not ElementMapsDataGrid.Rows(displayrow2).Cells(5).Value Is Nothing Then

                            Dim farvalue1 As String = ElementMapsDataGrid.Rows(displayrow2).Cells(4).Value
                            ' "E-" is removed and the rest must be digits or spaces, with an
                            ' optional decimal part ending in a digit. So "12.50" and "1.5E-05"
                            ' (tested as "1.505") pass, while "-3", "12." and "1,5" fail.
                            ' farvalue1 holds the source-side cell 4.
                            If System.Text.RegularExpressions.Regex.IsMatch(farvalue1.Replace("E-", ""), "^[0-9 ]+(\.\d*[0-9])?$") Then
                                IsFarValueNumber = True
                            End If

                            Dim closestvalue2 As String = ElementMapsDataGrid.Rows(displayrow2).Cells(5).Value
                            If System.Text.RegularExpressions.Regex.IsMatch(closestvalue2.Replace("E-", ""), "^[0-9 ]+(\.\d*[0-9])?$") Then
                                IsClosestValueNumber = True
                            End If


                            If IsFarValueNumber = True And IsClosestValueNumber = True Then
                                Try

                                    ' Val reads the leading number and ignores spaces, and both
                                    ' values are rounded to 4 decimals. So "2.00001" equals "2",
                                    ' "1 000" equals "1000", and "1.5E-05" equals "0" because both
                                    ' round to 0.
                                    Dim tempvalue1 As Double = Math.Round(Val(ElementMapsDataGrid.Rows(displayrow2).Cells(4).Value), 4)
                                    Dim tempvalue2 As Double = Math.Round(Val(ElementMapsDataGrid.Rows(displayrow2).Cells(5).Value), 4)
                                    If tempvalue1 = tempvalue2 Then
                                        AreValuesEqual = True

                                    End If
                                Catch ex As Exception

                                    Dim thiserror As String = ""

                                End Try

                            End If

                        End If


                        ' Grey in columns 1, 2 and 7 sets parameter rows apart from the element
                        ' rows around them.
                        ElementMapsDataGrid.Rows(displayrow2).Cells(1).Style.BackColor = System.Drawing.Color.LightGray
                        ElementMapsDataGrid.Rows(displayrow2).Cells(2).Style.BackColor = System.Drawing.Color.LightGray
                        ElementMapsDataGrid.Rows(displayrow2).Cells(7).Style.BackColor = System.Drawing.Color.LightGray

                        ' Colours are chosen in order: a missing parameter on either side gives
                        ' Beige, equal text or equal rounded numbers give PaleGreen, and anything
                        ' else gives LightPink. The element row's cells 4 and 5 turn Beige only if
                        ' no earlier parameter has already made them LightPink.
                        If ElementMapsDataGrid.Rows(displayrow2).Cells(4).Value = "<PARAMETER MISSING>" Or ElementMapsDataGrid.Rows(displayrow2).Cells(5).Value = "<PARAMETER MISSING>" Then
                            ElementMapsDataGrid.Rows(displayrow2).Cells(4).Style.BackColor = System.Drawing.Color.Beige
                            ElementMapsDataGrid.Rows(displayrow2).Cells(5).Style.BackColor = System.Drawing.Color.Beige

                            If Not ElementMapsDataGrid.Rows(displayrow).Cells(4).Style.BackColor = System.Drawing.Color.LightPink Then
                                ElementMapsDataGrid.Rows(displayrow).Cells(4).Style.BackColor = System.Drawing.Color.Beige
                                ElementMapsDataGrid.Rows(displayrow).Cells(5).Style.BackColor = System.Drawing.Color.Beige

                            End If

                        ElseIf ElementMapsDataGrid.Rows(displayrow2).Cells(4).Value = ElementMapsDataGrid.Rows(displayrow2).Cells(5).Value Or AreValuesEqual = True Then
                            ElementMapsDataGrid.Rows(displayrow2).Cells(4).Style.BackColor = System.Drawing.Color.PaleGreen
                            ElementMapsDataGrid.Rows(displayrow2).Cells(5).Style.BackColor = System.Drawing.Color.PaleGreen

                        Else
                            ' A single differing parameter turns the element row LightPink. Later
                            ' missing parameters cannot downgrade it to Beige, but Beige set
                            ' earlier is overwritten here.
                            ElementMapsDataGrid.Rows(displayrow2).Cells(4).Style.BackColor = System.Drawing.Color.LightPink
                            ElementMapsDataGrid.Rows(displayrow2).Cells(5).Style.BackColor = System.Drawing.Color.LightPink
                            ElementMapsDataGrid.Rows(displayrow).Cells(4).Style.BackColor = System.Drawing.Color.LightPink
                            ElementMapsDataGrid.Rows(displayrow).Cells(5).Style.BackColor = System.Drawing.Color.LightPink

                        End If

                    End If

                Next


            Else 'show comparison only

                ' Comparison-only mode reads the same values with the same swap and
                ' missing-parameter rules, but adds no rows. Its only output is the colour of the
                ' element row's cells 4 and 5.
                For Each Pmap As ParameterMap In AllParameterMaps

                    If Pmap.MapName = mapnameonly Then
                        If Pmap.Element1ParameterName Is Nothing Then
                            Continue For
                        End If
                        If Pmap.Element1ParameterName = "" Then
                            Continue For
                        End If
                        Dim closestring As String
                        Dim farstring As String
                        If Map.SourceParameterSet.Contains("[Element2]") Then 'make sure to get parameter from correct element in the map!

                            closestring = gt.GetParameterOrPropertyValue(ele1, Pmap.Element2ParameterName, SourceDoc, "Either", MyDoc)
                            farstring = gt.GetParameterOrPropertyValue(ele2, Pmap.Element1ParameterName, DestinationDoc, "Either", MyDoc)


                            If closestring = "" And Not ele1 Is Nothing Then
                                Dim ele1param As Parameter = Nothing
                                ele1param = ele1.LookupParameter(Pmap.Element2ParameterName)
                                Dim ele1symbolparam As Parameter = Nothing
                                Dim ele1symbol As FamilyInstance
                                ele1symbol = TryCast(ele1, FamilyInstance)
                                If Not ele1symbol Is Nothing Then
                                    Dim realsymbol As FamilySymbol = ele1symbol.Symbol
                                    If Not realsymbol Is Nothing Then
                                        ele1symbolparam = ele1symbol.Symbol.LookupParameter(Pmap.Element2ParameterName)

                                    End If

                                End If

                                If ele1param Is Nothing And ele1symbolparam Is Nothing Then
                                    closestring = "<PARAMETER MISSING>"

                                End If

                            End If

                            If farstring = "" And Not ele2 Is Nothing Then
                                Dim ele2param As Parameter = Nothing
                                ele2param = ele2.LookupParameter(Pmap.Element1ParameterName)
                                Dim ele2symbolparam As Parameter = Nothing
                                Dim ele2symbol As FamilyInstance
                                ele2symbol = TryCast(ele2, FamilyInstance)
                                If Not ele2symbol Is Nothing Then
                                    Dim realsymbol As FamilySymbol = ele2symbol.Symbol
                                    If Not realsymbol Is Nothing Then
                                        ele2symbolparam = ele2symbol.Symbol.LookupParameter(Pmap.Element1ParameterName)

                                    End If

                                End If

                                If ele2param Is Nothing And ele2symbolparam Is Nothing Then
                                    farstring = "<PARAMETER MISSING>"

                                End If

                            End If


                        Else


                            closestring = gt.GetParameterOrPropertyValue(ele1, Pmap.Element1ParameterName, SourceDoc, "Either", MyDoc)
                            farstring = gt.GetParameterOrPropertyValue(ele2, Pmap.Element2ParameterName, DestinationDoc, "Either", MyDoc)


                            If closestring = "" And Not ele1 Is Nothing Then
                                Dim ele1param As Parameter = Nothing
                                ele1param = ele1.LookupParameter(Pmap.Element1ParameterName)
                                Dim ele1symbolparam As Parameter = Nothing
                                Dim ele1symbol As FamilyInstance
                                ele1symbol = TryCast(ele1, FamilyInstance)
                                If Not ele1symbol Is Nothing Then
                                    Dim realsymbol As FamilySymbol = ele1symbol.Symbol
                                    If Not realsymbol Is Nothing Then
                                        ele1symbolparam = ele1symbol.Symbol.LookupParameter(Pmap.Element1ParameterName)

                                    End If

                                End If

                                If ele1param Is Nothing And ele1symbolparam Is Nothing Then
                                    closestring = "<PARAMETER MISSING>"

                                End If

                            End If

                            If farstring = "" And Not ele2 Is Nothing Then
                                Dim ele2param As Parameter = Nothing
                                ele2param = ele2.LookupParameter(Pmap.Element2ParameterName)
                                Dim ele2symbolparam As Parameter = Nothing
                                Dim ele2symbol As FamilyInstance
                                ele2symbol = TryCast(ele2, FamilyInstance)
                                If Not ele2symbol Is Nothing Then
                                    Dim realsymbol As FamilySymbol = ele2symbol.Symbol
                                    If Not realsymbol Is Nothing Then
                                        ele2symbolparam = ele2symbol.Symbol.LookupParameter(Pmap.Element2ParameterName)

                                    End If

                                End If

                                If ele2param Is Nothing And ele2symbolparam Is Nothing Then
                                    farstring = "<PARAMETER MISSING>"

                                End If

                            End If

                        End If

                        Dim IsFarValueNumber As Boolean = False
                        Dim IsClosestValueNumber As Boolean = False
                        Dim AreValuesEqual As Boolean = False

                        ' The same numeric test as above, run on the strings directly because no
                        ' row exists to read them from.
                        If Not closestring Is Nothing And Not farstring Is Nothing Then

                            Dim farvalue1 As String = closestring

                            If System.Text.RegularExpressions.Regex.IsMatch(farvalue1.Replace("E-", ""), "^[0-9 ]+(\.\d*[0-9])?$") Then
                                IsFarValueNumber = True
                            End If

                            Dim closestvalue2 As String = farstring

                            If System.Text.RegularExpressions.Regex.IsMatch(closestvalue2.Replace("E-", ""), "^[0-9 ]+(\.\d*[0-9])?$") Then
                                IsClosestValueNumber = True
                            End If


                            If IsFarValueNumber = True And IsClosestValueNumber = True Then
                                Try

                                    Dim tempvalue1 As Double = Math.Round(Val(closestring), 4)
                                    Dim tempvalue2 As Double = Math.Round(Val(farstring), 4)
                                    If tempvalue1 = tempvalue2 Then
                                        AreValuesEqual = True

                                    End If

                                Catch ex As Exception

                                    Dim thiserror As String = ""

                                End Try

                            End If

                        End If


                        ' Equal pairs are skipped before the missing check. If both sides are
                        ' "<PARAMETER MISSING>", the strings are equal, so that pair colours
                        ' nothing.
                        If closestring = farstring Or AreValuesEqual = True Then
                            Continue For 'don't show if the values on each side are equal
                        End If

                        ' A missing parameter on only one side gives Beige unless the element row
                        ' is already LightPink. A real difference always makes it LightPink.
                        If closestring = "<PARAMETER MISSING>" Or farstring = "<PARAMETER MISSING>" Then
                            If Not ElementMapsDataGrid.Rows(displayrow).Cells(4).Style.BackColor = System.Drawing.Color.LightPink Then
                                ElementMapsDataGrid.Rows(displayrow).Cells(4).Style.BackColor = System.Drawing.Color.Beige
                                ElementMapsDataGrid.Rows(displayrow).Cells(5).Style.BackColor = System.Drawing.Color.Beige

                            End If

                        Else

                            ElementMapsDataGrid.Rows(displayrow).Cells(4).Style.BackColor = System.Drawing.Color.LightPink
                            ElementMapsDataGrid.Rows(displayrow).Cells(5).Style.BackColor = System.Drawing.Color.LightPink


                        End If


                    End If

                Next
            End If

        Next 'map for each loop
        Finally
            Me.Enabled = WasFormEnabled
        End Try
        ' Progress is reset only after every map has been processed.
        ProgressBar1.Value = 0
        ProgressTextBox.Text = "Idle..."
        ' HighlightAll selects every row, element and parameter rows alike.
        If HighlightAll = True Then
            For Each Row As DataGridViewRow In ElementMapsDataGrid.Rows
                Row.Selected = True
            Next
        End If


        ' Selecting the found row adds it to any HighlightAll selection. Setting CurrentCell to
        ' column 2 also scrolls that row into view.
        If Not FoundSelectedMap = -1 Then
            ElementMapsDataGrid.Rows(FoundSelectedMap).Selected = True
            ElementMapsDataGrid.CurrentCell = ElementMapsDataGrid.Rows(FoundSelectedMap).Cells(2)


        End If

        ' Restores the grid state changed by SetDataGridViewstoStaticTemprorarily at the start.
        SetDataGridViewsBackToDynamic()


    End Sub


    ''' <summary>
    ''' Records whether the first element is to be picked from a linked model, based on the
    ''' checkbox, then closes the form.
    ''' </summary>
    Private Sub SelectFirstElementButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectFirstElementButton.Click

        If PickLinkedElements1CheckBox.Checked = True Then
            StatusCommandVariable = "PickLinkElement1"
        Else
            StatusCommandVariable = "PickElement1"

        End If

        Me.Close()


    End Sub

    ''' <summary>
    ''' Same as the first-element button, but for the second element and its own checkbox.
    ''' </summary>
    Private Sub SelectSecondElementButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectSecondElementButton.Click

        If PickedLinkedElements2CheckBox.Checked = True Then
            StatusCommandVariable = "PickLinkElement2"
        Else
            StatusCommandVariable = "PickElement2"

        End If

        Me.Close()

    End Sub

    ''' <summary>
    ''' Recomputes SortingParameter for every map from the source element's value of ParameterName,
    ''' or from its family and type text when the name is empty. It then rebuilds the grid without
    ''' selecting anything and without calling the updater.
    ''' </summary>
    Private Sub UpdateAllSortingParametersFromParameterName(ByVal ParameterName As String)

        Dim gt As New GeneralTools

        Dim CoupleConfirmedMaps As New List(Of ElementMap)

        For Each Couple As ElementMap In AllElementMaps

            ' Maps with no source unique id keep their old SortingParameter but stay in the list.
            ' Every map is added below either way.
            If Not Couple.SourceUniqueID Is Nothing Then


                ' Only the source side feeds the sort key. The destination element is not looked
                ' up here.
                Dim doc1 As Document = GetDocumentFromDocumentName(Couple.SourceDocumentName)
                Dim ele1 As Element = doc1.GetElement(Couple.SourceUniqueID)
                Dim ele1Value As String
                If ParameterName <> "" Then
                    ele1Value = gt.GetParameterOrPropertyValue(ele1, ParameterName, doc1, "Either", MyDoc)
                Else
                    ele1Value = gt.GetFamilyNameAndTypeString(ele1, doc1)
                End If


                ' For example, value "Door A", source id "abc" and destination id "12" give "Door
                ' A_abc12". The ids break ties between maps with equal values.
                Couple.SortingParameter = ele1Value & "_" & Couple.SourceUniqueID & Couple.DestinationID

            End If

            CoupleConfirmedMaps.Add(Couple)

        Next

        ' The new list holds the same map objects in the same order. The sort by the new keys
        ' happens inside TransferMapsToDataGrid.
        AllElementMaps = CoupleConfirmedMaps
        TransferMapsToDataGrid(False, Nothing, False)

    End Sub
    ''' <summary>
    ''' Removes the maps behind the selected rows, saves the remaining maps, rebuilds the grid with
    ''' the updater call, and refills the sort list from the remaining maps.
    ''' </summary>
    Private Sub RemoveSelectedLinksButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveSelectedLinksButton.Click

        For Each selectedcell As DataGridViewCell In ElementMapsDataGrid.SelectedCells '(converts selected cells to selected rows if one is selected, doesn't do anything if they clicked a row select single)

            ' Turns any cell selection into a selection of whole rows, so the SelectedRows loop
            ' below also covers rows where only a single cell was clicked.
            ElementMapsDataGrid.Rows(selectedcell.RowIndex).Selected = True

        Next


        For Each selectedrow As DataGridViewRow In ElementMapsDataGrid.SelectedRows

            ' List.Remove removes the first equal map and leaves the list unchanged when none
            ' matches. A selected row that yields no stored map removes nothing.
            Dim TargetMap As ElementMap = GetElementMapFromSelectedDataGridRow(selectedrow)
            AllElementMaps.Remove(TargetMap)

        Next


        ' The file is written from the trimmed list before the grid is rebuilt, so the saved links
        ' match what the grid shows next.
        WriteTextFileFromMaps(AllElementMaps, AllParameterMaps, AllMatchElementRules)
        ' Unlike the sort refresh, this rebuild passes True, so the registered updater is called
        ' before the rows are refilled.
        TransferMapsToDataGrid(False, Nothing, True)

        DoneInitializing = False

        ' The current sort text is kept across Items.Clear and set back, so the chosen sort
        ' survives the refill even though the items now come only from the remaining maps' source
        ' elements.
        Dim SortText As String = SortParametersComboBox.Text
        SortParametersComboBox.Items.Clear()
        SortParametersComboBox.Items.AddRange(GetListOfPropertiesAndParametersFromElementMap(AllElementMaps, "Source", False, New List(Of Element)))
        SortParametersComboBox.Text = SortText

        DoneInitializing = True
    End Sub

End Class
