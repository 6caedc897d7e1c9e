''' <summary>
''' Modal dialog that pairs a scan item, chosen from the "Name" column of the "ScanItem" table, with
''' a source tag picked in a tag picker window. Display fills the combo box, blocks on ShowDialog
''' and then disposes the picker. The picker's OnSelection event fills the source box, and Accept
''' copies both texts into the public result fields, which callers read after Display returns.
''' </summary>
Public Class DetailAutoStartScanMapping

    Private dsScanItems As DataSet
    Private sDataPath As String

    Public resultScanItem As String = ""
    Public resultSource As String = ""
    Public result As DialogResult

    Private WithEvents _picker As AdministrationUniversalTagPicker


    Sub Display(ByVal scanitems As DataSet, ByVal datapath As String)
        dsScanItems = scanitems
        sDataPath = datapath

        ScanCB.Items.Clear()

        For Each row As DataRow In dsScanItems.Tables("ScanItem").Rows
            ScanCB.Items.Add(row("Name"))
        Next

        result = Me.ShowDialog()
        ' One picker is reused while the dialog is open; dropping it here makes the next Display
        ' build a new one.
        If _picker IsNot Nothing Then
            _picker.Dispose()
            _picker = Nothing
        End If
    End Sub

    Private Sub SelectButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectButton.Click
        ShowPicker()
    End Sub

    Private Sub ShowPicker()

        If _picker Is Nothing Then
            _picker = New AdministrationUniversalTagPicker
            _picker.DisplayForm(sDataPath)
        End If

        _picker.Visible = True

    End Sub

    Private Sub SourceChanged(ByVal data As String) Handles _picker.OnSelection

        SourceTB.Text = data


    End Sub

    Private Sub AcceptButton_Click(sender As Object, e As EventArgs) Handles AcceptButton.Click
        ' Results change only on Accept; otherwise they keep earlier values, initially empty.
        resultScanItem = ScanCB.Text
        resultSource = SourceTB.Text
    End Sub
End Class
