' Holds SPC statistics for one recipe and one output field, and raises change notifications so
' that bound views refresh. Setting the recipe or the recipe-to-output relation calls
' GetDataByRange. It resets the figures, selects matching passed output rows for the model and
' date window, and hands a copy of them to SetData. SetData computes the average, sample variance,
' standard deviation, Cp and Cpk, then builds an X-bar/R chart of five-member date subgroups.
' Changing DateGroup reruns SetData on the stored copy without a new query. Results are kept as
' Single fields and exposed as formatted strings.
Imports System.ComponentModel
Imports TorveTro
Imports DorsaTia

Namespace BeltadorSPC
Public Class SPCEvaluationDataPoints
    Implements INotifyPropertyChanged
#Region "Load Local Data"

#Region "NotifyPropertyChanged"
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Overridable Sub OnPropertyChanged(propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

    ''' <summary>
    ''' Returns False and raises no event when the value is unchanged. Otherwise it stores the value
    ''' and notifies under the caller's property name, or under the name passed in explicitly, as
    ''' ResetValues does for fields it sets directly.
    ''' </summary>
    Protected Function SetField(Of T)(ByRef field As T, value As T, <Runtime.CompilerServices.CallerMemberName> Optional propertyName As String = Nothing) As Boolean
        If EqualityComparer(Of T).Default.Equals(field, value) Then Return False
        field = value
        OnPropertyChanged(propertyName)
        Return True
    End Function
#End Region

#End Region
#Region "Class Autos"
    Private thisProcessData As SPCProcessEvaluation_StationProcess
    Private bPassedUnitsOnly As Boolean
    Private sOutputField_Display As String
    Private sMaxRecipeField_Display As String
    Private sMinRecipeField_Display As String
    ''' <summary>
    ''' Backing fields for the string statistics properties. They are written through SetField so
    ''' each change raises PropertyChanged under the matching property name.
    ''' </summary>
    Private sngUSL, sngLSL, sngUCL, sngLCL, sngAverage, sngVariance, sngStandardDeviation, sngCp, sngCpk As Single
    Private drRecipe As DataRow
    Private thisStation As DataservSystem
    Private rofRelation As RecipeToOutputField = Nothing
    ''' <summary>
    ''' Holds a copy of the last table that GetDataByRange loaded, so DateGroup can regroup without
    ''' querying again. It is cleared before each reload.
    ''' </summary>
    Private dtLastOutputData

#End Region
#Region "Class Properties"
#Region "Temporal"
    Public ReadOnly Property LastOutputData As DataTable
        Get
            LastOutputData = dtLastOutputData
        End Get

    End Property

    Private iRecords As Integer = 0
    ''' <summary>
    ''' The getter groups thousands and keeps at least one digit, so 1234567 shows as "1,234,567"
    ''' and 0 shows as "0". The setter expects a parsable integer string.
    ''' </summary>
    Public Property Records As String
        Get
            Records = iRecords.ToString("###,###,##0")
        End Get
        Set(value As String)
            SetField(iRecords, Integer.Parse(value))
        End Set
    End Property

    Private sModelNumber As String
    Public Property ModelNumber As String
        Get
            ModelNumber = sModelNumber
        End Get
        Set(value As String)
            SetField(sModelNumber, value)

        End Set
    End Property
    ''' <summary>
    ''' Chooses the chart bin width: "DAY", "HOUR" or "MINUTE", compared without regard to case.
    ''' </summary>
    Private sDateGroup As String = "DAY"
    Public Property DateGroup As String
        Get
            DateGroup = sDateGroup
        End Get
        Set(value As String)
            SetField(sDateGroup, value)
            ' Regrouping reuses the stored copy, so all statistics and the chart are recomputed
            ' for the new bin width without a new query.
            If dtLastOutputData IsNot Nothing Then
                SetData(dtLastOutputData)
            End If
        End Set
    End Property
    Private bLoadingData As Boolean = False
    Private tfTimeFrame As SPCTimeFrame.SPCTimeFrameTypes
    Public Property TimeFrame As SPCTimeFrame.SPCTimeFrameTypes
        Get
            TimeFrame = tfTimeFrame
        End Get
        Set(value As SPCTimeFrame.SPCTimeFrameTypes)
            SetField(tfTimeFrame, value)
        End Set
    End Property

    ''' <summary>
    ''' The default query window runs from 365 days before this instance was created to one hour
    ''' after it.
    ''' </summary>
    Private dtStartDate As Date = Now.Subtract(New TimeSpan(365, 0, 0, 0))
    Private dtStopDate As Date = Now.Add((New TimeSpan(1, 0, 0)))

#End Region
    Public WriteOnly Property RecipeOutputRowInformation As RecipeToOutputField
        Set(value As RecipeToOutputField)
            ' The relation is set before reloading because GetDataByRange does nothing while
            ' either the relation or the recipe is missing.
            SetRecipeOutputRowInformation(value)
            GetDataByRange()
        End Set
    End Property

    Private myXbarR As XBarRBar

    Public WriteOnly Property Recipe As DataRow
        Set(value As DataRow)
            drRecipe = value
            ' The model number is read from the recipe row, and GetRelevantResults uses it as a
            ' filter, so it must be set before the reload.
            ModelNumber = drRecipe(thisProcessData.RecipeModelField)
            GetDataByRange()
        End Set
    End Property

    Public ReadOnly Property XbarR As TorveTro.XBarRBar
        Get
            XbarR = myXbarR
        End Get
    End Property
    Public ReadOnly Property ProcessData As SPCProcessEvaluation_StationProcess
        Get
            ProcessData = thisProcessData
        End Get
    End Property

#End Region

    ''' <summary>
    ''' A bin of output rows, treated as half-open: rows match when Start &lt;= date &lt; Stop.
    ''' </summary>
    Private Class DateRange
        Public Sub New(dStart As Date, dStop As Date)
            dtStart = dStart
            dtStop = dStop
        End Sub

        Private dtStart As Date
        Public Property [Stop]() As Date
            Get
                [Stop] = dtStop
            End Get
            Set(ByVal Value As Date)
                dtStop = Value
            End Set
        End Property
        Public Property Start() As Date
            Get
                Start = dtStart
            End Get
            Set(ByVal Value As Date)
                dtStart = Value
            End Set
        End Property

        Private dtStop As Date
    End Class


    Public Sub New(stStation As DataservSystem, P As DorsaTia.Process, ROF As RecipeToOutputField, drRecipe As DataRow, processData As SPCProcessEvaluation_StationProcess)
        thisProcessData = processData
        If ROF IsNot Nothing Then
            SetRecipeOutputRowInformation(ROF)
        End If
        If drRecipe IsNot Nothing Then
            Me.drRecipe = drRecipe
            ModelNumber = drRecipe(thisProcessData.RecipeModelField)
        End If
        thisStation = stStation

        ' The field is assigned directly and the event is raised by hand, because SetField would
        ' raise nothing if the value already equalled the default.
        tfTimeFrame = SPCTimeFrame.SPCTimeFrameTypes.ThisMonth
        OnPropertyChanged("TimeFrame")

    End Sub

    ''' <summary>
    ''' Resolves the display descriptions of the limit and output fields through the process data.
    ''' With no minimum field, as in a one-sided relation, the minimum display is left empty.
    ''' </summary>
    Private Sub SetRecipeOutputRowInformation(ROF As RecipeToOutputField)
        rofRelation = ROF
        MaxRecipeField_Display = thisProcessData.GetFieldDescriptionByTableAndField(thisProcessData.RecipeTable, rofRelation.MaxRecipeField)
        If rofRelation.MinRecipeField <> "" Then
            MinRecipeField_Display = thisProcessData.GetFieldDescriptionByTableAndField(thisProcessData.RecipeTable, rofRelation.MinRecipeField)
        Else
            MinRecipeField_Display = ""
        End If

        OutputField_Display = thisProcessData.GetFieldDescriptionByTableAndField(rofRelation.OutputTable, rofRelation.OutputField)
    End Sub


    ''' <summary>
    ''' Every computation here assumes at least two counted rows. The average divides by the count
    ''' and the variance divides by count minus one.
    ''' </summary>
    Private Sub SetData(dtOutput As DataTable)
        'now get the recipe information.
        USL = CSng(drRecipe(MaxRecipeField))
        If RelationType = "RANGE" Then
            ' The lower limit is read only for "RANGE" relations; otherwise LSL keeps the 0 left
            ' by ResetValues.
            LSL = CSng(drRecipe(MinRecipeField))
        End If
        Dim sngOutputtotal As Single = 0
        Dim iActualCount As Integer = 0
        For Each dr As DataRow In dtOutput.Rows
            ' Every row is counted while bPassedUnitsOnly is False; otherwise only rows whose
            ' output code is 1 are counted.
            If dr(thisProcessData.OutputCodeField) = 1 OrElse bPassedUnitsOnly = False Then
                sngOutputtotal += dr(rofRelation.OutputField)
                iActualCount += 1
            End If
        Next
        Average = sngOutputtotal / iActualCount

        Records = iActualCount
        Dim sngSquaredDeviations As Single()
        ' The second loop applies the same filter as the first, so it fills exactly iActualCount
        ' slots in the same order.
        ReDim sngSquaredDeviations(0 To iActualCount - 1)
        Dim iCounter = 0
        For Each dr As DataRow In dtOutput.Rows
            If dr(thisProcessData.OutputCodeField) = 1 OrElse bPassedUnitsOnly = False Then
                sngSquaredDeviations(iCounter) = (dr(rofRelation.OutputField) - sngAverage) * (dr(rofRelation.OutputField) - sngAverage)
                iCounter += 1
            End If
        Next

        ' Sample variance, dividing by n - 1. For values 2, 4, 6 the average is 4, the squared
        ' deviations sum to 8, so the variance is 4 and the deviation is 2.
        Variance = sngSquaredDeviations.Sum() / (iActualCount - 1)


        StandardDeviation = CSng(Math.Sqrt(sngVariance))

        If RelationType = "RANGE" Then
            ' Two-sided Cp compares the spec width with six deviations: USL 10, LSL 4 and
            ' deviation 1 give 6 / 6 = 1.
            Cp = (sngUSL - sngLSL) / (sngStandardDeviation * 6)
        Else
            ' One-sided Cp uses only the upper limit: USL 10, average 8 and deviation 1 give 2 / 3
            ' ≈ 0.667. Cpk then equals this value.
            Cp = (sngUSL - sngAverage) / (sngStandardDeviation * 3)

        End If

        If RelationType = "RANGE" Then
            Dim high As Single = (sngUSL - sngAverage) / (sngStandardDeviation * 3)
            Dim low As Single = (sngAverage - sngLSL) / (sngStandardDeviation * 3)
            ' Cpk takes the nearer limit. With average 8, high = (10 - 8) / 3 ≈ 0.667 and low = (8
            ' - 4) / 3 ≈ 1.333, so Cpk ≈ 0.667.
            Cpk = If(high < low, high, low)
        Else
            Cpk = sngCp
        End If
        SetupXbarRChart(dtOutput)

    End Sub

    ''' <summary>
    ''' Swaps reversed bounds. Random.Next excludes the upper bound, so passing a row count as
    ''' MaxNumber yields a valid row index.
    ''' </summary>
    Private Function RandomNumber(ByVal MaxNumber As Integer, Optional ByVal MinNumber As Integer = 0) As Integer
        Dim rndGenerator As Random = New Random(Now.Millisecond)
        If MinNumber > MaxNumber Then
            Dim imin As Integer = MinNumber
            MinNumber = MaxNumber
            MaxNumber = imin
        End If
        Return rndGenerator.Next(MinNumber, MaxNumber)
    End Function


    ''' <summary>
    ''' Pads a one-character string with a leading zero, so "5" becomes "05" for minute labels.
    ''' </summary>
    Public Function MakeTwo(sIn As String) As String
        If sIn.Length = 1 Then
            Return "0" & sIn
        Else
            Return sIn
        End If

    End Function
    ''' <summary>
    ''' Builds consecutive bins of the chosen width that cover the minimum to maximum dates in the
    ''' data.
    ''' </summary>
    Private Function GetUniqueDates(dtOutput As DataTable, sDateField As String, sDateSeparation As String) As DateRange()
        'returns a collection of date groups based after inspecting the datetime field within the output data given

        Dim dtMinimum As Date = Now
        Dim dtMaximum As New Date(1900, 1, 1)
        Dim dRangeStart As Date
        Dim tBin As TimeSpan
        Dim dtResult As DateRange() = Nothing
        For I = 0 To dtOutput.Rows.Count - 1
            Dim dtCurrent As Date = dtOutput.Rows(I)(sDateField)
            If dtCurrent < dtMinimum Then
                dtMinimum = dtCurrent
            End If
            If dtCurrent > dtMaximum Then
                dtMaximum = dtCurrent
            End If
        Next
        Select Case sDateSeparation.ToUpper
            Case "DAY"
                ' The first bin starts at the minimum date truncated to the bin unit, for example
                ' 14:20 becomes midnight for "DAY".
                dRangeStart = New Date(dtMinimum.Year, dtMinimum.Month, dtMinimum.Day)
                tBin = TimeSpan.FromTicks(TimeSpan.TicksPerDay)
            Case "HOUR"
                dRangeStart = New Date(dtMinimum.Year, dtMinimum.Month, dtMinimum.Day, dtMinimum.Hour, 0, 0)
                tBin = TimeSpan.FromTicks(TimeSpan.TicksPerHour)
            Case "MINUTE"
                dRangeStart = New Date(dtMinimum.Year, dtMinimum.Month, dtMinimum.Day, dtMinimum.Hour, dtMinimum.Minute, 0)
                tBin = TimeSpan.FromTicks(TimeSpan.TicksPerMinute)

        End Select
        Dim dRangeStop = dRangeStart.Add(tBin)
        ' The loop runs while a bin's end is at most one bin past the maximum. For DAY data from
        ' 3/5 14:20 to 3/7 09:00, bins start at 3/5, 3/6 and 3/7, and the loop stops when the end
        ' reaches 3/9.
        Do While dRangeStop <= dtMaximum.Add(tBin)
            Dim binRange As New DateRange(dRangeStart, dRangeStop)
            If dtResult Is Nothing Then
                ReDim dtResult(0 To 0)
                dtResult(0) = binRange
            Else
                ' The array grows by one slot per bin, and the new bin goes in the last slot.
                ReDim Preserve dtResult(0 To dtResult.Length)
                dtResult(dtResult.Length - 1) = binRange
            End If
            dRangeStart = dRangeStop
            dRangeStop = dRangeStop.Add(tBin)


        Loop

        Return dtResult

    End Function
#Region "Date Range"
    ''' <summary>
    ''' True only while GetDataByRange is loading and computing.
    ''' </summary>
    Public ReadOnly Property LoadingData As Boolean
        Get
            LoadingData = bLoadingData
        End Get
    End Property


    Public Property StopDate As Date
        Get
            StopDate = dtStopDate
        End Get
        Set(value As Date)
            SetField(dtStopDate, value)
        End Set
    End Property
    Public Property StartDate As Date
        Get
            StartDate = dtStartDate
        End Get
        Set(value As Date)
            SetField(dtStartDate, value)
        End Set
    End Property

#End Region
    Public ReadOnly Property RelationType As String
        Get
            ' Expects a relation to be set. "RANGE" selects two-sided limits in SetData.
            RelationType = rofRelation.Type
        End Get
    End Property
#Region "Output stats"
    Public Property Cp As String
        Get
            ' Cp shows up to four decimals without thousands grouping, unlike the other
            ' statistics.
            Cp = sngCp.ToString("0.####")
        End Get
        Set(value As String)
            SetField(sngCp, Single.Parse(value))
        End Set
    End Property
    Public Property StandardDeviation As String
        Get
            StandardDeviation = sngStandardDeviation.ToString("###,##0.####")
        End Get
        Set(value As String)
            SetField(sngStandardDeviation, Single.Parse(value))
        End Set
    End Property
    Public Property Variance As String
        Get
            Variance = sngVariance.ToString("###,##0.####")
        End Get
        Set(value As String)
            SetField(sngVariance, Single.Parse(value))
        End Set
    End Property
    Public Property Average As String
        Get
            Average = sngAverage.ToString("###,##0.####")
        End Get
        Set(value As String)
            SetField(sngAverage, Single.Parse(value))
        End Set
    End Property
    Public Property UCL As String
        Get
            UCL = sngUCL.ToString("###,##0.####")
        End Get
        Set(value As String)
            SetField(sngUCL, Single.Parse(value))
        End Set
    End Property
    Public Property LCL As String
        Get
            LCL = sngLCL.ToString("###,##0.####")
        End Get
        Set(value As String)
            SetField(sngLCL, Single.Parse(value))
        End Set
    End Property
    Public Property USL As String
        Get
            USL = sngUSL.ToString("###,##0.####")
        End Get
        Set(value As String)
            SetField(sngUSL, Single.Parse(value))
        End Set
    End Property
    Public Property LSL As String
        Get
            LSL = sngLSL.ToString("###,##0.####")
        End Get
        Set(value As String)
            SetField(sngLSL, Single.Parse(value))
        End Set
    End Property
    Public Property Cpk As String
        Get
            Cpk = sngCpk.ToString("###,##0.####")
        End Get
        Set(value As String)
            SetField(sngCpk, Single.Parse(value))
        End Set
    End Property

#End Region
#Region "Relationship Information"

    Public ReadOnly Property MinRecipeField As String
        Get
            MinRecipeField = rofRelation.MinRecipeField
        End Get
    End Property

    Public ReadOnly Property MaxRecipeField As String
        Get
            MaxRecipeField = rofRelation.MaxRecipeField
        End Get
    End Property
    Public Property OutputField_Display As String
        Get
            OutputField_Display = sOutputField_Display
        End Get
        Set(value As String)
            SetField(sOutputField_Display, value)
        End Set
    End Property
    Public Property MinRecipeField_Display As String
        Get
            MinRecipeField_Display = sMinRecipeField_Display
        End Get
        Set(value As String)
            SetField(sMinRecipeField_Display, value)
        End Set
    End Property
    Public Property MaxRecipeField_Display As String
        Get
            MaxRecipeField_Display = sMaxRecipeField_Display
        End Get
        Set(value As String)
            SetField(sMaxRecipeField_Display, value)
        End Set
    End Property
#End Region
#Region "Reload Data"
    Public Sub GetDataByRange()
        ' Loading needs both a recipe row and a relation. Until both are set, calls leave every
        ' value unchanged.
        If drRecipe IsNot Nothing AndAlso rofRelation IsNot Nothing Then
            ' Every statistic is zeroed and announced first, so a load that finds no rows shows
            ' zeros rather than the previous results.
            ResetValues()
            bLoadingData = True
            dtLastOutputData = Nothing
            Dim dtOutput As DataTable = GetRelevantResults(thisStation)
            If dtOutput IsNot Nothing AndAlso dtOutput.Rows.Count > 0 Then
                Try
                    ' The stored copy keeps the loaded rows for a later DateGroup change.
                    dtLastOutputData = dtOutput.Copy()
                    SetData(dtOutput)
                Catch ex As Exception
                    ' SetData may fail partway, so statistics set before the failure stay visible
                    ' beside the message box.
                    MsgBox("Error setting data in SPC Evaluation Data Points:" & vbNewLine & ex.Message & vbNewLine & ex.StackTrace)
                End Try
            End If
            bLoadingData = False
        End If

    End Sub
#End Region

    ''' <summary>
    ''' The fields are set directly with explicit names so that each bound property is notified even
    ''' though no property setter runs.
    ''' </summary>
    Private Sub ResetValues()
        SetField(sngAverage, 0, "Average")
        SetField(sngCp, 0, "Cp")
        SetField(sngCpk, 0, "Cpk")
        SetField(sngLCL, 0, "LCL")
        SetField(sngLSL, 0, "LSL")
        SetField(sngStandardDeviation, 0, "StandardDeviation")
        SetField(sngUCL, 0, "UCL")
        SetField(sngUSL, 0, "USL")
        SetField(sngVariance, 0, "Variance")
        SetField(iRecords, 0, "Records")

    End Sub
    Private Function GetRelevantResults(station As DataservSystem) As DataTable
        Dim dtReturn As DataTable = Nothing
#Region "Get Overall Data Statistics"
        ' The model and code column names come from the station's output table definition, while
        ' the rows come from the process data's first output table.
        Dim table As AlveZa.FenbeTro.Table = station.Tables(rofRelation.OutputTable)
        Dim sModelField As String = table.ModelField
        Dim sCodeField As String = table.CodeField
        ' Selects rows with code 1 for the current model between the start and stop dates
        ' inclusive. Single quotes in the model number are doubled so it stays a valid filter
        ' literal.
        Dim drOverallResults As DataRow() = thisProcessData.OutputDataSet.Tables(0).Select(sCodeField & "=1" & " AND " & sModelField & "='" & Replace(sModelNumber, "'", "''") & "' AND " & thisProcessData.OutputDateField & " >= '" & dtStartDate.ToString & " ' AND " & thisProcessData.OutputDateField & " <= '" & dtStopDate.ToString & "'")
        If drOverallResults.Length > 0 Then
            ' Clone copies only the schema, and ImportRow adds the selected rows. When nothing
            ' matches, Nothing is returned and the caller skips SetData.
            dtReturn = thisProcessData.OutputDataSet.Tables(0).Clone
            For Each dr As DataRow In drOverallResults
                dtReturn.ImportRow(dr)
            Next
        End If
#End Region


        Return dtReturn

    End Function

    Private Async Sub SetupXbarRChart(dtOutput As DataTable)
        Dim chart As New XBarRBar
        myXbarR = chart
        ' The limits of an earlier grouping are cleared, as a regroup does not go through
        ' ResetValues.
        SetField(sngUCL, 0, "UCL")
        SetField(sngLCL, 0, "LCL")
        ' Each subgroup needs exactly five members. Bins with fewer are later dropped, and larger
        ' bins are sampled down to five.
        Dim iSubGroupMemberSize As Integer = 5
        Dim dateList() As Object = Nothing
        ' Binning runs on a worker task. The dates come back as Object, so Start and Stop below
        ' are resolved late.
        dateList = Await Task.Run(Function() GetUniqueDates(dtOutput, thisProcessData.OutputDateField, sDateGroup))
        For iDate = 0 To dateList.Length - 1
            Dim sGroupName As String = ""
            Select Case sDateGroup.ToUpper
                Case "DAY"
                    sGroupName = CDate(dateList(iDate).Start).Month & "/" & CDate(dateList(iDate).Start).Day
                Case "HOUR"
                    sGroupName = CDate(dateList(iDate).Start).Month & "/" & CDate(dateList(iDate).Start).Day & " " & CDate(dateList(iDate).Start).Hour & ":00"
                Case "MINUTE"
                    sGroupName = CDate(dateList(iDate).Start).Month & "/" & CDate(dateList(iDate).Start).Day & " " & CDate(dateList(iDate).Start).Hour & ":" & MakeTwo(CStr(CDate(dateList(iDate).Start).Minute))
            End Select
            Dim sg As New TorveTro.SubGroup(sGroupName)
            ' The filter matches Start <= date < Stop, so a row on a bin boundary falls only in
            ' the later bin.
            Dim sFind As String = thisProcessData.OutputDateField & " >= '" & dateList(iDate).Start & "' AND " & thisProcessData.OutputDateField & " < '" & dateList(iDate).[Stop] & "'"
            Dim drOverallResults As DataRow() = dtOutput.Select(sFind, thisProcessData.OutputDateField & " ASC")
            If drOverallResults.Length <= iSubGroupMemberSize Then
                For I = 0 To drOverallResults.Length - 1
                    sg.Members.Add(New TorveTro.SubGroupMember(drOverallResults(I)(rofRelation.OutputField)))
                Next

            Else
                'reduce with random numbers
                Dim dsReducedResults As New DataSet
                dsReducedResults.Tables.Add(drOverallResults(0).Table.Clone)
                For I = 0 To drOverallResults.Length - 1
                    dsReducedResults.Tables(0).ImportRow(drOverallResults(I))
                Next
                ' Five rows are drawn without replacement by removing each pick. From 12 rows,
                ' picks come from 12, 11, 10, 9 and then 8 remaining rows.
                For I = 1 To iSubGroupMemberSize
                    Dim iRandomNumber As Integer = RandomNumber(dsReducedResults.Tables(0).Rows.Count, 0)
                    sg.Members.Add(New TorveTro.SubGroupMember(dsReducedResults.Tables(0).Rows(iRandomNumber)(rofRelation.OutputField)))
                    dsReducedResults.Tables(0).Rows.RemoveAt(iRandomNumber)
                Next
            End If
            chart.SubGroups.Add(sg)

        Next
        ' The loop runs backward so that RemoveAt does not shift subgroups not yet checked. Only
        ' full five-member subgroups remain.
        For I = chart.GroupCount - 1 To 0 Step -1
            If chart.SubGroups(I).Size < iSubGroupMemberSize Then
                chart.SubGroups.RemoveAt(I)
            End If
        Next
        ' The control limits are read only when more than three subgroups remain. Otherwise UCL
        ' and LCL keep the 0 set above.
        If chart Is myXbarR AndAlso chart.GroupCount > 3 Then
            UCL = chart.UCL(XBarRBar.XBarRBarMode.XBar)
            LCL = chart.LCL(XBarRBar.XBarRBarMode.XBar)
        End If

    End Sub
End Class
End Namespace
