' Provides a scanner input control for an HMI screen. It reads a scanner configuration XML file,
' builds one text entry panel for each "Incoming" scan item, validates each scanned value, and
' sends a StartCycle request to the engine connection once every panel has accepted a value. Tag
' updates flow through UpdateValues into UpdateDisplay, where connection status, run mode and the
' enabled tag/value pair choose the box state. The ScannerState setter then recolors the box and
' pushes a state to each panel. Panels reach back to the box through Parent.Parent to report
' acceptance, check uniqueness and re-route text. Save and Create round-trip layout, tags, font,
' per-state colors and disabled-display texts through a one-row DataTable.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.IO.Compression
Imports TelraNix
Imports AlveZa
Imports AlveZa.Components.Tags
Imports BeltadorMessaging
Imports TormeMex

Public Partial Class BeltadorScannerBox : Inherits ReadDisplayObject


#Region "Public Interface"
    ''' <summary>
    ''' Refreshed from an environment tag on every UpdateDisplay. When True, Tab in a panel's text
    ''' box accepts the entry just as Enter does, instead of moving focus.
    ''' </summary>
    Public ScannerAllowTabAcceptEnabled As Boolean = False

    ''' <summary>
    ''' The integer values of Disabled through ManualMode (0 to 5) index StateBackgroundColors and
    ''' StateForegroundColors, so the enum order and the array order must stay in step. NotSet (-1)
    ''' means no state has been applied yet, and the ScannerState setter ignores it.
    ''' </summary>
    Public Enum ScannerBoxStates
        NotSet = -1
        Disabled = 0
        Enabled = 1
        Accepted = 2
        PLCDisconnected = 3
        DSEDisconnected = 4
        ManualMode = 5
    End Enum

    ''' <summary>
    ''' The kind of notice a scan entry panel asks to show.
    ''' </summary>
    Public Enum ScannerBoxNoticeType
        Notice
        [Error]
    End Enum

    ''' <summary>
    ''' Holds one label/text pair that the box shows in place of the entry panels while it is
    ''' Disabled. LoadDisabledTexts splits a saved string on brackets and feeds each segment to the
    ''' string constructor, so Save and Load must stay compatible.
    ''' </summary>
    Public Class DisabledDisplayInfo

        Private sDisplayLabel As String
        Private sDisplayBaseText As String

        Public ReadOnly Property DisplayLabel As String
            Get
                Return sDisplayLabel
            End Get
        End Property

        Public ReadOnly Property DisplayBaseText As String
            Get
                Return sDisplayBaseText
            End Get
        End Property

        Public Sub New(Label As String, BaseText As String)
            sDisplayLabel = Label
            sDisplayBaseText = BaseText
        End Sub

        ''' <summary>
        ''' Accepts text in the form Save produces. Brackets are optional, because Load strips them
        ''' anyway.
        ''' </summary>
        Public Sub New(SaveValue As String)
            Load(SaveValue)
        End Sub

        ''' <summary>
        ''' Produces "[DISPLAYLABEL=...,DISPLAYBASETEXT=...]" with both values passed through
        ''' EncodeForSaving. Load reverses this with DecodeFromSave, and the designer dialog copies
        ''' entries through this round trip.
        ''' </summary>
        Public Function Save() As String
            Dim sb As New System.Text.StringBuilder
            sb.Append("[")

            sb.Append($"DISPLAYLABEL={RegularExpression.EncodeForSaving(sDisplayLabel)},")
            sb.Append($"DISPLAYBASETEXT={RegularExpression.EncodeForSaving(sDisplayBaseText)}")
            sb.Append("]")

            Return sb.ToString
        End Function

        ''' <summary>
        ''' Removes every bracket, splits on commas (dropping empty pieces), and splits each item
        ''' containing '=' into a field name and a trimmed value. For example,
        ''' "[DISPLAYLABEL=Part,DISPLAYBASETEXT=X]" gives label "Part" and base text "X" after
        ''' decoding. Field names are matched in upper case, unknown fields are ignored, and a field
        ''' that is absent stays Nothing. Only the text between the first and second '=' is kept as
        ''' the value.
        ''' </summary>
        Private Sub Load(SaveValue As String)
            SaveValue = SaveValue.Replace("[", "")
            SaveValue = SaveValue.Replace("]", "")

            Dim items As String() = SaveValue.Split({","c}, StringSplitOptions.RemoveEmptyEntries)
            For i As Integer = 0 To items.Length - 1
                Dim item As String = items(i)
                If item.Contains("=") Then
                    Dim pairs As String() = item.Split({"="c}, StringSplitOptions.None)
                    Dim Field As String = pairs(0)
                    Dim Value As String = pairs(1).Trim()

                    Select Case Field.ToUpper
                        Case "DISPLAYLABEL"
                            sDisplayLabel = RegularExpression.DecodeFromSave(Value)
                        Case "DISPLAYBASETEXT"
                            sDisplayBaseText = RegularExpression.DecodeFromSave(Value)
                    End Select
                End If
            Next

        End Sub

    End Class

    ''' <summary>
    ''' A two-row table panel for one scan item, with the label taking 40% of the height and the
    ''' text box 60%. It is added to the outer box's DisplayPanel, so Parent.Parent is the
    ''' BeltadorScannerBox; every DirectCast to that type in this class relies on that nesting.
    ''' </summary>
    Private Class ScannerBoxTextEntryPanel : Inherits TableLayoutPanel

        ''' <summary>
        ''' Both delegates are used with BeginInvoke so that text and state changes run on the UI
        ''' thread.
        ''' </summary>
        Private Delegate Sub SetMyText(str As String)
        Public Delegate Sub SetState(s As ScannerBoxStates)

        Private lLabel As AntiAliasedLabel
        Public WithEvents tbText As TextBox
        Private oScanItem As ScanItem
        ''' <summary>
        ''' The panel's own state, separate from the box state. It starts at NotSet and is read by
        ''' the box to decide acceptance and focus.
        ''' </summary>
        Private eState As ScannerBoxStates

        Private fDisplayFont As Font
        Private lastText As String = ""

        ''' <summary>
        ''' Stores the new state first, then applies visuals only while the handle exists and the
        ''' panel is not disposed. A state set before the handle exists is applied later by
        ''' TextPanel_HandleCreated. PLCDisconnected, DSEDisconnected and ManualMode are only
        ''' stored, with no visual change. Any exception while styling is swallowed.
        ''' </summary>
        Public Property ScannerEnabled As ScannerBoxStates
            Get
                Return eState
            End Get
            Set(value As ScannerBoxStates)

                eState = value
                Try
                    If Not (Me.IsDisposed OrElse Not Me.IsHandleCreated) Then
                        Select Case eState
                            Case ScannerBoxStates.Disabled
                                ' Disabled takes the parent's colors and keeps the current text in
                                ' lastText before blocking input.
                                Me.BackColor = Parent.BackColor
                                Me.ForeColor = Parent.ForeColor
                                lastText = tbText.Text
                                tbText.Enabled = False
                            Case ScannerBoxStates.Enabled

                                Me.BackColor = Parent.BackColor
                                Me.ForeColor = Parent.ForeColor

                                tbText.Enabled = True
                                ' Enabled clears the text so that a new scan starts from an empty
                                ' box.
                                changeText("")
                                Me.Visible = True
                            Case ScannerBoxStates.Accepted
                                ' Accepted uses the shared done colors when the box uses system
                                ' colors; otherwise it uses the box's per-state Accepted colors.
                                ' The text box stays enabled and keeps the accepted value.
                                If DirectCast(Parent.Parent, BeltadorScannerBox).UseSystemColors Then
                                    Me.BackColor = TagHandler.GetInstance.DoneBackgroundColor
                                    Me.ForeColor = TagHandler.GetInstance.DoneForegroundColor
                                Else
                                    Me.BackColor = DirectCast(Parent.Parent, BeltadorScannerBox).GetStateBackGroundColor(eState)
                                    Me.ForeColor = DirectCast(Parent.Parent, BeltadorScannerBox).GetStateForeGroundColor(eState)
                                End If

                                tbText.Enabled = True
                                Me.Visible = True

                        End Select
                    End If
                Catch ex As Exception

                End Try

            End Set
        End Property

        Public ReadOnly Property EntryPanelScanItem As ScanItem
            Get
                Return oScanItem
            End Get
        End Property

        ''' <summary>
        ''' Sets the label to the full font and the text box to the same family 2 points smaller.
        ''' For example, 14pt gives a 14pt label and a 12pt box. A font of 2 points or less would
        ''' produce a non-positive size for the text box font.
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
        ''' Produces the "Name=value" pair for the StartCycle request. Only the value is
        ''' URL-escaped; for example, item "Lot" with text "A B" gives "Lot=A%20B".
        ''' </summary>
        Public ReadOnly Property CycleString As String
            Get
                Return EntryPanelScanItem.Name & "=" & Uri.EscapeDataString(tbText.Text)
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

        ''' <summary>
        ''' The config row is a ScanItem row from the scanner DataSet. Its validation rows are found
        ''' in the "Validation" table by matching ScanItem_ID, and both are passed to ScanItem. The
        ''' label shows Display, or Name when Display is null or blank, and the child control names
        ''' are built from that label text.
        ''' </summary>
        Public Sub New(config As DataRow)

            Dim validations() As DataRow = config.Table.DataSet.Tables("Validation").Select("ScanItem_ID=" & config("ScanItem_ID"))
            oScanItem = New ScanItem(config, validations)

            Me.RowStyles.Add(New RowStyle(SizeType.Percent, 40))
            Me.RowStyles.Add(New RowStyle(SizeType.Percent, 60))

            tbText = New TextBox
            ' At this point Height is still the default panel height. Me_Resize sets the real
            ' sizes once the box lays the panel out.
            tbText.Height = Height * 0.6
            tbText.AutoSize = False
            tbText.TextAlign = HorizontalAlignment.Center
            tbText.Visible = True

            lLabel = New AntiAliasedLabel
            If IsDBNull(config("Display")) OrElse String.IsNullOrWhiteSpace(config("Display")) Then
                lLabel.Text = config("Name")
            Else
                lLabel.Text = config("Display")
            End If
            lLabel.Name = $"{lLabel.Text}.Label"
            tbText.Name = $"{lLabel.Text}.TextBox"
            lLabel.AutoSize = False
            lLabel.TextAlign = ContentAlignment.MiddleCenter
            lLabel.BorderStyle = BorderStyle.None
            lLabel.Visible = True

            Me.Controls.Add(lLabel, 0, 0)
            Me.Controls.Add(tbText, 0, 1)
            Me.Visible = True

            ' The ScannerEnabled setter skips styling until a handle exists, so this handler
            ' reapplies the stored state as soon as the handle is created.
            AddHandler Me.HandleCreated, AddressOf TextPanel_HandleCreated

            eState = ScannerBoxStates.NotSet
        End Sub

        ''' <summary>
        ''' Disposes the label and text box and clears references, then always reaches the base
        ''' Dispose through Finally, even if clean-up throws.
        ''' </summary>
        Protected Overrides Sub Dispose(disposing As Boolean)
            Try
                If disposing Then
                    lLabel.Dispose()
                    lLabel = Nothing

                    tbText.Dispose()
                    tbText = Nothing

                    oScanItem = Nothing
                    eState = ScannerBoxStates.Disabled
                    fDisplayFont = Nothing
                    Controls.Clear()
                End If
            Finally
                MyBase.Dispose(disposing)
            End Try
        End Sub

        ''' <summary>
        ''' Splits the height in half between label and text box and insets the text box 5 pixels on
        ''' each side. For example, a 100x80 panel gets a 100x40 label at (0,0) and a 90x40 text box
        ''' at (5,40).
        ''' </summary>
        Public Sub Me_Resize(sender As Object, e As EventArgs) Handles Me.Resize
            Dim halfHeight As Double = Me.Height / 2

            lLabel.Size = New Size(Me.Width, halfHeight)
            lLabel.Location = New Point(0, 0)

            tbText.Size = New Size(Me.Width - 10, halfHeight)
            tbText.Location = New Point(5, halfHeight)
        End Sub

        ''' <summary>
        ''' Marks the Enter character (and Tab, when tab-accept is on) as handled so it is not typed
        ''' into the box; acceptance itself happens in KeyDown. Group and record separator
        ''' characters are appended by hand and the caret is moved to the end, keeping them in the
        ''' scanned value.
        ''' </summary>
        Public Sub tbText_KeyPress(sender As Object, e As KeyPressEventArgs) Handles tbText.KeyPress
            If e.KeyChar = ControlChars.Cr OrElse (DirectCast(Me.Parent.Parent, BeltadorScannerBox).ScannerAllowTabAcceptEnabled AndAlso e.KeyChar = ControlChars.Tab) Then
                e.Handled = True
            ElseIf Asc(e.KeyChar) = 29 OrElse Asc(e.KeyChar) = 30 Then ' Scanner group/record separator characters
                DirectCast(sender, TextBox).Text += Chr(Asc(e.KeyChar))
                DirectCast(sender, TextBox).SelectionStart = CInt(DirectCast(sender, TextBox).Text.Length) + 1
                e.Handled = True

            End If
        End Sub
        ''' <summary>
        ''' Marking Tab as an input key makes the text box receive a KeyDown for Tab instead of the
        ''' form moving focus. Without this, tab-accept could never fire.
        ''' </summary>
        Public Sub tbText_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles tbText.PreviewKeyDown

            Select Case e.KeyCode
                Case Keys.Tab

                    If DirectCast(Me.Parent.Parent, BeltadorScannerBox).ScannerAllowTabAcceptEnabled Then
                        e.IsInputKey = True
                    End If
            End Select

        End Sub
        ''' <summary>
        ''' Up and Down move the caret one character, just as Left and Right do, and the key is
        ''' marked handled only when the move stays inside the text. Return, or Tab when tab-accept
        ''' is on, upper-cases the text and passes it to EnterText.
        ''' </summary>
        Public Sub tbText_KeyDown(sender As Object, e As KeyEventArgs) Handles tbText.KeyDown
            Select Case e.KeyCode
                Case Keys.Up
                    If tbText.SelectionStart - 1 >= 0 Then
                        tbText.SelectionStart = tbText.SelectionStart - 1
                        e.Handled = True
                    End If
                Case Keys.Down
                    If tbText.SelectionStart + 1 <= tbText.Text.Length Then
                        tbText.SelectionStart = tbText.SelectionStart + 1
                        e.Handled = True
                    End If
                Case Keys.Left
                    If tbText.SelectionStart - 1 >= 0 Then
                        tbText.SelectionStart = tbText.SelectionStart - 1
                        e.Handled = True
                    End If
                Case Keys.Right
                    If tbText.SelectionStart + 1 <= tbText.Text.Length Then
                        tbText.SelectionStart = tbText.SelectionStart + 1
                        e.Handled = True
                    End If
                Case Keys.Return
                    e.Handled = True
                    tbText.Text = tbText.Text.ToUpper
                    EnterText(tbText.Text)
                Case Keys.Tab
                    If DirectCast(Me.Parent.Parent, BeltadorScannerBox).ScannerAllowTabAcceptEnabled Then
                        e.Handled = True
                        tbText.Text = tbText.Text.ToUpper
                        EnterText(tbText.Text)
                    End If
            End Select

        End Sub

        ''' <summary>
        ''' Returns whether the entry was accepted; the box-level EnterText uses this to stop at the
        ''' first panel that takes a scan. The dual-scan branch applies only when that customization
        ''' is enabled, the item is "Model #", and the box text is longer than 20 characters and
        ''' contains '$'. It checks tbText.Text rather than the text parameter.
        ''' </summary>
        Public Function EnterText(text As String) As Boolean
            If CustomizationHandler.GetInstance.IsEnabled("BrinenexDualScan") AndAlso EntryPanelScanItem.Name = "Model #" AndAlso tbText.Text.Length > 20 AndAlso tbText.Text.Contains("$") Then
                ' The combined scan is split on '$' and this box is cleared. With 4 or more parts,
                ' each part goes to the first panel in the box whose scan item validates it, which
                ' may be this panel. With fewer than 4 parts, nothing is entered, yet True is
                ' still returned.
                Dim parts() As String = Split(tbText.Text, "$")
                tbText.Text = ""
                If parts.Length >= 4 Then
                    For Each part As String In parts
                        For Each entryPanel In DirectCast(Parent.Parent, BeltadorScannerBox).TextEntryPanelList
                            If entryPanel.EntryPanelScanItem.Validate(part) Then
                                entryPanel.EnterText(part)
                                Exit For
                            End If
                        Next
                    Next
                End If
                Return True

            Else
                Dim textaccepted As Boolean = EntryPanelScanItem.Validate(text)

                ' For OPID the ScanItem validation result is replaced entirely by the operator box
                ' check. An invalid OPID shows an OK prompt, clears the box and returns False
                ' without running any validation action.
                If EntryPanelScanItem.Name.Equals("OPID") Then
                    textaccepted = BeltadorOperatorBox.CheckValidation(text, text)
                    If Not textaccepted Then
                        Dim prompt As New PromptForm
                        prompt.StartPosition = FormStartPosition.CenterParent
                        Dim promptResult = prompt.ShowPrompt("'" & text & "' is not valid for " & EntryPanelScanItem.Name, "Invalid Scan Entry", PromptForm.PromptType.OK, PromptForm.PromptThemes.Info).Result
                        tbText.Clear()
                        Return textaccepted
                    End If
                End If

                Dim action As ScanItemValidation.ValidationAction = EntryPanelScanItem.ActionToPerform
                Dim Additional As String = ""
                Try
                    ' Selects every validation whose text is "UNIQUE", ignoring case. Only the
                    ' first one's action is used when the value turns out to be a duplicate.
                    Dim UniqueValidations As IEnumerable(Of ScanItemValidation) = EntryPanelScanItem.Validations.Cast(Of Object).Select(Function(siv As Object) CType(siv, ScanItemValidation)).Where(Function(siv As ScanItemValidation) siv.ValidationText.Equals("UNIQUE", StringComparison.CurrentCultureIgnoreCase))

                    If UniqueValidations.Count > 0 Then
                        Dim chkValue As String = EnteredText
                        ' The box is cleared before ValidateText so that this panel's own copy is
                        ' not counted as a duplicate, and the value is restored afterwards. For
                        ' example, if another panel already holds "ABC", scanning "abc" here fails
                        ' the check, because the comparison ignores case.
                        tbText.Clear()
                        Dim uniqueResult As Boolean = DirectCast(Parent.Parent, BeltadorScannerBox).ValidateText(chkValue)
                        'If not unique..
                        If textaccepted And Not uniqueResult Then
                            textaccepted = False
                            action = UniqueValidations(0).Action
                            Additional = " - Requires UNIQUE."
                        End If

                        tbText.Text = chkValue
                    End If
                Catch ex As Exception
                    ' A failure here is only reported remotely. textaccepted keeps the result from
                    ' Validate, and the UNIQUE rule is not applied.
                    AlveZa.[Global].Functions.SubmitRemoteLog(DSEConnectionHandler.getInstance("localhost", 19336).Host, DSEConnectionHandler.getInstance("localhost", 19336).Port, "Could not check or perform UNIQUE scan item validation.", 78)
                End Try

                ' On acceptance the panel shows the value, becomes Accepted, and tells the box.
                ' The box then either moves to Accepted for the whole set or focuses the next
                ' panel still waiting for a scan.
                If textaccepted Then
                    AcceptText(text)
                    SetNewState(ScannerBoxStates.Accepted)
                    DirectCast(Parent.Parent, BeltadorScannerBox).SubPanelAccepted()
                Else
                    Select Case action
                        ' Ignore treats an invalid value exactly like a valid one.
                        Case ScanItemValidation.ValidationAction.Ignore
                            AcceptText(text)
                            SetNewState(ScannerBoxStates.Accepted)
                            DirectCast(Parent.Parent, BeltadorScannerBox).SubPanelAccepted()
                        ' Discard reports the rejection through the system message tags, with
                        ' error status, and then clears the entry. A failure to write those tags
                        ' is swallowed.
                        Case ScanItemValidation.ValidationAction.Discard
                            Try
                                TagHandler.GetInstance.Taglist.Tag("SeldaVex", "System Message").Value = "'" & text & "' Is Not Valid For Scan Field '" & EntryPanelScanItem.Name & "'." & Additional
                                TagHandler.GetInstance.Taglist.Tag("SeldaVex", "System Message Status").Value = BeltadorStatusBar.MessageTypes.ErrorMessage
                            Catch ex As Exception

                            End Try

                            tbText.Clear()
                        ' Prompt builds an error-themed MessageDisplay naming the scan item and
                        ' clears the entry.
                        Case ScanItemValidation.ValidationAction.Prompt
                            Dim line As String = EntryPanelScanItem.Name & " is invalid." & Additional
                            Dim md As New MessageDisplay(line, Theme.Themes.Error, ButtonType.Okay, Nothing)
                            tbText.Clear()
                        ' Correct hands the typed value to the box-level EnterText, which offers
                        ' it to the other panels that are not Disabled and whose scan item
                        ' validates it.
                        Case ScanItemValidation.ValidationAction.Correct
                            Dim chkValue As String = EnteredText
                            tbText.Clear()
                            DirectCast(Parent.Parent, BeltadorScannerBox).EnterText(chkValue)
                    End Select
                End If
                Return textaccepted
            End If

        End Function

        ''' <summary>
        ''' Works only once the handle exists. It then posts the text change to the UI thread and
        ''' sends UpdatePendingScanItem to the engine with the raw value, which is not escaped here,
        ''' unlike CycleString. Without a handle, neither step happens.
        ''' </summary>
        Private Sub AcceptText(scanValue As String)
            Dim textSetter As New SetMyText(AddressOf changeText)

            If Me.IsHandleCreated Then
                Me.BeginInvoke(textSetter, scanValue)
                Dim hmiName As String = frmMainScreen.getInstance.HmiName
                DSEConnectionHandler.getInstance("localhost", 19336).Write($"GET /UpdatePendingScanItem?ScanItemName={oScanItem.Name}&Value={scanValue}&HMIName={hmiName}")
            End If

        End Sub

        Private Sub changeText(str As String)
            tbText.Text = str
            lastText = str
        End Sub

        Private Sub changeState(s As ScannerBoxStates)
            ScannerEnabled = s
        End Sub

        ''' <summary>
        ''' Marshals the state change to the UI thread when needed. Exceptions from BeginInvoke,
        ''' such as on a disposed panel, are swallowed. On the UI thread the state changes
        ''' immediately, which SubPanelAccepted relies on when it checks states right after an
        ''' accept.
        ''' </summary>
        Public Sub SetNewState(s As ScannerBoxStates)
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
        ''' Assigning the property to itself reruns the setter now that a handle exists, so a state
        ''' set earlier finally gets its colors and enablement.
        ''' </summary>
        Private Sub TextPanel_HandleCreated(sender As Object, e As EventArgs)
            ScannerEnabled = ScannerEnabled
        End Sub

    End Class
#End Region


    ''' <summary>
    ''' Kept in configuration order. That order sets the left-to-right layout, the focus order and
    ''' the order of pairs in the StartCycle request.
    ''' </summary>
    Private TextEntryPanelList As New List(Of ScannerBoxTextEntryPanel)


    Private bScannerEnabled As Boolean = False
    Private sScannerEnabledTag As String = ""
    Private sScannerEnabledValueTag As String = ""
    Private fDisplayFont As New Font("Arial", 14)
    ''' <summary>
    ''' eState is the box state. previousState remembers the last Accepted, Disabled or Enabled
    ''' state before a disconnection or manual mode, so UpdateDisplay can return to it.
    ''' </summary>
    Private eState As ScannerBoxStates = ScannerBoxStates.NotSet
    Private previousState As ScannerBoxStates = ScannerBoxStates.NotSet
    Private bEnoughTimeHasPassedSinceStartCycle As Boolean = False

    ''' <summary>
    ''' Subscribes to the connection status and run mode tags, and builds the full-size message
    ''' overlay used for disconnected and manual-mode notices.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        bPasteable = False

        AddTag(ConnectionStatusTag)
        AddTag(frmMainScreen.getInstance.RunModeTag)

        MessageLabel.AutoSize = False
        MessageLabel.Size = Me.Size
        MessageLabel.Location = New Point(0, 0)
        MessageLabel.Anchor = AnchorStyles.None ' reset anchor so that it docks to parent properly
        MessageLabel.TextAlign = ContentAlignment.MiddleCenter
        MessageLabel.Font = New Font("TAHOMA", 24, FontStyle.Bold)
        MessageLabel.Visible = False

        ' Reading Handle forces the label's handle to be created. SetMessageLabelText and
        ' SetMessageLabelVisible both do nothing until MessageLabel.IsHandleCreated is true.
        Dim labelHandle = MessageLabel.Handle
        DirectCast(DisplayPanel, Control).Controls.Add(MessageLabel)

        DisabledDisplayList = New List(Of DisabledDisplayInfo)
        DisabledPanelList = New List(Of Panel)
    End Sub

    ''' <summary>
    ''' Hooks UpdateValues to the tag-updated event only while the control is visible; when hidden,
    ''' it does nothing.
    ''' </summary>
    Private Sub TriggerHandler()
        If Me.Visible Then
            AddHandler TagHandler.GetInstance.TagValueUpdatedEvent, AddressOf UpdateValues
        Else

        End If
    End Sub

    Protected dlgFont As New FontDialog
    Protected WithEvents mnuFontToolStripMenuItem As ToolStripMenuItem

    ''' <summary>
    ''' A one-shot timer whose tick sets bEnoughTimeHasPassedSinceStartCycle and then disposes
    ''' itself.
    ''' </summary>
    Private WithEvents AcceptWaitTimer As Timer

    Private MessageLabel As New AntiAliasedLabel
    Private TimeAtAccepted As Date

    Protected WithEvents mnuFocusTestToolStripMenuItem As ToolStripMenuItem
    Private WithEvents FocusTimer As System.Timers.Timer


    ''' <summary>
    ''' Chooses between the shared TagHandler state colors and this box's own per-state arrays. The
    ''' menu check mark is kept in step whenever the menu item exists.
    ''' </summary>
    Public Property UseSystemColors As Boolean
        Get
            Return bUseSystemColors
        End Get
        Set(value As Boolean)
            bUseSystemColors = value
            If mnuUseSystemColorToolStripMenuItem IsNot Nothing Then
                mnuUseSystemColorToolStripMenuItem.Checked = value
            End If

            'A change here, means I need to re-evaluate how the bg and fg colors for disabled and enabled states are configured
            ScannerState = ScannerState
        End Set
    End Property

    ''' <summary>
    ''' The tag whose parsed value is compared with ScannerEnabledValueTag. When the two are equal,
    ''' UpdateDisplay moves a Disabled box to Enabled, and a mismatch moves an Enabled box back to
    ''' Disabled.
    ''' </summary>
    Public Property ScannerEnabledTag() As String
        Get
            Return sScannerEnabledTag
        End Get
        Set(ByVal Value As String)
            sScannerEnabledTag = Value
        End Set
    End Property

    Public Property ScannerEnabledValueTag() As String
        Get
            Return sScannerEnabledValueTag
        End Get
        Set(ByVal Value As String)
            sScannerEnabledValueTag = Value
        End Set
    End Property

    ''' <summary>
    ''' Pushes the font to every entry panel and to every control inside the disabled-display
    ''' panels, so panels built later still need this property reassigned, as BuildFromScannerConfig
    ''' does.
    ''' </summary>
    Public Overrides Property TextFont As Font
        Get
            Return fDisplayFont
        End Get
        Set(value As Font)
            fDisplayFont = value

            For Each entryPanel As ScannerBoxTextEntryPanel In TextEntryPanelList
                entryPanel.DisplayFont = fDisplayFont
            Next


            If DisabledPanelList IsNot Nothing AndAlso DisabledPanelList.Count > 0 Then
                For Each pnl As Panel In DisabledPanelList
                    For Each ctl As Control In pnl.Controls
                        ctl.Font = fDisplayFont
                    Next
                Next
            End If
        End Set
    End Property

    Public ReadOnly Property LastAcceptedTime As Date
        Get
            Return TimeAtAccepted
        End Get
    End Property

    ''' <summary>
    ''' Acts only when the new state differs from eState, is not NotSet, and the panel list exists.
    ''' Each branch sets the box colors (shared tag colors or the per-state arrays), shows or hides
    ''' the message overlay, and pushes a state to every panel. eState is assigned only at the end,
    ''' so a branch that returns early after an InvalidOperationException leaves eState unchanged,
    ''' and the next assignment of the same target state runs again. Other exceptions are logged.
    ''' </summary>
    Public Property ScannerState As ScannerBoxStates
        Get
            Return eState
        End Get
        Set(ByVal bState As ScannerBoxStates)
            If eState <> bState AndAlso bState <> ScannerBoxStates.NotSet AndAlso TextEntryPanelList IsNot Nothing Then
                Try
                    Select Case bState
                        Case ScannerBoxStates.Disabled

                            If bUseSystemColors Then
                                BackgroundColor = TagHandler.GetInstance.InactiveBackgroundColor
                                ForegroundColor = TagHandler.GetInstance.InactiveForegroundColor
                            Else
                                BackgroundColor = StateBackgroundColors(bState)
                                ForegroundColor = StateForegroundColors(bState)
                            End If
                            SetMessageLabelVisible(False)

                            Try
                                For i As Integer = 0 To TextEntryPanelList.Count - 1
                                    If TextEntryPanelList Is Nothing Then
                                        Return
                                    End If
                                    ' The loop rechecks the list on each pass and returns on
                                    ' InvalidOperationException, which is raised when the list is
                                    ' changed during iteration.
                                    TextEntryPanelList.Item(i).SetNewState(ScannerBoxStates.Disabled)
                                Next
                            Catch ex As InvalidOperationException
                                Return
                            End Try

                        Case ScannerBoxStates.Enabled

                            If bUseSystemColors Then
                                BackgroundColor = TagHandler.GetInstance.ActiveBackgroundColor
                                ForegroundColor = TagHandler.GetInstance.ActiveForegroundColor
                            Else
                                BackgroundColor = StateBackgroundColors(bState)
                                ForegroundColor = StateForegroundColors(bState)
                            End If
                            SetMessageLabelVisible(False)

                            Try
                                For i As Integer = 0 To TextEntryPanelList.Count - 1
                                    If TextEntryPanelList Is Nothing Then
                                        Return
                                    End If
                                    TextEntryPanelList.Item(i).SetNewState(ScannerBoxStates.Enabled)
                                Next
                            Catch ex As InvalidOperationException
                                Return
                            End Try

                            ' Assigning the WithEvents field attaches FocusTimer_Tick to Elapsed
                            ' through its Handles clause. The task waits 500 ms before starting
                            ' the 500 ms timer, so the first focus attempt comes about one second
                            ' after the box is enabled.
                            FocusTimer = New System.Timers.Timer
                            FocusTimer.Interval = 500

                            Task.Run(Sub()
                                         Threading.Thread.Sleep(500)
                                         If FocusTimer IsNot Nothing Then
                                             FocusTimer.Start()
                                         End If
                                     End Sub)

                        ' Panels are set to Disabled, not Accepted, once the whole set is
                        ' complete, so no further scan is taken until the box is enabled again.
                        Case ScannerBoxStates.Accepted 'Accepted for ALL text entry boxes 

                            If bUseSystemColors Then
                                BackgroundColor = TagHandler.GetInstance.DoneBackgroundColor
                                ForegroundColor = TagHandler.GetInstance.DoneForegroundColor
                            Else
                                BackgroundColor = StateBackgroundColors(bState)
                                ForegroundColor = StateForegroundColors(bState)
                            End If
                            SetMessageLabelVisible(False)

                            Try
                                For i As Integer = 0 To TextEntryPanelList.Count - 1
                                    If TextEntryPanelList Is Nothing Then
                                        Return
                                    End If
                                    TextEntryPanelList.Item(i).SetNewState(ScannerBoxStates.Disabled)
                                Next
                            Catch ex As InvalidOperationException
                                Return
                            End Try

                            ' StartCycle contains no Await, so it runs to completion here and
                            ' writes the request before eState becomes Accepted. TimeAtAccepted
                            ' then starts the Scanner_DisableWaitTime countdown that UpdateDisplay
                            ' checks.
                            StartCycle()
                            bEnoughTimeHasPassedSinceStartCycle = False
                            TimeAtAccepted = Now

                        ' In both disconnected states the overlay takes the error colors and shows
                        ' the notice, and every panel is disabled.
                        Case ScannerBoxStates.PLCDisconnected


                            If bUseSystemColors Then
                                BackgroundColor = TagHandler.GetInstance.ErrorBackgroundColor
                                ForegroundColor = TagHandler.GetInstance.ErrorForegroundColor
                                MessageLabel.BackColor = TagHandler.GetInstance.ErrorBackgroundColor
                                MessageLabel.ForeColor = TagHandler.GetInstance.ErrorForegroundColor
                            Else
                                BackgroundColor = StateBackgroundColors(bState)
                                ForegroundColor = StateForegroundColors(bState)
                                MessageLabel.BackColor = StateBackgroundColors(bState)
                                MessageLabel.ForeColor = StateForegroundColors(bState)
                            End If
                            SetMessageLabelText("PLC Disconnected from BeltaDor Engine")

                            Try
                                For i As Integer = 0 To TextEntryPanelList.Count - 1
                                    If TextEntryPanelList Is Nothing Then
                                        Return
                                    End If
                                    TextEntryPanelList.Item(i).SetNewState(ScannerBoxStates.Disabled)
                                Next
                            Catch ex As InvalidOperationException
                                Return
                            End Try
                        Case ScannerBoxStates.DSEDisconnected


                            If bUseSystemColors Then
                                BackgroundColor = TagHandler.GetInstance.ErrorBackgroundColor
                                ForegroundColor = TagHandler.GetInstance.ErrorForegroundColor
                                MessageLabel.BackColor = TagHandler.GetInstance.ErrorBackgroundColor
                                MessageLabel.ForeColor = TagHandler.GetInstance.ErrorForegroundColor
                            Else
                                BackgroundColor = StateBackgroundColors(bState)
                                ForegroundColor = StateForegroundColors(bState)
                                MessageLabel.BackColor = StateBackgroundColors(bState)
                                MessageLabel.ForeColor = StateForegroundColors(bState)
                            End If
                            SetMessageLabelText("Disconnected from Beltador Engine.")

                            Try
                                If TextEntryPanelList Is Nothing Then
                                    Return
                                End If
                                For i As Integer = 0 To TextEntryPanelList.Count - 1
                                    If TextEntryPanelList Is Nothing Then
                                        Return
                                    End If
                                    TextEntryPanelList.Item(i).SetNewState(ScannerBoxStates.Disabled)
                                Next
                            Catch ex As InvalidOperationException
                                Return
                            End Try
                        ' Manual mode uses the inactive colors, shows a "Manual Mode" notice and
                        ' disables every panel until UpdateDisplay sees an auto run mode again.
                        Case ScannerBoxStates.ManualMode
                            If bUseSystemColors Then
                                BackgroundColor = TagHandler.GetInstance.InactiveBackgroundColor
                                ForegroundColor = TagHandler.GetInstance.InactiveForegroundColor
                                If MessageLabel IsNot Nothing Then
                                    MessageLabel.BackColor = TagHandler.GetInstance.InactiveBackgroundColor
                                    MessageLabel.ForeColor = TagHandler.GetInstance.InactiveForegroundColor
                                End If
                            Else
                                BackgroundColor = StateBackgroundColors(bState)
                                ForegroundColor = StateForegroundColors(bState)
                                If MessageLabel IsNot Nothing Then
                                    MessageLabel.BackColor = BackgroundColor
                                    MessageLabel.ForeColor = ForegroundColor
                                End If
                            End If

                            SetMessageLabelText("Manual Mode")
                            Try
                                For i As Integer = 0 To TextEntryPanelList.Count - 1

                                    If TextEntryPanelList Is Nothing Then
                                        Return
                                    End If
                                    TextEntryPanelList.Item(i).SetNewState(ScannerBoxStates.Disabled)
                                Next
                            Catch ex As InvalidOperationException
                                Return
                            End Try

                    End Select


                    eState = bState
                Catch ex As Exception
                    Try
                        Log.GetInstance().AddLogItem($"Scanner State Exception. {ex.Message} - {ex.StackTrace}", LogItem.BeltadorEvents.GenericLoggedError, LogLevel.Info)
                    Catch ex2 As Exception

                    End Try


                End Try
            End If
        End Set
    End Property

    ''' <summary>
    ''' A list of '&amp;'-separated name=value pairs. Scan items whose names appear here get no
    ''' entry panel, and the whole string is passed through ParseDisplayText and appended to the
    ''' StartCycle request.
    ''' </summary>
    Private sAppendToStart As String = ""
    Public Property AppendToStart As String
        Get
            Return sAppendToStart
        End Get
        Set(value As String)
            sAppendToStart = value
        End Set
    End Property


    ''' <summary>
    ''' Reposts itself to the UI thread when needed, then rebuilds the box from scratch. It drops
    ''' the entry panels, disposes the disabled panels and re-adds the message overlay, then reads
    ''' the configuration. A missing file returns with no entry panels; a read failure is reported
    ''' through FileFailure. Only NullReferenceException is caught around the rest.
    ''' </summary>
    Public Sub BuildFromScannerConfig()

        Try

            If Me.InvokeRequired Then
                Me.BeginInvoke(Sub() BuildFromScannerConfig())
                Return
            End If

            If TextEntryPanelList IsNot Nothing Then
                TextEntryPanelList.Clear()
            End If
            DisplayPanel.Controls.Clear()

            While DisabledPanelList.Count > 0
                Dim p As Panel = DisabledPanelList(0)
                DisabledPanelList.RemoveAt(0)
                p.Dispose()
            End While

            DisplayPanel.Controls.Add(MessageLabel)

            Dim oScannerConfig As New DataSet
            Try

                ' Reading this schema first gives the DataSet fixed column types and a
                ' "Validation" table nested under "ScanItem". The entry panel constructor filters
                ' that table by ScanItem_ID.
                Dim xmlstruct As String = "<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema""><xs:element name=""SCANNERCONFIG""><xs:complexType><xs:sequence><xs:element maxOccurs=""unbounded"" name=""ScanItem""><xs:complexType><xs:sequence><xs:element name=""Name"" type=""xs:string"" /><xs:element name=""Display"" default="""" type=""xs:string"" /><xs:element name=""Type"" type=""xs:string"" /><xs:element name=""SubstringType"" minOccurs=""0"" type=""xs:int""/><xs:element name=""BranchConditional"" minOccurs=""0"" type=""xs:string""/><xs:element name=""Source"" /><xs:element name=""Start"" type=""xs:string"" /><xs:element name=""Stop"" /><xs:element name=""Length"" /><xs:element name=""ShowManual"" type=""xs:boolean"" /><xs:element name=""EarlyScan"" type=""xs:boolean"" default=""false"" /><xs:element minOccurs=""0"" name=""Validation""><xs:complexType><xs:sequence><xs:element name=""Rule"" type=""xs:string"" /><xs:element name=""Action"" type=""xs:int"" /></xs:sequence></xs:complexType></xs:element></xs:sequence></xs:complexType></xs:element></xs:sequence></xs:complexType></xs:element></xs:schema>"
                oScannerConfig.ReadXmlSchema(New System.IO.StringReader(xmlstruct)) 'just get the reader to read the setup struct. 
                Dim configFile As BeltaDorFile = FileHandler.getInstance.GetFile("ScannerConfig.xml")
                If configFile Is Nothing Then Return
                oScannerConfig.ReadXml(New System.IO.MemoryStream(configFile.FileBytes))

            Catch ex As Exception
                FileHandler.getInstance.FileFailure("ScannerConfig.xml", ex.Message)
                Return
            End Try


            Dim appendsTags As New Dictionary(Of String, String)
            ' For example, "Lot=1&Shift=2" gives {Lot: 1, Shift: 2}. Pieces without exactly one
            ' '=' are skipped. A name repeated in the string makes Add throw, which the
            ' surrounding NullReferenceException catch does not handle.
            Dim appendsString As String() = sAppendToStart.Split(New Char() {"&"c}, StringSplitOptions.RemoveEmptyEntries)
            For idx As Integer = 0 To appendsString.Length - 1
                Dim aSplit() = appendsString(idx).Split(New Char() {"="c}, StringSplitOptions.None)
                If aSplit.Count = 2 Then
                    appendsTags.Add(aSplit(0), aSplit(1))
                End If
            Next

            For Each drScanItem As DataRow In oScannerConfig.Tables("ScanItem").Rows
                ' Only "Incoming" items get an entry panel, and items supplied through
                ' AppendToStart are left out.
                If drScanItem("Type") = "Incoming" AndAlso Not appendsTags.ContainsKey(drScanItem("Name")) Then

                    Dim scannerTextEntryPanel As New ScannerBoxTextEntryPanel(drScanItem)
                    scannerTextEntryPanel.Visible = True
                    TextEntryPanelList.Add(scannerTextEntryPanel)
                    Me.DisplayPanel.Controls.Add(scannerTextEntryPanel)


                    ' Each new panel starts in the box's current state, so panels rebuilt while
                    ' Disabled stay disabled.
                    scannerTextEntryPanel.SetNewState(eState)

                End If
            Next



            ' Reassigning TextFont pushes the font to the newly built panels, and Me_Resize lays
            ' them out across the width.
            Me.TextFont = TextFont
            Me_Resize(Me, Nothing)
            ScannerState = ScannerState

        Catch nue As NullReferenceException

        End Try


    End Sub

    ''' <summary>
    ''' Offers a scan to each panel in order. The first panel that is not Disabled, whose scan item
    ''' validates the text, and whose own EnterText returns True keeps it. Accepted panels are not
    ''' skipped, so a matching rescan can replace an accepted value. If no panel takes the text, it
    ''' is dropped without notice.
    ''' </summary>
    Public Sub EnterText(scanText As String)

        For Each entryPanel As ScannerBoxTextEntryPanel In TextEntryPanelList
            If entryPanel.ScannerEnabled <> ScannerBoxStates.Disabled AndAlso entryPanel.EntryPanelScanItem.Validate(scanText) Then
                If entryPanel.EnterText(scanText) Then
                    Return
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Returns False when any panel already holds the text, ignoring case. With no panels, or no
    ''' match, it returns True.
    ''' </summary>
    Public Function ValidateText(scanText As String) As Boolean
        Dim bValid As Boolean = True
        For Each entryPanel As ScannerBoxTextEntryPanel In TextEntryPanelList
            If entryPanel.EnteredText.Equals(scanText, StringComparison.CurrentCultureIgnoreCase) Then
                bValid = False
                Exit For
            End If
        Next

        Return bValid
    End Function

    ''' <summary>
    ''' Called by a panel after it accepts a value. When every panel is Accepted, the box becomes
    ''' Accepted, which triggers StartCycle. Otherwise focus moves to the first panel still waiting
    ''' for a scan.
    ''' </summary>
    Public Sub SubPanelAccepted()
        Dim allDone As Boolean = True
        For Each entryPanel As ScannerBoxTextEntryPanel In TextEntryPanelList
            If entryPanel.ScannerEnabled <> ScannerBoxStates.Accepted Then
                allDone = False
            End If
        Next
        If allDone Then
            ScannerState = ScannerBoxStates.Accepted
        Else
            FocusNextPanel()
        End If
    End Sub

    ''' <summary>
    ''' The state's integer value is the array index, so Disabled reads slot 0 and ManualMode reads
    ''' slot 5.
    ''' </summary>
    Public Function GetStateBackGroundColor(state As ScannerBoxStates) As Color
        Return StateBackgroundColors(state)
    End Function

    ''' <summary>
    ''' Stores the color in the slot for the state, then reassigns ScannerState.
    ''' </summary>
    Public Sub SetStateBackGroundColor(state As ScannerBoxStates, newColor As Color)
        StateBackgroundColors(state) = newColor
        ScannerState = ScannerState
    End Sub

    Public Function GetStateForeGroundColor(state As ScannerBoxStates) As Color
        Return StateForegroundColors(state)
    End Function

    Public Sub SetStateForeGroundColor(state As ScannerBoxStates, newColor As Color)
        StateForegroundColors(state) = newColor
        ScannerState = ScannerState
    End Sub

    ''' <summary>
    ''' Builds the request from the panels in list order. For example, panels Lot="A1" and
    ''' Model="X", no OPID panel, operator OPID "42", an empty AppendToStart and HMI name "HMI1"
    ''' give "GET /StartCycle?Lot=A1&amp;Model=X&amp;OPID=42&amp;Name=HMI1". scanValues keeps the
    ''' raw, unescaped text by item name for the badge-login customization.
    ''' </summary>
    Private Async Sub StartCycle()
        Dim sb As New System.Text.StringBuilder
        sb.Append("GET /StartCycle?")
        Dim hasOpid As Boolean = False
        Dim scanValues As New Dictionary(Of String, String)

        For Each entryPanel As ScannerBoxTextEntryPanel In TextEntryPanelList
            Dim cycleText As String = entryPanel.CycleString
            If entryPanel.EntryPanelScanItem.Name = "OPID" Then
                hasOpid = True
            End If
            sb.Append(cycleText & "&")
            If scanValues.ContainsKey(entryPanel.EntryPanelScanItem.Name) Then
                scanValues(entryPanel.EntryPanelScanItem.Name) = entryPanel.EnteredText
            Else
                scanValues.Add(entryPanel.EntryPanelScanItem.Name, entryPanel.EnteredText)
            End If
        Next

        ' The OPID comes from the operator box only when no panel supplies it. An empty operator
        ' OPID sends nothing and returns the box to Enabled instead.
        If Not hasOpid AndAlso ControlHandler.GetInstance.OperatorBox IsNot Nothing Then
            Dim opid As String = ControlHandler.GetInstance.OperatorBox.OPID
            If opid.Equals(String.Empty) Then
                ScannerState = ScannerBoxStates.Enabled
                Return
            End If
            sb.Append("OPID=" & opid & "&")
            If scanValues.ContainsKey("OPID") Then
                scanValues("OPID") = opid
            Else
                scanValues.Add("OPID", opid)
            End If
        End If

        Dim appendText As String = RegularExpression.ParseDisplayText(sAppendToStart)
        sb.Append(appendText)
        Dim hmiName As String = frmMainScreen.getInstance.HmiName
        ' Ensures a separator before "Name=". For example, an AppendToStart that parses to
        ' "Shift=2" gives "...&Shift=2&Name=HMI1".
        If sb(sb.Length - 1) <> "&" Then
            sb.Append("&")
        End If
        sb.Append("Name=" & hmiName)
        If sb(sb.Length - 1).Equals("&") Then
            sb.Remove(sb.Length - 1, 1)
        End If

        ' With the sales-order-load customization enabled, its helper may cancel the cycle by
        ' returning Nothing or "CANCEL", in which case nothing is sent. Otherwise its text is
        ' appended after the Name pair and the accept time is restarted.
        If CustomizationHandler.GetInstance.IsEnabled("MELREMEX_LAX_SALESORDERLOAD") Then
            Dim customCommand As System.Text.StringBuilder = HMICustomizations.GetLacrosseStartCycleCommand(sb)
            If customCommand Is Nothing OrElse customCommand.ToString() = "CANCEL" Then
                Return
            End If
            sb.Append(customCommand.ToString())
            bEnoughTimeHasPassedSinceStartCycle = False
            TimeAtAccepted = Now
        End If

        ' With the badge-login customization enabled, the scanned value stored under the
        ' customization's CustomData item name is used to open a secure session. The
        ' SERVICEACCOUNT user gets a fixed password instead, and a successful session sets the
        ' logged-in user. Errors are only logged, and the cycle request is sent either way.
        If CustomizationHandler.GetInstance.IsEnabled("MELREMEX_BADGE_LOGIN") Then
            Dim customization As CustomizationItem = CustomizationHandler.GetInstance.GetCustomization("MELREMEX_BADGE_LOGIN")
            Try
                Dim userName As String = ""
                Dim password As String = ""
                If scanValues.ContainsKey(customization.CustomData) Then
                    userName = scanValues(customization.CustomData)
                    password = scanValues(customization.CustomData)
                End If
                If userName.ToUpper() = "SERVICEACCOUNT" Then
                    password = "<SERVICE_PASSWORD>"
                End If
                If SecurityManager.getInstance().StartSecureSession(userName, password).ResponseCode = SecurityManager.SessionTypes.Remote_Successful Then
                    Dim loginUser As BeltadorUser = SecurityManager.getInstance().GetUser(userName, "")
                    SecurityManager.getInstance().SetLoggedInUser(loginUser)
                End If
            Catch ex As Exception
                Log.GetInstance().AddLogItem($"Customization Error - MELREMEX_BADGE_LOGIN - {ex.Message}", LogItem.BeltadorEvents.CustomizationError, LogLevel.Info)
            End Try
        End If

        DSEConnectionHandler.getInstance("localhost", 19336).Write(sb.ToString())
    End Sub

    ''' <summary>
    ''' Focuses the first panel in list order that is not Accepted. If all are Accepted, nothing
    ''' happens.
    ''' </summary>
    Private Sub FocusNextPanel()
        For Each entryPanel As ScannerBoxTextEntryPanel In TextEntryPanelList
            If entryPanel.ScannerEnabled <> ScannerBoxStates.Accepted Then
                entryPanel.SetFocus()
                Return
            End If
        Next
    End Sub

    ''' <summary>
    ''' Posts the update to the UI thread only while both controls have handles and neither is
    ''' disposing. The overlay is shown only when the text actually changes, so the repeated calls
    ''' from UpdateDisplay do nothing once the text is set.
    ''' </summary>
    Private Sub SetMessageLabelText(s As String)
        If MessageLabel IsNot Nothing AndAlso Not Me.Disposing AndAlso Not MessageLabel.Disposing AndAlso Me.IsHandleCreated AndAlso MessageLabel.IsHandleCreated Then
            Try
                If Not Me.Disposing Then
                    Me.BeginInvoke(Sub(ss As String)
                                       If MessageLabel.Text <> ss Then
                                           MessageLabel.Text = ss
                                           SetMessageLabelVisible(True)
                                       End If
                                   End Sub, s)
                End If
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Acts only when visibility actually changes. Each change resizes the overlay to cover the
    ''' whole box, copies the current box colors, and brings it to the front when shown or sends it
    ''' back when hidden. Posting through BeginInvoke is used only when called off the UI thread.
    ''' </summary>
    Private Sub SetMessageLabelVisible(b As Boolean)
        If MessageLabel IsNot Nothing AndAlso Not Me.Disposing AndAlso MessageLabel.IsHandleCreated Then
            Try
                If MessageLabel.InvokeRequired Then
                    MessageLabel.BeginInvoke(Sub(bb As Boolean)
                                                 If MessageLabel.Visible <> bb Then
                                                     MessageLabel.Visible = bb
                                                     MessageLabel.Width = Me.Width
                                                     MessageLabel.Height = Me.Height
                                                     MessageLabel.Location = New Point(0, 0)
                                                     MessageLabel.BackColor = BackgroundColor
                                                     MessageLabel.ForeColor = ForegroundColor
                                                     If bb Then
                                                         MessageLabel.BringToFront()
                                                     Else
                                                         MessageLabel.SendToBack()
                                                     End If
                                                 End If
                                             End Sub, b)
                ElseIf MessageLabel.Visible <> b Then
                    MessageLabel.Visible = b
                    MessageLabel.Width = Me.Width
                    MessageLabel.Height = Me.Height
                    MessageLabel.Location = New Point(0, 0)
                    MessageLabel.BackColor = BackgroundColor
                    MessageLabel.ForeColor = ForegroundColor
                    If b Then
                        MessageLabel.BringToFront()
                    Else
                        MessageLabel.SendToBack()
                    End If
                End If
            Catch ex As Exception

            End Try
        End If
    End Sub


    <Runtime.InteropServices.DllImport("user32.dll")> _
    Private Shared Function SetForegroundWindow(ByVal hWnd As IntPtr) As Boolean
    End Function

    <Runtime.InteropServices.DllImport("user32.dll")> _
    Private Shared Function SetActiveWindow(ByVal hWnd As IntPtr) As Boolean
    End Function

    <Runtime.InteropServices.DllImport("user32.dll")> _
    Private Shared Function GetForegroundWindow() As IntPtr
    End Function

    <Runtime.InteropServices.DllImport("user32.dll")> _
    Private Shared Function GetWindowThreadProcessId(ByVal handle As IntPtr, ByRef processId As Integer) As Integer
    End Function

    ''' <summary>
    ''' Compares the process that owns the foreground window with the current process. No foreground
    ''' window counts as not activated, and a runtime without the user32 entry counts as activated.
    ''' </summary>
    Private Shared Function ApplicationIsActivated()
        Dim activatedHandle As IntPtr
        Try
            activatedHandle = GetForegroundWindow()
        Catch ex As TypeLoadException
            ' Without user32's entry (Mono on Linux) the HMI's windows are taken as the active ones.
            Return True
        End Try

        If activatedHandle = IntPtr.Zero Then
            Return False            'No window is currently activated
        End If

        Dim procId = Process.GetCurrentProcess.Id
        Dim activeProcId As Integer
        GetWindowThreadProcessId(activatedHandle, activeProcId)

        Return activeProcId = procId

    End Function

#Region "Shared Declarations"


    ''' <summary>
    ''' The dialog opens on the current font, and a new font is applied only on OK.
    ''' </summary>
    Private Sub mnuFontToolStripMenuItem_Clicked(sender As Object, e As EventArgs) Handles mnuFontToolStripMenuItem.Click
        dlgFont.Font = TextFont
        If dlgFont.ShowDialog = DialogResult.OK Then
            TextFont = dlgFont.Font
        End If
    End Sub

    ''' <summary>
    ''' One-shot: the timer stops and disposes itself on the first tick, then marks that enough time
    ''' has passed since the cycle started.
    ''' </summary>
    Private Sub AcceptWaitTimer_Tick(sender As Object, e As EventArgs) Handles AcceptWaitTimer.Tick
        AcceptWaitTimer.Stop()
        AcceptWaitTimer.Dispose()

        bEnoughTimeHasPassedSinceStartCycle = True
    End Sub


#End Region


    ''' <summary>
    ''' Six slots, in the order of ScannerBoxStates Disabled through ManualMode. Save writes these
    ''' and Create restores them by position, so the order must not change.
    ''' </summary>
    Private StateBackgroundColors As Color() = {Color.FromArgb(108, 122, 137), Color.FromArgb(211, 211, 211), Color.FromArgb(30, 139, 195), Color.FromArgb(217, 30, 24), Color.FromArgb(217, 30, 24), Color.FromArgb(108, 122, 137)}
    Private StateForegroundColors As Color() = {Color.FromArgb(248, 248, 248), Color.FromArgb(0, 0, 0), Color.FromArgb(248, 248, 248), Color.FromArgb(247, 202, 24), Color.FromArgb(247, 202, 24), Color.FromArgb(248, 248, 248)}

    Private bUseSystemColors As Boolean = False

#Region "Tag Props"


    ''' <summary>
    ''' UpdateDisplay reads this tag as 0 when the engine is disconnected, 1 when the engine is
    ''' connected but the PLC is not, and 2 when both are connected.
    ''' </summary>
    Private ConnectionStatusTag As String = "TAGGROUP::SeldaVex::TAG::System Connection Status"


#End Region
    ''' <summary>
    ''' Every tag update goes through the base handling first and then re-evaluates the box state.
    ''' </summary>
    Public Overrides Sub UpdateValues(tUpdate As Object)
        MyBase.UpdateValues(tUpdate)
        UpdateDisplay()
    End Sub

    ''' <summary>
    ''' Rebuilds the box when the config-changed tag is set, and refreshes the tab-accept flag.
    ''' State logic runs only when the enabled tag resolves to a value: connection status and run
    ''' mode may force a fault or manual state, and the current state then decides the next move.
    ''' For example, with a 5 s disable wait time, an Accepted box does nothing 3 s after
    ''' acceptance; at 6 s it becomes Enabled when the enabled tag equals its value, or Disabled
    ''' when it does not.
    ''' </summary>
    Protected Overrides Sub UpdateDisplay()
        Dim rScannerFileRefreshTag As AlveZa.Components.Tags.Tag
        rScannerFileRefreshTag = TagHandler.GetInstance.Taglist.Tag("SeldaVex",
                                                                       "Scanner Config Changed")

        ' The tag is reset before rebuilding so that one change causes exactly one rebuild.
        If rScannerFileRefreshTag.Name = "Scanner Config Changed" AndAlso rScannerFileRefreshTag.Value = True Then
            rScannerFileRefreshTag.Value = False
            BuildFromScannerConfig()
        End If

        ScannerAllowTabAcceptEnabled = TagHandler.GetInstance().GetValueForTag("TAGGROUP::Beltador Environment Items::TAG::ScannerAllowTabAccept")
        If RegularExpression.Parse(sScannerEnabledTag, Nothing) IsNot Nothing Then
            ' Re-adds the run mode tag whenever it does not resolve, so later updates can detect
            ' manual mode.
            If RegularExpression.Parse(frmMainScreen.getInstance.RunModeTag, Nothing) Is Nothing Then
                AddTag(frmMainScreen.getInstance.RunModeTag)
            End If

            If CInt(RegularExpression.Parse(ConnectionStatusTag, Nothing)) = 2 Then
                If RegularExpression.Parse(frmMainScreen.getInstance.RunModeTag, Nothing) = frmMainScreen.getInstance.ManualModeValue Then
                    ' previousState is saved only from the three normal states, so repeated
                    ' disconnect or manual updates never overwrite it with a fault state.
                    If eState = ScannerBoxStates.Accepted OrElse eState = ScannerBoxStates.Disabled OrElse eState = ScannerBoxStates.Enabled Then
                        previousState = eState
                    End If
                    ScannerState = ScannerBoxStates.ManualMode
                Else
                    If eState <> ScannerBoxStates.ManualMode Then
                        SetMessageLabelVisible(False)
                    End If
                End If

            ElseIf CInt(RegularExpression.Parse(ConnectionStatusTag, Nothing)) = 0 Then 'If DSE is disconnected
                'PLC is consider disconnected when DSE is disconnected
                If eState = ScannerBoxStates.Accepted OrElse eState = ScannerBoxStates.Disabled OrElse eState = ScannerBoxStates.Enabled Then
                    previousState = eState
                End If
                ScannerState = ScannerBoxStates.DSEDisconnected
            ElseIf CInt(RegularExpression.Parse(ConnectionStatusTag, Nothing)) = 1 Then 'DSE is connected but the PLC side is disconnected
                If eState = ScannerBoxStates.Accepted OrElse eState = ScannerBoxStates.Disabled OrElse eState = ScannerBoxStates.Enabled Then
                    previousState = eState
                End If
                ScannerState = ScannerBoxStates.PLCDisconnected
            End If

            Select Case eState
                Case ScannerBoxStates.Disabled
                    ' Enables the box and focuses the first panel once the enabled tag matches its
                    ' expected value. While Disabled, the disabled-display panels are also
                    ' refreshed.
                    If RegularExpression.Parse(sScannerEnabledTag, Nothing) = RegularExpression.Parse(sScannerEnabledValueTag, Nothing) Then
                        ScannerState = ScannerBoxStates.Enabled
                        SelectFirstTextEntryPanel()
                    End If
                    ' TryEnter skips the refresh when Me_Resize holds the lock on another thread,
                    ' instead of blocking. The refresh itself runs on the UI thread.
                    If System.Threading.Monitor.TryEnter(DisabledUpdateLock) Then
                        Try
                            If Me.InvokeRequired Then
                                Me.BeginInvoke(Sub() UpdateDisabledPanels())
                            Else
                                UpdateDisabledPanels()
                            End If
                        Catch ex As Exception

                        Finally
                            System.Threading.Monitor.Pulse(DisabledUpdateLock)
                            System.Threading.Monitor.Exit(DisabledUpdateLock)
                        End Try

                    End If
                Case ScannerBoxStates.Enabled
                    If RegularExpression.Parse(sScannerEnabledTag, Nothing) <> RegularExpression.Parse(sScannerEnabledValueTag, Nothing) Then
                        ScannerState = ScannerBoxStates.Disabled
                    End If

                Case ScannerBoxStates.Accepted

                    Dim result = Now.Subtract(TimeAtAccepted)
                    ' An Accepted box waits at least Scanner_DisableWaitTime seconds after
                    ' TimeAtAccepted, then goes to Enabled or Disabled depending on whether the
                    ' enabled tag matches its value.
                    If result.TotalSeconds >= ControlHandler.GetInstance.Scanner_DisableWaitTime AndAlso RegularExpression.Parse(sScannerEnabledTag, Nothing) = RegularExpression.Parse(sScannerEnabledValueTag, Nothing) Then
                        If ScannerState <> ScannerBoxStates.Enabled Then
                            ScannerState = ScannerBoxStates.Enabled
                            SelectFirstTextEntryPanel()
                        End If
                    ElseIf result.TotalSeconds >= ControlHandler.GetInstance.Scanner_DisableWaitTime AndAlso RegularExpression.Parse(sScannerEnabledTag, Nothing) <> RegularExpression.Parse(sScannerEnabledValueTag, Nothing) Then
                        If ScannerState <> ScannerBoxStates.Disabled Then

                            ScannerState = ScannerBoxStates.Disabled
                            SelectFirstTextEntryPanel()

                        End If

                    End If

                ' Both disconnected states keep showing their notice and return to previousState
                ' once the connection status reads 2.
                Case ScannerBoxStates.DSEDisconnected
                    SetMessageLabelText("Disconnected from Beltador Engine.")
                    If CInt(RegularExpression.Parse(ConnectionStatusTag, Nothing)) = 2 Then
                        ScannerState = previousState
                        SetMessageLabelVisible(False)

                    End If

                Case ScannerBoxStates.PLCDisconnected
                    SetMessageLabelText("PLC Disconnected from DSE")
                    If CInt(RegularExpression.Parse(ConnectionStatusTag, Nothing)) = 2 Then
                        ScannerState = previousState
                        SetMessageLabelVisible(False)
                    End If
                Case ScannerBoxStates.ManualMode
                    SetMessageLabelText("Manual Mode")
                    ' Manual mode ends as soon as the run mode value is one of the main screen's
                    ' auto mode values.
                    If frmMainScreen.getInstance.AutoModeValues.Contains(RegularExpression.Parse(frmMainScreen.getInstance.RunModeTag, Nothing)) Then
                        ScannerState = previousState
                        SetMessageLabelVisible(False)
                    End If
            End Select

        End If

    End Sub


    ''' <summary>
    ''' While Disabled and disabled-display entries exist, it hides the entry panels and shows one
    ''' panel per entry; otherwise it hides those panels and shows the entry panels again. The value
    ''' text uses inverted colors, with the background taken from ForegroundColor and the text from
    ''' BackgroundColor.
    ''' </summary>
    Private Sub UpdateDisabledPanels()
        If eState = ScannerBoxStates.Disabled Then
            If DisabledDisplayList IsNot Nothing AndAlso DisabledDisplayList.Count > 0 AndAlso TextEntryPanelList IsNot Nothing Then

                For i As Integer = 0 To TextEntryPanelList.Count - 1
                    Dim sbp As ScannerBoxTextEntryPanel = TextEntryPanelList(i)
                    If sbp.Visible Then
                        sbp.Visible = False
                    End If
                Next


                ' Panels are rebuilt only when their count differs from the entry count. Otherwise
                ' each existing panel refreshes its text from the DisabledDisplayInfo kept in its
                ' Tag.
                If DisabledPanelList.Count <> DisabledDisplayList.Count Then
                    ClearDisabledPanels()


                    For Each item As DisabledDisplayInfo In DisabledDisplayList
                        Dim tpl As New TableLayoutPanel
                        tpl.Height = Height
                        tpl.RowStyles.Clear()
                        tpl.RowStyles.Add(New RowStyle(SizeType.Percent, 40))
                        tpl.RowStyles.Add(New RowStyle(SizeType.Percent, 60))
                        tpl.ColumnStyles.Clear()
                        tpl.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 1))
                        ' The entry is kept in Tag so the refresh path can re-parse its base text
                        ' on later updates.
                        tpl.Tag = item

                        Dim dispText As New AntiAliasedLabel
                        dispText.Font = fDisplayFont
                        dispText.TextAlign = ContentAlignment.MiddleCenter
                        dispText.Visible = True
                        dispText.AutoSize = False
                        ' DisplayBaseText goes through ParseDisplayText on every refresh, so it
                        ' can show live values.
                        dispText.Text = RegularExpression.ParseDisplayText(item.DisplayBaseText)
                        dispText.Dock = DockStyle.Fill

                        Dim lblDisType As New AntiAliasedLabel
                        lblDisType.Height = CInt(Me.Height * 0.6)
                        lblDisType.Font = fDisplayFont
                        lblDisType.Text = item.DisplayLabel
                        lblDisType.AutoSize = False
                        lblDisType.TextAlign = ContentAlignment.MiddleCenter
                        lblDisType.Dock = DockStyle.Fill
                        lblDisType.BorderStyle = BorderStyle.None
                        lblDisType.Visible = True
                        dispText.BackColor = ForegroundColor
                        dispText.ForeColor = BackgroundColor
                        tpl.Controls.Add(lblDisType, 0, 0)
                        tpl.Controls.Add(dispText, 0, 1)
                        DisabledPanelList.Add(tpl)
                        DisplayPanel.Controls.Add(tpl)

                        Me_Resize(Me, Nothing)
                    Next
                Else
                    'Update just retrieves MOST values from the disabled text
                    For Each tpl As TableLayoutPanel In DisabledPanelList
                        ' Controls(1) is the value label, because the title label was added first,
                        ' at cell (0,0).
                        Dim sdisp As String = RegularExpression.ParseDisplayText(DirectCast(tpl.Tag, DisabledDisplayInfo).DisplayBaseText)
                        If Not sdisp.Equals(tpl.Controls(1).Text) Then
                            tpl.Controls(1).Text = sdisp
                        End If

                        If Not tpl.Controls(1).BackColor.Equals(ForegroundColor) Then
                            tpl.Controls(1).BackColor = ForegroundColor
                        End If
                        If Not tpl.Controls(1).ForeColor.Equals(BackgroundColor) Then
                            tpl.Controls(1).ForeColor = BackgroundColor
                        End If
                        If Not tpl.Visible Then
                            tpl.Visible = True
                        End If

                    Next

                End If

            End If
        Else


            If DisabledPanelList IsNot Nothing Then
                For Each tpl As TableLayoutPanel In DisabledPanelList
                    tpl.Visible = False
                Next

            End If

            If TextEntryPanelList IsNot Nothing Then
                For Each entryPanel As ScannerBoxTextEntryPanel In TextEntryPanelList
                    entryPanel.Visible = True
                Next
            End If


        End If
    End Sub


    ''' <summary>
    ''' Copies the list first so it can be cleared before the panels are removed from DisplayPanel.
    ''' Errors are swallowed.
    ''' </summary>
    Private Sub ClearDisabledPanels()
        Try


            Dim ctlsToRemove As Panel() = DisabledPanelList.ToArray
            DisabledPanelList.Clear()
            For Each ctl As Control In ctlsToRemove
                If DisplayPanel.Controls.Contains(ctl) Then
                    DisplayPanel.Controls.Remove(ctl)
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub


    Private DisabledDisplayList As List(Of DisabledDisplayInfo)
    Private DisabledPanelList As List(Of Panel)
    ''' <summary>
    ''' Shared by UpdateDisplay and Me_Resize, so that only one of them works on the disabled panels
    ''' at a time.
    ''' </summary>
    Private DisabledUpdateLock As Object = New Object

    ''' <summary>
    ''' Replaces the entries and disposes the old panels. For example,
    ''' "[DISPLAYLABEL=A,DISPLAYBASETEXT=B][DISPLAYLABEL=C,DISPLAYBASETEXT=D]" splits on the
    ''' brackets into two entries, and an empty string gives none. Because the panel list is
    ''' emptied, the next UpdateDisabledPanels sees a count mismatch and rebuilds.
    ''' </summary>
    Public Sub LoadDisabledTexts(DisabledTextsSaveValue As String)
        DisabledDisplayList.Clear()

        While DisabledPanelList.Count > 0
            Dim p As Panel = DisabledPanelList(0)
            DisabledPanelList.RemoveAt(0)
            p.Dispose()
        End While

        'Loop and assign - split on [ ]
        Dim Items As String() = DisabledTextsSaveValue.Split(New Char() {"["c, "]"c}, StringSplitOptions.RemoveEmptyEntries)
        For idx As Integer = 0 To Items.Length - 1
            Dim Item As String = Items(idx)
            Dim itemToAdd As New DisabledDisplayInfo(Item)
            DisabledDisplayList.Add(itemToAdd)
        Next

    End Sub

#Region "Save and Class Deserialization"

    ''' <summary>
    ''' Starts from the single default row of CreationFields and overwrites each field, so the
    ''' column names must match what Create reads.
    ''' </summary>
    Public Overrides Function Save() As System.Data.DataTable

        Dim dt As System.Data.DataTable = CreationFields()
        dt.Rows(0).SetField("controltype", "BeltadorScannerBox")
        dt.Rows(0).SetField("name", Me.Name)
        dt.Rows(0).SetField("parent", ParentDisplayObject.Name)
        dt.Rows(0).SetField("x", Me.Location.X)
        dt.Rows(0).SetField("y", Me.Location.Y)
        dt.Rows(0).SetField("zorder", Me.ZOrder)
        dt.Rows(0).SetField("width", Me.Width)
        dt.Rows(0).SetField("height", Me.Height)
        dt.Rows(0).SetField("InFront", Me.InFront)
        dt.Rows(0).SetField("borderstyle", CInt(Me.DisplayBorderStyle))
        dt.Rows(0).SetField("backgroundcolor", Me.BackgroundColor.ToArgb())
        dt.Rows(0).SetField("foregroundcolor", Me.ForegroundColor.ToArgb())
        Dim sbTagsList As New System.Text.StringBuilder
        ' Tags are joined with a trailing ';', for example "A;B;". Create splits with
        ' RemoveEmptyEntries, so the final empty piece is ignored.
        For Each sTag As String In dTagMap.Keys.ToList
            sbTagsList.Append(sTag & ";")

        Next
        dt.Rows(0).SetField("tags", sbTagsList.ToString)

        dt.Rows(0).SetField("tagfor_ScannerEnabledTag", Me.sScannerEnabledTag)
        dt.Rows(0).SetField("tagfor_ScannerEnabledValue", Me.sScannerEnabledValueTag)

        dt.Rows(0).SetField("font_family", Me.TextFont.FontFamily.Name)
        dt.Rows(0).SetField("font_style", CInt(Me.TextFont.Style))
        dt.Rows(0).SetField("font_size", CInt(Me.TextFont.Size))

        ' The aggregate starts from an empty string and adds ",argb" for each color, giving
        ' ",c0,c1,...,c5". Create drops the leading empty piece and restores each color by
        ' position.
        dt.Rows(0).SetField("BackgroundStateColors", StateBackgroundColors.Aggregate("", Function(result, ccolor) result & "," & ccolor.ToArgb(), Function(str) str))
        dt.Rows(0).SetField("ForegroundStateColors", StateForegroundColors.Aggregate("", Function(result, ccolor) result & "," & ccolor.ToArgb(), Function(str) str))
        dt.Rows(0).SetField("UseSystemColors", Me.UseSystemColors)
        dt.Rows(0).SetField("tagfor_AppendToStart", Me.sAppendToStart)

        ' The entries are concatenated without separators, for example "[...][...]", which
        ' LoadDisabledTexts splits on the brackets.
        Dim scannerDisabledData As New Text.StringBuilder
        For Each entry As DisabledDisplayInfo In DisabledDisplayList
            scannerDisabledData.Append(entry.Save)
        Next
        dt.Rows(0).SetField("tagfor_DisabledDisplayTexts", scannerDisabledData.ToString)

        dt.Rows(0).SetField(Of String)("StyleName", Me.StyleName)

        Return dt

    End Function

    ''' <summary>
    ''' Order matters here. Colors, system-color use, tags and font are set before the first state
    ''' is applied. The enabled tag and value tag are also subscribed, the config is built, and
    ''' UpdateDisplay runs last, once all tags are known. Newer columns are read only when present
    ''' and not null, so older saved rows still load.
    ''' </summary>
    Public Shared Function Create(ByVal values As System.Data.DataTable) As DisplayObject

        Dim newControl As New BeltadorScannerBox
        ' StyleName is first set from controltype and then replaced by the StyleName column
        ' whenever that column is not null.
        newControl.StyleName = values.Rows(0)("controltype")
        newControl.Name = values.Rows(0)("name")
        newControl.ParentDisplayObject = ControlHandler.getInstance.GetDisplayObject(values.Rows(0)("parent"))
        newControl.Location = New Point(values.Rows(0)("x"), values.Rows(0)("y"))
        newControl.ZOrder = values.Rows(0)("zorder")
        newControl.Width = values.Rows(0)("width")
        newControl.Height = values.Rows(0)("height")

        newControl.InFront = values.Rows(0)("InFront")
        newControl.DisplayBorderStyle = values.Rows(0)("borderstyle")

        If Not IsDBNull(values.Rows(0)("StyleName")) Then
            newControl.StyleName = values.Rows(0)("StyleName")
        End If

        If values.Columns.Contains("BackgroundStateColors") AndAlso Not IsDBNull(values.Rows(0)("BackgroundStateColors")) Then
            Dim colorValues As String() = values.Rows(0)("BackgroundStateColors").ToString.Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
            For i As Integer = 0 To colorValues.Count - 1
                ' Position i in the saved list becomes state value i, so the first color goes to
                ' Disabled. Each string is converted to an ARGB integer by Visual Basic's implicit
                ' conversion.
                newControl.SetStateBackGroundColor(CType(i, BeltadorScannerBox.ScannerBoxStates), Color.FromArgb(colorValues(i)))
            Next
        End If

        If values.Columns.Contains("ForegroundStateColors") AndAlso Not IsDBNull(values.Rows(0)("ForegroundStateColors")) Then
            Dim colorValues As String() = values.Rows(0)("ForegroundStateColors").ToString.Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
            For i As Integer = 0 To colorValues.Count - 1
                newControl.SetStateForeGroundColor(CType(i, BeltadorScannerBox.ScannerBoxStates), Color.FromArgb(colorValues(i)))
            Next
        End If

        If values.Columns.Contains("UseSystemColors") AndAlso Not IsDBNull(values.Rows(0)("UseSystemColors")) Then
            newControl.UseSystemColors = values.Rows(0)("UseSystemColors")
        End If

        For Each entryPanel As ScannerBoxTextEntryPanel In newControl.TextEntryPanelList
            entryPanel.tbText.BorderStyle = newControl.DisplayBorderStyle
        Next

        Dim ltags() As String
        Try
            ' A null tags field fails the CStr conversion with InvalidCastException, and the
            ' control then starts with no extra tags.
            ltags = CStr(values.Rows(0)("tags")).Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries)
        Catch ex As InvalidCastException
            ltags = {}
        End Try
        For Each s As String In ltags
            newControl.AddTag(s)
        Next

        newControl.ScannerEnabledTag = values.Rows(0)("tagfor_ScannerEnabledTag")
        newControl.sScannerEnabledValueTag = values.Rows(0)("tagfor_ScannerEnabledValue")

        newControl.AddTag(values.Rows(0)("tagfor_ScannerEnabledTag"))
        newControl.AddTag(values.Rows(0)("tagfor_ScannerEnabledValue"))

        Try
            newControl.TextFont = New Font(values.Rows(0)("font_family").ToString, CSng(values.Rows(0)("font_size")), CType(values.Rows(0)("font_style"), FontStyle))
        Catch ex As Exception

        End Try
        If values.Rows(0).Table.Columns.Contains("tagfor_AppendToStart") AndAlso Not IsDBNull(values.Rows(0)("tagfor_AppendToStart")) Then
            newControl.AppendToStart = values.Rows(0)("tagfor_AppendToStart")
        End If
        If values.Rows(0).Table.Columns.Contains("tagfor_DisabledDisplayTexts") AndAlso Not IsDBNull(values.Rows(0)("tagfor_DisabledDisplayTexts")) Then
            newControl.LoadDisabledTexts(values.Rows(0)("tagfor_DisabledDisplayTexts"))
        End If

        newControl.AddTag("TAGGROUP::SeldaVex::TAG::HMI Reset")
        newControl.AddTag("TAGGROUP::SeldaVex::TAG::Scanner Config Changed")
        newControl.AddTag("TAGGROUP::SeldaVex::TAG::Inactive Background")
        newControl.AddTag("TAGGROUP::SeldaVex::TAG::Inactive Foreground")
        newControl.AddTag("TAGGROUP::SeldaVex::TAG::Active Background")
        newControl.AddTag("TAGGROUP::SeldaVex::TAG::Active Foreground")
        newControl.AddTag("TAGGROUP::SeldaVex::TAG::Done Background")
        newControl.AddTag("TAGGROUP::SeldaVex::TAG::Done Foreground")
        newControl.AddTag("TAGGROUP::SeldaVex::TAG::Error Background")
        newControl.AddTag("TAGGROUP::SeldaVex::TAG::Error Foreground")

        ' A new control is still NotSet, so this assignment always runs the Disabled branch, with
        ' an empty panel list at this point.
        newControl.ScannerState = ScannerBoxStates.Disabled

        newControl.BuildFromScannerConfig()
        newControl.UpdateDisplay()

        Return newControl
    End Function

    ''' <summary>
    ''' Removes the old enabled tag and value tag from the tag map before subscribing the new ones,
    ''' so a changed tag no longer triggers updates. It then reloads the append string and disabled
    ''' texts, and re-evaluates the state.
    ''' </summary>
    Public Overrides Sub UpdateTagFields(values As DataTable)
        dTagMap.Remove(ScannerEnabledTag)
        dTagMap.Remove(ScannerEnabledValueTag)
        AddTag(values.Rows(0)("tagfor_ScannerEnabledTag"))
        AddTag(values.Rows(0)("tagfor_ScannerEnabledValue"))
        ScannerEnabledTag = values.Rows(0)("tagfor_ScannerEnabledTag")
        ScannerEnabledValueTag = values.Rows(0)("tagfor_ScannerEnabledValue")
        AppendToStart = values.Rows(0)("tagfor_AppendToStart")
        LoadDisabledTexts(values.Rows(0)("tagfor_DisabledDisplayTexts"))
        UpdateDisplay()
    End Sub

    ''' <summary>
    ''' The default row gives a 1000x350 box, a bold 12pt font, system colors off and an empty
    ''' AppendToStart. The values in Rows.Add must stay in the same order as the columns above.
    ''' </summary>
    Public Shared Function CreationFields() As DataTable
        Dim dt = New DataTable("DisplayObject")

        dt.Columns.Add("controltype")
        dt.Columns.Add("name")
        dt.Columns.Add("parent")
        dt.Columns.Add("backgroundcolor")
        dt.Columns.Add("foregroundcolor")
        dt.Columns.Add("x")
        dt.Columns.Add("y")
        dt.Columns.Add("zorder")
        dt.Columns.Add("width")
        dt.Columns.Add("height")
        dt.Columns.Add("InFront")
        dt.Columns.Add("borderstyle")

        dt.Columns.Add("tags")
        dt.Columns.Add("tagfor_ScannerEnabledTag")
        dt.Columns.Add("tagfor_ScannerEnabledValue")
        dt.Columns.Add("font_family")
        dt.Columns.Add("font_style")
        dt.Columns.Add("font_size")

        dt.Columns.Add("BackgroundStateColors")
        dt.Columns.Add("ForegroundStateColors")
        dt.Columns.Add("UseSystemColors")
        dt.Columns.Add("tagfor_AppendToStart")
        dt.Columns.Add("tagfor_DisabledDisplayTexts")
        dt.Columns.Add("StyleName")

        dt.Rows.Add("BeltadorScannerBox", "shouldhavethis", "needthistoo", SystemColors.Control.ToArgb, SystemColors.ControlText.ToArgb, 1, 1, 0, 1000, 350, True, CInt(BorderStyle.FixedSingle), "", "", "LITERAL::1", "Microsoft Sans Serif", CInt(FontStyle.Bold), 12, "", "", False, "", "", "BeltadorScannerBox")

        Return dt

    End Function

#End Region
    Protected WithEvents mnuUseSystemColorToolStripMenuItem As ToolStripMenuItem
    Protected WithEvents mnuDisabledLabelsDesignerToolStripMenuItem As ToolStripMenuItem

    ''' <summary>
    ''' The menu positions assume the base menu already has enough items. After these inserts, the
    ''' separator sits at 11, Font at 13, Set Focus at 14, the new separator at 15 and the
    ''' disabled-labels designer at 16. The color submenu is rebuilt with a background and a
    ''' foreground entry for each state value.
    ''' </summary>
    Public Overrides Sub SetupContextMenu()
        MyBase.SetupContextMenu()

        RemoveHandler mnuTagPickerToolStripMenuItem.Click, AddressOf mnuTagPickerToolStripMenuItem_Clicked
        mnuContext.Items.Remove(PasteToolStripMenuItem)
        mnuContext.Items.Remove(AddNewControlToolStripMenuItem)

        mnuFontToolStripMenuItem = New ToolStripMenuItem
        mnuFontToolStripMenuItem.Name = "mnuFontToolStripMenuItem"
        mnuFontToolStripMenuItem.Text = "Font"
        mnuContext.Items.Insert(12, mnuFontToolStripMenuItem)
        mnuContext.Items.Insert(11, ToolStripSeparator4)

        mnuFocusTestToolStripMenuItem = New ToolStripMenuItem
        mnuFocusTestToolStripMenuItem.Name = "mnuFocusTestToolStripMenuItem"
        mnuFocusTestToolStripMenuItem.Text = "Set Focus"
        mnuContext.Items.Insert(14, mnuFocusTestToolStripMenuItem)

        mnuContext.Items.Insert(15, New ToolStripSeparator)

        ColorToolStripMenuItem.DropDownItems.Clear()
        ' Each item keeps its state in Tag. mnuColorSelection_Clicked uses that value as the color
        ' array index and tells foreground from background by the item text.
        For Each m As ScannerBoxStates In [Enum].GetValues(GetType(ScannerBoxStates))
            Dim tsmiForeground As New ToolStripMenuItem(String.Format("{0} Foreground Color", m))
            tsmiForeground.Tag = m
            Dim tsmiBackground As New ToolStripMenuItem(String.Format("{0} Background Color", m))
            tsmiBackground.Tag = m

            AddHandler tsmiForeground.Click, AddressOf mnuColorSelection_Clicked
            AddHandler tsmiBackground.Click, AddressOf mnuColorSelection_Clicked

            ColorToolStripMenuItem.DropDownItems.Add(tsmiBackground)
            ColorToolStripMenuItem.DropDownItems.Add(tsmiForeground)

            ColorToolStripMenuItem.DropDownItems.Add(New ToolStripSeparator) 'Just to make it easier to read

        Next

        mnuUseSystemColorToolStripMenuItem = New ToolStripMenuItem("Use System Colors")
        ColorToolStripMenuItem.DropDownItems.Add(mnuUseSystemColorToolStripMenuItem)

        mnuDisabledLabelsDesignerToolStripMenuItem = New ToolStripMenuItem("Disabled Labels Designer")
        mnuContext.Items.Insert(16, mnuDisabledLabelsDesignerToolStripMenuItem)

    End Sub

    Protected Overrides Sub mnuTagPickerToolStripMenuItem_Clicked(sender As Object, e As EventArgs) Handles mnuTagPickerToolStripMenuItem.Click
        If FormHandler.getInstance.TagPickerForm.DisplayDialog(Me, frmTagPicker.FormMode.Specific) = DialogResult.OK Then
            UpdateTagFields(FormHandler.getInstance.TagPickerForm.SpecificsResult)
        End If

    End Sub

    Protected Overridable Sub mnuColorSelection_Clicked(sender As ToolStripMenuItem, e As EventArgs)
        If sender.Text.Contains("Foreground") Then
            PickColor(StateForegroundColors(sender.Tag), Sub(c) SetStateForeGroundColor(sender.Tag, c))
        ElseIf sender.Text.Contains("Background") Then
            PickColor(StateBackgroundColors(sender.Tag), Sub(c) SetStateBackGroundColor(sender.Tag, c))
        End If

    End Sub

    Protected Overridable Sub mnuUseSystemColor_Clicked(sender As ToolStripMenuItem, e As EventArgs) Handles mnuUseSystemColorToolStripMenuItem.Click
        UseSystemColors = Not UseSystemColors
    End Sub

    ''' <summary>
    ''' The dialog edits copies made through the Save/Load round trip, so a cancelled dialog leaves
    ''' the live list untouched. On OK the list is replaced, and the next Disabled update rebuilds
    ''' the panels only when the count changed.
    ''' </summary>
    Protected Overridable Sub mnuDisabledLabelsDesignerToolStripMenuItem_Clicked(sender As ToolStripMenuItem, e As EventArgs) Handles mnuDisabledLabelsDesignerToolStripMenuItem.Click
        Dim dialog As New ScannerDisabledLabelDesigner
        Dim TempDisabledDisplayList As New List(Of DisabledDisplayInfo)
        For Each item As DisabledDisplayInfo In DisabledDisplayList
            TempDisabledDisplayList.Add(New DisabledDisplayInfo(item.Save))
        Next

        If dialog.ShowForm(TempDisabledDisplayList, Me) = DialogResult.OK Then
            DisabledDisplayList = TempDisabledDisplayList
        End If
    End Sub

    ''' <summary>
    ''' Divides the width into panel count + 2 equal slots and places panels from the second slot
    ''' on, leaving the first and last slots empty. For example, a width of 1000 with 3 panels gives
    ''' 200-pixel panels at x = 200, 400 and 600. Disabled panels use the same scheme under the
    ''' shared lock, and the layout is skipped when another thread holds the lock.
    ''' </summary>
    Public Sub Me_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        Dim panelWidth As Integer = CInt(Me.Width / (TextEntryPanelList.Count + 2)) ' make space for extra status label
        Dim start As Integer = panelWidth

        For Each entryPanel As ScannerBoxTextEntryPanel In TextEntryPanelList
            Try
                entryPanel.Size = New Size(panelWidth, Me.Height)
                entryPanel.Location = New Point(start, 0)
            Catch ex As Exception

            End Try


            start += panelWidth
        Next

        If DisabledPanelList IsNot Nothing AndAlso DisabledPanelList.Count > 0 Then
            Dim dispwidth As Integer = CInt(Me.Width / (DisabledPanelList.Count + 2))
            Dim dispStart As Integer = dispwidth
            If System.Threading.Monitor.TryEnter(DisabledUpdateLock) Then
                Try

                    For Each pnl As Panel In DisabledPanelList
                        Try
                            pnl.Size = New Size(dispwidth, Me.Height)
                            pnl.Location = New Point(dispStart, 0)

                        Catch ex As Exception

                        End Try

                        dispStart += dispwidth
                    Next
                Catch ex As Exception

                Finally
                    System.Threading.Monitor.Pulse(DisabledUpdateLock)
                    System.Threading.Monitor.Exit(DisabledUpdateLock)
                End Try

            End If


        End If

    End Sub

    ''' <summary>
    ''' Also runs from the "Set Focus" menu item. It stops the timer, moves to the UI thread, and
    ''' acts only while the box is Enabled; during the loading screen it just restarts the timer.
    ''' Focus is pulled back only when there is no operator box or its OPID is valid. If another
    ''' application is in front, the main form is raised and the first panel selected; otherwise the
    ''' current active control is refocused. The timer restarts only when the aggressive-focus tag
    ''' is true, so normally one attempt follows each enable.
    ''' </summary>
    Private Sub FocusTimer_Tick(o As Object, e As EventArgs) Handles mnuFocusTestToolStripMenuItem.Click, FocusTimer.Elapsed
        ' Stop 
        FocusTimer.Stop()

        If InvokeRequired Then
            ' The re-entry passes Nothing for both arguments, which the handler never reads.
            Me.BeginInvoke(Sub() FocusTimer_Tick(Nothing, Nothing))
            Return
        End If

        If eState = ScannerBoxStates.Enabled Then
            If frmMainScreen.getInstance.IsLoadingScreen Then
                FocusTimer.Start()
                Return
            End If

            If ControlHandler.getInstance.OperatorBox Is Nothing OrElse (ControlHandler.getInstance.OperatorBox IsNot Nothing AndAlso ControlHandler.getInstance.OperatorBox.ValidateOPID) Then

                If Not ApplicationIsActivated() Then
                    Try
                        SetForegroundWindow(frmMainScreen.getInstance.Handle)
                    Catch ex As Exception
                        Console.WriteLine($"Foreground Request Error: {ex.Message}")
                    End Try


                    Try
                        SetActiveWindow(frmMainScreen.getInstance.Handle)
                    Catch ex As Exception
                        Console.WriteLine($"Active Window Request Error: {ex.Message}")
                    End Try


                    Try
                        Me.Focus()
                    Catch ex As Exception

                    End Try


                    Try
                        If Me.Visible AndAlso Me.Enabled AndAlso Me.IsHandleCreated Then
                            Me.ActiveControl = Me
                        End If
                    Catch ex As Exception

                    End Try


                    Try
                        MyBase.Select()
                    Catch ex As Exception

                    End Try


                    SelectFirstTextEntryPanel()

                Else
                    If Me.ActiveControl IsNot Nothing Then
                        Me.ActiveControl.Invoke(Sub()
                                                    If Not Me.ActiveControl.Focused Then
                                                        Me.ActiveControl.Focus()
                                                    End If
                                                End Sub)
                    Else
                        SelectFirstTextEntryPanel()
                    End If

                End If


                'Ensure that timer is NOT re-enabled unless agressive focus is enabled.
                Dim AggressiveFocusTag As String = "TAGGROUP::Beltador Environment Items::TAG::AggressiveHMIFocus"
                If TagHandler.GetInstance.GetValueForTag(AggressiveFocusTag) Then
                    FocusTimer.Start()
                End If

            Else
                Console.WriteLine("guess opid isn't valid?")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs synchronously on the UI thread through Invoke. It pushes the box state to panels that
    ''' are neither Enabled nor Accepted, then always focuses the first panel, even if that panel
    ''' has already been accepted.
    ''' </summary>
    Private Sub SelectFirstTextEntryPanel()

        If Me.InvokeRequired Then
            Me.Invoke(Sub() SelectFirstTextEntryPanel())
            Return
        End If


        If TextEntryPanelList.Count > 0 Then
            For Each entryPanel As ScannerBoxTextEntryPanel In TextEntryPanelList
                If entryPanel.ScannerEnabled <> ScannerBoxStates.Enabled AndAlso entryPanel.ScannerEnabled <> ScannerBoxStates.Accepted Then
                    entryPanel.SetNewState(eState)
                End If
            Next

            Me.ActiveControl = TextEntryPanelList(0).TextBoxForFocus
            TextEntryPanelList(0).SetFocus()
        End If

    End Sub

End Class
