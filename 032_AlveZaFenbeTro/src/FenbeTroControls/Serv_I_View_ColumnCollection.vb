' Keeps the ordered list of view columns and raises ColumnsChanged after Add and after replacing
' an entry by index; removal and clearing inherited from CollectionBase raise nothing.
Namespace FenbeTroControls

Public Class Serv_I_View_ColumnCollection
    Inherits System.Collections.CollectionBase

    Public Event ColumnsChanged()

    Public Overridable Function Add(ByVal value As Serv_I_View_Column) As Integer

        Dim index As Integer = List.Add(value)
        RaiseEvent ColumnsChanged()
        Return index

    End Function

    Default Public Overridable Property Item(ByVal index As Integer) As Serv_I_View_Column
        Get
            Return CType(List(index), Serv_I_View_Column)
        End Get
        Set(ByVal Value As Serv_I_View_Column)
            List(index) = Value
            RaiseEvent ColumnsChanged()
        End Set
    End Property

End Class

End Namespace
