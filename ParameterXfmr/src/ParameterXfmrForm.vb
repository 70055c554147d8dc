Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

''' <summary>
''' The Parameter Transformer: selects the elements of the checked categories whose parameter passes the filter
''' (parameter, comparison, value; of the type, the instance or either), and keeps these choices as presets
''' "[ParameterTransformerPreset:name]=" in RFSettings.ini, the fields of ManagePresets.PTPresetTemplate.
''' QuickClashOptions uses its linked-model functions.
''' </summary>
Public Class ParameterXfmrForm
    Inherits Form

    Private MyApp As UIApplication
    Private MyDoc As Document
    Private INIPath As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\RFTools Files\RFSettings.ini"

    Public PresetComboBox As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 250}
    Public WithEvents ManagePresetsButton As New Button With {.Text = "Manage Presets", .AutoSize = True}
    Public CategoriesCheckedListBox As New CheckedListBox With {.Width = 250, .Height = 250, .CheckOnClick = True}
    Public FilterParameterTextBox As New TextBox With {.Width = 250}
    Public FilterByCompareTypeComboBox As New ComboBox With {.Width = 250, .DropDownStyle = ComboBoxStyle.DropDownList}
    Public FilterByValueTextBox As New TextBox With {.Width = 250}
    Public FilterByTypeRadioButton As New RadioButton With {.Text = "Type Only", .AutoSize = True}
    Public FilterByInstanceRadioButton As New RadioButton With {.Text = "Instance Only", .AutoSize = True}
    Public FilterByEitherRadioButton As New RadioButton With {.Text = "Either", .AutoSize = True, .Checked = True}
    Public WithEvents FilterButton As New Button With {.Text = "Filter and Select", .AutoSize = True}
    Public ResultLabel As New Label With {.AutoSize = True}
    Public PresetNameTextBox As New TextBox With {.Width = 250}
    Public IncludeParameterFilterCheckBox As New CheckBox With {.Text = "Include Parameter Filter", .AutoSize = True, .Checked = True}
    Public RunFilterCheckBox As New CheckBox With {.Text = "Run Parameter Filter", .AutoSize = True}
    Public WithEvents SavePresetButton As New Button With {.Text = "Save Preset", .AutoSize = True}

    Public Sub New(ByVal uiapp As UIApplication, ByVal messageString As String)
        MyApp = uiapp
        MyDoc = uiapp.ActiveUIDocument.Document
        Text = "Parameter Transformer"
        AutoSize = True
        FilterByCompareTypeComboBox.Items.AddRange(New Object() {"equals", "does not equal", "is greater than", "is greater than or equal to", "is less than", "is less than or equal to", "contains", "does not contain", "begins with", "does not begin with", "ends with", "does not end with"})
        FilterByCompareTypeComboBox.SelectedIndex = 0
        Dim Panel As New FlowLayoutPanel With {.FlowDirection = FlowDirection.TopDown, .AutoSize = True, .WrapContents = False}
        Panel.Controls.AddRange(New Control() {New Label With {.Text = "Preset:"}, PresetComboBox, ManagePresetsButton, New Label With {.Text = "Categories:"}, CategoriesCheckedListBox,
            New Label With {.Text = "Parameter:"}, FilterParameterTextBox, FilterByCompareTypeComboBox, New Label With {.Text = "Value:"}, FilterByValueTextBox,
            FilterByTypeRadioButton, FilterByInstanceRadioButton, FilterByEitherRadioButton, FilterButton, ResultLabel,
            New Label With {.Text = "Preset Name:"}, PresetNameTextBox, IncludeParameterFilterCheckBox, RunFilterCheckBox, SavePresetButton})
        Controls.Add(Panel)
        For Each CategoryName In New FilteredElementCollector(MyDoc).WhereElementIsNotElementType.ToElements.Where(Function(E) E.Category IsNot Nothing).Select(Function(E) E.Category.Name).Distinct.OrderBy(Function(N) N)
            CategoriesCheckedListBox.Items.Add(CategoryName)
        Next
        RefreshPresets()
        AddHandler PresetComboBox.SelectedIndexChanged, AddressOf PresetComboBox_SelectedIndexChanged
    End Sub

    Public Sub New(ByVal revit As ExternalCommandData)
        Me.New(revit.Application, "")
    End Sub

    Private Sub RefreshPresets()
        PresetComboBox.Items.Clear()
        Using MyManagePresets As New ManagePresets
            PresetComboBox.Items.AddRange(MyManagePresets.GetListOfPTPresetsFromFile(INIPath).ToArray)
        End Using
    End Sub

    ''' <summary>Checks the preset's categories, fills in its filter when it has one, and runs it when the preset says so.</summary>
    Private Sub PresetComboBox_SelectedIndexChanged(sender As Object, e As EventArgs)
        Dim Fields() As String = FileRoutines.ReadValueFromIni("ParameterTransformerPreset:" & PresetComboBox.Text, INIPath).Split(ControlChars.Tab)
        If Fields.Length < 8 Then Exit Sub
        Dim Categories() As String = Fields(1).Split(";"c)
        For i = 0 To CategoriesCheckedListBox.Items.Count - 1
            CategoriesCheckedListBox.SetItemChecked(i, Categories.Contains(CategoriesCheckedListBox.Items(i).ToString))
        Next
        If Fields(2) = "True" Then
            FilterParameterTextBox.Text = Fields(4)
            FilterByCompareTypeComboBox.Text = Fields(5)
            FilterByValueTextBox.Text = Fields(6)
            FilterByTypeRadioButton.Checked = Fields(7) = "Type"
            FilterByInstanceRadioButton.Checked = Fields(7) = "Instance"
            FilterByEitherRadioButton.Checked = Fields(7) <> "Type" And Fields(7) <> "Instance"
            If Fields(3) = "True" Then FilterButton.PerformClick()
        End If
    End Sub

    Private Function Scope() As String
        Return If(FilterByTypeRadioButton.Checked, "Type", If(FilterByInstanceRadioButton.Checked, "Instance", "Either"))
    End Function

    ''' <summary>Selects the elements of the checked categories that pass the filter (all of them when no parameter is named).</summary>
    Private Sub FilterButton_Click(sender As Object, e As EventArgs) Handles FilterButton.Click
        Dim Tools As New GeneralTools
        Dim Found As New List(Of ElementId)
        For Each Elem As Element In New FilteredElementCollector(MyDoc).WhereElementIsNotElementType.ToElements
            If Elem.Category Is Nothing OrElse Not CategoriesCheckedListBox.CheckedItems.Contains(Elem.Category.Name) Then Continue For
            If FilterParameterTextBox.Text = "" OrElse Compare(Tools.GetParameterOrPropertyValue(Elem, FilterParameterTextBox.Text, MyDoc, Scope(), MyDoc), FilterByCompareTypeComboBox.Text, FilterByValueTextBox.Text) Then
                Found.Add(Elem.Id)
            End If
        Next
        MyApp.ActiveUIDocument.Selection.SetElementIds(Found)
        ResultLabel.Text = Found.Count & " Elements Selected"
    End Sub

    Public Shared Function Compare(ByVal Value As String, ByVal Comparator As String, ByVal Target As String) As Boolean
        Dim A, B As Double
        Dim Order As Integer = If(Double.TryParse(Value, A) And Double.TryParse(Target, B), A.CompareTo(B), String.Compare(Value, Target, True))
        Value = Value.ToLower
        Target = Target.ToLower
        Select Case Comparator
            Case "equals" : Return Order = 0
            Case "does not equal" : Return Order <> 0
            Case "is greater than" : Return Order > 0
            Case "is greater than or equal to" : Return Order >= 0
            Case "is less than" : Return Order < 0
            Case "is less than or equal to" : Return Order <= 0
            Case "contains" : Return Value.Contains(Target)
            Case "does not contain" : Return Not Value.Contains(Target)
            Case "begins with" : Return Value.StartsWith(Target)
            Case "does not begin with" : Return Not Value.StartsWith(Target)
            Case "ends with" : Return Value.EndsWith(Target)
            Case "does not end with" : Return Not Value.EndsWith(Target)
        End Select
        Return False
    End Function

    ''' <summary>Writes the checked categories and the filter as a preset, in the field order ManagePresets reads.</summary>
    Private Sub SavePresetButton_Click(sender As Object, e As EventArgs) Handles SavePresetButton.Click
        If PresetNameTextBox.Text = "" Or CategoriesCheckedListBox.CheckedItems.Count = 0 Then
            MsgBox("Enter a preset name and check one or more categories.", MsgBoxStyle.ApplicationModal, "Missing Preset Settings")
            Exit Sub
        End If
        FileIO.FileSystem.CreateDirectory(IO.Path.GetDirectoryName(INIPath))
        FileRoutines.WriteorCreateValueAndIni(INIPath, "ParameterTransformerPreset:" & PresetNameTextBox.Text, String.Join(vbTab, PresetNameTextBox.Text,
            String.Join(";", CategoriesCheckedListBox.CheckedItems.Cast(Of String)), IncludeParameterFilterCheckBox.Checked.ToString, RunFilterCheckBox.Checked.ToString,
            FilterParameterTextBox.Text, FilterByCompareTypeComboBox.Text, FilterByValueTextBox.Text, Scope()) & New String(ControlChars.Tab, 7))
        RefreshPresets()
    End Sub

    Private Sub ManagePresetsButton_Click(sender As Object, e As EventArgs) Handles ManagePresetsButton.Click
        Using MyManagePresets As New ManagePresets
            MyManagePresets.ShowDialog()
        End Using
        RefreshPresets()
    End Sub

    ''' <summary>The loaded documents of the model's Revit links, each once.</summary>
    Public Function GetLinkedDocuments(ByVal HostDoc As Document) As DocumentSet
        Dim Docs As New DocumentSet
        For Each Link As RevitLinkInstance In New FilteredElementCollector(HostDoc).OfClass(GetType(RevitLinkInstance)).ToElements
            Dim LinkDoc As Document = Link.GetLinkDocument()
            If LinkDoc IsNot Nothing AndAlso Not Docs.Contains(LinkDoc) Then Docs.Insert(LinkDoc)
        Next
        Return Docs
    End Function

    ''' <summary>The placement of the linked model LinkDoc in HostDoc (identity when no link of it is found).</summary>
    Public Function GetLinkTransformFromExternalForm(ByVal LinkDoc As Document, ByVal HostDoc As Document) As Transform
        For Each Link As RevitLinkInstance In New FilteredElementCollector(HostDoc).OfClass(GetType(RevitLinkInstance)).ToElements
            Dim Linked As Document = Link.GetLinkDocument()
            If Linked IsNot Nothing AndAlso Linked.PathName = LinkDoc.PathName Then Return Link.GetTotalTransform()
        Next
        Return Transform.Identity
    End Function
End Class
