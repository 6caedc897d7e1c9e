' Lets the user edit a list of DisabledDisplayInfo entries, each a display label paired with a
' base text, inside a modal dialog. ShowForm keeps a reference to the caller's list, and every
' button handler changes that same list in place before calling RefreshDisplay to rebuild the list
' view from it. Because of this, edits reach the caller's list as they are made, whatever result
' the dialog returns. Each list-view row carries its entry in Tag, which is how the handlers find
' the entry in the list.
Imports SeldaVex.BeltadorScannerBox

Public Class ScannerDisabledLabelDesigner

#Region "Public Methods"

    Public Function ShowForm(ByRef initial As List(Of DisabledDisplayInfo), Optional Parent As IWin32Window = Nothing) As DialogResult
        ' The list must be assigned before RefreshDisplay, which loops over it.
        workingDisabledList = initial
        RefreshDisplay()
        If Parent Is Nothing Then
            Return ShowDialog()
        Else
            Return ShowDialog(Parent)
        End If

    End Function


#End Region

#Region "Private Methods"
    Private Sub RefreshDisplay()
        ' Re-selection matches on label text, so when several rows share a label, all of them end
        ' up selected.
        Dim prevSelection As String = ""
        If DisabledDisplayLV.SelectedItems.Count > 0 Then
            prevSelection = DisabledDisplayLV.SelectedItems(0).SubItems(0).Text
        End If
        DisabledDisplayLV.Items.Clear()
        For Each item As DisabledDisplayInfo In workingDisabledList
            Dim li As New ListViewItem(item.DisplayLabel)
            li.SubItems.Add(item.DisplayBaseText)
            li.Tag = item
            DisabledDisplayLV.Items.Add(li)
            If Not String.IsNullOrEmpty(prevSelection) Then
                If item.DisplayLabel.Equals(prevSelection) Then li.Selected = True
            End If
        Next
    End Sub

    Private Sub AddButton_Click(sender As Object, e As EventArgs) Handles AddButton.Click
        ' A new entry has an empty base text until a double-click sets one.
        workingDisabledList.Add(New DisabledDisplayInfo(LabelDisplayTB.Text, ""))
        RefreshDisplay()
    End Sub

    Private Sub UpdateButton_Click(sender As Object, e As EventArgs) Handles UpdateButton.Click
        If DisabledDisplayLV.SelectedItems.Count = 1 Then
            Dim toReplace As DisabledDisplayInfo = DisabledDisplayLV.SelectedItems(0).Tag
            ' Only the label changes here, and the base text carries over. Removing the entry and
            ' inserting at the same index keeps its place: in [A,B,C], B at 1 is removed, giving
            ' [A,C], and the new entry goes in at 1, giving [A,B',C].
            Dim replaceWith As New DisabledDisplayInfo(LabelDisplayTB.Text, toReplace.DisplayBaseText)
            Dim idx As Integer = workingDisabledList.IndexOf(toReplace)
            workingDisabledList.Remove(toReplace)
            workingDisabledList.Insert(idx, replaceWith)
            RefreshDisplay()
        End If
    End Sub

    Private Sub DisabledDisplayLV_SelectedIndexChanged(sender As Object, e As EventArgs) Handles DisabledDisplayLV.SelectedIndexChanged
        If DisabledDisplayLV.SelectedItems.Count > 0 Then
            ' Putting the label into the text box lets Update edit it.
            LabelDisplayTB.Text = DisabledDisplayLV.SelectedItems(0).SubItems(0).Text
        Else
            LabelDisplayTB.Clear()
        End If
    End Sub

    Private Sub DeleteButton_Click(sender As Object, e As EventArgs) Handles DeleteButton.Click
        If DisabledDisplayLV.SelectedItems.Count = 1 Then
            Dim toDelete As DisabledDisplayInfo = DisabledDisplayLV.SelectedItems(0).Tag
            workingDisabledList.Remove(toDelete)
            RefreshDisplay()
        End If
    End Sub

    Private Sub DisabledDisplayLV_DoubleClick(sender As Object, e As EventArgs) Handles DisabledDisplayLV.DoubleClick
        If DisabledDisplayLV.SelectedItems.Count = 1 Then
            Dim original As DisabledDisplayInfo = DisabledDisplayLV.SelectedItems(0).Tag
            ' The selector opens preloaded with the current base text. The label stays the same,
            ' and only an OK result replaces the entry at its old index.
            FormHandler.getInstance.ParseTextSelector.InputText.Text = original.DisplayBaseText
            If FormHandler.getInstance.ParseTextSelector.DisplayDialog(Me) = DialogResult.OK Then
                Dim newInfo As New DisabledDisplayInfo(original.DisplayLabel, FormHandler.getInstance.ParseTextSelector.InputText.Text)
                Dim idx As Integer = workingDisabledList.IndexOf(original)
                workingDisabledList.Remove(original)
                workingDisabledList.Insert(idx, newInfo)
                RefreshDisplay()
            End If
        End If

    End Sub

    Private Sub IndexUpButton_Click(sender As Object, e As EventArgs) Handles IndexUpButton.Click
        If DisabledDisplayLV.SelectedItems.Count = 1 Then
            Dim item As DisabledDisplayInfo = DisabledDisplayLV.SelectedItems(0).Tag
            ' For the top row, idx is -1, so nothing moves.
            Dim idx = workingDisabledList.IndexOf(item) - 1
            If idx >= 0 Then
                workingDisabledList.Remove(item)
                workingDisabledList.Insert(idx, item)
                RefreshDisplay()
            End If
        End If
    End Sub

    Private Sub IndexDownButton_Click(sender As Object, e As EventArgs) Handles IndexDownButton.Click
        If DisabledDisplayLV.SelectedItems.Count = 1 Then
            Dim item As DisabledDisplayInfo = DisabledDisplayLV.SelectedItems(0).Tag
            ' The index is checked against the full count before removal. For A at 0 in [A,B,C],
            ' idx 1 is less than 3, the list becomes [B,C], and A is inserted at 1, giving
            ' [B,A,C]. For the last row, idx equals Count, so nothing moves.
            Dim idx = workingDisabledList.IndexOf(item) + 1
            If idx < workingDisabledList.Count() Then
                workingDisabledList.Remove(item)
                workingDisabledList.Insert(idx, item)
                RefreshDisplay()
            End If
        End If
    End Sub

#End Region

#Region "Working Variables"
    ''' <summary>
    ''' This is the same list object that was passed to ShowForm.
    ''' </summary>
    Private workingDisabledList As List(Of DisabledDisplayInfo)

#End Region
End Class
