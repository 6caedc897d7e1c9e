''' <summary>
''' Starts a cycle by hand: one entry for each incoming scan item of ScannerConfig.xml and the operator's
''' ID, sent to the engine as the scanner box sends them ("GET /StartCycle?Serial=...&amp;OPID=...&amp;Name=&lt;HMI name&gt;").
''' </summary>
Public Class StartACycleForm
    Inherits Form

    Private sHost As String
    Private sPort As String
    ''' <summary>
    ''' Pairs each scan item's Name with its entry box, in on-screen order from top to bottom, which
    ''' is the order the fields go into the request.
    ''' </summary>
    Private ReadOnly entries As New List(Of KeyValuePair(Of String, TextBox))
    Private ReadOnly txtOPID As New TextBox With {.Dock = DockStyle.Top}

    Public Sub DisplayDialog(host As String, port As String)
        sHost = host
        sPort = port
        Text = "Start a Cycle"
        Size = New Size(380, 160)
        StartPosition = FormStartPosition.CenterParent
        Dim btnStart As New Button With {.Text = "Start Cycle", .Dock = DockStyle.Bottom, .Height = 34}
        AddHandler btnStart.Click, AddressOf StartCycle
        AcceptButton = btnStart
        ' Controls docked to the top stack with the last one added at the top, so each label is
        ' added after its box to sit above it.
        Controls.Add(btnStart)
        Controls.Add(txtOPID)
        Controls.Add(New Label With {.Text = "Operator ID", .Dock = DockStyle.Top})

        Dim config As New DataSet
        Dim file As AlveZa.BeltaDorFile = FileHandler.getInstance.GetFile("ScannerConfig.xml")
        ' Without the file no ScanItem table exists, and only the operator ID is asked for.
        If file IsNot Nothing Then config.ReadXml(New IO.MemoryStream(file.FileBytes))
        If config.Tables.Contains("ScanItem") Then
            For Each row As DataRow In config.Tables("ScanItem").Select("Type='Incoming'")
                Dim box As New TextBox With {.Dock = DockStyle.Top}
                Controls.Add(box)
                Controls.Add(New Label With {.Text = CStr(row("Display")), .Dock = DockStyle.Top})
                ' Each new item docks above the earlier ones, so inserting at the front keeps
                ' screen order: items A then B show B above A and give [B, A].
                entries.Insert(0, New KeyValuePair(Of String, TextBox)(CStr(row("Name")), box))
                Height += 44
            Next
        End If
        ShowDialog()
    End Sub

    Private Sub StartCycle(sender As Object, e As EventArgs)
        If txtOPID.Text.Trim() = "" Then Return
        Dim request As New Text.StringBuilder("GET /StartCycle?")
        For Each entry In entries
            request.Append($"{entry.Key}={Uri.EscapeDataString(entry.Value.Text.Trim())}&")
        Next
        request.Append($"OPID={Uri.EscapeDataString(txtOPID.Text.Trim())}&Name={frmMainScreen.getInstance.HmiName}")
        ' Write only queues the request. If a connection handler already exists, it is returned
        ' and the host and port passed here are ignored.
        DSEConnectionHandler.getInstance(sHost, CInt(sPort)).Write(request.ToString())
        Close()
    End Sub

End Class
