' Holds the main screen's menu handlers, the key routing used in edit mode, and a Work Orders
' submenu built from a remote directory listing. When doMainScreen loads, it adds one Move To
' Screen item per monitor, builds the Work Orders menu, and then hooks the shared Tag.ValueChanged
' event once. After that, every tag change passes through one handler. A catalog-updated tag
' rebuilds the menu on the UI thread, guarded by a busy flag. Per-work-order "-Open" tags open or
' close a work order window, with the last seen value per tag kept in a dictionary under a lock.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.IO
Imports System.Net.Http
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Threading
Imports System.Windows.Forms
Imports DataservAnalytics
Imports AlveZa
Imports AlveZa.BaseClasses
Imports AlveZa.Communications
Imports AlveZa.Components
Imports AlveZa.Components.DataBlocks
Imports AlveZa.Components.Meta
Imports AlveZa.Components.Tags
Imports AlveZa.Components.UOM
Imports AlveZa.Customizations
Imports AlveZa.Global
Imports AlveZa.Security
Imports AlveZa.Security.OrganizationAuthenticator
Imports TorveTro
Imports DataservLookup
Imports DataservManualOperations.ManualOperationFactory
Imports BeltadorMessaging
Imports PriveTra
Imports MibeNix
Imports DataservScanning
Imports JumpListHelpers
Imports Newtonsoft.Json
Imports Microsoft.Web.WebView2.Core
Imports CytaLio
Imports Microsoft.Web.WebView2.WinForms
Imports System.ComponentModel.Design
Imports System.Data
Imports DataservData
Imports BelvaZa

Partial Public Class frmMainScreen : Inherits JumpListMainFormBase

    ' Dynamic Work Orders Menu Variables

    ' Tracks the last observed Open value per WorkOrder (by Tag.FullName).

    ' Work order <-> tag handler hook state

    Private Sub LoadMainScreenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LoadMainScreenToolStripMenuItem.Click
        ToggleEdit()
        ' LoadScreenFromFile drops this call if another screen load is already in progress.
        LoadScreenFromFile(sRunScreenFile)
    End Sub

    Private Sub CrossContainerSelectionToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CrossContainerSelectionToolStripMenuItem.Click
        ' The flag is flipped before the label is built, so turning it on caches the entry
        ' "CrossSelection = True".
        ControlHandler.CrossSelectionEnabled = Not ControlHandler.CrossSelectionEnabled
        ControlHandler.CacheScreenData($"CrossSelection = {ControlHandler.CrossSelectionEnabled}")
        CrossContainerSelectionToolStripMenuItem.Checked = ControlHandler.CrossSelectionEnabled
    End Sub

    Protected Overrides Function ProcessKeyPreview(ByRef msg As System.Windows.Forms.Message) As Boolean
        Dim ret = MyBase.ProcessKeyPreview(msg)
        ' &H101 is the Windows key-up message (WM_KEYUP). Its WParam is the virtual key code,
        ' which is forwarded whatever the edit mode. The base result is returned unchanged.
        If msg.Msg.Equals(&H101) Then
            Dim keycode As Integer = msg.WParam.ToInt32
            Me.ControlHandler.ProcessKeyUp(Me, New KeyEventArgs(CType(keycode, Keys)))
        End If
        Return ret
    End Function

    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, keyData As System.Windows.Forms.Keys) As Boolean

        ' Perform base processing first
        Dim ret = MyBase.ProcessCmdKey(msg, keyData)

        ' keyData carries the modifier bits, so Ctrl+Z arrives as Keys.Z Or Keys.Control and
        ' e.Control is True.
        Dim e = New KeyEventArgs(keyData)
        If e.Handled Then Return ret
        ' Only allow key up and key down events to process once
        If Me.ControlHandler.EditMode Then
            ' lastCmdKey is updated only on key-down, so any key message within 16 ms of the last
            ' processed key-down is skipped. For example, a key-up 10 ms after its key-down is
            ' ignored, while one at 20 ms is processed.
            If (Now - lastCmdKey).TotalMilliseconds > 16 Then
                ' &H100 and &H104 are the Windows key-down and system (Alt) key-down messages.
                If msg.Msg.Equals(&H100) OrElse msg.Msg.Equals(&H104) Then
                    ' Arrows would move the focus before any KeyDown, so the main window's KeyDown gets them here.
                    If e.KeyCode >= Keys.Left AndAlso e.KeyCode <= Keys.Down Then OnKeyDown(New KeyEventArgs(keyData))
                    Me.ControlHandler.ProcessKeyDown(Me, e)
                    lastCmdKey = Now
                    ' A key ProcessKeyDown took (arrows, Ctrl+Z) goes no further, so it acts once.
                    Return ret OrElse e.Handled
                ElseIf msg.Msg.Equals(&H101) Then
                    Me.ControlHandler.ProcessKeyUp(Me, e)
                End If
            End If
        End If

        Return ret
    End Function

    Private Sub GridSizeToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles GridSizeToolStripMenuItem.Click
        ControlHandler.CacheScreenData("Set Grid Size")
        ' The entry is cached before the dialog opens, so it is recorded even if the user cancels.
        Dim sResult As String = InputBox("Grid Size:" & vbNewLine & "(1 is off)", "Edit Mode Grid Size", ControlHandler.GridSize)
        ' An empty result, from Cancel or a blank entry, and any non-numeric text leave the grid
        ' size unchanged.
        If sResult <> "" Then
            If IsNumeric(sResult) Then
                ' Values below 1 become 1. CInt rounds to even, so "2.5" gives 2 and "3.5" gives
                ' 4.
                If CDbl(sResult) < 1 Then sResult = 1
                Me.ControlHandler.GridSize = CInt(sResult)
                FormHandler.getInstance().HMISetting.ApplyUpdate()
            End If
        End If
        ' The label is refreshed on every path, including cancel.
        GridSizeToolStripMenuItem.Text = "Grid Size: " & Me.ControlHandler.GridSize
    End Sub

    Private Sub doMainScreen_Load(sender As Object, e As EventArgs) Handles doMainScreen.Load
        Dim ScreenCount = Screen.AllScreens.Count
        For i = 0 To ScreenCount - 1
            Dim MenuItem = CType(MoveToScreen.DropDownItems.Add("Screen " & CStr(i + 1)), ToolStripMenuItem)
            ' ScreenNum is copied on each pass, so each handler keeps its own number. With two
            ' monitors, the handlers target drop-down indexes 1 and 2.
            Dim ScreenNum = i + 1
            AddHandler MenuItem.Click, New EventHandler(
                Sub(s, evt)
                    CType(MoveToScreen.DropDownItems(ScreenNum), ToolStripMenuItem).Checked = True
                    MoveToScreen.DropDownItems(CInt(ScreenNum)).PerformClick()
                End Sub
            )
        Next

        ' Populate Dynamic Work Orders Menu
        InitializeWorkOrdersMenu()
    End Sub

    ''' <summary>
    ''' Runs at load and again on each catalog refresh, and replaces the whole submenu each time.
    ''' </summary>
    Private Sub InitializeWorkOrdersMenu()
        ' With no File menu, this returns before the tag hook is installed.
        If FileToolStripMenuItem Is Nothing Then Return

        ' Clean up existing menu
        If DynamicWorkOrdersMenu IsNot Nothing AndAlso FileToolStripMenuItem.DropDownItems.Contains(DynamicWorkOrdersMenu) Then
            ' The previous submenu is removed first, so a rebuild does not leave two Work Orders
            ' entries.
            FileToolStripMenuItem.DropDownItems.Remove(DynamicWorkOrdersMenu)
        End If

        DynamicWorkOrdersMenu = New ToolStripMenuItem("Work Orders") With {.Name = "DynamicWorkOrdersToolStripMenuItem"}

        ' This network call runs on the calling thread. Any failure gives an empty list, and the
        ' menu then shows the placeholder.
        Dim files = GetRemoteWorkOrderFiles()
        For Each fi In files
            ' Both the caption and Tag are the file name without its extension, so "Pump7.xml"
            ' becomes "Pump7".
            Dim workOrderName As String = IO.Path.GetFileNameWithoutExtension(fi.Name)

            If Not String.IsNullOrWhiteSpace(workOrderName) Then
                ' Add the dynamic item to the new sub-menu
                Dim workOrderItem As New ToolStripMenuItem(workOrderName) With {.Tag = workOrderName}
                AddHandler workOrderItem.Click, AddressOf OpenWorkOrder
                DynamicWorkOrdersMenu.DropDownItems.Add(workOrderItem)
            End If
        Next

        If DynamicWorkOrdersMenu.DropDownItems.Count = 0 Then
            ' The disabled placeholder keeps the submenu from appearing empty.
            DynamicWorkOrdersMenu.DropDownItems.Add(New ToolStripMenuItem("(No Work Orders Found)") With {.Enabled = False})
        End If

        ' Insert right below Manual Operations
        Dim indexOfManOps As Integer = FileToolStripMenuItem.DropDownItems.IndexOf(ManualOperationsToolStripMenuItem)
        ' If Manual Operations is not in the File drop-down, the submenu is appended at the end.
        If indexOfManOps >= 0 Then
            FileToolStripMenuItem.DropDownItems.Insert(indexOfManOps + 1, DynamicWorkOrdersMenu)
        Else
            FileToolStripMenuItem.DropDownItems.Add(DynamicWorkOrdersMenu)
        End If

        ' Hooking after the first build means tag triggers start only once the menu exists.
        EnsureWorkOrderTagTriggerHooked()
    End Sub

    Private Sub EnsureWorkOrderTagTriggerHooked()
        ' Tag.ValueChanged is a shared event for all tags, so the flag keeps rebuilds from adding
        ' a second handler.
        If _workOrderTagValueHooked Then Return
        AddHandler AlveZa.Components.Tags.Tag.ValueChanged, AddressOf OnWorkOrderCatalogOrOpenTagValueChanged
        _workOrderTagValueHooked = True
    End Sub

    Private Sub OnWorkOrderCatalogOrOpenTagValueChanged(sender As Object, e As EventArgs)
        ' Event args that are not TagEventArgs, or that carry no tag, are ignored.
        Dim changedTag = TryCast(e, TagEventArgs)?.Tag
        If changedTag Is Nothing Then Return

        ' The catalog tag is matched case-insensitively and handled before the work-order prefix
        ' test.
        If String.Equals(changedTag.FullName, AlveZa.Global.Constants.WorkOrderCatalogIsUpdatedFullName(), StringComparison.OrdinalIgnoreCase) Then
            HandleWorkOrderCatalogIsUpdatedTag(changedTag)
            Return
        End If

        ' Work order open trigger: TAGGROUP::WorkOrder::TAG::<Name>-Open
        Const prefix As String = "TAGGROUP::WorkOrder" & "::TAG::"
        Dim fullName = changedTag.FullName
        If Not fullName.StartsWith(prefix, StringComparison.OrdinalIgnoreCase) Then Return
        If Not fullName.EndsWith("-Open", StringComparison.OrdinalIgnoreCase) Then Return

        ' "TAGGROUP::WorkOrder::TAG::WO1-Open" trims to "WO1-Open" and then to the id "WO1". A
        ' bare "...::TAG::-Open" gives an empty id and returns.
        Dim trimmedName As String = fullName.Substring(prefix.Length)
        Dim workOrderId As String = trimmedName.Substring(0, trimmedName.Length - "-Open".Length)
        If String.IsNullOrWhiteSpace(workOrderId) Then Return

        ' - true: open the work order unless its Edge window is already open
        ' - false: close Edge if the previous value was true
        Dim currentOpen As Boolean = changedTag.Value IsNot Nothing AndAlso True.Equals(changedTag.Value)

        ' Only a boxed Boolean True counts as open. The string "True" or the number 1 gives False.
        Dim hadPrevious As Boolean
        Dim previousOpen As Boolean
        ' The previous value is read and the new one stored in one locked step, so concurrent
        ' events for the same tag each see a consistent predecessor. The value is stored even when
        ' no action follows.
        SyncLock _workOrderOpenTagEdgeLock
            hadPrevious = _workOrderOpenLastOpenByFullName.TryGetValue(fullName, previousOpen)
            _workOrderOpenLastOpenByFullName(fullName) = currentOpen
        End SyncLock

        If currentOpen Then
            ' True opens the work order only when WorkOrderHandler reports no window open.
            ' Otherwise nothing happens.
            If Not WorkOrderHandler.IsWorkOrderEdgeWindowOpen() Then
                QueueWorkOrderOpenFromTrigger(workOrderId)
                Return
            End If
        ElseIf hadPrevious Then
            If previousOpen Then
                WorkOrderHandler.TryKillTrackedWorkOrderEdgeWhenOpenTagCleared(workOrderId)
            End If
        End If
    End Sub

    Private Sub HandleWorkOrderCatalogIsUpdatedTag(t As AlveZa.Components.Tags.Tag)
        ' Convert.ToString of Nothing is "", so an unset value never matches. A Boolean True or
        ' the string "true" both match. While a refresh is pending, further triggers are dropped.
        If Not _workOrderCatalogRefreshBusy AndAlso String.Equals(Convert.ToString(t.Value).ToUpperInvariant(), "TRUE") Then
            _workOrderCatalogRefreshBusy = True
            Dim mainScreen As frmMainScreen = getInstance()
            If mainScreen IsNot Nothing AndAlso mainScreen.InvokeRequired Then
                Try
                    ' BeginInvoke returns at once, and the flag is cleared in
                    ' RunWorkOrderCatalogRefreshFromTag's Finally. If queuing throws, the flag is
                    ' cleared here so a later trigger can retry.
                    mainScreen.BeginInvoke(New Action(Sub() RunWorkOrderCatalogRefreshFromTag(t)))
                Catch ex As Exception
                    _workOrderCatalogRefreshBusy = False
                End Try
            Else
                ' This runs directly when already on the UI thread or when there is no form
                ' instance.
                RunWorkOrderCatalogRefreshFromTag(t)
            End If
        End If
    End Sub

    Private Sub RunWorkOrderCatalogRefreshFromTag(t As AlveZa.Components.Tags.Tag)
        Try
            InitializeWorkOrdersMenu()
        Finally
            Try
                ' Writes False back to the trigger tag even if the rebuild threw, so a later True
                ' fires the refresh again. A failed write is ignored.
                Me.DSEConnectionHandler.Write("GET /Write?WriteStyle=KEYPAIR&" & t.FullName & "=False")
            Catch ex As Exception
            End Try
            ' The busy flag is cleared last, after the reset write.
            _workOrderCatalogRefreshBusy = False
        End Try
    End Sub

    Private Sub QueueWorkOrderOpenFromTrigger(workOrderId As String)
        Dim mainScreen As frmMainScreen = getInstance()
        ' With no form instance, the open request is dropped.
        If mainScreen Is Nothing Then Return
        If mainScreen.InvokeRequired Then
            ' The open is marshalled to the UI thread and not awaited, so the tag handler returns
            ' at once.
            mainScreen.BeginInvoke(New Action(Sub() LoadAndShowWorkOrder(workOrderId)))
            Return
        End If
        LoadAndShowWorkOrder(workOrderId)
    End Sub

    Private Function GetRemoteWorkOrderFiles() As List(Of FileInfo)
        ' Any failure, whether network, parse or deserialize, returns this empty list.
        Dim result As New List(Of FileInfo)
        Try
            ' Asks the service for the WorkOrders folder under its configuration-data path token.
            ' host and port are used as they are, with no localhost fallback.
            Dim url As String = $"http://{host}:{port}/GETDIRECTORYINFO?PATH=%%SPECIAL::CONFIGURATIONDATAPATH%%WorkOrders\&TYPE=System"
            Dim responseSet As New DataSet()
            ' The schema types ResponseStatus as an int before the read, so it prints as "1" on
            ' success.
            responseSet.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""DataServ_Response"">    <xs:complexType>      <xs:sequence>        <xs:element name=""Response"">          <xs:complexType>            <xs:sequence>              <xs:element name=""OriginalRequest"" type=""xs:string"" />              <xs:element name=""RequestGUID"" type=""xs:string"" />              <xs:element name=""ResponseStatus"" type=""xs:int"" />              <xs:element name=""ObjectClass"" type=""xs:string"" nillable=""true"" />              <xs:element name=""ObjectVersion"" type=""xs:decimal"" nillable=""true"" />              <xs:element name=""ObjectData"" type=""xs:string"" />              <xs:element name=""ObjectCompressed"" type=""xs:boolean"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))
            responseSet.ReadBeltadorEngineXML(url)
            ' Only a response with a first row whose status is 1 is used.
            If responseSet.Tables.Contains("Response") AndAlso responseSet.Tables("Response").Rows.Count > 0 AndAlso responseSet.Tables("Response").Rows(0)("ResponseStatus").ToString() = "1" Then
                ' ObjectData is a base64 serialized object. TryCast yields Nothing if it is not a
                ' List(Of FileInfo).
                Dim fileList As List(Of FileInfo) = TryCast(AlveZa.Global.Functions.DeserializeFromBase64(responseSet.Tables("Response").Rows(0)("ObjectData").ToString()), List(Of FileInfo))
                If fileList IsNot Nothing Then
                    ' Null entries and non-.xml files are dropped, and the rest are sorted by name
                    ' ignoring case, so "b.xml" and "A.XML" become "A.XML" and "b.xml".
                    result = fileList.Where(Function(f) f IsNot Nothing AndAlso f.Name.EndsWith(".xml", StringComparison.OrdinalIgnoreCase)).OrderBy(Function(f) f.Name, StringComparer.InvariantCultureIgnoreCase).ToList()
                End If
            End If
        Catch ex As Exception
        End Try
        Return result
    End Function

    Private Sub HMIResetToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles HMIResetToolStripMenuItem.Click
        ' The property is set and then cleared at once, so HMIReset does not stay set after the
        ' click.
        Me.TagHandler.HMIReset = True
        Me.TagHandler.HMIReset = False
    End Sub

    Private Sub TopLeftToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TopLeftToolStripMenuItem.Click
        ' The flags are combined with Or so one call aligns both edges.
        Me.ControlHandler.AlignControls(ControlHandler.AlignOptions.Top Or ControlHandler.AlignOptions.Left)
    End Sub

    Private Sub TopToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TopToolStripMenuItem.Click
        Me.ControlHandler.AlignControls(ControlHandler.AlignOptions.Top)
    End Sub

    Private Sub LeftToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LeftToolStripMenuItem.Click
        Me.ControlHandler.AlignControls(ControlHandler.AlignOptions.Left)
    End Sub

    Private Sub RightToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RightToolStripMenuItem.Click
        Me.ControlHandler.AlignControls(ControlHandler.AlignOptions.Right)
    End Sub

    Private Sub BottomToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles BottomToolStripMenuItem.Click
        Me.ControlHandler.AlignControls(ControlHandler.AlignOptions.Bottom)
    End Sub

    Private Sub WidthToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles WidthToolStripMenuItem.Click
        ' Each style handler caches a labelled entry before propagating, so the entry is recorded
        ' before the change.
        ControlHandler.CacheScreenData("Width Changed")
        Me.ControlHandler.PropogateWidth()
    End Sub

    Private Sub HeightToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles HeightToolStripMenuItem.Click
        ControlHandler.CacheScreenData("Height Changed")
        Me.ControlHandler.PropogateHeight()
    End Sub

    Private Sub BothToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles BothToolStripMenuItem1.Click
        ' One cache entry covers both the width and height changes.
        ControlHandler.CacheScreenData("Size Changed")
        Me.ControlHandler.PropogateWidth()
        Me.ControlHandler.PropogateHeight()
    End Sub

    Private Sub BorderToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles BorderToolStripMenuItem.Click
        ControlHandler.CacheScreenData("Border Changed")
        Me.ControlHandler.PropogateBorderStyle()
    End Sub

    Private Sub BackgroundToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles BackgroundToolStripMenuItem.Click
        ControlHandler.CacheScreenData("Background Changed")
        Me.ControlHandler.PropogateBackgroundColor()
    End Sub

    Private Sub ForegroundToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ForegroundToolStripMenuItem.Click
        ControlHandler.CacheScreenData("Foreground Changed")
        Me.ControlHandler.PropogateForegroundColor()
    End Sub

    Private Sub BothToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles BothToolStripMenuItem.Click
        ControlHandler.CacheScreenData("Color Changed")
        Me.ControlHandler.PropogateBackgroundColor()
        Me.ControlHandler.PropogateForegroundColor()
    End Sub

    Private Sub FontToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FontToolStripMenuItem.Click
        ControlHandler.CacheScreenData("Font Changed")
        Me.ControlHandler.PropogateFont()
    End Sub

    Private Sub NumberFormatToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles NumberFormatToolStripMenuItem.Click
        ControlHandler.CacheScreenData("Number Format Changed")
        Me.ControlHandler.PropogateFormatString()
    End Sub

    Private Sub ContentAlignmentToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ContentAlignmentToolStripMenuItem.Click
        ControlHandler.CacheScreenData("Content Alignment")
        Me.ControlHandler.PropagateTextAlignment()
    End Sub

    Private Sub AllStyleToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AllStyleToolStripMenuItem.Click
        ' The colours share one entry, and each later group gets its own entry, in the order
        ' colours, alignment, format, font, border.
        ControlHandler.CacheScreenData("Color Changed")
        Me.ControlHandler.PropogateBackgroundColor()
        Me.ControlHandler.PropogateForegroundColor()
        ControlHandler.CacheScreenData("Content Alignment")
        Me.ControlHandler.PropagateTextAlignment()
        ControlHandler.CacheScreenData("Number Format Changed")
        Me.ControlHandler.PropogateFormatString()
        ControlHandler.CacheScreenData("Font Changed")
        Me.ControlHandler.PropogateFont()
        ControlHandler.CacheScreenData("Border Changed")
        Me.ControlHandler.PropogateBorderStyle()
    End Sub

    Private Sub HMISettingsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles HMISettingsToolStripMenuItem.Click
        FormHandler.getInstance().HMISetting.StartPosition = FormStartPosition.CenterParent
        ' The dialog is modal and owned by this form. Settings are applied only on OK.
        If FormHandler.getInstance().HMISetting.ShowDialog(Me) = DialogResult.OK Then
            FormHandler.getInstance().HMISetting.ApplyUpdate()
        End If
    End Sub

    Public Sub AddManualOperationMenuItem(ByRef manop As ToolStripMenuItem)
        ' Invoke blocks until the UI thread has rerun this method with the same item, which then
        ' adds it directly.
        If MainMenuStrip.InvokeRequired Then
            MainMenuStrip.Invoke(Sub(item As ToolStripMenuItem) AddManualOperationMenuItem(item), manop)
            Return
        End If
        ManualOperationsToolStripMenuItem.DropDownItems.Add(manop)
    End Sub

    Public Sub ClearManualOperationMenuItems()
        If MainMenuStrip.InvokeRequired Then
            ' The clear is marshalled synchronously to the UI thread, as in
            ' AddManualOperationMenuItem.
            MainMenuStrip.Invoke(Sub()
                                     ManualOperationsToolStripMenuItem.DropDownItems.Clear()
                                 End Sub)
            Return
        End If
        ManualOperationsToolStripMenuItem.DropDownItems.Clear()
    End Sub

    Private Sub ForceUpdateToolStripMenuItem_Click(sender As Object, e As EventArgs)
        ' The timer is stopped while the count is updated and is restarted only while the count is
        ' below 20. The first pass reprocesses the model. When the count reaches 20, the timer
        ' stays stopped.
        FirstPassUpdateTimer.Stop()
        Try
            FirstPassCount += 1
        Catch ex As Exception
        End Try
        If FirstPassCount = 1 Then
            ReprocessRunThisModel_QuickAccess()
        End If
        If FirstPassCount < 20 Then
            FirstPassUpdateTimer.Start()
        End If
    End Sub

    Private Sub ShowTagViewerToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TagViewerToolStripMenuItem1.Click
        ' A Ctrl+click does nothing.
        If Not ModifierKeys.HasFlag(Keys.Control) Then
            Analytics.Instance.Form("View Tags")
            ' The viewer runs its own message loop on a separate STA thread. Being a background
            ' thread, it does not keep the process alive after the main form exits.
            Dim tagViewerThread As New Thread(AddressOf StartTagViewer)
            tagViewerThread.SetApartmentState(ApartmentState.STA)
            tagViewerThread.IsBackground = True
            tagViewerThread.Start()
        End If
    End Sub

    Private Sub StartTagViewer()
        Try
            ' Any exception from the viewer is discarded and ends its thread.
            Application.Run(New frmTagViewer())
        Catch ex As Exception
        End Try
    End Sub

    Private Sub RunHistoryToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RunHistoryToolStripMenuItem.Click
        ShowHistoryWindow()
    End Sub

    Private Sub ShowHistoryWindow()
        Analytics.Instance.Form("View Run History")
        ' The wait cursor stays until the output window raises MetaDataLoaded.
        Me.Cursor = Cursors.WaitCursor
        Dim outputWindow As New BelvaZa.Output() With {.StartPosition = FormStartPosition.CenterScreen}
        AddHandler outputWindow.MetaDataLoaded, AddressOf SetDefaultCursor
        ' An empty host or port falls back to localhost and 19336.
        outputWindow.DisplayDialog(If(host = "", "localhost", host), If(port = "", "19336", port), "", "")
    End Sub

    Private Sub ShowDocumentationWindow()
        Analytics.Instance.Form("View Documentation")
        Dim documentationWindow As New BelvaZa.Documentation() With {.StartPosition = FormStartPosition.Manual}
        ' The window opens 250 pixels right of and 100 pixels below the main form's top-left
        ' corner.
        documentationWindow.Location = New Point(Me.Location.X + 250, Me.Location.Y + 100)
        documentationWindow.DisplayDialog(If(host = "", "localhost", host), If(port = "", "19336", port), "")
    End Sub

    Private Sub SetDefaultCursor(sender As Object, e As EventArgs)
        Me.Cursor = Cursors.Default
        ' The handler unhooks itself, so it resets the cursor once per output window.
        RemoveHandler CType(sender, BelvaZa.Output).MetaDataLoaded, AddressOf SetDefaultCursor
    End Sub

End Class
