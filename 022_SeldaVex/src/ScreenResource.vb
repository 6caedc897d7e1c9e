Namespace Global.AlveZa

    ''' <summary>
    ''' The localizable strings of one screen: "&lt;screen&gt;_&lt;name&gt;" in the HMI's resources for the
    ''' current UI culture, or Nothing where there is none.
    ''' </summary>
    Public Class ScreenResource

        Private ReadOnly sScreen As String

        Public Sub New(screen As String)
            sScreen = IO.Path.GetFileNameWithoutExtension(screen)
        End Sub

        Public Function GetString(name As String) As String
            Return Global.SeldaVex.My.Resources.ResourceManager.GetString($"{sScreen}_{name}")
        End Function

    End Class

End Namespace
