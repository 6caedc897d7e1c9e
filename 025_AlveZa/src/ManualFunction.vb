' Lists the manual functions of one task row in the fname list and, when one is selected, fills
' fparam with its parameters as a name column and a value-source column. Double-clicking a
' value-source cell lays the TxtEdit box over that cell, and _selectedLsi records which cell is
' being edited. HideTextEditor then commits the trimmed text to both the cell and the tagged
' DataRow. It runs when Enter is pressed, when the box loses focus, or when the mouse is pressed
' on fparam. Editing a first-column label writes the new name back to the row's Name column.
Option Explicit On
Public Class ManualFunction
    Implements ITaskAction

    Public Sub SetParentRow(ByVal data As System.Data.DataRow) Implements ITaskAction.SetParentRow
        Dim rows() As System.Data.DataRow
        ' The filter is built by concatenating the parent's Task_ID value, so Task_ID 7 gives
        ' "Task_ID=7"; fname is not cleared here, so items accumulate across calls.
        rows = data.Table.DataSet.Tables("ManualFunction").Select("Task_ID=" & data.Item("Task_ID"))
        Dim row As DataRow
        For Each row In rows
            Dim lvi As New ListViewItem(row.Item("FunctionName").ToString)
            ' The DataRow rides on the item so that a later selection can find that function's
            ' parameters.
            lvi.Tag = row
            fname.Items.Add(lvi)
        Next
    End Sub

    Public Function GetResultRows() As System.Data.DataRow() Implements ITaskAction.GetResultRows
        Return New DataRow() {}
    End Function

    Private Sub fname_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles fname.SelectedIndexChanged
        If (fname.SelectedItems.Count >= 1) Then
            Dim row As Object
            Dim rows() As System.Data.DataRow
            row = fname.SelectedItems(0).Tag
            ' row is typed Object, so Table and Item are resolved late at run time.
            rows = row.Table.DataSet.Tables("ManualFunctionParameter").Select("ManualFunction_Id=" & row.Item("ManualFunction_Id"))
            Dim pr As DataRow
            ' Clearing first keeps fparam limited to the parameters of the currently selected
            ' function.
            Me.fparam.Items.Clear()
            For Each pr In rows
                Dim lvi As New ListViewItem(New String() {CStr(pr.Item("Name")), CStr(pr.Item("ManualFunctionValueSource"))})
                lvi.Tag = pr
                ' The sub-item carries the row too, because HideTextEditor only has the edited
                ' cell to go on.
                lvi.SubItems(1).Tag = pr
                Me.fparam.Items.Add(lvi)
            Next
        End If
    End Sub
    ''' <summary>
    ''' The cell being edited, set by a double-click and reset by HideTextEditor; Nothing means no
    ''' edit is active.
    ''' </summary>
    Private _selectedLsi As ListViewItem.ListViewSubItem

    Private Sub HideTextEditor()
        TxtEdit.Visible = False
        Dim newText As String = TxtEdit.Text.Trim()
        ' With no edit active, the method only hides and empties the box.
        If (Not _selectedLsi Is Nothing) Then
            _selectedLsi.Text = newText
            Dim row As Object
            row = _selectedLsi.Tag
            If (Not row Is Nothing) Then
                ' The trimmed text is stored, so "  42 " in the box becomes "42" in both the cell
                ' and the row.
                row.Item("ManualFunctionValueSource") = newText

            End If
        End If
        _selectedLsi = Nothing
        TxtEdit.Text = ""
    End Sub

    Private Sub TxtEdit_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtEdit.Leave
        HideTextEditor()
    End Sub

    Private Sub TxtEdit_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtEdit.KeyUp
        If (e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.Return) Then HideTextEditor()
    End Sub


    Private Sub fparam_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles fparam.MouseDown
        ' Pressing the mouse on the list commits any pending edit before a new cell can be chosen.
        HideTextEditor()
    End Sub

    Private Sub fparam_MouseDoubleClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles fparam.MouseDoubleClick
        Dim info As ListViewHitTestInfo = fparam.HitTest(e.X, e.Y)
        _selectedLsi = info.SubItem
        If (Not _selectedLsi Is Nothing) Then
            Dim cx As Integer = (_selectedLsi.Bounds.Width)
            Dim cy As Integer = (_selectedLsi.Bounds.Height - 5)
            ' fparam.Left and fparam.Top are added because the cell bounds are relative to the
            ' list while the box is placed in the parent's coordinates; the +2 and -5 offsets
            ' inset it slightly.
            Dim x As Integer = 2 + Me.fparam.Left + info.SubItem.Bounds.Left
            Dim y As Integer = (Me.fparam.Top + info.SubItem.Bounds.Top)
            ' The first column holds the parameter name, which is edited through label editing
            ' rather than this box.
            If (info.SubItem.Equals(info.Item.SubItems(0))) Then
                _selectedLsi = Nothing
                Return
            End If
            Me.TxtEdit.Location = New Point(x, y)
            Me.TxtEdit.Size = New Size(cx, cy)
            Me.TxtEdit.Visible = True
            Me.TxtEdit.BringToFront()
            TxtEdit.Text = info.SubItem.Text
            TxtEdit.Select()
            TxtEdit.SelectAll()
        End If
    End Sub

    Private Sub fparam_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.LabelEditEventArgs) Handles fparam.AfterLabelEdit
        If (e.Item >= 0 And e.Item <= fparam.Items.Count) Then
            Dim lvi As ListViewItem
            lvi = fparam.Items(e.Item)
            If Not lvi Is Nothing Then
                Dim row As DataRow
                row = CType(lvi.Tag, DataRow)
                ' e.Label is Nothing when the user cancels the edit, so the row is left unchanged.
                If Not row Is Nothing AndAlso Not e.Label Is Nothing Then
                    row.Item("Name") = e.Label
                End If
            End If
        End If
    End Sub
End Class
