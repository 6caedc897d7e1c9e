''' <summary>
''' A panel whose BackColor may be partly transparent, so what lies under it shows through.
''' </summary>
Public Class TransparentPanel
    Inherits Panel

    Public Sub New()
        MyBase.New()
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
    End Sub
End Class
