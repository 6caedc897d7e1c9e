''' <summary>
''' Typed list of Table objects over CollectionBase with lookup by index or by name; Tables exposes
''' the underlying IList itself.
''' </summary>
<Serializable()>
Public Class TableCollection
    Inherits CollectionBase

    Public Overridable Function Add(ByVal value As Table) As Integer
        Return (MyBase.List.Add(value))
    End Function

    Default Public Overridable Property Item(ByVal index As Integer) As Table
        Get
            Return DirectCast(MyBase.List(index), Table)
        End Get
        Set(ByVal value As Table)
            MyBase.List(index) = value
        End Set
    End Property

    Default Public ReadOnly Property Item(ByVal sKey As String) As Table
        Get
            ' Upper-casing both sides makes the match ignore case, so "orders" finds "Orders"; the
            ' first match is returned, or Nothing if none.
            Dim query = From Table As Table In Me.List
                        Where Table.Name.ToUpper = sKey.ToUpper()
            If query.Count = 0 Then
                Return Nothing
            Else
                Return query(0)
            End If
        End Get
    End Property

    Public ReadOnly Property Tables() As IList
        Get
            Return Me.List
        End Get
    End Property
End Class
