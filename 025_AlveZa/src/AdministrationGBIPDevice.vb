' An editor for serial device settings kept as rows of an "INFICON" table in a local dataset. On
' load it reads the dataset and keeps a copy as the baseline. The list view shows one item per
' row, with the DataRow itself in the item's Tag. Selecting an item fills the controls from that
' row, and each control change writes every control back into the row unless the form is filling
' them. Saving compares the dataset XML with the baseline, writes either through an HTTP PutFile
' request or to DataPath with a backup, and moves the baseline forward only when the write
' succeeds; closing the form prompts while the two differ.
Imports System.Windows.Forms
Imports AlveZa.FenbeTro
Imports BeltadorGlobal
Imports MeldeNor
Imports CytaLio
Imports DataservAnalytics
Imports AlveZa.Global
Imports System.IO.Ports

Public Class AdministrationGBIPDevice
    Dim dsInficons As System.Data.DataSet
    Dim dsOriginal As System.Data.DataSet
    ''' <summary>
    ''' Declared without a type, so it is an Object; a value beginning with "HTTP" in any case sends
    ''' saves to a server instead of the file system.
    ''' </summary>
    Dim sDataPath ' Location of data settings.
    ''' <summary>
    ''' True while the selection handler fills the controls, so ControlChanged ignores the change
    ''' events that filling raises.
    ''' </summary>
    Dim formUpdating = False

    Public Property DataPath As String
        Get
            Return sDataPath
        End Get
        Set(ByVal Value As String)
            sDataPath = Value
        End Set
    End Property

    Private Sub AdministrationInficon_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Analytics.Instance.Form(Text)

        dsInficons = Files.ReadLocalDataSet(Files.INFICON)
        ' Baseline compared by XML text in SaveData and FormClosing; it is replaced only after a
        ' successful write.
        dsOriginal = dsInficons.Copy()

        LoadView()
    End Sub

    Private Sub LoadView()
        InficonView.Items.Clear()
        For Each row As DataRow In dsInficons.Tables("INFICON").Rows
            Dim item As ListViewItem = New ListViewItem(row("Name").ToString)
            ' Keeping the row itself means edits in ControlChanged go straight into dsInficons,
            ' with no separate copy to sync.
            item.Tag = row
            InficonView.Items.Add(item)
        Next
    End Sub

    Private Sub InficonView_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles InficonView.SelectedIndexChanged
        If InficonView.SelectedItems.Count > 0 Then
            ' Without this flag, each combo fill would fire ControlChanged, which reads every
            ' control, including ones not yet loaded for this row, and writes them into the row.
            formUpdating = True ' Prevents updates to object when controls change.
            Dim InficonRow As DataRow = InficonView.SelectedItems(0).Tag
            ' A null DeviceName would make CInt below throw; the default is written into the row,
            ' so merely selecting an old row can make the dataset differ from the baseline.
            If IsDBNull(InficonRow("DeviceName")) Then InficonRow("DeviceName") = 0
            ' Load model combo.
            Functions.FillEnumCombo(Portbox, SharedSerialEnumerations.SerialPortType.DefaultFramework, CInt(InficonRow("PortType")))
            Functions.FillEnumCombo(StopBits, System.IO.Ports.StopBits.One, CInt(InficonRow("StopBits")))
            Functions.FillEnumCombo(HandShake, System.IO.Ports.Handshake.None, CInt(InficonRow("Handshake")))
            Functions.FillEnumCombo(Parity, System.IO.Ports.Parity.None, CInt(InficonRow("Parity")))

            Functions.FillEnumCombo(DeviceNameBox, Device.DeviceType.P3000, CInt(InficonRow("DeviceName")))

            ' Load name rows

            PortNum.Text = CStr(InficonRow("PortNumber"))
            BaudRate.Text = CStr(InficonRow("BaudRate"))
            DataBits.Text = CStr(InficonRow("DataBits"))
            Terminator.Text = CStr(InficonRow("Terminator"))
            ' As with DeviceName, a null Optional is replaced in the row itself before CBool reads
            ' it.
            If IsDBNull(InficonRow("Optional")) Then InficonRow("Optional") = False
            If CBool(InficonRow("Optional")) Then
                OptionYes.Checked = True
            Else
                OptionNo.Checked = True
            End If


            formUpdating = False
        End If
    End Sub

    Private Sub AdministrationGBIPDevice_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Any difference in the full XML counts as a change, including added or removed rows.
        If dsInficons.GetXml <> dsOriginal.GetXml() Then
            Dim answer As MsgBoxResult = MsgBox("Device information has changed, would you like to save now?", MsgBoxStyle.YesNoCancel, "Save Changes?")
            If answer = MsgBoxResult.Yes Then
                SaveData()
                ' SaveData shows failures in a message box instead of throwing; if the baseline
                ' still differs afterwards, the write failed and closing is cancelled so the edits
                ' are not lost.
                If dsInficons.GetXml <> dsOriginal.GetXml() Then e.Cancel = True
            ElseIf answer = MsgBoxResult.Cancel Then
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub SaveData()
        If dsInficons.GetXml <> dsOriginal.GetXml() Then
            ' Data is changed write out to disk.
            If sDataPath.ToUpper().StartsWith("HTTP") Then
                Dim oUri As Uri = New Uri(sDataPath)
                Dim host As String = oUri.Host
                ' When the URI names no port, Uri.Port gives the scheme's default, for example 80
                ' for http.
                Dim port As String = oUri.Port

                Dim tmpFile As String = System.IO.Path.GetTempFileName()
                dsInficons.WriteXml(tmpFile)
                Dim dsf As BeltaDorFile = New BeltaDorFile(tmpFile)
                dsf.Name = "Inficon.xml"
                ' The device file is serialized to Base64 and sent in the query string; the
                ' server's reply is read as dataset XML from this same URL.
                Dim url As String = oUri.Scheme & "://" & host & ":" & port & "/PutFile?File=" & Functions.SerializeToBase64(dsf)
                ' Get status tables.
                Dim dsResponse As DataSet = New DataSet()
                Try
                    dsResponse.ReadXml(url)

                    ' Status 1 in the first row of the first table means success; any other value
                    ' shows ObjectData as the error. A reply with no table or row throws and is
                    ' reported by the handler below.
                    If dsResponse.Tables(0).Rows(0)("ResponseStatus") = 1 Then
                        ' Success
                        dsOriginal = dsInficons.Copy()
                    Else
                        MsgBox("Failed to write Inficon Dataset: " & dsResponse.Tables(0).Rows(0)("ObjectData"), MsgBoxStyle.Exclamation, "Write Failure")
                    End If
                Catch ex As Exception
                    MsgBox("Failed to write Inficon Dataset: " & ex.Message, MsgBoxStyle.Exclamation, "Write Failure")
                End Try
                ' The temp file is removed whether or not the upload worked; errors while deleting
                ' it are ignored.
                Try
                    System.IO.File.Delete(tmpFile)
                Catch ex As Exception
                End Try
            Else
                Try
                    Functions.WriteDatasetWithBackup(sDataPath, "Inficon.xml", dsInficons, dsOriginal)
                Catch ex As Exception
                    MsgBox("Operation Aborted, Error saving Inficon Backup Data: " & ex.Message & vbNewLine & vbNewLine & ex.StackTrace)
                    ' Returning keeps the old baseline, so the form still treats the edits as
                    ' unsaved.
                    Return
                End Try

                dsOriginal = dsInficons.Copy()
            End If
        End If
    End Sub

    Private Sub ControlChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PortNum.TextChanged, OptionYes.CheckedChanged, Terminator.TextChanged, DataBits.TextChanged, BaudRate.TextChanged, Portbox.SelectedIndexChanged, StopBits.SelectedIndexChanged, HandShake.SelectedIndexChanged, Parity.SelectedIndexChanged, DeviceNameBox.SelectedIndexChanged
        If InficonView.SelectedItems.Count = 0 Then Return
        Dim InficonRow As DataRow = InficonView.SelectedItems(0).Tag
        ' Skips the write when the tag holds no row or while the selection handler is filling the
        ' controls.
        If InficonRow IsNot Nothing And Not formUpdating Then

            ' All ten fields are rewritten from the controls on every event, not only the changed
            ' one, so each combo needs a selected ComboItem here.
            InficonRow("PortType") = CType(Portbox.SelectedItem, ComboItem).Value
            InficonRow("StopBits") = CType(StopBits.SelectedItem, ComboItem).Value
            InficonRow("Handshake") = CType(HandShake.SelectedItem, ComboItem).Value
            InficonRow("Parity") = CType(Parity.SelectedItem, ComboItem).Value


            InficonRow("PortNumber") = PortNum.Text
            InficonRow("BaudRate") = BaudRate.Text
            InficonRow("DataBits") = DataBits.Text
            InficonRow("Terminator") = Terminator.Text
            InficonRow("Optional") = OptionYes.Checked
            InficonRow("DeviceName") = CType(DeviceNameBox.SelectedItem, ComboItem).Value
        End If
    End Sub


    Private Sub RemoveToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveToolStripMenuItem.Click
        If InficonView.SelectedItems.Count = 0 Then Return
        Dim InficonRow As DataRow = InficonView.SelectedItems(0).Tag
        ' LoadView rebuilds the list afterwards, which clears the selection.
        dsInficons.Tables("INFICON").Rows.Remove(InficonRow)
        LoadView()
    End Sub

    Private Sub AddToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddToolStripMenuItem.Click
        Dim newRow As DataRow = dsInficons.Tables("INFICON").NewRow()
        ' Every new row starts with the same name, COM port 3, 9600 baud, 8 data bits and a CRLF
        ' terminator.
        newRow("Name") = "Inficon1"
        newRow("PortType") = "1"
        newRow("StopBits") = "1"
        newRow("Handshake") = "0"
        newRow("Parity") = "0"
        newRow("PortNumber") = "3"
        newRow("BaudRate") = "9600"
        newRow("DataBits") = "8"
        newRow("Terminator") = "CRLF"
        newRow("Optional") = False
        newRow("DeviceName") = Device.DeviceType.P3000
        ' The added row makes the XML differ from the baseline, so closing will prompt to save.
        dsInficons.Tables("INFICON").Rows.Add(newRow)
        LoadView()
    End Sub

End Class
