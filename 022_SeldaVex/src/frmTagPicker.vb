' Modal tag picker with two modes: Generic builds a free list of tag names, and Specific binds
' each "tagfor_" column of a saved record to a tag. DisplayDialog is the entry point. It sets the
' mode, rebuilds the tag catalog through ReProcessTagList and seeds the panels from the
' ReadDisplayObject. It then shows the form and, once the form closes, copies the edits into
' GenericResult or SpecificsResult. Every button, key and mouse handler branches on CurrentType,
' so that field must be set before the form appears. lviMap holds every catalog row so the filter
' can rebuild the visible list without reading the tag source again.
Option Strict On
Option Explicit On
Imports MeldeNor
Imports AlveZa.Components
Imports CytaLio
Imports AlveZa

Public Class frmTagPicker

    Public Enum FormMode
        Generic
        Specific
    End Enum
    ''' <summary>
    ''' Set only by DisplayDialog, so the mode stays fixed for the whole time the form is shown.
    ''' </summary>
    Private CurrentType As FormMode
#Region "Properties"
    ''' <summary>
    ''' Nothing until DisplayDialog has run once. In Generic mode it is replaced by an empty
    ''' DataTable.
    ''' </summary>
    Private dtResult As DataTable
    Public ReadOnly Property SpecificsResult As DataTable
        Get
            Return dtResult
        End Get
    End Property
    ''' <summary>
    ''' Nothing until DisplayDialog has run once. In Specific mode it is replaced by an empty list.
    ''' </summary>
    Private lResult As List(Of String)
    Public ReadOnly Property GenericResult As List(Of String)
        Get
            Return lResult
        End Get
    End Property
#End Region

#Region "Form Show and Code"
    ''' <summary>
    ''' Keyed by tag FullName. It holds the same ListViewItem objects shown in lvTagList, so
    ''' DoFilter can add them back after the list is cleared.
    ''' </summary>
    Private lviMap As Dictionary(Of String, ListViewItem)
    Public Function DisplayDialog(rdo As ReadDisplayObject, type As FormMode) As System.Windows.Forms.DialogResult
        CurrentType = type
        ' Rebuilding creates new items, which also drops any highlight colours left by an earlier
        ' filter.
        ReProcessTagList()
        lvSpecificTags.Items.Clear()
        lbSelectedTags.Items.Clear()
        'LOAD SELECTED TAGS
        For Each kvp As KeyValuePair(Of String, Object) In rdo.TagMap
            ' The keys of rdo.TagMap are loaded in both modes, but the list box is only visible in
            ' Generic mode.
            lbSelectedTags.Items.Add(kvp.Key)
        Next

        If CurrentType = FormMode.Generic Then
            lvTagList.MultiSelect = True
            pSpecificTagPick.Visible = False
            pGeneralTagPick.Visible = True
        ElseIf CurrentType = FormMode.Specific Then
            lvTagList.MultiSelect = False
            ' Only the first row of the saved table is read. For example, a column "tagfor_Speed"
            ' holding "Line1.Speed" becomes the row {"Speed", "Line1.Speed"}.
            Dim saved As DataTable = rdo.Save
            For Each dc As DataColumn In saved.Columns
                If dc.ColumnName.StartsWith("tagfor_") Then
                    Dim value As String
                    ' A DBNull value shows as an empty string, and that empty text is what gets
                    ' written back after the dialog closes.
                    If (TypeOf saved.Rows(0).Item(dc.ColumnName) Is DBNull) Then
                        value = ""
                    Else
                        value = CStr(saved.Rows(0).Item(dc.ColumnName))
                    End If
                    Dim mycolumns() As String = {dc.ColumnName.Replace("tagfor_", ""), value}
                    Dim litem As New ListViewItem(mycolumns)
                    lvSpecificTags.Items.Add(litem)
                End If
            Next
            ' This needs at least one "tagfor_" column. With none, Items(0) throws
            ' ArgumentOutOfRangeException.
            lvSpecificTags.Items(0).Selected = True
            pGeneralTagPick.Visible = False
            pSpecificTagPick.Visible = True
        End If


        Me.StartPosition = FormStartPosition.CenterParent
        Dim res = Me.ShowDialog()

        ' The results are built whatever button closed the form, so callers must check the
        ' returned DialogResult before using them.
        If CurrentType = FormMode.Generic Then
            dtResult = New DataTable
            lResult = New List(Of String)
            For Each aString As String In lbSelectedTags.Items
                lResult.Add(aString)
            Next
        ElseIf CurrentType = FormMode.Specific Then
            lResult = New List(Of String)
            dtResult = rdo.Save
            For Each it As ListViewItem In lvSpecificTags.Items
                ' The "tagfor_" prefix is put back in front of the name column, so the row
                ' {"Speed", "X"} sets column "tagfor_Speed" to "X".
                dtResult.Rows(0).Item("tagfor_" & it.SubItems(0).Text) = it.SubItems(1).Text
            Next
        End If

        Return res
    End Function

    Private Sub ReProcessTagList()

        Dim lastobject As Integer = -1
        lvTagList.Items.Clear()
        If lviMap Is Nothing Then
            lviMap = New Dictionary(Of String, ListViewItem)
        End If
        lviMap.Clear()
        For Each tg As Tags.Tag In TagHandler.GetInstance.GetAllTags()
            Dim myitems() As String
            ' lastobject is the index of the row added just before, starting at -1. When tags in a
            ' run share a GroupName, only the first row shows it: A/t1, A/t2, B/t3 display as "A",
            ' "", "B".
            If lvTagList.Items.Count > 0 AndAlso lastobject <> -1 Then
                If CType(lvTagList.Items(lastobject).Tag, Tags.Tag).GroupName = tg.GroupName Then
                    myitems = {"", tg.Name, tg.Alias}
                Else
                    myitems = {tg.GroupName, tg.Name, tg.Alias}
                End If
            Else
                myitems = {tg.GroupName, tg.Name, tg.Alias}
            End If

            Dim lvi As New ListViewItem(myitems)
            lvi.Tag = tg
            lvTagList.Items.Add(lvi)
            ' Dictionary.Add throws ArgumentException if two tags share a FullName.
            lviMap.Add(tg.FullName, lvi)
            lastobject += 1
        Next

        lvTagList.SelectedItems.Clear()
        lvTagList.FullRowSelect = True
        If lvTagList.Items.Count > 0 Then lvTagList.Items(0).Selected = True
    End Sub
    ''' <summary>
    ''' The same handler runs when the catalog list is double-clicked.
    ''' </summary>
    Private Sub btnFromTaglist_Click(sender As Object, e As EventArgs) Handles btnFromTaglist.Click, lvTagList.DoubleClick
        If CurrentType = FormMode.Generic Then
            For Each lvi As ListViewItem In lvTagList.SelectedItems
                Dim currenttag As Tags.Tag
                If TypeOf (lvi.Tag) Is Tags.Tag Then
                    currenttag = CType(lvi.Tag, Tags.Tag)
                    ' A name already in the list is not added a second time.
                    If lbSelectedTags.Items.Contains(currenttag.FullName) Then

                    Else
                        lbSelectedTags.Items.Add(currenttag.FullName)
                    End If
                End If
            Next
        ElseIf CurrentType = FormMode.Specific Then
            If lvSpecificTags.SelectedIndices.Count > 0 AndAlso lvTagList.SelectedItems.Count > 0 Then
                ' Only the first selection on each side is used. The selected binding row gets the
                ' ToString text of the chosen tag object.
                lvSpecificTags.Items(lvSpecificTags.SelectedIndices(0)).SubItems(1).Text = lvTagList.SelectedItems(0).Tag.ToString
            End If
        End If
    End Sub
    Private Sub btnRemoveTag_Click(sender As Object, e As EventArgs) Handles btnRemoveTag.Click
        If CurrentType = FormMode.Generic Then
            ' The selected items are copied first, because removing them while enumerating
            ' SelectedItems would change that collection during the loop.
            Dim sitems As New List(Of String)
            For Each item As String In lbSelectedTags.SelectedItems
                sitems.Add(item)
            Next
            For Each item As String In sitems
                lbSelectedTags.Items.Remove(item)
            Next
        ElseIf CurrentType = FormMode.Specific Then
            ' In Specific mode, removing clears the binding value and keeps the row.
            If lvSpecificTags.SelectedItems.Count > 0 Then lvSpecificTags.SelectedItems(0).SubItems(1).Text = ""
        End If
    End Sub
    Private Sub lbSelectedTagList_KeyPressed(sender As Object, e As KeyEventArgs) Handles lbSelectedTags.KeyUp
        If e.KeyCode = Keys.Delete Then
            btnRemoveTag_Click(sender, e)
        End If
    End Sub
    Private Sub btnAddTag_Click(sender As Object, e As EventArgs) Handles btnAddTag.Click
        ' Empty input is ignored and duplicate input is not added again.
        If tbAddTag.Text = "" Then
        Else
            If lbSelectedTags.Items.Contains(tbAddTag.Text) Then

            Else
                lbSelectedTags.Items.Add(tbAddTag.Text)
            End If
        End If
        ' The typed entry is selected whether it was added now or already present.
        lbSelectedTags.SelectedItem = tbAddTag.Text
        tbAddTag.Text = ""
    End Sub
    Private Sub tbAddTag_KeyPressed(sender As Object, e As KeyEventArgs) Handles tbAddTag.KeyUp
        If e.KeyCode = Keys.Enter Then
            btnAddTag_Click(sender, e)
        End If
    End Sub

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

#End Region


#Region "Filter"
    Private Sub FilterButton_Click(sender As Object, e As EventArgs) Handles FilterButton.Click
        DoFilter()
    End Sub
    Private Sub DoFilter()
        lvTagList.Items.Clear()

        ' Both sides are lowercased, so the match ignores case. A blank filter restores the full
        ' catalog and clears the count.
        Dim SearchText = FilterBox.Text.ToLower
        If String.IsNullOrWhiteSpace(SearchText) Then
            ReProcessTagList()
            ResultsLabel.Text = ""
            Return
        End If

        Dim Count As Integer = 0

        ' The loop walks the map instead of the list, because the list was cleared above.
        ' Resetting the colours first removes highlights left by the last search.
        For Each lv In lviMap.Values
            For Each si As ListViewItem.ListViewSubItem In lv.SubItems
                si.BackColor = lvTagList.BackColor
                si.ForeColor = lvTagList.ForeColor
            Next
            For sti = 0 To lv.SubItems.Count - 1
                lv.UseItemStyleForSubItems = False
                If lv.SubItems(sti).Text.ToLower.Contains(SearchText) Then
                    lv.SubItems(sti).BackColor = Color.FromArgb(39, 174, 96)
                    lv.SubItems(sti).ForeColor = Color.White
                    lvTagList.Items.Add(lv)
                    Count += 1
                    ' Only the first matching column of a row is highlighted, and the row is added
                    ' and counted once.
                    Exit For
                End If
            Next

        Next
        ResultsLabel.Text = $"{Count} items found!"
    End Sub


    Private Sub lvSpecificTags_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvSpecificTags.DoubleClick
        If lvSpecificTags.SelectedItems.Count < 1 Then
            Return
        End If
        Dim OldValue = lvSpecificTags.SelectedItems(0).SubItems(1).Text
        ' OldValue is passed ByRef, so it holds the edited text when the dialog returns.
        If InputBox($"Set Tag to LITERAL:", (lvSpecificTags.SelectedItems(0).SubItems(0).Text & " Value"), OldValue) = System.Windows.Forms.DialogResult.OK Then
            lvSpecificTags.SelectedItems(0).SubItems(1).Text = OldValue
        End If
    End Sub

    Private Sub lbSelectedTags_OpenContextMenu(sender As Object, e As MouseEventArgs) Handles lbSelectedTags.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' Right-clicking selects the row under the pointer first, so the context menu acts on
            ' that row.
            Dim index As Integer = lbSelectedTags.IndexFromPoint(e.X, e.Y)
            If index <> ListBox.NoMatches Then
                lbSelectedTags.SetSelected(index, True)
            End If
            ContextMenuStrip1.Show(MousePosition)
        End If
    End Sub
    Private Sub lvSpecificTags_OpenContextMenu(sender As Object, e As MouseEventArgs) Handles lvSpecificTags.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ContextMenuStrip1.Show(MousePosition)
        End If
    End Sub

#End Region

    ''' <summary>
    ''' This builds a small modal prompt in code. AcceptButton and CancelButton let Enter and Escape
    ''' close it with OK or Cancel.
    ''' </summary>
    Public Shared Function InputBox(ByVal title As String, ByVal promptText As String, ByRef value As String) As DialogResult
        Dim form As New Form()
        Dim label As New Label()
        Dim textBox As New TextBox()
        Dim buttonOk As New Button()
        Dim buttonCancel As New Button()

        form.Text = title
        label.Text = promptText
        textBox.Text = value

        buttonOk.Text = "OK"
        buttonCancel.Text = "Cancel"
        buttonOk.DialogResult = System.Windows.Forms.DialogResult.OK
        buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel

        label.SetBounds(9, 20, 372, 13)
        textBox.SetBounds(12, 36, 372, 20)
        buttonOk.SetBounds(228, 72, 75, 23)
        buttonCancel.SetBounds(309, 72, 75, 23)

        label.AutoSize = True
        textBox.Anchor = textBox.Anchor Or AnchorStyles.Right
        buttonOk.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        buttonCancel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right

        form.ClientSize = New Size(396, 107)
        form.Controls.AddRange(New Control() {label, textBox, buttonOk, buttonCancel})
        ' The width is at least 300 pixels, or the label's right edge plus 10. A label ending at
        ' 350 gives a width of 360. The right anchors make the text box stretch and the buttons
        ' move with this width.
        form.ClientSize = New Size(Math.Max(300, label.Right + 10), form.ClientSize.Height)
        form.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedDialog
        form.StartPosition = FormStartPosition.CenterScreen
        form.MinimizeBox = False
        form.MaximizeBox = False
        form.AcceptButton = buttonOk
        form.CancelButton = buttonCancel

        Dim dialogResult As DialogResult = form.ShowDialog()
        ' value is overwritten even on Cancel, so callers must check the returned result. The text
        ' is read before the form is disposed.
        value = textBox.Text
        form.Dispose()
        Return dialogResult
    End Function

    Private Async Sub WriteTagToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles WriteTagToolStripMenuItem.Click
        Dim tagtoWrite As String = ""
        If CurrentType = FormMode.Generic Then
            ' Writing needs exactly one selected entry. Otherwise the handler returns and does
            ' nothing.
            If lbSelectedTags.SelectedItems.Count = 1 Then
                tagtoWrite = lbSelectedTags.SelectedItems(0).ToString
            Else
                Return
            End If
        ElseIf CurrentType = FormMode.Specific Then
            If lvSpecificTags.SelectedItems.Count = 1 Then
                ' In Specific mode the tag sent for writing is the bound value in column 1, not
                ' the field name.
                tagtoWrite = lvSpecificTags.SelectedItems(0).SubItems(1).Text
            Else
                Return
            End If
        End If
        ' The write form opens only after the asynchronous permission check succeeds. It takes its
        ' host and port from the connection handler instance obtained for localhost.
        If Await LoginScreen.HasPermissions("EditTagValueFromHMI", frmMainScreen.getInstance) Then
            Dim twf As New WriteSingleTag With {.TopLevel = True}
            twf.DisplayForm(DSEConnectionHandler.getInstance("localhost", 19336).Host, DSEConnectionHandler.getInstance("localhost", 19336).Port, tagtoWrite, Me)
        End If
    End Sub
End Class
