' Holds one cell of a view item (value, colors, alignment, read-only flag, display type and combo
' choices) and reports changes through events. Most setters raise SubItemChanged, which an owning
' item relays as its ItemChanged; display type and combo list changes have their own events.
' Entering an error or dirty state saves the current colors as the good ones and shows that
' state's colors; leaving the state restores them. RefreshComboItems rebuilds the combo choices
' from a lookup list so the current value is among them.
Namespace FenbeTroControls
Public Class Serv_I_View_Subitem
	Private dtDisplayType As Serv_I_View_DisplayType = Serv_I_View_DisplayType.PlainText
	Private myValue As Object
	''' <summary>
	''' clrGood* keep the colors to restore when an error or dirty state ends; the dirty state shows
	''' black on cyan.
	''' </summary>
	Private clrForeColor As Drawing.Color = Drawing.Color.Black
	Private clrBackColor As Drawing.Color = Drawing.Color.White
	Private bInError As Boolean = False
	Private clrGoodForeColor As Drawing.Color = Drawing.Color.Black
	Private clrGoodBackColor As Drawing.Color = Drawing.Color.White
	Private bIsDirty As Boolean = False
	Private clrDirtyForeColor As Drawing.Color = Drawing.Color.Black
	Private clrDirtyBackColor As Drawing.Color = Drawing.Color.Cyan
	Private bReadOnly As Boolean = True
	Private aComboItems() As DataComboItem
	Private iInitialValue As Integer
	Public Event SubItemChanged(ByVal SubItem As Serv_I_View_Subitem)


    Public Property InError() As Boolean
        Get
            Return bInError
        End Get
        Set(ByVal value As Boolean)
            If bInError <> value Then
                bInError = value
                ' Saving the current colors first lets the reset restore them; if the subitem was
                ' dirty, the saved colors are the dirty ones, so clearing the error shows them
                ' again.
                If bInError Then
                    clrGoodBackColor = clrBackColor
                    clrGoodForeColor = clrForeColor
                    Me.clrBackColor = Drawing.Color.OrangeRed
                    Me.clrForeColor = Drawing.Color.Yellow
                Else
                    Me.clrBackColor = clrGoodBackColor
                    Me.clrForeColor = clrGoodForeColor
                End If
                RaiseEvent SubItemChanged(Me)
            End If
        End Set
    End Property

    Public Property IsDirty() As Boolean
        Get
            Return bIsDirty
        End Get
        Set(ByVal value As Boolean)
            If bIsDirty <> value Then
                bIsDirty = value
                ' While in error only the flag changes and no event is raised; the error colors
                ' stay, and clearing the error later brings back the colors saved when it began.
                If Not bInError Then
                    If bIsDirty Then
                        Me.clrGoodBackColor = Me.clrBackColor
                        Me.clrGoodForeColor = Me.clrForeColor
                        Me.clrBackColor = clrDirtyBackColor
                        Me.clrForeColor = clrDirtyForeColor
                    Else
                        Me.clrBackColor = Me.clrGoodBackColor
                        Me.clrForeColor = Me.clrGoodForeColor
                    End If
                    RaiseEvent SubItemChanged(Me)
                End If
            End If
        End Set
    End Property
	Private tValidationType As Type = GetType(Object)
	Public Property ValidationType() As Type
		Get
			Return tValidationType
		End Get
		Set(ByVal value As Type)
			tValidationType = value
		End Set
	End Property
	Public Property InitialValue() As Integer
		Get
			Return iInitialValue
		End Get
		Set(ByVal Value As Integer)
			iInitialValue = Value
			' Only seeds the value when none is set yet; e.g. InitialValue 5 on a fresh subitem
			' makes Text read "5", but an earlier value is kept.
			If myValue Is Nothing Then
				myValue = Value
			End If
		End Set
	End Property

	Public Property ComboItems() As DataComboItem()
		Get
			Return aComboItems
		End Get
		Set(ByVal Value As DataComboItem())
			' Assigning the array directly raises no ComboItemsChanged, unlike RefreshComboItems.
			aComboItems = Value
		End Set
	End Property
	Public Property [ReadOnly]() As Boolean
		Get
			Return bReadOnly
		End Get
		Set(ByVal Value As Boolean)
			bReadOnly = Value
			RaiseEvent SubItemChanged(Me)
		End Set
	End Property
	Private haHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Left
	Public Property HorizontalAligmnent() As HorizontalAlignment
		Get
			Return haHorizontalAlignment
		End Get
		Set(ByVal Value As HorizontalAlignment)
			haHorizontalAlignment = Value
			RaiseEvent SubItemChanged(Me)
		End Set
	End Property
	Public Sub New(ByVal itmParent As Serv_I_View_Item)
        ptParent = itmParent
    End Sub
	Public Event DisplayTypeChanged(ByVal itm As Serv_I_View_Subitem, ByVal newtype As Serv_I_View_DisplayType)
	Public Event ComboItemsChanged(ByVal itm As Serv_I_View_Subitem)
	Private ptParent As Serv_I_View_Item
	Public ReadOnly Property Parent() As Serv_I_View_Item
        Get
            Return ptParent
        End Get
    End Property
	Public Property ForeColor() As Drawing.Color
		Get
			Return clrForeColor
		End Get
		Set(ByVal Value As Drawing.Color)
			clrForeColor = Value
			RaiseEvent SubItemChanged(Me)
		End Set
	End Property
	Public Property BackColor() As Drawing.Color
		Get
			Return clrBackColor
		End Get
		Set(ByVal Value As Drawing.Color)
			clrBackColor = Value
			RaiseEvent SubItemChanged(Me)
		End Set
	End Property

    Public Property DisplayType() As Serv_I_View_DisplayType
        Get
            Return dtDisplayType
        End Get
        Set(ByVal Value As Serv_I_View_DisplayType)
            ' DisplayTypeChanged is raised on every assignment, even of an unchanged value, and
            ' SubItemChanged is not.
            dtDisplayType = Value
            RaiseEvent DisplayTypeChanged(Me, Value)
        End Set
    End Property
    Public Enum Serv_I_View_DisplayType
        PlainText = 0
        Combo = 1
        DataCombo = 2
    End Enum
	Public Property Text() As String
		Get
			' Needs a value set through Text or InitialValue first, since ToString is called on
			' the stored object directly.
			Return myValue.ToString
		End Get
		Set(ByVal Value As String)
			myValue = Value
			RaiseEvent SubItemChanged(Me)
		End Set
	End Property
	Public Sub RefreshComboItems(ByVal liLookup As LookupList, ByVal Parm1 As String, ByVal Parm2 As String, ByVal currentValue As Integer)
		ReDim aComboItems(liLookup.LookupStates.Count - 1)
		Dim bExists As Boolean
        Dim I As Integer
        For I = 0 To liLookup.LookupStates.Count - 1
            Dim sDisplay As String = liLookup.LookupStates(I).BaseText
            ' The display text passes through ReplacePercent twice, first with Parm1 and 1, then
            ' with Parm2 and 2.
            sDisplay = AlveZa.[Global].Functions.ReplacePercent(sDisplay, Parm1, 1)
            sDisplay = AlveZa.[Global].Functions.ReplacePercent(sDisplay, Parm2, 2)
            aComboItems(I) = New DataComboItem(liLookup.LookupStates(I).Value, sDisplay)
			If aComboItems(I).Value = currentValue Then bExists = True
        Next
		' If currentValue is not among the lookup values, one more entry pairs it with the unknown
		' state's text; e.g. values 1, 2, 3 and currentValue 7 give four entries, the last being
		' 7.
		If Not bExists Then
			ReDim Preserve aComboItems(aComboItems.Length)
			aComboItems(aComboItems.Length - 1) = New DataComboItem(currentValue, liLookup.UnknownState.BaseText)
		End If
		' An owning item relays this as its own ComboItemsChanged, passing itself and this
		' subitem.
		RaiseEvent ComboItemsChanged(Me)
    End Sub

End Class
End Namespace
