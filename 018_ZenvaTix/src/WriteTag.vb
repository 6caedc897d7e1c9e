''' <summary>
''' Pairs a value-source string with a Tag in WriteTag, and gathers WriteTag objects in
''' WriteTagCollection. The collection is a typed wrapper over CollectionBase's inner list. Add
''' returns the new item's index from that list, and the indexer casts stored items back to
''' WriteTag.
''' </summary>
Public Class WriteTagCollection
    Inherits CollectionBase
#Region " Methods "
    Public Overridable Overloads Function Add(ByVal value As WriteTag) As Integer
        Return (MyBase.List.Add(value))
    End Function
#End Region
#Region " Properties "
    Default Public Overridable Overloads Property Item(ByVal index As Integer) As WriteTag
        Get
            ' Items added through the untyped IList interface are not checked, so this cast throws
            ' InvalidCastException for anything that is not a WriteTag.
            Return CType(MyBase.List(index), WriteTag)
        End Get
        Set(ByVal value As WriteTag)
            MyBase.List(index) = value
        End Set
    End Property
#End Region
End Class
Public Class WriteTag

    Private sValueSource As String
    Private tgTag As AlveZa.Components.Tags.Tag

    Public Property ValueSource() As String
        Get
            Return sValueSource
        End Get
        Set(ByVal value As String)
            sValueSource = value
        End Set
    End Property
    Public Property Tag() As AlveZa.Components.Tags.Tag
        Get
            Return tgTag
        End Get
        Set(ByVal value As AlveZa.Components.Tags.Tag)
            tgTag = value
        End Set
    End Property

    ''' <summary>
    ''' The parameters share the fields' names, so Me. is what directs each assignment to the field
    ''' rather than to the parameter.
    ''' </summary>
    Public Sub New(ByVal sValueSource As String, ByVal tgTag As AlveZa.Components.Tags.Tag)
        Me.sValueSource = sValueSource
        Me.tgTag = tgTag
    End Sub

End Class
