Imports System.IO
Imports System.Reflection
Imports System.Resources
Imports Revit.GARRILOR
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class InstallerTests
    ''' <summary>The files RunInstaller writes, read back from the built installer's resources (My.Resources).</summary>
    <Fact>
    Public Sub InstallerCarriesTheFourAddInAssembliesAndItsFiles()
        Dim Installer = Assembly.LoadFrom(Path.Combine(Path.GetDirectoryName(GetType(InstallerTests).Assembly.Location), "LorvoVex.exe"))
        Dim Resources As New ResourceManager("LorvoVex.Resources", Installer)
        For Each Name In {"2027AddIns", "2027Bridge", "2027ParameterXfmr", "2027Ribbon"}
            Assert.Equal(Name, Assembly.Load(CType(Resources.GetObject("_" & Name), Byte())).GetName().Name)
        Next
        Assert.Contains("Revit.GARRILOR.GARRILORRibbon", Text.Encoding.UTF8.GetString(CType(Resources.GetObject("WelvoRia"), Byte())))
        Assert.Contains("<html>", Resources.GetString("WelvoRiaHelp"))
        Assert.NotEmpty(Resources.GetString("appstore_combined_min"))
        For Each Name In {"LorvoVexUserGuide", "RFTico"}
            Assert.NotEmpty(CType(Resources.GetObject(Name), Byte()))
        Next
        For Each Name In {"mqdefault", "mqdefault_1_", "mqdefault_2_", "mqdefault_3_", "resized_5a683c65_cade_40b7_b128_a94a48d22d7d_", "ZenvaRexLogo_2561"}
            Assert.IsType(Of Drawing.Bitmap)(Resources.GetObject(Name))
        Next
    End Sub

    <Fact>
    Public Sub FileInUseSeesALockedFile()
        Dim File = Path.GetTempFileName()
        Using Lock As New FileStream(File, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
            Assert.True(FileInUse(File))
        End Using
        Assert.False(FileInUse(File))
        Assert.False(FileInUse(File & ".missing"))
    End Sub

    <Fact>
    Public Sub GetUNCPathReplacesAMappedDrive()
        Dim Key = "HKEY_CURRENT_USER\Network\Q"
        Microsoft.Win32.Registry.SetValue(Key, "RemotePath", "\\server\share")
        Try
            Assert.Equal("\\server\share\Jobs\A", GetUNCPath("Q:\Jobs\A"))
        Finally
            Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Network\Q")
        End Try
        Assert.Equal("Q:\Jobs\A", GetUNCPath("Q:\Jobs\A"))
        Assert.Equal("", GetUNCPath(""))
    End Sub

    ''' <summary>The installer's last step: the update ini the updater reads, every library at the base version.</summary>
    <Fact>
    Public Sub CreateNewUpdateIniWritesTheSixBaseVersions()
        Dim Ini = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Autodesk\Revit\Addins\2027\LorvoVex2027.bundle\Contents\Updates\Updates2027.ini"
        CreateNewUpdateIni()
        For Each Key In {"2027ParameterXfmr", "2027AddIns", "2027Bridge", "2027Ribbon", "CodeAnalysis_CSharp", "CodeAnalysis"}
            Assert.Equal("1.0.0.00", GetValueFromUpdateIni(Key, Ini))
        Next
    End Sub

    ''' <summary>The installer copied alone into an empty folder: a process of its own (Mono's C# shell, based elsewhere)
    ''' runs its start-up, then the 2027Bridge member it uses and an image of its resources (System.Resources.Extensions).</summary>
    <Fact>
    Public Sub InstallerStartsFromAFolderThatHoldsItAlone()
        Dim Script = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName(), "Start.cs")
        Dim Installer = Path.Combine(Path.GetDirectoryName(Script), "Alone", "LorvoVex.exe")
        Directory.CreateDirectory(Path.GetDirectoryName(Installer))
        File.Copy(Path.Combine(Path.GetDirectoryName(GetType(InstallerTests).Assembly.Location), "LorvoVex.exe"), Installer)
        File.WriteAllText(Script, $"var exe = System.Reflection.Assembly.LoadFrom(""{Installer}"");
exe.GetType(""LorvoVex.EmbeddedLibraries"").GetMethod(""Load"").Invoke(null, null);
print(Type.GetType(""Revit.GARRILOR.FileRoutines, 2027Bridge"").GetMethod(""FileInUse"").Invoke(null, new object[] {{ ""{Installer}"" }}));
print(exe.GetType(""LorvoVex.My.Resources.Resources"").GetProperty(""mqdefault"", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Static).GetValue(null));")
        Dim Shell = Process.Start(New ProcessStartInfo("csharp", """" & Script & """") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim Output = Shell.StandardOutput.ReadToEnd()
        Shell.WaitForExit()
        Assert.EndsWith("False" & vbLf & "System.Drawing.Bitmap" & vbLf, Output)
    End Sub
End Class
