''' <summary>
''' Lists the rows of a DataSet's "Table" table by Name and raises TableSelected with the DataRow
''' the user double-clicks; DisplayDialog fills the list, then shows the form.
''' </summary>
Public Class Tools_TablePicker
    Inherits System.Windows.Forms.Form

    Public Event TableSelected(ByVal sender As Object, ByVal dr As DataRow)

    Public Sub DisplayDialog(ByVal dsTable As DataSet)

        lvTable.Items.Clear()

        For x As Integer = 0 To dsTable.Tables("Table").Rows.Count - 1
            AddTableListviewItem(dsTable.Tables("Table").Rows(x))
        Next

        ' If the first open form is an MDI container, the picker opens as its modeless child and
        ' returns at once; otherwise ShowDialog blocks until the picker closes.
        If (System.Windows.Forms.Application.OpenForms.Item(0).IsMdiContainer = True) Then 'parented dialog
            Me.MdiParent = System.Windows.Forms.Application.OpenForms.Item(0)
            Me.Show()
        Else
            Me.ShowDialog()     'non-parented dialog
        End If

    End Sub

    Private Sub AddTableListviewItem(ByVal dr As DataRow)
        Dim lvi As ListViewItem
        lvi = lvTable.Items.Add(dr("Name"))
        ' The item keeps its whole row so the double-click handler can pass it back.
        lvi.Tag = dr
    End Sub

    Private Sub lvTable_MouseDoubleClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles lvTable.MouseDoubleClick
        If Me.lvTable.SelectedItems.Count = 1 Then
            RaiseEvent TableSelected(Me, Me.lvTable.SelectedItems.Item(0).Tag)
        End If
    End Sub

End Class
