' Checks the statistics behind WelriVio's SPC panes on small in-memory output tables. Results
' builds a typed output table. Evaluation pairs it with the table definition read from Data\Spc
' and a one-row recipe for model M1, linked by a RANGE relation from MaxPressure and MinPressure
' to the Pressure column. The Pareto, scatter and fiscal quarter tests read private graph fields
' and private quarter methods by reflection.
Imports System.IO
Imports AlveZa.FenbeTro
Imports AlveZa.Global
Imports WelriVio
Imports WelriVio.BeltadorSPC
Imports Xunit

''' <summary>The SPC panes' data: process evaluation, Pareto of failure codes and time frames.</summary>
Public Class SpcTests

    ''' <summary>A normalized output table: serial, model, completion code, run date and a pressure.</summary>
    Private Shared Function Results(ParamArray rows As Object()()) As DataTable
        Dim dt As New DataTable("Results")
        dt.Columns.Add("Serial", GetType(String))
        dt.Columns.Add("Model", GetType(String))
        dt.Columns.Add("Code", GetType(Integer))
        dt.Columns.Add("RunDate", GetType(Date))
        dt.Columns.Add("Pressure", GetType(Double))
        For Each r As Object() In rows
            dt.Rows.Add(r)
        Next
        Return dt
    End Function

    ''' <summary>The pressure evaluation of model M1 over the given output, its recipe ranging from min to max.</summary>
    Private Shared Function Evaluation(output As DataTable, max As Double, min As Double) As SPCEvaluationDataPoints
        ' Reads the table definition from Data\Spc under the test output folder. Only its first
        ' Table row is used, together with its Field and KeyField child rows.
        Dim dsTables As DataSet = AlveZa.Files.ReadDataSet(AlveZa.Files.TABLE, AlveZa.Files.GetSchema(AlveZa.Files.TABLE), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", "Spc") & Path.DirectorySeparatorChar)
        Dim drTable As DataRow = dsTables.Tables("Table").Rows(0)
        Dim tables As New TableCollection
        tables.Add(New Table(drTable, drTable.GetChildRows("Table_Field"), drTable.GetChildRows("Table_KeyField")))
        Dim dsOutput As New DataSet
        dsOutput.Tables.Add(output)
        Dim dsRecipe As New DataSet
        Dim dtRecipe As DataTable = dsRecipe.Tables.Add("Recipes")
        dtRecipe.Columns.Add("Model")
        dtRecipe.Columns.Add("MaxPressure", GetType(Double))
        dtRecipe.Columns.Add("MinPressure", GetType(Double))
        dtRecipe.Rows.Add("M1", max, min)
        ' Uses the two table names above and Model, the column the recipe and output tables share.
        Dim process As New SPCProcessEvaluation_StationProcess(dsRecipe, dsOutput, tables, "Results", "Recipes", "Model")
        ' RANGE takes MaxPressure as the upper and MinPressure as the lower recipe bound for the
        ' Pressure column of Results.
        Dim relation As New DorsaTia.RecipeToOutputField("RANGE", "MaxPressure", "MinPressure", "Recipes", "Pressure", "Results")

        ' The single recipe row, for M1, is the model being evaluated.
        Return New SPCEvaluationDataPoints(New DorsaTia.DataservSystem() With {.Tables = tables}, Nothing, relation, dtRecipe.Rows(0), process)
    End Function

    <Fact>
    Public Sub Evaluation_RatesTheModelsPassedResultsAgainstItsRecipeRange()
        Dim dtNow As Date = Now.AddHours(-1)
        ' S4 fails with code 2 and S5 is model M2. Both must be left out, or 50 and 100 would
        ' shift the average.
        Dim spc As SPCEvaluationDataPoints = Evaluation(Results({"S1", "M1", 1, dtNow, 7.0}, {"S2", "M1", 1, dtNow, 8.0}, {"S3", "M1", 1, dtNow, 9.0},
                                                                {"S4", "M1", 2, dtNow, 50.0}, {"S5", "M2", 1, dtNow, 100.0}), 10.0, 4.0)
        ' Cp = (10 - 4) / (6 x 1) = 1. Cpk = min(10 - 8, 8 - 4) / (3 x 1) = 2 / 3, shown to four
        ' places as 0.6667.
        spc.GetDataByRange()

        ' Passed M1 units only: 7, 8, 9 give an average of 8 and a deviation of 1 within 4..10.
        Assert.Equal({"3", "8", "1", "1", "0.6667"}, {spc.Records, spc.Average, spc.StandardDeviation, spc.Cp, spc.Cpk})
        ' "Leak Pressure" is not in the test code, so it comes from the Pressure field's display
        ' name in the Data\Spc definition.
        Assert.Equal("Leak Pressure", spc.OutputField_Display)
    End Sub

    <Fact>
    Public Sub Evaluation_FourFullDaysOfResults_GiveTheXBarControlLimits()
        ' Called with no rows, this gives the empty typed table to fill.
        Dim dtOutput As DataTable = Results()
        ' Five passed units a day on four days: each day averages 10 with a range of 2.
        For iDay As Integer = 1 To 4
            For Each dValue As Double In {9.0, 10.0, 11.0, 10.0, 10.0}
                ' The serial and minute offset come from the running row count, so each unit is
                ' distinct. Noon on each of the last four days keeps every day's five units on
                ' that day.
                dtOutput.Rows.Add("S" & dtOutput.Rows.Count, "M1", 1, Date.Today.AddDays(-iDay).AddHours(12).AddMinutes(dtOutput.Rows.Count), dValue)
            Next
        Next
        ' Every value lies inside the recipe range of 6 to 14, so all 20 units are passed and in
        ' range.
        Dim spc As SPCEvaluationDataPoints = Evaluation(dtOutput, 14.0, 6.0)
        spc.GetDataByRange()
        ' UCL stays "0" until the limits are worked out, which can finish after GetDataByRange
        ' returns, so the test polls for it.
        FileUploadTests.WaitFor(Function() spc.UCL <> "0")

        ' 10 +/- A2(5) 0.577 x 2.
        Assert.Equal({"11.15", "8.85"}, {spc.UCL, spc.LCL})
    End Sub

    <Fact>
    Public Sub Pareto_CountsFailureCodesMostFrequentFirst()
        Dim dtNow As Date = Now
        ' Codes: 1 once, 7 three times, 3 twice and 5 once.
        Dim dt As DataTable = Results({"S1", "M1", 1, dtNow, 1.0}, {"S2", "M1", 7, dtNow, 1.0}, {"S3", "M1", 3, dtNow, 1.0},
                                      {"S4", "M1", 7, dtNow, 1.0}, {"S5", "M1", 7, dtNow, 1.0}, {"S6", "M1", 3, dtNow, 1.0}, {"S7", "M1", 5, dtNow, 1.0})
        ' The shared helper's columns are renamed to SerialNumber, ModelNumber and CompletionCode
        ' for the Pareto display.
        dt.Columns("Serial").ColumnName = "SerialNumber"
        dt.Columns("Model").ColumnName = "ModelNumber"
        dt.Columns("Code").ColumnName = "CompletionCode"

        Dim pareto As New SPCParetoDisplay("Failures", dt, Nothing)

        ' The bars are the graph's first series; the view only ever gets the rendered image.
        Dim graph As TorveTro.FlexGraph = GetType(SPCParetoDisplay).GetField("fgFlexGraph", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(pareto)
        Dim bars As DataTable = CType(graph.Series(0).DataSource, DataSet).Tables(0)
        ' Code 1, the passed code, gets no bar. The failure codes run from most to least frequent:
        ' 7 three times, 3 twice, 5 once.
        Assert.Equal({"7:3", "3:2", "5:1"}, bars.AsEnumerable().Select(Function(r) $"{r("XCOL")}:{r("YCOL")}").ToArray())
        Assert.False(pareto.InsufficientData)
    End Sub

    <Fact>
    Public Sub TimeFrames_StartAtTheFirstDayOfTheWeekAndOfLastMonth()
        Dim dtToday As Date = Date.Today
        ' Yesterday is made the first day of the week, so the week began yesterday. It ends one
        ' tick before the same weekday next week, that is today plus six days less one tick.
        Dim week As New SPCTimeFrame("This Week", SPCTimeFrame.SPCTimeFrameTypes.ThisWeek) With {.FirstDayOfWeek = dtToday.AddDays(-1).DayOfWeek}
        week.RefreshDates()
        Assert.Equal(dtToday.AddDays(-1), week.StartDate)
        Assert.Equal(dtToday.AddDays(6).AddTicks(-1), week.StopDate)

        Dim lastMonth As New SPCTimeFrame("Last Month", SPCTimeFrame.SPCTimeFrameTypes.LastMonth)
        lastMonth.RefreshDates()
        ' Last month runs from one month before the first of this month to one tick before the
        ' first of this month.
        Dim dtThisMonth As New Date(dtToday.Year, dtToday.Month, 1)
        Assert.Equal(dtThisMonth.AddMonths(-1), lastMonth.StartDate)
        Assert.Equal(dtThisMonth.AddTicks(-1), lastMonth.StopDate)
    End Sub

    <Fact>
    Public Sub FiscalQuarters_BeforeTheFiscalStartMonth_FallInTheRightYears()
        Dim fiscal As New SPCTimeFrame("This Fiscal Quarter", SPCTimeFrame.SPCTimeFrameTypes.ThisFiscalQuarter)
        ' RefreshDates works from today, so the quarter bounds are read for a given date.
        Dim quarter As Func(Of String, Date, Date) = Function(sBound, dtIn) CDate(GetType(SPCTimeFrame).GetMethod(sBound, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(fiscal, {dtIn}))

        ' With April as the first fiscal month, quarters start in January, April, July and
        ' October. A mid-February date falls in the quarter from 1 January to one tick before 1
        ' April of the same year.
        fiscal.FirstMonthOfFiscalYear = 4
        Assert.Equal(New Date(2027, 1, 1), quarter("FirstDayOfQuarter", New Date(2027, 2, 15)))
        Assert.Equal(New Date(2027, 4, 1).AddTicks(-1), quarter("LastDayOfQuarter", New Date(2027, 2, 15)))
        ' With November as the first fiscal month, quarters start in November, February, May and
        ' August. Mid-January belongs to the quarter that began in November of the previous
        ' calendar year.
        fiscal.FirstMonthOfFiscalYear = 11
        Assert.Equal(New Date(2026, 11, 1), quarter("FirstDayOfQuarter", New Date(2027, 1, 15)))
        Assert.Equal(New Date(2027, 2, 1).AddTicks(-1), quarter("LastDayOfQuarter", New Date(2027, 1, 15)))
    End Sub

    <Fact>
    Public Sub Scatter_DrawsTheMinimumPresetOnlyForARange()
        Dim scatter As New SPCScatterChart(New DorsaTia.DataservSystem())
        Dim ds As New DataSet
        ds.Tables.Add(Results({"S1", "M1", 1, Now, 7.0}))
        ' RANGE with max 10 and min 4 draws both presets as horizontal lines on the first series.
        scatter.SetData(ds, "RunDate", "Pressure", "RANGE", 10, 4, "Leak")

        Dim graph As TorveTro.FlexGraph = GetType(SPCScatterChart).GetField("fgScatterPlot", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(scatter)
        Assert.Equal({"Max Preset=10", "Min Preset=4"}, graph.Series(0).HorizontalLines.Cast(Of TorveTro.HorizontalLine).Select(Function(l) $"{l.Label}={l.YValue}").ToArray())
        ' Setting the data again with TARGET replaces the lines instead of adding to them. Only
        ' one is left, because the minimum preset is drawn only for RANGE.
        scatter.SetData(ds, "RunDate", "Pressure", "TARGET", 10, 4, "Leak")
        Assert.Equal(1, graph.Series(0).HorizontalLines.Count)
    End Sub

End Class
