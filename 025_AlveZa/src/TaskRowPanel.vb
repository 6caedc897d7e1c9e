''' <summary>
''' An action panel of the task editor that edits text columns of the task row itself (a column
''' the row's table lacks is added to it).
''' </summary>
Public Class TaskRowPanel
    Inherits UserControl
    Implements ITaskAction

    Private ReadOnly grid As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 2}
    Private ReadOnly columnNames As String()

    Protected Sub New(ByVal ParamArray sColumns As String())
        columnNames = sColumns
        grid.ColumnStyles.Add(New ColumnStyle(SizeType.AutoSize))
        grid.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100))
        Controls.Add(grid)
    End Sub

    Public Sub SetParentRow(ByVal data As DataRow) Implements ITaskAction.SetParentRow
        grid.Controls.Clear()
        For Each sColumn As String In columnNames
            If Not data.Table.Columns.Contains(sColumn) Then data.Table.Columns.Add(sColumn, GetType(String)).DefaultValue = ""
            Dim txt As New TextBox With {.Text = data(sColumn).ToString, .Dock = DockStyle.Fill}
            Dim sName As String = sColumn
            AddHandler txt.TextChanged, Sub() data(sName) = txt.Text
            grid.Controls.Add(New Label With {.Text = sColumn, .AutoSize = True})
            grid.Controls.Add(txt)
        Next
    End Sub

    ''' <summary>
    ''' Nothing is returned: the boxes write straight into the task row.
    ''' </summary>
    Public Function GetResultRows() As DataRow() Implements ITaskAction.GetResultRows
        Return New DataRow() {}
    End Function
End Class
