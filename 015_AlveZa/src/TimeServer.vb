''' <summary>
''' Serves the time: every client that connects is sent the current UTC date and time as text and is
''' then closed at once. BaseServer does the listening and its four events are re-raised unchanged.
''' The constructor sets the port from the DaytimePort setting before any start call, since
''' BaseServer reads Port only when its listener is created.
''' </summary>
Public Class TimeServer

    Public WithEvents cServer As BaseServer

    Public Event StatusUpdate(ByVal sStatus As String)
    Public Event DataReceived(ByVal sender As UserConnection, ByVal Data As String)
    Public Event ClientConnected(ByVal sender As UserConnection)
    Public Event ClientDisConnected(sender As UserConnection)

    Private Sub cServer_ClientConnected(sender As UserConnection) Handles cServer.ClientConnected
        RaiseEvent ClientConnected(sender)
        ' ToString without a format uses the current culture's date and time format.
        sender.SendData(Now.ToUniversalTime.ToString)
        ' Closing here also raises ClientDisConnected through BaseServer's OnClientDisconnect.
        cServer.CloseClient(sender)
    End Sub

    Private Sub cServer_ClientDisConnected(sender As UserConnection) Handles cServer.ClientDisConnected
        RaiseEvent ClientDisConnected(sender)
    End Sub

    Private Sub cServer_DataReceived(sender As UserConnection, Data As String) Handles cServer.DataReceived
        RaiseEvent DataReceived(sender, Data)
    End Sub

    Private Sub cServer_StatusUpdate(sStatus As String) Handles cServer.StatusUpdate
        RaiseEvent StatusUpdate(sStatus)
    End Sub

    ''' <summary>
    ''' Starts the telnet server so we can receive connections
    ''' </summary>
    Sub StartServer()
        cServer.StartServer()
    End Sub

    ''' <summary>
    ''' Stops the telnet server
    ''' </summary>
    Sub StopServer()
        cServer.StopServer()
    End Sub

    Public Sub New()
        cServer = New BaseServer
        cServer.Port = My.Settings.DaytimePort
    End Sub

End Class
