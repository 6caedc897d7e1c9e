''' <summary>
''' A modal editor for a BeltadorGraphControl's trigger tags, label, fonts, colours, grid marks and
''' series. Display copies the graph's current values into the form's controls and returns the
''' result of ShowDialog. The picker buttons only change the preview labels and panels.
''' OkButton_Click writes every value back to the graph and calls UpdateBackground. Series are
''' handled differently: add, edit and remove act on the graph at once, so Cancel does not undo
''' them.
''' </summary>
Public Class BeltadorGraphControlDesigner
    ''' <summary>
    ''' The graph being edited, shared by every handler; Display must set it before the form is
    ''' shown, or the handlers dereference Nothing.
    ''' </summary>
    Public workinggraph As BeltadorGraphControl = Nothing

    Public Function Display(ByRef graphcontrol As BeltadorGraphControl) As DialogResult
        workinggraph = graphcontrol
        GraphNameLabel.Text = workinggraph.Name
        ' Fills the series list before the rest, reading the same graph just assigned.
        Call LoadSeries()
        TriggerTagTB.Text = workinggraph.ActiveTag
        TriggerValueTB.Text = workinggraph.ActiveValue
        ClearTagTB.Text = workinggraph.ClearTag
        ClearValueTB.Text = workinggraph.ClearValue
        GraphLabelTB.Text = workinggraph.Graph.GraphLabel
        GraphFontLabel.Font = workinggraph.Graph.GraphFont
        ScaleFontLabel.Font = workinggraph.Graph.ScaleFont
        GraphLabelColorPanel.BackColor = workinggraph.Graph.GraphLabelColor
        GridColorPanel.BackColor = workinggraph.Graph.GridColor
        GraphBackgroundColorPanel.BackColor = workinggraph.Graph.GraphBackgroundColor
        ' A NumericUpDown throws if the value lies outside its Minimum and Maximum, so the graph's
        ' grid and precision values must fit the designer-set ranges.
        GridMarkXUpDown.Value = workinggraph.Graph.GridMarksX
        GridMarkYUpDown.Value = workinggraph.Graph.GridMarksY
        ScalePrecisionUpDown.Value = workinggraph.Graph.ScalePrecision
        ' The OK and Cancel handlers set DialogResult, which closes the modal form and becomes
        ' this return value.
        Return Me.ShowDialog()
    End Function

    Private Sub LoadSeries()
        If workinggraph IsNot Nothing Then
            ' Clearing first lets every add, edit and remove call this again without duplicating
            ' rows.
            SeriesLV.Items.Clear()
            If workinggraph.Series IsNot Nothing Then
                For Each series In workinggraph.Series
                    Dim lvi As New ListViewItem(series.name)
                    lvi.SubItems.Add(series.xtag)
                    lvi.SubItems.Add(series.ytag)
                    ' The row keeps a reference to the series object itself, so edit and remove
                    ' hand that same object back to the graph.
                    lvi.Tag = series
                    SeriesLV.Items.Add(lvi)
                Next
            End If
        End If
    End Sub

    Private Sub AddSeriesButton_Click(sender As Object, e As EventArgs) Handles AddSeriesButton.Click
        ' The series joins the graph straight away, not when OK is pressed.
        workinggraph.AddSeries("New Series", "", "", New TorveTro.BeltadorGraphSeries)
        Call LoadSeries()
    End Sub

    Private Sub EditSeries(sender As Object, e As EventArgs) Handles SeriesLV.DoubleClick
        Dim d As New ControlGraphSeriesDesigner
        Dim dresult = d.Display(SeriesLV.SelectedItems(0).Tag)
        If dresult = DialogResult.OK Then
            ' Replaces the original with the child designer's working copy. SelectedItems(0) still
            ' points at the original because the list is not rebuilt until after this block.
            workinggraph.RemoveSeries(SeriesLV.SelectedItems(0).Tag)
            workinggraph.AddSeries(d.workingseries)
        End If
        ' The child form is disposed only after its workingseries has been read.
        d.Dispose()
        Call LoadSeries()
    End Sub

    Private Sub GraphFontButton_Click(sender As Object, e As EventArgs) Handles GraphFontButton.Click
        ' Seeding the dialog with the current font means the label only changes when the user
        ' confirms.
        FontDialog1.Font = GraphFontLabel.Font
        If FontDialog1.ShowDialog() = DialogResult.OK Then
            GraphFontLabel.Font = FontDialog1.Font
        End If
    End Sub

    Private Sub ScaleFontButton_Click(sender As Object, e As EventArgs) Handles ScaleFontButton.Click
        FontDialog1.Font = ScaleFontLabel.Font
        If FontDialog1.ShowDialog() = DialogResult.OK Then
            ScaleFontLabel.Font = FontDialog1.Font
        End If
    End Sub

    Private Sub GraphLabelColorButton_Click(sender As Object, e As EventArgs) Handles GraphLabelColorButton.Click
        ColorDialog1.Color = GraphLabelColorPanel.BackColor
        If ColorDialog1.ShowDialog() = DialogResult.OK Then
            GraphLabelColorPanel.BackColor = ColorDialog1.Color
        End If
    End Sub

    Private Sub GridColorButton_Click(sender As Object, e As EventArgs) Handles GridColorButton.Click
        ColorDialog1.Color = GridColorPanel.BackColor
        If ColorDialog1.ShowDialog() = DialogResult.OK Then
            GridColorPanel.BackColor = ColorDialog1.Color
        End If
    End Sub

    Private Sub RemoveSeriesButton_Click(sender As Object, e As EventArgs) Handles RemoveSeriesButton.Click
        If SeriesLV.SelectedItems.Count > 0 Then
            ' Removing from the graph inside the loop is fine because the ListView rows stay until
            ' LoadSeries rebuilds them afterwards.
            For Each lvi As ListViewItem In SeriesLV.SelectedItems
                workinggraph.RemoveSeries(CType(lvi.Tag, BeltadorGraphControl.ControlGraphSeries))
            Next
            LoadSeries()
        End If
    End Sub

    Private Sub OkButton_Click(sender As Object, e As EventArgs) Handles OkButton.Click
        ' Every field on the form is written back only here, so Cancel leaves them unchanged on
        ' the graph.
        workinggraph.ActiveTag = TriggerTagTB.Text
        workinggraph.ActiveValue = TriggerValueTB.Text
        workinggraph.ClearTag = ClearTagTB.Text
        workinggraph.ClearValue = ClearValueTB.Text
        workinggraph.Graph.GraphLabel = GraphLabelTB.Text
        workinggraph.Graph.GraphFont = GraphFontLabel.Font
        workinggraph.Graph.ScaleFont = ScaleFontLabel.Font
        workinggraph.Graph.GraphLabelColor = GraphLabelColorPanel.BackColor
        workinggraph.Graph.GridColor = GridColorPanel.BackColor
        workinggraph.Graph.GraphBackgroundColor = GraphBackgroundColorPanel.BackColor
        workinggraph.Graph.GridMarksX = GridMarkXUpDown.Value
        workinggraph.Graph.GridMarksY = GridMarkYUpDown.Value
        workinggraph.Graph.ScalePrecision = ScalePrecisionUpDown.Value
        ' Runs after all properties are assigned, so the redraw uses the new values.
        workinggraph.UpdateBackground()
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub CancelButton_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub GraphBackgroundColorButton_Click(sender As Object, e As EventArgs) Handles GraphBackgroundColorButton.Click
        ColorDialog1.Color = GraphBackgroundColorPanel.BackColor
        If ColorDialog1.ShowDialog() = DialogResult.OK Then
            GraphBackgroundColorPanel.BackColor = ColorDialog1.Color
        End If
    End Sub
End Class
