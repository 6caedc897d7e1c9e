''' <summary>
''' The row editor behind the Detail* dialogs: a label and a box for each column of the row (a
''' list where choices were given, a check box for a Boolean). Save converts every box to its
''' column's type, writes them into the row and calls OnSaved; Cancel closes. Relation keys
''' (..._Id) and auto-increment columns are not shown.
''' </summary>
Public Class DetailRowForm
    Inherits Form

    Protected Row As DataRow
    Private ReadOnly choices As New Dictionary(Of String, Object())(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly boxes As New Dictionary(Of DataColumn, Control)
    Private ReadOnly pnlBoxes As New Panel With {.Dock = DockStyle.Fill, .AutoScroll = True}
    Private WithEvents cmdSave As New Button With {.Text = "Save"}
    Private WithEvents cmdCancel As New Button With {.Text = "Cancel"}

    Public Sub New()
        Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .AutoSize = True}
        buttons.Controls.Add(cmdCancel)
        buttons.Controls.Add(cmdSave)
        Controls.Add(pnlBoxes)
        Controls.Add(buttons)
        AcceptButton = cmdSave
        CancelButton = cmdCancel
        StartPosition = FormStartPosition.CenterParent
        Size = New Size(480, 420)
    End Sub

    ''' <summary>
    ''' The values offered for a column: strings (which can still be typed over) or the values of
    ''' an enum (stored as their numbers).
    ''' </summary>
    Protected Sub SetChoices(ByVal sColumn As String, ByVal values As IEnumerable)
        choices(sColumn) = values.Cast(Of Object).ToArray
    End Sub

    Protected Overrides Sub OnLoad(e As EventArgs)
        Dim y As Integer = 8
        For Each col As DataColumn In Row.Table.Columns
            If col.AutoIncrement OrElse col.ColumnName.EndsWith("_Id", StringComparison.OrdinalIgnoreCase) Then Continue For
            Dim box As Control
            If col.DataType Is GetType(Boolean) Then
                box = New CheckBox With {.Checked = Not IsDBNull(Row(col)) AndAlso CBool(Row(col))}
            ElseIf choices.ContainsKey(col.ColumnName) Then
                Dim values As Object() = choices(col.ColumnName)
                Dim cbo As New ComboBox
                cbo.Items.AddRange(values)
                If values.Length > 0 AndAlso TypeOf values(0) Is [Enum] Then
                    cbo.DropDownStyle = ComboBoxStyle.DropDownList
                    If Not IsDBNull(Row(col)) Then cbo.SelectedItem = [Enum].ToObject(values(0).GetType, Row(col))
                Else
                    cbo.Text = Row(col).ToString
                End If
                box = cbo
            Else
                box = New TextBox With {.Text = Row(col).ToString}
            End If
            pnlBoxes.Controls.Add(New Label With {.Text = col.ColumnName, .AutoSize = True, .Location = New Point(8, y + 3)})
            box.Location = New Point(160, y)
            box.Width = pnlBoxes.ClientSize.Width - 176
            box.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
            pnlBoxes.Controls.Add(box)
            boxes(col) = box
            y += 28
        Next
        MyBase.OnLoad(e)
    End Sub

    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        Dim values As New Dictionary(Of DataColumn, Object)
        Try
            For Each kv In boxes
                Dim value As Object = kv.Value.Text
                If TypeOf kv.Value Is CheckBox Then
                    value = CType(kv.Value, CheckBox).Checked
                ElseIf TypeOf kv.Value Is ComboBox AndAlso TypeOf CType(kv.Value, ComboBox).SelectedItem Is [Enum] Then
                    value = Convert.ToInt32(CType(kv.Value, ComboBox).SelectedItem)
                End If
                If TypeOf value Is String AndAlso CStr(value) = "" AndAlso kv.Key.DataType IsNot GetType(String) Then
                    values(kv.Key) = DBNull.Value
                Else
                    values(kv.Key) = Convert.ChangeType(value, kv.Key.DataType)
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Invalid Value")
            Exit Sub
        End Try
        For Each kv In values
            Row(kv.Key) = kv.Value
        Next
        OnSaved()
        If Not IsDisposed Then Close()
    End Sub

    ''' <summary>
    ''' Called once the row holds the values saved: the dialogs raise their own event here.
    ''' </summary>
    Protected Overridable Sub OnSaved()
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Close()
    End Sub
End Class
