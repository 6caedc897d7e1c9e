''' <summary>
''' Builds an ISO 15434 message (format 06: data identifier and value per field) and puts it in
''' the barcode form's text: "[)>" RS "06" GS field GS field ... RS EOT. Closing only hides it,
''' so the fields stay for the next time.
''' </summary>
Public Class DetailISO
    Inherits Form

    Private ReadOnly barcodeForm As AdministrationBarCode
    Private ReadOnly dgvFields As New DataGridView With {.Dock = DockStyle.Fill, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill}
    Private WithEvents cmdBuild As New Button With {.Text = "Use as Base Text", .Dock = DockStyle.Bottom}

    Public Sub New(ByVal parent As AdministrationBarCode)
        barcodeForm = parent
        Text = "ISO 15434"
        Size = New Size(420, 320)
        dgvFields.Columns.Add("Identifier", "Data Identifier")
        dgvFields.Columns.Add("Value", "Data")
        Controls.Add(dgvFields)
        Controls.Add(cmdBuild)
    End Sub

    Private Sub cmdBuild_Click(sender As Object, e As EventArgs) Handles cmdBuild.Click
        Dim fields = From r As DataGridViewRow In dgvFields.Rows Where Not r.IsNewRow
                     Select CStr(r.Cells(0).Value) & CStr(r.Cells(1).Value)
        barcodeForm.Data.Text = "[)>" & Chr(30) & "06" & Chr(29) & String.Join(Chr(29), fields) & Chr(30) & Chr(4)
    End Sub

    Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Hide()
        End If
        MyBase.OnFormClosing(e)
    End Sub
End Class
