''' <summary>
''' The licence message: why the licence does not serve, and this machine's serial (to be sent when asking
''' for a licence). An empty serial shows the local one (SecurityManager.GenerateLocalSerial).
''' </summary>
Public Class InvalidLicenseForm
    Inherits Form

    Friend MessageLabel As New Label With {.Name = "MessageLabel", .Location = New Point(12, 12), .Size = New Size(360, 60)}
    Friend SerialTB As New TextBox With {.Name = "SerialTB", .Location = New Point(12, 80), .Width = 360, .ReadOnly = True}
    Friend WithEvents OkayButton As New Button With {.Name = "OkayButton", .Text = "OK", .Location = New Point(297, 112), .DialogResult = DialogResult.OK}

    Public Sub New(message As String, serial As String)
        Text = "License"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(384, 147)
        Controls.AddRange({MessageLabel, SerialTB, OkayButton})
        AcceptButton = OkayButton
        SetMessage(message)
        SerialTB.Text = If(String.IsNullOrEmpty(serial), SecurityManager.GenerateLocalSerial(), serial)
    End Sub

    Public Sub SetMessage(message As String)
        MessageLabel.Text = message
    End Sub
End Class
