' Gathers Decimal sample values under a symbol and works out their count, mean, range and a
' standard deviation each time one of these is read. Nothing is cached, so every result reflects
' the current Members list.
Option Strict Off
Option Explicit On

Public Class SubGroup
    ''' <summary>
    ''' Created with the group and exposed read-only, so values are added through Members.
    ''' </summary>
    Private colMembers As SubGroupMemberCollection = New SubGroupMemberCollection
    Private sSymbol As String

    Public Sub New(ByVal ssSymbol As String)
        sSymbol = ssSymbol
    End Sub

    Public ReadOnly Property Members() As SubGroupMemberCollection
        Get
            Return colMembers
        End Get
    End Property
    Public Property Symbol() As String
        Get
            Return sSymbol
        End Get
        Set(ByVal Value As String)
            sSymbol = Value
        End Set
    End Property
    Public Overloads ReadOnly Property Size() As Integer
        Get
            Return colMembers.Count
        End Get
    End Property
    Public Overloads ReadOnly Property Average() As Decimal
        Get
            Dim dTotal As Decimal = 0
            Dim iCounter As Integer
            For iCounter = 0 To colMembers.Count - 1
                dTotal += colMembers.Item(iCounter).Value
            Next
            ' With no members this Decimal division by zero throws DivideByZeroException; 3, 9 and
            ' 5 give 17 / 3, about 5.67.
            Return dTotal / colMembers.Count
        End Get
    End Property
    Public Overloads ReadOnly Property Range() As Decimal
        Get
            Dim iCounter As Integer
            ' High and low both start at the first value, so an empty group throws here; for 3, 9
            ' and 5 the range is 9 - 3 = 6.
            Dim dHigh As Decimal = colMembers.Item(0).Value
            Dim dLow As Decimal = colMembers.Item(0).Value
            For iCounter = 1 To colMembers.Count - 1
                If colMembers.Item(iCounter).Value > dHigh Then dHigh = colMembers.Item(iCounter).Value
                If colMembers.Item(iCounter).Value < dLow Then dLow = colMembers.Item(iCounter).Value
            Next
            Return dHigh - dLow
        End Get
    End Property
    Public Overloads ReadOnly Property StandardDeviation() As Decimal
        Get
            Dim i As Integer
            ' The upper bound is Count - 1, so the array has one slot per member and is empty for
            ' an empty group.
            Dim arr(colMembers.Count - 1) As Decimal
            For i = 0 To colMembers.Count - 1
                arr(i) = colMembers.Item(i).Value
            Next
            Return mGlobals_Graphing.StandardDeviation(arr)
        End Get
    End Property
End Class
