Option Strict Off
Option Explicit On

''' <summary>
''' Wraps one Decimal sample value, set by the constructor and changeable later through Value.
''' </summary>
Public Class SubGroupMember
    Private dValue As Decimal

    Public Sub New(ByVal ddValue As Decimal)
        dValue = ddValue
    End Sub

    Public Property Value() As Decimal
        Get
            Return dValue
        End Get
        Set(ByVal Value As Decimal)
            dValue = Value
        End Set
    End Property
End Class
