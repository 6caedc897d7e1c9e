' Serves scripted replies on a loopback port the OS picks, one connection at a time from a single
' background thread, so a second client waits while the current one is held open. Tests read the
' queued request lines through NextRequest and build replies with Response and Http. Dispose stops
' the listener, which ends the accept loop.
Imports System.Collections.Concurrent
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

''' <summary>
''' A tiny engine on 127.0.0.1 for the tests: records each request line and sends what Reply
''' returns for it, then keeps the connection open for HoldMs.
''' </summary>
Friend Class TestEngine
    Implements IDisposable

    Private ReadOnly listener As New TcpListener(IPAddress.Loopback, 0)
    Private ReadOnly reply As Func(Of String, String)
    Public ReadOnly Requests As New BlockingCollection(Of String)
    Public Property HoldMs As Integer = 0
    Public ReadOnly Port As Integer

    Public Sub New(reply As Func(Of String, String))
        Me.reply = reply
        listener.Start()
        Port = CType(listener.LocalEndpoint, IPEndPoint).Port
        Dim t As New Thread(AddressOf Serve) With {.IsBackground = True}
        t.Start()
    End Sub

    Private Sub Serve()
        ' Stopping the listener makes the blocked accept throw, and the empty Catch lets the
        ' thread end quietly.
        Try
            While True
                Using client As TcpClient = listener.AcceptTcpClient(), stream As NetworkStream = client.GetStream()
                    Dim head As New StringBuilder
                    ' Each byte becomes one character, which suits ASCII request heads; a client
                    ' that closes early ends the read with whatever has arrived.
                    While Not head.ToString.EndsWith(vbCrLf & vbCrLf)
                        Dim nextByte As Integer = stream.ReadByte()
                        If nextByte < 0 Then Exit While
                        head.Append(ChrW(nextByte))
                    End While
                    Dim line As String = head.ToString.Split({vbCrLf}, StringSplitOptions.None)(0)
                    Requests.Add(line)
                    Dim bytes() As Byte = Encoding.UTF8.GetBytes(reply(line))
                    stream.Write(bytes, 0, bytes.Length)
                    ' HoldMs is read for each connection, so setting it in a With initializer
                    ' after the thread has started still applies.
                    Thread.Sleep(HoldMs)
                End Using
            End While
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>An engine DataServ_Response document.</summary>
    Public Shared Function Response(status As Integer, data As String) As String
        ' Escaping keeps <, & or quotes in the data inside ObjectData.
        Return "<DataServ_Response><Response><OriginalRequest>x</OriginalRequest><RequestGUID>g</RequestGUID>" &
               $"<ResponseStatus>{status}</ResponseStatus><ObjectData>{Global.System.Security.SecurityElement.Escape(data)}</ObjectData>" &
               "<ObjectCompressed>false</ObjectCompressed></Response></DataServ_Response>"
    End Function

    ''' <summary>A full HTTP/1.1 response around body.</summary>
    Public Shared Function Http(body As String) As String
        ' Content-Length counts UTF-8 bytes, matching what Serve writes.
        Return $"HTTP/1.1 200 OK{vbCrLf}Content-Type: text/xml{vbCrLf}Content-Length: {Encoding.UTF8.GetByteCount(body)}{vbCrLf}Connection: close{vbCrLf}{vbCrLf}{body}"
    End Function

    Public Function NextRequest() As String
        Dim request As String = Nothing
        ' Gives Nothing if no request arrives within 5 seconds.
        Requests.TryTake(request, 5000)
        Return request
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        listener.Stop()
    End Sub
End Class
