''' <summary>
''' Modal dialog that asks for a host and port. DisplayDialog seeds both inputs, blocks until the
''' form closes and returns the result; the caller then reads Host and Port, which return the
''' inputs' current values.
''' </summary>
Public Class RequestHostAndPortForm
    Public ReadOnly Property Host As String
        Get
            'returns textbox.text property;
            Return HostTB.Text
        End Get
    End Property
    Public ReadOnly Property Port As Integer
        Get
            Return CInt(PortUD.Value)
        End Get
    End Property

    Public Function DisplayDialog(ByVal starthost As String, ByVal startport As Integer, Optional parent As Form = Nothing) As DialogResult
        HostTB.Text = starthost
        PortUD.Value = startport
        ' Without a parent the dialog is shown unowned; with one it is owned by that form.
        If (parent Is Nothing) Then
            Return ShowDialog()
        Else
            Return ShowDialog(parent)
        End If
    End Function

    ''' <summary>
    ''' Assigning DialogResult closes the modal form, and ShowDialog returns OK to DisplayDialog's
    ''' caller.
    ''' </summary>
    Private Sub OkButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OkButton.Click
        'hides form
        DialogResult = DialogResult.OK
    End Sub

    Private Sub CancelButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CancelButton.Click
        'Hides window
        DialogResult = DialogResult.Cancel
    End Sub
End Class
