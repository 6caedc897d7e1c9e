''' <summary>
'''     Implements a listview with double buffer enabled to prevent screen flickering
''' </summary>
Public Class DoubleBufferedListView
    Inherits ListView

    Public Sub New()
        DoubleBuffered = True
        SetStyle(ControlStyles.AllPaintingInWmPaint Or
                 ControlStyles.OptimizedDoubleBuffer Or
                 ControlStyles.ResizeRedraw, True)
        ' Without EnableNotifyMessage, OnNotifyMessage is never called and the message filter
        ' below never runs.
        SetStyle(ControlStyles.EnableNotifyMessage, True)
        UpdateStyles()
    End Sub

    Protected Overrides Sub OnNotifyMessage(m As Message)
        ' This notify message is dropped here so the base handler never sees it.
        If m.Msg = &H14S Then Return
        MyBase.OnNotifyMessage(m)
    End Sub
End Class
