' A circuit administration form: it edits a circuit dataset, links items to the circuit selected
' in lvCircuit, and saves the dataset. The linked items are print links, output mappings, spawned
' circuits and file templates. Each Set method loads a catalogue of candidates and splits it for
' the selected circuit. Candidates the circuit already links go into a list view whose item Tag is
' the circuit's own child row. The rest go into a combo, and any linked row whose name is not in
' the catalogue is listed in red. Add and delete handlers change dsCircuitDataset and then rebuild
' through the matching Set method. SaveData compares the working dataset with a snapshot, writes
' it to disk or to a remote PutFile endpoint, and raises Circuit_Dataset_Accepted.
Imports System.IO
Imports AlveZa.Global.Functions
Imports Microsoft.VisualBasic.FileIO

Partial Public Class AdministrationCircuit
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Working dataset edited by every handler. List view Tags point straight at its rows, so
    ''' removing a Tag removes the row from this dataset.
    ''' </summary>
    Dim dsCircuitDataset As DataSet
    ''' <summary>
    ''' Snapshot that SaveData compares with the working dataset by XML text. It is replaced with a
    ''' Copy only after a write succeeds, so a failed save still counts as a pending change next
    ''' time.
    ''' </summary>
    Dim dsCircuitDataset_Original As DataSet

    ''' <summary>
    ''' Output mapping catalogue, rebuilt from OutputMapping.xml on each SetOutputMappings call.
    ''' </summary>
    Dim dsOutputMappings As DataSet


    ''' <summary>
    ''' Print link catalogue, rebuilt from PrintLink.xml on each SetPrintLinks call.
    ''' </summary>
    Dim dsPrintLink As DataSet

    ''' <summary>
    ''' Splits the print link catalogue for the selected circuit: linked names go into lvPrintLink
    ''' with their layout, unlinked ones into cboPrintLinks, and circuit links missing from the
    ''' catalogue are shown in red.
    ''' </summary>
    Private Sub SetPrintLinks()

        cboPrintLinks.Items.Clear()
        ' Display and Value name the ObjectComboItem properties the combo shows and returns.
        cboPrintLinks.DisplayMember = "Display"
        cboPrintLinks.ValueMember = "Value"

        lvPrintLink.Items.Clear()

        ' A fresh dataset on each call means the catalogue file is re-read on every refresh, so
        ' outside edits to it show up.
        dsPrintLink = New DataSet()

        ' Fixes the column names and types before any data is read. SCALEHORIZONTAL and
        ' SCALEVERTICAL have minOccurs 0, so entries without them still load.
        Dim sXmlSchema As String = "<?xml version=" & Chr(34) & "1.0" & Chr(34) & " encoding=" & Chr(34) & "utf-8" & Chr(34) & "?>" & _
            "<xs:schema attributeFormDefault=" & Chr(34) & "unqualified" & Chr(34) & " elementFormDefault=" & Chr(34) & "qualified" & Chr(34) & " xmlns:xs=" & Chr(34) & "http://www.w3.org/2001/XMLSchema" & Chr(34) & ">" & _
            "  <xs:element name=" & Chr(34) & "PRINTLINKS" & Chr(34) & ">" & _
            "    <xs:complexType>" & _
            "      <xs:sequence>" & _
            "        <xs:element name=" & Chr(34) & "PRINTLINK" & Chr(34) & ">" & _
            "          <xs:complexType>" & _
            "            <xs:sequence>" & _
            "              <xs:element name=" & Chr(34) & "NAME" & Chr(34) & " type=" & Chr(34) & "xs:string" & Chr(34) & " />" & _
            "              <xs:element name=" & Chr(34) & "LAYOUT" & Chr(34) & " type=" & Chr(34) & "xs:string" & Chr(34) & " />" & _
            "              <xs:element name=" & Chr(34) & "MAPPING" & Chr(34) & " type=" & Chr(34) & "xs:string" & Chr(34) & " />" & _
            "              <xs:element name=" & Chr(34) & "PRINTER" & Chr(34) & " type=" & Chr(34) & "xs:string" & Chr(34) & " />" & _
            "              <xs:element name=" & Chr(34) & "COLOR" & Chr(34) & " type=" & Chr(34) & "xs:boolean" & Chr(34) & " />" & _
            "              <xs:element name=" & Chr(34) & "COPIES" & Chr(34) & " type=" & Chr(34) & "xs:int" & Chr(34) & " />" & _
            "              <xs:element name=" & Chr(34) & "PAPERNAME" & Chr(34) & " type=" & Chr(34) & "xs:string" & Chr(34) & " />" & _
            "              <xs:element name=" & Chr(34) & "MARGINS" & Chr(34) & " type=" & Chr(34) & "xs:string" & Chr(34) & " />" & _
            "              <xs:element name=" & Chr(34) & "RESOLUTION" & Chr(34) & " type=" & Chr(34) & "xs:string" & Chr(34) & " />" & _
            "              <xs:element name=" & Chr(34) & "PAPERHEIGHT" & Chr(34) & " type=" & Chr(34) & "xs:decimal" & Chr(34) & " />" & _
            "              <xs:element name=" & Chr(34) & "PAPERWIDTH" & Chr(34) & " type=" & Chr(34) & "xs:decimal" & Chr(34) & " />" & _
            "              <xs:element name=" & Chr(34) & "ROTATION" & Chr(34) & " type=" & Chr(34) & "xs:int" & Chr(34) & " />" & _
            "              <xs:element name=" & Chr(34) & "LANDSCAPE" & Chr(34) & " type=" & Chr(34) & "xs:boolean" & Chr(34) & " />" & _
            "              <xs:element name=" & Chr(34) & "PAPERFIT" & Chr(34) & " type=" & Chr(34) & "xs:int" & Chr(34) & " />" & _
            "              <xs:element name=" & Chr(34) & "XPOS" & Chr(34) & " type=" & Chr(34) & "xs:decimal" & Chr(34) & " />" & _
            "              <xs:element name=" & Chr(34) & "YPOS" & Chr(34) & " type=" & Chr(34) & "xs:decimal" & Chr(34) & " />" & _
            "              <xs:element name=" & Chr(34) & "SCALEHORIZONTAL" & Chr(34) & " type=" & Chr(34) & "xs:boolean" & Chr(34) & " minOccurs=" & Chr(34) & "0" & Chr(34) & " />" & _
            "              <xs:element name=" & Chr(34) & "SCALEVERTICAL" & Chr(34) & " type=" & Chr(34) & "xs:boolean" & Chr(34) & " minOccurs=" & Chr(34) & "0" & Chr(34) & " />" & _
            "            </xs:sequence>" & _
            "          </xs:complexType>" & _
            "        </xs:element>" & _
            "      </xs:sequence>" & _
            "    </xs:complexType>" & _
            "  </xs:element>" & _
            "</xs:schema>"

        ' The schema is read first so ReadXml fills typed columns instead of inferring every
        ' column as a string.
        dsPrintLink.ReadXmlSchema(New StringReader(sXmlSchema))

        ' File.Exists cannot check an HTTP path, so a remote file is read unchecked. A missing
        ' local file leaves the table empty and the combo disabled.
        If File.Exists(sDataPath & "PrintLink.xml") OrElse sDataPath.ToUpper.StartsWith("HTTP") Then
            dsPrintLink.ReadXml(sDataPath & "PrintLink.xml")
        End If

        ' With no circuit selected, neither the list nor the combo is filled.
        If lvCircuit.SelectedItems.Count <> 0 Then
            For i As Integer = 0 To dsPrintLink.Tables("PRINTLINK").Rows.Count - 1
                Dim bFound As Boolean = False
                Dim CircuitLines() As DataRow
                Dim CircuitId As Integer = CType(lvCircuit.SelectedItems.Item(0).Tag, DataRow).Item("CIRCUIT_Id")
                ' The circuit's own PRINTLINK rows, looked up again on each pass with the same
                ' CIRCUIT_Id.
                CircuitLines = dsCircuitDataset.Tables("PRINTLINK").Select("CIRCUIT_Id=" & CircuitId.ToString)
                For j As Integer = 0 To CircuitLines.Length - 1
                    If CircuitLines(j).Item("name") = dsPrintLink.Tables("PRINTLINK").Rows(i).Item("NAME") Then
                        bFound = True
                        Dim lvItem As ListViewItem
                        lvItem = lvPrintLink.Items.Add(dsPrintLink.Tables("PRINTLINK").Rows(i).Item("NAME"))
                        lvItem.SubItems.Add(dsPrintLink.Tables("PRINTLINK").Rows(i).Item("LAYOUT"))
                        lvItem.Tag = CircuitLines(j)
                        ' Stops at the first match, so if the circuit holds two links with one
                        ' name, only the first is listed.
                        Exit For
                    End If
                Next

                If Not bFound Then
                    ' The combo item shows NAME and carries LAYOUT as its Value, which is why
                    ' cmdAddPrintLink stores Display as the link name.
                    cboPrintLinks.Items.Add(New ObjectComboItem(dsPrintLink.Tables("PRINTLINK").Rows(i).Item("NAME"), dsPrintLink.Tables("PRINTLINK").Rows(i).Item("LAYOUT")))
                End If
            Next
        End If

        ' The combo is disabled when the catalogue is empty or every entry is already linked.
        If cboPrintLinks.Items.Count = 0 Then
            cboPrintLinks.Enabled = False
        Else
            cboPrintLinks.Enabled = True
        End If

        ' Second pass for orphans. If the circuit links "A" and "B" but the catalogue holds only
        ' "A", then "A" was listed above and "B" is added here in red, still tagged with its row
        ' so it can be deleted.
        If lvCircuit.SelectedItems.Count <> 0 Then
            Dim nCircuitId As Integer
            nCircuitId = CType(lvCircuit.SelectedItems.Item(0).Tag, DataRow).Item("CIRCUIT_Id")

            Dim drs() As DataRow
            drs = dsCircuitDataset.Tables("PRINTLINK").Select("CIRCUIT_Id=" & nCircuitId)

            For Each dr As DataRow In drs
                ' Apostrophes are doubled so the filter expression stays valid; O'Neil becomes
                ' NAME='O''Neil'.
                If dsPrintLink.Tables("PRINTLINK").Select("NAME='" & dr.Item("name").ToString().Replace("'", "''") & "'").Count = 0 Then
                    Dim lvItemMissing As ListViewItem
                    lvItemMissing = lvPrintLink.Items.Add(dr.Item("name"))
                    lvItemMissing.BackColor = Color.Red
                    lvItemMissing.ForeColor = Color.WhiteSmoke
                    lvItemMissing.Tag = dr
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same split as SetPrintLinks for output mappings: the list shows Display text, while links
    ''' are matched on Name.
    ''' </summary>
    Private Sub SetOutputMappings()

        cboOutputMappings.Items.Clear()
        cboOutputMappings.DisplayMember = "Display"
        cboOutputMappings.ValueMember = "Value"

        lvOutput.Items.Clear()

        dsOutputMappings = New DataSet()

        ' Each OUTPUTMAPPING holds a Name, Display, Table and one or more Source/Destination
        ' Mapping pairs. The xs:unique constraint requires Name to be unique across entries.
        Dim sXmlSchema As String = "<?xml version=" & Chr(34) & "1.0" & Chr(34) & " encoding=" & Chr(34) & "utf-8" & Chr(34) & "?>" & _
            "<xs:schema attributeFormDefault=" & Chr(34) & "unqualified" & Chr(34) & " elementFormDefault=" & Chr(34) & "qualified" & Chr(34) & " xmlns:xs=" & Chr(34) & "http://www.w3.org/2001/XMLSchema" & Chr(34) & ">" & _
            "  <xs:element name=" & Chr(34) & "OUTPUTMAPPINGS" & Chr(34) & ">" & _
            "    <xs:complexType>" & _
            "      <xs:sequence>" & _
            "        <xs:element name=" & Chr(34) & "OUTPUTMAPPING" & Chr(34) & ">" & _
            "          <xs:complexType>" & _
            "            <xs:sequence>" & _
            "              <xs:element name=" & Chr(34) & "Name" & Chr(34) & " type=" & Chr(34) & "xs:string" & Chr(34) & " />" & _
            "              <xs:element name=" & Chr(34) & "Display" & Chr(34) & " type=" & Chr(34) & "xs:string" & Chr(34) & " />" & _
            "              <xs:element name=" & Chr(34) & "Table" & Chr(34) & " type=" & Chr(34) & "xs:string" & Chr(34) & " />" & _
            "              <xs:element maxOccurs=" & Chr(34) & "unbounded" & Chr(34) & " name=" & Chr(34) & "Mapping" & Chr(34) & ">" & _
            "                <xs:complexType>" & _
            "                  <xs:sequence>" & _
            "                    <xs:element name=" & Chr(34) & "Source" & Chr(34) & " type=" & Chr(34) & "xs:string" & Chr(34) & " />" & _
            "                    <xs:element name=" & Chr(34) & "Destination" & Chr(34) & " type=" & Chr(34) & "xs:string" & Chr(34) & " />" & _
            "                  </xs:sequence>" & _
            "                </xs:complexType>" & _
            "              </xs:element>" & _
            "            </xs:sequence>" & _
            "          </xs:complexType>" & _
            "        </xs:element>" & _
            "      </xs:sequence>" & _
            "    </xs:complexType>" & _
            " <xs:unique name=" & Chr(34) & "Constraint2" & Chr(34) & ">" & vbCrLf & _
            "              <xs:selector xpath=" & Chr(34) & ".//OUTPUTMAPPING" & Chr(34) & " />" & vbCrLf & _
            "              <xs:field xpath=" & Chr(34) & "Name" & Chr(34) & " />" & vbCrLf & _
            "              </xs:unique>" & _
            "  </xs:element>" & _
            "</xs:schema>"


        dsOutputMappings.ReadXmlSchema(New StringReader(sXmlSchema))

        ' Only the remote read is guarded. On failure a message is shown and the method returns
        ' with the list already cleared.
        If sDataPath.ToUpper.StartsWith("HTTP") Then
            Try
                dsOutputMappings.ReadXml(sDataPath & "OutputMapping.xml")
            Catch ex As Exception
                MsgBox("Failed to load Remote Output Mappings", vbExclamation, "File Load Failure")
                Exit Sub
            End Try
        Else
            If File.Exists(sDataPath & "OutputMapping.xml") Then
                dsOutputMappings.ReadXml(sDataPath & "OutputMapping.xml")
            Else
                ' A missing local file is created from the empty schema-bound dataset, so later
                ' loads find a file to read.
                dsOutputMappings.WriteXml(sDataPath & "OutputMapping.xml")
            End If
        End If


        For i As Integer = 0 To dsOutputMappings.Tables("OUTPUTMAPPING").Rows.Count - 1
            Dim bFound As Boolean = False
            ' With no selection the method returns here, before the combo's Enabled state is
            ' updated.
            If lvCircuit.SelectedItems.Count = 0 Then Exit Sub
            Dim CircuitLines() As DataRow
            Dim CircuitId As Integer = CType(lvCircuit.SelectedItems.Item(0).Tag, DataRow).Item("CIRCUIT_Id")
            CircuitLines = dsCircuitDataset.Tables("OUTPUTMAPPING").Select("CIRCUIT_Id=" & CircuitId.ToString)
            For j As Integer = 0 To CircuitLines.Length - 1
                If CircuitLines(j).Item("Name") = dsOutputMappings.Tables("OUTPUTMAPPING").Rows(i).Item("Name") Then
                    bFound = True
                    Dim lvItem As ListViewItem
                    ' Display is shown, but the Tag is the circuit's row, so deleting removes the
                    ' circuit's link and not the catalogue entry.
                    lvItem = lvOutput.Items.Add(dsOutputMappings.Tables("OUTPUTMAPPING").Rows(i).Item("Display"))
                    lvItem.Tag = CircuitLines(j)
                    Exit For
                End If
            Next

            If Not bFound Then
                ' The combo item carries Name as its Value, and cmdAddMapping stores that Value in
                ' the new row.
                cboOutputMappings.Items.Add(New ObjectComboItem(dsOutputMappings.Tables("OUTPUTMAPPING").Rows(i).Item("Display"), dsOutputMappings.Tables("OUTPUTMAPPING").Rows(i).Item("Name")))
            End If

        Next

        If cboOutputMappings.Items.Count = 0 Then
            cboOutputMappings.Enabled = False
        Else
            cboOutputMappings.Enabled = True
        End If

        If lvCircuit.SelectedItems.Count <> 0 Then
            Dim nCircuitId As Integer
            nCircuitId = CType(lvCircuit.SelectedItems.Item(0).Tag, DataRow).Item("CIRCUIT_Id")

            Dim drs() As DataRow
            drs = dsCircuitDataset.Tables("OUTPUTMAPPING").Select("Circuit_Id=" & nCircuitId)

            For Each dr As DataRow In drs
                ' An orphan is a circuit mapping row whose Name matches no catalogue entry. It is
                ' shown red with its raw Name because there is no Display text to use.
                If dsOutputMappings.Tables("OUTPUTMAPPING").Select("Name='" & dr.Item("Name").ToString().Replace("'", "''") & "'").Count = 0 Then
                    Dim lvItemMissing As ListViewItem
                    lvItemMissing = lvOutput.Items.Add(dr.Item("Name"))
                    lvItemMissing.BackColor = Color.Red
                    lvItemMissing.ForeColor = Color.WhiteSmoke
                    lvItemMissing.Tag = dr
                End If
            Next

        End If
    End Sub

    ''' <summary>
    ''' Candidates for spawning are the other circuits with the same Cycle value as the selected
    ''' one. For circuits A, B and C in Cycle "X" and D in "Y", selecting A offers B and C.
    ''' </summary>
    Private Sub SetSpawnedCircuits()


        cboSpawn.Items.Clear()
        cboSpawn.DisplayMember = "Display"
        cboSpawn.ValueMember = "Value"

        lvSpawn.Items.Clear()
        If lvCircuit.SelectedItems.Count = 0 Then Exit Sub
        Dim CircuitId As Integer = CType(lvCircuit.SelectedItems.Item(0).Tag, DataRow).Item("CIRCUIT_Id")

        Dim AvailableSpawns() As DataRow
        ' The selected circuit is excluded by id, so a circuit can never be offered as its own
        ' spawn.
        AvailableSpawns = dsCircuitDataset.Tables("CIRCUIT").Select("Cycle='" & CType(lvCircuit.SelectedItems.Item(0).Tag, DataRow).Item("Cycle").ToString().Replace("'", "''") & "' AND CIRCUIT_Id<>" & CircuitId.ToString)


        For i As Integer = 0 To AvailableSpawns.Length - 1

            Dim CycleLines() As DataRow
            ' Spawn rows of the selected circuit that name this candidate; only the first is used
            ' when there are several.
            CycleLines = dsCircuitDataset.Tables("SPAWNEDCIRCUIT").Select("Name='" & AvailableSpawns(i).Item("Name").ToString().Replace("'", "''") & "' AND CIRCUIT_Id=" & CircuitId.ToString)
            If CycleLines.Length <= 0 Then
                Dim itemCache As New ObjectComboItem(AvailableSpawns(i).Item("Name"), AvailableSpawns(i).Item("Name"))
                cboSpawn.Items.Add(itemCache)
            Else
                Dim lvItem As ListViewItem
                lvItem = lvSpawn.Items.Add(CycleLines(0).Item("Name"))
                ' SpawnStyle is cast to the enum so the list shows the member name; a number with
                ' no matching member shows as the number.
                lvItem.SubItems.Add(CType(CycleLines(0).Item("SpawnStyle"), LanvoVo.SpawnedCircuit.SpawnStyles).ToString)
                lvItem.Tag = CycleLines(0)
            End If

        Next

        If cboSpawn.Items.Count = 0 Then
            cboSpawn.Enabled = False
        Else
            cboSpawn.Enabled = True
        End If

        If lvCircuit.SelectedItems.Count <> 0 Then
            Dim nCircuitId As Integer
            nCircuitId = CType(lvCircuit.SelectedItems.Item(0).Tag, DataRow).Item("CIRCUIT_Id")

            Dim drs() As DataRow
            drs = dsCircuitDataset.Tables("SPAWNEDCIRCUIT").Select("CIRCUIT_Id=" & nCircuitId)

            For Each dr As DataRow In drs
                ' The orphan check searches every circuit regardless of cycle. A spawn naming a
                ' circuit in another cycle is therefore neither listed nor marked red.
                If dsCircuitDataset.Tables("CIRCUIT").Select("Name='" & dr.Item("Name").ToString().Replace("'", "''") & "'").Count = 0 Then
                    Dim lvItemMissing As ListViewItem
                    lvItemMissing = lvSpawn.Items.Add(dr.Item("Name"))
                    lvItemMissing.BackColor = Color.Red
                    lvItemMissing.ForeColor = Color.WhiteSmoke
                    lvItemMissing.Tag = dr
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Adds a circuit row with default field values and lists it. Now.Ticks keeps repeated "New
    ''' Circuit" names distinct.
    ''' </summary>
    Private Sub cmdAddCycle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddCycle.Click, mnuAddCircuit.Click

        Dim drNewItem As DataRow
        drNewItem = dsCircuitDataset.Tables("Circuit").NewRow
        drNewItem.Item("Name") = "New Circuit " & Now.Ticks
        drNewItem.Item("Cycle") = "Unknown Circuit"
        drNewItem.Item("StartOn") = "Scan"
        drNewItem.Item("FinalDataTrigger") = "Literal::1"
        drNewItem.Item("FinalDataWriteback") = "Literal::1"
        drNewItem.Item("StepNumberTag") = "Literal::" & Now.Ticks
        ' Each Now.Ticks read is separate, so the two step tags may or may not get the same
        ' number.
        drNewItem.Item("ErrorStepNumberTag") = "Literal::" & Now.Ticks
        drNewItem.Item("Recipe") = "DefaultRecipe"
        dsCircuitDataset.Tables("CIRCUIT").Rows.Add(drNewItem)

        Dim LvCycleItem As ListViewItem
        LvCycleItem = lvCircuit.Items.Add(drNewItem.Item("Name"))
        ' The Tag is how every other method finds the circuit row and its CIRCUIT_Id.
        LvCycleItem.Tag = drNewItem

    End Sub

    Private Sub cmdDeleteCycle_Click(sender As Object, e As EventArgs) Handles cmdDeleteCycle.Click, mnuDeleteCircuit.Click
        DeleteCircuits()
    End Sub

    Private Sub DeleteCircuits()

        ' Walks backwards so removing an item does not shift the indices still to be visited.
        For i As Integer = lvCircuit.Items.Count - 1 To 0 Step -1
            If lvCircuit.Items(i).Selected Then

                ' Spawned-circuit rows owned by this circuit are removed by id before the circuit
                ' row. ToList collects them first, so the Rows collection is not changed while it
                ' is being enumerated.
                dsCircuitDataset.Tables("SPAWNEDCIRCUIT").Rows.Cast(Of Object).Where(Function(row) CInt(row("CIRCUIT_Id")) = CInt(CType(lvCircuit.Items(i).Tag, DataRow).Item("CIRCUIT_Id"))).Cast(Of DataRow).ToList.ForEach(Sub(row) dsCircuitDataset.Tables("SPAWNEDCIRCUIT").Rows.Remove(row))
                dsCircuitDataset.Tables("CIRCUIT").Rows.Remove(lvCircuit.Items(i).Tag)
                lvCircuit.Items.Remove(lvCircuit.Items(i))
            End If
        Next


    End Sub


    Private Sub lvCircuit_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvCircuit.KeyUp
        If e.KeyCode = Keys.Delete Then
            ' Delete removes every selected circuit, like the button.
            DeleteCircuits()
        End If
    End Sub


    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        SaveData()
    End Sub

    Private Sub SaveData()

        Dim bEventCircuitDatasetAccepted As Boolean = False

        ' Nothing is written and no event is raised when the XML text matches the snapshot, or
        ' while txtName is coloured IndianRed.
        If (dsCircuitDataset.GetXml <> dsCircuitDataset_Original.GetXml) AndAlso txtName.BackColor <> Color.IndianRed Then
            ' The flag is set before writing, so on the remote path the event fires even if the
            ' PutFile response reports failure.
            bEventCircuitDatasetAccepted = True

            If sDataPath.ToUpper.StartsWith("HTTP") Then

                ' Only the scheme, host and port of sDataPath are used to build the request.
                Dim uriPath As New Uri(sDataPath)
                Dim Host As String = uriPath.Host
                Dim Port As String = uriPath.Port

                ' GetTempFileName creates an empty file that WriteXml then overwrites.
                Dim sFileName As String = Path.GetTempFileName

                dsCircuitDataset.WriteXml(sFileName)

                Dim dsf As New BeltaDorFile(sFileName)

                dsf.Name = "Circuit.xml"

                ' Only the scheme, host and port of sDataPath are kept. The file is serialized to Base64
                ' and sent in the query string of a PutFile request under the name Circuit.xml.
                Dim url As String = uriPath.Scheme & "://" & Host & ":" & Port & "/PutFile?File=" & AlveZa.Global.Functions.SerializeToBase64(dsf)

                Dim dsResponse As New DataSet()

                Try

                    ' ReadXml on the URL both sends the request and parses the reply. The first
                    ' table must have ResponseStatus and ObjectData columns.
                    Call dsResponse.ReadXml(url)

                    ' A ResponseStatus of 1 means success. On any other value the snapshot is left
                    ' unchanged, so the dataset still counts as modified.
                    If dsResponse.Tables(0).Rows(0).Item("ResponseStatus") = 1 Then
                        'Success
                        dsCircuitDataset_Original = dsCircuitDataset.Copy
                    Else
                        MsgBox("Failed to write Circuit Dataset: " & dsResponse.Tables(0).Rows(0).Item("ObjectData"), vbExclamation, "Write Failure")
                    End If


                Catch ex As Exception
                    MsgBox("Failed to write Circuit Dataset: " & ex.Message, vbExclamation, "Write Failure")
                End Try

                Try
                    ' The temp file is removed whatever the outcome, and a failure to delete it is
                    ' ignored.
                    System.IO.File.Delete(sFileName)
                Catch ex As Exception

                End Try

            Else

                Try
                    ' The helper receives both the new dataset and the snapshot. If it throws, the
                    ' method returns before the snapshot is updated or the event is raised.
                    AlveZa.Global.Functions.WriteDatasetWithBackup(sDataPath, "Circuit.xml", dsCircuitDataset, dsCircuitDataset_Original)
                Catch ex As Exception

                    MsgBox("Operation Aborted, Error saving Circuit Backup Data: " & ex.Message & vbCrLf & vbCrLf & ex.StackTrace)
                    Exit Sub
                End Try


                dsCircuitDataset_Original = dsCircuitDataset.Copy

            End If
        End If

        If bEventCircuitDatasetAccepted Then
            ' Passes the saved dataset and its data path to listeners.
            RaiseEvent Circuit_Dataset_Accepted(Me, dsCircuitDataset, sDataPath)
        End If

    End Sub

    ''' <summary>
    ''' Editing combo laid over the style column of the selected spawn. It is rebuilt for each
    ''' selection and disposed by KillTheCombo.
    ''' </summary>
    Dim cboSpawnStyle As ComboBox

    Private Sub cmdAddSpawn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddSpawn.Click

        ' Requires a spawn chosen in the combo; the combo is filled only while a circuit is
        ' selected.
        If cboSpawn.SelectedIndex < 0 Then Exit Sub

        Dim drNewItem As DataRow
        drNewItem = dsCircuitDataset.Tables("SPAWNEDCIRCUIT").NewRow

        drNewItem.Item("Name") = CType(cboSpawn.SelectedItem, ObjectComboItem).Value
        ' New spawns start with SpawnStyle 4.
        drNewItem.Item("SpawnStyle") = 4
        drNewItem.Item("CIRCUIT_Id") = CType(lvCircuit.SelectedItems.Item(0).Tag, DataRow).Item("CIRCUIT_Id")

        dsCircuitDataset.Tables("SPAWNEDCIRCUIT").Rows.Add(drNewItem)
        ' AcceptChanges marks every pending change in the whole dataset as unchanged. SaveData
        ' still detects the edit because it compares XML text, not RowState.
        dsCircuitDataset.AcceptChanges()

        ' The rebuild moves the name from the combo into the list.
        SetSpawnedCircuits()
    End Sub

    Private Sub lvSpawn_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvSpawn.KeyUp

        If lvSpawn.SelectedIndices.Count = 0 Then Exit Sub

        If e.KeyCode = Keys.Delete Then
            ' Only a single selected spawn is deleted. The list item goes directly, without a
            ' rebuild, so the name does not return to the combo yet.
            If lvSpawn.SelectedItems.Count = 1 Then
                dsCircuitDataset.Tables("SPAWNEDCIRCUIT").Rows.Remove(lvSpawn.SelectedItems.Item(0).Tag)
                lvSpawn.Items.Remove(lvSpawn.SelectedItems.Item(0))
            End If
        End If
    End Sub

    Private Sub lvSpawn_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvSpawn.SelectedIndexChanged
        ' No selection removes the overlay and one selection builds it. With several selected,
        ' neither happens and any existing overlay stays.
        If lvSpawn.SelectedItems.Count = 0 Then
            KillTheCombo()
        ElseIf lvSpawn.SelectedItems.Count = 1 Then
            AddTheCombo()
        End If
    End Sub

    Private Sub AddTheCombo()
        ' Removes any earlier overlay so only one combo is ever attached.
        KillTheCombo()
        cboSpawnStyle = New ComboBox
        FillEnumCombo(cboSpawnStyle, New LanvoVo.SpawnedCircuit.SpawnStyles, CInt(CType(lvSpawn.SelectedItems.Item(0).Tag, DataRow).Item("SpawnStyle")))
        lvSpawn.Controls.Add(cboSpawnStyle)
        ' The handler is attached after FillEnumCombo, so selecting the current style while
        ' filling does not write back to the row.
        AddHandler cboSpawnStyle.SelectedIndexChanged, AddressOf SetCurrentSpawnStyle
        ' The overlay is placed over the second column (SpawnStyle) of the selected row.
        cboSpawnStyle.Location = lvSpawn.SelectedItems.Item(0).SubItems(1).Bounds.Location
        cboSpawnStyle.Size = lvSpawn.SelectedItems.Item(0).SubItems(1).Bounds.Size
        cboSpawnStyle.BringToFront()
    End Sub

    Private Sub SetCurrentSpawnStyle(ByVal sender As Object, ByVal e As EventArgs)
        ' Stores the chosen ComboItem Value in the spawn row, then refreshes the column text from
        ' the enum name.
        CType(lvSpawn.SelectedItems.Item(0).Tag, DataRow).Item("SpawnStyle") = CType(CType(sender, ComboBox).SelectedItem, ComboItem).Value
        lvSpawn.SelectedItems.Item(0).SubItems(1).Text = CType(CType(lvSpawn.SelectedItems.Item(0).Tag, DataRow).Item("SpawnStyle"), LanvoVo.SpawnedCircuit.SpawnStyles).ToString
    End Sub

    Private Sub KillTheCombo()
        ' When no overlay is attached, including before the first one exists, nothing is removed.
        If lvSpawn.Controls.Contains(cboSpawnStyle) Then
            lvSpawn.Controls.Remove(cboSpawnStyle)
            RemoveHandler cboSpawnStyle.SelectedIndexChanged, AddressOf SetCurrentSpawnStyle
            cboSpawnStyle.Dispose()
        End If
    End Sub

    Private Sub cmdRemoveSpawn_Click(sender As Object, e As EventArgs) Handles cmdRemoveSpawn.Click, mnuDeleteSpawn.Click
        ' Removes the row and item directly; the freed name reappears in cboSpawn only after
        ' SetSpawnedCircuits runs again.
        If lvSpawn.SelectedItems.Count = 1 Then
            dsCircuitDataset.Tables("SPAWNEDCIRCUIT").Rows.Remove(lvSpawn.SelectedItems.Item(0).Tag)
            lvSpawn.Items.Remove(lvSpawn.SelectedItems.Item(0))
        End If
    End Sub

    ' Adds a row named sName to the selected circuit's child table sTable.
    Private Sub AddCircuitRow(sTable As String, sName As Object)
        ' Sets only Name and CIRCUIT_Id, and needs a circuit selected in lvCircuit.
        Dim drNewItem As DataRow = dsCircuitDataset.Tables(sTable).NewRow
        drNewItem.Item("Name") = sName
        drNewItem.Item("CIRCUIT_Id") = CType(lvCircuit.SelectedItems.Item(0).Tag, DataRow).Item("CIRCUIT_Id")
        dsCircuitDataset.Tables(sTable).Rows.Add(drNewItem)
    End Sub

    Private Sub cmdAddMapping_Click(sender As Object, e As EventArgs) Handles cmdAddMapping.Click
        ' Nothing is added unless a mapping is chosen in the combo.
        If cboOutputMappings.SelectedIndex < 0 Then Exit Sub
        AddCircuitRow("OUTPUTMAPPING", CType(cboOutputMappings.SelectedItem, ObjectComboItem).Value)
        SetOutputMappings()
    End Sub

    Private Sub cmdDeleteMapping_Click(sender As Object, e As EventArgs) Handles cmdDeleteMapping.Click, mnuDeleteMapping.Click
        ' Acts on exactly one selected mapping; the rebuild puts its name back into the combo.
        If lvOutput.SelectedItems.Count = 1 Then
            dsCircuitDataset.Tables("OUTPUTMAPPING").Rows.Remove(lvOutput.SelectedItems.Item(0).Tag)
            SetOutputMappings()
        End If
    End Sub

    Private Sub lvOutput_KeyUp(sender As Object, e As KeyEventArgs) Handles lvOutput.KeyUp
        If e.KeyCode = Keys.Delete Then cmdDeleteMapping_Click(sender, e)
    End Sub

    Private Sub cmdAddPrintLink_Click(sender As Object, e As EventArgs) Handles cmdAddPrintLink.Click
        If cboPrintLinks.SelectedIndex < 0 Then Exit Sub
        ' Display holds the catalogue NAME, while Value holds LAYOUT, and print links are matched
        ' by name.
        AddCircuitRow("PRINTLINK", CType(cboPrintLinks.SelectedItem, ObjectComboItem).Display)
        SetPrintLinks()
    End Sub

    ''' <summary>
    ''' Every selected link goes; removing a link also removes its print conditions.
    ''' </summary>
    Private Sub cmdDeletePrintLink_Click(sender As Object, e As EventArgs) Handles cmdDeletePrintLink.Click, mnuDelete.Click
        ' SelectedItems stays unchanged during the loop because the list is rebuilt only
        ' afterwards by SetPrintLinks.
        For Each lvi As ListViewItem In lvPrintLink.SelectedItems
            dsCircuitDataset.Tables("PRINTLINK").Rows.Remove(lvi.Tag)
        Next
        SetPrintLinks()
    End Sub

    Private Sub lvPrintLink_KeyUp(sender As Object, e As KeyEventArgs) Handles lvPrintLink.KeyUp
        If e.KeyCode = Keys.Delete Then cmdDeletePrintLink_Click(sender, e)
    End Sub

    Private Sub mnuEdit_Click(sender As Object, e As EventArgs) Handles mnuEdit.Click
        ' Opens the condition editor for exactly one selected print link row.
        If lvPrintLink.SelectedItems.Count = 1 Then EditConditions(lvPrintLink.SelectedItems.Item(0).Tag)
    End Sub

    Private Sub cmdAddTemplate_Click(sender As Object, e As EventArgs) Handles cmdAddTemplate.Click
        If cboFileTemplates.SelectedIndex < 0 Then Exit Sub
        ' Stores the combo item's Value as the template name, then rebuilds the template list and
        ' combo.
        AddCircuitRow("FILETEMPLATE", CType(cboFileTemplates.SelectedItem, ObjectComboItem).Value)
        SetFileTemplates()
    End Sub

    Private Sub cmdDeleteTemplate_Click(sender As Object, e As EventArgs) Handles cmdDeleteTemplate.Click, mnuDeleteTemplate.Click
        If lvTemplate.SelectedItems.Count = 1 Then
            ' Acts on exactly one selected template and rebuilds the list afterwards.
            dsCircuitDataset.Tables("FILETEMPLATE").Rows.Remove(lvTemplate.SelectedItems.Item(0).Tag)
            SetFileTemplates()
        End If
    End Sub

    Private Sub lvTemplate_KeyUp(sender As Object, e As KeyEventArgs) Handles lvTemplate.KeyUp
        If e.KeyCode = Keys.Delete Then cmdDeleteTemplate_Click(sender, e)
    End Sub

    Private Sub mnuEditTemplate_Click(sender As Object, e As EventArgs) Handles mnuEditTemplate.Click
        ' Opens the condition editor for exactly one selected template row.
        If lvTemplate.SelectedItems.Count = 1 Then EditConditions(lvTemplate.SelectedItems.Item(0).Tag)
    End Sub

    ''' <summary>
    ''' The circuit's print link or file template row keeps its conditions (PRINTCONDITION,
    ''' FILESAVECONDITION) in this dataset; the dialog edits them there.
    ''' </summary>
    Private Sub EditConditions(drParent As DataRow)
        Dim frm As New AdministrationPrintCondition
        ' The tag and environment datasets are read fresh from sDataPath each time the dialog
        ' opens.
        frm.DisplayDialog(Files.ReadDataSet(Files.TAG, Files.GetSchema(Files.TAG), sDataPath), Files.ReadDataSet(Files.ENVIRONMENT, Files.GetSchema(Files.ENVIRONMENT), sDataPath), drParent)
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click, AddMantToolStripMenuItem.Click
        If lvCircuit.SelectedItems.Count <> 1 Then Exit Sub
        ' Passes the selected circuit row and this form to the creator dialog.
        Dim frm As New MultiCircuitCreator(CType(lvCircuit.SelectedItems.Item(0).Tag, DataRow), Me)
        frm.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' The copy is named Name_Copy and takes the circuit's mappings, print links, file templates and
    ''' spawned circuits (with their conditions); it is then selected.
    ''' </summary>
    Private Sub mnuCopyCircuit_Click(sender As Object, e As EventArgs) Handles mnuCopyCircuit.Click
        If lvCircuit.SelectedItems.Count <> 1 Then Exit Sub
        Try
            Dim drCurrent As DataRow = CType(lvCircuit.SelectedItems.Item(0).Tag, DataRow)
            Dim drNew As DataRow = drCurrent.Table.NewRow
            For Each col As DataColumn In drCurrent.Table.Columns
                ' Auto-increment columns are skipped, so the copy gets its own id.
                If Not col.AutoIncrement Then drNew(col) = drCurrent(col)
            Next
            ' Copying "Mixer" gives "Mixer_Copy"; copying "Mixer" again gives a second
            ' "Mixer_Copy".
            drNew("Name") = drCurrent("Name") & "_Copy"
            ' The copy is added before its children so the relations already have their parent
            ' row.
            drCurrent.Table.Rows.Add(drNew)
            CopyChildRows(drCurrent, drNew)

            Dim li As ListViewItem = lvCircuit.Items.Add(drNew("Name"))
            li.Tag = drNew
            lvCircuit.SelectedItems.Clear()
            li.Selected = True
        Catch ex As Exception
            ' Any error is reported in a message box, and the copy stops where the error occurred.
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Copies every child row of drSource under drCopy through each child relation, then recurses
    ''' so grandchildren follow their copied parents.
    ''' </summary>
    Private Sub CopyChildRows(drSource As DataRow, drCopy As DataRow)
        For Each rel As DataRelation In drSource.Table.ChildRelations
            For Each drChild As DataRow In drSource.GetChildRows(rel)
                Dim drNew As DataRow = rel.ChildTable.NewRow
                For Each col As DataColumn In rel.ChildTable.Columns
                    ' Columns are copied, including the old foreign key, which SetParentRow then
                    ' replaces.
                    If Not col.AutoIncrement Then drNew(col) = drChild(col)
                Next
                ' Links the copy to the new parent through this relation, so it belongs to drCopy
                ' rather than drSource.
                drNew.SetParentRow(drCopy, rel)
                rel.ChildTable.Rows.Add(drNew)
                CopyChildRows(drChild, drNew)
            Next
        Next
    End Sub

End Class
