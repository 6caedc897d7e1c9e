Imports Microsoft.Office.Interop
Imports System.IO
Imports TorveTro

Public Module modGenerateExcelReport

    ''' <summary>
    ''' To produce a production report we need to ensure that we can produce a pareto graph in the report.  The 
    ''' challenge here is that the SPC pareto graph is bound to the user interface.  Therefore we need to generate
    ''' a non-specific Pareto object that can function without user interface.  This class serves that purpose.
    ''' </summary>
    Private Class SPCParetoDisplay

        Dim fgFlexGraph As FlexGraph
        Dim bmpKey As Bitmap
        Dim llLookupList As LookupList
        Dim szSize As New Size(400, 300)
        Dim fntKeyFont As Font = New Font("Arial", 10, FontStyle.Regular)
        Dim sTitle As String

        Dim sTableCodeField As String = ""
        Dim sTableSerialField As String = ""
        Dim sTableModelField As String = ""
        Dim sRunDateField As String = ""

        Private bInsufficientData As Boolean = False


        ''' <summary>
        ''' Used to indicate that there was not enough data to produce a valid chart.
        ''' </summary>
        Public Property InsufficientData() As Boolean
            Get
                Return bInsufficientData
            End Get
            Set(ByVal Value As Boolean)
                ' Read only property.
            End Set
        End Property

        ''' <summary>
        ''' Property to get access to the lookuplist in the control.
        ''' </summary>
        Public Property LookupList() As LookupList
            Get
                LookupList = llLookupList
            End Get
            Set(ByVal Value As LookupList)
                ' Read only.
            End Set
        End Property

        Public Property Width() As Integer
            Get
                Return szSize.Width
            End Get
            Set(ByVal Value As Integer)
                ' Keeps the current height and changes only the width. This goes through the Size
                ' setter, which re-renders only once the graph exists.
                Size = New Size(Value, szSize.Height)
            End Set
        End Property

        Public Property Size() As System.Drawing.Size
            Get
                Return szSize
            End Get
            Set(ByVal Value As System.Drawing.Size)

                szSize = Value
                ' Re-render our control after changing our size.
                If fgFlexGraph Is Nothing = False Then
                    Call UpdateGraph()
                End If

            End Set
        End Property

        ' Re-render only occurs when object has a size (width and height), you must set size before you can get  
        ' the picture box.picture to render the new graph.  The control will self-manage the height based
        ' on its control constraints and the amount of data it has to render.
        Public ReadOnly Property ParetoGraph() As System.Drawing.Bitmap
            Get
                ' This returns Nothing when the table had no rows, because no FlexGraph was built.
                ' Callers must cope with Nothing.
                If bInsufficientData Then
                    Return Nothing
                End If

                ' Static keeps the size of the last successful render, so a failed render returns
                ' a blank image of that size. Before any success it uses the current Size.
                Static szSizeFromObject As Size = Size
                Try

                    fgFlexGraph.Refresh() ' refresh control whenever there is new data.
                    Dim bmpVB As Bitmap = fgFlexGraph.Plot()
                    ' The composite is the graph with the key stacked underneath it. Its height is
                    ' the sum of both, and the key is drawn starting at the graph's bottom edge.
                    Dim bmpKeyed As Bitmap = New Bitmap(bmpVB.Width, bmpVB.Height + bmpKey.Height)
                    Dim grfKeyed As Graphics = Graphics.FromImage(bmpKeyed)

                    grfKeyed.DrawImage(bmpVB, 0, 0)
                    grfKeyed.DrawImage(bmpKey, 0, bmpVB.Height)
                    szSizeFromObject = bmpKeyed.Size
                    Return bmpKeyed
                Catch ex As Exception
                    ' just return an empty picture box.
                    Dim bmpVB As Bitmap = New Bitmap(szSizeFromObject.Width, szSizeFromObject.Height)
                    Dim grfVB As Graphics = Graphics.FromImage(bmpVB)
                    grfVB.Clear(Color.White)

                    ' Add in some string to indicate that we have failed to graph as expected.
                    Dim bmpString As Bitmap = GraphicsGlobal.GetStringBMP(Nothing, "Failure Rendering Graph", fntKeyFont, _
                            System.Drawing.Color.Red, System.Drawing.Color.White)
                    ' Centers the message. For example, a 400x300 image and a 150x16 string give
                    ' (125, 142).
                    grfVB.DrawImage(bmpString, New System.Drawing.Point((bmpVB.Width - bmpString.Width) / 2, _
                            (bmpVB.Height - bmpString.Height) / 2))
                    Return bmpVB

                End Try

            End Get
        End Property

        Private Function BlankImageOfSize() As Bitmap
            ' Build and return the bitmap.
            BlankImageOfSize = New Bitmap(szSize.Width, szSize.Height)
            Dim g As Graphics = Graphics.FromImage(BlankImageOfSize)
            g.Clear(Color.White)
        End Function

        Private Sub UpdateGraph()

            ' Run graph with new data.
            If Not fgFlexGraph Is Nothing Then
                fgFlexGraph.Size = szSize
                ' Series(0) is the counts series, whose DataSource is dsKey. The key is rebuilt at
                ' the new size.
                CompileParetoKey(fgFlexGraph.Series(0).DataSource)
            End If

        End Sub


        Sub New(ByVal sTitle As String, ByVal dt As DataTable, ByVal llLookup As LookupList, ByVal TableCodeField As String, _
                ByVal TableSerialField As String, ByVal TableModelField As String, ByVal RunDateField As String)

            ' Set the title.
            Me.sTitle = sTitle

            llLookupList = llLookup

            Me.sTableCodeField = TableCodeField
            Me.sTableSerialField = TableSerialField
            Me.sTableModelField = TableModelField
            Me.sRunDateField = RunDateField


            SetSourceData(dt)


        End Sub



        Sub SetSourceData(ByVal dt As DataTable)

            ' Validate our table against the configured table parameters.
            If Me.sTableCodeField.Trim() = "" OrElse Me.sTableSerialField.Trim = "" OrElse Me.sTableModelField.Trim() = "" _
              OrElse Me.sRunDateField.Trim() = "" Then
                ' All four field names must be non-blank. The exception propagates out of the
                ' constructor, and GenerateOutputExcelDocument catches it and writes the message
                ' into the report.
                Throw New ArgumentException("Table Definition is not configured correctly, Code Field, Serial Field, and Model Field must all be set.", "dt")
            End If

            ' Now validate that our table contains our fields
            If dt.Columns.Contains(Me.sTableCodeField) = False OrElse dt.Columns.Contains(Me.sTableSerialField) = False OrElse _
              dt.Columns.Contains(Me.sTableModelField) = False OrElse dt.Columns.Contains(Me.sRunDateField) = False Then
                Throw New ArgumentException("Table data was not sanitized, the required columns of the table do not exist.", "dt")
            End If


            ' An empty table sets InsufficientData and returns before fgFlexGraph is created.
            ' ParetoGraph checks this flag first so it never touches a missing graph.
            If dt.Rows.Count = 0 Then
                bInsufficientData = True
                Exit Sub
            Else
                bInsufficientData = False
            End If

            ' Generate our table statistics based on completion codes.
            Dim dsData As New DataSet()
            dsData.Tables.Add("ParetoResults")
            ' CompletionCode is Double so codes compare and sort numerically, not as text.
            dsData.Tables("ParetoResults").Columns.Add("CompletionCode").DataType = GetType(Double)
            dsData.Tables("ParetoResults").Columns.Add("CountCompletionCode").DataType = GetType(System.Int32)

            ' To get an accurate count of pareto failure results our source data records must be ordered by CompletionCode.
            ' We could also use some type of a view here to sort, or simple 'Row/User Defined Sort'
            Dim dr() As DataRow = dt.Select(Me.sTableCodeField & " <> 1", Me.sTableCodeField & " ASC")


            ' This loop counts each code by run length, so it relies on the ascending sort of the
            ' Select above it: equal codes must sit next to each other. Rows with code 1 are left
            ' out. Starting at Double.MinValue makes the first row always open a new group. For
            ' example, codes 3, 3, 5 give (3, 2) and (5, 1).
            Dim lastcompletioncode As Double = Double.MinValue
            Dim drGroup As DataRow = Nothing
            For Each row As DataRow In dr
                If CDbl(row(Me.sTableCodeField)) <> lastcompletioncode Then
                    ' Add a new row.
                    ' Create a new row.
                    drGroup = dsData.Tables("ParetoResults").NewRow()
                    drGroup("CompletionCode") = CDbl(row(Me.sTableCodeField))
                    drGroup("CountCompletionCode") = 1
                    dsData.Tables("ParetoResults").Rows.Add(drGroup)

                Else
                    ' Increment our count of pareto results.
                    ' drGroup is the row of the group that is currently open.
                    drGroup("CountCompletionCode") += 1
                End If
                lastcompletioncode = CDbl(row(Me.sTableCodeField))
            Next

            ' GACK!  The data is currently sorted by completion code in ascending order, however
            ' the pareto chart needs to be in Descending order.
            Dim dvIn As DataView = dsData.Tables("ParetoResults").DefaultView
            dvIn.Sort = "CountCompletionCode DESC"
            ' ToTable copies the rows in count-descending order. After the Remove and Add,
            ' Tables(0) is this copy, and the loops below read bars in Pareto order.
            Dim dtOut As DataTable = dvIn.ToTable()
            dsData.Tables.Remove("ParetoResults")
            dsData.Tables.Add(dtOut)


            ' Allocate out conversion of our success data to the pareto bar.  This dataset
            ' indicates the percent of data collected vs. expected against 1.0.  Basically
            ' In excel, you build the raw pareto bar chart, ADD a data record and make it
            ' a single line chart and plot it as representing 1.0 on the right (normalized)
            ' Y Axis.

            ' make a new table with a translation for each completion code to give each bar 
            Dim dsTrans As New DataSet()
            dsTrans.Tables.Add("TABLE")
            dsTrans.Tables("TABLE").Columns.Add("XCOL")
            dsTrans.Tables("TABLE").Columns.Add("YCOL").DataType = GetType(System.Int32)

            ' This table will be rendered as the key.
            Dim dsKey As New DataSet()
            dsKey.Tables.Add("TABLE")
            dsKey.Tables("TABLE").Columns.Add("XCOL")
            dsKey.Tables("TABLE").Columns.Add("YCOL").DataType = GetType(System.Int32)
            dsKey.Tables("TABLE").Columns.Add("MESSAGE").DataType = GetType(String)

            ' The next thing we need to do is make a key to tie the numeric value in the X-Axis to a namable
            ' translated value so that we can reference it in our key usefully.
            For count As Integer = 0 To dsData.Tables(0).Rows.Count - 1
                Dim drKey As DataRow = dsKey.Tables(0).NewRow
                ' XCOL has no DataType, so it holds the code as a string. That suits the text X
                ' axis set below.
                drKey("XCOL") = dsData.Tables(0).Rows(count)("CompletionCode") ' use the raw x values to generate the graph.
                drKey("YCOL") = dsData.Tables(0).Rows(count)("CountCompletionCode")
                If Me.llLookupList IsNot Nothing Then
                    ' The lookup key is CInt of the code, so a fractional code is rounded before
                    ' translation.
                    drKey("MESSAGE") = Me.llLookupList.CurrentState(CInt(dsData.Tables(0).Rows(count)("CompletionCode"))).BaseText
                Else
                    drKey("MESSAGE") = "No translation for value '" & drKey("XCOL") & "'"
                End If
                dsKey.Tables(0).Rows.Add(drKey)

            Next

            ' Compute the row count of the first column by subtotalling the results of the CountCompletionCode column
            ' of dsData
            Dim intTotal As Int32
            If dsData.Tables(0).Rows.Count < 1 Then
                intTotal = 0
            Else
                ' With rows present, intTotal is at least 1. If every row had code 1, there are no
                ' groups, intTotal stays 0 and the loop below never runs, so nothing divides by
                ' zero.
                intTotal = dsData.Tables(0).Compute("SUM(CountCompletionCode)", String.Empty)
            End If
            Dim dAccumulator As Decimal
            dAccumulator = 0.0
            For count As Integer = 0 To dsData.Tables(0).Rows.Count - 1
                Dim drP As DataRow = dsTrans.Tables(0).NewRow
                drP("XCOL") = dsData.Tables(0).Rows(count)("CompletionCode") ' use the raw x values to generate the graph.
                'this is the %; add to dAcc; use the running total for the Y
                dAccumulator += dsData.Tables(0).Rows(count)("CountCompletionCode") / intTotal * 100
                drP("YCOL") = dAccumulator
                dsTrans.Tables(0).Rows.Add(drP)

            Next


            ' Create and append our graph.
            fgFlexGraph = New FlexGraph()
            fgFlexGraph.XAxisLegend = "Failure Codes"
            fgFlexGraph.Title = Me.sTitle

            ' Create the bar series for the pareto display

            'CREATE a graph series of raw frequency, plot on the LEFT y axis
            Dim gsCounts As New GraphSeries
            Dim dBoost As Double = 0.0
            Dim dStep As Double = 1.0
            ' we should add one to the graph to give headroom.  We also need to get this value from the data table.
            If dsKey.Tables(0).Rows.Count > 0 Then
                ' Gives 20% headroom above the tallest bar. For example, a maximum count of 10
                ' gives an axis top of 12.
                dBoost = dsKey.Tables(0).Compute("Max(YCOL)", String.Empty) * 1.2
                dStep = Math.Abs(dBoost / 10)
            End If
            gsCounts.DataSource = dsKey
            gsCounts.DrawLines = False
            gsCounts.DrawBars = True
            gsCounts.DrawPoints = False
            gsCounts.YMaxValue = dBoost
            gsCounts.YAxisLegend = "Occurrences"
            gsCounts.YMinValue = Decimal.Zero
            gsCounts.YAxisAlignment = HorizontalAlignment.Left
            gsCounts.YLabelStep = dStep
            gsCounts.CorrectYRange()
            gsCounts.PlotYAxis = True

            ' Create the graph series for the 80/20 data, plot the output of this series on the RIGHT y axis.
            Dim gsPercent As New GraphSeries
            gsPercent.DataSource = dsTrans
            gsPercent.YAxisLegend = "Cumulative %"
            gsPercent.DrawLines = True
            gsPercent.DrawPoints = True
            gsPercent.DrawBars = False
            gsPercent.YMinValue = Decimal.Zero
            gsPercent.YMaxValue = 100
            gsPercent.YAxisAlignment = HorizontalAlignment.Right
            gsPercent.YLabelStep = 10
            gsPercent.PlotYAxis = True
            'add a red line at 90%
            Dim hlNine As New HorizontalLine(90.0, "90%")
            hlNine.Color = Color.Red
            gsPercent.HorizontalLines.Add(hlNine)
            fgFlexGraph.Series.Add(gsCounts)
            fgFlexGraph.Series.Add(gsPercent)
            ' A text axis places bars in row order, which is count-descending, and labels them
            ' with the code instead of using the numeric position.
            fgFlexGraph.XAxisType = XAxisType.Text
            fgFlexGraph.Size = szSize
            'plot the key
            CompileParetoKey(dsKey)

        End Sub


        Private Sub CompileParetoKey(ByVal ds As DataSet)

            ' This routine compiles a pareto key based on the supplies Dataset.

            ' First thing we need to do is identify our key and size our VB picture box based and
            ' add the size of the key to the bottom.

            ' First, measure the height of a single string and figure out the height.
            Dim bmpLineZero As Bitmap = GraphicsGlobal.GetStringBMP(Nothing, "Test Font", fntKeyFont, System.Drawing.Color.White, System.Drawing.Color.Black)

            ' Height is rows times the measured line height, plus 4 for the 2 pixel margin above
            ' and below. For example, 3 rows at 16 pixels give 52. The width follows szSize, so
            ' the key matches the graph width.
            bmpKey = New Bitmap(szSize.Width, System.Convert.ToInt32(Math.Ceiling(ds.Tables(0).Rows.Count * bmpLineZero.Height)) + 4)
            Dim grf As Graphics = Graphics.FromImage(bmpKey)
            grf.Clear(Color.White)

            ' Starts at 2 to match the top margin added to the key height.
            Dim intRowY As Integer = 2
            For ctr As Integer = 0 To ds.Tables(0).Rows.Count - 1
                Dim bmp As Bitmap = GraphicsGlobal.GetStringBMP(Nothing, CType(ds.Tables(0).Rows(ctr)("XCOL") & ", " & ds.Tables(0).Rows(ctr)("Message"), String), _
                        fntKeyFont, Color.Black, Color.White)
                grf.DrawImage(bmp, New Point(2, intRowY))
                intRowY += bmpLineZero.Height
            Next
            grf.DrawRectangle(Pens.Black, 0, 0, bmpKey.Width - 1, bmpKey.Height - 1)

        End Sub

    End Class

    Public Function GenerateProductionReport(ByVal period As DateTime, ByVal chart As Bitmap, ByVal data As String) As String

        Return ""

    End Function

    ''' <summary>
    ''' This generates a single sheeet worksheet for a data set.  It basically just dumps the data to 
    ''' a workbook.
    ''' </summary>
    ''' <returns>A string containing the full path of a temp file to an excel workbook that's only
    ''' tab is named 'Data'.  This table contains the data in named columns.</returns>
    Public Function SingleSheetExcelDocument(ByVal data As DataSet, Optional ByVal sourceTable As Table = Nothing) As Task(Of String)
        ' The Excel instance is created and driven on a thread-pool thread. Any exception here
        ' faults the returned Task.
        Return Task(Of String).Run(Function()
                                       Dim xlapp As Excel.Application = Nothing
                                       Try
                                           xlapp = CType(CreateObject("Excel.Application"), Excel.Application)
                                       Catch ex As Exception

                                       End Try

                                       ' A failed CreateObject is swallowed above, and this check
                                       ' turns it into the reported error.
                                       If xlapp Is Nothing Then
                                           Throw New Exception("Excel is not installed on this computer, Report CANNOT be generated.")
                                       End If

                                       Dim xlWb As Excel._Workbook = Nothing
                                       Dim sfile As String = Nothing
                                       Try
                                       xlWb = xlapp.Workbooks.Add()
                                       ' Sheets.Add inserts a new sheet and activates it, so
                                       ' ActiveSheet below is the new sheet.
                                       xlWb.Sheets.Add()
                                       Dim sheet As Excel.Worksheet = CType(xlWb.ActiveSheet, Excel.Worksheet)
                                       sheet.Name = "Data"
                                       AddDataTableToSheet(sheet, data.Tables(0), sourceTable)

                                       ' save the file under a temp file name.
                                       sfile = System.IO.Path.GetTempFileName()
                                       ' GetTempFileName creates an empty file. Deleting it lets
                                       ' SaveAs write a new file at that exact path, and that path
                                       ' is what gets returned.
                                       File.Delete(sfile)
                                       xlWb.SaveAs(sfile)
                                       Finally
                                           If xlWb IsNot Nothing Then xlWb.Close(False)
                                           ' Alerts are turned off before Quit so Excel does not stop
                                           ' on a prompt.
                                           xlapp.DisplayAlerts = False
                                           xlapp.Quit()
                                       End Try

                                       Return sfile
                                   End Function)
    End Function


    ''' <summary>
    ''' Populate our sheet with the data of the table.
    ''' </summary>
    Private Sub AddDataTableToSheet(ByVal sheet As Excel.Worksheet, ByVal dtable As DataTable, ByVal sourceTable As Table, _
            Optional ByVal startcolumn As Integer = 1, Optional ByVal startrow As Integer = 1)

        Dim irow As Integer = startrow
        Dim icol As Integer = startcolumn

        'Put the column names in the header row.
        For Each col As DataColumn In dtable.Columns
            ' If our collection contains a _Display column we can use the display to translate to OEMModel.
            If sourceTable IsNot Nothing AndAlso sourceTable.Fields(col.ColumnName) IsNot Nothing Then
                ' When the field is known to sourceTable, its Display text is used as the column
                ' header instead of the raw column name.
                sheet.Cells(irow, icol).value = sourceTable.Fields(col.ColumnName).Display
            Else
                sheet.Cells(irow, icol).value = col.ColumnName
            End If
            icol += 1
        Next
        'increment the row counter
        irow += 1

        ' First record, keep it simple, for each record in the data collection, dump it to
        ' the sheet, set our line counter accordingly.
        icol = startcolumn
        Dim rows As Integer = dtable.Rows.Count
        Dim cols As Integer = dtable.Columns.Count
        Dim rnge As Excel.Range = sheet.Cells(irow, icol)
        ' The data range starts one row below the header and spans rows by cols. Resize needs at
        ' least one row and one column.
        rnge = rnge.Resize(rows, cols)
        ' now collect all the data
        Dim arrdata(rows, cols) As Object
        ' Transfer the data into our data array.
        ' Now for our data.  We can read our arrdata into a sheet range using array operations.
        For row As Integer = 0 To dtable.Rows.Count - 1
            For col As Integer = 0 To dtable.Columns.Count - 1
                If Not dtable.Rows(row) Is Nothing AndAlso Not IsDBNull(dtable.Rows(row)(col)) Then
                    ' Values are written as text. DBNull cells stay Nothing and end up empty.
                    arrdata(row, col) = String.Format("{0}", dtable.Rows(row)(col))
                End If
            Next
        Next
        ' Writing the whole array sets every cell in one call. VB array bounds are inclusive, so
        ' arrdata has one spare row and column, which this rows by cols range does not use.
        rnge.Value = arrdata
        ' and finally, format it as a table...
        sheet.ListObjects.Add(Microsoft.Office.Interop.Excel.XlListObjectSourceType.xlSrcRange, sheet.UsedRange, System.Reflection.Missing.Value, Excel.XlYesNoGuess.xlYes, System.Reflection.Missing.Value).Name = "DataDumpTable"
        ' The table is looked up by the name given when it was created just above. That name is
        ' set once per sheet.
        sheet.ListObjects("DataDumpTable").TableStyle = "TableStyleMedium1"

        ' and set autofit column length.
        sheet.Columns.EntireColumn.AutoFit()

    End Sub

    Public Function GenerateOutputExcelDocument(ByVal desc As String, ByVal range As String, ByVal data As DataSet, ByVal llLookup As LookupList, _
            ByVal TableCodeField As String, ByVal TableSerialField As String, ByVal TableModelField As String, ByVal TableDateField As String, _
            ByVal caller As Form, ByVal SourceTable As Table) As String

        Dim xlapp As Excel.Application = Nothing
        Dim xlWb As Excel.Workbook = Nothing
        Dim sfile As String = Nothing
        Dim msg As String = ""
        Dim ws As Excel.Worksheet


        Try
            xlapp = CType(CreateObject("Excel.Application"), Excel.Application)
        Catch ex As Exception
            msg = ex.Message
        End Try
        If xlapp Is Nothing Then
            ' The original CreateObject message is included so the cause is not lost.
            Throw New Exception(String.Format("Excel is not installed on this computer, or cannot be run. Report not generated. Message: {0}", msg))
        End If

        Try
        'Add a new workbook and get access to the workbook object
        xlWb = xlapp.Workbooks.Add()

        ' Step 4:  Format a nice looking report and output our pareto chart.
        ' the 1st worksheet must be formatted as a nice looking report, including a pareto
        ' chart from the collected data.
        ' To do that we need a lookuplist.

        Dim activesheet As Excel.Worksheet = CType(xlWb.ActiveSheet, Excel.Worksheet)
        activesheet.Name = "Report"

        ' The title band covers A1:Z1. Only A1 gets text.
        Dim rngTitle As Excel.Range = activesheet.Range("A1", "Z1")
        rngTitle.Font.Bold = True
        rngTitle.Font.Italic = True
        rngTitle.Font.Size = 24
        rngTitle.Font.Color = System.Drawing.Color.White
        rngTitle.VerticalAlignment = Excel.XlVAlign.xlVAlignBottom
        rngTitle.Interior.Color = System.Drawing.Color.Blue
        rngTitle.WrapText = False
        activesheet.Range("A1").Value = "Production Report"

        Dim rngDescription As Excel.Range = activesheet.Range("A2")
        rngDescription.Font.Size = 18
        rngDescription.VerticalAlignment = Excel.XlVAlign.xlVAlignBottom
        rngDescription.Value = desc
        rngDescription.WrapText = False

        Dim rngRange As Excel.Range = activesheet.Range("A3")
        rngRange.Font.Size = 12
        rngRange.VerticalAlignment = Excel.XlVAlign.xlVAlignBottom
        rngRange.Value = range
        rngRange.WrapText = False
        Try
            ' Try to Generate our pareto chart and append to our report.
            Dim bmpPareto As Bitmap
            ' The constructor throws ArgumentException when fields are unset or missing. The Catch
            ' below then writes that message in place of the chart.
            Dim pareto As SPCParetoDisplay = New SPCParetoDisplay("Production Report", data.Tables(0), llLookup, TableCodeField, TableSerialField, TableModelField, TableDateField)
            bmpPareto = pareto.ParetoGraph
            ' Clipboard access needs the UI thread, so the paste runs through caller. caller must
            ' be a Form whose handle has been created.
            caller.Invoke(Sub()
                              ' things that must be done from the UI
                              Dim rngPasteRange As Excel.Range = activesheet.Range("A4")
                              ' bmpPareto is Nothing when the data table had no rows.
                              Clipboard.SetDataObject(bmpPareto)
                              rngPasteRange.Select()
                              activesheet.PasteSpecial("Bitmap", False, False)
                          End Sub)

        Catch ex As Exception
            ' Don't output a chart, but include a message in place of the chart.
            Dim rngPareto As Excel.Range = activesheet.Range("A4")
            rngPareto.Font.Size = 12
            rngPareto.VerticalAlignment = Excel.XlVAlign.xlVAlignBottom
            rngPareto.Value = "Could not produce Pareto Chart with supplied data. Data must have a Serial, Model, and CompletionCode fields."
            rngPareto.WrapText = False

            Dim rngException As Excel.Range = activesheet.Range("A5")
            rngException.Font.Size = 12
            rngException.VerticalAlignment = Excel.XlVAlign.xlVAlignBottom
            rngException.Value = "Exception Message: " & ex.Message
            rngException.WrapText = False
        End Try

        xlWb.Sheets.Add()
        ws = CType(xlWb.ActiveSheet, Excel.Worksheet)
        ' Sheets.Add placed the new sheet before Report. Moving it after Report keeps the report
        ' as the first tab.
        ws.Move(, activesheet)
        ws.Name = "Raw Data"

        ' Set our variables, for the header names.
        AddDataTableToSheet(ws, data.Tables(0), SourceTable, 1, 1)

        ' Reselecting Report makes it the active sheet when the saved workbook is opened.
        activesheet.Select()

        ' save the file under a temp file name.
        sfile = System.IO.Path.GetTempFileName()
        File.Delete(sfile)
        xlWb.SaveAs(sfile)
        Finally
            If xlWb IsNot Nothing Then xlWb.Close(False)
            xlapp.DisplayAlerts = False
            xlapp.Quit()
        End Try

        Return sfile

    End Function
End Module
