''' <summary>
''' This is a telnet server
''' This is a bit more complex than a standard Echo server, but demonstrates
''' a more complex way of processing data.
''' </summary>
Public Class TelnetServer

    ' The internal instance of basebean that will handle the connectivity.
    Public WithEvents cServer As BaseServer
    Public WelcomeMessage As String
    Public EchoMessage As Boolean = False


    ''' <summary>
    ''' The default constructor sets up some basics
    ''' </summary>
    ''' <remarks>
    ''' THe basic telnet stuff is set here - it listens on port 23, the standard
    ''' telnet port, and sets the welcome message
    ''' </remarks>
    Public Sub New()
        MyBase.New()

        cServer = New BaseServer
        cServer.Port = My.Settings.TelnetPort
        WelcomeMessage = "Welcome to my Telnet Server" & vbCrLf & vbCrLf
    End Sub 'New


    ''' <summary>
    ''' Starts the server.
    ''' </summary>
    ''' <remarks>
    ''' Note that this is a shortcut to performing this
    ''' on the actual server bean. This means that if you have multiple
    ''' servers, you must decide which one to run by calling the specific
    ''' server object. You can always get access to the actual Server object
    '''so you can do this
    ''' </remarks>
    Public Sub StartServer()
        cServer.StartServer()

    End Sub


    ''' <summary>
    ''' Stops the server
    ''' </summary>
    Public Sub StopServer()
        cServer.StopServer()

    End Sub


    ''' <summary>
    ''' used to monitor status updates.
    ''' </summary>
    ''' <param name="sStatus">A string, in plain text, that explains the latest status monitor update</param>
    ''' <remarks>Allows you to keep track of the server status</remarks>
    Public Event StatusUpdate(ByVal sStatus As String)

    ''' <summary>
    ''' used to monitor incoming data 
    ''' </summary>
    ''' <param name="sender">The specific connection that sent the data</param>
    ''' <param name="Data">The actual data sent</param>
    Public Event DataReceived(ByVal sender As UserConnection, ByVal Data As String)

    ''' <summary>
    ''' used to monitor incoming Commands
    ''' </summary>
    ''' <param name="sender">The specific connection that sent the command</param>
    ''' <param name="Data">The actual data sent</param>
    Public Event CommandReceived(ByVal sender As UserConnection, ByVal Data As String)

    ''' <summary>
    ''' used to track connections
    ''' </summary>
    ''' <param name="sender">The specific connection that connected</param>
    Public Event ClientConnected(ByVal sender As UserConnection)

    ''' <summary>
    ''' used to track disconnections
    ''' </summary>
    ''' <param name="sender">The specific connection that disconnected</param>
    Public Event ClientDisConnected(ByVal sender As UserConnection)


    ''' <summary>
    ''' Handles a client connection.
    ''' </summary>
    ''' <param name="sender">The specific connection that connected</param>
    ''' <remarks>
    ''' This fires the connected event and sends a greeting
    ''' </remarks>
    Private Sub cServer_ClientConnected(ByVal sender As UserConnection) Handles cServer.ClientConnected
        ' We send the Welcome message from this spot.
        RaiseEvent ClientConnected(sender)
        ' The greeting is sent after the event is raised, so handlers run before the client sees
        ' it; WelcomeMessage is shared by all connections.
        sender.SendData(WelcomeMessage)

    End Sub


    ''' <summary>
    ''' Handles a client disconnection
    ''' </summary>
    ''' <param name="sender">The specific connection that disconnected</param>
    ''' <remarks>Simply fires the disconnected event</remarks>
    Private Sub cServer_ClientDisConnected(ByVal sender As UserConnection) Handles cServer.ClientDisConnected
        ' No  SendData() as the connection is already destroyed
        RaiseEvent ClientDisConnected(sender)

    End Sub


    ''' <summary>
    ''' handles incoming data
    ''' </summary>
    ''' <param name="sender">The specific connection that sent the data</param>
    ''' <param name="Data">The actual data sent</param>
    ''' <remarks>
    ''' THis will collect the data uyntil a \n, \r or \r\n is detected
    ''' </remarks>
    Private Sub cServer_DataReceived(ByVal sender As UserConnection, ByVal Data As String) Handles cServer.DataReceived
        ' We want to collect the string until we see a carriage return
        ' and then formit as a 'command'
        If EchoMessage = True Then
            ' A chunk that is exactly CR or LF is not echoed, but a CRLF chunk is echoed back to
            ' the client.
            If Data <> vbLf And Data <> vbCr Then
                sender.SendData(Data)
            End If
        End If

        ' Raised for every chunk, line endings included, before it is buffered.
        RaiseEvent DataReceived(sender, Data)

        ' Only chunks that are not exactly a line ending are buffered, in the connection's own
        ' sExtraData, so each client builds its command separately. A chunk that contains a
        ' line break is buffered whole.
        If Data <> vbLf And Data <> vbCr And Data <> vbCrLf Then
            sender.sExtraData = sender.sExtraData & Data
        End If

        ' A command completes when a chunk ends with CR or LF. For example, chunks
        ' "d", "i", "r", then CR raise CommandReceived with "dir".
        If Right(Data, 1) = vbCr Or Right(Data, 1) = vbLf Then
            ' Line breaks that arrived inside larger chunks are stripped before the command is
            ' raised.
            sender.sExtraData = Replace(sender.sExtraData, vbLf, "")
            sender.sExtraData = Replace(sender.sExtraData, vbCr, "")
            sender.sExtraData = Replace(sender.sExtraData, vbCrLf, "")
            sender.sExtraData = Trim(sender.sExtraData)
            ' Blank or space-only lines raise no event; Trim has already left the buffer empty.
            If sender.sExtraData <> "" Then
                RaiseEvent CommandReceived(sender, sender.sExtraData)
                ' Cleared only after a command is raised, so the next command starts from an empty
                ' buffer.
                sender.sExtraData = ""
            End If
        End If


    End Sub


    ''' <summary>
    ''' handles a status update from the actual server
    ''' </summary>
    ''' <param name="sStatus">A string, in plain text, that explains the latest status monitor update</param>
    ''' <remarks>raises the internal statusupdate event</remarks>
    Private Sub cServer_StatusUpdate(ByVal sStatus As String) Handles cServer.StatusUpdate
        ' this has to refire as the event is based on the actual server object
        RaiseEvent StatusUpdate(sStatus)

    End Sub

End Class
