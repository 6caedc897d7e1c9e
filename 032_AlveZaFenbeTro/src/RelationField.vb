''' <summary>
''' Stores one column pairing of a relation, the parent column name and the child column name, read
''' from a DataRow's ParentField and ChildField values when constructed and settable afterwards.
''' </summary>
<Serializable()>
Public Class RelationField
    Private _ParentField As String
    Public Property ParentField As String
        Get
            Return _ParentField
        End Get
        Set(value As String)
            _ParentField = value
        End Set
    End Property

    Private _ChildField As String
    Public Property ChildField As String
        Get
            Return _ChildField
        End Get
        Set(value As String)
            _ChildField = value
        End Set
    End Property


    Public Sub New(ByVal dr As DataRow)
        ParentField = dr("ParentField")
        ChildField = dr("ChildField")
    End Sub
End Class
