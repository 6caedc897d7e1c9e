' Keeps an ordered list of view items and reports adds, removals and clears through its own
' events. Items are found by position, by identity through IndexOf, or by matching their Tag.
Namespace FenbeTroControls
Public Class Serv_I_View_ItemCollection
    Inherits CollectionBase

    Public Event ItemAddedToEnd(ByVal item As Serv_I_View_Item)
    Public Event ItemRemoved(ByVal index As Integer)
    Public Event ItemChanged(ByVal index As Integer)
    Public Event Cleared()
    Public Overloads Sub RemoveAt(ByVal iIndex As Integer)
        MyBase.RemoveAt(iIndex)
        ' Raised after removal, so the index given is the one the removed item held, and later
        ' items have already moved down by one.
        RaiseEvent ItemRemoved(iIndex)
    End Sub
    Public Overloads Sub Clear()
        ' Raised before emptying, so handlers can still see the old items.
        RaiseEvent Cleared()
        Me.List.Clear()
    End Sub

    Public Overridable Overloads Function Add(ByVal value As Serv_I_View_Item) As Serv_I_View_Item
        List.Add(value)
        RaiseEvent ItemAddedToEnd(value)
        Return value
    End Function
    ''' <summary>
    ''' The single subitem is parented to the new item and becomes subitem 0, which the item's Text
    ''' and color properties read and write.
    ''' </summary>
    Public Overridable Overloads Function Add(ByVal value As String) As Serv_I_View_Item
        Dim itm As New Serv_I_View_Item
        Dim txt As New Serv_I_View_Subitem(itm)
        txt.Text = value
        itm.SubItems.Add(txt)
        Return Add(itm)
    End Function

    Default Public Overridable Property Item(ByVal index As Integer) As Serv_I_View_Item
        Get
            Return CType(List(index), Serv_I_View_Item)
        End Get
        Set(ByVal Value As Serv_I_View_Item)
            List(index) = Value
        End Set
    End Property
    ''' <summary>
    ''' String tags match on equal text, DataRow tags only on the very same object, and other tag
    ''' types never match; untagged items are skipped, and Nothing means no match.
    ''' </summary>
    Default Public Overridable ReadOnly Property Item(ByVal Tag As Object) As Serv_I_View_Item
        Get
            Dim itm As Serv_I_View_Item = Nothing
            Dim bFound As Boolean = False
            For Each itm In Me.List
                If itm.Tag Is Nothing Then Continue For
                Select Case itm.Tag.GetType
                    Case GetType(String)
                        If itm.Tag.ToString = Tag.ToString Then bFound = True
                    Case GetType(DataRow)  'try this for a type item
                        If itm.Tag Is Tag Then bFound = True
                    Case Else
                        Dim dm As New BeltadorMessaging.MessageDisplay("Object Type Warning", "Must deal with type " & itm.Tag.GetType.ToString, BeltadorMessaging.Theme.Themes.Caution, BeltadorMessaging.ButtonType.Okay, Nothing)
                End Select
                If bFound Then
                    Return itm
                End If
            Next
            Return Nothing
        End Get
    End Property
    Public ReadOnly Property IndexOf(ByVal itm As Serv_I_View_Item) As Integer
        Get
            ' Compares by reference, so an equal but different item is not found and -1 is
            ' returned.
            Dim iIndex As Integer = -1
            Dim I As Integer
            For I = 0 To List.Count - 1
                If CType(List(I), Serv_I_View_Item) Is itm Then
                    iIndex = I
                    Exit For
                End If
            Next

            Return iIndex
        End Get
    End Property
End Class
End Namespace
