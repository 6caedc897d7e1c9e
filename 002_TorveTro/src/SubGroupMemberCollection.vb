Option Strict Off
Option Explicit On

''' <summary>
''' Typed CollectionBase list of SubGroupMember values; SubGroup walks it by index for its
''' statistics, and Add returns where each new member landed.
''' </summary>
Public Class SubGroupMemberCollection
    Inherits CollectionBase

    Public Overridable Overloads Function Add(ByVal value As SubGroupMember) As Integer
        Return List.Add(value)
    End Function

    Default Public Overridable Overloads Property Item(ByVal index As Integer) As SubGroupMember
        Get
            Return CType(List.Item(index), SubGroupMember)
        End Get
        Set(ByVal Value As SubGroupMember)
            List.Item(index) = value
        End Set
    End Property
End Class
