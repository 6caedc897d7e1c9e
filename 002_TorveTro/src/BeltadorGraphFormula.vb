Imports System.Globalization

''' <summary>
''' A curve drawn across a series' X range: Formula is an arithmetic expression in [x], e.g.
''' "[x] * [x]", worked out by DataTable.Compute.
''' </summary>
Public Class BeltadorGraphFormula
    Public Property Formula As String = "[x]"
    Public Property Color As Color = Color.Black
    Public Property LineSize As Integer = 1

    ''' <summary>
    ''' The formula's value at x, or NaN where it cannot be worked out (e.g. a division by zero).
    ''' </summary>
    Public Function Evaluate(ByVal x As Double) As Double
        Try
            ' The value always carries a decimal point so the expression is not worked out in
            ' whole numbers, and brackets keep a negative value whole: "[x] * [x]" at -2 is
            ' "(-2.0) * (-2.0)".
            Dim sValue As String = "(" & x.ToString("0.0###############", CultureInfo.InvariantCulture) & ")"
            Return CDbl(New DataTable().Compute(Formula.Replace("[x]", sValue), ""))
        Catch ex As Exception
            Return Double.NaN
        End Try
    End Function

    Public Structure BestFitResult
        Dim m As Double
        Dim b As Double
        Dim r As Double
        Dim StDevX As Double
        Dim StDevY As Double
        Dim StErrX As Double
        Dim StErrY As Double
        Dim xmin As Double
        Dim xmax As Double
        Dim ymin As Double
        Dim ymax As Double
        ''' <summary>The distance of the deviation lines from the regression line.</summary>
        Dim StandardDeviationUsed As Double
        Dim RegressionFormula As String
        Dim PositiveStandardDeviationFormula As String
        Dim NegativeStandardDeviationFormula As String
    End Structure

    ''' <summary>
    ''' Least-squares line y = m x + b through the series' points, with lines StandardDeviations
    ''' residual standard deviations above and below it. StDev is the sample standard deviation,
    ''' StErr the standard error of the mean (StDev / sqrt(n)), r the correlation coefficient. For
    ''' (1,2), (2,4), (3,6): m 2, b 0, r 1, and no deviation, as every point is on the line.
    ''' </summary>
    Public Shared Function GenerateFormulaForLinearBestFit(ByVal Series As BeltadorGraphSeries, ByVal StandardDeviations As Double) As BestFitResult
        Dim R As New BestFitResult
        Dim xs As List(Of Double) = Nothing, ys As List(Of Double) = Nothing
        Series.CopyPoints(xs, ys)
        Dim n As Integer = xs.Count

        Dim dMeanX As Double = xs.Average, dMeanY As Double = ys.Average
        Dim Sxx As Double = 0, Syy As Double = 0, Sxy As Double = 0
        For i As Integer = 0 To n - 1
            Sxx += (xs(i) - dMeanX) ^ 2
            Syy += (ys(i) - dMeanY) ^ 2
            Sxy += (xs(i) - dMeanX) * (ys(i) - dMeanY)
        Next

        R.m = Sxy / Sxx
        R.b = dMeanY - R.m * dMeanX
        R.r = Sxy / Math.Sqrt(Sxx * Syy)
        R.StDevX = Math.Sqrt(Sxx / (n - 1))
        R.StDevY = Math.Sqrt(Syy / (n - 1))
        R.StErrX = R.StDevX / Math.Sqrt(n)
        R.StErrY = R.StDevY / Math.Sqrt(n)
        R.xmin = xs.Min : R.xmax = xs.Max
        R.ymin = ys.Min : R.ymax = ys.Max

        Dim dResiduals As Double = 0
        For i As Integer = 0 To n - 1
            dResiduals += (ys(i) - (R.m * xs(i) + R.b)) ^ 2
        Next
        R.StandardDeviationUsed = StandardDeviations * Math.Sqrt(dResiduals / (n - 2))

        R.RegressionFormula = LineFormula(R.m, R.b)
        R.PositiveStandardDeviationFormula = LineFormula(R.m, R.b + R.StandardDeviationUsed)
        R.NegativeStandardDeviationFormula = LineFormula(R.m, R.b - R.StandardDeviationUsed)
        Return R
    End Function

    Private Shared Function LineFormula(ByVal m As Double, ByVal b As Double) As String
        Return String.Format(CultureInfo.InvariantCulture, "({0:0.0###############}) * [x] + ({1:0.0###############})", m, b)
    End Function
End Class
