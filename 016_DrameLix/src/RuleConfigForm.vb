' Lets the user view, create, edit, delete and save the rules held by DataSourceManager, and also
' lists its data sources and aliases and the mail manager's address groups. A rule's expression is
' edited either as raw text in advanced mode, or in simple mode as a start condition plus a chain
' of SimpleRuleMorePanel rows, each adding a logical operator and a condition. GetSimpleRuleString
' builds nested text from those rows, and LoadRule parses that text back into them. Selecting a
' rule in RulesLV fills every editor, and Save writes the fields back, replaces any stored rule of
' the same name and persists. Closing is cancelled and the form is only hidden, so DisplayForm
' reloads the lists each time it is shown.
Imports System.Text

Public Class RuleConfigForm
    Implements DisplayFormInterface

    Private bSimpleMode As Boolean = True
    ''' <summary>
    ''' Setting this property is what swaps the visible editor, and both branches reload the
    ''' selected rule into the newly shown one, so unsaved edits made in the other mode are replaced
    ''' by the stored rule.
    ''' </summary>
    Public Property SimpleMode() As Boolean
        Get
            Return bSimpleMode
        End Get
        Set(ByVal value As Boolean)
            bSimpleMode = value
            If (bSimpleMode) Then
                EnableSimpleMode()
            Else
                EnableAdvancedMode()
            End If
        End Set
    End Property

    'This is the panel list for SimpleMode when more fields are added. This is inefficient though, because it's gotta keep track of odd variables further into the program.
    'NOTE: this means you should avoid using the Panels and Controls collection in SimpleModePanel so as to not confuse the program
    Dim simplepanellist As New List(Of SimpleRuleMorePanel)

    ' Designer bounds of the start box, which a rule without an operator widens.
    Dim simpleStartBounds As Rectangle

    ''' <summary>
    ''' Reloads all four lists on every call because the same instance is hidden rather than closed
    ''' between uses; the form is shown modally, 10 pixels right of and below the main form, and
    ''' only when a main form exists.
    ''' </summary>
    Public Sub DisplayForm() Implements DisplayFormInterface.DisplayForm
        If DrameLix_Info.getInstance().MainForm IsNot Nothing Then
            Me.Location = DrameLix_Info.getInstance().MainForm.Location + New Point(10, 10)
        End If

        LoadRules()
        LoadAddressGroups()
        LoadDataSources()
        LoadAliases()

        If DrameLix_Info.getInstance().MainForm IsNot Nothing Then
            Me.ShowDialog(DrameLix_Info.getInstance().MainForm)
        End If
    End Sub

    ''' <summary>
    ''' Fills the type and option pickers from the enum values and selects the first; SaveBtn_Click
    ''' stores SelectedItem straight back into the rule's enum properties.
    ''' </summary>
    Private Sub PopulateComboBoxes()
        For Each type In [Enum].GetValues(GetType(DrameLixRule.RuleType))
            TypeComboBox.Items.Add(type)
        Next
        TypeComboBox.SelectedIndex = 0

        For Each opt In [Enum].GetValues(GetType(DrameLixRule.BasicRuleOptions))
            OptionComboBox.Items.Add(opt)
        Next
        OptionComboBox.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Each row shows the name and the enabled and connected states, and keeps the DataSource in
    ''' Tag; selecting the first row fires lvDataSources_SelectedIndexChanged, so the value monitor
    ''' starts on the first source.
    ''' </summary>
    Private Sub LoadDataSources()
        lvDataSources.Items.Clear()
        For Each source As DataSource In DataSourceManager.getInstance().DataSources
            Dim item As New ListViewItem(source.Name)
            item.SubItems.Add(source.Enabled)
            item.SubItems.Add(source.Connected)
            item.Tag = source
            lvDataSources.Items.Add(item)
        Next
        If lvDataSources.Items.Count > 0 Then
            lvDataSources.Items(0).Selected = True
        End If
    End Sub

    ''' <summary>
    ''' Each alias becomes a row of key and value with the value in Tag; the first column is what
    ''' the context menu's Copy puts on the clipboard.
    ''' </summary>
    Private Sub LoadAliases()
        AliasLV.Items.Clear()

        Dim reg As New RegularExpression

        For i = 0 To DataSourceManager.getInstance().AliasDictionary().Keys.Count
            ' An entry that throws is skipped so the rest of the list still loads.
            Try

                Dim item As New KeyValuePair(Of String, String)(DataSourceManager.getInstance().AliasDictionary().Keys(i), DataSourceManager.getInstance().AliasDictionary().Item(DataSourceManager.getInstance().AliasDictionary().Keys(i)))
                Dim lvi As New ListViewItem(item.Key)
                lvi.SubItems.Add(item.Value.ToString)
                lvi.Tag = item.Value
                AliasLV.Items.Add(lvi)
            Catch ex As Exception

            End Try


        Next

    End Sub

    ''' <summary>
    ''' Tag holds the rule object itself, and selection, mode switches and Delete all read it back
    ''' from there.
    ''' </summary>
    Private Sub LoadRules()
        RulesLV.Items.Clear()
        For Each rule As DrameLixRule In DataSourceManager.getInstance().Rules
            Dim item As New ListViewItem(rule.Name)
            item.SubItems.Add(rule.Rule)
            item.SubItems.Add(rule.Enabled)
            item.Tag = rule
            RulesLV.Items.Add(item)
        Next
    End Sub

    Private Sub LoadAddressGroups()
        AddressGroupList.Items.Clear()
        For Each k In BeltadorMailManager.getInstance().AddressGroups.Keys
            AddressGroupList.Items.Add(k)
        Next
    End Sub

    ''' <summary>
    ''' Shows the simple editor together with the buttons that add or remove condition rows.
    ''' </summary>
    Private Sub EnableSimpleMode()
        Me.SuspendLayout()
        Me.AdvancedModePanel.Visible = False
        Me.SimpleModePanel.Visible = True
        MoreFieldsBtn.Enabled = True
        LessFieldsBtn.Enabled = True
        MoreFieldsBtn.Visible = True
        LessFieldsBtn.Visible = True

        ModeToggleBtn.Text = "Advanced"

        If RulesLV.SelectedItems.Count > 0 Then
            Dim rule As DrameLixRule = RulesLV.SelectedItems(0).Tag
            LoadRule(rule)
        End If

        MoreFieldsBtn.TabIndex = 18
        LessFieldsBtn.TabIndex = 19
        Me.ResumeLayout()
    End Sub

    Private Sub EnableAdvancedMode()
        Me.SuspendLayout()
        Me.AdvancedModePanel.Visible = True
        Me.SimpleModePanel.Visible = False
        MoreFieldsBtn.Enabled = False
        LessFieldsBtn.Enabled = False
        MoreFieldsBtn.Visible = False
        LessFieldsBtn.Visible = False

        ModeToggleBtn.Text = "Simple"
        If RulesLV.SelectedItems.Count > 0 Then
            Dim rule As DrameLixRule = RulesLV.SelectedItems(0).Tag
            LoadRule(rule)
        End If
        Me.ResumeLayout()
    End Sub

    ''' <summary>
    ''' Builds nested text from the start condition and the rows: row names open calls
    ''' outermost-first, the newest row's condition comes first and the start condition comes last.
    ''' Example: start a=1, row 1 AND with b&gt;2, row 2 OR with c&lt;3 gives
    ''' AND(OR(c&lt;3,b&gt;2),a=1); with no rows the result is just a=1.
    ''' </summary>
    Private Function GetSimpleRuleString()
        Dim rulestring As New StringBuilder
        Dim namequeue As New Queue(Of String)()
        Dim part_stack As New Stack(Of String)()

        ' For a loaded rule that had no operator, ClearSimpleModePanel left OperatorCB unselected
        ' and EvalTB empty, so the start text is written alone.
        part_stack.Push(SimpleRuleStartTB.Text & OperatorCB.SelectedItem & EvalTB.Text)

        ' Rows are read in the order of SimpleModePanel.Controls, which must stay the order
        ' AddSimpleRuleField added them in, since that order sets the nesting.
        For Each ctrl As Control In SimpleModePanel.Controls
            If TypeOf ctrl Is SimpleRuleMorePanel Then
                Dim parts As Tuple(Of String, String) = DirectCast(ctrl, SimpleRuleMorePanel).GetConditional()

                namequeue.Enqueue(parts.Item1)
                part_stack.Push(parts.Item2)
            End If
        Next

        While namequeue.Count > 0
            rulestring.Append(namequeue.Dequeue() & "(")
        End While

        ' The innermost call gets its first argument followed by a comma; each later pop closes
        ' one call, and a comma separates it from the next outer argument.
        If part_stack.Count > 1 Then
            rulestring.Append(part_stack.Pop().Trim & ",")
        Else
            rulestring.Append(part_stack.Pop().Trim)
        End If

        While part_stack.Count > 0
            rulestring.Append(part_stack.Pop().Trim & ")")
            If part_stack.Count > 0 Then
                rulestring.Append(",")
            End If

        End While

        Return rulestring.ToString()
    End Function

    ''' <summary>
    ''' Stacks a new row 2 pixels below the start box or the last row, as wide as the panel, and
    ''' records it in simplepanellist so LessFieldsBtn and ClearSimpleModePanel can find it.
    ''' </summary>
    Private Function AddSimpleRuleField() As SimpleRuleMorePanel
        Dim simplepanel As New SimpleRuleMorePanel
        SimpleModePanel.SuspendLayout()
        simplepanel.Width = SimpleModePanel.Width

        If simplepanellist.Count = 0 Then
            simplepanel.Location = New Point(0, SimpleRuleStartTB.Bottom + 2)
        Else
            simplepanel.Location = New Point(0, simplepanellist.Last().Bottom + 2)
        End If

        SimpleModePanel.Controls.Add(simplepanel)

        simplepanellist.Add(simplepanel)

        simplepanel.Fit()

        SimpleModePanel.ResumeLayout()
        Return simplepanel
    End Function


    ''' <summary>
    ''' Puts the simple editor back to its designer layout: restores the start box to the bounds
    ''' saved in the constructor, shows again the operator and value fields that a rule without an
    ''' operator hid, and removes every added row.
    ''' </summary>
    Private Sub ClearSimpleModePanel()
        SimpleModePanel.SuspendLayout()

        SimpleRuleStartTB.Text = ""
        OperatorCB.SelectedIndex = -1
        EvalTB.Text = ""
        OperatorCB.Enabled = True
        EvalTB.Enabled = True
        OperatorCB.Visible = True
        EvalTB.Visible = True
        SimpleRuleStartTB.Bounds = simpleStartBounds
        For Each pnl As SimpleRuleMorePanel In simplepanellist
            SimpleModePanel.Controls.Remove(pnl)
        Next

        simplepanellist.Clear()

        SimpleModePanel.ResumeLayout()
    End Sub

    ''' <summary>
    ''' Fills the shared fields, then only the editor of the current mode;
    ''' RulesLV_SelectedIndexChanged fills the mail list, check boxes and message separately.
    ''' </summary>
    Private Sub LoadRule(ByVal r As DrameLixRule)
        ClearSimpleModePanel()
        NameTB.Text = r.Name
        DescriptionTB.Text = r.Description
        TypeComboBox.SelectedItem = r.Type
        OptionComboBox.SelectedItem = r.BasicOptionType
        If SimpleMode Then
            Dim namequeue As New Queue(Of String)
            Dim part_stack As New Stack(Of String)()
            Dim parenth_stack As New Stack(Of Boolean)
            Dim rulestring = r.Rule

            Dim namestring = ""

            ' Splits the rule at commas belonging to AND, OR or XOR calls, whose names are queued
            ' outermost-first and whose parentheses are dropped; any other parenthesis, such as a
            ' function call inside a condition, stays in the text, and its True on parenth_stack
            ' keeps commas inside it as text too. Tracing AND(OR(c<3,b>2),a=1) leaves c<3, b>2,
            ' a=1 on part_stack with a=1 on top, and AND then OR in the queue.
            For i As Integer = 0 To rulestring.Length - 1
                If rulestring(i) = "(" Then
                    ' Operator names match in any case and are queued in upper case.
                    If namestring.Trim().ToUpper().Equals("AND") OrElse namestring.Trim().ToUpper().Equals("OR") OrElse namestring.Trim().ToUpper().Equals("XOR") Then
                        namequeue.Enqueue(namestring.Trim().ToUpper())
                        namestring = ""
                        parenth_stack.Push(False)
                    Else
                        namestring += rulestring(i)
                        parenth_stack.Push(True)
                    End If

                ElseIf rulestring(i) = ")" Then
                    If parenth_stack.Pop() Then
                        namestring += rulestring(i)
                    End If

                ElseIf rulestring(i) = "," Then
                    ' A comma directly inside a logical operator ends one condition.
                    If parenth_stack.Peek() Then
                        namestring += rulestring(i)
                    Else
                        part_stack.Push(namestring)
                        namestring = ""
                    End If

                Else
                    namestring += rulestring(i)
                End If
            Next

            ' The text after the last top-level comma, or the whole rule when there is none, ends
            ' on top and becomes the start condition.
            part_stack.Push(namestring)

            Dim start As String = part_stack.Pop()
            Dim lookfor = ""
            ' "<" is tested before ">" and "=" so that "<=" and "<>" are recognised as one
            ' operator.
            Dim index As Integer = SimpleRuleMorePanel.FindOperator(start, lookfor)

            ' When no operator is found, the whole text goes in the start box, which is widened
            ' across the panel while the operator and value fields are hidden.
            If index = -1 Then
                Me.SuspendLayout()
                SimpleRuleStartTB.Text = start
                OperatorCB.Enabled = False
                EvalTB.Enabled = False
                OperatorCB.Visible = False
                EvalTB.Visible = False
                SimpleRuleStartTB.Width = SimpleModePanel.Width - 4
                SimpleRuleStartTB.Location = New Point(2, SimpleRuleStartTB.Location.Y)
                Me.ResumeLayout()
            Else
                ' Example: a>=5 with operator >= at index 1 gives start a, operator >= and value 5
                ' (length 4 minus 3 leaves 1 character).
                SimpleRuleStartTB.Text = start.Substring(0, index)
                OperatorCB.SelectedItem = lookfor
                EvalTB.Text = start.Substring(index + lookfor.Length, start.Length - (index + lookfor.Length))
            End If
            ' Pairing each popped condition with the next queued name reverses
            ' GetSimpleRuleString: in the example, row 1 gets AND with b>2 and row 2 gets OR with
            ' c<3.
            While part_stack.Count > 0
                AddSimpleRuleField().LoadConditionalParts(namequeue.Dequeue(), part_stack.Pop())
            End While
        Else
            AdvancedTB.Text = r.Rule
        End If
    End Sub

    ''' <summary>
    ''' WhoToNotify is stored comma-joined with a trailing comma, so empty entries are dropped;
    ''' "a,b," yields two items.
    ''' </summary>
    Private Sub LoadMailList(ByVal rule As DrameLixRule)
        MailList.Items.Clear()
        Dim addresses = rule.WhoToNotify.Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
        For Each address In addresses
            MailList.Items.Add(address)
        Next
    End Sub

    Private Sub ModeToggleBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ModeToggleBtn.Click
        SimpleMode = Not SimpleMode
    End Sub

    Private Sub RulesLV_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RulesLV.SelectedIndexChanged
        If RulesLV.SelectedItems.Count > 0 Then
            Dim rule As DrameLixRule = RulesLV.SelectedItems(0).Tag
            LoadRule(rule)
            LoadMailList(rule)
            OneShotCkB.Checked = rule.OneShot
            EnabledCkB.Checked = rule.Enabled
            MessageTB.Text = rule.Message
        End If
    End Sub

    Private Sub RemoveMailBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveMailBtn.Click
        MailList.Items.Remove(MailList.SelectedItem)
    End Sub

    ''' <summary>
    ''' Enter adds the typed address just as the Add button does.
    ''' </summary>
    Private Sub SingleAddressTB_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SingleAddressTB.KeyDown
        If (e.KeyCode = Keys.Enter) Then
            e.Handled = True 'Makes a sound without it
            AddToMailList(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' Empty text is ignored; the new entry is selected so it is visible.
    ''' </summary>
    Private Sub AddToMailList(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddAddressBtn.Click
        If SingleAddressTB.Text <> "" Then
            Dim address As String = SingleAddressTB.Text
            MailList.Items.Add(address)
            SingleAddressTB.Text = ""
            MailList.SelectedItem = address
        End If
    End Sub

    Private Sub MoreFieldsBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoreFieldsBtn.Click
        AddSimpleRuleField()
    End Sub

    ''' <summary>
    ''' A rule is identified by its name: saving under an existing name overwrites that rule, while
    ''' a changed name creates a new rule and leaves the old one in place.
    ''' </summary>
    Private Sub SaveBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveBtn.Click
        Dim rule As DrameLixRule
        Dim ruleName As String = NameTB.Text

        If Not DataSourceManager.getInstance().Rules(ruleName) Is Nothing Then
            rule = DataSourceManager.getInstance().Rules(ruleName)
        Else
            rule = New DrameLixRule
        End If

        Dim ruleString As String = ""
        If SimpleMode Then
            ruleString = GetSimpleRuleString()
        Else
            ruleString = AdvancedTB.Text
        End If

        ' Every address, the last included, is followed by a comma, which matches what
        ' LoadMailList splits.
        Dim mail As New StringBuilder()
        For Each addr As String In MailList.Items
            mail.Append(addr + ",")
        Next

        rule.Name = ruleName
        rule.Rule = ruleString
        rule.WhoToNotify = mail.ToString()
        rule.Message = MessageTB.Text
        rule.OneShot = OneShotCkB.Checked
        rule.Enabled = EnabledCkB.Checked
        rule.Description = DescriptionTB.Text
        rule.Type = TypeComboBox.SelectedItem
        rule.BasicOptionType = OptionComboBox.SelectedItem

        ' An existing rule is removed and added again instead of only being changed in place.
        If DataSourceManager.getInstance().Rules(ruleName) Is Nothing Then
            DataSourceManager.getInstance().AddRule(rule)
        Else
            DataSourceManager.getInstance().RemoveRule(rule.Name)
            DataSourceManager.getInstance().AddRule(rule)
        End If

        ' The list is refreshed before persisting, so the new name, text and enabled state show at
        ' once.
        LoadRules()

        DataSourceManager.getInstance().Save()

    End Sub

    ''' <summary>
    ''' The group's key is added as a single mail entry.
    ''' </summary>
    Private Sub AddressGroupList_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddressGroupList.DoubleClick
        If AddressGroupList.SelectedItem IsNot Nothing Then
            MailList.Items.Add(AddressGroupList.SelectedItem)
            MailList.SelectedItem = AddressGroupList.SelectedItem
        End If
    End Sub

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        ' The bounds must be captured right after InitializeComponent, before anything such as
        ' LoadRule can resize the start box, because ClearSimpleModePanel restores them.
        simpleStartBounds = SimpleRuleStartTB.Bounds

        ' Goes through the setter to show the simple editor; nothing is selected yet, so no rule
        ' loads.
        SimpleMode = True

        ' These strings must equal the operator text FindOperator reports, because LoadRule
        ' selects the operator by value.
        OperatorCB.Items.Add("=")
        OperatorCB.Items.Add("<>")
        OperatorCB.Items.Add("<=")
        OperatorCB.Items.Add(">=")
        OperatorCB.Items.Add("<")
        OperatorCB.Items.Add(">")

        PopulateComboBoxes()
    End Sub

    ''' <summary>
    ''' Handles both Done and FormClosing: it saves, hides and cancels any close so the instance
    ''' survives for the next DisplayForm call; for the button, e is not FormClosingEventArgs, so
    ''' only saving and hiding run.
    ''' </summary>
    Private Sub btnDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DoneBtn.Click, Me.FormClosing
        DataSourceManager.getInstance().Save()
        Me.Hide()
        If (TypeOf e Is FormClosingEventArgs) Then
            DirectCast(e, FormClosingEventArgs).Cancel = True
        End If
    End Sub


    ''' <summary>
    ''' Removes only the newest row, which is the innermost call in the built expression.
    ''' </summary>
    Private Sub LessFieldsBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LessFieldsBtn.Click
        If simplepanellist.Count > 0 Then
            SimpleModePanel.SuspendLayout()

            Dim pnl As SimpleRuleMorePanel = simplepanellist.Last()

            SimpleModePanel.Controls.Remove(pnl)

            simplepanellist.Remove(pnl)

            SimpleModePanel.ResumeLayout()
        End If
    End Sub

    ''' <summary>
    ''' Resets the editors for a new rule; deselecting RulesLV fires its handler with nothing
    ''' selected, which changes nothing.
    ''' </summary>
    Private Sub ClearBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearBtn.Click
        RulesLV.SelectedItems.Clear()
        NameTB.Text = ""
        ClearSimpleModePanel()
        AdvancedTB.Text = ""
        MailList.Items.Clear()
        SingleAddressTB.Text = ""
        MessageTB.Text = ""
        DescriptionTB.Text = ""
    End Sub

    ''' <summary>
    ''' Points the value monitor at the DataSource kept in the selected row's Tag.
    ''' </summary>
    Private Sub lvDataSources_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvDataSources.SelectedIndexChanged
        If lvDataSources.SelectedItems.Count > 0 Then
            DataSourcePLCValueMonitor1.DataSource = lvDataSources.SelectedItems(0).Tag
        End If
    End Sub

    ''' <summary>
    ''' After removal the list is rebuilt and the editors emptied; ClearBtn_Click ignores its
    ''' arguments, so Nothing is passed.
    ''' </summary>
    Private Sub DeleteBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteBtn.Click
        If RulesLV.SelectedItems.Count > 0 Then
            DataSourceManager.getInstance().RemoveRule(RulesLV.SelectedItems(0).Tag)
            LoadRules()
            ClearBtn_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub Panel1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel1.Paint

    End Sub

    Private Sub SimpleModePanel_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles SimpleModePanel.Paint

    End Sub

    ''' <summary>
    ''' Handles AliasLV despite its name; the click point is relative to the list, so the list's
    ''' location is added before the form's PointToScreen converts it.
    ''' </summary>
    Private Sub DataSourcePLCValueMonitor_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles AliasLV.MouseClick
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ContextMenuStrip1.Show(PointToScreen(AliasLV.Location + e.Location))
        End If

    End Sub

    ''' <summary>
    ''' Copies the alias name in the first column of the selected row.
    ''' </summary>
    Private Sub CopyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyToolStripMenuItem.Click
        If AliasLV.SelectedItems.Count > 0 Then
            Clipboard.SetText(AliasLV.SelectedItems(0).SubItems(0).Text)
        End If
    End Sub
End Class
