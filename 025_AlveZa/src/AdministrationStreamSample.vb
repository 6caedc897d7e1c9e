' Edits a dataset of stream samples (table SAMPLING) and the output mappings attached to each
' sample (table OUTPUTMAPPING), then saves it either through an HTTP PutFile request or by a local
' write. The caller supplies the dataset and data path through the properties. The dataset setter
' keeps a copy, and FormClosing and SaveData compare it with the live dataset by XML to find
' unsaved changes. Selecting a sample loads its fields into the controls and splits the
' output-mapping catalog from OutputMapping.xml into mappings already attached and mappings still
' available. Control edits write straight back to the selected row, and a successful save raises
' StreamSample_Dataset_Accepted, which this form also handles to rebuild its sample list.
Imports AlveZa.FenbeTro
Imports System.IO
Imports MelmeRel
Imports DataservAnalytics

Public Class AdministrationStreamSample

    ''' <summary>
    ''' Catalog of output mappings read from OutputMapping.xml. SetOutputMappings rebuilds it each
    ''' time a single sample is selected, and the add, delete and layout handlers look names up in
    ''' it.
    ''' </summary>
    Private dsOutputMappings As DataSet
    ''' <summary>
    ''' Either an address starting with "HTTP", which SaveData uses for a remote write, or a path
    ''' prefix that is joined directly to file names such as "OutputMapping.xml", so it needs its
    ''' trailing separator.
    ''' </summary>
    Private sDataPath As String
    Private dsStreamSampleDataset As DataSet
    ''' <summary>
    ''' Snapshot of the dataset as last loaded or saved. FormClosing and SaveData compare its XML
    ''' with the live dataset's XML to decide whether anything changed.
    ''' </summary>
    Private dsStreamSampleDataset_Original As DataSet
    ''' <summary>
    ''' True only while lvSample_SelectedIndexChanged fills the detail controls, so that SetDirty
    ''' ignores the change events those fills raise.
    ''' </summary>
    Private bChangingForm As Boolean = False
    ''' <summary>
    ''' Created on first use by ShowPicker and reused afterwards, so its OnSelection event stays
    ''' wired through WithEvents.
    ''' </summary>
    Private WithEvents _picker As AdministrationUniversalTagPicker
    ''' <summary>
    ''' Chooses the text box that SourceChanged fills: 0 for the trigger tag and 1 for the indexing
    ''' tag. The two picker buttons set it just before they show the picker.
    ''' </summary>
    Private _source As Integer = 0

#Region "events"

    Public Event StreamSample_Dataset_Accepted(ByVal sender As Object, ByVal dsStreamSampleDataset As DataSet, ByVal sDataPath As String)

    ''' <summary>
    ''' Lets outside code raise StreamSample_Dataset_Accepted. Because Load subscribes ProcessEvent
    ''' to the same event, this form's own list is rebuilt too.
    ''' </summary>
    Public Sub RaiseDatasetEvent(ByVal sender As Object, ByVal dsStreamSampleDataset As DataSet, ByVal sDataPath As String)
        RaiseEvent StreamSample_Dataset_Accepted(sender, dsStreamSampleDataset, sDataPath)

    End Sub
    ''' <summary>
    ''' Adopts the dataset and path carried by the event, then rebuilds lvSample the same way Load
    ''' does. Each item's Tag holds its SAMPLING DataRow, so later handlers edit the row directly.
    ''' </summary>
    Private Sub ProcessEvent(ByVal sender As Object, ByVal dsStreamSampleDataset As DataSet, ByVal sDataPath As String)
        Me.dsStreamSampleDataset = dsStreamSampleDataset
        Me.sDataPath = sDataPath

        Dim li As ListViewItem
        lvSample.Items.Clear()
        For x As Integer = 0 To dsStreamSampleDataset.Tables("SAMPLING").Rows.Count - 1
            li = New ListViewItem(dsStreamSampleDataset.Tables("SAMPLING").Rows(x).Item("Name").ToString)
            li.Tag = dsStreamSampleDataset.Tables("SAMPLING").Rows(x)
            lvSample.Items.Add(li)
        Next
    End Sub

#End Region

#Region "properties"
    ''' <summary>
    ''' Gets or Sets the DataPath used as source triggers to samples.
    ''' </summary>
    ''' <returns></returns>
    Public Property DataPath() As String
        Get
            Return Me.sDataPath
        End Get
        Set(ByVal Value As String)
            Me.sDataPath = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets or Sets the stream sample dataset; setting it also stores a copy of the original.
    ''' </summary>
    ''' <returns></returns>
    Public Property StreamSampleDataset() As DataSet
        Get
            Return Me.dsStreamSampleDataset
        End Get
        Set(ByVal Value As DataSet)
            Me.dsStreamSampleDataset = Value
            ' DataSet.Copy duplicates both schema and data, so edits to the live dataset leave
            ' this snapshot unchanged until a save replaces it.
            Me.dsStreamSampleDataset_Original = Me.dsStreamSampleDataset.Copy
        End Set
    End Property

#End Region

#Region "form"
    ''' <summary>
    ''' When the live dataset differs from the snapshot, asks the user whether to save. No leaves
    ''' the changes unsaved and lets the form close, and Cancel keeps the form open.
    ''' </summary>
    Private Sub AdministrationStreamSample_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' StreamSampleDataset must have been set before this runs, because both the live dataset
        ' and its copy are read here.
        If Me.dsStreamSampleDataset.GetXml <> Me.dsStreamSampleDataset_Original.GetXml Then
            Select Case MsgBox("Stream Sample information has changed, would you like to save now?", MsgBoxStyle.YesNoCancel, "Save Changes?")
                ' After Yes, the close is cancelled when SaveData leaves the changes unsaved.
                Case MsgBoxResult.Yes
                    Me.SaveData()
                    If Me.dsStreamSampleDataset.GetXml <> Me.dsStreamSampleDataset_Original.GetXml Then e.Cancel = True
                Case MsgBoxResult.Cancel
                    e.Cancel = True
            End Select
        End If

    End Sub

    Private Sub AdministrationStreamSample_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Reports the form's caption to the analytics singleton before the list is filled.
        Analytics.Instance.Form(Me.Text)
        Dim li As ListViewItem
        lvSample.Items.Clear()
        ' Fills the sample list from the dataset given through StreamSampleDataset, storing each
        ' row in its item's Tag.
        For x As Integer = 0 To Me.dsStreamSampleDataset.Tables("SAMPLING").Rows.Count - 1
            li = New ListViewItem(Me.dsStreamSampleDataset.Tables("SAMPLING").Rows(x).Item("Name").ToString)
            li.Tag = Me.dsStreamSampleDataset.Tables("SAMPLING").Rows(x)
            lvSample.Items.Add(li)
        Next
        ' Subscribed here, so each Load adds one handler. Every later save or RaiseDatasetEvent
        ' call then rebuilds this list.
        AddHandler StreamSample_Dataset_Accepted, AddressOf ProcessEvent
    End Sub
#End Region

#Region "output maps"

    ''' <summary>
    ''' Rebuilds the mapping controls for the selected sample. Each catalog entry whose Name matches
    ''' one of this sample's OUTPUTMAPPING rows goes to lvOutput, tagged with that row, and every
    ''' other catalog entry goes into the combo as available. For example, with catalog entries A, B
    ''' and C and a sample that has only B, lvOutput shows B's Display text and the combo offers A
    ''' and C.
    ''' </summary>
    Private Sub SetOutputMappings()
        Me.cboOutputMappings.Items.Clear()
        Me.cboOutputMappings.DisplayMember = "Display"
        Me.cboOutputMappings.ValueMember = "Value"
        Me.lvOutput.Items.Clear()

        Me.dsOutputMappings = New DataSet
        ' The schema declares Name unique among OUTPUTMAPPING entries, which the later lookups by
        ' name rely on. The nested Mapping elements become a child table related to OUTPUTMAPPING.
        Me.dsOutputMappings.ReadXmlSchema(New IO.StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">" & _
    "  <xs:element name=""OUTPUTMAPPINGS"">" & _
    "    <xs:complexType>" & _
    "      <xs:sequence>" & _
    "        <xs:element name=""OUTPUTMAPPING"">" & _
    "          <xs:complexType>" & _
    "            <xs:sequence>" & _
    "              <xs:element name=""Name"" type=""xs:string"" />" & _
    "              <xs:element name=""Display"" type=""xs:string"" />" & _
    "              <xs:element name=""Table"" type=""xs:string"" />" & _
    "              <xs:element maxOccurs=""unbounded"" name=""Mapping"">" & _
    "                <xs:complexType>" & _
    "                  <xs:sequence>" & _
    "                    <xs:element name=""Source"" type=""xs:string"" />" & _
    "                    <xs:element name=""Destination"" type=""xs:string"" />" & _
    "                  </xs:sequence>" & _
    "                </xs:complexType>" & _
    "              </xs:element>" & _
    "            </xs:sequence>" & _
    "          </xs:complexType>" & _
    "        </xs:element>" & _
    "      </xs:sequence>" & _
    "    </xs:complexType> <xs:unique name=""Constraint2"">" & vbCrLf & _
    "              <xs:selector xpath="".//OUTPUTMAPPING"" />" & vbCrLf & _
    "              <xs:field xpath=""Name"" />" & vbCrLf & _
    "              </xs:unique>  </xs:element></xs:schema>"))


        ' Loading the schema first makes the file's data fill the declared tables and columns
        ' instead of ones inferred from the file.
        Me.dsOutputMappings.ReadXml(Me.sDataPath & "OutputMapping.xml")
        Dim bFound As Boolean
        For x As Integer = 0 To Me.dsOutputMappings.Tables("OUTPUTMAPPING").Rows.Count - 1
            bFound = False
            ' Requires exactly one selected sample. Callers reach this only through
            ' SetSampleDetails, which runs when one item is selected.
            Dim iStream As Integer = CInt(CType(Me.lvSample.SelectedItems(0).Tag, DataRow).Item("SAMPLING_Id"))
            ' The sample's own mapping rows are matched by SAMPLING_Id. Stream mappings whose Name
            ' is not in the catalog appear in neither control.
            Dim drMaps As DataRow() = Me.dsStreamSampleDataset.Tables("OUTPUTMAPPING").Select("SAMPLING_Id=" & iStream.ToString)
            For y As Integer = 0 To drMaps.Length - 1
                If drMaps(y).Item("Name") = Me.dsOutputMappings.Tables("OUTPUTMAPPING").Rows(x).Item("Name") Then
                    bFound = True
                    '### found, add to listview
                    Me.lvOutput.Items.Add(Me.dsOutputMappings.Tables("OUTPUTMAPPING").Rows(x).Item("Display")).Tag = drMaps(y)
                    ' Stops at the first matching row, so a name attached twice to one sample is
                    ' listed once.
                    Exit For
                End If
            Next
            If Not bFound Then
                Me.cboOutputMappings.Items.Add(New ObjectComboItem(Me.dsOutputMappings.Tables("OUTPUTMAPPING").Rows(x).Item("Display"), Me.dsOutputMappings.Tables("OUTPUTMAPPING").Rows(x).Item("Name")))
            End If
        Next x
        ' An empty combo means every catalog mapping is already attached, so nothing is left to
        ' add.
        If Me.cboOutputMappings.Items.Count = 0 Then
            Me.cboOutputMappings.Enabled = False
        Else
            Me.cboOutputMappings.Enabled = True
        End If
        ' lvOutput is only enabled here, never disabled. DisableSampleDetails and
        ' cmdDeleteMapping_Click disable it.
        If Me.lvOutput.Items.Count > 0 Then Me.lvOutput.Enabled = True
    End Sub
#End Region

#Region "samples"
    Private Sub lvSample_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvSample.SelectedIndexChanged
        bChangingForm = True
        ' A multiple selection matches neither branch, so the controls keep whatever they showed
        ' before.
        If lvSample.SelectedItems.Count = 1 Then
            ' The flag is raised around this call because each control assignment fires SetDirty.
            ' Without it, setting txtName first would write the other controls' stale values into
            ' the newly selected row.
            Me.SetSampleDetails(Me.lvSample.SelectedItems(0).Tag)
        ElseIf lvSample.SelectedItems.Count = 0 Then
            Me.DisableSampleDetails()
        End If
        bChangingForm = False
    End Sub

    Private Sub SetSampleDetails(ByVal dr As DataRow)
        Me.txtName.Enabled = True
        Me.txtName.Text = dr.Item("Name")
        ' Sequence samples use the indexing tag but not the interval, so the two controls are
        ' enabled the opposite way to each other.
        If DirectCast(dr.Item("SampleType"), BeltadorSample.SamplingTypes) = BeltadorSample.SamplingTypes.Sequence Then
            Me.IndexValueTagTB.Enabled = True
        Else
            Me.IndexValueTagTB.Enabled = False

        End If
        Me.TriggerTagTB.Enabled = True
        Me.cboSampleType.Enabled = True
        Me.txtName.Enabled = True
        Me.txtTriggerValue.Enabled = True
        If DirectCast(dr.Item("SampleType"), BeltadorSample.SamplingTypes) = BeltadorSample.SamplingTypes.Sequence Then
            Me.udSampleInterval.Enabled = False
        Else
            Me.udSampleInterval.Enabled = True
        End If
        ' The tag boxes show the selected row's stored tags.
        Me.TriggerTagTB.Text = dr.Item("TriggerTag").ToString
        Me.IndexValueTagTB.Text = dr.Item("IndexingTag").ToString


        ' Fills cboSampleType from the SamplingTypes enum and passes the row's current type.
        Global.AlveZa.[Global].Functions.FillEnumCombo(Me.cboSampleType, CType(Nothing, BeltadorSample.SamplingTypes), DirectCast(dr.Item("SampleType"), BeltadorSample.SamplingTypes))


        Me.txtTriggerValue.Text = dr.Item("TriggerValue")

        ' NumericUpDown throws if the stored interval lies outside the control's Minimum and
        ' Maximum.
        Me.udSampleInterval.Value = dr.Item("SampleInterval")

        ' Rebuilds the mapping list and combo for the newly selected sample.
        Me.SetOutputMappings()
    End Sub

    ''' <summary>
    ''' Runs when the selection is cleared, so no control can edit a row while none is selected.
    ''' </summary>
    Private Sub DisableSampleDetails()
        Me.txtName.Enabled = False
        Me.IndexValueTagTB.Enabled = False
        Me.TriggerTagTB.Enabled = False

        Me.txtTriggerValue.Enabled = False

        Me.cboOutputMappings.Enabled = False
        Me.lvOutput.Enabled = False
        Me.udSampleInterval.Enabled = False

    End Sub


    ''' <summary>
    ''' Attaches the mapping chosen in the combo to the selected sample and moves it from the combo
    ''' into lvOutput.
    ''' </summary>
    Private Sub cmdAddMapping_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddMapping.Click
        If Me.lvSample.SelectedItems.Count = 1 AndAlso Me.cboOutputMappings.SelectedIndex >= 0 Then
            Dim sTable As Object
            Dim dr As DataRow

            Try
                ' Finds the catalog entry by the combo item's Value, which holds the mapping's
                ' Name, and reads the output table it writes to.
                sTable = Me.dsOutputMappings.Tables("OUTPUTMAPPING").Select("name='" & CType(Me.cboOutputMappings.SelectedItem, ObjectComboItem).Value.ToString & "'")(0)("Table")

                Dim dsTables As New DataSet
                dsTables.ReadXmlSchema(New IO.StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">" & _
    "  <xs:element name=""TABLES"">" & _
    "    <xs:complexType>" & _
    "      <xs:sequence>" & _
    "        <xs:element maxOccurs=""unbounded"" name=""Table"">" & _
    "          <xs:complexType>" & _
    "            <xs:sequence>" & _
    "              <xs:element name=""Name"" type=""xs:string"" />" & _
    "              <xs:element minOccurs=""0"" name=""DatabaseName"" type=""xs:string"" />" & _
    "              <xs:element name=""Display"" type=""xs:string"" />" & _
    "              <xs:element name=""StorageType"" type=""xs:int"" />" & _
    "              <xs:element name=""CommandType"" type=""xs:int"" />" & _
    "              <xs:element name=""IdentityColumn"" type=""xs:string"" />" & _
    "              <xs:element name=""AppendMethod"" type=""xs:int"" />" & _
    "              <xs:element name=""ConnectionString"" type=""xs:string"" />" & _
    "              <xs:element name=""SchemaStyle"" type=""xs:int"" />" & _
    "              <xs:element name=""SchemaLocation"" type=""xs:string"" />" & _
    "              <xs:element name=""ShownInOutputView"" type=""xs:boolean"" />" & _
    "              <xs:element name=""DisableProcessing"" type=""xs:boolean"" default=""false"" />" & _
    "              <xs:element name=""DisableProcessing_User"" type=""xs:string"" default="""" />" & _
    "              <xs:element name=""DisableProcessing_Date"" type=""xs:dateTime"" default=""1970-01-01T00:00:00"" />" & _
    "              <xs:element name=""IsSnifferTable"" type=""xs:boolean"" default=""false"" />" & _
    "              <xs:element name=""AutoLoad"" type=""xs:boolean"" default=""false"" />" & _
    "              <xs:element name=""LoadRange"" type=""xs:int"" default=""30"" />" & _
    "              <xs:element name=""UseUTC"" type=""xs:boolean"" default=""false"" />" & _
    "              <xs:element minOccurs=""0"" name=""TemplateFile"" type=""xs:string"" />" & _
    "              <xs:element minOccurs=""0"" name=""CodeField"" type=""xs:string"" />" & _
    "              <xs:element minOccurs=""0"" name=""SerialField"" type=""xs:string"" />" & _
    "              <xs:element minOccurs=""0"" name=""ModelField"" type=""xs:string"" />" & _
    "              <xs:element minOccurs=""0"" name=""DateField"" type=""xs:string"" />" & _
    "              <xs:element minOccurs=""0"" name=""LocalCacheTable"" type=""xs:string"" />" & _
    "              <xs:element minOccurs=""0"" name=""LocalCacheStyle"" type=""xs:int"" />" & _
    "              <xs:element minOccurs=""0"" name=""LocalCacheFailoverStyle"" type=""xs:int"" />" & _
    "              <xs:element maxOccurs=""unbounded"" name=""KeyField"">" & _
    "                <xs:complexType>" & _
    "                  <xs:sequence>" & _
    "                    <xs:element name=""Name"" type=""xs:string"" />" & _
    "                  </xs:sequence>" & _
    "                </xs:complexType>" & _
    "              </xs:element>" & _
    "              <xs:element maxOccurs=""unbounded"" name=""Field"">" & _
    "                <xs:complexType>" & _
    "                  <xs:sequence>" & _
    "                    <xs:element name=""Name"" type=""xs:string"" />" & _
    "                    <xs:element name=""Display"" type=""xs:string"" />" & _
    "                    <xs:element name=""DataType"" type=""xs:string"" />" & _
    "                    <xs:element name=""DefaultValue"" type=""xs:string"" default="""" />" & _
    "                  </xs:sequence>" & _
    "                </xs:complexType>" & _
    "              </xs:element>" & _
    "            </xs:sequence>" & _
    "          </xs:complexType>" & _
    "        </xs:element>" & _
    "      </xs:sequence>" & _
    "    </xs:complexType> <xs:unique name=""Constraint2"">" & vbCrLf & _
    "              <xs:selector xpath="".//Table"" />" & vbCrLf & _
    "              <xs:field xpath=""Name"" />" & vbCrLf & _
    "              </xs:unique> </xs:element></xs:schema>"))
                ' Table.xml lists the output tables. It is read only to check where the chosen
                ' table is stored.
                dsTables.ReadXml(Me.sDataPath & "Table.xml")
                ' The schema names this table "Table". Looking it up as "TABLE" still works
                ' because DataSet table-name lookup falls back to a case-insensitive match.
                If dsTables.Tables("TABLE").Rows.Count > 0 Then
                    ' sTable is the catalog's Table value for the chosen mapping, so at most one
                    ' row matches under the unique constraint on Name.
                    Dim drfTBL As DataRow() = dsTables.Tables("TABLE").Select("Name='" & sTable & "'")
                    If drfTBL.Length > 0 Then
                        Dim sConnStringSplits As String = drfTBL(0)("ConnectionString")
                        If sConnStringSplits IsNot Nothing Then
                            ' This takes the text after the first "database=" up to the next ";".
                            ' For example, "server=s;database=Beltador;uid=u" yields "Beltador".
                            ' Only the lower-case key is split on. Any other spelling leaves a
                            ' single element, indexing (1) throws, and the catch below skips the
                            ' warning.
                            If sConnStringSplits.Split(New String() {"database="}, StringSplitOptions.None)(1).Split(New String() {";"}, StringSplitOptions.None)(0).Equals("Beltador", StringComparison.OrdinalIgnoreCase) Then
                                ' This is only a warning. The mapping is added whether or not it
                                ' is shown.
                                MsgBox("The output mapping resides in the Beltador database. It is recommended for space reasons to create a separate database.")
                            End If

                        End If
                    End If

                End If
            Catch ex As Exception

            End Try

            ' The new row links to the selected sample through SAMPLING_Id, which is how
            ' SetOutputMappings and GenerateLayoutBtn_Click find it later.
            dr = Me.dsStreamSampleDataset.Tables("OUTPUTMAPPING").NewRow
            dr.Item("SAMPLING_Id") = CType(Me.lvSample.SelectedItems(0).Tag, DataRow).Item("SAMPLING_Id")

            dr.Item("name") = CType(Me.cboOutputMappings.SelectedItem, ObjectComboItem).Value.ToString
            Me.dsStreamSampleDataset.Tables("OUTPUTMAPPING").Rows.Add(dr)
            Me.lvOutput.Items.Add(CType(Me.cboOutputMappings.SelectedItem, ObjectComboItem).Display).Tag = dr
            If Me.lvOutput.Enabled = False Then Me.lvOutput.Enabled = True
            ' Removing the item from the combo stops the same mapping from being attached twice to
            ' one sample.
            Me.cboOutputMappings.Items.Remove(Me.cboOutputMappings.SelectedItem)
        End If
    End Sub

    ''' <summary>
    ''' Detaches the selected mapping from the sample and offers it in the combo again.
    ''' </summary>
    Private Sub cmdDeleteMapping_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDeleteMapping.Click
        If Me.lvOutput.SelectedItems.Count = 1 Then
            Dim dr As DataRow = CType(Me.lvOutput.SelectedItems(0).Tag, DataRow)
            ' The combo item is rebuilt from the catalog entry, so it gets the same Display and
            ' Name pair that SetOutputMappings would create.
            Dim drMappings As DataRow() = Me.dsOutputMappings.Tables("OUTPUTMAPPING").Select("name='" & dr.Item("Name") & "'")
            Dim comboItem As New ObjectComboItem(drMappings(0).Item("Display"), drMappings(0).Item("Name"))
            ' The row is removed from the table, so it no longer appears in GetXml and counts as a
            ' change against the snapshot.
            Me.dsStreamSampleDataset.Tables("OUTPUTMAPPING").Rows.Remove(dr)
            Me.lvOutput.SelectedItems(0).Remove()
            If Me.lvOutput.Items.Count = 0 Then
                Me.lvOutput.Enabled = False
            End If
            Me.cboOutputMappings.Items.Add(comboItem)
            Me.cboOutputMappings.Enabled = True
        End If
    End Sub
#End Region

#Region "action"
    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        Me.SaveData()

    End Sub

    ''' <summary>
    ''' Writes the dataset only when its XML differs from the snapshot. Only a completed write
    ''' refreshes the snapshot and raises StreamSample_Dataset_Accepted. When nothing changed, no
    ''' write happens and no event is raised.
    ''' </summary>
    Private Sub SaveData()
        Dim bChanged As Boolean = False
        If Me.dsStreamSampleDataset.GetXml <> Me.dsStreamSampleDataset_Original.GetXml Then
            ' This is set before the write is attempted. A failed remote write clears it, and a
            ' failed local write exits early, so neither raises the event.
            bChanged = True
            If Me.sDataPath.ToUpper.StartsWith("HTTP") Then
                ' Only the scheme, host and port of the DataPath are used. The request is rebuilt
                ' with that scheme on the fixed PutFile path.
                Dim ui As New Uri(Me.sDataPath)
                Dim host As String = ui.Host
                Dim port As String = ui.Port
                Dim sPath As String = IO.Path.GetTempFileName

                ' The dataset is written to a temporary file so it can be wrapped in a
                ' BeltaDorFile. The file is renamed to StreamSampling.xml for the server.
                Me.dsStreamSampleDataset.WriteXml(sPath)
                Dim datFile As New BeltaDorFile(sPath)
                datFile.Name = "StreamSampling.xml"

                ' The whole file travels Base64-encoded in the query string of a single request.
                Dim sURL As String = ui.Scheme & "://" & host & ":" & port & "/PutFile?File=" & Global.AlveZa.[Global].Functions.SerializeToBase64(datFile)
                Dim ds As New DataSet
                Try
                    ' DataSet.ReadXml on a URL sends the request and parses the XML reply. A reply
                    ' whose first row has ResponseStatus 1 counts as success, and any other value
                    ' shows the reply's ObjectData as the error.
                    ds.ReadXml(sURL)
                    If ds.Tables(0).Rows(0).Item("ResponseStatus") = 1 Then
                        Me.dsStreamSampleDataset_Original = Me.dsStreamSampleDataset.Copy
                    Else
                        MsgBox("Failed to write Stream Sampling Dataset: " & ds.Tables(0).Rows(0).Item("ObjectData"), MsgBoxStyle.Exclamation, "Write Failure")
                        bChanged = False
                    End If
                Catch ex As Exception
                    MsgBox("Failed to write Stream Sampling Dataset: " & ex.Message, MsgBoxStyle.Exclamation, "Write Failure")
                    bChanged = False
                End Try
                Try
                    ' The temporary file is deleted after both success and failure, and a failed
                    ' delete is ignored.
                    IO.File.Delete(sPath)
                Catch ex As Exception

                End Try

            Else
                Try
                    ' The current dataset and the snapshot are both passed to the helper that
                    ' writes StreamSampling.xml under the data path.
                    Global.AlveZa.[Global].Functions.WriteDatasetWithBackup(Me.sDataPath, "StreamSampling.xml", Me.dsStreamSampleDataset, Me.dsStreamSampleDataset_Original)
                Catch ex As Exception
                    MsgBox("Operation Aborted, Error saving Circuit Backup Data: " & ex.Message & vbCrLf & vbCrLf & ex.StackTrace)
                    ' Exiting here leaves the snapshot unchanged and raises no event, so closing
                    ' the form still prompts to save.
                    Exit Sub
                End Try
                ' The snapshot is refreshed only after the local write returns without an
                ' exception.
                Me.dsStreamSampleDataset_Original = Me.dsStreamSampleDataset.Copy
            End If
        End If

        If bChanged Then RaiseEvent StreamSample_Dataset_Accepted(Me, Me.dsStreamSampleDataset, Me.sDataPath)
    End Sub

    ''' <summary>
    ''' Appends a sample with default values. The name ends in the current tick count, so repeated
    ''' adds get different names. The new item is not selected, so its details appear only once the
    ''' user selects it.
    ''' </summary>
    Private Sub cmdAddStreamSample_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddStreamSample.Click
        Dim dr As DataRow = Me.dsStreamSampleDataset.Tables("SAMPLING").NewRow
        dr.Item("Name") = "New Stream Sample " & Now.Ticks
        dr.Item("TriggerTag") = "Literal::1"
        dr.Item("TriggerValue") = "1"
        dr.Item("IndexingTag") = "Literal::1"
        dr.Item("SampleType") = 1
        dr.Item("SampleInterval") = 1000

        Me.dsStreamSampleDataset.Tables("SAMPLING").Rows.Add(dr)

        Me.lvSample.Items.Add(dr.Item("Name")).Tag = dr

    End Sub

    ''' <summary>
    ''' Removes the selected sample's row and its list item. The row is taken from the item's Tag,
    ''' so the two stay in step.
    ''' </summary>
    Private Sub cmdDeleteStreamSample_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDeleteStreamSample.Click
        If Me.lvSample.SelectedItems.Count = 1 Then
            Me.dsStreamSampleDataset.Tables("SAMPLING").Rows.Remove(CType(Me.lvSample.SelectedItems(0).Tag, DataRow))
            Me.lvSample.Items.Remove(Me.lvSample.SelectedItems(0))
        End If
    End Sub

    ''' <summary>
    ''' Only these six controls write back to the row. The tag text boxes are in the list, so a
    ''' tag chosen in the picker reaches the row at once.
    ''' </summary>
    Private Sub SetDirty(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtName.TextChanged, cboSampleType.SelectedIndexChanged, txtTriggerValue.TextChanged, udSampleInterval.ValueChanged, TriggerTagTB.TextChanged, IndexValueTagTB.TextChanged

        ' Skips the write while SetSampleDetails is filling the controls for a new selection.
        If bChangingForm = False Then
            If Me.lvSample.SelectedItems.Count = 1 Then
                Dim dr As DataRow = CType(Me.lvSample.SelectedItems(0).Tag, DataRow)
                SetSampleRow(dr)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Copies all six edit controls into the row each time any one of them changes, so the row
    ''' always matches the whole form.
    ''' </summary>
    Private Sub SetSampleRow(ByVal dr As DataRow)

        dr.Item("Name") = Me.txtName.Text

        ' Failed assignments in these Try blocks are ignored and the row keeps its previous value.
        ' For example, when cboSampleType has no selected item, the cast to ComboItem gives
        ' Nothing, reading Value throws, and SampleType is left unchanged.
        Try
            dr.Item("TriggerTag") = Me.TriggerTagTB.Text
        Catch ex As Exception

        End Try


        Try
            dr.Item("IndexingTag") = Me.IndexValueTagTB.Text
        Catch ex As Exception

        End Try


        Try
            dr.Item("SampleType") = CType(Me.cboSampleType.SelectedItem, ComboItem).Value
        Catch ex As Exception

        End Try

        dr.Item("SampleInterval") = Me.udSampleInterval.Value

        dr.Item("TriggerValue") = Me.txtTriggerValue.Text

        ' Keeps the list caption in step with the edited name.
        Me.lvSample.SelectedItems(0).Text = Me.txtName.Text

    End Sub
#End Region

#Region "tag source"
    ''' <summary>
    ''' The picker is built and given the data path only on first use. Later calls just show the
    ''' same instance again, so a DataPath changed afterwards does not reach it.
    ''' </summary>
    Private Sub ShowPicker()

        If _picker Is Nothing Then
            _picker = New AdministrationUniversalTagPicker()
            _picker.DisplayForm(Me.DataPath)
        End If
        _picker.Visible = True
    End Sub

    ''' <summary>
    ''' Sends the picked tag to the box chosen by _source. Setting the text fires SetDirty, which
    ''' stores the tag in the selected row.
    ''' </summary>
    Private Sub SourceChanged(ByVal data As String) Handles _picker.OnSelection

        Select Case _source
            Case 0
                Me.TriggerTagTB.Text = data
            Case 1
                Me.IndexValueTagTB.Text = data
        End Select

    End Sub

    Private Sub TriggerTagBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TriggerTagBtn.Click
        _source = 0 'trigger tag
        Me.ShowPicker()
    End Sub

    Private Sub IndexValueTagBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IndexValueTagBtn.Click
        _source = 1
        Me.ShowPicker()
    End Sub

#End Region


    ''' <summary>
    ''' Writes one default graph layout file for each distinct output table used by the selected
    ''' sample's mappings. For example, if mappings A and B both write to table T1 and C writes to
    ''' T2, two files are written: ChildTableSettings_T1.xml and ChildTableSettings_T2.xml.
    ''' </summary>
    Private Sub GenerateLayoutBtn_Click(sender As Object, e As EventArgs) Handles GenerateLayoutBtn.Click

        If Me.lvSample.SelectedItems.Count = 1 Then
            Dim drs As DataRow = CType(Me.lvSample.SelectedItems(0).Tag, DataRow)

            Dim tables As New List(Of String)
            ' dsOutputMappings was loaded by SetOutputMappings when this sample was selected, so
            ' the catalog is available for the lookups below.
            Dim drfOutputMapping As DataRow() = Me.dsStreamSampleDataset.Tables("OUTPUTMAPPING").Select($"SAMPLING_Id={drs!SAMPLING_Id}")
            For Each dro In drfOutputMapping
                Dim drCatalogMappings As DataRow() = Me.dsOutputMappings.Tables("OUTPUTMAPPING").Select($"Name='{dro("Name")}'")
                ' Mappings whose Name does not match exactly one catalog entry contribute no
                ' table.
                If drCatalogMappings.Count = 1 Then
                    Dim curTable As String = drCatalogMappings(0)("Table")
                    ' The Contains check stops a table shared by several mappings from being
                    ' written more than once.
                    If Not tables.Contains(curTable) Then tables.Add(curTable)
                End If

            Next

            For Each tbl In tables

                ' To batch create layouts for every table found. The assumption is that at this point the needed 
                ' tables will exist in Administration.
                ' 
                ' So the output of this will be a series of files named ChildTableSettings_<TableName>.xml.
                Dim sFilename As String = $"ChildTableSettings_{tbl}.xml"

                Dim dsGenLayout As New DataSet
                ' The nested GraphOptions and Series elements become two related tables. ADO.NET
                ' adds a GraphOptions_Id key column to GraphOptions and a matching foreign key
                ' column to Series.
                dsGenLayout.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""GraphOptionsDataset"">    <xs:complexType>      <xs:sequence>        <xs:element name=""GraphOptions"">          <xs:complexType>            <xs:sequence>              <xs:element name=""Height"" type=""xs:int"" />              <xs:element name=""Width"" type=""xs:int"" />              <xs:element name=""GraphLabel"" type=""xs:string"" />              <xs:element name=""ScalePrecision"" type=""xs:unsignedByte"" />              <xs:element name=""ParentSerialColumn"" type=""xs:string"" default="""" />              <xs:element name=""ParentModelColumn"" type=""xs:string"" default="""" />              <xs:element name=""Series"">                <xs:complexType>                  <xs:sequence>                    <xs:element minOccurs=""0"" name=""SeriesName"" type=""xs:string"" />                    <xs:element name=""AutoScaleX"" type=""xs:boolean"" />                    <xs:element name=""AutoScaleY"" type=""xs:boolean"" />                    <xs:element name=""Color"" type=""xs:int"" />                    <xs:element name=""PointSize"" type=""xs:int"" />                    <xs:element name=""LineSize"" type=""xs:unsignedByte"" />                    <xs:element name=""ConnectPoints"" type=""xs:boolean"" />                    <xs:element name=""YScaleMax"" type=""xs:int"" />                    <xs:element name=""YScaleMin"" type=""xs:int"" />                    <xs:element name=""XScaleMax"" type=""xs:int"" />                    <xs:element name=""XScaleMin"" type=""xs:int"" />                    <xs:element name=""PlotYAxis"" type=""xs:boolean"" />                    <xs:element name=""YAxisAlignment"" type=""xs:unsignedByte"" />                    <xs:element name=""XScaleLogarithmic"" type=""xs:boolean"" />                    <xs:element name=""YScaleLogarithmic"" type=""xs:boolean"" />                    <xs:element name=""FontFamily"" type=""xs:string"" />                    <xs:element name=""FontSize"" type=""xs:unsignedByte"" />                    <xs:element name=""FontStyle"" type=""xs:unsignedByte"" />                    <xs:element name=""XCol"" type=""xs:string"" />                    <xs:element name=""YCol"" type=""xs:string"" />                    <xs:element name=""SortCol"" type=""xs:string"" />                    <xs:element name=""SortDir"" type=""xs:string"" />                    <xs:element minOccurs=""0"" name=""YLabelText"" type=""xs:string"" />                    <xs:element minOccurs=""0"" name=""XLabelText"" type=""xs:string"" />                    <xs:element minOccurs=""0"" name=""DisableYScale"" type=""xs:boolean"" />                    <xs:element minOccurs=""0"" name=""DisableXScale"" type=""xs:boolean"" />                    <xs:element minOccurs=""0"" name=""YScaleLabelPosition"" type=""xs:int"" />                    <xs:element minOccurs=""0"" name=""XScaleLabelPosition"" type=""xs:int"" />                    <xs:element minOccurs=""0"" name=""YLabelPosition"" type=""xs:int"" />                    <xs:element minOccurs=""0"" name=""XLabelPosition"" type=""xs:int"" />                  </xs:sequence>                </xs:complexType>              </xs:element>            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))
                Dim drDefOpt = dsGenLayout.Tables("GraphOptions").NewRow
                drDefOpt.SetField("Height", 250)
                drDefOpt.SetField("Width", 500)
                drDefOpt.SetField("ScalePrecision", 0)
                drDefOpt.SetField("GraphLabel", "GenericLabel")
                dsGenLayout.Tables("GraphOptions").Rows.Add(drDefOpt)
                ' The generated GraphOptions_Id is read after the row is added, so the Series row
                ' below can be linked to it.
                Dim optID = drDefOpt("GraphOptions_Id")

                Dim drDefSeries = dsGenLayout.Tables("Series").NewRow
                ' Linking the Series row through GraphOptions_Id makes WriteXml nest it inside its
                ' GraphOptions element.
                drDefSeries.SetField("GraphOptions_Id", optID)
                drDefSeries.SetField("SeriesName", "GenericSeries")
                drDefSeries.SetField("AutoScaleX", True)
                drDefSeries.SetField("AutoScaleY", False)
                drDefSeries.SetField("Color", Color.Black.ToArgb)
                drDefSeries.SetField("PointSize", 0)
                drDefSeries.SetField("LineSize", 5)
                drDefSeries.SetField("ConnectPoints", True)
                drDefSeries.SetField("YScaleMax", 200)
                drDefSeries.SetField("YScaleMin", 0)
                drDefSeries.SetField("XScaleMax", 0)
                drDefSeries.SetField("XScaleMin", 5)
                drDefSeries.SetField("PlotYAxis", True)
                drDefSeries.SetField("YAxisAlignment", 1)
                drDefSeries.SetField("XScaleLogarithmic", False)
                drDefSeries.SetField("YScaleLogarithmic", False)
                drDefSeries.SetField("FontFamily", "Arial")
                drDefSeries.SetField("FontSize", 12)
                drDefSeries.SetField("FontStyle", 4)
                drDefSeries.SetField("XCol", "XAxisColumn")
                drDefSeries.SetField("YCol", "YAxisColumn")
                drDefSeries.SetField("SortCol", "XAxisColumn")
                drDefSeries.SetField("SortDir", "ASC")
                drDefSeries.SetField("YLabelText", "YAxisColumnDisplay")
                drDefSeries.SetField("XLabelText", "XAxisColumnDisplay")
                drDefSeries.SetField("DisableYScale", False)
                drDefSeries.SetField("DisableXScale", False)
                drDefSeries.SetField("YScaleLabelPosition", 1)
                drDefSeries.SetField("XScaleLabelPosition", 4)
                drDefSeries.SetField("YLabelPosition", 1)
                drDefSeries.SetField("XLabelPosition", 4)
                dsGenLayout.Tables("Series").Rows.Add(drDefSeries)

                ' Publish location
                Dim FilePath As String = IO.Path.Combine(Application.StartupPath, "Files\localhost_19336\SavedLayouts\", sFilename)

                ' WriteXml replaces any existing file of the same name. The SavedLayouts folder
                ' under the application's startup path must already exist, or the write throws.
                dsGenLayout.WriteXml(FilePath)

            Next

        End If

    End Sub
End Class
