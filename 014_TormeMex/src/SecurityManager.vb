' Gives the application one shared object that logs users in, checks named permissions, manages
' users and groups, and reads the license and grace-period files. Each user-management call
' branches on Mode: Local goes straight to SQLiteSecurityConnector, and Remote turns the call into
' a command string for the engine. Remote commands go through WriteAndGetResult. The engine build
' held in AssemblyVersion decides whether a command goes over a TCP/SSL socket with framed XML
' replies, or over HTTP into a DataSet. In Remote mode, StartSecureSession should run first,
' because it refreshes AssemblyVersion and stores the session key that later commands carry.
Imports System.IO
Imports System.Net.Security
Imports System.Security.AccessControl
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Threading
Imports System.Xml
Imports AlveZa
Imports BeltadorData
Imports BeltadorMessaging
Imports System.Net.Sockets
Imports System.Management
Imports System.Net
Imports System.Net.NetworkInformation

Public Class SecurityManager

    ''' <summary>
    ''' Nothing means nobody is logged in. Changes made through SetLoggedInUser, Logout, a timeout
    ''' or ResetForRemote raise LoggedInUserChanged. The CurrentUser setter and the refresh inside
    ''' the permission checks do not raise it.
    ''' </summary>
    Private LoggedInUser As TormeMex.BeltadorUser
    Private lMode As Location_Mode = Location_Mode.Local

    ''' <summary>
    ''' Idle period after which a permission check forces a new login: 5 × 60 × 1000 = 300000 ms,
    ''' which is five minutes. It is passed to HasTimedOut on each check unless bypass_timeout is
    ''' set.
    ''' </summary>
    Private timeout_period_ms As Long = 5 * 60 * 1000
    ''' <summary>
    ''' When True, permission checks never time the user out and ResetForRemote keeps the user
    ''' logged in. It is set by LogoutTime with a value of zero or less, and by a successful static
    ''' login.
    ''' </summary>
    Private bypass_timeout As Boolean = False

    ''' <summary>
    ''' HasPermissions raises this from a thread-pool thread, so handlers can run off the UI thread.
    ''' </summary>
    Public Event LoggedInUserChanged()

    'Connection Remote Engine for Permission Establishments
    Private RemoteSecurityConnection As New TcpClient
    ''' <summary>
    ''' Either the raw network stream or an SslStream wrapped around it, chosen in TryConnection.
    ''' All socket reads and writes go through it.
    ''' </summary>
    Private ConnectionStream As Stream
    Private sRemoteHost As String = ""
    Private iRemotePort As Int32 = 19336
    ''' <summary>
    ''' Host and port of the socket that is actually open. TryConnection compares them with
    ''' sRemoteHost and iRemotePort, so changing either property forces a reconnect on the next
    ''' command.
    ''' </summary>
    Private sConnectedHost As String = ""
    Private iConnectedPort As Int32 = 19336
    ''' <summary>
    ''' Key from the last successful StartSecureSession, without its VALID: prefix. While it is
    ''' non-empty, it is appended as SESSIONKEY to commands that do not already carry one and are
    ''' not SecurityStartSession.
    ''' </summary>
    Private sSessionKey As String = ""

    ''' <summary>
    ''' Ends each socket command with a space and a blank line, which marks where a request stops.
    ''' </summary>
    Private Const COMMAND_TERMINATOR As String = " " & vbCrLf & vbCrLf

    ''' <summary>
    ''' Text left over after the last complete response of a read, kept between GetResponse calls.
    ''' GetResponse keeps reading while this holds anything other than whitespace.
    ''' </summary>
    Private PartialResponse As String = String.Empty
    Private ConnectionLock As String = "ConnectionLock"
    ''' <summary>
    ''' Set while GetResponse is reading, so other readers sleep until it clears. GetResponse clears
    ''' it again on every return path after setting it.
    ''' </summary>
    Private ConnectionBusy As Boolean = False
    Private ran As Random = New Random()
    ''' <summary>
    ''' The engine version. Its third component (Build) picks the protocol: below 5 uses the SSL
    ''' socket, and 5 and above uses HTTP. Build also picks the password encoding in
    ''' StartSecureSession and the user-update calls. The default 3.0.6 has Build 6, so HTTP is used
    ''' until a status reply reports another version.
    ''' </summary>
    Private AssemblyVersion As String = "3.0.6"

    Public Enum Location_Mode
        Local = 1
        Remote = 2
    End Enum

    ''' <summary>
    ''' Names of the grace backup folder and file under the common application data folder. Before
    ''' use, each name is turned into the hex digits of its UTF-8 bytes, so the names on disk are
    ''' hex strings.
    ''' </summary>
    Private Const SIQ_LICENSE_DIR = "SIQ"
    Private Const SIQ_LICENSE_FILE = "Grace.lic"

#Region "Singleton and Initialization"

    'So here is how this all works, the class starts basically uninitialized and does nothing. 
    'When you invoke the correct method it will either be in remote mode or local mode
    'If it is in remote mode it will try and connect to some info specified on the startup of the DSE
    'If its in Local Mode it will just try and connect to it's local db since there is no need to communicate through the IPC.
    Private Shared chInstance As SecurityManager = Nothing
    ''' <summary>
    ''' Private so that instances come only from getInstance, which keeps one shared set of
    ''' connection and login state.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Creates the instance lazily on the first call; later calls return that same object.
    ''' </summary>
    Public Shared Function getInstance() As SecurityManager
        If chInstance Is Nothing Then
            chInstance = New SecurityManager()
        End If
        Return chInstance
    End Function

    ''' <summary>
    ''' Reports whether the instance has been created, without creating it.
    ''' </summary>
    Public Shared Function Exists() As Boolean
        If chInstance Is Nothing Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Read on every call to choose between the SQLite path and the engine path, so a change takes
    ''' effect on the very next call. Setting it neither opens nor closes any connection.
    ''' </summary>
    Public Property Mode As Location_Mode
        Get
            Return lMode
        End Get
        Set(value As Location_Mode)
            lMode = value
        End Set
    End Property

    ''' <summary>
    ''' Returns a fixed placeholder text instead of Nothing, so it can go straight into log messages
    ''' such as the one in SetLoggedInUser.
    ''' </summary>
    Public ReadOnly Property LoggedInUserName As String
        Get
            If LoggedInUser Is Nothing Then
                Return "No User Logged In"
            Else
                Return LoggedInUser.Username
            End If
        End Get
    End Property

    ''' <summary>
    ''' Unlike SetLoggedInUser, this setter neither logs nor raises LoggedInUserChanged.
    ''' </summary>
    Public Property CurrentUser As TormeMex.BeltadorUser
        Get
            Return LoggedInUser
        End Get
        Set(value As TormeMex.BeltadorUser)
            LoggedInUser = value
        End Set
    End Property

    ''' <summary>
    ''' Only stored here. Status, log and HTTP command URLs are built from it on each call, and
    ''' TryConnection reconnects when it differs from the connected host.
    ''' </summary>
    Public Property RemoteHost As String
        Get
            Return sRemoteHost
        End Get
        Set(value As String)
            sRemoteHost = value
        End Set
    End Property

    Public Property RemotePort As Integer
        Get
            Return iRemotePort
        End Get
        Set(value As Integer)
            iRemotePort = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Idle timeout in milliseconds. A value of zero or less switches the timeout off: the stored
    ''' period becomes Integer.MaxValue, bypass_timeout is set, and the getter then reports 0. Any
    ''' positive value, such as 600000 for ten minutes, stores that period and clears the bypass.
    ''' </summary>
    Public Property LogoutTime() As Integer
        Get
            If Me.bypass_timeout Then
                Return 0
            End If

            Return CInt(Me.timeout_period_ms)
        End Get
        Set(value As Integer)
            If value <= 0 Then
                Me.timeout_period_ms = Integer.MaxValue
                Me.bypass_timeout = True
                Return
            End If

            Me.timeout_period_ms = value

            If Me.bypass_timeout = True Then
                Me.bypass_timeout = False
            End If
        End Set
    End Property

    Public ReadOnly Property BypassTimeout As Boolean
        Get
            Return bypass_timeout
        End Get
    End Property

    ''' <summary>
    ''' Permission check that runs on the calling thread and may show the login dialog there. An
    ''' expired session clears the user and raises LoggedInUserChanged. A live session is reloaded
    ''' through GetUser, so recent permission changes apply. If there is then no user, or the
    ''' challenge fails, the answer comes from frmLoginLocal.DisplayForm. Otherwise the challenge
    ''' result is returned. Unlike HasPermissions, it reloads the user even while the timeout is
    ''' bypassed, and it passes Nothing as the form.
    ''' </summary>
    Public Function HasPermissionsBlocking(permissionname As String, form As Form) As Boolean
        If Me.LoggedInUser IsNot Nothing Then
            If Me.bypass_timeout = False AndAlso Me.LoggedInUser.HasTimedOut(Me.timeout_period_ms) = True Then
                'Clean out the logged in user, the session is no longer valid
                Me.LoggedInUser = Nothing
                RaiseEvent LoggedInUserChanged()
            Else
                Me.LoggedInUser = GetUser(Me.LoggedInUser.Username)
            End If
        End If

        If (Me.LoggedInUser Is Nothing OrElse Me.LoggedInUser.ChallengePermissions(permissionname) = False) Then
            Dim f As New frmLoginLocal

            Return f.DisplayForm(permissionname, Nothing)
        ElseIf Me.LoggedInUser Is Nothing Then
            Return False
        Else
            Return Me.LoggedInUser.ChallengePermissions(permissionname)
        End If
    End Function

    ''' <summary>
    ''' Runs the same steps as HasPermissionsBlocking inside Task.Run, so LoggedInUserChanged
    ''' handlers and the login dialog start on a thread-pool thread. While the timeout is bypassed,
    ''' the stored user is kept as is, with no GetUser round trip.
    ''' </summary>
    Public Async Function HasPermissions(permissionname As String, form As Form) As Task(Of Boolean)
        Return Await Task.Run(Function()
                                  If Me.LoggedInUser IsNot Nothing Then
                                      If Me.bypass_timeout = False AndAlso Me.LoggedInUser.HasTimedOut(Me.timeout_period_ms) = True Then
                                          'Clean out the logged in user, the session is no longer valid
                                          Me.LoggedInUser = Nothing
                                          RaiseEvent LoggedInUserChanged()
                                      ElseIf Me.bypass_timeout Then
                                          'If we are in a bypass state, don't try to lookup the user again.
                                      Else
                                          Me.LoggedInUser = GetUser(Me.LoggedInUser.Username)
                                      End If
                                  End If

                                  If (Me.LoggedInUser Is Nothing OrElse Me.LoggedInUser.ChallengePermissions(permissionname) = False) Then
                                      Dim f As New frmLoginLocal

                                      Return f.DisplayForm(permissionname, form)
                                  ElseIf Me.LoggedInUser Is Nothing Then
                                      Return False
                                  Else
                                      Return Me.LoggedInUser.ChallengePermissions(permissionname)
                                  End If
                              End Function)
    End Function

    ''' <summary>
    ''' Whether the logged-in user holds the permission, asking for a login as HasPermissions does.
    ''' </summary>
    Public Shared Function CheckLoggedInUsersAccess(permissionname As String) As Task(Of Boolean)
        Return getInstance().HasPermissions(permissionname, Nothing)
    End Function

    ''' <summary>
    ''' Goes to the SQLite connector in either Mode.
    ''' </summary>
    Public Sub PrepForBackupSecurityDB()
        SQLiteSecurityConnector.getInstance().PrepForBackup()
    End Sub

    ''' <summary>
    ''' Logs the change at db_initialization level and then raises LoggedInUserChanged. A failure
    ''' while logging is caught, so the event is still raised.
    ''' </summary>
    Public Sub SetLoggedInUser(cu As BeltadorUser)
        LoggedInUser = cu
        Try
            SecurityLog("Security - Logged in user changed to '" & LoggedInUserName & "'", LogItem.BeltadorEvents.db_initialization)
        Catch ex As Exception

        End Try
        RaiseEvent LoggedInUserChanged()
    End Sub

    ''' <summary>
    ''' Checks the JustLogin permission, so a missing or timed-out user is shown the login dialog.
    ''' It returns whatever HasPermissions returns.
    ''' </summary>
    Public Function Login(form As Form) As Task(Of Boolean)
        Return Task.Run(Async Function()
                            Dim frmlogin As New frmLoginLocal

                            Return Await Me.HasPermissions("JustLogin", form)
                        End Function)

    End Function

    ''' <summary>
    ''' Acts only when the message display reports Yes: it then clears the user, logs, raises
    ''' LoggedInUserChanged and returns True. Any other result returns False and leaves the user in
    ''' place.
    ''' </summary>
    Public Function Logout(form As Form) As Boolean
        Dim frmlogout As Form = New MessageDisplay("Are you sure you want to logout?", Theme.Themes.Question, ButtonType.YesNo, Nothing)
        If frmlogout.DialogResult = DialogResult.Yes Then
            LoggedInUser = Nothing

            SecurityLog("The user has logged out.", LogItem.BeltadorEvents.db_initialization)
            RaiseEvent LoggedInUserChanged()
            Return True
        End If
        Return False
    End Function


    ''' <summary>
    ''' Records a permission name that a check did not find. Local adds it to the SQLite store.
    ''' Remote sends SecurityPermissionNotFound with a fresh GUID and ignores the reply.
    ''' </summary>
    Public Sub PermissionWasNotPresent(permissionname As String)
        If lMode = Location_Mode.Local Then
            SQLiteSecurityConnector.getInstance().NewPermission(permissionname)
        ElseIf lMode = Location_Mode.Remote Then
            Dim response As String = CStr(WriteAndGetResult(String.Format("SecurityPermissionNotFound?PERMISSION={0}&GUID={1}", permissionname, Guid.NewGuid.ToString), GetType(String).ToString))
        End If
    End Sub


    ''' <summary>
    ''' Queues BlockingAttemptStaticLogin on the thread pool and returns at once. Callers learn of a
    ''' success only through LoggedInUserChanged.
    ''' </summary>
    Public Sub UnBlockingAttemptStaticLogin(username As String, password As String)
        ThreadPool.QueueUserWorkItem(New Threading.WaitCallback(Sub(o) Me.BlockingAttemptStaticLogin(username, password)))
    End Sub

    ''' <summary>
    ''' Logs a user in without the dialog. A session must start (Local counts as started), the user
    ''' must be found, and the password must pass IsValidLogin. Any failed step returns quietly and
    ''' leaves the current user unchanged. Exceptions are logged as critical errors.
    ''' </summary>
    Public Sub BlockingAttemptStaticLogin(username As String, password As String)
        Try
            Dim sr As SecurityManager.SessionResponse = SecurityManager.getInstance().StartSecureSession(username, password)

            If sr.ResponseCode <> SessionTypes.Local AndAlso sr.ResponseCode <> SessionTypes.Remote_Successful Then
                Return
            End If

            Dim user As BeltadorUser = SecurityManager.getInstance().GetUser(username)

            If user Is Nothing Then
                Return
            End If

            If user.IsValidLogin(username, password) = False Then
                Return
            End If

            SecurityManager.getInstance().SetLoggedInUser(user)
            ' Set after SetLoggedInUser, so handlers of the event it raises still see the bypass
            ' off. From here on, this login never times out.
            bypass_timeout = True
        Catch ex As Exception
            SecurityLog("Failed to Static Login.", LogItem.BeltadorEvents.critical_error)
        End Try
    End Sub

    ''' <summary>
    ''' Local writes to the application log at Maintenance level. Remote builds a GET URL to the
    ''' engine's LOG endpoint carrying the message, the machine name, the application's assembly
    ''' name and the event number, then sends it from the thread pool. The reply is parsed and
    ''' discarded and errors are swallowed, so the caller neither waits for nor sees the outcome.
    ''' </summary>
    Public Sub SecurityLog(sMessage As String, iLevel As LogItem.BeltadorEvents)
        If Me.Mode = Location_Mode.Local Then
            Log.GetInstance().AddLogItem(sMessage, iLevel, LogLevel.Maintenance)
        ElseIf Me.Mode = Location_Mode.Remote Then
            Dim remoteServerLogStatus As String = ""

            remoteServerLogStatus = "http://" & sRemoteHost & ":" & iRemotePort & "/LOG?MESSAGE=" & sMessage & " From: '" & My.Computer.Name & "' of '" & My.Application.Info.AssemblyName & "'&EVENT=" & CInt(iLevel)

            'Since this is just a logging function we may as well just fire and forget.
            Threading.ThreadPool.QueueUserWorkItem(Sub(state)

                                                       Try
                                                           Using wClient As New WebClient()
                                                               Dim xml As System.Xml.XmlReader = System.Xml.XmlReader.Create(New StringReader(wClient.DownloadString(remoteServerLogStatus)))
                                                               Dim logResult As New DataSet()
                                                               logResult.ReadXml(xml)
                                                           End Using
                                                       Catch ex As Exception

                                                       End Try
                                                   End Sub)
        End If
    End Sub

    ''' <summary>
    ''' One-off check of a user's password and permission against the engine that leaves the stored
    ''' login alone. It refreshes AssemblyVersion from the status page, opens a non-persistent
    ''' session whose key stays in a local variable, and loads the user with that key. Admins pass
    ''' every check. Otherwise the permission must exist on the user and pass ChallengePermissions.
    ''' An unreachable status page, no session reply or a failed login all give False.
    ''' </summary>
    Public Function CheckUserPermissions_NoPersistence(user As String, password As String, permissions As String) As Boolean
        Dim bUserHasPermissions As Boolean = False

#Region "Verify Engine Version for Version Based Encryption of password"
        Dim statusUrl As String = ""
        ' VersionString sends this program's own major.minor.build, and the engine answers with
        ' its own version.
        statusUrl = "http://" & sRemoteHost & ":" & iRemotePort & "/Status?Type=DASHBOARD&AssemblyVersion=" & VersionString()
        Try

            Using wClient As New WebClient()
                Dim xml As System.Xml.XmlReader = System.Xml.XmlReader.Create(New StringReader(wClient.DownloadString(statusUrl)))
                Dim status As New DataSet()
                status.ReadXml(xml)
                If CInt(status.Tables(0).Rows(0)("ResponseStatus")) = 1 AndAlso CStr(status.Tables(0).Rows(0)("ObjectData")).StartsWith("StatusMessageResponse") Then
                    Dim sClean As String = status.Tables(0).Rows(0)("ObjectData")
                    Select Case sClean
                        Case Else
                            ' The engine version is expected in the last &-separated field,
                            ' written as Name:Value. For ObjectData ending in
                            ' &AssemblyVersion:3.0.1100, that field splits into AssemblyVersion
                            ' and 3.0.1100, and the second part becomes the new AssemblyVersion.
                            ' Any other last field leaves it unchanged.
                            Dim responseFields As String() = sClean.Split("&")
                            Dim versionPart As String = responseFields(responseFields.Length - 1)
                            Dim versionField As String() = versionPart.Split(":")
                            Select Case versionField(0)
                                Case "AssemblyVersion"
                                    AssemblyVersion = versionField(1)
                                Case Else
                            End Select
                    End Select
                End If
            End Using
        Catch ex As Exception
            Return bUserHasPermissions
        End Try
#End Region

        'Get a session token
        Dim response As String = WriteAndGetResult(String.Format("SecurityStartSession?NONPERSISTENT=True&GUID={0}", Guid.NewGuid.ToString), GetType(String).ToString)

        ' Stays empty when the reply lacks the VALID: prefix. GetUser then sends no key of its
        ' own, and WriteAndGetResult falls back to the stored sSessionKey.
        Dim cSessionKey As String = ""

        If response Is Nothing Then
            Return bUserHasPermissions
        End If

        If response.StartsWith("VALID:") Then
            response = response.Replace("VALID:", "")
            cSessionKey = response
        End If

        'Session Started Successfully
        Dim du As BeltadorUser = GetUser(user, cSessionKey)

        ' In Remote mode, GetUser returns a placeholder named NotAUser instead of Nothing when the
        ' engine sends no user, so this password check decides the outcome.
        If du.IsValidLogin(user, password) Then
            If du.IsAdmin Then
                bUserHasPermissions = True
            ElseIf du.HasPermission(permissions) = True Then 'If the directed permission exists
                bUserHasPermissions = du.ChallengePermissions(permissions) 'Then see if the user, or the users groups challenge
            Else

                ' A missing permission is reported to the engine only when a persistent session
                ' key is already stored.
                If sSessionKey.Equals(String.Empty) = False Then
                    PermissionWasNotPresent(permissions)
                End If
            End If
        Else
            Return bUserHasPermissions 'Exit early, don't let a non-valid login keep us logged in
        End If

        Return bUserHasPermissions
    End Function

    Private Sub NegotiateHMISessionNoUser()

    End Sub

    ''' <summary>
    ''' Keeps the socket to the engine open. When already connected to the same host and port, it
    ''' does nothing. When connected elsewhere, it calls ResetForRemote, which can log the user out,
    ''' and reconnects. It prefers to bind the local end to an IPv4 address of this machine that
    ''' also appears in the DNS entry for the remote host; the last such address found wins, else
    ''' the system picks. It connects with 30000 ms send and receive timeouts and, for builds below
    ''' 5, wraps the stream in SSL authenticated against the host name. Failures are logged, not
    ''' thrown.
    ''' </summary>
    Private Sub TryConnection()

        For i As Integer = 0 To 0
            If RemoteSecurityConnection.Connected = True Then
                If iConnectedPort = iRemotePort AndAlso sRemoteHost = sConnectedHost Then
                    Exit For
                End If

                Me.ResetForRemote()
            End If

            If i > 0 Then
                Dim sleepInterval As Int32 = 500 'Exponentially backoff.
                Dim tbase As Int32 = 1000 'Wait at least 1 second
                If i < 16 Then
                    sleepInterval = CInt(tbase * 2 ^ i)
                End If

                If sleepInterval > 30000 Then
                    sleepInterval = 30000
                End If
                Try
                    System.Threading.Thread.Sleep(sleepInterval)
                Catch exThread As Threading.ThreadInterruptedException
                    Return
                End Try
            End If

            Try
                ' Recorded before connecting, so the comparison at the top of the next call uses
                ' the target of this attempt even if the attempt fails.
                sConnectedHost = sRemoteHost
                iConnectedPort = iRemotePort

                Try
                    Try
                        Dim bindIP As String = ""
                        Dim localDNS = System.Net.Dns.GetHostEntry(sRemoteHost)
                        For Each n As System.Net.NetworkInformation.UnicastIPAddressInformationCollection In (From nic As NetworkInterface In NetworkInterface.GetAllNetworkInterfaces Select nic.GetIPProperties().UnicastAddresses).ToArray
                            For Each addr As System.Net.NetworkInformation.UnicastIPAddressInformation In n
                                If addr.Address.AddressFamily = System.Net.Sockets.AddressFamily.InterNetwork AndAlso localDNS.AddressList.Contains(addr.Address) Then
                                    bindIP = addr.Address.ToString
                                End If
                            Next
                        Next

                        If bindIP IsNot String.Empty Then
                            RemoteSecurityConnection = New TcpClient(New System.Net.IPEndPoint(System.Net.IPAddress.Parse(bindIP), 0))
                        Else
                            RemoteSecurityConnection = New TcpClient()
                        End If
                    Catch ex As Exception
                        RemoteSecurityConnection = New TcpClient()
                    End Try
                    RemoteSecurityConnection.ReceiveTimeout = 30000
                    RemoteSecurityConnection.SendTimeout = 30000

                    RemoteSecurityConnection.Connect(sRemoteHost, iRemotePort)

                    ' Same rule as in WriteAndGetResult: engine builds below 5 use the SSL socket
                    ' protocol.
                    If New Version(AssemblyVersion).Build < 5 Then
                        ConnectionStream = New SslStream(RemoteSecurityConnection.GetStream(), False, AddressOf AcceptUserCertificates, Nothing)

                        CType(ConnectionStream, SslStream).AuthenticateAsClient(sRemoteHost)
                    Else
                        ConnectionStream = RemoteSecurityConnection.GetStream

                    End If
                Catch ex As Exception
                    SecurityLog("Security failed to establish and authenticate secure connection. " & ex.Message & ".", LogItem.BeltadorEvents.critical_error)
                End Try
            Catch ex As SocketException
                SecurityLog("Security SSL Socket through an exception. " & ex.Message & ".", LogItem.BeltadorEvents.critical_error)
            Catch ex As ObjectDisposedException
                SecurityLog("Security through an exception during connection read. " & ex.Message & ".", LogItem.BeltadorEvents.critical_error)
            End Try
        Next
        Return
    End Sub

    'Accept the cert only where it validates for the remote host
    Private Function AcceptUserCertificates(sender As Object, certification As System.Security.Cryptography.X509Certificates.X509Certificate,
                                                    chain As System.Security.Cryptography.X509Certificates.X509Chain,
                                                    sslPolicyErrors As System.Net.Security.SslPolicyErrors) As Boolean

        ' Used as the SslStream validation callback. Any SslPolicyErrors flag, such as a name
        ' mismatch or an untrusted chain, makes AuthenticateAsClient throw, and TryConnection logs
        ' that.
        Return sslPolicyErrors = System.Net.Security.SslPolicyErrors.None
    End Function

    ''' <summary>
    ''' Frames one socket command after making sure the connection is up; if the socket is still not
    ''' connected, nothing is sent. For example, GET /SecurityGetGroupList?GUID=g with stored key k
    ''' becomes GET /SecurityGetGroupList?GUID=g&amp;SESSIONKEY=k&amp;KEEPALIVE=1. Everything after
    ''' the first space is then escaped and the terminator is added.
    ''' </summary>
    Private Sub WriteRequest(command As String)
        TryConnection()
        If Me.RemoteSecurityConnection.Connected Then
            Dim wCommand As String = command

            'This means we haven't JoinedHMISession
            If wCommand.Contains("SESSIONKEY") OrElse sSessionKey = "" OrElse wCommand.Contains("SecurityStartSession") = True Then
            Else
                wCommand = wCommand & "&SESSIONKEY=" & Me.sSessionKey
            End If

            If wCommand.Contains("KEEPALIVE") = False Then
                wCommand = wCommand & "&KEEPALIVE=1"
            End If

            ' Split at the first space only, so the verb stays as it is and only the path and
            ' query are escaped. Callers must pass "VERB path" with a space.
            Dim splitStart As String() = wCommand.Split({" "c}, 2)
            wCommand = splitStart(0) & " " & AlveZa.[Global].Functions.DataservEscapeUriString(splitStart(1)) & COMMAND_TERMINATOR

            Dim wArray As Byte() = System.Text.Encoding.UTF8.GetBytes(wCommand)
            Try
                ConnectionStream.Write(wArray, 0, wArray.Length)
            Catch ex As IOException
                SecurityLog("Security failed to write to socket. " & ex.Message & ".", LogItem.BeltadorEvents.critical_error)
            Catch ex As InvalidOperationException
                SecurityLog("Security failed to write to socket. " & ex.Message & ".", LogItem.BeltadorEvents.critical_error)
                ConnectionStream.Close()
                RemoteSecurityConnection.Close()
                TryConnection()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Reads engine replies from the socket and returns each complete BeltaDor_Response element,
    ''' also placing the list in the ByRef argument. It waits until no other read is running and the
    ''' stream can read, then waits up to 3000 ms for data. If none arrives and no leftover text is
    ''' pending, it returns Nothing. The bytes gathered are decoded as UTF-8 and split into complete
    ''' responses. An incomplete tail goes to PartialResponse, and reading repeats while that tail
    ''' holds non-whitespace text. Read errors close the socket and return Nothing.
    ''' </summary>
    Private Function GetResponse(ByRef response As List(Of String)) As List(Of String)
        TryConnection()

        Dim wResponse As List(Of String) = Nothing
        ' New Byte(130000) sets the upper bound, so the buffer holds 130001 bytes.
        Dim buffer As Byte() = New Byte(130000) {}
        Dim subResponse As New List(Of Byte)

        Try
            ' Keeps calling TryConnection until a stream exists.
            Do While Me.ConnectionStream Is Nothing
                TryConnection()
            Loop
            ' Random.Next excludes its upper bound, so each pause lasts 250 to 999 ms.
            Do While Me.ConnectionBusy OrElse ConnectionStream.CanRead = False
                System.Threading.Thread.Sleep(ran.Next(250, 1000))
            Loop

            ConnectionBusy = True

            Do
                Dim iar As IAsyncResult = Me.ConnectionStream.BeginRead(buffer, 0, buffer.Length, Nothing, Nothing)
                Dim br As System.Threading.WaitHandle = iar.AsyncWaitHandle
                Dim bSignaled As Boolean = br.WaitOne(3000, True)
                br.Close()

                If bSignaled Then
                    'There is data to attempt to process!
                    Try
                        Dim bytes As Integer

                        Try
                            Do  'Footprint issue, the buffer needs to hold the entire response, no reason to ever continue reading, just dump out the data.
                                bytes = Me.ConnectionStream.EndRead(iar)

                                For i As Integer = 0 To bytes - 1
                                    subResponse.Add(buffer(i))
                                Next

                                buffer = New Byte(130000) {}

                                ' Reading continues only while one read fills the whole buffer. A
                                ' shorter read ends the reply.
                                If bytes >= buffer.Length Then
                                    'There may be more data to read, buffer is full.
                                    iar = Me.ConnectionStream.BeginRead(buffer, 0, buffer.Length, Nothing, Nothing)
                                    br = iar.AsyncWaitHandle
                                    bSignaled = br.WaitOne(30000, True)
                                    br.Close()
                                End If

                            Loop While bytes >= buffer.Length

                            buffer = subResponse.ToArray

                            ' EndRead returns zero when the other end has closed the stream.
                            If bytes = 0 Then
                                SecurityLog("Security response read was empty for some reason.", LogItem.BeltadorEvents.critical_error)


                                ConnectionBusy = False
                                Return Nothing
                            End If


                        Catch ex As System.IO.IOException
                            SecurityLog("Security failed to read from socket. " & ex.Message & ".", LogItem.BeltadorEvents.critical_error)


                            ConnectionStream.Close()
                            RemoteSecurityConnection.Close()

                            ConnectionBusy = False

                            Return Nothing
                        Catch ex As ObjectDisposedException
                            SecurityLog("Security failed to read from socket. " & ex.Message & ".", LogItem.BeltadorEvents.critical_error)


                            ConnectionBusy = False
                            Return Nothing
                        End Try

                        Dim sResp As String = System.Text.Encoding.UTF8.GetString(buffer, 0, buffer.Length)

                        Dim responses As New StringBuilder

                        Dim responseArray As New List(Of String)

                        Dim sRespArray As String = sResp

                        Dim cCharacters As Char() = sRespArray.ToArray

                        Dim curseek As Integer = 0
                        ' Example: the text <BeltaDor_Response>…</BeltaDor_Response> followed by
                        ' two CRLFs. Complete_Response + 20 points just past the 20-character
                        ' closing tag, so the first pass takes the element without the trailing
                        ' blank line. The next pass finds no tags and puts the two CRLFs into the
                        ' partial text, which trims to empty, so the outer loop ends. A start tag
                        ' with no closing tag yet keeps everything from that start tag as partial
                        ' text.
                        Do While curseek <= sRespArray.Length
                            Dim Start_SEnq As Integer = sRespArray.IndexOf("<BeltaDor_Response>", curseek)
                            Dim Complete_Response As Integer = sRespArray.IndexOf("</BeltaDor_Response>" & vbCrLf & vbCrLf, curseek)
                            If Start_SEnq >= 0 AndAlso Complete_Response = -1 Then
                                'We have a partial message...more will come soon
                                Dim partialMessage As String = sRespArray.Substring(Start_SEnq)
                                responses.Append(partialMessage)
                                curseek = sRespArray.Length + 1
                                Exit Do
                            ElseIf Complete_Response = -1 AndAlso Start_SEnq = -1 Then
                                'We have a partial message...more will come soon
                                Dim partialMessage As String = sRespArray.Substring(curseek)
                                responses.Append(partialMessage)
                                curseek = sRespArray.Length + 1
                                Exit Do
                            Else
                                'We have a complete message
                                Dim complete As String = sRespArray.Substring(Start_SEnq, (Complete_Response + 20) - Start_SEnq)
                                responseArray.Add(complete)
                                curseek = Complete_Response + 20
                            End If
                        Loop

                        curseek = 0

                        ' Replaces the earlier leftover text rather than adding to it.
                        PartialResponse = responses.ToString

                        response = responseArray
                        wResponse = New List(Of String)(responseArray)
                        'If we are expecting 2 or more commands back, they are not necessarily going to be read in a full assumed list.. perhaps partial, and maybe split across chunks of data due to the MTU settings on the servers
                    Catch ex As Exception
                        SecurityLog("Security exception thrown on BeginRead in ResponseFromDSE. " & ex.Message & ".", LogItem.BeltadorEvents.critical_error)
                        response = Nothing
                        MsgBox(ex.Message & vbCrLf & ex.StackTrace)
                        ConnectionBusy = False
                        Return Nothing
                    End Try
                End If
            Loop While PartialResponse.Trim <> ""
            ConnectionBusy = False

            TryConnection()
        Catch ex As Exception

            MsgBox(ex.ToString)

            ConnectionBusy = False
            SecurityLog(String.Format("Security Read Response Error: {0} @ {1}", ex.Message, ex.StackTrace), LogItem.BeltadorEvents.critical_error)
            'Something didn't work as expected...
            ResetForRemote()
            Return Nothing
        End Try
        Return wResponse
    End Function

    ''' <summary>
    ''' Picks the first usable object out of the framed XML replies. A response with ObjectClass
    ''' System.String is returned at once if a string was expected, and gives Nothing otherwise,
    ''' without checking which request it answers. Any other class must equal the expected type
    ''' name, and its OriginalRequest must contain the expected command. Its ObjectData is then
    ''' Base64-deserialized; on failure this is logged and Nothing is returned. Responses matching
    ''' neither case are skipped, and no match gives Nothing.
    ''' </summary>
    Private Function ProcessResponse(responses As List(Of String), expectedcommand As String, expectedtype As String) As Object
        If responses IsNot Nothing AndAlso responses.Count > 0 Then
            For Each response In responses
                Dim extxml As XDocument = XDocument.Parse(response)
                For Each c In extxml.Root.Elements("Response")
                    If extxml.Root.Elements("Response").Count > 1 Then
                        MsgBox("more than 1 response.")
                    End If

                    Dim originalrequest As String = c.Elements("OriginalRequest").Value
                    Dim oClass As String = c.Elements("ObjectClass").Value
                    Dim oData As Object = Nothing
                    If oClass = "System.String" Then
                        oData = c.Elements("ObjectData").Value

                        If expectedtype = "System.String" Then
                            Return oData
                        Else
                            Return Nothing
                        End If
                    ElseIf originalrequest.Contains(expectedcommand) AndAlso oClass = expectedtype Then
                        'This is the right type of object coming back
                        'Try and deserialize it
                        Try
                            oData = AlveZa.[Global].Functions.DeserializeFromBase64(c.Elements("ObjectData").Value)
                        Catch ex As Exception
                            SecurityLog("Security failed to process response object from engine. " & ex.Message & ".", LogItem.BeltadorEvents.critical_error)
                        End Try
                        Return oData
                    End If
                Next
            Next
        Else
            Return Nothing
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Sends one engine command and returns the decoded result, or Nothing. expectedtype is a full
    ''' type name; for example, GetType(String).ToString gives System.String. Below build 5, the
    ''' command goes over the socket as GET /command, and the reply passes through GetResponse and
    ''' ProcessResponse, with the part before ? as the expected command. Otherwise the session key
    ''' is added as in WriteRequest, the whole command is escaped with Uri.EscapeDataString, and the
    ''' HTTP reply is read into a DataSet with 10000 as the last argument.
    ''' </summary>
    Public Function WriteAndGetResult(command As String, expectedtype As String) As Object
        'Must add & Escape the URI
        If New Version(AssemblyVersion).Build < 5 Then

            Dim expectedcommand As String = command.Split("?")(0)

            WriteRequest(String.Format("GET /{0}", command))

            Dim responses As New List(Of String)

            responses = GetResponse(responses)

            Return ProcessResponse(responses, expectedcommand, expectedtype)
        Else

            Dim ds As New DataSet
            Dim cCommand As String = command
            Dim oResult As Object = Nothing

            If cCommand.Contains("SESSIONKEY") OrElse sSessionKey = "" OrElse cCommand.Contains("SecurityStartSession") = True Then
            Else
                cCommand = cCommand & "&SESSIONKEY=" & Me.sSessionKey
            End If

            cCommand = Uri.EscapeDataString(cCommand)
            Try
                Try
                    ' The schema describes one Response row that includes ResponseStatus,
                    ' ObjectClass and ObjectData, so row 0 of table 0 below holds the reply.
                    ds.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""BeltaDor_Response"">    <xs:complexType>      <xs:sequence>        <xs:element name=""Response"">          <xs:complexType>            <xs:sequence>              <xs:element name=""OriginalRequest"" type=""xs:string"" />              <xs:element name=""RequestGUID"" type=""xs:string"" />              <xs:element name=""ResponseStatus"" type=""xs:int"" />              <xs:element name=""ObjectClass"" type=""xs:string"" nillable=""true"" />              <xs:element name=""ObjectVersion"" type=""xs:decimal"" nillable=""true"" />              <xs:element name=""ObjectData"" type=""xs:string"" />              <xs:element name=""ObjectCompressed"" type=""xs:boolean"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))
                    ds.ReadBeltadorEngineXMLFromHttp(sRemoteHost, iRemotePort, cCommand, 10000)
                Catch ex As Exception
                    SecurityLog("Attempted ReadBeltadorXML, unable to obtain result", LogItem.BeltadorEvents.critical_error)
                    Return Nothing
                End Try
                Dim oClass As String = CStr(ds.Tables(0).Rows(0)("ObjectClass"))
                ' A ResponseStatus of 1 means success. Any other value shows a message box with
                ' ObjectData and returns Nothing. On success, a class that differs from
                ' expectedtype also ends in Nothing, and String replies are handled as in
                ' ProcessResponse.
                If ds.Tables(0).Rows(0)("ResponseStatus") = 1 Then  'Good to go, do we need to Deserialize?

                    If oClass = "System.String" Then
                        'Don't even try to deserialize it
                        oResult = ds.Tables(0).Rows(0)("ObjectData")
                        If expectedtype = "System.String" Then
                            Return oResult
                        Else
                            Return Nothing
                        End If
                    ElseIf oClass <> expectedtype Then
                        'wrong type, don't try and process it
                    Else
                        'This is the right type of object coming back
                        'Try and deserialize it
                        Try
                            oResult = AlveZa.[Global].Functions.DeserializeFromBase64(CStr(ds.Tables(0).Rows(0)("ObjectData")))
                        Catch ex As Exception
                            SecurityLog("Security failed to process response object from engine. " & ex.Message & ".", LogItem.BeltadorEvents.critical_error)
                        End Try
                        Return oResult
                    End If
                Else  'Not Good, something blew up on the engine
                    MsgBox(String.Format("Failed to command '{0}' Failed.", cCommand) & vbCrLf & " Dataset: " & ds.Tables(0).Rows(0)("ObjectData"), MsgBoxStyle.Exclamation, "Write Failure")

                End If
            Catch ex As Exception
                MsgBox(String.Format("Failed Issuing Command: '{0}'\nEx:{1}", command, ex.Message), MsgBoxStyle.Exclamation, "Write Failure")
            End Try
            Return oResult
        End If
    End Function

    ''' <summary>
    ''' Logs the reset, ignoring any failure to log. Unless the timeout is bypassed, it logs the
    ''' user out. It closes the stream and socket when the socket is connected, and the next socket
    ''' command reconnects through TryConnection.
    ''' </summary>
    Public Sub ResetForRemote()
        Try
            SecurityLog("Security connection being explicitly reset.", LogItem.BeltadorEvents.db_initialization)
        Catch ex As Exception

        End Try
        'Log Anyone who is using us out, and then reset everything.
        If Me.bypass_timeout = False Then
            LoggedInUser = Nothing
            RaiseEvent LoggedInUserChanged()
        End If

        If RemoteSecurityConnection.Connected Then
            ConnectionStream.Close()
            RemoteSecurityConnection.Close()
        End If
    End Sub

    ''' <summary>
    ''' Local asks the SQLite store. Remote asks the engine and substitutes an empty
    ''' PermissionLevels when nothing comes back, and any other Mode value also gives an empty set.
    ''' The body has no Await, so it runs to completion on the calling thread before the task is
    ''' returned.
    ''' </summary>
    Public Async Function GetUserPermissions(username As String) As Task(Of PermissionLevels)
        Dim pl As PermissionLevels = Nothing
        If lMode = Location_Mode.Local Then
            pl = SQLiteSecurityConnector.getInstance().GetUserPermissions(username)

        ElseIf lMode = Location_Mode.Remote Then

            Dim tpl As PermissionLevels = DirectCast(WriteAndGetResult(String.Format("SecurityGetPermissionsForUser?USERNAME={0}&GUID={1}", username, Guid.NewGuid.ToString), GetType(PermissionLevels).ToString), PermissionLevels)
            If tpl Is Nothing Then  'Nothing was returned from the Remote DSE
                Return New PermissionLevels
            Else
                Return tpl
            End If
        Else
            Return New PermissionLevels
        End If
        Return pl
    End Function

    ''' <summary>
    ''' Group counterpart of GetUserPermissions, with the same fallbacks to an empty
    ''' PermissionLevels.
    ''' </summary>
    Public Async Function GetGroupPermissions(groupname As String) As Task(Of PermissionLevels)
        Dim pl As PermissionLevels = Nothing
        If lMode = Location_Mode.Local Then
            pl = SQLiteSecurityConnector.getInstance().GetGroupPermissions(groupname)

        ElseIf lMode = Location_Mode.Remote Then


            Dim tpl As PermissionLevels = DirectCast(WriteAndGetResult(String.Format("SecurityGetPermissionsForGroup?GROUPNAME={0}&GUID={1}", groupname, Guid.NewGuid.ToString), GetType(PermissionLevels).ToString), PermissionLevels)
            If tpl Is Nothing Then  'Nothing was returned from the Remote DSE
                Return New PermissionLevels
            Else
                Return tpl
            End If
        Else
            Return New PermissionLevels
        End If
        Return pl
    End Function

    ''' <summary>
    ''' Local first tries SytanixCustomizationGetUser, blocking on its task through .Result, and
    ''' falls back to the SQLite login object. Remote sends SecurityUserRequest and adds SESSIONKEY
    ''' only when one is passed, which also stops WriteAndGetResult from appending the stored key.
    ''' If there is no reply, or Mode is neither value, the result is a placeholder named NotAUser
    ''' with an empty PermissionLevels.
    ''' </summary>
    Public Function GetUser(username As String, Optional ByVal SessionKey As String = "") As BeltadorUser
        If lMode = Location_Mode.Local Then
            Dim cu As BeltadorUser = SytanixCustomizationGetUser(username).Result
            If cu Is Nothing Then
                cu = SQLiteSecurityConnector.getInstance().CreateLoginObject(username)
            End If

            Return cu
        ElseIf lMode = Location_Mode.Remote Then

            Dim u As BeltadorUser = DirectCast(WriteAndGetResult(String.Format("SecurityUserRequest?USERNAME={0}&GUID={1}{2}", username, Guid.NewGuid.ToString, IIf(SessionKey.Equals(String.Empty) = False, String.Format("&SESSIONKEY={0}", SessionKey), "")), GetType(BeltadorUser).ToString), BeltadorUser)

            If u Is Nothing Then
                Return New BeltadorUser("NotAUser", "", "", False, New PermissionLevels)
            Else
                'Call into the permissions caller to cause the check expiration to run.
                Dim returnUser As BeltadorUser = u
                returnUser.ChallengePermissions("JustLogin")

                Return returnUser
            End If
        Else
            Return New BeltadorUser("NotAUser", "", "", False, New PermissionLevels)
        End If
    End Function

    ''' <summary>
    ''' Drops the revision; for example, 3.0.1100.7 becomes 3.0.1100.
    ''' </summary>
    Public Function VersionString() As String
        Dim ver As Version = Reflection.Assembly.GetEntryAssembly().GetName().Version
        Return String.Format("{0}.{1}.{2}", ver.Major, ver.Minor, ver.Build)
    End Function

#Region "User Management"
    Public Structure SessionResponse
        Public ResponseCode As SecurityManager.SessionTypes
        Public ResponseMessage As String
    End Structure
    ''' <summary>
    ''' Local means no session is needed. BlockingAttemptStaticLogin treats both Local and
    ''' Remote_Successful as success.
    ''' </summary>
    Public Enum SessionTypes
        Local = -1
        Error_Code = 0
        Remote_Successful = 1
        Remote_Failure = 2
    End Enum

    ''' <summary>
    ''' Local returns SessionTypes.Local at once. Remote resets the connection, refreshes
    ''' AssemblyVersion from the status page, then sends SecurityStartSession with the user name and
    ''' a password encoded for that build. A reply starting VALID: stores the rest as sSessionKey
    ''' and returns Remote_Successful. Any other reply text becomes the message, with
    ''' Remote_Failure. An unreachable status page or no reply returns Error_Code with an
    ''' explanatory message.
    ''' </summary>
    Public Function StartSecureSession(username As String, password As String) As SessionResponse
        Dim sr As SessionResponse
        sr.ResponseCode = SessionTypes.Error_Code
        sr.ResponseMessage = ""
        If lMode = Location_Mode.Local Then
            'No Need for SessionKey local.
            sr.ResponseCode = SessionTypes.Local
            sr.ResponseMessage = "This SecurityManager does Not need a SessionKey, it Is a local session."
            Return sr
        ElseIf lMode = Location_Mode.Remote Then
            ResetForRemote()
            'Get a session token, and parent session information from the engine.
            Dim statusUrl As String = ""
            statusUrl = "http://" & sRemoteHost & ":" & iRemotePort & "/Status?Type=DASHBOARD&AssemblyVersion=" & VersionString()
            Try
                Using wClient As New WebClient()
                    Dim xml As XmlReader = XmlReader.Create(New StringReader(wClient.DownloadString(statusUrl)))
                    Dim status As New DataSet()
                    status.ReadXml(xml)
                    If CInt(status.Tables(0).Rows(0)("ResponseStatus")) = 1 AndAlso CStr(status.Tables(0).Rows(0)("ObjectData")).StartsWith("StatusMessageResponse") Then
                        Dim sClean As String = status.Tables(0).Rows(0)("ObjectData")
                        Select Case sClean
                            Case Else
                                Dim responseFields As String() = sClean.Split("&")
                                Dim versionPart As String = responseFields(responseFields.Length - 1)
                                Dim versionField As String() = versionPart.Split(":")
                                Select Case versionField(0)
                                    Case "AssemblyVersion"
                                        AssemblyVersion = versionField(1)
                                    Case Else
                                End Select
                        End Select
                    End If
                End Using
            Catch ex As Exception
                sr.ResponseMessage = "Could not establish connection to Engine, please verify connection details and check if the Engine is running."
                ResetForRemote()

                Return sr
            End Try

            ' Password encoding by engine build: below 5 it is sent as plain text; from 5 to 1087
            ' it is the Encrypt output as is; from 1088 up it is the encrypted text URI-escaped,
            ' with an extra &URI=TRUE. With the default 3.0.6, the Encrypt output is sent
            ' unescaped. IIf evaluates every argument, so Encrypt runs even when plain text is
            ' sent.
            Dim response As String = WriteAndGetResult(String.Format("SecurityStartSession?USERNAME={0}&PASSWORD={1}&GUID={2}&URI=TRUE", username, IIf(New Version(AssemblyVersion).Build < 5, password, IIf(New Version(AssemblyVersion).Build < 1088, Encrypt(password), String.Format("{0}&URI=TRUE", Uri.EscapeDataString(Encrypt(password))))), Guid.NewGuid.ToString), GetType(String).ToString)

            If response Is Nothing Then
                sr.ResponseMessage = " Response Result was Nothing."
                ResetForRemote()

                Return sr
            End If

            If response.StartsWith("VALID:") Then
                response = response.Replace("VALID:", "")
                sSessionKey = response
                'Session Started Successfully
                sr.ResponseMessage = "Session Successfully Started."
                sr.ResponseCode = SessionTypes.Remote_Successful
            Else
                sr.ResponseCode = SessionTypes.Remote_Failure
                sr.ResponseMessage = response
            End If

            Return sr
        Else
            Return sr
        End If
    End Function

    ''' <summary>
    ''' Remote substitutes an empty list when the engine returns nothing, as do the other list
    ''' getters below. Any other Mode value also gives an empty list.
    ''' </summary>
    Public Function GetUsersGroups(username As String) As List(Of String)
        If lMode = Location_Mode.Local Then
            Return SQLiteSecurityConnector.getInstance().GetUsersGroups(username)
        ElseIf lMode = Location_Mode.Remote Then

            Dim cg As List(Of String) = DirectCast(WriteAndGetResult(String.Format("SecurityGetGroupsForUser?USERNAME={0}&GUID={1}", username, Guid.NewGuid.ToString), GetType(List(Of String)).ToString), List(Of String))
            If cg Is Nothing Then
                Return New List(Of String)
            Else
                Return cg
            End If
        Else
            Return New List(Of String)
        End If
    End Function

    Public Function GetUserList() As List(Of BeltadorUser)
        If lMode = Location_Mode.Local Then
            Return SQLiteSecurityConnector.getInstance().GetUserList()
        ElseIf lMode = Location_Mode.Remote Then

            Dim cg As List(Of BeltadorUser) = DirectCast(WriteAndGetResult(String.Format("SecurityGetUserList?GUID={0}", Guid.NewGuid.ToString), GetType(List(Of BeltadorUser)).ToString), List(Of BeltadorUser))
            If cg Is Nothing Then
                Return New List(Of BeltadorUser)
            Else
                Return cg
            End If
        Else
            Return New List(Of BeltadorUser)
        End If
    End Function

    Public Function GetGroupList() As List(Of String)
        If lMode = Location_Mode.Local Then
            Return SQLiteSecurityConnector.getInstance().GetGroupList()
        ElseIf lMode = Location_Mode.Remote Then

            Dim cg As List(Of String) = DirectCast(WriteAndGetResult(String.Format("SecurityGetGroupList?GUID={0}", Guid.NewGuid.ToString), GetType(List(Of String)).ToString), List(Of String))
            If cg Is Nothing Then
                Return New List(Of String)
            Else
                Return cg
            End If
        Else
            Return New List(Of String)
        End If
    End Function

    ''' <summary>
    ''' Remote compares the reply text with True, ignoring case.
    ''' </summary>
    Public Function GetIsUsingCached() As Boolean
        If lMode = Location_Mode.Local Then
            Return CBool(SQLiteSecurityConnector.getInstance().UsingCachedVersion)
        ElseIf lMode = Location_Mode.Remote Then

            Return CStr(WriteAndGetResult(String.Format("SecurityUsingCachedVersion?GUID={0}", Guid.NewGuid.ToString), GetType(String).ToString)).Equals(True.ToString, StringComparison.CurrentCultureIgnoreCase)
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Loads the full user list through GetUserList, which is one engine round trip in Remote mode,
    ''' and compares names with the = operator.
    ''' </summary>
    Public Function UserNameExists(username As String) As Boolean
        For Each u As BeltadorUser In Me.GetUserList
            If u.Username = username Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Local makes up to three store calls and joins their result texts with line breaks: first
    ''' create, then the admin flag if requested, then the descriptor if it is not empty. Remote
    ''' sends one SecurityCreateUser command, with the password encoded by build as in
    ''' StartSecureSession. It returns the engine's text, or Unknown Failure when none comes back.
    ''' </summary>
    Public Function CreateNewUser(username As String, password As String, admin As Boolean, descriptor As String) As String
        Dim retVal As String = ""
        If lMode = Location_Mode.Local Then
            retVal = retVal & SQLiteSecurityConnector.getInstance().NewUser(username, password)
            If admin Then
                retVal = retVal & vbCrLf & SQLiteSecurityConnector.getInstance().UpdateUserAdmin(username, admin)
            End If
            If Not String.IsNullOrEmpty(descriptor) Then
                retVal = retVal & vbCrLf & SQLiteSecurityConnector.getInstance().UpdateUserDescriptor(username, descriptor)
            End If
        ElseIf lMode = Location_Mode.Remote Then

            Dim sCreate As String = CStr(WriteAndGetResult(String.Format("SecurityCreateUser?USERNAME={0}&PASSWORD={1}&ISADMIN={2}&DESCRIPTOR={3}&GUID={4}", username, IIf(New Version(AssemblyVersion).Build < 5, password, IIf(New Version(AssemblyVersion).Build < 1088, Encrypt(password), String.Format("{0}&URI=TRUE", Uri.EscapeDataString(Encrypt(password))))), admin, descriptor, Guid.NewGuid.ToString), GetType(String).ToString))
            If sCreate Is Nothing Then
                Return "Unknown Failure"
            Else
                Return sCreate
            End If

        Else
            Return "Unknown Failure"
        End If
        Return retVal
    End Function

    ''' <summary>
    ''' Like the update methods that follow, it returns the store's or the engine's result text. It
    ''' returns Unknown Failure when the engine sends nothing or Mode is neither value.
    ''' </summary>
    Public Function RemoveUser(username As String) As String
        If lMode = Location_Mode.Local Then
            Return SQLiteSecurityConnector.getInstance().RemoveUser(username)
        ElseIf lMode = Location_Mode.Remote Then


            Dim sResult As String = CStr(WriteAndGetResult(String.Format("SecurityRemoveUser?USERNAME={0}&GUID={1}", username, Guid.NewGuid.ToString), GetType(String).ToString))
            If sResult Is Nothing Then
                Return "Unknown Failure"
            Else
                Return sResult
            End If
        Else
            Return "Unknown Failure"
        End If
    End Function

    Public Function UpdateUsername(oldusername As String, newusername As String) As String
        If lMode = Location_Mode.Local Then
            Return SQLiteSecurityConnector.getInstance().UpdateUserName(oldusername, newusername)
        ElseIf lMode = Location_Mode.Remote Then

            Dim sResult As String = CStr(WriteAndGetResult(String.Format("SecurityUpdateUserName?OLDUSERNAME={0}&NEWUSERNAME={1}&GUID={2}", oldusername, newusername, Guid.NewGuid.ToString), GetType(String).ToString))
            If sResult Is Nothing Then
                Return "Unknown Failure"
            Else
                Return sResult
            End If
        Else
            Return "Unknown Failure"
        End If
    End Function

    Public Function UpdateUserAdmin(username As String, isadmin As Boolean) As String
        If lMode = Location_Mode.Local Then
            Return SQLiteSecurityConnector.getInstance().UpdateUserAdmin(username, isadmin)
        ElseIf lMode = Location_Mode.Remote Then

            Dim sResult As String = CStr(WriteAndGetResult(String.Format("SecurityUpdateUserAdmin?USERNAME={0}&ISADMIN={1}&GUID={2}", username, CStr(isadmin), Guid.NewGuid.ToString), GetType(String).ToString))
            If sResult Is Nothing Then
                Return "Unknown Failure"
            Else
                Return sResult
            End If
        Else
            Return "Unknown Failure"
        End If
    End Function

    ''' <summary>
    ''' Remote encodes the new password by engine build, as StartSecureSession does. Local hands the
    ''' plain new password to the store.
    ''' </summary>
    Public Function UpdateUserPassword(username As String, newpassword As String) As String
        If lMode = Location_Mode.Local Then
            Return SQLiteSecurityConnector.getInstance().UpdateUserPassword(username, newpassword)
        ElseIf lMode = Location_Mode.Remote Then

            Dim sResult As String = CStr(WriteAndGetResult(String.Format("SecurityUpdateUserPassword?USERNAME={0}&NEWPASSWORD={1}&GUID={2}&URI=TRUE", username, IIf(New Version(AssemblyVersion).Build < 5, newpassword, IIf(New Version(AssemblyVersion).Build < 1088, Encrypt(newpassword), String.Format("{0}&URI=TRUE", Uri.EscapeDataString(Encrypt(newpassword))))), Guid.NewGuid.ToString), GetType(String).ToString))
            If sResult Is Nothing Then
                Return "Unknown Failure"
            Else
                Return sResult
            End If
        Else
            Return "Unknown Failure"
        End If
    End Function

    Public Function UpdateUserDescriptor(username As String, descriptor As String) As String
        If lMode = Location_Mode.Local Then
            Return SQLiteSecurityConnector.getInstance().UpdateUserDescriptor(username, descriptor)
        ElseIf lMode = Location_Mode.Remote Then

            Dim sResult As String = CStr(WriteAndGetResult(String.Format("SecurityUpdateUserDescriptor?USERNAME={0}&DESCRIPTOR={1}&GUID={2}", username, descriptor, Guid.NewGuid.ToString), GetType(String).ToString))
            If sResult Is Nothing Then
                Return "Unknown Failure"
            Else
                Return sResult
            End If
        Else
            Return "Unknown Failure"
        End If
    End Function

    Public Function AddUserToGroup(username As String, groupname As String) As String
        If lMode = Location_Mode.Local Then
            Return SQLiteSecurityConnector.getInstance().AddUserToGroup(username, groupname)
        ElseIf lMode = Location_Mode.Remote Then

            Dim sResult As String = CStr(WriteAndGetResult(String.Format("SecurityAddUserToGroup?USERNAME={0}&GROUPNAME={1}&GUID={2}", username, groupname, Guid.NewGuid.ToString), GetType(String).ToString))
            If sResult Is Nothing Then
                Return "Unknown Failure"
            Else
                Return sResult
            End If
        Else
            Return "Unknown Failure"
        End If
    End Function

    Public Function RemoveUserFromGroup(username As String, groupname As String) As String
        If lMode = Location_Mode.Local Then
            Return SQLiteSecurityConnector.getInstance().RemoveUserFromGroup(username, groupname)
        ElseIf lMode = Location_Mode.Remote Then

            Dim sResult As String = CStr(WriteAndGetResult(String.Format("SecurityRemoveUserFromGroup?USERNAME={0}&GROUPNAME={1}&GUID={2}", username, groupname, Guid.NewGuid.ToString), GetType(String).ToString))
            If sResult Is Nothing Then
                Return "Unknown Failure"
            Else
                Return sResult
            End If
        Else
            Return "Unknown Failure"
        End If
    End Function

    Public Function CreateNewGroup(groupname As String) As String
        If lMode = Location_Mode.Local Then
            Return SQLiteSecurityConnector.getInstance().CreateNewGroup(groupname)
        ElseIf lMode = Location_Mode.Remote Then

            Dim sResult As String = CStr(WriteAndGetResult(String.Format("SecurityCreateNewGroup?GROUPNAME={0}&GUID={1}", groupname, Guid.NewGuid.ToString), GetType(String).ToString))
            If sResult Is Nothing Then
                Return "Unknown Failure"
            Else
                Return sResult
            End If
        Else
            Return "Unknown Failure"
        End If
    End Function

    Public Function RemoveGroup(groupname As String) As String
        If lMode = Location_Mode.Local Then
            Return SQLiteSecurityConnector.getInstance().RemoveGroup(groupname)
        ElseIf lMode = Location_Mode.Remote Then

            Dim sResult As String = CStr(WriteAndGetResult(String.Format("SecurityRemoveGroup?GROUPNAME={0}&GUID={1}", groupname, Guid.NewGuid.ToString), GetType(String).ToString))
            If sResult Is Nothing Then
                Return "Unknown Failure"
            Else
                Return sResult
            End If
        Else
            Return "Unknown Failure"
        End If
    End Function

    ''' <summary>
    ''' In Local mode, allowed chooses between granting and removing. Remote sends the flag as True
    ''' or False text and lets the engine decide.
    ''' </summary>
    Public Function ChangeUserPermission(username As String, permission As String, allowed As Boolean) As String
        If lMode = Location_Mode.Local Then
            If allowed Then
                Return SQLiteSecurityConnector.getInstance().GiveUserPermission(username, permission)
            Else
                Return SQLiteSecurityConnector.getInstance().RemoveUserPermission(username, permission)
            End If
        ElseIf lMode = Location_Mode.Remote Then


            Dim sResult As String = CStr(WriteAndGetResult(String.Format("SecurityUpdateUserPermissions?USERNAME={0}&PERMISSION={1}&ALLOWED={2}&GUID={3}", username, permission, CStr(allowed), Guid.NewGuid.ToString), GetType(String).ToString))
            If sResult Is Nothing Then
                Return "Unknown Failure"
            Else
                Return sResult
            End If
        Else
            Return "Unknown Failure"
        End If
    End Function

    Public Function ChangeGroupPermission(groupname As String, permission As String, allowed As Boolean) As String
        If lMode = Location_Mode.Local Then
            If allowed Then
                Return SQLiteSecurityConnector.getInstance().GiveGroupPermission(groupname, permission)
            Else
                Return SQLiteSecurityConnector.getInstance().RemoveGroupPermission(groupname, permission)
            End If
        ElseIf lMode = Location_Mode.Remote Then


            Dim sResult As String = CStr(WriteAndGetResult(String.Format("SecurityUpdateGroupPermissions?GROUPNAME={0}&PERMISSION={1}&ALLOWED={2}&GUID={3}", groupname, permission, CStr(allowed), Guid.NewGuid.ToString), GetType(String).ToString))
            If sResult Is Nothing Then
                Return "Unknown Failure"
            Else
                Return sResult
            End If
        Else
            Return "Unknown Failure"
        End If
    End Function
#End Region

#Region "Licensing"

    ''' <summary>
    ''' Key passed to StringCipher by the string overloads of Encrypt and Decrypt. The stream
    ''' overloads derive their own key.
    ''' </summary>
    Private Shared ReadOnly KEY As String = "<encryption-key>"

    ''' <summary>
    ''' Encodes the passwords sent to the engine in StartSecureSession and the user-update calls.
    ''' </summary>
    Public Shared Function Encrypt(input As String) As String
        Return StringCipher.Encrypt(input, KEY)
    End Function

    ''' <summary>
    ''' Any failure, such as text not produced by Encrypt, gives an empty string instead of an
    ''' exception.
    ''' </summary>
    Public Shared Function Decrypt(input As String) As String
        Try
            Return StringCipher.Decrypt(input, KEY)
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Encrypts the input from its current position to its end with Rijndael in its default CBC
    ''' mode, using the key and IV from GenerateKeyAndIV. It returns a new MemoryStream rewound to
    ''' 0. Passing padding False switches to zero padding, and Decrypt must then be called with the
    ''' same flag.
    ''' </summary>
    Public Shared Function Encrypt(ByRef input As Stream, Optional padding As Boolean = True) As Stream
        Dim output As New MemoryStream()
        Dim rijndael As New RijndaelManaged()
        If Not padding Then
            rijndael.Padding = PaddingMode.Zeros
        End If
        Dim keyAndIV As Tuple(Of Byte(), Byte()) = GenerateKeyAndIV()
        Dim cs As New CryptoStream(output, rijndael.CreateEncryptor(keyAndIV.Item1, keyAndIV.Item2), CryptoStreamMode.Write)
        input.CopyTo(cs)
        cs.FlushFinalBlock()
        output.Position = 0
        Return output
    End Function

    ''' <summary>
    ''' Reverses the stream Encrypt with the same derived key and IV. The padding flag must match
    ''' the one used when encrypting.
    ''' </summary>
    Public Shared Function Decrypt(ByRef input As Stream, Optional padding As Boolean = True) As Stream
        Dim output As New MemoryStream()
        Dim rijndael As New RijndaelManaged()
        If Not padding Then
            rijndael.Padding = PaddingMode.Zeros
        End If
        Dim keyAndIV As Tuple(Of Byte(), Byte()) = GenerateKeyAndIV()
        Dim cs As New CryptoStream(output, rijndael.CreateDecryptor(keyAndIV.Item1, keyAndIV.Item2), CryptoStreamMode.Write)
        input.CopyTo(cs)
        cs.FlushFinalBlock()
        output.Position = 0
        Return output
    End Function

    ''' <summary>
    ''' PBKDF2 through Rfc2898DeriveBytes over fixed inputs, so each call yields the same pair: the
    ''' first 32 bytes become the 256-bit key and the next 16 the IV. A file written in one run can
    ''' therefore be decrypted in any other run.
    ''' </summary>
    Private Shared Function GenerateKeyAndIV() As Tuple(Of Byte(), Byte())
        Dim deriveBytes As New Rfc2898DeriveBytes("<key-password>", Encoding.ASCII.GetBytes("<encryption-key>"))
        Dim ivBytes As Byte()
        Dim keyBytes As Byte() = deriveBytes.GetBytes(32)
        ivBytes = deriveBytes.GetBytes(16)
        Return New Tuple(Of Byte(), Byte())(keyBytes, ivBytes)
    End Function

    ''' <summary>
    ''' Writes the DataSet's XML as ASCII bytes, encrypted, to path\filename.encrypted. SetLength(0)
    ''' is needed because OpenOrCreate keeps old content, and a longer earlier file would leave a
    ''' stale tail. Any exception gives False.
    ''' </summary>
    Public Shared Function SaveEncryptedXML(ds As DataSet, filename As String, path As String) As Boolean
        Dim bSaved As Boolean = False
        Try
            Dim xmlStream As New MemoryStream(Encoding.ASCII.GetBytes(ds.GetXml()))
            Dim encryptedStream As MemoryStream = Encrypt(xmlStream, True)

            Using fs As New FileStream(System.IO.Path.Combine(path, filename & ".encrypted"), FileMode.OpenOrCreate, FileAccess.Write)
                fs.SetLength(0)
                encryptedStream.Position = 0
                encryptedStream.CopyTo(fs)
                fs.Flush()
            End Using

            xmlStream.Close()
            encryptedStream.Close()
            bSaved = True
        Catch ex As Exception
            bSaved = False
        End Try
        Return bSaved
    End Function

    ''' <summary>
    ''' Reads path\filename with no extension added, decrypts it and merges its XML into ds. It
    ''' returns False when the file is missing or any step fails.
    ''' </summary>
    Public Shared Function ReadEncryptedXML(ByRef ds As DataSet, filename As String, path As String) As Boolean
        Dim bRead As Boolean = False
        Try
            Dim filePath As String = System.IO.Path.Combine(path, filename)
            If File.Exists(filePath) Then
                Using fs As New FileStream(filePath, FileMode.Open, FileAccess.Read)
                    Dim inputStream As Stream = fs
                    Using decrypted As MemoryStream = Decrypt(inputStream, True)
                        decrypted.Position = 0
                        ds.ReadXml(decrypted)
                        bRead = True
                    End Using
                End Using
            End If
        Catch ex As Exception
            bRead = False
        End Try
        Return bRead
    End Function

    ''' <summary>
    ''' Builds a machine fingerprint from WMI: the processor ID followed by the baseboard serial,
    ''' trimmed and upper-cased. Each part stays 00000000 when WMI returns no instance, and when
    ''' there are several instances the last one read is used. A WMI error returns -1 with a repair
    ''' hint in outMessage. Other errors also return -1 and are logged. A Nothing outMessage is set
    ''' to an empty string first.
    ''' </summary>
    Public Shared Function GenerateLocalSerial(Optional ByRef outMessage As String = "") As String
        Dim serial As String = "-1"
        If String.IsNullOrEmpty(outMessage) Then
            outMessage = String.Empty
        End If

        Try
            Dim processorClass As String = "Win32_Processor"
            Dim boardClass As String = "Win32_BaseBoard"
            Dim processorId As String = "00000000"
            Dim boardSerial As String = "00000000"

            Dim searcher As New ManagementObjectSearcher("select * from " & processorClass)
            If searcher.Get().Count > 0 Then
                For Each mo As ManagementObject In searcher.Get()
                    processorId = CStr(mo.GetPropertyValue("ProcessorID"))
                Next
            End If

            searcher = New ManagementObjectSearcher("select * from " & boardClass)
            If searcher.Get().Count > 0 Then
                For Each mo As ManagementObject In searcher.Get()
                    boardSerial = CStr(mo.GetPropertyValue("SerialNumber"))
                Next
            End If

            serial = (processorId & boardSerial).Trim().ToUpper()
        Catch ex As ManagementException
            Dim msg As String = "Licensing - Issue calling WMI - Possibly requires repository reset of c:\windows\system32\WBEM\Repository + restart."
            outMessage = msg
            serial = "-1"
        Catch ex As Exception
            Dim msg As String = String.Format("Licensing - Issue generating local serial on system - '{0}'.", ex.Message)
            outMessage = msg
            Log.GetInstance().AddLogItem(msg, LogItem.BeltadorEvents.critical_error, ex.Message, ex.StackTrace, LogLevel.Maintenance)
            serial = "-1"
        End Try
        Return serial
    End Function

    ''' <summary>
    ''' Queries three device pages in parallel, each with a 10000 ms timeout, and takes the first
    ''' hex MAC pattern match in each page. All three tasks write the same macAddress variable, so
    ''' when more than one page matches, the value written last is kept. The result is -1 when
    ''' nothing matches; otherwise it is reformatted with dashes.
    ''' </summary>
    Public Shared Function FastGetPLCMACAddress(PLC_IP As String) As String
        Dim macAddress As String = "-1"

        Dim tasks As Task() = {
            New Task(Sub()
                         Try
                             Dim request As WebRequest = WebRequest.Create("http://" & PLC_IP & "/netset.htm")
                             request.Timeout = 10000
                             Using response As WebResponse = request.GetResponse()
                                 Using reader As New StreamReader(response.GetResponseStream())
                                     Dim page As String = reader.ReadToEnd()
                                     ' Six two-digit hex pairs separated by - or :, and mixed
                                     ' separators are accepted.
                                     Dim pattern As String = "(([0-9A-Fa-f]{2}[-:]){5}[0-9A-Fa-f]{2})"
                                     Dim rgx As New Regex(pattern)
                                     Dim m As Match = rgx.Match(page)
                                     If m.Success Then
                                         macAddress = m.Groups(0).Value
                                     End If
                                 End Using
                             End Using
                         Catch ex As Exception
                         End Try
                     End Sub),
            New Task(Sub()
                         Try
                             Dim request As WebRequest = WebRequest.Create("http://" & PLC_IP & "/diagnetwork.asp")
                             request.Timeout = 10000
                             Using response As WebResponse = request.GetResponse()
                                 Using reader As New StreamReader(response.GetResponseStream())
                                     Dim page As String = reader.ReadToEnd()
                                     Dim pattern As String = "(([0-9A-Fa-f]{2}[-:]){5}[0-9A-Fa-f]{2})"
                                     Dim rgx As New Regex(pattern)
                                     Dim m As Match = rgx.Match(page)
                                     If m.Success Then
                                         macAddress = m.Groups(0).Value
                                     End If
                                 End Using
                             End Using
                         Catch ex As Exception
                         End Try
                     End Sub),
            New Task(Sub()
                         Try
                             Dim request As WebRequest = WebRequest.Create("http://" & PLC_IP & "/cobox.cgi?Command=I")
                             request.Timeout = 10000
                             Using response As WebResponse = request.GetResponse()
                                 Using reader As New StreamReader(response.GetResponseStream())
                                     Dim page As String = reader.ReadToEnd()
                                     Dim pattern As String = "(([0-9A-Fa-f]{2}[-:]){5}[0-9A-Fa-f]{2})"
                                     Dim rgx As New Regex(pattern)
                                     Dim m As Match = rgx.Match(page)
                                     If m.Success Then
                                         macAddress = m.Groups(0).Value
                                     End If
                                 End Using
                             End Using
                         Catch ex As Exception
                         End Try
                     End Sub)
        }

        Array.ForEach(tasks, Sub(t) t.Start())
        Task.WaitAll(tasks.ToArray())

        If Not macAddress.Equals("-1", StringComparison.CurrentCultureIgnoreCase) Then
            macAddress = macAddress.Replace(":", "").Replace("-", "")
            ' Each pass inserts at 3i + 2. For 0A1B2C3D4E5F, the dashes go in at positions 2, 5,
            ' 8, 11 and 14, giving 0A-1B-2C-3D-4E-5F.
            For i As Integer = 0 To 4
                macAddress = macAddress.Insert(2 * i + (i + 2), "-")
            Next
        End If

        Return macAddress
    End Function

    ''' <summary>
    ''' Same three pages as FastGetPLCMACAddress, fetched one after another with default timeouts. A
    ''' later page's match overwrites an earlier one, so cobox.cgi wins over diagnetwork.asp, which
    ''' wins over netset.htm.
    ''' </summary>
    Public Shared Function GetPLCMACAddress(PLC_IP As String) As String
        Dim macAddress As String = "-1"

        Try
            Using response As WebResponse = WebRequest.Create("http://" & PLC_IP & "/netset.htm").GetResponse()
                Using reader As New StreamReader(response.GetResponseStream())
                    Dim page As String = reader.ReadToEnd()
                    Dim pattern As String = "(([0-9A-Fa-f]{2}[-:]){5}[0-9A-Fa-f]{2})"
                    Dim rgx As New Regex(pattern)
                    Dim m As Match = rgx.Match(page)
                    If m.Success Then
                        macAddress = m.Groups(0).Value
                    End If
                End Using
            End Using
        Catch ex As Exception
        End Try

        Try
            Using response As WebResponse = WebRequest.Create("http://" & PLC_IP & "/diagnetwork.asp").GetResponse()
                Using reader As New StreamReader(response.GetResponseStream())
                    Dim page As String = reader.ReadToEnd()
                    Dim pattern As String = "(([0-9A-Fa-f]{2}[-:]){5}[0-9A-Fa-f]{2})"
                    Dim rgx As New Regex(pattern)
                    Dim m As Match = rgx.Match(page)
                    If m.Success Then
                        macAddress = m.Groups(0).Value
                    End If
                End Using
            End Using
        Catch ex As Exception
        End Try

        Try
            Using response As WebResponse = WebRequest.Create("http://" & PLC_IP & "/cobox.cgi?Command=I").GetResponse()
                Using reader As New StreamReader(response.GetResponseStream())
                    Dim page As String = reader.ReadToEnd()
                    Dim pattern As String = "(([0-9A-Fa-f]{2}[-:]){5}[0-9A-Fa-f]{2})"
                    Dim rgx As New Regex(pattern)
                    Dim m As Match = rgx.Match(page)
                    If m.Success Then
                        macAddress = m.Groups(0).Value
                    End If
                End Using
            End Using
        Catch ex As Exception
        End Try

        If Not macAddress.Equals("-1", StringComparison.CurrentCultureIgnoreCase) Then
            macAddress = macAddress.Replace(":", "").Replace("-", "")
            For i As Integer = 0 To 4
                macAddress = macAddress.Insert(2 * i + (i + 2), "-")
            Next
        End If

        Return macAddress
    End Function

    ''' <summary>
    ''' Decrypts the license file at sPath and returns its first License row as LicenseData. It
    ''' falls back to LimitedFunctionality when the file is missing or the row cannot be read, and
    ''' returns FailureAccessing when the file cannot be opened or decrypted. Grace dates come from
    ''' a separate encrypted backup file, created on first use with a seven-day window starting now.
    ''' GraceData always gets Date.MinValue for its license window, so InGrace follows the backup
    ''' window. If the backup decrypts but its XML cannot be read, the call returns Nothing.
    ''' </summary>
    Public Shared Function GetLicenseInfo(sPath As String) As LicenseData
        Dim license As LicenseData = Nothing
        Dim dsLicense As New DataSet("BeltaDorLicenses")
        Dim dsBackup As New DataSet("BeltaDorLicenses")
        Dim dsOriginal As DataSet = Nothing
        Dim inputStream As Stream

        Try
            If Not File.Exists(sPath) Then
                license = New LicenseData("", "", LicenseTypes.LimitedFunctionality, 0, "", "")
            Else
                Using fs As New FileStream(sPath, FileMode.Open)
                    inputStream = fs
                    Using decrypted As MemoryStream = Decrypt(inputStream, True)
                        Try
                            dsLicense.ReadXml(decrypted)
                        Catch ex As Exception
                            license = New LicenseData("", "", LicenseTypes.LimitedFunctionality, 0, "", "")
                        End Try
                    End Using
                    ' Clone copies the schema only, without the rows.
                    dsOriginal = dsLicense.Clone()
                End Using
            End If
        Catch ex As Exception
            license = New LicenseData("", "", LicenseTypes.FailureAccessing, 0, "", "")
            Return license
        End Try

        Try
            If dsLicense.Tables.Contains("License") AndAlso dsLicense.Tables("License").Rows.Count >= 1 Then
                Dim serial As String = CStr(dsLicense.Tables("License").Rows(0)("SerialID"))
                Dim desc As String = CStr(dsLicense.Tables("License").Rows(0)("Description"))
                Dim licType As LicenseTypes = CType(CInt(dsLicense.Tables("License").Rows(0)("Type")), LicenseTypes)
                Dim level As Integer = CInt(dsLicense.Tables("License").Rows(0)("Level"))
                Dim otherInfo As String = CStr(dsLicense.Tables("License").Rows(0)("OtherInfo1"))
                Dim plcMac As String = ""
                ' The PLC_MAC column is optional, and a file without it gives an empty string.
                If dsLicense.Tables("License").Columns.Contains("PLC_MAC") Then
                    plcMac = CStr(dsLicense.Tables("License").Rows(0)("PLC_MAC"))
                End If
                license = New LicenseData(serial, desc, licType, level, otherInfo, plcMac)
            End If
        Catch ex As Exception
        End Try

        If license Is Nothing Then
            license = New LicenseData("", "", LicenseTypes.LimitedFunctionality, 0, "", "")
        End If

        Dim nowTime As Date = Date.Now

        Try
            If Not dsLicense.Tables.Contains("Grace") Then
                Dim graceTable As New DataTable("Grace")
                graceTable.Columns.Add("GraceStart", GetType(Date))
                graceTable.Columns.Add("LastAccess", GetType(Date))
                graceTable.Columns.Add("GraceEnd", GetType(Date))
                dsLicense.Tables.Add(graceTable)
            End If

            ' A new Grace row starts at nowTime and ends seven days later.
            If dsLicense.Tables("Grace").Rows.Count = 0 Then
                Dim graceRow As DataRow = dsLicense.Tables("Grace").NewRow()
                graceRow.SetField(Of Date)("GraceStart", nowTime)
                graceRow.SetField(Of Date)("LastAccess", nowTime)
                graceRow.SetField(Of Date)("GraceEnd", nowTime.AddDays(7))
                dsLicense.Tables("Grace").Rows.Add(graceRow)
            End If
        Catch ex As Exception
            Log.GetInstance().AddLogItem("License issue with adding Grace Table.", LogItem.BeltadorEvents.critical_error, ex.Message, ex.StackTrace, LogLevel.Maintenance)
        End Try

        Try
            ' The path is CommonApplicationData, then the hex form of SIQ_LICENSE_DIR, then the
            ' hex form of SIQ_LICENSE_FILE, each being UTF-8 bytes written as hex digits with the
            ' dashes removed. ResetGracePeriod builds the same path, so the two must stay in step.
            Dim backupPath As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), BitConverter.ToString(Encoding.UTF8.GetBytes(SIQ_LICENSE_DIR)).Replace("-", ""), BitConverter.ToString(Encoding.UTF8.GetBytes(SIQ_LICENSE_FILE)).Replace("-", ""))
            Directory.CreateDirectory(Path.GetDirectoryName(backupPath))
            Dim dirSecurity As DirectorySecurity = Directory.GetAccessControl(Path.GetDirectoryName(backupPath))
            ' Adds an allow rule giving Everyone full control of the folder, and later of the
            ' file, so processes under any account can read and rewrite it.
            dirSecurity.AddAccessRule(New FileSystemAccessRule("Everyone", FileSystemRights.FullControl, AccessControlType.Allow))
            Directory.SetAccessControl(Path.GetDirectoryName(backupPath), dirSecurity)

            ' A new window is created only when no backup file exists. Otherwise the stored dates
            ' are kept, so the seven days count from the first run.
            If Not File.Exists(backupPath) Then
                Dim dsGrace As New DataSet("BeltaDorLicenses")
                Dim graceTable As New DataTable("Grace")
                graceTable.Columns.Add("GraceStart", GetType(Date))
                graceTable.Columns.Add("LastAccess", GetType(Date))
                graceTable.Columns.Add("GraceEnd", GetType(Date))
                dsGrace.Tables.Add(graceTable)

                Dim graceRow As DataRow = dsGrace.Tables("Grace").NewRow()
                graceRow.SetField(Of Date)("GraceStart", nowTime)
                graceRow.SetField(Of Date)("LastAccess", nowTime)
                graceRow.SetField(Of Date)("GraceEnd", nowTime.AddDays(7))
                dsGrace.Tables("Grace").Rows.Add(graceRow)

                Dim graceStream As Stream = New MemoryStream(Encoding.ASCII.GetBytes(dsGrace.GetXml()))
                graceStream = Encrypt(graceStream, True)

                Dim fileSecurity As FileSecurity
                Using fs As New FileStream(backupPath, FileMode.OpenOrCreate)
                    ' OpenOrCreate keeps old content, so the file is truncated before the new
                    ' encrypted bytes are copied in.
                    fs.SetLength(0)
                    graceStream.Position = 0
                    graceStream.CopyTo(fs)
                    fs.Close()
                    graceStream.Close()
                End Using

                fileSecurity = File.GetAccessControl(backupPath)
                fileSecurity.AddAccessRule(New FileSystemAccessRule("Everyone", FileSystemRights.FullControl, AccessControlType.Allow))
                File.SetAccessControl(backupPath, fileSecurity)
            End If

            Using fs As New FileStream(backupPath, FileMode.Open)
                inputStream = fs
                Using decrypted As MemoryStream = Decrypt(inputStream, True)
                    Try
                        dsBackup.ReadXml(decrypted)
                    Catch ex As Exception
                        ' This returns Nothing from GetLicenseInfo itself, not a LicenseData.
                        Return Nothing
                    End Try
                End Using
            End Using
        Catch ex As Exception
            Log.GetInstance().AddLogItem("License issue with backup license file adding Grace Table.", LogItem.BeltadorEvents.critical_error, ex.Message, ex.StackTrace, LogLevel.Maintenance)
        End Try

        Dim grace As GraceData = Nothing
        Try
            ' Uses row 0 of the backup's Grace table. If the backup could not be read at all, the
            ' catch above leaves dsBackup without tables, grace stays Nothing, and
            ' LicenseData.InGrace reports False.
            If dsBackup IsNot Nothing AndAlso dsBackup.Tables.Contains("Grace") AndAlso dsBackup.Tables("Grace").Rows.Count >= 1 Then
                Dim graceRow As DataRow = dsBackup.Tables("Grace").Rows(0)
                Dim lastAccess As Date = CDate(graceRow("LastAccess"))
                Dim graceStart As Date = CDate(graceRow("GraceStart"))
                Dim graceEnd As Date = CDate(graceRow("GraceEnd"))
                grace = New GraceData(Date.MinValue, Date.MinValue, graceStart, graceEnd)
            ElseIf dsBackup Is Nothing Then
                grace = New GraceData(Date.MinValue, Date.MinValue, Date.Now, Date.Now.AddDays(7))
            End If
        Catch ex As Exception
            Log.GetInstance().AddLogItem("License issue with accessing Grace Table.", LogItem.BeltadorEvents.critical_error, ex.Message, ex.StackTrace, LogLevel.Maintenance)
        End Try

        Try
            Dim bRecover As Boolean = False
            Try
                bRecover = ReadEncryptedXML(dsLicense, Path.GetFileName(sPath), Path.GetDirectoryName(sPath))
            Catch ex As Exception
                bRecover = True
            End Try

            If bRecover AndAlso dsOriginal IsNot Nothing Then
                SaveEncryptedXML(dsOriginal, Path.GetFileName(sPath), Path.GetDirectoryName(sPath))
            End If
        Catch ex As Exception
            Log.GetInstance().AddLogItem("License issue recovering from failed update.", LogItem.BeltadorEvents.critical_error, ex.Message, ex.StackTrace, LogLevel.Maintenance)
        End Try

        license.GraceInfo = grace
        Return license
    End Function

    ''' <summary>
    ''' Copies the license file to GetBackupLicensePath, overwriting any earlier backup. It returns
    ''' False when the source is missing or the copy throws.
    ''' </summary>
    Public Shared Function BackupLicenseFile(licensePath As String) As Boolean
        Dim bSuccess As Boolean = True
        Try
            Dim backupPath As String = CStr(GetBackupLicensePath(licensePath))
            If File.Exists(licensePath) Then
                File.Copy(licensePath, backupPath, True)
            Else
                bSuccess = False
                Log.GetInstance().AddLogItem("Licensing - Source License File Does Not Exist for Backup.", LogItem.BeltadorEvents.critical_error, LogLevel.Maintenance)
            End If
        Catch ex As Exception
            bSuccess = False
        End Try
        Return bSuccess
    End Function

    ''' <summary>
    ''' Copies the backup over the license file. It returns False when no backup exists or the copy
    ''' throws.
    ''' </summary>
    Public Shared Function RestoreLicenseFile(licensePath As String) As Boolean
        Dim bSuccess As Boolean = True
        Try
            Dim backupPath As String = CStr(GetBackupLicensePath(licensePath))
            If File.Exists(backupPath) Then
                File.Copy(backupPath, licensePath, True)
            Else
                bSuccess = False
                Log.GetInstance().AddLogItem("Licensing - Source License File Does Not Exist for Backup.", LogItem.BeltadorEvents.critical_error, LogLevel.Maintenance)
            End If
        Catch ex As Exception
            bSuccess = False
        End Try
        Return bSuccess
    End Function

    ''' <summary>
    ''' The backup goes two folders up from the file path. For example, root\app\data\license.lic
    ''' gives root\app\license.lic.bak, because the first Parent is the file's own folder.
    ''' </summary>
    Public Shared Function GetBackupLicensePath(licensePath As String) As Object
        Return Path.Combine(New DirectoryInfo(licensePath).Parent.Parent.FullName, String.Format("{0}.bak", Path.GetFileName(licensePath)))
    End Function

    ''' <summary>
    ''' Deletes the grace backup file, so the next GetLicenseInfo creates a new seven-day window
    ''' starting at that moment.
    ''' </summary>
    Public Shared Sub ResetGracePeriod(sPath As String)
        Dim backupPath As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), BitConverter.ToString(Encoding.UTF8.GetBytes(SIQ_LICENSE_DIR)).Replace("-", ""), BitConverter.ToString(Encoding.UTF8.GetBytes(SIQ_LICENSE_FILE)).Replace("-", ""))
        If File.Exists(backupPath) Then
            File.Delete(backupPath)
        End If
    End Sub

#End Region

End Class
