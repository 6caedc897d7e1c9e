' Describes one reference line at a fixed Y value, with label text, font, colour, alignment and a
' solid or dashed style. GraphSeries keeps these in its HorizontalLines collection, and
' CorrectYRange stretches the Y bounds until each line's YValue falls inside them.
Option Strict Off
Option Explicit On
Imports System.Windows.Forms

Public Class HorizontalLine
    ''' <summary>
    ''' Only two styles exist; Solid is the value new lines start with.
    ''' </summary>
    Enum HorizontalLineType
        Solid = 0
        Dashed = 1
    End Enum
    Private ltLineType As HorizontalLineType = HorizontalLineType.Solid
    Private dYValue As Decimal = 0
    Private sLabel As String = "H-Line"
    Private fntLabelFont As New Font("Arial", 8, FontStyle.Bold)
    Private clrColor As Color = Color.Red
    Private alHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Left

    ''' <summary>
    ''' Only the Y value and label come from the caller; a new line is otherwise solid, red,
    ''' left-aligned, Arial 8 bold.
    ''' </summary>
    Public Sub New(ByVal YValue As Decimal, ByVal Label As String)
        dYValue = YValue
        sLabel = Label
    End Sub

    Public Property HorizontalAlignment() As HorizontalAlignment
        Get
            Return alHorizontalAlignment
        End Get
        Set(ByVal Value As HorizontalAlignment)
            alHorizontalAlignment = Value
        End Set
    End Property

    Public Property Color() As Color
        Get
            Return clrColor
        End Get
        Set(ByVal Value As Color)
            clrColor = Value
        End Set
    End Property

    Public Property LabelFont() As Font
        Get
            Return fntLabelFont
        End Get
        Set(ByVal Value As Font)
            fntLabelFont = Value
        End Set
    End Property

    Public Property Label() As String
        Get
            Return sLabel
        End Get
        Set(ByVal Value As String)
            sLabel = Value
        End Set
    End Property

    ''' <summary>
    ''' CorrectYRange reads this only when it runs, so a later change needs another call to keep the
    ''' line inside the bounds.
    ''' </summary>
    Public Property YValue() As Decimal
        Get
            Return dYValue
        End Get
        Set(ByVal Value As Decimal)
            dYValue = Value
        End Set
    End Property

    Public Property LineType() As HorizontalLineType
        Get
            Return ltLineType
        End Get
        Set(ByVal Value As HorizontalLineType)
            ltLineType = Value
        End Set
    End Property

End Class
