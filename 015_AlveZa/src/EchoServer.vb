''' <summary>
''' This class is a simple server that will echo back
''' all data sent to it.
''' </summary>
''' <remarks>
''' This class is included as it is both a useful Echo Server
''' and also a complete example of how to create a specific
''' Server for a given protocol. If you want to make a specific
''' server you can use this file as a template
''' </remarks>
Public Class EchoServer

    ' The internal instance of basebean that will handle the connectivity.
    Public WithEvents cServer As BaseServer

    ' The default constructor creates a server listening on Port 7, the standard Echo port.
    Public Sub New()
        MyBase.New()

        ' The server is created here so the Handles clauses below attach to it; WithEvents wires
        ' them only when the field is assigned, and assigning a new instance moves them.
        cServer = New BaseServer
        ' Port 7 is only a default; cServer is public, so a host can set cServer.Port before
        ' calling StartServer.
        cServer.Port = My.Settings.EchoPort

    End Sub


    ''' <summary>
    ''' Starts the server. Note that this is a shortcut to performing this
    ''' on the actual server bean. This means that if you have multiple
    ''' servers, you must decide which one to run by calling the specific
    ''' server object. You can always get access to the actual server object
    ''' so you can do this.
    ''' </summary>
    Public Sub StartServer()
        ' Only this instance's cServer is started; other servers in the host are started through
        ' their own objects.
        cServer.StartServer()

    End Sub


    ''' <summary>
    ''' Stops the server from running
    ''' </summary>
    ''' <remarks>
    ''' All clients are forcably disconnected from the server
    ''' </remarks>
    Public Sub StopServer()
        cServer.StopServer()

    End Sub


    ''' <summary>
    ''' raised to monitor status changes
    ''' </summary>
    ''' <param name="sStatus">A string, in plain text, that explains the latest status monitor update</param>
    ''' <remarks>This allows you to watch what is going on in the server</remarks>
    Public Event StatusUpdate(ByVal sStatus As String)

    ''' <summary>
    ''' raised each time a packet is received, allows you to keep an eye on data packets
    ''' </summary>
    ''' <param name="sender">the specific connect that sent the data</param>
    ''' <param name="Data">The actual data received</param>
    ''' <remarks>This allows you to monitor client data transmission</remarks>
    Public Event DataReceived(ByVal sender As UserConnection, ByVal Data As String)

    ''' <summary>
    ''' raised each time a Client connects to the server
    ''' </summary>
    ''' <param name="sender">the specific connect that connected</param>
    ''' <remarks>This allows you to monitor client connections</remarks>
    Public Event ClientConnected(ByVal sender As UserConnection)

    ''' <summary>
    ''' raised when a Client disconnects from the server
    ''' </summary>
    ''' <param name="sender">the specific connect that disconnected</param>
    ''' <remarks>This allows you to monitor client disconnections</remarks>
    Public Event ClientDisConnected(ByVal sender As UserConnection)


    ''' <summary>
    ''' handles code when a client connects
    ''' </summary>
    ''' <param name="sender">The specific connection that connected</param>
    ''' <remarks>
    ''' This is the one place that will be different in nearly every Server type
    ''' You can add code here, for example any kind of 'greeting'.
    ''' </remarks>
    Private Sub cServer_ClientConnected(ByVal sender As UserConnection) Handles cServer.ClientConnected
        ' Handlers attach to cServer, not to this class, so each event is raised again here for
        ' code that subscribes to EchoServer.
        RaiseEvent ClientConnected(sender)

    End Sub


    ''' <summary>
    ''' handles code when a client disconnects
    ''' </summary>
    ''' <param name="sender">The specific connection disconnecting</param>
    ''' <remarks>
    ''' You can add code here, for example any kind of 'goodbye'
    ''' </remarks>
    Private Sub cServer_ClientDisConnected(ByVal sender As UserConnection) Handles cServer.ClientDisConnected
        RaiseEvent ClientDisConnected(sender)

    End Sub


    ''' <summary>
    ''' handles incoming data
    ''' </summary>
    ''' <param name="sender">The specific connection that sent the data</param>
    ''' <param name="Data">The actual data sent</param>
    ''' <remarks>
    ''' This is the most important place to change in most Server types as this
    ''' is where you would process the incoming data and decide what to do.
    ''' In this case, we echo it back to the client
    ''' </remarks>
    Private Sub cServer_DataReceived(ByVal sender As UserConnection, ByVal Data As String) Handles cServer.DataReceived
        ' for an echo we simply send it back
        sender.SendData(Data)
        ' The data is sent back before the event is raised, so listeners see each packet after it
        ' has been echoed; if SendData throws, the event is not raised.
        RaiseEvent DataReceived(sender, Data)

    End Sub


    ''' <summary>
    ''' Handles the status update from the cServer instance
    ''' </summary>
    ''' <param name="sStatus">A string, in plain text, that explains the latest status monitor update</param>
    ''' <remarks>This allows you to watch what is going on in the server</remarks>
    Private Sub cServer_StatusUpdate(ByVal sStatus As String) Handles cServer.StatusUpdate
        RaiseEvent StatusUpdate(sStatus)

    End Sub

End Class
