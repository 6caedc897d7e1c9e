' Shows a work order as pages in a web view inside a display control, picking the work order from
' the parsed value of a watched tag and fetching its page list from a local HTTP service.
' UpdateDisplay reads the tag; when the value changes and the browser is ready,
' UpdateActiveWorkOrder downloads the definition, NavigatePage loads a page into WorkOrderWebView,
' and UpdateNavigation sets the back, forward and expand buttons. These steps share
' activeWorkOrder, activeWorkOrderDefinition and activePage, with "N/A" in activeWorkOrder meaning
' nothing is loaded. Nothing is fetched or navigated until reloadAvailable turns on, five seconds
' after the browser core initializes. Save, Create and CreationFields turn the control into a
' one-row DataTable and back, which the expand button also uses to clone it into a modal window.
Imports System.Net.Http
Imports AlveZa.FenbeTro.WorkOrder.Models
Imports SeldaVex.Extensions
Imports Microsoft.Web.WebView2.WinForms
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Public Class BeltadorWorkOrderDisplay
    Inherits BeltadorLabel
    Protected sWatchTag As String = ""

    ''' <summary>
    ''' The tag whose value names the work order; the setter drops the old tag from TagMap before
    ''' registering the new one, so a control never watches two work order tags at once.
    ''' </summary>
    Public Property WatchTag As String
        Get
            Return sWatchTag
        End Get
        Set(ByVal value As String)
            TagMap.Remove(sWatchTag)
            sWatchTag = value
            Me.AddTag(sWatchTag)
        End Set
    End Property

    ''' <summary>
    ''' Guards UpdateDisplay so overlapping refreshes are skipped rather than queued.
    ''' </summary>
    Private UpdateLock = New Object()
    ''' <summary>
    ''' "N/A" is the sentinel for no work order; UpdateDisplay compares it against the parsed tag
    ''' value to decide when a new fetch is due.
    ''' </summary>
    Private activeWorkOrder As String = "N/A"
    ''' <summary>
    ''' Stays False until five seconds after the browser core initializes; until then the label
    ''' reads "Loading..." and no fetch or navigation happens.
    ''' </summary>
    Private reloadAvailable As Boolean = False
    Private activeWorkOrderDefinition As WorkOrderDefinition = Nothing
    ''' <summary>
    ''' Number of the shown page as given by the work order definition, not an index into Pages; -1
    ''' means the page view was loaded without a page number.
    ''' </summary>
    Private activePage As Integer = -1
    ''' <summary>
    ''' The modal window opened by the expand button, kept so ToggleWebView can close it when the
    ''' work order goes away.
    ''' </summary>
    Private frmExpandedView As Form = Nothing

    Public Sub New()
        ' Set on both sides of InitializeComponent so scaling is None whatever that call assigns.
        AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        InitializeComponent()
        AutoScaleMode = System.Windows.Forms.AutoScaleMode.None

        ' Starts browser setup without awaiting it, so the constructor returns before the web view
        ' is ready.
        CoreWebView2Setup()
    End Sub

    Public Overrides Property TextFont() As Font
        Get
            Return MyBase.TextFont
        End Get
        Set(value As Font)
            ' Keeps the placeholder label in the same font as the control text.
            MyBase.TextFont = value

            If DisabledLabel IsNot Nothing Then
                DisabledLabel.Font = value
            End If
        End Set
    End Property

    Private Async Sub CoreWebView2InitilizationComplete_Handler()
        ' The extra five-second wait is what delays reloadAvailable; loads requested before it
        ' ends are left to the next UpdateDisplay.
        Await Task.Delay(5000)

        reloadAvailable = True
    End Sub

    Private Async Sub CoreWebView2Setup()
        ' Nothing for all three arguments asks for the default browser folder, user data folder
        ' and environment options.
        Dim CoreWebView2Environment = Await Microsoft.Web.WebView2.Core.CoreWebView2Environment.CreateAsync(Nothing, Nothing, Nothing)
        Dim CoreWebView2ControllerOptions = CoreWebView2Environment.CreateCoreWebView2ControllerOptions
        ' Lets the host window see input before the web page does.
        CoreWebView2ControllerOptions.AllowHostInputProcessing = True

        ' Subscribed before EnsureCoreWebView2Async so the completion event cannot be missed.
        AddHandler WorkOrderWebView.CoreWebView2InitializationCompleted, AddressOf CoreWebView2InitilizationComplete_Handler

        Await WorkOrderWebView.EnsureCoreWebView2Async(CoreWebView2Environment, CoreWebView2ControllerOptions)
    End Sub


#Region "Control Actions"
    ''' <summary>
    ''' The flag under EventAddLock makes a second call a no-op, so the navigation and expand
    ''' buttons never get duplicate click handlers that would fire twice.
    ''' </summary>
    Protected Overrides Sub AddAllHandlers()
        MyBase.AddAllHandlers()
        SyncLock EventAddLock
            If AdditionalEventsAdded Then Exit Sub
            AddHandler NavBackBtn.Click, AddressOf NavBackBtn_Click
            AddHandler NavForwardBtn.Click, AddressOf NavForwardBtn_Click
            AddHandler ExpandBtn.Click, AddressOf ExpandBtn_Click
            AdditionalEventsAdded = True
        End SyncLock
    End Sub

    ''' <summary>
    ''' Mirrors AddAllHandlers: handlers are only removed when the flag says they were added, then
    ''' the flag is reset so they can be added again.
    ''' </summary>
    Protected Overrides Sub ClearAllHandlers()
        MyBase.ClearAllHandlers()
        SyncLock EventAddLock
            If Not AdditionalEventsAdded Then Exit Sub
            RemoveHandler NavBackBtn.Click, AddressOf NavBackBtn_Click
            RemoveHandler NavForwardBtn.Click, AddressOf NavForwardBtn_Click
            RemoveHandler ExpandBtn.Click, AddressOf ExpandBtn_Click
            AdditionalEventsAdded = False
        End SyncLock
    End Sub
#End Region

#Region "Drawing methods"
    Protected Overrides Sub UpdateDisplay()
        If Disposing Then Return

        ' TryEnter rather than SyncLock: if another refresh is running, this call returns at once.
        If System.Threading.Monitor.TryEnter(UpdateLock) Then
            Try
                ' The watched tag is parsed into a work order string; a null result means the tag
                ' has no usable value.
                Dim workOrder = RegularExpression.Parse(Me.sWatchTag, Nothing)?.ToString()

                ' The placeholder text tells the user whether the browser is still starting or
                ' simply has nothing to show.
                If reloadAvailable Then
                    SetDisableLabelText("No Active Work Order")
                Else
                    SetDisableLabelText("Loading...")
                End If

                'We should reset the "last set" variables so a reload can occur if something should change.
                If String.IsNullOrEmpty(activeWorkOrder) OrElse activeWorkOrder.Equals("N/A") OrElse (String.IsNullOrEmpty(workOrder) OrElse workOrder.Equals("N/A")) AndAlso (Not Editing AndAlso WorkOrderWebView.Visible) Then
                    ToggleWebView(False)
                    activeWorkOrderDefinition = Nothing
                    ' Only a null tag value resets to "N/A"; an empty string leaves the previous
                    ' work order name in place.
                    If workOrder Is Nothing Then activeWorkOrder = "N/A"
                End If

                If activeWorkOrder IsNot Nothing Then
                    If workOrder IsNot Nothing Then
                        ' A fetch starts only when the tag names a different work order than the
                        ' loaded one; before reloadAvailable the change is ignored and is picked
                        ' up by a later refresh.
                        If Not activeWorkOrder.Equals(workOrder) AndAlso reloadAvailable Then
                            'We're going to consider this a fresh update so we can allow another page view.
                            activeWorkOrder = workOrder

                            UpdateActiveWorkOrder()
                        End If
                    End If
                End If
            Catch ex As Exception

            Finally
                ' Pulse wakes any thread waiting on the lock before it is released; exceptions
                ' above are swallowed so the lock is always freed here.
                System.Threading.Monitor.Pulse(UpdateLock)
                System.Threading.Monitor.Exit(UpdateLock)
            End Try
        End If
    End Sub

    Private Sub SetDisableLabelText(ByVal text As String)
        ' Skipping an unchanged text avoids a cross-thread Invoke and a repaint on every refresh.
        If Not DisabledLabel.Text.Equals(text) Then
            If DisabledLabel.InvokeRequired Then
                ' Invoke blocks until the UI thread has applied the text.
                DisabledLabel.Invoke(Sub() SetDisableLabelText(text))
            Else
                DisabledLabel.Text = text
            End If
        End If
    End Sub

    Private Sub ToggleWebView(ByVal state As Boolean)
        If WorkOrderWebView.InvokeRequired Then
            WorkOrderWebView.Invoke(Sub() ToggleWebView(state))
        Else
            Try
                ' The web view and the placeholder panel are always shown as opposites.
                If state Then
                    WorkOrderWebView.Visible = True
                    DisabledPanel.Visible = False
                Else
                    WorkOrderWebView.Visible = False
                    DisabledPanel.Visible = True

                    If frmExpandedView IsNot Nothing Then
                        ' Losing the work order also closes any expanded copy, which runs
                        ' Form_Close cleanup.
                        frmExpandedView.Close()
                    End If
                End If

                ' Button states depend on which view is showing, so they are recomputed after
                ' every toggle.
                UpdateNavigation()
            Catch ex As Exception

            End Try
        End If
    End Sub
#End Region

    Private Function BuildExpandedForm() As Form
        Dim ret = New Form()
        ' The window is 70% of the main screen in each direction, e.g. a 1920x1080 main screen
        ' gives 1344x756, and MaximumSize keeps it from growing past that.
        Dim size = New Size(frmMainScreen.getInstance().Width * 0.7, frmMainScreen.getInstance().Height * 0.7)
        ret.MaximumSize = size
        ret.Size = size
        ret.AutoScroll = True
        ret.Name = "Work Order Display"
        AddHandler ret.FormClosed, AddressOf Form_Close
        AddHandler ret.Load, Sub(sender, e)
                                 Dim f = DirectCast(sender, Form)
                                 f.MaximizeBox = False
                                 f.MinimizeBox = False
                             End Sub

        ' The expanded view is a fresh copy built from this control's saved settings, so it
        ' watches the same tag but holds its own fetch and page state.
        Dim dispObject As BeltadorWorkOrderDisplay = Create(Save)
        dispObject.Name = $"ExpandedWorkOrderDisplay-{Guid.NewGuid.ToString}"
        ' The copy is subscribed to tag updates directly; Form_Close removes this subscription
        ' when the window closes.
        AddHandler TagHandler.GetInstance.TagValueUpdatedEvent, AddressOf dispObject.UpdateValues
        dispObject.Editing = False
        ' Hiding the expand button on the copy stops an expanded view from opening another.
        dispObject.HideExpandButton()
        dispObject.Dock = DockStyle.Fill
        dispObject.Location = New Point(0, 0)
        ret.Controls.Add(dispObject)
        ret.FormBorderStyle = FormBorderStyle.FixedToolWindow
        ret.StartPosition = FormStartPosition.CenterParent
        Return ret
    End Function

    Private Sub Form_Close(sender As Object, e As EventArgs)
        Try
            Dim f = DirectCast(sender, Form)

            ' Only the first child is treated as the display copy, matching the single control
            ' BuildExpandedForm adds; it is unsubscribed before disposal so tag updates stop
            ' reaching it.
            If f.Controls.Count > 0 Then
                If TypeOf f.Controls.Item(0) Is DisplayObject Then
                    With DirectCast(f.Controls.Item(0), DisplayObject)
                        RemoveHandler TagHandler.GetInstance.TagValueUpdatedEvent, AddressOf .UpdateValues
                        .Dispose()
                    End With
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Async Sub UpdateActiveWorkOrder()
        ' Captures the work order being requested so a reply can be dropped if the tag moved on
        ' while the request was in flight.
        Dim requestedWorkOrder = activeWorkOrder
        Try
            Using client = New HttpClient()
                ' Asks the service for the work order's page list; host and port come from the
                ' connection handler, with localhost:19336 passed as its defaults.
                Dim result = Await client.GetStringAsync(New Uri($"http://{DSEConnectionHandler.getInstance("localhost", 19336).Host}:{DSEConnectionHandler.getInstance("localhost", 19336).Port}/WorkOrder?ACTION=LIST&WorkOrder={Uri.EscapeDataString(requestedWorkOrder)}"))
                ' A stale reply returns here without touching the definition or the web view.
                If Not requestedWorkOrder.Equals(activeWorkOrder) Then Return

                activeWorkOrderDefinition = Nothing
                Try
                    ' A reply without braces leaves activeWorkOrderDefinition empty. A missing
                    ' "Pages" field throws here and is swallowed the same way.
                    If result.Contains("{") AndAlso result.Contains("}") Then
                        Dim parsedJson = JToken.Parse(result)

                        'Remove the "Elements" field so it doesn't get pulled in by the deserialization.
                        For Each page In parsedJson("Pages")
                            page("Elements").Replace(Nothing)
                        Next

                        activeWorkOrderDefinition = JsonConvert.DeserializeObject(Of WorkOrderDefinition)(parsedJson.ToString())
                    End If
                Catch ex As Exception

                End Try
            End Using

            If activeWorkOrderDefinition IsNot Nothing Then
                ' Opens the first page in the definition's order; an empty Pages list throws here
                ' and lands in the last catch, leaving the view unchanged.
                NavigatePage(activeWorkOrderDefinition.Pages(0).Number)
            Else
                ' Without a definition the work order is still shown, using the page request that
                ' carries no page number.
                NavigatePage(-1)
            End If
        Catch ex As Exception When TypeOf ex Is HttpRequestException OrElse TypeOf ex Is TaskCanceledException
            ' On a network error or timeout the name reverts to "N/A", which makes the next
            ' UpdateDisplay see a change and retry; a newer request is left alone.
            If requestedWorkOrder.Equals(activeWorkOrder) Then activeWorkOrder = "N/A"
        Catch ex As Exception

        End Try
    End Sub

    Private Sub NavigatePage(ByVal pageNumber As Integer)
        activePage = pageNumber

        ' -1 or a missing definition loads the work order without a Page parameter.
        If activeWorkOrderDefinition Is Nothing OrElse pageNumber = -1 Then
            SetWebViewSource(New Uri($"http://{DSEConnectionHandler.getInstance("localhost", 19336).Host}:{DSEConnectionHandler.getInstance("localhost", 19336).Port}/WorkOrder?ACTION=PAGE&WorkOrder={Uri.EscapeDataString(activeWorkOrder)}&Style=hmi-display"))
        Else
            ' A numbered page is loaded only when exactly one page has that number; otherwise the
            ' web view keeps its current page, though activePage has already changed.
            If activeWorkOrderDefinition.Pages.Where(Function(p) p.Number = pageNumber).Count = 1 Then
                SetWebViewSource(New Uri($"http://{DSEConnectionHandler.getInstance("localhost", 19336).Host}:{DSEConnectionHandler.getInstance("localhost", 19336).Port}/WorkOrder?ACTION=PAGE&WorkOrder={Uri.EscapeDataString(activeWorkOrder)}&Page={activePage}&Style=hmi-display"))
            End If
        End If

        UpdateNavigation()
    End Sub

    Private Sub UpdateNavigation()
        If Me.DisplayPanel IsNot Nothing Then
            If DisplayPanel.InvokeRequired Then
                DisplayPanel.Invoke(Sub() UpdateNavigation())
            Else
                ' Expanding only makes sense when a work order is loaded.
                If String.IsNullOrEmpty(activeWorkOrder) OrElse activeWorkOrder.Equals("N/A") Then
                    ExpandBtn.Enabled = False
                Else
                    ExpandBtn.Enabled = True
                End If

                If activePage = -1 OrElse activeWorkOrderDefinition Is Nothing Then
                    NavForwardBtn.Enabled = False
                    NavBackBtn.Enabled = False
                Else
                    ' Buttons follow the page's position in Pages, not its number: with three
                    ' pages, index 0 allows only forward and index 2 allows only back.
                    Dim activeIndex = activeWorkOrderDefinition.Pages.IndexOf(activeWorkOrderDefinition.Pages.FirstOrDefault(Function(p) p.Number = activePage))

                    If activeIndex >= activeWorkOrderDefinition.Pages.Count - 1 Then
                        NavForwardBtn.Enabled = False
                    Else
                        NavForwardBtn.Enabled = True
                    End If

                    If activeIndex <= 0 Then
                        NavBackBtn.Enabled = False
                    Else
                        NavBackBtn.Enabled = True
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub SetWebViewSource(ByVal uri As Uri)
        If Me.DisplayPanel IsNot Nothing Then
            If DisplayPanel.InvokeRequired Then
                ' BeginInvoke queues the navigation without making the calling thread, often the
                ' async fetch, wait for the UI thread.
                DisplayPanel.BeginInvoke(Sub() SetWebViewSource(uri))
            Else
                ' Navigating needs a live handle on an undisposed control; CoreWebView2 access
                ' errors are swallowed below.
                If WorkOrderWebView.IsHandleCreated AndAlso Not Disposing AndAlso Not IsDisposed Then
                    Try
                        ' The web view is made visible even before reloadAvailable, but a page is
                        ' only requested once it is set.
                        ToggleWebView(True)

                        If reloadAvailable Then
                            WorkOrderWebView.CoreWebView2.Navigate(uri.AbsoluteUri)
                        End If
                    Catch ex As Exception

                    End Try
                End If
            End If
        End If
    End Sub

    Private Sub SetVisible(ByVal visibility As Boolean)
        If InvokeRequired Then
            BeginInvoke(Sub() SetVisible(visibility))
        Else
            ' In edit mode a hidden control stays visible and turns magenta so it can still be
            ' found and edited.
            If ControlHandler.GetInstance.EditMode Then
                If visibility = False Then
                    Me.Visible = True
                    Me.BackgroundColor = Color.Magenta
                End If
            Else
                Me.Visible = visibility
            End If
        End If
    End Sub

    Public Overrides Function Save() As DataTable
        ' Starts from the default row in CreationFields, so any column not set here, such as
        ' Alignment, keeps its default.
        Dim tbl As DataTable = BeltadorWorkOrderDisplay.CreationFields
        tbl.Rows(0).SetField("controltype", "BeltadorWorkOrderDisplay")
        tbl.Rows(0).SetField("name", Me.Name)
        tbl.Rows(0).SetField("parent", Me.ParentDisplayObject.Name)
        tbl.Rows(0).SetField("x", Me.Location.X)
        tbl.Rows(0).SetField("y", Me.Location.Y)
        tbl.Rows(0).SetField("zorder", Me.ZOrder)
        tbl.Rows(0).SetField("width", Me.Width)
        tbl.Rows(0).SetField("height", Me.Height)
        tbl.Rows(0).SetField("InFront", Me.InFront)
        tbl.Rows(0).SetField("backgroundcolor", Me.BackgroundColor.ToArgb)
        tbl.Rows(0).SetField("foregroundcolor", Me.ForegroundColor.ToArgb)
        tbl.Rows(0).SetField("takeparentcolors", Me.TakeParentColors)
        tbl.Rows(0).SetField("BorderStyle", CInt(Me.DisplayBorderStyle))
        Dim tags = New Text.StringBuilder
        ' Tags are stored as one string with a trailing semicolon after each, e.g. "A;B;".
        For Each k In Me.dTagMap.Keys.ToList
            tags.Append(k + ";")
        Next
        tbl.Rows(0).SetField("tags", tags.ToString)
        tbl.Rows(0).SetField("tagfor_WatchTag", WatchTag)
        ' For the normal font, we want to save family, style, and size
        tbl.Rows(0).SetField("font_family", Me.TextFont.FontFamily.Name)
        tbl.Rows(0).SetField("font_style", CInt(Me.TextFont.Style))
        tbl.Rows(0).SetField("font_size", Me.TextFont.Size)
        tbl.Rows(0).SetField("StyleName", StyleName)
        Return tbl
    End Function

    Public Shared Shadows Function Create(ByVal values As DataTable) As DisplayObject
        Dim new_display_obj As New BeltadorWorkOrderDisplay
        ' The control type is used as the style name until a StyleName column overrides it.
        new_display_obj.StyleName = values.Rows(0).Item("controltype")

        For Each column As DataColumn In values.Columns
            ' DBNull cells are skipped, leaving the constructor's defaults in place.
            If Not TypeOf values.Rows(0).Item(column.ColumnName) Is DBNull Then
                Select Case column.ColumnName
                    Case "name"
                        new_display_obj.Name = values.Rows(0).Item(column.ColumnName)
                    Case "parent"
                        new_display_obj.ParentDisplayObject = ControlHandler.GetInstance.GetDisplayObject(values.Rows(0).Item(column.ColumnName))
                    Case "x"
                        ' Each coordinate keeps the other's current value, so x and y can arrive
                        ' in any order.
                        new_display_obj.Location = New Drawing.Point(values.Rows(0).Item(column.ColumnName), new_display_obj.Location.Y)
                    Case "y"
                        new_display_obj.Location = New Drawing.Point(new_display_obj.Location.X, values.Rows(0).Item(column.ColumnName))
                    Case "zorder"
                        new_display_obj.ZOrder = values.Rows(0).Item(column.ColumnName)
                    Case "width"
                        new_display_obj.Width = values.Rows(0).Item(column.ColumnName)
                    Case "height"
                        new_display_obj.Height = values.Rows(0).Item(column.ColumnName)
                    Case "InFront"
                        new_display_obj.InFront = values.Rows(0).Item(column.ColumnName)
                    Case "tags"
                        ' Empty entries from the trailing semicolon written by Save are dropped.
                        For Each tag As String In CStr(values.Rows(0).Item(column.ColumnName)).Split(";", options:=StringSplitOptions.RemoveEmptyEntries)
                            new_display_obj.AddTag(tag)
                        Next
                    Case "tagfor_WatchTag"
                        new_display_obj.WatchTag = values.Rows(0).Item(column.ColumnName)
                    Case "BorderStyle"
                        new_display_obj.DisplayPanel.BorderStyle = values.Rows(0).Item(column.ColumnName)
                    Case "StyleName"
                        If Not IsDBNull(values.Rows(0).Item("StyleName")) Then new_display_obj.StyleName = values.Rows(0).Item("StyleName")
                    Case "backgroundcolor"
                        new_display_obj.BackgroundColor = Color.FromArgb(CInt(values.Rows(0).Item("backgroundcolor")))
                    Case "foregroundcolor"
                        new_display_obj.ForegroundColor = Color.FromArgb(CInt(values.Rows(0).Item("foregroundcolor")))
                    Case "takeparentcolors"
                        new_display_obj.TakeParentColors = values.Rows(0).Item("takeparentcolors")
                    Case "font_family"
                        ' The font is built when the family column is read, so font_size and
                        ' font_style must also be present and non-null in the same row.
                        new_display_obj.TextFont = New Font(values.Rows(0).Item("font_family").ToString, CSng(values.Rows(0).Item("font_size")), CType(values.Rows(0).Item("font_style"), FontStyle))
                End Select
            End If
        Next
        Return new_display_obj
    End Function
    Public Overrides Sub UpdateTagFields(values As DataTable)
        ' The previous watch tag is removed from the tag map before the new one is set, then the
        ' display refreshes at once.
        MyBase.UpdateTagFields(values)
        Me.dTagMap.Remove(WatchTag)
        Me.WatchTag = values.Rows(0).Item("tagfor_WatchTag")
        Me.UpdateDisplay()
    End Sub
    Public Shared Shadows Function CreationFields() As DataTable
        Dim ret_DataTable As DataTable = New DataTable("DisplayObject")
        ret_DataTable.Columns.Add("controltype")
        ret_DataTable.Columns.Add("name")
        ret_DataTable.Columns.Add("parent")
        ret_DataTable.Columns.Add("x")
        ret_DataTable.Columns.Add("y")
        ret_DataTable.Columns.Add("zorder")
        ret_DataTable.Columns.Add("width")
        ret_DataTable.Columns.Add("height")
        ret_DataTable.Columns.Add("InFront")
        ret_DataTable.Columns.Add("backgroundcolor")
        ret_DataTable.Columns.Add("foregroundcolor")
        ret_DataTable.Columns.Add("takeparentcolors")
        ret_DataTable.Columns.Add("BorderStyle")
        ret_DataTable.Columns.Add("tags")
        ret_DataTable.Columns.Add("tagfor_WatchTag")
        ret_DataTable.Columns.Add("font_family")
        ret_DataTable.Columns.Add("font_style")
        ret_DataTable.Columns.Add("font_size")
        ret_DataTable.Columns.Add("Alignment")
        ret_DataTable.Columns.Add("StyleName")
        ' Defaults in column order; "shouldhavethis" and "needthistoo" are placeholders that Save
        ' overwrites with the real name and parent.
        ret_DataTable.Rows.Add("BeltadorWorkOrderDisplay", "shouldhavethis", "needthistoo", 1, 1, 0, 100, 100, True, Color.White.ToArgb, Control.DefaultForeColor.ToArgb, False, 2, "", "", "Arial", 1, 12, 32, "BeltadorWorkOrderDisplay")
        Return ret_DataTable
    End Function

    Public Overrides Sub SetupContextMenu()
        MyBase.SetupContextMenu()
        ' Detaches the picker click handler subscribed by the base setup.
        RemoveHandler Me.mnuTagPickerToolStripMenuItem.Click, AddressOf mnuTagPickerToolStripMenuItem_Clicked
        ' Text, font auto-size, alignment and style entries don't apply to this control and are
        ' dropped, then leftover separators are tidied.
        mnuContext.Items.Remove(mnuBaseTextToolStripmenuItem)
        mnuContext.Items.Remove(mnuAutoSizeFontMenuItem)
        mnuContext.Items.Remove(mnuAlignmentToolStripMenuItem)
        mnuContext.Items.Remove(mnuStyle)
        Me.CleanUpToolStripSeparators()
    End Sub
    Protected Overrides Sub mnuTagPickerToolStripMenuItem_Clicked(sender As Object, e As EventArgs) Handles mnuTagPickerToolStripMenuItem.Click
        ' Opens the picker in Specific mode; on OK its result table must carry a tagfor_WatchTag
        ' column for UpdateTagFields.
        If FormHandler.getInstance.TagPickerForm.DisplayDialog(Me, frmTagPicker.FormMode.Specific) = DialogResult.OK Then
            UpdateTagFields(FormHandler.getInstance.TagPickerForm.SpecificsResult)
        End If
    End Sub

    Private Sub NavBackBtn_Click(sender As Object, e As EventArgs)
        ' Finds the shown page's position; stepping past either end throws and is swallowed, and
        ' UpdateNavigation normally disables the button at that end.
        Dim activeIndex = activeWorkOrderDefinition.Pages.IndexOf(activeWorkOrderDefinition.Pages.FirstOrDefault(Function(p) p.Number = activePage))

        Try
            NavigatePage(activeWorkOrderDefinition.Pages.Item(activeIndex - 1).Number)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub NavForwardBtn_Click(sender As Object, e As EventArgs)
        Dim activeIndex = activeWorkOrderDefinition.Pages.IndexOf(activeWorkOrderDefinition.Pages.FirstOrDefault(Function(p) p.Number = activePage))

        Try
            NavigatePage(activeWorkOrderDefinition.Pages.Item(activeIndex + 1).Number)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ExpandBtn_Click(sender As Object, e As EventArgs)
        frmExpandedView = BuildExpandedForm()

        ' The modal window is shown through the main screen's Invoke so it opens on the UI thread
        ' over the main screen; ShowDialog blocks until it is closed.
        frmMainScreen.getInstance.Invoke(Sub(ByRef f As Form)
                                             f.TopMost = True
                                             f.StartPosition = FormStartPosition.CenterParent
                                             f.ShowDialog()
                                         End Sub, frmExpandedView)
    End Sub

    Public Sub HideExpandButton()
        ' Marshalled to the UI thread because BuildExpandedForm may call it on a copy from any
        ' thread.
        If DisplayPanel.InvokeRequired Then
            DisplayPanel.Invoke(Sub() HideExpandButton())
        Else
            ExpandBtn.Visible = False
        End If
    End Sub
End Class
