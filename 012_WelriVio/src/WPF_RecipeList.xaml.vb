Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Media.Effects
Public Class WPF_RecipeList

    Public Event RecipeSelected(sender As Object, sRecipe As String)

    ''' <summary>
    ''' Shadows the control's own DataContext. Reads and writes go to the list box only.
    ''' </summary>
    Public Property DataContext As Object
        Get
            Return lstRecipes.DataContext
        End Get
        Set(value As Object)
            lstRecipes.DataContext = value
        End Set
    End Property

    Public Property ItemsSource As System.Collections.IEnumerable
        Get
            Return lstRecipes.ItemsSource
        End Get
        Set(value As System.Collections.IEnumerable)
            lstRecipes.ItemsSource = value
        End Set
    End Property

    Private Sub RecipeSelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        ' With one recipe selected, its Name is raised. With none or several selected, an empty
        ' string is raised. Items must be LanvoVo.Recipe.
        If lstRecipes.SelectedItems.Count = 1 Then
            RaiseEvent RecipeSelected(Me, CType(lstRecipes.SelectedItems(0), LanvoVo.Recipe).Name)
        Else
            RaiseEvent RecipeSelected(Me, "")
        End If
    End Sub
End Class
