' Runs a TCP server that accepts clients on a background thread, wraps each socket in a
' UserConnection and keeps it in a shared Hashtable. Events from each connection are re-raised as
' this class's own events. StartServer launches DoListen, which creates the listener itself, so
' StopServer does nothing until that thread has set the listener field. Stopping the listener
' makes the blocked AcceptTcpClient throw, which ends the loop through its Catch.
Imports System.Threading
Imports System.Net.Sockets

Public Class BaseServer

    Public Port As Integer = 19337
    Public clients As New Hashtable()
    Public listener As TcpListener
    Public listenerThread As Thread

    Public Event StatusUpdate(ByVal sStatus As String)
    Public Event DataReceived(ByVal sender As UserConnection, ByVal Data As String)
    Public Event ClientConnected(ByVal sender As UserConnection)
    Public Event ClientDisConnected(sender As UserConnection)

    ''' <summary>
    ''' Starts the telnet server so we can receive connections
    ''' </summary>
    Public Sub StartServer()
        listenerThread = New Thread(New ThreadStart(AddressOf DoListen))
        listenerThread.IsBackground = True
        listenerThread.Start()

        RaiseEvent StatusUpdate("Server started")
    End Sub

    ''' <summary>
    ''' Stops the telnet server
    ''' </summary>
    Public Sub StopServer()
        ' With Resume Next, a failed close on one connection does not stop the rest from being
        ' closed.
        On Error Resume Next
        If listener IsNot Nothing Then
            listener.Stop()

            ' A copy of the connections, as CloseClient removes each one from the table.
            For Each cConnection As UserConnection In New ArrayList(clients.Values)
                CloseClient(cConnection)
                cConnection.client.Close()
                clients.Remove(cConnection)
            Next

            RaiseEvent StatusUpdate("Server stopped")
        End If
    End Sub

    Public Sub CloseClient(ByVal cUserConnection As UserConnection)
        On Error Resume Next
        cUserConnection.client.GetStream().Close()
        cUserConnection.client.Close()
        clients.Remove(cUserConnection)
        ' Raises ClientDisConnected for every closed client, whether the close started here or in
        ' the connection's own ClientClose event.
        OnClientDisconnect(cUserConnection)
    End Sub

    ''' <summary>
    ''' Performs listening for new connections
    ''' </summary>
    Private Sub DoListen()
        Try
            ' Port is read only here, so any change to it must come before StartServer.
            listener = New TcpListener(System.Net.IPAddress.Any, Port)
            listener.Start()
            While True

                Dim newclient As New UserConnection(listener.AcceptTcpClient())
                ' The connection is both key and value, so Remove(connection) finds it again by
                ' reference.
                clients.Add(newclient, newclient)
                ' ClientConnected fires before the two handlers below are attached, so a
                ' subscriber that closes the client at once gets no data events from it.
                OnClientConnect(newclient)

                AddHandler newclient.DataReceived, AddressOf OnDataReceived
                AddHandler newclient.ClientClose, AddressOf OnClientDisconnect
                RaiseEvent StatusUpdate("New connection found: waiting for log-in")
            End While
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' If we received data, pass it on.
    ''' </summary>
    ''' <param name="sender">The sender of the data.</param>
    ''' <param name="data">The data received.</param>
    Sub OnDataReceived(ByVal sender As UserConnection, ByVal data As String)
        ' Len gives 0 for Nothing as well as for an empty string, so neither is passed on.
        If Len(data) > 0 Then
            RaiseEvent DataReceived(sender, data)
        End If
    End Sub

    Sub OnClientConnect(ByVal sender As UserConnection)
        RaiseEvent ClientConnected(sender)
    End Sub

    Sub OnClientDisconnect(ByVal sender As UserConnection)
        On Error Resume Next
        sender.client.Close()
        clients.Remove(sender)
        RaiseEvent ClientDisConnected(sender)
        ' Clears only the local parameter; the caller's reference is untouched.
        sender = Nothing
    End Sub


End Class
