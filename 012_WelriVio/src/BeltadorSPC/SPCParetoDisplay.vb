' Builds a Pareto chart of completion codes other than 1 from a normalized DataTable and exposes
' it as a WPF BitmapSource that views can bind to. SetSourceData counts the rows for each code and
' sorts the codes by count, largest first. It then fills two series on one FlexGraph: occurrence
' bars, and a cumulative-percentage line with a 90% marker. It also draws a text key that lists
' each code with its lookup text. ParetoGraph stacks the rendered plot above that key, and a
' change of Size resizes the graph and redraws the key. Raising PropertyChanged("ParetoGraph")
' tells views to read the image again.
Option Explicit On
Imports System.Drawing
Imports System.Windows.Forms
Imports TorveTro
Imports AlveZa
Namespace BeltadorSPC
Public Class SPCParetoDisplay
    Implements System.ComponentModel.INotifyPropertyChanged

    Private fgFlexGraph As FlexGraph
    ''' <summary>
    ''' Owned by this object: CompileParetoKey disposes and replaces it each time it runs, and its
    ''' height is added below the plot in ParetoGraph.
    ''' </summary>
    Private bmpKey As Bitmap
    Private llLookupList As LookupList
    ''' <summary>
    ''' Defaults to 400x300; it is applied to the graph and also sets the width of the key bitmap.
    ''' </summary>
    Private szSize As New Size(400, 300)
    Private fntKeyFont As New Font("Arial", 10, FontStyle.Regular)
    Private sTitle As String
    ''' <summary>
    ''' True when the source table had no rows; ParetoGraph then returns Nothing instead of drawing.
    ''' </summary>
    Private bInsufficientData As Boolean = False

    Public Property InsufficientData() As Boolean
        Get
            Return bInsufficientData
        End Get
        Set(ByVal value As Boolean)
            SetField(bInsufficientData, value)
        End Set
    End Property

    Public Property LookupList() As LookupList
        Get
            Return llLookupList
        End Get
        Set(ByVal value As LookupList)
            SetField(llLookupList, value)
        End Set
    End Property

    Public Property Width() As Integer
        Get
            Return szSize.Width
        End Get
        Set(ByVal value As Integer)
            ' Goes through Size so that the graph resize and the notifications happen; the height
            ' is kept.
            Me.Size = New Size(value, szSize.Height)
        End Set
    End Property

    Public Property Size() As Size
        Get
            Return szSize
        End Get
        Set(ByVal value As Size)
            ' SetField notifies only when the size differs, but the graph below is resized and
            ' redrawn on every set. While the graph doesn't exist yet (first source table was
            ' empty), the size is only stored.
            SetField(szSize, value)
            If Not fgFlexGraph Is Nothing Then
                fgFlexGraph.Size = value
                UpdateGraph()
            End If
        End Set
    End Property

    Public ReadOnly Property ParetoGraph() As System.Windows.Media.Imaging.BitmapSource
        Get
            If bInsufficientData Then Return Nothing
            ' In an instance property a Static local is kept per instance and is initialized on
            ' first use. It remembers the size of the last good image so that the error image
            ' below matches it.
            Static szLast As Size = Size
            Try
                fgFlexGraph.Refresh()
                Dim pt As Bitmap = fgFlexGraph.Plot
                ' The composite is as wide as the plot and as tall as plot plus key, e.g. a 300 px
                ' plot with a 52 px key gives 352 px.
                Using bmpMy As New Bitmap(pt.Width, pt.Height + bmpKey.Height)
                    Using gr As Graphics = Graphics.FromImage(bmpMy)
                        gr.DrawImage(pt, 0, 0)
                        gr.DrawImage(bmpKey, 0, pt.Height)
                    End Using
                    szLast = bmpMy.Size
                    Return ConvertBitmapToBitmapSource(bmpMy)
                End Using
            Catch ex As Exception
                ' On any rendering failure a white image of the last good size is returned with a
                ' red message centred in it, e.g. a 160x16 message on 400x300 is drawn at
                ' (120,142).
                Dim bmpMy As New Bitmap(szLast.Width, szLast.Height)
                Dim gr As Graphics = Graphics.FromImage(bmpMy)
                gr.Clear(Color.White)
                Dim bmpError As Bitmap = GraphicsGlobal.GetStringBMP(Nothing, "Failure Rendering Graph", fntKeyFont, Color.Red, Color.White)
                gr.DrawImage(bmpError, New Point(CInt((bmpMy.Width - bmpError.Width) / 2), CInt((bmpMy.Height - bmpError.Height) / 2)))
                Return ConvertBitmapToBitmapSource(bmpMy)
            End Try
        End Get
    End Property

    Private Sub UpdateGraph()
        If Not fgFlexGraph Is Nothing Then
            fgFlexGraph.Size = szSize
            ' Series(0) holds the bar data, so the key is redrawn at the new width from the same
            ' rows.
            Me.CompileParetoKey(fgFlexGraph.Series(0).DataSource)
            OnPropertyChanged("ParetoGraph")
        End If
    End Sub

    Public Sub New(ByVal sTitle As String, ByVal dt As DataTable, ByVal llLookup As Global.AlveZa.LookupList)
        Me.sTitle = sTitle
        llLookupList = llLookup
        Me.SetSourceData(dt)
    End Sub

    Public Sub SetSourceData(ByVal dt As DataTable)
        'accepts a normalized source datatable and builds a pareto table from it
        If Not dt.Columns.Contains("SerialNumber") AndAlso Not dt.Columns.Contains("Serial") OrElse Not dt.Columns.Contains("ModelNumber") AndAlso Not dt.Columns.Contains("Model") OrElse Not dt.Columns.Contains("RunDate") OrElse Not dt.Columns.Contains("CompletionCode") Then Throw New ArgumentException("Data table provided is not Normalized", "dt")
        ' With no rows the existing graph is kept, but ParetoGraph returns Nothing until data
        ' arrives.
        If dt.Rows.Count = 0 Then
            InsufficientData = True
            OnPropertyChanged("ParetoGraph")
            Return
        Else
            InsufficientData = False
        End If

        Dim ds As New DataSet

        'creates a table to hold the completion code and their counts
        ds.Tables.Add("ParetoResults")
        ds.Tables("ParetoResults").Columns.Add("CompletionCode").DataType = GetType(Double)
        ds.Tables("ParetoResults").Columns.Add("CountCompletionCode").DataType = GetType(Integer)

        ' Code 1 is left out. The ascending sort places equal codes next to each other, which the
        ' counting loop below relies on.
        Dim drNames() As DataRow = dt.Select("CompletionCode <> 1", "CompletionCode ASC")

        ' A sentinel that no real code is expected to equal, so the first row starts a new group.
        Dim dOldValue As Double = Double.MinValue
        Dim drMyRow As DataRow = Nothing
        For Each dr As DataRow In drNames
            ' Run-length counting over sorted codes, e.g. 3,3,7 gives (3,2) and (7,1).
            If CDbl(dr("CompletionCode")) <> dOldValue Then
                drMyRow = ds.Tables("ParetoResults").NewRow()
                drMyRow("CompletionCode") = CType(dr("CompletionCode"), Double)
                drMyRow("CountCompletionCode") = 1
                ds.Tables("ParetoResults").Rows.Add(drMyRow)
            Else
                drMyRow("CountCompletionCode") = CInt(drMyRow("CountCompletionCode")) + 1
            End If
            dOldValue = CDbl(dr("CompletionCode"))
        Next
        'get my table view and sort - then ToTable to change from view to table
        With ds.Tables("ParetoResults").DefaultView
            .Sort = "CountCompletionCode DESC"
        End With
        ' ToTable materializes the descending sort. After the swap the sorted table is
        ' ds.Tables(0), which is the table both loops below read.
        Dim dtParetoResults As DataTable = ds.Tables("ParetoResults").DefaultView.ToTable
        ds.Tables.Remove("ParetoResults")
        ds.Tables.Add(dtParetoResults)

        Dim dsCumulative As New DataSet
        dsCumulative.Tables.Add("TABLE")
        dsCumulative.Tables("TABLE").Columns.Add("XCOL")
        dsCumulative.Tables("TABLE").Columns.Add("YCOL").DataType = GetType(Integer)

        Dim dsPlot As New DataSet
        dsPlot.Tables.Add("TABLE")
        dsPlot.Tables("TABLE").Columns.Add("XCOL")
        dsPlot.Tables("TABLE").Columns.Add("YCOL").DataType = GetType(Integer)
        dsPlot.Tables("TABLE").Columns.Add("MESSAGE").DataType = GetType(String)

        For lp As Integer = 0 To ds.Tables(0).Rows.Count - 1
            If Not ds.Tables(0).Rows(lp)("CompletionCode") Is System.DBNull.Value Then
                Dim drPoint As DataRow = dsPlot.Tables(0).NewRow
                drPoint("XCOL") = ds.Tables(0).Rows(lp)("CompletionCode")
                drPoint("YCOL") = ds.Tables(0).Rows(lp)("CountCompletionCode")
                If Not llLookupList Is Nothing Then
                    ' The bar label comes from the lookup list entry for the code, converted to
                    ' Integer.
                    drPoint("MESSAGE") = llLookupList.CurrentState(CInt(ds.Tables(0).Rows(lp)("CompletionCode"))).BaseText
                Else
                    drPoint("MESSAGE") = "No translation for value '" & drPoint("XCOL") & "'"
                End If
                dsPlot.Tables(0).Rows.Add(drPoint)
            End If
        Next

        Dim iTotal As Integer = 0
        ' Compute returns DBNull on an empty table (e.g. every row had code 1), so iTotal stays 0
        ' and the cumulative loop has no rows to divide.
        Dim oSumOfAll As Object = ds.Tables(0).Compute("SUM(CountCompletionCode)", String.Empty)
        If IsNumeric(oSumOfAll.ToString) Then iTotal = CInt(oSumOfAll)

        'build the cumulative percentage table to plot
        Dim fDiv As Decimal = 0.0!
        For lp As Integer = 0 To ds.Tables(0).Rows.Count - 1
            Dim drPoint As DataRow = dsCumulative.Tables(0).NewRow
            drPoint("XCOL") = ds.Tables(0).Rows(lp)("CompletionCode")
            ' Running percentage in sorted order, e.g. counts 6,3,1 of 10 give 60, 90, 100. YCOL
            ' is an Integer column, so whole numbers are stored.
            fDiv += CDec(ds.Tables(0).Rows(lp)("CountCompletionCode") / iTotal * 100)
            drPoint("YCOL") = fDiv
            dsCumulative.Tables(0).Rows.Add(drPoint)
        Next

        'create the graph
        fgFlexGraph = New FlexGraph
        fgFlexGraph.XAxisLegend = "Failure Codes"
        fgFlexGraph.Title = sTitle
        Dim gs As New GraphSeries
        gs.DataSource = dsPlot
        gs.DrawLines = False
        gs.DrawBars = True
        gs.DrawPoints = False
        ' Adds 20% headroom above the tallest bar, e.g. a max of 6 gives 7.2 and a label step of
        ' 0.72.
        If iTotal > 0 Then
            gs.YMaxValue = CDec(dsPlot.Tables(0).Compute("Max(YCOL)", String.Empty) * 1.2)
        Else
            gs.YMaxValue = 10
        End If
        gs.YAxisLegend = "Occurrences"
        gs.YMinValue = 0
        gs.YAxisAlignment = HorizontalAlignment.Left
        gs.YLabelStep = CDec(Math.Abs((gs.YMaxValue - gs.YMinValue) / 10))
        gs.CorrectYRange()
        gs.PlotYAxis = True


        'now the line graph
        Dim gsCumulative As New GraphSeries
        gsCumulative.DataSource = dsCumulative
        gsCumulative.YAxisLegend = "Cumulative %"
        gsCumulative.DrawLines = True
        gsCumulative.DrawPoints = True
        gsCumulative.DrawBars = False
        gsCumulative.YMinValue = 0
        gsCumulative.YMaxValue = 100
        gsCumulative.YAxisAlignment = HorizontalAlignment.Right
        gsCumulative.YLabelStep = CDec(10)
        gsCumulative.PlotYAxis = True

        'added the 90% line
        Dim hl As New HorizontalLine(90, "90%")
        hl.Color = Color.Red
        gsCumulative.HorizontalLines.Add(hl)

        fgFlexGraph.Series.Add(gs)
        fgFlexGraph.Series.Add(gsCumulative)
        fgFlexGraph.XAxisType = XAxisType.Pareto
        fgFlexGraph.Size = szSize
        ' The key is built from the same rows as the bars, which is what UpdateGraph passes later
        ' via Series(0).
        CompileParetoKey(dsPlot)

        OnPropertyChanged("ParetoGraph")

    End Sub

    Private Sub CompileParetoKey(ByVal ds As DataSet)
        'make a reasonable image
        Dim bmpTest As Bitmap = GraphicsGlobal.GetStringBMP(Nothing, "Test Font", fntKeyFont, Color.White, Color.Black)
        If bmpKey IsNot Nothing Then bmpKey.Dispose()
        ' Height is one sample line height per row plus a 4 px margin, e.g. 3 rows of 16 px give
        ' 52. With no rows only the 4 px border strip remains.
        bmpKey = New Bitmap(Me.szSize.Width, Convert.ToInt32(Math.Ceiling(ds.Tables(0).Rows.Count * bmpTest.Height)) + 4)
        Dim gr As Graphics = Graphics.FromImage(bmpKey)
        gr.Clear(Color.White)
        Dim y As Integer = 2
        For lp As Integer = 0 To ds.Tables(0).Rows.Count - 1
            ' Each key line reads "code, message", drawn 2 px in from the left.
            Dim bmpLine As Bitmap = GraphicsGlobal.GetStringBMP(Nothing, ds.Tables(0).Rows(lp)("XCOL") & ", " & ds.Tables(0).Rows(lp)("Message"), fntKeyFont, Color.Black, Color.White)
            gr.DrawImage(bmpLine, New Point(2, y))
            bmpLine.Dispose()
            y += bmpTest.Height
        Next
        gr.DrawRectangle(Pens.Black, 0, 0, bmpKey.Width - 1, bmpKey.Height - 1)
        gr.Dispose()
        bmpTest.Dispose()
    End Sub

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    Protected Overridable Sub OnPropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub

    ''' <summary>
    ''' CallerMemberName supplies the calling property's name. The function returns True and raises
    ''' the event only when the value actually changes.
    ''' </summary>
    Protected Function SetField(Of T)(ByRef field As T, ByVal value As T, <System.Runtime.CompilerServices.CallerMemberName()> Optional ByVal propertyName As String = Nothing) As Boolean
        If EqualityComparer(Of T).[Default].Equals(field, value) Then Return False
        field = value
        OnPropertyChanged(propertyName)
        Return True
    End Function
End Class
End Namespace
