''' <summary>
''' Lists the recipes shown to the user; OK or a double click raises Recipe_Selected with the
''' chosen name and closes the list.
''' </summary>
Public Class frmRecipeSelector
    Inherits System.Windows.Forms.Form

    Public Event Recipe_Selected(ByVal sRecipeName As String)

    Friend WithEvents lstRecipes As New ListBox With {.Dock = DockStyle.Fill, .IntegralHeight = False}
    Friend WithEvents cmdOK As New Button With {.Text = "OK", .Dock = DockStyle.Bottom, .Height = 32}

    Public Sub New(ByVal RecipeNames As List(Of String))
        lstRecipes.Items.AddRange(RecipeNames.ToArray())
        If lstRecipes.Items.Count > 0 Then lstRecipes.SelectedIndex = 0
        Controls.Add(lstRecipes)
        Controls.Add(cmdOK)
        AcceptButton = cmdOK
        ClientSize = New Size(300, 350)
        Text = "Select Recipe"
    End Sub

    Private Sub SelectRecipe(sender As Object, e As EventArgs) Handles cmdOK.Click, lstRecipes.DoubleClick
        If lstRecipes.SelectedItem Is Nothing Then Exit Sub
        Close()
        RaiseEvent Recipe_Selected(CStr(lstRecipes.SelectedItem))
    End Sub
End Class
