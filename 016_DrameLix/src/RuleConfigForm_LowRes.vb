' Form for viewing and editing rules held by DataSourceManager, which also lists data sources,
' aliases and address groups and shows a live monitor for the selected data source. A rule's text
' is edited either raw in advanced mode or, in simple mode, as a first condition row plus added
' rows that each pair an operator with a condition. LoadRule parses a rule string into those rows
' and GetSimpleRuleString rebuilds the string from them, so the two must stay inverse to each
' other. The mode flag, the list of added rows and the designer bounds of the first row are shared
' form state. Saving replaces any same-named rule, then persists the manager.
Imports System.Text

Public Class RuleConfigForm_LowRes
    Implements DisplayFormInterface


    'Flag for what mode we are in
    Private bSimpleMode As Boolean = True
    'True = Simple Mode, False = Advanced Mode
    Public Property SimpleMode() As Boolean
        Get
            ' Reading the property has no side effects; only assignment reconfigures the form.
            Return bSimpleMode
        End Get
        Set(ByVal value As Boolean)
            ' The field is set before the Enable call so that LoadRule, reached from there, sees
            ' the new mode. Assigning the same value again still rebuilds the panels.
            bSimpleMode = value
            If bSimpleMode = True Then
                EnableSimpleMode()
            Else
                EnableAdvancedMode()
            End If
        End Set
    End Property

    'List of simple mode panels
    Dim simplepanellist As List(Of SimpleRuleMorePanel) = New List(Of SimpleRuleMorePanel)

    'Designer bounds of the first rule line box
    Dim simpleStartBounds As Rectangle


    ''' <summary>
    ''' The four list views are filled before the form is shown, so each display reflects the
    ''' manager's current contents.
    ''' </summary>
    Public Sub DisplayForm() Implements DisplayFormInterface.DisplayForm

        'Set my location to the main form if it exists
        If DrameLix_Info.getInstance().MainForm IsNot Nothing Then
            ' Offset by 10 pixels on each axis so the form opens just inside the main window.
            Me.Location = DrameLix_Info.getInstance().MainForm.Location + New Point(10, 10)
        End If

        LoadRules()
        LoadAddressGroups()
        LoadDataSources()
        LoadAliases()

        'Show Form
        If DrameLix_Info.getInstance().MainForm IsNot Nothing Then
            ' With an owner it opens modal and this call returns only after it closes; without one
            ' it opens modeless.
            Me.ShowDialog(DrameLix_Info.getInstance().MainForm)
        Else
            Me.Show()
        End If

    End Sub


#Region "DropDownCombos"

    Private Sub PopulateComboBoxes()

        'Populate list with types
        For Each type As Object In [Enum].GetValues(GetType(DrameLixRule.RuleType))
            TypeComboBox.Items.Add(type)
        Next
        ' Index 0 gives the combos a valid selection before any rule is loaded.
        TypeComboBox.SelectedIndex() = 0

        'Populate list with options
        For Each type As Object In [Enum].GetValues(GetType(DrameLixRule.BasicRuleOptions))
            OptionComboBox.Items.Add(type)
        Next
        OptionComboBox.SelectedIndex() = 0

    End Sub
#End Region


#Region "List View Loading"

    Private Sub LoadDataSources()

        lvDataSources.Items.Clear()

        For Each ds As DataSource In DataSourceManager.getInstance().DataSources
            Dim nListViewItem As New ListViewItem(ds.Name)
            nListViewItem.SubItems.Add(ds.Enabled)
            nListViewItem.SubItems.Add(ds.Connected)
            ' The Tag keeps the DataSource object, which lvDataSources_SelectedIndexChanged later
            ' hands to the monitor.
            nListViewItem.Tag = ds
            lvDataSources.Items.Add(nListViewItem)
        Next

        If lvDataSources.Items.Count > 0 Then
            ' Selecting the first row raises SelectedIndexChanged, so the monitor shows that
            ' source as soon as the list loads.
            lvDataSources.Items(0).Selected = True
        End If

    End Sub

    Private Sub LoadAliases()

        AliasLV.Items.Clear()

        Dim reg As New RegularExpression

        'Grab all the aliases
        For i As Integer = 0 To DataSourceManager.getInstance().AliasDictionary.Keys.Count

            ' Any exception while building an entry is swallowed and that entry is skipped, so the
            ' loop goes on to the next index.
            Try
                Dim tagPair As KeyValuePair(Of String, String) = New KeyValuePair(Of String, String)(DataSourceManager.getInstance().AliasDictionary.Keys.ElementAtOrDefault(i), DataSourceManager.getInstance().AliasDictionary.Item(DataSourceManager.getInstance().AliasDictionary.Keys.ElementAtOrDefault(i)))
                Dim nListViewItem As New ListViewItem(tagPair.Key)
                nListViewItem.SubItems.Add(tagPair.Value.ToString())
                nListViewItem.Tag = tagPair.Value

                AliasLV.Items.Add(nListViewItem)
            Catch ex As Exception

            End Try

        Next

    End Sub

    Private Sub LoadRules()

        RulesLV.Items.Clear()

        For Each rule As DrameLixRule In DataSourceManager.getInstance().Rules
            Dim nListViewItem As New ListViewItem(rule.Name)
            nListViewItem.SubItems.Add(rule.Rule)
            nListViewItem.SubItems.Add(rule.Enabled)
            ' The Tag holds the rule object itself, which the selection, delete and mode-switch
            ' code read back.
            nListViewItem.Tag = rule
            RulesLV.Items.Add(nListViewItem)
        Next

    End Sub


    Private Sub LoadAddressGroups()

        AddressGroupList.Items.Clear()

        For Each group As String In BeltadorMailManager.getInstance().AddressGroups.Keys
            AddressGroupList.Items.Add(group)
        Next

    End Sub
#End Region


#Region "Rule Loading"


    Private Sub EnableSimpleMode()

        SuspendLayout()

        AdvancedModePanel.Visible = False
        SimpleModePanel.Visible = True
        MoreFieldsBtn.Enabled = True 'True for simple mode, False for advanced mode
        LessFieldsBtn.Enabled = True
        MoreFieldsBtn.Visible = True
        LessFieldsBtn.Visible = True
        ModeToggleBtn.Text = "Advanced"

        ' LoadRule fills only the controls of the current mode, so the selected rule is reloaded
        ' once the simple panel becomes visible.
        If RulesLV.SelectedItems.Count > 0 Then
            LoadRule(CType(RulesLV.SelectedItems(0).Tag, DrameLixRule))
        End If

        ' Tab order for the two field buttons is set again each time simple mode is shown.
        MoreFieldsBtn.TabIndex = 18
        LessFieldsBtn.TabIndex = 19

        ResumeLayout()
    End Sub

    Private Sub EnableAdvancedMode()

        SuspendLayout()

        AdvancedModePanel.Visible = True
        SimpleModePanel.Visible = False
        MoreFieldsBtn.Enabled = False 'True for simple mode, False for advanced mode
        LessFieldsBtn.Enabled = False
        MoreFieldsBtn.Visible = False
        LessFieldsBtn.Visible = False
        ModeToggleBtn.Text = "Simple"

        ' Same reload as in simple mode, this time filling AdvancedTB.
        If RulesLV.SelectedItems.Count > 0 Then
            LoadRule(CType(RulesLV.SelectedItems(0).Tag, DrameLixRule))
        End If

        ResumeLayout()

    End Sub

    ''' <summary>
    ''' Builds a prefix string in which the first added row's operator wraps everything. With a
    ''' first row of A=1 and added rows (AND, B&gt;2) and (OR, C&lt;3), the queue holds AND, OR and
    ''' the stack holds C&lt;3 on top, then B&gt;2, then A=1. The result is
    ''' AND(OR(C&lt;3,B&gt;2),A=1), which LoadRule parses back into the same rows.
    ''' </summary>
    Private Function GetSimpleRuleString()

        Dim sb As New StringBuilder
        Dim operatorQueue As Queue(Of String) = New Queue(Of String)
        Dim valueStack As Stack(Of String) = New Stack(Of String)

        ' The first row goes in as one value made of the left text, the chosen operator and the
        ' right text.
        valueStack.Push(SimpleRuleStartTB.Text & OperatorCB.SelectedItem & EvalTB.Text)

        ' Added rows are read in the order they sit in the panel's Controls collection, which is
        ' the order AddSimpleRuleField added them.
        For Each ctrl As Control In SimpleModePanel.Controls

            If TypeOf ctrl Is SimpleRuleMorePanel Then
                Dim tuple As Tuple(Of String, String) = DirectCast(ctrl, SimpleRuleMorePanel).GetConditional()
                ' Item1 is queued as the operator and Item2 is stacked as the value.
                operatorQueue.Enqueue(tuple.Item1)
                valueStack.Push(tuple.Item2)
            End If

        Next

        While operatorQueue.Count > 0
            ' Every operator is written first, each opening its own parenthesis, so the count of
            ' operators decides how many closing parentheses follow.
            sb.Append(operatorQueue.Dequeue() + "(")
        End While

        'The last one doesn't have a comma, so don't remove that by accident
        If valueStack.Count > 1 Then
            ' The top value, the last added row, comes first inside the innermost parenthesis.
            sb.Append(valueStack.Pop.Trim & ",")
        Else
            sb.Append(valueStack.Pop.Trim)
        End If

        While valueStack.Count > 0
            ' Each remaining value closes one parenthesis; a comma separates it from the next
            ' value, and none follows the base value.
            sb.Append(valueStack.Pop.Trim + ")")
            If valueStack.Count > 0 Then
                sb.Append(",")
            End If
        End While

        'Generate rule from simple rule panel controls:
        Return sb.ToString()

    End Function

    ''' <summary>
    ''' A new row is placed 2 pixels below the last row, or below the first row when none has been
    ''' added, and its width matches the panel.
    ''' </summary>
    Private Function AddSimpleRuleField() As SimpleRuleMorePanel

        Dim srmp As New SimpleRuleMorePanel


        SimpleModePanel.SuspendLayout()

        srmp.Width = SimpleModePanel.Width

        If simplepanellist.Count = 0 Then
            srmp.Location = New Point(0, SimpleRuleStartTB.Bottom + 2)
        Else
            srmp.Location = New Point(0, simplepanellist.Last.Bottom + 2)
        End If

        SimpleModePanel.Controls.Add(srmp)

        simplepanellist.Add(srmp)

        srmp.Fit()

        ' Removing and re-adding the two buttons moves them to the end of the Controls collection,
        ' after the new row, and places them 2 pixels below it.
        SimpleModePanel.Controls.Remove(LessFieldsBtn)
        SimpleModePanel.Controls.Remove(MoreFieldsBtn)

        LessFieldsBtn.Location = New Point(LessFieldsBtn.Location.X, srmp.Bottom + 2)
        MoreFieldsBtn.Location = New Point(MoreFieldsBtn.Location.X, srmp.Bottom + 2)

        SimpleModePanel.Controls.Add(LessFieldsBtn)
        SimpleModePanel.Controls.Add(MoreFieldsBtn)

        SimpleModePanel.ResumeLayout(True)

        Return srmp

    End Function

    ''' <summary>
    ''' Resets the first row and removes every added row, so a rule loaded next starts from an empty
    ''' layout.
    ''' </summary>
    Private Sub ClearSimpleModePanel()

        SimpleModePanel.SuspendLayout()

        SimpleRuleStartTB.Text = ""
        OperatorCB.SelectedIndex = -1
        EvalTB.Text = ""

        For Each srmp As SimpleRuleMorePanel In simplepanellist
            SimpleModePanel.Controls.Remove(srmp)
        Next
        ' The list must be cleared together with the controls, because AddSimpleRuleField and
        ' LessFieldsBtn_Click position items using its last entry.
        simplepanellist.Clear()

        SimpleModePanel.ResumeLayout()
    End Sub

    Private Sub LoadRule(ByVal r As DrameLixRule)
        'Load the shared elements into the form
        'Set all of our controls to the properites of this rule

        ClearSimpleModePanel()

        NameTB.Text = r.Name
        DescriptionTB.Text = r.Description
        TypeComboBox.SelectedItem = r.Type
        OptionComboBox.SelectedItem = r.BasicOptionType

        ' The parser walks the rule one character at a time. An AND, OR or XOR text directly
        ' before "(" is queued as an operator, and commas at that level split values. Any other
        ' "(" starts an attribute block whose parentheses and commas stay inside the value. For
        ' AND(OR(C<3,B>2),A=1) the queue gets AND, OR and the stack gets C<3, B>2, then A=1 on
        ' top.
        If SimpleMode Then
            'Load r.Rule into all of our modal controls

            Dim operatorqueue As Queue(Of String) = New Queue(Of String)
            Dim valuestack As Stack(Of String) = New Stack(Of String)
            'False means it was just a comma that was added in stack, don't take it out when found
            Dim consumestack As Stack(Of Boolean) = New Stack(Of Boolean)

            Dim rule As String = r.Rule
            Dim builder As String = ""

            For index As Integer = 0 To rule.Length - 1

                ' Every "(" pushes one flag and every ")" pops one, so each closing parenthesis
                ' acts according to the kind of block it ends.
                If rule(index) = "(" Then
                    'Check if what we have is an operator. If so the previous value was valid. Take out the operator from it.
                    If builder.Trim.ToUpper = "AND" OrElse builder.Trim.ToUpper = "OR" OrElse _
                        builder.Trim.ToUpper = "XOR" Then
                        operatorqueue.Enqueue(builder.Trim.ToUpper)
                        builder = ""
                        'When just an attribute list, no operator
                        consumestack.Push(False)
                    Else
                        builder = builder & rule(index)
                        consumestack.Push(True)
                    End If
                ElseIf rule(index) = ")" Then
                    'Finished reading a tuple of attribute value
                    If consumestack.Pop() Then
                        builder = builder & rule(index)
                    End If
                ElseIf rule(index) = "," Then
                    'If inside a consumable block, take the comma out via if statement
                    If consumestack.Peek Then
                        builder = builder & rule(index)
                    Else
                        valuestack.Push(builder)
                        builder = ""
                    End If
                Else
                    builder = builder & rule(index)
                End If

            Next

            ' The text after the last separator is the base condition, which ends up on top of the
            ' stack.
            valuestack.Push(builder)

            Dim base_param As String = valuestack.Pop
            Dim base_operator As String = "" 'Need some operator
            Dim base_operator_index As Integer

            'If there is a base operator, extract it
            base_operator_index = SimpleRuleMorePanel.FindOperator(base_param, base_operator)

            'There was no operation there
            If base_operator_index = -1 Then
                SuspendLayout()

                ' Without an operator the whole base text fills the first box, widened across the
                ' panel with 2 pixels of margin on each side.
                SimpleRuleStartTB.Text = base_param
                OperatorCB.Enabled = False
                EvalTB.Enabled = False
                OperatorCB.Visible = False
                EvalTB.Visible = False
                SimpleRuleStartTB.Width = SimpleModePanel.Width - 4
                SimpleRuleStartTB.Location = New Point(2, SimpleRuleStartTB.Location.Y)

                ResumeLayout()
            Else

                OperatorCB.Enabled = True
                EvalTB.Enabled = True
                OperatorCB.Visible = True
                EvalTB.Visible = True
                ' Restores the designer bounds saved in the constructor, undoing any widening from
                ' a rule that had no operator.
                SimpleRuleStartTB.Bounds = simpleStartBounds
                SimpleRuleStartTB.Text = base_param.Substring(0, base_operator_index)
                OperatorCB.SelectedItem = base_operator
                ' For A=1 the operator index is 1 and its length is 1, so the left text is "A" and
                ' the right text starts at index 2 with length 3 - 2 = 1, giving "1".
                EvalTB.Text = base_param.Substring(base_operator_index + base_operator.Length, base_param.Length - (base_operator_index + base_operator.Length))
            End If

            ' Each remaining value is matched with the next queued operator, giving AND with B>2
            ' and then OR with C<3 in the example. This needs at least as many operators as
            ' remaining values, or Dequeue fails.
            While valuestack.Count > 0
                Dim srmp As SimpleRuleMorePanel = AddSimpleRuleField()
                srmp.LoadConditionalParts(operatorqueue.Dequeue, valuestack.Pop)
            End While

        Else
            'Load the rule
            AdvancedTB.Text = r.Rule
        End If

    End Sub

    Private Sub LoadMailList(ByVal rule As DrameLixRule)
        MailList.Items.Clear()
        ' Stored lists end with a trailing comma, for example "a,b,", and RemoveEmptyEntries drops
        ' the empty piece after it, giving two items.
        Dim list As String() = rule.WhoToNotify.Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
        For Each eMail As String In list
            MailList.Items.Add(eMail)
        Next
    End Sub

#End Region

#Region "Button Click Handlers"
    'Toggle between simple and advanced mode
    Private Sub ModeToggleBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ModeToggleBtn.Click
        SimpleMode = Not SimpleMode
    End Sub

    Private Sub RulesLV_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RulesLV.SelectedIndexChanged
        'grab selected rule
        If RulesLV.SelectedItems.Count > 0 Then
            Dim rule As DrameLixRule = CType(RulesLV.SelectedItems(0).Tag, DrameLixRule)
            LoadRule(rule)
            LoadMailList(rule)
            OneShotCkB.Checked = rule.OneShot
            EnabledCkB.Checked = rule.Enabled
            MessageTB.Text = rule.Message
            TabControl1.SelectTab(0)
        End If
    End Sub

    Private Sub RemoveMailBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveMailBtn.Click
        MailList.Items.Remove(MailList.SelectedItem)
    End Sub

    Private Sub SingleAddressTB_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SingleAddressTB.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' Marking the key handled stops further processing of Enter once the address has been
            ' added.
            e.Handled = True
            AddToMailList(sender, e)
        End If
    End Sub

    Private Sub AddToMailList(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddAddressBtn.Click
        'If there is text to be added then add it, otherwise ignore it
        If SingleAddressTB.Text <> "" Then
            MailList.Items.Add(SingleAddressTB.Text)
            MailList.SelectedItem = SingleAddressTB.Text
            SingleAddressTB.Text = ""
        End If
    End Sub

    Private Sub MoreFieldsBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoreFieldsBtn.Click
        AddSimpleRuleField()
    End Sub

    'Save the rule
    Private Sub SaveBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveBtn.Click

        Dim rule As DrameLixRule

        Dim name As String = NameTB.Text
        ' Rules is looked up by the name in NameTB, so typing an existing name overwrites that
        ' rule instead of creating a new one.
        If DataSourceManager.getInstance().Rules(name) IsNot Nothing Then
            rule = DataSourceManager.getInstance().Rules(name)
        Else
            rule = New DrameLixRule()
        End If

        Dim ruleString As String = ""

        If SimpleMode Then
            ruleString = GetSimpleRuleString()
        Else
            ruleString = AdvancedTB.Text
        End If

        Dim bldr As StringBuilder = New StringBuilder

        For Each address As String In MailList.Items
            ' Every address gets a trailing comma, which LoadMailList removes again when it
            ' splits.
            bldr.Append(address & ",")
        Next

        rule.Name = name
        rule.Rule = ruleString
        rule.WhoToNotify = bldr.ToString()
        rule.Message = MessageTB.Text
        rule.OneShot = OneShotCkB.Checked
        rule.Enabled = EnabledCkB.Checked
        rule.Description = DescriptionTB.Text
        rule.Type = TypeComboBox.SelectedItem
        rule.BasicOptionType = OptionComboBox.SelectedItem

        Select Case rule.BasicOptionType

            Case DrameLixRule.BasicRuleOptions.Number_Out_Of_Number

        End Select

        If DataSourceManager.getInstance().Rules(name) Is Nothing Then
            DataSourceManager.getInstance().AddRule(rule)
        Else
            ' An existing rule is removed by name and added again, so the manager keeps one rule
            ' per name.
            DataSourceManager.getInstance().RemoveRule(rule.Name)
            DataSourceManager.getInstance().AddRule(rule)
        End If

        ' The list view is rebuilt from the manager so its rows and tags point at the saved rule.
        LoadRules()
        DataSourceManager.getInstance().Save()

    End Sub

    Private Sub AddressGroupList_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddressGroupList.DoubleClick
        If AddressGroupList.SelectedItem IsNot Nothing Then
            ' The group name itself goes into the mail list, so that list can mix group names and
            ' single addresses.
            MailList.Items.Add(AddressGroupList.SelectedItem)
            MailList.SelectedItem = AddressGroupList.SelectedItem
        End If
    End Sub

    Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' The first row's bounds are read before any rule loads and changes them; LoadRule
        ' restores them when a rule has an operator.
        simpleStartBounds = SimpleRuleStartTB.Bounds

        ' Add any initialization after the InitializeComponent() call.

        SimpleMode = True

        ' These six comparison operators are the choices offered for the first row.
        OperatorCB.Items.Add("=")
        OperatorCB.Items.Add("<>")
        OperatorCB.Items.Add("<=")
        OperatorCB.Items.Add(">=")
        OperatorCB.Items.Add("<")
        OperatorCB.Items.Add(">")
        PopulateComboBoxes()
    End Sub

    'Saves the rules when done or when the form closes
    Private Sub btnDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DoneBtn.Click, Me.FormClosing

        ' This handler runs for both the Done button and the form's FormClosing event, so rules
        ' are saved when the form closes.
        DataSourceManager.getInstance().Save()

    End Sub
#End Region

    Private Sub LessFieldsBtn_Click(sender As System.Object, e As System.EventArgs) Handles LessFieldsBtn.Click

        ' With no added rows there is nothing to remove and the click does nothing.
        If simplepanellist.Count > 0 Then

            SimpleModePanel.SuspendLayout()

            Dim last As SimpleRuleMorePanel = simplepanellist.Last

            SimpleModePanel.Controls.Remove(last)
            simplepanellist.Remove(last)

            If simplepanellist.Count = 0 Then
                SimpleModePanel.Controls.Remove(LessFieldsBtn)
                SimpleModePanel.Controls.Remove(MoreFieldsBtn)

                ' Once the last added row is gone, the buttons move back to 2 pixels under the
                ' first row's right-hand box.
                LessFieldsBtn.Location = New Point(LessFieldsBtn.Location.X, EvalTB.Bottom + 2)
                MoreFieldsBtn.Location = New Point(MoreFieldsBtn.Location.X, EvalTB.Bottom + 2)

                SimpleModePanel.Controls.Add(LessFieldsBtn)
                SimpleModePanel.Controls.Add(MoreFieldsBtn)
            Else
                SimpleModePanel.Controls.Remove(LessFieldsBtn)
                SimpleModePanel.Controls.Remove(MoreFieldsBtn)

                ' Otherwise they move to 2 pixels under the row that is now last.
                LessFieldsBtn.Location = New Point(LessFieldsBtn.Location.X, simplepanellist.Last.Bottom + 2)
                MoreFieldsBtn.Location = New Point(MoreFieldsBtn.Location.X, simplepanellist.Last.Bottom + 2)

                SimpleModePanel.Controls.Add(LessFieldsBtn)
                SimpleModePanel.Controls.Add(MoreFieldsBtn)
            End If

            SimpleModePanel.ResumeLayout(True)

        End If

    End Sub

    Private Sub ClearBtn_Click(sender As System.Object, e As System.EventArgs) Handles ClearBtn.Click

        ' Deselecting rows in RulesLV means a later save creates a new rule unless the typed name
        ' matches an existing one.
        TabControl1.SelectTab(0)
        RulesLV.SelectedItems.Clear()

        NameTB.Text = ""
        ClearSimpleModePanel()
        AdvancedTB.Text = ""
        MailList.Items.Clear()
        SingleAddressTB.Text = ""
        MessageTB.Text = ""

        DescriptionTB.Text = ""
        EnabledCkB.Checked = False
        ' A cleared form defaults to a disabled, one-shot rule with the first type and option
        ' selected.
        OneShotCkB.Checked = True
        OptionComboBox.SelectedIndex = 0
        TypeComboBox.SelectedIndex = 0


    End Sub

    Private Sub lvDataSources_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles lvDataSources.SelectedIndexChanged

        If lvDataSources.SelectedItems.Count > 0 Then
            ' The monitor receives the DataSource stored in the row's Tag.
            DataSourcePLCValueMonitor1.DataSource = lvDataSources.SelectedItems(0).Tag
        End If

    End Sub

    Private Sub DeleteBtn_Click(sender As System.Object, e As System.EventArgs) Handles DeleteBtn.Click

        If RulesLV.SelectedItems.Count > 0 Then
            ' The row's Tag, the rule object, is passed to the manager; the list is then reloaded
            ' and the form reset through the Clear handler.
            DataSourceManager.getInstance().RemoveRule(RulesLV.SelectedItems(0).Tag)
            LoadRules()
            ClearBtn_Click(Nothing, Nothing)
        End If


    End Sub

    Private Sub Panel1_Paint(sender As System.Object, e As System.Windows.Forms.PaintEventArgs) Handles Panel1.Paint

    End Sub

    Private Sub SimpleModePanel_Paint(sender As System.Object, e As System.Windows.Forms.PaintEventArgs)

    End Sub

    Private Sub DataSourcePLCValueMonitor_MouseClick(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles DataSourcePLCValueMonitor1.MouseClick

        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' The context menu opens at the click point, converted from monitor coordinates to
            ' screen coordinates.
            ContextMenuStrip1.Show(DataSourcePLCValueMonitor1.PointToScreen(e.Location))
        End If

    End Sub

    Private Sub CopyToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles CopyToolStripMenuItem.Click

        'Get the tag of the selected item.
        If AliasLV.SelectedItems.Count > 0 Then
            ' The copied text is the first column of the selected alias row, which is the alias
            ' key.
            Clipboard.SetText(AliasLV.SelectedItems(0).SubItems(0).Text)
        End If

    End Sub

    Private Sub Me_Closing(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.Closed

        ' The monitor and the form are disposed after closing; any exception thrown during
        ' disposal is swallowed.
        Try

            DataSourcePLCValueMonitor1.Dispose()
            DataSourcePLCValueMonitor1 = Nothing
            Me.Dispose()

        Catch ex As Exception

        End Try

    End Sub


End Class
