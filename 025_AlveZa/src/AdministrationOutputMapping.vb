' Edits output mappings held in one DataSet. Its OUTPUTMAPPING table holds named destinations,
' each tied to a target table, and its Mapping table holds Source-to-Destination field rows joined
' to them by OUTPUTMAPPING_Id. The constructor loads side datasets (circuit, scanner config,
' tables, tags, environment) that are used to check sources and destinations and to feed the
' generator tool, and the caller must set OutputMappingDataset before Load because Load reads it.
' Selecting an entry in lvOutput fills the detail controls through SetOutputMappingDetail,
' SetTableCombo, SetFields and SetField, and edits write straight into the DataRows kept in each
' ListViewItem's Tag. Saving compares GetXml against a snapshot, writes to an HTTP service or a
' local path, and raises OutputMapping_Dataset_Accepted, which this form also handles to refresh
' itself.
Imports System.IO
Imports System.Text
Imports AlveZa.Global.Functions
Imports DataservAnalytics

Partial Public Class AdministrationOutputMapping

    'open output mapping data
    Private dsOutputMapping As DataSet 'output mapping
    ''' <summary>
    ''' Snapshot that FormClosing and SaveData compare against by GetXml to detect unsaved edits. It
    ''' is replaced with a fresh Copy only after a write succeeds.
    ''' </summary>
    Private dsOutputMapping_Original As DataSet 'original output mapping
    ''' <summary>
    ''' Callers join file names straight onto this value, as in sDataPath &amp; "Tag.xml", so a
    ''' local folder needs its trailing separator. SaveData treats a value starting with HTTP, in
    ''' any case, as a service address.
    ''' </summary>
    Private sDataPath As String = "" 'path for localdb or web service address for remoteweb
    ''' <summary>
    ''' Raised while code fills the detail controls, so that SetDirty and TableChanged do not write
    ''' to rows or prompt the user because of programmatic changes.
    ''' </summary>
    Private bChangingForm As Boolean = False

    'subset data for other information
    Private circuit As DataSet
    Private cycle As DataSet
    ''' <summary>
    ''' Only passed on to the output generator in cmdFromScratch_Click.
    ''' </summary>
    Private dsScanItem As DataSet
    ''' <summary>
    ''' Loaded once in the constructor and used by ValidateMappingField_Destination. Several methods
    ''' declare a local dsTable that shadows it and read Table.xml again.
    ''' </summary>
    Private dsTable As DataSet
    ''' <summary>
    ''' Searched by ValidateMappingField_Source for TAGGROUP sources. It is Nothing if the
    ''' constructor's load failed, and that lookup then throws and is reported as invalid.
    ''' </summary>
    Private dsTags As DataSet
    ''' <summary>
    ''' Searched by ValidateMappingField_Source for ENVIRONMENT and ENV sources, through its
    ''' ENVIRONMENTITEM table.
    ''' </summary>
    Private dsEnvironment As DataSet

    'dataset schemas
    Private Const TAGGROUP_SCHEMA As String = "<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">" &
        "  <xs:element name=""TAGGROUPS"">" &
        "    <xs:complexType>" &
        "      <xs:sequence>" &
        "        <xs:element name=""TAGGROUP"">" &
        "          <xs:complexType>" &
        "            <xs:sequence>" &
        "              <xs:element name=""GroupName"" type=""xs:string"" />" &
        "              <xs:element name=""GroupSource"" type=""xs:string"" />" &
        "              <xs:element name=""PollFrequency"" type=""xs:long"" />" &
        "              <xs:element name=""Designator"" type=""xs:string"" />" &
        "            </xs:sequence>" &
        "          </xs:complexType>" &
        "        </xs:element>" &
        "      </xs:sequence>" &
        "    </xs:complexType>" &
        "  </xs:element></xs:schema>"

    ''' <summary>
    ''' Read into an empty DataSet before Tag.xml so that the TAG table exists with typed columns
    ''' even when the file is absent or empty. Alias and InitialValue may be missing from a tag.
    ''' </summary>
    Private Const TAG_SCHEMA As String = "<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">" &
        "  <xs:element name=""TAGS"">" &
        "    <xs:complexType>" &
        "      <xs:sequence>" &
        "        <xs:element name=""TAG"">" &
        "          <xs:complexType>" &
        "            <xs:sequence>" &
        "              <xs:element name=""Name"" type=""xs:string"" />" &
        "              <xs:element name=""GroupName"" type=""xs:string"" />" &
        "              <xs:element name=""Source"" type=""xs:string"" />" &
        "              <xs:element name=""TagType"" type=""xs:int"" />" &
        "              <xs:element name=""BitPos"" type=""xs:int"" />" &
        "              <xs:element name=""Alias"" type=""xs:string"" minOccurs=""0"" />" &
        "              <xs:element name=""InitialValue"" type=""xs:string"" minOccurs=""0"" />" &
        "            </xs:sequence>" &
        "          </xs:complexType>" &
        "        </xs:element>" &
        "      </xs:sequence>" &
        "    </xs:complexType>" &
        "  </xs:element></xs:schema>"

    ''' <summary>
    ''' The nested KeyField and Field elements become child tables of Table, linked by a generated
    ''' Table_Id column. SetFields is not involved, but cmdFromScratch_Click and the destination
    ''' checks use Table_Id to find a table's fields. The unique constraint makes a second Table
    ''' with the same Name fail to load.
    ''' </summary>
    Private Const TABLE_SCHEMA As String = "<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">" &
        "  <xs:element name=""TABLES"">" &
        "    <xs:complexType>" &
        "      <xs:sequence>" &
        "        <xs:element maxOccurs=""unbounded"" name=""Table"">" &
        "          <xs:complexType>" &
        "            <xs:sequence>" &
        "              <xs:element name=""Name"" type=""xs:string"" />" &
        "              <xs:element minOccurs=""0"" name=""DatabaseName"" type=""xs:string"" />" &
        "              <xs:element name=""Display"" type=""xs:string"" />" &
        "              <xs:element name=""StorageType"" type=""xs:int"" />" &
        "              <xs:element name=""CommandType"" type=""xs:int"" />" &
        "              <xs:element name=""IdentityColumn"" type=""xs:string"" />" &
        "              <xs:element name=""AppendMethod"" type=""xs:int"" />" &
        "              <xs:element name=""ConnectionString"" type=""xs:string"" />" &
        "              <xs:element name=""SchemaStyle"" type=""xs:int"" />" &
        "              <xs:element name=""SchemaLocation"" type=""xs:string"" />" &
        "              <xs:element name=""ShownInOutputView"" type=""xs:boolean"" />" &
        "              <xs:element name=""DisableProcessing"" type=""xs:boolean"" default=""false"" />" &
        "              <xs:element name=""DisableProcessing_User"" type=""xs:string"" default="""" />" &
        "              <xs:element name=""DisableProcessing_Date"" type=""xs:dateTime"" default=""1970-01-01T00:00:00"" />" &
        "              <xs:element name=""IsSnifferTable"" type=""xs:boolean"" default=""false"" />" &
        "              <xs:element name=""AutoLoad"" type=""xs:boolean"" default=""false"" />" &
        "              <xs:element name=""LoadRange"" type=""xs:int"" default=""30"" />" &
        "              <xs:element name=""UseUTC"" type=""xs:boolean"" default=""false"" />" &
        "              <xs:element minOccurs=""0"" name=""TemplateFile"" type=""xs:string"" />" &
        "              <xs:element minOccurs=""0"" name=""CodeField"" type=""xs:string"" />" &
        "              <xs:element minOccurs=""0"" name=""SerialField"" type=""xs:string"" />" &
        "              <xs:element minOccurs=""0"" name=""ModelField"" type=""xs:string"" />" &
        "              <xs:element minOccurs=""0"" name=""DateField"" type=""xs:string"" />" &
        "              <xs:element minOccurs=""0"" name=""LocalCacheTable"" type=""xs:string"" />" &
        "              <xs:element minOccurs=""0"" name=""LocalCacheStyle"" type=""xs:int"" />" &
        "              <xs:element minOccurs=""0"" name=""LocalCacheFailoverStyle"" type=""xs:int"" />" &
        "              <xs:element maxOccurs=""unbounded"" name=""KeyField"">" &
        "                <xs:complexType>" &
        "                  <xs:sequence>" &
        "                    <xs:element name=""Name"" type=""xs:string"" />" &
        "                  </xs:sequence>" &
        "                </xs:complexType>" &
        "              </xs:element>" &
        "              <xs:element maxOccurs=""unbounded"" name=""Field"">" &
        "                <xs:complexType>" &
        "                  <xs:sequence>" &
        "                    <xs:element name=""Name"" type=""xs:string"" />" &
        "                    <xs:element name=""Display"" type=""xs:string"" />" &
        "                    <xs:element name=""DataType"" type=""xs:string"" />" &
        "                    <xs:element name=""DefaultValue"" type=""xs:string"" default="""" />" &
        "                  </xs:sequence>" &
        "                </xs:complexType>" &
        "              </xs:element>" &
        "            </xs:sequence>" &
        "          </xs:complexType>" &
        "        </xs:element>" &
        "      </xs:sequence>" &
        "    </xs:complexType> <xs:unique name=""Constraint2"">" & vbCrLf &
        "              <xs:selector xpath="".//Table"" />" & vbCrLf &
        "              <xs:field xpath=""Name"" />" & vbCrLf &
        "              </xs:unique> </xs:element></xs:schema>"

    ''' <summary>
    ''' Raised by SaveData after a successful write and by RaiseDatasetEvent. Load subscribes
    ''' ProcessEvent, so the form reloads from whatever dataset and path an event carries.
    ''' </summary>
    Public Event OutputMapping_Dataset_Accepted(ByVal sender As Object, ByVal dsOutputMapping As DataSet, ByVal sDataPath As String)

    ''' <summary>
    ''' Get or Set the datapath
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
    ''' Get or Set the data set
    ''' </summary>
    Public Property OutputMappingDataset() As DataSet
        Get
            Return dsOutputMapping
        End Get
        Set(ByVal Value As DataSet)
            dsOutputMapping = Value
            ' Copy takes a separate snapshot, so later edits to the live dataset do not change the
            ' baseline. The assigned value must not be Nothing, because Copy is called on it.
            dsOutputMapping_Original = dsOutputMapping.Copy
        End Set
    End Property

    ''' <summary>
    ''' A path of Nothing reads each dataset through ReadLocalDataSet, while any other path passes
    ''' the file's schema and the path to ReadDataSet. Each load has its own Try with an empty
    ''' Catch, so one failure leaves only that field Nothing and the form still opens.
    ''' </summary>
    Public Sub New(Optional ByVal path As String = Nothing)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        DataPath = path

        Try
            If path Is Nothing Then
                circuit = Files.ReadLocalDataSet(Files.CIRCUIT)
            Else
                circuit = Files.ReadDataSet(Files.CIRCUIT, Files.GetSchema(Files.CIRCUIT), DataPath)
            End If
        Catch ex As Exception
        End Try

        Try
            If path Is Nothing Then
                cycle = Files.ReadLocalDataSet(Files.CYCLE)
            Else
                cycle = Files.ReadDataSet(Files.CYCLE, Files.GetSchema(Files.CYCLE), DataPath)
            End If
        Catch ex As Exception
        End Try

        Try
            If path Is Nothing Then
                dsScanItem = Files.ReadLocalDataSet(Files.SCANNERCONFIG)
            Else
                dsScanItem = Files.ReadDataSet(Files.SCANNERCONFIG, Files.GetSchema(Files.SCANNERCONFIG), DataPath)
            End If
        Catch ex As Exception
        End Try

        Try
            If path Is Nothing Then
                dsTable = Files.ReadLocalDataSet(Files.TABLE)
            Else
                dsTable = Files.ReadDataSet(Files.TABLE, Files.GetSchema(Files.TABLE), DataPath)
            End If
        Catch ex As Exception
        End Try

        Try
            If path Is Nothing Then
                dsTags = Files.ReadLocalDataSet(Files.TAG)
            Else
                dsTags = Files.ReadDataSet(Files.TAG, Files.GetSchema(Files.TAG), DataPath)
            End If
        Catch ex As Exception
        End Try

        Try
            If path Is Nothing Then
                dsEnvironment = Files.ReadLocalDataSet(Files.ENVIRONMENT)
            Else
                dsEnvironment = Files.ReadDataSet(Files.ENVIRONMENT, Files.GetSchema(Files.ENVIRONMENT), DataPath)
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Lets outside code push a dataset into subscribers exactly as a save does. After Load that
    ''' includes this form's own ProcessEvent.
    ''' </summary>
    Public Sub RaiseDatasetEvent(ByVal sender As Object, ByVal dsOutputMapping As DataSet, ByVal sDataPath As String)
        RaiseEvent OutputMapping_Dataset_Accepted(sender, dsOutputMapping, sDataPath)
    End Sub

    ''' <summary>
    ''' SetMappings matches list items to rows by reference. Rows from a different DataSet instance
    ''' are therefore appended as new items rather than relabelling the old ones. The tag-group menu
    ''' is cleared before it is rebuilt so that entries are not doubled.
    ''' </summary>
    Private Sub ProcessEvent(ByVal sender As Object, ByVal dsOutputMapping As DataSet, ByVal sDataPath As String)
        Me.dsOutputMapping = dsOutputMapping
        Me.sDataPath = sDataPath
        SetMappings()
        mnuTagBlock.DropDownItems.Clear()
        AddTagblockMenuItems()
    End Sub

    ''' <summary>
    ''' Keeps the text as it was on focus so that Leave can tell whether the name was edited.
    ''' </summary>
    Private Sub NameEnter() Handles txtName.Enter
        'log old record
        nameOnEnter = txtName.Text
    End Sub

    ''' <summary>
    ''' Passes the remembered and current names to NameChanged. Unchanged text leaves both the
    ''' highlight and the circuit data alone.
    ''' </summary>
    Private Sub NameLeave() Handles txtName.Leave
        'log old record
        NameChanged(CType(nameOnEnter, String), txtName.Text)
    End Sub

    ''' <summary>
    ''' For example, leaving the box with old "PressA" and current "PressB" while two circuit
    ''' OUTPUTMAPPING rows are named "PressA" renames both, reports 2, and writes the circuit file.
    ''' </summary>
    Private Sub NameChanged(ByVal old As String, ByVal current As String)
        ' The loaded circuit data is written back as soon as the name differs on leaving the box,
        ' even when no row matched and independent of the Save button.
        If old <> current Then
            ' Clears the Goldenrod highlight that DetectNameInput sets while the user types a name
            ' unknown to the circuit data.
            txtName.BackColor = SystemColors.Window
            ' Nothing can be renamed when the circuit dataset failed to load in the constructor.
            If circuit Is Nothing Then Exit Sub

            Dim i As Integer = 0
            For Each dr As DataRow In circuit.Tables("OUTPUTMAPPING").Rows
                'logic for replacing output name
                If dr("Name") = old Then
                    dr("Name") = current
                    i += 1
                End If
            Next

            If i > 0 Then
                MsgBox(String.Format("Replaced {0} instances of the output mapping name.", i))
            End If

            ' The write always goes through WriteLocalDataSet, even when the form was opened with
            ' a path.
            Files.WriteLocalDataSet(Files.CIRCUIT, circuit)
        End If
    End Sub
    ''' <summary>
    ''' Holds the name captured on Enter. It starts as "" so that a Leave without a prior Enter
    ''' compares against an empty string.
    ''' </summary>
    Private nameOnEnter As Object = ""

    ''' <summary>
    ''' Returns True when any circuit OUTPUTMAPPING row has a Name equal to arg. It returns False
    ''' when the circuit dataset or that table is absent, because a missing table name yields
    ''' Nothing from Tables.
    ''' </summary>
    Private Function HasCircuitMapping(arg As String)
        If circuit Is Nothing OrElse circuit.Tables("OUTPUTMAPPING") Is Nothing OrElse circuit.Tables("OUTPUTMAPPING").Rows Is Nothing Then
            Return False
        End If

        For Each dr In circuit.Tables("OUTPUTMAPPING").Rows
            'logic for finding output name
            If dr.Item("Name") = arg Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Focused restricts the highlight to user typing, so text set by SetOutputMappingDetail is not
    ''' coloured. A Goldenrod box makes SaveData skip its write until the colour is reset.
    ''' </summary>
    Private Sub DetectNameInput() Handles txtName.TextChanged
        If txtName.Focused And Not HasCircuitMapping(txtName.Text) Then
            txtName.BackColor = Color.Goldenrod
        End If
    End Sub

    ''' <summary>
    ''' Yes saves, and if saving fails the user can still keep the form open. Cancel always keeps it
    ''' open. No closes and discards the edits.
    ''' </summary>
    Private Sub AdministrationOutputMapping_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' GetXml serialises every row and value, so any edit, added row or removed row counts as a
        ' change, including one that was later undone back to the same text.
        If dsOutputMapping.GetXml <> dsOutputMapping_Original.GetXml Then
            Dim answer As MsgBoxResult = MsgBox("Output Mapping information has changed, would you like to save now?", MsgBoxStyle.YesNoCancel, "Save Changes?")

            If answer = MsgBoxResult.Yes Then
                If Not SaveData() Then
                    If MsgBox("There was an issue saving, exit anyways?", MsgBoxStyle.YesNo, "Exit Anyways?") = MsgBoxResult.No Then
                        e.Cancel = True
                        Exit Sub
                    End If
                End If
            ElseIf answer = MsgBoxResult.Cancel Then
                e.Cancel = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Reports the form's Text to the analytics instance, then builds the list from the dataset.
    ''' The caller must already have assigned it through OutputMappingDataset.
    ''' </summary>
    Private Sub AdministrationOutputMapping_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Analytics.Instance.Form(Me.Text)

        SetMappings()

        AddTagblockMenuItems()

        ' The handler is attached here rather than in the constructor, so events raised before
        ' Load are not seen by this form.
        AddHandler OutputMapping_Dataset_Accepted, AddressOf ProcessEvent

    End Sub

    ''' <summary>
    ''' Builds one menu entry per tag group in TagGroup.xml under sDataPath. When the file does not
    ''' exist, the schema still creates an empty TAGGROUP table and no entries are added.
    ''' </summary>
    Private Sub AddTagblockMenuItems()
        'Load dataset
        Dim dsTG As New DataSet
        dsTG.ReadXmlSchema(New StringReader(TAGGROUP_SCHEMA))
        If File.Exists(sDataPath & "TagGroup.xml") Then
            dsTG.ReadXml(sDataPath & "TagGroup.xml")
        End If

        'create event menu items for tagblocks
        For Each dr As DataRow In dsTG.Tables("TAGGROUP").Rows
            Dim mnu As New ToolStripMenuItem
            mnu.Text = CType(dr.Item("GroupName"), String)
            ' Every entry shares ImportTagGroup, which recovers the chosen group from the clicked
            ' item's Text.
            AddHandler mnu.Click, AddressOf ImportTagGroup

            mnuTagBlock.DropDownItems.Add(mnu)

        Next
    End Sub
    ''' <summary>
    ''' For each field row, takes the first tag in the group whose name, with spaces removed, equals
    ''' the Destination or ends with it, ignoring case. Example: Destination "Temp" and tag "Zone 1
    ''' Temp" in group "Oven" give "ZONE1TEMP", which ends with "TEMP", so Source becomes
    ''' "TAGGROUP::Oven::TAG::Zone 1 Temp". Fields with no match keep their Source.
    ''' </summary>
    Private Sub ImportTagGroup(sender As Object, e As EventArgs)
        If lvOutput.SelectedItems.Count = 1 And cboTable.SelectedItem IsNot Nothing Then

            Dim sGroupName As String = CType(sender, ToolStripMenuItem).Text
            Dim ds As New DataSet
            ds.ReadXmlSchema(New StringReader(TAG_SCHEMA))
            If File.Exists(sDataPath & "Tag.xml") Then
                ds.ReadXml(sDataPath & "Tag.xml")
            End If

            ' Doubling single quotes lets group names containing an apostrophe be used inside the
            ' DataTable.Select filter literal.
            Dim drTags() As DataRow = ds.Tables("TAG").Select("GroupName='" & Replace(sGroupName, "'", "''") & "'")

            For Each lvi As ListViewItem In lvField.Items
                Dim drMap As DataRow = CType(lvi.Tag, DataRow)
                ' An empty Destination matches the first named tag, since every string ends with
                ' an empty string.
                Dim sTagName As String = CType(drMap.Item("Destination"), String)

                'parent has tag count
                For iCount = 0 To drTags.Length - 1
                    'tag has a name
                    If drTags(iCount).Item("Name") IsNot DBNull.Value AndAlso Not drTags(iCount).Item("Name") = "" Then
                        'tag name equals
                        If Replace(drTags(iCount).Item("Name").ToString(), " ", "").ToUpper = sTagName.ToUpper OrElse
                        Replace(CType(drTags(iCount).Item("Name"), String), " ", "").ToString.ToUpper.EndsWith(sTagName.ToUpper) Then
                            ' This layout is what ValidateMappingField_Source parses: part 0 is
                            ' TAGGROUP, part 1 is the group and part 3 is the tag name.
                            drMap.Item("Source") = "TAGGROUP::" & drTags(iCount).Item("GroupName") & "::TAG::" & drTags(iCount).Item("Name")
                            ' Only the list text is updated here. The red or white validity colour
                            ' is not recomputed until SetField runs again.
                            lvi.SubItems(0).Text = CType(drMap.Item("Source"), String)
                            ' Tags are tried in Tag.xml order, so when several names end with the
                            ' destination the earliest one wins.
                            Exit For
                        End If
                    End If
                Next
            Next
        End If

    End Sub

    ''' <summary>
    ''' set dialog mappings
    ''' </summary>
    Private Sub SetMappings()
        ' Adds or relabels a list item for each OUTPUTMAPPING row. Items are never removed here,
        ' so an item whose row has left the table stays in the list.
        For i = 0 To dsOutputMapping.Tables("OUTPUTMAPPING").Rows.Count - 1
            SetMapping(dsOutputMapping.Tables("OUTPUTMAPPING").Rows(i))
        Next
    End Sub

    ''' <summary>
    ''' set dialog mapping to current values
    ''' </summary>
    ''' <param name="dr">current row</param>
    Private Sub SetMapping(ByVal dr As DataRow)

        ' Add a new output mapping
        Dim ExistsItems = From ExistsItem As ListViewItem In lvOutput.Items Where ExistsItem.Tag Is dr

        ' Matching uses Is, so only the same DataRow instance counts as existing. A row that is
        ' equal in content but a different object gets a new item.
        If ExistsItems.Count = 1 Then
            ExistsItems(0).SubItems(0).Text = dr.Item("Display").ToString
        Else
            ' Every handler later casts Tag back to this row and edits it in place, which keeps
            ' the list and the dataset linked.
            With lvOutput.Items.Add(dr.Item("Display").ToString)
                .Tag = dr
            End With
        End If
    End Sub

    Private Sub lvOutput_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvOutput.KeyUp

        ' delete selected rows
        If e.KeyCode = Keys.Delete And lvOutput.SelectedItems.Count > 0 Then
            ' Uses the same deletion path as the context menu's Delete item.
            DeleteOutputMappings()
        End If
    End Sub
    ''' <summary>
    ''' Show the selected output mapping
    ''' </summary>
    ''' <param name="sender">object calling function</param>
    ''' <param name="e">event arguments passed</param>
    ''' <remarks></remarks>
    Private Sub lvOutput_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvOutput.SelectedIndexChanged

        ' Suppresses SetDirty and TableChanged, which fire when the detail controls are refilled.
        bChangingForm = True

        ' Any selection other than exactly one output clears and disables the detail controls.
        If lvOutput.SelectedItems.Count = 1 Then
            SetOutputMappingDetail(CType(lvOutput.SelectedItems(0).Tag, DataRow))
        Else
            DisableOutputMappingDetail()
        End If

        bChangingForm = False

    End Sub

    ''' <summary>
    ''' Clearing the texts fires SetDirty, but because the caller has set bChangingForm no row is
    ''' written.
    ''' </summary>
    Private Sub DisableOutputMappingDetail()
        txtName.Text = ""
        txtDisplay.Text = ""

        cboTable.Enabled = False
        txtName.Enabled = False
        txtDisplay.Enabled = False

        lvField.Items.Clear()
        lvField.Enabled = False
    End Sub

    ''' <summary>
    ''' Edit output mapping detail
    ''' </summary>
    ''' <param name="dr">data row</param>
    ''' <remarks>enables controls and populates</remarks>
    Private Sub SetOutputMappingDetail(ByVal dr As DataRow)
        ' Setting the name fires SetDirty, which regenerates txtDisplay from it. Display is
        ' therefore assigned second so that the stored value wins.
        txtName.Text = CType(dr.Item("Name"), String)
        txtDisplay.Text = CType(dr.Item("Display"), String)

        ' Selecting the combo entry fires TableChanged. With bChangingForm set it skips the prompt
        ' but still records previousIndex and runs SetFields, so the fields are filled there as
        ' well as on the next line.
        SetTableCombo(CType(dr.Item("Table"), String))
        SetFields()

        txtName.Enabled = True
        txtDisplay.Enabled = True
        cboTable.Enabled = True
        lvField.Enabled = True


    End Sub

    ''' <summary>
    ''' Set table combo
    ''' </summary>
    ''' <param name="sTable">selected table</param>
    ''' <remarks></remarks>
    Private Sub SetTableCombo(ByVal sTable As String)
        ' A fresh read of Table.xml, kept in a local that shadows the field, so the combo reflects
        ' the file as it is now.
        Dim dsTable As New DataSet
        dsTable.ReadXmlSchema(New StringReader(TABLE_SCHEMA))
        dsTable.ReadXml(sDataPath & "Table.xml")
        ' Offers every Table row and passes the stored table name so that it can be preselected.
        FillObjectCombo(cboTable, dsTable.Tables("Table").Select(), sTable)
    End Sub

    ''' <summary>
    ''' Set fields
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetFields()
        ' Rebuilds the list from scratch each time, so rows of the previously selected output
        ' disappear.
        lvField.Items.Clear()

        ' Requires a selected output, because SelectedItems(0) is read without a count check.
        Dim lngOPID As Integer = CInt(CType(lvOutput.SelectedItems(0).Tag, DataRow).Item("OUTPUTMAPPING_Id"))
        For i = 0 To dsOutputMapping.Tables("Mapping").Rows.Count - 1
            ' Keeps only the Mapping rows whose parent id equals the selected output's id.
            If dsOutputMapping.Tables("Mapping").Rows(i).Item("OUTPUTMAPPING_Id") = lngOPID Then
                SetField(dsOutputMapping.Tables("Mapping").Rows(i))
            End If
        Next
    End Sub


    ''' <summary>
    ''' Set Field
    ''' </summary>
    ''' <param name="dr">field</param>
    ''' <remarks></remarks>
    Private Sub SetField(ByVal dr As DataRow)
        ' Reuses an existing list item when its Tag is this exact row. Otherwise it appends one
        ' with Source in column 0 and Destination in column 1.
        Dim bExists As Boolean = False
        Dim liv As ListViewItem = Nothing
        For Each TempListItem As ListViewItem In lvField.Items
            If CType(TempListItem.Tag, DataRow) Is dr Then ' Modified from equals statement to instance comparison
                liv = TempListItem
                bExists = True
                Exit For
            End If
        Next

        If bExists Then
            liv.SubItems(0).Text = CType(dr.Item("Source"), String)

            liv.SubItems(1).Text = CType(dr.Item("Destination"), String)

        Else
            liv = lvField.Items.Add(dr.Item("Source"))


            liv.SubItems.Add(dr.Item("Destination"))
            liv.Tag = dr
        End If


        ' Red means the Destination is not a field of the selected table or the Source fails its
        ' lookup. When no table is selected, reading Value throws and the row is shown White.
        Try
            If Not (ValidateMappingField_Destination(dr.Item("Destination"), CType(cboTable.SelectedItem, ObjectComboItem).Value) AndAlso
                ValidateMappingField_Source(dr.Item("Source"))) Then
                liv.BackColor = Color.Red
            Else
                liv.BackColor = Color.White
            End If
        Catch ex As Exception
            liv.BackColor = Color.White
        End Try

    End Sub

    ''' <summary>
    ''' Checks every output and every one of its field rows, then shows all the problems in one box.
    ''' SaveData still writes when this returns False; the result only becomes SaveData's return
    ''' value.
    ''' </summary>
    Private Function ValidateMapping() As Boolean
        Dim passed As Boolean = True

        Dim msgs As New System.Collections.Generic.List(Of String)

        'Verify source and destination
        For Each drMap As DataRow In dsOutputMapping.Tables("OUTPUTMAPPING").Rows
            Dim outputId As Integer = CType(drMap("OUTPUTMAPPING_Id"), Integer)

            ' The id is an Integer, so it is placed into the filter without quotes.
            Dim drMapFields() As DataRow = dsOutputMapping.Tables("Mapping").Select($"OUTPUTMAPPING_Id={outputId}")
            For Each fieldMap As DataRow In drMapFields
                ' Column names are looked up without regard to case when only one column matches,
                ' so "source" reaches the Source column.
                If Not ValidateMappingField_Source(fieldMap("source")) Then
                    msgs.Add($"Mapping: '{drMap("Name")}' has bad Source '{fieldMap("source")}'")
                End If
                If Not ValidateMappingField_Destination(fieldMap("destination"), drMap("Table")) Then
                    msgs.Add($"Mapping: '{drMap("Name")}' has bad Dest '{fieldMap("destination")}' for table '{drMap("Table")}'")
                End If
            Next
        Next
        If msgs.Count > 0 Then
            MessageBox.Show(String.Join(vbCrLf, msgs.ToArray))
            passed = False
        End If

        Return passed
    End Function

    ''' <summary>
    ''' Sources without "::" are accepted as they are. For ENV and ENVIRONMENT, part 1 must equal an
    ''' environment item's Name. For TAGGROUP, parts 1 and 3 must match a tag's GroupName and Name.
    ''' Example: "TAGGROUP::Oven::TAG::Temp" splits into TAGGROUP, Oven, TAG, Temp. Any exception,
    ''' such as too few parts or an unloaded dataset, marks the source invalid and shows a message.
    ''' </summary>
    Private Function ValidateMappingField_Source(source As String) As Boolean
        Dim Valid As Boolean = True

        Try
            If source.Contains("::") Then
                ' RemoveEmptyEntries drops empty pieces, so "ENV::::Line" yields the two parts ENV
                ' and Line.
                Dim sourceParts() As String = source.Split(New String() {"::"}, StringSplitOptions.RemoveEmptyEntries)
                Select Case sourceParts(0).ToUpper
                    Case "ENVIRONMENT", "ENV"
                        ' Object.Equals compares exactly and is case-sensitive. A Name holding
                        ' DBNull never matches.
                        Dim EnvItemDR = From dr As DataRow In dsEnvironment.Tables("ENVIRONMENTITEM").Rows
                                        Where dr.Item("Name").Equals(sourceParts(1))

                        If EnvItemDR.Count = 0 Then
                            Valid = False
                        End If
                    Case "TAGGROUP"
                        ' The SpecialStreams group, in any case, is accepted without looking up
                        ' the tag name.
                        If String.Compare(sourceParts(1), "SpecialStreams", True) <> 0 Then
                            Dim TagDR = From dr As DataRow In dsTags.Tables("TAG").Rows
                                        Where dr.Item("GroupName").Equals(sourceParts(1)) AndAlso
                                              dr.Item("Name").Equals(sourceParts(3))

                            If TagDR.Count = 0 Then
                                Valid = False
                            End If
                        End If

                    ' LITERAL needs no lookup. Any other prefix also passes, because Valid starts
                    ' True.
                    Case "LITERAL"
                End Select
            End If

        Catch ex As Exception
            Valid = False
            MessageBox.Show($"Failed validating '{source}'. {ex.Message}.")
        End Try

        Return Valid
    End Function
    ''' <summary>
    ''' Finds the table by Name, then looks for a Field row carrying that table's Table_Id whose
    ''' Name equals dest. It uses the dsTable loaded in the constructor, so changes to Table.xml
    ''' made after the form opened are not seen.
    ''' </summary>
    Private Function ValidateMappingField_Destination(dest As String, table As String) As Boolean
        Dim valid As Boolean = True
        Try
            Dim drTable = From dr In dsTable.Tables("Table")
                          Where dr("Name").Equals(table)

            If drTable.Count = 0 Then
                valid = False
            Else
                Dim drfield = From dr In dsTable.Tables("Field")
                              Where dr("Table_Id").Equals(drTable(0)("Table_Id")) AndAlso dr("Name").Equals(dest)


                If drfield.Count = 0 Then
                    valid = False
                End If
            End If
        Catch ex As Exception
            valid = False
            MessageBox.Show($"Failed validating table '{table}' and field '{dest}'. {ex.Message}.")
        End Try
        Return valid
    End Function

    ''' <summary>
    ''' Opens the Output Generator - uses current output and field
    ''' dataset as source, shows grid of all tag information in dataset
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub cmdFromScratch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFromScratch.Click
        ' Builds the generator's inputs from fresh reads of Tag.xml and Table.xml plus the circuit
        ' and cycle names. Those names are found by matching the output's Name to a circuit
        ' OUTPUTMAPPING row and then its CIRCUIT_ID to a Circuit row. The generator reports its
        ' result through MappingsSelected, which reaches ReplaceMappings.
        If lvOutput.SelectedItems.Count = 1 And cboTable.SelectedItem IsNot Nothing Then
            Dim lngOPID As Integer = CInt(CType(lvOutput.SelectedItems(0).Tag, DataRow).Item("OUTPUTMAPPING_Id"))

            'load tag dataset
            Dim dsTag As New DataSet
            dsTag.ReadXmlSchema(New StringReader(TAG_SCHEMA))
            dsTag.ReadXml(sDataPath & "Tag.xml")

            'load table dataset
            Dim dsTable As New DataSet
            dsTable.ReadXmlSchema(New StringReader(TABLE_SCHEMA))
            dsTable.ReadXml(sDataPath & "Table.xml")

            ' The selected table's name is escaped by doubling quotes before it is placed into the
            ' Select filter.
            Dim drTable() As DataRow = dsTable.Tables("Table").Select("name='" & Replace(CType(cboTable.SelectedItem, ObjectComboItem).Value.ToString, "'", "''") & "'")
            Dim dtFields() As DataRow = dsTable.Tables("Field").Select("Table_Id=" & drTable(0).Item("Table_Id"))

            'name, circuit, cycle, tags(add source reference field)
            Dim generator As New Tools_OutputGenerator
            AddHandler generator.MappingsSelected, AddressOf ReplaceMappings
            Dim sCircuit As String = ""
            Dim sCycle As String = ""
            ' Any lookup failure, such as a missing Circuit table or a DBNull Cycle, leaves both
            ' names empty and the generator still opens.
            Try
                If circuit IsNot Nothing AndAlso
                    circuit.Tables.Contains("OUTPUTMAPPING") Then
                    Dim drCircuit() As DataRow = circuit.Tables("OUTPUTMAPPING").Select(
                        String.Format("Name = '{0}'", CType(lvOutput.SelectedItems(0).Tag, DataRow).Item("Name").ToString.Replace("'", "''")))
                    If drCircuit.Count > 0 Then
                        Dim drCircuitRow() As DataRow = circuit.Tables("Circuit").Select(String.Format("CIRCUIT_ID = '{0}'", drCircuit(0).Item("CIRCUIT_ID")))
                        If drCircuitRow.Count > 0 Then
                            sCircuit = CType(drCircuitRow(0).Item("Name"), String)
                            sCycle = CType(drCircuitRow(0).Item("Cycle"), String)
                        End If
                    End If
                End If
            Catch ex As Exception

            End Try
            generator.DisplayDialog(dsOutputMapping, dsTable, dsTag, CType(cboTable.SelectedItem, ObjectComboItem).Value.ToString, lngOPID, sDataPath, sCircuit, sCycle, dsScanItem)
        End If

    End Sub

    ''' <summary>
    ''' Expects a non-empty array whose rows all belong to one output, because the id is taken from
    ''' the first row. The sender must be a Form; it is closed and disposed before the dataset
    ''' changes.
    ''' </summary>
    Private Sub ReplaceMappings(ByVal sender As System.Object, ByVal drMappings As DataRow())

        'close window
        CType(sender, Form).Close()
        CType(sender, Form).Dispose()

        'clear old mappings
        Dim lngOPID As Integer = CInt(drMappings(0).Item("OUTPUTMAPPING_Id"))
        Dim drMappingsRemove() As DataRow = dsOutputMapping.Tables("Mapping").Select("OUTPUTMAPPING_Id = " & lngOPID.ToString)
        For i = 0 To drMappingsRemove.Length - 1
            dsOutputMapping.Tables("Mapping").Rows.Remove(drMappingsRemove(i))
            ' AcceptChanges commits the whole dataset, so pending row states in every table are
            ' cleared. The GetXml comparison used for unsaved changes is not affected.
            dsOutputMapping.AcceptChanges()
        Next

        'add new rows
        For i = 0 To drMappings.Length - 1
            ' DataRowCollection.Add raises an exception if a row already belongs to another table,
            ' so the rows supplied must be detached rows created for this table.
            dsOutputMapping.Tables("Mapping").Rows.Add(drMappings(i))
        Next

        ' The detail is redrawn under bChangingForm so that refilling the controls does not write
        ' back to the row.
        bChangingForm = True
        If lvOutput.SelectedItems.Count = 1 Then
            SetOutputMappingDetail(CType(lvOutput.SelectedItems(0).Tag, DataRow))
        Else
            DisableOutputMappingDetail()
        End If
        bChangingForm = False

    End Sub

    ''' <summary>
    ''' Typing in the name regenerates Display through AddSpacesToCamelCase. When the controls are
    ''' not being filled and an output and a table are selected, any difference in Name, Display or
    ''' Table is copied into the row.
    ''' </summary>
    Private Sub SetDirty(ByVal sender As Object, ByVal e As EventArgs) Handles txtName.TextChanged, txtDisplay.TextChanged
        Try
            txtName.BackColor = SystemColors.Window

            If sender Is txtName Then
                ' This runs even while bChangingForm is set, which is why SetOutputMappingDetail
                ' assigns Display after Name.
                txtDisplay.Text = AddSpacesToCamelCase(txtName.Text, False, False)
            End If

            If Not bChangingForm Then
                If lvOutput.SelectedItems.Count = 1 Then
                    If cboTable.SelectedIndex >= 0 Then
                        Dim dr As DataRow = CType(lvOutput.SelectedItems(0).Tag, DataRow)
                        ' Or does not short-circuit, so all three comparisons are evaluated. The
                        ' Table comparison is a late-bound Object comparison.
                        If dr.Item("Name").ToString <> txtName.Text Or _
                           dr.Item("Display").ToString <> txtDisplay.Text Or _
                           dr.Item("Table") <> CType(cboTable.SelectedItem, ObjectComboItem).Value Then
                            SetOutputMappingRow(dr)
                        End If
                    End If
                End If
            End If


        Catch ex As ConstraintException
            ' The IndianRed colour keeps SaveData from writing until a later edit to either box
            ' resets it to Window.
            txtName.BackColor = Color.IndianRed
        End Try
    End Sub
    ''' <summary>
    ''' Starts at -1 and is cast back to Integer when Cancel restores the combo.
    ''' </summary>
    Private previousIndex As Object = -1
    ''' <summary>
    ''' Yes sets the new table and deletes every field row shown in lvField. No sets the table and
    ''' keeps the mappings, which SetFields then recolours against the new table. Cancel puts the
    ''' previous entry back.
    ''' </summary>
    Private Sub TableChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboTable.SelectedIndexChanged
        If Not bChangingForm Then
            ' The cast from MsgBoxResult works because both enums use the same numbers for Yes, No
            ' and Cancel.
            Dim rtnVal As DialogResult = CType(MsgBox("Would you like to remake this Output Destination from scratch and delete all mappings?  Choose 'No' to keep field mappings.  'Cancel' to make no changes.", MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question, "Table Change"), DialogResult)

            'set that datarow selected bit
            Dim dr As DataRow = CType(lvOutput.SelectedItems(0).Tag, DataRow)

            If rtnVal = Windows.Forms.DialogResult.Yes Then
                dr.Item("Table") = CType(cboTable.SelectedItem, ObjectComboItem).Value

                ' Going from the last item to the first keeps the indexes not yet visited valid as
                ' items are removed.
                For i As Integer = lvField.Items.Count - 1 To 0 Step -1
                    dsOutputMapping.Tables("Mapping").Rows.Remove(CType(lvField.Items(i).Tag, DataRow))
                    lvField.Items.Remove(lvField.Items(i))
                Next
            ElseIf rtnVal = Windows.Forms.DialogResult.No Then
                dr.Item("Table") = CType(cboTable.SelectedItem, ObjectComboItem).Value
            ElseIf rtnVal = Windows.Forms.DialogResult.Cancel Then
                bChangingForm = True
                ' Restoring the index fires this handler again. With bChangingForm set, that inner
                ' call only records the index and reloads the fields.
                cboTable.SelectedIndex = CType(previousIndex, Integer)
                bChangingForm = False
            End If
        End If
        ' previousIndex follows SelectedIndex from the first SelectedIndexChanged on, usually the
        ' detail fill, so Cancel can restore the table chosen before the prompt.
        previousIndex = cboTable.SelectedIndex
        ' This runs for every outcome, Cancel included, so the field colours always follow the
        ' table currently shown.
        SetFields()
    End Sub
    ''' <summary>
    ''' Set output mapping information
    ''' </summary>
    ''' <param name="dr">datarow containing information</param>
    ''' <remarks>Uses form fields for code definition</remarks>
    Private Sub SetOutputMappingRow(ByVal dr As DataRow)
        ' Assigning Name can raise ConstraintException, which SetDirty catches; Display and Table
        ' are then not written.
        dr.Item("Name") = txtName.Text
        dr.Item("Display") = txtDisplay.Text
        dr.Item("Table") = CType(cboTable.SelectedItem, ObjectComboItem).Value

        ' Relabels the list item that holds this exact row, and only when the displayed text
        ' differs.
        For Each liv As ListViewItem In lvOutput.Items
            If CType(liv, ListViewItem).Tag Is dr Then
                If liv.SubItems(0).Text <> dr.Item("Display") Then
                    liv.SubItems(0).Text = CType(dr.Item("Display"), String)
                End If
                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' Only the first selected field is edited, even when several are selected.
    ''' </summary>
    Private Sub cmdEditField_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdEditField.Click, mnuEditField.Click

        If lvField.SelectedItems.Count = 0 Then
            Exit Sub
        End If

        Dim dr As DataRow = CType(lvField.SelectedItems(0).Tag, DataRow)

        EditOutputMappingField(dr)

    End Sub
    ''' <summary>
    ''' Requires a chosen table. A row coming from AddMappingField stays detached and outside the
    ''' dataset unless the dialog raises OutputMapping_Field_Updated.
    ''' </summary>
    Private Sub EditOutputMappingField(ByVal dr As DataRow)
        If cboTable.SelectedIndex >= 0 Then
            Dim fieldDialog As New DetailOutputMappingField
            AddHandler fieldDialog.OutputMapping_Field_Updated, AddressOf HandleFieldUpdate
            fieldDialog.OutputMappingField = dr
            fieldDialog.DataPath = DataPath
            fieldDialog.DisplayDialog()
        End If
    End Sub

    ''' <summary>
    ''' Adds the row to Mapping when it is not already there, found by a reference scan, then closes
    ''' the dialog. SetField then appends or refreshes the list item and its colour.
    ''' </summary>
    Private Sub HandleFieldUpdate(ByVal sender As Object, ByVal dr As DataRow)
        'if was new record, need to add to dataset
        Dim bExists As Boolean = False
        For i As Integer = 0 To dsOutputMapping.Tables("Mapping").Rows.Count - 1
            If dsOutputMapping.Tables("Mapping").Rows(i) Is dr Then
                bExists = True
                Exit For
            End If
        Next

        If Not bExists Then
            dsOutputMapping.Tables("Mapping").Rows.Add(dr)
        End If

        CType(sender, Form).Close()

        SetField(dr)
    End Sub

    Private Sub cmdAddField_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAddField.Click, mnuAddField.Click
        AddMappingField()
    End Sub

    ''' <summary>
    ''' Prepares an empty field row for the selected output and hands it to the edit dialog. Any
    ''' exception is shown with its stack trace.
    ''' </summary>
    Private Sub AddMappingField()
        'Add a new output mapping field
        Try
            If lvOutput.SelectedItems.Count = 0 Then
                Exit Sub
            End If

            ' NewRow creates a detached row with the column defaults. It joins the table only in
            ' HandleFieldUpdate.
            Dim dr As DataRow = dsOutputMapping.Tables("Mapping").NewRow
            dr.Item("OUTPUTMAPPING_Id") = CType(lvOutput.SelectedItems(0).Tag, DataRow).Item("OUTPUTMAPPING_Id")
            dr.Item("Source") = ""
            dr.Item("Destination") = ""

            EditOutputMappingField(dr)

        Catch ex As Exception
            MsgBox(ex.Message & System.Environment.NewLine & ex.StackTrace)
        End Try
    End Sub

    Private Sub cmdDeleteField_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdDeleteField.Click, mnuDeleteField.Click
        DeleteFields()
    End Sub
    ''' <summary>
    ''' Works through the selection from the end, because removing an item from lvField also drops
    ''' it from SelectedItems and would shift the indexes that come later.
    ''' </summary>
    Private Sub DeleteFields()
        ' Delete output mapping fields
        If lvField.SelectedItems.Count > 0 Then
            For i = lvField.SelectedItems.Count - 1 To 0 Step -1
                Dim dr As DataRow = CType(lvField.SelectedItems(i).Tag, DataRow)
                dsOutputMapping.Tables("Mapping").Rows.Remove(dr)
                lvField.Items.Remove(lvField.SelectedItems(i))
            Next
        End If
    End Sub

    Private Sub cmdAddOutputMapping_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAddOutputMapping.Click
        AddOutputMapping()
    End Sub

    ''' <summary>
    ''' Uses the same back-to-front pattern as DeleteFields, removing each row from OUTPUTMAPPING
    ''' and its item from the list.
    ''' </summary>
    Private Sub DeleteOutputMappings()
        ' Delete a output mapping
        If lvOutput.SelectedItems.Count > 0 Then
            For i = lvOutput.SelectedItems.Count - 1 To 0 Step -1
                Dim dr As DataRow = CType(lvOutput.SelectedItems(i).Tag, DataRow)
                dsOutputMapping.Tables("OUTPUTMAPPING").Rows.Remove(dr)
                lvOutput.Items.Remove(lvOutput.SelectedItems(i))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Now.Ticks gives each click distinct default names. Now is read twice, so the Name and
    ''' Display suffixes can differ.
    ''' </summary>
    Private Sub AddOutputMapping()

        ' Add a new output mapping
        Dim dr As DataRow = dsOutputMapping.Tables("OUTPUTMAPPING").NewRow
        dr.Item("Name") = "NewOutputMapping_" & Now.Ticks
        dr.Item("Display") = "New Output Mapping " & Now.Ticks

        'set default table for mapping
        Dim dsTable As New DataSet
        dsTable.ReadXmlSchema(New StringReader(TABLE_SCHEMA))
        dsTable.ReadXml(sDataPath & "Table.xml")

        ' "TABLE" reaches the schema's Table table because table-name lookup ignores case when
        ' only one table matches. With no tables defined, the new row's Table is left unset.
        If dsTable.Tables("TABLE").Rows.Count > 0 Then
            dr.Item("Table") = dsTable.Tables("TABLE").Rows(0).Item("Name")
        End If

        dsOutputMapping.Tables("OUTPUTMAPPING").Rows.Add(dr)

        ' The new item is appended but not selected, so the detail panel keeps showing the
        ' previous selection.
        Dim liv As ListViewItem = lvOutput.Items.Add(dr.Item("Display"))
        liv.Tag = dr
    End Sub

    Private Sub cmdSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdSave.Click
        SaveData()
    End Sub

    ''' <summary>
    ''' Validation runs first and its messages appear even when nothing is written. A write happens
    ''' only when the XML differs from the snapshot and the name box has the Window colour. The
    ''' event is raised only after a successful write. The return value is the validation result,
    ''' set False when a local write throws; an HTTP failure does not change it.
    ''' </summary>
    Private Function SaveData() As Boolean
        Dim returnVal As Boolean = True
        Dim writeSuccess As Boolean = False
        returnVal = ValidateMapping()

        If dsOutputMapping.GetXml <> dsOutputMapping_Original.GetXml Then
            ' A Goldenrod or IndianRed name box skips the write with no message.
            If txtName.BackColor.Equals(SystemColors.Window) Then
                writeSuccess = True
                ' The HTTP prefix test also matches HTTPS addresses.
                If sDataPath IsNot Nothing AndAlso sDataPath.ToUpper.StartsWith("HTTP") Then
                    Dim serviceUri As New Uri(sDataPath)
                    Dim hostname As String = serviceUri.Host
                    Dim port As String = serviceUri.Port
                    ' GetTempFileName creates an empty file, which WriteXml then overwrites with
                    ' the dataset.
                    Dim tempFileName As String = System.IO.Path.GetTempFileName
                    dsOutputMapping.WriteXml(tempFileName)
                    Dim dsfFile As New BeltaDorFile(tempFileName)
                    ' The upload is named OutputMapping.xml rather than after the temporary file.
                    dsfFile.Name = "OutputMapping.xml"
                    Dim dsReturn As New DataSet
                    Try
                        ' The whole file is serialised to Base64 and sent inside the PutFile query
                        ' to the host and port of sDataPath.
                        dsReturn.ReadBeltadorEngineXML(hostname, port, "PutFile?File=" & SerializeToBase64(dsfFile), 0)
                        ' A ResponseStatus of 1 in the first response row counts as success and
                        ' refreshes the snapshot. Otherwise the row's ObjectData is shown.
                        If dsReturn.Tables(0).Rows(0).Item("ResponseStatus") = 1 Then
                            dsOutputMapping_Original = dsOutputMapping.Copy
                        Else
                            writeSuccess = False
                            MsgBox("Failed to write Output Mapping Dataset: " & dsReturn.Tables(0).Rows(0).Item("ObjectData"), MsgBoxStyle.Exclamation, "Write Failure")
                        End If
                    Catch ex As Exception
                        writeSuccess = False
                        MsgBox("Failed to write Output Mapping Dataset: " & ex.Message, MsgBoxStyle.Exclamation, "Write Failure")
                    End Try
                    ' The temporary file is removed whether or not the upload succeeded, and a
                    ' failure to delete it is ignored.
                    Try
                        System.IO.File.Delete(tempFileName)
                    Catch ex As Exception
                    End Try

                Else
                    Try
                        ' If falls back to the configured data path only when sDataPath is
                        ' Nothing, not when it is empty. Both the current dataset and the snapshot
                        ' are passed to the writer.
                        WriteDatasetWithBackup(If(sDataPath, [Global].Configuration.ConfigurationDataPath), "OutputMapping.xml", dsOutputMapping, dsOutputMapping_Original)
                        dsOutputMapping_Original = dsOutputMapping.Copy
                    Catch ex As Exception
                        writeSuccess = False
                        MsgBox("Operation Aborted, Error saving Output Mapping Backup Data: " & ex.Message & vbCrLf & vbCrLf & ex.StackTrace)
                        returnVal = False
                    End Try

                End If
            End If
        End If

        ' writeSuccess is True only when a write was attempted and did not fail, so unchanged data
        ' raises no event.
        If writeSuccess AndAlso txtName.BackColor = SystemColors.Window Then
            RaiseEvent OutputMapping_Dataset_Accepted(Me, dsOutputMapping, sDataPath)
        End If

        Return returnVal
    End Function

    Private Sub AddToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AddToolStripMenuItem.Click
        AddOutputMapping()
    End Sub

    Private Sub DeleteToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DeleteToolStripMenuItem.Click
        DeleteOutputMappings()
    End Sub

    ''' <summary>
    ''' Handles KeyUp despite its name. Delete removes the selected fields through the same path as
    ''' the menu.
    ''' </summary>
    Private Sub lvField_KeyPress(sender As Object, e As KeyEventArgs) Handles lvField.KeyUp
        ' delete selected rows
        If e.KeyCode = Keys.Delete Then
            DeleteFields()
        End If
    End Sub

    ''' <summary>
    ''' Duplicates the selected output with find and replace applied to its sources. The user
    ''' accepts one mapping's Source as the base and edits it into a search pattern and a
    ''' replacement. Example: base "TAGGROUP::Line1::TAG::Line1_Temp" with find "Line1" and replace
    ''' "Line2" gives "TAGGROUP::Line2::TAG::Line2_Temp", since Replace changes every occurrence and
    ''' is case-sensitive.
    ''' </summary>
    Private Sub CopyToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CopyToolStripMenuItem.Click


        If lvOutput.SelectedItems.Count = 1 Then

            Dim dr() As DataRow = dsOutputMapping.Tables("Mapping").Select("OUTPUTMAPPING_Id=" & CType(lvOutput.SelectedItems(0).Tag, DataRow).Item("OUTPUTMAPPING_Id"))

            Dim Source As String = ""

            For Each mapping As DataRow In dr
                ' The mappings are offered one at a time in table order, and the first one
                ' accepted becomes the base.
                If MsgBox("Use This Tag as Replacement Source?" & vbCrLf & vbCrLf & mapping.Item("Source"), vbQuestion Or MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    Source = CType(mapping.Item("Source"), String)
                    Exit For
                End If
            Next

            If Source = "" Then
                MsgBox("No tag base chosen, copy aborted.", vbInformation, "Tag Base Required")
                Exit Sub
            End If

            Dim FindString As String = InputBox("Edit Tag Base to create Replace Search Pattern:", "Select What to Replace", Source)

            If FindString <> "" Then
                ' InputBox returns "" on Cancel. An empty answer here skips the copy, as
                ' cancelling the first box aborts at the check above.
                Dim ReplaceString As String = InputBox("Change Replacemnt Source to show New Value", "Replace With...", FindString)
                Dim proceed As Boolean = (ReplaceString <> "")
                If FindString = ReplaceString Then
                    If MsgBox("Replacement Pattern and Replacement Source are usually different.  Continue Anyway?", MsgBoxStyle.YesNo, "Duplicate Mapping Not Allowed") = MsgBoxResult.No Then
                        proceed = False
                    End If
                End If
                If proceed Then
                    'Create new outputmapping
                    Dim drNew As DataRow = dsOutputMapping.Tables("OUTPUTMAPPING").NewRow
                    Dim drOld As DataRow = CType(lvOutput.SelectedItems(0).Tag, DataRow)

                    ' The copy keeps the table and appends _Copy to both Name and Display.
                    drNew.Item("Name") = drOld.Item("Name") & "_Copy"
                    drNew.Item("Display") = drOld.Item("Display") & "_Copy"
                    drNew.Item("Table") = drOld.Item("Table")

                    dsOutputMapping.Tables("OUTPUTMAPPING").Rows.Add(drNew)
                    ' The new row's OUTPUTMAPPING_Id is read only after it has been added, and the
                    ' copied field rows take it as their parent id.
                    dsOutputMapping.AcceptChanges()

                    Dim NewOP_Id As Integer = CType(drNew.Item("OUTPUTMAPPING_Id"), Integer)

                    'get copy of all mapping rows
                    Dim drOriginal() As DataRow = dsOutputMapping.Tables("Mapping").Select("OUTPUTMAPPING_Id=" & drOld.Item("OUTPUTMAPPING_Id").ToString)

                    For Each r As DataRow In drOriginal
                        Dim drNewRow = dsOutputMapping.Tables("Mapping").NewRow
                        drNewRow.Item("OUTPUTMAPPING_Id") = NewOP_Id
                        drNewRow("Source") = Replace(r.Item("Source").ToString, FindString, ReplaceString)
                        If drNewRow.Item("Source") Is DBNull.Value Then drNewRow.Item("Source") = ""
                        drNewRow.Item("Destination") = r.Item("Destination")
                        dsOutputMapping.Tables("Mapping").Rows.Add(drNewRow)
                    Next

                    dsOutputMapping.AcceptChanges()

                    ' SetMapping appends the copy at the end of the list, so selecting the last
                    ' item after clearing the selection shows the copy in the detail panel.
                    SetMapping(drNew)
                    lvOutput.SelectedItems.Clear()
                    lvOutput.Items(lvOutput.Items.Count - 1).Selected = True

                End If
            Else
                MsgBox("No replacement pattern selected, copy aborted.", vbInformation, "Replace String Required")
            End If

        End If

    End Sub

    Private Sub mnuVerifyFields_Click(sender As Object, e As EventArgs) Handles mnuVerifyFields.Click
        If lvOutput.SelectedItems.Count > 0 Then
            'load dataset
            Dim ds As New DataSet
            ds.ReadXmlSchema(New StringReader(TAG_SCHEMA))
            ds.ReadXml(sDataPath & "Tag.xml")

            ' Clearing first makes the final selection equal to exactly the flagged items.
            lvField.SelectedItems.Clear()

            For Each lvi As ListViewItem In lvField.Items
                ' Split from the VB runtime keeps empty parts, so part positions can differ from
                ' those in ValidateMappingField_Source, which drops empty entries.
                Dim sourceParts() As String = Split(lvi.SubItems(0).Text, "::")
                ' Sources with three or fewer parts, such as literals and environment items, are
                ' never flagged. Unlike ValidateMappingField_Source, SpecialStreams is not skipped
                ' here.
                If sourceParts Is Nothing OrElse sourceParts.Length <= 3 Then
                    lvi.Selected = False
                Else
                    ' Looks up the tag by Name from part 3 and GroupName from part 1, escaping
                    ' quotes in both. A source with no match is selected.
                    Dim dr() As DataRow = ds.Tables("TAG").Select("Name='" & sourceParts(3).Replace("'", "''") & "' AND GroupName='" & sourceParts(1).Replace("'", "''") & "'")
                    If dr.Length = 0 Then
                        lvi.Selected = True
                    End If
                End If
            Next

            If lvField.SelectedItems.Count > 0 Then
                MsgBox("Selected Items May be Invalid Tag Mappings", MsgBoxStyle.Information, "Possible Invalid Tags Detected")
            Else
                MsgBox("Thumbs Up, All Tags appear to Exist", MsgBoxStyle.Information, "Tags Appear Correct")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shared by Append and Prepend, with the sender choosing which. For example, "Temp" with
    ''' "Final" becomes "TempFinal" or "FinalTemp". Only the DataRows change; the list text
    ''' refreshes the next time SetFields or SetField runs.
    ''' </summary>
    Private Sub mnuAppend_Click(sender As Object, e As EventArgs) Handles mnuAppend.Click, mnuPrepend.Click
        If lvField.SelectedItems.Count > 0 Then
            Dim sText As String = InputBox("What would you like to add to the destination fields?", "Field Update", "Final")
            ' InputBox returns an empty string on Cancel, so cancelling leaves every destination
            ' unchanged.
            If sText <> "" Then
                For i As Integer = lvField.SelectedItems.Count - 1 To 0 Step -1
                    Dim dr As DataRow = CType(lvField.SelectedItems(i).Tag, DataRow)
                    If sender Is mnuAppend Then
                        dr.Item("Destination") = dr.Item("Destination") & sText
                    Else
                        dr.Item("Destination") = sText & dr.Item("Destination")
                    End If
                Next
            End If
        End If
    End Sub
End Class
