' Draws an X-bar chart and an R chart for one XBarRBar result in a modal dialog. SetupRBAR and
' SetupXBAR each copy the subgroups into a two-column DataSet, wrap it in one GraphSeries with
' dashed control-limit lines, and plot a new FlexGraph into their own panel. Double-clicking a
' panel opens GraphDesigner on its graph, and resizing a panel replots its graph at the panel
' size.
Imports System.Windows.Forms

Public Class frmXbarR

    Private myChart As XBarRBar
    ''' <summary>
    ''' Both are built by the setup methods and stay Nothing until DisplayDialog runs; the resize
    ''' handlers' Catch blocks absorb any resize that comes earlier.
    ''' </summary>
    Private myXBAR, myRBAR As FlexGraph
    Private sXAxisLegend As String = "My X Axis"
    Private sYAxisLegend As String = "My Y Axis"

    ''' <summary>
    ''' The legends must be stored before the setup calls that read them, and both plots exist
    ''' before ShowDialog blocks.
    ''' </summary>
    Public Sub DisplayDialog(ByVal Chart As XBarRBar, ByVal XAxisLegend As String, ByVal YAxisLegend As String)
        myChart = Chart
        sXAxisLegend = XAxisLegend
        sYAxisLegend = YAxisLegend
        SetupRBAR()
        SetupXBAR()
        Me.ShowDialog()
    End Sub

    Private Sub SetupRBAR()
        ' Populate Dataset
        Dim dsDataset As New DataSet
        Dim drDataRow As DataRow

        dsDataset.Tables.Add("DATA")
        dsDataset.Tables("DATA").Columns.Add("XCOLUMN")
        dsDataset.Tables("DATA").Columns.Add("YCOLUMN")

        ' One row is added per subgroup, in the order the collection yields them, with Symbol as
        ' the X value and Range as the Y value.
        For Each S As SubGroup In myChart.SubGroups
            drDataRow = dsDataset.Tables("DATA").NewRow
            drDataRow("XCOLUMN") = S.Symbol
            drDataRow("YCOLUMN") = S.Range
            dsDataset.Tables("DATA").Rows.Add(drDataRow)
        Next

        ' Create Graph
        myRBAR = New FlexGraph()
        myRBAR.XAxisLegend = sXAxisLegend
        Dim NewSeries As GraphSeries
        NewSeries = New GraphSeries()
        NewSeries.DataSource = dsDataset
        NewSeries.PlotYAxis = True
        NewSeries.YAxisLegend = sYAxisLegend
        NewSeries.YMaxValue = myChart(XBarRBar.XBarRBarMode.RBar)
        ' When the R lower limit is negative, the axis starts at 0; otherwise it starts at
        ' MinGraphValue for R mode.
        If myChart.LCL(XBarRBar.XBarRBarMode.RBar) < 0 Then
            NewSeries.YMinValue = 0
        Else
            NewSeries.YMinValue = myChart.MinGraphValue(XBarRBar.XBarRBarMode.RBar)
        End If
        ' The label step comes from the absolute span between the Y bounds just set, for example
        ' 12 for bounds 0 and 12.
        NewSeries.YLabelStep = FlexGraph.GetStepSize(Math.Abs(NewSeries.YMaxValue - NewSeries.YMinValue), 10)
        NewSeries.YAxisType = YAxisType.Arithmatic
        NewSeries.TableName = "DATA"
        NewSeries.YColumn = "YCOLUMN"
        NewSeries.XColumn = "XCOLUMN"
        ' If the UCL lies above the current maximum, the maximum becomes the UCL plus a tenth of
        ' YRange; for example, UCL 15 with YRange 10 gives 16.
        If NewSeries.YMaxValue < myChart.UCL(XBarRBar.XBarRBarMode.RBar) Then NewSeries.YMaxValue = myChart.UCL(XBarRBar.XBarRBarMode.RBar) + NewSeries.YRange * 0.1
        ' The UCL line is always index 0, and its label carries the numeric limit, for example UCL
        ' (15).
        NewSeries.HorizontalLines.Add(New HorizontalLine(myChart.UCL(XBarRBar.XBarRBarMode.RBar), "UCL (" & myChart.UCL(XBarRBar.XBarRBarMode.RBar) & ")"))
        NewSeries.HorizontalLines(0).LineType = HorizontalLine.HorizontalLineType.Dashed
        ' The LCL line is added only for a positive limit, so HorizontalLines(1) exists only
        ' inside this branch.
        If myChart.LCL(XBarRBar.XBarRBarMode.RBar) > 0 Then
            NewSeries.HorizontalLines.Add(New HorizontalLine(myChart.LCL(XBarRBar.XBarRBarMode.RBar), "LCL (" & myChart.LCL(XBarRBar.XBarRBarMode.RBar) & ")"))
            NewSeries.HorizontalLines(1).LineType = HorizontalLine.HorizontalLineType.Dashed
        End If
        NewSeries.CorrectYRange()
        myRBAR.XAxisType = XAxisType.Ordinal
        myRBAR.Series.Add(NewSeries)
        myRBAR.Size = pnlRBAR.Size
        myRBAR.Title = "Dispersion R Chart"
        pnlRBAR.BackgroundImage = myRBAR.Plot()
    End Sub

    Private Sub SetupXBAR()
        ' Populate Dataset
        Dim dsDataset As New DataSet
        Dim drDataRow As DataRow

        dsDataset.Tables.Add("DATA")
        dsDataset.Tables("DATA").Columns.Add("XCOLUMN")
        dsDataset.Tables("DATA").Columns.Add("YCOLUMN")

        For Each S As SubGroup In myChart.SubGroups
            drDataRow = dsDataset.Tables("DATA").NewRow
            drDataRow("XCOLUMN") = S.Symbol
            drDataRow("YCOLUMN") = S.Average
            dsDataset.Tables("DATA").Rows.Add(drDataRow)
        Next

        ' Create Graph
        myXBAR = New FlexGraph
        myXBAR.XAxisLegend = sXAxisLegend
        Dim NewSeries As New GraphSeries
        NewSeries.DataSource = dsDataset
        NewSeries.PlotYAxis = True
        NewSeries.YAxisLegend = sYAxisLegend
        NewSeries.YMaxValue = myChart(XBarRBar.XBarRBarMode.XBar)
        ' Unlike the R chart, the minimum is taken as it is with no clamp at 0, and the maximum is
        ' not raised to fit the UCL.
        NewSeries.YMinValue = myChart.MinGraphValue(XBarRBar.XBarRBarMode.XBar)
        NewSeries.YLabelStep = FlexGraph.GetStepSize(Math.Abs(NewSeries.YMaxValue - NewSeries.YMinValue), 10)
        NewSeries.YAxisType = YAxisType.Arithmatic
        NewSeries.TableName = "DATA"
        NewSeries.YColumn = "YCOLUMN"
        NewSeries.XColumn = "XCOLUMN"
        NewSeries.HorizontalLines.Add(New HorizontalLine(myChart.UCL(XBarRBar.XBarRBarMode.XBar), "UCL (" & myChart.UCL(XBarRBar.XBarRBarMode.XBar) & ")"))
        NewSeries.HorizontalLines(0).LineType = HorizontalLine.HorizontalLineType.Dashed
        ' Both limit lines are always added here, so index 0 is the UCL and index 1 is the LCL.
        NewSeries.HorizontalLines.Add(New HorizontalLine(myChart.LCL(XBarRBar.XBarRBarMode.XBar), "LCL (" & myChart.LCL(XBarRBar.XBarRBarMode.XBar) & ")"))
        NewSeries.HorizontalLines(1).LineType = HorizontalLine.HorizontalLineType.Dashed
        NewSeries.CorrectYRange()
        myXBAR.XAxisType = XAxisType.Ordinal
        myXBAR.Series.Add(NewSeries)
        myXBAR.Size = pnlXBAR.Size()
        myXBAR.Title = "X-Bar Chart"
        pnlXBAR.BackgroundImage = myXBAR.Plot()
    End Sub

    Private Sub pnlRBAR_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlRBAR.MouseDoubleClick
        Dim frmDesigner As New GraphDesigner

        ' GraphDesigner gets the same FlexGraph object, and after it closes the graph is refreshed
        ' and replotted so the panel shows its current state.
        frmDesigner.Graph = myRBAR
        frmDesigner.ShowDialog()
        myRBAR.Refresh()
        pnlRBAR.BackgroundImage = myRBAR.Plot()
    End Sub

    Private Sub pnlXBAR_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlXBAR.MouseDoubleClick
        Dim frmDesigner As New GraphDesigner

        frmDesigner.Graph = myXBAR
        frmDesigner.ShowDialog()
        myXBAR.Refresh()
        pnlXBAR.BackgroundImage = myXBAR.Plot()
    End Sub

    Private Sub pnlRBAR_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlRBAR.Resize
        Try
            myRBAR.Size = pnlRBAR.Size
            myRBAR.Refresh()
            pnlRBAR.BackgroundImage = myRBAR.Plot
        Catch ex As Exception
            'Do Nothing
        End Try
    End Sub

    Private Sub pnlXBAR_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlXBAR.Resize
        Try
            myXBAR.Size = pnlXBAR.Size
            myXBAR.Refresh()
            pnlXBAR.BackgroundImage = myXBAR.Plot
        Catch ex As Exception
            'Do Nothing
        End Try
    End Sub
End Class
