' Edits the PLC connection list, held as rows of a DataSet table named "PLC" and shown in a list
' view whose items carry their own row in Tag, so edits and deletes act on the row directly.
' PLCDataset must be set before the form loads; its setter keeps a copy as the saved snapshot, and
' unsaved changes are detected by comparing the XML of the live set and that snapshot. Saving goes
' either to an HTTP PutFile endpoint or to a local path, then raises PLC_Dataset_Accepted, which
' the form also handles to rebuild its list. Menu actions retarget tag groups, propagate an IP and
' generate a process simulator plugin with its cycle and circuit entries.
Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Xml.Serialization
Imports AlveZa.Files
Imports CytaLio
Imports AlveZa.FenbeTro
Imports BeltadorMessaging
Imports BeltadorGlobal
Imports DataservAnalytics

Public Class AdministrationPLC
    ''' <summary>
    ''' PLC Dataset Accepted Event
    ''' </summary>
    ''' <param name="ds">Dataset of Tags Accepted</param>
    Public Event PLC_Dataset_Accepted(ByVal sender As Object, ByVal ds As DataSet, ByVal sDataPath As String)
    ''' <summary>
    ''' Lets outside code push a dataset through the same event; once the form has loaded,
    ''' ProcessEvent receives it and rebuilds the list.
    ''' </summary>
    Public Sub RaiseDatasetEvent(sender As Object, dsCircuitDataset As DataSet, sDataPath As String)
        RaiseEvent PLC_Dataset_Accepted(sender, dsCircuitDataset, sDataPath)
    End Sub

    ''' <summary>
    ''' Replaces the live dataset and data path and rebuilds the list from the "PLC" table; the
    ''' saved snapshot in dsPLCDataset_Original is left as it was, so the dirty check still compares
    ''' against the last set or saved state.
    ''' </summary>
    Private Sub ProcessEvent(sender As Object, dsPLCDataset As DataSet, sDataPath As String)
        Me.dsPLCDataset = dsPLCDataset
        Me.sDataPath = sDataPath

        lvPLC.Items.Clear()
        For X As Integer = 0 To dsPLCDataset.Tables("PLC").Rows.Count - 1
            AddListViewItem(dsPLCDataset.Tables("PLC").Rows(X))
        Next
    End Sub

    Private sDataPath As String = ""  ' starts w/ no datapath
    ''' <summary>
    ''' Datapath for updating plc dataset
    ''' </summary>
    Public Property DataPath() As String
        Get
            Return sDataPath
        End Get
        Set(ByVal Value As String)
            sDataPath = Value
        End Set
    End Property

    ''' <summary>
    ''' Live dataset the list view edits; each list item's Tag refers to a row of its "PLC" table.
    ''' </summary>
    Private dsPLCDataset As DataSet
    ''' <summary>
    ''' Snapshot of the last set or saved state, used only to compare XML in CheckDirty and SaveData
    ''' and handed to the local backup writer.
    ''' </summary>
    Private dsPLCDataset_Original As DataSet
    ''' <summary>
    ''' PLC Dataset
    ''' </summary>
    Public Property PLCDataset() As DataSet
        Get
            Return dsPLCDataset
        End Get
        Set(Value As DataSet)
            dsPLCDataset = Value
            ' Copy is taken so later edits to the live set do not alter the snapshot; a Nothing
            ' value throws here.
            dsPLCDataset_Original = Value.Copy
        End Set
    End Property

#Region "Control Bar"
    ''' <summary>
    ''' Write the state of the plc data structure to the configuration file.
    ''' </summary>
    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        SaveData()
    End Sub

    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelete.Click
        DeletePLC()
    End Sub

    Private Sub DeleteToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DeleteToolStripMenuItem.Click
        DeletePLC()
    End Sub

    Private Sub lvPLC_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvPLC.KeyUp
        If e.KeyCode = Keys.Delete Then
            DeletePLC()
        End If
    End Sub

    Private Sub DeletePLC()

        If lvPLC.SelectedItems.Count > 0 Then
            ' Walks backwards so removing an item does not shift the indexes of items not yet
            ' visited.
            For X As Integer = lvPLC.Items.Count - 1 To 0 Step -1
                If lvPLC.Items(X).Selected Then
                    Dim dr As DataRow = lvPLC.Items(X).Tag
                    ' Rows.Remove detaches the row outright rather than marking it deleted, so it
                    ' drops out of GetXml and the dirty check sees the change.
                    dsPLCDataset.Tables("PLC").Rows.Remove(dr)
                    lvPLC.Items(X).Remove()
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Displays the PLC Edit dialog with a default PLC row.
    ''' </summary>
    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
        AddPLC()
    End Sub

    Private Sub AddToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AddToolStripMenuItem.Click
        AddPLC()
    End Sub

    Private Sub AddPLC()
        ' NewRow creates a detached row; it only joins the table when UpdateDisplay fails to find
        ' it in the list, so an editor that never reports back leaves the table unchanged.
        Dim dr As DataRow = dsPLCDataset.Tables("PLC").NewRow
        dr.Item("PLCName") = "Untitled"
        dr.Item("PLCType") = CytaLio.PLC.PLC_Type.LOGIX
        dr.Item("DriverType") = CytaLio.PLC.Driver_Type.ENETIP
        dr.Item("IP") = "192.168.101.149"
        EditRow(dr)
    End Sub

    ''' <summary>
    ''' When the cmdEdit button is clicked, the detail form for an existing plc
    ''' is displayed for editing
    ''' </summary>
    Private Sub cmdEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEdit.Click
        EditPLC()
    End Sub
    ''' <summary>
    ''' Same as above but from the context menu
    ''' </summary>
    Private Sub EditToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditToolStripMenuItem.Click
        EditPLC()
    End Sub

    ''' <summary>
    ''' Launch the Detail Form with the selected data row.
    ''' </summary>
    Private Sub EditPLC()

        If lvPLC.SelectedItems.Count = 1 Then
            EditRow(lvPLC.SelectedItems(0).Tag)
        End If
    End Sub

    Private Sub CheckDirty(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Any difference in the XML text counts as unsaved; answering No or a failed save still
        ' lets the form close, as the close is never cancelled.
        If dsPLCDataset.GetXml = dsPLCDataset_Original.GetXml = False Then
            If MsgBox("There are unsaved PLC Configuration changes, save now?", MsgBoxStyle.Information + MsgBoxStyle.YesNo, "PLC Administration") = MsgBoxResult.Yes Then
                SaveData()
            End If
        End If
    End Sub
#End Region

    Private Sub AdministrationPLC_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'BeltaDorAnalytics
        Analytics.Instance.Form(Text)
        'BeltaDorAnalytics

        'Load the current PLCs into the list.
        For X As Integer = 0 To dsPLCDataset.Tables("PLC").Rows.Count - 1
            AddListViewItem(dsPLCDataset.Tables("PLC").Rows(X))
        Next

        ' Subscribed after the initial fill, so events raised before Load completes are not routed
        ' to ProcessEvent.
        AddHandler PLC_Dataset_Accepted, AddressOf ProcessEvent

    End Sub

    ''' <summary>
    ''' Handler for the editor's PLC_Updated: finds the list item whose Tag is this exact row object
    ''' and refreshes its four columns, or, when none matches, treats the row as new and adds it to
    ''' both table and list.
    ''' </summary>
    Private Sub UpdateDisplay(ByVal sender As System.Object, ByVal dr As DataRow)
        Dim fAdd As Boolean = False

        For Each item As ListViewItem In lvPLC.Items
            ' Reference comparison, so a copy of a row with equal values is still treated as new.
            If item.Tag Is dr Then
                fAdd = True
                Dim plcType As PLC.PLC_Type = dr.Item("PLCType")
                Dim driverType As PLC.Driver_Type = dr.Item("DriverType")

                item.Text = CStr(dr.Item("PLCName"))
                item.SubItems(1).Text = plcType.ToString
                item.SubItems(2).Text = driverType.ToString
                item.SubItems(3).Text = CStr(dr.Item("IP"))
            End If
        Next
        If Not fAdd Then
            dsPLCDataset.Tables("PLC").Rows.Add(dr)
            AddListViewItem(dr)
        End If

        ' sender is typed Object, so Close is resolved late against the editor form that raised
        ' the event.
        sender.Close()
    End Sub
    ''' <summary>
    ''' Saves the data to disk
    ''' </summary>
    Private Sub SaveData()
        ' Writes only when the XML differs from the snapshot; with no changes nothing is sent and
        ' no event is raised.
        If dsPLCDataset.GetXml <> dsPLCDataset_Original.GetXml Then
            'Do the write...
            'Check the PITDatapath to figure out 1. File or 2. TCP
            If sDataPath.ToUpper.StartsWith("HTTP") Then
                ' An unparsable path throws here, outside the Try, and is not caught inside this
                ' method.
                Dim oUri As Uri = New Uri(sDataPath)
                Dim strHostname As String = oUri.Host
                Dim strHostport As String = oUri.Port

                ' The dataset is written to a temp file and wrapped as a file object named
                ' "PLC.xml" so it can be serialized to Base64 and carried in the query string.
                Dim tmpFileName As String = Path.GetTempFileName
                dsPLCDataset.WriteXml(tmpFileName)
                Dim df As New BeltaDorFile(tmpFileName)
                df.Name = "PLC.xml"

                ' The request URL is rebuilt from scheme, host and port only, so any path already
                ' in sDataPath is dropped in favour of /PutFile.
                Dim strUrl As String = oUri.Scheme & "://" & strHostname & ":" & strHostport & "/PutFile?File=" & [Global].Functions.SerializeToBase64(df)

                Dim dsResult As New DataSet
                Try
                    ' ReadXml fetches the URL and parses the reply; its first row's ResponseStatus
                    ' is taken as success when it equals 1, otherwise ObjectData is shown as the
                    ' failure text.
                    dsResult.ReadXml(strUrl)
                    If (dsResult.Tables(0).Rows(0).Item("ResponseStatus") = 1) Then
                        ' The event is raised before the snapshot is renewed; ProcessEvent then
                        ' rebuilds the list from the same dataset object.
                        RaiseEvent PLC_Dataset_Accepted(Me, dsPLCDataset, sDataPath)
                        ' Renewing the snapshot only on success keeps the form dirty after a
                        ' failed upload, so closing asks to save again.
                        dsPLCDataset_Original = dsPLCDataset.Copy
                    Else
                        MsgBox("Failed to write PLC Dataset: " & dsResult.Tables(0).Rows(0).Item("ObjectData"), MsgBoxStyle.Exclamation, "Write Failure")
                    End If
                Catch ex As Exception
                    MsgBox("Failed to write PLC Dataset: " & ex.Message, MsgBoxStyle.Exclamation, "Write Failure")
                End Try
                ' The temp file is removed whether or not the upload worked; a failure to delete
                ' is ignored.
                Try
                    File.Delete(tmpFileName)
                Catch ex As Exception
                    'Ignore
                End Try
            Else
                Try
                    ' Receives both the live set and the snapshot; any exception aborts before the
                    ' event and before the snapshot is renewed.
                    [Global].Functions.WriteDatasetWithBackup(sDataPath, "PLC.xml", dsPLCDataset, dsPLCDataset_Original)
                Catch ex As Exception
                    MsgBox("Operation Aborted, Error saving PLC Data: " & ex.Message & vbCrLf & vbCrLf & ex.StackTrace)
                    Return
                End Try

                RaiseEvent PLC_Dataset_Accepted(Me, dsPLCDataset, sDataPath)
                dsPLCDataset_Original = dsPLCDataset.Copy
            End If
        End If
    End Sub

    ''' <summary>
    ''' Column order is name, PLC type, driver type, IP; UpdateDisplay and
    ''' PropagateToolStripMenuItem_Click address the subitems by these positions (1 to 3).
    ''' </summary>
    Private Sub AddListViewItem(dr As DataRow)
        ' The stored values are converted to the enum types so the list shows enum names rather
        ' than raw numbers.
        Dim plcType As PLC.PLC_Type = dr.Item("PLCType")
        Dim driverType As PLC.Driver_Type = dr.Item("DriverType")
        Dim li As ListViewItem = lvPLC.Items.Add(CStr(dr.Item("PLCName")))
        li.SubItems.Add(plcType.ToString)
        li.SubItems.Add(driverType.ToString)
        li.SubItems.Add(CStr(dr.Item("IP")))
        li.Tag = dr
    End Sub


    ''' <summary>
    ''' Each call opens a fresh editor and hooks its PLC_Updated to UpdateDisplay, which adds or
    ''' refreshes the row and closes that editor.
    ''' </summary>
    Private Sub EditRow(ByVal dr As Object)
        Dim pitEditor As New DetailPLC
        AddHandler pitEditor.PLC_Updated, AddressOf UpdateDisplay
        pitEditor.DisplayDialog(dr)
    End Sub

    Private Sub CopyToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CopyToolStripMenuItem.Click
        If lvPLC.SelectedItems.Count = 1 Then
            Dim oringDataRow As DataRow = lvPLC.SelectedItems(0).Tag
            Dim dataRow As DataRow = dsPLCDataset.Tables("PLC").NewRow
            ' A new GUID is appended to keep copied names distinct, e.g. a PLC named Press becomes
            ' Press_ followed by the GUID text.
            dataRow.Item("PLCName") = String.Format("{0}_{1}", oringDataRow("PLCNAME"), Guid.NewGuid.ToString)
            dataRow.Item("PLCType") = oringDataRow("PLCType")
            dataRow.Item("DriverType") = oringDataRow("DriverType")
            dataRow.Item("IP") = oringDataRow("IP")
            dsPLCDataset.Tables("PLC").Rows.Add(dataRow)
            AddListViewItem(dataRow)
        End If
    End Sub

    ''' <summary>
    ''' The first selected PLC is kept as the target; every other selected PLC is removed and its
    ''' tag groups are pointed at the target.
    ''' </summary>
    Private Sub ConsolidateToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ConsolidateToolStripMenuItem.Click
        If lvPLC.SelectedItems.Count = 0 Then Exit Sub

        ' Moves all tags/tag groups from one PLC to another. The selected PLC retains its name and status
        ' as tag source but all other tag source assume the new PLC name.
        ' The other tag sources are thus orphaned from their original location.
        Dim dataRow As DataRow = Me.lvPLC.SelectedItems(0).Tag
        ' read in the taggroup configuration update to set any tag groups assoc'd w/ the orphaned PLCs to the 
        ' dataRow PLCName.
        Dim ds As New DataSet()
        ' define the schema for reading xml data for the tag group dataset
        ds.ReadXmlSchema(New StringReader(String.Concat("<?xml version=""1.0"" encoding=""utf-8""?>", _
        "<xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">", _
          "  <xs:element name=""TAGGROUPS"">", _
            "    <xs:complexType>", _
              "      <xs:sequence>", _
                "        <xs:element name=""TAGGROUP"">", _
                  "          <xs:complexType>", _
                    "            <xs:sequence>", _
                      "              <xs:element name=""GroupName"" type=""xs:string"" />", _
                      "              <xs:element name=""GroupSource"" type=""xs:string"" />", _
                      "              <xs:element name=""PollFrequency"" type=""xs:long"" />", _
                      "              <xs:element name=""Designator"" type=""xs:string"" />", _
                    "            </xs:sequence>", _
                  "          </xs:complexType>", _
                "        </xs:element>", _
              "      </xs:sequence>", _
            "    </xs:complexType>", _
          "  </xs:element>", _
        "</xs:schema>")))

        ' The schema is loaded first so the tag group table and its columns exist even when the
        ' file is empty or absent.
        Try
            ds.ReadXml([Global].Configuration.ConfigurationDataPath & "TagGroup.XML")
        Catch ex As Exception
            ' A read failure on an existing file aborts without changes; when the file is absent,
            ' a new one is written from the empty schema-shaped set and the loop below finds no
            ' rows.
            If File.Exists([Global].Configuration.ConfigurationDataPath & "TagGroup.XML") Then
                MsgBox("Failed to read Tag Group configuration: " & ex.Message, MsgBoxStyle.Exclamation, "Read Failure")
                Exit Sub
            End If
            ' if no file exists then write out the schema
            ds.WriteXml([Global].Configuration.ConfigurationDataPath & "TagGroup.XML")
        End Try

        ' Starts at 1 to skip the target; a group whose GroupSource is PLC::Old becomes
        ' PLC::Target when Old and Target are the source and target names.
        For u As Integer = 1 To Me.lvPLC.SelectedItems.Count - 1
            Dim bki As Object = DirectCast(Me.lvPLC.SelectedItems(u).Tag, DataRow).Item("PLCName")
            For Each bknamedRow As DataRow In ds.Tables(0).Rows
                If bknamedRow.Item("GroupSource") = String.Format("PLC::{0}", bki) Then
                    bknamedRow.Item("GroupSource") = String.Format("PLC::{0}", dataRow.Item("PLCName"))
                End If
            Next
        Next
        ' remove the orphaned plc from the dataset and the lv item.
        For y As Integer = 1 To Me.lvPLC.SelectedItems.Count - 1
            ' Index 1 is reused on every pass because removing that item shifts the next selection
            ' into its place; the loop count was fixed at the start, so with three selected items
            ' it runs twice and leaves only the target.
            Dim knownPLC As DataRow = DirectCast(Me.lvPLC.SelectedItems(1).Tag, DataRow)
            ' Removed only from the in-memory PLC set, so the deletion is persisted by a later
            ' save, while the tag group file is written immediately below.
            Me.dsPLCDataset.Tables("PLC").Rows.Remove(knownPLC)
            Me.lvPLC.SelectedItems(1).Remove()
        Next
        ds.AcceptChanges()
        ' write out the changed tag group config
        ds.WriteXml([Global].Configuration.ConfigurationDataPath & "TagGroup.XML")
    End Sub

    Private Sub PropagateToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PropagateToolStripMenuItem.Click
        If lvPLC.SelectedItems.Count = 0 Then Exit Sub
        ' Copies the first selected PLC's IP to every other selected row and its list column;
        ' nothing is written until the next save.
        Dim firstIP As Object = DirectCast(Me.lvPLC.SelectedItems(0).Tag, DataRow).Item("IP")
        For X As Integer = 1 To Me.lvPLC.SelectedItems.Count - 1
            Dim dataRow As DataRow = DirectCast(Me.lvPLC.SelectedItems(X).Tag, DataRow)
            lvPLC.SelectedItems(X).SubItems(3).Text = firstIP
            dataRow.Item("IP") = firstIP
        Next
    End Sub

    Private Sub AddProcessSimulatorToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AddProcessSimulatorToolStripMenuItem.Click
        Try
            'Create our Plugin Script
            Dim script As String = [Global].Constants.ProcessSimulatorPluginTemplate
            ' InputBox returns "" on Cancel, which ends the operation without changes.
            Dim simulatorName As String = InputBox("Process Simulator Name", "")
            If (String.IsNullOrEmpty(simulatorName)) Then
                Exit Sub
            End If
            ' The name is substituted into the template text for each occurrence of the
            ' placeholder.
            script = script.Replace("%%PluginNameReplace%%", simulatorName)

            'Update our Circuit and Cycle file
            Dim cycleDataset As DataSet = ReadDataSet(Files.CYCLE, GetSchema(Files.CYCLE), Me.DataPath)
            Dim originalCycleDataset As DataSet = cycleDataset.Copy
            ' Single quotes are doubled to escape them in the DataTable filter expression, so a
            ' name like O'Neil becomes 'O''NeilCycle'.
            Dim existingCycleRows() As DataRow = cycleDataset.Tables("CYCLE").Select(String.Format("Name = '{0}Cycle'", simulatorName.Replace("'", "''")))
            If (Not existingCycleRows Is Nothing AndAlso existingCycleRows.Count > 0) Then
                Dim cycleMessage As New MessageDisplay(String.Format("Cycle already exists for '{0}', please update that manually.", simulatorName), Theme.Themes.Informative, ButtonType.Okay, Nothing)
            Else
                ' For a simulator named Line1 the row is Line1Cycle, with its mode and barcode
                ' tags read from the tag group Line1Tags_STREAM.
                Dim dr As DataRow = cycleDataset.Tables("CYCLE").NewRow
                dr.SetField(Of String)("Name", String.Format("{0}Cycle", simulatorName))
                dr.SetField(Of String)("StringModeTag", "TAGGROUP::BELTADORTAGS::TAG::DSEMode")
                dr.SetField(Of String)("NumericModeTag", String.Format("TAGGROUP::{0}Tags_STREAM::TAG::Mode", simulatorName))
                dr.SetField(Of String)("BarcodePermissionTag", String.Format("TAGGROUP::{0}Tags_STREAM::TAG::ScanEnable", simulatorName))
                dr.SetField(Of String)("StartCycleIdentity", "LITERAL::1")
                cycleDataset.Tables("CYCLE").Rows.Add(dr)
            End If
            Dim circuitDataset As DataSet = ReadDataSet(Files.CIRCUIT, GetSchema(Files.CIRCUIT), Me.DataPath)
            Dim originalCircuitDataset As DataSet = circuitDataset.Copy
            ' Same duplicate check as for the cycle; an existing circuit is left untouched and
            ' only a message is built.
            Dim existingCircuitRows() As DataRow = circuitDataset.Tables("CIRCUIT").Select(String.Format("Name = '{0}Circuit'", simulatorName.Replace("'", "''")))
            If (Not existingCircuitRows Is Nothing AndAlso existingCircuitRows.Count > 0) Then
                Dim circuitMessage As New MessageDisplay(String.Format("Circuit already exists for '{0}', please update that manually.", simulatorName), Theme.Themes.Informative, ButtonType.Okay, Nothing)
            Else
                ' The circuit links to the cycle created above by the shared name pattern, e.g.
                ' Line1Circuit refers to Line1Cycle.
                Dim dr As DataRow = circuitDataset.Tables("CIRCUIT").NewRow
                dr.SetField(Of String)("Name", String.Format("{0}Circuit", simulatorName))
                dr.SetField(Of String)("Cycle", String.Format("{0}Cycle", simulatorName))
                dr.SetField(Of String)("StartOn", "SCAN")
                dr.SetField(Of String)("FinalDataTrigger", String.Format("TAGGROUP::{0}Tags_STREAM::TAG::FDT", simulatorName))
                dr.SetField(Of String)("FinalDataWriteback", String.Format("TAGGROUP::{0}Tags_STREAM::TAG::FDTReset", simulatorName))
                dr.SetField(Of String)("StepNumberTag", String.Format("TAGGROUP::{0}Tags_STREAM::TAG::StepNumber", simulatorName))
                dr.SetField(Of String)("ErrorStepNumberTag", String.Format("TAGGROUP::{0}Tags_STREAM::TAG::ErrorStepNumber", simulatorName))
                dr.SetField(Of String)("Recipe", "")
                circuitDataset.Tables("CIRCUIT").Rows.Add(dr)
            End If

            ' Set by any failed upload in the HTTP branch; it only withholds the final success
            ' message and does not undo uploads that succeeded.
            Dim fFailed As Boolean = False
            'Check the PITDatapath to figure out 1. File or 2. TCP
            If Me.sDataPath.ToUpper.StartsWith("HTTP") Then
                Dim oUri As Uri = New Uri(sDataPath)
                Dim strHostname As String = oUri.Host
                Dim strHostport As String = oUri.Port

                'Do the Script
                Dim tmpFileName As String = Path.GetTempFileName
                ' The script is written as lines split on carriage returns, then wrapped as a file
                ' named ProcessSimulator-<name>.cs.
                File.WriteAllLines(tmpFileName, script.Split(vbCr))
                Dim df As New BeltaDorFile(tmpFileName)
                df.Name = String.Format("ProcessSimulator-{0}.cs", simulatorName)
                ' The script upload adds a PATH parameter so it lands under /CONFIG/SCRIPTS/,
                ' while the cycle and circuit uploads below send only File.
                Dim strUrl As String = oUri.Scheme & "://" & strHostname & ":" & strHostport & "/PutFile?PATH=/CONFIG/SCRIPTS/&File=" & [Global].Functions.SerializeToBase64(df)

                Dim dsResult As New DataSet
                Try
                    ' The three uploads are independent. A failure in one does not stop the others,
                    ' but it withholds the success message at the end.
                    dsResult.ReadXml(strUrl)
                    If (dsResult.Tables(0).Rows(0).Item("ResponseStatus") = 1) Then
                    Else
                        MsgBox("Failed to write Plugin Script Dataset: " & dsResult.Tables(0).Rows(0).Item("ObjectData"), MsgBoxStyle.Exclamation, "Write Failure")
                        fFailed = True
                    End If
                Catch ex As Exception
                    MsgBox("Failed to write Plugin Script Dataset: " & ex.Message, MsgBoxStyle.Exclamation, "Write Failure")
                    fFailed = True
                End Try
                Try
                    File.Delete(tmpFileName)
                Catch ex As Exception
                    'Ignore
                End Try

                'Now do Cycle
                tmpFileName = Path.GetTempFileName
                ' The whole cycle dataset is uploaded, including any row added above, under the
                ' name held in CYCLE.
                cycleDataset.WriteXml(tmpFileName)
                Dim dfCycle As New BeltaDorFile(tmpFileName)
                dfCycle.Name = CYCLE
                Dim strCycleUrl As String = oUri.Scheme & "://" & strHostname & ":" & strHostport & "/PutFile?File=" & [Global].Functions.SerializeToBase64(dfCycle)

                Dim dsResultCycle As New DataSet
                Try
                    dsResultCycle.ReadXml(strCycleUrl)
                    If (dsResultCycle.Tables(0).Rows(0).Item("ResponseStatus") = 1) Then
                    Else
                        MsgBox("Failed to write Cycle Dataset: " & dsResultCycle.Tables(0).Rows(0).Item("ObjectData"), MsgBoxStyle.Exclamation, "Write Failure")
                        fFailed = True
                    End If
                Catch ex As Exception
                    MsgBox("Failed to write Cycle Dataset: " & ex.Message, MsgBoxStyle.Exclamation, "Write Failure")
                    fFailed = True
                End Try
                Try
                    File.Delete(tmpFileName)
                Catch ex As Exception
                    'Ignore
                End Try

                'Now do Circuit
                tmpFileName = Path.GetTempFileName
                ' The whole circuit dataset is uploaded under the name held in CIRCUIT, after the
                ' same temp file pattern as the cycle.
                circuitDataset.WriteXml(tmpFileName)
                Dim dfCircuit As New BeltaDorFile(tmpFileName)
                dfCircuit.Name = CIRCUIT
                Dim strCircuitUrl As String = oUri.Scheme & "://" & strHostname & ":" & strHostport & "/PutFile?File=" & [Global].Functions.SerializeToBase64(dfCircuit)

                Dim dsResultCircuit As New DataSet
                Try
                    dsResultCircuit.ReadXml(strCircuitUrl)
                    If (dsResultCircuit.Tables(0).Rows(0).Item("ResponseStatus") = 1) Then
                    Else
                        MsgBox("Failed to write Circuit Dataset: " & dsResultCircuit.Tables(0).Rows(0).Item("ObjectData"), MsgBoxStyle.Exclamation, "Write Failure")
                        fFailed = True
                    End If
                Catch ex As Exception
                    MsgBox("Failed to write Circuit Dataset: " & ex.Message, MsgBoxStyle.Exclamation, "Write Failure")
                    fFailed = True
                End Try
                Try
                    File.Delete(tmpFileName)
                Catch ex As Exception
                    'Ignore
                End Try
            Else
                'Do the Script backup/write
                Try
                    Dim tmpFileName As String = Path.GetTempFileName
                    File.WriteAllLines(tmpFileName, script.Split(vbCr))
                    Dim df As New BeltaDorFile(tmpFileName)
                    ' Locally the script goes into a SCRIPTS folder under the data path, written
                    ' from the wrapper's bytes.
                    [Global].Functions.WriteFileWithBackup(Path.Combine(sDataPath, "SCRIPTS"), String.Format("ProcessSimulator-{0}.cs", simulatorName), df.FileBytes)
                    Try
                        File.Delete(tmpFileName)
                    Catch ex As Exception
                        'Ignore
                    End Try
                    'Now write Cycle/Circuit
                    [Global].Functions.WriteDatasetWithBackup(sDataPath, Files.CYCLE, cycleDataset, originalCycleDataset)
                    ' Any exception from the script, cycle or circuit write stops the remaining
                    ' writes and returns before the success message.
                    [Global].Functions.WriteDatasetWithBackup(sDataPath, Files.CIRCUIT, circuitDataset, originalCircuitDataset)

                Catch ex As Exception
                    MsgBox("Operation Aborted, Error saving Plugin Script Data: " & ex.Message & vbCrLf & vbCrLf & ex.StackTrace)
                    Return
                End Try
            End If
            ' Reached with fFailed False after every HTTP upload reported success, or after the
            ' local writes finished without throwing.
            If Not fFailed Then MsgBox("Successfully Added Process Simulator Plugin")
        Catch exp As Exception
            ' Catches failures outside the inner handlers, such as reading the cycle or circuit
            ' files or a bad data path.
            Dim msgDisplay As New MessageDisplay("Could not create process simulator plugin and dependencies.", BeltadorMessaging.Theme.Themes.Error, ButtonType.Okay, Nothing)
        End Try
    End Sub

End Class
