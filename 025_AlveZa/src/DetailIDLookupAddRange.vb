''' <summary>
''' Takes a range of lookup items as text, one "number,text" a line, and hands it on with
''' MessageAdded.
''' </summary>
Public Class DetailIDLookupAddRange
    Inherits Form

    Public Event MessageAdded(ByVal sender As Object, ByVal sMessages As String)

    Private ReadOnly txtMessages As New TextBox With {.Multiline = True, .ScrollBars = ScrollBars.Vertical, .Dock = DockStyle.Fill, .AcceptsReturn = True}
    Private WithEvents cmdAdd As New Button With {.Text = "Add", .Dock = DockStyle.Bottom}

    Public Sub New()
        Text = "Add Range (number,text per line)"
        Size = New Size(420, 360)
        StartPosition = FormStartPosition.CenterParent
        Controls.Add(txtMessages)
        Controls.Add(cmdAdd)
    End Sub

    Private Sub cmdAdd_Click(sender As Object, e As EventArgs) Handles cmdAdd.Click
        RaiseEvent MessageAdded(Me, txtMessages.Text)
    End Sub
End Class
