Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports AlveZa.SPC.modSPC

Namespace BeltadorSPC
''' <summary>
''' Holds yield statistics as formatted strings for binding. Getters format and setters parse with
''' the current culture, so values round-trip within one culture.
''' </summary>
Public Class SPCDisplayObject_SingleStation
    Implements INotifyPropertyChanged

    'FPY %
    Private dFirstPassYield As Double
    'First Time Yield =the number of units produced, whether rework, passed, or scrap
    Private dFirstTimeYield As Double
    'Rolled Throughput Yield= probability of successful completion of a process  Yield for each process i: Yield(i) = good(i)/total(i), RTY = Product (i, 1, N) of Yield(i)
    Private dRolledThroughputYield As Double
    'Final Yield (%) =  number of units produced as %. Since the number of units produced also includes rework/repair/upgrade
    Private dFinalYield As Double
    'Normalized Yield (%) =  final yield %, that considers only the first test passes 
    Private dNormalizedYield As Double
    'Defects Per Million Opportunities - The number of defects per million opportunities. e.g. # of defects /(# units x # opportunities per unit) x 1,000,000
    Private dDefectsPerMillionOpportunities As Double
    ' Defects Per Unit (DPU) = total number of defects downgraded to normal on a unit divided by the total number of units.
    Private dDefectsPerUnit As Double
    Private lUniqueUnits As Long
    Private lUnitsProduced As Long
    ''' <summary>
    ''' Threshold in seconds. Gaps between consecutive units at or above it are left out of
    ''' TimeBetweenUnits.
    ''' </summary>
    Private iUnitSkipTime As Integer
    Private dTimeBetweenUnits As Double

    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged
    Protected Overridable Sub OnPropertyChanged(propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub
    Protected Function SetField(Of T)(ByRef field As T, value As T, <CallerMemberName> Optional propertyName As String = Nothing) As Boolean
        If EqualityComparer(Of T).Default.Equals(field, value) Then Return False
        field = value
        Me.OnPropertyChanged(propertyName)
        Return True
    End Function
    Public Property UnitsProduced() As String
        Get
            Return lUnitsProduced.ToString("F0")
        End Get
        Set(value As String)
            ' Long.Parse throws on non-integer text, and then the field is not changed.
            lUnitsProduced = Long.Parse(value)
        End Set
    End Property
    Public Property UniqueUnits() As String
        Get
            Return lUniqueUnits.ToString("F0")
        End Get
        Set(value As String)
            lUniqueUnits = Long.Parse(value)
        End Set
    End Property
    Public Property TimeBetweenUnits() As String
        Get
            Return dTimeBetweenUnits.ToString("F1")
        End Get
        Set(value As String)
            dTimeBetweenUnits = Double.Parse(value)
        End Set
    End Property
    ''' <summary>
    ''' A change here takes effect only on the next SetSourceData call.
    ''' </summary>
    Public Property UnitSkipTime() As Integer
        Get
            Return iUnitSkipTime
        End Get
        Set(value As Integer)
            iUnitSkipTime = value
        End Set
    End Property

    Public Property FirstPassYield() As String
        Get
            Return dFirstPassYield.ToString("F3")
        End Get
        Set(ByVal value As String)
            ' Double.Parse throws before the field changes. PropertyChanged is raised only when
            ' the parsed value differs.
            SetField(dFirstPassYield, Double.Parse(value), "FirstPassYield")
        End Set
    End Property
    Public Property FirstTimeYield() As String
        Get
            Return dFirstTimeYield.ToString("F3")
        End Get
        Set(ByVal value As String)
            SetField(dFirstTimeYield, Double.Parse(value), "FirstTimeYield")
        End Set
    End Property
    Public Property RolledThroughputYield() As String
        Get
            Return dRolledThroughputYield.ToString("F3")
        End Get
        Set(ByVal value As String)
            SetField(dRolledThroughputYield, Double.Parse(value), "RolledThroughputYield")
        End Set
    End Property
    Public Property FinalYield() As String
        Get
            Return dFinalYield.ToString("F3")
        End Get
        Set(ByVal value As String)
            SetField(dFinalYield, Double.Parse(value), "FinalYield")
        End Set
    End Property
    Public Property NormalizedYield() As String
        Get
            Return dNormalizedYield.ToString("F3")
        End Get
        Set(ByVal value As String)
            SetField(dNormalizedYield, Double.Parse(value), "NormalizedYield")
        End Set
    End Property

    Public Property DefectsPerMillionOpportunities() As String
        Get
            Return dDefectsPerMillionOpportunities.ToString("F3")
        End Get
        Set(ByVal value As String)
            SetField(dDefectsPerMillionOpportunities, Double.Parse(value), "DefectsPerMillionOpportunities")
        End Set
    End Property
    Public Property DefectsPerUnit() As String
        Get
            Return dDefectsPerUnit.ToString("F3")
        End Get
        Set(ByVal value As String)
            SetField(dDefectsPerUnit, Double.Parse(value), "DefectsPerUnit")
        End Set
    End Property

    ''' <summary>
    ''' The parameter has the same name as the field, so Me is needed to reach the field.
    ''' </summary>
    Public Sub New(ByVal iUnitSkipTime As Integer)
        Me.iUnitSkipTime = iUnitSkipTime
    End Sub

    Public Sub SetSourceData(ByVal dt As DataTable)
        'set values based on source data table
        Dim stat As FPYSTAT
        stat = FPY(dt, "")
        ' Fields are written directly and notified every time, so bindings refresh even when a
        ' value is unchanged.
        dFirstPassYield = stat.FPY
        OnPropertyChanged("FirstPassYield")
        lUnitsProduced = stat.GoodCount
        OnPropertyChanged("UnitsProduced")
        'a given unit is considered to either pass or fail.Passing units can be further classified as either first pass or rework.
        dFirstTimeYield = stat.GoodCount / stat.TotalCount
        OnPropertyChanged("FirstTimeYield")

        Dim statisticsDPU As DPUSTAT = DPU(dt, "")
        dDefectsPerUnit = statisticsDPU.DPU
        OnPropertyChanged("DefectsPerUnit")

        lUniqueUnits = statisticsDPU.UniqueUnits
        OnPropertyChanged("UniqueUnits")
        ' Runs on a thread-pool thread, so TimeBetweenUnits is notified after SetSourceData
        ' returns, from that thread. dt is read there at the same time.
        System.Threading.ThreadPool.QueueUserWorkItem(Sub(a)
                                                          CalculateTimeBetweenUnits(dt)
                                                      End Sub)

    End Sub
    ''' <summary>
    ''' Averages the gaps between consecutive RunDate values, skipping gaps at or above
    ''' UnitSkipTime. With RunDates 0s, 30s, 40s and 1000s and a skip time of 600, the gaps are 30,
    ''' 10 and 960. The 960 gap is dropped, giving (30+10)/2 = 20.0.
    ''' </summary>
    Private Sub CalculateTimeBetweenUnits(ByVal dt As DataTable)
        ' The empty filter selects every row, and the sort is what makes each gap non-negative. dt
        ' must have a RunDate column.
        Dim dr() As DataRow = dt.Select("", "RunDate ASC")
        Dim iCount As Integer = 0
        Dim lTotal As Long = 0
        Dim dtLast As Date = Date.MinValue
        Dim dtCurrent As Date = Date.MinValue

        For Each drRun As DataRow In dr
            ' Date.MinValue marks "no previous row yet", so a row whose RunDate equals MinValue is
            ' treated as a first row again.
            If dtLast = Date.MinValue Then
                dtLast = drRun("RunDate")
            Else
                dtCurrent = drRun("RunDate")
                ' The difference is in whole seconds. Identical timestamps give 0, which still
                ' counts as a gap.
                Dim iDiff As Integer = DateDiff(DateInterval.Second, dtLast, dtCurrent)
                If iDiff < iUnitSkipTime Then
                    iCount += 1
                    lTotal += iDiff
                End If
                ' Advances even when the gap was skipped, so the next gap is measured from this
                ' row and not from the last counted one.
                dtLast = dtCurrent
            End If
        Next
        ' "/" always divides as Double. With fewer than two rows, or no gap under the threshold,
        ' this is 0/0, giving NaN.
        dTimeBetweenUnits = lTotal / iCount
        OnPropertyChanged("TimeBetweenUnits")
    End Sub
End Class
End Namespace
