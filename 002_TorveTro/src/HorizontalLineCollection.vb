' Typed CollectionBase list of HorizontalLine objects; GraphSeries owns one and CorrectYRange
' loops over it when widening the Y bounds.
Option Strict Off
Option Explicit On

Public Class HorizontalLineCollection
    Inherits CollectionBase

    Public Overridable Overloads Function Add(ByVal value As HorizontalLine) As Integer
        Return List.Add(value)
    End Function

    Default Public Overridable Overloads Property Item(ByVal index As Integer) As HorizontalLine
        Get
            Return CType(List(index), HorizontalLine)
        End Get
        Set(ByVal Value As HorizontalLine)
            List(index) = value
        End Set
    End Property
End Class
