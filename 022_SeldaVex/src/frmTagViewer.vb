' A Windows Forms viewer that lists tags from TagHandler in a ListView and refreshes them every
' 250 ms, and can open a second instance of itself as a monitor that follows only chosen tags.
' Each timer tick calls TagsUpdated on a thread-pool thread, and it starts at most one background
' Task at a time. That Task either updates the value and alias cells of rows it already knows or
' builds new rows, marshalling every ListView change to the UI thread. Every row lives in lviMap,
' which the update Task, DoFilter and monitor removal share under SyncLock. A main viewer owns its
' monitor form and closes it on closing.
Imports AlveZa.Components.Tags
Imports MeldeNor
Imports System.Threading
Imports System.Threading.Tasks

Public Class frmTagViewer
    ''' <summary>
    ''' This map is keyed by tag FullName and holds every row not removed from a monitor, including rows the
    ''' filter has taken out of the ListView. Filtering rebuilds the list from it.
    ''' </summary>
    Protected lviMap As New Dictionary(Of String, ListViewItem)
    ''' <summary>
    ''' Maps a group name to the item count at the time that group's first row was added; only its
    ''' presence is checked, so only the first row of each group gets the group name in column 0. It
    ''' is not filled in monitor mode.
    ''' </summary>
    Protected groupMap As New Dictionary(Of String, Integer)
    ''' <summary>
    ''' The update Task takes this with TryEnter, so a pass that would overlap a running one is
    ''' skipped instead of waiting.
    ''' </summary>
    Protected lock As New Object
    ''' <summary>
    ''' The monitor window this viewer opened; it is reused until it has been disposed.
    ''' </summary>
    Protected MonitorForm As frmTagViewer = Nothing
    ''' <summary>
    ''' Set only by ShowAsMonitor; it switches the tag source to MonitorList, shows the group name
    ''' on every row, keeps full opacity on deactivate and stops closing from cascading.
    ''' </summary>
    Protected bIsMonitor As Boolean = False
    ''' <summary>
    ''' FullNames of the tags a monitor shows; AddToMonitorList keeps entries unique.
    ''' </summary>
    Protected MonitorList As New List(Of String)
    ''' <summary>
    ''' Stamped at the end of each pass that completes without an exception; stays at its default
    ''' value until the first one.
    ''' </summary>
    Protected LastUpdate As DateTime

    ''' <summary>
    ''' The single update Task; a new one is only created once this one has run to completion.
    ''' </summary>
    Private runTask As Task
    ''' <summary>
    ''' Guards the check-and-create of runTask between overlapping timer ticks.
    ''' </summary>
    Private TaskLock As New Object
    ''' <summary>
    ''' Holds a Boolean but is tested late bound; it goes False after the first pass that finishes,
    ''' so autocomplete text is gathered only from rows built in that pass.
    ''' </summary>
    Private firstRun As Object = True

    ''' <summary>
    ''' Must be called on a fresh instance before it is shown, because bIsMonitor changes how every
    ''' update pass reads and labels tags.
    ''' </summary>
    Public Overloads Sub ShowAsMonitor(parent As Form)
        bIsMonitor = True
        Me.Text = "Specific Tag Monitor"
        'don't allow another to be added
        Me.ContextMenuStrip1.Items.Remove(AddToMonitorToolStripMenuItem)
        'add means for removing tags
        RemoveFromMonitorToolStripMenuItem.Visible = True
        Me.Show(parent)
    End Sub

    ''' <summary>
    ''' SetStyle is protected on Control, so it is reached by reflection with Instance and NonPublic
    ''' flags; OptimizedDoubleBuffer cuts flicker from the frequent cell updates.
    ''' </summary>
    Public Shared Sub DoubleBuffering(ByVal control As Control, ByVal enable As Boolean)
        Dim method As System.Reflection.MethodInfo = GetType(Control).GetMethod("SetStyle", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic)
        method.Invoke(control, New Object() {ControlStyles.OptimizedDoubleBuffer, enable})
    End Sub

    ''' <summary>
    ''' Only records the name; the next update pass builds the row for it.
    ''' </summary>
    Public Sub AddToMonitorList(s As String)
        If MonitorList.Contains(s) = False Then
            MonitorList.Add(s)
        End If
    End Sub

    ''' <summary>
    ''' Names not in the list are ignored, and because the lviMap entry goes too, a later filter
    ''' cannot bring the row back.
    ''' </summary>
    Public Sub RemoveFromMonitorList(s As String)
        If MonitorList.Contains(s) = True Then
            ' The visible row and its lviMap entry are both removed here.
            MonitorList.Remove(s)
            Dim lvi As ListViewItem = Nothing
            SyncLock lviMap
                lviMap.TryGetValue(s, lvi)
                lviMap.Remove(s)
            End SyncLock
            lvTagList.Items.Remove(lvi)
        End If
    End Sub

#Region "UI Stuff"

    Private UpdateTimer As System.Timers.Timer

    ''' <summary>
    ''' Does nothing if a timer already exists. System.Timers.Timer raises Elapsed on a thread-pool
    ''' thread, which is why all ListView work in TagsUpdated is marshalled.
    ''' </summary>
    Private Sub Enable_Handler()
        If UpdateTimer Is Nothing Then
            ' Create a timer and set a 250 millisecond interval.
            UpdateTimer = New System.Timers.Timer(250)
            AddHandler UpdateTimer.Elapsed, Sub() TagsUpdated(Nothing)
            ' Start the timer
            UpdateTimer.Start()
        End If

    End Sub

    ''' <summary>
    ''' Clearing the field after Dispose lets Enable_Handler create a new timer later.
    ''' </summary>
    Private Sub Disable_Handler()
        If Not UpdateTimer Is Nothing Then
            UpdateTimer.Stop()
            UpdateTimer.Dispose()
            UpdateTimer = Nothing
        End If
    End Sub

    ''' <summary>
    ''' The argument is unused; the timer passes Nothing. The two gates (TryEnter on TaskLock, then
    ''' the runTask status check) keep 250 ms ticks from queuing passes on top of a slow one.
    ''' </summary>
    Protected Overridable Sub TagsUpdated(o As Object)
        If Monitor.TryEnter(TaskLock) Then
            Try
                If runTask Is Nothing OrElse runTask.Status = TaskStatus.RanToCompletion Then
                    runTask = New Task(New Action(Sub()
                                                      ' Skips a pass that starts under 17 ms after the
                                                      ' last one finished; for example, a tick at 1000 ms
                                                      ' after a pass that ended at 990 ms sees 10 ms and
                                                      ' does nothing.
                                                      If LastUpdate = Nothing OrElse (Now - LastUpdate).TotalMilliseconds >= 17 Then
                                                          'acts as a low pass filter
                                                          If Monitor.TryEnter(lock) Then
                                                              Try
                                                                  Dim allTags As List(Of Tag)
                                                                  ' In monitor mode each stored name is looked up on
                                                                  ' its own, and any Nothing that comes back is
                                                                  ' skipped below.
                                                                  If bIsMonitor = True Then
                                                                      If MonitorList IsNot Nothing Then
                                                                          allTags = MonitorList.Select(Function(tn As String) TagHandler.GetInstance().Taglist.Tag(tn)).ToList
                                                                      Else
                                                                          Return
                                                                      End If
                                                                  Else
                                                                      allTags = TagHandler.GetInstance.GetAllTags
                                                                  End If

                                                                  For i As Integer = 0 To allTags.Count - 1
                                                                      Dim t As Tag = allTags.Item(i) 'Note: just because its in allTags doesn't mean its Not gonna get removed by the PLC
                                                                      ' A Nothing entry is skipped, and the remaining
                                                                      ' tags in this pass are still processed.
                                                                      If t Is Nothing Then Continue For

                                                                      ' An existing row only has its value and alias cells
                                                                      ' refreshed; this loop never removes a row, even if
                                                                      ' its tag is no longer returned.
                                                                      If lviMap.ContainsKey(t.FullName) Then
                                                                          Dim lvi As ListViewItem = lviMap(t.FullName)
                                                                          Try
                                                                              ' The texts are compared first so an unchanged value
                                                                              ' causes no UI work. A Nothing Value throws here,
                                                                              ' and the catch below skips the alias update for
                                                                              ' that row in this pass.
                                                                              If lvi.SubItems(2).Text <> t.Value.ToString Then
                                                                                  If lvTagList.InvokeRequired Then
                                                                                      lvTagList.BeginInvoke(Sub()
                                                                                                                Me.SuspendLayout()
                                                                                                                lvi.SubItems(2).Text = t.Value.ToString
                                                                                                                Me.ResumeLayout()
                                                                                                            End Sub)
                                                                                  Else
                                                                                      Me.SuspendLayout()
                                                                                      lvi.SubItems(2).Text = t.Value.ToString
                                                                                      Me.ResumeLayout()
                                                                                  End If
                                                                              End If

                                                                              'update alias
                                                                              If lvi.SubItems.Count = 3 Then
                                                                                  ' New rows are built with three cells (group, name,
                                                                                  ' value), so the alias cell is added the first time
                                                                                  ' the row is seen again; after that it is only
                                                                                  ' rewritten when the text differs.
                                                                                  If lvTagList.InvokeRequired Then
                                                                                      lvTagList.BeginInvoke(Sub()
                                                                                                                Me.SuspendLayout()
                                                                                                                lvi.SubItems.Add(t.Alias)
                                                                                                                Me.ResumeLayout()
                                                                                                            End Sub)
                                                                                  Else
                                                                                      Me.SuspendLayout()
                                                                                      lvi.SubItems.Add(t.Alias)
                                                                                      Me.ResumeLayout()
                                                                                  End If
                                                                              Else
                                                                                  If lvi.SubItems(3).Text <> t.Alias Then
                                                                                      If lvTagList.InvokeRequired Then
                                                                                          lvTagList.BeginInvoke(Sub()
                                                                                                                    lvi.SubItems(3).Text = t.Alias
                                                                                                                End Sub)
                                                                                      Else
                                                                                          lvi.SubItems(3).Text = t.Alias
                                                                                      End If
                                                                                  End If
                                                                              End If

                                                                          Catch ex As Exception
                                                                              'possibly list was updated while re-drawing so best to trap and move on 
                                                                          End Try
                                                                          ' Skips the row-creation code below, which is only
                                                                          ' for tags not yet in lviMap.
                                                                          Continue For
                                                                      End If

                                                                      ' Cells are group, name and value; the value reads
                                                                      ' "ERR" when it is Nothing or its ToString throws.
                                                                      Dim lviData() As String = {}
                                                                      Try
                                                                          lviData = {"", t.Name, If(t.Value Is Nothing, "ERR", t.Value.ToString())}
                                                                      Catch ex As Exception
                                                                          lviData = {"", t.Name, "ERR"}
                                                                          'value can be null
                                                                      End Try

                                                                      ' With tags A.x, A.y, B.z arriving in that order,
                                                                      ' the rows read "A", "", "B" in column 0, because
                                                                      ' groupMap already holds A by the second row.
                                                                      ' Monitor rows always show their group.
                                                                      If Not groupMap.ContainsKey(t.GroupName) OrElse bIsMonitor Then
                                                                          lviData(0) = t.GroupName
                                                                          If Not bIsMonitor Then
                                                                              groupMap.Add(t.GroupName, lvTagList.Items.Count)
                                                                          End If
                                                                      End If

                                                                      ' The row's Tag holds the FullName, which is the
                                                                      ' lviMap key and the value used by copy, drag,
                                                                      ' monitor and write.
                                                                      Dim newLvi As New ListViewItem(lviData)
                                                                      newLvi.Tag = t.FullName
                                                                      ' Locks the same object as SnapshotMap and
                                                                      ' RemoveFromMonitorList. Dictionary.Add throws on a
                                                                      ' duplicate key, and the outer catch would then end
                                                                      ' the whole pass.
                                                                      SyncLock lviMap
                                                                          lviMap.Add(t.FullName, newLvi)
                                                                      End SyncLock


                                                                      AddLVIToListView(newLvi)

                                                                      ' On the first pass every distinct cell text,
                                                                      ' including the empty group cell, goes into the
                                                                      ' filter box's autocomplete list.
                                                                      If firstRun Then
                                                                          For q As Integer = 0 To lviData.Length - 1
                                                                              If autoColletion.Contains(lviData(q)) = False Then
                                                                                  autoColletion.Add(lviData(q))
                                                                              End If
                                                                          Next
                                                                      End If
                                                                  Next

                                                                  ' Invoke blocks this Task until the UI thread has
                                                                  ' set autocomplete, then the columns and form are
                                                                  ' sized once.
                                                                  If firstRun Then
                                                                      FilterBox.Invoke(Sub()
                                                                                           FilterBox.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                                                                                           FilterBox.AutoCompleteCustomSource = autoColletion
                                                                                           FilterBox.AutoCompleteSource = AutoCompleteSource.CustomSource
                                                                                       End Sub)
                                                                      InvalidateAndResize()
                                                                  End If

                                                                  firstRun = False
                                                                  LastUpdate = Now
                                                              Catch ex As Exception
                                                                  'during shutdown this occasionally gets a lviMap variable disposed error and
                                                                  'can more or less be trapped here
                                                              Finally
                                                                  ' Pulse has no waiting thread to wake here; Exit is
                                                                  ' what lets the next pass take the lock.
                                                                  Monitor.Pulse(lock)
                                                                  Monitor.Exit(lock)

                                                              End Try
                                                          End If
                                                      End If
                                                  End Sub))

                    ' The Task runs on the default scheduler, so TaskLock can be released at once
                    ' without waiting for the pass.
                    runTask.Start()
                End If

            Catch ex As Exception
            Finally
                ' Releasing here on every path stops one failed tick from blocking all later ones.
                Monitor.Pulse(TaskLock)
                Monitor.Exit(TaskLock)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' From another thread the add is queued with BeginInvoke, and the ListView check stops an item
    ''' that already belongs to a list from being added twice. The direct branch has no check, so
    ''' callers on the UI thread must add each row only once after clearing.
    ''' </summary>
    Protected Sub AddLVIToListView(lvi As ListViewItem)
        If lvTagList.InvokeRequired Then
            lvTagList.BeginInvoke(Sub() If lvi.ListView Is Nothing Then lvTagList.Items.Add(lvi))
        Else
            lvTagList.Items.Add(lvi)
        End If
    End Sub

    ''' <summary>
    ''' Copies the rows under the lock so DoFilter can loop over them while the update Task keeps
    ''' adding to the map.
    ''' </summary>
    Private Function SnapshotMap() As List(Of ListViewItem)
        SyncLock lviMap
            Return lviMap.Values.ToList()
        End SyncLock
    End Function

    ''' <summary>
    ''' Only the ListView is cleared; lviMap still holds every row.
    ''' </summary>
    Protected Sub ClearListView()
        If lvTagList.InvokeRequired Then
            lvTagList.BeginInvoke(Sub() lvTagList.Items.Clear())
        Else
            lvTagList.Items.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Undoes the half transparency set on Deactivate.
    ''' </summary>
    Private Sub frmTagViewer_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        Me.Opacity = 1
    End Sub

    ''' <summary>
    ''' Only the main viewer fades when it loses focus; a monitor stays fully opaque.
    ''' </summary>
    Private Sub frmTagViewer_Deactivate(sender As Object, e As EventArgs) Handles Me.Deactivate
        If bIsMonitor = False Then
            Try
                'on some systems hide screen combines with this results in deactivate being 
                'fired instantly followed by activation 
                Me.Opacity = 0.5
            Catch ex As Exception

            End Try
        End If
    End Sub

    Private Sub frmTagViewer_Resize(sender As Object, e As EventArgs) Handles Me.Resize

    End Sub

    ''' <summary>
    ''' Starting the timer here means the first update pass runs after the form has loaded.
    ''' </summary>
    Protected Overridable Sub frmTagViewer_Load(sender As Object, e As EventArgs) Handles Me.Load
        Enable_Handler()
    End Sub

#End Region

    ''' <summary>
    ''' The row's Tag holds the FullName, so the full name is copied, not the short name shown in
    ''' the list.
    ''' </summary>
    Private Sub CopyTagToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CopyTagToolStripMenuItem.Click
        'copy tag name to clip board
        If lvTagList.SelectedItems.Count > 0 Then
            Clipboard.SetText(lvTagList.SelectedItems.Item(0).Tag)
        End If
    End Sub

    ''' <summary>
    ''' The context menu is opened by hand on right-click, placed from the click position.
    ''' </summary>
    Private Sub lvTagList_Click(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles lvTagList.MouseClick
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ContextMenuStrip1.Show(Me.PointToScreen(e.Location))
        End If
    End Sub

    ''' <summary>
    ''' The first selected row's FullName is the dragged data, offered as a copy.
    ''' </summary>
    Private Sub lvTagList_DoDragDrop(sender As Object, e As System.Windows.Forms.ItemDragEventArgs) Handles lvTagList.ItemDrag
        If lvTagList.SelectedItems.Count > 0 Then
            lvTagList.DoDragDrop(lvTagList.SelectedItems(0).Tag, Windows.Forms.DragDropEffects.Copy)
        End If
    End Sub

    Private Sub frmTagViewer_DragDrop(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop, lvTagList.DragDrop

    End Sub

    ''' <summary>
    ''' Double buffering is set right after the controls exist and before the timer starts in Load.
    ''' </summary>
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        DoubleBuffering(lvTagList, True)

        Me.TopLevel = True

    End Sub

    ''' <summary>
    ''' Filled only during the first update pass and then handed to FilterBox as its custom
    ''' autocomplete source.
    ''' </summary>
    Private autoColletion As New AutoCompleteStringCollection
    ''' <summary>
    ''' One monitor is created and reused until disposed; only the first selected row is added to
    ''' it.
    ''' </summary>
    Protected Overridable Sub AddToMonitorToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AddToMonitorToolStripMenuItem.Click
        'make another copy of tagViewer and show as monitor that 
        'loads a single tag as its key
        'register the event handler so any updated values are reflected in the monitor 
        'make it visible
        If MonitorForm Is Nothing OrElse MonitorForm.IsDisposed = True Then
            MonitorForm = New frmTagViewer
            MonitorForm.ShowAsMonitor(Me)
        End If
        If lvTagList.SelectedItems.Count >= 1 Then
            MonitorForm.AddToMonitorList(lvTagList.SelectedItems.Item(0).Tag)
        End If
    End Sub

    ''' <summary>
    ''' Passes the FullNames of the selected rows to RemoveFromMonitorList, which drops each one
    ''' from the map and the ListView.
    ''' </summary>
    Private Sub RemoveFromMonitorToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RemoveFromMonitorToolStripMenuItem.Click
        If lvTagList.SelectedItems.Count >= 1 Then
            For i As Integer = 0 To lvTagList.SelectedItems.Count - 1
                RemoveFromMonitorList(lvTagList.SelectedItems.Item(i).Tag)
            Next
        End If
    End Sub

    ''' <summary>
    ''' The timer is stopped first so no new pass starts. A pass still running then meets the maps
    ''' set to Nothing, which the catch in TagsUpdated absorbs. Only a main viewer closes and
    ''' disposes its monitor.
    ''' </summary>
    Private Sub Me_Closing() Handles Me.Closing
        Disable_Handler()
        If lviMap IsNot Nothing Then
            lviMap = Nothing
        End If

        If groupMap IsNot Nothing Then
            groupMap = Nothing
        End If

        If MonitorForm IsNot Nothing AndAlso bIsMonitor = False Then
            MonitorForm.Close()
            MonitorForm.Dispose()
        End If


        If MonitorList IsNot Nothing Then
            MonitorList = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Letters and digits typed in the list go to the filter box, and Enter applies it; Handled
    ''' stays False so the ListView still processes the key.
    ''' </summary>
    Private Sub lvTagList_KeyPress(sender As Object, e As KeyPressEventArgs) Handles lvTagList.KeyPress
        Dim c As Char = e.KeyChar
        If Char.IsDigit(c) = True OrElse Char.IsLetter(c) = True Then
            FilterBox.Text += e.KeyChar.ToString
        End If

        If c = ControlChars.Cr Then
            DoFilter()
        End If

        e.Handled = False
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        DoFilter()
    End Sub

    ''' <summary>
    ''' Runs on the UI thread. It clears the list, resets the colours of every row, then re-adds
    ''' either all rows or, with a filter, each row where some cell contains the text without regard
    ''' to case. For filter "tmp" and a row ("", "Tmp1", "5"), cell 1 matches, is shown green, and
    ''' the row is added and counted once.
    ''' </summary>
    Private Sub DoFilter()

        ClearListView() 'get rid of old items so UI doesn't appear frozen 

        Dim filter As String = FilterBox.Text.ToLower

        Dim rows As List(Of ListViewItem) = SnapshotMap()
        For Each l As ListViewItem In rows
            For Each lvsi As ListViewItem.ListViewSubItem In l.SubItems
                lvsi.BackColor = Color.White
                lvsi.ForeColor = Color.Black
            Next
        Next

        ' An empty or whitespace filter restores every row in map order and blanks the result
        ' label.
        If String.IsNullOrWhiteSpace(filter) = True Then
            For Each l As ListViewItem In rows
                AddLVIToListView(l)
            Next
            ResultsLabel.Text = ""

        Else
            Dim found As Integer = 0
            For Each l As ListViewItem In rows
                For i As Integer = 0 To l.SubItems.Count - 1
                    ' Without this, the item's own style would hide the per-cell colours set
                    ' below.
                    l.UseItemStyleForSubItems = False
                    If l.SubItems(i).Text.ToLower.Contains(filter) = True Then
                        l.SubItems(i).BackColor = Color.FromArgb(39, 174, 96)
                        l.SubItems(i).ForeColor = Color.White
                        AddLVIToListView(l)
                        found += 1
                        ' Stops at the first matching cell so a row is added and counted only
                        ' once.
                        Exit For
                    End If
                Next
            Next
            ResultsLabel.Text = $"{found} items found!"
        End If

        InvalidateAndResize()
    End Sub

    ''' <summary>
    ''' Calls itself on the UI thread with a blocking Invoke when needed. Widths of -2 and -1 make
    ''' the ListView size each column to its header or to its contents, and the result is held
    ''' between 150 and 250. For sized widths of 90, 300 and 180 this gives 150, 250 and 180, and
    ''' the form width becomes 580 + 50 = 630.
    ''' </summary>
    Private Sub InvalidateAndResize()
        If lvTagList.InvokeRequired = True Then
            lvTagList.Invoke(Sub()
                                 InvalidateAndResize()
                             End Sub)
        Else
            Dim sz As Drawing.Rectangle = Screen.PrimaryScreen.Bounds
            ' The form can never grow beyond the primary screen's size.
            Me.MaximumSize = sz.Size
            Dim int As Integer = 0
            For Each c In lvTagList.Columns
                c.Width = If(sz.Width < 1000, -2, -1) 'resize when screen is < 1000!
                If c.Width < 150 Then
                    c.Width = 150
                End If

                If c.Width > 250 Then
                    c.Width = 250
                End If
                int += c.Width
            Next
            Me.Width = int + 50
        End If
    End Sub

    ''' <summary>
    ''' Emptying the box first makes DoFilter take its show-all branch.
    ''' </summary>
    Private Sub ClearFilter()
        FilterBox.Text = ""
        DoFilter()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ClearFilter()
    End Sub

    ''' <summary>
    ''' In the filter box, Enter applies the filter and Escape clears it.
    ''' </summary>
    Private Sub HandleFilterBoxKeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles FilterBox.KeyUp
        If e.KeyCode = Keys.Enter Then
            DoFilter()
            e.Handled = True
        End If

        If e.KeyCode = Keys.Escape Then
            ClearFilter()
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Runs on a double-click or the Write menu item, only when exactly one row is selected. The
    ''' dialog opens only if the awaited permission check passes, and it gets the host and port from
    ''' the connection handler for localhost on port 19336 along with the row's FullName.
    ''' </summary>
    Protected Overridable Async Sub lvTagList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvTagList.DoubleClick, WriteTagToolStripMenuItem.Click
        Dim tagName As String = ""
        If lvTagList.SelectedItems.Count = 1 Then
            tagName = lvTagList.SelectedItems.Item(0).Tag
            If Await LoginScreen.HasPermissions("EditTagValueFromHMI", Me) Then
                Dim writeDialog As New CytaLio.WriteSingleTag With {.TopLevel = True}
                writeDialog.DisplayForm(DSEConnectionHandler.getInstance("localhost", 19336).Host, DSEConnectionHandler.getInstance("localhost", 19336).Port, tagName, Me)
            End If
        End If
    End Sub
End Class
