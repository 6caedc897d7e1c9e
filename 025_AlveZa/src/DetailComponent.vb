''' <summary>
''' Edits a key component row (name and display).
''' </summary>
Public Class DetailComponent
    Inherits DetailRowForm

    Public Event Component_Updated(ByVal sender As Object, ByVal dr As DataRow)

    Public Property Component As DataRow
        Get
            Return Row
        End Get
        Set(value As DataRow)
            Row = value
            Text = "Component"
        End Set
    End Property

    Protected Overrides Sub OnSaved()
        RaiseEvent Component_Updated(Me, Row)
    End Sub
End Class
