''' <summary>
''' Pairs a display string with a value of any type for a list entry. Both come from the constructor
''' and can be replaced later through Display and Value.
''' </summary>
Public Class ObjectComboItem
    Private sDisplay As String
    Private oValue As Object

    Public Property Display As String
        Get
            Return sDisplay
        End Get
        Set(value As String)
            sDisplay = value
        End Set
    End Property

    Public Property Value As Object
        Get
            Return oValue
        End Get
        Set(value As Object)
            oValue = value
        End Set
    End Property

    Public Sub New(ByVal newDisplay As String, ByVal newValue As Object)
        sDisplay = newDisplay
        oValue = newValue
    End Sub
End Class
