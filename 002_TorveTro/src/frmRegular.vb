' Shows one FlexGraph, sized to the panel, as the panel's background image in a modal dialog, and
' replots it after GraphDesigner edits or a panel resize.
Imports System.Windows.Forms

Public Class frmRegular

    Private myGraph As FlexGraph

    Public Sub DisplayDialog(ByVal Graph As FlexGraph)
        myGraph = Graph
        myGraph.Size = pnlRegular.Size
        pnlRegular.BackgroundImage = myGraph.Plot
        myGraph.Refresh()
        Me.ShowDialog()
    End Sub

    Private Sub pnlRegular_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlRegular.MouseDoubleClick
        Dim frmDesigner As New GraphDesigner

        frmDesigner.Graph = myGraph
        ' The designer receives this same graph object, and once it closes the graph is refreshed
        ' and its plot reassigned so the panel shows its current state.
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
