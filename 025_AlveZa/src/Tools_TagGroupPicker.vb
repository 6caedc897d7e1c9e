Public Class Tools_TagGroupPicker
    Inherits System.Windows.Forms.Form

    Public Event TagGroupSelected(ByVal sender As Object, ByVal dr As DataRow)

    ''' <summary>
    ''' The caller must handle TagGroupSelected before calling this: in the modal case ShowDialog
    ''' blocks until the window closes, and selections are raised while it is still open.
    ''' </summary>
    Public Sub DisplayDialog(ByVal dsTagGroupDataset As DataSet)

        lvGroups.Items.Clear()

        '1. Need to populate the list based upon the passed dataset
        For x As Integer = 0 To dsTagGroupDataset.Tables("TAGGROUP").Rows.Count - 1
            AddTagGroupListviewItem(dsTagGroupDataset.Tables("TAGGROUP").Rows(x))
        Next

        '2. Now, we need to either set the parent, and show it as a modeless form, or show it as a modal dialog

        If (System.Windows.Forms.Application.OpenForms.Item(0).IsMdiContainer = True) Then 'parented dialog
            Me.MdiParent = System.Windows.Forms.Application.OpenForms.Item(0)
            Me.Show()
        Else
            Me.ShowDialog()     'non-parented dialog
        End If

    End Sub

    Private Sub AddTagGroupListviewItem(ByVal dr As DataRow)
        Dim lvi As ListViewItem
        lvi = lvGroups.Items.Add(dr("GroupName"))
        ' The whole row is kept in Tag so the event returns the full record, not just the name.
        lvi.Tag = dr
    End Sub

    Private Sub lvGroups_MouseDoubleClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles lvGroups.MouseDoubleClick
        If Me.lvGroups.SelectedItems.Count = 1 Then
            RaiseEvent TagGroupSelected(Me, Me.lvGroups.SelectedItems.Item(0).Tag)
        End If
    End Sub

End Class
