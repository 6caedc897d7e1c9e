' Pairs a lookup value with its display text for one combo entry, storing the value as Decimal but
' exposing it as Integer.
Namespace FenbeTroControls

Public Class DataComboItem

    Private dValue As Decimal
    Private sDisplay As String

    Public Sub New(ByVal ItemValue As Object, ByVal ItemDisplay As String)

        dValue = CDec(ItemValue)
        sDisplay = ItemDisplay

    End Sub

    Public Property Value() As Integer
        Get
            ' CInt rounds half to even, so a stored 2.5 reads back as 2.
            Return CInt(dValue)
        End Get
        Set(ByVal Value As Integer)
            dValue = Value
        End Set
    End Property

    Public Property Display() As String
        Get
            Return sDisplay
        End Get
        Set(ByVal Value As String)
            sDisplay = Value
        End Set
    End Property

End Class

End Namespace
