' Typed CollectionBase list of HistogramInterval objects in insertion order; Add returns the new
' zero-based index and Item reads or replaces by that index.
Option Strict Off
Option Explicit On

Public Class HistogramIntervalCollection
    Inherits CollectionBase

    Public Overridable Overloads Function Add(ByVal value As HistogramInterval) As Integer
        Return List.Add(value)
    End Function


    Default Public Overridable Overloads Property Item(ByVal index As Integer) As HistogramInterval
        Get
            Return CType(List(index), HistogramInterval)
        End Get
        Set(ByVal Value As HistogramInterval)
            List(index) = value
        End Set
    End Property
End Class
