' DisplayDialog stores the table and lookups in fields, fills the field and operator lists and
' preselects values, then blocks in ShowDialog. Each field selection runs FieldChanged, which uses
' those stored fields to refill the operand list. cmdOK_Click converts the operand texts through
' ToFieldType and writes Criterion only after both conversions succeed.
Imports AlveZa.FenbeTro

''' <summary>
''' The criterion editor of the output browser. DisplayDialog shows it modally for a new criterion
''' (Nothing) or an existing one; OK leaves the edited criterion in Criterion and DialogResult True.
''' An operand is converted to the field's data type; a lookup field offers its lookup values.
''' </summary>
Public Class DetailCriterion

    Private myTable As Table
    Private myLookups As LookupListCollection

    Public Property Criterion As Criterion

    Public Sub DisplayDialog(ByVal tbl As Table, ByVal crit As Criterion, ByVal lookups As LookupListCollection, ByVal szParent As Size)
        myTable = tbl
        myLookups = lookups
        Criterion = crit
        ' For example, a 1200-wide parent and a 500-wide dialog give a width of 600; if the parent
        ' is not wider, the width is left as it is.
        If szParent.Width > Me.Width Then Me.Width = szParent.Width / 2
        cboField.ItemsSource = tbl.Fields
        cboCompare.ItemsSource = [Enum].GetValues(GetType(Criterion.CompareType))
        If crit Is Nothing Then
            cboField.SelectedIndex = 0
            cboCompare.SelectedItem = Criterion.CompareType.Equal
        Else
            ' Fields are matched by name, not by reference, so an equal field from a reloaded
            ' table is still found; if no name matches, no field is preselected.
            For Each f As Field In tbl.Fields
                If f.Name = crit.Field.Name Then cboField.SelectedItem = f
            Next
            cboCompare.SelectedItem = crit.Operator
            cboOperand.Text = Convert.ToString(crit.Operand)
            cboOperand2.Text = Convert.ToString(crit.Operand2)
        End If
        Me.ShowDialog()
    End Sub

    Private Sub FieldChanged(sender As Object, e As SelectionChangedEventArgs) Handles cboField.SelectionChanged
        Dim fField As Field = cboField.SelectedItem
        cboOperand.Items.Clear()
        If fField Is Nothing OrElse myLookups Is Nothing Then Exit Sub
        ' The key has the form TABLE::<table>::FIELD::<field>; for table Units and field Model it
        ' is TABLE::Units::FIELD::Model.
        Dim ll As LookupList = myLookups.LookupListFor("TABLE::" & myTable.Name & "::FIELD::" & fField.Name)
        If ll Is Nothing Then Exit Sub
        For Each ls As LookupState In ll.LookupStates
            cboOperand.Items.Add(ls.Value)
        Next
    End Sub

    Private Sub cmdOK_Click(sender As Object, e As RoutedEventArgs) Handles cmdOK.Click
        Dim fField As Field = cboField.SelectedItem
        If fField Is Nothing OrElse cboCompare.SelectedItem Is Nothing Then Exit Sub
        Try
            Dim oOperand As Object = ToFieldType(fField, cboOperand.Text)
            ' An empty second operand becomes Nothing. The first operand is always converted, so
            ' an empty text for an Integer field throws and is reported by the Catch.
            Dim oOperand2 As Object = If(cboOperand2.Text = "", Nothing, ToFieldType(fField, cboOperand2.Text))
            ' Both operands are converted before anything is assigned, so a failed conversion
            ' leaves an existing criterion unchanged and the dialog open.
            If Criterion Is Nothing Then
                Criterion = New Criterion(fField, cboCompare.SelectedItem, oOperand, oOperand2)
            Else
                Criterion.Field = fField
                Criterion.Operator = cboCompare.SelectedItem
                Criterion.Operand = oOperand
                Criterion.Operand2 = oOperand2
            End If
            Me.DialogResult = True
        Catch ex As Exception
            MsgBox(String.Format("'{0}' is not a valid value for {1}: {2}", cboOperand.Text, fField.Display, ex.Message), MsgBoxStyle.Exclamation, "Invalid Value")
        End Try
    End Sub

    Private Shared Function ToFieldType(ByVal fField As Field, ByVal sValue As String) As Object
        ' For DataType Integer, "42" becomes 42. A DataType that is not a Type keeps the text as
        ' it is.
        If TypeOf fField.DataType Is Type Then Return Convert.ChangeType(sValue, DirectCast(fField.DataType, Type))
        Return sValue
    End Function

End Class
