''' <summary>
''' Edits a recipe field row: its source is offered from the recipe table's fields and the
''' environment items (ENV::name), its destination from the tags (TAGGROUP::group::TAG::name).
''' </summary>
Public Class DetailRecipeField
    Inherits DetailRowForm

    Public Event Recipe_Field_Updated(ByVal sender As Object, ByVal dr As DataRow)

    Public Property DataPath As String

    Public Property RecipeField As DataRow
        Get
            Return Row
        End Get
        Set(value As DataRow)
            Row = value
        End Set
    End Property

    Public Sub DisplayDialog(ByVal drTags As DataRow(), ByVal drFields As DataRow(), ByVal drEnvironment As DataRow())
        Text = "Recipe Field"
        SetChoices("Source", (From dr In drFields Select sName = dr("Name").ToString).Concat(From dr In drEnvironment Select "ENV::" & dr("Name").ToString))
        SetChoices("Destination", From dr In drTags Select "TAGGROUP::" & dr("GroupName").ToString & "::TAG::" & dr("Name").ToString)
        ShowDialog()
    End Sub

    Protected Overrides Sub OnSaved()
        RaiseEvent Recipe_Field_Updated(Me, Row)
    End Sub
End Class
