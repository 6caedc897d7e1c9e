' Holds the subitems of one view item and builds drop-down subitems from lookup lists or data
' rows. The building overloads fill a new subitem's ComboItems and InitialValue, then pass it to
' the Add that takes a subitem. That Add stores it, subscribes to its SubItemChanged and raises
' SubItemAdded, so a change reported by a stored subitem is re-raised as this collection's
' SubItemChanged.
Namespace FenbeTroControls

Public Class Serv_I_View_SubItemCollection
    Inherits System.Collections.CollectionBase

    Public Event SubItemAdded(ByVal SubItem As Serv_I_View_Subitem)
    Public Event SubItemChanged(ByVal SubItem As Serv_I_View_Subitem)

    ''' <summary>
    ''' Display texts get Parm1 and Parm2 through ReplacePercent, and a value missing from the
    ''' lookup is kept by appending an entry with the unknown-state text.
    ''' </summary>
    Public Overridable Function Add(ByVal liLookup As LookupList, ByVal Value As Decimal, ByVal Parm1 As String, ByVal Parm2 As String, ByVal parent As Serv_I_View_Item) As Serv_I_View_Subitem

        Dim i As Integer = 0
        Dim SI As New Serv_I_View_Subitem(parent)

        SI.DisplayType = Serv_I_View_Subitem.Serv_I_View_DisplayType.DataCombo
        Dim ValFound As Boolean = False

        ' An upper bound of Count - 1 gives one slot per state; an empty lookup yields an empty
        ' array.
        SI.ComboItems = New DataComboItem(liLookup.LookupStates.Count - 1) {}

        For i = 0 To liLookup.LookupStates.Count - 1
            Dim sDisplay As String = liLookup.LookupStates(i).BaseText
            sDisplay = AlveZa.[Global].Functions.ReplacePercent(sDisplay, Parm1, 1)
            sDisplay = AlveZa.[Global].Functions.ReplacePercent(sDisplay, Parm2, 2)
            SI.ComboItems(i) = New DataComboItem(liLookup.LookupStates(i).Value, sDisplay)
            ' The Integer item value is widened and compared with the Decimal, so a fractional
            ' Value such as 2.4 never equals state 2 and falls through to the unknown entry.
            If SI.ComboItems(i).Value = Value Then
                ValFound = True
            End If
        Next i

        If Not ValFound Then
            ' Grows the array by one: with 3 states, upper bound 3 gives 4 slots.
            ReDim Preserve SI.ComboItems(SI.ComboItems.Length)
            SI.ComboItems(SI.ComboItems.Length - 1) = New DataComboItem(Value, liLookup.UnknownState.BaseText)
        End If

        ' CInt rounds half to even, so 2.5 becomes 2, and the appended entry's Value also reads 2.
        SI.InitialValue = CInt(Value)
        SI.DisplayType = Serv_I_View_Subitem.Serv_I_View_DisplayType.DataCombo

        Return Add(SI)

    End Function

    ''' <summary>
    ''' Unlike the Decimal overload, a Value absent from the lookup adds no entry.
    ''' </summary>
    Public Overridable Function Add(ByVal liLookup As LookupList, ByVal Value As Integer, ByVal parent As Serv_I_View_Item) As Serv_I_View_Subitem

        Dim i As Integer = 0
        Dim SI As New Serv_I_View_Subitem(parent)

        SI.DisplayType = Serv_I_View_Subitem.Serv_I_View_DisplayType.DataCombo

        SI.ComboItems = New DataComboItem(liLookup.LookupStates.Count - 1) {}

        For i = 0 To liLookup.LookupStates.Count - 1
            SI.ComboItems(i) = New DataComboItem(liLookup.LookupStates(i).Value, liLookup.LookupStates(i).BaseText)
        Next i

        SI.InitialValue = Value
        SI.DisplayType = Serv_I_View_Subitem.Serv_I_View_DisplayType.DataCombo

        Return Add(SI)

    End Function

    Public Overridable Function Add(ByVal dr() As System.Data.DataRow, ByVal ValueColumn As String, ByVal DisplayColumn As String, ByVal Value As Integer, ByVal parent As Serv_I_View_Item) As Serv_I_View_Subitem

        Dim i As Integer = 0
        Dim SI As New Serv_I_View_Subitem(parent)

        SI.DisplayType = Serv_I_View_Subitem.Serv_I_View_DisplayType.DataCombo

        SI.ComboItems = New DataComboItem(dr.Length - 1) {}

        For i = 0 To dr.Length - 1
            ' CDec and the String conversion throw on a DBNull cell in either column.
            SI.ComboItems(i) = New DataComboItem(dr(i)(ValueColumn), CType(dr(i)(DisplayColumn), String))
        Next i

        SI.InitialValue = Value
        SI.DisplayType = Serv_I_View_Subitem.Serv_I_View_DisplayType.DataCombo

        Return Add(SI)

    End Function

    Public Overridable Function Add(ByVal value As String, ByVal parent As Serv_I_View_Item) As Serv_I_View_Subitem

        Dim NewSubItem As New Serv_I_View_Subitem(parent)
        NewSubItem.Text = value
        Return Add(NewSubItem)

    End Function

    Public Overridable Function Add(ByVal value As Serv_I_View_Subitem) As Serv_I_View_Subitem

        List.Add(value)
        AddHandler value.SubItemChanged, AddressOf ItemChanged
        RaiseEvent SubItemAdded(value)
        Return value

    End Function

    Default Public Overridable Property Item(ByVal index As Integer) As Serv_I_View_Subitem
        Get

            ' An index at or past Count returns Nothing instead of throwing; a negative index
            ' still reaches List and throws.
            If List.Count > index Then

                Try
                    Return CType(List(index), Serv_I_View_Subitem)
                Catch ex As Exception
                    Return Nothing
                End Try

            Else

                Return Nothing

            End If

        End Get
        Set(ByVal Value As Serv_I_View_Subitem)
            ' Replacing an entry neither hooks its SubItemChanged nor raises SubItemAdded.
            List(index) = Value
        End Set
    End Property

    Private Sub ItemChanged(ByVal value As Serv_I_View_Subitem)

        RaiseEvent SubItemChanged(value)

    End Sub

End Class

End Namespace
