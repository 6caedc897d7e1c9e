' Describes a named reporting time window and turns its type into concrete start and stop dates.
' Property setters go through SetField, which raises PropertyChanged only when a value actually
' changes. The constructor sets only the display text and the type, so StartDate and StopDate keep
' their defaults until RefreshDates runs. RefreshDates reads the current local date together with
' the FirstDayOfWeek and FirstMonthOfFiscalYear settings. For the fiscal cases, GetFiscalQuarter
' gives the quarter number and FiscalYearStart gives the year the fiscal year began, and
' FirstDayOfQuarter and LastDayOfQuarter build the quarter bounds from both.
Imports System.ComponentModel
Imports System.Runtime.CompilerServices

Public Class SPCTimeFrame
    Implements INotifyPropertyChanged
    Private SPCTimeFrameType As SPCTimeFrameTypes = SPCTimeFrameTypes.Custom
    Public Enum SPCTimeFrameTypes
        <Description("Custom")> Custom
        <Description("This Shift")> ThisShift
        <Description("Today")> Today
        <Description("Yesterday")> Yesterday
        <Description("This Week")> ThisWeek
        <Description("This Month")> ThisMonth
        <Description("Last 30 Days")> Last30Days
        <Description("This Fiscal Quarter")> ThisFiscalQuarter
        <Description("This Year")> ThisYear
        <Description("This Fiscal Year")> ThisFiscalYear
        <Description("Last Month")> LastMonth
        <Description("Last Year")> LastYear
        <Description("Last Week")> LastWeek
        <Description("All Time")> AllTime
        <Description("Fixed")> Fixed
    End Enum

    Public Property TimeFrameType As SPCTimeFrameTypes
        Get
            Return SPCTimeFrameType
        End Get
        Set(value As SPCTimeFrameTypes)
            ' The name is passed explicitly here; the other setters leave it to CallerMemberName
            ' to supply their property name.
            SetField(SPCTimeFrameType, value, "TimeFrameType")
        End Set
    End Property

    Private iFirstDayOfWeek As DayOfWeek = DayOfWeek.Sunday
    Public Property FirstDayOfWeek As DayOfWeek
        Get
            Return iFirstDayOfWeek
        End Get
        Set(value As DayOfWeek)
            SetField(iFirstDayOfWeek, value)
        End Set
    End Property

    ''' <summary>
    ''' Month number in which the fiscal year starts; the quarter and fiscal-year arithmetic below
    ''' assumes a value from 1 to 12.
    ''' </summary>
    Private iFirstMonthOfFiscalYear As Integer = 1
    Public Property FirstMonthOfFiscalYear As Integer
        Get
            Return iFirstMonthOfFiscalYear
        End Get
        Set(value As Integer)
            SetField(iFirstMonthOfFiscalYear, value)
        End Set
    End Property

    Private sDisplay As String
    Public Property Display As String
        Get
            Return sDisplay
        End Get
        Set(value As String)
            SetField(sDisplay, value)
        End Set
    End Property

    Private dtStartDate As Date
    Public Property StartDate As Date
        Get
            Return dtStartDate
        End Get
        Set(value As Date)
            SetField(dtStartDate, value)
        End Set
    End Property

    Private dtStopDate As Date
    Public Property StopDate As Date
        Get
            Return dtStopDate
        End Get
        Set(value As Date)
            SetField(dtStopDate, value)
        End Set
    End Property

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Protected Overridable Sub OnPropertyChanged(propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

    'In c#, this would be [CallerMemberName] string propertyName = null
    Protected Function SetField(Of T)(ByRef field As T, value As T, <CallerMemberName()> Optional propertyName As String = Nothing) As Boolean
        ' Uses T's default equality comparer, so assigning the value already held raises no event
        ' and returns False.
        If EqualityComparer(Of T).Default.Equals(field, value) Then
            Return False
        End If

        field = value
        OnPropertyChanged(propertyName)
        Return True
    End Function

    ''' <summary>
    ''' Writes the backing fields directly, so recomputed dates raise no PropertyChanged event. Stop
    ''' dates fall one tick (TimeSpan(1) is 100 ns) before the next period starts, which makes each
    ''' range include the final moment of its last day. Custom and ThisShift leave both dates
    ''' unchanged.
    ''' </summary>
    Public Sub RefreshDates()
        Dim dtNow As Date = New Date(Now.Year, Now.Month, Now.Day)
        Select Case SPCTimeFrameType
            Case SPCTimeFrameTypes.Today
                dtStartDate = dtNow
                dtStopDate = dtNow.AddDays(1).Subtract(New TimeSpan(1))
            Case SPCTimeFrameTypes.Fixed, SPCTimeFrameTypes.AllTime
                ' Only the stop date moves, to one day after the current time; the start date
                ' keeps whatever value it already had.
                dtStopDate = Now.AddDays(1)
            Case SPCTimeFrameTypes.Yesterday
                dtStartDate = dtNow.Subtract(New TimeSpan(1, 0, 0, 0, 0))
                dtStopDate = dtStartDate.AddDays(1).Subtract(New TimeSpan(1))
            Case SPCTimeFrameTypes.ThisWeek
                ' Days since the week's first day, wrapped by 7 when negative. For example, with
                ' FirstDayOfWeek Wednesday (3) on a Tuesday (2), iDiff is -1 and the start is 6
                ' days back, on the previous Wednesday.
                Dim iDiff As Integer = dtNow.DayOfWeek - iFirstDayOfWeek
                If iDiff >= 0 Then
                    dtStartDate = dtNow.Subtract(New TimeSpan(iDiff, 0, 0, 0, 0))
                Else
                    dtStartDate = dtNow.Subtract(New TimeSpan(7 + iDiff, 0, 0, 0, 0))
                End If
                dtStopDate = dtStartDate.AddDays(7).Subtract(New TimeSpan(1))
            Case SPCTimeFrameTypes.LastWeek
                Dim iDiff As Integer = dtNow.DayOfWeek - iFirstDayOfWeek
                If iDiff >= 0 Then
                    ' The same start as ThisWeek, moved back seven more days.
                    dtStartDate = dtNow.Subtract(New TimeSpan(iDiff, 0, 0, 0, 0)).Subtract(New TimeSpan(7, 0, 0, 0, 0))
                Else
                    dtStartDate = dtNow.Subtract(New TimeSpan(7 + iDiff, 0, 0, 0, 0)).Subtract(New TimeSpan(7, 0, 0, 0, 0))
                End If
                dtStopDate = dtStartDate.AddDays(7).Subtract(New TimeSpan(1))
            Case SPCTimeFrameTypes.ThisMonth
                dtStartDate = (New Date(dtNow.Year, dtNow.Month, 1))
                dtStopDate = dtStartDate.AddMonths(1).Subtract(New TimeSpan(1))
            Case SPCTimeFrameTypes.LastMonth
                ' In January the year must roll back, since month 0 is not a valid Date month.
                If dtNow.Month = 1 Then
                    dtStartDate = (New Date(dtNow.Year - 1, 12, 1))
                Else
                    dtStartDate = (New Date(dtNow.Year, dtNow.Month - 1, 1))
                End If
                dtStopDate = dtStartDate.AddMonths(1).Subtract(New TimeSpan(1))
            Case SPCTimeFrameTypes.Last30Days
                ' Midnight 30 days before today; with the stop at the end of today, the range
                ' covers 31 calendar days.
                dtStartDate = (New Date(dtNow.Subtract(New TimeSpan(30, 0, 0, 0)).Year, dtNow.Subtract(New TimeSpan(30, 0, 0, 0)).Month, dtNow.Subtract(New TimeSpan(30, 0, 0, 0)).Day))
                dtStopDate = dtNow.AddDays(1).Subtract(New TimeSpan(1))
            Case SPCTimeFrameTypes.ThisFiscalQuarter
                dtStartDate = FirstDayOfQuarter(dtNow)
                dtStopDate = LastDayOfQuarter(dtNow)
            Case SPCTimeFrameTypes.ThisYear
                dtStartDate = (New Date(dtNow.Year, 1, 1))
                dtStopDate = dtStartDate.AddYears(1).Subtract(New TimeSpan(1))
            Case SPCTimeFrameTypes.LastYear
                dtStartDate = (New Date(dtNow.Year - 1, 1, 1))
                dtStopDate = dtStartDate.AddYears(1).Subtract(New TimeSpan(1))
            Case SPCTimeFrameTypes.ThisFiscalYear
                ' Walks back from the current quarter's first day by three months for each earlier
                ' quarter. With the fiscal year starting in October, on 15 Feb 2024 this gives
                ' quarter 2 and a quarter start of 1 Jan 2024. iMonth is then 1-3 = -2, so the
                ' year drops to 2023 and the month becomes 10, giving 1 Oct 2023 up to the last
                ' tick of 30 Sep 2024.
                Dim iFQuartr As Integer = GetFiscalQuarter(dtNow)
                Dim dQFirst As Date = FirstDayOfQuarter(dtNow)
                Dim iQuartrsToSubtract As Integer = (iFQuartr - 1) * 3
                Dim iMonth As Integer = dQFirst.Month - iQuartrsToSubtract
                Dim iYear As Integer = If(iMonth > 0, dQFirst.Year, dQFirst.Year - 1)
                If iMonth < 1 Then
                    iMonth += 12
                End If

                dtStartDate = (New Date(iYear, iMonth, 1))
                dtStopDate = dtStartDate.AddYears(1).Subtract(New TimeSpan(1))
            Case SPCTimeFrameTypes.ThisShift
        End Select
    End Sub

    ''' <summary>
    ''' Setting Custom, which is the field's default, raises no event; no dates are computed here.
    ''' </summary>
    Public Sub New(ByVal sDisplay As String, ByVal spcType As SPCTimeFrameTypes)
        Me.Display = sDisplay
        Me.TimeFrameType = spcType
    End Sub

    ''' <summary>
    ''' The calendar year in which the fiscal year holding dtIn began: the year before for a month
    ''' before the fiscal start month.
    ''' </summary>
    Private Function FiscalYearStart(dtIn As Date) As Integer
        Return If(dtIn.Month < iFirstMonthOfFiscalYear, Year(dtIn) - 1, Year(dtIn))
    End Function

    Private Function FirstDayOfQuarter(dtIn As Date) As Date
        ' DateSerial rolls months above 12 into the next year. With the fiscal year starting in
        ' October, 15 Feb 2024 is quarter 2 of the fiscal year begun in 2023, so the month is
        ' 3*2+10-3 = 13, which becomes 1 Jan 2024.
        Return DateSerial(FiscalYearStart(dtIn), (3 * GetFiscalQuarter(dtIn) + iFirstMonthOfFiscalYear - 3), 1)
    End Function

    Private Function LastDayOfQuarter(dtIn As Date) As Date
        ' Builds the first day of the following quarter and subtracts one tick; in the same
        ' example the month is 16, giving 1 Apr 2024, so the result is the last tick of 31 Mar
        ' 2024.
        Return DateSerial(FiscalYearStart(dtIn), ((3 * GetFiscalQuarter(dtIn) + 1 + iFirstMonthOfFiscalYear - 1)), 1).Subtract(New TimeSpan(1))
    End Function

    Private Function GetFiscalQuarter(dtIn As Date) As Integer
        Dim iTempStartMonth As Integer = iFirstMonthOfFiscalYear
        ' Months before the fiscal start month belong to the fiscal year that began the previous
        ' calendar year. With a start month of 10, February gives iTempStartMonth -2 and
        ' (2+3-1)\3+1 = 2.
        If iTempStartMonth > dtIn.Month Then iTempStartMonth -= 12
        Return (Month(dtIn) - (iTempStartMonth - 1) - 1) \ 3 + 1
    End Function

End Class
