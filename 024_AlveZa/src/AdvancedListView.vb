' Raises a Scroll event for vertical scrolling. After base handling of each message, the low word
' of WM_VSCROLL's WParam becomes the ScrollEventType, and the new value is always 0.
Public Partial Class AdvancedListView

    'From https://www.codeproject.com/tips/501080/winforms-adding-event-handlers-for-vertical-scroll

    Public Event Scroll As ScrollEventHandler

    Protected Overridable Sub OnScroll(ByVal e As ScrollEventArgs)
        RaiseEvent Scroll(Me, e)
    End Sub

    Const WM_VSCROLL As Integer = 277

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)

        MyBase.WndProc(m)

        If m.Msg = WM_VSCROLL Then
            OnScroll(New ScrollEventArgs(CType(m.WParam.ToInt32() And &HFFFF, ScrollEventType), 0))
        End If

    End Sub

End Class
