Imports System.Reflection
Imports Xunit

Public Class LicenceTests
    Private Shared Sub SetLicenceStatus(status As Integer)
        GetType(Revit.GARRILOR.Mac2).GetField("status", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, status)
    End Sub

    <Fact>
    Public Sub BadVersionShowsTheLicenceFormAndStopsBeforeTheTool()
        SetLicenceStatus(3)
        Try
            Dim output = RunHost(Copy(), "Show Selection")
            Assert.Contains("[License Information]", output)
            Assert.DoesNotContain("Showing elements", output)
        Finally
            SetLicenceStatus(2)
        End Try
    End Sub

    <Fact>
    Public Sub NetworkSettingPointsTheLibraryBesideTheNetworkSettingsFile()
        Dim ini = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\RFTools Files\RFSettings.ini"
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(ini.Replace("\", "/")))
        Dim before = Revit.GARRILOR.FileRoutines.ReadValueFromIni("UseNetworkSettings", ini)
        Try
            Revit.GARRILOR.FileRoutines.WriteorCreateValueAndIni(ini, "NetworkSettingsFilePath", "\\server\RF\RFSettings.ini")
            Revit.GARRILOR.FileRoutines.WriteorCreateValueAndIni(ini, "UseNetworkSettings", "True")
            Assert.Equal("\\server\RF\2027AddIns.dll", New Revit.GARRILOR.CommonRoutines().GetNetworkPathForDll("2027AddIns.dll"))
            Revit.GARRILOR.FileRoutines.WriteorCreateValueAndIni(ini, "UseNetworkSettings", "False")
            Assert.EndsWith("2027AddIns.dll", New Revit.GARRILOR.CommonRoutines().GetNetworkPathForDll("2027AddIns.dll"))
            Assert.DoesNotContain("server", New Revit.GARRILOR.CommonRoutines().GetNetworkPathForDll("2027AddIns.dll"))
        Finally
            Revit.GARRILOR.FileRoutines.WriteorCreateValueAndIni(ini, "UseNetworkSettings", before)
        End Try
    End Sub
End Class
