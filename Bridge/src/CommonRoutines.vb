''' <summary>
''' Tells each command where the network copy of its library lives. With "[UseNetworkSettings]=true" in
''' Documents\RFTools Files\RFSettings.ini, the library sits beside the network settings file that
''' "[NetworkSettingsFilePath]" names; otherwise it is the local copy beside this assembly.
''' </summary>
Public Class CommonRoutines

    Public Function GetNetworkPathForDll(ByVal DllFileName As String) As String
        Dim MyIniPath As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments) & "\RFTools Files\RFSettings.ini"
        Dim NetworkSettingsFile As String = ReadValueFromIni("NetworkSettingsFilePath", MyIniPath)
        If ReadValueFromIni("UseNetworkSettings", MyIniPath).ToLower = "true" AndAlso NetworkSettingsFile <> "" Then
            Return Left(NetworkSettingsFile, InStrRev(NetworkSettingsFile.Replace("/", "\"), "\")) & DllFileName
        End If
        Return IO.Path.Combine(IO.Path.GetDirectoryName(GetType(CommonRoutines).Assembly.Location), DllFileName)
    End Function

End Class
