' Draws charts with FlexGraph, BeltadorGraph and the statistics classes, and checks them either by
' counting pixels of one colour or by reading computed limits, ranges and interval tables. Table
' builds the one-table DataSet that most FlexGraph series are fed. Count is the pixel test: series
' and lines are given a distinct colour, and a loose lower bound on that colour's pixels shows
' they were drawn. Histogram tests read the bar table from the graph it creates.
Imports TorveTro
Imports Xunit

Public Class ChartTests
    ''' <summary>
    ''' xs and ys must be the same length. XCol is added without a type, so X values are stored as
    ''' strings, while YCol holds Decimal.
    ''' </summary>
    Private Shared Function Table(xs As Object(), ys As Double()) As DataSet
        Dim ds As New DataSet
        ds.Tables.Add("Data")
        ds.Tables(0).Columns.Add("XCol")
        ds.Tables(0).Columns.Add("YCol", GetType(Decimal))
        For i As Integer = 0 To xs.Length - 1
            ds.Tables(0).Rows.Add(xs(i), ys(i))
        Next
        Return ds
    End Function

    ''' <summary>
    ''' Compares by ARGB value because a pixel read back carries no colour name, and Color equality
    ''' would then fail against a named colour such as Color.Red. It reads every pixel with
    ''' GetPixel, which is slow but fine for these small images.
    ''' </summary>
    Private Shared Function Count(bmp As Bitmap, clr As Color) As Integer
        Dim n As Integer = 0
        For y As Integer = 0 To bmp.Height - 1
            For x As Integer = 0 To bmp.Width - 1
                If bmp.GetPixel(x, y).ToArgb = clr.ToArgb Then n += 1
            Next
        Next
        Return n
    End Function

    <Fact>
    Public Sub FlexGraphPlotsNumericOrdinalAndParetoAxesWithLogYAndLines()
        ' The same log-Y series is drawn on each X axis type. Red is the series line and points,
        ' and blue is the horizontal line at 500. Each must cover more than 100 pixels.
        For Each axis As XAxisType In {XAxisType.Arithmatic, XAxisType.Ordinal, XAxisType.Pareto}
            Dim g As New FlexGraph(400, 300)
            g.XAxisType = axis
            Dim s As New GraphSeries With {.DataSource = Table({1, 2, 3, 4}, {1, 10, 100, 1000}), .PlotYAxis = True, .DrawPoints = True, .LineColor = Color.Red,
                                           .YAxisType = YAxisType.Logarithmic, .YMinValue = 1, .YMaxValue = 1000}
            s.HorizontalLines.Add(New HorizontalLine(500, "Limit") With {.Color = Color.Blue})
            g.Series.Add(s)
            Dim bmp As Bitmap = g.Plot()
            Assert.Equal(New Size(400, 300), bmp.Size)
            ' The axis name is the assertion message, so a failure names the axis type.
            Assert.True(Count(bmp, Color.Red) > 100, axis.ToString)
            Assert.True(Count(bmp, Color.Blue) > 100, axis.ToString)
        Next
    End Sub

    <Fact>
    Public Sub FlexGraphPlotsWithoutAYAxisWithAZeroLabelStepAndOnALogXAxis()
        Dim g As New FlexGraph(400, 300)
        g.Series.Add(New GraphSeries With {.DataSource = Table({1, 2, 3}, {1, 2, 3}), .YMaxValue = 3})
        g.Series(0).PlotYAxis = False
        ' With its only series not plotting a Y axis, the graph gives Nothing instead of a bitmap.
        Assert.Null(g.Plot())
        g = New FlexGraph(400, 300)
        ' A YLabelStep of 0 must not stop the plot; the red line still appears.
        g.Series.Add(New GraphSeries With {.DataSource = Table({1, 2, 3}, {1, 2, 3}), .YMaxValue = 3, .YLabelStep = 0, .LineColor = Color.Red})
        Assert.True(Count(g.Plot(), Color.Red) > 100)
        g = New FlexGraph(400, 300) With {.XAxisType = XAxisType.Logarithmic}
        ' X values 1, 10 and 100 are one decade apart on the log X axis.
        g.Series.Add(New GraphSeries With {.DataSource = Table({1, 10, 100}, {1, 2, 3}), .YMaxValue = 3, .LineColor = Color.Red})
        Assert.True(Count(g.Plot(), Color.Red) > 100)
    End Sub

    <Fact>
    Public Sub FlexGraphShowsAllOfARightYAxis()
        Dim counts As New List(Of Integer)
        ' Only the Y axis labels are red, so the count measures how much of the label column is
        ' visible on each side.
        For Each side As HorizontalAlignment In {HorizontalAlignment.Left, HorizontalAlignment.Right}
            Dim g As New FlexGraph(400, 300)
            g.Series.Add(New GraphSeries With {.DataSource = Table({1, 2}, {0, 100}), .YMaxValue = 100, .YLabelStep = 20, .YAxisLabelColor = Color.Red, .YAxisAlignment = side})
            counts.Add(Count(g.Plot(), Color.Red))
        Next
        Assert.True(counts(0) > 50)
        ' A right-aligned axis must show as many red pixels as a left one, so none of its labels
        ' are clipped at the image edge.
        Assert.Equal(counts(0), counts(1))
    End Sub

    <Fact>
    Public Sub FlexGraphConfigurationReloadsFontFamiliesAndTheYLabelColour()
        Dim serif As String = FontFamily.GenericSerif.Name
        Dim g As New FlexGraph(400, 300) With {.Title = "T", .XAxisLegend = "X", .TitleFont = New Font(serif, 12)}
        g.Series.Add(New GraphSeries With {.DataSource = Table({1, 2}, {1, 2}), .TableName = "Data", .XColumn = "XCol", .YColumn = "YCol", .YAxisLegend = "Y", .YAxisLabelColor = Color.Red})
        ' ConfigDataset holds the settings as tables. A FlexGraph built from it must give back the
        ' title font family and the series label colour.
        Dim ds As DataSet = g.ConfigDataset
        Dim back As New FlexGraph(ds)
        Assert.Equal(serif, back.TitleFont.FontFamily.Name)
        Assert.Equal(Color.Red.ToArgb, back.Series(0).YAxisLabelColor.ToArgb)
        ' A configuration saved before the fix holds the family's debug text.
        ds.Tables("FLEXGRAPH").Rows(0)("titlefontfamily") = "[FontFamily: Name=" & serif & "]"
        ' The family name must still be recovered from inside the bracketed text.
        Assert.Equal(serif, New FlexGraph(ds).TitleFont.FontFamily.Name)
    End Sub

    <Fact>
    Public Sub CorrectYRangeRoundsSmallAndNegativeMaximaUp()
        ' The data maximum 0.3 is below 1, and the expected result is a maximum of 1.
        Dim s As New GraphSeries With {.DataSource = Table({1, 2}, {0.2, 0.3}), .YColumn = "YCol"}
        s.CorrectYRange()
        Assert.Equal(1D, s.YMaxValue)
        ' A negative maximum rounds up toward zero: -37 becomes -30, with the given minimum of
        ' -230 left in place.
        s = New GraphSeries With {.DataSource = Table({1, 2}, {-50, -37}), .YColumn = "YCol", .YMinValue = -230}
        s.CorrectYRange()
        Assert.Equal(-30D, s.YMaxValue)
    End Sub

    <Fact>
    Public Sub CorrectYRangeLowersTheMinimumToDataAndLinesBelowIt()
        ' The data minimum of -30 becomes the Y minimum.
        Dim s As New GraphSeries With {.DataSource = Table({1, 2}, {-30, 40}), .YColumn = "YCol"}
        s.CorrectYRange()
        Assert.Equal(-30D, s.YMinValue)
        s = New GraphSeries With {.DataSource = Table({1, 2}, {5, 40}), .YColumn = "YCol"}
        ' A horizontal line below the data pulls the minimum down to -120, so the limit line stays
        ' on the chart.
        s.HorizontalLines.Add(New HorizontalLine(-120, "LCL"))
        s.CorrectYRange()
        Assert.Equal(-120D, s.YMinValue)
    End Sub

    <Fact>
    Public Sub XBarRLimitsUseTheSubgroupSizeConstants()
        Dim chart As New XBarRBar
        ' Two subgroups of seven: means 10 and 11, each with range 2. The XBar limits are 10.5 ±
        ' 0.419 × 2 = 11.338 and 9.662. The R limits are 1.924 × 2 = 3.848 and 0.076 × 2 = 0.152.
        ' All are expected to two decimal places.
        For Each values As Decimal() In {New Decimal() {9, 10, 11, 10, 10, 10, 10}, New Decimal() {10, 11, 12, 11, 11, 11, 11}}
            Dim group As New SubGroup("G")
            For Each v As Decimal In values
                group.Members.Add(New SubGroupMember(v))
            Next
            chart.SubGroups.Add(group)
        Next
        ' R-bar 2 and X-double-bar 10.5 with A2 0.419, D4 1.924 and D3 0.076 for size 7.
        Assert.Equal(11.34D, chart.UCL(XBarRBar.XBarRBarMode.XBar))
        Assert.Equal(9.66D, chart.LCL(XBarRBar.XBarRBarMode.XBar))
        Assert.Equal(3.85D, chart.UCL(XBarRBar.XBarRBarMode.RBar))
        Assert.Equal(0.15D, chart.LCL(XBarRBar.XBarRBarMode.RBar))
        ' The largest average or the UCL, taken as a whole number, plus 1: 11.34 gives 12.
        Assert.Equal(12, chart(XBarRBar.XBarRBarMode.XBar))
    End Sub

    <Fact>
    Public Sub HistogramGroupsTheValuesIntoSquareRootManyIntervals()
        Dim ds As New DataSet
        ds.Tables.Add("V").Columns.Add("Val", GetType(Decimal))
        ' 49 values from 0 to 70, most of them in the middle of 7 intervals of 10.
        For Each group As Integer() In {({0, 1}), ({70, 1}), ({5, 3}), ({15, 5}), ({25, 7}), ({35, 17}), ({45, 7}), ({55, 5}), ({65, 3})}
            For j As Integer = 1 To group(1)
                ds.Tables(0).Rows.Add(CDec(group(0)))
            Next
        Next
        Dim h As New Histogram With {.TableName = "V", .ValueColumn = "Val"}
        h.DataSource = ds
        h.DecimalPlaces = 1
        ' IntervalCount is the square root of the 49 values, 7, so the width set here is 70 / 7 =
        ' 10.
        h.IntervalSize = h.Range / h.IntervalCount
        Dim bars As DataTable = h.CreateGraph().Series(0).DataSource.Tables(0)
        Assert.Equal(7, bars.Rows.Count)
        Assert.Equal(10D, h.IntervalSize)
        ' The fourth bar spans 30 to 40 and holds the seventeen 35s.
        Assert.Equal(17, CInt(bars.Rows(3)("YCOL")))
    End Sub

    <Fact>
    Public Sub HistogramByTheRuleOfThumbBuildsItsIntervals()
        Dim ds As New DataSet
        ds.Tables.Add("V").Columns.Add("Val", GetType(Decimal))
        For v As Integer = 0 To 70 Step 5
            ds.Tables(0).Rows.Add(CDec(v))
        Next
        Dim h As New Histogram With {.TableName = "V", .ValueColumn = "Val"}
        h.DataSource = ds
        ' The private field is set by reflection to select the rule-of-thumb method, so
        ' IntervalCount is derived that way from the fifteen values 0 to 70 in steps of 5.
        GetType(Histogram).GetField("iIntervalCalculationMethod", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(h, Histogram.IntervalCalculationMethod.RuleOfThumb)
        ' Of the counts 7 to 10 over the range 70, 7 and 10 give whole widths; the smaller, 7, is taken.
        Assert.Equal(7, h.IntervalCount)
        h.IntervalSize = 10
        ' A width of 10 over 0 to 70 gives seven bars, matching the count.
        Assert.Equal(7, h.CreateGraph().Series(0).DataSource.Tables(0).Rows.Count)
    End Sub

    <Fact>
    Public Sub HistogramCountsAValueOnASharedBoundOnceUnderACommaCulture()
        Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        ' A culture whose decimal separator is a comma. Interval bounds must still compare as
        ' numbers, so that a value on a shared bound is counted in one bar only.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Dim ds As New DataSet
            ds.Tables.Add("V").Columns.Add("Val", GetType(Decimal))
            For Each v As Decimal In {0, 10, 20, 20, 30, 40, 40, 50, 60}
                ds.Tables(0).Rows.Add(v)
            Next
            ' DataSource set last, after the decimal places.
            Dim h As New Histogram With {.TableName = "V", .ValueColumn = "Val", .DecimalPlaces = 1}
            h.DataSource = ds
            h.IntervalSize = 20
            Dim bars As DataTable = h.CreateGraph().Series(0).DataSource.Tables(0)
            ' Three intervals of 20: a value on 20 or 40 goes to the upper one, and 60 to the last.
            Assert.Equal({2, 3, 4}, bars.Rows.Cast(Of DataRow).Select(Function(r) CInt(r("YCOL"))).ToArray())
        Finally
            ' The thread culture is restored in Finally, so later tests on this thread keep their
            ' formatting even if an assertion fails.
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    <Fact>
    Public Sub StandardDeviationIsThePopulationForm()
        ' Mean 5, squared deviations sum to 32, 32 / 8 = 4, and the root is 2. Dividing by n - 1 =
        ' 7 would not give 2.
        Assert.Equal(2D, mGlobals_Graphing.StandardDeviation(New Decimal() {2, 4, 4, 4, 5, 5, 7, 9}))
    End Sub

    <Fact>
    Public Sub GraphDrawsLineAndBarSeriesAndRedrawsOnlyOnChange()
        Dim g As New BeltadorGraph With {.Size = New Size(300, 200)}
        Dim line As New BeltadorGraphSeries With {.Color = Color.Red, .LineSize = 3, .ConnectPoints = True, .AutoScaleX = True, .AutoScaleY = True}
        ' The line runs from (0,0) to (10,10), drawn over two bars A and B.
        line.Add(0, 0)
        line.Add(10, 10)
        Dim bars As New BeltadorGraphSeries_Bar With {.Color = Color.Blue, .AutoScaleY = True}
        bars.Add("A", 5)
        bars.Add("B", 8)
        g.AddSeries(bars)
        g.AddSeries(line)

        Dim bmp As Bitmap = g.GetImage(False)
        ' The first GetImage draws, so HasChanged reports true.
        Assert.True(g.HasChanged)
        Assert.True(Count(bmp, Color.Red) > 50)
        Assert.True(Count(bmp, Color.Blue) > 200)
        ' With nothing changed, the very same Bitmap object comes back and HasChanged turns false.
        Assert.Same(bmp, g.GetImage(False))
        Assert.False(g.HasChanged)
        ' Adding a point marks the graph changed, so the next call draws a new bitmap.
        line.Add(5, 2)
        Assert.NotSame(bmp, g.GetImage(False))
        Assert.True(g.HasChanged)
    End Sub

    <Fact>
    Public Sub BarCategoryAxisCountsABarThatDoesNotWidenTheValues()
        Dim bars As New BeltadorGraphSeries_Bar With {.AutoScaleX = True, .AutoScaleY = True}
        bars.Add("A", 8)
        bars.Add("B", 2)
        bars.Add("C", 5)
        ' Three categories give an X scale maximum of 3, whatever their values. B, the smallest,
        ' still counts.
        Assert.Equal(3, bars.XScaleMax)
    End Sub

    <Fact>
    Public Sub LinearBestFitGivesTheLineAndItsFormula()
        Dim s As New BeltadorGraphSeries
        For x As Integer = 1 To 5
            ' The points lie exactly on y = 2x + 1: slope 2, intercept 1, correlation 1 and no
            ' spread about the line.
            s.Add(x, 2 * x + 1)
        Next
        Dim r As BeltadorGraphFormula.BestFitResult = BeltadorGraphFormula.GenerateFormulaForLinearBestFit(s, 3)
        Assert.Equal(2, r.m, 9)
        Assert.Equal(1, r.b, 9)
        Assert.Equal(1, r.r, 9)
        Assert.Equal(0, r.StandardDeviationUsed, 9)
        ' The regression formula evaluated at x = 3 gives 2 × 3 + 1 = 7.
        Assert.Equal(7, New BeltadorGraphFormula With {.Formula = r.RegressionFormula}.Evaluate(3), 9)
        ' [x] stands for the variable, so (-2) × (-2) = 4.
        Assert.Equal(4, New BeltadorGraphFormula With {.Formula = "[x] * [x]"}.Evaluate(-2), 9)
    End Sub
End Class
