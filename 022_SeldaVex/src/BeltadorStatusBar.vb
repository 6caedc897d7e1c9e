' Shows a system message, colored by message type, plus a blinking connection indicator, all
' driven by three tag values. Tag updates from the shared TagHandler reach the overridden
' UpdateDisplay. It passes the message text and status to UpdateMessage, which sets the label text
' and calls UpdateMessageType to apply colors and manage DowngradeTimer. That timer turns an error
' back to notice colors after 30 seconds. BlinkTimer repaints the connection panel every half
' second and keeps the edit and safety mode labels in place, and a context menu for colors and
' font opens only while the edit mode label is visible.
Imports BeltadorMessaging

Public Class BeltadorStatusBar

#Region "Status Bar assumes that the tags will be read in this manner"

    ''' <summary>
    ''' The constructor subscribes UpdateValues to this shared instance's TagValueUpdatedEvent.
    ''' </summary>
    Private WithEvents TagHandler As TagHandler = TagHandler.GetInstance
    ''' <summary>
    ''' These keys are registered with AddTag in the constructor, and the display code looks them up
    ''' in dTagMap by these exact strings.
    ''' </summary>
    Private Const MessageTag As String = "TAGGROUP::SeldaVex::TAG::System Message"

    Private Const MessageStatusTag As String = "TAGGROUP::SeldaVex::TAG::System Message Status"

    Private Const ConnectionStatusTag As String = "TAGGROUP::SeldaVex::TAG::System Connection Status"

#End Region

    Private WithEvents BlinkTimer As System.Windows.Forms.Timer
    ''' <summary>
    ''' Flips on every BlinkTimer tick: when True the tick paints the status color, when False it
    ''' blanks the panel, so one full on/off cycle takes two 500 ms ticks.
    ''' </summary>
    Private bBlink As Boolean = False

    Private WithEvents DowngradeTimer As System.Windows.Forms.Timer
    ''' <summary>
    ''' Set once the "DSE 3 Running" message has been applied, so UpdateMessage does not reapply it.
    ''' It is cleared only by an on-phase blink that sees either disconnected status.
    ''' </summary>
    Private bDisplayedConnected As Boolean = False

    ''' <summary>
    ''' Remembers the last applied type so the color property setters can repaint in the scheme now
    ''' showing.
    ''' </summary>
    Private eCurrentMessageType As MessageTypes = MessageTypes.Notice
    Private cNoticeBackColor As Color = Color.LightGray
    Private cNoticeForeColor As Color = Color.Black
    Private cPromptBackColor As Color = Color.Blue
    Private cPromptForecolor As Color = Color.White
    Private cErrorBackColor As Color = Color.DarkRed
    Private cErrorForeColor As Color = Color.LightYellow
    Private fMyFont As Font = New Font("Tahoma", 16, FontStyle.Bold)
    Public back As Color

    ''' <summary>
    ''' The setter ignores Nothing, and fMyFont starts non-null, so the getter never returns
    ''' Nothing; a new font is also pushed onto the status label.
    ''' </summary>
    Public Overrides Property TextFont As Font
        Get
            Return fMyFont
        End Get
        Set(value As Font)
            If value IsNot Nothing Then
                fMyFont = value
                SystemStatusLabel.Font = fMyFont
            End If
        End Set
    End Property

#Region "Display color options for different message types"

    ''' <summary>
    ''' Each color setter stores the value and then reapplies the current message type. Changing a
    ''' notice color while an error shows only takes effect at the next notice, and because the
    ''' error branch restarts DowngradeTimer, it also restarts the 30 second revert.
    ''' </summary>
    Public Property NoticeBackGroundColor() As Color
        Get
            Return cNoticeBackColor
        End Get
        Set(ByVal value As Color)
            cNoticeBackColor = value
            Call UpdateMessageType(eCurrentMessageType)
        End Set
    End Property

    Public Property NoticeForeGroundColor() As Color
        Get
            Return cNoticeForeColor
        End Get
        Set(ByVal value As Color)
            cNoticeForeColor = value
            Call UpdateMessageType(eCurrentMessageType)
        End Set
    End Property

    Public Property PromptBackGroundColor() As Color
        Get
            Return cPromptBackColor
        End Get
        Set(ByVal value As Color)
            cPromptBackColor = value
            Call UpdateMessageType(eCurrentMessageType)
        End Set
    End Property

    Public Property PromptForeGroundColor() As Color
        Get
            Return cPromptForecolor
        End Get
        Set(ByVal value As Color)
            cPromptForecolor = value
            Call UpdateMessageType(eCurrentMessageType)
        End Set
    End Property

    Public Property ErrorBackGroundColor() As Color
        Get
            Return cErrorBackColor
        End Get
        Set(ByVal value As Color)
            cErrorBackColor = value
            Call UpdateMessageType(eCurrentMessageType)
        End Set
    End Property

    Public Property ErrorForeGroundColor() As Color
        Get
            Return cErrorForeColor
        End Get
        Set(ByVal value As Color)
            cErrorForeColor = value
            Call UpdateMessageType(eCurrentMessageType)
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Mirrors the color onto the status label; BlinkConnectionStatus copies that label color to
    ''' blank the connection panel.
    ''' </summary>
    Public Overrides Property BackgroundColor As Color
        Get
            Return MyBase.BackgroundColor
        End Get
        Set(ByVal value As Color)
            MyBase.BackgroundColor = value
            SystemStatusLabel.BackColor = value
        End Set
    End Property

    Public Overrides Property ForegroundColor As Color
        Get
            Return MyBase.ForegroundColor
        End Get
        Set(ByVal value As Color)
            ' The edit mode label stays black whatever foreground the message type uses.
            MyBase.ForegroundColor = value
            SystemStatusLabel.ForeColor = value
            EditModeLabel.ForeColor = Color.Black
        End Set
    End Property


    Public Overrides Sub SetupContextMenu()
        MyBase.SetupContextMenu()
        ' Clearing after the base setup leaves only the Color submenu and the Font item in the
        ' menu.
        mnuContext.Items.Clear()

        ColorToolStripMenuItem.DropDownItems.Clear()
        mnuContext.Items.Add(ColorToolStripMenuItem)
        ColorToolStripMenuItem.DropDownItems.Add("Notice Background Color")
        ColorToolStripMenuItem.DropDownItems.Add("Notice Foreground Color")
        ColorToolStripMenuItem.DropDownItems.Add("Prompt Background Color")
        ColorToolStripMenuItem.DropDownItems.Add("Prompt Foreground Color")
        ColorToolStripMenuItem.DropDownItems.Add("Error Background Color")
        ColorToolStripMenuItem.DropDownItems.Add("Error Foreground Color")
        ' The cast, and the ToolStripMenuItem sender of OpenColorMenu_Click, both rely on the
        ' items created by Add(String) being menu items.
        For Each o In ColorToolStripMenuItem.DropDownItems
            AddHandler DirectCast(o, ToolStripMenuItem).Click, AddressOf OpenColorMenu_Click
        Next
        AddHandler mnuContext.Items.Add("Font").Click, AddressOf FontClicked
    End Sub


    Private Sub FontClicked()
        ' The dialog opens with the current font, and a cancelled dialog leaves TextFont
        ' unchanged.
        Dim fd As FontDialog = New FontDialog()
        fd.Font = TextFont
        Dim result As DialogResult = fd.ShowDialog()

        ' See if OK was pressed.
        If result = DialogResult.OK Then
            ' Get Font.
            TextFont = fd.Font
        End If
    End Sub

    ''' <summary>
    ''' Dispatches on words in the item caption, so the captions added in SetupContextMenu must keep
    ''' Notice/Prompt/Error and Background/Foreground. Example: "Prompt Foreground Color" fails the
    ''' Notice test, passes Prompt, fails Background, passes Foreground, and reaches
    ''' PromptForeGroundColor. Each lambda writes through the property, so a color it receives is
    ''' reapplied at once.
    ''' </summary>
    Private Sub OpenColorMenu_Click(sender As ToolStripMenuItem, e As EventArgs)
        If sender.Text.Contains("Notice") Then
            If sender.Text.Contains("Background") Then
                PickColor(NoticeBackGroundColor, Sub(c) NoticeBackGroundColor = c)
            ElseIf sender.Text.Contains("Foreground") Then
                PickColor(NoticeForeGroundColor, Sub(c) NoticeForeGroundColor = c)
            End If
        ElseIf sender.Text.Contains("Prompt") Then
            If sender.Text.Contains("Background") Then
                PickColor(PromptBackGroundColor, Sub(c) PromptBackGroundColor = c)
            ElseIf sender.Text.Contains("Foreground") Then
                PickColor(PromptForeGroundColor, Sub(c) PromptForeGroundColor = c)
            End If
        ElseIf sender.Text.Contains("Error") Then
            If sender.Text.Contains("Background") Then
                PickColor(ErrorBackGroundColor, Sub(c) ErrorBackGroundColor = c)
            ElseIf sender.Text.Contains("Foreground") Then
                PickColor(ErrorForeGroundColor, Sub(c) ErrorForeGroundColor = c)
            End If
        End If
    End Sub

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Try
            AddTag(MessageTag)
            AddTag(MessageStatusTag)
            AddTag(ConnectionStatusTag)

            AddHandler TagHandler.TagValueUpdatedEvent, AddressOf UpdateValues
        Catch ex As Exception
            Dim m As New MessageDisplay("Application Error", ex.Message & vbCrLf & ex.StackTrace, Theme.Themes.Error, ButtonType.Okay, Nothing)
        End Try

        'Setup blink display object to make sure status reflects connection
        BlinkTimer = New System.Windows.Forms.Timer
        ' Half-second ticks drive both the blinking and the edit/safety label refresh.
        BlinkTimer.Interval = 500
        BlinkTimer.Start()
        ' The initial notice runs before DowngradeTimer exists, which UpdateMessageType tolerates
        ' only because the non-error branch checks it for Nothing.
        If Me.InvokeRequired Then
            Me.Invoke(New MethodInvoker(Sub() Call UpdateMessage("Not Yet Connected", MessageTypes.Notice)))
        Else
            Call UpdateMessage("Not Yet Connected", MessageTypes.Notice)
        End If
        SetupContextMenu()

        ' Created but not started; only UpdateMessageType starts it, and only for error messages.
        DowngradeTimer = New System.Windows.Forms.Timer
        ' An error keeps its error colors for 30000 ms, that is 30 seconds, unless a newer message
        ' replaces it.
        DowngradeTimer.Interval = 30000
    End Sub

    ''' <summary>
    ''' The message status tag value is used directly as this type: 0 notice, 1 prompt, 2 error. Any
    ''' other number, such as 5, gets notice colors through Case Else and also stops DowngradeTimer.
    ''' </summary>
    Public Enum MessageTypes
        Notice
        Prompt
        ErrorMessage
    End Enum

    ''' <summary>
    ''' The connection status tag's 0, 1 and 2 select red, yellow and green in the connection panel.
    ''' </summary>
    Public Enum ConnectionStatuses
        DisconnectedFromDSE
        DSEDisconnectedFromPLC
        ConnectionGood
    End Enum

    Protected Overrides Sub UpdateDisplay()
        ' Acts only when the message tag has a non-empty value in dTagMap and both handles exist;
        ' every exception is swallowed and leaves the display as it was.
        If Not dTagMap Is Nothing Then
            If Not String.IsNullOrEmpty(MessageTag) AndAlso dTagMap.ContainsKey(MessageTag) AndAlso Not dTagMap.Item(MessageTag) Is Nothing AndAlso Not String.IsNullOrEmpty(CStr(dTagMap.Item(MessageTag))) Then
                Try
                    ' Both values are read fresh from TagHandler rather than from dTagMap.
                    Dim iStatus As Int16 = TagHandler.GetInstance.GetValueForTag(MessageStatusTag)
                    Dim sMessage As String = TagHandler.GetInstance.GetValueForTag(MessageTag)
                    If IsHandleCreated AndAlso Me.SystemStatusLabel.IsHandleCreated Then
                        If InvokeRequired Then
                            Invoke(New MethodInvoker(Sub()
                                                         Try
                                                             ' The case-insensitive match means a change in
                                                             ' status alone, or in letter case alone, does not
                                                             ' recolor or rewrite the label. A Nothing message
                                                             ' throws here and simply exits.
                                                             If sMessage.Equals(SystemStatusLabel.Text, StringComparison.CurrentCultureIgnoreCase) Then
                                                                 Exit Sub
                                                             End If
                                                         Catch ex As Exception
                                                             Exit Sub
                                                         End Try
                                                         Call UpdateMessage(sMessage, iStatus)
                                                     End Sub))
                        Else
                            Try
                                If sMessage.Equals(SystemStatusLabel.Text, StringComparison.CurrentCultureIgnoreCase) Then
                                    Exit Sub
                                End If
                            Catch ex As Exception
                                Exit Sub
                            End Try
                            Call UpdateMessage(sMessage, iStatus)
                        End If
                    End If
                Catch ex As Exception

                End Try


            End If
        End If
    End Sub

    ''' <summary>
    ''' Off the UI thread it queues itself with BeginInvoke and reruns on the UI thread, then paints
    ''' the same three colors as the blink on-phase.
    ''' </summary>
    Private Sub UpdateConnectionStatus()
        If Me.InvokeRequired Then
            Me.BeginInvoke(New MethodInvoker(Sub()
                                                 Call UpdateConnectionStatus()
                                             End Sub))
        Else
            Dim iStatus As ConnectionStatuses = dTagMap.Item(ConnectionStatusTag)

            Try
                Select Case iStatus
                    Case ConnectionStatuses.DisconnectedFromDSE
                        ConnectionStatusPanel.BackColor = Color.FromArgb(217, 30, 24)
                    Case ConnectionStatuses.DSEDisconnectedFromPLC
                        ConnectionStatusPanel.BackColor = Color.FromArgb(247, 202, 24)
                    Case ConnectionStatuses.ConnectionGood
                        ConnectionStatusPanel.BackColor = Color.FromArgb(135, 211, 124)
                End Select
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' A status outside the three cases leaves whatever color the panel already had during the
    ''' on-phase. A ConnectionGood status does not set bDisplayedConnected.
    ''' </summary>
    Private Sub BlinkConnectionStatus(o As Object, e As EventArgs) Handles BlinkTimer.Tick
        If Me.InvokeRequired Then
            Me.BeginInvoke(New MethodInvoker(Sub()
                                                 Call BlinkConnectionStatus(Nothing, Nothing)
                                             End Sub))
        Else
            Try
                ' This inner Try keeps a missing or bad connection value from stopping the mode
                ' label refresh below.
                Try
                    If bBlink Then
                        Select Case CType(dTagMap.Item(ConnectionStatusTag), ConnectionStatuses)
                            Case ConnectionStatuses.DisconnectedFromDSE
                                bDisplayedConnected = False
                                ConnectionStatusPanel.BackColor = Color.FromArgb(217, 30, 24)
                            Case ConnectionStatuses.DSEDisconnectedFromPLC
                                bDisplayedConnected = False
                                ConnectionStatusPanel.BackColor = Color.FromArgb(247, 202, 24)
                            Case ConnectionStatuses.ConnectionGood
                                ConnectionStatusPanel.BackColor = Color.FromArgb(135, 211, 124)
                        End Select
                        bBlink = False
                    Else
                        ConnectionStatusPanel.BackColor = SystemStatusLabel.BackColor
                        bBlink = True
                    End If
                Catch ex As Exception
                End Try
                ' The edit mode label is right-aligned to the status label's right edge at the
                ' top.
                If ControlHandler.GetInstance.EditMode Then
                    Me.EditModeLabel.Visible = True
                    Me.EditModeLabel.BringToFront()
                    'Edit Mode Label to show up on the right side
                    Me.EditModeLabel.Location = New Point(Me.SystemStatusLabel.Right - Me.EditModeLabel.Width, 0)
                Else
                    Me.EditModeLabel.Visible = False
                    Me.EditModeLabel.SendToBack()
                End If
                If ControlHandler.GetInstance.SafteyMode Then
                    Me.SafteyModeLabel.Visible = True
                    Me.SafteyModeLabel.BringToFront()

                    ' The edit label's width is subtracted even when that label is hidden, so the
                    ' safety label keeps the same position either way.
                    Me.SafteyModeLabel.Location = New Point(Me.SystemStatusLabel.Right - Me.EditModeLabel.Width - Me.SafteyModeLabel.Width, 0)
                Else
                    Me.SafteyModeLabel.Visible = False
                    Me.SafteyModeLabel.SendToBack()
                End If
            Catch ex As Exception

            End Try
        End If

    End Sub

    ''' <summary>
    ''' Calls from other threads are queued with BeginInvoke, passing the type along.
    ''' </summary>
    Private Sub UpdateMessageType(i As MessageTypes)
        If InvokeRequired Then
            BeginInvoke(New Action(Of MessageTypes)(Sub(ii As MessageTypes) Call UpdateMessageType(ii)), i)
        Else
            Try
                eCurrentMessageType = i
                Select Case i
                    Case MessageTypes.Notice
                        Me.BackgroundColor = cNoticeBackColor
                        Me.ForegroundColor = cNoticeForeColor
                    Case MessageTypes.Prompt
                        Me.BackgroundColor = cPromptBackColor
                        Me.ForegroundColor = cPromptForecolor
                    Case MessageTypes.ErrorMessage
                        Me.BackgroundColor = cErrorBackColor
                        Me.ForegroundColor = cErrorForeColor
                    Case Else
                        Me.BackgroundColor = cNoticeBackColor
                        Me.ForegroundColor = cNoticeForeColor
                End Select
                ' Stop then Start restarts the countdown, so each new error pushes the revert
                ' another 30 seconds out. Any other type cancels a pending revert.
                If i = MessageTypes.ErrorMessage Then
                    DowngradeTimer.Stop()
                    DowngradeTimer.Start()
                ElseIf Not DowngradeTimer Is Nothing Then
                    DowngradeTimer.Stop()
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub

    Private Sub UpdateMessage(s As String, i As MessageTypes)
        ' The running message is always shown as a notice, ignoring i, and only when
        ' bDisplayedConnected is False. Repeated updates of it change nothing until a disconnected
        ' blink clears that flag.
        If s.Equals("DSE 3 Running", StringComparison.CurrentCultureIgnoreCase) Then
            If Not bDisplayedConnected Then
                Me.SystemStatusLabel.Text = s
                Call UpdateMessageType(BeltadorStatusBar.MessageTypes.Notice)
                bDisplayedConnected = True
            End If
        Else
            If Not SystemStatusLabel Is Nothing Then
                Me.SystemStatusLabel.Text = s
                Call UpdateMessageType(i)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Stops itself so it fires once per error, then reapplies the current text as a notice: the
    ''' error text stays but takes notice colors.
    ''' </summary>
    Private Sub DowngradeTimer_Tick(o As Object, e As EventArgs) Handles DowngradeTimer.Tick
        If Not DowngradeTimer Is Nothing Then
            DowngradeTimer.Stop()
        End If
        If InvokeRequired Then
            Invoke(New MethodInvoker(Sub() Call UpdateMessage(Me.SystemStatusLabel.Text, BeltadorStatusBar.MessageTypes.Notice)))
        Else
            Call UpdateMessage(Me.SystemStatusLabel.Text, BeltadorStatusBar.MessageTypes.Notice)
        End If

    End Sub

    ''' <summary>
    ''' Double-clicking the bar, the status label or the connection panel shows the SystemStatus
    ''' form and brings it to the front.
    ''' </summary>
    Private Sub BeltadorStatusBar_DoubleClick(sender As Object, e As EventArgs) Handles Me.DoubleClick, SystemStatusLabel.DoubleClick, ConnectionStatusPanel.DoubleClick
        FormHandler.getInstance.SystemStatus.Show()
        FormHandler.getInstance.SystemStatus.BringToFront()
    End Sub

    Private Sub ShowContextMenu_Click(sender As Object, e As MouseEventArgs) Handles ConnectionStatusPanel.MouseDown, SystemStatusLabel.MouseDown, Me.MouseDown
        ' The menu opens only while the edit mode label is visible, as set by the last blink tick.
        ' It opens on a right button press, placed relative to the control that was pressed.
        If EditModeLabel.Visible Then
            If (e.Button And MouseButtons.Right) <> MouseButtons.None Then
                mnuContext.Show(sender, e.Location)
            End If
        End If
    End Sub
End Class
