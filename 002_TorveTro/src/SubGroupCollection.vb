Option Strict Off
Option Explicit On

''' <summary>
''' Typed CollectionBase list of SubGroup objects in the order added; Add returns the new zero-based
''' index and Item reads or replaces by it.
''' </summary>
Public Class SubGroupCollection
    Inherits CollectionBase

    Public Overridable Overloads Function Add(ByVal value As SubGroup) As Integer
        Return List.Add(value)
    End Function

    Default Public Overridable Overloads Property Item(ByVal index As Integer) As SubGroup
        Get
            Return CType(List.Item(index), SubGroup)
        End Get
        Set(ByVal Value As SubGroup)
            List.Item(index) = value
        End Set
    End Property
End Class
