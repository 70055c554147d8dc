Imports System.IO
Imports System.Net
Imports Revit.GARRILOR
Imports Xunit

Public Class WebFileDownloaderTests
    Private Shared Function Target() As String
        Return Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    End Function

    <Fact>
    Public Sub DownloadWithProgressRaisesSizeThenAmountsThenComplete()
        Using Server As New LocalWebServer()
            Dim Data(9999) As Byte
            Call New Random(1).NextBytes(Data)
            File.WriteAllBytes(Path.Combine(Server.Folder, "2027AddIns.dll"), Data)
            Dim Events As New List(Of String)
            Dim Downloader As New WebFileDownloader()
            AddHandler Downloader.FileDownloadSizeObtained, Sub(n) Events.Add("size " & n)
            AddHandler Downloader.AmountDownloadedChanged, Sub(n) Events.Add("amount " & n)
            AddHandler Downloader.FileDownloadComplete, Sub() Events.Add("complete")
            Dim Saved = Target()
            Assert.True(Downloader.DownloadFileWithProgress(Server.Url & "updates/2027AddIns.dll", Saved))
            Assert.Equal(Data, File.ReadAllBytes(Saved))
            Assert.Equal("size 10000", Events.First())
            Assert.Equal({"amount 10000", "complete"}, Events.Skip(Events.Count - 2))
            Assert.True(Events.Count > 4)
            Assert.Equal("9.77 KB", WebFileDownloader.FormatFileSize(10000))
        End Using
    End Sub

    <Fact>
    Public Sub MissingFileFailsAndLeavesNoFile()
        Using Server As New LocalWebServer()
            Dim Failure As Exception = Nothing
            Dim Downloader As New WebFileDownloader()
            AddHandler Downloader.FileDownloadFailed, Sub(ex) Failure = ex
            Dim Saved = Target()
            Assert.False(Downloader.DownloadFileWithProgress(Server.Url & "updates/Missing.dll", Saved))
            Assert.Contains("404", Failure.Message)
            Assert.False(File.Exists(Saved))
        End Using
    End Sub

    <Fact>
    Public Sub StopDownloadCancelsWithoutAFile()
        Using Server As New LocalWebServer()
            File.WriteAllText(Path.Combine(Server.Folder, "2027Ribbon.dll"), "ribbon")
            Dim Stopped As Boolean
            Dim Downloader As New WebFileDownloader()
            AddHandler Downloader.FileDownloadStopped, Sub() Stopped = True
            Downloader.StopDownload()
            Dim Saved = Target()
            Assert.False(Downloader.DownloadFileWithProgress(Server.Url & "updates/2027Ribbon.dll", Saved))
            Assert.True(Stopped)
            Assert.False(File.Exists(Saved))
        End Using
    End Sub

    ''' <summary>The proxy set in the updater's Proxy Settings dialog carries the next download (to a host that exists nowhere).</summary>
    <Fact>
    Public Sub ProxySettingsSendTheDownloadThroughTheProxy()
        Dim Before = WebRequest.DefaultWebProxy
        Using Server As New LocalWebServer()
            File.WriteAllText(Path.Combine(Server.Folder, "WebUpdates2027.ini"), "[2027Ribbon]=1.0.0.05" & vbCrLf)
            Try
                Dim Dialog As New DaltaZa.ProxySettings()
                Dialog.AddressTextBox.Text = Server.Url
                AddHandler Dialog.Shown, Sub() Dialog.OKButton.PerformClick()
                Dialog.ShowDialog()
                Dim Saved = Target()
                Assert.True(New WebFileDownloader().DownloadFile("http://updates.test/updates/WebUpdates2027.ini", Saved))
                Assert.Equal("GET http://updates.test/updates/WebUpdates2027.ini HTTP/1.1", Server.Requests.Single())
                Assert.Equal("1.0.0.05", GetValueFromUpdateIni("2027Ribbon", Saved))
            Finally
                WebRequest.DefaultWebProxy = Before
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub WriteValueToIniChangesOneVersionOfTheNewUpdateIni()
        CreateNewUpdateIni()
        Dim Ini = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Autodesk\Revit\Addins\2027\LorvoVex2027.bundle\Contents\Updates\Updates2027.ini"
        WriteValueToIni(Ini, "2027Bridge", "1.0.0.07")
        Assert.Equal("1.0.0.07", GetValueFromUpdateIni("2027Bridge", Ini))
        Assert.Equal("1.0.0.00", GetValueFromUpdateIni("CodeAnalysis", Ini))
        Assert.Equal(6, File.ReadAllLines(Ini).Length)
    End Sub

    ''' <summary>The updater's check of a web version against the installed one: 1.10 is newer than 1.9.</summary>
    <Fact>
    Public Sub WebVersionIsNewerNumberByNumber()
        Assert.True(DaltaZa.UpdateVersions.IsNewerVersion("1.10.0.00", "1.9.0.00"))
        Assert.False(DaltaZa.UpdateVersions.IsNewerVersion("1.9.0.00", "1.10.0.00"))
        Assert.True(DaltaZa.UpdateVersions.IsNewerVersion("1.0.0.05", "1.0.0.00"))
        Assert.False(DaltaZa.UpdateVersions.IsNewerVersion("1.0.0.00", "1.0.0.00"))
    End Sub

    ''' <summary>The updater as Get Updates writes it, alone in a folder: a process of its own (Mono's C# shell, based
    ''' elsewhere) runs its start-up, then the 2027Bridge member its progress shows.</summary>
    <Fact>
    Public Sub UpdaterStartsFromAFolderThatHoldsItAlone()
        Dim Script = Path.Combine(Target(), "Start.cs")
        Dim Updater = Path.Combine(Path.GetDirectoryName(Script), "Updates", "2027RFToolsWebUpdtr.exe")
        Directory.CreateDirectory(Path.GetDirectoryName(Updater))
        File.Copy(Path.Combine(Path.GetDirectoryName(GetType(WebFileDownloaderTests).Assembly.Location), "2027RFToolsWebUpdtr.exe"), Updater)
        File.WriteAllText(Script, $"System.Reflection.Assembly.LoadFrom(""{Updater}"").GetType(""DaltaZa.EmbeddedLibraries"").GetMethod(""Load"").Invoke(null, null);
print(Type.GetType(""Revit.GARRILOR.WebFileDownloader, 2027Bridge"").GetMethod(""FormatFileSize"").Invoke(null, new object[] {{ 2048L }}));")
        Dim Shell = Process.Start(New ProcessStartInfo("csharp", """" & Script & """") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim Output = Shell.StandardOutput.ReadToEnd()
        Shell.WaitForExit()
        Assert.EndsWith("2.00 KB" & vbLf, Output)
    End Sub
End Class
