''' <summary>
''' One PRINTLINK row: which printer, paper, resolution and placement a layout is printed with.
''' Copied out of the row so a printed item can be serialized for reprints.
''' </summary>
<Serializable>
Public Class BeltadorPrintLink
    Public Sub New(ByVal dr As DataRow)
        Name = CStr(dr("NAME"))
        Printer = CStr(dr("PRINTER"))
        PaperName = CStr(GetValue(dr, "PAPERNAME", ""))
        Resolution = CStr(GetValue(dr, "RESOLUTION", ""))
        Copies = CInt(GetValue(dr, "COPIES", 1))
        Landscape = CBool(GetValue(dr, "LANDSCAPE", False))
        Color = CBool(GetValue(dr, "COLOR", False))
        Rotation = CInt(GetValue(dr, "ROTATION", 0))
        PaperFit = CType(CInt(GetValue(dr, "PAPERFIT", 0)), GraphicsGlobal.PrintAlignmentStyles)
        ' "Hardware" puts the origin at the printable area, anything else at the margins.
        Margins = CStr(GetValue(dr, "MARGINS", "Software"))
        XPOS = CDec(GetValue(dr, "XPOS", 0))
        YPOS = CDec(GetValue(dr, "YPOS", 0))
        ScaleHorizontal = CBool(GetValue(dr, "SCALEHORIZONTAL", False))
        ScaleVertical = CBool(GetValue(dr, "SCALEVERTICAL", False))
    End Sub

    ''' <summary>Older link files lack some columns; a missing or empty one gives the default.</summary>
    Private Shared Function GetValue(ByVal dr As DataRow, ByVal sColumn As String, ByVal oDefault As Object) As Object
        If Not dr.Table.Columns.Contains(sColumn) OrElse IsDBNull(dr(sColumn)) Then Return oDefault
        Return dr(sColumn)
    End Function

    Public ReadOnly Property Name As String
    Public ReadOnly Property Printer As String
    Public ReadOnly Property PaperName As String
    ''' <summary>"X,Y" for a custom printer resolution, else the kind name, e.g. "High".</summary>
    Public ReadOnly Property Resolution As String
    Public ReadOnly Property Copies As Integer
    Public ReadOnly Property Landscape As Boolean
    Public ReadOnly Property Color As Boolean
    Public ReadOnly Property Rotation As Integer
    Public ReadOnly Property PaperFit As GraphicsGlobal.PrintAlignmentStyles
    Public ReadOnly Property Margins As String
    ''' <summary>Absolute position in inches, used when PaperFit is Absolute.</summary>
    Public ReadOnly Property XPOS As Decimal
    Public ReadOnly Property YPOS As Decimal
    Public ReadOnly Property ScaleHorizontal As Boolean
    Public ReadOnly Property ScaleVertical As Boolean
End Class
