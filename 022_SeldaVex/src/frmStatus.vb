' Keeps a log of system messages and a table of status values, both fed by tag update events, and
' sends typed commands to a local connection. The constructor subscribes ProcessTag to every tag
' update. Under insertlock, ProcessTag appends a message when its text changes and then calls
' UpdateDisplay. UpdateDisplay creates list rows for messages that have none and refreshes one
' status row per watched tag, switching to the UI thread when needed. Closing the window by the
' user only hides it.
Imports AlveZa.Components.Tags

Public Class frmStatus

    ''' <summary>
    ''' One logged message with its type, time and the list row made for it; a DisplayListViewItem
    ''' of Nothing means the message has not been shown yet.
    ''' </summary>
    Private Class HMILogMessage
        Private sMessage As String = ""
        Private iMessageType As BeltadorStatusBar.MessageTypes = BeltadorStatusBar.MessageTypes.Notice
        Private dLogTime As Date = DateTime.MinValue
        Private lviLink As ListViewItem = Nothing

        ''' <summary>
        ''' The log message text
        ''' </summary>
        Public Property Message As String
            Get
                Return sMessage
            End Get
            Set(value As String)
                sMessage = value
            End Set
        End Property

        Public Property MessageType As BeltadorStatusBar.MessageTypes
            Get
                Return iMessageType
            End Get
            Set(value As BeltadorStatusBar.MessageTypes)
                iMessageType = value
            End Set
        End Property

        '''<summary>
        ''' The date/time the log item was added. 
        '''</summary>
        Public ReadOnly Property LogTime As Date
            Get
                Return dLogTime
            End Get
        End Property

        Public Property DisplayListViewItem As ListViewItem
            Get
                Return lviLink
            End Get
            Set(value As ListViewItem)
                lviLink = value
            End Set
        End Property

        ''' <summary>
        ''' ProcessTag passes Nothing here, so UpdateDisplay fills in the row later.
        ''' </summary>
        Public Sub New(Message As String, MessageType As BeltadorStatusBar.MessageTypes, LogTime As Date, ByRef lviLink As ListViewItem)
            Me.Message = Message
            Me.MessageType = MessageType
            dLogTime = LogTime
            Me.DisplayListViewItem = lviLink
        End Sub
    End Class

    ''' <summary>
    ''' Serializes ProcessTag calls from tag event threads, so the last-message check, the add and
    ''' the display pass never interleave.
    ''' </summary>
    Dim insertlock As New Object

    Public Sub New()

        InitializeComponent()
        ' Fires for any tag update, not only SeldaVex tags, so ProcessTag runs on every value
        ' change.
        AddHandler TagHandler.TagValueUpdatedEvent, AddressOf ProcessTag
    End Sub

    Friend WithEvents TagHandler As TagHandler = TagHandler.GetInstance()
    Private Sub SendCommand()
        ' The match is case-sensitive and must start the text: "GET /status" is sent, while "get
        ' /status" or "GET status" turns the label red and nothing is sent.
        Dim regex As New System.Text.RegularExpressions.Regex("^(GET|POST) /.*$")
        If regex.IsMatch(tbCommand.Text) Then
            Label3.Text = "Send Command"
            Label3.ForeColor = Color.Black
            ' Commands always go to the handler instance for localhost port 19336.
            DSEConnectionHandler.getInstance("localhost", 19336).Write(tbCommand.Text)
        Else
            Label3.Text = "Send Command - Invalid Command"
            Label3.ForeColor = Color.Red
        End If

    End Sub


    ''' <summary>
    ''' Created on the first ProcessTag call; UpdateDisplay is only reached after that, so it never
    ''' sees Nothing here.
    ''' </summary>
    Private logMessages As List(Of HMILogMessage)

    Private Sub ProcessTag(update As Object)
        SyncLock insertlock
            If logMessages Is Nothing Then
                logMessages = New List(Of HMILogMessage)
            End If
            ' Both tags are looked up again on every event; if either is missing, the event is
            ' ignored and the display is not refreshed.
            Dim messageTag As AlveZa.Components.Tags.Tag = TagHandler.GetInstance.Taglist.Tag("SeldaVex", "System Message")
            Dim statusTag As AlveZa.Components.Tags.Tag = TagHandler.GetInstance.Taglist.Tag("SeldaVex", "System Message Status")
            If messageTag Is Nothing OrElse statusTag Is Nothing Then Return
            ' A message is logged only when its text differs from the last one, so repeated
            ' updates of the same text add nothing, while a text that returns after a different
            ' one is logged again.
            If logMessages.Count = 0 OrElse Not logMessages.Last.Message.Equals(messageTag.Value) Then
                ' The status value is converted to Integer and used as the message type; the log
                ' time is the local time the event was handled.
                logMessages.Add(New HMILogMessage(CType(messageTag.Value, String), CType(statusTag.Value, Integer), Now, Nothing))
            End If
            ' Runs even when no message was added, so status rows refresh on every tag update.
            UpdateDisplay()
        End SyncLock
    End Sub

    ''' <summary>
    ''' Tag names in the SeldaVex group that are shown in the status list.
    ''' </summary>
    Dim careList() As String = {
        "System Message", "System Connection Status", "Total Cycles", "Running Cycles", "Active Requests", "Clients"
    }

    Private Sub UpdateDisplay()
        ' Before the form's handle exists nothing is drawn; pending messages keep a Nothing row
        ' and are shown on the first event after that.
        If IsHandleCreated Then
            For Each l In logMessages
                If l.DisplayListViewItem Is Nothing Then
                    Dim background As Color = Color.White
                    Dim foreground As Color = Color.Black
                    ' Any other message type keeps the white background and black text.
                    Select Case l.MessageType
                        Case BeltadorStatusBar.MessageTypes.Notice
                            background = TagHandler.InactiveBackgroundColor
                            foreground = TagHandler.InactiveForegroundColor
                        Case BeltadorStatusBar.MessageTypes.Prompt
                            background = TagHandler.DoneBackgroundColor
                            foreground = TagHandler.DoneForegroundColor
                        Case BeltadorStatusBar.MessageTypes.ErrorMessage
                            background = TagHandler.ErrorBackgroundColor
                            foreground = TagHandler.ErrorForegroundColor
                    End Select
                    If lvSystemMessages.InvokeRequired Then
                        ' BeginInvoke queues the add without waiting, so the tag event thread does
                        ' not block on the UI while holding insertlock. A placeholder item marks the
                        ' message as pending until the queued call stores the real one.
                        l.DisplayListViewItem = New ListViewItem()
                        ' If AddSystemMessage fails inside the queued call, the placeholder
                        ' becomes Nothing and the message is retried on the next pass.
                        lvSystemMessages.BeginInvoke(Sub() l.DisplayListViewItem = AddSystemMessage(l.Message, background, foreground))
                    Else
                        l.DisplayListViewItem = AddSystemMessage(l.Message, background, foreground)
                    End If
                End If
            Next
            ' Each status row uses the tag name as its key, so Find and the Items(name) lookup
            ' reach the same row on later passes.
            For Each s In careList
                Dim tag As AlveZa.Components.Tags.Tag = TagHandler.GetInstance.Taglist.Tag("SeldaVex", s)
                If Not tag Is Nothing Then
                    If lvSystemStatus.InvokeRequired Then
                        ' The lambda captures this iteration's tag and reads its value when it
                        ' runs on the UI thread, not when it was queued.
                        lvSystemStatus.BeginInvoke(Sub()
                                                       Dim FoundListViewItems() As ListViewItem = Nothing
                                                       Try
                                                           FoundListViewItems = lvSystemStatus.Items.Find(tag.Name, False)
                                                       Catch ex As Exception
                                                       End Try
                                                       ' An existing row only has its value column updated;
                                                       ' if that update throws, execution falls through and
                                                       ' a second row with the same name is added.
                                                       If FoundListViewItems IsNot Nothing AndAlso FoundListViewItems.Count <> 0 Then
                                                           Try
                                                               lvSystemStatus.Items(tag.Name).SubItems(1).Text = tag.Value
                                                               Return
                                                           Catch ex As Exception
                                                           End Try
                                                       End If
                                                       Dim lvi As New ListViewItem()
                                                       lvi.Text = tag.Name
                                                       lvi.Name = tag.Name
                                                       lvi.SubItems.Add(tag.Value)
                                                       lvSystemStatus.Items.Add(lvi)
                                                   End Sub)
                    Else
                        Dim FoundListViewItems() As ListViewItem = Nothing
                        Try
                            FoundListViewItems = lvSystemStatus.Items.Find(tag.Name, False)
                        Catch ex As Exception
                        End Try
                        If FoundListViewItems IsNot Nothing AndAlso FoundListViewItems.Count <> 0 Then
                            Try
                                lvSystemStatus.Items(tag.Name).SubItems(1).Text = tag.Value
                                ' Skips adding a new row once the existing one was updated.
                                Continue For
                            Catch ex As Exception
                            End Try
                        End If
                        Dim lvi As New ListViewItem()
                        lvi.Text = tag.Name
                        lvi.Name = tag.Name
                        lvi.SubItems.Add(tag.Value)
                        lvSystemStatus.Items.Add(lvi)
                    End If
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Inserts at index 0 so the newest message is on top; the time column shows when the row was
    ''' added, not the message's LogTime.
    ''' </summary>
    Private Function AddSystemMessage(str As String, backcolor As Color, forecolor As Color) As ListViewItem

        Dim items(1) As String
        items(0) = str
        items(1) = Now.ToString
        Dim lvi As New ListViewItem(items)
        lvi.BackColor = backcolor
        lvi.ForeColor = forecolor
        Try
            lvSystemMessages.Items.Insert(0, lvi)
        Catch ex As Exception
            ' Returning Nothing leaves the message unshown, so UpdateDisplay tries it again on the
            ' next pass.
            Return Nothing
        End Try
        Return lvi
    End Function
    Private Sub tbCommand_KeyDown(sender As Object, e As KeyEventArgs) Handles tbCommand.KeyDown
        If e.KeyCode = Keys.Enter Then
            SendCommand()
        End If
    End Sub
    Private Sub frm_closing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Only a close started by the user is turned into a hide; closes for other reasons, such
        ' as application exit, go ahead.
        If e.CloseReason <> CloseReason.UserClosing Then Return
        e.Cancel = True 'don't close the window (dispose); just hide it
        Me.Hide()
    End Sub


End Class
