''' <summary>
''' The HMI's running figures (its internal SeldaVex tags: connection, messages, read and write
''' periods, response times), refreshed every second while the window is open.
''' </summary>
Public Class frmRunAnalytics
    Inherits Form

    Private ReadOnly lvFigures As New ListView With {.Dock = DockStyle.Fill, .View = View.Details, .FullRowSelect = True}
    Private WithEvents tmrRefresh As New Timer With {.Interval = 1000}

    Public Sub New()
        Text = "Run Analytics"
        Size = New Size(480, 360)
        lvFigures.Columns.Add("Name", 260)
        lvFigures.Columns.Add("Value", 180)
        Controls.Add(lvFigures)
        ShowFigures()
        tmrRefresh.Start()
    End Sub

    Private Sub ShowFigures() Handles tmrRefresh.Tick
        lvFigures.BeginUpdate()
        lvFigures.Items.Clear()
        For Each t As AlveZa.Components.Tags.Tag In TagHandler.GetInstance.Taglist.TagGroups("SeldaVex").Tags.Values
            lvFigures.Items.Add(New ListViewItem({t.Name, Convert.ToString(t.Value)}))
        Next
        lvFigures.EndUpdate()
    End Sub

    Protected Overrides Sub OnFormClosed(e As FormClosedEventArgs)
        tmrRefresh.Dispose()
        MyBase.OnFormClosed(e)
    End Sub

End Class
