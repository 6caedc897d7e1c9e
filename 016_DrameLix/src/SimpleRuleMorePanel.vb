''' <summary>
''' Edits one condition row made of a logic combo, a value text box, an operator combo and an
''' evaluation text box. A condition string is loaded by locating its first operator with
''' FindOperator and splitting around it, or is shown whole in the value box when it has none.
''' GetConditional rebuilds the row as a logic word plus "value op eval" joined by single spaces,
''' and Fit sizes the three columns to the parent's width.
''' </summary>
Public Class SimpleRuleMorePanel

    Public Sub Fit()
        If Me.Parent Is Nothing Then Exit Sub

        SuspendLayout()

        ' Example: a parent width of 520 gives Width 500 and boxes 193, 93 and 193 wide at x 2,
        ' 199 and 296; each column is 7 narrower than its share and starts 4 past the previous
        ' one.
        Width = Parent.Width - 20

        ValueTB.Width = Width * 0.4 - 7
        OperatorCB.Width = Width * 0.2 - 7
        EvalTB.Width = Width * 0.4 - 7

        ValueTB.Location = New Point(2, ValueTB.Location.Y)
        OperatorCB.Location = New Point((ValueTB.Location.X + ValueTB.Width + 4), OperatorCB.Location.Y)
        EvalTB.Location = New Point((OperatorCB.Location.X + OperatorCB.Width + 4), EvalTB.Location.Y)

        ResumeLayout()
    End Sub

    Public Function GetConditional() As Tuple(Of String, String)
        ' Both combo boxes need a selection, since SelectedItem.ToString is called on each.
        Dim logic As String = LogicCB.SelectedItem.ToString.Trim
        Dim condition As String = ValueTB.Text.Trim + " " +
            OperatorCB.SelectedItem.ToString.Trim + " " +
            EvalTB.Text.Trim

        Return New Tuple(Of String, String)(logic, condition)
    End Function

    Public Sub LoadConditionalParts(ByVal logicop As String, ByVal value As String, ByVal op As String, ByVal eval As String)

        ' Re-enabled and shown because the single-expression overload disables and hides these
        ' when no operator is found.
        OperatorCB.Enabled = True
        EvalTB.Enabled = True
        OperatorCB.Visible = True
        EvalTB.Visible = True

        ' Upper-casing lets "and" or "or" match the items added in the constructor.
        LogicCB.SelectedItem = logicop.ToUpper()
        ValueTB.Text = value
        OperatorCB.SelectedItem = op
        EvalTB.Text = eval
        ' Fit restores the three-column layout that the no-operator case replaced.
        Fit()
    End Sub

    ''' <summary>
    ''' Finds the first comparison operator of a condition and returns its index, or -1 (with op
    ''' "") when there is none. "<" is tested before ">" and "=" so that "<=" and "<>" are found
    ''' as one operator; two-character operators are matched from their first character.
    ''' </summary>
    Public Shared Function FindOperator(ByVal expression As String, ByRef op As String) As Integer
        Dim i As Integer

        ' A "<" anywhere wins over an earlier ">" or "=", e.g. "a=b<c" yields index 3 and "<".
        If expression.Contains("<") Then

            i = expression.IndexOf("<")
            ' The length check keeps a trailing "<" from indexing past the end of the string.
            If i + 1 < expression.Length AndAlso expression(i + 1) = "=" Then
                op = "<="
            ElseIf i + 1 < expression.Length AndAlso expression(i + 1) = ">" Then
                op = "<>"
            Else
                op = "<"
            End If

        ElseIf expression.Contains(">") Then

            i = expression.IndexOf(">")
            If i + 1 < expression.Length AndAlso expression(i + 1) = "=" Then
                op = ">="
            Else
                op = ">"
            End If

        ElseIf expression.Contains("=") Then

            i = expression.IndexOf("=")
            op = "="

        Else

            i = -1
            op = ""

        End If

        Return i
    End Function

    Public Sub LoadConditionalParts(ByVal logicop As String, ByVal expression As String)
        Dim foundOperator As String = ""
        Dim operatorIndex As Integer = FindOperator(expression, foundOperator)

        If operatorIndex = -1 Then

            SuspendLayout()

            LogicCB.SelectedItem = logicop.ToUpper()
            ValueTB.Text = expression
            OperatorCB.Enabled = False
            EvalTB.Enabled = False
            OperatorCB.Visible = False
            EvalTB.Visible = False
            ' The value box takes the full width because the other two columns are hidden.
            ValueTB.Width = Width - 4
            ValueTB.Location = New Point(2, ValueTB.Location.Y)

            ResumeLayout()
        Else
            ' Assumes GetConditional's one-space format: for "Temp > 50" the index is 5, the value
            ' is the first 4 characters "Temp", and the eval is " 50", which GetConditional trims
            ' later.
            LoadConditionalParts(logicop, expression.Substring(0, Math.Max(operatorIndex - 1, 0)), foundOperator, expression.Substring(operatorIndex + foundOperator.Length, expression.Length - (operatorIndex + foundOperator.Length)))
        End If
    End Sub

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        LogicCB.Items.Add("AND")
        LogicCB.Items.Add("OR")
        LogicCB.Items.Add("XOR")

        ' Covers every operator that FindOperator can return, so LoadConditionalParts can select
        ' it.
        OperatorCB.Items.Add("=")
        OperatorCB.Items.Add("<>")
        OperatorCB.Items.Add("<=")
        OperatorCB.Items.Add(">=")
        OperatorCB.Items.Add("<")
        OperatorCB.Items.Add(">")

    End Sub

End Class
