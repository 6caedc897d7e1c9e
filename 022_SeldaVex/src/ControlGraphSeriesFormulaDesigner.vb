''' <summary>
''' A modal dialog that shows a formula object's text, line size and colour for editing, and writes
''' the edits back into that same object only when OK is pressed.
''' </summary>
Public Class ControlGraphSeriesFormulaDesigner
    Public workingformula As TorveTro.BeltadorGraphFormula
    ''' <summary>
    ''' The formula is kept in workingformula so OkButton_Click can update it in place, and the
    ''' caller learns from the returned result whether it changed.
    ''' </summary>
    Public Function Display(ByRef f As TorveTro.BeltadorGraphFormula) As System.Windows.Forms.DialogResult
        workingformula = f
        TextBox1.Text = f.Formula
        NumericUpDown1.Value = f.LineSize
        GraphLabelColorPanel.BackColor = f.color
        Return Me.ShowDialog
    End Function
    Private Sub CancelButton_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        ' Setting DialogResult closes the modal form and ends ShowDialog in Display, leaving the
        ' formula untouched.
        DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub OkButton_Click(sender As Object, e As EventArgs) Handles OkButton.Click
        workingformula.Formula = TextBox1.Text
        workingformula.LineSize = NumericUpDown1.Value
        workingformula.Color = GraphLabelColorPanel.BackColor
        DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub GraphLabelColorButton_Click(sender As Object, e As EventArgs) Handles GraphLabelColorButton.Click
        ' The picker starts from the current panel colour, and the chosen colour reaches the
        ' formula only when OK is pressed.
        ColorDialog1.Color = GraphLabelColorPanel.BackColor
        If ColorDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            GraphLabelColorPanel.BackColor = ColorDialog1.Color
        End If
    End Sub
End Class
