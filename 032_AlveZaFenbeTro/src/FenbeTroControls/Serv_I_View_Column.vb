' Holds the display settings of one view column: header text, width, height, fore and back colors,
' font and a free tag object. Each property only stores or returns its field, with no checks and
' no notification, so changes made after a column is added are not reported by the column
' collection.
Imports System.Drawing

Namespace FenbeTroControls

Public Class Serv_I_View_Column

    Private sColumnHeader As String
    Private iColumnWidth As Integer
    Private iColumnHeight As Integer
    Private objTag As Object
    ''' <summary>
    ''' New columns draw black text on white until the colors are set.
    ''' </summary>
    Private clrForeColor As Color = Color.Black
    Private clrBackColor As Color = Color.White

    ''' <summary>
    ''' Starts as Nothing; no default font is supplied here.
    ''' </summary>
    Private fntFont As Font
    Public Property ForeColor() As Color
        Get
            Return clrForeColor
        End Get
        Set(ByVal Value As Color)
            clrForeColor = Value
        End Set
    End Property

    Public Property BackColor() As Color
        Get
            Return clrBackColor
        End Get
        Set(ByVal Value As Color)
            clrBackColor = Value
        End Set
    End Property

    Public Property Tag() As Object
        Get
            Return objTag
        End Get
        Set(ByVal Value As Object)
            objTag = Value
        End Set
    End Property

    Public Property Width() As Integer
        Get
            Return iColumnWidth
        End Get
        Set(ByVal Value As Integer)
            iColumnWidth = Value
        End Set
    End Property

    Public Property Height() As Integer
        Get
            Return iColumnHeight
        End Get
        Set(ByVal Value As Integer)
            iColumnHeight = Value
        End Set
    End Property

    Public Property Text() As String
        Get
            Return sColumnHeader
        End Get
        Set(ByVal Value As String)
            sColumnHeader = Value
        End Set
    End Property

    Public Property Font() As Font
        Get
            Return fntFont
        End Get
        Set(ByVal Value As Font)
            fntFont = Value
        End Set
    End Property

End Class

End Namespace
