Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Plays the user of a tool's windows: each step acts on the window shown last (one step a timer tick, the window
''' of a step still running is left alone), message boxes and modeless messages are printed "[Title] text" and
''' closed, and when the steps are done the windows left are closed. Gives the host's output.
''' </summary>
Public Module FormDriver
    Private Function IsMessage(F As Form) As Boolean
        Return F.GetType().Name = "MessageBoxForm" OrElse F.GetType().Name = "ModelessMessage"
    End Function

    ''' <summary>Clicks the buttons (hidden ones too) and ticks the check or radio boxes of these names, in turn.</summary>
    Public Sub Click(Window As Form, ParamArray Names() As String)
        For Each Name In Names
            Dim C As Object = Window.Controls.Find(Name, True).First()
            If TypeOf C Is Button Then GetType(Button).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(C, {EventArgs.Empty}) Else C.Checked = True
        Next
    End Sub

    Public Function Drive(Model As String, Button As String, ParamArray Steps() As Action(Of Form)) As String
        Dim Queue As New Queue(Of Action(Of Form))(Steps), Busy As New List(Of Form)
        Dim Driver As New Timer With {.Interval = 250}
        AddHandler Driver.Tick,
            Sub()
                For Each Box In Application.OpenForms.Cast(Of Form)().Where(AddressOf IsMessage).ToList()
                    Dim Text = Box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)?.GetValue(Box)
                    Console.WriteLine("[" & Box.Text & "] " & If(Text, String.Join(" ", Box.Controls.OfType(Of Label)().Select(Function(L) L.Text))))
                    Box.Close()
                Next
                Dim Top = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(F) F.Visible AndAlso Not IsMessage(F))
                If Top Is Nothing OrElse Busy.Contains(Top) Then Return
                Busy.Add(Top)
                ' Run after the tick: no tick comes while one runs, and a step may open a dialog for the next one.
                Top.BeginInvoke(Sub()
                                    Try
                                        If Queue.Count > 0 Then Queue.Dequeue()(Top) Else Top.Close()
                                    Catch Ex As Exception
                                        Console.WriteLine("Step failed: " & Ex.ToString())
                                    End Try
                                    Busy.Remove(Top)
                                End Sub)
            End Sub
        Dim Output As New StringWriter(), Previous = Console.Out
        Console.SetOut(Output)
        Try
            RevitHost.Program.AutoClose = False
            Driver.Start()
            RevitHost.Program.Run(Model, Button)
        Finally
            Driver.Stop()
            Console.SetOut(Previous)
        End Try
        Return Output.ToString()
    End Function

    ''' <summary>Copies the test models named (the first is the one opened, the others its links) to a new folder.</summary>
    Public Function CopyModels(ParamArray Names() As String) As String
        Dim Source = Path.Combine(Path.GetDirectoryName(GetType(FormDriver).Assembly.Location), "../AddIns/tests/Models")
        Dim Folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(Folder)
        For Each Name In Names
            File.Copy(Path.Combine(Source, Name), Path.Combine(Folder, Name))
        Next
        Return Path.Combine(Folder, Names(0))
    End Function
End Module

''' <summary>Space and Zone Tools (an external tool) on an MEP model that links an architectural model with rooms.</summary>
Public Class SpaceAndZoneTests
    Private Shared Function Run(ParamArray Steps() As Action(Of Form)) As String
        Dim Model = CopyModels("Spaces.xml", "SpacesArch.xml")
        Return Drive(Model, "Space and Zone Tools", Steps) & File.ReadAllText(Model)
    End Function

    <Fact>
    Public Sub SpacesPerLevelFillEachRoomRegionWithoutASpace()
        Dim Output = Run(Sub(F) Click(F, "SpacesAutoCreateRadioButton", "CreateSpacesButton"))
        Assert.Contains("[Space and Zone Tools] Done creating spaces.", Output)
        Assert.Equal(3, Output.Split({"added "}, StringSplitOptions.None).Count(Function(S) S.Contains("Mechanical.Space 'Space'")))
    End Sub

    <Fact>
    Public Sub SpacesFromTheLinkedRoomsTakeTheirNumbersAndNames()
        Dim Output = Run(Sub(F) Click(F, "CopyArchitectRoomsRadio", "CreateSpacesButton"), Sub(D) Click(D, "RoomRadioButton", "SelectDocButton"))
        Assert.Contains("[Raytrace Move] Done Copying elements.", Output)
        Assert.Contains("class=""Mechanical.Space"" category=""OST_MEPSpaces"" name=""Lab"" level=""11"" number=""201""", Output)
    End Sub

    <Fact>
    Public Sub ZonePerSpacePurgesTheZonesThenAsksForTheModel()
        Dim Output = Run(Sub(F) Click(F, "PurgeZonesCheckBox", "CreateZonePerSpaceButton"), Sub(D) Click(D, "CancelButton"))
        Assert.Contains("deleted 70 Mechanical.Zone 'Default'", Output)
        Assert.Contains("deleted 71 Mechanical.Zone 'Zone 1'", Output)
    End Sub

    <Fact>
    Public Sub DeleteDefaultZoneKeepsTheOthers()
        Dim Output = Run(Sub(F) Click(F, "DeleteDefaultZoneButton"))
        Assert.Contains("deleted 70 Mechanical.Zone 'Default'", Output)
        Assert.DoesNotContain("deleted 71", Output)
    End Sub

    <Fact>
    Public Sub ZoneNamesTakeTheirFirstSpaceNumber()
        Dim Output = Run(Sub(F) Click(F, "UpdateZoneNamesButton"))
        Assert.Contains("<param name=""Name"" storage=""String"">1</param>", Output)
    End Sub

    <Fact>
    Public Sub EnergyLevelIdsThenSpaceNumbers()
        Dim Output = Run(Sub(F) Click(F, "GenerateLevelsCheckBox", "GenerateLevelIDsButton", "SetSpaceNumbers"))
        Assert.Matches("<param name=""Energy Level ID"" storage=""String"" guid=""[^""]+"">L01</param>", Output)
        Assert.Contains("number=""L01A03""", Output)
    End Sub

    <Fact>
    Public Sub SpacesPerLevelFromAViewWithoutPhaseKeepTheSpaces()
        Dim Model = CopyModels("Spaces.xml", "SpacesArch.xml")
        File.WriteAllText(Model, File.ReadAllText(Model).Replace("activeView=""20""", "activeView=""21""").Replace("</model>", "<element id=""21"" class=""ViewSheet"" category=""OST_Sheets"" name=""Cover"" /></model>"))
        Dim Output = Drive(Model, "Space and Zone Tools", Sub(F) Click(F, "PurgeSpacesCheckBox", "SpacesAutoCreateRadioButton", "CreateSpacesButton"))
        Assert.Contains("[Space and Zone Tools] The active view has no phase.", Output)
        Assert.DoesNotContain("deleted 80", Output)
    End Sub

    <Fact>
    Public Sub SpacesFromTheLinkedSpacesTakeTheUpperLevelOfThisModel()
        Dim Model = CopyModels("Spaces.xml", "SpacesArch.xml")
        ' The linked model's upper level has an id of its own.
        File.WriteAllText(Path.Combine(Path.GetDirectoryName(Model), "SpacesArch.xml"), "<model title=""SpacesArch""><element id=""10"" class=""Level"" category=""OST_Levels"" name=""Level 1"" elevation=""0"" /><element id=""15"" class=""Level"" category=""OST_Levels"" name=""Level 2"" elevation=""12"" />" &
                          "<element id=""40"" class=""Mechanical.Space"" category=""OST_MEPSpaces"" name=""Office 101"" level=""10"" number=""101"" upperLimit=""15""><point xyz=""30,10,0"" /></element></model>")
        Dim Output = Drive(Model, "Space and Zone Tools", Sub(F) Click(F, "CopyArchitectRoomsRadio", "CreateSpacesButton"), Sub(D) Click(D, "SpaceRadioButton", "SelectDocButton")) & File.ReadAllText(Model)
        Assert.Matches("name=""Office"" level=""10"" number=""101""[^>]* upperLimit=""11""", Output)
    End Sub
End Class
