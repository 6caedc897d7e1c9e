''' <summary>
''' Shows a text (a template or XAML file) for editing; Accept hands the edited text on with
''' TextAccepted and closes.
''' </summary>
Public Class Tools_TextReceiver
    Inherits Form

    Public Event TextAccepted(ByVal sender As Object, ByVal sText As String)

    Private ReadOnly txtText As New TextBox With {.Multiline = True, .ScrollBars = ScrollBars.Both, .WordWrap = False, .Dock = DockStyle.Fill, .AcceptsReturn = True, .AcceptsTab = True, .Font = New Font(FontFamily.GenericMonospace, 9)}
    Private WithEvents cmdAccept As New Button With {.Text = "Accept", .Dock = DockStyle.Bottom}

    Public Sub New()
        Text = "Edit Text"
        Size = New Size(760, 560)
        StartPosition = FormStartPosition.CenterParent
        Controls.Add(txtText)
        Controls.Add(cmdAccept)
    End Sub

    Public Sub DisplayDialog(ByVal sText As String)
        txtText.Text = sText
        ShowDialog()
    End Sub

    Private Sub cmdAccept_Click(sender As Object, e As EventArgs) Handles cmdAccept.Click
        RaiseEvent TextAccepted(Me, txtText.Text)
        If Not IsDisposed Then Close()
    End Sub
End Class
