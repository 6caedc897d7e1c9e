''' <summary>
''' The recipe editor window 022 opens: hosts 012's WPF recipe control, which loads the recipe
''' from the engine and hides its host while a window of its own is open.
''' </summary>
Public Class Recipe
    Inherits System.Windows.Forms.Form

    Friend WithEvents ElementHost1 As System.Windows.Forms.Integration.ElementHost
    Friend WithEvents WpF_BeltadorRecipeControl1 As WelriVio.WPF_BeltadorRecipeControl

    ''' <summary>The sniffer tests the recipe's sniffer selectors offer.</summary>
    Public Property SnifferRepo As MeldeNor.SnifferTests.SnifferTestRepoBase

    Public Sub New()
        ElementHost1 = New System.Windows.Forms.Integration.ElementHost With {.Dock = DockStyle.Fill}
        WpF_BeltadorRecipeControl1 = New WelriVio.WPF_BeltadorRecipeControl()
        ElementHost1.Child = WpF_BeltadorRecipeControl1
        Controls.Add(ElementHost1)
        ClientSize = New Size(1000, 700)
        Text = "Recipe"
    End Sub

    Public Sub DisplayForm(ByVal sHost As String, ByVal sPort As String, ByVal sRecipeName As String, ByVal sUserName As String)
        Text = "Recipe - " & sRecipeName & " (" & sHost & ":" & sPort & ")"
        WpF_BeltadorRecipeControl1.SnifferRepo = SnifferRepo
        WpF_BeltadorRecipeControl1.SetData(sRecipeName, sUserName, sHost, sPort, Me)
        Show()
    End Sub

    Private Sub HideForControl(sender As Object, e As EventArgs) Handles WpF_BeltadorRecipeControl1.InvisibilityDesired
        Hide()
    End Sub

    Private Sub ShowForControl(sender As Object, e As EventArgs) Handles WpF_BeltadorRecipeControl1.VisibilityDesired
        Show()
    End Sub
End Class
