' Typed CollectionBase list of GraphSeries in the order added.
Option Strict Off
Option Explicit On

Public Class GraphSeriesCollection
    Inherits CollectionBase

    Public Overridable Overloads Function Add(ByVal value As GraphSeries) As Integer
        Add = List.Add(value)
        ' A count of 1 means this series went into an empty list, so it alone gets PlotYAxis
        ' switched on here.
        If List.Count = 1 Then value.PlotYAxis = True
    End Function

    Default Public Overridable Overloads Property Item(ByVal index As Integer) As GraphSeries
        Get
            Return CType(List(index), GraphSeries)
        End Get
        Set(ByVal Value As GraphSeries)
            List(index) = value
        End Set
    End Property
End Class
