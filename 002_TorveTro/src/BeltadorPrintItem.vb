''' <summary>
''' One item of a print layout, at a pixel position on the label.
''' </summary>
<Serializable>
Public MustInherit Class BeltadorPrintItem
    ''' <summary>Stored 1-based in the SHAPE rows, in the order the layout designer lists them.</summary>
    Public Enum ShapeTypes
        Elipse = 1
        Rectangle = 2
    End Enum

    Public Property X As Integer
    Public Property Y As Integer
    Public Property Rotation As Integer

    ''' <summary>
    ''' Reads the x and y columns, which every item table must have, or the lookup throws; a DBNull
    ''' in x, y or rotation makes CInt throw. Rotation is read only when the table has the column,
    ''' and otherwise stays 0.
    ''' </summary>
    Protected Sub New(ByVal dr As DataRow)
        X = CInt(dr("x"))
        Y = CInt(dr("y"))
        If dr.Table.Columns.Contains("rotation") Then Rotation = CInt(dr("rotation"))
    End Sub

    ''' <summary>
    ''' Draws the item. With variables given, their %%name%% markers in the item's text are replaced
    ''' by their values; without, the text is drawn as it is.
    ''' </summary>
    Public MustOverride Function RenderBitmap(Optional ByVal Variables As BeltadorPrintVariableCollection = Nothing) As Bitmap

    ''' <summary>
    ''' Without a collection, the text is returned untouched, even when it is Nothing. With one, the
    ''' collection's Resolve turns Nothing into "" and replaces each variable's marker in turn; e.g.
    ''' "Lot %%LOT%%" with LOT valued "A7" gives "Lot A7".
    ''' </summary>
    Protected Shared Function Resolve(ByVal sText As String, ByVal Variables As BeltadorPrintVariableCollection) As String
        If Variables Is Nothing Then Return sText
        Return Variables.Resolve(sText)
    End Function

    ''' <summary>Only 90, 180 and 270 rotate.</summary>
    Protected Shared Function Rotate(ByVal bmp As Bitmap, ByVal iRotation As Integer) As Bitmap
        ' RotateFlip turns the bitmap in place and returns the same object. At 90 and 270 it swaps
        ' width and height, so a 200 x 50 text becomes 50 x 200 and is still placed by its
        ' top-left corner at X, Y. Other values, such as -90 or 360, leave it unchanged.
        Select Case iRotation
            Case 90
                bmp.RotateFlip(RotateFlipType.Rotate90FlipNone)
            Case 180
                bmp.RotateFlip(RotateFlipType.Rotate180FlipNone)
            Case 270
                bmp.RotateFlip(RotateFlipType.Rotate270FlipNone)
        End Select
        Return bmp
    End Function

    ''' <summary>
    ''' fontstyle is cast to the FontStyle flags, so 3 gives Bold plus Italic. fontsize is taken in
    ''' points, the Font constructor's default unit.
    ''' </summary>
    Protected Shared Function GetFont(ByVal dr As DataRow) As Font
        Return New Font(dr("fontfamily").ToString, CSng(dr("fontsize")), CType(CInt(dr("fontstyle")), FontStyle))
    End Function
End Class

''' <summary>
''' A text item: its text is resolved, drawn by GetStringBMP, given a fixed height if one is set,
''' then rotated.
''' </summary>
<Serializable>
Public Class PrintItem_Text
    Inherits BeltadorPrintItem

    Public Property BaseText As String
    Public Property Font As Font
    Public Property ForeColor As Color
    Public Property BackColor As Color
    ''' <summary>A height above 0 fixes the text bitmap's height, so lines in one font line up.</summary>
    Public Property ForcedHeight As Integer

    ''' <summary>
    ''' The colours are stored as ARGB integers, so the alpha byte counts: -16777216 is opaque
    ''' black, while a value with alpha 0 draws transparent.
    ''' </summary>
    Public Sub New(ByVal dr As DataRow)
        MyBase.New(dr)
        BaseText = dr("basetext").ToString
        Font = GetFont(dr)
        ForeColor = Color.FromArgb(CInt(dr("forecolor")))
        BackColor = Color.FromArgb(CInt(dr("backcolor")))
        ' ForcedHeight stays 0, meaning no forcing, when the column is absent or null.
        If dr.Table.Columns.Contains("forcedheight") AndAlso Not IsDBNull(dr("forcedheight")) Then ForcedHeight = CInt(dr("forcedheight"))
    End Sub

    Public Overrides Function RenderBitmap(Optional ByVal Variables As BeltadorPrintVariableCollection = Nothing) As Bitmap
        Dim bmp As Bitmap = GraphicsGlobal.GetStringBMP(Nothing, Resolve(BaseText, Variables), Font, ForeColor, BackColor)
        ' The new bitmap keeps the width, is filled with BackColor, and gets the text at the top.
        ' A 120 x 30 text with ForcedHeight 40 gains 10 background rows below it, and a taller
        ' text is cut off at the bottom. Rotation comes after this, so at 90 or 270 the forced
        ' height becomes the width.
        If ForcedHeight > 0 AndAlso ForcedHeight <> bmp.Height Then
            Dim bmpForced As New Bitmap(bmp.Width, ForcedHeight)
            Using g As Graphics = Graphics.FromImage(bmpForced)
                g.Clear(BackColor)
                g.DrawImage(bmp, 0, 0, bmp.Width, bmp.Height)
            End Using
            bmp = bmpForced
        End If
        Return Rotate(bmp, Rotation)
    End Function
End Class

<Serializable>
Public Class PrintItem_Barcode
    Inherits BeltadorPrintItem

    Public Property BaseText As String
    Public Property LabelText As String
    Public Property Symbology As BeltadorBarcodeFactory.BarcodeSymbology
    Public Property Font As Font
    Public Property ForeColor As Color
    Public Property BackColor As Color
    Public Property TextForeColor As Color
    Public Property TextBackColor As Color
    Public Property TextLocation As GraphicsGlobal.TextLocations
    Public Property BarHeight As Integer
    Public Property UnitSize As Integer
    Public Property CheckDigit As Boolean

    ''' <summary>
    ''' Every barcode column must be present and non-null. checkdigit goes through CBool, so 0 is
    ''' False and any other number is True.
    ''' </summary>
    Public Sub New(ByVal dr As DataRow)
        MyBase.New(dr)
        BaseText = dr("basetext").ToString
        LabelText = dr("labeltext").ToString
        Symbology = CType(CInt(dr("symbology")), BeltadorBarcodeFactory.BarcodeSymbology)
        Font = GetFont(dr)
        ForeColor = Color.FromArgb(CInt(dr("forecolor")))
        BackColor = Color.FromArgb(CInt(dr("backcolor")))
        TextForeColor = Color.FromArgb(CInt(dr("textforecolor")))
        TextBackColor = Color.FromArgb(CInt(dr("textbackcolor")))
        TextLocation = CType(CInt(dr("textlocation")), GraphicsGlobal.TextLocations)
        BarHeight = CInt(dr("barheight"))
        UnitSize = CInt(dr("unitsize"))
        CheckDigit = CBool(dr("checkdigit"))
    End Sub

    Public Overrides Function RenderBitmap(Optional ByVal Variables As BeltadorPrintVariableCollection = Nothing) As Bitmap
        ' The encoded text and the printed label are resolved separately against the same
        ' variables, so the label can differ from the data it shows.
        Dim bmp As Bitmap = New BeltadorBarcodeFactory().GetBarcode(Symbology, Resolve(BaseText, Variables), Resolve(LabelText, Variables), BarHeight, UnitSize, Font, ForeColor, BackColor, TextForeColor, TextBackColor, TextLocation, CheckDigit)
        Return Rotate(bmp, Rotation)
    End Function
End Class

<Serializable>
Public Class PrintItem_Image
    Inherits BeltadorPrintItem

    Public Property Width As Integer
    Public Property Height As Integer
    Public Property SourceType As GraphicsGlobal.ImageSourceTypes
    Public Property Source As String

    Public Sub New(ByVal dr As DataRow)
        MyBase.New(dr)
        Width = CInt(dr("width"))
        Height = CInt(dr("height"))
        SourceType = CType(CInt(dr("sourcetype")), GraphicsGlobal.ImageSourceTypes)
        Source = dr("source").ToString
    End Sub

    ''' <summary>The image is loaded, sized and rotated by GetBitmapFromSource.</summary>
    Public Overrides Function RenderBitmap(Optional ByVal Variables As BeltadorPrintVariableCollection = Nothing) As Bitmap
        ' Variables are ignored here, so an image's source is never resolved. Rotation goes to
        ' GetBitmapFromSource instead of the base Rotate.
        Return GraphicsGlobal.GetBitmapFromSource(SourceType, Source, Width, Height, Rotation)
    End Function
End Class

<Serializable>
Public Class PrintItem_Shape
    Inherits BeltadorPrintItem

    Public Property Width As Integer
    Public Property Height As Integer
    Public Property ShapeType As ShapeTypes
    Public Property LineWeight As Integer
    Public Property BorderColor As Color
    Public Property Color As Color

    Public Sub New(ByVal dr As DataRow)
        MyBase.New(dr)
        Width = CInt(dr("width"))
        Height = CInt(dr("height"))
        ' CType does not check the number against ShapeTypes, so a row value other than 1 or 2
        ' still gives a ShapeTypes value; GetShapeBMP then decides what it draws.
        ShapeType = CType(CInt(dr("shapetype")), ShapeTypes)
        LineWeight = CInt(dr("lineweight"))
        BorderColor = Color.FromArgb(CInt(dr("bordercolor")))
        Color = Color.FromArgb(CInt(dr("color")))
    End Sub

    ''' <summary>The background is left clear, so the label shows around an ellipse.</summary>
    Public Overrides Function RenderBitmap(Optional ByVal Variables As BeltadorPrintVariableCollection = Nothing) As Bitmap
        ' Variables are ignored, and the shape is drawn from its stored width, height, line weight
        ' and colours alone.
        Return GraphicsGlobal.GetShapeBMP(ShapeType, Color.Transparent, Color, BorderColor, LineWeight, Height, Width, True)
    End Function
End Class
