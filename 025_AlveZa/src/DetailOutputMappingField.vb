''' <summary>
''' Edits an output mapping field row; its source is offered from the tags of Tag.xml in DataPath.
''' </summary>
Public Class DetailOutputMappingField
    Inherits DetailRowForm

    Public Event OutputMapping_Field_Updated(ByVal sender As Object, ByVal dr As DataRow)

    Public Property DataPath As String

    Public Property OutputMappingField As DataRow
        Get
            Return Row
        End Get
        Set(value As DataRow)
            Row = value
        End Set
    End Property

    Public Sub DisplayDialog()
        Text = "Output Mapping Field"
        SetChoices("Source", Globals.TagSources(DataPath))
        ShowDialog()
    End Sub

    Protected Overrides Sub OnSaved()
        RaiseEvent OutputMapping_Field_Updated(Me, Row)
    End Sub
End Class
