' Starts AlveZa's communication servers on loopback ports and talks to each one over TCP as a
' client: echo, telnet line handling, daytime, and a test FTP session with passive transfers; it
' also checks the HTTP helpers that parse a request's headers, a multipart part and a query
' string. The shared constructor rewrites the port settings before the first server is built.
' Server events arrive on the servers' threads, so the tests wait on reset events for up to 5 s
' instead of asserting at once. Each server is stopped in a Finally, so a failed assertion does
' not leave its port bound.
Imports System.IO
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports AlveZa.Components.Communications
Imports Xunit

Public Class ServerTests

    ' The servers' own ports (7, 23, 13, 21) need root, so the tests point the settings at loopback
    ' ports here (mono does not read a test assembly's config file for these settings).
    Shared Sub New()
        Dim settings = Global.AlveZa.My.MySettings.Default
        settings("EchoPort") = 47107
        settings("TelnetPort") = 47123
        settings("DaytimePort") = 47113
        settings("FTPAddress") = "127.0.0.1"
        settings("FTPPort") = "47121"
    End Sub

    ' The servers bind on their own thread, so the first tries may be refused.
    Private Shared Function Connect(ByVal iPort As Integer) As TcpClient
        ' Fifty tries 100 ms apart give the server about 5 s to start listening; the last try,
        ' outside the loop, lets its SocketException reach the test.
        For i As Integer = 1 To 50
            Try
                Return New TcpClient("127.0.0.1", iPort)
            Catch ex As SocketException
                Thread.Sleep(100)
            End Try
        Next
        Return New TcpClient("127.0.0.1", iPort)
    End Function

    ''' <summary>
    ''' A stream Read may return fewer bytes than asked, so this loops until iLength bytes are in; a
    ''' 0 means the peer closed, and the shorter text then fails the comparison instead of hanging.
    ''' </summary>
    Private Shared Function ReadText(ByVal s As Stream, ByVal iLength As Integer) As String
        Dim bt(iLength - 1) As Byte
        Dim iRead As Integer = 0
        Do While iRead < iLength
            Dim n As Integer = s.Read(bt, iRead, iLength - iRead)
            If n = 0 Then Exit Do
            iRead += n
        Loop
        Return Encoding.UTF8.GetString(bt, 0, iRead)
    End Function

    <Fact>
    Public Sub EchoServer_EchoesAndStopDisconnectsItsClients()
        Dim server As New EchoServer()
        Dim ready As New ManualResetEvent(False), gone As New ManualResetEvent(False)
        ' Waiting for the "New connection" status makes sure the server has taken the client
        ' before ping is sent.
        AddHandler server.StatusUpdate, Sub(s) If s.StartsWith("New connection") Then ready.Set()
        AddHandler server.ClientDisConnected, Sub(c) gone.Set()
        server.StartServer()
        Try
            Using client As TcpClient = Connect(server.cServer.Port)
                Assert.True(ready.WaitOne(5000))
                client.GetStream().Write(Encoding.UTF8.GetBytes("ping"), 0, 4)
                Assert.Equal("ping", ReadText(client.GetStream(), 4))
                ' StopServer runs again in the Finally after this call, so for the test to pass a
                ' second stop on a stopped server must not throw.
                server.StopServer()
                Assert.True(gone.WaitOne(5000))
                ' A Read that returns 0 is the client seeing the connection closed from the
                ' server's side.
                Assert.Equal(0, client.GetStream().Read(New Byte(9) {}, 0, 10))
            End Using
        Finally
            server.StopServer()
        End Try
    End Sub

    <Fact>
    Public Sub TelnetServer_WelcomesAndRaisesOneCommandPerLine()
        Dim server As New TelnetServer()
        ' An AutoResetEvent is used for the chunks because each WaitOne consumes one DataReceived
        ' and the event is reused for the next chunk.
        Dim chunk As New AutoResetEvent(False), command As New ManualResetEvent(False), sCommand As String = Nothing
        AddHandler server.DataReceived, Sub(c, d) chunk.Set()
        AddHandler server.CommandReceived, Sub(c, d)
                                               sCommand = d
                                               command.Set()
                                           End Sub
        server.StartServer()
        Try
            Using client As TcpClient = Connect(server.cServer.Port)
                Assert.Equal(server.WelcomeMessage, ReadText(client.GetStream(), server.WelcomeMessage.Length))
                ' The command arrives in pieces ending with a bare carriage return; "r " carries a
                ' space, yet the raised command is "dir", so the trailing space is dropped.
                For Each sChunk As String In {"d", "i", "r ", vbCr}
                    client.GetStream().Write(Encoding.UTF8.GetBytes(sChunk), 0, sChunk.Length)
                    Assert.True(chunk.WaitOne(5000))
                Next
                Assert.True(command.WaitOne(5000))
                Assert.Equal("dir", sCommand)
            End Using
        Finally
            server.StopServer()
        End Try
    End Sub

    <Fact>
    Public Sub TelnetServer_RaisesALineSentWithItsLineBreakInOneChunk()
        Dim server As New TelnetServer()
        Dim command As New ManualResetEvent(False), sCommand As String = Nothing
        AddHandler server.CommandReceived, Sub(c, d)
                                               sCommand = d
                                               command.Set()
                                           End Sub
        server.StartServer()
        Try
            Using client As TcpClient = Connect(server.cServer.Port)
                Assert.Equal(server.WelcomeMessage, ReadText(client.GetStream(), server.WelcomeMessage.Length))
                ' "dir" and CRLF make 5 bytes written in one Write, so the text and its line break
                ' reach the server in the same chunk.
                client.GetStream().Write(Encoding.UTF8.GetBytes("dir" & vbCrLf), 0, 5)
                Assert.True(command.WaitOne(5000))
                Assert.Equal("dir", sCommand)
            End Using
        Finally
            server.StopServer()
        End Try
    End Sub

    <Fact>
    Public Sub TimeServer_SendsUtcTimeThenDisconnects()
        Dim server As New TimeServer()
        Dim iConnected As Integer = 0, gone As New ManualResetEvent(False)
        AddHandler server.ClientConnected, Sub(c) Interlocked.Increment(iConnected)
        AddHandler server.ClientDisConnected, Sub(c) gone.Set()
        server.StartServer()
        Try
            Using client As TcpClient = Connect(server.cServer.Port)
                ' ReadToEnd returns only when the server closes the connection, so this also
                ' checks that the server hangs up after sending the time.
                Dim dtSent As DateTime = DateTime.Parse(New StreamReader(client.GetStream()).ReadToEnd())
                ' The text is compared with UtcNow within one minute either way, so the server
                ' must send UTC and not local time.
                Assert.InRange((DateTime.UtcNow - dtSent).TotalMinutes, -1, 1)
                Assert.True(gone.WaitOne(5000))
                ' Interlocked is used because ClientConnected is raised on a server thread.
                Assert.Equal(1, iConnected)
            End Using
        Finally
            server.StopServer()
        End Try
    End Sub

    <Fact>
    Public Sub TestFTPServer_ServesAListingAndAFile()
        Dim sRoot As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        Directory.CreateDirectory(sRoot)
        File.WriteAllText(Path.Combine(sRoot, "hello.txt"), "hello ftp")
        Dim sOld As String = Environment.CurrentDirectory
        ' The session serves the folder that is current when the server starts.
        Environment.CurrentDirectory = sRoot
        Try
            ' Main returns before the client connects, and the working folder is set back straight
            ' away, so the server must keep running and must have taken its folder by the time
            ' Main returns.
            TestFTPServer.Main()
        Finally
            Environment.CurrentDirectory = sOld
        End Try

        Using client As New TcpClient("127.0.0.1", CInt(Global.AlveZa.My.MySettings.Default.FTPPort))
            Dim reader As New StreamReader(client.GetStream())
            Dim writer As New StreamWriter(client.GetStream()) With {.AutoFlush = True, .NewLine = vbCrLf}
            ' Send writes one CRLF-terminated line and returns the server's one-line reply.
            Dim Send = Function(sLine As String) As String
                           writer.WriteLine(sLine)
                           Return reader.ReadLine()
                       End Function
            Dim Transfer = Function(sLine As String) As String
                               ' The PASV reply holds h1,h2,h3,h4,p1,p2 inside parentheses; the
                               ' data port is p1*256+p2, so (127,0,0,1,184,101) gives 184*256+101
                               ' = 47205.
                               Dim n() As String = Send("PASV").Split("("c, ")"c)(1).Split(","c)
                               ' The data connection is opened before the command is sent; 150
                               ' comes first on the control line, then the data, then 226 once the
                               ' data stream has ended.
                               Using data As New TcpClient("127.0.0.1", CInt(n(4)) * 256 + CInt(n(5)))
                                   Assert.StartsWith("150", Send(sLine))
                                   Dim sData As String = New StreamReader(data.GetStream()).ReadToEnd()
                                   Assert.StartsWith("226", reader.ReadLine())
                                   Return sData
                               End Using
                           End Function
            ' The 220 greeting has to be read before any command is sent.
            Assert.StartsWith("220", reader.ReadLine())
            Assert.StartsWith("331", Send("USER test"))
            Assert.StartsWith("230", Send("PASS test"))
            Assert.Contains("hello.txt", Transfer("LIST"))
            Assert.Equal("hello ftp", Transfer("RETR hello.txt"))
            Assert.StartsWith("221", Send("QUIT"))
        End Using
        Directory.Delete(sRoot, True)
    End Sub

    <Fact>
    Public Sub MultipartRequest_GivesTypeLengthBoundaryAndPart()
        Dim btRequest() As Byte = Encoding.UTF8.GetBytes("POST /Upload HTTP/1.1" & vbCrLf &
            "Content-Type: multipart/form-data; boundary=XyZ" & vbCrLf & "Content-Length: 123" & vbCrLf & vbCrLf)
        ' The helpers take only the raw header bytes; the length comes from Content-Length, as no
        ' body follows.
        Assert.Equal(Request.PostContentTypes.MultipartFormData, modHTTP.GetContentType(btRequest))
        Assert.Equal(123, modHTTP.GetContentLength(btRequest))
        Assert.Equal("XyZ", Encoding.UTF8.GetString(modHTTP.GetBoundary(btRequest)))

        ' One part as it stands between two boundaries.
        Dim item As New PostItem(Encoding.UTF8.GetBytes(vbCrLf & "Content-Disposition: form-data; name=""file1""; filename=""a.txt""" & vbCrLf &
            "Content-Type: text/plain" & vbCrLf & vbCrLf & "hello" & vbCrLf & "--"))
        ' The part's bytes start with the CRLF after one boundary and end with the CRLF and "--"
        ' of the next, and PostItem must strip both to leave "hello".
        Assert.Equal({"file1", "a.txt", "text/plain"}, {item.Name, item.FileName, item.ContentType})
        Assert.Equal("hello", Encoding.UTF8.GetString(CType(item.Value, Byte())))
    End Sub

    <Fact>
    Public Sub Request_ReadsTheQueryStringOfItsRequestLine()
        ' The Request is built with Nothing as its first argument and only a request line as its
        ' bytes.
        Dim r As New Request(Nothing, Encoding.UTF8.GetBytes("GET /Run?ByPassOptionCodes=1&ByPassActiveOptions=A%2CB+C HTTP/1.1" & vbCrLf))
        ' A lowercase key finds ByPassOptionCodes, so query keys match regardless of case.
        Assert.Equal("1", r.QueryString("bypassoptioncodes"))
        ' %2C decodes to a comma while + stays a plus, so the value is not decoded as a form with
        ' + for space.
        Assert.Equal("A,B+C", r.QueryString("ByPassActiveOptions"))
    End Sub

End Class
