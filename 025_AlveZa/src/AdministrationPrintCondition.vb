' Edits the condition rows that belong to one parent row, in a modal dialog. DisplayDialog must
' run first: it picks the child table and the parent id column from the parent's table name, and
' loads the matching rows into the list view. Each list item's Tag holds its DataRow, so the
' button handlers change the parent's DataSet directly through those tags and the fields set
' there. A source combo, filled from either tags or environment items, supplies values to insert
' at the cursor.
Imports System.Windows.Forms
Imports AlveZa.Global
Imports DataservAnalytics
Imports MibeNix

Public Class AdministrationPrintCondition
    Private dsEnvironment As DataSet
    Private dsTags As DataSet
    ''' <summary>
    ''' Passed to the expression designer as it stands; nothing in this class assigns it.
    ''' </summary>
    Public Shared parse As Func(Of String, Object)

    ''' <summary>
    ''' These four fields are set by DisplayDialog, and the add and delete handlers depend on them.
    ''' </summary>
    Private sColumnName As String = ""
    Private dtTable As DataTable = Nothing
    Private sIDColumn As String = ""
    Private sID As String = ""

    Public Sub DisplayDialog(ByVal dsTags As DataSet, ByVal dsEnvironment As DataSet, ByVal drParent As DataRow)
        Me.dsTags = dsTags
        Me.dsEnvironment = dsEnvironment

        ' Determine the table and the id that we're editing
        Select Case drParent.Table.TableName
            Case "PRINTLINK"
                dtTable = drParent.Table.DataSet.Tables("PRINTCONDITION")
                sIDColumn = "PRINTLINK_Id"
                ' The id is kept as text because it is spliced into the Select filter, and cmdAdd
                ' parses it back to an Integer.
                sID = drParent.Item(sIDColumn)
                sColumnName = "condition"

            Case "FILETEMPLATE"
                dtTable = drParent.Table.DataSet.Tables("FILESAVECONDITION")
                sIDColumn = "FILETEMPLATE_Id"
                sID = drParent.Item(sIDColumn)
                sColumnName = "condition"

            Case Else
                ' Any other parent table fails here, before the dialog opens.
                Throw New NotImplementedException("Table '" & drParent.Table.TableName & "' has not been implemented for print conditions.")
        End Select

        ' Find all of the rows that match the condition
        For Each dr As DataRow In dtTable.Select(sIDColumn & "=" & sID)
            ' The Tag links the item to its row, which the apply, delete and selection handlers
            ' rely on.
            lvConditions.Items.Add(dr(sColumnName)).Tag = dr
        Next

        ' Show the user the screen to edit conditions
        ShowDialog()
    End Sub

    Private Sub cmdFillTags_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFillTags.Click
        FillTags()
    End Sub

    Private Sub cmdFillEnvironment_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFillEnvironment.Click
        FillEnvironment()
    End Sub

    Private Sub FillEnvironment()
        Functions.FillObjectCombo(cboSource, dsEnvironment.Tables("ENVIRONMENTITEM").Select, "not a value")
    End Sub

    Private Sub FillTags()
        Functions.FillObjectCombo(cboSource, dsTags.Tables("TAG").Select, "still not a thing")
    End Sub

    Private Sub lvConditions_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvConditions.SelectedIndexChanged
        ' Show the selected text in the edit box
        If lvConditions.SelectedItems.Count = 1 Then
            ' This reads "condition" by name rather than through sColumnName; both supported cases
            ' set sColumnName to that same name.
            txtEditCondition.Text = CType(lvConditions.SelectedItems(0).Tag, DataRow).Item("condition")
        Else
            txtEditCondition.Text = ""
        End If
    End Sub

    Private Sub cmdApply_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdApply.Click
        If lvConditions.SelectedItems.Count = 1 Then
            CType(lvConditions.SelectedItems(0).Tag, DataRow).Item("condition") = txtEditCondition.Text
            lvConditions.SelectedItems(0).SubItems(0).Text = txtEditCondition.Text
        End If
    End Sub

    Private Sub cmdDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDelete.Click
        ' The loop runs backwards because removing an item also shrinks SelectedItems, so walking
        ' forwards would skip items or run past the end.
        For i As Integer = (lvConditions.SelectedItems.Count - 1) To 0 Step -1
            dtTable.Rows.Remove(CType(lvConditions.SelectedItems(i).Tag, DataRow))
            lvConditions.Items.Remove(lvConditions.SelectedItems(i))
        Next
    End Sub

    Private Sub cmdAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
        Dim dr As DataRow = dtTable.NewRow

        ' Fill the main link id 
        dr(sIDColumn) = Integer.Parse(sID)
       
        Dim sCondition As String = txtEditCondition.Text

        ' A leading "IIF" is stripped by dropping four characters at the front and one at the end,
        ' so "IIF(a,b,c)" (length 10) becomes Substring(4, 5), which is "a,b,c".
        If sCondition.StartsWith("IIF") Then
            sCondition = sCondition.Substring(4, sCondition.Length - 5)
            txtEditCondition.Text = sCondition
        End If

        ' Fill the condition
        dr(sColumnName) = If(txtEditCondition.Text = "", "LITERAL::1=LITERAL::1,LITERAL::TRUE,LITERAL::FALSE", txtEditCondition.Text)
        ' An empty box has received the default literal condition above, and the box is refreshed
        ' to show the text that was stored.
        txtEditCondition.Text = dr(sColumnName)

        ' Add the row to the table
        dtTable.Rows.Add(dr)
        lvConditions.Items.Add(txtEditCondition.Text).Tag = dr
    End Sub

    Private Sub cmdInsert_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdInsert.Click
        ' Any failure, such as having no combo item selected, is swallowed and leaves the text
        ' unchanged.
        Try
            ' Get the selected value
            Dim sTemp As String = CType(cboSource.SelectedItem, ObjectComboItem).Value

            ' Get the position in the string to insert
            Dim iPos As Integer = txtEditCondition.SelectionStart

            ' With the text "ab", the caret at 1 and the value "X", the text becomes "aXb" and the
            ' caret moves to 2.
            txtEditCondition.Text = txtEditCondition.Text.Insert(iPos, sTemp)
            txtEditCondition.SelectionStart = iPos + sTemp.Length
        Catch ex As Exception

        End Try
    End Sub

    Private Sub OpenExpressionDesignerToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OpenExpressionDesignerToolStripMenuItem.Click
        Dim expr As String = txtEditCondition.Text
        ' This wrapping is the reverse of the stripping in cmdAdd. The designer opens without a
        ' modal wait, and this handler writes nothing back from it.
        If expr.StartsWith("IIF") = False Then
            expr = String.Format("IIF({0})", expr)
        End If
        Dim ed As New ExpressionDesigner(expr, parse)
        ed.Show()
    End Sub

    Private Sub AdministrationPrintCondition_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' On load, the form's title text is reported to the Analytics instance.
        Analytics.Instance.Form(Text)
    End Sub
End Class
