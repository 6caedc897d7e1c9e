Namespace FenbeTroControls
''' <summary>
''' An 'Item' relates to a row on a table, but an item can represent a node in a tree data structure
''' only a business rule in an entity can relate the data to a 'Row'.  An item is merely
''' something that can be displayed in a listbox like control and should be acted upon.  While the
''' relates to data, it does not define the actions taken on the item.
''' </summary>
''' <remarks></remarks>
Public Class Serv_I_View_Item
	Private WithEvents mySubItems As New Serv_I_View_SubItemCollection

    Public Event ItemChanged(ByVal Item As Serv_I_View_Item)
	Public Event ComboItemsChanged(ByVal Item As Serv_I_View_Item, ByVal SubItem As Serv_I_View_Subitem)
    ''' <summary>
    ''' Every added sub-item is wired here, so any change to its colours, text, alignment or
    ''' read-only state reaches listeners as ItemChanged on this item.
    ''' </summary>
    Private Sub SubItemAdded(ByVal value As Serv_I_View_Subitem) Handles mySubItems.SubItemAdded
		AddHandler value.SubItemChanged, AddressOf SubItemChanged
		AddHandler value.ComboItemsChanged, AddressOf SubItem_ComboItemsChanged
		RaiseEvent ItemChanged(Me)
    End Sub

	Private Sub SubItem_ComboItemsChanged(ByVal itm As Serv_I_View_Subitem)
		RaiseEvent ComboItemsChanged(Me, itm)
	End Sub

    Private Sub SubItemChanged(ByVal value As Serv_I_View_Subitem)
        RaiseEvent ItemChanged(Me)
    End Sub
    Public ReadOnly Property SubItems() As Serv_I_View_SubItemCollection
        Get
            Return mySubItems
        End Get
    End Property
    Public Sub New()
    End Sub

    Private objTag As Object
    ''' <summary>
    ''' Setting the tag raises ItemChanged even when the new tag equals the old one.
    ''' </summary>
    Public Property Tag() As Object
        Get
            Return objTag
        End Get
        Set(ByVal value As Object)
            objTag = value
            RaiseEvent ItemChanged(Me)
        End Set
    End Property
    Private objValue As Object

    ''' <summary>
    ''' The getter reads the first sub-item and so needs at least one. The setter quietly ignores
    ''' the value when there are none.
    ''' </summary>
    Public Property ForeColor() As System.Drawing.Color
        Get
            Return mySubItems(0).ForeColor
        End Get
        Set(ByVal Value As Drawing.Color)
            If SubItems.Count > 0 Then
                mySubItems(0).ForeColor = Value
            End If
        End Set
    End Property

    Public Property BackColor() As System.Drawing.Color
        Get
            Return mySubItems(0).BackColor
        End Get
        Set(ByVal Value As Drawing.Color)
            If SubItems.Count > 0 Then
                mySubItems(0).BackColor = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' This is the first sub-item's text. The getter needs at least one sub-item; the setter does
    ''' nothing when there are none.
    ''' </summary>
    Public Property Text() As String
        Get
            Return mySubItems(0).Text
        End Get
        Set(ByVal Value As String)
            If mySubItems.Count > 0 Then
                mySubItems(0).Text = Value
            End If
        End Set
    End Property

End Class

End Namespace
