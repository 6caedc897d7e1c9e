''' <summary>
''' Builds a frequency histogram from one numeric column of a DataTable and turns it into a bar
''' graph. Setting DataSource, ValueColumn or DecimalPlaces adds a RoundedValue column to the
''' caller's table and fills it. Min, Max and Range read that rounded column, while interval
''' membership is counted against the raw column. CreateGraph runs FillIntervals, which steps up
''' from Min in IntervalSize steps for IntervalCount intervals and counts the rows in each, and then
''' CreateHistogramDataset turns those intervals into X/Y rows for a single GraphSeries. TableName
''' must be set before the other data setters, and IntervalSize must be set by the caller because
''' the class never derives it.
''' </summary>
Public Class Histogram
    Public Enum IntervalCalculationMethod
        RuleOfThumb
        SquareRootOfDataPoints
        StandardDeviationDivide3
        Manual
    End Enum
    ''' <summary>
    ''' Supplied by the caller, and SetDecimalPlaces adds a column to its table, so the caller's
    ''' DataSet is changed.
    ''' </summary>
    Private dsDataSource As DataSet
    ' The name of the table containing the data
    Private sTableName As String = ""
    ' The name of the column containign the data values
    Private Const sRoundedValueField As String = "RoundedValue"
    Private sValueColumn As String
    ' The size of each interval
    Private dIntervalSize As Decimal = 0.0
    Private icIntervals As New HistogramIntervalCollection
    ''' <summary>
    ''' Overwritten on every IntervalCount read, because the getter recomputes the count from the
    ''' data each time.
    ''' </summary>
    Private iIntervalCount As Integer = -1
    ''' <summary>
    ''' No member of this class changes this field, so the square-root method is the one
    ''' IntervalCount uses.
    ''' </summary>
    Private iIntervalCalculationMethod As IntervalCalculationMethod = IntervalCalculationMethod.SquareRootOfDataPoints
    ' The number of decimal places that the data points should be rounded to.
    Private iDecimalPlaces As Integer = 0
    ' Each histogram should be able to create its own graph.
    Public Function CreateGraph() As FlexGraph
        Dim fTempGraph As New FlexGraph
        Dim dsHistogramDataset As DataSet
        Dim gsGraphSeries As GraphSeries
        ' FillIntervals must run first, because the dataset is built from the intervals it leaves
        ' in icIntervals.
        FillIntervals()
        dsHistogramDataset = CreateHistogramDataset()
        gsGraphSeries = New GraphSeries
        gsGraphSeries.DataSource = dsHistogramDataset
        gsGraphSeries.XColumn = "XCOL"
        gsGraphSeries.YColumn = "YCOL"
        gsGraphSeries.TableName = "Histogram"
        gsGraphSeries.YAxisLegend = "Frequency"
        fTempGraph.XAxisLegend = "Values"
        gsGraphSeries.DrawLines = False
        gsGraphSeries.DrawBars = True
        gsGraphSeries.BarWidth = -1
        gsGraphSeries.CorrectYRange()
        fTempGraph.XAxisType = mGlobals_Graphing.XAxisType.Ordinal
        fTempGraph.Series.Add(gsGraphSeries)

        Return fTempGraph
    End Function
    Private Function CreateHistogramDataset() As DataSet
        Dim dsTemp As New DataSet
        Dim rwNewRow As DataRow
        Dim dStartPosition As Decimal
        dsTemp.Tables.Add("Histogram")
        dsTemp.Tables("Histogram").Columns.Add("XCOL").DataType = GetType(System.Decimal)
        dsTemp.Tables("Histogram").Columns.Add("YCOL").DataType = GetType(System.Decimal)
        ' This is half an interval, rounded to one place more than the data, so each X value sits
        ' mid-interval. IntervalSize 0.5 with DecimalPlaces 1 gives 0.25, so ApparentMin 9.95
        ' plots at 10.2.
        dStartPosition = CDec(FormatNumber(Me.IntervalSize / 2, DecimalPlaces + 1))
        For i As Integer = 0 To Me.icIntervals.Count - 1
            rwNewRow = dsTemp.Tables("Histogram").NewRow
            rwNewRow.Item("XCOL") = Me.icIntervals(i).ApparentMin + dStartPosition
            ' The member count is stored in a Decimal column so it can serve as the bar height.
            rwNewRow.Item("YCOL") = Me.icIntervals(i).Members
            dsTemp.Tables("Histogram").Rows.Add(rwNewRow)
        Next
        Return dsTemp
    End Function
    ''' <summary>
    ''' A collection assigned here is cleared and refilled by the next CreateGraph.
    ''' </summary>
    Public Property Intervals() As HistogramIntervalCollection
        Get
            Return icIntervals
        End Get
        Set(ByVal value As HistogramIntervalCollection)
            icIntervals = value
        End Set
    End Property
    Private Sub FillIntervals()
        ' Without this, a second CreateGraph call would append a second set of intervals.
        icIntervals.Clear()
        Dim dMinPosition As Decimal = Me.Min
        Dim dMaxPosition As Decimal = Me.Min + Me.dIntervalSize
        Dim hiTempInterval As HistogramInterval
        ' This is half a unit of the last kept decimal place: 0.05 for one decimal, 0.5 for none.
        ' It shifts each interval down by that much, so RealMin 10.0 to RealMax 10.5 becomes 9.95 to
        ' 10.45, and the next interval starts where this one ends.
        Dim dApparentDiff As Decimal = 5 * Math.Pow(10, -(iDecimalPlaces + 1))
        ' The loop bound is evaluated once, but the last-interval check inside reads IntervalCount
        ' again on each pass.
        For i As Integer = 0 To Me.IntervalCount - 1
            hiTempInterval = New HistogramInterval
            hiTempInterval.RealMin = dMinPosition
            hiTempInterval.RealMax = dMaxPosition
            hiTempInterval.ApparentMax = hiTempInterval.RealMax - dApparentDiff
            ' The last interval keeps the half unit above its RealMax, so the largest value is counted.
            If i = Me.IntervalCount - 1 Then hiTempInterval.ApparentMax = hiTempInterval.RealMax + dApparentDiff
            hiTempInterval.ApparentMin = hiTempInterval.RealMin - dApparentDiff
            hiTempInterval.Members = GetMembercount(hiTempInterval)
            icIntervals.Add(hiTempInterval)
            ' Each interval starts where the previous one ended, so Min 10 with size 0.5 gives 10
            ' to 10.5, then 10.5 to 11, and so on.
            dMinPosition = dMaxPosition
            dMaxPosition = dMaxPosition + dIntervalSize
        Next
    End Sub
    ''' <summary>
    ''' No return type is declared, so the row count comes back as Object and is converted when
    ''' stored in Members.
    ''' </summary>
    Private Function GetMembercount(ByVal myInterval As HistogramInterval)
        Dim dMaxValue As Decimal = myInterval.ApparentMax
        Dim dMinValue As Decimal = myInterval.ApparentMin
        ' Counts rows of the raw value column, not the rounded one. The lower comparison is
        ' inclusive and the upper strict, so a value exactly on a shared bound is counted once.
        Return dsDataSource.Tables(sTableName).Select(sValueColumn + ">=" + dMinValue.ToString(System.Globalization.CultureInfo.InvariantCulture) + " AND " + sValueColumn + "<" + dMaxValue.ToString(System.Globalization.CultureInfo.InvariantCulture)).Length
    End Function
    ' Attempt to calculate the number of intevals using the RULE of Thumb method
    Private Function GetIntervalsRuleOfThumb() As Integer
        Dim iReturnValue As Integer
        Dim iMinLength As Integer = -1
        Dim iMaxLength As Integer = -1
        ' The row count picks the candidate interval counts: under 100 rows tries 7 to 10, 100 to
        ' 200 tries 11 to 15, and above 200 tries 13 to 20.
        If dsDataSource.Tables(sTableName).Rows.Count < 100 Then
            iMinLength = 7
            iMaxLength = 10
        ElseIf dsDataSource.Tables(sTableName).Rows.Count <= 200 Then
            iMinLength = 11
            iMaxLength = 15
        ElseIf dsDataSource.Tables(sTableName).Rows.Count > 200 Then
            iMinLength = 13
            iMaxLength = 20
        End If
        ' Slot k holds Range divided by iMinLength + k.
        Dim dAllPositions(iMaxLength - iMinLength) As Decimal
        Dim iCounter As Integer = 0
        For i As Integer = iMinLength To iMaxLength
            dAllPositions(iCounter) = Me.Range / CDec(i)
            iCounter = iCounter + 1
        Next
        ' Finds the fewest digits after the decimal point among the candidate widths. A
        ' whole-number width counts as 0.
        Dim iMinNumberPlaces As Integer = 1000
        For i As Integer = 0 To dAllPositions.Length - 1
            Dim iTempCount As Integer = 1000
            Dim sTempString As String = CStr(dAllPositions(i))
            If InStr(sTempString, ".") < 1 Then
                iTempCount = 0
            Else
                iTempCount = Len(Split(sTempString, ".")(1))
            End If
            If iTempCount < iMinNumberPlaces Then
                iMinNumberPlaces = iTempCount
            End If
        Next
        Dim dReturnArray() As Decimal = Nothing
        ' Walks candidates from most intervals to fewest and keeps the widths with that
        ' fewest-digit length, so the last kept entry belongs to the smallest such count. With 50
        ' rows and Range 12, the widths are 1.714…, 1.5, 1.333… and 1.2. The fewest digits is 1,
        ' so 1.2 and then 1.5 are kept, and 1.5 is last.
        For i As Integer = dAllPositions.Length - 1 To 0 Step -1
            Dim sTempArray() As String = Split(CStr(dAllPositions(i)), ".")
            ' No "." in the text means a whole-number width, which is kept.
            If sTempArray.Length = 1 Then
                If dReturnArray Is Nothing Then
                    ReDim dReturnArray(0)
                Else
                    ReDim Preserve dReturnArray(dReturnArray.Length)
                End If
                dReturnArray(dReturnArray.Length - 1) = dAllPositions(i)
            ElseIf Len(sTempArray(1)) = iMinNumberPlaces Then
                If dReturnArray Is Nothing Then
                    ReDim dReturnArray(0)
                Else
                    ReDim Preserve dReturnArray(dReturnArray.Length)
                End If
                dReturnArray(dReturnArray.Length - 1) = dAllPositions(i)
            End If
        Next
        ' Recovers the count by trying 1, 2, 3 and so on until Range divided by it equals the
        ' chosen width. In the example, 12 / 8 = 1.5 returns 8. Exceptions inside the loop are
        ' caught and the search continues.
        iCounter = 1
        Do
            Try
                If Me.Range / CDec(iCounter) = dReturnArray(dReturnArray.Length - 1) Then
                    iReturnValue = iCounter
                    Exit Do
                End If
                iCounter = iCounter + 1
            Catch ex As Exception

            End Try
        Loop
        Return iReturnValue
    End Function
    ''' <summary>
    ''' Rounds each row's value to iDecimalPlaces with FormatNumber into RoundedValue, so with one
    ''' place 10.26 becomes 10.3.
    ''' </summary>
    Private Sub SetDecimalPlaces()
        ' Does nothing until TableName and DataSource are set.
        If sTableName <> "" AndAlso Not IsNothing(dsDataSource) Then
            ' Adding the column again throws and is caught, so later calls reuse the column and
            ' overwrite its values.
            Try
                dsDataSource.Tables(sTableName).Columns.Add(sRoundedValueField, GetType(Decimal))
            Catch ex As Exception

            End Try
            For Each rwTemp As DataRow In dsDataSource.Tables(sTableName).Rows
                rwTemp.Item(sRoundedValueField) = CDec(FormatNumber(rwTemp.Item(sValueColumn), iDecimalPlaces))
            Next
        End If
    End Sub
    Public Property IntervalCount() As Integer
        Get
            ' StandardDeviationDivide3 and Manual reach no Return, so they yield 0 and
            ' FillIntervals then builds no intervals.
            Select Case iIntervalCalculationMethod
                Case IntervalCalculationMethod.RuleOfThumb
                    iIntervalCount = GetIntervalsRuleOfThumb()
                    Return iIntervalCount
                Case IntervalCalculationMethod.SquareRootOfDataPoints
                    Dim iRowCount As Integer = dsDataSource.Tables(sTableName).Rows.Count
                    ' Assigning the Double root to an Integer rounds it: 30 rows give 5.48, so 5
                    ' intervals, and 50 rows give 7.07, so 7.
                    iIntervalCount = Math.Sqrt(iRowCount)
                    Return iIntervalCount
                Case IntervalCalculationMethod.StandardDeviationDivide3
            End Select
        End Get
        Set(ByVal value As Integer)
            'Intervalcount can not be set.
        End Set
    End Property
    ''' <summary>
    ''' While this is 0, every interval has zero width and starts at Min, so set it before
    ''' CreateGraph.
    ''' </summary>
    Public Property IntervalSize() As Decimal
        Get
            Return dIntervalSize
        End Get
        Set(ByVal value As Decimal)
            dIntervalSize = value
        End Set
    End Property
    ''' <summary>
    ''' Both ends come from the rounded column, so the result is a multiple of the rounding step.
    ''' </summary>
    Public ReadOnly Property Range() As Decimal
        Get
            Return Me.Max - Me.Min
        End Get
    End Property
    Public ReadOnly Property Min() As Decimal
        Get
            Dim sTotalColumn As String
            sTotalColumn = sValueColumn
            ' The second assignment replaces the first, so the minimum comes from RoundedValue,
            ' which SetDecimalPlaces must already have filled.
            sTotalColumn = sRoundedValueField
            Return CDec(dsDataSource.Tables(sTableName).Compute("Min(" + sTotalColumn + ")", String.Empty))
        End Get
    End Property
    Public ReadOnly Property Max() As Decimal
        Get
            Dim sTotalColumn As String
            sTotalColumn = sValueColumn
            ' As in Min, only the rounded column is aggregated.
            sTotalColumn = sRoundedValueField
            Return CDec(dsDataSource.Tables(sTableName).Compute("Max(" + sTotalColumn + ")", String.Empty))
        End Get
    End Property
    Public Property DecimalPlaces() As Integer
        Get
            Return iDecimalPlaces
        End Get
        Set(ByVal value As Integer)
            iDecimalPlaces = value
            ' Rounding is reapplied to every row at once, so changing DecimalPlaces after loading
            ' the data refreshes RoundedValue.
            SetDecimalPlaces()
        End Set
    End Property
    Public Property ValueColumn() As String
        Get
            Return sValueColumn
        End Get
        Set(ByVal value As String)
            sValueColumn = value
            ' Rounding happens here only once a DataSource exists, and SetDecimalPlaces also skips
            ' while TableName is empty.
            If Not IsNothing(dsDataSource) Then
                SetDecimalPlaces()
            End If
        End Set
    End Property
    Public Property TableName() As String
        Get
            Return sTableName
        End Get
        Set(ByVal value As String)
            ' Unlike the other data setters, this one does not fill RoundedValue, so set it before
            ' DataSource, ValueColumn or DecimalPlaces.
            sTableName = value
        End Set
    End Property
    Public Property DataSource() As DataSet
        Get
            Return dsDataSource
        End Get
        Set(ByVal value As DataSet)
            dsDataSource = value
            ' Rounds at once when TableName is already set, reading ValueColumn from every row.
            SetDecimalPlaces()
        End Set
    End Property

End Class
