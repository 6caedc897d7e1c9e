' Lets the user design a wire test as a grid and then builds it as display objects. On load, every
' tag from the tag handler is listed in two pickers, one feeding the preset list and one feeding
' the result list. The grid is drawn from the two wire counts, with a header row and column of
' text boxes and a check box in each inner cell, and is rebuilt when either count changes.
' Creating walks the grid in reading order and makes three kinds of objects. These are a titled
' container block, a label for each header cell, and a wire test multistate for each checked cell,
' which takes the next preset and result tag.
Imports AlveZa.Components.Tags
Imports AlveZa.Components.DisplayObjects

Public Class WireTestDesigner

    ''' <summary>
    ''' Headers are hidden on the two chosen-tag lists, and the pickers are filled before the grid
    ''' is first drawn.
    ''' </summary>
    Private Sub WireTestDesigner_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        lvPresetTags.HeaderStyle = ColumnHeaderStyle.None
        lvResultTags.HeaderStyle = ColumnHeaderStyle.None
        lvPresetTags.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
        lvResultTags.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
        LoadTagPicker()
        UpdateTableView()
    End Sub

    Private Sub LoadTagPicker()
        ' Index of the item added last; starting at -1 makes the first tag always show its group
        ' name.
        Dim lastTagGroup = -1
        For Each tg In TagHandler.GetInstance().GetAllTags()
            Dim tagString() As String = {}
            'If group already exists, add tags with blank groupname
            If lvTagList.Items.Count > 0 AndAlso lastTagGroup <> -1 Then
                ' A tag whose group matches the item just added gets a blank group cell, so a
                ' group name shows once per run of consecutive tags; a group that comes back after
                ' another group is named again.
                If CType(lvTagList.Items(lastTagGroup).Tag, Tag).GroupName = CType(tg, Tag).GroupName Then
                    tagString = {"", tg.Name}
                Else
                    tagString = {CType(tg, Tag).GroupName, tg.Name}
                End If
            Else
                tagString = {CType(tg, Tag).GroupName, tg.Name}
            End If
            'Add tag to both tag lists

            Dim itemTags As ListViewItem
            ' Each picker gets its own item, since a ListViewItem can belong to only one ListView;
            ' both items carry the same tag object in Tag.
            Dim itemTags2 As ListViewItem
            itemTags = New ListViewItem(tagString)
            itemTags.Tag = tg
            lvTagList.Items.Add(itemTags)
            itemTags2 = New ListViewItem(tagString)
            itemTags2.Tag = tg
            lvTagList2.Items.Add(itemTags2)
            lastTagGroup += 1
        Next


        ' The first tag is preselected in each picker, so a transfer button adds it even before
        ' the user clicks a row.
        lvTagList.SelectedItems.Clear()
        lvTagList.FullRowSelect = True
        If lvTagList.Items.Count > 0 Then
            lvTagList.Items(0).Selected = True
        End If
        lvTagList2.SelectedItems.Clear()
        lvTagList2.FullRowSelect = True
        If lvTagList2.Items.Count > 0 Then
            lvTagList2.Items(0).Selected = True
        End If


    End Sub

    'Transfer Taglist to Preset
    Private Sub btnFromTaglistPreset_Click(sender As Object, e As EventArgs) Handles btnFromTaglistPreset.Click
        ' Each selected tag is added as text from its ToString, and that text is what a multistate
        ' later receives as its tag; the same tag can be added more than once.
        For i = 0 To (lvTagList.SelectedItems.Count() - 1)
            lvPresetTags.Items.Add(lvTagList.SelectedItems(i).Tag.ToString)
        Next
        lvPresetTags.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
        lvResultTags.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
    End Sub

    'Transfer Taglist to Result
    Private Sub btnFromTaglistResult_Click(sender As Object, e As EventArgs) Handles btnFromTaglistResult.Click
        ' Same as the preset transfer, but from the second picker into the result list.
        For i = 0 To (lvTagList2.SelectedItems.Count() - 1)
            lvResultTags.Items.Add(lvTagList2.SelectedItems(i).Tag.ToString)
        Next
        lvPresetTags.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
        lvResultTags.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
    End Sub

    Private Sub btnRemoveTagPreset_Click(sender As Object, e As EventArgs) Handles btnRemoveTagPreset.Click
        ' Runs backwards because each removal also drops the item from SelectedItems; going
        ' forward would skip items and run past the shrinking collection's end.
        For i = (lvPresetTags.SelectedItems.Count() - 1) To 0 Step -1
            lvPresetTags.Items.Remove(lvPresetTags.SelectedItems(i))
        Next
        lvPresetTags.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
        lvResultTags.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
    End Sub

    Private Sub btnRemoveTagResult_Click(sender As Object, e As EventArgs) Handles btnRemoveTagResult.Click
        For i = (lvResultTags.SelectedItems.Count() - 1) To 0 Step -1
            lvResultTags.Items.Remove(lvResultTags.SelectedItems(i))
        Next
        lvPresetTags.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
        lvResultTags.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
    End Sub

    Private Sub UpdateTableView()
        DesignTabPanel.SuspendLayout()
        DisposeChildren(DesignTabPanel)
        'place controls for wirecolumn and tablerow values
        DesignTabPanel.ColumnCount = XWiresUD.Value + 1
        ' With the column count above, one extra column and row hold headers: 3 X wires and 2 Y
        ' wires give a 4 by 3 grid.
        DesignTabPanel.RowCount = YWiresUD.Value + 1

        'Clear out old styles
        DesignTabPanel.RowStyles.Clear()
        DesignTabPanel.ColumnStyles.Clear()

        'Add new even column styles
        For i = 0 To DesignTabPanel.ColumnCount
            ' Every style is 100 percent, so the panel shares its space equally among them.
            DesignTabPanel.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100))
        Next

        'Add new even row styles
        For i = 0 To DesignTabPanel.RowCount
            DesignTabPanel.RowStyles.Add(New RowStyle(SizeType.Percent, 100))
        Next

        For x = 0 To DesignTabPanel.ColumnCount - 1
            For y = 0 To DesignTabPanel.RowCount - 1
                'Create textbox headers for titles
                If x = 0 AndAlso y = 0 Then Continue For
                If x = 0 OrElse y = 0 Then
                    Dim txtPre As New TextBox
                    ' Tab order runs down the left header column first (1, 2, ...), then across
                    ' the top row (1000, 2000, ...), which holds while there are fewer than 1000
                    ' rows.
                    txtPre.TabIndex = 1000 * x + y
                    txtPre.Anchor = AnchorStyles.Left Or AnchorStyles.Right
                    DesignTabPanel.Controls.Add(txtPre, x, y)
                Else
                    Dim cb As New CheckBox
                    ' Check boxes stay out of tab order, so tabbing moves only between header text
                    ' boxes.
                    cb.TabStop = False
                    cb.Anchor = AnchorStyles.None
                    cb.AutoSize = True
                    ' Cells on and above the diagonal start checked: with 2 by 2 wires, (1,1),
                    ' (2,1) and (2,2) are checked and (1,2) is not.
                    cb.Checked = y <= x
                    DesignTabPanel.Controls.Add(cb, x, y)
                End If

            Next
        Next

        DesignTabPanel.ResumeLayout()

    End Sub

    ''' <summary>
    ''' Either count changing rebuilds the grid with new header text boxes and check boxes in their
    ''' default state.
    ''' </summary>
    Private Sub UpDownControls_ValueChanged(sender As Object, e As EventArgs) Handles YWiresUD.ValueChanged, XWiresUD.ValueChanged
        UpdateTableView()
    End Sub

    Private Sub CreateButton_Click(sender As Object, e As EventArgs) Handles CreateButton.Click

        Dim iCheckedCount As Integer = 0
        ' Each checked cell later takes one preset and one result tag, so both lists must hold at
        ' least that many tags; any extra tags are left unused.
        For Each c As Control In DesignTabPanel.Controls
            Dim cbx As CheckBox = TryCast(c, CheckBox)
            If cbx IsNot Nothing AndAlso cbx.Checked Then iCheckedCount += 1
        Next
        If iCheckedCount > lvPresetTags.Items.Count Then
            MessageBox.Show("There are not enough preset tags for all of the checked states.")
            Return
        End If
        If iCheckedCount > lvResultTags.Items.Count Then
            MessageBox.Show("There are not enough result tags for all of the checked states.")
            Return
        End If

        'Establish block name
        Dim blockName As String = "WireTestContainer" & "_" & ControlHandler.GetInstance().NextNameNumber
        'Create wiretest container block
        Dim dt = DisplayObject.CreationFields()
        ' The container sits at 50,50 on the master form with the size from the width and height
        ' controls; its name becomes the parent of everything created below.
        dt.Rows(0).SetField("Name", blockName)
        dt.Rows(0).SetField("parent", ControlHandler.GetInstance().MasterForm.Name)
        dt.Rows(0).SetField("x", "50")
        dt.Rows(0).SetField("y", "50")
        dt.Rows(0).SetField("width", DOWidth.Value)
        dt.Rows(0).SetField("height", DOHeight.Value)

        ControlHandler.GetInstance().Add(DisplayObject.Create(dt), False, True)

        'Create wiretest title
        Dim ldt = BeltadorLabel.CreationFields()
        ldt.Rows(0).SetField("Name", "WireTestTitle" & "_" & ControlHandler.GetInstance().NextNameNumber)
        ldt.Rows(0).SetField("parent", blockName)
        ' The title starts 5 outside the container's left and top edges and is 10 wider, so it
        ' spans the block's top.
        ldt.Rows(0).SetField("x", "-5")
        ldt.Rows(0).SetField("y", "-5")
        ldt.Rows(0).SetField("width", DOWidth.Value + 10)
        ldt.Rows(0).SetField("height", 35)
        ldt.Rows(0).SetField("basetextstring", WireTestTitleTB.Text)

        ControlHandler.GetInstance().Add(BeltadorLabel.Create(ldt), False, True)

        'Sets inner table bounds
        Dim iMargin = 5
        Dim iLabelWidth = 35
        Dim iLabelHeight = 35

        Dim dblContainerWidth As Double
        Dim dblContainerHeight As Double

        ' Cells start 5 from the left and 35 from the top, below the 30-high title band plus the
        ' margin.
        dblContainerWidth = iMargin
        dblContainerHeight = 30 + iMargin

        Dim dblLoadingTableWidth = DOWidth.Value - dblContainerWidth
        Dim dblLoadingTableHeight = DOHeight.Value - dblContainerHeight

        ' Each cell gets an equal share of the remaining space less a margin, and the Double is
        ' converted when stored in the Integer. Example: width 400 with 3 columns gives
        ' (400-5)/3-5 = 126.67, stored as 127.
        iLabelWidth = dblLoadingTableWidth / DesignTabPanel.ColumnCount - iMargin
        iLabelHeight = dblLoadingTableHeight / DesignTabPanel.RowCount - iMargin

        ' Sizes are snapped down to multiples of 5, so 127 becomes 125.
        iLabelWidth -= iLabelWidth Mod 5
        iLabelHeight -= iLabelHeight Mod 5

        Dim iTagCount As Integer = 0
        ' Here x counts rows and y counts columns, the reverse of UpdateTableView, so
        ' GetControlFromPosition(y, x) still takes column then row.
        For x = 0 To (DesignTabPanel.RowCount - 1)
            dblContainerWidth = iMargin
            For y = 0 To (DesignTabPanel.ColumnCount - 1)
                ' The corner cell creates nothing but still advances the position below, which
                ' keeps the columns aligned with their headers.
                If x <> 0 OrElse y <> 0 Then
                    ' If label
                    If x = 0 OrElse y = 0 Then
                        ' Create WireTest Label
                        Dim cellText As TextBox = TryCast(DesignTabPanel.GetControlFromPosition(y, x), TextBox)
                        ' Header text becomes the label text; row 0 labels head the columns and
                        ' column 0 labels the rows.
                        Dim label = BeltadorLabel.CreationFields()
                        label.Rows(0).SetField("Name", "WireTestLable_" & x & "_" & y & "_" & ControlHandler.GetInstance().NextNameNumber)
                        label.Rows(0).SetField("parent", blockName)
                        label.Rows(0).SetField("x", dblContainerWidth)
                        label.Rows(0).SetField("y", dblContainerHeight)
                        label.Rows(0).SetField("width", iLabelWidth)
                        label.Rows(0).SetField("height", iLabelHeight)
                        label.Rows(0).SetField("basetextstring", cellText.Text)

                        ControlHandler.GetInstance().Add(BeltadorLabel.Create(label), False, True)
                    Else
                        ' Create WireTest Multistate
                        Dim cellCheck As CheckBox = TryCast(DesignTabPanel.GetControlFromPosition(y, x), CheckBox)

                        ' Tags are used in reading order: the nth checked cell, row by row, gets
                        ' the nth preset and the nth result tag. Unchecked cells use none.
                        If cellCheck.Checked Then
                            Dim multistate = BeltadorWireTestMultiState.CreationFields()
                            multistate.Rows(0).SetField("Name", "WireTestMultiState_" & x & "_" & y & "_" & ControlHandler.GetInstance().NextNameNumber)
                            'Set parent block name to new generated
                            multistate.Rows(0).SetField("parent", blockName)
                            multistate.Rows(0).SetField("x", dblContainerWidth)
                            multistate.Rows(0).SetField("y", dblContainerHeight)
                            multistate.Rows(0).SetField("width", iLabelWidth)
                            multistate.Rows(0).SetField("height", iLabelHeight)
                            ' The count guard at the start keeps iTagCount within both tag lists.
                            multistate.Rows(0).SetField("tagfor_PresetTag", lvPresetTags.Items.Item(iTagCount).Text)
                            multistate.Rows(0).SetField("tagfor_ResultTag", lvResultTags.Items.Item(iTagCount).Text)

                            iTagCount = iTagCount + 1
                            ControlHandler.GetInstance().Add(BeltadorWireTestMultiState.Create(multistate), False, True)
                        End If

                    End If
                End If
                ' Position advances after every cell, unchecked ones included, so unchecked cells
                ' leave gaps; with width 125 the x positions run 5, 135, 265.
                dblContainerWidth += (iLabelWidth + iMargin)
                dblContainerWidth = dblContainerWidth - (dblContainerWidth Mod 5)
            Next
            ' Moves to the next row; with height 80 the y positions run 35, 120, 205.
            dblContainerHeight += iLabelHeight + iMargin
            dblContainerHeight = dblContainerHeight - (dblContainerHeight Mod 5)

        Next

    End Sub

End Class
