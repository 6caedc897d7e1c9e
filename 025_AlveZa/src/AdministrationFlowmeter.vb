' Edits a table of flowmeter settings and saves it either to a local folder or over HTTP. The
' FlowMeterDataSet setter snapshots a copy as the baseline; Load must run after it, because it
' lists each FLOWMETER row with the DataRow itself in the item's Tag. Editing the controls writes
' straight into that row, and the formUpdate flag suppresses those writes while PopulateFields
' fills the controls. Changes are found by comparing the XML of the live set and the baseline. A
' save succeeds only when the baseline is replaced and Flow_Dataset_Accepted is raised.
Imports AlveZa.FenbeTro
Imports DataservAnalytics
Imports CytaLio
Imports AlveZa.Global
Imports System.IO

Public Class AdministrationFlowmeter

    Private aflowmeterDataSet As DataSet
    Private flowmeterDataSet_original As DataSet
    ''' <summary>
    ''' Set only while PopulateFields runs, so that the change events it causes do not write
    ''' half-filled control values back into the row.
    ''' </summary>
    Private formUpdate = False
    Public Event Flow_Dataset_Accepted(ByVal sender As Object, ByVal dsCycleDataset As DataSet, ByVal sDataPath As String)

    Private _DataPath As String
    Public Property DataPath() As String
        Get
            Return _DataPath
        End Get
        Set(ByVal Value As String)
            _DataPath = Value
        End Set
    End Property


    Public Property FlowMeterDataSet() As DataSet
        Get
            Return aflowmeterDataSet
        End Get
        Set(ByVal Value As DataSet)
            Me.aflowmeterDataSet = Value
            ' The copy is the baseline that FormClosing and SaveData compare against and that a
            ' successful save replaces.
            flowmeterDataSet_original = Me.FlowMeterDataSet.Copy
        End Set
    End Property

    Private Sub AdministrationFlowmeter_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Analytics.Instance.Form(Me.Text)
        For i As Integer = 0 To aflowmeterDataSet.Tables("FLOWMETER").Rows.Count - 1
            Dim litem As New ListViewItem(aflowmeterDataSet.Tables("FLOWMETER").Rows(i).Item("Display").ToString)
            litem.Tag = aflowmeterDataSet.Tables("FLOWMETER").Rows(i)
            ListView1.Items.Add(litem)
        Next
    End Sub


    Private Sub ListView1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged
        ' This shows the DataRow held in the first selected item's Tag, the same row that
        ' updateCurrent edits.
        If ListView1.SelectedItems.Count > 0 Then
            PopulateFields(CType(ListView1.SelectedItems(0).Tag, DataRow))
        End If
    End Sub
    Private Sub PopulateFields(ByVal dr As DataRow)
        formUpdate = True
        ' Each call passes the stored integer and a value of the matching enum type.
        ' CType(Nothing, T) is simply T's zero value.
        Dim fillEnumCombo = Sub(combo As ComboBox, value As Integer, e As [Enum]) Functions.FillEnumCombo(combo, e, value)
        display.Text = CStr(dr("Display"))
        node.Text = CStr(dr("NodeAddress"))
        comm.Text = CStr(dr("CommPort"))
        fillEnumCombo(baud, CInt(dr("BaudRate")), CType(Nothing, Transport.Flowmeter.FlowmeterBaudRates))
        fillEnumCombo(stopbits, CInt(dr("StopBits")), System.IO.Ports.StopBits.None)
        fillEnumCombo(databits, CInt(dr("DataBits")), CType(Nothing, Transport.Flowmeter.FlowmeterDataBits))
        fillEnumCombo(parity, CInt(dr("Parity")), System.IO.Ports.Parity.None)
        tagprefix.Text = dr("TagPrefix")
        ' A row with no fluid stored shows NONE.
        fillEnumCombo(fluid, If(dr("Fluid") Is DBNull.Value, Transport.Flowmeter.FluidType.NONE, dr("Fluid")), CType(Nothing, Transport.Flowmeter.FluidType))
        formUpdate = False
    End Sub

    Private Sub AdministrationFlowmeter_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Changes are detected by comparing the whole XML text, so adding a row and then removing
        ' it again counts as no change.
        If Me.FlowMeterDataSet.GetXml <> flowmeterDataSet_original.GetXml Then
            Dim result As MsgBoxResult = MsgBox("Flowmeter information has changed, would you like to save now?", MsgBoxStyle.YesNoCancel, "Save Changes?")
            If result = MsgBoxResult.Yes Then
                SaveData()
                ' If SaveData failed, the baseline still differs, so the form stays open instead
                ' of dropping the edits. Answering No closes without saving.
                If Me.FlowMeterDataSet.GetXml <> flowmeterDataSet_original.GetXml Then
                    e.Cancel = True
                End If
            ElseIf result = MsgBoxResult.Cancel Then
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub SaveData()
        Dim accepted = False

        If Me.FlowMeterDataSet.GetXml <> flowmeterDataSet_original.GetXml Then
            If DataPath.ToUpper.StartsWith("HTTP") Then
                Dim oUri As New Uri(DataPath)
                Dim strHost As String = oUri.Host
                ' Uri.Port gives the scheme's default port when the path names none.
                Dim strPort As String = oUri.Port
                Dim filename As String = Path.GetTempFileName
                Me.FlowMeterDataSet.WriteXml(filename)
                Dim amFile = New BeltaDorFile(filename)
                amFile.Name = "Flowmeter.xml"
                ' The whole file travels Base64-encoded in the query string of a single request.
                ' ReadXml below sends that request and parses the reply as a DataSet.
                Dim hREQ As String = oUri.Scheme + "://" + strHost + ":" + strPort + "/PutFile?File=" + Functions.SerializeToBase64(amFile)
                Dim responseData As New DataSet
                Try
                    responseData.ReadXml(hREQ)
                    ' A ResponseStatus of 1 is the only value treated as success. Otherwise
                    ' ObjectData is shown as the reason, and the baseline stays unchanged so that
                    ' closing is still blocked.
                    If responseData.Tables(0).Rows(0).Item("ResponseStatus") = 1 Then
                        Me.flowmeterDataSet_original = Me.FlowMeterDataSet.Copy
                        accepted = True
                    Else
                        MsgBox("Failed to write Flow Dataset: " & responseData.Tables(0).Rows(0).Item("ObjectData"), MsgBoxStyle.Exclamation, "Write Failure")
                    End If
                Catch ex As Exception
                    MsgBox("Failed to write Flow Dataset: " & ex.Message, MsgBoxStyle.Exclamation, "Write Failure")
                End Try
                ' The temp file is removed whatever the outcome, and a failed delete is ignored.
                Try
                    System.IO.File.Delete(filename)
                Catch ex As Exception

                End Try
            Else
                Try
                    ' The baseline is passed along with the current set for the backup. On an
                    ' exception, Return skips both the baseline update and the event.
                    Global.AlveZa.Global.Functions.WriteDatasetWithBackup(DataPath, "Flowmeter.xml", Me.FlowMeterDataSet, Me.flowmeterDataSet_original)
                Catch ex As Exception
                    MsgBox("Operation Aborted, Error saving Table Backup Data: " + ex.Message + vbCrLf + vbCrLf + ex.StackTrace)
                    Return
                End Try
                Me.flowmeterDataSet_original = Me.FlowMeterDataSet.Copy
                accepted = True
            End If
        End If
        If accepted Then
            RaiseEvent Flow_Dataset_Accepted(Me, Me.FlowMeterDataSet, DataPath)
        End If

    End Sub

    Private Sub updateCurrent(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles display.TextChanged, node.TextChanged, comm.TextChanged, baud.SelectedIndexChanged, stopbits.SelectedIndexChanged, databits.SelectedIndexChanged, parity.SelectedIndexChanged, tagprefix.TextChanged, tagprefix.TextChanged, fluid.SelectedIndexChanged
        ' Edits go only to the first selected item's row. While PopulateFields is filling the
        ' controls, nothing is written.
        If ListView1.SelectedItems.Count >= 1 And Not formUpdate Then
            Try
                ' Tag is typed Object, so these are late-bound writes into the DataRow. Fields
                ' assigned before a failing line keep their new values.
                With ListView1.SelectedItems(0).Tag
                    .Item("Display") = display.Text
                    .Item("NodeAddress") = node.Text
                    .Item("CommPort") = comm.Text
                    .Item("BaudRate") = CType(baud.SelectedItem, ComboItem).Value
                    .Item("StopBits") = CType(stopbits.SelectedItem, ComboItem).Value
                    .Item("DataBits") = CType(databits.SelectedItem, ComboItem).Value
                    .Item("Parity") = CType(parity.SelectedItem, ComboItem).Value
                    .Item("TagPrefix") = tagprefix.Text
                    .Item("Fluid") = CType(fluid.SelectedItem, ComboItem).Value
                End With
            Catch ex As Exception
                MsgBox("Saving failed")
            End Try
        End If
    End Sub


    Private Sub RemoveToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveToolStripMenuItem.Click
        If ListView1.SelectedItems.Count > 0 Then
            ' Rows.Remove takes the row out of the table entirely, so it is missing from the XML
            ' that is saved.
            aflowmeterDataSet.Tables("FLOWMETER").Rows.Remove(ListView1.SelectedItems(0).Tag)
            ListView1.Items.Remove(ListView1.SelectedItems(0))
        End If
    End Sub

    Private Sub AddToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddToolStripMenuItem.Click
        Dim dr As DataRow = aflowmeterDataSet.Tables("FLOWMETER").NewRow
        Dim now As String = Microsoft.VisualBasic.Now.Ticks.ToString
        ' The name takes four of the tick digits, ending one before the last. If Ticks ends in
        ' 12345, the name is "New Flowmeter 1234".
        dr.Item("Display") = "New Flowmeter " + now.Substring(now.Length - 5, 4)
        dr.Item("NodeAddress") = "1"
        dr.Item("CommPort") = "1"
        dr.Item("BaudRate") = Transport.Flowmeter.FlowmeterBaudRates.Baud_9600
        dr.Item("StopBits") = System.IO.Ports.StopBits.One
        dr.Item("DataBits") = Transport.Flowmeter.FlowmeterDataBits.Data_8
        dr.Item("Parity") = System.IO.Ports.Parity.None
        dr.Item("TagPrefix") = ""
        ' The zero value of FluidType is stored, not DBNull.
        dr.Item("Fluid") = CType(Nothing, Transport.Flowmeter.FluidType)

        aflowmeterDataSet.Tables("FLOWMETER").Rows.Add(dr)

        ' As in Load, the Tag holds the row, which updateCurrent and RemoveToolStripMenuItem_Click
        ' both rely on.
        Dim lvi As ListViewItem = ListView1.Items.Add(dr.Item("Display"))
        lvi.Tag = dr
    End Sub

End Class
