' Holds one plotted series' settings: which DataSet columns feed it, how its Y axis is scaled
' (arithmetic or logarithmic, bounds and label step), the line, point and bar flags, and its
' colours, fonts and reference lines. Most properties just store values; BarWidth keeps positive
' widths odd, and YMinValue and YAxisType together keep a logarithmic minimum off zero.
' CorrectYRange reads the data and the reference lines to set the Y bounds and label step, so
' DataSource and HorizontalLines should be filled before it is called.
Option Strict Off
Option Explicit On
Imports System.Windows.Forms

Public Class GraphSeries
    Private bPlotYAxis As Boolean = False
    ''' <summary>
    ''' Reference lines whose YValues CorrectYRange folds into the Y bounds; exposed read-only, so
    ''' callers add lines to this same instance.
    ''' </summary>
    Private colHorizontalLines As HorizontalLineCollection = New HorizontalLineCollection
    Private bDrawPoints As Boolean = False
    Private bDrawBars As Boolean = False
    Private bDrawLines As Boolean = True
    Private iBarWidth As Integer = 10
    Private iLineWidth As Integer = 1
    Private tbTimeBase As TimeBase = TimeBase.Second
    Private iYLogBase As Integer = 10
    Private iXLogBase As Integer = 10
    ''' <summary>
    ''' CorrectYRange divides by this before replacing it, so it must not be zero when that runs.
    ''' </summary>
    Private dYLabelStep As Decimal = 1000
    Private dsDataSource As DataSet
    Private clrGridColor As Color = Color.LightGreen
    Private clrLineColor As Color = Color.Blue
    Private clrBarColor As Color = Color.Green
    Private sTableName As String = "Data"
    Private sXColumn As String = "XCol"
    Private sYColumn As String = "YCol"
    Private atYAxisType As YAxisType = YAxisType.Arithmatic
    Private iYMaxValue As Decimal = 1000
    Private iYMinValue As Decimal = 0
    Private sYAxisLegend As String = "Default Y-Axis Label"
    Private fntYAxisLegendFont As New Font("Arial", 10, FontStyle.Bold)
    Private clrYAxisLegendColor As Color = Color.Black
    Private fntYAxisLabelFont As New Font("Arial", 8, FontStyle.Bold)
    Private clrYAxisLabelColor As Color = Color.Black
    Private haYAxisAlignment As HorizontalAlignment = HorizontalAlignment.Left

    Public Property LineWidth() As Integer
        Get
            Return iLineWidth
        End Get
        Set(ByVal Value As Integer)
            iLineWidth = Value
        End Set
    End Property
    Public ReadOnly Property YRange() As Decimal
        Get
            ' The absolute value keeps the span positive even if the bounds are set the wrong way
            ' round.
            Return Math.Abs(YMaxValue - YMinValue)
        End Get
    End Property
    Public Property PlotYAxis() As Boolean
        Get
            Return bPlotYAxis
        End Get
        Set(ByVal Value As Boolean)
            bPlotYAxis = Value
        End Set
    End Property
    Public Property YAxisAlignment() As HorizontalAlignment
        Get
            Return haYAxisAlignment
        End Get
        Set(ByVal Value As HorizontalAlignment)
            haYAxisAlignment = Value
        End Set
    End Property
    Public Property BarWidth() As Integer
        Get
            Return iBarWidth
        End Get
        Set(ByVal Value As Integer)
            iBarWidth = Value
            ' Even positive widths drop by one, e.g. 10 becomes 9 while 9 stays 9; zero and
            ' negative values are kept as given.
            If iBarWidth Mod 2 = 0 And iBarWidth > 0 Then iBarWidth -= 1
        End Set
    End Property
    Public Property DrawBars() As Boolean
        Get
            Return bDrawBars
        End Get
        Set(ByVal Value As Boolean)
            bDrawBars = Value
        End Set
    End Property
    Public Property DrawPoints() As Boolean
        Get
            Return bDrawPoints
        End Get
        Set(ByVal Value As Boolean)
            bDrawPoints = Value
        End Set
    End Property
    Public Property DrawLines() As Boolean
        Get
            Return bDrawLines
        End Get
        Set(ByVal Value As Boolean)
            bDrawLines = Value
        End Set
    End Property
    Public ReadOnly Property HorizontalLines() As HorizontalLineCollection
        Get
            Return colHorizontalLines
        End Get
    End Property
    Public Property YAxisLabelFont() As Font
        Get
            Return fntYAxisLabelFont
        End Get
        Set(ByVal Value As Font)
            fntYAxisLabelFont = Value
        End Set
    End Property
    Public Property YAxisLegendFont() As Font
        Get
            Return fntYAxisLegendFont
        End Get
        Set(ByVal Value As Font)
            fntYAxisLegendFont = Value
        End Set
    End Property
    Public Property YAxisLegend() As String
        Get
            Return sYAxisLegend
        End Get
        Set(ByVal Value As String)
            sYAxisLegend = Value
        End Set
    End Property
    Public Property YAxisLegendColor() As Color
        Get
            Return clrYAxisLegendColor
        End Get
        Set(ByVal Value As Color)
            clrYAxisLegendColor = Value
        End Set
    End Property
    Public Property YAxisLabelColor() As Color
        Get
            Return clrYAxisLabelColor
        End Get
        Set(ByVal Value As Color)
            clrYAxisLabelColor = Value
        End Set
    End Property
    Public Property GridColor() As Color
        Get
            Return clrGridColor
        End Get
        Set(ByVal Value As Color)
            clrGridColor = Value
        End Set
    End Property
    Public Property LineColor() As Color
        Get
            Return clrLineColor
        End Get
        Set(ByVal Value As Color)
            clrLineColor = Value
        End Set
    End Property
    Public Property BarColor() As Color
        Get
            Return clrBarColor
        End Get
        Set(ByVal Value As Color)
            clrBarColor = Value
        End Set
    End Property
    Public Property YLabelStep() As Decimal
        Get
            Return dYLabelStep
        End Get
        Set(ByVal Value As Decimal)
            dYLabelStep = Value
        End Set
    End Property
    Public Property YLogBase() As Integer
        Get
            Return iYLogBase
        End Get
        Set(ByVal Value As Integer)
            iYLogBase = Value
        End Set
    End Property
    Public Property DataSource() As DataSet
        Get
            Return dsDataSource
        End Get
        Set(ByVal Value As DataSet)
            dsDataSource = Value
        End Set
    End Property
    Public Property YMinValue() As Decimal
        Get
            Return iYMinValue
        End Get
        Set(ByVal Value As Decimal)
            iYMinValue = Value
            ' In logarithmic mode a zero minimum becomes 1 so the axis does not start at zero;
            ' negative values are not altered.
            If YAxisType = YAxisType.Logarithmic AndAlso iYMinValue = 0 Then iYMinValue = 1
        End Set
    End Property
    Public Property YMaxValue() As Decimal
        Get
            Return iYMaxValue
        End Get
        Set(ByVal Value As Decimal)
            iYMaxValue = Value
        End Set
    End Property
    Public Property TableName() As String
        Get
            Return sTableName
        End Get
        Set(ByVal Value As String)
            sTableName = Value
        End Set
    End Property
    Public Property XColumn() As String
        Get
            Return sXColumn
        End Get
        Set(ByVal Value As String)
            sXColumn = Value
        End Set
    End Property
    Public Property YColumn() As String
        Get
            Return sYColumn
        End Get
        Set(ByVal Value As String)
            sYColumn = Value
        End Set
    End Property
    Public Property YAxisType() As YAxisType
        Get
            Return atYAxisType
        End Get
        Set(ByVal Value As YAxisType)
            atYAxisType = Value
            ' Repeats the zero check so the order of setting does not matter: setting a minimum of
            ' 0 and then switching to logarithmic also ends at 1.
            If atYAxisType = YAxisType.Logarithmic And YMinValue = 0 Then YMinValue = 1
        End Set
    End Property
    ''' <summary>
    ''' Resets YMaxValue, YMinValue and YLabelStep from the first table of DataSource and from
    ''' HorizontalLines, then rounds the bounds outward. DataSource must hold at least one table,
    ''' and a Y column of only nulls makes CDec throw.
    ''' </summary>
    Public Sub CorrectYRange()
        Dim dTempMaxValue As Decimal = 0
        ' An empty table leaves the data maximum at 0. CDec keeps the column maximum without
        ' rounding.
        If DataSource.Tables(0).Rows.Count > 0 Then dTempMaxValue = CDec(DataSource.Tables(0).Compute("Max(" & sYColumn & ")", ""))
        Dim i As Decimal = dTempMaxValue
        Dim hlnTempLine As HorizontalLine
        ' The maximum is replaced, not only raised: it becomes the larger of the data maximum and
        ' the highest reference line, so it can fall below the previous YMaxValue.
        For Each hlnTempLine In HorizontalLines
            If hlnTempLine.YValue > i Then i = hlnTempLine.YValue
        Next
        YMaxValue = i
        ' The minimum is lowered to the lowest data value and reference line in the same way, but
        ' never raised.
        If DataSource.Tables(0).Rows.Count > 0 Then i = CDec(DataSource.Tables(0).Compute("Min(" & sYColumn & ")", "")) Else i = YMinValue
        For Each hlnTempLine In HorizontalLines
            If hlnTempLine.YValue < i Then i = hlnTempLine.YValue
        Next
        If i < YMinValue Then YMinValue = i
        ' A flat range, e.g. minimum and maximum both 7, becomes 7 to 12 so later steps have a
        ' nonzero span.
        If YRange = 0 Then YMaxValue = YMinValue + 5
        ' The second argument is the step count the current YLabelStep gives, rounded up: a range
        ' of 4500 with a step of 1000 gives 5.
        YLabelStep = FlexGraph.GetStepSize(System.Convert.ToDouble(YRange), System.Convert.ToDouble(System.Math.Ceiling(YRange / YLabelStep)))
        Dim iLogMaxValue As Integer = 1
        ' A zero bound makes Log10 return negative infinity, whose conversion to Integer throws,
        ' so the catch leaves the default 1. The conversion rounds: Log10(350) is about 2.54 and
        ' becomes 3.
        Try
            iLogMaxValue = Math.Log10(Math.Abs(YMaxValue))
        Catch Ex As Exception
        End Try
        Dim iLogMinValue As Integer = 1
        Try
            iLogMinValue = Math.Log10(Math.Abs(YMinValue))
        Catch Ex As Exception
        End Try
        Dim iHighestLog As Integer = iLogMaxValue
        If iLogMinValue > iHighestLog Then iHighestLog = iLogMinValue
        ' The rounding unit is ten to the power of one less than the larger magnitude, never below
        ' 1: a maximum of 350 gives magnitude 3 and a unit of 100.
        Dim iDivisibleByTen As Integer = iHighestLog - 1
        If iDivisibleByTen < 0 Then iDivisibleByTen = 0
        Dim iDivisibleByTenMemebers As Integer = System.Math.Pow(10, iDivisibleByTen)
        ' VB Mod keeps the sign of the dividend, hence the second Mod below. Example: 350 Mod 100 = 50,
        ' so the maximum rises by 50 to 400.
        Dim iRemainderHigh As Decimal = (YMaxValue Mod iDivisibleByTenMemebers)
        Dim iFixHighPercent As Decimal = 0
        If iRemainderHigh <> 0 Then
            ' For a negative maximum the remainder is negative and this Mod keeps the fix under
            ' one unit: -350 Mod 100 is -50, (100 + 50) Mod 100 is 50, so -350 becomes -300.
            iFixHighPercent = (iDivisibleByTenMemebers - iRemainderHigh) Mod iDivisibleByTenMemebers
        End If
        YMaxValue = YMaxValue + iFixHighPercent
        Dim iRemainderLow As Decimal = (YMinValue Mod iDivisibleByTenMemebers)
        Dim iFixLowPercent As Decimal = 0
        If iRemainderLow <> 0 Then
            ' The minimum moves down by the unit less the remainder's size; with a unit of 100,
            ' -120 has remainder -20, so it drops by 80 to -200.
            iFixLowPercent = iDivisibleByTenMemebers - Math.Abs(iRemainderLow)
        End If
        YMinValue = YMinValue - iFixLowPercent
        ' The final step is a fifth of the rounded span: bounds of 0 and 400 give labels every 80.
        YLabelStep = YRange / 5
    End Sub
End Class
