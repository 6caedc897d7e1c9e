''' <summary>
''' Builds one multistate button per output bit on the master form, after the user maps each bit to
''' a read tag, a write tag and a caption. OutputLengthUD sets the bit count, and CheckReadTags,
''' CheckWriteTags and CheckDisplayText grow or shrink the two tag lists and the caption grid to
''' match it. They run before the prepopulate methods, which write into existing rows by index. The
''' two tag pickers are filled once on load, and their tags reach the rows either through the From
''' Taglist buttons or through name-based guesses built from OutputNumberUD and the bit index.
''' btnCreate_Click checks that every row has both tags, then lays the buttons out in columns and
''' gives each one an Off and an On display state.
''' </summary>
Public Class OutputMultistateButtonDesigner

    ''' <summary>
    ''' Default colours for the Off and On display states, kept as numeric strings and passed as
    ''' they are to each DisplayState in btnCreate_Click.
    ''' </summary>
    Dim DefaultOffBackColor As String = "-393989"
    Dim DefaultOffForeColor As String = "-13290187"
    Dim DefaultOnBackColor As String = "-13710224"
    Dim DefaultOnForecolor As String = "-393989"

    ''' <summary>
    ''' The three Check calls must run before the prepopulate calls, which index into lvReadTags and
    ''' LvWriteTags rows. The tag picker must also be filled before them, since the guesses search
    ''' lvTagList.
    ''' </summary>
    Private Sub InputMultistateDesigner_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Me.DoubleBuffered = True

        CheckReadTags()
        CheckDisplayText()
        CheckWriteTags()

        LoadTagPicker()

        AttemptPrePopulateReadTags()
        AttemptPrePopulateWriteTags()
    End Sub

    ''' <summary>
    ''' Changing the bit count resizes both tag lists and the caption grid, then retries the guesses
    ''' for every row. A guess may replace a tag that was already set, whenever exactly one
    ''' candidate is found.
    ''' </summary>
    Private Sub InputLengthUD_ValueChanged(sender As System.Object, e As System.EventArgs) Handles OutputLengthUD.ValueChanged
        CheckReadTags()
        CheckDisplayText()
        CheckWriteTags()
        AttemptPrePopulateReadTags()
        AttemptPrePopulateWriteTags()
    End Sub

    ''' <summary>
    ''' The output number only changes the name pattern, so the row count stays the same and only
    ''' the guesses are retried.
    ''' </summary>
    Private Sub WordUD_ValueChanged(sender As System.Object, e As System.EventArgs) Handles OutputNumberUD.ValueChanged
        AttemptPrePopulateReadTags()
        AttemptPrePopulateWriteTags()
    End Sub

    ''' <summary>
    ''' Fills both tag pickers with identical rows of group name and tag name. Each ListView gets
    ''' its own ListViewItem because an item can belong to only one list. The tag object is stored
    ''' in Item.Tag so later code can read it back.
    ''' </summary>
    Private Sub LoadTagPicker()
        'Supports grouped lists
        Dim lvImgIndex As Integer = -1
        For Each o As AlveZa.Components.Tags.Tag In TagHandler.GetInstance().GetAllTags()
            Dim strItems() As String = {}

            ' lvImgIndex is the index of the last added row, so the group name shows only on the
            ' first tag of each run of consecutive tags that share a group. For example, groups A,
            ' A, B give rows "A", "", "B".
            If lvTagList.Items.Count > 0 AndAlso lvImgIndex <> -1 Then
                If CType(lvTagList.Items(lvImgIndex).Tag, AlveZa.Components.Tags.Tag).GroupName = o.GroupName Then
                    strItems = {"", o.Name}
                Else
                    strItems = {o.GroupName, o.Name}
                End If
            Else
                strItems = {o.GroupName, o.Name}
            End If

            Dim item As New ListViewItem(strItems)
            item.Tag = o
            lvTagList.Items.Add(item)

            Dim item2 As New ListViewItem(strItems)
            item2.Tag = o
            lvTagList2.Items.Add(item2)
            lvImgIndex += 1
        Next

        ' Selecting the first row lets the From Taglist buttons work without an explicit pick.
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

        lvTagList.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
        lvTagList2.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)

    End Sub

    ''' <summary>
    ''' Keeps one row per bit, with the bit index in the first column and the tag name in the
    ''' second. With 8 rows and a length of 5, the rows indexed 5, 6 and 7 are removed; with 3 rows
    ''' and a length of 5, rows 3 and 4 are added empty.
    ''' </summary>
    Private Sub CheckReadTags()
        If lvReadTags.Items.Count <> OutputLengthUD.Value Then
            If lvReadTags.Items.Count > OutputLengthUD.Value Then
                ' Items are copied to an array first so that removing them does not disturb the
                ' loop. Removal goes by the index text, not by position.
                Dim items(lvReadTags.Items.Count - 1) As ListViewItem
                lvReadTags.Items.CopyTo(items, 0)
                For i = 0 To items.Length - 1
                    If CInt(items(i).SubItems(0).Text) >= OutputLengthUD.Value Then
                        lvReadTags.Items.Remove(items(i))
                    End If
                Next
            Else
                For i As Integer = lvReadTags.Items.Count To OutputLengthUD.Value - 1
                    ' The integer i becomes the row's first-column text here, and the removal
                    ' branch parses that text back with CInt.
                    Dim strItems() As String = {i, ""}
                    Dim item As New ListViewItem(strItems)
                    lvReadTags.Items.Add(item)
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keeps the caption grid at one row per bit plus one leading row. Each bit row holds a label,
    ''' a caption TextBox and a danger CheckBox in that order, which btnCreate_Click relies on when
    ''' it reads the controls by index.
    ''' </summary>
    Private Sub CheckDisplayText()

        Panel1.SuspendLayout()

        If DisplayTextPanel.RowCount <> OutputLengthUD.Value + 1 Then
            If DisplayTextPanel.RowCount > OutputLengthUD.Value + 1 Then
                ' Each pass removes the last three controls (one row) and that row's style. With
                ' RowCount 9 and a length of 5 the target is 6, so j runs 9, 8, 7 and three rows
                ' go.
                For j As Integer = DisplayTextPanel.RowCount To CInt(OutputLengthUD.Value + 1) + 1 Step -1
                    DisplayTextPanel.Controls.RemoveAt(DisplayTextPanel.Controls.Count - 1)
                    DisplayTextPanel.Controls.RemoveAt(DisplayTextPanel.Controls.Count - 1)
                    DisplayTextPanel.Controls.RemoveAt(DisplayTextPanel.Controls.Count - 1)
                    DisplayTextPanel.RowStyles.RemoveAt(DisplayTextPanel.RowCount - 1)
                    DisplayTextPanel.RowCount -= 1
                Next
                ' The remaining rows are then all given a fixed 45-pixel height.
                DisplayTextPanel.RowStyles.Clear()
                For i = 0 To DisplayTextPanel.RowCount - 1
                    DisplayTextPanel.RowStyles.Add(New RowStyle(SizeType.Absolute, 45))
                Next
            Else
                Dim displayTextRowCount As Integer = DisplayTextPanel.RowCount
                Dim newRowCount As Integer = OutputLengthUD.Value + 1
                DisplayTextPanel.RowCount = newRowCount
                ' Row j holds bit j - 1 because row 0 is the leading row, which is why the label
                ' shows j - 1. Tab indexes 100 + 2j and 100 + 2j + 1 put each row's caption before
                ' its checkbox.
                For j As Integer = displayTextRowCount To newRowCount - 1
                    DisplayTextPanel.RowStyles.Add(New RowStyle(SizeType.AutoSize, 45))
                    Dim lblcount As New Label
                    lblcount.Text = "Output " & j - 1 & ":"
                    lblcount.Height = 45
                    lblcount.Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right Or AnchorStyles.Bottom
                    lblcount.TextAlign = ContentAlignment.MiddleCenter

                    Dim tbCaption As New TextBox
                    tbCaption.Text = "Spare Output"
                    tbCaption.Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right Or AnchorStyles.Bottom
                    tbCaption.Height = 45
                    tbCaption.TabIndex = 100 + (j * 2)

                    Dim chkBox As New CheckBox
                    chkBox.Text = " "
                    chkBox.Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right Or AnchorStyles.Bottom
                    chkBox.Height = 45
                    ' These handlers let Enter toggle the checkbox while it has focus.
                    AddHandler chkBox.GotFocus, AddressOf CheckBox_GotFocus
                    AddHandler chkBox.LostFocus, AddressOf CheckBox_LostFocus
                    AddHandler chkBox.KeyDown, AddressOf CheckBox_KeyDown
                    chkBox.TabIndex = 100 + (j * 2) + 1

                    DisplayTextPanel.Controls.Add(lblcount, 0, j)
                    DisplayTextPanel.Controls.Add(tbCaption, 1, j)
                    DisplayTextPanel.Controls.Add(chkBox, 2, j)
                Next
            End If
        End If

        Panel1.ResumeLayout(False)
        Panel1.PerformLayout()


    End Sub

    ''' <summary>
    ''' Mirrors CheckReadTags for the write-tag list, with the same rule of removing rows by their
    ''' index text.
    ''' </summary>
    Private Sub CheckWriteTags()
        If LvWriteTags.Items.Count <> OutputLengthUD.Value Then
            If LvWriteTags.Items.Count > OutputLengthUD.Value Then
                Dim items(lvWriteTags.Items.Count - 1) As ListViewItem
                LvWriteTags.Items.CopyTo(items, 0)
                For i = 0 To items.Length - 1
                    If CInt(items(i).SubItems(0).Text) >= OutputLengthUD.Value Then
                        lvWriteTags.Items.Remove(items(i))
                    End If
                Next
            Else
                For i As Integer = LvWriteTags.Items.Count To OutputLengthUD.Value - 1
                    Dim strItems() As String = {i, ""}
                    Dim item As New ListViewItem(strItems)
                    lvWriteTags.Items.Add(item)
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Pairs the i-th selected tag with the i-th selected read row, in list order. Selected tags
    ''' beyond the number of selected rows are ignored, so selecting 2 tags and 3 rows fills only
    ''' the first two rows. The stored text is the tag object's ToString, the same form the
    ''' prepopulate queries produce.
    ''' </summary>
    Private Sub btnFromTaglist_Click(sender As System.Object, e As System.EventArgs) Handles btnFromTaglist.Click
        For i = 0 To lvTagList.SelectedItems.Count - 1
            If i < lvReadTags.SelectedItems.Count Then
                lvReadTags.SelectedItems(i).SubItems(1).Text = lvTagList.SelectedItems(i).Tag.ToString
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same pairing as btnFromTaglist_Click, from the second picker into the write-tag rows.
    ''' </summary>
    Private Sub btnFromTaglist2_Click(sender As System.Object, e As System.EventArgs) Handles btnFromTaglist2.Click
        For i = 0 To lvTagList2.SelectedItems.Count - 1
            If i < LvWriteTags.SelectedItems.Count Then

                LvWriteTags.SelectedItems(i).SubItems(1).Text = lvTagList2.SelectedItems(i).Tag.ToString
            End If
        Next
    End Sub

    ''' <summary>
    ''' Clears only the tag column; the bit index stays, so the row count is unchanged.
    ''' </summary>
    Private Sub btnRemoveTag_Click(sender As System.Object, e As System.EventArgs) Handles btnRemoveTag.Click
        For i = 0 To lvReadTags.SelectedItems.Count - 1
            lvReadTags.SelectedItems(i).SubItems(1).Text = ""
        Next
    End Sub

    Private Sub btnRemoveTag2_Click(sender As System.Object, e As System.EventArgs) Handles btnRemoveTag2.Click
        For i = 0 To LvWriteTags.SelectedItems.Count - 1
            LvWriteTags.SelectedItems(i).SubItems(1).Text = ""
        Next
    End Sub

    Private Sub btnCreate_Click(sender As System.Object, e As System.EventArgs) Handles btnCreate.Click
        Dim buttonHeight As Integer = 55
        Dim buttonWidth As Integer = 125
        ' Buttons fill the master form from top to bottom below a 50-pixel margin, then start a
        ' new column. With a form height of 600, (600 - 50) / 55 floors to 10 per column.
        Dim controlsPerColumn As Integer = Math.Floor((ControlHandler.GetInstance.MasterForm.Height - 50) / buttonHeight)

        ' Every row missing a tag is marked red before the message appears, so all gaps show at
        ' once. Nothing is created unless both lists are complete.
        Dim someBitsEmpty As Boolean = False
        For Each lvi As ListViewItem In lvReadTags.Items
            If String.IsNullOrEmpty(lvi.SubItems(1).Text) Then
                someBitsEmpty = True
                lvi.BackColor = Color.DarkRed
            End If
        Next
        For Each lvi As ListViewItem In LvWriteTags.Items
            If String.IsNullOrEmpty(lvi.SubItems(1).Text) Then
                someBitsEmpty = True
                lvi.BackColor = Color.DarkRed
            End If
        Next
        If someBitsEmpty Then
            Dim md As New BeltadorMessaging.MessageDisplay("Some bits do not have their Read or Write Tag set, either reduce the length or fill in the missing data.",
                                                           BeltadorMessaging.Theme.Themes.Error,
                                                           BeltadorMessaging.ButtonType.Okay,
                                                           Nothing)
            Return
        End If

        For bit As Integer = 0 To OutputLengthUD.Value - 1
            ' With 10 per column, bit 13 lands at x = 50 + 1 * 125 = 175 and y = 50 + 3 * 55 =
            ' 215.
            Dim column As Double = 50 + Math.Floor(bit / controlsPerColumn) * buttonWidth
            Dim qty As Double = 50 + (bit Mod controlsPerColumn) * buttonHeight

            Dim passReadTag As String = lvReadTags.Items.Item(bit).SubItems(1).Text
            ' Offsets 4 and 5 pick this bit's caption TextBox and CheckBox. They match the
            ' three-controls-per-row order of CheckDisplayText, with three controls ahead of the
            ' first bit row.
            Dim passDisplayText As String = DisplayTextPanel.Controls(3 * bit + 4).Text
            If PrependSlotTextCB.Checked Then
                ' The prefix is the format text with %Slot% and %Bit% as two-digit numbers. For
                ' the format "S%Slot%.%Bit% ", slot 2 and bit 7 give "S02.07 " before the caption.
                passDisplayText = SlotTextFormatTB.Text.Replace("%Slot%", SlotNumberUD.Value.ToString("00")).Replace("%Bit%", bit.ToString("00")) + passDisplayText
            End If

            Dim passDangerous As Boolean = CType(DisplayTextPanel.Controls(3 * bit + 5), CheckBox).Checked
            Dim passWriteTag As String = LvWriteTags.Items.Item(bit).SubItems(1).Text
            Dim passOnWriteValue As String = OnWriteValueTB.Text
            Dim passOffValue As String = OffWriteValueTB.Text

            ' The default True/False pair becomes 1/0 unless the write tag's current value is a
            ' Boolean. Any other pair is left as typed, and a failing lookup leaves the values
            ' unchanged.
            Try
                If passOnWriteValue = "True" AndAlso passOffValue = "False" Then
                    If TypeOf TagHandler.GetInstance.GetValueForTag(passWriteTag) Is Boolean Then
                        passOnWriteValue = "True"
                        passOffValue = "False"
                    Else
                        passOnWriteValue = "1"
                        passOffValue = "0"
                    End If

                End If
            Catch ex As Exception

            End Try

            ' The first row of the creation table carries the placement and name. The watch tag is
            ' set afterwards through Save and UpdateTagFields on the created control.
            Dim buttonFields As DataTable = BeltadorMultistateButton.CreationFields()
            buttonFields.Rows(0)("controltype") = "BeltadorMultistateButton"
            buttonFields.Rows(0)("name") = "BeltadorMultistateButton-" & ControlHandler.GetInstance.NextNameNumber
            buttonFields.Rows(0)("parent") = ControlHandler.GetInstance.MasterForm.Name
            buttonFields.Rows(0)("x") = column
            buttonFields.Rows(0)("y") = qty
            buttonFields.Rows(0)("zorder") = 0
            buttonFields.Rows(0)("width") = buttonWidth
            buttonFields.Rows(0)("height") = buttonHeight
            buttonFields.Rows(0)("dangerous") = passDangerous

            Dim newControl As BeltadorMultistateButton = BeltadorMultistateButton.Create(buttonFields)
            Dim newFields As DataTable = newControl.Save
            newFields.Rows(0).SetField("tagfor_WatchTag", passReadTag)
            newControl.UpdateTagFields(newFields)
            ' The Off state (read value 0) writes the On value and the On state (read value 1)
            ' writes the Off value, so each press writes the opposite of what is shown.
            newControl.DisplayStates.Add(New DisplayState("Off", passReadTag, "0", passDisplayText, passWriteTag, passOnWriteValue, DefaultOffBackColor, DefaultOffForeColor, False))
            newControl.DisplayStates.Add(New DisplayState("On", passReadTag, "1", passDisplayText, passWriteTag, passOffValue, DefaultOnBackColor, DefaultOnForecolor, False))
            ControlHandler.GetInstance.Add(newControl, True, True)


        Next
    End Sub

    Private Sub CheckBox_GotFocus(sender As Object, e As System.EventArgs)
        CType(sender, CheckBox).Select()
    End Sub

    Private Sub CheckBox_LostFocus(sender As Object, e As System.EventArgs)
        Dim cb As CheckBox = sender
    End Sub

    Private Sub CheckBox_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs)
        Dim cb As CheckBox = sender
        ' KeyData equals Keys.Enter only when no modifier key is held. The second = is a
        ' comparison, so Checked is set to its own negation.
        If e.KeyData = Keys.Enter Then
            cb.Checked = cb.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Guesses a read tag for each row from the tag names. A name must contain OUTPUT in any case,
    ''' then the two-digit output number, then, after the first occurrence of that number, the
    ''' two-digit bit index. For output 3 and bit 5, a name like OUTPUT_03_05 matches because the
    ''' text after "03" contains "05". A row is set only when exactly one tag matches; otherwise it
    ''' keeps its text.
    ''' </summary>
    Private Sub AttemptPrePopulateReadTags()
        For i = 0 To lvReadTags.Items.Count - 1
            Dim rm As String = i.ToString("00")
            Dim rl As String = OutputNumberUD.Value.ToString("00")
            Dim candidateTags = (From lvi As ListViewItem In lvTagList.Items
                                 Let checkText = lvi.SubItems(1).Text
                                 Where checkText.ToUpper.Contains("OUTPUT") AndAlso checkText.Contains(rl) AndAlso checkText.Substring(checkText.IndexOf(rl) + rl.Length).Contains(rm)
                                 Select String.Format("{0}", lvi.Tag))
            If candidateTags.Count = 1 Then
                lvReadTags.Items.Item(i).SubItems(1).Text = candidateTags(0)
            End If
        Next
    End Sub

    Private Sub AttemptPrePopulateWriteTags()
        ' Loops over the read-row count, which CheckReadTags and CheckWriteTags keep equal to the
        ' write-row count. Matching follows AttemptPrePopulateReadTags, with FORCE in place of
        ' OUTPUT.
        For i = 0 To lvReadTags.Items.Count - 1
            Dim sm As String = i.ToString("00")
            Dim sl As String = OutputNumberUD.Value.ToString("00")
            ' A FORCE tag in the BeltadorForce group is preferred. Any group is used only when
            ' that group gives no single match.
            Dim candidateTags = (From lvi As ListViewItem In lvTagList.Items
                                 Let checkText = lvi.SubItems(1).Text
                                 Let checkTag = CType(lvi.Tag, AlveZa.Components.Tags.Tag)
                                 Where checkTag.GroupName.Equals("BeltadorForce", StringComparison.CurrentCultureIgnoreCase) AndAlso checkText.ToUpper.Contains("FORCE") AndAlso checkText.Contains(sl) AndAlso checkText.Substring(checkText.IndexOf(sl) + sl.Length).Contains(sm)
                                 Select String.Format("{0}", lvi.Tag))
            If candidateTags.Count = 1 Then
                LvWriteTags.Items.Item(i).SubItems(1).Text = candidateTags(0)
            Else
                ' The fallback drops the group condition but keeps the single-match rule.
                Dim candidateWriteTags = (From lvi As ListViewItem In lvTagList.Items
                                          Let checkText = lvi.SubItems(1).Text
                                          Let checkTag = CType(lvi.Tag, AlveZa.Components.Tags.Tag)
                                          Where checkText.ToUpper.Contains("FORCE") AndAlso checkText.Contains(sl) AndAlso checkText.Substring(checkText.IndexOf(sl) + sl.Length).Contains(sm)
                                          Select String.Format("{0}", lvi.Tag))
                If candidateWriteTags.Count = 1 Then
                    LvWriteTags.Items.Item(i).SubItems(1).Text = candidateWriteTags(0)
                End If
            End If
        Next
    End Sub
End Class
