Imports System.Drawing.Text

''' <summary>
''' A label that draws its text with the given TextRenderingHint.
''' </summary>
Public Class AntiAliasedLabel
    Inherits Label

    Public Property TextRenderingHint As TextRenderingHint = TextRenderingHint.AntiAlias

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(container As System.ComponentModel.IContainer)
        MyBase.New()
        container.Add(Me)
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        e.Graphics.TextRenderingHint = TextRenderingHint
        MyBase.OnPaint(e)
    End Sub
End Class
