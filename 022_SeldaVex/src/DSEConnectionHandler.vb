Imports System.IO
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports System.Collections.Concurrent
Imports AlveZa
Imports AlveZa.Components.Tags

''' <summary>
''' The HMI's connection to the engine. One instance serves the whole program: the first getInstance
''' call (the main screen's, with the /HOST and /PORT values) fixes host and port, and every later call
''' returns that instance whatever it passes. Write sends requests one at a time in order, each on its
''' own connection ("GET /cmd" and a blank line, answered with a DataServ_Response and a blank line),
''' and hands each answer to ProcessRecievedPacket, which passes the objects it carries to the tag and
''' file handlers, an operation the engine asks for to the manual operations.
''' </summary>
Public Class DSEConnectionHandler

    Private Shared dseInstance As DSEConnectionHandler = Nothing
    Private Shared instanceLock As New Object

    Private ReadOnly sHost As String
    Private ReadOnly sPort As String
    Private ReadOnly requests As New BlockingCollection(Of String)
    Private ReadOnly sender As Thread
    Private _snifferTestsRepo As MeldeNor.SnifferTests.SnifferTestHttpRepo = Nothing

    Public Shared Function getInstance(host As String, port As Integer) As DSEConnectionHandler
        SyncLock instanceLock
            If dseInstance Is Nothing Then
                dseInstance = New DSEConnectionHandler(host, port)
            End If
        End SyncLock
        Return dseInstance
    End Function

    Protected Sub New(host As String, port As Integer)
        sHost = host
        sPort = CStr(port)
        sender = New Thread(AddressOf SendRequests) With {.IsBackground = True, .Name = "DSEConnectionHandler"}
        sender.Start()
    End Sub

    Public ReadOnly Property Host As String
        Get
            Return sHost
        End Get
    End Property

    Public ReadOnly Property Port As String
        Get
            Return sPort
        End Get
    End Property

    Public ReadOnly Property SnifferTestsRepo As MeldeNor.SnifferTests.SnifferTestHttpRepo
        Get
            ' Read from the refresh, UI and load threads at once: one repository for all of them.
            Return Threading.LazyInitializer.EnsureInitialized(_snifferTestsRepo, Function() New MeldeNor.SnifferTests.SnifferTestHttpRepo(sHost, CUShort(sPort)))
        End Get
    End Property

    ''' <summary>
    ''' Queues a request such as "GET /Write?WriteStyle=KEYPAIR&amp;tag=1" and returns at once.
    ''' </summary>
    Public Sub Write(request As String)
        If Not requests.IsAddingCompleted Then requests.Add(request)
    End Sub

    ''' <summary>
    ''' Requests queued and not yet answered.
    ''' </summary>
    Public ReadOnly Property PendingRequests As Integer
        Get
            Return requests.Count + inFlight
        End Get
    End Property

    ''' <summary>
    ''' Sends a message to the engine's log under the given event number (LogItem.BeltadorEvents).
    ''' </summary>
    Public Function LogToEngineAsync(message As String, eventNumber As Integer) As Task
        Return Task.Run(Sub()
                            Try
                                ProcessRecievedPacket(Request($"GET /LOG?MESSAGE={Uri.EscapeDataString(message)}&EVENT={eventNumber}"))
                            Catch ex As Exception
                            End Try
                        End Sub)
    End Function

    ''' <summary>
    ''' Stops sending; requests still queued are dropped.
    ''' </summary>
    Public Sub Kill()
        requests.CompleteAdding()
    End Sub

    Private lastTaglistRead As Date = Date.MinValue
    Private lastWrite As Date = Date.MinValue
    Private inFlight As Integer = 0
    Private connected As Boolean = False

    Private Sub SendRequests()
        For Each r As String In requests.GetConsumingEnumerable()
            inFlight = 1
            Try
                Dim answer = Request(r)
                ' The status bar says "Not Yet Connected" until a message comes; the first answer
                ' after start or after a failure tells it the engine is reached.
                If Not connected Then
                    TagHandler.GetInstance.SystemMessage($"Connected to Engine {sHost}:{sPort}")
                    TagHandler.GetInstance.SystemMessageType(BeltadorStatusBar.MessageTypes.Notice)
                End If
                connected = True
                TagHandler.GetInstance.SystemConnectionStatus(BeltadorStatusBar.ConnectionStatuses.ConnectionGood)
                ProcessRecievedPacket(answer)
            Catch ex As Exception
                connected = False
                TagHandler.GetInstance.SystemConnectionStatus(BeltadorStatusBar.ConnectionStatuses.DisconnectedFromDSE)
                TagHandler.GetInstance.SystemMessage($"Engine request failed: {ex.Message}")
            End Try
            ' The periods between taglist reads and between writes go to the HMI's internal tags.
            If r.StartsWith("GET /Read?TagScope=Taglist", StringComparison.OrdinalIgnoreCase) Then
                If lastTaglistRead <> Date.MinValue Then TagHandler.GetInstance.TimeBetweenTaglistReads((Now - lastTaglistRead).TotalMilliseconds)
                lastTaglistRead = Now
            ElseIf r.StartsWith("GET /Write", StringComparison.OrdinalIgnoreCase) Then
                If lastWrite <> Date.MinValue Then TagHandler.GetInstance.TimeBetweenWrites((Now - lastWrite).TotalMilliseconds)
                lastWrite = Now
            End If
            inFlight = 0
        Next
    End Sub

    ''' <summary>
    ''' Sends one request on its own connection and returns the answer without its closing blank line.
    ''' </summary>
    Private Function Request(command As String) As String
        If Not command.EndsWith(vbCrLf & vbCrLf) Then command &= vbCrLf & vbCrLf
        Using client As New TcpClient(sHost, CInt(sPort))
            Dim stream = client.GetStream()
            Dim bytes = Encoding.UTF8.GetBytes(command)
            stream.Write(bytes, 0, bytes.Length)
            Dim received As New MemoryStream
            Dim buffer(8191) As Byte
            Dim n As Integer = stream.Read(buffer, 0, buffer.Length)
            While n > 0
                received.Write(buffer, 0, n)
                n = stream.Read(buffer, 0, buffer.Length)
            End While
            Return Encoding.UTF8.GetString(received.ToArray()).TrimEnd(ControlChars.Cr, ControlChars.Lf)
        End Using
    End Function

    ''' <summary>
    ''' Reads an engine answer (a DataServ_Response of Response rows) and hands each object it carries on:
    ''' tags, groups and tag lists to the TagHandler, files to the FileHandler, a leak prompt to its form, an operation
    ''' asked for on the fly (such as the additional scan items) to the ManualOperationHandler, a screen request to the
    ''' main screen, which sends the engine its picture. A failed response becomes
    ''' the HMI's system message.
    ''' </summary>
    Public Sub ProcessRecievedPacket(packet As String)
        If String.IsNullOrWhiteSpace(packet) Then Return
        Dim start = Stopwatch.StartNew()
        Dim doc = XDocument.Parse(packet)
        For Each response In doc.Root.Elements("Response")
            Dim status As String = CStr(response.Element("ResponseStatus"))
            Dim objectClass As String = CStr(response.Element("ObjectClass"))
            Dim data As String = CStr(response.Element("ObjectData"))
            If status <> "1" Then
                TagHandler.GetInstance.SystemMessage(data)
                TagHandler.GetInstance.SystemMessageType(BeltadorStatusBar.MessageTypes.ErrorMessage)
                Continue For
            End If
            ' The engine's screen request carries its request text (a circuit's ID) for the answer to name.
            If objectClass = "ScreenRequest" Then
                frmMainScreen.getInstance.ResponseToScreenShotRequest(data)
                Continue For
            End If
            If String.IsNullOrEmpty(objectClass) OrElse objectClass = "System.String" Then Continue For

            Dim received As Object
            If CStr(response.Element("ObjectCompressed")) = "true" Then
                received = [Global].Functions.DeserializeCompressedObjectFromBase64(data)
            Else
                received = [Global].Functions.DeserializeFromBase64(data)
            End If

            If TypeOf received Is Tag OrElse TypeOf received Is TagGroup OrElse TypeOf received Is TagList Then
                TagHandler.GetInstance.Update(received)
            ElseIf TypeOf received Is BeltaDorFile Then
                FileHandler.getInstance.Process(CType(received, BeltaDorFile))
            ElseIf TypeOf received Is BeltadorFileCollection Then
                FileHandler.getInstance.Process(CType(received, BeltadorFileCollection))
            ElseIf TypeOf received Is LanvoVo.LeakPrompt Then
                frmLeakLocations.ShowLeakPromptForm(Host, Port, CType(received, LanvoVo.LeakPrompt))
            ElseIf TypeOf received Is Operation Then
                ManualOperationHandler.getInstance.ShowOnTheFlyOperation(CType(received, Operation))
            End If
        Next
        TagHandler.GetInstance.LastResponseProcessTime(start.Elapsed.TotalMilliseconds)
    End Sub

End Class
