' A modal picker that lists the data sources with their enabled and connected states and shows the
' selected source's values in a monitor control. It copies the monitor's selected tag into the
' full-tag text box. Callers read SelectedAlias and SelectedTag after Display returns OK.
Imports DrameLix.DataSource

Public Class AliasTagPicker

    ''' <summary>
    ''' Both stay empty unless Done is clicked.
    ''' </summary>
    Public SelectedAlias As String = ""
    Public SelectedTag As String = ""

    Public Function Display() As DialogResult
        For Each ds As DataSource In DataSourceManager.getInstance.DataSources
            ' Rows are keyed by source name, so calling Display again updates the existing rows
            ' instead of duplicating them.
            If (lvDataSources.Items(ds.Name) Is Nothing) Then
                Dim item As New ListViewItem(ds.Name)
                item.Name = ds.Name
                item.SubItems.Add(CStr(ds.Enabled))
                item.SubItems.Add(CStr(ds.Connected))
                ' The Tag keeps the DataSource so the selection handler can hand it to the
                ' monitor.
                item.Tag = ds
                lvDataSources.Items.Add(item)
            Else
                lvDataSources.Items(ds.Name).SubItems(1).Text = CStr(ds.Enabled)
                lvDataSources.Items(ds.Name).SubItems(2).Text = CStr(ds.Connected)
            End If
            lvDataSources.Update()
        Next
        ' Blocks until the dialog closes and returns the result it was closed with.
        Return Me.ShowDialog
    End Function

    ''' <summary>
    ''' DoneBtn has DialogResult OK, so the form closes after this copies the values; on Cancel both
    ''' keep their prior values.
    ''' </summary>
    Private Sub DoneBtn_Click(sender As Object, e As EventArgs) Handles DoneBtn.Click
        Me.SelectedAlias = Me.AliasTB.Text
        Me.SelectedTag = FullTagTB.Text
    End Sub

    Private Sub lvDataSources_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvDataSources.SelectedIndexChanged
        ' The selection event also fires when items are deselected, so an empty selection is
        ' ignored.
        If (lvDataSources.SelectedItems.Count > 0) Then
            DataSourcePLCValueMonitor1.DataSource = CType(lvDataSources.SelectedItems(0).Tag, DataSource)
        End If
    End Sub

    Private Sub DataSourcePLCValueMonitor1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles DataSourcePLCValueMonitor1.SelectedIndexChanged
        ' The text box is overwritten only when the monitor has a tag selected, so anything typed
        ' by hand is kept otherwise.
        If (Not Me.DataSourcePLCValueMonitor1.GetSelectedTagsTag Is Nothing) Then
            FullTagTB.Text = Me.DataSourcePLCValueMonitor1.GetSelectedTagsTag
        End If
    End Sub
End Class
