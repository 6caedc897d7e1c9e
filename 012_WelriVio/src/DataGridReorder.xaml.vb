''' <summary>
''' Shown modally on creation with the grid's column headers in display order; OK gives the columns
''' the new order and marks the output control's layout changed (so it offers to save it).
''' </summary>
Public Class DataGridReorder

    Private ReadOnly dgGrid As DataGrid
    Private ReadOnly ocOutput As WPF_BeltadorOutputControl

    Public Sub New(ByVal dg As DataGrid, ByVal oc As WPF_BeltadorOutputControl)
        InitializeComponent()
        dgGrid = dg
        ocOutput = oc
        For Each col As DataGridColumn In dg.Columns.OrderBy(Function(c) c.DisplayIndex)
            lstColumns.Items.Add(col.Header)
        Next
        Me.ShowDialog()
    End Sub

    Private Sub Move(ByVal iStep As Integer)
        Dim i As Integer = lstColumns.SelectedIndex
        If i < 0 OrElse i + iStep < 0 OrElse i + iStep >= lstColumns.Items.Count Then Exit Sub
        Dim oHeader As Object = lstColumns.Items(i)
        lstColumns.Items.RemoveAt(i)
        lstColumns.Items.Insert(i + iStep, oHeader)
        lstColumns.SelectedIndex = i + iStep
    End Sub

    Private Sub cmdUp_Click(sender As Object, e As RoutedEventArgs) Handles cmdUp.Click
        Move(-1)
    End Sub

    Private Sub cmdDown_Click(sender As Object, e As RoutedEventArgs) Handles cmdDown.Click
        Move(1)
    End Sub

    Private Sub cmdOK_Click(sender As Object, e As RoutedEventArgs) Handles cmdOK.Click
        For i As Integer = 0 To lstColumns.Items.Count - 1
            Dim oHeader As Object = lstColumns.Items(i)
            dgGrid.Columns.First(Function(c) c.Header Is oHeader).DisplayIndex = i
        Next
        ocOutput.bGridDirty = True
        Me.DialogResult = True
    End Sub

End Class
