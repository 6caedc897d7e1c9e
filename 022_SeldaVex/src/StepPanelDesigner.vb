Imports System.Threading
Imports BeltaDor.DSGraphics
Imports AlveZa.Components.Tags
Public Class StepPanelDesigner
    Private WithEvents tagHandlerInstance As TagHandler = TagHandler.GetInstance
    Private lviMap As New Dictionary(Of String, ListViewItem)
    Private groupMap As New Dictionary(Of String, Integer)
    Private lock As New Object

    ' Track which row is selected
    Private SelectedRow As Integer

    Public Sub DisplayForm(ByVal parentForm As Form)
        ' FormHandler hands out a new designer for each use, so this is its only subscription to
        ' TagValueUpdatedEvent. FormClosed removes it.
        Enable_Handler()
        ' One step row exists before the form is shown.
        CreateRow()
        Me.Show(parentForm)
    End Sub

    Private Sub Enable_Handler()
        AddHandler tagHandlerInstance.TagValueUpdatedEvent, AddressOf TagsUpdated
    End Sub

    Private Sub Disable_Handler()
        RemoveHandler tagHandlerInstance.TagValueUpdatedEvent, AddressOf TagsUpdated
    End Sub

    Private Sub StepPanelDesigner_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        Disable_Handler()
    End Sub

    '----------------------------------------------------------------------------------------------
    '    Tag UPDATE STUFF
    '----------------------------------------------------------------------------------------------
    Private Sub TagsUpdated(ByVal o As Object)
        ' Serializes update passes so that lviMap and groupMap are never changed by two threads at
        ' once; updates can come from a thread other than the UI thread.
        Monitor.Enter(lock)
        Try
            If Me.InvokeRequired Then
                ' Posted with BeginInvoke rather than run directly. The UI thread runs posted
                ' calls in order, so this runs before the ResumeLayout posted at the end of the
                ' pass.
                Me.BeginInvoke(New MethodInvoker(Sub() Me.SuspendLayout()))
            Else
                Me.SuspendLayout()
            End If

            ' Use TagHandler to get a list of all tags.
            ' The reason TagHandler just can't use the tag passed in
            ' by TagValueUpdatedEventArgs is that sometimes multiple tags
            ' get updated sequentially. If we just use the passed in tag
            ' we'll occasionally miss a tag.
            Dim tags As List(Of Tag) = tagHandlerInstance.GetAllTags
            For i As Integer = 0 To tags.Count - 1
                Dim currentTag As Tag = tags.Item(i)

                ' Check if the tag already exists in the ListView.
                If lviMap.ContainsKey(currentTag.FullName) Then
                    ' If the key (tagname) already exists, just update the value.
                    Dim existingItem As ListViewItem = lviMap.Item(currentTag.FullName)
                    If existingItem.SubItems(2).Text <> Convert.ToString(currentTag.Value) Then
                        ' Do not update the listview if the values are the same.
                        ' Otherwise the ENTIRE listview gets repainted anytime a tag gets updated.
                        ' This would cause flickering.
                        If lvTagList.InvokeRequired Then
                            lvTagList.BeginInvoke(New MethodInvoker(Sub() existingItem.SubItems(2).Text = Convert.ToString(currentTag.Value)))
                        Else
                            existingItem.SubItems(2).Text = Convert.ToString(currentTag.Value)
                        End If
                    End If
                Else
                    ' Otherwise add the tag to the ListView.
                    ' Only add a group node if it doesn't already exist.
                    Dim columns(-1) As String
                    ' The group name is shown only on the first item of each group. Later items of
                    ' the same group get an empty first column.
                    If groupMap.ContainsKey(currentTag.GroupName) Then
                        columns = New String() {"", currentTag.Name, Convert.ToString(currentTag.Value)}
                    Else
                        columns = New String() {currentTag.GroupName, currentTag.Name, Convert.ToString(currentTag.Value)}
                        ' Records the list's item count at the moment the group is first seen.
                        groupMap.Add(currentTag.GroupName, lvTagList.Items.Count)
                    End If
                    Dim lvi As New ListViewItem(columns)
                    ' The full tag name kept here is what Copy Tag puts on the clipboard.
                    lvi.Tag = currentTag.FullName
                    lviMap.Add(currentTag.FullName, lvi)
                    AddLVIToListView(lvi)
                End If
            Next

            If Me.InvokeRequired Then
                Me.BeginInvoke(New MethodInvoker(Sub() Me.ResumeLayout()))
            Else
                Me.ResumeLayout()
            End If
        Catch ex As Exception
            System.Diagnostics.Debug.WriteLine(ex.ToString())
            ' A failed pass still resumes the layout it suspended.
            If Not Me.IsDisposed Then
                If Me.InvokeRequired Then
                    Me.BeginInvoke(New MethodInvoker(Sub() Me.ResumeLayout()))
                Else
                    Me.ResumeLayout()
                End If
            End If
        Finally
            ' Reached even when an update fails, so the lock is always released.
            Monitor.Pulse(lock)
            Monitor.Exit(lock)
        End Try
    End Sub

    '----------------------------------------------------------------------------------------------
    '------------------------- INVOKE ADD FUNCTIONS FOR ADDING --------------------------
    '----------------------------------------------------------------------------------------------
    Private Sub AddLVIToListView(ByVal lvi As ListViewItem)
        If Me.lvTagList.InvokeRequired Then
            Me.lvTagList.BeginInvoke(New MethodInvoker(Sub() Me.lvTagList.Items.Add(lvi)))
        Else
            Me.lvTagList.Items.Add(lvi)
        End If
    End Sub


    ' Sub used to clear table.
    Private Sub ClearListView()
        If Me.lvTagList.InvokeRequired Then
            Me.lvTagList.BeginInvoke(New MethodInvoker(Sub() lvTagList.Clear()))
        Else
            Me.lvTagList.Clear()
        End If

    End Sub

    Private Sub CopyTagToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyTagToolStripMenuItem.Click
        If Me.lvTagList.SelectedItems.Count > 0 Then
            Clipboard.SetText(Me.lvTagList.SelectedItems(0).Tag)
        End If
    End Sub

    ' Right clicking shows the context menu strip.
    Private Sub lvTagList_Click(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvTagList.MouseClick
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' e.Location is relative to the list, so it is converted to screen coordinates for
            ' Show.
            Me.ContextMenuStrip1.Show(Me.lvTagList.PointToScreen(e.Location))
        End If
    End Sub

    ' Create a new row in the table
    Private Sub CreateRow()
        ' Insert a new row
        TableLayoutPanel1.SuspendLayout()
        ' The new controls go into the current last row, and an empty row is appended after it.
        ' For example, the first call fills row 0 and RowCount becomes 2, so the table always
        ' keeps one trailing empty row.
        Dim index As Integer = TableLayoutPanel1.RowCount - 1
        TableLayoutPanel1.RowCount += 1
        TableLayoutPanel1.RowStyles.Add(New RowStyle(SizeType.Absolute, 45))

        ' Create the Controls
        Dim RowIndicator As New Panel                               ' Shows which row is selected
        RowIndicator.BorderStyle = BorderStyle.FixedSingle
        RowIndicator.Dock = DockStyle.Fill
        RowIndicator.AutoSize = True
        ' Every control in a row carries its row index in Tag. StepElementGainedFocus reads it,
        ' and RemoveRow rewrites it when rows move up.
        RowIndicator.Tag = index

        Dim StepNumber As New NumericUpDown             ' The Step number
        StepNumber.Value = 0
        StepNumber.Dock = DockStyle.Fill
        StepNumber.AutoSize = True
        StepNumber.Minimum = 0
        StepNumber.Tag = index

        Dim StepName As New TextBox                         ' Name of the Step
        StepName.Dock = DockStyle.Fill
        StepName.AutoSize = True
        StepName.TextAlign = HorizontalAlignment.Center
        StepName.Tag = index

        Dim PresetTagText As New TextBox
        PresetTagText.Dock = DockStyle.Fill                 ' The presets
        PresetTagText.AutoSize = True
        PresetTagText.TextAlign = HorizontalAlignment.Center
        PresetTagText.Tag = index

        Dim ActualTagText As New TextBox                    ' The actuals
        ActualTagText.Dock = DockStyle.Fill
        ActualTagText.AutoSize = True
        ActualTagText.TextAlign = HorizontalAlignment.Center
        ActualTagText.Tag = index

        Dim PresetTimeTagText As New TextBox            ' Stores if step is a timed step
        PresetTimeTagText.Dock = DockStyle.Fill         ' The presets
        PresetTimeTagText.AutoSize = True
        PresetTimeTagText.TextAlign = HorizontalAlignment.Center
        PresetTimeTagText.Tag = index

        Dim ActualTimeTagText As New TextBox            ' Stores the time for the step
        ActualTimeTagText.Dock = DockStyle.Fill
        ActualTimeTagText.AutoSize = True
        ActualTimeTagText.TextAlign = HorizontalAlignment.Center
        ActualTimeTagText.Tag = index

        Dim UnitTagText As New TextBox
        UnitTagText.Dock = DockStyle.Fill
        UnitTagText.AutoSize = True
        UnitTagText.TextAlign = HorizontalAlignment.Center
        UnitTagText.Tag = index

        ' Add the controls to the panel
        TableLayoutPanel1.Controls.Add(RowIndicator, 0, index)
        TableLayoutPanel1.Controls.Add(StepNumber, 1, index)
        TableLayoutPanel1.Controls.Add(StepName, 2, index)
        ' In the order of the headers: Unit, Preset Tag, Preset Time Tag, Actual Tag, Actual Time Tag.
        TableLayoutPanel1.Controls.Add(UnitTagText, 3, index)
        TableLayoutPanel1.Controls.Add(PresetTagText, 4, index)
        TableLayoutPanel1.Controls.Add(PresetTimeTagText, 5, index)
        TableLayoutPanel1.Controls.Add(ActualTagText, 6, index)
        TableLayoutPanel1.Controls.Add(ActualTimeTagText, 7, index)

        ' Set Handler for when the step becomes selected
        AddHandler RowIndicator.GotFocus, AddressOf StepElementGainedFocus
        AddHandler StepNumber.GotFocus, AddressOf StepElementGainedFocus
        AddHandler StepName.GotFocus, AddressOf StepElementGainedFocus
        AddHandler PresetTagText.GotFocus, AddressOf StepElementGainedFocus
        AddHandler ActualTagText.GotFocus, AddressOf StepElementGainedFocus
        AddHandler PresetTimeTagText.GotFocus, AddressOf StepElementGainedFocus
        AddHandler ActualTimeTagText.GotFocus, AddressOf StepElementGainedFocus
        AddHandler UnitTagText.GotFocus, AddressOf StepElementGainedFocus

        TableLayoutPanel1.ResumeLayout()
        TableLayoutPanel1.PerformLayout()
    End Sub

    ' Removes row from the table and shifts things up
    Private Sub RemoveRow(ByVal row As Integer)
        ' The last row is the trailing empty row and is never removed.
        If row < 0 OrElse row >= TableLayoutPanel1.RowCount - 1 Then Return

        ' Remove the controls from the row
        For y As Integer = 0 To TableLayoutPanel1.ColumnCount
            Dim ctrl As Control = TableLayoutPanel1.GetControlFromPosition(y, row)
            If ctrl IsNot Nothing Then ctrl.Dispose()
        Next

        ' Remove the row
        TableLayoutPanel1.RowCount -= 1
        If TableLayoutPanel1.RowStyles.Count > TableLayoutPanel1.RowCount Then
            TableLayoutPanel1.RowStyles.RemoveAt(TableLayoutPanel1.RowStyles.Count - 1)
        End If

        ' Now shift the tags down
        For i As Integer = row + 1 To TableLayoutPanel1.RowCount - 1
            For j As Integer = 0 To TableLayoutPanel1.ColumnCount
                Dim ctrl As Control = TableLayoutPanel1.GetControlFromPosition(j, i)
                If Not ctrl Is Nothing Then
                    ' Tag is kept equal to the new row so a later focus event selects the right
                    ' row.
                    ctrl.Tag = i - 1
                    TableLayoutPanel1.SetRow(ctrl, i - 1)
                End If
            Next
        Next

        ' Keep the selection on a row that still exists and show it.
        If SelectedRow > row Then SelectedRow -= 1
        SetRowSelection(SelectedRow, True)
    End Sub

    ' Track when a new row is selected
    Private Sub StepElementGainedFocus(ByVal sender As Object, ByVal e As EventArgs)
        ' Set old row to stop selection
        SetRowSelection(SelectedRow, False)
        ' The row comes from the control's Tag, not from its position in the table.
        SelectedRow = CType(sender, Control).Tag

        ' Select new row
        SetRowSelection(SelectedRow, True)
    End Sub

    ' Selects or deselect the row
    Private Sub SetRowSelection(ByVal row As Integer, Optional ByVal selected As Boolean = True)
        Dim ctrl As Control = TableLayoutPanel1.GetControlFromPosition(0, row)
        ' TypeOf is False for Nothing, so an empty cell is left alone.
        If TypeOf (ctrl) Is Panel Then
            Dim p As Panel = ctrl
            If selected Then
                p.BackColor = Color.Blue
            Else
                p.BackColor = DefaultBackColor
            End If
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        CreateRow()

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' SelectedRow starts at 0, so if no row has taken focus yet, row 0 is the one removed.
        RemoveRow(SelectedRow)
    End Sub

    Private Sub CreateStepsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateStepsButton.Click
        ' One step panel for each named row, down the screen; it follows the step tags and is active while the step
        ' tag holds its step number. A label in it shows the step's name, preset, actual and times.
        Dim ch As ControlHandler = ControlHandler.GetInstance()
        Dim y As Integer = 50
        For row As Integer = 0 To TableLayoutPanel1.RowCount - 1
            Dim cells = Enumerable.Range(0, 8).Select(Function(c) If(TableLayoutPanel1.GetControlFromPosition(c, row)?.Text, "")).ToArray()
            If cells(2) = "" Then Continue For
            Dim panelName As String = "BeltadorStepPanel_" & ch.NextNameNumber
            Dim sp As DataTable = BeltadorStepPanel.CreationFields()
            sp.Rows(0).ItemArray = {"BeltadorStepPanel", panelName, ch.MasterForm.Name, 50, y, 0, 400, 40}.Concat(sp.Rows(0).ItemArray.Skip(8)).ToArray()
            sp.Rows(0).SetField("tagfor_StepTag", StepTagTB.Text)
            sp.Rows(0).SetField("tagfor_ErrorTag", ErrorStepTagTB.Text)
            sp.Rows(0).SetField("tagfor_StepNumber", "LITERAL::" & cells(1))
            ch.Add(BeltadorStepPanel.Create(sp), False, True)

            Dim text As String = cells(2)
            Dim tags As String = ""
            For Each c In {4, 6, 5, 7}
                If cells(c) <> "" Then
                    text &= If(c = 6 OrElse c = 7, " / ", "  ") & "%%" & cells(c) & "%%" & If(c = 6, " " & cells(3), "")
                    tags &= cells(c) & ";"
                End If
            Next
            Dim lbl As DataTable = BeltadorLabel.CreationFields()
            lbl.Rows(0).ItemArray = {"BeltadorLabel", "StepLabel_" & ch.NextNameNumber, panelName, 5, 5, 0, 390, 30}.Concat(lbl.Rows(0).ItemArray.Skip(8)).ToArray()
            lbl.Rows(0).SetField("takeparentcolors", True)
            lbl.Rows(0).SetField("borderstyle", 0)
            lbl.Rows(0).SetField("tags", tags)
            lbl.Rows(0).SetField("basetextstring", text)
            ch.Add(BeltadorLabel.Create(lbl), False, True)
            y += 45
        Next
    End Sub
End Class
