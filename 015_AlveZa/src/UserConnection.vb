Imports System.Net.Sockets
Imports System.Text

''' <summary>
''' One connected caller of a BaseServer. Reading starts as soon as the connection is made; each
''' chunk read is raised as DataReceived, and ClientClose is raised when the caller disconnects.
''' </summary>
Public Class UserConnection

    Public client As TcpClient
    ' Lets a server keep partial input per connection (the telnet server builds its commands here).
    Public sExtraData As String = ""

    Private btReadBuffer(1023) As Byte

    Public Event DataReceived(ByVal sender As UserConnection, ByVal Data As String)
    Public Event ClientClose(ByVal sender As UserConnection)

    Public Sub New(ByVal cClient As TcpClient)
        client = cClient
        client.GetStream().BeginRead(btReadBuffer, 0, btReadBuffer.Length, AddressOf StreamReceiver, Nothing)
    End Sub

    Public Sub SendData(ByVal Data As String)
        Dim btData() As Byte = Encoding.UTF8.GetBytes(Data)
        Dim nsStream As NetworkStream = client.GetStream()
        SyncLock nsStream
            nsStream.Write(btData, 0, btData.Length)
            nsStream.Flush()
        End SyncLock
    End Sub

    Private Sub StreamReceiver(ByVal ar As IAsyncResult)
        Dim iRead As Integer
        Try
            iRead = client.GetStream().EndRead(ar)
        Catch ex As ObjectDisposedException
            ' The server closed this connection itself and has already reported it.
            Exit Sub
        Catch ex As Exception
            iRead = 0
        End Try

        If iRead < 1 Then
            RaiseEvent ClientClose(Me)
            Exit Sub
        End If

        RaiseEvent DataReceived(Me, Encoding.UTF8.GetString(btReadBuffer, 0, iRead))

        Try
            client.GetStream().BeginRead(btReadBuffer, 0, btReadBuffer.Length, AddressOf StreamReceiver, Nothing)
        Catch ex As ObjectDisposedException
        Catch ex As Exception
            RaiseEvent ClientClose(Me)
        End Try
    End Sub

End Class
