' Button that never takes keyboard focus. The constructor turns off the Selectable style and
' TabStop and enables double-buffered painting. OnPaint lets the base class paint first, then
' covers the client area with BackColor and draws Text centred in ForeColor with the configurable
' TextRenderingHint.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text

''' <summary>
''' Button control that cannot take keyboard focus; clicking a button would prevent keyboard input. Overrides key events to prevent keyboard use
''' </summary>
Public Class NoSelectButton
    Inherits Button
    Private _hint As TextRenderingHint = TextRenderingHint.AntiAliasGridFit

    Public Sub New()
        ' Without Selectable, a click leaves focus on whatever control already had it.
        SetStyle(ControlStyles.Selectable, False)
        SetStyle(CType((ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer), ControlStyles), True)
        TabStop = False
    End Sub

    Public Property TextRenderingHint() As TextRenderingHint
        Get
            Return _hint
        End Get
        Set(ByVal value As TextRenderingHint)
            _hint = value
        End Set
    End Property
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        Dim g As Graphics = e.Graphics
        ' The full-rectangle fill below paints over everything the base drew, so only the flat
        ' background and the centred text stay visible.
        MyBase.OnPaint(e)
        g.SmoothingMode = SmoothingMode.AntiAlias
        ' The hint is applied on every paint, so a changed value shows at the next repaint.
        g.TextRenderingHint = _hint
        Using b As New SolidBrush(BackColor)
            g.FillRectangle(b, ClientRectangle)
        End Using
        Using sf As New StringFormat With {
        .Alignment = StringAlignment.Center,
        .LineAlignment = StringAlignment.Center
    }
        Using b As New SolidBrush(ForeColor)
            g.DrawString(Text, Font, b, CType(ClientRectangle, RectangleF), sf)
        End Using
        End Using
    End Sub

End Class
