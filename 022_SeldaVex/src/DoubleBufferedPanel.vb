''' <summary>
''' A panel that paints through an off-screen buffer, so redraws don't flicker.
''' </summary>
Public Class DoubleBufferedPanel
    Inherits Panel

    Public Sub New()
        MyBase.New()
        Me.DoubleBuffered = True
        Me.SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint, True)
        Me.UpdateStyles()
    End Sub
End Class
