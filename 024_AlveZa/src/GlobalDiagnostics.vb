' Builds a network diagnostics window that lists this machine's name and addresses, pings each PLC
' row on its own timer, and shows the output of ipconfig, arp and netstat run in a hidden cmd.exe.
' DisplayForm stores the inputs and starts ShowData on a worker, which waits for Load before
' ListIPS fills the controls through Invoke. A background thread reads cmd output, ReadStream
' groups it into lines, and each line is raised as StandardOutputRecieved and appended to
' whichever text box txtCMDDestination names at that moment. Load also fetches a status payload
' over HTTP and draws it as a QR code.
Imports System.DirectoryServices.ActiveDirectory
Imports System.Net.NetworkInformation
Imports System.Timers
Imports Zen.Barcode

Public Class GlobalDiagnostics
    ''' <summary>
    ''' Only ListIPS reads this; it expects a "PLC" table with "PLCName" and "IP" columns.
    ''' </summary>
    Private dsPLC As DataSet
    Private pProcess As Process
    Private StandardOutputThread As System.Threading.Thread
    Public Event StandardOutputRecieved(ByVal sender As Object, ByVal sOut As String)
    Public Event StandardErrorRecieved(ByVal sender As Object, ByVal sErr As String)
    ''' <summary>
    ''' Set at the start of Load; ShowData waits on it so the form's controls exist before any
    ''' Invoke is made on them.
    ''' </summary>
    Private bLoaded As Boolean = False
    ''' <summary>
    ''' Shared by the command-sending task and SetIPConfigText; output goes to whichever box this
    ''' names when the output arrives, not to the box that was current when the command was sent.
    ''' </summary>
    Private txtCMDDestination As TextBox = Nothing
    ''' <summary>
    ''' Kept as text and parsed only in FetchNetworkStatusPayload; an empty or non-numeric value
    ''' means no QR code is drawn.
    ''' </summary>
    Private listenPort As String = ""
    Private engineHost As String = "localhost"

    Public Sub DisplayForm(ByVal dsPLC As DataSet, Optional ByVal Port As String = "", Optional ByVal Host As String = "localhost")
        Me.dsPLC = dsPLC
        listenPort = Port
        ' A null or empty host falls back to "localhost".
        engineHost = If(String.IsNullOrEmpty(Host), "localhost", Host)
        ' ShowData is started before Show, so it may run first and spins until Load has run.
        Task.Run(AddressOf ShowData)
        Me.Show()
    End Sub

    Private Sub ShowData()
        ' Busy-waits until GlobalDiagnostics_Load sets bLoaded.
        While Not bLoaded
            Application.DoEvents()
        End While

        ListIPS()
    End Sub

    Private Sub ListIPS()
        Dim sMachineName As String
        Dim arrIP As System.Net.IPAddress()

        Try
            sMachineName = System.Environment.MachineName
            ' ListIPS runs on a worker, so the label is normally reached through Invoke.
            If Me.lblMachineName.InvokeRequired Then
                Me.Invoke(Sub() lblMachineName.Text = sMachineName)
            Else
                lblMachineName.Text = sMachineName
            End If

            ' If name resolution fails, the Catch shows a message and the PLC list and command
            ' output steps are skipped too.
            arrIP = System.Net.Dns.GetHostEntry(sMachineName).AddressList
            Me.Invoke(Sub() Me.lvThisComputerAddress.Items.Clear())
            ' GetUpperBound(0) is the last index; an empty array gives -1, so the loop body never
            ' runs.
            For iIndex = 0 To arrIP.GetUpperBound(0)
                If Me.lvThisComputerAddress.InvokeRequired Then
                    Me.Invoke(Sub()
                                  Dim newItem = Me.lvThisComputerAddress.Items.Add(arrIP(iIndex).ToString)
                                  ' The second column shows "IPV4" or "IPV6", or the enum name for
                                  ' any other family.
                                  Select Case arrIP(iIndex).AddressFamily
                                      Case System.Net.Sockets.AddressFamily.InterNetwork
                                          newItem.SubItems.Add("IPV4")

                                      Case System.Net.Sockets.AddressFamily.InterNetworkV6
                                          newItem.SubItems.Add("IPV6")

                                      Case Else
                                          newItem.SubItems.Add(arrIP(iIndex).AddressFamily.ToString)
                                  End Select
                              End Sub)

                Else
                    Me.lvThisComputerAddress.Items.Add(arrIP(iIndex).ToString)
                End If
            Next

            ' A missing dataset, a missing "PLC" table or an empty table each skip the PLC list.
            If Not dsPLC Is Nothing Then
                If dsPLC.Tables.Contains("PLC") Then
                    If dsPLC.Tables("PLC").Rows.Count > 0 Then
                        For Each PlcRow As DataRow In dsPLC.Tables("PLC").Rows
                            Me.Invoke(Sub()
                                          ' Each row starts with status "Unknown" until its first
                                          ' ping completes.
                                          Dim newItem As ListViewItem = Me.lvPLC.Items.Add(PlcRow("PLCName"))
                                          newItem.SubItems.Add(PlcRow("IP"))
                                          newItem.SubItems.Add("Unknown")
                                          ' The timer is stored in the item's Tag, and
                                          ' SetPingResult finds the row by comparing Tag with the
                                          ' timer that fired; the first ping comes after 1000 ms.
                                          Dim tmr As Timers.Timer = New Timers.Timer()
                                          newItem.Tag = tmr
                                          tmr.Interval = 1000
                                          AddHandler tmr.Elapsed, AddressOf SetPingResult
                                          tmr.Start()
                                      End Sub)
                        Next
                    End If
                End If
            End If

            ' Runs on a separate task so the sleeps do not block; OpenCommandLine must come first
            ' so pProcess exists before commands are written.
            Task.Run(Sub()
                         OpenCommandLine()
                         txtCMDDestination = Me.txtIPConfig
                         If pProcess IsNot Nothing Then
                             pProcess.StandardInput.WriteLine("ipconfig /all")

                             ' The 3000 ms pause gives ipconfig's output time to reach
                             ' txtIPConfig; anything later is appended to the next box.
                             System.Threading.Thread.Sleep(3000)
                             txtCMDDestination = Me.txtARP
                             pProcess.StandardInput.WriteLine("arp -a -v")

                             System.Threading.Thread.Sleep(3000)
                             txtCMDDestination = Me.txtNetstat
                             pProcess.StandardInput.WriteLine("netstat -f -o")
                         End If
                     End Sub)
        Catch ex As Exception
            MessageBox.Show("Network details could not be listed: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The timer is stopped first so a slow ping cannot overlap another Elapsed call. After the
    ''' first 1000 ms tick the interval becomes 5000 ms, so each PLC is pinged about every 5 s plus
    ''' the ping's own duration.
    ''' </summary>
    Private Sub SetPingResult(sender As Object, e As ElapsedEventArgs)
        CType(sender, Timers.Timer).Stop()
        Dim sAddress As String = Nothing
        Dim liTarget As System.Windows.Forms.ListViewItem = Nothing
        Me.Invoke(Sub()
                      For Each li As System.Windows.Forms.ListViewItem In Me.lvPLC.Items
                          If li.Tag Is sender Then
                              liTarget = li
                              sAddress = li.SubItems(1).Text
                              Exit For
                          End If
                      Next

                  End Sub)
        ' If no item holds this timer, no ping is made, but the timer is still restarted below.
        If liTarget IsNot Nothing Then
            ' The timer has no SynchronizingObject, so Elapsed runs on a pool thread, as the
            ' Invoke above already assumes.
            Dim objPing As PingReply = [Global].Functions.PingAddress(sAddress)
            Me.Invoke(Sub() liTarget.SubItems(2).Text = objPing.Status.ToString)
        End If
        CType(sender, Timers.Timer).Interval = 5000
        CType(sender, Timers.Timer).Start()

    End Sub

    ''' <summary>
    ''' Output, input and error are redirected, which requires UseShellExecute False. Only standard
    ''' output is read, by ReadStandardOutput on a background thread that does not keep the
    ''' application alive.
    ''' </summary>
    Private Sub OpenCommandLine()
        '1
        Dim pNew As New Process
        '2
        With pNew
            '3
            .StartInfo.Arguments = ""
            '4
            .StartInfo.FileName = "cmd.exe"
            '5
            .StartInfo.UseShellExecute = False
            '6
            .StartInfo.RedirectStandardOutput = True
            '7
            .StartInfo.RedirectStandardInput = True
            '8
            .StartInfo.RedirectStandardError = True
            '9
            .StartInfo.CreateNoWindow = True
            '10
            .EnableRaisingEvents = True
            '11
            .Start()
        End With
        ' Kept only once started, so FormClosing has no unstarted process to kill where cmd.exe is missing.
        pProcess = pNew

        Me.StandardOutputThread = New System.Threading.Thread(AddressOf Me.ReadStandardOutput)

        '13
        Me.StandardOutputThread.IsBackground = True

        '14
        Me.StandardOutputThread.Start()

    End Sub

    'Threaded as the .net standard output stream reading methods block
    Private Sub ReadStandardOutput()

        ' Read blocks until a character arrives and returns -1 at end of stream, for example after
        ' FormClosing kills cmd. Each character read is handed to ReadStream, which drains
        ' whatever else is already buffered.
        Try
            Dim iNextChar As Integer = 0

            '16
            'Keep reading forever
            Do While Not pProcess Is Nothing
                '17
                iNextChar = pProcess.StandardOutput.Read
                '18
                If iNextChar = -1 Then Exit Do
                '19
                'Call sub to process the data
                Me.ReadStream(iNextChar, pProcess.StandardOutput, True)
                '20
            Loop
        Catch ex As Exception
            ' Read errors are only written to the console; the reader thread then ends.
            Console.WriteLine("Error:" & ex.Message & vbLf & "Stack Trace:" & ex.StackTrace)
        End Try
    End Sub

    Private Sub ReadStream(ByVal firstCharRead As Integer, ByVal streamReader As System.IO.StreamReader, ByVal isstdout As Boolean)
        ' The buffer starts with the character the caller has already read. Peek > -1 means more
        ' data is available without blocking, and each LF (10) flushes one line. For "ab\r\nc",
        ' "ab\r\n" is raised at the LF and "c" is raised when Peek ends the loop.
        Dim sBuffer As String = Char.ConvertFromUtf32(firstCharRead)
        Dim iNextChar As Integer = 0

        'Lock to ensure that only one thread at a time is processing characters
        SyncLock Me
            '2
            Do While streamReader.Peek > -1
                '3
                iNextChar = streamReader.Read()
                '4
                sBuffer &= Char.ConvertFromUtf32(iNextChar)
                '5
                'is it end of line?
                If iNextChar = 10 Then
                    '6
                    'Fire event and send current text in buffer
                    Me.NotifyAndFlushBufferText(sBuffer, isstdout)
                End If
            Loop

            '7
            'Fire the event if there is any text in the buffer
            If Not sBuffer = "" Then
                ' A partial line is flushed here, so one output line can reach the text box in
                ' several pieces.
                Me.NotifyAndFlushBufferText(sBuffer, isstdout)
            End If
        End SyncLock

    End Sub

    'Raises the appropriate event passing the current buffer of text
    Private Sub NotifyAndFlushBufferText(ByRef sOut As String, ByVal bStandardOut As Boolean)

        ' sOut is ByRef, so clearing it at the end empties ReadStream's buffer; an empty buffer
        ' raises no event.
        Dim bTextToSend As Boolean = sOut.Length > 0

        '2
        If bTextToSend Then
            '3
            If bStandardOut Then
                RaiseEvent StandardOutputRecieved(Me, sOut)
            Else
                RaiseEvent StandardErrorRecieved(Me, sOut)
            End If
        End If

        '5
        sOut = ""
    End Sub

    ''' <summary>
    ''' Killing cmd ends its output stream, which ends ReadStandardOutput's loop.
    ''' </summary>
    Private Sub GlobalDiagnostics_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If pProcess IsNot Nothing Then
            pProcess.Kill()
        End If
    End Sub

    ''' <summary>
    ''' Raised on the reader thread, so the append is marshalled to the UI thread.
    ''' </summary>
    Private Sub SetIPConfigText(ByVal sender As Object, sOutput As String) Handles Me.StandardOutputRecieved
        Me.Invoke(Sub()
                      'Remember that another thread cannot interact with controls created for a different thread.
                      'Therefore invoke is used.
                      txtCMDDestination.Text &= sOutput

                  End Sub)

    End Sub

    Private Function IsSafeAddress(ByVal sAddress As String) As Boolean
        If String.IsNullOrEmpty(sAddress) OrElse sAddress.StartsWith("-") Then Return False
        For Each ch As Char In sAddress
            If Not (Char.IsLetterOrDigit(ch) OrElse ch = "."c OrElse ch = ":"c OrElse ch = "-"c OrElse ch = "_"c) Then Return False
        Next
        Return True
    End Function

    Private Sub PingInCommandWindowToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PingInCommandWindowToolStripMenuItem.Click
        ' SourceControl is the ListView that opened the context menu; the second column of the
        ' single selected row is used as the target.
        Dim sourceList As ListView = CType(CType(sender, ToolStripMenuItem).GetCurrentParent, ContextMenuStrip).SourceControl
        If sourceList.SelectedItems.Count = 1 Then
            Dim sIP As String = sourceList.SelectedItems(0).SubItems(1).Text
            If Not IsSafeAddress(sIP) Then Return
            ' /K keeps the window open after ping ends.
            Shell("cmd.exe /K ping " & sIP, AppWinStyle.NormalFocus)
        End If
    End Sub

    ''' <summary>
    ''' bLoaded is set first so the waiting ShowData worker can proceed.
    ''' </summary>
    Private Sub GlobalDiagnostics_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        bLoaded = True
        Try
            ' Outside a domain the forest lookup throws, and no domains are listed.
            Dim domains As Forest = Forest.GetCurrentForest
            For Each Domain As Domain In domains.Domains
                cboDomains.Items.Add(Domain.Name)
            Next
        Catch ex As Exception

        End Try

        Task.Run(AddressOf UpdateMobileQr)

        ' The machine name is added after any domains, so the list is never empty and index 0 is
        ' valid; it selects the first domain if there is one.
        cboDomains.Items.Add(System.Environment.MachineName)
        cboDomains.SelectedIndex = 0
    End Sub

    Private Sub UpdateMobileQr()
        Try
            Dim payload As String = FetchNetworkStatusPayload()
            If String.IsNullOrEmpty(payload) Then Return

            Me.Invoke(Sub()
                          MobileQrBox.SizeMode = PictureBoxSizeMode.Zoom
                          ' The QR code is drawn at scale 4 and zoomed to fit the box; any failure
                          ' leaves the box empty.
                          MobileQrBox.Image = BarcodeDrawFactory.CodeQr.Draw(payload, 4)
                      End Sub)
        Catch
        End Try
    End Sub

    Private Function FetchNetworkStatusPayload() As String
        Try
            Dim port As Integer
            If Not Integer.TryParse(Me.listenPort, port) Then Return ""

            Dim ds As New DataSet()
            Dim url As String = $"http://{engineHost}:{port}/NetworkStatus"
            Dim settings As New System.Xml.XmlReaderSettings()
            settings.DtdProcessing = System.Xml.DtdProcessing.Prohibit
            Using reader As System.Xml.XmlReader = System.Xml.XmlReader.Create(url, settings)
                ds.ReadXml(reader)
            End Using

            If ds.Tables.Contains("Response") AndAlso ds.Tables("Response").Rows.Count > 0 Then
                Dim val = ds.Tables("Response").Rows(0)("ObjectData")
                If val IsNot Nothing AndAlso Not IsDBNull(val) Then
                    Return val.ToString
                End If
            End If
        Catch
        End Try
        Return ""
    End Function

    Private Sub cmdCMD_Click(sender As Object, e As EventArgs) Handles cmdCMD.Click
        Shell("cmd.exe", AppWinStyle.NormalFocus)
    End Sub

    Private Sub ARPInCommandWindowToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ARPInCommandWindowToolStripMenuItem.Click
        Dim sourceList As ListView = CType(CType(sender, ToolStripMenuItem).GetCurrentParent, ContextMenuStrip).SourceControl
        If sourceList.SelectedItems.Count = 1 Then
            Dim sIP As String = sourceList.SelectedItems(0).SubItems(1).Text
            If Not IsSafeAddress(sIP) Then Return
            Shell("cmd.exe /K arp -a -v " & sIP, AppWinStyle.NormalFocus)
        End If
    End Sub

    Private Sub TraceRouteInCommandWindowToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TraceRouteInCommandWindowToolStripMenuItem.Click
        Dim sourceList As ListView = CType(CType(sender, ToolStripMenuItem).GetCurrentParent, ContextMenuStrip).SourceControl
        If sourceList.SelectedItems.Count = 1 Then
            Dim sIP As String = sourceList.SelectedItems(0).SubItems(1).Text
            If Not IsSafeAddress(sIP) Then Return
            Shell("cmd.exe /K tracert -4 " & sIP, AppWinStyle.NormalFocus)
        End If
    End Sub

    Private Sub OpenElevatedWindowButton_Click(sender As Object, e As EventArgs) Handles OpenElevatedWindowButton.Click
        ' The user name is placed inside quotes, so a name containing a quote is rejected.
        If txtUserName.Text.Contains("""") Then Return
        Shell("RUNAS /noprofile /user:""" & cboDomains.SelectedItem.ToString & "\" & txtUserName.Text & """ cmd.exe", AppWinStyle.NormalFocus)
    End Sub

    Private Sub OpenSetIpUtilityButton_Click(sender As Object, e As EventArgs) Handles OpenSetIpUtilityButton.Click
        Dim psInfo As New ProcessStartInfo
        Dim proc As New Process
        Dim sPath As String = "RunIPAddressUtility.exe"
        ' The working directory is checked first, then a fixed install path.
        If Not IO.File.Exists(sPath) Then
            sPath = "C:\RENSANOR\DSE 3.0\RunIPAddressUtility.exe"
            If Not IO.File.Exists(sPath) Then
                MessageBox.Show("RunIPAddressUtility.exe could not be found in standard path.")
                Return
            End If
        End If
        With psInfo
            .UseShellExecute = True
            .FileName = sPath
            .WindowStyle = ProcessWindowStyle.Normal
            ' The "runas" verb with UseShellExecute True asks for elevation; start errors, such as
            ' a declined prompt, are ignored.
            .Verb = "runas"
            .Arguments = ""
        End With
        Try
            proc = Process.Start(psInfo)
        Catch ex As Exception
        End Try
    End Sub
End Class
