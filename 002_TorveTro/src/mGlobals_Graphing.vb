Public Module mGlobals_Graphing
    Public Enum XAxisType As Integer
        Arithmatic = 0
        Logarithmic = 1
        ''' <summary>
        ''' These continue from 1, so Date = 2, Text = 3, Ordinal = 4 and Pareto = 5.
        ''' </summary>
        [Date]
        Text
        Ordinal
        ''' <summary>Categories in row order (sorted by count), plotted as Ordinal.</summary>
        Pareto
    End Enum

    Public Enum YAxisType As Integer
        Arithmatic = 0
        Logarithmic = 1
    End Enum

    Public Enum TimeBase As Integer
        None = 0 '       No Conversion
        Ticks = 10000000
        Second = 1 '          seconds
        Minute = 60 '    60*seconds
        Hour = 3600 '    60*60*seconds
        Day = 43200 '    60*60*12*seconds
    End Enum
    Public Function StandardDeviation(ByVal dr() As DataRow, ByVal sField As String) As Decimal
        Dim aValues(dr.Length - 1) As Decimal
        For i As Integer = 0 To dr.Length - 1
            ' Each field value must convert to Decimal; DBNull throws.
            aValues(i) = dr(i)(sField)
        Next
        Return StandardDeviation(aValues)
    End Function

    Public Function StandardDeviation(ByVal Values() As Decimal) As Decimal
        Dim decTotal As Decimal = 0
        Dim decMean As Decimal = 0
        Dim decSquareRoot As Decimal = 0
        Dim decTempTotal As Decimal = 0
        ' An empty set returns Decimal.MinValue as a sentinel, so callers must check for it before
        ' using the result.
        If Values.Length <= 0 Then Return Decimal.MinValue
        '---------------------------------------------
        ' Calculate total of values
        '---------------------------------------------
        For i As Integer = 0 To Values.Length - 1
            decTotal += Values(i)
        Next
        '----------------------------------------------
        ' Calulate mean value
        '----------------------------------------------
        decMean = decTotal / Values.Length
        '----------------------------------------------
        ' Calculate the summation part of the equation
        '----------------------------------------------
        For i As Integer = 0 To Values.Length - 1
            decTempTotal += Math.Pow(CDbl(Values(i) - decMean), 2)
        Next
        '-----------------------------------------------
        ' Calculate the final
        '----------------------------------------------
        decSquareRoot = Math.Sqrt(CDbl(decTempTotal / Values.Length))
        ' Divides by the count, so this is the population form: 2,4,4,4,5,5,7,9 has mean 5 and
        ' squared deviations summing to 32; 32/8 = 4, giving 2.
        Return decSquareRoot
    End Function

End Module
