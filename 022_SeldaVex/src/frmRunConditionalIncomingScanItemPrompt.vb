' Shows a modal prompt with one text entry panel for each requested conditional incoming scan
' item, then sends the entered values back as an HTTP-style GET command. ShowForm loads the
' scanner configuration, collects the operation's Set fields, builds the panels and opens the
' dialog. Each nested panel validates its own entry and raises events. The form reacts by moving
' focus to the next unaccepted panel, passing rejected text to another panel or showing a notice.
' Once every panel is accepted, SendResultOperation builds and writes the command. The user cannot
' close the dialog until that command has gone out, and the shared IsShowing flag stops a second
' prompt from opening while one is up.
Imports System.ComponentModel
Imports System.Text
Imports System.Text.RegularExpressions

Public Class frmRunConditionalIncomingScanItemPrompt
    ''' <summary>
    ''' Shared across all instances. It is set just before the dialog opens and cleared in
    ''' Me_Closed, so ShowForm returns at once while a prompt is already up. If the configuration
    ''' read fails, it is never set.
    ''' </summary>
    Public Shared IsShowing As Boolean = False
    Private EngineHostName As String
    Private EnginePort As Integer
    Private sDataPath As String = ""
    Private dsScannerConfig As DataSet
    ''' <summary>
    ''' Keyed by scan item name. A further panel for the same name gets a suffix such as LOT_2,
    ''' which SendResultOperation matches back by regex.
    ''' </summary>
    Private TextEntryPanelList As New Dictionary(Of String, ScannerBoxTextEntryPanel)
    Private RequestedScanItems As New List(Of String)
    Private ResultOperation As AlveZa.Operation = Nothing
    ''' <summary>
    ''' Set only by SendResultOperation. OnFormClosing cancels user closes while it is False.
    ''' </summary>
    Private SendSuccessful As Boolean = False
    ''' <summary>
    ''' One labelled text box for a single scan item, with the label row above the text row. It
    ''' validates its own entry against the item's rules and reports the outcome through its events
    ''' rather than touching the form.
    ''' </summary>
    Private Class ScannerBoxTextEntryPanel
        Inherits TableLayoutPanel

#Region "Events"
        Public WithEvents tbText As TextBox
        Private oScanItem As AlveZa.ScanItem
        Private eState As BeltadorScannerBox.ScannerBoxStates
        Private fDisplayFont As Font
        Private lLabel As AntiAliasedLabel
        Private lastText As String = ""

        Private Delegate Sub SetMyText(str As String)
        Public Delegate Sub SetState(s As BeltadorScannerBox.ScannerBoxStates)

        Public Event ScanAccepted(sender As ScannerBoxTextEntryPanel)
        Public Event CorrectRequested(sender As ScannerBoxTextEntryPanel, enterText As String)
        Public Event NoticeRequest(sender As ScannerBoxTextEntryPanel, noticeText As String, noticeType As Integer)
#End Region

#Region "Properties"
        ''' <summary>
        ''' The setter stores the state first and only restyles once a handle exists, so a state set
        ''' earlier is applied when TextPanel_HandleCreated runs it again. Disabled keeps the
        ''' current text in lastText, Enabled clears the box, and Accepted uses the done colors.
        ''' NotSet, or any exception, changes nothing visible.
        ''' </summary>
        Public Property ScannerEnabled As BeltadorScannerBox.ScannerBoxStates
            Get
                Return eState
            End Get
            Set(value As BeltadorScannerBox.ScannerBoxStates)
                eState = value
                Try
                    If Me.IsDisposed OrElse Not Me.IsHandleCreated Then Return
                    Select Case eState
                        Case BeltadorScannerBox.ScannerBoxStates.Disabled
                            Me.BackColor = Me.Parent.BackColor
                            Me.ForeColor = Me.Parent.ForeColor
                            lastText = tbText.Text
                            tbText.Enabled = False
                        Case BeltadorScannerBox.ScannerBoxStates.Enabled
                            Me.BackColor = Me.Parent.BackColor
                            Me.ForeColor = Me.Parent.ForeColor
                            tbText.Enabled = True
                            changeText("")
                            Me.Visible = True

                        Case BeltadorScannerBox.ScannerBoxStates.Accepted
                            Me.BackColor = TagHandler.GetInstance.DoneBackgroundColor
                            Me.ForeColor = TagHandler.GetInstance.DoneForegroundColor
                            tbText.Enabled = True
                            Me.Visible = True
                    End Select
                Catch ex As Exception

                End Try
            End Set
        End Property

        Public ReadOnly Property EntryPanelScanItem As AlveZa.ScanItem
            Get
                Return oScanItem
            End Get
        End Property

        ''' <summary>
        ''' The text box font is two points smaller than the label's, so a 16 pt font gives a 14 pt
        ''' box.
        ''' </summary>
        Public Property DisplayFont As Font
            Get
                Return fDisplayFont
            End Get
            Set(value As Font)
                fDisplayFont = value
                tbText.Font = New Font(fDisplayFont.Name, fDisplayFont.Size - 2, fDisplayFont.Style)
                lLabel.Font = fDisplayFont
            End Set
        End Property

        ''' <summary>
        ''' Name=value pair for this panel, for example OPID=1234.
        ''' </summary>
        Public ReadOnly Property CycleString As String
            Get
                Return EntryPanelScanItem.Name + "=" + tbText.Text
            End Get
        End Property

        Public ReadOnly Property EnteredText As String
            Get
                Return tbText.Text
            End Get
        End Property

        Public ReadOnly Property TextBoxForFocus As TextBox
            Get
                Return tbText
            End Get
        End Property

#End Region

#Region "Constructor"
        ''' <summary>
        ''' Builds the ScanItem from the config row plus the rows in the Validation table that share
        ''' its ScanItem_ID. The row must therefore belong to a DataSet that holds that table.
        ''' </summary>
        Public Sub New(config As DataRow, Optional displayText As String = "")
            Dim validations = config.Table.DataSet.Tables("Validation").Select("ScanItem_ID=" & config("ScanItem_ID"))
            oScanItem = New AlveZa.ScanItem(config, validations)

            RowStyles.Add(New RowStyle(SizeType.Percent, 40))
            RowStyles.Add(New RowStyle(SizeType.Percent, 60))

            ' Textbox
            tbText = New TextBox()
            tbText.Height = Me.Height * 0.6
            tbText.AutoSize = False
            tbText.TextAlign = HorizontalAlignment.Center
            tbText.Visible = True

            ' Label
            lLabel = New AntiAliasedLabel
            ' The label comes from displayText if one is given. Otherwise it uses the Display
            ' column, falling back to Name when Display is null or blank.
            If displayText <> String.Empty Then
                lLabel.Text = displayText
            Else
                If IsDBNull(config.Item("Display")) OrElse String.IsNullOrWhiteSpace(CStr(config.Item("Display"))) Then
                    lLabel.Text = config.Item("Name")
                Else
                    lLabel.Text = config.Item("Display")
                End If
            End If
            lLabel.AutoSize = False
            lLabel.TextAlign = ContentAlignment.MiddleCenter
            lLabel.BorderStyle = BorderStyle.None
            lLabel.Visible = True

            Controls.Add(lLabel, 0, 0)
            Controls.Add(tbText, 0, 1)
            Visible = True
            ' The state is left NotSet here. The first real state usually arrives before the
            ' handle exists and is applied when the handle is created.
            AddHandler Me.HandleCreated, AddressOf TextPanel_HandleCreated
            eState = BeltadorScannerBox.ScannerBoxStates.NotSet
        End Sub
#End Region

#Region "Help"
        ''' <summary>
        ''' Disposes the two child controls itself and drops its references. The base Dispose still
        ''' runs if that throws.
        ''' </summary>
        Protected Overrides Sub Dispose(disposing As Boolean)
            Try
                If disposing Then
                    lLabel.Dispose()
                    lLabel = Nothing
                    tbText.Dispose()
                    tbText = Nothing
                    oScanItem = Nothing
                    eState = BeltadorScannerBox.ScannerBoxStates.Disabled
                    fDisplayFont = Nothing
                    Me.Controls.Clear()
                End If
            Finally
                MyBase.Dispose(disposing)
            End Try
        End Sub

        ''' <summary>
        ''' Splits the height evenly rather than by the 40/60 row styles. At 300x90 the label is
        ''' 300x45 at the top, and the text box is 290x45 at (5,45).
        ''' </summary>
        Sub Me_Resize(sender As Object, e As EventArgs) Handles Me.Resize
            Dim labelSize As Double = Me.Height / 2
            lLabel.Size = New Drawing.Size(Me.Width, labelSize)
            lLabel.Location = New Point(0, 0)

            tbText.Size = New Drawing.Size(Me.Width - 10, labelSize)
            tbText.Location = New Point(5, labelSize)
        End Sub

        ''' <summary>
        ''' Enter is swallowed here so the box never receives it; KeyDown does the submit. Character
        ''' codes 29 and 30 are appended by hand and marked handled, and the caret is moved to the
        ''' end.
        ''' </summary>
        Public Sub tbText_KeyPress(sender As Object, e As KeyPressEventArgs) Handles tbText.KeyPress
            If e.KeyChar = ControlChars.Cr Then
                e.Handled = True
                Return
            End If

            If Asc(e.KeyChar) = 29 OrElse Asc(e.KeyChar) = 30 Then
                CType(sender, TextBox).Text += Chr(Asc(e.KeyChar))
                CType(sender, TextBox).SelectionStart = CType(sender, TextBox).Text.Length + 1
                e.Handled = True
            End If
        End Sub

        ''' <summary>
        ''' Up and Down move the caret like Left and Right, one step at a time, stopping at either
        ''' end. Return upper-cases the text and submits it.
        ''' </summary>
        Public Sub tbText_KeyDown(sender As Object, e As KeyEventArgs) Handles tbText.KeyDown
            Select Case e.KeyCode
                Case Keys.Up, Keys.Left
                    If tbText.SelectionStart - 1 < 0 Then Return
                    tbText.SelectionStart = tbText.SelectionStart - 1
                    e.Handled = True
                Case Keys.Down, Keys.Right
                    If tbText.SelectionStart + 1 > tbText.Text.Length Then Return
                    tbText.SelectionStart = tbText.SelectionStart + 1
                    e.Handled = True
                Case Keys.Return
                    e.Handled = True
                    tbText.Text = tbText.Text.ToUpper
                    EnterText(tbText.Text)
            End Select
        End Sub

        ''' <summary>
        ''' Returns the validation result, so it is False even when an Ignore action accepts the
        ''' text. For OPID, the operator-box check replaces the scan item's own result. A failed
        ''' OPID check ends here with a modal message, a cleared box and no event.
        ''' </summary>
        Public Function EnterText(text As String) As Boolean
            Dim validated = EntryPanelScanItem.Validate(text)
            If EntryPanelScanItem.Name.Equals("OPID") Then
                validated = BeltadorOperatorBox.CheckValidation(text, text)
                If validated = False Then
                    Dim prompt As New PromptForm() With {.StartPosition = FormStartPosition.CenterParent}
                    ' Blocks on the prompt's result before clearing the box.
                    Dim f = prompt.ShowPrompt("'" & text & "' is not valid for " & EntryPanelScanItem.Name, "Invalid Scan Entry", PromptForm.PromptType.OK, PromptForm.PromptThemes.Info).Result
                    tbText.Clear()
                    Return validated
                End If
            End If

            ' The accepted text is queued for display and the state is set. Only then does
            ' ScanAccepted let the form check whether every panel is done.
            If validated Then
                AcceptText(text)
                SetNewState(BeltadorScannerBox.ScannerBoxStates.Accepted)
                RaiseEvent ScanAccepted(Me)
            Else
                ' Not validated
                Select Case EntryPanelScanItem.ActionToPerform
                    ' Ignore accepts the invalid text as if it were valid.
                    Case AlveZa.ScanItemValidation.ValidationAction.Ignore
                        AcceptText(text)
                        SetNewState(BeltadorScannerBox.ScannerBoxStates.Accepted)
                        RaiseEvent ScanAccepted(Me)
                    ' Discard sends an error notice to the form and clears the box.
                    Case AlveZa.ScanItemValidation.ValidationAction.Discard
                        Try
                            RaiseEvent NoticeRequest(Me, $"Value '{text}' is not valid for Scan Field '{EntryPanelScanItem.Name}'", BeltadorScannerBox.ScannerBoxNoticeType.Error)
                        Catch ex As Exception
                        End Try
                        tbText.Clear()
                    ' Prompt creates a message display and clears the box.
                    Case AlveZa.ScanItemValidation.ValidationAction.Prompt
                        Dim md As New BeltadorMessaging.MessageDisplay($"{EntryPanelScanItem.Name} is invalid.", BeltadorMessaging.Theme.Themes.Error, BeltadorMessaging.ButtonType.Okay)
                        tbText.Clear()
                    ' Correct clears this box and raises CorrectRequested with the text, so the
                    ' form can try it on another panel.
                    Case AlveZa.ScanItemValidation.ValidationAction.Correct
                        Dim correct = EnteredText
                        tbText.Clear()
                        RaiseEvent CorrectRequested(Me, correct)
                End Select
            End If
            Return validated
        End Function

        ''' <summary>
        ''' Queues changeText on the UI thread with BeginInvoke, so it runs after the current
        ''' handler. Without a handle the text is not set.
        ''' </summary>
        Private Sub AcceptText(text As String)
            Dim textSetter As New SetMyText(AddressOf changeText)
            If Me.IsHandleCreated Then Me.BeginInvoke(textSetter, text)
        End Sub

        Private Sub changeText(str As String)
            tbText.Text = str
            lastText = str
        End Sub

        Private Sub changeState(s As BeltadorScannerBox.ScannerBoxStates)
            ScannerEnabled = s
        End Sub

        ''' <summary>
        ''' Off the UI thread, the new state is marshalled through BeginInvoke and any failure, such
        ''' as a disposed panel, is swallowed. On the UI thread the state is set at once, which
        ''' EnterText relies on before it raises ScanAccepted.
        ''' </summary>
        Public Sub SetNewState(s As BeltadorScannerBox.ScannerBoxStates)
            If Me.InvokeRequired Then
                Dim stateSetter As New SetState(AddressOf changeState)
                Try
                    Me.BeginInvoke(stateSetter, s)
                Catch ex As ObjectDisposedException
                Catch ex As Exception
                End Try
            Else
                ScannerEnabled = s
            End If
        End Sub

        Public Sub SetFocus()
            tbText.Focus()
            tbText.Select()
        End Sub

        ''' <summary>
        ''' Assigning the stored state to itself runs the setter again now that a handle exists.
        ''' </summary>
        Private Sub TextPanel_HandleCreated(sender As Object, e As EventArgs)
            ScannerEnabled = ScannerEnabled
        End Sub
#End Region

    End Class

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Escape sends whatever has been entered, even empty values, and closes the form. KeyPreview,
    ''' set in ShowForm, routes the key here first.
    ''' </summary>
    Private Sub HandleEscapeKey(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            SendResultOperation()
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Blocks in ShowDialog until the form closes. A failed configuration read shows a message and
    ''' returns without opening the form.
    ''' </summary>
    Public Sub ShowForm(Host As String, Port As Integer, op As AlveZa.Operation, FontFace As Font, parentForm As Form)
        If IsShowing Then Return

        EngineHostName = Host
        EnginePort = Port
        Me.KeyPreview = True

        ' The configuration is read through the engine host and port.
        sDataPath = String.Format("http://{0}:{1}/%%SPECIAL::CONFIGURATIONDATAPATH%%", Host, Port)
        ResultOperation = op

        Try
            dsScannerConfig = AlveZa.Files.ReadDataSet(AlveZa.Files.SCANNERCONFIG, AlveZa.Files.GetSchema(AlveZa.Files.SCANNERCONFIG), sDataPath)
        Catch ex As Exception
            Dim message As New BeltadorMessaging.MessageDisplay("File not found!", String.Format("AnalogCalibrations.xml Does Not Exist @ : {0} + {1} ", sDataPath, AlveZa.Files.SCANNERCONFIG), BeltadorMessaging.Theme.Themes.Error, BeltadorMessaging.ButtonType.Okay)
            Return
        End Try

        ' Find out which scan items are requested
        For Each oField As AlveZa.OperationField In op.OperationFields
            ' Only Set fields count. A name that appears twice yields two panels.
            If oField.Direction = AlveZa.OperationField.OperationFieldDirection.Set Then RequestedScanItems.Add(oField.Name)
        Next

        ' The width is fixed at half the parent's, and the height may range from a quarter to two
        ' thirds of it. The height set below is clamped to that range: with an 800 high parent and
        ' five panels, 5*90+150=600 becomes 533.
        Me.MinimumSize = New Size(parentForm.Size.Width / 2, parentForm.Size.Height / 4)
        Me.MaximumSize = New Size(parentForm.Size.Width / 2, parentForm.Size.Height / 1.5)

        CreateScanPanels(FontFace)
        Me.Height = TextEntryPanelList.Count * 90 + 150

        Result.Text = ""
        IsShowing = True

        Me.ShowDialog()
    End Sub

    Private Sub CreateScanPanels(FontFace As Font)
        ScanItemLayoutPanel.RowStyles.Clear()
        For Each scanItemRow As DataRow In dsScannerConfig.Tables("ScanItem").Rows
            ' Only requested rows of type Conditional_Incoming get panels. The inner loop makes
            ' one panel, in its own 90 pixel row, for each time the name was requested.
            If scanItemRow("Type") = "Conditional_Incoming" AndAlso RequestedScanItems.Contains(scanItemRow("Name")) Then
                ' Make a new scan panel for this scanitem
                For Each s In RequestedScanItems.Where(Function(x) scanItemRow("Name") = x)
                    ScanItemLayoutPanel.RowStyles.Add(New RowStyle(SizeType.Absolute, 90))

                    Dim entryText As String = String.Empty
                    ' Dont think I want to display value at start in a conditional panel

                    Dim sp As New ScannerBoxTextEntryPanel(scanItemRow, entryText)
                    sp.Dock = DockStyle.Fill
                    sp.DisplayFont = FontFace
                    AddHandler sp.CorrectRequested, AddressOf HandleScanPanelCorrect
                    AddHandler sp.ScanAccepted, AddressOf HandleScanPanelAccepted
                    AddHandler sp.NoticeRequest, AddressOf HandleScanPanelNoticeRequest
                    sp.Visible = True

                    ' With LOT requested three times, the keys become LOT, then LOT_2 (one
                    ' existing key starts with LOT), then LOT_3.
                    If TextEntryPanelList.ContainsKey(scanItemRow("Name")) Then
                        ' There is already one with the same name, add an index number on the end
                        Dim index = TextEntryPanelList.Keys.Where(Function(x) x.StartsWith(scanItemRow("Name"))).Count
                        TextEntryPanelList.Add($"{scanItemRow("Name")}_{index + 1}", sp)
                    Else
                        TextEntryPanelList.Add(scanItemRow("Name"), sp)
                    End If

                    ScanItemLayoutPanel.Controls.Add(sp)
                    ' Called before the form has a handle, so the Enabled styling waits for the
                    ' panel's HandleCreated.
                    sp.SetNewState(BeltadorScannerBox.ScannerBoxStates.Enabled)
                Next
            End If
        Next

        ' add fake row to take up all unused space
        ScanItemLayoutPanel.RowStyles.Add(New RowStyle(SizeType.Absolute, 1))
        ScanItemLayoutPanel.Controls.Add(New Panel)
    End Sub

    ''' <summary>
    ''' Focuses the first panel not yet accepted, in the dictionary's enumeration order. Does
    ''' nothing if all are accepted.
    ''' </summary>
    Private Sub FocusNextPanel()
        For Each stbe As ScannerBoxTextEntryPanel In TextEntryPanelList.Values
            If stbe.ScannerEnabled <> BeltadorScannerBox.ScannerBoxStates.Accepted Then
                stbe.SetFocus()
                Return
            End If
        Next
    End Sub

    ''' <summary>
    ''' Builds GET /OperationName?Field=v1,v2&amp;...&amp;Result=1&amp;GUID=..., taking each field
    ''' name from its Source with the COMMAND:: prefix removed.
    ''' </summary>
    Private Sub SendResultOperation()
        Dim commandRequest As New StringBuilder()
        commandRequest.Append("GET /")
        commandRequest.Append(ResultOperation.Name)
        commandRequest.Append("?")

        ' Add the fields that were selected on the operator screen
        Dim CommandsWrittenSoFar As New List(Of String)
        For Each opf As AlveZa.OperationField In ResultOperation.OperationFields
            If opf.Direction = AlveZa.OperationField.OperationFieldDirection.Set Then
                Dim CommandField As String = opf.Source.Replace("COMMAND::", "")
                ' A command field shared by several Set fields is written once, using the first
                ' such field.
                If Not CommandsWrittenSoFar.Contains(CommandField) Then
                    commandRequest.Append($"{CommandField}=")

                    ' Make a list of all the text entry panels that are for this tag, find them by regex match on StartWith with _index
                    Dim index As Integer = 0
                    ' Collects the panel for the name and its suffixed copies. Each value is
                    ' URL-escaped and the values are joined by commas, so LOT panels holding 'A 1'
                    ' and 'B' give LOT=A%201,B&.
                    For Each tePanel In TextEntryPanelList.Where(Function(kvp) System.Text.RegularExpressions.Regex.IsMatch(kvp.Key, $"^({opf.Name})(_\d+)?$")).Select(Function(kvp) kvp.Value).ToArray()
                        ' make the values from the textentrypanels into a comma separated list
                        If index > 0 Then commandRequest.Append(",")
                        commandRequest.Append(Uri.EscapeDataString(tePanel.EnteredText))
                        index += 1
                    Next

                    commandRequest.Append("&")
                    CommandsWrittenSoFar.Add(CommandField)
                End If
            End If
        Next
        commandRequest.Append("Result=1&")
        commandRequest.Append($"GUID={ResultOperation.CommandGUID}")

        ' Dont bother with checking the SendCommand outcome
        DSEConnectionHandler.getInstance("localhost", 19336).Write(commandRequest.ToString)
        ' Set regardless of how the write turned out, so OnFormClosing lets the close through.
        SendSuccessful = True

        ' Close this form
        Me.Close()
    End Sub

#Region "Scanpanel Events"
    ''' <summary>
    ''' Passes the rejected text to the first other panel that is still Enabled and whose item
    ''' validates it. If no panel qualifies, the text is dropped.
    ''' </summary>
    Private Sub HandleScanPanelCorrect(sender As ScannerBoxTextEntryPanel, enterText As String)
        For Each stbe As ScannerBoxTextEntryPanel In TextEntryPanelList.Values
            If stbe IsNot sender AndAlso stbe.ScannerEnabled = BeltadorScannerBox.ScannerBoxStates.Enabled AndAlso stbe.EntryPanelScanItem.Validate(enterText) Then
                stbe.EnterText(enterText)
                Return
            End If
        Next
    End Sub

    ''' <summary>
    ''' When every panel is Accepted, the command is sent and the form closes. Otherwise focus moves
    ''' on to the next unaccepted panel.
    ''' </summary>
    Private Sub HandleScanPanelAccepted(sender As ScannerBoxTextEntryPanel)
        Dim done As Boolean = True
        ' Check if everything is accepted
        For Each stbe As ScannerBoxTextEntryPanel In TextEntryPanelList.Values
            If stbe.ScannerEnabled <> BeltadorScannerBox.ScannerBoxStates.Accepted Then
                done = False
            End If
        Next
        If done Then
            SendResultOperation()
        Else
            FocusNextPanel()
        End If
    End Sub

    ''' <summary>
    ''' Errors show in dark red, and any other notice type in the title's color.
    ''' </summary>
    Private Sub HandleScanPanelNoticeRequest(sender As ScannerBoxTextEntryPanel, noticeText As String, noticeType As Integer)
        Select Case noticeType
            Case BeltadorScannerBox.ScannerBoxNoticeType.Error
                Result.ForeColor = Color.DarkRed
                Result.Text = noticeText
            Case Else
                Result.ForeColor = Title.ForeColor
                Result.Text = noticeText
        End Select
    End Sub

#End Region

    Private Sub frmRunConditionalIncomingScanItemPrompt_Shown(sender As Object, e As EventArgs) Handles Me.Shown

    End Sub

#Region "Help"
    ''' <summary>
    ''' Any close with reason UserClosing, which includes calls to Close from code, is cancelled
    ''' until SendSuccessful is set. Other close reasons pass through.
    ''' </summary>
    Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
        ' Stops the user from being able to close this form without making the entry selection
        Select Case e.CloseReason
            Case CloseReason.UserClosing
                If SendSuccessful = False Then e.Cancel = True
        End Select
        MyBase.OnFormClosing(e)
    End Sub

    ''' <summary>
    ''' Clears the shared flag so a later ShowForm can open a new prompt.
    ''' </summary>
    Private Sub Me_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        IsShowing = False
    End Sub
#End Region
End Class
