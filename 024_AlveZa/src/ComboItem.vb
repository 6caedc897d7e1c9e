''' <summary>
''' Pairs a display string with an integer value for a list entry. Both are set by the constructor
''' and can be replaced later through the Display and Value properties.
''' </summary>
Public Class ComboItem
    Private sDisplay As String
    Private iValue As Integer

    Public Property Display As String
        Get
            Return sDisplay
        End Get
        Set(value As String)
            sDisplay = value
        End Set
    End Property

    Public Property Value As Integer
        Get
            Return iValue
        End Get
        Set(value As Integer)
            iValue = value
        End Set
    End Property

    Public Sub New(ByVal newDisplay As String, ByVal newValue As Integer)
        sDisplay = newDisplay
        iValue = newValue
    End Sub
End Class
