' Lets a user map each bit of a multi-bit input to a read tag and a display text, then places one
' multistate label per bit on the master form. Changing the input length resizes both the
' bit-to-tag list and the text panel. Read tags come from automatic name matching or from copying
' selected picker entries onto selected bit rows. Creation refuses to run while any bit lacks a
' read tag, and otherwise lays the labels out in columns that fit the form height.
Imports BeltadorMessaging

Public Class InputMultistateDesigner

    ''' <summary>
    ''' Colour values are kept as strings and passed as they stand into each created display state;
    ''' the Off pair goes with state value 0 and the On pair with value 1.
    ''' </summary>
    Private DefaultOffBackColor As String = "-393989"
    Private DefaultOffForeColor As String = "-13290187"
    Private DefaultOnBackColor As String = "-13710224"
    Private DefaultOnForecolor As String = "-393989"

    Private Sub InputMultistateDesigner_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.DoubleBuffered = True
        ' Bit rows and text rows are sized first, and AttemptPrePopulateReadTags runs last because
        ' it searches lvTagList, which LoadTagPicker fills.
        CheckReadTags()
        CheckDisplayText()
        LoadTagPicker()
        AttemptPrePopulateReadTags()
    End Sub

    Private Sub InputLengthUD_ValueChanged(sender As Object, e As EventArgs) Handles InputLengthUD.ValueChanged
        CheckReadTags()
        CheckDisplayText()
        AttemptPrePopulateReadTags()
    End Sub

    ''' <summary>
    ''' Shows the group name only on the first of a run of consecutive tags sharing a group, e.g.
    ''' tags A/x, A/y, B/z give rows "A x", " y", "B z".
    ''' </summary>
    Private Sub LoadTagPicker()
        Dim lastGroupIndex As Integer = -1
        For Each item In TagHandler.GetInstance().GetAllTags()
            Dim newItem As String() = {}
            If lvTagList.Items.Count > 0 AndAlso lastGroupIndex <> -1 Then
                ' lastGroupIndex is the index of the previously added row, and the comparison
                ' reads that row's Tag object, so a blanked group column does not affect it.
                If CType(lvTagList.Items.Item(lastGroupIndex).Tag, AlveZa.Components.Tags.Tag).GroupName = item.GroupName Then
                    newItem = {"", item.Name}
                Else
                    newItem = {item.GroupName, item.Name}
                End If
            Else
                newItem = {item.GroupName, item.Name}
            End If

            Dim lvTag As New ListViewItem(newItem)
            lvTag.Tag = item
            lvTagList.Items.Add(lvTag)

            lastGroupIndex = lastGroupIndex + 1

        Next
        lvTagList.SelectedItems.Clear()
        lvTagList.FullRowSelect = True
        If lvTagList.Items.Count > 0 Then
            lvTagList.Items(0).Selected = True
        End If
        lvTagList.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
    End Sub

    ''' <summary>
    ''' Keeps one lvReadTags row per bit, numbered from 0 in the first column; new rows start with
    ''' an empty tag, and existing tags survive resizing.
    ''' </summary>
    Private Sub CheckReadTags()
        If lvReadTags.Items.Count <> InputLengthUD.Value Then
            If lvReadTags.Items.Count > InputLengthUD.Value Then
                ' Rows are copied to an array so removals do not disturb the loop; e.g. 8 rows and
                ' a length of 5 remove bits 5, 6 and 7.
                Dim OldReadTags(lvReadTags.Items.Count - 1) As ListViewItem
                lvReadTags.Items.CopyTo(OldReadTags, 0)
                For i As Integer = 0 To OldReadTags.Length - 1
                    If CInt(OldReadTags(i).SubItems.Item(0).Text) >= InputLengthUD.Value Then
                        lvReadTags.Items.Remove(OldReadTags(i))
                    End If
                Next
            Else
                For i As Integer = lvReadTags.Items.Count To InputLengthUD.Value - 1
                    Dim bitinfo As String() = {CStr(i), ""}
                    Dim newItem As New ListViewItem(bitinfo)
                    lvReadTags.Items.Add(newItem)
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keeps DisplayTextPanel at one header row plus one label and text row per bit; layout is
    ''' suspended so the row changes relayout once.
    ''' </summary>
    Private Sub CheckDisplayText()
        Panel1.SuspendLayout()
        If DisplayTextPanel.RowCount <> InputLengthUD.Value + 1 Then
            If DisplayTextPanel.RowCount > InputLengthUD.Value + 1 Then
                Dim RowCount As Integer = DisplayTextPanel.RowCount
                Dim TargetRowCount As Integer = CInt(InputLengthUD.Value + 1)
                ' Runs once per excess row, e.g. 9 rows and a target of 6 give i = 9, 8, 7; each
                ' pass drops the text box and label added last.
                For i As Integer = RowCount To TargetRowCount + 1 Step -1
                    DisplayTextPanel.Controls.RemoveAt(DisplayTextPanel.Controls.Count - 1)
                    DisplayTextPanel.Controls.RemoveAt(DisplayTextPanel.Controls.Count - 1)
                    DisplayTextPanel.RowStyles.RemoveAt(DisplayTextPanel.RowCount - 1)
                    DisplayTextPanel.RowCount = DisplayTextPanel.RowCount - 1
                Next
                ' Every remaining row is then given a fixed 45-pixel style.
                DisplayTextPanel.RowStyles.Clear()
                For i As Integer = 0 To DisplayTextPanel.RowCount - 1
                    DisplayTextPanel.RowStyles.Add(New RowStyle(SizeType.Absolute, 45))
                Next
            Else
                Dim RowCount As Integer = DisplayTextPanel.RowCount
                Dim TargetRowCount As Integer = CInt(InputLengthUD.Value + 1)
                DisplayTextPanel.RowCount = TargetRowCount
                For i As Integer = RowCount To TargetRowCount - 1
                    DisplayTextPanel.RowStyles.Add(New RowStyle(SizeType.AutoSize, 45))
                    Dim lbl As New Label()
                    ' Row i holds input i - 1 because row 0 is the header, so row 1 is labelled
                    ' Input 0.
                    lbl.Text = "Input " & CStr(i - 1) & ":"
                    lbl.Height = 45
                    lbl.Anchor = CType((((AnchorStyles.Top Or AnchorStyles.Bottom) Or AnchorStyles.Left) Or AnchorStyles.Right), AnchorStyles)
                    lbl.TextAlign = ContentAlignment.MiddleCenter
                    Dim txt As New TextBox
                    txt.Text = "Spare Input"
                    txt.Anchor = CType((((AnchorStyles.Top Or AnchorStyles.Bottom) Or AnchorStyles.Left) Or AnchorStyles.Right), AnchorStyles)
                    txt.Height = 45
                    txt.TabIndex = 100 + i
                    DisplayTextPanel.Controls.Add(lbl, 0, i)
                    DisplayTextPanel.Controls.Add(txt, 1, i)
                Next
            End If
        End If
        Panel1.ResumeLayout(False)
        Panel1.PerformLayout()
    End Sub

    Private Sub btnFromTaglist_Click(sender As Object, e As EventArgs) Handles btnFromTaglist.Click
        ' Pairs the i-th selected tag with the i-th selected bit row; selected tags beyond the
        ' number of selected bit rows are ignored.
        For i As Integer = 0 To lvTagList.SelectedItems.Count - 1
            If i < lvReadTags.SelectedItems.Count Then
                lvReadTags.SelectedItems(i).SubItems(1).Text = lvTagList.SelectedItems(i).Tag.ToString()
            End If
        Next
    End Sub

    Private Sub btnRemoveTag_Click(sender As Object, e As EventArgs) Handles btnRemoveTag.Click
        For i As Integer = 0 To lvReadTags.SelectedItems.Count - 1
            ' An emptied tag counts as missing when Button1 validates.
            lvReadTags.SelectedItems(i).SubItems(1).Text = ""
        Next
    End Sub


    'Line Height is 55
    'Block Height is 125
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        Dim LineHeight = 55

        Dim BlockHeight = 125

        ' Labels that fit in one column below the 50-pixel top margin, e.g. a form height of 600
        ' gives floor(550 / 55) = 10.
        Dim LineCount As Integer = CInt(Math.Floor((ControlHandler.GetInstance().MasterForm.Height - 50) / LineHeight))

        Dim HasMissingTags As Boolean = False
        ' Every bit without a tag is marked dark red, and creation stops before any control is
        ' made.
        For Each lvi As ListViewItem In lvReadTags.Items
            If String.IsNullOrEmpty(lvi.SubItems.Item(1).Text) Then
                HasMissingTags = True
                lvi.BackColor = Color.DarkRed
            End If
        Next
        If (HasMissingTags) Then
            Dim msg As New MessageDisplay("Some bits do not have their Read Tag Set, either reduce the length or fill in the missing data.", Theme.Themes.Error, ButtonType.Okay, Nothing)
            Return
        Else

            For i As Integer = 0 To InputLengthUD.Value - 1
                ' Bits fill a column top to bottom, then move right one block; with 10 per column,
                ' bit 13 lands at x = 50 + 1 * 125 = 175, y = 50 + 3 * 55 = 215. NewY is the
                ' horizontal offset and NewX the vertical one, as the fields below show.
                Dim NewY As Double = 50 + (Math.Floor(i / LineCount) * BlockHeight)
                Dim NewX As Double = 50 + ((i Mod LineCount) * LineHeight)
                Dim readTag As String = lvReadTags.Items.Item(i).SubItems(1).Text
                ' Index 2 * i + 3 assumes two header controls precede the rows and each row adds
                ' its label before its text box, so bit 0's text box is control 3.
                Dim txt As String = DisplayTextPanel.Controls.Item((2 * i) + 3).Text
                If PrependSlotTextCB.Checked Then
                    ' Placeholders get two-digit numbers, e.g. format "S%Slot%.%Bit% " with slot 3
                    ' and bit 7 prefixes "S03.07 ".
                    txt = SlotTextFormatTB.Text.Replace("%Slot%", CStr(SlotNumberUD.Value.ToString("00"))).Replace("%Bit%", CStr(i.ToString("00"))) & txt
                End If

                Dim ctrlFields As DataTable = BeltadorMultistateLabel.CreationFields()
                ctrlFields.Rows(0)("controltype") = "BeltadorMultistateLabel"
                ctrlFields.Rows(0)("name") = "BeltadorMultistateLabel" & "-" & ControlHandler.GetInstance().NextNameNumber
                ctrlFields.Rows(0)("parent") = ControlHandler.GetInstance().MasterForm.Name
                ctrlFields.Rows(0)("x") = NewY
                ctrlFields.Rows(0)("y") = NewX
                ctrlFields.Rows(0)("zorder") = 0
                ctrlFields.Rows(0)("width") = BlockHeight
                ctrlFields.Rows(0)("height") = LineHeight

                Dim ctrl As BeltadorMultistateLabel = CType(BeltadorMultistateLabel.Create(ctrlFields), BeltadorMultistateLabel)

                ' The created control's saved field table is edited to set its watch tag and then
                ' applied back through UpdateTagFields.
                Dim ctrlDataFields As DataTable = ctrl.Save

                ctrlDataFields.Rows(0).SetField(Of String)("tagfor_WatchTag", readTag)

                ctrl.UpdateTagFields(ctrlDataFields)

                ' Both states watch the same read tag and show the same text, differing only in
                ' value (0 or 1) and colours.
                ctrl.DisplayStates.Add(
                     New DisplayState(
                         "Off",
                         readTag,
                         "0",
                         txt,
                         "",
                         "",
                         DefaultOffBackColor,
                         DefaultOffForeColor,
                         False))

                ctrl.DisplayStates.Add(
                     New DisplayState(
                         "On",
                         readTag,
                         "1",
                         txt,
                         "",
                         "",
                         DefaultOnBackColor,
                         DefaultOnForecolor,
                         False))

                ControlHandler.GetInstance().Add(ctrl, True, True)

            Next
        End If
    End Sub

    Private Sub WordUD_ValueChanged(sender As Object, e As EventArgs) Handles InputNumberUD.ValueChanged
        AttemptPrePopulateReadTags()
    End Sub

    ''' <summary>
    ''' For each bit row, looks for a picker tag whose name contains INPUT in any case and the
    ''' two-digit input number, with the two-digit bit number after that number's first occurrence;
    ''' e.g. input 3, bit 5 matches "Input_03_05". A single match overwrites the row's tag, while no
    ''' match or several leave it unchanged.
    ''' </summary>
    Private Sub AttemptPrePopulateReadTags()
        For i As Integer = 0 To lvReadTags.Items.Count - 1
            Dim startTxt = i.ToString("00")
            Dim setTxt = InputNumberUD.Value.ToString("00")
            ' Yields the tag object's text form, the same value btnFromTaglist copies.
            Dim tagName As IEnumerable(Of String) = From item In lvTagList.Items.Cast(Of Object)() Select lvi = CType(item, ListViewItem) Let checkText = lvi.SubItems(1).Text Where checkText.ToUpper.Contains("INPUT") AndAlso checkText.Contains(setTxt) AndAlso checkText.Substring(checkText.IndexOf(setTxt) + setTxt.Length).Contains(startTxt) Select String.Format("{0}", lvi.Tag)
            If tagName.Count = 1 Then
                lvReadTags.Items.Item(i).SubItems(1).Text = tagName(0)
            End If
        Next
    End Sub

End Class
