' Keeps a time-frame dropdown and the MonitorDisplayObject data context in step, storing
' TimeFrame, StartDate and StopDate and starting a background load when the range changes.
' ChangeDateRange handles a choice made in the dropdown. SetDateRange applies a time frame from
' outside under a flag that makes ChangeDateRange stand aside, and both paths end in
' UpdateDateRange. The pane also sizes its Pareto chart and copies a grid row to the clipboard as
' an image.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Documents
Imports System.Windows.Interop
Imports System.Windows.Media
Imports System.Windows.Media.Effects
Imports System.Windows.Media.Imaging

Public Class WPF_MonitorPane

    ''' <summary>
    ''' True only while SetDateRange runs, so ChangeDateRange ignores dropdown changes that method
    ''' makes itself.
    ''' </summary>
    Private bManualDateChangeInProgress As Boolean = False

    Public Event MonitorPaneTimeFrameChanged(sender As Object, cbo As TimeFrameDropdown, dtStart As Date, dtStop As Date)

    Public Sub SetDateRange(Timeframe As SPCTimeFrame)
        bManualDateChangeInProgress = True
        For Each tf As SPCTimeFrame In SPCTimeFrame.Items
            If Timeframe.TimeFrameType = tf.TimeFrameType Then
                ' If the matching item is already selected, the time frame and dates are not
                ' applied.
                If SPCTimeFrame.SelectedItem Is tf = False Then
                    SPCTimeFrame.SelectedItem = tf
                    CType(DataContext, MonitorDisplayObject).TimeFrame = Timeframe.TimeFrameType
                    UpdateDateRange(Timeframe.StartDate, Timeframe.StopDate)
                End If
                Exit For
            End If
        Next
        bManualDateChangeInProgress = False
    End Sub

    Private Sub ChangeDateRange(sender As Object, dtStart As Date, dtStop As Date)

        If bManualDateChangeInProgress = False Then
            Dim cbo As TimeFrameDropdown = sender
            Dim monDisplayObject As MonitorDisplayObject = DataContext
            ' TimeFrame is stored before the picker opens. It stays Custom even if no dates
            ' are chosen.
            monDisplayObject.TimeFrame = CType(cbo.SelectedValue, SPCTimeFrame).TimeFrameType
            ' Custom opens a modal picker, and only its DatesChosen handler applies dates and
            ' closes it, so closing the picker without choosing keeps the old range.
            Select Case CType(cbo.SelectedItem, SPCTimeFrame).TimeFrameType
                Case Global.WelriVio.SPCTimeFrame.SPCTimeFrameTypes.Custom
                    Dim dlgPick As New AlveZa.DatePicker
                    AddHandler dlgPick.DatesChosen, Sub(senderL As Object, dtStartL As Date, dtStopL As Date)
                                                        UpdateDateRange(dtStartL, dtStopL)
                                                        CType(senderL, AlveZa.DatePicker).Close()
                                                    End Sub
                    dlgPick.ShowDialog()
                Case Else
                    UpdateDateRange(dtStart, dtStop)
            End Select
        End If

    End Sub

    Private Sub UpdateDateRange(dtStart As Date, dtStop As Date)


        Dim monDisplayObject As MonitorDisplayObject = DataContext
        monDisplayObject.StartDate = dtStart
        monDisplayObject.StopDate = dtStop
        ' If a load is already running, the dates are stored but no second load is queued here;
        ' GetDataByRange runs on a thread-pool thread.
        If monDisplayObject.LoadingData = False Then
            System.Threading.ThreadPool.QueueUserWorkItem(Sub() monDisplayObject.GetDataByRange())
        End If


    End Sub

    Private Sub LookAtSize(sender As Object, e As SizeChangedEventArgs)
        Dim spc As BeltadorSPC.SPCParetoDisplay = ParetoChart.DataContext
        If spc IsNot Nothing Then
            ' Ceiling applies before the 0.85 factor and CInt rounds the product: a width of 400.2
            ' gives 401 * 0.85 = 340.85, so 341; the height is kept.
            spc.Size = New System.Drawing.Size(CInt(Math.Ceiling(e.NewSize.Width) * 0.85), spc.Size.Height)
        End If
    End Sub

    Private Sub ContextChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.DataContextChanged
        Dim displayObject As MonitorDisplayObject = DataContext
        If displayObject.DisplayType <> MonitorDisplayObject.MonitorDisplayTypes.Process Then ParetoColumn.Width = New GridLength(0)

        Dim tfMonitor As SPCTimeFrame.SPCTimeFrameTypes = displayObject.TimeFrame
        ' Selects the first dropdown item whose type matches the stored time frame; with no match
        ' the selection is left unchanged.
        For Each tf As SPCTimeFrame In SPCTimeFrame.Items
            If tfMonitor = tf.TimeFrameType Then
                SPCTimeFrame.SelectedItem = tf
                Return
            End If
        Next

    End Sub

    Private Async Sub CopyRowToBoard(sender As Object, e As RoutedEventArgs)

        Dim m As MenuItem = sender
        Dim menu As ContextMenu = CType(m.Parent, ContextMenu)
        Dim gridItem As Grid = CType(menu.PlacementTarget, Grid)

        Dim ptTopLeft As Point = gridItem.PointToScreen(New Point())
        Dim sItem As New Size(gridItem.ActualWidth, gridItem.ActualHeight)
        ' The delay runs on the thread pool, and the Await resumes on the UI thread, where the
        ' grid is then rendered.
        Await Task.Run(Sub() System.Threading.Thread.Sleep(1000))
        Dim bmp As New RenderTargetBitmap(CInt(gridItem.ActualWidth), CInt(gridItem.ActualHeight), 96, 96, PixelFormats.Default)
        bmp.Render(gridItem)

        Dim ms As New System.IO.MemoryStream
        Dim encoder As New BmpBitmapEncoder()
        encoder.Frames.Add(BitmapFrame.Create(CType(bmp, BitmapSource)))
        encoder.Save(ms)
        ' Rewinds the stream so System.Drawing.Bitmap reads the BMP from its start.
        ms.Position = 0

        Clipboard.SetDataObject(New System.Drawing.Bitmap(ms))


    End Sub

End Class
