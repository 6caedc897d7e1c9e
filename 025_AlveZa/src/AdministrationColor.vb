Imports DataservAnalytics.Analytics

Public Class AdministrationColor
    Private dsColor As DataSet = Nothing ' LookupColor table
    Private dsColor_Original As DataSet = Nothing
    Private sDataPath As String = ""

    ' <summary>This event indicates to other processes that the colors have been updated.  Update cached local existing colors.</summary>
    Public Event ColorsUpdated(ByVal sender As Object, ByVal dsColors As DataSet)

    Private Sub lvColor_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvColor.SelectedIndexChanged
        ' Deselecting also raises this event with no selection; the panels keep their last
        ' colours.
        If lvColor.SelectedItems.Count = 1 Then
            With CType(lvColor.SelectedItems(0).Tag, DataRow)
                ' Colours are stored as signed ARGB integers, alpha included; e.g. -16777216 is
                ' opaque black (&HFF000000).
                pnlBack.BackColor = Color.FromArgb(.Item("Background"))
                pnlFore.BackColor = Color.FromArgb(.Item("Foreground"))

                lblSample.BackColor = pnlBack.BackColor
                lblSample.ForeColor = pnlFore.BackColor
            End With
        End If
    End Sub

    ' <summary>Since only one of these forms could be active, use a single instance dataset that is applied to the listview.</summary>
    Public Sub DisplayForm(ByVal ds As DataSet, ByVal sDataPath As String)
        Me.sDataPath = sDataPath
        dsColor = ds.Copy()
        ' Snapshot taken before any edit. dsColor is a working copy of the caller's dataset, so
        ' edits stay local until saved; this copy is what the save passes as the original.
        dsColor_Original = dsColor.Copy()
        FillListView()
        Show()
    End Sub

    Private Sub FillListView()
        For Each dr As DataRow In dsColor.Tables("LookupColor").Rows
            AddColorToListView(dr)
        Next
    End Sub

    Private Sub AddColorToListView(ByVal dr As DataRow)
        ' Items are keyed by Name, so each colour name appears only once.
        If lvColor.Items.ContainsKey(dr("Name")) Then lvColor.Items.RemoveByKey(dr("Name"))
        With CType(lvColor.Items.Add(dr("Name")), ListViewItem)
            .Name = dr("Name")
            ' The item holds the live DataRow, so colour changes write straight into dsColor.
            .Tag = dr
            .ForeColor = Color.FromArgb(dr("Foreground"))
            .BackColor = Color.FromArgb(dr("Background"))
        End With
    End Sub

    ' Select the background color to use and then update the panel color, label color and the current listview item's background
    Private Sub cmdBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBack.Click
        ' UpdateViewAndRow reads SelectedItems(0), so nothing happens without exactly one
        ' selection.
        If lvColor.SelectedItems.Count = 1 Then
            With [Global].Functions.GetColorDialog()
                .Color = pnlBack.BackColor
                .AllowFullOpen = True
                .AnyColor = True
                .FullOpen = True
                .SolidColorOnly = False
                If .ShowDialog() = DialogResult.OK Then
                    pnlBack.BackColor = .Color
                    lblSample.BackColor = .Color
                    UpdateViewAndRow()
                End If
            End With
        End If
    End Sub

    ' Select the foreground color to use and then update the panel color, label color and the current listview item's foreground
    Private Sub cmdFore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFore.Click
        If lvColor.SelectedItems.Count = 1 Then
            With [Global].Functions.GetColorDialog()
                .Color = pnlFore.BackColor
                .AllowFullOpen = True
                .AnyColor = True
                .FullOpen = True
                .SolidColorOnly = False
                If .ShowDialog() = DialogResult.OK Then
                    pnlFore.BackColor = .Color
                    lblSample.ForeColor = .Color
                    UpdateViewAndRow()
                End If
            End With
        End If
    End Sub

    ' Update datarow and the listview
    Private Sub UpdateViewAndRow()
        With CType(lvColor.SelectedItems(0).Tag, DataRow)
            ' Both columns are written from the sample label, so the label must already hold the
            ' selected row's colours, as set on selection.
            .Item("Foreground") = lblSample.ForeColor.ToArgb()
            .Item("Background") = lblSample.BackColor.ToArgb()
            lvColor.SelectedItems(0).ForeColor = lblSample.ForeColor
            lvColor.SelectedItems(0).BackColor = lblSample.BackColor
        End With
    End Sub

    ' Write dataset
    Private Sub cmdAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAccept.Click
        ' Try to write file to disk... only if successful, update the global lookups
        [Global].Functions.WriteDatasetWithBackup(sDataPath, "LookupColor.xml", dsColor, dsColor_Original)
        ' Listeners get the same dataset instance that was edited, not a copy.
        RaiseEvent ColorsUpdated(Me, dsColor)
    End Sub

    Private Sub AdministrationColor_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Instance.Form(Text)
    End Sub
End Class
