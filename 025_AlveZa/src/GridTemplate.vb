' Generates a two-column label grid for one layout by appending TEXT and SHAPE rows to the print
' layout DataSet. GenerateLayout reads the layout's VARIABLE rows and its LAYOUT row, then splits
' the label height evenly among the variables. For each variable it calls AddText twice, once for
' the name and once for its %%name%% placeholder, and AddShape once for the row's box. It returns
' False without adding rows when the layout or its variables are missing.
Imports System.Drawing
''' <summary>
''' Lays every variable of the layout out in a two-column grid: its name on the left, its value
''' (%%name%%) on the right, one row per variable, with the grid lines as SHAPE rows.
''' </summary>
Public Class GridTemplate
    Implements IPrintTemplate

    Public Property Name As String = "Grid" Implements IPrintTemplate.Name

    Public Property RequiredTypes As String() = {} Implements IPrintTemplate.RequiredTypes

    Public Function GenerateLayout(dsPrintLayout As DataSet, layoutId As Integer) As Boolean Implements IPrintTemplate.GenerateLayout
        Dim variables = dsPrintLayout.Tables("VARIABLE").Select("LAYOUT_Id=" & layoutId)
        Dim drLayout = dsPrintLayout.Tables("LAYOUT").Select("LAYOUT_Id=" & layoutId.ToString()).FirstOrDefault
        If drLayout Is Nothing OrElse variables.Length = 0 Then Return False
        ' Size comes from width and height times dpi, e.g. width 4 at dpi 203 gives 812.
        Dim labelWidth As Integer = drLayout.Item("width") * drLayout.Item("dpi")
        Dim labelHeight As Integer = drLayout.Item("height") * drLayout.Item("dpi")
        ' Integer division, e.g. height 600 over 7 variables gives 85, leaving 5 unused at the
        ' bottom.
        Dim rowHeight As Integer = labelHeight \ variables.Length

        For i = 0 To variables.Length - 1
            Dim y As Integer = i * rowHeight
            ' Font size is a third of the row height, e.g. 85 gives 28.
            AddText(dsPrintLayout, variables(i).Item("name"), 10, y + 5, rowHeight \ 3, layoutId, FontStyle.Italic)
            AddText(dsPrintLayout, $"%%{variables(i).Item("name")}%%", labelWidth \ 2 + 10, y + 5, rowHeight \ 3, layoutId, FontStyle.Bold)
            AddShape(dsPrintLayout, 0, y, labelWidth, rowHeight, layoutId)
        Next
        ' A 2-wide vertical divider at mid-width spans every row.
        AddShape(dsPrintLayout, labelWidth \ 2, 0, 2, rowHeight * variables.Length, layoutId)
        Return True
    End Function

    Private Sub AddText(dsPrintLayout As DataSet, str As String, x As Integer, y As Integer, size As Integer, layoutId As Integer, style As FontStyle)
        Dim dr As DataRow = dsPrintLayout.Tables("TEXT").NewRow()
        dr("basetext") = str
        ' Keeps the font size at least 1 when rows are under 3 high.
        dr("fontsize") = Math.Max(size, 1)
        dr("fontfamily") = "Arial"
        dr("fontstyle") = style
        dr("forecolor") = Color.Black.ToArgb
        dr("backcolor") = Color.White.ToArgb
        dr("forcedheight") = 0
        dr("LAYOUT_Id") = layoutId
        dr("x") = x
        dr("y") = y
        dr("rotation") = 0
        dsPrintLayout.Tables("TEXT").Rows.Add(dr)
    End Sub

    Private Sub AddShape(dsPrintLayout As DataSet, x As Integer, y As Integer, width As Integer, height As Integer, layoutId As Integer)
        Dim dr As DataRow = dsPrintLayout.Tables("SHAPE").NewRow()
        dr("x") = x
        dr("y") = y
        dr("width") = width
        dr("height") = height
        dr("shapetype") = 2
        dr("lineweight") = 2
        dr("bordercolor") = Color.Black.ToArgb
        dr("color") = Color.White.ToArgb
        dr("LAYOUT_Id") = layoutId
        dsPrintLayout.Tables("SHAPE").Rows.Add(dr)
    End Sub
End Class
