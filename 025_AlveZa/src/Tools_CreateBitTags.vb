''' <summary>
''' Makes one bit tag per bit of a word tag: same group and source, type BitPos, bit positions 0
''' to the count asked for less one, each named after the word tag and its bit. The new rows are
''' handed on with TagsCreated (not yet added to the table).
''' </summary>
Public Class Tools_CreateBitTags
    Inherits Form

    Public Event TagsCreated(ByVal sender As Object, ByVal newTags As List(Of DataRow))

    Private drWord As DataRow
    Private ReadOnly udBits As New NumericUpDown With {.Minimum = 1, .Maximum = 64, .Value = 16}
    Private ReadOnly txtPrefix As New TextBox With {.Width = 220}
    Private WithEvents cmdCreate As New Button With {.Text = "Create"}

    Public Sub New()
        Text = "Create Bit Tags"
        Size = New Size(360, 170)
        StartPosition = FormStartPosition.CenterParent
        Dim grid As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 2}
        grid.Controls.Add(New Label With {.Text = "Name prefix", .AutoSize = True})
        grid.Controls.Add(txtPrefix)
        grid.Controls.Add(New Label With {.Text = "Bits", .AutoSize = True})
        grid.Controls.Add(udBits)
        grid.Controls.Add(New Label)
        grid.Controls.Add(cmdCreate)
        Controls.Add(grid)
    End Sub

    Public Sub DisplayDialog(ByVal dr As DataRow)
        drWord = dr
        txtPrefix.Text = dr("Name").ToString & "_Bit"
        ShowDialog()
    End Sub

    Private Sub cmdCreate_Click(sender As Object, e As EventArgs) Handles cmdCreate.Click
        Dim newTags As New List(Of DataRow)
        For iBit As Integer = 0 To CInt(udBits.Value) - 1
            Dim dr As DataRow = drWord.Table.NewRow
            dr.ItemArray = drWord.ItemArray
            dr("Name") = txtPrefix.Text & iBit.ToString
            dr("TagType") = AlveZa.Components.Tags.Tag.Tag_Type.BitPos
            dr("BitPos") = iBit
            newTags.Add(dr)
        Next
        RaiseEvent TagsCreated(Me, newTags)
    End Sub
End Class
