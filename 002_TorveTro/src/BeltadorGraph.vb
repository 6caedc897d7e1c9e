''' <summary>
''' Draws any number of line series (BeltadorGraphSeries) and bar series (BeltadorGraphSeries_Bar)
''' into one bitmap. Each series keeps its own scales; their scale and label bands stack outward
''' around a shared plot area with a grid, a title, an optional legend and a watermark.
''' </summary>
Public Class BeltadorGraph
    ''' <summary>Raised when a series' points change, so the owner can fetch a new image.</summary>
    Public Event GraphUpdated()

    ''' <summary>
    ''' Starts at 400 by 300 pixels. Only the Size property changes it, and doing so marks the image
    ''' for redrawing.
    ''' </summary>
    Private szSize As New Size(400, 300)
    ''' <summary>
    ''' Line series in the order added. Draw takes a copy of this list, and each series' index in it
    ''' is also the index of its pair of axes.
    ''' </summary>
    Private lSeries As New List(Of BeltadorGraphSeries)
    ''' <summary>
    ''' Bar series, drawn before the line series. Their axis pairs follow those of the line series,
    ''' so bar series i uses axis pair number (line count + i).
    ''' </summary>
    Private lBarSeries As New List(Of BeltadorGraphSeries_Bar)
    Private bmpImage As Bitmap = Nothing
    ''' <summary>
    ''' Set by series and scale events and by Size, and cleared at the end of Draw. Title, fonts,
    ''' colours and grid settings do not set it, so after changing them the owner calls
    ''' GetImage(True) or ForcedRedraw.
    ''' </summary>
    Private bNeedsRedraw As Boolean = True
    Private bHasChanged As Boolean = False
    ''' <summary>
    ''' Held by GetImage and ForcedRedraw, so only one Draw runs at a time and the bitmap handed out
    ''' is always a finished one.
    ''' </summary>
    Private oDrawLock As New Object

    Public Property GraphLabel As String = ""
    Public Property GraphFont As New Font("Arial", 12, FontStyle.Bold)
    Public Property ScaleFont As New Font("Arial", 8)
    Public Property GraphLabelColor As Color = Color.Black
    Public Property GridColor As Color = Color.LightGray
    Public Property GraphBackgroundColor As Color = Color.White
    ''' <summary>Decimal places the scale values are rounded to; -1 leaves them unrounded.</summary>
    Public Property ScalePrecision As Integer = 2
    ''' <summary>Grid lines inside the plot area; 9 lines make 10 divisions.</summary>
    Public Property GridMarksX As Integer = 8
    ''' <summary>
    ''' A grid count of 0 draws no grid lines, only the frame, and puts scale labels at the two ends
    ''' alone.
    ''' </summary>
    Public Property GridMarksY As Integer = 8
    ''' <summary>
    ''' The legend lists only line series with a non-empty Name; bar series never appear in it.
    ''' </summary>
    Public Property EnableLegend As Boolean = False
    Public Property WatermarkText As String = ""

    Public Property Size As Size
        Get
            Return szSize
        End Get
        Set(ByVal value As Size)
            szSize = value
            ' Setting the same size again still forces a new drawing on the next GetImage, but no
            ' GraphUpdated is raised.
            bNeedsRedraw = True
        End Set
    End Property

    ''' <summary>True when the last GetImage drew a new image rather than returning the previous one.</summary>
    Public ReadOnly Property HasChanged As Boolean
        Get
            ' ForcedRedraw draws without touching this flag, so the flag reflects GetImage calls
            ' only.
            Return bHasChanged
        End Get
    End Property

    Public Sub AddSeries(ByVal series As BeltadorGraphSeries)
        ' Adding the same series twice draws it twice and attaches its handlers twice, so each of
        ' its updates then reaches the graph twice.
        lSeries.Add(series)
        AddHandler series.SeriesUpdated, AddressOf OnSeriesUpdated
        AddHandler series.ScaleUpdated, AddressOf OnScaleUpdated
        ' Called directly so that the new series marks the image stale and the owner hears of it
        ' at once.
        OnSeriesUpdated()
    End Sub

    Public Sub AddSeries(ByVal series As BeltadorGraphSeries_Bar)
        lBarSeries.Add(series)
        AddHandler series.SeriesUpdated, AddressOf OnSeriesUpdated
        AddHandler series.ScaleUpdated, AddressOf OnScaleUpdated
        OnSeriesUpdated()
    End Sub

    Public Sub RemoveSeries(ByVal series As BeltadorGraphSeries)
        ' A series that is Nothing or not in the list returns before anything is detached or
        ' raised.
        If series Is Nothing OrElse Not lSeries.Remove(series) Then Return
        ' Detaching the same methods that AddSeries attached stops a removed series from marking
        ' this graph.
        RemoveHandler series.SeriesUpdated, AddressOf OnSeriesUpdated
        RemoveHandler series.ScaleUpdated, AddressOf OnScaleUpdated
        OnSeriesUpdated()
    End Sub

    Private Sub OnSeriesUpdated()
        ' Reached from AddSeries, RemoveSeries and each SeriesUpdated of an attached series. That
        ' event fires when points are added, replaced or cleared and when formulas change.
        bNeedsRedraw = True
        ' Because the series raises SeriesUpdated on the thread that called its Add, this event
        ' can arrive on that thread too.
        RaiseEvent GraphUpdated()
    End Sub

    ''' <summary>A new scale follows new points, which already raised GraphUpdated.</summary>
    Private Sub OnScaleUpdated()
        bNeedsRedraw = True
    End Sub

    ''' <summary>
    ''' The graph's image. It is drawn again when bRedraw is set or anything changed since the
    ''' last drawing; otherwise the previous image is returned.
    ''' </summary>
    Public Function GetImage(ByVal bRedraw As Boolean) As Bitmap
        SyncLock oDrawLock
            ' The first call always draws, as there is no image yet. The flag is stored so
            ' HasChanged tells the caller whether the returned bitmap is new.
            bHasChanged = bRedraw OrElse bNeedsRedraw OrElse bmpImage Is Nothing
            If bHasChanged Then Draw()
            ' The same Bitmap object is returned on each call until a redraw replaces it. Draw
            ' builds a new bitmap rather than painting over the old one.
            Return bmpImage
        End SyncLock
    End Function

    Public Sub ForcedRedraw()
        SyncLock oDrawLock
            ' Draws even when nothing has changed, and leaves HasChanged as it was.
            Draw()
        End SyncLock
    End Sub

#Region "Axes"
    ''' <summary>One scale of one series, and where its bands went in the last layout.</summary>
    Private Class Axis
        Public Horizontal As Boolean
        Public Min As Double
        Public Max As Double
        Public Log As Boolean
        Public ShowScale As Boolean
        ''' <summary>
        ''' SideOf has already reduced this to Top or Bottom for a horizontal axis and Left or Right
        ''' for a vertical one, so Layout and DrawScale only handle those.
        ''' </summary>
        Public ScaleSide As BeltadorGraphSeries.LabelPostion
        Public LabelText As String
        ''' <summary>
        ''' Empty when the series has no label or LabelScale is off. Layout and DrawScale test for
        ''' the empty string.
        ''' </summary>
        Public LabelSide As BeltadorGraphSeries.LabelPostion
        Public Orientation As BeltadorGraphSeries.LabelOrientation
        Public Font As Font
        Public Color As Color
        ''' <summary>Bar names, one per unit from 0, in place of numbers; Nothing for a numeric scale.</summary>
        Public Categories As List(Of String)
        ''' <summary>
        ''' Pixels added to the scale band's depth and to the gap between the scale labels and the
        ''' plot.
        ''' </summary>
        Public CategoryPadding As Integer
        ''' <summary>
        ''' Layout sets this only for an axis whose scale is shown, and sets LabelRect only when the
        ''' label text is non-empty.
        ''' </summary>
        Public ScaleRect As Rectangle
        Public LabelRect As Rectangle
        ''' <summary>
        ''' The same plot rectangle for every axis; ToPixel maps values into it.
        ''' </summary>
        Public Plot As Rectangle

        Public Sub New(ByVal bHorizontal As Boolean, ByVal dMin As Double, ByVal dMax As Double, ByVal bLog As Boolean)
            Horizontal = bHorizontal
            Log = bLog
            ' A log scale cannot reach 0, and an empty range gets a unit either side.
            If Log AndAlso dMin <= 0 Then dMin = If(dMax > 1, 1, dMax / 1000)
            ' A series autoscaled over a single point gets equal ends and lands here. A linear 3
            ' to 3 becomes 2 to 4; a log 5 to 5 becomes 0.5 to 50, a decade either side.
            If dMax <= dMin AndAlso Log Then
                dMin /= 10
                dMax = dMin * 100
            ElseIf dMax <= dMin Then
                dMin -= 1
                dMax += 1
            End If
            Min = dMin
            Max = dMax
        End Sub

        ''' <summary>The share of the way from Min to Max, 0 to 1; NaN where a log scale has no place.</summary>
        Public Function Fraction(ByVal v As Double) As Double
            If Log Then
                If v <= 0 Then Return Double.NaN
                ' For Min 1 and Max 100, v = 10 gives (1 - 0) / (2 - 0) = 0.5, halfway. v = 1000
                ' gives 1.5, beyond the plot, where the clip in Draw cuts it off.
                Return (Math.Log10(v) - Math.Log10(Min)) / (Math.Log10(Max) - Math.Log10(Min))
            End If
            ' For Min 0 and Max 10, v = 2.5 gives 0.25. Values outside the range give fractions
            ' below 0 or above 1.
            Return (v - Min) / (Max - Min)
        End Function

        Public Function ToPixel(ByVal v As Double) As Single
            If Horizontal Then Return CSng(Plot.Left + Fraction(v) * Plot.Width)
            ' Pixel rows grow downward, so the value is measured up from the bottom. With a plot
            ' top of 20 and height 200, a fraction of 0.25 gives 220 - 50 = 170. A NaN fraction
            ' gives a NaN pixel, which callers test for.
            Return CSng(Plot.Bottom - Fraction(v) * Plot.Height)
        End Function

        Public Function ValueAt(ByVal dFraction As Double) As Double
            ' The inverse of Fraction: on a log scale from 1 to 100, a fraction of 0.5 gives 10 ^
            ' 1 = 10.
            If Log Then Return 10 ^ (Math.Log10(Min) + dFraction * (Math.Log10(Max) - Math.Log10(Min)))
            ' The linear inverse of Fraction: for Min 0 and Max 10, a fraction of 0.25 gives 2.5.
            Return Min + dFraction * (Max - Min)
        End Function
    End Class

    ''' <summary>A horizontal axis takes Top for Top and Left, else Bottom; a vertical one Right, else Left.</summary>
    Private Shared Function SideOf(ByVal bHorizontal As Boolean, ByVal p As BeltadorGraphSeries.LabelPostion) As BeltadorGraphSeries.LabelPostion
        ' Layout places a band only on the side returned here, so every position a series gives is
        ' folded onto one of the two sides its axis can use.
        If bHorizontal Then
            Return If(p = BeltadorGraphSeries.LabelPostion.Top OrElse p = BeltadorGraphSeries.LabelPostion.Left, BeltadorGraphSeries.LabelPostion.Top, BeltadorGraphSeries.LabelPostion.Bottom)
        End If
        Return If(p = BeltadorGraphSeries.LabelPostion.Right, BeltadorGraphSeries.LabelPostion.Right, BeltadorGraphSeries.LabelPostion.Left)
    End Function

    Private Function NewAxis(ByVal bHorizontal As Boolean, ByVal dMin As Double, ByVal dMax As Double, ByVal bLog As Boolean, ByVal bDisableScale As Boolean, ByVal pScale As BeltadorGraphSeries.LabelPostion, ByVal sLabel As String, ByVal bLabel As Boolean, ByVal pLabel As BeltadorGraphSeries.LabelPostion, ByVal oOrientation As BeltadorGraphSeries.LabelOrientation, ByVal fnt As Font, ByVal clr As Color) As Axis
        ' The Axis constructor repairs zero, negative and empty ranges before the remaining
        ' settings are copied in.
        Dim a As New Axis(bHorizontal, dMin, dMax, bLog)
        a.ShowScale = Not bDisableScale
        a.ScaleSide = SideOf(bHorizontal, pScale)
        ' Turning LabelScale off blanks the text, which is how Layout and DrawScale know to leave
        ' the label band out.
        a.LabelText = If(bLabel, sLabel, "")
        a.LabelSide = SideOf(bHorizontal, pLabel)
        a.Orientation = oOrientation
        a.Font = fnt
        a.Color = clr
        Return a
    End Function

    ''' <summary>The X and Y axis of every series, line series first.</summary>
    Private Function GetAxes(ByVal lLines As List(Of BeltadorGraphSeries)) As List(Of Axis())
        Dim lAxes As New List(Of Axis())
        For Each s As BeltadorGraphSeries In lLines
            ' Pairs are always {X, Y}, and Draw, Layout, DrawSeries and DrawBars index them as 0
            ' and 1.
            lAxes.Add({NewAxis(True, s.XScaleMin, s.XScaleMax, s.XScaleLogarithmic, s.DisableXScaleLabels, s.XScaleLabelPosition, s.XLabelText, s.LabelScale, s.XLabelPostion, s.XLabelOrientation, s.Font, s.Color),
                       NewAxis(False, s.YScaleMin, s.YScaleMax, s.YScaleLogarithmic, s.DisableYScaleLabels, s.YScaleLabelPosition, s.YLabelText, s.LabelScale, s.YLabelPosition, s.YLabelOrientation, s.Font, s.Color)})
        Next
        ' Read from the live bar list, while the line series come from Draw's copy. The bar pairs
        ' are appended after all line pairs, which the index used in Draw relies on.
        For Each b As BeltadorGraphSeries_Bar In lBarSeries
            ' Bar scales are never logarithmic, whatever the series says.
            Dim ax() As Axis = {NewAxis(True, b.XScaleMin, b.XScaleMax, False, b.DisableXScaleLabels, b.XScaleLabelPosition, b.XLabelText, b.LabelScale, b.XLabelPostion, b.XLabelOrientation, b.Font, b.Color),
                                NewAxis(False, b.YScaleMin, b.YScaleMax, False, b.DisableYScaleLabels, b.YScaleLabelPosition, b.YLabelText, b.LabelScale, b.YLabelPosition, b.YLabelOrientation, b.Font, b.Color)}
            ' The bar names go along the axis the bars stand on.
            Dim aCategory As Axis = If(b.BarOriginSide = BeltadorGraphSeries_Bar.BarOrigin.Left OrElse b.BarOriginSide = BeltadorGraphSeries_Bar.BarOrigin.Right, ax(1), ax(0))
            ' The names come in the order the points enumerate, the same order DrawBars uses, so
            ' the i-th name sits under the i-th bar. ToList gives the axis its own list.
            aCategory.Categories = b.Points.Keys.ToList
            aCategory.CategoryPadding = b.BarLabelPadding
            lAxes.Add(ax)
        Next
        Return lAxes
    End Function
#End Region

#Region "Drawing"
    Private Sub Draw()
        ' Bitmap rejects a zero width or height, so a size of 0 still yields a 1 by 1 image.
        Dim bmp As New Bitmap(Math.Max(szSize.Width, 1), Math.Max(szSize.Height, 1))
        ' A copy, so the line series counted here still match the axis pairs if lSeries changes
        ' during drawing.
        Dim lLines As New List(Of BeltadorGraphSeries)(lSeries)
        Dim lAxes As List(Of Axis()) = GetAxes(lLines)

        Using g As Graphics = Graphics.FromImage(bmp)
            g.Clear(GraphBackgroundColor)
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            Const iMargin As Integer = 5
            ' The title and legend take rows off the top of this area, and Layout then carves the
            ' scale and label bands from what remains.
            Dim rArea As New Rectangle(iMargin, iMargin, bmp.Width - 2 * iMargin, bmp.Height - 2 * iMargin)

            ' Title, then the legend, across the top.
            If GraphLabel <> "" Then
                ' For a 400 by 300 image with a 20-pixel title, the area goes from (5, 5, 390 x
                ' 290) to (5, 25, 390 x 270).
                Dim iTitle As Integer = CInt(Math.Ceiling(g.MeasureString(GraphLabel, GraphFont).Height))
                DrawText(g, GraphLabel, GraphFont, GraphLabelColor, New Rectangle(rArea.X, rArea.Y, rArea.Width, iTitle), False)
                rArea = New Rectangle(rArea.X, rArea.Y + iTitle, rArea.Width, rArea.Height - iTitle)
            End If
            Dim lNamed As List(Of BeltadorGraphSeries) = lLines.FindAll(Function(s) s.Name <> "")
            If EnableLegend AndAlso lNamed.Count > 0 Then
                ' "Ay" has both a tall letter and a descender, so the row fits any name; 4 pixels
                ' of air are added.
                Dim iLegend As Integer = CInt(Math.Ceiling(g.MeasureString("Ay", ScaleFont).Height)) + 4
                Dim x As Single = rArea.X
                For Each s As BeltadorGraphSeries In lNamed
                    ' The marker is 8 pixels across, centred 5 pixels in, so the name starts just
                    ' past it at 12.
                    DrawPoint(g, s.PointShape, s.Color, x + 5, rArea.Y + iLegend / 2.0F, 8)
                    g.DrawString(s.Name, ScaleFont, New SolidBrush(s.Color), x + 12, rArea.Y + 2)
                    ' Each entry advances by the name's width plus 24 pixels: 12 before the name
                    ' for the marker and 12 of gap after it.
                    x += 24 + g.MeasureString(s.Name, ScaleFont).Width
                Next
                rArea = New Rectangle(rArea.X, rArea.Y + iLegend, rArea.Width, rArea.Height - iLegend)
            End If

            ' Layout also stores each axis's bands and plot rectangle, which DrawScale, DrawBars
            ' and DrawSeries read below.
            Dim rPlot As Rectangle = Layout(g, lAxes, rArea)

            ' Grid and frame.
            Using penGrid As New Pen(GridColor)
                For i As Integer = 1 To GridMarksX
                    ' The lines split the width into GridMarksX + 1 equal parts. With 8 marks and
                    ' a width of 450, they fall every 50 pixels from the left edge, where
                    ' ScaleLabels puts its numbers.
                    Dim x As Single = rPlot.Left + CSng(rPlot.Width * i / (GridMarksX + 1))
                    g.DrawLine(penGrid, x, rPlot.Top, x, rPlot.Bottom)
                Next
                For i As Integer = 1 To GridMarksY
                    ' Measured from the top, while the Y scale counts from the bottom; because the
                    ' spacing is equal, the lines still coincide with the labels.
                    Dim y As Single = rPlot.Top + CSng(rPlot.Height * i / (GridMarksY + 1))
                    g.DrawLine(penGrid, rPlot.Left, y, rPlot.Right, y)
                Next
                g.DrawRectangle(penGrid, rPlot)
            End Using

            ' Drawn after the grid so the labels lie over it. Every series' scales are drawn, each
            ' in its own bands.
            For Each ax() As Axis In lAxes
                DrawScale(g, ax(0), GridMarksX)
                DrawScale(g, ax(1), GridMarksY)
            Next

            If WatermarkText <> "" Then
                ' Twice the title size and mostly transparent, centred on the plot and lying under
                ' the bars and points drawn after it.
                Using fntMark As New Font(GraphFont.FontFamily, GraphFont.Size * 2, FontStyle.Bold)
                    DrawText(g, WatermarkText, fntMark, Color.FromArgb(60, Color.Gray), rPlot, False)
                End Using
            End If

            ' Bars first, so points and lines stay on top.
            g.SetClip(rPlot)
            For i As Integer = 0 To lBarSeries.Count - 1
                ' Bar axis pairs follow the line pairs in lAxes, hence the offset by the line
                ' count.
                DrawBars(g, lBarSeries(i), lAxes(lLines.Count + i))
            Next
            For i As Integer = 0 To lLines.Count - 1
                DrawSeries(g, lLines(i), lAxes(i))
            Next
            g.ResetClip()
        End Using

        ' The new bitmap replaces the previous one only once it is complete.
        bmpImage = bmp
        bNeedsRedraw = False
    End Sub

    ''' <summary>
    ''' Gives each axis its scale band (next to the plot) and label band (beyond it) on its side,
    ''' series after series outward, and returns the plot area that is left.
    ''' </summary>
    Private Function Layout(ByVal g As Graphics, ByVal lAxes As List(Of Axis()), ByVal rArea As Rectangle) As Rectangle
        ' One height serves every horizontal scale band, measured on a short number.
        Dim iScaleHeight As Integer = CInt(Math.Ceiling(g.MeasureString("-9.9", ScaleFont).Height))
        ' Each band holds its axis, True for a scale band or False for a label band, its side, and
        ' its depth in pixels.
        Dim lBands As New List(Of Tuple(Of Axis, Boolean, BeltadorGraphSeries.LabelPostion, Integer))
        ' Total depth wanted on each side, starting at 0 for all four sides.
        Dim dSides As New Dictionary(Of BeltadorGraphSeries.LabelPostion, Integer)
        For Each p As BeltadorGraphSeries.LabelPostion In [Enum].GetValues(GetType(BeltadorGraphSeries.LabelPostion))
            dSides(p) = 0
        Next

        For Each ax() As Axis In lAxes
            For Each a As Axis In ax
                If a.ShowScale Then
                    Dim iScale As Integer
                    If a.Horizontal Then
                        ' A horizontal scale needs one line of text across, so its labels' widths
                        ' do not matter here.
                        iScale = iScaleHeight + 2 + a.CategoryPadding
                    Else
                        iScale = 4 + a.CategoryPadding
                        ' A vertical scale needs room for its widest label, so each label is
                        ' measured. Labels 0, 2.5 and 10 make the band as wide as the widest of
                        ' them plus 4 plus the padding.
                        For Each sLabel As String In ScaleLabels(a, GridMarksY)
                            iScale = Math.Max(iScale, CInt(Math.Ceiling(g.MeasureString(sLabel, ScaleFont).Width)) + 4 + a.CategoryPadding)
                        Next
                    End If
                    lBands.Add(Tuple.Create(a, True, a.ScaleSide, iScale))
                    dSides(a.ScaleSide) += iScale
                End If
                If a.LabelText <> "" Then
                    Dim sz As SizeF = g.MeasureString(a.LabelText, a.Font)
                    ' Across the band a horizontal axis needs the text's height unless it is turned.
                    Dim bAcrossIsHeight As Boolean = (a.Horizontal = (a.Orientation = BeltadorGraphSeries.LabelOrientation.Horizontal))
                    ' An X label lying flat or a Y label turned a quarter both need the text's
                    ' height across their band. An X label turned, or a Y label lying flat, needs
                    ' the text's width. Two pixels of air are added.
                    Dim iLabel As Integer = CInt(Math.Ceiling(If(bAcrossIsHeight, sz.Height, sz.Width))) + 2
                    lBands.Add(Tuple.Create(a, False, a.LabelSide, iLabel))
                    dSides(a.LabelSide) += iLabel
                End If
            Next
        Next

        ' The plot takes what the bands leave, but never less than 10 pixels each way. On a small
        ' image the bands may then run past the image edge.
        Dim rPlot As New Rectangle(rArea.Left + dSides(BeltadorGraphSeries.LabelPostion.Left),
                                   rArea.Top + dSides(BeltadorGraphSeries.LabelPostion.Top),
                                   Math.Max(rArea.Width - dSides(BeltadorGraphSeries.LabelPostion.Left) - dSides(BeltadorGraphSeries.LabelPostion.Right), 10),
                                   Math.Max(rArea.Height - dSides(BeltadorGraphSeries.LabelPostion.Top) - dSides(BeltadorGraphSeries.LabelPostion.Bottom), 10))

        ' Copying dSides just gives a dictionary with the same four keys. The values are zeroed
        ' next and then count how far out each side is filled.
        Dim dUsed As New Dictionary(Of BeltadorGraphSeries.LabelPostion, Integer)(dSides)
        For Each p As BeltadorGraphSeries.LabelPostion In dSides.Keys
            dUsed(p) = 0
        Next
        ' Bands are placed in the order collected: for each series X then Y, and for each axis its
        ' scale before its label. With two series on the left, a 30-pixel scale, an 18-pixel label
        ' and a 25-pixel scale start at Left-30, Left-48 and Left-73, going outward.
        For Each band In lBands
            Dim iOffset As Integer = dUsed(band.Item3)
            Dim r As Rectangle
            Select Case band.Item3
                Case BeltadorGraphSeries.LabelPostion.Top
                    ' Top bands grow upward from the plot's top edge, so both the offset and the
                    ' band's own depth are subtracted.
                    r = New Rectangle(rPlot.Left, rPlot.Top - iOffset - band.Item4, rPlot.Width, band.Item4)
                Case BeltadorGraphSeries.LabelPostion.Bottom
                    r = New Rectangle(rPlot.Left, rPlot.Bottom + iOffset, rPlot.Width, band.Item4)
                Case BeltadorGraphSeries.LabelPostion.Left
                    r = New Rectangle(rPlot.Left - iOffset - band.Item4, rPlot.Top, band.Item4, rPlot.Height)
                ' Right is the only side left.
                Case Else
                    r = New Rectangle(rPlot.Right + iOffset, rPlot.Top, band.Item4, rPlot.Height)
            End Select
            dUsed(band.Item3) += band.Item4
            ' A label band lands in the axis's LabelRect, a scale band in its ScaleRect.
            If band.Item2 Then band.Item1.ScaleRect = r Else band.Item1.LabelRect = r
        Next

        For Each ax() As Axis In lAxes
            ' Every axis maps into the same rectangle, so all series share one plot area even when
            ' their ranges differ.
            ax(0).Plot = rPlot
            ax(1).Plot = rPlot
        Next
        Return rPlot
    End Function

    ''' <summary>The scale's texts: one per grid line and edge, or the bar names.</summary>
    Private Function ScaleLabels(ByVal a As Axis, ByVal iGridMarks As Integer) As List(Of String)
        ' Bar names replace the numbers whatever the grid count, and the list returned is the
        ' axis's own.
        If a.Categories IsNot Nothing Then Return a.Categories
        Dim l As New List(Of String)
        ' This gives iGridMarks + 2 labels: one at each edge and one on each grid line. With 8
        ' marks and a scale of 0 to 9, they read 0, 1, … 9.
        For i As Integer = 0 To iGridMarks + 1
            Dim v As Double = a.ValueAt(i / (iGridMarks + 1))
            ' Math.Round accepts at most 15 digits, hence the cap. With a precision of 2, 1/3
            ' shows as 0.33. ToString uses the current culture.
            l.Add(If(ScalePrecision >= 0, Math.Round(v, Math.Min(ScalePrecision, 15)), v).ToString)
        Next
        Return l
    End Function

    Private Sub DrawScale(ByVal g As Graphics, ByVal a As Axis, ByVal iGridMarks As Integer)
        ' The label is drawn before the ShowScale test, so a hidden scale can still have its
        ' label.
        If a.LabelText <> "" Then
            DrawText(g, a.LabelText, a.Font, a.Color, a.LabelRect, a.Orientation = BeltadorGraphSeries.LabelOrientation.VerticalRotated)
        End If
        If Not a.ShowScale Then Return

        Dim lLabels As List(Of String) = ScaleLabels(a, iGridMarks)
        Using br As New SolidBrush(a.Color)
            For i As Integer = 0 To lLabels.Count - 1
                ' Numbers sit on the grid lines, bar names in the middle of their bar.
                Dim p As Single = If(a.Categories Is Nothing, a.ToPixel(a.ValueAt(i / (iGridMarks + 1))), a.ToPixel(i + 0.5))
                Dim sz As SizeF = g.MeasureString(lLabels(i), ScaleFont)
                Dim r As Rectangle = a.ScaleRect
                Dim pt As PointF
                Select Case a.ScaleSide
                    Case BeltadorGraphSeries.LabelPostion.Top
                        ' On a Top band the text sits against the band's lower edge, nearest the
                        ' plot, and the padding lifts it further away.
                        pt = New PointF(p - sz.Width / 2, r.Bottom - sz.Height - a.CategoryPadding)
                    Case BeltadorGraphSeries.LabelPostion.Bottom
                        ' On a Bottom band the text hangs from the band's top edge, below the
                        ' plot.
                        pt = New PointF(p - sz.Width / 2, r.Top + 2 + a.CategoryPadding)
                    Case BeltadorGraphSeries.LabelPostion.Left
                        ' On a Left band the text is right-aligned against the plot side.
                        pt = New PointF(r.Right - sz.Width - 2 - a.CategoryPadding, p - sz.Height / 2)
                    Case Else
                        pt = New PointF(r.Left + 2 + a.CategoryPadding, p - sz.Height / 2)
                End Select
                ' Kept inside the image, so the end labels are not cut off.
                pt.X = Math.Max(0, Math.Min(pt.X, szSize.Width - sz.Width))
                ' For a 400-pixel-wide image, a 30-pixel label centred at 390 starts at 370
                ' instead of 375.
                pt.Y = Math.Max(0, Math.Min(pt.Y, szSize.Height - sz.Height))
                g.DrawString(lLabels(i), ScaleFont, br, pt)
            Next
        End Using
    End Sub

    ''' <summary>Centres text in the rectangle, turned a quarter left when bRotated.</summary>
    Private Shared Sub DrawText(ByVal g As Graphics, ByVal sText As String, ByVal fnt As Font, ByVal clr As Color, ByVal r As Rectangle, ByVal bRotated As Boolean)
        ' The text is centred both ways around the origin, which the translation moves to the
        ' rectangle's middle.
        Using br As New SolidBrush(clr), sf As New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
            g.TranslateTransform(r.Left + r.Width / 2.0F, r.Top + r.Height / 2.0F)
            ' Negative degrees turn counter-clockwise on screen, so the text reads from bottom to
            ' top.
            If bRotated Then g.RotateTransform(-90)
            g.DrawString(sText, fnt, br, 0, 0, sf)
            ' Clears every transform on the Graphics, not only the ones set here.
            g.ResetTransform()
        End Using
    End Sub

    Private Sub DrawSeries(ByVal g As Graphics, ByVal s As BeltadorGraphSeries, ByVal ax() As Axis)
        ' Formulas run across the whole X scale, two pixels a step.
        For Each f As BeltadorGraphFormula In s.Formulas.ToList
            Dim lCurve As New List(Of PointF)
            Using pen As New Pen(f.Color, Math.Max(f.LineSize, 1))
                ' About half as many evaluations as pixels. Each evaluation builds and parses the
                ' expression anew.
                For px As Integer = ax(0).Plot.Left To ax(0).Plot.Right Step 2
                    ' Converts the pixel column to a value: at the plot's left edge the fraction
                    ' is 0, giving the X scale's minimum.
                    Dim y As Double = f.Evaluate(ax(0).ValueAt((px - ax(0).Plot.Left) / ax(0).Plot.Width))
                    Dim py As Single = ax(1).ToPixel(y)
                    ' NaN comes from a failed evaluation or from a log Y scale at or below 0; a
                    ' huge pixel comes from a value far off the scale. Either ends the current
                    ' run, so a gap is left instead of a line jumping across.
                    If Single.IsNaN(py) OrElse Single.IsInfinity(py) OrElse Math.Abs(py) > 100000 Then
                        If lCurve.Count > 1 Then g.DrawLines(pen, lCurve.ToArray)
                        lCurve.Clear()
                    Else
                        lCurve.Add(New PointF(px, py))
                    End If
                Next
                ' Draws the last run. A run of one point is dropped, as DrawLines needs at least
                ' two.
                If lCurve.Count > 1 Then g.DrawLines(pen, lCurve.ToArray)
            End Using
        Next

        Dim xs As List(Of Double) = Nothing, ys As List(Of Double) = Nothing
        ' A snapshot taken under the series' lock, limited to the last LastX / LastY points when
        ' those are enabled, so points added meanwhile do not change the lists being read.
        s.CopyPoints(xs, ys)
        Dim lPoints As New List(Of PointF)
        For i As Integer = 0 To xs.Count - 1
            Dim pt As New PointF(ax(0).ToPixel(xs(i)), ax(1).ToPixel(ys(i)))
            ' Points a log scale cannot place are left out.
            If Not (Single.IsNaN(pt.X) OrElse Single.IsNaN(pt.Y)) Then lPoints.Add(pt)
        Next

        ' Lines join the points in the order they were added, not sorted by X.
        If s.ConnectPoints AndAlso lPoints.Count > 1 Then
            Using pen As New Pen(s.Color, Math.Max(s.LineSize, 1))
                g.DrawLines(pen, lPoints.ToArray)
            End Using
        End If
        If s.PointSize > 0 Then
            ' Integer.MinValue is not a rounded pixel reached here, so the first point is always
            ' drawn.
            Dim ptLast As New Point(Integer.MinValue, 0)
            For Each pt As PointF In lPoints
                ' A point on the same pixel as the one before adds nothing to the picture.
                Dim ptPixel As Point = Point.Round(pt)
                ' Compared after rounding to whole pixels, and only against the point just drawn,
                ' so a series that returns to an earlier pixel draws there again.
                If ptPixel = ptLast Then Continue For
                DrawPoint(g, s.PointShape, s.Color, pt.X, pt.Y, s.PointSize)
                ptLast = ptPixel
            Next
        End If
    End Sub

    Private Shared Sub DrawPoint(ByVal g As Graphics, ByVal shape As BeltadorGraphSeries.PointShapes, ByVal clr As Color, ByVal x As Single, ByVal y As Single, ByVal iSize As Integer)
        ' Half the size: the shape spans iSize pixels centred on x, y.
        Dim r As Single = iSize / 2.0F
        Using br As New SolidBrush(clr)
            Select Case shape
                Case BeltadorGraphSeries.PointShapes.Circle
                    g.FillEllipse(br, x - r, y - r, iSize, iSize)
                Case BeltadorGraphSeries.PointShapes.Square
                    g.FillRectangle(br, x - r, y - r, iSize, iSize)
                Case Else
                    ' The others are regular outlines around the point, a corner at the top; the
                    ' star alternates between the full and two-fifths radius.
                    Dim iCorners As Integer = 3
                    If shape = BeltadorGraphSeries.PointShapes.Diamond Then iCorners = 4
                    If shape = BeltadorGraphSeries.PointShapes.Pentagon Then iCorners = 5
                    If shape = BeltadorGraphSeries.PointShapes.Star Then iCorners = 10
                    Dim pts(iCorners - 1) As PointF
                    For i As Integer = 0 To iCorners - 1
                        ' Corners start at -90 degrees, straight up, and step evenly; a triangle's
                        ' corners fall at -90, 30 and 150 degrees.
                        Dim dAngle As Double = -Math.PI / 2 + 2 * Math.PI * i / iCorners
                        ' Even corners are the star's five tips and odd ones its inner corners. A
                        ' point size of 8 gives a radius of 4 at the tips and 1.6 inside.
                        Dim dRadius As Double = If(shape = BeltadorGraphSeries.PointShapes.Star AndAlso i Mod 2 = 1, r * 0.4, r)
                        pts(i) = New PointF(CSng(x + dRadius * Math.Cos(dAngle)), CSng(y + dRadius * Math.Sin(dAngle)))
                    Next
                    g.FillPolygon(br, pts)
            End Select
        End Using
    End Sub

    ''' <summary>
    ''' One bar per name, each a unit wide from 0 along the category scale, reaching from the origin
    ''' side to its value on the other scale.
    ''' </summary>
    Private Sub DrawBars(ByVal g As Graphics, ByVal b As BeltadorGraphSeries_Bar, ByVal ax() As Axis)
        ' Bars grow from the top or bottom unless the origin is Left or Right, the same test
        ' GetAxes uses to choose the category axis.
        Dim bVertical As Boolean = Not (b.BarOriginSide = BeltadorGraphSeries_Bar.BarOrigin.Left OrElse b.BarOriginSide = BeltadorGraphSeries_Bar.BarOrigin.Right)
        Dim aCategory As Axis = If(bVertical, ax(0), ax(1))
        Dim aValue As Axis = If(bVertical, ax(1), ax(0))
        ' Every axis has the same plot, so the value axis's rectangle gives the origin edge.
        Dim rPlot As Rectangle = aValue.Plot
        Dim i As Integer = 0
        Using br As New SolidBrush(b.Color)
            For Each kv As KeyValuePair(Of String, Double) In b.Points
                ' Each bar spans 0.8 of its unit on the category scale, leaving 0.1 either side as
                ' a gap: bar 0 runs from 0.1 to 0.9, bar 1 from 1.1 to 1.9.
                Dim c0 As Single = aCategory.ToPixel(i + 0.1), c1 As Single = aCategory.ToPixel(i + 0.9)
                Dim v As Single = aValue.ToPixel(kv.Value)
                Dim r As RectangleF
                Select Case b.BarOriginSide
                    Case BeltadorGraphSeries_Bar.BarOrigin.Top
                        r = RectangleF.FromLTRB(c0, rPlot.Top, c1, v)
                    Case BeltadorGraphSeries_Bar.BarOrigin.Left
                        ' On a vertical category axis the larger value is higher up, so c1 is the
                        ' top edge and c0 the bottom.
                        r = RectangleF.FromLTRB(rPlot.Left, c1, v, c0)
                    Case BeltadorGraphSeries_Bar.BarOrigin.Right
                        r = RectangleF.FromLTRB(v, c1, rPlot.Right, c0)
                    Case Else
                        ' A Bottom origin is the default: the bar reaches up from the plot's
                        ' bottom edge to the value's pixel.
                        r = RectangleF.FromLTRB(c0, v, c1, rPlot.Bottom)
                End Select
                g.FillRectangle(br, r)
                ' Outlined in black whatever the series colour.
                g.DrawRectangle(Pens.Black, r.X, r.Y, r.Width, r.Height)
                ' Counts the names so each bar takes the next unit on the category scale.
                i += 1
            Next
        End Using
    End Sub
#End Region
End Class
