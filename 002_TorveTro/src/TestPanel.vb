Public Class TestPanel

    ''' <summary>
    ''' Double buffering paints off-screen first, so repaints do not flicker.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.DoubleBuffered = True
    End Sub
End Class
