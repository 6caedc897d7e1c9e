''' <summary>
''' Lets the user build a list of search conditions on one table's fields and hands that list back
''' through the SearchComplete event. DisplayDialog must run first: it stores the table, lists any
''' criteria passed in, fills the field combo and shows the form modally. Picking a field shows the
''' date, numeric or text panel that matches its data type. Each Add button turns that panel's
''' inputs into a Criterion, which goes into colCriteria and also into lvTable, where the row's Tag
''' holds that same Criterion. Deleting rows uses the Tag to remove the matching entry from
''' colCriteria, so the list and the collection stay in step.
''' </summary>
Public Class SearchForm
    ''' <summary>
    ''' All three search panels are moved to this one point and overlap, so only their visibility
    ''' decides which one the user sees.
    ''' </summary>
    Private PanelLocation As New Point(15, 56)
    ''' <summary>
    ''' Set by DisplayDialog. FillFieldCombo and every Add handler read its Fields, so they fail if
    ''' it has not been set first.
    ''' </summary>
    Private tSearchTable As Table
    ''' <summary>
    ''' Kept in step with lvTable: each list row's Tag is one of the Criterion objects held here.
    ''' </summary>
    Private colCriteria As CriterionCollection = New CriterionCollection()

    Public Event SearchComplete(ByVal sender As Object, ByVal criteria As CriterionCollection)


    Private Sub FillFieldCombo()
        ' Each combo item carries the whole Field as its Value, which
        ' cboField_SelectedIndexChanged and SelectedField cast back out of ObjectComboItem. The
        ' combo is cleared first so a repeated call does not duplicate entries.
        cboField.DisplayMember = "Display"
        cboField.ValueMember = "Value"
        cboField.Items.Clear()
        For i As Integer = 0 To tSearchTable.Fields.Count - 1
            cboField.Items.Add(New ObjectComboItem(tSearchTable.Fields(i).Display, tSearchTable.Fields(i)))
        Next i
    End Sub

    Public Sub DisplayDialog(ByVal myTable As Table, ByVal existingCriteria As CriterionCollection)
        tSearchTable = myTable
        If Not existingCriteria Is Nothing Then
            colCriteria = existingCriteria
            ' Rebuilds each row with the same wording the Add handlers use. For example, a Between
            ' criterion with operands 5 and 9 shows as "<Display> Between 5 and 9".
            For Each curCriteria As Criterion In colCriteria
                Dim itm As ListViewItem = Nothing
                'now add the criteria to the list again
                Select Case curCriteria.Operator
                    Case Criterion.CompareType.Contains
                        itm = lvTable.Items.Add(curCriteria.Field.Display & " Contains " & curCriteria.Operand)
                    Case Criterion.CompareType.StartsWith
                        itm = lvTable.Items.Add(curCriteria.Field.Display & " Starts With " & curCriteria.Operand)
                    Case Criterion.CompareType.EndsWith
                        itm = lvTable.Items.Add(curCriteria.Field.Display & " Ends With " & curCriteria.Operand)
                    Case Criterion.CompareType.GreaterThan
                        itm = lvTable.Items.Add(curCriteria.Field.Display & " Greater Than " & curCriteria.Operand)
                    Case Criterion.CompareType.LessThan
                        itm = lvTable.Items.Add(curCriteria.Field.Display & " Less Than " & curCriteria.Operand)
                    Case Criterion.CompareType.Equal
                        itm = lvTable.Items.Add(curCriteria.Field.Display & " Equals " & curCriteria.Operand)
                    Case Criterion.CompareType.NotEqual
                        itm = lvTable.Items.Add(curCriteria.Field.Display & " Not Equal To " & curCriteria.Operand)
                    Case Criterion.CompareType.Between
                        itm = lvTable.Items.Add(curCriteria.Field.Display & " Between " & curCriteria.Operand & " and " & curCriteria.Operand2)
                End Select
                ' The Tag ties the row to its Criterion so DeleteCriteria can find the entry by
                ' reference.
                itm.Tag = curCriteria
            Next
        End If
        ' The form size follows the control positions. If lvTable.Right is 400, Width becomes 400
        ' + 12 + 15 = 427.
        Me.Width = (lvTable.Right + 12) + 15
        Me.Height = (cmdSearch.Bottom + 12) + 25
        pnlDateSearch.Location = PanelLocation
        pnlNumericSearch.Location = PanelLocation
        pnlTextSearch.Location = PanelLocation

        FillFieldCombo()
        ' ShowDialog blocks until the form closes, so SearchComplete is raised while this call is
        ' still running.
        Me.ShowDialog()
    End Sub

    Private Sub cboNumericOperand_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboNumericOperand.SelectedIndexChanged
        If cboNumericOperand.SelectedItem Is Nothing Then Exit Sub
        ' Only BETWEEN needs a second value, so the AND label and second box show just for it. The
        ' test compares the item's text, so the combo entry must be spelled exactly "BETWEEN".
        If cboNumericOperand.SelectedItem.ToString = "BETWEEN" Then
            lblAND.Visible = True
            txtNumber2.Visible = True
        Else
            lblAND.Visible = False
            txtNumber2.Visible = False
        End If
    End Sub

    Private Sub cboDateOperand_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboDateOperand.SelectedIndexChanged
        If cboDateOperand.SelectedItem Is Nothing Then Exit Sub
        If cboDateOperand.SelectedItem.ToString = "BETWEEN" Then
            lblDateAnd.Visible = True
            dtStop.Visible = True
        Else
            lblDateAnd.Visible = False
            dtStop.Visible = False
        End If
    End Sub

    Private Sub cboField_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboField.SelectedIndexChanged
        If cboField.SelectedItem Is Nothing Then Exit Sub

        'look at the value portion of the currently selected item
        Dim myField As Field = CType(CType(cboField.SelectedItem, ObjectComboItem).Value, Field)

        ' The three checks are independent. A type outside these lists, such as Boolean or
        ' Decimal, leaves every panel hidden, so no criterion can be added for that field.
        If myField.DataType Is GetType(DateTime) Then
            pnlDateSearch.Visible = True
        Else
            pnlDateSearch.Visible = False
        End If

        If myField.DataType Is GetType(Single) Or _
            myField.DataType Is GetType(Double) Or _
            myField.DataType Is GetType(Short) Or _
            myField.DataType Is GetType(Integer) Or _
            myField.DataType Is GetType(Long) Or _
            myField.DataType Is GetType(Byte) Then
            pnlNumericSearch.Visible = True
        Else
            pnlNumericSearch.Visible = False
        End If

        If myField.DataType Is GetType(String) Then
            pnlTextSearch.Visible = True
        Else
            pnlTextSearch.Visible = False
        End If
    End Sub

    Private Sub cmdAddText_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAddText.Click
        ' SelectedField returns "" when no field is picked, and that empty string is the
        ' no-selection signal.
        Dim strText As String = SelectedField
        If strText = "" Then
            MsgBox("Please select a field.", MsgBoxStyle.Exclamation, "No Field Selected")
            Exit Sub
        End If

        Dim ctOperator As Criterion.CompareType = Criterion.CompareType.Equal
        Dim newCriterion As Criterion

        ' Select Case True takes the first checked radio button in this order. If none is checked,
        ' the operator stays Equal while the row text holds only the field name.
        Select Case True
            Case radContains.Checked
                strText &= " Contains " & txtSearch.Text
                ctOperator = Criterion.CompareType.Contains
            Case radEndsWith.Checked
                strText &= " Ends With " & txtSearch.Text
                ctOperator = Criterion.CompareType.EndsWith
            Case radStartsWith.Checked
                strText &= " Starts With " & txtSearch.Text
                ctOperator = Criterion.CompareType.StartsWith
            Case radEquals.Checked
                strText &= " Equals " & txtSearch.Text
                ctOperator = Criterion.CompareType.Equal
        End Select

        ' Fields is indexed here by field name, not by position as in FillFieldCombo. Operand2 is
        ' Nothing because text comparisons use a single value.
        newCriterion = New Criterion(tSearchTable.Fields(SelectedField), ctOperator, txtSearch.Text, Nothing)
        colCriteria.Add(newCriterion)
        lvTable.Items.Add(strText).Tag = newCriterion
    End Sub

    Private Sub cmdAddNumber_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAddNumber.Click
        Dim strText As String = SelectedField
        If strText = "" OrElse cboNumericOperand.SelectedItem Is Nothing Then
            MsgBox("Please select a field and an operator.", MsgBoxStyle.Exclamation, "No Field Selected")
            Exit Sub
        End If
        ' Only the first value is checked here. The second is checked below only for BETWEEN,
        ' since the other operators never read it.
        If Not IsNumeric(txtNumber.Text) Then
            MsgBox("Criteria must be numeric.", MsgBoxStyle.Exclamation, "This is a numeric field.")
            Exit Sub
        End If

        Dim ctOperator As Criterion.CompareType = Criterion.CompareType.Equal
        Dim newCriterion As Criterion

        Select Case CStr(cboNumericOperand.SelectedItem)
            Case "="
                strText &= " Equals " & txtNumber.Text
                ctOperator = Criterion.CompareType.Equal
            Case ">"
                strText &= " Greater Than " & txtNumber.Text
                ctOperator = Criterion.CompareType.GreaterThan
            Case "<"
                strText &= " Less Than " & txtNumber.Text
                ctOperator = Criterion.CompareType.LessThan
            Case "<>"
                strText &= " Not Equal To " & txtNumber.Text
                ctOperator = Criterion.CompareType.NotEqual
            Case "BETWEEN"
                If Not IsNumeric(txtNumber2.Text) Then
                    MsgBox("Criteria must be numeric.", MsgBoxStyle.Exclamation, "This is a numeric field.")
                    Exit Sub
                End If
                strText &= " Between " & txtNumber.Text & " and " & txtNumber2.Text
                ctOperator = Criterion.CompareType.Between
        End Select

        ' Operands are stored as the typed text, not as parsed numbers. IIf always evaluates both
        ' branches, which costs nothing here because both are plain property reads.
        newCriterion = New Criterion(tSearchTable.Fields(SelectedField), ctOperator, txtNumber.Text, IIf(ctOperator = Criterion.CompareType.Between, txtNumber2.Text, Nothing))
        colCriteria.Add(newCriterion)
        lvTable.Items.Add(strText).Tag = newCriterion
    End Sub

    Private Sub cmdAddDate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAddDate.Click
        Dim strText As String = SelectedField
        If strText = "" OrElse cboDateOperand.SelectedItem Is Nothing Then
            MsgBox("Please select a field and an operator.", MsgBoxStyle.Exclamation, "No Field Selected")
            Exit Sub
        End If

        Dim ctOperator As Criterion.CompareType = Criterion.CompareType.Equal
        Dim newCriterion As Criterion

        ' The date path has no IsNumeric-style check because the pickers always hold a DateTime
        ' value.
        Select Case CStr(cboDateOperand.SelectedItem)
            Case "="
                strText &= " Equals " & dtStart.Value.ToString
                ctOperator = Criterion.CompareType.Equal
            Case ">"
                strText &= " Greater Than " & dtStart.Value.ToString
                ctOperator = Criterion.CompareType.GreaterThan
            Case "<"
                strText &= " Less Than " & dtStart.Value.ToString
                ctOperator = Criterion.CompareType.LessThan
            Case "<>"
                strText &= " Not Equal To " & dtStart.Value.ToString
                ctOperator = Criterion.CompareType.NotEqual
            Case "BETWEEN"
                strText &= " Between " & dtStart.Value.ToString & " and " & dtStop.Value.ToString
                ctOperator = Criterion.CompareType.Between
        End Select

        ' Dates are stored as DateTime.ToString output, which follows the current culture's
        ' format. For BETWEEN, nothing checks that dtStart comes before dtStop.
        newCriterion = New Criterion(tSearchTable.Fields(SelectedField), ctOperator, dtStart.Value.ToString, IIf(ctOperator = Criterion.CompareType.Between, dtStop.Value.ToString, Nothing))
        colCriteria.Add(newCriterion)
        lvTable.Items.Add(strText).Tag = newCriterion
    End Sub

    ''' <summary>
    ''' Returns the Field's Name, not its Display text, because the value also serves as the key
    ''' into tSearchTable.Fields. As a result, rows added on this form start with the Name, while
    ''' rows rebuilt in DisplayDialog start with Display.
    ''' </summary>
    Private ReadOnly Property SelectedField() As String
        Get
            If cboField.SelectedItem IsNot Nothing Then
                Return (CType(CType(cboField.SelectedItem, ObjectComboItem).Value, Field)).Name
            Else
                Return ""
            End If
        End Get
    End Property


    Private Sub cmdSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSearch.Click
        ' Passes the current collection, with any deletions already applied. The form does not
        ' close itself here.
        RaiseEvent SearchComplete(Me, colCriteria)
    End Sub

    Private Sub lvTable_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvTable.KeyDown
        ' The Delete key and the context menu item both route to DeleteCriteria.
        If e.KeyCode = Keys.Delete Then DeleteCriteria()
    End Sub


    Private Sub DeleteCriteria()
        If lvTable.SelectedItems.Count > 0 Then
            ' Walks backward so that removing a row does not shift rows still to be visited. With
            ' rows 0 and 2 selected, row 2 is removed first and row 0 keeps its index.
            For i As Integer = lvTable.Items.Count - 1 To 0 Step -1
                If lvTable.Items(i).Selected Then
                    For curInc As Integer = 0 To colCriteria.Count - 1
                        ' Matches by reference identity against the Tag. Exit For stops after one
                        ' removal, which also avoids indexing past the end of the shrunken
                        ' collection.
                        If colCriteria.Item(curInc) Is lvTable.Items(i).Tag Then
                            colCriteria.RemoveAt(curInc)
                            Exit For
                        End If
                    Next
                    lvTable.Items(i).Remove()
                End If
            Next
        End If
    End Sub

    Private Sub mnuDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDelete.Click
        DeleteCriteria()
    End Sub

End Class
