Public Class Tools_TagPicker
    Inherits System.Windows.Forms.Form

    Public Event TagSelected(ByVal sender As Object, ByVal dr As DataRow)

    ''' <summary>
    ''' The dataset must hold a table named TAG. Subscribe to TagSelected first: in the modal case
    ''' this call returns only after the window closes.
    ''' </summary>
    Public Sub DisplayDialog(ByVal dsTaglistDataset As DataSet)

        lvTags.Items.Clear()

        '1. Need to populate the list based upon the passed dataset
        For x As Integer = 0 To dsTaglistDataset.Tables("TAG").Rows.Count - 1
            AddTagListviewItem(dsTaglistDataset.Tables("TAG").Rows(x))
        Next

        '2. Now, we need to either set the parent, and show it as a modeless form, or show it as a modal dialog

        If (System.Windows.Forms.Application.OpenForms.Item(0).IsMdiContainer = True) Then 'parented dialog
            Me.MdiParent = System.Windows.Forms.Application.OpenForms.Item(0)
            Me.Show()
        Else
            Me.ShowDialog()     'non-parented dialog
        End If

    End Sub

    Private Sub AddTagListviewItem(ByVal dr As DataRow)
        Dim lvi As ListViewItem
        lvi = lvTags.Items.Add(dr("Name"))
        lvi.SubItems.Add(dr("GroupName"))
        lvi.Tag = dr
    End Sub

    Private Sub lvTags_MouseDoubleClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles lvTags.MouseDoubleClick
        ' Exactly one row must be selected; with several selected, a double-click raises nothing.
        If Me.lvTags.SelectedItems.Count = 1 Then
            RaiseEvent TagSelected(Me, Me.lvTags.SelectedItems.Item(0).Tag)
        End If
    End Sub

End Class
