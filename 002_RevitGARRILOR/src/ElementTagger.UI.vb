Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Partial Public Class ElementTagger
    Inherits System.Windows.Forms.Form


    Private Sub CheckedListBoxTags_MouseClick(sender As Object, e As MouseEventArgs) Handles CheckedListBoxTags.MouseClick

    End Sub

    ''' <summary>
    ''' Only-untagged and delete-existing cannot both stay checked. Checking this box disables the
    ''' other box. If the other box is already checked, this box is reset to unchecked instead. The
    ''' flag is cleared around that reset so the re-raised CheckedChanged exits at its first line.
    ''' </summary>
    Private Sub CheckBoxOnlyUntagged_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxOnlyUntagged.CheckedChanged
        If DoneInitializing = False Then Exit Sub
        CheckBoxDeleteExistingTags.Enabled = Not CheckBoxOnlyUntagged.Checked
        If CheckBoxDeleteExistingTags.Checked Then
            DoneInitializing = False
            CheckBoxOnlyUntagged.Checked = False
            DoneInitializing = True
        End If
    End Sub

    ''' <summary>
    ''' This mirrors the handler above. Checking delete-existing disables only-untagged. If
    ''' only-untagged is already checked, delete-existing is unchecked again, with the same flag
    ''' guard against re-entry.
    ''' </summary>
    Private Sub CheckBoxDeleteExistingTags_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxDeleteExistingTags.CheckedChanged
        If DoneInitializing = False Then Exit Sub
        CheckBoxOnlyUntagged.Enabled = Not CheckBoxDeleteExistingTags.Checked
        If CheckBoxOnlyUntagged.Checked Then
            DoneInitializing = False
            CheckBoxDeleteExistingTags.Checked = False
            DoneInitializing = True
        End If
    End Sub

    ''' <summary>
    ''' The check runs only when focus leaves the combo, not on each selection. Items.Contains uses
    ''' string equality, so text typed with different letter case or extra spaces counts as not
    ''' loaded. For example, "m_door tag" against an item "M_Door Tag" shows the label.
    ''' </summary>
    Private Sub ComboBoxTagType_Leave(sender As Object, e As EventArgs) Handles ComboBoxTagType.Leave
        If ComboBoxTagType.Items.Contains(ComboBoxTagType.Text) Then
            LabelThisTagNotLoaded.Visible = False
        Else
            LabelThisTagNotLoaded.Visible = True
        End If
    End Sub


    ''' <summary>
    ''' Every handler from here down to TextBoxBaseScale forwards to StartedCustomEdit with no
    ''' arguments, so that method cannot tell which control changed. A new preset setting control is
    ''' noticed only if it gets its own handler like these.
    ''' </summary>
    Private Sub ComboBoxOrientation_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxOrientation.SelectedIndexChanged
        StartedCustomEdit()
    End Sub

    Private Sub RadioButtonAttachedEnd_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonAttachedEnd.CheckedChanged
        StartedCustomEdit()
    End Sub

    Private Sub RadioButtonFreeEnd_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonFreeEnd.CheckedChanged
        StartedCustomEdit()
    End Sub

    Private Sub CheckBox180degreeLimit_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox180degreeLimit.CheckedChanged
        StartedCustomEdit()
    End Sub

    Private Sub CheckBoxSameSideLimit_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxSameSideLimit.CheckedChanged
        StartedCustomEdit()
    End Sub

    Private Sub ComboBoxOffsetFrom_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxOffsetFrom.SelectedIndexChanged
        StartedCustomEdit()
    End Sub

    Private Sub ComboBoxUnits_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxUnits.SelectedIndexChanged
        StartedCustomEdit()
    End Sub

    ''' <summary>
    ''' TextChanged fires on every keystroke, so typing "2.75" calls StartedCustomEdit four times.
    ''' </summary>
    Private Sub TextBoxOffsetX_TextChanged(sender As Object, e As EventArgs) Handles TextBoxOffsetX.TextChanged
        StartedCustomEdit()
    End Sub

    Private Sub TextBoxOffsetY_TextChanged(sender As Object, e As EventArgs) Handles TextBoxOffsetY.TextChanged
        StartedCustomEdit()
    End Sub

    Private Sub CheckBoxScale_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxScale.CheckedChanged
        StartedCustomEdit()
    End Sub

    Private Sub ComboBoxOffsetXOperation_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxOffsetXOperation.SelectedIndexChanged
        StartedCustomEdit()
    End Sub

    Private Sub TextBoxOffsetXParameter_TextChanged(sender As Object, e As EventArgs) Handles TextBoxOffsetXParameter.TextChanged
        StartedCustomEdit()
    End Sub

    Private Sub TextBoxFactorX_TextChanged(sender As Object, e As EventArgs) Handles TextBoxFactorX.TextChanged
        StartedCustomEdit()
    End Sub

    Private Sub ComboBoxOffsetYOperation_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxOffsetYOperation.SelectedIndexChanged
        StartedCustomEdit()
    End Sub

    Private Sub TextBoxOffsetYParameter_TextChanged(sender As Object, e As EventArgs) Handles TextBoxOffsetYParameter.TextChanged
        StartedCustomEdit()
    End Sub

    Private Sub TextBoxFactorY_TextChanged(sender As Object, e As EventArgs) Handles TextBoxFactorY.TextChanged
        StartedCustomEdit()
    End Sub

    Private Sub CheckBoxParametersAreDistanceType_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxParametersAreDistanceType.CheckedChanged
        StartedCustomEdit()
    End Sub

    Private Sub TextBoxParam1_TextChanged(sender As Object, e As EventArgs) Handles TextBoxParam1.TextChanged
        StartedCustomEdit()
    End Sub

    Private Sub ComboBoxCompareOperator1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxCompareOperator1.SelectedIndexChanged
        StartedCustomEdit()
    End Sub

    Private Sub TextBoxValueToCheck1_TextChanged(sender As Object, e As EventArgs) Handles TextBoxValueToCheck1.TextChanged
        StartedCustomEdit()
    End Sub

    Private Sub TextBoxParam2_TextChanged(sender As Object, e As EventArgs) Handles TextBoxParam2.TextChanged
        StartedCustomEdit()
    End Sub

    Private Sub ComboBoxCompareOperator2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxCompareOperator2.SelectedIndexChanged
        StartedCustomEdit()
    End Sub

    Private Sub TextBoxValueToCheck2_TextChanged(sender As Object, e As EventArgs) Handles TextBoxValueToCheck2.TextChanged
        StartedCustomEdit()
    End Sub

    Private Sub TextBoxParam3_TextChanged(sender As Object, e As EventArgs) Handles TextBoxParam3.TextChanged
        StartedCustomEdit()
    End Sub

    Private Sub ComboBoxCompareOperator3_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxCompareOperator3.SelectedIndexChanged
        StartedCustomEdit()
    End Sub

    Private Sub TextBoxValueToCheck3_TextChanged(sender As Object, e As EventArgs) Handles TextBoxValueToCheck3.TextChanged
        StartedCustomEdit()
    End Sub

    Private Sub TextBoxParam4_TextChanged(sender As Object, e As EventArgs) Handles TextBoxParam4.TextChanged
        StartedCustomEdit()
    End Sub

    Private Sub ComboBoxCompareOperator4_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxCompareOperator4.SelectedIndexChanged
        StartedCustomEdit()
    End Sub

    Private Sub TextBoxValueToCheck4_TextChanged(sender As Object, e As EventArgs) Handles TextBoxValueToCheck4.TextChanged
        StartedCustomEdit()
    End Sub

    Private Sub TextBoxBaseScale_TextChanged(sender As Object, e As EventArgs) Handles TextBoxBaseScale.TextChanged
        StartedCustomEdit()
    End Sub


    ''' <summary>
    ''' CheckedChanged fires both when this radio button becomes checked and when it becomes
    ''' unchecked. Include-links is enabled only while all-elements is selected, and it is
    ''' force-unchecked whenever it is disabled.
    ''' </summary>
    Private Sub RadioButtonAllElements_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonAllElements.CheckedChanged
        If DoneInitializing Then
            CheckBoxIncludeLinks.Enabled = RadioButtonAllElements.Checked
            If Not CheckBoxIncludeLinks.Enabled Then CheckBoxIncludeLinks.Checked = False
        End If
    End Sub

    Private Sub WatchVideoButton_Click(sender As Object, e As EventArgs) Handles WatchVideoButton.Click
        Try
            Dim URL As String = ""
            ' The domain name is upper-cased before comparing, so the match ignores case. One test
            ' is a substring test and the other an exact match; only a domain passing either gets
            ' the short video link. Or evaluates both sides.
            If Environment.UserDomainName.ToUpper.Contains("GARNETRA") Or Environment.UserDomainName.ToUpper = "TT" Then
                URL = "https://videos.example/element-tagger-short"
            Else
                URL = "https://videos.example/element-tagger"
            End If
            ' Any exception from opening the link is caught and reported in an application-modal
            ' message box rather than propagating out of the click.
            FileRoutines.OpenPathOrWebLink(URL)
        Catch ex As Exception
            MsgBox("Unable to open video.  Please go to www.addin-tools.example and click on the video link.", vbApplicationModal, "Web error")
        End Try
    End Sub


    ''' <summary>
    ''' One saved tag preset. Offsets, factors, scale and compare values are kept as the text the
    ''' user entered, not as numbers. TypeID holds the Revit id of the tag type.
    ''' </summary>
    Public Structure TagCreationProperty
        'Family and Category info
        Dim PresetName As String
        Dim TagPresetDescription As String
        Dim Category As String
        Dim FamilyType As String  'EXAMPLE:  "M_Door Tag"
        Dim Orientation As String
        Dim HasLeader As Boolean
        Dim LeaderType As String
        'Instance properties
        Dim OffsetFrom As String 'head, tail
        Dim OffsetUnits As String  'decimal feet, decimal inches, etc
        Dim OffsetX As String  '-1.5, 2', 1.5, [width]
        Dim OffsetXOperand As String
        Dim OffsetXParameter As String
        Dim XFactor As String
        Dim OffsetY As String  '-0.3', 0.3', 2.75mm, etc
        Dim OffsetYOperand As String
        Dim OffsetYParameter As String
        Dim Yfactor As String
        Dim RelativeToRotation As Boolean
        Dim OnlyTagIf As Boolean
        Dim Param1 As String
        Dim Param1Operator As String  ' >, <=, =, etc
        Dim CompareValue1 As String
        Dim Param2 As String
        Dim Param2Operator As String
        Dim CompareValue2 As String
        Dim Param3 As String
        Dim Param3Operator As String
        Dim CompareValue3 As String
        Dim Param4 As String
        Dim Param4Operator As String
        Dim CompareValue4 As String
        Dim Rotation180DegreeLimit As Boolean
        Dim RotationSameSideLimit As Boolean
        Dim ParametersAreDistanceType As Boolean
        Dim UseScaleFactor As Boolean
        Dim BaseScaleFactor As String
        Dim UseORforParams As Boolean
        'Revit info
        Dim TypeID As ElementId
        ''' <summary>
        ''' Two presets count as equal when PresetName and TagPresetDescription match; every other
        ''' field is ignored. List methods such as Contains, IndexOf and Remove therefore find a
        ''' preset by name and description alone. An object of another type fails the cast, which is
        ''' caught and returns False. VB string "=" treats Nothing and "" as equal.
        ''' </summary>
        Public Overrides Function Equals(obj As Object) As Boolean
            Try
                Dim NameCheck As String = CType(obj, TagCreationProperty).PresetName
                Dim DescriptionCheck As String = CType(obj, TagCreationProperty).TagPresetDescription
                If NameCheck = Me.PresetName And DescriptionCheck = Me.TagPresetDescription Then
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                Return False
            End Try
        End Function
    End Structure

    ''' <summary>
    ''' Geometry and source data gathered for one element being tagged. Because this is a structure,
    ''' reading it out of a list gives a copy, so setting a property on that copy leaves the stored
    ''' item unchanged. Radius, Length, RadiusX and RadiusY are held as strings.
    ''' </summary>
    Public Structure LocationInformation
        Public Property LocationType As String 'line, arc, solid location, free point, plan view, 3dview
        Public Property StartPoint As XYZ
        Public Property Normal As XYZ
        Public Property EndPoint As XYZ
        Public Property Rotation As Double
        Public Property CenterPoint As XYZ
        Public Property StartTangent As XYZ
        Public Property EndTangent As XYZ
        ''' <summary>
        ''' The list properties hold references, so a copied structure still shares the same list
        ''' instances with the original.
        ''' </summary>
        Public Property CurvePointsList As IList(Of XYZ)
        Public Property SourceReference As Reference
        Public Property SourceVectorDirection As XYZ
        Public Property SourceHostElement As Element
        Public Property NormalAtUV As XYZ
        Public Property CurrentLevel As Level
        Public Property Radius As String  'For arcs
        Public Property Length As String  'For arcs
        Public Property RadiusX As String  'For arcs
        Public Property RadiusY As String  'For arcs
        'Tagged ELement info
        Public Property SourceElementID As ElementId
        Public Property SourceElementGUID As String
        Public Property SourceElementDocumentName As String
        Public Property StartConnectedElementGUIDs As List(Of String)  'For a duct or conduit -- pipe too?
        Public Property EndConnectedElementGUIDs As List(Of String) 'For a duct or conduit -- pipe too?
    End Structure

    ''' <summary>
    ''' Groups an element with a view, plus a RevitLinkInstance and a Transform. Its fields are
    ''' public, as Dim fields in a structure are.
    ''' </summary>
    Public Structure ElementViewPair
        Dim Elem As Element
        Dim View As View
        Dim LinkInstance As RevitLinkInstance
        Dim MyDocTransform As Transform
    End Structure

End Class
