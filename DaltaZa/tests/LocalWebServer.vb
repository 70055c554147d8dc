Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A small web server on 127.0.0.1 for the tests: serves the files of its own temp folder by name (404 when missing),
''' also to requests sent to it as a proxy, and keeps each request line.
''' </summary>
Public Class LocalWebServer
    Implements IDisposable
    Public ReadOnly Folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
    Public ReadOnly Requests As New List(Of String)
    Private ReadOnly Listener As New TcpListener(IPAddress.Loopback, 0)

    Public Sub New()
        Listener.Start()
        Call New Thread(AddressOf Serve) With {.IsBackground = True}.Start()
    End Sub

    Public ReadOnly Property Url As String
        Get
            Return "http://127.0.0.1:" & CType(Listener.LocalEndpoint, IPEndPoint).Port & "/"
        End Get
    End Property

    Private Sub Serve()
        Try
            Do
                Using Client = Listener.AcceptTcpClient(), Stream = Client.GetStream(), Reader As New StreamReader(Stream)
                    Dim RequestLine = Reader.ReadLine()
                    While Reader.ReadLine() <> "" : End While
                    SyncLock Requests : Requests.Add(RequestLine) : End SyncLock
                    Dim File = Path.Combine(Folder, RequestLine.Split(" "c)(1).Split("/"c).Last())
                    Dim Found = IO.File.Exists(File)
                    Dim Body = If(Found, IO.File.ReadAllBytes(File), New Byte() {})
                    Dim Head = Text.Encoding.ASCII.GetBytes(If(Found, "HTTP/1.1 200 OK", "HTTP/1.1 404 Not Found") & vbCrLf & "Content-Length: " & Body.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
                    Stream.Write(Head, 0, Head.Length)
                    Stream.Write(Body, 0, Body.Length)
                End Using
            Loop
        Catch ex As Exception When TypeOf ex Is SocketException OrElse TypeOf ex Is ObjectDisposedException
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Listener.Stop()
        Directory.Delete(Folder, True)
    End Sub
End Class
