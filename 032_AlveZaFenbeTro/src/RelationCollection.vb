''' <summary>
''' Keeps Relation objects in insertion order, giving typed Add and index access over
''' CollectionBase's untyped list; an out-of-range index throws from that list.
''' </summary>
<Serializable()>
Public Class RelationCollection
    Inherits CollectionBase

    Public Overridable Function Add(ByVal value As Relation) As Integer
        Return (MyBase.List.Add(value))
    End Function

    Default Public Overridable Property Item(ByVal index As Integer) As Relation
        Get
            Return DirectCast(MyBase.List(index), Relation)
        End Get
        Set(ByVal value As Relation)
            MyBase.List(index) = value
        End Set
    End Property

End Class
