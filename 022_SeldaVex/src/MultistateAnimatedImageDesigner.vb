Imports MeldeNor.HMI.Imaging

''' <summary>
''' Sets up an animated multistate image: the tag it follows and, for each value of that tag, the
''' frames of the animation to play and whether they loop. The rows are read back when it closes.
''' </summary>
Public Class MultistateAnimatedImageDesigner
    Inherits Form

    Public tagName As String
    Public listIT As New List(Of ImageTarget)

    Private ReadOnly txtTag As New TextBox With {.Dock = DockStyle.Top}
    Private ReadOnly dgvTargets As New DataGridView With {.Dock = DockStyle.Fill}

    Public Sub New(tag As String, box As TargetedPictureBox)
        Text = "Animated Image Setup"
        Size = New Size(520, 360)
        txtTag.Text = tag
        dgvTargets.Columns.Add("Value", "Tag Value")
        dgvTargets.Columns.Add("StartFrame", "Start Frame")
        dgvTargets.Columns.Add("EndFrame", "End Frame")
        dgvTargets.Columns.Add(New DataGridViewCheckBoxColumn With {.Name = "Loop", .HeaderText = "Loop"})
        If box IsNot Nothing Then
            For Each t As ImageTarget In box.targets
                dgvTargets.Rows.Add(t.Value, t.StartFrame, t.EndFrame, t.Loop)
            Next
        End If
        Dim btnOK As New Button With {.Text = "OK", .Dock = DockStyle.Bottom, .DialogResult = DialogResult.OK}
        Controls.Add(dgvTargets)
        Controls.Add(txtTag)
        Controls.Add(btnOK)
    End Sub

    Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
        tagName = txtTag.Text
        listIT.Clear()
        For Each row As DataGridViewRow In dgvTargets.Rows
            If Not row.IsNewRow AndAlso row.Cells("Value").Value IsNot Nothing Then
                listIT.Add(New ImageTarget(CInt(row.Cells("StartFrame").Value), CInt(row.Cells("EndFrame").Value), CStr(row.Cells("Value").Value), CBool(If(row.Cells("Loop").Value, False))))
            End If
        Next
        MyBase.OnFormClosing(e)
    End Sub

End Class
