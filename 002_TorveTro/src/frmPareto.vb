' Shows a FlexGraph in a modal dialog, with its plot as the panel's background image and one list
' view row per data point. Double-clicking the panel opens GraphDesigner on the same graph and
' replots it, and resizing the panel replots it at the new size.
Imports System.Windows.Forms

Public Class frmPareto

    Private myGraph As FlexGraph

    Public Sub DisplayDialog(ByVal Graph As FlexGraph)
        myGraph = Graph
        myGraph.Size = pnlRegular.Size
        myGraph.Refresh()
        pnlRegular.BackgroundImage = myGraph.Plot
        Dim Count As Integer
        ' Rows are read by index from series 0's first table, and series 1 is read at the same
        ' index, so series 1 needs at least as many rows as series 0.
        For Count = 0 To myGraph.Series(0).DataSource.Tables(0).Rows.Count - 1
            Dim LV As ListViewItem
            LV = lvErrors.Items.Add(myGraph.Series(0).DataSource.Tables(0).Rows(Count).Item("XCOL"))
            LV.SubItems.Add(myGraph.Series(0).DataSource.Tables(0).Rows(Count).Item("YCOL"))
            LV.SubItems.Add(myGraph.Series(1).DataSource.Tables(0).Rows(Count).Item("YCOL"))
            ' A database null in MESSAGE is shown as the text [NULL].
            LV.SubItems.Add(If(myGraph.Series(0).DataSource.Tables(0).Rows(Count).Item("MESSAGE") Is DBNull.Value, "[NULL]", myGraph.Series(0).DataSource.Tables(0).Rows(Count).Item("MESSAGE")))
        Next

        Me.ShowDialog()
    End Sub

    Private Sub pnlRegular_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlRegular.MouseDoubleClick
        Dim frmDesigner As New GraphDesigner

        frmDesigner.Graph = myGraph
        frmDesigner.ShowDialog()
        myGraph.Refresh()
        pnlRegular.BackgroundImage = myGraph.Plot
    End Sub

    Private Sub pnlRegular_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlRegular.Resize
        Try
            myGraph.Size = pnlRegular.Size
            myGraph.Refresh()
            pnlRegular.BackgroundImage = myGraph.Plot
        Catch ex As Exception
            'Do Nothing
        End Try
    End Sub
End Class
