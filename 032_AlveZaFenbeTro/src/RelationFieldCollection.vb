''' <summary>
''' Typed list of RelationField pairs over CollectionBase, kept in insertion order; Relation fills
''' it while reading its Field rows.
''' </summary>
<Serializable()>
Public Class RelationFieldCollection
    Inherits CollectionBase

    Public Overridable Function Add(ByVal value As RelationField) As Integer
        Return (MyBase.List.Add(value))
    End Function

    Default Public Overridable Property Item(ByVal index As Integer) As RelationField
        Get
            Return DirectCast(MyBase.List(index), RelationField)
        End Get
        Set(ByVal value As RelationField)
            MyBase.List(index) = value
        End Set
    End Property

End Class
