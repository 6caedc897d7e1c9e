''' <summary>
''' Edits the tab pages of a BeltadorTabPanel through a list view that mirrors
''' DisplayTabControl.TabPages position for position, so a list index is also a tab index. Each
''' button changes the tab collection and then calls RefreshData, which rebuilds the list and
''' reselects an item. That reselection raises the selection handler, which loads the edit boxes and
''' records CurrentSelectedIndex for the rename, move and remove buttons.
''' </summary>
Public Class TabPanelTabDesigner
    Private WorkingTabControl As BeltadorTabPanel
    Private CurrentSelectedItemText As String = ""
    Private CurrentSelectedIndex As Integer = -1
    Public Sub New(ByVal WorkingTabPanel As BeltadorTabPanel)

        ' This call is required by the designer.
        InitializeComponent()

        WorkingTabControl = WorkingTabPanel
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub Me_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        RefreshData()
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        Me.Close()
    End Sub

    Private Sub RefreshData()
        TabListView.Items.Clear()
        For Each TabPage As TabPage In WorkingTabControl.DisplayTabControl.TabPages
            TabListView.Items.Add(TabPage.Text)
        Next
        ' With no remembered selection the first tab is chosen; selecting raises
        ' SelectedIndexChanged, which refills the edit boxes.
        If CurrentSelectedItemText = "" Then
            If TabListView.Items.Count > 0 Then
                TabListView.Items(0).Selected = True
            End If
        Else
            ' Tabs are matched by position, so the previous selection survives a rebuild while
            ' its index is still in range.
            If CurrentSelectedIndex >= 0 AndAlso CurrentSelectedIndex < TabListView.Items.Count Then
                TabListView.Items(CurrentSelectedIndex).Selected = True
            End If
        End If
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Selection memory is untouched, so the rebuild reselects the old position, not the new
        ' tab.
        WorkingTabControl.AddTab("New Tab", "", 0)
        RefreshData()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        If TabListView.SelectedItems.Count = 1 Then
            WorkingTabControl.RemoveTab(WorkingTabControl.DisplayTabControl.TabPages(TabListView.SelectedIndices(0)))
            ' Forgetting the selection makes the rebuild fall back to the first tab, since the old
            ' index may now be out of range.
            CurrentSelectedItemText = ""
            CurrentSelectedIndex = -1
            RefreshData()
        End If
    End Sub

    Private Sub TabListView_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabListView.SelectedIndexChanged
        ' Deselecting also raises this event with nothing selected; the guard skips it so the
        ' boxes keep their values.
        If TabListView.SelectedItems.Count = 1 Then
            Dim TabPage As TabPage = WorkingTabControl.DisplayTabControl.TabPages(TabListView.SelectedIndices(0))
            CurrentTabDisplayTextTB.Text = TabPage.Text
            If TabPage.Tag Is Nothing Then
                CurrentTabReadValueTB.Text = ""
            Else
                CurrentTabReadValueTB.Text = TabPage.Tag.ToString()
            End If
            CurrentSelectedItemText = TabPage.Text
            CurrentSelectedIndex = TabListView.SelectedIndices(0)
            IndexLabel.Text = CStr(CurrentSelectedIndex)
        End If
    End Sub


    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        If TabListView.SelectedItems.Count = 1 Then
            ' The lookup uses the stored index because the text box may already hold the new name.
            Dim TabPage As TabPage = WorkingTabControl.DisplayTabControl.TabPages(CurrentSelectedIndex)
            TabPage.Text = CurrentTabDisplayTextTB.Text
            TabPage.Tag = CurrentTabReadValueTB.Text
            ' Store the new name of the selected tab.
            CurrentSelectedItemText = TabPage.Text
            RefreshData()
        End If
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Dim index As Integer = CurrentSelectedIndex
        ' For example, index 2 swaps with 1 and the remembered index follows to 1; at index 0 only
        ' the rebuild runs.
        If index - 1 >= 0 Then
            SwapTabs(index, index - 1)
            CurrentSelectedIndex = index - 1
        End If
        RefreshData()
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        Dim index As Integer = CurrentSelectedIndex
        ' With three tabs, index 1 swaps with 2, while index 2 gives 3, which is not below the
        ' count, so nothing moves.
        If index + 1 < WorkingTabControl.DisplayTabControl.TabPages.Count Then
            SwapTabs(index, index + 1)
            CurrentSelectedIndex = index + 1
        End If
        RefreshData()
    End Sub

    Private Sub SwapTabs(ByVal current As Integer, ByVal final As Integer)
        ' Each page needs at least one child control. Their names are saved and written back after
        ' the swap, so each position keeps its name and names do not travel with the pages.
        Dim CurrentName As String = WorkingTabControl.DisplayTabControl.TabPages(current).Controls(0).Name
        Dim FinalName As String = WorkingTabControl.DisplayTabControl.TabPages(final).Controls(0).Name
        Dim FinalTab As TabPage = WorkingTabControl.DisplayTabControl.TabPages(final)
        WorkingTabControl.DisplayTabControl.TabPages(final) = WorkingTabControl.DisplayTabControl.TabPages(current)
        WorkingTabControl.DisplayTabControl.TabPages(current) = FinalTab
        WorkingTabControl.DisplayTabControl.TabPages(final).Controls(0).Name = FinalName
        WorkingTabControl.DisplayTabControl.TabPages(current).Controls(0).Name = CurrentName
        ' Moves the tab control's selected index along with the page, so the same page stays
        ' shown.
        If WorkingTabControl.DisplayTabControl.SelectedIndex = current Then
            WorkingTabControl.DisplayTabControl.SelectedIndex = final
        ElseIf WorkingTabControl.DisplayTabControl.SelectedIndex = final Then
            WorkingTabControl.DisplayTabControl.SelectedIndex = current
        End If
    End Sub
End Class
