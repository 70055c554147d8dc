Imports System.Net

''' <summary>
''' Downloads one file over HTTP(S) to a local path, through the proxy set in WebRequest.DefaultWebProxy (the
''' updater's ProxySettings sets it). DownloadFileWithProgress reports the size, then the running total, and can be
''' stopped with StopDownload; both raise FileDownloadComplete or FileDownloadFailed and return whether it worked.
''' </summary>
Public Class WebFileDownloader
    Public Event FileDownloadSizeObtained(ByVal iFileSize As Long)
    Public Event AmountDownloadedChanged(ByVal iNewProgress As Long)
    Public Event FileDownloadComplete()
    Public Event FileDownloadFailed(ByVal ex As Exception)
    Public Event FileDownloadStopped()

    Private StopRequested As Boolean

    Public Function DownloadFile(ByVal URL As String, ByVal Location As String) As Boolean
        Return Download(URL, Location, False)
    End Function

    Public Function DownloadFileWithProgress(ByVal URL As String, ByVal Location As String) As Boolean
        Return Download(URL, Location, True)
    End Function

    ''' <summary>Ends the download under way (or the next one) at its next block; the partial file is removed.</summary>
    Public Sub StopDownload()
        StopRequested = True
    End Sub

    Private Function Download(ByVal URL As String, ByVal Location As String, ByVal WithProgress As Boolean) As Boolean
        Dim Stopped As Boolean = False
        Try
            Using Response As WebResponse = WebRequest.Create(URL).GetResponse(), Remote As IO.Stream = Response.GetResponseStream()
                If WithProgress Then RaiseEvent FileDownloadSizeObtained(Response.ContentLength)
                Using Local As New IO.FileStream(Location, IO.FileMode.Create, IO.FileAccess.Write)
                    Dim Buffer(4095) As Byte
                    Dim Total As Long = 0
                    Do
                        If WithProgress AndAlso StopRequested Then Stopped = True : Exit Do
                        Dim Count As Integer = Remote.Read(Buffer, 0, Buffer.Length)
                        If Count = 0 Then Exit Do
                        Local.Write(Buffer, 0, Count)
                        Total += Count
                        If WithProgress Then RaiseEvent AmountDownloadedChanged(Total)
                    Loop
                End Using
            End Using
        Catch ex As Exception
            If IO.File.Exists(Location) Then IO.File.Delete(Location)
            RaiseEvent FileDownloadFailed(ex)
            Return False
        End Try
        If Stopped Then
            IO.File.Delete(Location)
            RaiseEvent FileDownloadStopped()
            Return False
        End If
        RaiseEvent FileDownloadComplete()
        Return True
    End Function

    ''' <summary>A byte count as text: "512 bytes", "1.50 KB", "2.00 MB", "1.00 GB".</summary>
    Public Shared Function FormatFileSize(ByVal Size As Long) As String
        If Size < 1024 Then Return Size & " bytes"
        Dim Units() As String = {"KB", "MB", "GB", "TB"}
        Dim Value As Double = Size / 1024
        Dim i As Integer = 0
        While Value >= 1024 AndAlso i < Units.Length - 1
            Value /= 1024
            i += 1
        End While
        Return Value.ToString("0.00") & " " & Units(i)
    End Function
End Class
