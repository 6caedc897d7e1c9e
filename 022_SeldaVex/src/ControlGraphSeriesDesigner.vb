''' <summary>
''' Edits one graph series in a modal dialog. Display stores the series in workingseries, fills the
''' controls and the formula list from its inner graph series, fills the combo boxes from enum
''' values, and then shows the form. Adding, removing and editing formulas changes the series at
''' once. The other settings are written back only when OK is clicked, and Cancel only sets the
''' dialog result. The combo boxes must be filled before their SelectedIndex is set, so
''' SetupComboBoxes adds the items and then selects them.
''' </summary>
Public Class ControlGraphSeriesDesigner

#Region "Display"
    ''' <summary>
    ''' Every handler reads and writes the series through this field, so Display must set it before
    ''' the form is shown.
    ''' </summary>
    Public workingseries As BeltadorGraphControl.ControlGraphSeries
    ''' <summary>
    ''' The value returned is the DialogResult that the OK or Cancel handler sets, or Cancel if the
    ''' form is closed another way.
    ''' </summary>
    Public Overloads Function Display(ByRef s As BeltadorGraphControl.ControlGraphSeries) As Windows.Forms.DialogResult
        workingseries = s
        LoadSeries()
        LoadFormula()
        SetupComboBoxes()
        Return MyBase.ShowDialog()
    End Function
    Private Sub LoadSeries()
        Dim series As TorveTro.BeltadorGraphSeries = workingseries.graphseries
        SeriesNameTB.Text = workingseries.name
        ' Loading also copies the wrapper's name onto the inner series, so the two names match
        ' before any edit.
        series.Name = workingseries.name
        GraphFontLabel.Font = series.Font
        GraphLabelColorPanel.BackColor = series.Color

        LabelScaleCB.Checked = series.LabelScale
        ConnectPointsCB.Checked = series.ConnectPoints

        ' A NumericUpDown throws if Value is set outside its Minimum and Maximum, so a stored size
        ' or scale limit beyond the designer's range stops the load here.
        PointSizeUD.Value = series.PointSize
        LineSizeUD.Value = series.LineSize

        XLabelTB.Text = series.XLabelText
        XTagTB.Text = workingseries.xtag
        XAutoScaleCB.Checked = series.AutoScaleX
        XScaleMaxUD.Value = series.XScaleMax
        XScaleMinUD.Value = series.XScaleMin

        YLogCB.Checked = series.YScaleLogarithmic

        YLabelTB.Text = series.YLabelText
        YTagTB.Text = workingseries.ytag
        AutoScaleYCB.Checked = series.AutoScaleY
        YScaleMaxUD.Value = series.YScaleMax
        YScaleMinUD.Value = series.YScaleMin

        DisableXScaleLabelCB.Checked = series.DisableXScaleLabels
        DisableYScaleLabelCB.Checked = series.DisableYScaleLabels

        LastXBox.Checked = series.XEnabled
        LastYBox.Checked = series.YEnabled
        LastXText.Value = series.LastX
        LastYText.Value = series.LastY


        ' This clears only the local alias, not the series it pointed to.
        series = Nothing
    End Sub
    Private Sub LoadFormula()
        FormulaLV.Items.Clear()
        ' Each row shows the formula text, the colour name and the line size, and Tag keeps the
        ' formula object so that remove and edit can pass it back to the series.
        For Each f As TorveTro.BeltadorGraphFormula In workingseries.graphseries.Formulas
            Dim lvi As New ListViewItem(f.Formula)
            lvi.SubItems.Add(f.Color.Name)
            lvi.SubItems.Add(CStr(f.LineSize))
            lvi.Tag = f
            FormulaLV.Items.Add(lvi)
        Next
    End Sub
    Private Sub SetupComboBoxes()
        ' Values are added in enum declaration order, and the selections below treat an enum value
        ' as a list position, so a stored value of 2 selects the third item.
        For Each BeltadorGraphLabelOrientation In System.Enum.GetValues(GetType(TorveTro.BeltadorGraphSeries.LabelOrientation))
            XLabelOrientationCB.Items.Add(BeltadorGraphLabelOrientation)
            YLabelOrientationCB.Items.Add(BeltadorGraphLabelOrientation)
        Next
        For Each o In System.Enum.GetValues(GetType(TorveTro.BeltadorGraphSeries.LabelPostion))
            XLabelPositionCB.Items.Add(o)
            YLabelPositionCB.Items.Add(o)
            XScalePostionCombo.Items.Add(o)
            YScalePositionCombo.Items.Add(o)
        Next

        For Each o In System.Enum.GetValues(GetType(TorveTro.BeltadorGraphSeries.PointShapes))
            PointShapeCombo.Items.Add(o)
        Next
        XLabelOrientationCB.SelectedIndex = workingseries.graphseries.XLabelOrientation
        YLabelOrientationCB.SelectedIndex = workingseries.graphseries.YLabelOrientation
        YLabelPositionCB.SelectedIndex = workingseries.graphseries.YLabelPosition
        XLabelPositionCB.SelectedIndex = workingseries.graphseries.XLabelPostion

        XScalePostionCombo.SelectedIndex = workingseries.graphseries.XScaleLabelPosition
        YScalePositionCombo.SelectedIndex = workingseries.graphseries.YScaleLabelPosition
        PointShapeCombo.SelectedIndex = workingseries.graphseries.PointShape
    End Sub
#End Region


#Region "Controls"
    Private Sub GraphLabelColorButton_Click(sender As Object, e As EventArgs) Handles GraphLabelColorButton.Click
        ' The colour panel's BackColor holds the chosen colour until OK copies it into the series.
        ColorDialog1.Color = GraphLabelColorPanel.BackColor
        If ColorDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            GraphLabelColorPanel.BackColor = ColorDialog1.Color
        End If
    End Sub

    Private Sub GraphFontButton_Click(sender As Object, e As EventArgs) Handles GraphFontButton.Click
        FontDialog1.Font = GraphFontLabel.Font
        If FontDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            GraphFontLabel.Font = FontDialog1.Font
        End If

    End Sub
    Private Sub AddFormulaButton_Click(sender As Object, e As EventArgs) Handles AddFormulaButton.Click
        ' A new formula starts as "[x] * [x]" in black with line size 2, and it goes into the
        ' series at once, so Cancel does not take it back out.
        Dim Formula As String = "[x] * [x]"
        Dim fcolor As Color = Color.Black
        Dim flinesize As Integer = 2
        workingseries.graphseries.AddFormula(Formula, fcolor, flinesize)
        LoadFormula()
    End Sub
    Private Sub XAutoScaleCB_CheckedChanged(sender As Object, e As EventArgs) Handles XAutoScaleCB.CheckedChanged
        ' While auto scale is on, the manual limits are locked, but OK still writes their values
        ' to the series.
        If XAutoScaleCB.Checked Then
            XScaleMaxUD.Enabled = False
            XScaleMinUD.Enabled = False
        Else
            XScaleMaxUD.Enabled = True
            XScaleMinUD.Enabled = True
        End If
    End Sub
    Private Sub YAutoScaleCB_CheckedChanged(sender As Object, e As EventArgs) Handles AutoScaleYCB.CheckedChanged
        If AutoScaleYCB.Checked Then
            YScaleMaxUD.Enabled = False
            YScaleMinUD.Enabled = False
        Else
            YScaleMaxUD.Enabled = True
            YScaleMinUD.Enabled = True
        End If

    End Sub
    Private Sub RemoveFormulaButton_Click(sender As Object, e As EventArgs) Handles RemoveFormulaButton.Click
        If FormulaLV.SelectedItems.Count > 0 Then
            ' Each selected row's Tag formula is removed, and the list is rebuilt once after the
            ' loop.
            For Each LVI As ListViewItem In FormulaLV.SelectedItems
                workingseries.graphseries.RemoveFormula(LVI.Tag)
            Next
            LoadFormula()
        End If
    End Sub
    ''' <summary>
    ''' Combo selections are stored as their index, which is the reverse of the index-as-enum-value
    ''' rule used when loading.
    ''' </summary>
    Private Sub OkButton_Click(sender As Object, e As EventArgs) Handles OkButton.Click
        workingseries.name = SeriesNameTB.Text
        workingseries.xtag = XTagTB.Text
        workingseries.ytag = YTagTB.Text
#Region "Graph X Scale"
        With workingseries.graphseries
            .XLabelText = XLabelTB.Text
            .AutoScaleX = XAutoScaleCB.Checked
            .XScaleMax = XScaleMaxUD.Value
            .XScaleMin = XScaleMinUD.Value
            .XLabelPostion = XLabelPositionCB.SelectedIndex
            .XLabelOrientation = XLabelOrientationCB.SelectedIndex


            .YLabelText = YLabelTB.Text
            .AutoScaleY = AutoScaleYCB.Checked
            .YScaleMax = YScaleMaxUD.Value
            .YScaleMin = YScaleMinUD.Value
            .YLabelPosition = YLabelPositionCB.SelectedIndex
            .YLabelOrientation = YLabelOrientationCB.SelectedIndex

            .YScaleLogarithmic = YLogCB.Checked
            .ConnectPoints = ConnectPointsCB.Checked
            .LabelScale = LabelScaleCB.Checked
            .Font = GraphFontLabel.Font
            .Color = GraphLabelColorPanel.BackColor

            .PointSize = PointSizeUD.Value
            .LineSize = LineSizeUD.Value

            .DisableYScaleLabels = DisableYScaleLabelCB.Checked
            .DisableXScaleLabels = DisableXScaleLabelCB.Checked

            .PointShape = PointShapeCombo.SelectedIndex

            .XScaleLabelPosition = XScalePostionCombo.SelectedIndex
            .YScaleLabelPosition = YScalePositionCombo.SelectedIndex

            .XEnabled = LastXBox.Checked
            .YEnabled = LastYBox.Checked
            .LastX = LastXText.Value
            .LastY = LastYText.Value

        End With

#End Region
        ' Setting DialogResult closes the modal form, and the value becomes Display's return.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub
    Private Sub CancelButton_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub
    Private Sub FormulaLV_DoubleClick(sender As Object, e As EventArgs) Handles FormulaLV.DoubleClick
        Dim formuladesigner As New ControlGraphSeriesFormulaDesigner
        ' Only the first selected row is edited. On OK the old formula object is removed and the
        ' designer's workingformula is added in its place.
        If formuladesigner.Display(FormulaLV.SelectedItems(0).Tag) = Windows.Forms.DialogResult.OK Then
            workingseries.graphseries.RemoveFormula(FormulaLV.SelectedItems(0).Tag)
            workingseries.graphseries.AddFormula(formuladesigner.workingformula)
        End If
        ' The list is rebuilt on both OK and Cancel, so it always matches the series afterwards.
        formuladesigner.Dispose()
        LoadFormula()
    End Sub
    Private Sub YLogCB_CheckedChanged(sender As Object, e As EventArgs) Handles YLogCB.CheckedChanged
        ' A log scale cannot reach zero, so the minimum is set to 1 and locked, and auto scale is
        ' unchecked and disabled. Unchecking it can raise the auto-scale handler above.
        If YLogCB.Checked Then
            YScaleMaxUD.Enabled = True
            YScaleMinUD.Enabled = False
            AutoScaleYCB.Enabled = False
            AutoScaleYCB.Checked = False
            YScaleMaxUD.Value = 1000000  'default Max for log
            YScaleMinUD.Value = 1        'default min for log (canot be less than or equal to 0
        Else
            ' Leaving log mode unlocks the controls but keeps the 1 to 1000000 limits it set.
            AutoScaleYCB.Enabled = True
            YScaleMinUD.Enabled = True
        End If
    End Sub

    Private Sub LastXBox_CheckedChanged(sender As Object, e As EventArgs) Handles LastXBox.CheckedChanged
        ' The last-X value can be edited only while its box is checked.
        LastXText.Enabled = LastXBox.Checked
    End Sub

    Private Sub LastYBox_CheckedChanged(sender As Object, e As EventArgs) Handles LastYBox.CheckedChanged
        LastYText.Enabled = LastYBox.Checked
    End Sub
#End Region

End Class
