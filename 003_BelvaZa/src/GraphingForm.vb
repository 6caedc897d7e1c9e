' Turns a loaded table into charts: line graphs of numeric columns, Pareto charts of value
' frequencies, X-bar R control charts of sampled subgroups, and histograms. DisplayForm must run
' first, because it stores the table, data set and lookups in shared fields that every button
' handler reads. It also fills the pickers with Field objects, whose Display text is shown and
' whose Name is used as the column name. Each handler builds a data set or subgroup collection
' from the selections, wraps it in TorveTro graph objects and opens a dialog. The X-bar R path
' splits rows into groups by time bucket or distinct value, then samples each group.
Imports AlveZa
Imports AlveZa.FenbeTro

Public Class GraphingForm
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub
    ''' <summary>
    ''' Holds one time bucket, used as a half-open interval: rows with a field value at or after
    ''' Start and before Stop belong to it.
    ''' </summary>
    Private Class DateRange
        Private dtStart As Date
        Private dtStop As Date
        Public Sub New(ByVal dStart As Date, ByVal dStop As Date)
            dtStart = dStart
            dtStop = dStop
        End Sub
        Public Property [Stop]() As Date
            Get
                Return dtStop
            End Get
            Set(ByVal Value As Date)
                dtStop = Value
            End Set
        End Property
        Public Property Start() As Date
            Get
                Return dtStart
            End Get
            Set(ByVal Value As Date)
                dtStart = Value
            End Set
        End Property
    End Class
    ''' <summary>
    ''' The fields below are set only by DisplayForm; until then they are Nothing, and the handlers
    ''' and combo fillers would fail on them.
    ''' </summary>
    Private myDataSet As DataSet = Nothing
    Private myTable As Table
    Private myLookups As LookupListCollection
    ''' <summary>
    ''' A single shared generator means repeated RandomNumber calls continue one sequence instead of
    ''' creating a new generator on each call.
    ''' </summary>
    Private Shared ReadOnly myRandom As New Random()
    ''' <summary>
    ''' Numeric-only pickers are for values that get plotted or averaged; the X axis, Pareto and
    ''' group pickers accept any field.
    ''' </summary>
    Private Sub FillcomboBoxesAndListViews()
        SetNumericFieldListBox(lstYAxisFields)
        SetAllFieldCombo(cboXAxisField)
        SetAllFieldCombo(cboParetoField)
        SetAllFieldCombo(cboGroupField)
        SetAllFieldCombo(cboXAxisField)
        SetNumericFieldCombo(cboValueField)
        SetNumericFieldCombo(cboHistogramValueField)
    End Sub
    'Sets the numeric fields for the combos and/or listboxes.
    Private Sub SetNumericFieldCombo(ByVal cbo As ComboBox)
        cbo.Items.Clear()
        cbo.DisplayMember = "Display"
        cbo.ValueMember = "Name"
        ' The items are the Field objects themselves, so handlers can cast SelectedItem back to
        ' Field and read Name and DataType.
        For Each fld As Field In myTable.Fields
            Select Case fld.DataType
                ' Only fields whose DataType is exactly one of these ten types are listed; dates,
                ' strings and booleans are left out.
                Case GetType(Int16), GetType(Int32), GetType(Int64), GetType(Single), GetType(Double), GetType(Decimal), GetType(Byte), GetType(UInt16), GetType(UInt32), GetType(UInt64)
                    cbo.Items.Add(fld)
            End Select
        Next
    End Sub
    'Sets all of the fields for the combos and/or listboxes.
    Private Sub SetAllFieldCombo(ByVal cbo As ComboBox)
        cbo.Items.Clear()
        cbo.DisplayMember = "Display"
        cbo.ValueMember = "Name"
        For Each fld As Field In myTable.Fields
            cbo.Items.Add(fld)
        Next
    End Sub
    'Sets the numeric fields for the combos and/or listboxes.
    Private Sub SetNumericFieldListBox(ByVal lst As ListBox)
        lst.Items.Clear()
        lst.DisplayMember = "Display"
        lst.ValueMember = "Name"
        ' Same type filter as SetNumericFieldCombo, so the multi-select Y-axis list offers the
        ' same columns as the value combos.
        For Each fld As Field In myTable.Fields
            Select Case fld.DataType
                Case GetType(Int16), GetType(Int32), GetType(Int64), GetType(Single), GetType(Double), GetType(Decimal), GetType(Byte), GetType(UInt16), GetType(UInt32), GetType(UInt64)
                    lst.Items.Add(fld)
            End Select
        Next
    End Sub
    'Displays the graphing form and sets the starting information.
    'We make sure that the data has been loaded and notify the user
    'if it hasn't.
    Public Sub DisplayForm(ByVal tbl As Table, ByVal ds As DataSet, ByVal idl As LookupListCollection)
        myDataSet = ds
        myTable = tbl
        myLookups = idl
        ' Or evaluates all three tests; any missing piece stops here, before the pickers are
        ' filled or the form is shown.
        If myDataSet Is Nothing Or myTable Is Nothing Or myLookups Is Nothing Then
            Dim msg As New BeltadorMessaging.MessageDisplay("Data must be loaded before system can graph.", BeltadorMessaging.Theme.Themes.Informative)
            Exit Sub
        End If
        FillcomboBoxesAndListViews()
        Me.Show()
    End Sub

    Private Sub cmdShowGraph_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdShowGraph.Click
        Dim myGraph As New TorveTro.FlexGraph
        myGraph.XAxisLegend = txtRegularXAxisTitle.Text
        myGraph.Title = txtRegularGraphTitle.Text
        ' Clone copies only the table structure, so the copy starts empty and is filled in sorted
        ' order below.
        Dim dsSorted As DataSet = myDataSet.Clone     'Generate a copy of the data set.
        'Add sort instructions.
        Dim SortInstructions As String = cboRegularSort.SelectedItem.ToString
        ' Any sort choice other than "Descending", in any letter case, sorts ascending.
        If SortInstructions.ToUpper = "DESCENDING" Then
            SortInstructions = "DESC"
        Else
            SortInstructions = "ASC"
        End If

        ' An empty filter selects every row; the sort string is, for example, "Temp DESC" for a
        ' field named Temp.
        Dim RowList() As DataRow = myDataSet.Tables(0).Select("", CType(cboXAxisField.SelectedItem, Field).Name & " " & SortInstructions)
        For j As Integer = 0 To RowList.Length - 1
            dsSorted.Tables(0).ImportRow(RowList(j))     'Put the rows in the correct order.
        Next

        ' Each selected Y field becomes its own series sharing the sorted X column; even positions
        ' (0, 2, …) put their axis on the left and odd ones on the right, so two series get
        ' opposite axes.
        For Ialongy As Integer = 0 To lstYAxisFields.SelectedItems.Count - 1
            Dim aSeries As New TorveTro.GraphSeries
            aSeries.TableName = dsSorted.Tables(0).TableName
            aSeries.XColumn = CType(cboXAxisField.SelectedItem, Field).Name
            aSeries.YColumn = CType(lstYAxisFields.SelectedItems(Ialongy), Field).Name
            aSeries.DataSource = dsSorted
            aSeries.YAxisLegend = CType(lstYAxisFields.SelectedItems(Ialongy), Field).Display
            aSeries.PlotYAxis = True
            aSeries.CorrectYRange()
            If (Ialongy Mod 2) = 0 Then
                aSeries.YAxisAlignment = HorizontalAlignment.Left
            Else
                aSeries.YAxisAlignment = HorizontalAlignment.Right
            End If
            myGraph.Series.Add(aSeries)
        Next
        Dim myFrmRegular As New TorveTro.frmRegular()
        myFrmRegular.DisplayDialog(myGraph)
    End Sub

    Private Sub cmdShowPareto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdShowPareto.Click
        'First we create a table that contains [Field],[Count]. 
        Dim ErrorField As String = CType(cboParetoField.SelectedItem, Field).Name
        Dim dsResults As New DataSet
        dsResults.Tables.Add("ParetoResults")
        dsResults.Tables("ParetoResults").Columns.Add(ErrorField).DataType = GetType(Double)
        dsResults.Tables("ParetoResults").Columns.Add("Count" & ErrorField).DataType = GetType(Integer)
        ' Sorting ascending puts equal values next to each other, which the counting loop below
        ' depends on.
        Dim RowList() As DataRow = myDataSet.Tables(myTable.DatabaseName).Select("", ErrorField & " ASC")
        ' Double.MinValue acts as a "no value yet" marker, so the first row always starts a new
        ' result row.
        Dim CurrentValue As Double = Double.MinValue
        Dim NewRow As DataRow = Nothing
        'Populates the table with the values and counts.
        For Each row As DataRow In RowList
            If CDbl(row(ErrorField)) <> CurrentValue Then
                NewRow = dsResults.Tables("ParetoResults").NewRow
                NewRow(ErrorField) = CDbl(row(ErrorField))
                NewRow("Count" & ErrorField) = 1
                dsResults.Tables("ParetoResults").Rows.Add(NewRow)
            Else
                NewRow("Count" & ErrorField) += 1
            End If
            CurrentValue = CDbl(row(ErrorField))
        Next
        'Now we sort the material by occurence(count).
        Dim dv As DataView = dsResults.Tables("ParetoResults").DefaultView
        ' Reorders by count, highest first, so (3,2) comes before the two values counted once; the
        ' sorted copy replaces the original table as Tables(0).
        dv.Sort = "Count" & ErrorField & " DESC"
        Dim dt As DataTable = dv.ToTable()
        dsResults.Tables.Remove("ParetoResults")
        dsResults.Tables.Add(dt)
        'Now we create the percentages side for the pareto chart.
        Dim dsPercentages As New DataSet
        dsPercentages.Tables.Add("TABLE")
        dsPercentages.Tables("TABLE").Columns.Add("XCOL")
        dsPercentages.Tables("TABLE").Columns.Add("YCOL").DataType = GetType(Integer)
        'We create the occurences table.
        Dim dsOccurences As New DataSet
        dsOccurences.Tables.Add("TABLE")
        dsOccurences.Tables("TABLE").Columns.Add("XCOL")
        dsOccurences.Tables("TABLE").Columns.Add("YCOL").DataType = GetType(Integer)
        dsOccurences.Tables("TABLE").Columns.Add("MESSAGE").DataType = GetType(String)

        'Populates the occurences and filled in the correct lookup list message if one exists.
        Dim LList As LookupList = myLookups.LookupListFor("TABLE::" & myTable.Name & "::FIELD::" & ErrorField)
        For Ix As Integer = 0 To dsResults.Tables(0).Rows.Count - 1
            Dim drOccurrence As DataRow = dsOccurences.Tables(0).NewRow
            drOccurrence("XCOL") = dsResults.Tables(0).Rows(Ix)(ErrorField)
            drOccurrence("YCOL") = dsResults.Tables(0).Rows(Ix)("Count" & ErrorField)
            If LList IsNot Nothing Then
                Dim sLookupMessage As String = myLookups.LookupValue("TABLE::" & myTable.Name & "::FIELD::" & ErrorField, CDec(drOccurrence("XCOL"))).BaseText
                drOccurrence("MESSAGE") = sLookupMessage
            End If
            dsOccurences.Tables(0).Rows.Add(drOccurrence)
        Next
        ' ValueTotal is the number of rows counted, for example 4 for the values 1, 2, 3, 3.
        Dim ValueTotal As Integer = CInt(dsResults.Tables(0).Compute("SUM(Count" & ErrorField & ")", String.Empty))
        Dim CurrentTotal As Decimal = 0
        'Populates the percentages series data.
        For Ix As Integer = 0 To dsResults.Tables(0).Rows.Count - 1
            Dim dr As DataRow = dsPercentages.Tables(0).NewRow
            dr("XCOL") = dsResults.Tables(0).Rows(Ix)(ErrorField)
            CurrentTotal = CurrentTotal + ((dsResults.Tables(0).Rows(Ix)("Count" & ErrorField) / ValueTotal) * 100)
            dr("YCOL") = CurrentTotal
            dsPercentages.Tables(0).Rows.Add(dr)
        Next
        Dim myGraph As New TorveTro.FlexGraph
        myGraph.XAxisLegend = txtParetoXAxis.Text
        myGraph.Title = txtParetoTitle.Text
        'Setup the populated data series.
        Dim gs As New TorveTro.GraphSeries
        gs.DataSource = dsOccurences
        gs.DrawLines = False
        gs.DrawBars = True
        gs.DrawPoints = False
        ' Leaves 20% headroom above the tallest bar: a maximum count of 50 gives a top of 60 and,
        ' below, a label step of 6, which makes ten steps.
        gs.YMaxValue = dsOccurences.Tables(0).Compute("Max(YCOL)", String.Empty) * 1.2
        gs.YAxisLegend = txtParetoYAxisOccurence.Text
        gs.YMinValue = 0
        gs.YAxisAlignment = HorizontalAlignment.Left
        gs.YLabelStep = Math.Abs(((gs.YMaxValue - gs.YMinValue) / 10))
        gs.CorrectYRange()
        gs.PlotYAxis = True
        'Setup the percentages data series.
        Dim gsPercent As New TorveTro.GraphSeries
        gsPercent.DataSource = dsPercentages
        gsPercent.YAxisLegend = txtParetoYAxisPercentage.Text
        gsPercent.DrawLines = True
        gsPercent.DrawPoints = True
        gsPercent.DrawBars = False
        gsPercent.YMinValue = 0
        gsPercent.YMaxValue = 100
        gsPercent.YAxisAlignment = HorizontalAlignment.Right
        gsPercent.YLabelStep = 10
        gsPercent.PlotYAxis = True
        'Add the series to the graph.
        myGraph.Series.Add(gs)
        myGraph.Series.Add(gsPercent)
        'Make sure the graph knows that it is pareto.
        myGraph.XAxisType = TorveTro.XAxisType.Pareto
        'Show the pareto chart.
        Dim paretoChart As New TorveTro.frmPareto
        paretoChart.DisplayDialog(myGraph)
    End Sub
    Private Sub cmdShowXBarR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdShowXBarR.Click
        Dim bIgnore As DialogResult
        ' The time-unit label is visible only while the group field is a Date (see
        ' cboGroupField_SelectedIndexChanged), so its visibility decides date bucketing versus
        ' grouping by distinct values.
        Dim bGroupByDate As Boolean = lblGroupTime.Visible
        Dim sGroupBy As String = ""
        ' With no time unit selected, sGroupBy stays empty; GetUniqueDates then returns Nothing
        ' and the handler exits below.
        Try
            sGroupBy = cboGroupTime.SelectedItem.ToString
        Catch ex As Exception
        End Try
        Dim sOneStepField As String = CType(cboGroupField.SelectedItem, Field).Name
        Dim sValueField As String = CType(cboValueField.SelectedItem, Field).Name
        Dim iGroupSize As Integer = udGroupSize.Value
        Dim sXAxisLabel As String = txtXAxisLabel.Text
        Dim sYAxisLabel As String = txtYAxisLabel.Text

        ' Chooses which rows fill a subgroup when a group has more rows than the subgroup size.
        Dim sOrderBetweenGroups As String = cboSelection.SelectedItem.ToString  'First, Last or Random
        Dim groupList() As Object = Nothing
        Dim groups As New TorveTro.XBarRBar

        'Go thru our data set and analyze each returned row.
        'Get an array of subitems.
        Dim bSubGroupWithLessThanSize = False

        'Collect an array of date ranges or list of items.
        If bGroupByDate Then
            groupList = GetUniqueDates(sOneStepField, sGroupBy)
        Else
            groupList = GetUniqueValues(sOneStepField)
        End If
        ' No rows, or no time unit for a date field: there is nothing to chart.
        If groupList Is Nothing Then Exit Sub
        For counter As Integer = 0 To groupList.Length - 1
            Dim sg As TorveTro.SubGroup
            Dim subitem() As DataRow
            If bGroupByDate Then
                Dim dtitle As String = ""
                Dim subItemSelect As String
                ' Bucket titles are month/day, with the hour added for HOUR and hour:minute for
                ' MINUTE; the minute is zero-padded, so 9:05 shows as "9:05" and not "9:5".
                Select Case sGroupBy.ToUpper
                    Case "DAY"
                        dtitle = CDate(groupList(counter).Start).Month & "/" & CDate(groupList(counter).Start).Day
                    Case "HOUR"
                        dtitle = CDate(groupList(counter).Start).Month & "/" & CDate(groupList(counter).Start).Day & " " & CDate(groupList(counter).Start).Hour & ":00"
                    Case "MINUTE"
                        dtitle = CDate(groupList(counter).Start).Month & "/" & CDate(groupList(counter).Start).Day & " " & CDate(groupList(counter).Start).Hour & ":" & MakeTwo(CDate(groupList(counter).Start).Minute)
                End Select
                sg = New TorveTro.SubGroup(dtitle)
                ' Builds a half-open range filter such as Field >= 'start' AND Field < 'stop', so
                ' a row exactly on a bucket boundary falls only in the later bucket.
                subItemSelect = sOneStepField & " >= '" & groupList(counter).Start & "' AND " & sOneStepField & " < '" & groupList(counter).Stop & "'"
                subitem = myDataSet.Tables(0).Select(subItemSelect, sOneStepField & " ASC")
            Else
                'We are grouping by a single one step field.
                sg = New TorveTro.SubGroup(CStr(groupList(CInt(counter.ToString))))
                Dim SubItemSelect As String
                ' String values are quoted with embedded apostrophes doubled, as the DataTable
                ' filter syntax requires; other values are inserted unquoted.
                If TypeOf groupList(counter) Is String Then
                    SubItemSelect = sOneStepField & " = '" & groupList(counter).ToString.Replace("'", "''") & "'"
                Else
                    SubItemSelect = sOneStepField & " = " & groupList(counter).ToString
                End If
                subitem = myDataSet.Tables(0).Select(SubItemSelect)
            End If
            ' Groups no larger than the subgroup size are taken whole, and any group that is
            ' strictly smaller is flagged for the question asked after the loop.
            If subitem.Length <= iGroupSize Then        'Put this check here.
                For subitemIx As Integer = 0 To subitem.Length - 1
                    sg.Members.Add(New TorveTro.SubGroupMember(CDec(subitem(subitemIx)(sValueField))))
                Next
                If subitem.Length < iGroupSize Then bSubGroupWithLessThanSize = True
            Else
                Select Case sOrderBetweenGroups.ToUpper
                    Case "FIRST"
                        ' For date buckets the rows are sorted ascending by the date field, so
                        ' FIRST takes the earliest iGroupSize rows.
                        For adder As Integer = 0 To iGroupSize - 1
                            sg.Members.Add(New TorveTro.SubGroupMember(CDec(subitem(adder)(sValueField))))
                        Next
                    Case "LAST"
                        ' Walks backward from the end, so with 8 rows and size 5 the members come
                        ' from indexes 7, 6, 5, 4, 3, newest first.
                        For adder As Integer = subitem.Length - 1 To subitem.Length - iGroupSize Step -1
                            sg.Members.Add(New TorveTro.SubGroupMember(CDec(subitem(adder)(sValueField))))
                        Next
                    Case "RANDOM"
                        ' The rows are copied into a scratch table so that picked rows can be
                        ' removed, giving iGroupSize draws without repeats; the loop is reached
                        ' only when there are more rows than iGroupSize.
                        Dim subitemcollection As New DataSet
                        subitemcollection.Tables.Add(subitem(0).Table.Clone)
                        For Ix As Integer = 0 To subitem.Length - 1
                            subitemcollection.Tables(0).ImportRow(subitem(Ix))
                        Next
                        For sgadder = 1 To iGroupSize
                            ' RandomNumber includes its upper bound, so passing Count - 1 yields a
                            ' valid row index from 0 to Count - 1.
                            Dim rndNumber As Integer = RandomNumber(subitemcollection.Tables(0).Rows.Count - 1)
                            sg.Members.Add(New TorveTro.SubGroupMember(CDec(subitemcollection.Tables(0).Rows(rndNumber)(sValueField))))
                            subitemcollection.Tables(0).Rows.RemoveAt(rndNumber)
                        Next
                End Select
            End If
            groups.SubGroups.Add(sg)
        Next
        If bSubGroupWithLessThanSize Then
            ' Asked at most once for the whole chart; if the question is never asked, bIgnore
            ' keeps its default value and short subgroups are kept.
            bIgnore = New BeltadorMessaging.MessageDisplay("Ignore sub groups?", "Would you like to ignore Sub Groups with less than " & iGroupSize & " members?", BeltadorMessaging.Theme.Themes.Question, _
             BeltadorMessaging.ButtonType.YesNo).DialogResult

        End If
        ' Iterates from the end so that RemoveAt does not shift the subgroups not yet checked.
        ' Empty subgroups are always dropped, and short ones are dropped only when the answer was
        ' Yes.
        For Ix As Integer = groups.GroupCount - 1 To 0 Step -1
            If groups.SubGroups(Ix).Size = 0 Or (groups.SubGroups(Ix).Size < iGroupSize And bIgnore = Windows.Forms.DialogResult.Yes) Then groups.SubGroups.RemoveAt(Ix)
        Next
        Dim myFrmXbarR As New TorveTro.frmXbarR
        myFrmXbarR.DisplayDialog(groups, txtXAxisLabel.Text, txtYAxisLabel.Text)
    End Sub
    Private Sub cboGroupField_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboGroupField.SelectedIndexChanged
        'If the data type is the date then role the time up.
        If cboGroupField.SelectedIndex > -1 Then
            If CType(cboGroupField.SelectedItem, Field).DataType Is GetType(Date) Then
                lblGroupTime.Visible = True
                cboGroupTime.Visible = True
            Else
                lblGroupTime.Visible = False
                cboGroupTime.Visible = False
            End If
        End If
    End Sub


    'Returns all of the values within a one step field.
    Private Function GetUniqueValues(ByVal sField As String) As Object()
        Dim uniques() As Object = Nothing
        'Loop thru the rows.
        For rowCounter As Integer = 0 To myDataSet.Tables(0).Rows.Count - 1
            Dim itm As Object = myDataSet.Tables(0).Rows(rowCounter)(sField)
            If uniques Is Nothing Then
                ReDim uniques(0)
                uniques(0) = itm
            Else
                Dim itmalreadyFound As Boolean = False      'Set it to false.
                For counter As Integer = 0 To uniques.Length - 1
                    ' The Object-to-Object = comparison is late-bound and compares the values, not
                    ' the references.
                    If uniques(counter) = itm Then
                        itmalreadyFound = True
                        Exit For
                    End If
                Next
                If Not itmalreadyFound Then
                    'It is not already in the list.
                    ReDim Preserve uniques(uniques.Length)
                    uniques(uniques.Length - 1) = itm
                End If
            End If
        Next
        Return uniques
    End Function
    'Try to make it broad enough but not to broad.
    'Work on the idea of a day difference.
    'Return the date group list.
    Private Function GetUniqueDates(ByVal sDateField As String, ByVal sDateSeparation As String) As DateRange()
        Dim dtStart As Date
        Dim dsTimeDifference As TimeSpan
        ' The extremes start at opposite ends, so each row can only widen the span.
        Dim dtEarliestDate As Date = Now
        Dim dtLatestDate As New Date(1900, 1, 1)
        Dim DateGroupList() As DateRange = Nothing
        'Find the first and last date.
        For rowCounter As Integer = 0 To myDataSet.Tables(0).Rows.Count - 1
            Dim dtCurrentDate As Date = myDataSet.Tables(0).Rows(rowCounter)(sDateField)
            ' dtEarliestDate starts at Now, so it only moves if some row is earlier than Now.
            If dtCurrentDate < dtEarliestDate Then dtEarliestDate = dtCurrentDate
            If dtCurrentDate > dtLatestDate Then dtLatestDate = dtCurrentDate
        Next
        Select Case sDateSeparation.ToUpper
            Case "DAY"
                ' The first bucket starts at the earliest date truncated to the chosen unit, so
                ' buckets line up on whole days, hours or minutes.
                dtStart = New Date(dtEarliestDate.Year, dtEarliestDate.Month, dtEarliestDate.Day)
                ' TicksPerDay is 10,000,000 ticks per second times 86,400 seconds.
                dsTimeDifference = TimeSpan.FromTicks(TimeSpan.TicksPerDay)     'One day in Ticks.
            Case "HOUR"
                dtStart = New Date(dtEarliestDate.Year, dtEarliestDate.Month, dtEarliestDate.Day, dtEarliestDate.Hour, 0, 0)
                dsTimeDifference = TimeSpan.FromTicks(TimeSpan.TicksPerHour)     'One hour in Ticks.
            Case "MINUTE"
                dtStart = New Date(dtEarliestDate.Year, dtEarliestDate.Month, dtEarliestDate.Day, dtEarliestDate.Hour, dtEarliestDate.Minute, 0)
                dsTimeDifference = TimeSpan.FromTicks(TimeSpan.TicksPerMinute)     'One minute in Ticks.
            Case Else
                Return Nothing
        End Select

        ' Trace for HOUR with rows from 10:15 to 12:40: the buckets are [10:00, 11:00), [11:00,
        ' 12:00) and [12:00, 13:00); the loop ends when Stop reaches 14:00, which is past 12:40
        ' plus one hour. With no rows, latest stays at 1900, so no bucket is added and the result
        ' is Nothing.
        Dim dtStop As Date = dtStart.Add(dsTimeDifference)
        Do Until dtStop > dtLatestDate.Add(dsTimeDifference)
            Dim NewDateRange As New DateRange(dtStart, dtStop)
            If DateGroupList Is Nothing Then
                ReDim DateGroupList(0)
                DateGroupList(0) = NewDateRange
            Else
                ReDim Preserve DateGroupList(DateGroupList.Length)
                DateGroupList(DateGroupList.Length - 1) = NewDateRange
            End If
            dtStart = dtStop
            dtStop = dtStop.Add(dsTimeDifference)
        Loop
        Return DateGroupList
    End Function
    ''' <summary>
    ''' Returns an integer between MinNumber and MaxNumber, both included, because Random.Next
    ''' excludes its upper bound and MaxNumber + 1 is passed to it. Reversed bounds are swapped
    ''' first.
    ''' </summary>
    Private Function RandomNumber(ByVal MaxNumber As Integer, Optional ByVal MinNumber As Integer = 0) As Integer
        Dim iReturn As Integer
        Dim oRnd As Random = myRandom
        If MinNumber > MaxNumber Then
            Dim t As Integer = MinNumber
            MinNumber = MaxNumber
            MaxNumber = t
        End If
        iReturn = oRnd.Next(MinNumber, MaxNumber + 1)
        Return iReturn
    End Function
    ''' <summary>
    ''' Pads a one-character string with a leading zero: 5 becomes "05", while 12 and the empty
    ''' string are returned unchanged.
    ''' </summary>
    Public Function MakeTwo(ByVal sIn As String) As String
        If sIn.Length = 1 Then
            Return "0" & sIn
        Else
            Return sIn
        End If
    End Function
    Private Sub cmdShowHistogram_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdShowHistogram.Click
        ' The histogram reads the chosen column from the table named by myTable.DatabaseName. Its
        ' bins use the typed interval size, and CDec raises an exception if that text is not a
        ' number.
        Dim hist As New TorveTro.Histogram()
        hist.DecimalPlaces = CInt(udHistogramDecimalPlaces.Value)
        hist.TableName = myTable.DatabaseName
        hist.ValueColumn = CType(cboHistogramValueField.SelectedItem, Field).Name
        hist.DataSource = myDataSet
        hist.IntervalSize = CDec(txtHistogramIntervalSize.Text)
        Dim myGraph As TorveTro.FlexGraph = hist.CreateGraph
        Dim myFrmRegular As New TorveTro.frmRegular()
        myFrmRegular.DisplayDialog(myGraph)
    End Sub
    ''' <summary>
    ''' Shows help text for the group field picker.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        MsgBox("The field that will be used to create groups, usually a date field.")
    End Sub
End Class
