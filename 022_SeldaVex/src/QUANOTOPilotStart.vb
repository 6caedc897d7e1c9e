''' <summary>
''' Starts a QUANOTO pilot run: asks for the operator's ID and hands on the start-cycle request for it
''' (the request the scanner box sends: "GET /StartCycle?OPID=...&amp;Name=&lt;HMI name&gt;").
''' </summary>
Public Class QUANOTOPilotStart
    Inherits Form

    Public Event StartCycleReady(sender As Object, command As String)

    Private ReadOnly txtOPID As New TextBox With {.Dock = DockStyle.Top}

    Public Sub New(host As String, port As String)
        Text = "Pilot Run"
        Size = New Size(360, 130)
        Dim btnStart As New Button With {.Text = "Start Pilot Run", .Dock = DockStyle.Bottom}
        AddHandler btnStart.Click, AddressOf StartPilotRun
        AcceptButton = btnStart
        Controls.Add(txtOPID)
        Controls.Add(New Label With {.Text = "Operator ID", .Dock = DockStyle.Top})
        Controls.Add(btnStart)
    End Sub

    Private Sub StartPilotRun(sender As Object, e As EventArgs)
        If txtOPID.Text.Trim() = "" Then Return
        RaiseEvent StartCycleReady(Me, $"GET /StartCycle?OPID={Uri.EscapeDataString(txtOPID.Text.Trim())}&Name={frmMainScreen.getInstance.HmiName}")
        Close()
    End Sub

End Class
