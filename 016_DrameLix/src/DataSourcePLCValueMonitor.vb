' Lists a data source's values in a list view and polls them once a second from a
' System.Timers.Timer. Each tick stops the timer, reads GetAllValues, updates rows by value name
' or appends new ones, and restarts the timer, so ticks never overlap. Each row's Tag holds a path
' built from the source and value names, which the context menu copies and GetSelectedTagsTag
' returns.
Imports System.Threading

Public Class DataSourcePLCValueMonitor
    Public Event SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)

#Region "Properties"
    Private source As DataSource = Nothing
    Public Property DataSource() As DataSource
        Set(ByVal value As DataSource)
            source = value
            ' Clearing drops rows of the previous source; the restart resumes polling even if an
            ' earlier tick left the timer stopped.
            tmr.Stop()
            ValueListView.Items.Clear()
            tmr.Start()
        End Set
        Get
            Return source
        End Get
    End Property
#End Region

#Region "Setup"
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        tmr = New System.Timers.Timer(1000)

        AddHandler tmr.Elapsed, Sub() UpdateDisplay()
        tmr.Start()

        DoubleBuffered = True

        SetStyle(ControlStyles.AllPaintingInWmPaint Or
        ControlStyles.ResizeRedraw Or
        ControlStyles.UserPaint Or
        ControlStyles.OptimizedDoubleBuffer, True)

        UpdateStyles()

    End Sub

#End Region

#Region "Updates"
    Private previousrunhash As String = ""
    Private Sub UpdateDisplay()
        If InvokeRequired Then
            ' Elapsed fires on a thread-pool thread, so the update is re-run synchronously on the
            ' UI thread before the list view is touched.
            Invoke(Sub() UpdateDisplay())
            Exit Sub
        End If

        tmr.Stop()

        If Not source Is Nothing Then
            Dim values As Dictionary(Of String, Object) = source.GetAllValues()
            If Not values Is Nothing Then

                ' For MSSQL sources, a GetHash unchanged since the last pass skips the row update;
                ' other source types refresh on every tick.
                If source.Type = DataSource.SourceType.MSSQL AndAlso previousrunhash = source.GetHash Then
                    'all values same :)
                Else
                    previousrunhash = source.GetHash
                    For Each valueName As String In values.Keys
                        If ValueListView.Items.ContainsKey(valueName) Then
                            ' Convert.ToString turns a Nothing value into an empty string, so an
                            ' existing row is blanked rather than removed.
                            ValueListView.Items.Item(valueName).SubItems.Item(1).Text = Convert.ToString(values.Item(valueName))
                        Else
                            If Not values.Item(valueName) Is Nothing Then 'we've just created a tag notification
                                'add it to the list.
                                Dim li As New ListViewItem(New String() {valueName, values.Item(valueName).ToString})
                                ' Example: source "Line1" and value "Temp" give
                                ' "DATASOURCE::Line1::VALUENAME::Temp".
                                li.Tag = "DATASOURCE::" & source.Name & "::VALUENAME::" & valueName
                                ' Name is the key that ContainsKey looks up on later ticks.
                                li.Name = valueName
                                Try
                                    ValueListView.Items.Add(li)
                                Catch ex As Exception
                                End Try
                            End If
                        End If
                    Next
                End If
                ' The restart is reached only when a source and a values dictionary exist;
                ' otherwise polling stays stopped until DataSource is set again.
                tmr.Start()
            End If
        End If

    End Sub

#End Region

#Region "Mouse Stuff"
    Private Sub DataSourcePLCValueMonitor_MouseClick(sender As Object, e As MouseEventArgs) Handles ValueListView.MouseClick
        If (e.Button = MouseButtons.Right) Then
            ContextMenuStrip1.Show(ValueListView.PointToScreen(e.Location))
        End If
    End Sub

    Private Sub CopyToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CopyToolStripMenuItem.Click
        If ValueListView.SelectedItems.Count > 0 Then
            Clipboard.SetText(ValueListView.SelectedItems(0).Tag)
        End If
    End Sub
#End Region

    Public Function GetSelectedTagsTag() As String

        If ValueListView.SelectedItems.Count > 0 Then
            Return ValueListView.SelectedItems.Item(0).Tag
        End If
        Return Nothing
    End Function

    Private Sub ValueListView_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ValueListView.SelectedIndexChanged
        RaiseEvent SelectedIndexChanged(sender, e)
    End Sub

End Class
