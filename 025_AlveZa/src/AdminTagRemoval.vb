''' <summary>
''' Lists the tags that the controller does not hold ({name, group} each); the ones left checked
''' are removed from the tag table and the tag editor's list is filled again.
''' </summary>
Public Class AdminTagRemoval
    Inherits Form

    Private ReadOnly dtTags As DataTable
    Private adminTag As AdministrationTag
    Private ReadOnly lvRemovals As New ListView With {.Dock = DockStyle.Fill, .View = View.Details, .CheckBoxes = True, .FullRowSelect = True}
    Private WithEvents cmdRemove As New Button With {.Text = "Remove Checked Tags", .Dock = DockStyle.Bottom}

    Public Sub New(ByVal removals As List(Of String()), ByVal tags As DataTable)
        dtTags = tags
        Text = "Tags Not Found In The PLC"
        Size = New Size(480, 400)
        lvRemovals.Columns.Add("Tag", 280)
        lvRemovals.Columns.Add("Group", 160)
        For Each removal As String() In removals
            lvRemovals.Items.Add(New ListViewItem(removal) With {.Checked = True})
        Next
        Controls.Add(lvRemovals)
        Controls.Add(cmdRemove)
    End Sub

    Public Sub SetAdminTag(ByVal admin As AdministrationTag)
        adminTag = admin
    End Sub

    Private Sub cmdRemove_Click(sender As Object, e As EventArgs) Handles cmdRemove.Click
        For Each lvi As ListViewItem In lvRemovals.CheckedItems
            For Each dr As DataRow In dtTags.Select("Name='" & lvi.SubItems(0).Text.Replace("'", "''") & "' AND GroupName='" & lvi.SubItems(1).Text.Replace("'", "''") & "'")
                dtTags.Rows.Remove(dr)
            Next
        Next
        If adminTag IsNot Nothing Then adminTag.LoadTags()
        Close()
    End Sub
End Class
