' A modal editor for one rule held in a DataRow. ShowForm snapshots the row, loads it into the
' controls and starts a one-second timer. The timer polls a remote host and port for data sources
' and their values and shows them in two list views. The rule text appears either raw in an
' advanced text box or, in simple mode, as a first condition plus stacked SimpleRuleMorePanel
' rows, each with a combining function; LoadRule parses the text into those rows and
' GetSimpleRuleString builds it back. On closing, UpdateWorkingRow copies the controls into the
' row, which is compared with the snapshot, and Save or UnSave follows.
Imports System.Text
Imports System.Timers

Public Class Rule_UpdateForm_Remote
    ''' <summary>
    ''' Defaults only; ShowForm overwrites both. The port stays a string and is converted with CInt
    ''' on every poll.
    ''' </summary>
    Dim sHost As String = "localhost"
    Dim sPort As String = "19336"

    Dim WorkingRow As DataRow = Nothing
    ''' <summary>
    ''' Copy of the row's values, taken in ShowForm and again by each Save. CheckDifference compares
    ''' against it and UnSave writes it back.
    ''' </summary>
    Dim WorkingRow_Old() As Object = Nothing
    Dim pollTimer As System.Timers.Timer

    ''' <summary>
    ''' Maps ParseID to its lvValues item for the selected source, so later polls update items in
    ''' place instead of adding duplicates.
    ''' </summary>
    Dim valueItems As New Dictionary(Of String, ListViewItem)

    ''' <summary>
    ''' Source shown in lvValues on the last poll; a different selection clears the value list.
    ''' </summary>
    Dim previousSelectedSource As String = ""

    ''' <summary>
    ''' Setting SimpleMode runs its setter while WorkingRow is still Nothing, so only the panels and
    ''' buttons are switched and LoadRule does nothing.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        SimpleMode = True

        ' Comparison Operators
        OperatorCB.Items.Add("=")
        ' These symbols are the values OperatorCB.SelectedItem is set to from the sign found in
        ' LoadRule, and what GetSimpleRuleString joins back into the text.
        OperatorCB.Items.Add("<>")
        OperatorCB.Items.Add("<=")
        OperatorCB.Items.Add(">=")
        OperatorCB.Items.Add("<")
        OperatorCB.Items.Add(">")

        PopulateComboBoxes()

    End Sub

    ''' <summary>
    ''' The items are the enum values themselves, so LoadRule can select one by casting the stored
    ''' integer and UpdateWorkingRow gets the integer back with CInt.
    ''' </summary>
    Private Sub PopulateComboBoxes()
        ' Rule Types
        For Each o As Object In [Enum].GetValues(GetType(DrameLixRule.RuleType))
            TypeComboBox.Items.Add(o)
        Next
        TypeComboBox.SelectedIndex = 0
        ' Rule BasicActionOptions
        For Each o As Object In [Enum].GetValues(GetType(DrameLixRule.BasicRuleOptions))
            OptionComboBox.Items.Add(o)
        Next
        OptionComboBox.SelectedIndex = 0
    End Sub

    Public Function ShowForm(ByVal host As String, ByVal port As String, ByVal dr As DataRow, Optional ByVal addressGroups As List(Of String) = Nothing) As DialogResult
        sHost = host
        sPort = port

        ' The snapshot is taken before any control is loaded, so it holds the row exactly as
        ' passed in.
        WorkingRow = dr
        ' VB's ReDim takes the upper bound, hence Length - 1.
        ReDim WorkingRow_Old(dr.ItemArray.Length - 1)
        dr.ItemArray.CopyTo(WorkingRow_Old, 0)

        LoadDataRow()

        AddressGroupList.Items.Clear()
        ' Nothing or an empty list leaves the group list empty.
        If (Not addressGroups Is Nothing) AndAlso addressGroups.Count > 0 Then
            For Each s As String In addressGroups
                AddressGroupList.Items.Add(s)
            Next
        End If

        ' DataSource Polling
        If pollTimer Is Nothing Then
            ' 1000 ms interval; the handler stops the timer on entry and restarts it in Finally,
            ' so polls never overlap.
            pollTimer = New System.Timers.Timer(1000)
            AddHandler pollTimer.Elapsed, AddressOf PollNotificationInfo
            pollTimer.Start()
        End If

        Return Me.ShowDialog
    End Function

    Private Sub LoadDataRow()

        LoadRule()
        LoadMailList()

        OneShotCkB.Checked = WorkingRow.Item("OneShot")
        EnabledCkB.Checked = WorkingRow.Item("Enabled")
        MessageTB.Text = WorkingRow.Item("Message")

    End Sub


    Private Sub LoadMailList()
        MailList.Items.Clear()
        ' Addresses are stored comma-separated and empty entries are dropped, so "a,b," as written
        ' by UpdateWorkingRow loads as two items.
        For Each sPart As String In WorkingRow.Item("Addresses").Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
            MailList.Items.Add(sPart)
        Next
    End Sub

    Private Sub LoadRule()
        If Not WorkingRow Is Nothing Then
            ' Clearing first keeps repeated calls, such as mode toggles, from stacking extra
            ' condition panels.
            ClearSimpleModePanel()

            NameTB.Text = WorkingRow.Item("Name")
            DescriptionTB.Text = WorkingRow.Item("Description")
            TypeComboBox.SelectedItem = CType(WorkingRow.Item("Type"), DrameLixRule.RuleType)
            OptionComboBox.SelectedItem = CType(WorkingRow.Item("BasicOptionType"), DrameLixRule.BasicRuleOptions)

            If SimpleMode Then
                ' Scans the rule one character at a time. AND, OR or XOR (trimmed, any case)
                ' before "(" queues that function and pushes False; any other "(" stays in the
                ' text and pushes True. At a comma, a False top ends a condition. For
                ' "AND(a=1,b=2)" the stack gets "a=1" and then "b=2", and the queue holds AND.
                Dim functionQueue As New Queue(Of String)

                Dim line_top As String = WorkingRow.Item("Rule")

                Dim searchText As String


                Dim pos As Integer
                Dim sign As String

                Dim stack As New Stack(Of String)
                Dim searchBuffer As String = ""
                Dim expStack As New Stack(Of Boolean)

                For n = 0 To line_top.Length - 1
                    If line_top(n) = "(" Then  'if current char is (, treat it as beginning of a function
                        If searchBuffer.Trim().ToUpper() = "AND" OrElse searchBuffer.Trim().ToUpper() = "OR" OrElse searchBuffer.Trim().ToUpper() = "XOR" Then
                            'this ( is the beginning of a combining function
                            functionQueue.Enqueue(searchBuffer.Trim().ToUpper())
                            searchBuffer = "" 'clear the search buffer when we encounter first "("
                            expStack.Push(False)

                        Else
                            searchBuffer &= line_top(n)
                            expStack.Push(True) 'mark this as in a subexpression
                        End If
                    ElseIf line_top(n) = ")" Then 'if current char is ), treat it as closing the current level
                        ' Only a bracket that opened a subexpression is kept in the text; a
                        ' combining function's bracket is dropped.
                        If expStack.Pop Then searchBuffer &= line_top(n)

                    ElseIf line_top(n) = "," Then
                        If expStack.Peek Then
                            searchBuffer &= line_top(n)
                        Else
                            stack.Push(searchBuffer) : searchBuffer = ""
                        End If
                    Else
                        searchBuffer &= line_top(n) 'just attach the next (char)acter to what's in the search buffer
                    End If
                Next

                ' Text after the last comma is the final condition; an empty rule pushes "", so
                ' the stack always holds at least one entry.
                stack.Push(searchBuffer)


                ''below the first condition is split into its left side, operator and right side
                searchText = stack.Pop()
                sign = ""

                ' pos is -1 when no operator is found, as the branch below assumes; otherwise the
                ' length of sign is used to cut out the right side.
                pos = SimpleRuleMorePanel.FindOperator(searchText, sign)

                ' An empty rule leaves the start controls as ClearSimpleModePanel set them.
                If Not String.IsNullOrEmpty(line_top) Then

                    If pos = -1 Then
                        'path A -> no comparison operator, the whole condition goes into the start tb
                        SuspendLayout()
                        ' With no operator, the start box is widened over the hidden operator and
                        ' value fields.
                        SimpleRuleStartTB.Text = searchText
                        OperatorCB.Enabled = False
                        EvalTB.Enabled = False
                        OperatorCB.Visible = False
                        EvalTB.Visible = False
                        SimpleRuleStartTB.Width = SimpleModePanel.Width - 4
                        SimpleRuleStartTB.Location = New Point(2, SimpleRuleStartTB.Location.Y)
                        ResumeLayout()
                    Else
                        'path B -> split into left side, operator and right side
                        SimpleRuleStartTB.Text = searchText.Substring(0, pos)
                        OperatorCB.SelectedItem = sign
                        ' For "Temp>=30" with pos 4 and sign ">=", the right side starts at 6 with
                        ' length 8 - 6 = 2, giving "30".
                        EvalTB.Text = searchText.Substring(pos + sign.Length, searchText.Length - (pos + sign.Length))
                    End If

                End If


                ' Each remaining condition is paired with the next queued function name in order.
                ' In the AND example, "b=2" went into the start row and the new panel gets AND
                ' with "a=1".
                Do While stack.Count > 0
                    'there are extra conditions in the stack, add a field for each
                    Dim curr As SimpleRuleMorePanel = AddSimpleRuleField()
                    curr.LoadConditionalParts(functionQueue.Dequeue(), stack.Pop)
                Loop
            Else
                AdvancedTB.Text = WorkingRow.Item("Rule")
            End If

        End If
    End Sub

    ''' <summary>
    ''' Runs on a timer thread, so every list view access goes through Invoke. If either list view
    ''' has no handle yet, it returns early; Finally still restarts the timer.
    ''' </summary>
    Private Sub PollNotificationInfo()

        ' Polling the Data Sources
        pollTimer.Stop()
        Try
            If Not lvDataSources.IsHandleCreated OrElse Not lvValues.IsHandleCreated Then Return

            Dim pollResponse As New DataSet
            ' The schema fixes the response layout as one table, so Tables(0).Rows(0) below holds
            ' the single response record.
            pollResponse.ReadXmlSchema(New IO.StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""BeltaDor_Response"">    <xs:complexType>      <xs:sequence>        <xs:element name=""Response"">          <xs:complexType>            <xs:sequence>              <xs:element name=""OriginalRequest"" type=""xs:string"" />              <xs:element name=""RequestGUID"" type=""xs:string"" />              <xs:element name=""ResponseStatus"" type=""xs:int"" />              <xs:element name=""ObjectClass"" type=""xs:string"" nillable=""true"" />              <xs:element name=""ObjectVersion"" type=""xs:decimal"" nillable=""true"" />              <xs:element name=""ObjectData"" type=""xs:string"" />              <xs:element name=""ObjectCompressed"" type=""xs:boolean"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))
            ' A non-numeric port makes CInt throw, and the Catch below swallows it like any other
            ' failed poll.
            AlveZa.Extensions.ReadBeltadorEngineXML(pollResponse, sHost, CInt(sPort), "NotificationPollAllDataSources?", 0)

            ' Only status 1 is processed. ObjectData carries XML for a second DataSet whose
            ' DataSource and Values tables are read below.
            If pollResponse.Tables(0).Rows(0).Item("ResponseStatus") = 1 Then
                Dim dsData As New DataSet
                dsData.ReadXml(New IO.StringReader(pollResponse.Tables(0).Rows(0).Item("ObjectData")))

                For Each dr As DataRow In dsData.Tables("DataSource").Rows
                    Dim lvi As ListViewItem = Nothing
                    ' Exact, case-insensitive match on the item text only: no subitem search, no
                    ' prefix match.
                    lvDataSources.Invoke(Sub() lvi = lvDataSources.FindItemWithText(dr.Item("SourceName"), False, 0, False))
                    If lvi IsNot Nothing Then
                        ' Update
                        If Not (lvi.SubItems.Item(2).Text.Equals(dr.Item("Connected")) AndAlso lvi.SubItems.Item(1).Text.Equals(dr.Item("Active"))) Then
                            lvDataSources.Invoke(Sub()
                                                     lvi.SubItems.Item(2).Text = dr.Item("Connected")
                                                     lvi.SubItems.Item(1).Text = dr.Item("Active")
                                                 End Sub)
                        End If

                    Else
                        ' Add
                        lvi = New ListViewItem(New String() {dr.Item("SourceName"), dr.Item("Active"), dr.Item("Connected")})
                        ' The Tag keeps the source name, which is read back as the selection key
                        ' below.
                        lvi.Tag = dr.Item("SourceName")
                        lvDataSources.Invoke(Sub() lvDataSources.Items.Add(lvi))
                    End If

                    ' Make sure we have a source selected (INVOKE)
                    lvDataSources.Invoke(Sub()
                                             ' Selects the first source automatically whenever
                                             ' nothing is selected, so values can appear without
                                             ' user action.
                                             If lvDataSources.SelectedItems.Count = 0 AndAlso lvDataSources.Items.Count > 0 Then
                                                 lvDataSources.Items(0).Selected = True
                                             End If
                                         End Sub)
                Next

                ' Selected Source
                Dim iSelected As Integer = 0
                lvDataSources.Invoke(Sub() iSelected = lvDataSources.SelectedItems.Count)
                ' Values are shown only when exactly one source is selected.
                If iSelected = 1 Then
                    Dim selSource As String = ""
                    lvDataSources.Invoke(Sub() selSource = lvDataSources.SelectedItems.Item(0).Tag)

                    ' Switching source empties both the cache and the list, so values from the old
                    ' source do not linger.
                    If Not selSource.Equals(previousSelectedSource) Then
                        valueItems.Clear()
                        lvValues.Invoke(Sub() lvValues.Items.Clear())
                    End If
                    previousSelectedSource = selSource

                    ' Values
                    Dim rows() As DataRow = dsData.Tables("Values").Select($"DataSource_ID='{dsData.Tables("DataSource").Select($"SourceName='{selSource.Replace("'", "''")}'")(0).Item("DataSource_ID")}'")
                    For n = 0 To rows.Length - 1
                        Dim lvi As ListViewItem = Nothing
                        If valueItems.ContainsKey(rows(n).Item("ParseID")) Then lvi = valueItems(rows(n).Item("ParseID"))
                        If lvi Is Nothing Then
                            ' Columns are source, ParseID and value; DBNull is shown as "[NULL]".
                            lvi = New ListViewItem(New String() {rows(n).Item("SourceName"), rows(n).Item("ParseID"), IIf(IsDBNull(rows(n).Item("Value")), "[NULL]", rows(n).Item("Value"))})
                            valueItems.Add(rows(n).Item("ParseID"), lvi)
                            ' The tag reads DATASOURCE::<source>::VALUENAME::<ParseID>; the Copy
                            ' menu item puts it on the clipboard.
                            lvi.Tag = "DATASOURCE::" & selSource & "::VALUENAME::" & rows(n).Item("ParseID")
                            lvValues.Invoke(Sub() lvValues.Items.Add(lvi))
                        Else
                            ' Only a changed value is written back to the list.
                            If Not lvi.SubItems.Item(2).Text.Equals(IIf(IsDBNull(rows(n).Item("Value")), "[NULL]", rows(n).Item("Value"))) Then
                                lvValues.Invoke(Sub() lvi.SubItems.Item(2).Text = IIf(IsDBNull(rows(n).Item("Value")), "[NULL]", rows(n).Item("Value")))
                            End If
                        End If

                    Next

                End If
            End If

        Catch ex As Exception
            ' Ignore the error
        Finally
            ' Restarting in Finally keeps polling alive after errors and early returns. The
            ' Nothing check covers the timer being disposed and cleared on closing.
            If Not pollTimer Is Nothing Then pollTimer.Start()
        End Try

    End Sub

    ''' <summary>
    ''' True means unchanged. Values are compared by position with Equals, and a current row longer
    ''' than the snapshot counts as changed.
    ''' </summary>
    Private Function CheckDifference() As Boolean
        Dim lWorking As List(Of Object) = WorkingRow.ItemArray.ToList
        Dim bResult As Boolean = True
        For n = 0 To lWorking.Count - 1
            If n >= WorkingRow_Old.Count Then
                bResult = False
                Exit For
            End If
            If Not lWorking.Item(n).Equals(WorkingRow_Old(n)) Then
                bResult = False
                Exit For
            End If
        Next
        Return bResult
    End Function

    Private bSimpleMode As Boolean = True
    Property SimpleMode() As Boolean
        Get
            Return bSimpleMode
        End Get
        Set(ByVal value As Boolean)
            bSimpleMode = value
            ' Before switching, the row's Rule is set from the mode being left. The new mode's
            ' LoadRule then reads it, so the row carries the text between modes. CheckDifference
            ' sees this write as a change.
            If bSimpleMode Then
                If Not WorkingRow Is Nothing Then
                    WorkingRow.SetField(Of String)("Rule", AdvancedTB.Text)
                End If
                EnableSimpleMode()
            Else
                If Not WorkingRow Is Nothing Then
                    WorkingRow.SetField(Of String)("Rule", GetSimpleRuleString())
                End If
                EnableAdvancedMode()
            End If
        End Set
    End Property

    Private Sub ModeToggleBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ModeToggleBtn.Click
        SimpleMode = Not SimpleMode
    End Sub

    Private Sub EnableSimpleMode()

        SuspendLayout()
        AdvancedModePanel.Visible = False
        SimpleModePanel.Visible = True
        MoreFieldsBtn.Enabled = True
        LessFieldsBtn.Enabled = True
        MoreFieldsBtn.Visible = True
        LessFieldsBtn.Visible = True
        ' The button is labelled with the mode it switches to.
        ModeToggleBtn.Text = "Advanced"

        ' SimpleMode is already updated here, so LoadRule takes the parsing path.
        LoadRule()

        MoreFieldsBtn.TabIndex = 18
        LessFieldsBtn.TabIndex = 19
        ResumeLayout()
    End Sub
    Private Sub EnableAdvancedMode()

        SuspendLayout()
        AdvancedModePanel.Visible = True
        SimpleModePanel.Visible = False
        MoreFieldsBtn.Enabled = False
        LessFieldsBtn.Enabled = False
        MoreFieldsBtn.Visible = False
        LessFieldsBtn.Visible = False
        ModeToggleBtn.Text = "Simple"

        LoadRule()

        ResumeLayout()
    End Sub

    ''' <summary>
    ''' Extra condition panels in the order added; used to place the next panel and to remove the
    ''' last one.
    ''' </summary>
    Private simplepanellist As New List(Of SimpleRuleMorePanel)
    Private Function AddSimpleRuleField() As SimpleRuleMorePanel

        Dim newpanel As New SimpleRuleMorePanel
        SimpleModePanel.SuspendLayout()
        newpanel.Width = SimpleModePanel.Width
        ' The first extra panel goes 2 px below the start box, later ones 2 px below the previous
        ' panel.
        If simplepanellist.Count = 0 Then
            newpanel.Location = New Point(0, SimpleRuleStartTB.Bottom + 2)
        Else
            newpanel.Location = New Point(0, simplepanellist.Last.Bottom + 2)
        End If
        SimpleModePanel.Controls.Add(newpanel)
        simplepanellist.Add(newpanel)
        newpanel.Fit()
        SimpleModePanel.ResumeLayout()
        Return newpanel

    End Function

    Private Sub ClearSimpleModePanel()
        SimpleModePanel.SuspendLayout()

        SimpleRuleStartTB.Text = ""
        ' -1 clears the operator, so a start row with no operator yields its text unchanged in
        ' GetSimpleRuleString.
        OperatorCB.SelectedIndex = -1
        EvalTB.Text = ""
        For Each panel As SimpleRuleMorePanel In simplepanellist
            SimpleModePanel.Controls.Remove(panel)
        Next
        simplepanellist.Clear()

        SimpleModePanel.ResumeLayout()
    End Sub

    ''' <summary>
    ''' Rebuilds nested rule text. With "b=2" in the start row and one AND panel holding "a=1", it
    ''' writes "AND(", then "a=1," and then "b=2)", giving "AND(a=1,b=2)", which LoadRule parses
    ''' back into the same rows.
    ''' </summary>
    Private Function GetSimpleRuleString() As String

        Dim resultstr As New StringBuilder
        Dim functionqueue As New Queue(Of String)
        Dim stack As New Stack(Of String)

        stack.Push(SimpleRuleStartTB.Text & OperatorCB.SelectedItem & EvalTB.Text)

        ' Panels are read in SimpleModePanel.Controls order; other controls are skipped.
        For Each c As Control In SimpleModePanel.Controls
            If TypeOf c Is SimpleRuleMorePanel Then
                Dim pair As Tuple(Of String, String) = CType(c, SimpleRuleMorePanel).GetConditional()

                functionqueue.Enqueue(pair.Item1)
                stack.Push(pair.Item2)
            End If
        Next

        'write out the names of all combining functions first, each opening a bracket
        Do While functionqueue.Count > 0
            ' Function names are dequeued in panel order, each opening one bracket.
            resultstr.Append(functionqueue.Dequeue & "(")
        Loop

        'if stack.Count = 1, only the start condition is left. Add it without the ,
        'if stack.Count > 1, more conditions follow. Add it +","
        If stack.Count > 1 Then
            resultstr.Append(stack.Pop.Trim & ",")
        Else
            resultstr.Append(stack.Pop.Trim)
        End If


        'write the remaining conditions, each closing a bracket
        Do While stack.Count > 0

            resultstr.Append(stack.Pop.Trim & ")")

            If stack.Count > 0 Then resultstr.Append(",")

        Loop

        Return resultstr.ToString

    End Function

    Private Sub RemoveMailBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveMailBtn.Click
        If Not MailList.SelectedItems.Count = 0 Then MailList.Items.Remove(MailList.SelectedItem)
    End Sub

    Private Sub SingleAddressTB_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SingleAddressTB.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' Marks Enter as handled, then reuses the Add button's handler.
            e.Handled = True
            AddToMailList(sender, e)
        End If
    End Sub

    Private Sub AddToMailList(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddAddressBtn.Click
        ' Empty text is ignored; duplicates are not checked.
        If Not SingleAddressTB.Text = "" Then
            MailList.Items.Add(SingleAddressTB.Text)
            MailList.SelectedItem = SingleAddressTB.Text
            SingleAddressTB.Text = ""
        End If
    End Sub

    Private Sub MoreFieldsBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoreFieldsBtn.Click
        AddSimpleRuleField()
    End Sub

    Private Sub AddressGroupList_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddressGroupList.DoubleClick
        If Not AddressGroupList.SelectedItems.Count = 0 Then
            ' Double-clicking a group adds the group's name as one address entry.
            MailList.Items.Add(AddressGroupList.SelectedItem)
            MailList.SelectedItem = AddressGroupList.SelectedItem
        End If
    End Sub

    Private Sub LessFieldsBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LessFieldsBtn.Click
        ' Only the last-added panel is removed; with none, nothing happens.
        If simplepanellist.Count > 0 Then
            SimpleModePanel.SuspendLayout()
            Dim panel As SimpleRuleMorePanel = simplepanellist.Last
            SimpleModePanel.Controls.Remove(panel)
            simplepanellist.Remove(panel)
            SimpleModePanel.ResumeLayout()
        End If
    End Sub

    ''' <summary>
    ''' The Cancel button also ends here, so Cancel prompts too. Answering No restores the snapshot
    ''' through UnSave.
    ''' </summary>
    Private Sub Me_Closing(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closing
        ' The Save button only copies the values from the form components to the WorkingRow.
        '   We need to UpdateWorkingRow right before closing and checking for unsaved changes.
        UpdateWorkingRow()

        If Not CheckDifference() Then
            If MessageBox.Show(Me, "Changes have been made that have not been saved, would you like to save before exiting the editor?", "Save Before Exiting", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                Save()
            Else
                UnSave()
            End If
        End If

        If Not pollTimer Is Nothing Then
            pollTimer.Stop()
            pollTimer.Dispose()
            pollTimer = Nothing
        End If


    End Sub

    Private Sub UpdateWorkingRow()
        WorkingRow.SetField(Of String)("Name", NameTB.Text)
        WorkingRow.SetField(Of Boolean)("OneShot", OneShotCkB.Checked)
        WorkingRow.SetField(Of String)("Message", MessageTB.Text)
        WorkingRow.SetField(Of Boolean)("Enabled", EnabledCkB.Checked)
        WorkingRow.SetField(Of String)("Description", DescriptionTB.Text)

        ' CInt on the selected enum value stores its underlying integer.
        WorkingRow.SetField(Of Integer)("Type", CInt(TypeComboBox.SelectedItem))
        WorkingRow.SetField(Of Integer)("BasicOptionType", CInt(OptionComboBox.SelectedItem))

        Dim sRule As String = ""
        If SimpleMode Then
            sRule = GetSimpleRuleString()
        Else
            sRule = AdvancedTB.Text
        End If
        WorkingRow.SetField(Of String)("Rule", sRule)

        'Addresses
        Dim sb As New StringBuilder
        ' Each item gets a trailing comma, so "a" and "b" become "a,b,"; LoadMailList drops the
        ' empty last entry.
        For Each o As Object In MailList.Items
            sb.Append(CStr(o) & ",")
        Next
        WorkingRow.SetField(Of String)("Addresses", sb.ToString)


    End Sub


    Private Sub Save()
        UpdateWorkingRow()

        ' Refreshing the snapshot makes a later CheckDifference report no change, so closing after
        ' Save does not prompt.
        ReDim WorkingRow_Old(WorkingRow.ItemArray.Length - 1)
        WorkingRow.ItemArray.CopyTo(WorkingRow_Old, 0)

    End Sub
    Private Sub UnSave()
        ' Assigning ItemArray writes every snapshot value back into the row.
        WorkingRow.ItemArray = WorkingRow_Old
    End Sub

    Private Sub SaveBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveBtn.Click
        Save()
    End Sub
    Private Sub CancelBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBtn.Click
        Me.Close()
    End Sub

    Private Sub lvValues_Click(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvValues.MouseClick
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' The menu opens at the click point within lvValues.
            ContextMenuStrip1.Show(lvValues, e.Location)
        End If
    End Sub

    Private Sub CopyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyToolStripMenuItem.Click
        If lvValues.SelectedItems.Count > 0 Then
            ' Copies only the first selected item's tag.
            Clipboard.SetText(lvValues.SelectedItems.Item(0).Tag)
        End If
    End Sub

End Class
