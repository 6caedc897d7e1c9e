''' <summary>
''' Edits a field row of Table.xml (name, display, data type, default value).
''' </summary>
Public Class DetailField
    Inherits DetailRowForm

    Public Event Field_Updated(ByVal sender As Object, ByVal dr As DataRow)

    Public Property Field As DataRow
        Get
            Return Row
        End Get
        Set(value As DataRow)
            Row = value
            Text = "Field"
            SetChoices("DataType", Globals.DataTypes)
        End Set
    End Property

    Protected Overrides Sub OnSaved()
        RaiseEvent Field_Updated(Me, Row)
    End Sub
End Class
