''' <summary>
''' The key components window 022 opens: 012's KeyComponent_Temp window, opened modelessly with
''' DisplayForm or modally with DisplayDialog.
''' </summary>
Public Class KeyComponent
    Inherits WelriVio.KeyComponent_Temp

    ''' <summary>sRecipeName, when given, is the recipe whose components are shown first.</summary>
    Public Overloads Sub DisplayForm(ByVal sHost As String, ByVal sPort As String, ByVal sRecipeName As String)
        DisplayForm(sHost, sPort)
        If sRecipeName <> "" Then CType(FindName("mlModels"), WelriVio.WPF_KeyComponent_ByRecipe).RecipeName = sRecipeName
    End Sub

    Public Sub DisplayDialog(ByVal sHost As String, ByVal sPort As String)
        ' DisplayForm shows the window; it is hidden again to be shown modally.
        DisplayForm(sHost, sPort)
        Hide()
        ShowDialog()
    End Sub
End Class
