Imports System.IO
Imports System.Windows.Forms
Imports System.Xml.Linq
Imports Revit.GARRILOR
Imports Xunit

Public Class ParameterXfmrTests
    Friend Shared ReadOnly OutDir As String = Path.GetDirectoryName(GetType(ParameterXfmrTests).Assembly.Location)
    Friend Shared ReadOnly ClashModel As String = Path.Combine(OutDir, "../ParameterXfmr/tests/Models/Clash.xml")
    Friend Shared ReadOnly Tabs As String = New String(ControlChars.Tab, 7)

    Shared Function Ini(Optional Home As String = Nothing) As String
        Dim Folder = Path.Combine(If(Home, Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)), "RFTools Files")
        Directory.CreateDirectory(Folder)
        Return Path.Combine(Folder, "RFSettings.ini")
    End Function

    ''' <summary>As the user: acts on the first open form of type T, then closes it; other dialogs (but Keep) are noted in Seen and closed.</summary>
    Shared Function Answer(Of T As Form)(Act As Action(Of T), Seen As List(Of String), Optional Keep As Form = Nothing) As Timer
        Dim Clock As New Timer With {.Interval = 10}
        AddHandler Clock.Tick, Sub()
                                   For Each F As Form In Application.OpenForms.Cast(Of Form).ToList()
                                       If TypeOf F Is T AndAlso Act IsNot Nothing Then
                                           Dim Todo = Act : Act = Nothing : Todo(CType(F, T)) : F.Close()
                                       ElseIf F IsNot Keep AndAlso Not TypeOf F Is T Then
                                           Seen.Add(F.Text) : F.Close()
                                       End If
                                   Next
                               End Sub
        Clock.Start()
        Return Clock
    End Function

    <Fact>
    Public Sub ParameterTransformerPresetSelectsTheElementsItsFilterPasses()
        FileRoutines.WriteorCreateValueAndIni(Ini(), "ParameterTransformerPreset:East", String.Join(vbTab, "East", "Electrical Fixtures", "True", "True", "Comments", "contains", "EAST", "Instance") & Tabs)
        Dim Model = Copy()
        Using Answer(Of ParameterXfmrForm)(Sub(F) F.PresetComboBox.SelectedItem = "East", New List(Of String))
            RunHost(Model, "Parameter Transformer")
        End Using
        Assert.Equal({"52"}, XElement.Load(Model).Elements("element").Where(Function(E) E.@selected = "true").Select(Function(E) E.@id))
    End Sub

    <Fact>
    Public Sub ManagePresetsLoadsSavesUnderANewNameAndDeletes()
        FileRoutines.WriteorCreateValueAndIni(Ini(), "ParameterTransformerPreset:Old", String.Join(vbTab, "Old", "Walls;Doors", "True", "False", "Mark", "equals", "A", "Type") & Tabs)
        Dim Seen As New List(Of String)
        Using Form As New ManagePresets
            Form.Show()
            Dim Find = Function(Name As String) Form.Controls.Find(Name, True)(0)
            Dim Presets = CType(Find("PresetsListBox"), ListBox)
            Presets.SelectedItem = "Old"
            Assert.Equal({"Walls", "Doors"}, CType(Find("CategoriesListBox"), ListBox).Items.Cast(Of String))
            Assert.True(CType(Find("FilterByTypeRadioButton"), RadioButton).Checked)
            Find("TemplateNameTextBox").Text = "New"
            Using Answer(Of ManagePresets)(Nothing, Seen, Form)
                CType(Find("SaveButton"), Button).PerformClick()
                Presets.SelectedItem = "Old"
                CType(Find("DeleteButton"), Button).PerformClick()
            End Using
            Assert.Contains("New", Presets.Items.Cast(Of String))
            Assert.DoesNotContain("Old", Presets.Items.Cast(Of String))
        End Using
        Assert.Contains("Template Saved", Seen)
        Assert.Contains("Finished Delete", Seen)
        Assert.Contains("[ParameterTransformerPreset:New]=New" & vbTab & "Walls;Doors" & vbTab & "True" & vbTab & "False" & vbTab & "Mark", File.ReadAllText(Ini()))
    End Sub

End Class
