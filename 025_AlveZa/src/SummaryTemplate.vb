' Builds a summary print layout by adding rows to the TEXT and SHAPE tables of a layout DataSet
' for one layout id. GenerateLayout reads dpi, width and height from the matching LAYOUT row. It
' puts the Model and Serial variables in a header, draws a horizontal rule, then gives each
' remaining variable row a labelled box. LabelBox, Text, Line and Rect each append rows, and they
' all offset positions using the shared padding value.
Imports System.Drawing
Public Class SummaryTemplate
    Implements IPrintTemplate

    Public Property Name As String = "Summary" Implements IPrintTemplate.Name

    Public Property RequiredTypes As String() = {"Serial", "Model"} Implements IPrintTemplate.RequiredTypes

    ''' <summary>
    ''' Spacing unit used by all placement arithmetic, for example the padding*5 header inset and
    ''' the padding/2 header top.
    ''' </summary>
    Dim padding = 30

    Public Function GenerateLayout(dsPrintLayout As DataSet, layoutId As Integer) As Boolean Implements IPrintTemplate.GenerateLayout
        Dim dtPrintVariables = dsPrintLayout.Tables("VARIABLE").Select("LAYOUT_Id=" & layoutId)

        Dim drLayout = (From dr In dsPrintLayout.Tables("LAYOUT").Select("LAYOUT_Id=" & layoutId.ToString()) Select dr).FirstOrDefault
        Dim dpi = drLayout.Item("dpi")
        Dim width = drLayout.Item("width")
        Dim height = drLayout.Item("height")


        ' Despite its name this is a horizontal position, used as the Serial text x. With width 4
        ' and dpi 200 it is 400-15=385, so the text starts at 415.
        Dim serialY = width * dpi / 2 - padding / 2

        ' Serves as both the header rule's y and each row's height. With height 6, dpi 200 and 5
        ' variables it is 1200/4-30=270. The divisor is the count minus one, so at least two
        ' variables are expected.
        Dim modelY = height * dpi / (dtPrintVariables.Count - 1) - padding

        ' Only the first row of each type is used. Their names are read below without a Nothing
        ' check, which is why RequiredTypes lists both types.
        Dim serial = (From dr In dtPrintVariables Where dr.Item("type") = "Serial").FirstOrDefault
        Dim model = (From dr In dtPrintVariables Where dr.Item("type") = "Model").FirstOrDefault

        ' The %%name%% form wraps the variable name as a placeholder, and the font size scales as
        ' width*dpi/30.
        Text(dsPrintLayout, $"Model: %%{model.Item("name")}%%", padding * 5, padding / 2, width * dpi / 30, layoutId, FontStyle.Regular)
        Text(dsPrintLayout, $"Serial: %%{serial.Item("name")}%%", serialY + padding, padding / 2, width * dpi / 30, layoutId, FontStyle.Regular)

        Line(dsPrintLayout, modelY, True, 4, layoutId)

        ' Drops the two header rows and leaves the others in their original order.
        Dim otherFields = dtPrintVariables.Except({serial, model})

        For i = 1 To otherFields.Count
            Dim field = otherFields.ElementAtOrDefault(i - 1)
            ' Row i starts at y = i*(padding+modelY), so with modelY 270 the rows start at 300,
            ' 600 and so on. Each box is modelY tall.
            LabelBox(dsPrintLayout, $"{field.Item("name")}", $"%%{field.Item("name")}%%", width * dpi / 4, i * padding + i * modelY, layoutId, modelY)
        Next
        Return True
    End Function

    ''' <summary>
    ''' Reads the LAYOUT row again for scaling. It writes a small italic label and a bold value at
    ''' the fixed x of width*dpi/3+60, then a half-page-wide box. rowSize is 80 when omitted.
    ''' </summary>
    Private Sub LabelBox(dsPrintLayout As DataSet, label As String, inner As String, x As Integer, y As Integer, layoutId As Integer, Optional rowSize As Integer = 80)
        Dim drLayout = (From dr In dsPrintLayout.Tables("LAYOUT").Select("LAYOUT_Id=" & layoutId.ToString()) Select dr).FirstOrDefault
        Dim dpi = drLayout.Item("dpi")
        Dim width = drLayout.Item("width")
        Text(dsPrintLayout, label, x + 10, y + 5, width * dpi / 80, layoutId, FontStyle.Italic)
        Text(dsPrintLayout, inner, width * dpi / 3 + padding * 2, y + padding / 3, width * dpi / 30, layoutId, FontStyle.Bold)

        Rect(dsPrintLayout, x, y, width * dpi / 2, rowSize, layoutId)
    End Sub
    Private Function Text(dsPrintLayout As DataSet, str As String, x As Integer, y As Integer, size As Integer, layoutId As Integer, Optional style As FontStyle = FontStyle.Regular) As DataRow


        Dim dr As DataRow = dsPrintLayout.Tables("TEXT").NewRow()

        dr("basetext") = str
        dr("fontsize") = size
        dr("fontfamily") = "Arial"
        dr("fontstyle") = style
        dr("forecolor") = Color.Black.ToArgb
        dr("backcolor") = Color.White.ToArgb
        dr("forcedheight") = 0
        dr("LAYOUT_Id") = layoutId


        dr("x") = x
        dr("y") = y
        ' The row always comes from TEXT, so rotation is always set to 0.
        If dr.Table.TableName <> "SHAPE" Then

            dr("rotation") = 0
        End If

        dsPrintLayout.Tables("TEXT").Rows.Add(dr)

        Return dr
    End Function
    ''' <summary>
    ''' Draws a rule across the full page width at y=xy when horizontal, or down the full height at
    ''' x=xy otherwise. Its thickness is size.
    ''' </summary>
    Private Function Line(dsPrintLayout As DataSet, xy As Integer, horizontal As Boolean, size As Integer, layoutId As Integer) As DataRow
        Dim drLayout = (From r In dsPrintLayout.Tables("LAYOUT").Select("LAYOUT_Id=" & layoutId.ToString()) Select r).FirstOrDefault
        Dim dpi = drLayout.Item("dpi")
        Dim width = drLayout.Item("width")
        Dim height = drLayout.Item("height")
        Dim dr As DataRow = dsPrintLayout.Tables("SHAPE").NewRow()


        dr("x") = If(horizontal, 0, xy)
        dr("y") = If(horizontal, xy, 0)
        dr("height") = If(horizontal, size, height * dpi)
        dr("width") = If(horizontal, width * dpi, size)
        dr("shapetype") = 2
        dr("lineweight") = size
        dr("bordercolor") = Color.Black.ToArgb
        dr("color") = Color.Black.ToArgb
        dr("LAYOUT_Id") = layoutId

        dsPrintLayout.Tables("SHAPE").Rows.Add(dr)

        Return dr
    End Function
    ''' <summary>
    ''' Adds a white-filled box with a weight-2 black border. The caller's sizes are used without
    ''' dpi scaling.
    ''' </summary>
    Private Function Rect(dsPrintLayout As DataSet, x As Integer, y As Integer, width As Integer, height As Integer, layoutId As Integer) As DataRow
        Dim dr As DataRow = dsPrintLayout.Tables("SHAPE").NewRow()


        dr("x") = x
        dr("y") = y
        dr("height") = height
        dr("width") = width
        dr("shapetype") = 2
        dr("lineweight") = 2
        dr("bordercolor") = Color.Black.ToArgb
        dr("color") = Color.White.ToArgb
        dr("LAYOUT_Id") = layoutId

        dsPrintLayout.Tables("SHAPE").Rows.Add(dr)

        Return dr
    End Function
End Class
