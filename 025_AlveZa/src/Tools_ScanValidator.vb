''' <summary>
''' Tries scans against the scanner configuration (ScannerConfig.xml of the configuration
''' folder): pick a scan item, type or paste scans one a line, and each line is checked against
''' the item's rules, with the values it feeds to outgoing and branch items marked.
''' </summary>
Public Class Tools_ScanValidator
    Inherits Form

    Private ReadOnly colScanItems As New ScanItemCollection
    Private WithEvents cboScan As New ComboBox With {.Dock = DockStyle.Top, .DropDownStyle = ComboBoxStyle.DropDownList}
    Private txtScans As ScanTextControl

    Public Sub New()
        Text = "Scan Validator"
        Size = New Size(640, 420)
        Dim ds As DataSet = Files.ReadLocalDataSet(Files.SCANNERCONFIG)
        For Each dr As DataRow In ds.Tables("ScanItem").Rows
            colScanItems.Add(New ScanItem(dr, ds.Tables("Validation").Select("ScanItem_Id=" & dr("ScanItem_Id"))))
        Next
        cboScan.Items.AddRange((From s As ScanItem In colScanItems Where s.Type.ToUpper = "INCOMING" Select s.Name).ToArray)
        Controls.Add(cboScan)
    End Sub

    ''' <summary>
    ''' Selects the scan item of that name, when there is one.
    ''' </summary>
    Public Sub SetScan(ByVal sName As String)
        If cboScan.Items.Contains(sName) Then cboScan.SelectedItem = sName
    End Sub

    Private Sub cboScan_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboScan.SelectedIndexChanged
        If txtScans IsNot Nothing Then
            Controls.Remove(txtScans)
            txtScans.Dispose()
        End If
        txtScans = New ScanTextControl(colScanItems.Item(CStr(cboScan.SelectedItem)), colScanItems) With {.Dock = DockStyle.Fill}
        Controls.Add(txtScans)
        txtScans.BringToFront()
    End Sub
End Class
