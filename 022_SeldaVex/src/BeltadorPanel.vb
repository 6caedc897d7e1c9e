''' <summary>
''' Derived from Panel, this version exposes DefWndProc as ProcessDefWndProc, used to allow BeltadorPanel
''' to act as a transparent panel.
''' </summary>
Public Class BeltadorPanel
    Inherits Panel

    ''' <summary>
    ''' Lets callers pass a message to the base default window procedure.
    ''' </summary>
    Public Sub ProcessDefWndProc(ByRef msg As Message)
        DefWndProc(msg)
    End Sub

End Class
