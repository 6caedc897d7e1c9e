' Queues outgoing mail for one named SMTP server, writes each queued message to an XML file under
' a per-server folder until it is sent, and retries sends that fail. SendMessage builds a message,
' adds it to SendQueue under QueueLock and saves it to disk. A timer started by the constructor
' drains the queue every three seconds, using a new SmtpClient per message. A successful send
' deletes the file; a failure puts the message back at the tail. Save, Load and ReconcileServer
' move the server settings through a DataRow, and Load also re-queues any messages still on disk.
Imports AlveZa.Global
Imports System.Net.Mail
Imports System.Threading
Public Class DataservMail
    'This holds credentials for email accounts in clear text
    <Serializable()> Private Class CredentialStorage
        Private sUserName As String
        Public Property UserName As String
            Get
                Return sUserName
            End Get
            Set(ByVal value As String)
                sUserName = value
            End Set
        End Property
        Private sPassword As String
        Public Property Password As String
            Get
                Return sPassword
            End Get
            Set(ByVal value As String)
                sPassword = value
            End Set
        End Property
        ''' <summary>
        ''' Assigns through the properties, so the constructor and the setters store values the same
        ''' way.
        ''' </summary>
        Public Sub New(ByVal u As String, ByVal p As String)
            UserName = u
            Password = p
        End Sub
    End Class
#Region "Variables"
    'Variables
    Private SMTPServer As SmtpClient
    ''' <summary>
    ''' Used as the From address, and SendMessage also adds it as the first To recipient of every
    ''' message.
    ''' </summary>
    Private mSender As MailAddress
    Private bSSLRequired As Boolean = False
    ''' <summary>
    ''' Decides the on-disk folder, MailFailures\Server_&lt;Name&gt;\, and appears in log lines.
    ''' Load can replace it, which moves where unsent mail is read from and written to.
    ''' </summary>
    Public Name As String = "Default"
    Private sHost As String = ""
    ''' <summary>
    ''' Stays 0 until Port is set, and Reconnect keeps waiting while it is 0.
    ''' </summary>
    Private iPort As Integer
    ''' <summary>
    ''' An empty UserName here is what turns SSL off in every client this class configures.
    ''' </summary>
    Private ncCredentials As New Net.NetworkCredential
    Private sStatus As String = "Unknown"
    ''' <summary>
    ''' The constructor overwrites this default, and each disk method rebuilds the path from the
    ''' current Name before using it.
    ''' </summary>
    Private ResendLocation As String = "MailFailures\"
#End Region
#Region "Properties"
    'Properties
    Public ReadOnly Property Status() As String
        Get
            Return sStatus
        End Get
    End Property
    Public Property SendAddress() As MailAddress
        Get
            Return mSender
        End Get
        Set(ByVal value As MailAddress)
            mSender = value
        End Set
    End Property
    Public Property Host() As String
        Get
            Return sHost
        End Get
        Set(ByVal value As String)
            sHost = value
            ' Pulsing QueueLock wakes a thread blocked in Reconnect so it re-checks whether both
            ' host and port are now set. Pulse releases only one waiter.
            Monitor.Enter(QueueLock)
            Monitor.Pulse(QueueLock)
            Monitor.Exit(QueueLock)
        End Set
    End Property
    ''' <summary>
    ''' Exposed as a String over an Integer field: the getter turns 587 into "587". The setter uses
    ''' CType, so non-numeric text throws an InvalidCastException and iPort keeps its old value.
    ''' </summary>
    Public Property Port() As String
        Get
            Return iPort
        End Get
        Set(ByVal value As String)
            iPort = CType(value, Integer)
            Monitor.Enter(QueueLock)
            Monitor.Pulse(QueueLock)
            Monitor.Exit(QueueLock)
        End Set
    End Property
    ''' <summary>
    ''' Load and ReconcileServer change UserName and Password on the instance returned here rather
    ''' than assigning a new one, so code holding this object sees the updated values.
    ''' </summary>
    Public Property Credentials() As Net.NetworkCredential
        Get
            Return ncCredentials
        End Get
        Set(ByVal value As Net.NetworkCredential)
            ncCredentials = value
        End Set
    End Property
#End Region
#Region "Constructor"
    'Constructor - Requires the name of the server
    Public Sub New(ByVal name As String, Optional DoNotStart As Boolean = False)
        Me.Name = name
        ' Starts with an empty user name, so sends run without SSL until Load or ReconcileServer
        ' supplies credentials.
        ncCredentials = New Net.NetworkCredential("", "")
        ' For Name "Main" this gives "MailFailures\Server_Main\" on Windows, a path relative to
        ' the process's current directory.
        ResendLocation = IO.Path.Combine("MailFailures", "Server_" & Me.Name) & IO.Path.DirectorySeparatorChar
        bDoNotStart = DoNotStart
        ' When DoNotStart is True, no timer is created and TimerSendLock stays Nothing, so
        ' messages are queued and saved but this instance never sends them.
        If bDoNotStart = False Then
            Me.TimerSendLock = New Object
            ' Due time and period are both 3000 ms: the first drain runs three seconds after
            ' construction and then every three seconds. Messages queued by a later Load are
            ' picked up on the next tick.
            SendTimer = New Threading.Timer(AddressOf SendTimer_Elapsed, Nothing, 3000, 3000)
        End If
    End Sub
#End Region
#Region "SendThread"
    ''' <summary>
    ''' Guards SendQueue and also serves as the wait/pulse object that Reconnect blocks on.
    ''' </summary>
    Private QueueLock As String = "QueueLock"
    Private bSending As Boolean = False
    Private SendingLock As String = "SendingLock"
    Private SendThread As Thread
    Private SendTimer As System.Threading.Timer
    Private TimerSendLock As Object
    Private SendQueue As New Queue(Of MailStruct)
    ''' <summary>
    ''' Pairs a message with the GUID that names its XML file and a "Date: yyyy-MM-dd Time:
    ''' HH:mm:ss" stamp taken when it was queued.
    ''' </summary>
    Private Structure MailStruct
        Public mail As MailMessage
        Public guid As Guid
        Public time As String
    End Structure
    Private bKillThread As Boolean = False
    Private bDoNotStart As Boolean = False
    ''' <summary>
    ''' Blocks the caller until sHost is non-empty and iPort is non-zero. It waits on QueueLock and
    ''' is woken by the Host and Port setters or by any enqueue. If Close has set bKillThread, it
    ''' returns at the next wake without building a client.
    ''' </summary>
    Public Sub Reconnect()
        ' With a host set but the port still 0, every pulse just leads to another Wait. The loop
        ' ends only once both values are present.
        Do Until sHost <> "" And Not iPort = 0
            Monitor.Enter(QueueLock)
            Try
                ' Exceptions from Wait are swallowed so the loop simply checks the condition
                ' again.
                Monitor.Wait(QueueLock)
            Catch ex As Exception
            End Try
            Monitor.Exit(QueueLock)
            If bKillThread Then Exit Sub
        Loop
        SMTPServer = New SmtpClient
        SMTPServer.Port = iPort
        SMTPServer.Host = sHost
        ' Uses the same rule as the timer's clients: SSL is on exactly when a user name is
        ' configured.
        If ncCredentials.UserName = "" Then
            SMTPServer.EnableSsl = False
        Else
            SMTPServer.EnableSsl = True
        End If
        ' 20000 ms, so a stalled server fails a send after 20 seconds.
        SMTPServer.Timeout = 20000
        SMTPServer.DeliveryMethod = SmtpDeliveryMethod.Network
        SMTPServer.UseDefaultCredentials = False
        SMTPServer.Credentials = ncCredentials
        ' Each call builds a new client and attaches the completion handler to it.
        ' SMTPServer_SendComplete then logs using this client's settings.
        AddHandler SMTPServer.SendCompleted, AddressOf SMTPServer_SendComplete
    End Sub
    ''' <summary>
    ''' toAdd is a comma-separated list of addresses and group names. The sender is always the first
    ''' recipient. ParseAddresses adds the configured default address and can throw FormatException
    ''' on a malformed address before anything is queued.
    ''' </summary>
    Public Sub SendMessage(ByVal toAdd As String, ByVal subject As String, ByVal body As String)
        Dim mail As New MailMessage
        mail.From = mSender
        mail.To.Add(mSender)
        Dim ms As MailStruct
        ' ParseAddresses removes duplicates only within its own collection. If toAdd also names
        ' the sender, the sender appears twice in To, because MailAddressCollection.Add does not
        ' check for duplicates.
        For Each ma As MailAddress In ParseAddresses(toAdd)
            mail.To.Add(ma)
        Next
        mail.Subject = subject
        mail.Body = body
        ms = New MailStruct
        ms.mail = mail
        ms.guid = Guid.NewGuid
        ' DateTime.Now is read twice, once for the date part and once for the time part.
        ms.time = "Date: " & DateTime.Now.ToString("yyyy-MM-dd") & " Time: " & DateTime.Now.ToString("HH:mm:ss")
        Monitor.Enter(QueueLock)
        SendQueue.Enqueue(ms)
        ' Wakes a caller waiting in Reconnect. The timer does not wait on this signal and finds
        ' the message on its next tick.
        Monitor.Pulse(QueueLock)
        Monitor.Exit(QueueLock)
        DrameLix_Info.getInstance.LogEvent("Mail Enqueued: " & mail.Subject, DrameLix_Info.LogLevel.Debug, True)
        ' The XML copy stays on disk until DeleteSend runs after a successful send, which is how
        ' LoadFailedSends can restore unsent mail after a restart.
        SaveSend(ms)
    End Sub
    'SendThreadLoop - Contains the main mail test code and loops on mail messages
    'To Send Mails they must be added to the Queue through 'SendMessage'
    Private Async Sub SendThreadLoop()

        Do Until bKillThread = True
            Try
                'Do some work
                Do While SendQueue.Count > 0
                    Dim ms As MailStruct = New MailStruct
                    Monitor.Enter(QueueLock)
                    ms = SendQueue.Dequeue
                    Monitor.Pulse(QueueLock)
                    Monitor.Exit(QueueLock)
                    'Attempt to send the mail here
                    DrameLix_Info.getInstance.LogEvent("Attempting to send mail: " & ms.mail.Subject & " through " & Name, DrameLix_Info.LogLevel.Debug, True)

                    Monitor.Enter(SendingLock)
                    While bSending
                        Try
                            Monitor.Wait(SendingLock)
                        Catch ex As ThreadInterruptedException
                            Monitor.Exit(SendingLock)
                            Exit Sub
                        End Try
                    End While
                    bSending = True
                    Monitor.Exit(SendingLock)

                    If bKillThread Then
                        Exit Sub
                    End If
                    Try
                        Using mySender As SmtpClient = New SmtpClient()
                            'Configure SMTP Connection
                            mySender.Port = iPort
                            mySender.Host = sHost
                            If ncCredentials.UserName = "" Then
                                mySender.EnableSsl = False
                            Else
                                mySender.EnableSsl = True
                            End If
                            mySender.Timeout = 20000
                            mySender.DeliveryMethod = SmtpDeliveryMethod.Network
                            mySender.UseDefaultCredentials = False
                            mySender.Credentials = ncCredentials

                            'Try Async Send
                            Dim sendtask As Task = mySender.SendMailAsync(ms.mail)
                            Await sendtask
                            Select Case sendtask.Status
                                Case TaskStatus.RanToCompletion
                                    If ms.mail.Subject IsNot Nothing AndAlso Not IsDBNull(ms.mail.Subject) AndAlso Not String.IsNullOrEmpty(ms.mail.Subject) Then
                                        DrameLix_Info.getInstance.LogEvent("Email Sent: " & ms.mail.Subject, DrameLix_Info.LogLevel.Notification, True)
                                    Else
                                        DrameLix_Info.getInstance.LogEvent("Email Sent.", DrameLix_Info.LogLevel.Notification, True)
                                    End If
                                    Me.DeleteSend(ms)
                                    ms.mail.Dispose()
                                Case TaskStatus.Canceled
                                    DrameLix_Info.getInstance.LogEvent("Mail send was cancelled: " & ms.guid.ToString, DrameLix_Info.LogLevel.Notification, True)
                                    Monitor.Enter(QueueLock)
                                    SendQueue.Enqueue(ms)
                                    ms.mail.Dispose()
                                    Monitor.Pulse(QueueLock)
                                    Monitor.Exit(QueueLock)
                                Case Else
                                    Dim err As String = ""
                                    If sendtask.Exception IsNot Nothing Then
                                        err = sendtask.Exception.Message
                                    End If
                                    Monitor.Enter(QueueLock)
                                    SendQueue.Enqueue(ms)
                                    Monitor.Pulse(QueueLock)
                                    Monitor.Exit(QueueLock)
                                    DrameLix_Info.getInstance.LogEvent("Mail send failed. Result Status: `" & sendtask.Status.ToString & "` Result Message: " & err & vbCrLf &
                                                                                   "SMTPServer: " & vbCrLf &
                                                                                   "    Host: " & mySender.Host & vbCrLf &
                                                                                   "    Port: " & mySender.Port & vbCrLf &
                                                                                   "    SSL Enabled: " & mySender.EnableSsl & vbCrLf &
                                                                                   "    UseDefaultCredentials: " & mySender.UseDefaultCredentials & vbCrLf &
                                                                                   "    DeliveryMethod: " & mySender.DeliveryMethod.ToString & vbCrLf &
                                                                                   "    Timeout: " & mySender.Timeout, DrameLix_Info.LogLevel.ErrorEvent, True)
                            End Select
                            Monitor.Enter(SendingLock)
                            bSending = False
                            Monitor.Pulse(SendingLock)
                            Monitor.Exit(SendingLock)
                        End Using
                    Catch ex As Exception
                        DrameLix_Info.getInstance.LogEvent("Could not send message to SMTP server. " & ex.Message & vbCrLf & ex.StackTrace, DrameLix_Info.LogLevel.Severe, True)
                    End Try
                Loop

                'this is a wait for reset notice
                Monitor.Enter(QueueLock)
                Try
                    Monitor.Wait(QueueLock)
                Catch ex As Exception
                End Try
                Monitor.Exit(QueueLock)
                If bKillThread Then
                    Exit Sub
                End If
            Catch ex As Exception
                DrameLix_Info.getInstance.LogEvent(String.Format("Mail Thread: '{0}' experienced an issue: {1}, {2}", SendThread.Name, ex.Message, ex.StackTrace), DrameLix_Info.LogLevel.Severe, True)
            End Try

        Loop
        DrameLix_Info.getInstance.LogEvent(String.Format("Mail Thread: '{0}' is Exiting.", SendThread.Name), DrameLix_Info.LogLevel.Notification, True)
    End Sub

    ''' <summary>
    ''' Runs on a thread-pool thread every three seconds. TryEnter makes a tick return at once while
    ''' an earlier tick is still draining, which can take up to 20 seconds per message. Messages are
    ''' sent one at a time in queue order until the queue is empty or a send throws.
    ''' </summary>
    Private Sub SendTimer_Elapsed(ByVal state As Object)
        If Monitor.TryEnter(TimerSendLock) Then
            Try
                ' Count is checked again after every message, so mail queued by SendMessage during
                ' the drain is sent in the same tick.
                Do While Me.SendQueue.Count > 0
                    Dim ms As MailStruct = New MailStruct
                    Monitor.Enter(QueueLock)
                    ms = SendQueue.Dequeue
                    Monitor.Pulse(QueueLock)
                    Monitor.Exit(QueueLock)
                    'Attempt to send the mail here
                    DrameLix_Info.getInstance.LogEvent("Attempting to send mail: " & ms.mail.Subject & " through " & Name, DrameLix_Info.LogLevel.Debug, True)
                    Try
                        Using mySender As SmtpClient = New SmtpClient()
                            'Configure SMTP Connection
                            mySender.Port = iPort
                            mySender.Host = sHost
                            If ncCredentials.UserName = "" Then
                                mySender.EnableSsl = False
                            Else
                                mySender.EnableSsl = True
                            End If
                            mySender.Timeout = 20000
                            mySender.DeliveryMethod = SmtpDeliveryMethod.Network
                            mySender.UseDefaultCredentials = False
                            mySender.Credentials = ncCredentials

                            'Try Async Send
                            Dim sendtask As Task = mySender.SendMailAsync(ms.mail)
                            ' Task.Wait throws an AggregateException for a faulted or cancelled
                            ' task. Failed sends therefore usually end up in the Catch below
                            ' rather than in the non-success cases of this Select.
                            sendtask.Wait()
                            Select Case sendtask.Status
                                Case TaskStatus.RanToCompletion
                                    DrameLix_Info.getInstance.LogEvent("Email Sent: " & ms.mail.Subject, DrameLix_Info.LogLevel.Notification, True)
                                    ' DeleteSend needs only the GUID, so it runs before the
                                    ' message is disposed.
                                    Me.DeleteSend(ms)
                                    ms.mail.Dispose()
                                Case TaskStatus.Canceled
                                    DrameLix_Info.getInstance.LogEvent("Mail send was cancelled: " & ms.guid.ToString, DrameLix_Info.LogLevel.Notification, True)
                                    Monitor.Enter(QueueLock)
                                    SendQueue.Enqueue(ms)
                                    ms.mail.Dispose()
                                    Monitor.Pulse(QueueLock)
                                    Monitor.Exit(QueueLock)
                                Case Else
                                    Dim err As String = ""
                                    If sendtask.Exception IsNot Nothing Then
                                        err = sendtask.Exception.Message
                                    End If
                                    Monitor.Enter(QueueLock)
                                    SendQueue.Enqueue(ms)
                                    Monitor.Pulse(QueueLock)
                                    Monitor.Exit(QueueLock)
                                    DrameLix_Info.getInstance.LogEvent("Mail send failed. Result Status: `" & sendtask.Status.ToString & "` Result Message: " & err & vbCrLf &
                                                                                   "SMTPServer: " & vbCrLf &
                                                                                   "    Host: " & mySender.Host & vbCrLf &
                                                                                   "    Port: " & mySender.Port & vbCrLf &
                                                                                   "    SSL Enabled: " & mySender.EnableSsl & vbCrLf &
                                                                                   "    UseDefaultCredentials: " & mySender.UseDefaultCredentials & vbCrLf &
                                                                                   "    DeliveryMethod: " & mySender.DeliveryMethod.ToString & vbCrLf &
                                                                                   "    Timeout: " & mySender.Timeout, DrameLix_Info.LogLevel.ErrorEvent, True)
                            End Select

                        End Using
                    Catch ex As Exception
                        DrameLix_Info.getInstance.LogEvent("Could not send message to SMTP server. This likely indicates an authentication issue, if using 'Gmail Default' please contact CyreTor for an updated App Password." & ex.Message & vbCrLf & ex.StackTrace, DrameLix_Info.LogLevel.Severe, True)
                        ' Puts the failed message back at the tail, and Exit Do ends this tick. A
                        ' failing server is tried once per tick instead of in a tight loop. For a
                        ' queue of A then B where A fails, the queue becomes B then A, and the
                        ' next tick tries B first.
                        Monitor.Enter(QueueLock)
                        SendQueue.Enqueue(ms)
                        Monitor.Pulse(QueueLock)
                        Monitor.Exit(QueueLock)
                        Exit Do
                    End Try
                Loop
            Catch ex As Exception
                DrameLix_Info.getInstance.LogEvent(String.Format("Mail Thread: '{0}' experienced an issue: {1}, {2}", Name, ex.Message, ex.StackTrace), DrameLix_Info.LogLevel.Severe, True)
            Finally
                ' The Finally sits inside the If, so Exit is called only when TryEnter actually
                ' took the lock.
                Monitor.Exit(TimerSendLock)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Clears bSending and pulses first, so a thread waiting on SendingLock can continue even if
    ''' the rest of the handler throws. It expects UserState to hold the MailStruct: cancelled or
    ''' failed sends are re-queued, and successful ones have their file deleted.
    ''' </summary>
    Private Sub SMTPServer_SendComplete(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
        Monitor.Enter(SendingLock)
        bSending = False
        Monitor.Pulse(SendingLock)
        Monitor.Exit(SendingLock)
        Dim ms As MailStruct = CType(e.UserState, MailStruct)
        If e.Cancelled = True Then
            Monitor.Enter(QueueLock)
            SendQueue.Enqueue(ms)
            Monitor.Pulse(QueueLock)
            Monitor.Exit(QueueLock)
            DrameLix_Info.getInstance.LogEvent("Mail send was cancelled: " & ms.guid.ToString, DrameLix_Info.LogLevel.Notification, True)
        ElseIf Not e.Error Is Nothing Then
            Monitor.Enter(QueueLock)
            SendQueue.Enqueue(ms)
            Monitor.Pulse(QueueLock)
            Monitor.Exit(QueueLock)
            DrameLix_Info.getInstance.LogEvent("Mail send failed. " & e.Error.Message & vbCrLf &
                                                           "SMTPServer: " & vbCrLf &
                                                           "    Host: " & SMTPServer.Host & vbCrLf &
                                                           "    Port: " & SMTPServer.Port & vbCrLf &
                                                           "    SSL Enabled: " & SMTPServer.EnableSsl & vbCrLf &
                                                           "    UseDefaultCredentials: " & SMTPServer.UseDefaultCredentials & vbCrLf &
                                                           "    DeliveryMethod: " & SMTPServer.DeliveryMethod.ToString & vbCrLf &
                                                           "    Timeout: " & SMTPServer.Timeout, DrameLix_Info.LogLevel.ErrorEvent, True)
        Else
            DrameLix_Info.getInstance.LogEvent("Email Sent: " & ms.mail.Subject, DrameLix_Info.LogLevel.Notification, True)
            Me.DeleteSend(ms)
        End If
    End Sub
    ''' <summary>
    ''' Entries containing "@" are parsed as addresses, and every other entry is treated as a group
    ''' name and expanded through GetAddressesFromGroup. Each MailAddress is added only if the
    ''' collection does not already contain an equal one. An invalid address makes the MailAddress
    ''' constructor throw, which aborts the whole parse.
    ''' </summary>
    Private Function ParseAddresses(ByVal address As String) As MailAddressCollection
        ' The default address and a trailing comma are appended, and empty entries are dropped. So
        ' "ops,," with default D becomes "ops,,D," and splits to just "ops" and D. Entries are not
        ' trimmed, so spaces around commas stay part of the entry.
        Dim addresses As String() = (address & "," & BeltadorMailManager.getInstance.DefaultSendToAddress & ",").Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
        Dim mails As New MailAddressCollection
        For Each add As String In addresses
            'Attempt to parse the sting,
            If add.Contains("@") = False Then
                'this is a group
                For Each test As String In BeltadorMailManager.getInstance.GetAddressesFromGroup(add)
                    Dim ma As New Net.Mail.MailAddress(test)
                    If mails.Contains(ma) = False Then
                        'New Address, add it to our list
                        mails.Add(ma)
                    End If
                Next
            Else
                'This is an address
                Dim ma As New Net.Mail.MailAddress(add)
                If mails.Contains(ma) = False Then
                    'New Address, add it to our list
                    mails.Add(ma)
                End If
            End If
        Next
        Return mails
    End Function
    ''' <summary>
    ''' Checks that a host speaks SMTP by holding a short conversation over a raw TCP socket with
    ''' the first resolved address. The greeting must start with 220 (ServiceReady). After HELO, the
    ''' reply must start with 250 (Ok) or else contain "SMTP".
    ''' </summary>
    Public Shared Function TestConnection(ByVal host As String, ByVal port As Integer) As Boolean
        Dim bSuccess As Boolean = False
        ' DNS resolution and socket creation happen before the Try, so an unknown host or an empty
        ' address list throws to the caller instead of returning False.
        Dim ipep As System.Net.IPEndPoint = New System.Net.IPEndPoint(System.Net.Dns.GetHostAddresses(host)(0), port)
        Dim socket As System.Net.Sockets.Socket = New System.Net.Sockets.Socket(ipep.AddressFamily, System.Net.Sockets.SocketType.Stream, System.Net.Sockets.ProtocolType.Tcp)
        Try
            'conduct the smtp conversation on the socket to confirm routable server.
            Dim heloBytes As Byte()
            ' A VB array declared with bound 1024 holds 1025 bytes. One Receive may hold only part
            ' of a reply, but only its first three characters are used.
            Dim bytes(1024) As Byte
            socket.Connect(ipep)
            DrameLix_Info.getInstance.LogEvent("opened a connection to " & host, DrameLix_Info.LogLevel.Debug, True)

            ' Polls socket.Available until at least one byte is waiting, with no timeout of its
            ' own.
            Do 'spin until data is available
            Loop While socket.Available = 0

            socket.Receive(bytes)
            Dim reply As String = System.Text.Encoding.ASCII.GetString(bytes)
            DrameLix_Info.getInstance.LogEvent("recieved: " & vbCrLf & reply, DrameLix_Info.LogLevel.Debug, True)
            ' The first three characters of the reply are read as the status code. For "220 ready"
            ' CInt gives 220 and the check passes. A non-numeric start makes CInt throw, which the
            ' Catch turns into False.
            If CInt(reply.Substring(0, 3)) <> Net.Mail.SmtpStatusCode.ServiceReady Then
                Return False
            End If

            heloBytes = System.Text.Encoding.ASCII.GetBytes("HELO client.example" & vbCrLf)
            socket.Send(heloBytes)
            DrameLix_Info.getInstance.LogEvent("sent: HELO client.example", DrameLix_Info.LogLevel.Debug, True)
            Do
            Loop While socket.Available = 0
            ' The second reply overwrites the start of the same buffer. Bytes left over from a
            ' longer first reply may remain after it, but only the leading code and the "SMTP"
            ' search use the text.
            socket.Receive(bytes)
            reply = System.Text.Encoding.ASCII.GetString(bytes)
            DrameLix_Info.getInstance.LogEvent("recieved: " & vbCrLf & reply, DrameLix_Info.LogLevel.Debug, True)
            If CInt(reply.Substring(0, 3)) <> Net.Mail.SmtpStatusCode.Ok Then
                If Not reply.Contains("SMTP") Then
                    Return False
                End If
            End If

            'made it this far so it's valid server.
            bSuccess = True
        Catch ex As System.Exception
            'do nothing
        Finally
            socket.Close()
        End Try
        ' Any exception inside the Try leaves bSuccess False, and the Finally always closes the
        ' socket.
        Return bSuccess
    End Function
#End Region
#Region "Permanent Storage"
    ''' <summary>
    ''' Builds a throwaway "Servers" table with one row and attaches the row to it, so the caller
    ''' gets a row whose Table is set. The username and password columns are created but left empty.
    ''' Credentials go into the single Base64 "Credentials" field, and Port is stored as its string
    ''' form.
    ''' </summary>
    Public Function Save() As DataRow
        Dim dt As New DataTable("Servers")
        dt.Columns.AddRange(New DataColumn() {New DataColumn("Name"),
                                              New DataColumn("Host"),
                                              New DataColumn("Port"),
                                              New DataColumn("Credentials"),
                                              New DataColumn("username"),
                                              New DataColumn("password"),
                                              New DataColumn("FromAddress")})
        Dim dr As DataRow = dt.NewRow
        dr.SetField(Of String)("Name", Me.Name)
        dr.SetField(Of String)("Host", Me.Host)
        dr.SetField(Of String)("Port", Me.Port)
        dr.SetField(Of String)("Credentials", CType(Functions.SerializeToBase64(New CredentialStorage(Me.Credentials.UserName, Me.Credentials.Password)), String))
        dr.SetField(Of MailAddress)("FromAddress", Me.SendAddress)
        dt.Rows.Add(dr)
        Return dr
    End Function
    ''' <summary>
    ''' Applies only the column names it recognises, so username, password and any other columns are
    ''' ignored, and missing columns leave current values unchanged. Host and Port go through their
    ''' setters, which pulse QueueLock. Unsent mail is loaded last, so the folder used reflects any
    ''' Name read from the row.
    ''' </summary>
    Public Sub Load(ByVal dr As DataRow)
        For Each dc As DataColumn In dr.Table.Columns
            Select Case dc.ColumnName
                Case "Name"
                    Me.Name = CType(dr(dc.ColumnName), String)
                Case "Host"
                    Me.Host = CType(dr(dc.ColumnName), String)
                Case "Port"
                    Me.Port = CType(dr(dc.ColumnName), Integer)
                Case "Credentials"
                    ' Copies the values into the existing credential object instead of replacing
                    ' it.
                    Dim cred As CredentialStorage = CType(Functions.DeserializeFromBase64(CType(dr(dc.ColumnName), String)), CredentialStorage)
                    Me.Credentials.UserName = cred.UserName
                    Me.Credentials.Password = cred.Password
                Case "FromAddress"
                    Me.SendAddress = New MailAddress(CType(dr(dc.ColumnName), String))
            End Select
        Next
        LoadFailedSends()
    End Sub
#End Region
#Region "Disposal"
    ''' <summary>
    ''' Setting bKillThread makes a caller blocked in Reconnect return, but only after its next
    ''' pulse. Disposing the timer stops further ticks, while a tick already running finishes. Each
    ''' block swallows its own exceptions, so a failure disposing the timer still lets the client be
    ''' cancelled and disposed.
    ''' </summary>
    Public Sub Close()
        bKillThread = True
        bSending = False
        Try
            If SendTimer IsNot Nothing Then
                SendTimer.Dispose()
                SendTimer = Nothing
            End If
        Catch ex As Exception
        End Try
        Try
            If SMTPServer IsNot Nothing Then
                SMTPServer.SendAsyncCancel()
            End If
            SendThread = Nothing
            If SMTPServer IsNot Nothing Then
                SMTPServer.Dispose()
            End If
        Catch ex As Exception
        End Try
    End Sub
#End Region
#Region "Saved / Re-sending Emails"
    ''' <summary>
    ''' Rebuilds each saved message from the first row of the first table in every file ending in
    ''' "xml", keeping its original GUID so a later successful send deletes that same file. Files
    ''' are not removed here. One unreadable file ends the loop, and the files after it are not
    ''' loaded on this call.
    ''' </summary>
    Private Sub LoadFailedSends()
        Try
            DrameLix_Info.getInstance.LogEvent("Loading Unsent Mail from DataservMail: " & Name, DrameLix_Info.LogLevel.Notification, True)
            ResendLocation = IO.Path.Combine("MailFailures", "Server_" & Me.Name) & IO.Path.DirectorySeparatorChar
            If Not IO.Directory.Exists(ResendLocation) Then IO.Directory.CreateDirectory(ResendLocation)
            For Each fi As IO.FileInfo In New IO.DirectoryInfo(ResendLocation).GetFiles()
                If fi.FullName.EndsWith("xml") Then
                    Dim ms As New MailStruct
                    Dim mail As New MailMessage
                    Dim ds As New DataSet
                    ds.ReadXml(fi.FullName)
                    Dim dr As DataRow = ds.Tables(0).Rows(0)
                    mail.From = New MailAddress(dr.Item("From"))
                    ' The saved To list already contains the sender and the default address.
                    ' Passing it through ParseAddresses again adds the default once more only if
                    ' it was missing, and its duplicate check keeps the rest from repeating.
                    For Each ma As MailAddress In ParseAddresses(dr.Item("To"))
                        mail.To.Add(ma)
                    Next
                    mail.Subject = dr.Item("Subject")
                    mail.Body = dr.Item("Body")
                    ms.guid = Guid.Parse(dr.Item("GUID"))
                    ms.time = dr.Item("Time")
                    ms.mail = mail
                    Monitor.Enter(QueueLock)
                    SendQueue.Enqueue(ms)
                    Monitor.Pulse(QueueLock)
                    Monitor.Exit(QueueLock)
                End If
            Next fi
        Catch ex As Exception
            DrameLix_Info.getInstance.LogEvent("Failed Loading Unsent Mail from DataservMail: " & Name & ", " & ex.Message, DrameLix_Info.LogLevel.ErrorEvent, True)
        End Try
    End Sub
    ''' <summary>
    ''' Writes one DataSet to &lt;folder&gt;&lt;guid&gt;.xml, including its schema so ReadXml in
    ''' LoadFailedSends rebuilds the same columns. The folder is created on first use.
    ''' </summary>
    Private Sub SaveSend(ByVal ms As MailStruct)
        DrameLix_Info.getInstance.LogEvent("Saving Mail from DataservMail: " & Name, DrameLix_Info.LogLevel.Notification, True)
        ResendLocation = IO.Path.Combine("MailFailures", "Server_" & Me.Name) & IO.Path.DirectorySeparatorChar
        If Not IO.Directory.Exists(ResendLocation) Then IO.Directory.CreateDirectory(ResendLocation)
        Dim ds As New DataSet
        Dim dt As New DataTable
        dt.Columns.Add("GUID")
        dt.Columns.Add("Time")
        dt.Columns.Add("From")
        dt.Columns.Add("To")
        dt.Columns.Add("Subject")
        dt.Columns.Add("Body")
        Dim dr As DataRow = dt.NewRow
        dr.SetField(Of String)("GUID", ms.guid.ToString)
        dr.SetField(Of String)("Time", ms.time)
        dr.SetField(Of MailAddress)("From", ms.mail.From)
        Dim sb As New Text.StringBuilder
        ' The To field is written as ",S,A," for recipients S and A. The leading and trailing
        ' commas give empty entries that ParseAddresses drops on reload.
        sb.Append(",")
        For Each address As MailAddress In ms.mail.To
            sb.Append(address.Address)
            sb.Append(",")
        Next
        dr.SetField(Of String)("To", sb.ToString)
        dr.SetField(Of String)("Subject", ms.mail.Subject)
        dr.SetField(Of String)("Body", ms.mail.Body)
        dt.Rows.Add(dr)
        ds.Tables.Add(dt)
        DrameLix_Info.getInstance.LogEvent("Saved Message: " & ms.mail.Subject, DrameLix_Info.LogLevel.Notification, True)
        ds.WriteXml(ResendLocation & ms.guid.ToString & ".xml", System.Data.XmlWriteMode.WriteSchema)
    End Sub
    ''' <summary>
    ''' Deletes the file only if it exists, so calling it again for the same GUID, or for a message
    ''' that was never saved, does nothing.
    ''' </summary>
    Private Sub DeleteSend(ByVal ms As MailStruct)
        DrameLix_Info.getInstance.LogEvent("Deleting Message: " & ms.guid.ToString, DrameLix_Info.LogLevel.Notification, True)
        ResendLocation = IO.Path.Combine("MailFailures", "Server_" & Me.Name) & IO.Path.DirectorySeparatorChar
        If IO.File.Exists(ResendLocation & ms.guid.ToString & ".xml") Then
            IO.File.Delete(ResendLocation & ms.guid.ToString & ".xml")
        End If
    End Sub
#End Region
#Region "Reconciliation"
    ''' <summary>
    ''' Host and Port are assigned only when they differ from the row, so unchanged values cause no
    ''' pulse. The sender is compared using MailAddress.ToString, which includes a display name when
    ''' one is set. Credentials are always overwritten in place. The final Reconnect blocks until
    ''' host and port are both set.
    ''' </summary>
    Public Sub ReconcileServer(ByVal dr As Data.DataRow)
        If Me.Host <> dr.Item("Host") Then Me.Host = dr.Item("Host")
        If Me.Port <> dr.Item("Port") Then Me.Port = dr.Item("Port")
        If Me.SendAddress.ToString <> dr.Item("FromAddress") Then Me.SendAddress = New MailAddress(CStr(dr.Item("FromAddress")))
        Dim cred As CredentialStorage = CType(Functions.DeserializeFromBase64(CStr(dr.Item("Credentials"))), CredentialStorage)
        Me.Credentials.UserName = cred.UserName
        Me.Credentials.Password = cred.Password
        'Reconnect
        Reconnect()
    End Sub
#End Region
End Class
