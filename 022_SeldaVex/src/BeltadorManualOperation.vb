' Builds a manual-operation panel for one Operation. Each output or HMI field becomes a nested
' OperationFieldPanel: a caption with a check box, lookup combo box or text box below it, or a
' tag-driven text or image display. Submit validates every field panel, joins their CommandValue
' strings into a GET line ending in Result=1 and this instance's GUID, and writes it to the DSE
' connection on localhost port 19336. UpdateDisplay reads two internal string tags named with that
' GUID from dTagMap. It shows the result text, colours it by the response status and, for
' PLC-triggered operations, starts a one-second timer that closes the parent form once the status
' is "1". Field panels raise enable and disable requests, which the container tracks per sender to
' gate Submit and Clear, while Me_Resize lays the panels out by orientation and Save,
' CreationFields and Create round-trip the control through a one-row DataTable.
Imports System.Threading
Imports AlveZa
Imports AlveZa.Components
Imports AlveZa.Components.Tags
Imports AlveZa.OperationField
Imports System.Text


Partial Public Class BeltadorManualOperation
    Inherits ReadDisplayObject

    ''' <summary>
    ''' Used by UpdateResultText to post a result string onto the control's UI thread through
    ''' BeginInvoke.
    ''' </summary>
    Private Delegate Sub SetMyText(ByVal str As String)

    Private Delegate Sub SetEnableSubmitButton(ByVal b As Boolean)

    Private Structure ComboBoxKeyValuePair
        Dim k As String
        Dim v As String
    End Structure

    ''' <summary>
    ''' The operation this control edits, fixed by the constructor; its Name prefixes the child
    ''' control names and forms the path of the submitted command.
    ''' </summary>
    Private Oper As Operation

    ''' <summary>
    ''' Field panels in the order BuildForm created them; this order sets both their layout
    ''' positions and the order of parameters in the submitted command.
    ''' </summary>
    Public OpFiPanels As New List(Of OperationFieldPanel)
    ''' <summary>
    ''' Submit and Clear share one size and location, and after a user-initiated submit only one of
    ''' them is visible at a time.
    ''' </summary>
    Private WithEvents SubmitButton As Button
    Private WithEvents ClearButton As Button
    Public NameLabel As Label
    Private ResultLabel As Label
    Public Enum Orientations
        Vertical
        Horizontal
        TwoColumns
        ThreeColumns
        FourColumns
    End Enum
    ''' <summary>
    ''' Backing field for Orientation; Vertical is also the default that CreationFields writes into
    ''' new rows.
    ''' </summary>
    Private layoutOrientation As Orientations = Orientations.Vertical

    ''' <summary>
    ''' The setter refreshes the menu check marks and then calls Me_Resize with a Nothing sender,
    ''' which first makes this control take its parent's size before laying out again.
    ''' </summary>
    Public Property Orientation As Orientations
        Set(value As Orientations)
            layoutOrientation = value
            SetOrientationTick()
            Me_Resize(Nothing, Nothing)
        End Set
        Get
            Return layoutOrientation
        End Get
    End Property

    ''' <summary>
    ''' A new GUID per instance. It is part of both internal tag names and is sent as GUID= at the
    ''' end of every command.
    ''' </summary>
    Private InstanceGUID As String


    ''' <summary>
    ''' Default font until BuildForm replaces it with the font configured in ManualOperationHandler.
    ''' </summary>
    Private fFont As New System.Drawing.Font("Arial", 12)
    Private WithEvents TagHandler As TagHandler = TagHandler.GetInstance

    Public ReadOnly Property Operation As Operation
        Get
            Return Oper
        End Get
    End Property

    ''' <summary>
    ''' The setter needs BuildForm to have run, because the buttons and labels are created there. It
    ''' also resets NameLabel to the plain font, so the enlarged name font that BuildForm applies is
    ''' lost whenever DisplayFont is set again later.
    ''' </summary>
    Public Property DisplayFont As Font
        Set(value As Font)
            fFont = value
            ' Each field panel gets the font both as its own Font and through SetFont, which also
            ' reaches its caption and input control.
            For Each o As OperationFieldPanel In OpFiPanels

                o.Font = fFont
                o.SetFont(fFont)
            Next
            SubmitButton.Font = fFont
            ClearButton.Font = fFont
            ResultLabel.Font = fFont
            NameLabel.Font = fFont
            Return
        End Set
        Get
            Return fFont
        End Get
    End Property

    Dim bIsShowing As Boolean = False

    ''' <summary>
    ''' Only a change from not showing to showing clears the success flag. For example, false to
    ''' true clears it, while true to true leaves a success from the current showing in place.
    ''' </summary>
    Public Property IsShowing As Boolean
        Set(value As Boolean)
            If bIsShowing = False Then
                If value = True Then
                    bResponseWasSuccess = False
                End If
            End If
            bIsShowing = value
        End Set
        Get
            Return bIsShowing
        End Get
    End Property

    ''' <summary>
    ''' Becomes True once UpdateDisplay sees a status of "1" and stays True until IsShowing next
    ''' changes from False to True.
    ''' </summary>
    Public ReadOnly Property ResponseSuccess As Boolean
        Get
            Return bResponseWasSuccess
        End Get
    End Property


    ''' <summary>
    ''' Internal STR tags in group SeldaVex, carrying the result text and the response status for
    ''' this instance only.
    ''' </summary>
    Private ResultTag, ResponseStatusTag As Tag

    ''' <summary>
    ''' Builds the controls, lays them out, and then creates and subscribes to the two per-instance
    ''' tags. InstanceGUID is still unset while BuildForm runs, which is why the tags are created
    ''' afterwards.
    ''' </summary>
    Public Sub New(op As Operation)

        InitializeComponent()
        Me.bPasteable = False
        Oper = op
        ' BuildForm runs through the main screen's Invoke, so every child control is created on
        ' that form's UI thread.
        frmMainScreen.getInstance.Invoke(Sub() BuildForm())
        ' The sender here is not Nothing, so this first layout keeps the size BuildForm chose
        ' instead of copying the parent's size.
        Me_Resize(Me, Nothing)
        InstanceGUID = System.Guid.NewGuid.ToString

        ' Each tag is pushed to the handler holding an empty value before AddTag subscribes to it.
        ' UpdateDisplay treats an empty status like success when picking colours, so the result
        ' label starts in the default colours.
        ResultTag = New Tag("Manual Operation - Result Tag - " & InstanceGUID, "SeldaVex", "Internal", AlveZa.Components.Tags.Tag.Tag_Type.STR, 0, "", Nothing)
        ResultTag.Value = ""
        TagHandler.Update(ResultTag)
        ResponseStatusTag = New Tag("Manual Operation - Response Status Tag - " & InstanceGUID, "SeldaVex", "Internal", AlveZa.Components.Tags.Tag.Tag_Type.STR, 0, "", Nothing)
        ResponseStatusTag.Value = ""
        TagHandler.Update(ResponseStatusTag)
        AddTag(ResultTag) 'subscribe
        AddTag(ResponseStatusTag) 'subscribe 
        AddHandler TagHandler.TagValueUpdatedEvent, AddressOf UpdateValues 'cool we should be good now to get the value changes.



    End Sub

    Public Sub OperUpdated()

    End Sub

    ''' <summary>
    ''' Only a text box confirmed with Enter raises this event. TAB moves focus on. For
    ''' PLC-triggered operations, SubmitButton_Clicked is then called once if any panel is
    ''' filled in and valid while Submit is enabled and visible. Validate repaints every label it
    ''' checks.
    ''' </summary>
    Private Sub CheckComplete(sender As Object, e As EventArgs)

        ' Because AndAlso short-circuits, Validate runs in the loop only for panels already filled
        ' in. The trigger and button checks are reached only for a panel that is both filled and
        ' valid.
        If CType(sender, OperationFieldPanel).Validate Then

            SendKeys.Send("{TAB}")

            For Each op As OperationFieldPanel In OpFiPanels
                If op.FilledIn AndAlso op.Validate AndAlso Operation.TriggerType = Operation.TriggerTypes.PLCValue AndAlso SubmitButton.Enabled AndAlso SubmitButton.Visible Then
                    SubmitButton_Clicked()
                    Exit For
                End If
            Next
        End If
    End Sub

    Dim disabledSubmitRequesters As New List(Of Object)
    ''' <summary>
    ''' once written never remove approach for disabling the submit button.
    ''' specifically designed for bogus typing
    ''' </summary>
    Private Sub OpFiPanel_DisableSubmitButton_Requested(sender As Object, e As EventArgs)
        ' Each sender is stored once, so one panel that raises several disable requests still
        ' needs only one enable request to withdraw its vote.
        If Not disabledSubmitRequesters.Contains(sender) Then
            disabledSubmitRequesters.Add(sender)
        End If
        If disabledSubmitRequesters.Count > 0 Then
            EnableSubmitButton(False)
        End If
    End Sub
    ''' <summary>
    ''' Submit and Clear are enabled again only after every sender that asked to disable them has
    ''' asked to enable them. For example, if panels A and B have both disabled Submit, A's enable
    ''' leaves one entry and Submit stays disabled, and B's enable empties the list and turns Submit
    ''' on. Calls that pass Me as the sender remove nothing and only recheck the count.
    ''' </summary>
    Private Sub OpFiPanel_EnableSubmitButton_Requested(sender As Object, e As EventArgs)
        If disabledSubmitRequesters.Contains(sender) Then
            disabledSubmitRequesters.Remove(sender)
        End If
        If disabledSubmitRequesters.Count <= 0 Then
            EnableSubmitButton(True)
        End If
    End Sub
    ''' <summary>
    ''' Creates the buttons and labels, builds a panel for each eligible field, counts the field
    ''' directions to set displayOnly, and then sizes the control and applies the configured font.
    ''' </summary>
    Private Sub BuildForm()

        Me.BackgroundColor = System.Windows.Forms.Control.DefaultBackColor

        Me.SubmitButton = New Button
        Me.SubmitButton.Name = Oper.Name & " Submit Button"
        Me.SubmitButton.Text = "Submit"
        Me.ClearButton = New Button
        Me.ClearButton.Name = Oper.Name & " Clear Button"
        Me.ClearButton.Text = "Clear"
        Me.NameLabel = New Label
        Me.NameLabel.TextAlign = ContentAlignment.MiddleCenter
        Me.NameLabel.Name = Oper.Name & " Name Label"
        Me.ResultLabel = New Label
        Me.ResultLabel.Name = Oper.Name & " Result Label"
        Me.ResultLabel.TextAlign = ContentAlignment.MiddleCenter
        'add the from fields from the operation..
        Dim num_input As Integer = 0
        Dim num_output As Integer = 0
        Dim num_hmi As Integer = 0
        For Each oField As OperationField In Oper.OperationFields

            ' A Nothing Source is replaced by an empty string, so the Contains and StartsWith
            ' tests below, and those in CommandValue and Me_Visible, do not fail.
            If oField.Source Is Nothing Then
                oField.Source = String.Empty
            End If

            ' A panel is made for every HMI field, for output fields whose Source has no "::", and
            ' for output fields whose Source starts with "INIT::". Input fields and output fields
            ' with any other "xxx::" prefix get no panel. For example, Source "Speed" gets a panel
            ' and "INIT::abc" gets one, but an output with another prefix does not.
            If (oField.Direction = OperationFieldDirection.Output AndAlso Not oField.Source.Contains("::")) OrElse
                (oField.Direction = OperationFieldDirection.Output AndAlso oField.Source.StartsWith("INIT::")) OrElse
                (oField.Direction = OperationFieldDirection.HMI) Then
                ' Handlers are attached before Create, because Create fills a combo box and
                ' selects its default, which already raises EnableSubmitButton or
                ' DisableSubmitButton.
                Dim ofp As New OperationFieldPanel(oField)
                AddHandler ofp.ValueSelected, AddressOf CheckComplete
                AddHandler ofp.EnableSubmitButton, AddressOf OpFiPanel_EnableSubmitButton_Requested
                AddHandler ofp.DisableSubmitButton, AddressOf OpFiPanel_DisableSubmitButton_Requested

                ofp.Create()

                OpFiPanels.Add(ofp)

            End If

            ' Every field is counted, including those that got no panel above.
            Select Case oField.Direction
                Case OperationFieldDirection.HMI
                    num_hmi += 1
                Case OperationFieldDirection.Input
                    num_input += 1
                Case OperationFieldDirection.Output
                    num_output += 1
                Case Else
            End Select
        Next
        ' Display-only applies only when there is at least one HMI field and no input or output
        ' field. For example, two HMI fields alone set it, but two HMI fields plus one input field
        ' do not. Me_Resize hides the result label and both buttons when it is set.
        If num_hmi > 0 AndAlso num_output = 0 AndAlso num_input = 0 Then
            Me.displayOnly = True
        Else
            Me.displayOnly = False
        End If


        ' Field panels go inside InputPanel, which scrolls when the panels are taller or wider
        ' than it is.
        Me.DisplayPanel.Controls.Add(Me.InputPanel)
        For Each ofp As OperationFieldPanel In OpFiPanels

            Me.InputPanel.Controls.Add(ofp)
            ' RegisterTag walks up the Parent chain to find this control, so it must run after the
            ' panel has been added to InputPanel.
            ofp.RegisterTag()
            ofp.Visible = True

        Next

        Me.SubmitButton.Visible = True
        Me.ResultLabel.Visible = True
        Me.NameLabel.Visible = True
        Me.ClearButton.Visible = False
        Me.DisplayPanel.Controls.Add(Me.SubmitButton)
        Me.DisplayPanel.Controls.Add(Me.ResultLabel)
        Me.DisplayPanel.Controls.Add(Me.ClearButton)
        Me.DisplayPanel.Controls.Add(Me.NameLabel)

        ' Starts at half the main screen's width and three quarters of its height; for example, a
        ' 1600x1200 screen gives 800x900.
        Me.Size = New Size(frmMainScreen.getInstance.Width * 0.5, frmMainScreen.getInstance.Height * 0.75)

        ' The name label uses the same family and style, 8 points larger; for example, a 12-point
        ' configured font gives a 20-point name.
        Dim newFont As Font = New Font(ManualOperationHandler.getInstance.ManopFont_Family, ManualOperationHandler.getInstance.ManopFont_Size, CType(ManualOperationHandler.getInstance.ManopFont_Style, FontStyle))
        Me.DisplayFont = newFont
        Me.NameLabel.Font = New Font(newFont.FontFamily, newFont.Size + 8, newFont.Style)

    End Sub

    Private Sub changeText(ByVal str As String)
        ResultLabel.Text = str
    End Sub

    ''' <summary>
    ''' From another thread the text is posted with BeginInvoke, so the label may change only after
    ''' this call returns.
    ''' </summary>
    Private Sub UpdateResultText(ByVal str As String)
        If Me.InvokeRequired Then
            Dim textSetter As New SetMyText(AddressOf changeText)
            Me.BeginInvoke(textSetter, New Object() {str})
        Else
            changeText(str)
        End If
    End Sub

    ''' <summary>
    ''' Submit and Clear are always enabled or disabled together.
    ''' </summary>
    Private Sub EnableSubmitButton(ByVal b As Boolean)
        SubmitButton.Enabled = b
        ClearButton.Enabled = b
    End Sub


    ''' <summary>
    ''' Blanks both tags locally and in the handler, resets each panel on its own thread, and shows
    ''' Submit instead of Clear. The final enable request, sent with Me as the sender, turns Submit
    ''' on only if no panel is still in the disabled list. Combo panels refresh their own entry
    ''' during ResetPanel.
    ''' </summary>
    Public Sub ResetFields()

        ResultTag.Value = ""
        ResponseStatusTag.Value = ""
        TagHandler.GetInstance.Update(ResponseStatusTag)
        TagHandler.GetInstance.Update(ResultTag)
        For Each o As OperationFieldPanel In OpFiPanels
            If o.InvokeRequired Then
                o.Invoke(Sub() o.ResetPanel())
            Else
                o.ResetPanel()
            End If
        Next
        If Me.InvokeRequired Then
            Me.Invoke(Sub()
                          ClearButton.Visible = False
                          SubmitButton.Visible = True
                          OpFiPanel_EnableSubmitButton_Requested(Me, Nothing)
                      End Sub)
        Else
            ClearButton.Visible = False
            SubmitButton.Visible = True
            OpFiPanel_EnableSubmitButton_Requested(Me, Nothing)
        End If

    End Sub

    ''' <summary>
    ''' Does nothing until bContextMenuSetup is set, because the orientation menu items exist only
    ''' after SetupContextMenu has built them. Otherwise it clears every tick and ticks the item
    ''' matching the current Orientation.
    ''' </summary>
    Private Sub SetOrientationTick()
        If bContextMenuSetup Then
            mnuOrientationHorizontalToolStripMenuItem.Checked = False
            mnuOrientationVerticalToolStripMenuItem.Checked = False
            mnuOrientation2ColumnToolStripMenuItem.Checked = False
            mnuOrientation3ColumnToolStripMenuItem.Checked = False
            mnuOrientation4ColumnToolStripMenuItem.Checked = False
            Select Case Me.Orientation
                Case Orientations.Horizontal
                    mnuOrientationHorizontalToolStripMenuItem.Checked = True
                Case Orientations.Vertical
                    mnuOrientationVerticalToolStripMenuItem.Checked = True
                Case Orientations.TwoColumns
                    mnuOrientation2ColumnToolStripMenuItem.Checked = True
                Case Orientations.ThreeColumns
                    mnuOrientation3ColumnToolStripMenuItem.Checked = True
                Case Orientations.FourColumns
                    mnuOrientation4ColumnToolStripMenuItem.Checked = True
                Case Else
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Set only in UpdateDisplay and cleared only by IsShowing.
    ''' </summary>
    Private bResponseWasSuccess As Boolean = False
    ''' <summary>
    ''' Reads this instance's result and status from dTagMap using keys of the form
    ''' TAGGROUP::group::TAG::name. The result key is spelled out with the same SeldaVex group and
    ''' GUID-based name as ResultTag.
    ''' </summary>
    Protected Overrides Sub UpdateDisplay()
        ' Close disposes the timer and sets it to Nothing, so a later update creates a new one
        ' here.
        If CloseTimer Is Nothing Then
            CloseTimer = New System.Timers.Timer()
        End If

        If dTagMap("TAGGROUP::" & ResponseStatusTag.GroupName & "::TAG::" & ResponseStatusTag.Name) = "1" Then
            bResponseWasSuccess = True
        End If

        UpdateResultText(dTagMap("TAGGROUP::SeldaVex::TAG::Manual Operation - Result Tag - " & InstanceGUID))

        ' A status of "1" or "" keeps the default colours, and any other value, such as "0", uses
        ' the handler's error colours.
        If (dTagMap("TAGGROUP::" & ResponseStatusTag.GroupName & "::TAG::" & ResponseStatusTag.Name) = "1") Or (dTagMap("TAGGROUP::" & ResponseStatusTag.GroupName & "::TAG::" & ResponseStatusTag.Name) = "") Then
            ResultLabel.BackColor = System.Windows.Forms.Control.DefaultBackColor
            ResultLabel.ForeColor = System.Windows.Forms.Control.DefaultForeColor
        Else
            ResultLabel.BackColor = TagHandler.GetInstance.ErrorBackgroundColor
            ResultLabel.ForeColor = TagHandler.GetInstance.ErrorForegroundColor
        End If

        ' Only PLC-triggered operations close themselves. The Enabled check keeps repeated updates
        ' from restarting a countdown that is already running, and after 1000 ms the Elapsed
        ' handler calls Close.
        If Operation.TriggerType = Operation.TriggerTypes.PLCValue AndAlso Not CloseTimer Is Nothing Then
            If Not CloseTimer.Enabled Then
                If dTagMap("TAGGROUP::" & ResponseStatusTag.GroupName & "::TAG::" & ResponseStatusTag.Name) = "1" Then
                    CloseTimer.Interval = 1000 'was 5000 used to use a close button
                    CloseTimer.Start()
                End If

            End If
        End If

        ' The name is set through Invoke when called off the label's thread. The lambda writes the
        ' text only when the current thread is alive.
        If NameLabel.InvokeRequired Then
            NameLabel.Invoke(Sub()
                                 If Thread.CurrentThread.IsAlive Then
                                     NameLabel.Text = Operation.Display
                                 Else
                                     Return
                                 End If
                             End Sub)
        Else
            NameLabel.Text = Operation.Display
        End If

        ' When a result text is showing, the enable request with Me as the sender runs again,
        ' restoring Submit unless a panel still holds it disabled.
        If ResultLabel.Text <> "" Then
            If Me.InvokeRequired Then
                Me.BeginInvoke(Sub() OpFiPanel_EnableSubmitButton_Requested(Me, Nothing))
            Else
                OpFiPanel_EnableSubmitButton_Requested(Me, Nothing)
            End If

        End If
        ' Each field panel refreshes its own tag-driven text or image.
        For Each o As OperationFieldPanel In OpFiPanels
            o.UpdateDisplay()
        Next
    End Sub

    ''' <summary>
    ''' Writes the current layout into the single row from CreationFields; Create reads the same
    ''' column names back.
    ''' </summary>
    Public Overrides Function Save() As DataTable
        Dim ret As DataTable = BeltadorManualOperation.CreationFields()
        ret.Rows(0).SetField(Of String)("controltype", "BeltadorManualOperation")
        ret.Rows(0).SetField(Of String)("name", Name)
        ' Assumes ParentDisplayObject has been set, as Create does.
        ret.Rows(0).SetField(Of String)("parent", Me.ParentDisplayObject.Name)
        ret.Rows(0).SetField(Of Integer)("x", Location.X)
        ret.Rows(0).SetField(Of Integer)("y", Location.Y)
        ret.Rows(0).SetField(Of Integer)("zorder", ZOrder)
        ret.Rows(0).SetField(Of Integer)("width", Width)
        ret.Rows(0).SetField(Of Integer)("height", Height)
        ret.Rows(0).SetField(Of Boolean)("InFront", InFront)
        ret.Rows(0).SetField(Of Integer)("borderstyle", CType(Me.DisplayBorderStyle, Integer))
        ret.Rows(0).SetField(Of Integer)("orientation", CType(Me.Orientation, Integer))
        ret.Rows(0).SetField(Of String)("font_family", Me.DisplayFont.FontFamily.Name)
        ret.Rows(0).SetField(Of Integer)("font_style", CType(Me.DisplayFont.Style, Integer))
        ' The font size is stored as a whole number; CType rounds to the nearest integer, so 10.6
        ' points is saved as 11.
        ret.Rows(0).SetField(Of Integer)("font_size", CType(Me.DisplayFont.Size, Integer))

        ret.Rows(0).SetField(Of String)("operationname", Me.Operation.Name)

        Return ret


    End Function

    Public Overridable Shadows Sub UpdateTagFields(ByVal values As DataTable)
        'dont have any, but making this so the ControlHandler can treat it as a TagControl
    End Sub

    ''' <summary>
    ''' Rebuilds a control from a saved row. The operation must still exist in
    ''' ManualOperationHandler, or an exception is thrown before anything is built.
    ''' </summary>
    Public Overloads Shared Function Create(ByVal values As DataTable) As DisplayObject

        Dim foundOper As Operation = ManualOperationHandler.getInstance.GetOperation(CType(values.Rows(0)("operationname"), String))
        If foundOper Is Nothing Then
            Throw New Exception("Cannot make a BeltadorManualOperation from a non-existent operation.")
        End If


        Dim ret As New BeltadorManualOperation(foundOper)

        ret.Name = values.Rows(0)("name")
        ret.ParentDisplayObject = ControlHandler.GetInstance.GetDisplayObject(CType(values.Rows(0)("parent"), String))
        ' Setting Orientation lays out at the parent's size. Width and Height are applied
        ' afterwards, and each raises Resize, so the final layout uses the saved size.
        ret.Orientation = CInt(values.Rows(0)("orientation"))
        ret.Location = New Drawing.Point(values.Rows(0)("x"), values.Rows(0)("y"))
        ret.ZOrder = CInt(values.Rows(0)("zorder"))
        ret.Width = CInt(values.Rows(0)("width"))
        ret.Height = CInt(values.Rows(0)("height"))
        ret.InFront = CBool(values.Rows(0)("InFront"))
        ret.DisplayBorderStyle = CType(CInt(values.Rows(0)("borderstyle")), BorderStyle)
        ret.DisplayFont = New System.Drawing.Font(values.Rows(0)("font_family").ToString, CType(values.Rows(0)("font_size"), Single), CType(values.Rows(0)("font_style"), System.Drawing.FontStyle))

        Return ret

    End Function

    ''' <summary>
    ''' Columns are added without a type, so every value is stored as a string, and Create converts
    ''' each one back with CInt, CBool or CType. The single row holds the defaults for a new
    ''' control: position 1,1, size 100x100, Fixed3D border, vertical layout, and Arial 12 regular.
    ''' </summary>
    Public Shared Function CreationFields() As DataTable

        Dim ret As New DataTable("DisplayObject")
        ret.Columns.Add("controltype")
        ret.Columns.Add("name")
        ret.Columns.Add("parent")
        ret.Columns.Add("x")
        ret.Columns.Add("y")
        ret.Columns.Add("zorder")
        ret.Columns.Add("width")
        ret.Columns.Add("height")
        ret.Columns.Add("InFront")
        ret.Columns.Add("borderstyle")
        ret.Columns.Add("orientation")
        ret.Columns.Add("font_family")
        ret.Columns.Add("font_size")
        ret.Columns.Add("font_style")

        ret.Columns.Add("operationname")


        ' Rows.Add fills columns by position, so this list must stay in the same order as the
        ' columns above.
        Dim fillList As New List(Of Object)
        fillList.Add("BeltadorManualOperation")
        fillList.Add("shouldhavethis")
        fillList.Add("needthistoo")
        fillList.Add(1)
        fillList.Add(1)
        fillList.Add(0)
        fillList.Add(100)
        fillList.Add(100)
        fillList.Add(True)
        fillList.Add(CInt(BorderStyle.Fixed3D))
        fillList.Add(CInt(Orientations.Vertical))
        fillList.Add("Arial")
        fillList.Add(12) 'think we need font size as an interger.
        fillList.Add(CInt(System.Drawing.FontStyle.Regular))
        fillList.Add("needoperationname")
        ret.Rows.Add(fillList.ToArray)


        Return ret

    End Function


    ''' <summary>
    ''' Ensures the Font and Orientation menu items are created and inserted only once, even if
    ''' SetupContextMenu runs again.
    ''' </summary>
    Private hasExtraMenuItems As Boolean = False
    Friend WithEvents mnuFontToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOrientationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOrientationHorizontalToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOrientationVerticalToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOrientation2ColumnToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOrientation3ColumnToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOrientation4ColumnToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' Removes the copy, paste and add-control entries, adds the Font and Orientation menus once,
    ''' and syncs the orientation ticks.
    ''' </summary>
    Public Overrides Sub SetupContextMenu()

        Me.mnuContext.Items.Remove(Me.CopyToolStripMenuItem)
        Me.mnuContext.Items.Remove(Me.PasteToolStripMenuItem)

        Me.mnuContext.Items.Remove(Me.AddNewControlToolStripMenuItem)
        Me.mnuContext.Items.Remove(Me.ToolStripSeparator4)

        If Not Me.hasExtraMenuItems Then
            mnuFontToolStripMenuItem = New ToolStripMenuItem()
            Me.mnuFontToolStripMenuItem.Name = "mnuFontToolStripMenuItem"
            Me.mnuFontToolStripMenuItem.Text = "Font"
            Me.mnuOrientationToolStripMenuItem = New ToolStripMenuItem
            Me.mnuOrientationToolStripMenuItem.Name = "mnuOrientationToolStripMenuItem"
            Me.mnuOrientationToolStripMenuItem.Text = "Orientation"
            Me.mnuOrientationHorizontalToolStripMenuItem = New ToolStripMenuItem
            Me.mnuOrientationHorizontalToolStripMenuItem.Name = "mnuOrientationHorizontalToolStripMenuItem"
            Me.mnuOrientationHorizontalToolStripMenuItem.Text = "Horizontal"
            Me.mnuOrientationToolStripMenuItem.DropDownItems.Add(Me.mnuOrientationHorizontalToolStripMenuItem)
            Me.mnuOrientationVerticalToolStripMenuItem = New ToolStripMenuItem
            Me.mnuOrientationVerticalToolStripMenuItem.Name = "mnuOrientationVerticalToolStripMenuItem"
            Me.mnuOrientationVerticalToolStripMenuItem.Text = "Vertical"
            Me.mnuOrientationToolStripMenuItem.DropDownItems.Add(Me.mnuOrientationVerticalToolStripMenuItem)

            Me.mnuOrientation2ColumnToolStripMenuItem = New ToolStripMenuItem
            Me.mnuOrientation2ColumnToolStripMenuItem.Name = "mnuOrientation2ColumnToolStripMenuItem"
            Me.mnuOrientation2ColumnToolStripMenuItem.Text = "Two Column"
            Me.mnuOrientationToolStripMenuItem.DropDownItems.Add(Me.mnuOrientation2ColumnToolStripMenuItem)
            Me.mnuOrientation3ColumnToolStripMenuItem = New ToolStripMenuItem
            Me.mnuOrientation3ColumnToolStripMenuItem.Name = "mnuOrientation3ColumnToolStripMenuItem"
            Me.mnuOrientation3ColumnToolStripMenuItem.Text = "Three Column"
            Me.mnuOrientationToolStripMenuItem.DropDownItems.Add(Me.mnuOrientation3ColumnToolStripMenuItem)
            Me.mnuOrientation4ColumnToolStripMenuItem = New ToolStripMenuItem
            Me.mnuOrientation4ColumnToolStripMenuItem.Name = "mnuOrientation4ColumnToolStripMenuItem"
            Me.mnuOrientation4ColumnToolStripMenuItem.Text = "Four Column"
            Me.mnuOrientationToolStripMenuItem.DropDownItems.Add(Me.mnuOrientation4ColumnToolStripMenuItem)

            ' Both items go in at index 8, so inserting Orientation second pushes Font to index 9,
            ' leaving Orientation above Font.
            Me.mnuContext.Items.Insert(8, mnuFontToolStripMenuItem)
            Me.mnuContext.Items.Insert(8, mnuOrientationToolStripMenuItem)
            Me.hasExtraMenuItems = True
        End If

        Me.SetOrientationTick()

    End Sub


    ''' <summary>
    ''' Does nothing while the ControlHandler's SafteyMode is on. Otherwise it clears the old result
    ''' and validates every panel before sending anything.
    ''' </summary>
    Private Sub SubmitButton_Clicked() Handles SubmitButton.Click
        If ControlHandler.GetInstance.SafteyMode Then
            Return
        End If
        UpdateResultText("")

        ' allValid starts True and any field failing Validate sets it False. The command is
        ' sent only while it stays True. Every field is still validated, so all invalid labels
        ' turn red together.
        Dim allValid As Boolean = True
        Dim command As New StringBuilder
        ' For example, an operation named Op with text fields Speed = 5 and a check box Run ticked
        ' produces "GET /Op?Speed=5&Run=True&Result=1&GUID=" followed by the instance GUID.
        command.Append("GET /" & Oper.Name & "?")
        For Each opPanel As OperationFieldPanel In OpFiPanels
            If opPanel.Validate() Then
                command.Append(Trim(opPanel.CommandValue()) & "&")
            Else
                allValid = False
            End If
        Next
        command.Append("Result=1" & "&")
        command.Append("GUID=" & InstanceGUID)
        If allValid Then
            ' The command goes through the DSEConnectionHandler instance for localhost port 19336.
            DSEConnectionHandler.getInstance("localhost", 19336).Write(command.ToString)
            ' For the three user-initiated trigger types, Submit is replaced by Clear.
            ' PLC-triggered operations keep Submit showing and close through the timer instead.
            If Operation.TriggerType = Operation.TriggerTypes.UserInitiated OrElse Operation.TriggerType = Operation.TriggerTypes.UserInitiated_NoMenu OrElse Operation.TriggerType = Operation.TriggerTypes.UserInitiated_PasswordProtected Then
                SubmitButton.Visible = False
                ClearButton.Visible = True
            Else

            End If
            OpFiPanel_EnableSubmitButton_Requested(Me, Nothing)
        Else
        End If
    End Sub
    ''' <summary>
    ''' Resets the tags and panels for another entry and brings Submit back in place of Clear.
    ''' </summary>
    Private Sub Clearbutton_Clicked() Handles ClearButton.Click
        ResetFields()
        ClearButton.Visible = False
        SubmitButton.Visible = True
    End Sub

    ''' <summary>
    ''' No SynchronizingObject is set, so Elapsed is raised on a thread-pool thread, which is why
    ''' Close marshals work onto the parent form's thread.
    ''' </summary>
    Private WithEvents CloseTimer As Timers.Timer = New System.Timers.Timer()
    Private Sub CloseTimer_Tick(sender As Object, e As Timers.ElapsedEventArgs) Handles CloseTimer.Elapsed
        CloseTimer.Stop()
        Me.Close()
    End Sub
    ''' <summary>
    ''' Stops and disposes the timer and sets it to Nothing. If the parent is a Form, its controls
    ''' are cleared and it is closed on its own thread. The fields are then reset, and any exception
    ''' is only written to the console.
    ''' </summary>
    Public Sub Close()

        If Not CloseTimer Is Nothing Then
            CloseTimer.Stop()
            CloseTimer.Dispose()
            CloseTimer = Nothing
        End If

        Try
            If Not Me.Parent Is Nothing Then
                If TypeOf Me.Parent Is Form Then
                    Dim FormParent As Form = CType(Me.Parent, Form)
                    If FormParent.InvokeRequired Then
                        FormParent.BeginInvoke(Sub()

                                                   FormParent.Controls.Clear()
                                                   FormParent.Close()
                                               End Sub)
                    Else
                        FormParent.Controls.Clear()
                        FormParent.Close()
                    End If
                End If

            End If
            'This is a modal dialog , though... be hesitant to call this.

            ResetFields() 'otherwise it blinks, and if a response comes we see the result prior to reset on the result page it stays.

        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' A Nothing sender marks a call from the Orientation setter: the control first copies its
    ''' parent's size, and any failure there is ignored. Then the name label, input area,
    ''' Submit/Clear and result label are stacked top to bottom for the current orientation.
    ''' </summary>
    Public Sub Me_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize

        If sender Is Nothing AndAlso IsNothing(Me.Parent) = False Then
            Try
                Me.Size = CType(CType(Me.Parent, Control).Size, Drawing.Size)
            Catch ex As Exception

                'just wanting to eat this.. we might be trapping this elsewhere
            End Try
        End If
        Me.SuspendLayout()
        If Me.displayOnly Then
            ResultLabel.Visible = False
            SubmitButton.Visible = False
            ClearButton.Visible = False

        End If

        ' Heights come from measuring sample text. For example, a text height of 19 gives a submit
        ' row of (19 + 4) * 2 + 3 = 49. The result label is also 49 high, and the button itself
        ' gets half of that, 24.
        Dim name_height As Integer = TextRenderer.MeasureText("TestString", NameLabel.Font).Height + 4
        Dim submitbutton_height As Integer = (TextRenderer.MeasureText("TestString", Me.DisplayFont).Height + 4) * 2 + 3 'aprox 24
        Dim resultlabel_height As Integer = submitbutton_height

        ' This becomes the minimum field-panel height in the vertical layout.
        Dim inputpanel_height As Integer = submitbutton_height

        Select Case layoutOrientation
            Case Orientations.Vertical

                ' Vertical: every field panel gets the full width less 35 and an equal share of
                ' the input area's height.
                Dim Item_height As Integer
                If Me.OpFiPanels.Count > 0 Then
                    Item_height = CInt((Me.Height - name_height - (resultlabel_height * 2)) / Me.OpFiPanels.Count)
                End If

                If Me.displayOnly AndAlso Me.OpFiPanels.Count > 0 Then
                    Item_height = CInt(((frmMainScreen.getInstance.Height * 0.9) - name_height - ((resultlabel_height * 2) / Me.OpFiPanels.Count)))
                End If

                Dim Item_Width As Integer = Me.Width

                NameLabel.Size = New Size(Me.Width, name_height)
                NameLabel.Location = New Point(0, 0)
                ' Two result-label heights are reserved below the input area, one for the button
                ' row and one for the result. For example, a height of 900, a name height of 35
                ' and a result height of 49 give 900 - 35 - 98 = 767.
                Me.InputPanel.Size = New Size(Me.Width, Me.Height - name_height - (resultlabel_height * 2))
                ' The name, input area and reserved rows may not exceed 90% of the main screen's
                ' height; on a 1200-high screen, anything above 1080 is cut back.
                If Me.InputPanel.Size.Height + (resultlabel_height * 2) + name_height > frmMainScreen.getInstance.Height * 0.9 Then
                    Me.InputPanel.Size = New Size(Me.InputPanel.Size.Width, (frmMainScreen.getInstance.Height * 0.9) - (resultlabel_height * 2) - name_height)

                End If

                ' For example, 767 split among 4 fields gives CInt(191.75) = 192 each.
                If Me.OpFiPanels.Count > 0 Then
                    Item_height = CInt(Me.InputPanel.Size.Height / Me.OpFiPanels.Count)
                End If
                ' With many fields the share is raised to the 49 minimum, so the panels extend
                ' past the input area and InputPanel scrolls. For example, 20 fields need 980
                ' against 767.
                If Item_height < inputpanel_height Then 'whatever the input panel height was calculated... 
                    Item_height = inputpanel_height
                End If

                For i = 0 To Me.OpFiPanels.Count - 1
                    OpFiPanels.Item(i).Size = New Drawing.Size(Item_Width - 35, Item_height) 'This is good
                    OpFiPanels.Item(i).Location = New Drawing.Point(18, Item_height * i)
                Next
                Me.InputPanel.Location = New Point(0, name_height)

                ' Submit is half the control's width, centred directly under the input area, and
                ' Clear sits in exactly the same spot.
                Me.SubmitButton.Size = New Size(Me.Width / 2, submitbutton_height / 2)
                Me.SubmitButton.Location = New Point((((Me.Width / 2) - (Me.SubmitButton.Width / 2))), Me.InputPanel.Location.Y + Me.InputPanel.Size.Height)
                Me.ClearButton.Size = Me.SubmitButton.Size
                Me.ClearButton.Location = Me.SubmitButton.Location

                Me.ResultLabel.Size = New Size(Me.Width, resultlabel_height)
                Me.ResultLabel.Location = New Point(0, Me.SubmitButton.Location.Y + Me.SubmitButton.Height)
                Me.SubmitButton.BringToFront()

            ' Horizontal: all fields share one row at full input-area height; for example, a width
            ' of 800 over 3 fields gives CInt(266.67) = 267 each.
            Case Orientations.Horizontal
                NameLabel.Size = New Size(Me.Width, name_height)
                NameLabel.Location = New Point(0, 0)
                Me.InputPanel.Size = New Size(Me.Width, Me.Height - (resultlabel_height * 2) - name_height) 'have come too meny places where i have done this math wrong. 
                If Me.InputPanel.Size.Height + (resultlabel_height * 2) + name_height > frmMainScreen.getInstance.Height * 0.9 Then
                    Me.InputPanel.Size = New Size(Me.InputPanel.Size.Width, (frmMainScreen.getInstance.Height * 0.9) - (resultlabel_height * 2) - name_height)

                End If
                Dim Item_height As Integer = Me.InputPanel.Height
                Dim Item_width As Integer
                If Me.OpFiPanels.Count > 0 Then
                    Item_width = CInt(Me.InputPanel.Width / Me.OpFiPanels.Count)
                End If
                For i = 0 To Me.OpFiPanels.Count - 1
                    OpFiPanels.Item(i).Size = New Drawing.Size(Item_width, Item_height)
                    OpFiPanels.Item(i).Location = New Drawing.Point(Item_width * i, 0)

                Next
                Me.InputPanel.Location = New Point(0, name_height)

                Me.SubmitButton.Size = New Size(Me.Width / 2, submitbutton_height / 2)
                Me.SubmitButton.Location = New Point((((Me.Width / 2) - (Me.SubmitButton.Width / 2))), Me.InputPanel.Location.Y + Me.InputPanel.Size.Height)
                Me.ClearButton.Size = Me.SubmitButton.Size
                Me.ClearButton.Location = Me.SubmitButton.Location

                Me.ResultLabel.Size = New Size(Me.Width, resultlabel_height)
                Me.ResultLabel.Location = New Point(0, Me.SubmitButton.Location.Y + Me.SubmitButton.Height)

            Case Orientations.TwoColumns
                NameLabel.Size = New Size(Me.Width, name_height)
                NameLabel.Location = New Point(0, 0)
                Me.InputPanel.Size = New Size(Me.Width, Me.Height - name_height - (resultlabel_height * 2))
                If Me.InputPanel.Size.Height + (resultlabel_height * 2) + name_height > frmMainScreen.getInstance.Height * 0.9 Then
                    Me.InputPanel.Size = New Size(Me.InputPanel.Size.Width, (frmMainScreen.getInstance.Height * 0.9) - (resultlabel_height * 2) - name_height)

                End If
                ' Rows are Max(1, Ceiling(n / 2)), and fields alternate left and right by the low
                ' bit of the index. Four fields in 704 px get 352 px rows. With five fields, the
                ' fifth is placed on a third row within that height.
                Dim Item_height As Integer = CInt(Me.InputPanel.Height / Math.Max(1, Math.Ceiling(Me.OpFiPanels.Count / 2))) 'HOPEFULLY setting this to "as big as possible"
                Dim Item_width As Integer = CInt(Me.InputPanel.Width / 2)
                For i = 0 To Me.OpFiPanels.Count - 1
                    OpFiPanels.Item(i).Size = New Drawing.Size(Item_width, Item_height)
                    OpFiPanels.Item(i).Location = New Drawing.Point(Item_width * (i And 1), CInt(Item_height * Math.Floor(i / 2)))

                Next
                Me.InputPanel.Location = New Point(0, name_height)

                Me.SubmitButton.Size = New Size(Me.Width / 2, submitbutton_height / 2)
                Me.SubmitButton.Location = New Point((((Me.Width / 2) - (Me.SubmitButton.Width / 2))), Me.InputPanel.Location.Y + Me.InputPanel.Size.Height)
                Me.ClearButton.Size = Me.SubmitButton.Size
                Me.ClearButton.Location = Me.SubmitButton.Location

                Me.ResultLabel.Size = New Size(Me.Width, resultlabel_height)
                Me.ResultLabel.Location = New Point(0, Me.SubmitButton.Location.Y + Me.SubmitButton.Height)
            Case Orientations.ThreeColumns
                NameLabel.Size = New Size(Me.Width, name_height)
                NameLabel.Location = New Point(0, 0)
                Me.InputPanel.Size = New Size(Me.Width, Me.Height - name_height - (resultlabel_height * 2))
                If Me.InputPanel.Size.Height + (resultlabel_height * 2) + name_height > frmMainScreen.getInstance.Height * 0.9 Then
                    Me.InputPanel.Size = New Size(Me.InputPanel.Size.Width, (frmMainScreen.getInstance.Height * 0.9) - (resultlabel_height * 2) - name_height)

                End If
                ' Three columns: field i goes to column i Mod 3 and row Floor(i / 3), with height
                ' = area / (Floor(n / 3) + 1) + 3. For example, an area of 760 with five fields
                ' gives 383: fields 0 to 2 at y = 0 and fields 3 and 4 at y = 383.
                Dim Item_height As Integer = CInt(Me.InputPanel.Height / (Math.Floor(Me.OpFiPanels.Count / 3) + 1) + 3) 'HOPEFULLY setting this to "as big as possible"
                Dim Item_width As Integer = CInt(Me.InputPanel.Width / 3)
                For i = 0 To Me.OpFiPanels.Count - 1
                    OpFiPanels.Item(i).Size = New Drawing.Size(Item_width, Item_height)
                    OpFiPanels.Item(i).Location = New Drawing.Point(Item_width * (i Mod 3), CInt(Item_height * Math.Floor(i / 3)))

                Next
                Me.InputPanel.Location = New Point(0, name_height)

                Me.SubmitButton.Size = New Size(Me.Width / 2, submitbutton_height / 2)
                Me.SubmitButton.Location = New Point((((Me.Width / 2) - (Me.SubmitButton.Width / 2))), Me.InputPanel.Location.Y + Me.InputPanel.Size.Height)
                Me.ClearButton.Size = Me.SubmitButton.Size
                Me.ClearButton.Location = Me.SubmitButton.Location

                Me.ResultLabel.Size = New Size(Me.Width, resultlabel_height)
                Me.ResultLabel.Location = New Point(0, Me.SubmitButton.Location.Y + Me.SubmitButton.Height)
            Case Orientations.FourColumns
                Me.NameLabel.Size = New Size(Me.Width, name_height)
                Me.NameLabel.Location = New Point(0, 0)
                Me.InputPanel.Size = New Size(Me.Width, Me.Height - name_height - (resultlabel_height * 2))
                If Me.InputPanel.Size.Height + (resultlabel_height * 2) + name_height > frmMainScreen.getInstance.Height * 0.9 Then
                    Me.InputPanel.Size = New Size(Me.InputPanel.Size.Width, (frmMainScreen.getInstance.Height * 0.9) - (resultlabel_height * 2) - name_height)
                End If
                ' Four columns use the same scheme with 4 in place of 3; for example, five fields
                ' give Floor(5 / 4) + 1 = 2 row divisions.
                Dim Item_height As Integer = CInt(Me.InputPanel.Height / (Math.Floor(Me.OpFiPanels.Count / 4) + 1) + 3) 'HOPEFULLY setting this to "as big as possible"
                Dim Item_width As Integer = CInt(Me.InputPanel.Width / 4)
                For i = 0 To Me.OpFiPanels.Count - 1
                    Me.OpFiPanels.Item(i).Size = New Drawing.Size(Item_width, Item_height)
                    Me.OpFiPanels.Item(i).Location = New Drawing.Point(Item_width * (i Mod 4), CInt(Item_height * Math.Floor(i / 4)))
                Next
                Me.InputPanel.Location = New Point(0, name_height)

                Me.SubmitButton.Size = New Size(Me.Width / 2, submitbutton_height / 2)
                Me.SubmitButton.Location = New Point((((Me.Width / 2) - (Me.SubmitButton.Width / 2))), Me.InputPanel.Location.Y + Me.InputPanel.Size.Height)
                Me.ClearButton.Size = Me.SubmitButton.Size
                Me.ClearButton.Location = Me.SubmitButton.Location

                Me.ResultLabel.Size = New Size(Me.Width, resultlabel_height)
                Me.ResultLabel.Location = New Point(0, Me.SubmitButton.Location.Y + Me.SubmitButton.Height)
            Case Else

        End Select

        Me.ResumeLayout()

    End Sub

    Private Sub mnuOrientationHorizontalToolStripMenuItem_Clicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOrientationHorizontalToolStripMenuItem.Click

        ' Each orientation item sets Orientation, whose setter lays the control out again at its
        ' parent's size and updates the ticks.
        Me.Orientation = Orientations.Horizontal
        SetOrientationTick()

    End Sub
    Private Sub mnuOrientationVerticalToolStripMenuItem_Clicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOrientationVerticalToolStripMenuItem.Click

        Me.Orientation = Orientations.Vertical
        SetOrientationTick()

    End Sub

    Private Sub mnuOrientation2ColumnToolStripMenuItem_Clicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOrientation2ColumnToolStripMenuItem.Click

        Me.Orientation = Orientations.TwoColumns
        SetOrientationTick()

    End Sub
    Private Sub mnuOrientation3ColumnToolStripMenuItem_Clicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOrientation3ColumnToolStripMenuItem.Click

        Me.Orientation = Orientations.ThreeColumns
        SetOrientationTick()

    End Sub
    Private Sub mnuOrientation4ColumnToolStripMenuItem_Clicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOrientation4ColumnToolStripMenuItem.Click

        Me.Orientation = Orientations.FourColumns
        SetOrientationTick()

    End Sub

    ''' <summary>
    ''' One font dialog is reused and seeded with the current display font each time it opens.
    ''' </summary>
    Protected dlgFont As New FontDialog

    ''' <summary>
    ''' The chosen font is applied only when the dialog returns OK.
    ''' </summary>
    Private Sub mnuFontToolStripMenuItem_Clicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFontToolStripMenuItem.Click
        Me.dlgFont.Font = Me.DisplayFont
        If Me.dlgFont.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Me.DisplayFont = Me.dlgFont.Font
        End If
    End Sub

    ''' <summary>
    ''' Runs on every change to visible, so INIT:: fields are seeded again each time the control is
    ''' shown. Any value typed earlier is overwritten.
    ''' </summary>
    Private Sub Me_Visible(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If Me.Visible Then
            For Each element In OpFiPanels
                ' The text after INIT:: is evaluated with RegularExpression.Parse, and the result
                ' is applied through the panel's Value setter, which picks a matching lookup item
                ' for combo boxes.
                If element.OperationField.Source.StartsWith("INIT::") Then
                    Dim val As String = RegularExpression.Parse(element.OperationField.Source.Replace("INIT::", ""), Nothing).ToString
                    element.Value = val
                End If
            Next
        End If

    End Sub

    Public displayOnly As Boolean = False
    ''' <summary>
    ''' AutoScroll lets field panels larger than the input area still be reached.
    ''' </summary>
    Public InputPanel As New Panel With {
        .AutoScroll = True
    }

    ''' <summary>
    ''' Shows one operation field. A caption sits in the top half and an input control is centred in
    ''' the bottom half. HMI fields have no input control; instead they show tag text or a tag image
    ''' on the caption, or a fixed image from a file path or Base64 text.
    ''' </summary>
    Public Class OperationFieldPanel
        Inherits Panel

        Public Enum DisplayTypes
            None
            Text
            Image
        End Enum

        Private OperField As OperationField

        Private DisplayLabel As Label

        Private InputControl As Control
        Private InputType As InputTypes

        ''' <summary>
        ''' Lookup items for the combo box from ManualOperationHandler; SelectValueLookup searches
        ''' it by item Value.
        ''' </summary>
        Private LookupMap As Dictionary(Of String, ManualOperationHandler.LookupItem)

        Public Event ValueSelected(ByVal sender As Object, ByVal e As EventArgs)
        Public Event DisableSubmitButton(ByVal sender As Object, ByVal e As EventArgs)
        Public Event EnableSubmitButton(ByVal sender As Object, ByVal e As EventArgs)


        ''' <summary>
        ''' Found by RegisterTag; while it is Nothing, UpdateDisplay does nothing.
        ''' </summary>
        Private ParentBeltadorManOp As BeltadorManualOperation

        ''' <summary>
        ''' Name of the tag whose value this HMI panel shows, taken from the Source after its
        ''' prefix.
        ''' </summary>
        Private DisplayTag As String = Nothing
        ''' <summary>
        ''' Read-only from outside; Create writes it through the _DisplayType backing field.
        ''' </summary>
        Public ReadOnly Property DisplayType As DisplayTypes = DisplayTypes.None

        Private Delegate Sub SetMyText(ByVal str As String)
        Private Delegate Sub SetMyImage(ByVal bmp As Bitmap)

        ''' <summary>
        ''' Image controls created for IMAGEPATH:: and IMAGEBASE64:: sources; Me_Resize gives them
        ''' all the space below a one-line caption.
        ''' </summary>
        Private dynamicControls As New List(Of Control)

        Public Enum InputTypes
            None
            TextBox
            ComboBox
            CheckBox
        End Enum

        ''' <summary>
        ''' Set only by the text box Enter handler after a successful Validate, so check box and
        ''' combo box panels never report being filled in.
        ''' </summary>
        Private bFilledIn As Boolean = False
        Public ReadOnly Property FilledIn As Boolean
            Get
                Return bFilledIn
            End Get
        End Property

        ''' <summary>
        ''' The first lookup item marked IsDefault, which SelectDefaultLookup restores on reset.
        ''' </summary>
        Private toBeDefault As ManualOperationHandler.LookupItem = Nothing


        Public ReadOnly Property OperationField As OperationField
            Get
                Return OperField
            End Get
        End Property


        ''' <summary>
        ''' Reads and writes the input as a string. A check box gives "True" or "False", a combo box
        ''' gives the selected item's Value or "" if nothing is selected, a text box gives its text,
        ''' and a panel without input gives Nothing.
        ''' </summary>
        Public Property Value As String
            Get
                Select Case InputType
                    Case InputTypes.CheckBox
                        Return CType(InputControl, CheckBox).Checked
                    Case InputTypes.ComboBox
                        If CType(InputControl, ComboBox).SelectedItem Is Nothing Then
                            Return ""
                        End If
                        Return CType(CType(InputControl, ComboBox).SelectedItem, ManualOperationHandler.LookupItem).Value
                    Case InputTypes.TextBox
                        Return CType(InputControl, TextBox).Text
                    Case Else
                        Return Nothing
                End Select
            End Get
            Set(value As String)
                ' Conversion failures are ignored. For example, setting "yes" on a check box makes
                ' Convert.ToBoolean throw, and the check state is left unchanged.
                Try
                    Select Case InputType
                        Case InputTypes.CheckBox
                            CType(InputControl, CheckBox).Checked = Convert.ToBoolean(value)
                        Case InputTypes.ComboBox
                            SelectValueLookup(value)
                        Case InputTypes.TextBox
                            CType(InputControl, TextBox).Text = value
                    End Select
                Catch ex As Exception

                End Try

            End Set
        End Property

        ''' <summary>
        ''' Only stores the field; Create must be called before the panel is shown, because the
        ''' caption and input control are built there.
        ''' </summary>
        Public Sub New(ByVal opfield As OperationField)

            Me.OperField = opfield

        End Sub

        Public Sub Create()

            Me.DisplayLabel = New Label()

            ' If the configured font cannot be built, the caption falls back to Arial 8.
            Try
                Me.DisplayLabel.Font = New Font(ManualOperationHandler.getInstance.ManopFont_Family, ManualOperationHandler.getInstance.ManopFont_Size, CType(ManualOperationHandler.getInstance.ManopFont_Style, FontStyle))
            Catch ex As Exception
                Me.DisplayLabel.Font = New Font("Arial", 8)
            End Try

            Me.DisplayLabel.Text = OperField.Display
            Me.DisplayLabel.TextAlign = ContentAlignment.BottomCenter
            Me.DisplayLabel.AutoSize = False
            Me.DisplayLabel.Anchor = AnchorStyles.None
            Me.DisplayLabel.Name = OperField.Name & " Display Label"

            ' HMI sources are matched on an upper-cased copy, so the prefixes are
            ' case-insensitive. The tag name or image text is cut from the original Source, so its
            ' case is kept; for example, "displaytexttag::Line1" shows tag "Line1". An HMI source
            ' with none of these prefixes gets no input and no display.
            If OperField.Direction = OperationFieldDirection.HMI Then

                InputType = InputTypes.None

                Select Case True
                    Case OperField.Source.ToUpper.StartsWith("DISPLAYTEXTTAG::")
                        Me.DisplayTag = OperField.Source.Substring("DISPLAYTEXTTAG::".Length)
                        Me._DisplayType = DisplayTypes.Text
                    Case OperField.Source.ToUpper.StartsWith("DISPLAYIMAGETAG::")
                        'necessary? I could imagine some poor sap putting the value back to the tag name in display. 
                        Me.DisplayTag = OperField.Source.Substring("DISPLAYIMAGETAG::".Length)
                        Me._DisplayType = DisplayTypes.Image
                    Case OperField.Source.ToUpper.StartsWith("IMAGEPATH::")
                        Dim img As New BeltadorImage
                        img.LayoutStyle = PictureBoxSizeMode.Zoom 'static...
                        img.BackgroundColor = Me.BackColor
                        img.SourceType = TorveTro.GraphicsGlobal.ImageSourceTypes.FilePath
                        img.SourceText = OperField.Source.Substring("IMAGEPATH::".Length)

                        img.ForceUpdate()
                        dynamicControls.Add(img)
                        Me._DisplayType = DisplayTypes.Image

                    Case OperField.Source.ToUpper.StartsWith("IMAGEBASE64::")
                        Dim img As New BeltadorImage
                        img.LayoutStyle = PictureBoxSizeMode.Zoom 'static...
                        img.BackgroundColor = Me.BackColor
                        img.SourceType = TorveTro.GraphicsGlobal.ImageSourceTypes.Encapsulated
                        img.SourceText = OperField.Source.Substring("IMAGEBASE64::".Length)
                        img.ForceUpdate()
                        dynamicControls.Add(img)
                        Me._DisplayType = DisplayTypes.Image

                End Select

            Else
                ' Boolean fields get a centred check box. Other types get a combo box when a
                ' lookup list is named, and otherwise a centred text box.
                Select Case OperField.DataType
                    Case GetType(Boolean)
                        Me.InputType = InputTypes.CheckBox
                        Me.InputControl = New CheckBox
                        CType(Me.InputControl, CheckBox).CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
                    Case Else
                        If OperField.LookupList <> "" Then
                            InputType = InputTypes.ComboBox
                            InputControl = New ComboBox
                            AddHandler CType(Me.InputControl, ComboBox).SelectedValueChanged, AddressOf InputComboBox_SelectedValueChanged
                            PopulateComboBox()
                        Else
                            InputType = InputTypes.TextBox
                            InputControl = New TextBox


                            ' Enter counts only when Validate passes; it then marks the panel
                            ' filled and raises ValueSelected, which the container handles in
                            ' CheckComplete. An invalid entry leaves the caption showing the error
                            ' text.
                            AddHandler InputControl.KeyPress, Sub(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
                                                                  If e.KeyChar = ChrW(Keys.Enter) AndAlso Me.Validate Then 'harder than you would think. specifically because you have to over ride the enter key...  
                                                                      bFilledIn = True
                                                                      RaiseEvent ValueSelected(Me, Nothing)
                                                                  ElseIf Asc(e.KeyChar) = 29 OrElse Asc(e.KeyChar) = 30 Then
                                                                      ' Characters with codes 29 and 30 are appended to
                                                                      ' the text explicitly, and the caret is moved to the
                                                                      ' end.
                                                                      CType(sender, TextBox).Text += Chr(Asc(e.KeyChar))
                                                                      CType(sender, TextBox).SelectionStart = CType(sender, TextBox).Text.Length + 1
                                                                  End If
                                                              End Sub

                            CType(Me.InputControl, TextBox).TextAlign = HorizontalAlignment.Center
                        End If

                End Select


            End If
            Me.DisplayLabel.Visible = True
            Me.Controls.Add(Me.DisplayLabel)

            ' The caption is always added; the input control only when one exists, and then any
            ' images.
            If Not Me.InputControl Is Nothing Then
                Me.InputControl.Visible = True
                Me.InputControl.Name = OperField.Name & " Input Control"
                Me.Controls.Add(Me.InputControl)
            End If
            For Each ctrl In dynamicControls
                Me.Controls.Add(ctrl)
            Next

        End Sub

        ''' <summary>
        ''' Only for combo box panels. A missing lookup map leaves the box empty, so Value returns
        ''' "". DropDownList limits choices to the listed items.
        ''' </summary>
        Private Sub PopulateComboBox()

            If InputType <> InputTypes.ComboBox Then
                Exit Sub
            End If

            LookupMap = ManualOperationHandler.getInstance.GetLookupMap(OperField.LookupList)
            If LookupMap Is Nothing Then
                Exit Sub
            End If

            Dim cb As ComboBox = CType(InputControl, ComboBox)
            cb.DropDownStyle = ComboBoxStyle.DropDownList

            ' Items are added in the map's enumeration order, and the first item marked IsDefault
            ' becomes the default.
            For Each kvp In LookupMap
                cb.Items.Add(kvp.Value)
                If kvp.Value.IsDefault AndAlso toBeDefault Is Nothing Then
                    toBeDefault = kvp.Value
                End If
            Next

            cb.DisplayMember = "display" 'key
            cb.ValueMember = "value" 'value

            Me.SelectDefaultLookup()

        End Sub

        ''' <summary>
        ''' Selects the default item, or the first item if none is marked default.
        ''' </summary>
        Private Sub SelectDefaultLookup()
            If Not TypeOf (Me.InputControl) Is ComboBox Then
                Exit Sub
            End If
            Dim cb As ComboBox = CType(Me.InputControl, ComboBox)
            If toBeDefault IsNot Nothing Then
                cb.SelectedItem = toBeDefault
            Else
                If cb.Items.Count > 0 Then
                    cb.SelectedIndex = 0
                End If
            End If
            ' The handler is called directly so the enable or disable request is raised even when
            ' setting the selection raised no change event.
            InputComboBox_SelectedValueChanged(cb, Nothing)
        End Sub

        ''' <summary>
        ''' Selects the lookup item whose Value equals the given string, or the first item if none
        ''' matches, and then reports whether that item can be submitted.
        ''' </summary>
        Private Sub SelectValueLookup(ByVal value As String) 'note a bit stupid, but anyways
            If Not TypeOf (Me.InputControl) Is ComboBox Then
                Exit Sub
            End If

            Dim cb = CType(Me.InputControl, ComboBox)

            Dim found As ManualOperationHandler.LookupItem = Nothing

            ' The whole map is scanned, so if several items share a Value, the last one found
            ' wins.
            For Each kvp In LookupMap
                If kvp.Value.Value.Equals(value) Then
                    found = kvp.Value
                End If
            Next
            If found IsNot Nothing Then
                cb.SelectedItem = found
            Else
                If cb.Items.Count > 0 Then
                    cb.SelectedIndex = 0
                End If
            End If
            InputComboBox_SelectedValueChanged(cb, Nothing)
        End Sub

        ''' <summary>
        ''' A submitable item asks the container to enable Submit, and any other item asks to
        ''' disable it. Having no selection raises neither request.
        ''' </summary>
        Private Sub InputComboBox_SelectedValueChanged(ByVal sender As ComboBox, ByVal e As EventArgs)

            If sender.SelectedItem Is Nothing Then 'happens when closing the form somehow.
                Return
            End If

            If (CType(sender.SelectedItem, ManualOperationHandler.LookupItem).IsSubmitable) Then
                RaiseEvent EnableSubmitButton(Me, Nothing)
            Else
                RaiseEvent DisableSubmitButton(Me, Nothing)
            End If

        End Sub

        ''' <summary>
        ''' Builds one key=value pair for the command. INIT:: fields use the field Name as the key,
        ''' and other fields use the Source, each with any COMMAND:: removed. For example, Source
        ''' "Speed" with text "12" gives "Speed=12". Panels without an input control add only the
        ''' key and "=".
        ''' </summary>
        Public Function CommandValue() As String

            Dim ret As New System.Text.StringBuilder

            If OperField.Source.StartsWith("INIT::") Then
                ret.Append(OperField.Name.Replace("COMMAND::", "") & "=")
            Else
                ret.Append(OperField.Source.Replace("COMMAND::", "") & "=")
            End If
            Select Case InputType
                Case InputTypes.CheckBox
                    ret.Append(CType(InputControl, CheckBox).Checked)
                Case InputTypes.ComboBox
                    ret.Append(Me.Value)
                Case InputTypes.TextBox
                    ret.Append(CType(InputControl, TextBox).Text)
            End Select

            Return ret.ToString

        End Function

        ''' <summary>
        ''' HMI and Boolean fields always pass and leave the caption untouched. Other fields turn
        ''' the caption red with an error suffix when they fail, or black with the plain name when
        ''' they pass.
        ''' </summary>
        Public Function Validate() As Boolean
            If OperationField.Direction = OperationFieldDirection.HMI Then
                Return True
            End If

            Select Case OperationField.DataType
                Case GetType(Boolean)

                    Return True

                ' Integer types need a numeric value with no "."; for example, "12" passes, "12.5"
                ' reports Must Be Interger, and "abc" reports Must Be Numeric.
                Case GetType(Int32), GetType(Int16), GetType(Int64)
                    If IsNumeric(Me.Value) AndAlso Me.Value.Contains(".") = False Then

                        DisplayLabel.ForeColor = Color.Black
                        UpdateDisplayText(OperationField.Display)
                        Return True
                    ElseIf Not IsNumeric(Me.Value) Then
                        DisplayLabel.ForeColor = Color.Red
                        UpdateDisplayText(OperationField.Display & " - Must Be Numeric : " & Me.Value)
                    ElseIf Me.Value.Contains(".") Then
                        DisplayLabel.ForeColor = Color.Red
                        UpdateDisplayText(OperationField.Display & " - Must Be Interger ")
                    Else
                        DisplayLabel.ForeColor = Color.Red
                        UpdateDisplayText(OperationField.Display & " - Not Valid ")
                    End If

                Case GetType(Decimal), GetType(Double), GetType(Single)
                    If IsNumeric(Me.Value) Then
                        DisplayLabel.ForeColor = Color.Black
                        UpdateDisplayText(OperationField.Display)
                        Return True
                    Else
                        DisplayLabel.ForeColor = Color.Red
                        UpdateDisplayText(OperationField.Display & " - Must Be Numeric ")
                    End If

                ' Any other type fails only when the field is Required and the input is empty.
                Case Else
                    If Me.OperationField.Required AndAlso Me.Value = "" Then
                        DisplayLabel.ForeColor = Color.Red
                        UpdateDisplayText(OperationField.Display & " - Required Value ")
                    Else
                        ' On success this trims the field's stored Value, not the text in the
                        ' input control.
                        OperationField.Value = Trim(OperationField.Value)
                        DisplayLabel.ForeColor = Color.Black
                        UpdateDisplayText(OperationField.Display)
                        Return True
                    End If

            End Select
            Return False
        End Function

        ''' <summary>
        ''' Walks up the Parent chain to the enclosing BeltadorManualOperation and subscribes it to
        ''' DisplayTag. It does nothing when there is no display tag, and it needs the panel to be
        ''' placed inside that control first.
        ''' </summary>
        Public Sub RegisterTag()

            If Not Me.DisplayTag Is Nothing AndAlso Me.DisplayTag <> "" Then
                Dim p As Control = Me.Parent
                Do While p IsNot Nothing AndAlso Not TypeOf p Is BeltadorManualOperation
                    p = p.Parent
                Loop
                Me.ParentBeltadorManOp = CType(p, BeltadorManualOperation)
                Me.ParentBeltadorManOp.AddTag(Me.DisplayTag)
            End If

        End Sub

        Private Sub changeText(ByVal str As String)
            Me.DisplayLabel.Text = str
        End Sub

        Private Sub UpdateDisplayText(ByVal str As String)
            If Me.InvokeRequired Then
                Dim textSetter As New SetMyText(AddressOf changeText)
                Me.BeginInvoke(textSetter, New Object() {str})
            Else
                changeText(str)
            End If
        End Sub

        Private Sub changeImage(ByVal bmp As Bitmap)
            Me.DisplayLabel.Image = bmp
        End Sub

        ''' <summary>
        ''' Looks up DisplayTag in the parent control's TagMap. Text is cast to a String for the
        ''' caption, and an image is cast to a Bitmap set as the caption's Image, marshalled to the
        ''' UI thread when needed.
        ''' </summary>
        Public Sub UpdateDisplay()

            If Me.DisplayTag Is Nothing OrElse ParentBeltadorManOp Is Nothing Then
                Return
            End If

            Select Case Me._DisplayType
                Case DisplayTypes.Text
                    UpdateDisplayText(CType(ParentBeltadorManOp.TagMap.Item(Me.DisplayTag), String))
                Case DisplayTypes.Image
                    Dim bmp As Bitmap = CType(ParentBeltadorManOp.TagMap.Item(Me.DisplayTag), Bitmap)
                    If Me.InvokeRequired Then
                        Dim imageSetter As New SetMyImage(AddressOf changeImage)
                        Me.BeginInvoke(imageSetter, New Object() {bmp})
                    Else
                        changeImage(bmp)
                    End If
                Case DisplayTypes.None
            End Select

        End Sub
        ''' <summary>
        ''' For example, a 300x100 panel gets a 300x50 caption at the top. A text box becomes 290x50
        ''' at (5,50), while a combo box is half width, 150, at (75,50). When images exist, the
        ''' caption shrinks to one line of text plus 4, and each image fills the rest.
        ''' </summary>
        Public Sub Me_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
            Dim item_height As Double = (Me.Height / 2)

            Me.DisplayLabel.Size = New Size(Me.Width, CInt(item_height))
            Me.DisplayLabel.Location = New Point(0, 0)
            If Not Me.InputControl Is Nothing Then
                If Me.InputControl.InvokeRequired Then
                    Me.InputControl.BeginInvoke(Sub()
                                                    'resizing an input control
                                                    If TypeOf Me.InputControl Is ComboBox Then
                                                        Me.InputControl.Size = New Size((Me.Width / 2), CInt(item_height))
                                                    Else
                                                        Me.InputControl.Size = New Size(Me.Width - 10, CInt(item_height))
                                                    End If
                                                    Me.InputControl.Location = New Point(CInt(Me.Width / 2 - Me.InputControl.Width / 2), CInt(item_height))
                                                End Sub)
                Else
                    'resizing an input control
                    If TypeOf Me.InputControl Is ComboBox Then
                        Me.InputControl.Size = New Size((Me.Width / 2), CInt(item_height))
                    Else
                        Me.InputControl.Size = New Size(Me.Width - 10, CInt(item_height))
                    End If
                    Me.InputControl.Location = New Point(CInt(Me.Width / 2 - Me.InputControl.Width / 2), CInt(item_height))
                End If
            End If

            ' Errors while sizing extra controls are ignored so one failing control does not stop
            ' the rest.
            For Each ctrl In dynamicControls
                Try
                    If ctrl.GetType Is GetType(BeltadorImage) Then
                        Dim spaceForLabel As Integer = TextRenderer.MeasureText("TestString", DisplayLabel.Font).Height + 4
                        Me.DisplayLabel.Size = New Size(Me.Width, spaceForLabel)
                        ctrl.Size = New Size(Me.Width, Me.Height - spaceForLabel)
                        ctrl.Location = New Point(0, spaceForLabel)
                    Else
                        ctrl.Size = New Size(Me.Width - 10, CInt(item_height))
                        ctrl.Location = New Point(CInt(Me.Width / 2 - ctrl.Width / 2), CInt(item_height))
                    End If
                Catch ex As Exception
                    'Do nuuth ing
                End Try
            Next

        End Sub

        ''' <summary>
        ''' Restores the plain black caption and clears the input. Combo boxes return to their
        ''' default item, which raises a new enable or disable request.
        ''' </summary>
        Public Sub ResetPanel()
            UpdateDisplayText(OperationField.Display)
            DisplayLabel.ForeColor = Color.Black
            Select Case InputType
                Case InputTypes.CheckBox
                    CType(InputControl, CheckBox).Checked = False
                Case InputTypes.ComboBox
                    SelectDefaultLookup()
                Case InputTypes.TextBox
                    CType(InputControl, TextBox).Text = ""
                Case Else
            End Select
        End Sub
        ''' <summary>
        ''' The caption font is set first. For panels without an input control the second assignment
        ''' throws and is ignored, so the caption still gets the new font.
        ''' </summary>
        Public Sub SetFont(ByVal f As Font)
            Try
                Me.DisplayLabel.Font = f
                Me.InputControl.Font = f
            Catch ex As Exception

            End Try 'just swallowing
        End Sub

    End Class

End Class
