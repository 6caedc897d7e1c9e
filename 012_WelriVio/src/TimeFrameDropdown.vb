' Fills a WPF ComboBox with a fixed list of SPCTimeFrame entries when the control is built, and
' raises DateSelectionChanged with the start and stop dates of the chosen entry. The constructor
' builds the list, binds it as ItemsSource and then queues a delayed selection of the default
' entry on the UI dispatcher. That selection passes through the same SelectionChanged handler, so
' listeners also receive dates for the default entry.
Imports System.Collections.Concurrent
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Threading
Imports System.Windows
Imports System.Windows.Controls

Public Class TimeFrameDropdown : Inherits ComboBox

#Region " Properties "

    ''' <summary>
    ''' Bound as ItemsSource, so the order of the Add calls is the order shown in the dropdown.
    ''' </summary>
    Dim colTimeFrames As New ObservableCollection(Of SPCTimeFrame)
    Dim dsShiftsAndLines As DataSet
    Dim dsSystems As DataSet
    Dim dsEnvironment As DataSet
    Dim sBaseDirectory As String = ""

    Public Event DateSelectionChanged(ByVal sender As Object, ByVal dtStart As DateTime, ByVal dtStop As DateTime)

    ''' <summary>
    ''' Registered as a dependency property with empty metadata, so it reads Nothing until something
    ''' sets it.
    ''' </summary>
    Public Shared ReadOnly DefaultSelectedItemProperty As DependencyProperty = DependencyProperty.Register("DefaultSelectedItem", GetType(Object), GetType(TimeFrameDropdown), New FrameworkPropertyMetadata())
    Public Property DefaultSelectedItem As Object
        Get
            Return MyBase.GetValue(DefaultSelectedItemProperty)
        End Get
        Set(value As Object)
            SetValue(DefaultSelectedItemProperty, value)
        End Set
    End Property

    Public Shared ReadOnly SelectedTypeProperty As DependencyProperty = DependencyProperty.Register("SelectedType", GetType(Object), GetType(TimeFrameDropdown), New FrameworkPropertyMetadata())
    Public Property SelectedType As Object
        Get
            Return MyBase.GetValue(SelectedTypeProperty)
        End Get
        Set(value As Object)
            SetValue(SelectedTypeProperty, value)
        End Set
    End Property

#End Region


#Region " Functions "


    Private Sub ItemChanged(sender As Object, e As SelectionChangedEventArgs) Handles Me.SelectionChanged
        ' The cast yields Nothing when the selection is cleared, and the handler then raises no
        ' event.
        Dim currtf As SPCTimeFrame = SelectedItem
        If currtf Is Nothing Then Exit Sub
        SelectedItem = currtf
        ' Called before StartDate and StopDate are read, so the event carries dates computed at
        ' the moment of selection.
        currtf.RefreshDates()
        RaiseEvent DateSelectionChanged(Me, currtf.StartDate, currtf.StopDate)
    End Sub


    Public Sub New()
        ' The path is made to end in a backslash before "Files\" is appended, so "C:\App" becomes
        ' "C:\App\Files\".
        sBaseDirectory = AppDomain.CurrentDomain.BaseDirectory
        If Not sBaseDirectory.EndsWith("\") Then
            sBaseDirectory &= "\"
        End If
        sBaseDirectory &= "Files\"
        ' Each SPCTimeFrame is shown by its Display member instead of its ToString text.
        Me.DisplayMemberPath = "Display"
        AddTimeFrames()
    End Sub


    ''' <summary>
    ''' Adds time frames to the bottom of the list.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub AddTimeFrames()
        colTimeFrames.Add(New SPCTimeFrame("Custom", SPCTimeFrame.SPCTimeFrameTypes.Custom))
        AddShiftTimeFrames()
        colTimeFrames.Add(New SPCTimeFrame("Today", SPCTimeFrame.SPCTimeFrameTypes.Today))
        colTimeFrames.Add(New SPCTimeFrame("Yesterday", SPCTimeFrame.SPCTimeFrameTypes.Yesterday))
        Dim thisWeekTF = New SPCTimeFrame("This Week", SPCTimeFrame.SPCTimeFrameTypes.ThisWeek)
        colTimeFrames.Add(thisWeekTF)
        colTimeFrames.Add(New SPCTimeFrame("Last Week", SPCTimeFrame.SPCTimeFrameTypes.LastWeek))
        colTimeFrames.Add(New SPCTimeFrame("This Month", SPCTimeFrame.SPCTimeFrameTypes.ThisMonth))
        colTimeFrames.Add(New SPCTimeFrame("Last Month", SPCTimeFrame.SPCTimeFrameTypes.LastMonth))
        colTimeFrames.Add(New SPCTimeFrame("Last 30 Days", SPCTimeFrame.SPCTimeFrameTypes.Last30Days))
        colTimeFrames.Add(New SPCTimeFrame("This Fiscal Quarter", SPCTimeFrame.SPCTimeFrameTypes.ThisFiscalQuarter))
        colTimeFrames.Add(New SPCTimeFrame("This Year", SPCTimeFrame.SPCTimeFrameTypes.ThisYear))
        colTimeFrames.Add(New SPCTimeFrame("Last Year", SPCTimeFrame.SPCTimeFrameTypes.LastYear))
        colTimeFrames.Add(New SPCTimeFrame("This Fiscal Year", SPCTimeFrame.SPCTimeFrameTypes.ThisFiscalYear))
        colTimeFrames.Add(New SPCTimeFrame("All Time", SPCTimeFrame.SPCTimeFrameTypes.AllTime))
        ' "This Week" becomes the default, and the queued work below selects it.
        DefaultSelectedItem = thisWeekTF
        ItemsSource = colTimeFrames

        If DefaultSelectedItem IsNot Nothing Then
            ThreadPool.QueueUserWorkItem(
                Sub()
                    ' Runs on a pool thread after a 300 ms pause, so the selection happens after
                    ' the constructor has returned.
                    Thread.Sleep(300)
                    ' Items and SelectedItem belong to the UI thread, so the lookup and assignment
                    ' are marshalled through Dispatcher.Invoke.
                    Dispatcher.Invoke(Sub()
                                          For Each SPCTF As SPCTimeFrame In Items
                                              ' Matches on TimeFrameType rather than on reference,
                                              ' so a default set to another instance of the same
                                              ' type still selects the list's own entry.
                                              If SPCTF.TimeFrameType = (CType(DefaultSelectedItem, SPCTimeFrame)).TimeFrameType Then
                                                  SelectedItem = SPCTF
                                                  Exit For
                                              End If
                                          Next
                                      End Sub)
                End Sub)
        End If

    End Sub

    Private Sub AddShiftTimeFrames()
    End Sub

#End Region


End Class
