' Windows form for editing a manual-operation dataset, in which sequences hold operations and each
' operation owns Table rows, read and write tags, read and write tag groups, fields and spawned
' operations. Every ListViewItem's Tag holds the DataRow it shows. Selection handlers fill the
' detail controls from that row, and change handlers write the control values straight back into
' it; the bChanging flags stop those writes while code is filling the controls. DataPath and
' ManualOperationDataset must be set before the form loads, and the dataset setter keeps a copy as
' the baseline. SaveData and FormClosing compare the working set against that baseline with
' GetXml, and SaveData writes either to a local folder or to an HTTP host before resetting the
' baseline.
Imports System.IO
Imports AlveZa.Global
Imports BeltadorGlobal
Imports AlveZa.FenbeTro
Imports BeltadorMessaging
Imports DataservAnalytics

Public Class AdministrationManualOperation
    ''' <summary>
    ''' The one tag-picker window, reused each time a tag is added or replaced. WithEvents routes
    ''' its OnSelection event to SourceChanged, which decides what the chosen tag is used for.
    ''' </summary>
    Private WithEvents _picker As AdministrationUniversalTagPicker
#Region "Delegates"
    ''' <summary>
    ''' Raised by SaveData after a successful local save and by RaiseDatasetEvent. Load subscribes
    ''' ProcessEvent to it, so raising it also makes this form reload its own sequence list.
    ''' </summary>
    Public Event ManualOperation_Dataset_Accepted(ByVal sender As Object, ByVal ds As DataSet, ByVal sDataPath As String)
    ''' <summary>
    ''' Lets other code raise ManualOperation_Dataset_Accepted through this form, so every listener,
    ''' including this form's own ProcessEvent, receives the new dataset and path.
    ''' </summary>
    Public Sub RaiseDatasetEvent(ByVal sender As Object, ByVal dsCircuitDataset As DataSet, ByVal sDataPath As String)

        RaiseEvent ManualOperation_Dataset_Accepted(sender, dsCircuitDataset, sDataPath)
    End Sub
#End Region

    ''' <summary>
    ''' Replaces the working dataset and data path with the ones carried by the event and rebuilds
    ''' the sequence list, which drops the current sequence selection. The baseline copy is left as
    ''' it was, so the close check still compares against the last loaded or saved state.
    ''' </summary>
    Private Sub ProcessEvent(ByVal sender As Object, ByVal dsManualOperationDataset As DataSet, ByVal sDataPath As String)

        'Refresh data
        Me.dsManualOperationDataset = dsManualOperationDataset
        Me.sDataPath = sDataPath
        FillSequences()

    End Sub
    ''' <summary>
    ''' ChooseTag sets 0 or 1 and the BeforeLabelEdit handlers set 2 or 3, each just before calling
    ''' ShowPicker. SourceChanged reads the value when the picker reports a choice, so it reflects
    ''' the last way the picker was opened.
    ''' </summary>
    Private _source As Integer = 0 '0 = Read, 1 = Write, 2 = edit Readtag node in listview, 3= edit writetag node in listview...
    ''' <summary>
    ''' Folder prefix that file names are appended to directly, as in sDataPath &amp; "Tag.xml". It
    ''' therefore needs its trailing separator; a value starting with HTTP sends SaveData down the
    ''' remote branch.
    ''' </summary>
    Private sDataPath As String = ""

    ''' <summary>
    ''' Working dataset that all list rows point into, with tables SEQUENCE, OPERATION,
    ''' OperationField, SpawnOperation, Table, ReadTag, ReadTagGroup, WriteTag and WriteTagGroup.
    ''' Edits change it in place.
    ''' </summary>
    Private dsManualOperationDataset As DataSet
    ''' <summary>
    ''' Deep copy taken when the dataset is assigned and after each successful save. Comparing its
    ''' GetXml with the working set's GetXml is the only change detection the form uses.
    ''' </summary>
    Private dsManualOperationDataset_Original As DataSet
    ''' <summary>
    ''' Lookup lists read from IdLookups.xml; SetFieldDetails offers their description values in the
    ''' lookup-list combo.
    ''' </summary>
    Private dsLookup As DataSet

    ''' <summary>
    ''' Each flag is set while code fills or clears a group of detail controls, so the TextChanged
    ''' and SelectedIndexChanged handlers of that group skip writing the half-filled values into the
    ''' selected row.
    ''' </summary>
    Private bChangingOperations As Boolean = False
    Private bChangingFields As Boolean = False
    Private bChangingSpawns As Boolean = False
    Private bRedrawing As Boolean = False


    ''' <summary>
    ''' The list view that the context menu was last opened on. DesignParsePhrase reads its selected
    ''' row after the menu has closed.
    ''' </summary>
    Private lvLastParent As System.Windows.Forms.Control
    Public Property DataPath() As String
        Get
            Return sDataPath
        End Get
        Set(ByVal value As String)
            sDataPath = value

            ' A fresh DataSet is built on every assignment, so lookups from an earlier path never
            ' mix with the new ones.
            dsLookup = New DataSet
            ' The schema is loaded before the data so that ReadXml types the value, forecolor and
            ' backcolor columns and creates the LOOKUPLIST table with the description column used
            ' by the field editor.
            dsLookup.ReadXmlSchema(New System.IO.StringReader("<?xml version=""1.0"" encoding=""utf-16""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""ROOT"">    <xs:complexType>      <xs:sequence>        <xs:element name=""LOOKUPLIST"">          <xs:complexType>            <xs:sequence>              <xs:element name=""UNKNOWNSTATE"">                <xs:complexType>                  <xs:attribute name=""display"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""spanish"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""forecolor"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""backcolor"" type=""xs:int"" use=""required"" />                </xs:complexType>              </xs:element>              <xs:element name=""SOURCE"">                <xs:complexType>                  <xs:attribute name=""path"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""parameter1"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""parameter2"" type=""xs:string"" use=""required"" />                </xs:complexType>              </xs:element>              <xs:element maxOccurs=""unbounded"" name=""ITEM"">                <xs:complexType>                  <xs:attribute name=""value"" type=""xs:decimal"" use=""required"" />                  <xs:attribute name=""display"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""spanish"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""forecolor"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""backcolor"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""isDefault"" type=""xs:boolean"" default=""false"" />                  <xs:attribute name=""isSubmitable"" type=""xs:boolean"" default=""true"" />                </xs:complexType>              </xs:element>            </xs:sequence>            <xs:attribute name=""description"" type=""xs:string"" use=""required"" />          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))
            Try
                ' On any read failure the path is shown and dsLookup keeps the schema with no
                ' rows, so the lookup combo then offers only its blank entry.
                dsLookup.ReadXml(sDataPath & "IdLookups.xml")
            Catch ex As Exception
                MsgBox(sDataPath)
            End Try

        End Set
    End Property
    Public Property ManualOperationDataset() As DataSet
        Get
            Return dsManualOperationDataset
        End Get
        Set(ByVal value As DataSet)
            dsManualOperationDataset = value
            ' The baseline is a Copy rather than the same instance, so edits to the working set
            ' show up as a GetXml difference.
            dsManualOperationDataset_Original = value.Copy
        End Set
    End Property
    Private Sub AdministrationManualOperation_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Yes saves and closes, or keeps the form open when SaveData wrote nothing. Cancel keeps
        ' the form open, and No closes it and discards the edits.
        If dsManualOperationDataset.GetXml() <> dsManualOperationDataset_Original.GetXml Then
            Dim msgRes As Microsoft.VisualBasic.MsgBoxResult = MsgBox("Manual Operation information has changed, would you like to save now?", MsgBoxStyle.YesNoCancel, "Save Changes?")
            If msgRes = MsgBoxResult.Yes Then
                SaveData()
                ' SaveData can return without writing, either because the name box is red or
                ' because the write failed. Comparing again decides the outcome: the close is
                ' cancelled unless the baseline now matches.
                If dsManualOperationDataset.GetXml() <> dsManualOperationDataset_Original.GetXml Then e.Cancel = True
            ElseIf msgRes = MsgBoxResult.Cancel Then
                e.Cancel = True
            End If
        End If

    End Sub

    Private Sub AdministrationManualOperation_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Passes the form's caption to Analytics.Instance.Form when the form loads.
        Analytics.Instance.Form(Me.Text)
        ' Dereferences dsManualOperationDataset, so ManualOperationDataset must already be
        ' assigned when the form loads.
        FillSequences()
        ' Attached after the first fill, so the form reacts to the accepted-dataset event only
        ' once it has loaded.
        AddHandler Me.ManualOperation_Dataset_Accepted, AddressOf ProcessEvent
    End Sub

    Private Sub FillSequences()

        ' Clearing also clears the selection, so the operation panels get cleared through
        ' lvSequence_SelectedIndexChanged.
        lvSequence.Items.Clear()

        Dim fillCount As Integer

        For fillCount = 0 To dsManualOperationDataset.Tables("SEQUENCE").Rows.Count - 1

            ' A DBNull sequence name is shown as "Unknown Name"; the row itself keeps its null.
            Dim sName As String = If(dsManualOperationDataset.Tables("SEQUENCE").Rows(fillCount)("Name") Is DBNull.Value, "Unknown Name", dsManualOperationDataset.Tables("SEQUENCE").Rows(fillCount)("Name"))
            ' The row reference in Tag is what FillOperations, SetEntryPoint, AddOperation and
            ' DeleteSequence use to reach the sequence.
            lvSequence.Items.Add(sName).Tag = dsManualOperationDataset.Tables("SEQUENCE").Rows(fillCount)

        Next fillCount

    End Sub

    Private Sub lvSequence_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.LabelEditEventArgs) Handles lvSequence.AfterLabelEdit
        If e.Label Is Nothing Then Exit Sub
        ' In-place rename writes straight into the sequence row. e.Label is Nothing when the user
        ' cancels the edit, so the early exit leaves the row unchanged. EntryPoint values and
        ' operation names are not touched.
        DirectCast(Me.lvSequence.Items(e.Item).Tag, DataRow)("Name") = e.Label
    End Sub

    Private Sub lvSequence_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvSequence.SelectedIndexChanged
        ' bRedrawing suppresses the operation refresh while it is set.
        If bRedrawing Then Return

        ' When selection moves from one item to another, ListView raises this event with nothing
        ' selected first, so the operation panels are cleared and then refilled. Multi-selection
        ' also clears them.
        If lvSequence.SelectedItems.Count = 1 Then
            FillOperations()
        Else
            ClearOperations()
        End If
    End Sub

    Private Sub lvOperations_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvOperations.SelectedIndexChanged

        ' Held for the whole refresh so that SetOperationRow ignores the TextChanged and
        ' SelectedIndexChanged events raised while the detail controls are being filled or
        ' blanked.
        bChangingOperations = True


        If lvOperations.SelectedItems.Count = 1 Then
            SetOperationDetails()
        Else
            BlankOperationDetails()
        End If
        bChangingOperations = False
    End Sub

    Private Sub lvOperationFields_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvOperationFields.SelectedIndexChanged

        ' Same guard for SetOperationFieldRow while SetFieldDetails or BlankFieldDetails rewrite
        ' the field controls.
        bChangingFields = True

        If lvOperationFields.SelectedItems.Count = 1 Then
            SetFieldDetails()
        Else
            BlankFieldDetails()
        End If
        bChangingFields = False
    End Sub

    Private Sub lvSpawned_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvSpawned.SelectedIndexChanged

        ' No flag is set here because SetSpawnDetails and BlankSpawnDetails each set
        ' bChangingSpawns themselves.
        If lvSpawned.SelectedItems.Count = 1 Then
            SetSpawnDetails()
        Else
            BlankSpawnDetails()
        End If
    End Sub
    ''' <summary>
    ''' Writes all three trigger boxes into the selected SpawnOperation row whenever any one of them
    ''' changes. It needs a selected spawn row whenever the flag is clear.
    ''' </summary>
    Private Sub SetSpawnRow(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSpawnTrigger.TextChanged, txtSpawnTriggerType.TextChanged, txtSpawnTriggerValue.TextChanged


        If bChangingSpawns = True Then Exit Sub

        ' Only reached when a spawned item is selected, because SetSpawnDetails enables these
        ' boxes and BlankSpawnDetails disables them.
        Dim dr As DataRow = lvSpawned.SelectedItems(0).Tag
        dr("Trigger") = txtSpawnTrigger.Text
        dr("TriggerType") = txtSpawnTriggerType.Text
        dr("TriggerValue") = txtSpawnTriggerValue.Text

    End Sub

    ''' <summary>
    ''' Lists the SpawnOperation rows whose OPERATION_Id matches the selected operation. For
    ''' example, an operation with OPERATION_Id 7 gives the filter "OPERATION_Id=7". Each item shows
    ''' the spawned operation's name and tags its row.
    ''' </summary>
    Private Sub FillSpawnedOperations()
        Dim drRows As DataRow()
        Dim drParentOperation As DataRow = lvOperations.SelectedItems(0).Tag

        ' Clearing the list fires lvSpawned_SelectedIndexChanged, which blanks the spawn boxes;
        ' the flag keeps SetSpawnRow from writing during that.
        bChangingSpawns = True
        lvSpawned.Items.Clear()
        Dim x As Integer = 0

        drRows = dsManualOperationDataset.Tables("SpawnOperation").Select("OPERATION_Id=" & drParentOperation("OPERATION_Id"))
        For x = 0 To drRows.Length - 1
            With drRows(x)
                lvSpawned.Items.Add(.Item("Name")).Tag = drRows(x)
            End With
        Next
        bChangingSpawns = False
    End Sub

    ''' <summary>
    ''' Empties and disables the spawned list and blanks its boxes. SetOperationDetails re-enables
    ''' the list when an operation is selected.
    ''' </summary>
    Private Sub ClearSpawnedOperations()

        bChangingSpawns = True
        lvSpawned.Items.Clear()
        lvSpawned.Enabled = False
        BlankSpawnDetails()
        bChangingSpawns = False
    End Sub

    ''' <summary>
    ''' Blanking the text raises TextChanged on each box, so the flag is set first to stop
    ''' SetSpawnRow from writing empty values into a row.
    ''' </summary>
    Private Sub BlankSpawnDetails()
        bChangingSpawns = True
        txtSpawnTrigger.Enabled = False
        txtSpawnTriggerType.Enabled = False
        txtSpawnTriggerValue.Enabled = False

        txtSpawnTrigger.Text = ""
        txtSpawnTriggerType.Text = ""
        txtSpawnTriggerValue.Text = ""
        bChangingSpawns = False
    End Sub

    ''' <summary>
    ''' Loads the selected spawn row into the three trigger boxes with the flag set, so the loading
    ''' itself is not written back.
    ''' </summary>
    Private Sub SetSpawnDetails()
        bChangingSpawns = True
        Dim drSpawn As DataRow = lvSpawned.SelectedItems(0).Tag
        txtSpawnTrigger.Enabled = True
        txtSpawnTriggerType.Enabled = True
        txtSpawnTriggerValue.Enabled = True


        txtSpawnTrigger.Text = drSpawn("Trigger")
        txtSpawnTriggerType.Text = drSpawn("TriggerType")
        txtSpawnTriggerValue.Text = drSpawn("TriggerValue")

        bChangingSpawns = False
    End Sub

    ''' <summary>
    ''' Shared handler for every operation detail control. Any change rewrites all operation columns
    ''' from the controls and keeps the list's name and display columns in step.
    ''' </summary>
    Private Sub SetOperationRow(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDisplay.TextChanged, txtName.TextChanged, cboTriggerType.SelectedIndexChanged, txtTriggerValue.TextChanged, txtTrigger.TextChanged, cboType.SelectedIndexChanged, txtSpecificScreen.TextChanged
        Try
            ' Reset on every change; it turns red again only if this pass raises a
            ' ConstraintException.
            txtName.BackColor = SystemColors.Window

            If Not bChangingOperations Then

                ' Only reached with exactly one operation selected, because the detail controls
                ' are enabled only by SetOperationDetails.
                Dim dr As DataRow = lvOperations.SelectedItems(0).Tag
                dr("Name") = txtName.Text
                dr("Display") = txtDisplay.Text
                dr("Trigger") = txtTrigger.Text
                dr("TriggerValue") = txtTriggerValue.Text


                ' Both combos hold ComboItem entries whose Value is stored in the row, the same
                ' values that SetOperationDetails reads back into FillEnumCombo.
                dr("TriggerType") = DirectCast(cboTriggerType.SelectedItem, ComboItem).Value
                dr("Type") = DirectCast(cboType.SelectedItem, ComboItem).Value


                Dim lvItem As ListViewItem = lvOperations.SelectedItems(0)

                ' Updates the list text only when it differs, so typing leaves the item alone
                ' until its text actually changes.
                If lvItem.SubItems(0).Text <> txtName.Text Then
                    lvItem.SubItems(0).Text = txtName.Text
                End If

                If lvItem.SubItems(1).Text <> txtDisplay.Text Then
                    lvItem.SubItems(1).Text = txtDisplay.Text
                End If

                ' SpecificScreen is optional in the dataset, so it is written only when the
                ' OPERATION table has that column.
                If dr.Table.Columns.Contains("SpecificScreen") Then
                    dr("SpecificScreen") = txtSpecificScreen.Text
                End If

            End If
        Catch ex As ConstraintException
            ' A ConstraintException from any of the assignments marks the name box red. SaveData
            ' refuses to save while the box is not the normal window colour, and the form then
            ' cannot close through Yes.
            txtName.BackColor = Color.IndianRed
        End Try
    End Sub

    ''' <summary>
    ''' Disables and empties every operation-level control and child list and then clears the field
    ''' and spawn panels. Callers hold bChangingOperations, so the change events raised here do not
    ''' reach the row.
    ''' </summary>
    Private Sub BlankOperationDetails()
        cboTriggerType.Enabled = False
        cboType.Enabled = False
        txtDisplay.Enabled = False
        txtSpecificScreen.Enabled = False
        txtName.Enabled = False
        txtTrigger.Enabled = False
        txtTriggerValue.Enabled = False
        lvTables.Enabled = False
        lvReadTags.Enabled = False
        lvReadGroups.Enabled = False
        lvWriteTags.Enabled = False
        lvWriteGroups.Enabled = False
        lvOperationFields.Enabled = False

        lvOperationFields.Items.Clear()
        lvTables.Items.Clear()
        lvReadGroups.Items.Clear()
        lvReadTags.Items.Clear()
        lvWriteGroups.Items.Clear()
        lvWriteTags.Items.Clear()

        txtTriggerValue.Text = ""
        txtTrigger.Text = ""
        txtName.Text = ""
        txtDisplay.Text = ""
        txtSpecificScreen.Text = ""

        ' Emptying the combos also resets their selection; SetOperationDetails refills them with
        ' FillEnumCombo for each operation shown.
        cboType.Items.Clear()
        cboTriggerType.Items.Clear()

        ' Child panels are cleared through their own routines, which set their own change flags.
        ClearOperationFields()
        ClearSpawnedOperations()

    End Sub

    ''' <summary>
    ''' Used when no single sequence is selected. It empties and disables the operation list and
    ''' every panel below it.
    ''' </summary>
    Private Sub ClearOperations()
        bChangingOperations = True
        lvOperations.Items.Clear()
        lvOperations.Enabled = False
        BlankOperationDetails()
        ClearOperationFields()
        ClearSpawnedOperations()
        bChangingOperations = False
    End Sub

    ''' <summary>
    ''' Lists the OPERATION rows of the selected sequence, showing name and display and tagging each
    ''' item with its row. The sequence's entry-point operation is shown in bold.
    ''' </summary>
    Private Sub FillOperations()
        Dim drRows As DataRow()

        Dim intSEQUENCE_Id As Integer

        Dim x As Integer = 0

        lvOperations.Enabled = True
        lvOperations.Items.Clear()

        ' The sequence id is read from the selected sequence row and placed in the filter string.
        ' For example, SEQUENCE_Id 3 gives "SEQUENCE_Id=3".
        intSEQUENCE_Id = DirectCast(Me.lvSequence.SelectedItems(0).Tag, DataRow)("SEQUENCE_Id")
        drRows = dsManualOperationDataset.Tables("OPERATION").Select("SEQUENCE_Id=" & intSEQUENCE_Id.ToString)

        If drRows.Length > 0 Then
            For x = 0 To drRows.Length - 1
                With drRows(x)
                    Dim li As ListViewItem = lvOperations.Items.Add(.Item("Name"))
                    li.SubItems.Add(.Item("Display"))
                    li.Tag = drRows(x)

                    ' EntryPoint stores an operation name, not an id, so the bold marker follows
                    ' whichever operation in the sequence currently has that name.
                    If drRows(x)("Name") = DirectCast(Me.lvSequence.SelectedItems(0).Tag, DataRow)("EntryPoint") Then
                        li.Font = New Font(li.Font.FontFamily, li.Font.Size, Drawing.FontStyle.Bold)
                    End If

                    ' Type is cast to Operation.OperationType; the result only decides whether the
                    ' Table check below runs.
                    Dim iOperationType As Operation.OperationType = DirectCast(drRows(x)("Type"), Operation.OperationType)

                    ' Table rows linked to this operation; only their count matters here.
                    Dim drTables As DataRow() = dsManualOperationDataset.Tables("Table").Select("OPERATION_Id=" & drRows(x)("OPERATION_Id"))

                    ' A DatabaseWrite operation without any Table row gets an error MessageDisplay each
                    ' time the operation list is filled.
                    If iOperationType = Operation.OperationType.DatabaseWrite Then
                        If drTables Is Nothing OrElse drTables.Count = 0 Then
                            'Notify user that they need to add table since this is set to DB_Write
                            Dim msgError As New MessageDisplay(String.Format("Table is empty for a DB write on Operation: {0}. Add a Table!", drRows(x)("Name")), Theme.Themes.Error)
                        End If

                    End If
                End With
            Next

        End If
    End Sub

    ''' <summary>
    ''' Enables the operation editor and loads the selected row into it. It then fills the five
    ''' child lists (tables, read tags, read groups, write tags, write groups) from rows whose
    ''' OPERATION_Id matches, and finally the field and spawned lists. Callers set
    ''' bChangingOperations first.
    ''' </summary>
    Private Sub SetOperationDetails()
        Dim drRows As DataRow()
        Dim x As Integer = 0

        ' Only called when exactly one operation is selected, so SelectedItems(0) exists.
        Dim drOperation As DataRow = lvOperations.SelectedItems(0).Tag

        cboTriggerType.Enabled = True
        cboType.Enabled = True
        txtDisplay.Enabled = True
        txtSpecificScreen.Enabled = True
        txtName.Enabled = True
        txtTrigger.Enabled = True
        txtTriggerValue.Enabled = True
        lvTables.Enabled = True
        lvReadTags.Enabled = True
        lvReadGroups.Enabled = True
        lvWriteTags.Enabled = True
        lvWriteGroups.Enabled = True
        lvOperationFields.Enabled = True
        lvSpawned.Enabled = True

        ' Fills the type combo from the Operation.OperationType enum and selects the row's stored
        ' Type; the trigger-type combo gets the same treatment below.
        Functions.FillEnumCombo(cboType, CType(Nothing, Operation.OperationType), DirectCast(drOperation("Type"), Operation.OperationType))
        txtName.Text = drOperation("Name")
        txtDisplay.Text = drOperation("Display")
        Functions.FillEnumCombo(cboTriggerType, CType(Nothing, Operation.TriggerTypes), DirectCast(drOperation("TriggerType"), Operation.TriggerTypes))
        txtTrigger.Text = drOperation("Trigger")
        txtTriggerValue.Text = drOperation("TriggerValue")

        ' When the column is missing or holds DBNull, the box is set empty so it does not keep the
        ' previous operation's screen.
        If drOperation.Table.Columns.Contains("SpecificScreen") AndAlso Not IsDBNull(drOperation("SpecificScreen")) Then
            txtSpecificScreen.Text = drOperation("SpecificScreen")
        Else
            txtSpecificScreen.Text = String.Empty
        End If

        ' => Tables
        drRows = dsManualOperationDataset.Tables("Table").Select("OPERATION_Id=" & drOperation("OPERATION_Id"))

        ' Each linked table name is checked against Table.xml, and each missing one raises its own
        ' error MessageDisplay. Every table row is still listed, found or not.
        If drRows.Length > 0 Then
            For x = 0 To drRows.Length - 1
                With drRows(x)

                    ' TableExists reads Table.xml again on every call, so this costs one file read
                    ' per linked table.
                    If TableExists(drRows(x)("Name")) = False Then
                        Dim msgError As New MessageDisplay(String.Format("Table: {0} does NOT exist.", drRows(x)("Name")), Theme.Themes.Error)
                    End If

                    lvTables.Items.Add(.Item("Name")).Tag = drRows(x)
                End With
            Next
        End If

        ' Read tags are filtered by the same OPERATION_Id as the tables; the three lists below
        ' follow the same pattern.
        drRows = dsManualOperationDataset.Tables("ReadTag").Select("OPERATION_Id=" & drOperation("OPERATION_Id"))


        If drRows.Length > 0 Then

            For x = 0 To drRows.Length - 1
                With drRows(x)
                    Me.lvReadTags.Items.Add(.Item("Name")).Tag = drRows(x)
                End With
            Next

        End If

        drRows = dsManualOperationDataset.Tables("ReadTagGroup").Select("OPERATION_Id=" & drOperation("OPERATION_Id"))


        If drRows.Length > 0 Then
            For x = 0 To drRows.Length - 1
                With drRows(x)
                    Me.lvReadGroups.Items.Add(.Item("Name")).Tag = drRows(x)
                End With
            Next

        End If

        drRows = dsManualOperationDataset.Tables("WriteTag").Select("OPERATION_Id=" & drOperation("OPERATION_Id"))


        If drRows.Length > 0 Then

            For x = 0 To drRows.Length - 1
                With drRows(x)
                    Me.lvWriteTags.Items.Add(.Item("Name")).Tag = drRows(x)
                End With
            Next

        End If
        drRows = dsManualOperationDataset.Tables("WriteTagGroup").Select("OPERATION_Id=" & drOperation("OPERATION_Id"))


        If drRows.Length > 0 Then

            For x = 0 To drRows.Length - 1
                With drRows(x)
                    Me.lvWriteGroups.Items.Add(.Item("Name")).Tag = drRows(x)
                End With
            Next

        End If

        'fill fields
        FillFields()
        ' Both FillFields and FillSpawnedOperations read lvOperations.SelectedItems(0) themselves,
        ' so they must run while the operation is still selected.
        FillSpawnedOperations()

    End Sub

    ''' <summary>
    ''' Empties and disables the field list and blanks its detail controls. The flag stops the
    ''' list's selection event and the blanked controls from reaching SetOperationFieldRow.
    ''' </summary>
    Private Sub ClearOperationFields()

        bChangingFields = True
        lvOperationFields.Items.Clear()
        lvOperationFields.Enabled = False
        BlankFieldDetails()
        bChangingFields = False

    End Sub

    ''' <summary>
    ''' Disables the field editor and clears its text boxes. The combos keep their items and are
    ''' only disabled.
    ''' </summary>
    Private Sub BlankFieldDetails()

        bChangingFields = True

        txtParmName.Text = ""
        txtParmName.Enabled = False
        txtParmDisplay.Text = ""
        txtParmDisplay.Enabled = False
        txtParmDestination.Text = ""
        txtParmDestination.Enabled = False

        cboParmLookupList.Enabled = False

        txtParmSource.Text = ""
        txtParmSource.Enabled = False
        cboParmDataType.Enabled = False
        cboParmDirection.Enabled = False
        cboParmRequired.Enabled = False

        bChangingFields = False
    End Sub

    ''' <summary>
    ''' Shared handler for every field detail control. Any change copies all field controls into the
    ''' selected OperationField row, then either rebuilds the field list or just updates the name
    ''' column.
    ''' </summary>
    Private Sub SetOperationFieldRow(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtParmDisplay.TextChanged, txtParmName.TextChanged, txtParmSource.TextChanged, txtParmDestination.TextChanged, cboParmDirection.SelectedIndexChanged, cboParmRequired.SelectedIndexChanged, cboParmDataType.SelectedIndexChanged, cboParmLookupList.SelectedIndexChanged

        If bChangingFields = True Then Exit Sub

        Dim drOperationField As DataRow
        drOperationField = lvOperationFields.SelectedItems(0).Tag

        drOperationField("Name") = txtParmName.Text
        drOperationField("Display") = txtParmDisplay.Text
        ' Stores the data-type combo's text. A field's DataType therefore holds the text shown by
        ' Globals.FillTypeCombo, such as the "System.String" default set by AddOperationField.
        drOperationField("DataType") = cboParmDataType.SelectedItem.ToString
        ' Index 0 means required (True), and any other index means not required; SetFieldDetails
        ' uses the same mapping when it loads the row.
        drOperationField("Required") = (cboParmRequired.SelectedIndex = 0)
        ' With no lookup entry selected, an empty string is stored rather than DBNull.
        If cboParmLookupList.SelectedItem IsNot Nothing Then
            drOperationField("LookupList") = cboParmLookupList.SelectedItem.ToString
        Else
            drOperationField("LookupList") = ""
        End If

        ' Direction is stored as the OperationField.OperationFieldDirection value of the selected
        ' ComboItem.
        drOperationField("Direction") = CType(DirectCast(cboParmDirection.SelectedItem, ComboItem).Value, OperationField.OperationFieldDirection)
        drOperationField("Source") = txtParmSource.Text
        drOperationField("Destination") = txtParmDestination.Text

        ' The list's second column shows the direction name. When it no longer matches, the row's
        ' position may change, because FillFields sorts by Direction, so the list is rebuilt
        ' rather than patched.
        If lvOperationFields.SelectedItems(0).SubItems(1).Text <> CType(DirectCast(cboParmDirection.SelectedItem, ComboItem).Value, OperationField.OperationFieldDirection).ToString Then

            ' ClearOperationFields leaves the list disabled, so it is re-enabled once the rebuild
            ' is done.
            Call ClearOperationFields()
            Call FillFields()
            lvOperationFields.Enabled = True

            ' => Add highlighting
            For Each liItem As ListViewItem In lvOperationFields.Items
                ' Matched by reference, because the rebuilt items carry the same DataRow objects.
                ' Selecting it reloads the editor from the row through
                ' lvOperationFields_SelectedIndexChanged.
                If DirectCast(liItem.Tag, DataRow) Is drOperationField Then
                    liItem.Selected = True
                    Exit For
                End If
            Next

            ' Moves focus to the list so the reselected item is visibly highlighted.
            lvOperationFields.Focus()


        Else

            ' Direction unchanged: only the name column can differ, and it is updated in place.
            If lvOperationFields.SelectedItems(0).SubItems(0).Text <> txtParmName.Text Then
                lvOperationFields.SelectedItems(0).SubItems(0).Text = txtParmName.Text
            End If
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the field list for the selected operation, sorted by the numeric Direction column,
    ''' with each item showing the field name and its direction name.
    ''' </summary>
    Private Sub FillFields()


        Dim drRows As DataRow()
        Dim x As Integer = 0

        Dim drOperation As DataRow = lvOperations.SelectedItems(0).Tag

        lvOperationFields.Items.Clear()

        ' The second Select argument sorts the rows, so all fields with the same direction appear
        ' together.
        drRows = dsManualOperationDataset.Tables("OperationField").Select("OPERATION_Id=" & drOperation("OPERATION_Id"), "Direction ASC")


        If drRows.Length > 0 Then

            For x = 0 To drRows.Length - 1
                With drRows(x)
                    Dim li As ListViewItem = lvOperationFields.Items.Add(.Item("Name"))
                    ' The stored Direction is cast back to the enum so the column shows its name.
                    ' SetOperationFieldRow compares against this text to decide whether a rebuild
                    ' is needed.
                    li.SubItems.Add(DirectCast(drRows(x)("Direction"), OperationField.OperationFieldDirection).ToString)
                    li.Tag = drRows(x)
                End With
            Next

        End If
    End Sub

    ''' <summary>
    ''' Enables the field editor and loads the selected OperationField row into it, with
    ''' bChangingFields held so the loading is not written back.
    ''' </summary>
    Private Sub SetFieldDetails()
        Dim drField As DataRow

        bChangingFields = True

        txtParmName.Enabled = True
        txtParmDisplay.Enabled = True
        txtParmDestination.Enabled = True
        cboParmLookupList.Enabled = True
        txtParmSource.Enabled = True
        cboParmDataType.Enabled = True
        cboParmDirection.Enabled = True
        cboParmRequired.Enabled = True

        drField = lvOperationFields.SelectedItems(0).Tag
        txtParmName.Text = drField("Name")

        txtParmDestination.Text = drField("Destination")
        txtParmDisplay.Text = drField("Display")
        txtParmSource.Text = drField("Source")

        Dim thisEnum As OperationField.OperationFieldDirection
        thisEnum = OperationField.OperationFieldDirection.Input
        Functions.FillEnumCombo(cboParmDirection, thisEnum, CType(drField("Direction"), Integer))


        ' Selects the data-type entry that matches the row's DataType text.
        Globals.FillTypeCombo(cboParmDataType, drField("DataType").ToString)

        'Fill Lookuplist
        cboParmLookupList.Items.Clear()
        ' The blank first entry stands for "no lookup list". The loop below selects an entry only
        ' when its description equals the field's LookupList.
        cboParmLookupList.Items.Add("")
        Dim drLookupRows As DataRow() = dsLookup.Tables("LOOKUPLIST").Select()
        For Each drrow In drLookupRows
            ' Add returns the new entry's index, which is selected when the description matches
            ' the field's LookupList.
            Dim idx As Integer = cboParmLookupList.Items.Add(drrow("description"))
            If drField("LookupList") = drrow("description") Then cboParmLookupList.SelectedIndex = idx
        Next

        ' Index 0 for required and 1 for not required, the reverse of the mapping in
        ' SetOperationFieldRow.
        If CBool(drField("Required")) = True Then
            cboParmRequired.SelectedIndex = 0
        Else
            cboParmRequired.SelectedIndex = 1
        End If
        Dim type As Operation.OperationType = DirectCast(DirectCast(lvOperations.SelectedItems(0).Tag, DataRow)("Type"), Operation.OperationType)
        Dim dir As OperationField.OperationFieldDirection = DirectCast(drField("Direction"), OperationField.OperationFieldDirection)
        ' The destination box stays disabled when both the operation's Type and the field's
        ' Direction hold their enum's zero value; in every other combination it is editable.
        If type = 0 AndAlso dir = 0 Then
            txtParmDestination.Enabled = False
        End If

        bChangingFields = False


    End Sub

    Private Sub SetSequenceRow(ByVal dr As DataRow)

    End Sub

#Region "ListView Context Menu"
    ''' <summary>
    ''' Only a right-button press opens the menu; other buttons fall through to normal ListView
    ''' handling.
    ''' </summary>
    Private Sub ListViewClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvSpawned.MouseDown, lvOperationFields.MouseDown, lvWriteGroups.MouseDown, lvWriteTags.MouseDown, lvReadTags.MouseDown, lvReadGroups.MouseDown, lvSequence.MouseDown, lvTables.MouseDown, lvOperations.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then DisplayContextMenu(DirectCast(sender, ListView), e.Location)

    End Sub
    ''' <summary>
    ''' Rebuilds the popup from scratch on every open, so its entries always match the list it was
    ''' opened on and the current selection. Each entry gets a fresh handler on a new menu item, so
    ''' handlers never pile up on reused items.
    ''' </summary>
    Private Sub DisplayContextMenu(ByVal lvSender As ListView, ByVal ptClick As Point)

        mnuPopUp.Items.Clear()

        Dim mnuAdd As New ToolStripMenuItem, mnuDelete As New ToolStripMenuItem, mnuEntryPoint As New ToolStripMenuItem, mnuCopy As New ToolStripMenuItem


        ' Lists are told apart by control name. Delete entries appear only with exactly one item
        ' selected, which the delete handlers rely on when they read SelectedItems(0).
        Select Case lvSender.Name
            Case lvSequence.Name

                mnuAdd.Text = "Add New Sequence"
                AddHandler mnuAdd.Click, AddressOf AddSequence
                mnuPopUp.Items.Add(mnuAdd)

                ' Opens the calibration builder; it is offered whether or not a sequence is
                ' selected.
                Dim mnuAddRoutine As New ToolStripMenuItem
                mnuAddRoutine.Text = "Add Calibration Routine"
                AddHandler mnuAddRoutine.Click, AddressOf AddRoutine
                mnuPopUp.Items.Add(mnuAddRoutine)

                If lvSequence.SelectedItems.Count = 1 Then
                    mnuDelete.Text = "Delete " & lvSequence.SelectedItems(0).SubItems(0).Text
                    AddHandler mnuDelete.Click, AddressOf DeleteSequence
                    mnuPopUp.Items.Add(mnuDelete)
                End If

            Case lvOperations.Name
                mnuAdd.Text = "Add New Operation"
                AddHandler mnuAdd.Click, AddressOf AddOperation
                mnuPopUp.Items.Add(mnuAdd)

                mnuCopy.Text = "Copy Operation"
                AddHandler mnuCopy.Click, AddressOf CopyOperation
                mnuPopUp.Items.Add(mnuCopy)

                If lvOperations.SelectedItems.Count = 1 Then

                    mnuEntryPoint.Text = "Set as Entry Point"
                    AddHandler mnuEntryPoint.Click, AddressOf SetEntryPoint
                    mnuPopUp.Items.Add(mnuEntryPoint)

                    mnuPopUp.Items.Add(New ToolStripSeparator)

                    mnuDelete.Text = "Delete " & lvOperations.SelectedItems(0).SubItems(0).Text
                    AddHandler mnuDelete.Click, AddressOf DeleteOperation
                    mnuPopUp.Items.Add(mnuDelete)
                End If

            Case lvOperationFields.Name

                mnuAdd.Text = "Add New Field"
                AddHandler mnuAdd.Click, AddressOf AddOperationField
                mnuPopUp.Items.Add(mnuAdd)

                mnuPopUp.Items.Add(New ToolStripSeparator)

                If lvOperationFields.SelectedItems.Count = 1 Then
                    mnuDelete.Text = "Delete " & lvOperationFields.SelectedItems(0).SubItems(0).Text
                    AddHandler mnuDelete.Click, AddressOf DeleteOperationField
                    mnuPopUp.Items.Add(mnuDelete)
                End If
            ' Offers each operation in the list except the selected one, leaving out operations
            ' whose name is already in the spawned list. For example, with A selected, B already
            ' spawned and C free, only C is offered.
            Case lvSpawned.Name


                mnuAdd.Text = "Add New Spawned Operation"

                Dim x As Integer

                For x = 0 To lvOperations.Items.Count - 1
                    If lvOperations.Items(x).Selected = False Then

                        Dim found As Boolean = False

                        Dim iChild As Integer
                        For iChild = 0 To lvSpawned.Items.Count - 1
                            ' Matches on the name column of both lists, since spawned rows store
                            ' the operation's name.
                            If lvSpawned.Items(iChild).SubItems(0).Text = lvOperations.Items(x).SubItems(0).Text Then
                                found = True
                                Exit For
                            End If

                        Next
                        If Not found Then
                            ' The entry shows the operation's display text but carries its name in
                            ' Tag, which AddSpawnOperation stores in the new row.
                            Dim mnuProcess As New ToolStripMenuItem(lvOperations.Items(x).SubItems(1).Text)

                            mnuProcess.Tag = lvOperations.Items(x).SubItems(0).Text
                            AddHandler mnuProcess.Click, AddressOf AddSpawnOperation
                            mnuAdd.DropDownItems.Add(mnuProcess)
                        End If

                    End If
                Next
                mnuPopUp.Items.Add(mnuAdd)

                mnuPopUp.Items.Add(New ToolStripSeparator)

                If lvSpawned.SelectedItems.Count = 1 Then
                    mnuDelete.Text = "Delete " & lvSpawned.SelectedItems(0).SubItems(0).Text
                    AddHandler mnuDelete.Click, AddressOf DeleteSpawnOperation
                    mnuPopUp.Items.Add(mnuDelete)
                End If
            Case lvReadTags.Name

                mnuAdd.Text = "Add New Read Tag"
                AddHandler mnuAdd.Click, AddressOf AddReadTag
                mnuPopUp.Items.Add(mnuAdd)

                ' The menu Tag tells CopyToClipboard which list to read, because the same handler
                ' serves the read and write tag lists.
                mnuCopy.Text = "Copy Tag Source to Clipboard"
                mnuCopy.Tag = lvReadTags
                AddHandler mnuCopy.Click, AddressOf CopyToClipboard
                mnuPopUp.Items.Add(mnuCopy)

                mnuPopUp.Items.Add(New ToolStripSeparator)

                If lvReadTags.SelectedItems.Count = 1 Then
                    mnuDelete.Text = "Delete " & lvReadTags.SelectedItems(0).SubItems(0).Text
                    AddHandler mnuDelete.Click, AddressOf DeleteReadTag
                    mnuPopUp.Items.Add(mnuDelete)
                End If
                mnuPopUp.Items.Add(New ToolStripSeparator)

                ' Offered only on the read-tag list. DesignParsePhrase later finds the list
                ' through lvLastParent.
                Dim mnuParse As New ToolStripMenuItem
                mnuParse.Text = "Design PARSE Phrase"
                AddHandler mnuParse.Click, AddressOf DesignParsePhrase
                mnuPopUp.Items.Add(mnuParse)

            Case lvWriteTags.Name

                mnuAdd.Text = "Add New Write Tag"
                AddHandler mnuAdd.Click, AddressOf AddWriteTag
                mnuPopUp.Items.Add(mnuAdd)

                mnuCopy.Text = "Copy Tag Source to Clipboard"
                mnuCopy.Tag = lvWriteTags
                AddHandler mnuCopy.Click, AddressOf CopyToClipboard
                mnuPopUp.Items.Add(mnuCopy)


                ' Its Tag carries the write-tag list; MapField reaches it through each field
                ' entry's OwnerItem.
                Dim mnuMap As New ToolStripMenuItem
                mnuMap.Text = "Map to..."
                mnuMap.Tag = lvWriteTags

                mnuPopUp.Items.Add(mnuMap)

                ' Building the write-tag menu needs a selected operation; the list is only enabled
                ' after SetOperationDetails, which requires one.
                Dim drOperation As DataRow = lvOperations.SelectedItems(0).Tag
                ' Only the selected operation's Input-direction fields are listed as mapping
                ' targets, each entry tagged with its OperationField row.
                Dim drRows As DataRow() = dsManualOperationDataset.Tables("OperationField").Select("OPERATION_Id=" & drOperation("OPERATION_Id") & " AND  Direction=" & OperationField.OperationFieldDirection.Input, "")
                Dim iX As Integer

                For iX = 0 To drRows.Length - 1
                    Dim mnuField As New ToolStripMenuItem
                    mnuField.Text = drRows(iX)("Display") & " (" & drRows(iX)("Name") & ")"
                    mnuField.Tag = drRows(iX)
                    AddHandler mnuField.Click, AddressOf MapField
                    mnuMap.DropDownItems.Add(mnuField)
                Next

                If lvWriteTags.SelectedItems.Count = 1 Then
                    mnuPopUp.Items.Add(New ToolStripSeparator)

                    mnuDelete.Text = "Delete " & lvWriteTags.SelectedItems(0).SubItems(0).Text
                    AddHandler mnuDelete.Click, AddressOf DeleteWriteTag
                    mnuPopUp.Items.Add(mnuDelete)
                End If

            Case lvReadGroups.Name

                mnuAdd.Text = "Add New Read Group"
                AddHandler mnuAdd.Click, AddressOf AddReadGroup
                mnuPopUp.Items.Add(mnuAdd)

                mnuPopUp.Items.Add(New ToolStripSeparator)

                If lvReadGroups.SelectedItems.Count = 1 Then
                    mnuDelete.Text = "Delete " & lvReadGroups.SelectedItems(0).SubItems(0).Text
                    AddHandler mnuDelete.Click, AddressOf DeleteReadGroup
                    mnuPopUp.Items.Add(mnuDelete)
                End If
            Case lvWriteGroups.Name

                mnuAdd.Text = "Add New Write Group"
                AddHandler mnuAdd.Click, AddressOf AddWriteGroup
                mnuPopUp.Items.Add(mnuAdd)

                If lvWriteGroups.SelectedItems.Count = 1 Then
                    mnuPopUp.Items.Add(New ToolStripSeparator)
                    mnuDelete.Text = "Delete " & lvWriteGroups.SelectedItems(0).SubItems(0).Text
                    AddHandler mnuDelete.Click, AddressOf DeleteWriteGroup
                    mnuPopUp.Items.Add(mnuDelete)
                End If
            Case lvTables.Name

                mnuAdd.Text = "Add New Table"
                AddHandler mnuAdd.Click, AddressOf AddTable
                mnuPopUp.Items.Add(mnuAdd)

                If lvTables.SelectedItems.Count = 1 Then
                    mnuPopUp.Items.Add(New ToolStripSeparator)
                    mnuDelete.Text = "Delete " & lvTables.SelectedItems(0).SubItems(0).Text
                    AddHandler mnuDelete.Click, AddressOf DeleteTable
                    mnuPopUp.Items.Add(mnuDelete)
                End If

        End Select

        ' Remembered so that handlers running after the menu closes, such as DesignParsePhrase,
        ' know which list it was opened on.
        lvLastParent = lvSender
        mnuPopUp.Show(lvSender, ptClick)
    End Sub


    ''' <summary>
    ''' Opens the calibration builder without blocking, handing it the same data folder.
    ''' </summary>
    Private Sub AddRoutine(sender As Object, e As EventArgs)
        Dim dlgCalibrationBuilder As New AdministrationAnalogCalibration
        dlgCalibrationBuilder.DataPath = DataPath
        dlgCalibrationBuilder.Show()
    End Sub

    ''' <summary>
    ''' Loads Tag.xml with a fixed schema for TAG rows and passes those tags, the selected row's
    ''' current name and the row itself to the builder dialog. The result comes back through
    ''' TextAccepted.
    ''' </summary>
    Private Sub DesignParsePhrase(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Stops when the list the menu came from has no selection, since the dialog needs a row to
        ' edit.
        If DirectCast(lvLastParent, ListView).SelectedItems.Count = 0 Then Exit Sub
        Dim dsTags As New DataSet
        dsTags.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""TAGS"">    <xs:complexType>      <xs:sequence>        <xs:element name=""TAG"">          <xs:complexType>            <xs:sequence>              <xs:element name=""Name"" type=""xs:string"" />              <xs:element name=""GroupName"" type=""xs:string"" />              <xs:element name=""Source"" type=""xs:string"" />              <xs:element name=""TagType"" type=""xs:int"" />              <xs:element name=""BitPos"" type=""xs:int"" />              <xs:element name=""Alias"" type=""xs:string"" minOccurs=""0"" />              <xs:element name=""InitialValue"" type=""xs:string"" minOccurs=""0"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))
        ' Unlike DataPath's lookup read, this read has no Try, so a missing Tag.xml raises out of
        ' the menu handler.
        dsTags.ReadXml(Me.sDataPath & "Tag.xml")

        Dim dialog As New Tools_InsertBuilder

        ' A new dialog and handler are created per use, so each accepted text is applied once to
        ' the row captured here.
        AddHandler dialog.TextAccepted, AddressOf SetTextFromDialog
        Dim dr As DataRow = DirectCast(lvLastParent, ListView).SelectedItems(0).Tag
        dialog.DisplayForm(dsTags, dr("Name"), dr)

    End Sub

    ''' <summary>
    ''' Finds the list item tagged with the edited row, first among read tags and then among write
    ''' tags, and renames both the item and the row. A row in neither list is left unchanged.
    ''' </summary>
    Private Sub SetTextFromDialog(ByVal sender As Object, ByVal sNewText As String, ByVal dr As DataRow)
        'Find in listview
        For Each li As ListViewItem In lvReadTags.Items
            If li.Tag Is dr Then
                li.SubItems(0).Text = sNewText
                dr("Name") = sNewText
                Exit For
            End If
        Next
        For Each li As ListViewItem In lvWriteTags.Items
            If li.Tag Is dr Then
                li.SubItems(0).Text = sNewText
                dr("Name") = sNewText
                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' Asks for a name and adds a SEQUENCE row with an empty EntryPoint after checking that no
    ''' sequence already has that name.
    ''' </summary>
    Private Sub AddSequence(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim name As String = InputBox("Enter the new Sequence Name", "Manual Sequence of Operation", "New Sequence")

        ' InputBox returns an empty string when cancelled, so cancelling or clearing the box adds
        ' nothing.
        If Not name = "" Then
            Dim res As DataRow()

            ' Single quotes are doubled for the Select filter; for example, O'Neil becomes
            ' Name='O''Neil'.
            res = dsManualOperationDataset.Tables("SEQUENCE").Select("Name='" & name.Replace("'", "''") & "'")

            If res.Length > 0 Then
                MsgBox("A Sequence named ' " & name & " ' already exists.", vbInformation, "Invalid Entry")
                Exit Sub
            End If

            Dim dr As DataRow = dsManualOperationDataset.Tables("SEQUENCE").NewRow

            dr("Name") = name
            dr("EntryPoint") = ""

            dsManualOperationDataset.Tables("SEQUENCE").Rows.Add(dr)

            ' The new item is added without being selected, so the operation list is not refreshed
            ' for it.
            lvSequence.Items.Add(name).Tag = dr

            MsgBox("Sequence Added", MsgBoxStyle.OkOnly, "New Sequence")


        End If


    End Sub

    ''' <summary>
    ''' Removes the selected sequence item and its row. Only the SEQUENCE row is removed here;
    ''' OPERATION rows with its id are not touched by this method.
    ''' </summary>
    Private Sub DeleteSequence(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim dr As DataRow = lvSequence.SelectedItems(0).Tag
        ' The item is removed before the row, which changes the selection and runs
        ' lvSequence_SelectedIndexChanged while the row still exists.
        lvSequence.SelectedItems(0).Remove()
        dsManualOperationDataset.Tables("SEQUENCE").Rows.Remove(dr)

        MsgBox("Sequence Deleted", MsgBoxStyle.OkOnly, "Delete Successful")


    End Sub

    ''' <summary>
    ''' Duplicates the selected operation row and then its OperationField rows under the new
    ''' operation's id, and refreshes the operation list. Table, tag, group and spawn rows are not
    ''' copied.
    ''' </summary>
    Private Sub CopyOperation(ByVal sender As Object, ByVal e As System.EventArgs)

        If lvOperations.SelectedItems.Count = 1 Then
            Dim oldDr As DataRow = lvOperations.SelectedItems(0).Tag
            Dim oldId As Integer = oldDr("OPERATION_Id")
            ' => Copy the operation
            Dim drNewOperation As DataRow = oldDr.Table.NewRow()
            ' The copy's name gets a "_Copy" suffix and its display a "Copy of " prefix; for
            ' example, name Fill with display Filling becomes Fill_Copy with Copy of Filling.
            drNewOperation("Name") = oldDr("Name") & "_Copy"
            drNewOperation("Display") = "Copy of " & oldDr("Display")
            drNewOperation("Type") = oldDr("Type")
            drNewOperation("TriggerType") = oldDr("TriggerType")
            drNewOperation("Trigger") = oldDr("Trigger")
            drNewOperation("TriggerValue") = oldDr("TriggerValue")
            ' The copy stays in the same sequence as the original.
            drNewOperation("SEQUENCE_Id") = oldDr("SEQUENCE_Id")
            If oldDr.Table.Columns.Contains("SpecificScreen") Then
                drNewOperation("SpecificScreen") = oldDr("SpecificScreen")
            End If
            ' OPERATION_Id is read back only after the row is added, so the new id has to be
            ' assigned by the table itself on Add.
            oldDr.Table.Rows.Add(drNewOperation)
            oldDr.Table.DataSet.AcceptChanges()

            ' => Copy the fields
            Dim newId As Integer = drNewOperation("OPERATION_Id")
            ' => Get all the fields
            Dim drFields() As DataRow = dsManualOperationDataset.Tables("OperationField").Select("OPERATION_Id=" & oldId.ToString)
            ' Each copied field points at newId with all other columns taken from the original
            ' field.
            For Each oldDrField As DataRow In drFields
                ' => Make the new field
                Dim drNewField As DataRow = oldDrField.Table.NewRow()
                drNewField("OPERATION_Id") = newId
                drNewField("Name") = oldDrField("Name")
                drNewField("Display") = oldDrField("Display")
                drNewField("DataType") = oldDrField("DataType")
                drNewField("LookupList") = oldDrField("LookupList")
                drNewField("Required") = oldDrField("Required")
                drNewField("Direction") = oldDrField("Direction")
                drNewField("Source") = oldDrField("Source")
                drNewField("Destination") = oldDrField("Destination")
                oldDrField.Table.Rows.Add(drNewField)
            Next
            ' Accepting changes makes every row Unchanged. Change detection does not use row state
            ' (it compares GetXml), so the copy still counts as unsaved.
            oldDr.Table.DataSet.AcceptChanges()

            ' Rebuilding the list clears the selection, so the editor panels are cleared until an
            ' operation is picked again.
            FillOperations()
        End If


    End Sub

    ''' <summary>
    ''' Adds a named OPERATION row to the selected sequence after checking that no operation of any
    ''' sequence has that name, then appends it to the list.
    ''' </summary>
    Private Sub AddOperation(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim name As String = InputBox("Enter the new Operation Name", "Manual Operation", "New Operation")

        If Not name = "" Then
            Dim res As DataRow()

            res = dsManualOperationDataset.Tables("OPERATION").Select("Name='" & name.Replace("'", "''") & "'")

            If res.Length > 0 Then
                MsgBox("A Operation named ' " & name & " ' already exists.", vbInformation, "Invalid Entry")
                Exit Sub
            End If

            Dim dr As DataRow = dsManualOperationDataset.Tables("OPERATION").NewRow
            ' Needs a selected sequence; the operation list's menu is only reachable once
            ' FillOperations has filled it for one.
            dr("SEQUENCE_Id") = DirectCast(Me.lvSequence.SelectedItems(0).Tag, DataRow)("SEQUENCE_Id")
            dr("Name") = name
            dr("Display") = "New Operation"
            dr("Trigger") = ""
            ' New operations default to a PerformCustomAction type with a UserInitiated trigger.
            dr("TriggerType") = Operation.TriggerTypes.UserInitiated
            dr("Type") = Operation.OperationType.PerformCustomAction
            dr("TriggerValue") = ""
            If dsManualOperationDataset.Tables("OPERATION").Columns.Contains("SpecificScreen") Then
                dr("SpecificScreen") = String.Empty
            End If


            ' Uses the table name "Operation" while the rest of the form uses "OPERATION"; both
            ' resolve to the same DataTable here.
            dsManualOperationDataset.Tables("Operation").Rows.Add(dr)

            Dim li As ListViewItem = lvOperations.Items.Add(name)
            li.Tag = dr
            li.SubItems.Add(dr("Display"))



        End If

    End Sub

    ''' <summary>
    ''' Removes the selected operation's item and row. OperationField, tag, group, table and spawn
    ''' rows linked to it are not removed here.
    ''' </summary>
    Private Sub DeleteOperation(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim dr As DataRow = lvOperations.SelectedItems(0).Tag
        lvOperations.SelectedItems(0).Remove()
        dsManualOperationDataset.Tables("OPERATION").Rows.Remove(dr)

        MsgBox("Operation Deleted", MsgBoxStyle.OkOnly, "Delete Successful")

    End Sub

    ''' <summary>
    ''' Records the selected operation's name as the sequence's EntryPoint and makes that item alone
    ''' bold, the same rule FillOperations applies when it lists operations.
    ''' </summary>
    Private Sub SetEntryPoint(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim drParent As DataRow = lvSequence.SelectedItems(0).Tag
        Dim drSelected As DataRow = lvOperations.SelectedItems(0).Tag
        Dim x As Integer

        drParent("EntryPoint") = drSelected("Name")

        ' Walks every item so the previous entry point loses its bold at the same time.
        For x = 0 To lvOperations.Items.Count - 1
            If lvOperations.Items.Item(x).Tag Is drSelected Then
                lvOperations.Items.Item(x).Font = New Font(lvOperations.Items.Item(x).Font.FontFamily, lvOperations.Items.Item(x).Font.Size, Drawing.FontStyle.Bold)
            Else
                lvOperations.Items.Item(x).Font = New Font(lvOperations.Items.Item(x).Font.FontFamily, lvOperations.Items.Item(x).Font.Size, Drawing.FontStyle.Regular)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Asks for a field name, rejects a name already used within the same operation, then adds an
    ''' OperationField row with default values and lists it.
    ''' </summary>
    Private Sub AddOperationField(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim dr As DataRow = lvOperations.SelectedItems(0).Tag
        Dim name As String = InputBox("Enter the new Operation Field Name", "Operation Field", "NewOperationField")

        If Not name = "" Then

            Dim res As DataRow()

            ' The duplicate check is scoped to this operation's OPERATION_Id, so two operations
            ' may each have a field with the same name.
            res = dsManualOperationDataset.Tables("OperationField").Select("Name='" & name.Replace("'", "''") & "' AND OPERATION_Id=" & dr("OPERATION_Id").ToString)

            If res.Length > 0 Then
                MsgBox("A Field named ' " & name & " ' already exists.", vbInformation, "Invalid Entry")
                Exit Sub
            End If

            ' New fields are String, Required and Input, with empty lookup, source and
            ' destination.
            Dim drField As DataRow = dsManualOperationDataset.Tables("OperationField").NewRow
            drField("OPERATION_Id") = dr("OPERATION_Id")
            drField("Name") = name
            drField("Display") = "New Operation Field"
            drField("DataType") = "System.String"
            drField("LookupList") = ""
            drField("Required") = True
            drField("Direction") = OperationField.OperationFieldDirection.Input
            drField("Source") = ""
            drField("Destination") = ""

            dsManualOperationDataset.Tables("OperationField").Rows.Add(drField)
            Dim li As ListViewItem = lvOperationFields.Items.Add(name)
            ' The direction column is set to Input to match the stored Direction, so
            ' SetOperationFieldRow's comparison stays consistent.
            li.SubItems.Add(OperationField.OperationFieldDirection.Input.ToString)
            li.Tag = drField


            MsgBox("Operation Field Added", MsgBoxStyle.OkOnly, "New Operation Field")
        End If

    End Sub

    Private Sub DeleteOperationField(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim dr As DataRow = lvOperationFields.SelectedItems(0).Tag
        lvOperationFields.SelectedItems(0).Remove()
        dsManualOperationDataset.Tables("OperationField").Rows.Remove(dr)

        MsgBox("Operation Field Deleted", MsgBoxStyle.OkOnly, "Delete Successful")

    End Sub

    ''' <summary>
    ''' Links the operation named by the clicked entry to the selected operation as a SpawnOperation
    ''' row with empty trigger values.
    ''' </summary>
    Private Sub AddSpawnOperation(ByVal sender As Object, ByVal e As System.EventArgs)

        ' The entry's Tag holds the operation name set by DisplayContextMenu; its displayed text
        ' is the display name.
        Dim sName As String = DirectCast(sender, ToolStripMenuItem).Tag

        Dim intParentOperation As Integer

        intParentOperation = DirectCast(Me.lvOperations.SelectedItems(0).Tag, DataRow)("OPERATION_Id")

        Dim dr As DataRow = dsManualOperationDataset.Tables("SpawnOperation").NewRow
        dr("Name") = sName
        dr("Trigger") = ""
        dr("TriggerType") = ""
        dr("TriggerValue") = ""
        dr("OPERATION_Id") = intParentOperation

        dsManualOperationDataset.Tables("SpawnOperation").Rows.Add(dr)
        lvSpawned.Items.Add(sName).Tag = dr


    End Sub

    ''' <summary>
    ''' Removes the selected spawned item and its SpawnOperation row.
    ''' </summary>
    Private Sub DeleteSpawnOperation(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim dr As DataRow = lvSpawned.SelectedItems(0).Tag
        lvSpawned.SelectedItems(0).Remove()
        dsManualOperationDataset.Tables("SpawnOperation").Rows.Remove(dr)

        MsgBox("Spawned Operation Deleted", MsgBoxStyle.OkOnly, "Delete Successful")

    End Sub

    ''' <summary>
    ''' Adding a read tag goes through the picker, and ReadTagSelected adds the row when a tag is
    ''' chosen.
    ''' </summary>
    Private Sub AddReadTag(ByVal sender As Object, ByVal e As System.EventArgs)
        ChooseTag("ReadTag")
    End Sub
    ''' <summary>
    ''' Copies the first column of the single selected item of whichever list the menu entry
    ''' carries, which for tags is the tag's name.
    ''' </summary>
    Private Sub CopyToClipboard(sender As Object, e As EventArgs)
        Dim sourceList As ListView = DirectCast(DirectCast(sender, ToolStripMenuItem).Tag, ListView)
        If sourceList.SelectedItems.Count = 1 Then
            Clipboard.SetText(sourceList.SelectedItems(0).SubItems(0).Text)
        End If
    End Sub
    ''' <summary>
    ''' Sets the field row carried by the clicked entry to use the selected write tag's name as its
    ''' Destination.
    ''' </summary>
    Private Sub MapField(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The clicked entry sits under the "Map to..." item, whose Tag is the write-tag list.
        Dim writeTagList As ListView = DirectCast(DirectCast(sender, ToolStripMenuItem).OwnerItem.Tag, ListView)
        If writeTagList.SelectedItems.Count = 1 Then
            DirectCast(DirectCast(sender, ToolStripMenuItem).Tag, DataRow)("Destination") = writeTagList.SelectedItems(0).SubItems(0).Text
            ' When the mapped field is also the one being edited, the destination box is updated.
            ' Since bChangingFields is clear, that change runs SetOperationFieldRow, which
            ' rewrites the same value along with the other controls.
            If lvOperationFields.SelectedItems.Count = 1 AndAlso DirectCast(lvOperationFields.SelectedItems(0).Tag, DataRow) Is DirectCast(DirectCast(sender, ToolStripMenuItem).Tag, DataRow) Then
                'We need to update the field controls if we also have that item hilighted
                txtParmDestination.Text = writeTagList.SelectedItems(0).SubItems(0).Text
            End If

        End If
    End Sub


    ''' <summary>
    ''' Records whether the next picked tag is read or write and opens the picker. Any table name
    ''' other than "ReadTag" is treated as write.
    ''' </summary>
    Private Sub ChooseTag(ByVal sTable As String)

        _source = If(sTable.Equals("ReadTag"), 0, 1)
        ShowPicker()

    End Sub
    ''' <summary>
    ''' Loads TagGroup.xml with a fixed schema and opens the group picker with it, wiring the picked
    ''' group to the read or write handler by table name.
    ''' </summary>
    Private Sub ChooseTagGroup(ByVal sTable As String)

        Dim dlgTagGroupPicker As New Tools_TagGroupPicker

        Dim dsTagGroups As New DataSet
        dsTagGroups.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""TAGGROUPS"">    <xs:complexType>      <xs:sequence>        <xs:element name=""TAGGROUP"">          <xs:complexType>            <xs:sequence>              <xs:element name=""GroupName"" type=""xs:string"" />              <xs:element name=""GroupSource"" type=""xs:string"" />              <xs:element name=""PollFrequency"" type=""xs:long"" />              <xs:element name=""Designator"" type=""xs:string"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))
        dsTagGroups.ReadXml(Me.sDataPath & "TagGroup.xml")

        ' Any other table name adds no handler, and a group picked in the dialog is then ignored.
        Select Case sTable
            Case "ReadTagGroup"
                AddHandler dlgTagGroupPicker.TagGroupSelected, AddressOf ReadTagGroupSelected
            Case "WriteTagGroup"
                AddHandler dlgTagGroupPicker.TagGroupSelected, AddressOf WriteTagGroupSelected
        End Select

        dlgTagGroupPicker.DisplayDialog(dsTagGroups)

    End Sub

    ''' <summary>
    ''' Called from SourceChanged when the picker was opened to add a read tag.
    ''' </summary>
    Private Sub ReadTagSelected(ByVal tag As String)
        NewTagSelected(tag, "ReadTag")
    End Sub
    Private Sub WriteTagSelected(ByVal tag As String)
        NewTagSelected(tag, "WriteTag")
    End Sub
    ''' <summary>
    ''' Adds a row naming the chosen tag to the given tag table under the selected operation and
    ''' lists it in the matching view.
    ''' </summary>
    Private Sub NewTagSelected(ByVal tag As String, ByVal sTable As String)

        ' The picker stays open without blocking, so the operation selection may have gone by the
        ' time a tag is chosen; nothing is added then.
        If lvOperations.SelectedItems.Count = 0 Then Exit Sub

        Dim dr As DataRow

        dr = dsManualOperationDataset.Tables(sTable).NewRow

        dr("Name") = tag
        dr("OPERATION_Id") = DirectCast(Me.lvOperations.SelectedItems(0).Tag, DataRow)("OPERATION_Id")

        dsManualOperationDataset.Tables(sTable).Rows.Add(dr)
        Select Case sTable
            Case "ReadTag"
                lvReadTags.Items.Add(tag).Tag = dr
            Case "WriteTag"
                lvWriteTags.Items.Add(tag).Tag = dr
        End Select

    End Sub


    ''' <summary>
    ''' Handler wired by ChooseTagGroup for read groups.
    ''' </summary>
    Private Sub ReadTagGroupSelected(ByVal sender As Object, ByVal dr As DataRow)
        NewTagGroupSelected(dr, "ReadTagGroup")
    End Sub

    Private Sub WriteTagGroupSelected(ByVal sender As Object, ByVal dr As DataRow)
        NewTagGroupSelected(dr, "WriteTagGroup")
    End Sub

    ''' <summary>
    ''' Adds a group row to the given table under the selected operation, named from the chosen
    ''' group's GroupName.
    ''' </summary>
    Private Sub NewTagGroupSelected(ByVal dr As DataRow, ByVal sTable As String)
        If lvOperations.SelectedItems.Count = 0 Then Exit Sub

        ' Group rows are stored with a fixed prefix; for example, GroupName Line1 becomes
        ' "TAGGROUP::Line1".
        Dim tag As String = "TAGGROUP::" & dr("GroupName")

        Dim drNew As DataRow

        drNew = dsManualOperationDataset.Tables(sTable).NewRow

        drNew("Name") = tag
        drNew("OPERATION_Id") = DirectCast(Me.lvOperations.SelectedItems(0).Tag, DataRow)("OPERATION_Id")


        dsManualOperationDataset.Tables(sTable).Rows.Add(drNew)
        Select Case sTable
            Case "ReadTagGroup"
                lvReadGroups.Items.Add(tag).Tag = drNew
            Case "WriteTagGroup"
                lvWriteGroups.Items.Add(tag).Tag = drNew
        End Select

    End Sub

    ''' <summary>
    ''' Removes the selected read-tag item and its row.
    ''' </summary>
    Private Sub DeleteReadTag(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim dr As DataRow = lvReadTags.SelectedItems(0).Tag
        lvReadTags.SelectedItems(0).Remove()
        dsManualOperationDataset.Tables("ReadTag").Rows.Remove(dr)

        MsgBox("Read Tag Deleted", MsgBoxStyle.OkOnly, "Delete Successful")

    End Sub

    ''' <summary>
    ''' Same flow as AddReadTag, with the picked tag going to the write-tag table.
    ''' </summary>
    Private Sub AddWriteTag(ByVal sender As Object, ByVal e As System.EventArgs)
        ChooseTag("WriteTag")
    End Sub

    ''' <summary>
    ''' Removes the selected write-tag item and its row.
    ''' </summary>
    Private Sub DeleteWriteTag(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim dr As DataRow = lvWriteTags.SelectedItems(0).Tag
        lvWriteTags.SelectedItems(0).Remove()
        dsManualOperationDataset.Tables("WriteTag").Rows.Remove(dr)

        MsgBox("Write Tag Deleted", MsgBoxStyle.OkOnly, "Delete Successful")

    End Sub

    ''' <summary>
    ''' Opens the group picker wired to ReadTagGroupSelected.
    ''' </summary>
    Private Sub AddReadGroup(ByVal sender As Object, ByVal e As System.EventArgs)
        ChooseTagGroup("ReadTagGroup")
    End Sub

    ''' <summary>
    ''' Removes the selected read-group item and its row.
    ''' </summary>
    Private Sub DeleteReadGroup(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim dr As DataRow = lvReadGroups.SelectedItems(0).Tag
        lvReadGroups.SelectedItems(0).Remove()
        dsManualOperationDataset.Tables("ReadTagGroup").Rows.Remove(dr)

        MsgBox("Read Group Deleted", MsgBoxStyle.OkOnly, "Delete Successful")

    End Sub

    ''' <summary>
    ''' Opens the group picker wired to WriteTagGroupSelected.
    ''' </summary>
    Private Sub AddWriteGroup(ByVal sender As Object, ByVal e As System.EventArgs)
        ChooseTagGroup("WriteTagGroup")
    End Sub

    ''' <summary>
    ''' Removes the selected write-group item and its row.
    ''' </summary>
    Private Sub DeleteWriteGroup(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim dr As DataRow = lvWriteGroups.SelectedItems(0).Tag
        lvWriteGroups.SelectedItems(0).Remove()
        dsManualOperationDataset.Tables("WriteTagGroup").Rows.Remove(dr)

        MsgBox("Write Group Deleted", MsgBoxStyle.OkOnly, "Delete Successful")

    End Sub


    ''' <summary>
    ''' Reports whether Table.xml in the data folder has a Table row with exactly this Name. It
    ''' reads and parses the file on every call and returns False when there are no rows.
    ''' </summary>
    Private Function TableExists(ByVal tableName As String) As Boolean
        Dim ds As New DataSet
        ds.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""TABLES"">    <xs:complexType>      <xs:sequence>        <xs:element maxOccurs=""unbounded"" name=""Table"">          <xs:complexType>            <xs:sequence>              <xs:element name=""Name"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""DatabaseName"" type=""xs:string"" />              <xs:element name=""Display"" type=""xs:string"" />              <xs:element name=""StorageType"" type=""xs:int"" />              <xs:element name=""CommandType"" type=""xs:int"" />              <xs:element name=""IdentityColumn"" type=""xs:string"" />              <xs:element name=""AppendMethod"" type=""xs:int"" />              <xs:element name=""ConnectionString"" type=""xs:string"" />              <xs:element name=""SchemaStyle"" type=""xs:int"" />              <xs:element name=""SchemaLocation"" type=""xs:string"" />              <xs:element name=""ShownInOutputView"" type=""xs:boolean"" />              <xs:element name=""DisableProcessing"" type=""xs:boolean"" default=""false"" />              <xs:element name=""DisableProcessing_User"" type=""xs:string"" default="""" />              <xs:element name=""DisableProcessing_Date"" type=""xs:dateTime"" default=""1970-01-01T00:00:00"" />              <xs:element name=""IsSnifferTable"" type=""xs:boolean"" default=""false"" />              <xs:element name=""AutoLoad"" type=""xs:boolean"" default=""false"" />              <xs:element name=""LoadRange"" type=""xs:int"" default=""30"" />              <xs:element name=""UseUTC"" type=""xs:boolean"" default=""false"" />              <xs:element minOccurs=""0"" name=""TemplateFile"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""CodeField"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""SerialField"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""ModelField"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""DateField"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""LocalCacheTable"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""LocalCacheStyle"" type=""xs:int"" />              <xs:element minOccurs=""0"" name=""LocalCacheFailoverStyle"" type=""xs:int"" />              <xs:element maxOccurs=""unbounded"" name=""KeyField"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""Name"" type=""xs:string"" />                  </xs:sequence>                </xs:complexType>              </xs:element>              <xs:element maxOccurs=""unbounded"" name=""Field"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""Name"" type=""xs:string"" />                    <xs:element name=""Display"" type=""xs:string"" />                    <xs:element name=""DataType"" type=""xs:string"" />                    <xs:element name=""DefaultValue"" type=""xs:string"" default="""" />                  </xs:sequence>                </xs:complexType>              </xs:element>            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType> <xs:unique name=""Constraint2"">" & vbCrLf & "              <xs:selector xpath="".//Table"" />" & vbCrLf & "              <xs:field xpath=""Name"" />" & vbCrLf & "              </xs:unique> </xs:element></xs:schema>"))
        ds.ReadXml(sDataPath & "Table.xml")
        For x As Integer = 0 To ds.Tables("Table").Rows.Count - 1
            ' Returns at the first match, so duplicate names do not change the result.
            If ds.Tables("Table").Rows(x)("Name") = tableName Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Loads Table.xml with the same schema as TableExists and opens the table picker, which raises
    ''' TableSelected for the chosen table.
    ''' </summary>
    Private Sub AddTable(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim dlgTagPicker As New Tools_TablePicker

        Dim dsTables As New DataSet
        dsTables.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""TABLES"">    <xs:complexType>      <xs:sequence>        <xs:element maxOccurs=""unbounded"" name=""Table"">          <xs:complexType>            <xs:sequence>              <xs:element name=""Name"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""DatabaseName"" type=""xs:string"" />              <xs:element name=""Display"" type=""xs:string"" />              <xs:element name=""StorageType"" type=""xs:int"" />              <xs:element name=""CommandType"" type=""xs:int"" />              <xs:element name=""IdentityColumn"" type=""xs:string"" />              <xs:element name=""AppendMethod"" type=""xs:int"" />              <xs:element name=""ConnectionString"" type=""xs:string"" />              <xs:element name=""SchemaStyle"" type=""xs:int"" />              <xs:element name=""SchemaLocation"" type=""xs:string"" />              <xs:element name=""ShownInOutputView"" type=""xs:boolean"" />              <xs:element name=""DisableProcessing"" type=""xs:boolean"" default=""false"" />              <xs:element name=""DisableProcessing_User"" type=""xs:string"" default="""" />              <xs:element name=""DisableProcessing_Date"" type=""xs:dateTime"" default=""1970-01-01T00:00:00"" />              <xs:element name=""IsSnifferTable"" type=""xs:boolean"" default=""false"" />              <xs:element name=""AutoLoad"" type=""xs:boolean"" default=""false"" />              <xs:element name=""LoadRange"" type=""xs:int"" default=""30"" />              <xs:element name=""UseUTC"" type=""xs:boolean"" default=""false"" />              <xs:element minOccurs=""0"" name=""TemplateFile"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""CodeField"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""SerialField"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""ModelField"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""DateField"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""LocalCacheTable"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""LocalCacheStyle"" type=""xs:int"" />              <xs:element minOccurs=""0"" name=""LocalCacheFailoverStyle"" type=""xs:int"" />              <xs:element maxOccurs=""unbounded"" name=""KeyField"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""Name"" type=""xs:string"" />                  </xs:sequence>                </xs:complexType>              </xs:element>              <xs:element maxOccurs=""unbounded"" name=""Field"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""Name"" type=""xs:string"" />                    <xs:element name=""Display"" type=""xs:string"" />                    <xs:element name=""DataType"" type=""xs:string"" />                    <xs:element name=""DefaultValue"" type=""xs:string"" default="""" />                  </xs:sequence>                </xs:complexType>              </xs:element>            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType> <xs:unique name=""Constraint2"">" & vbCrLf & "              <xs:selector xpath="".//Table"" />" & vbCrLf & "              <xs:field xpath=""Name"" />" & vbCrLf & "              </xs:unique> </xs:element></xs:schema>"))
        dsTables.ReadXml(Me.sDataPath & "Table.xml")

        AddHandler dlgTagPicker.TableSelected, AddressOf TableSelected

        dlgTagPicker.DisplayDialog(dsTables)

    End Sub

    ''' <summary>
    ''' Adds a Table row naming the chosen table under the selected operation and lists it.
    ''' </summary>
    Private Sub TableSelected(ByVal sender As Object, ByVal dr As DataRow)
        Dim tag As String = dr("Name")

        Dim drNew As DataRow

        drNew = dsManualOperationDataset.Tables("Table").NewRow

        drNew("Name") = tag
        ' Needs an operation still selected when the picker reports its choice.
        drNew("OPERATION_Id") = DirectCast(Me.lvOperations.SelectedItems(0).Tag, DataRow)("OPERATION_Id")

        dsManualOperationDataset.Tables("Table").Rows.Add(drNew)
        Me.lvTables.Items.Add(tag).Tag = drNew

    End Sub

    ''' <summary>
    ''' Removes the selected table item and its Table row.
    ''' </summary>
    Private Sub DeleteTable(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim dr As DataRow = lvTables.SelectedItems(0).Tag
        lvTables.SelectedItems(0).Remove()
        dsManualOperationDataset.Tables("Table").Rows.Remove(dr)

        MsgBox("Table Deleted", MsgBoxStyle.OkOnly, "Delete Successful")
    End Sub

#End Region

    ''' <summary>
    ''' Creates the picker and calls DisplayForm only when there is none or the previous one was
    ''' disposed. Otherwise the same window, with whatever state it holds, is just made visible
    ''' again.
    ''' </summary>
    Private Sub ShowPicker()
        Try

            If _picker Is Nothing OrElse _picker.IsDisposed Then
                _picker = New AdministrationUniversalTagPicker
                _picker.DisplayForm(DataPath)
            End If

            _picker.Visible = True

        Catch ex As Exception
            ' Any failure while opening is shown with its message and stack trace instead of
            ' escaping the menu or label-edit handler.
            Windows.Forms.MessageBox.Show(String.Format("Ex: {0} - Stack Trace: {1}", ex.Message, ex.StackTrace))
        End Try
    End Sub

    ''' <summary>
    ''' Routes the picked tag by the current _source: 0 and 1 add a new read or write tag, 2 and 3
    ''' rename the selected read or write tag. Any other value is ignored.
    ''' </summary>
    Private Sub SourceChanged(ByVal data As String) Handles _picker.OnSelection
        Select Case _source
            Case 0
                ReadTagSelected(data)
            Case 1
                WriteTagSelected(data)

            Case 2
                UpdateReadTag(data)

            Case 3
                UpdateWriteTag(data)
        End Select
    End Sub
    ''' <summary>
    ''' Renames the selected read-tag row and its item to the picked tag. With nothing selected it
    ''' reports this and changes nothing.
    ''' </summary>
    Private Sub UpdateReadTag(ByVal tag As String)

        If lvReadTags.SelectedItems.Count = 0 Then
            MsgBox("Last lvi is null. Cannot edit.")
            Exit Sub
        End If

        DirectCast(lvReadTags.SelectedItems(0).Tag, Data.DataRow)("Name") = tag
        lvReadTags.SelectedItems(0).Text = tag

    End Sub
    ''' <summary>
    ''' Same as UpdateReadTag for the write-tag list.
    ''' </summary>
    Private Sub UpdateWriteTag(ByVal tag As String)

        If lvWriteTags.SelectedItems.Count = 0 Then
            MsgBox("Last lvi is null. Cannot edit.")
            Exit Sub
        End If

        DirectCast(lvWriteTags.SelectedItems(0).Tag, Data.DataRow)("Name") = tag
        lvWriteTags.SelectedItems(0).Text = tag

    End Sub

    ''' <summary>
    ''' The save button runs the same SaveData as the Yes answer on closing.
    ''' </summary>
    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        SaveData()

    End Sub

    ''' <summary>
    ''' Saves only when the working set differs from the baseline and the name box is not red. On
    ''' success the baseline becomes a copy of the working set, which ends the close prompt.
    ''' </summary>
    Private Sub SaveData()
        If dsManualOperationDataset.GetXml() = dsManualOperationDataset_Original.GetXml Then Exit Sub
        If Not txtName.BackColor.Equals(SystemColors.Window) Then Exit Sub


        ' ToUpper makes the test case-insensitive, so both http and https data paths take the
        ' remote branch.
        If sDataPath.ToUpper.StartsWith("HTTP") Then
            ' Only the scheme, host and port of the data path are kept; any folder part is dropped
            ' when the request address is built.
            Dim uri As New Uri(sDataPath)
            Dim sHost As String = uri.Host
            Dim sPort As String = uri.Port
            ' The dataset is written to a temp file and wrapped in a BeltaDorFile named
            ' ManualOperation.xml. It is then sent Base64-serialized in the PutFile query string,
            ' and the reply is read as a DataSet.
            Dim sTempFilePath As String = IO.Path.GetTempFileName
            ' The temp file is created by GetTempFileName and overwritten here with the working
            ' dataset's XML.
            dsManualOperationDataset.WriteXml(sTempFilePath)


            ' => Serialize the dataset so we can pass it as a BeltaDorObject
            Dim dsFile As New BeltaDorFile(sTempFilePath)
            ' The remote side receives the file under the name ManualOperation.xml, the same name
            ' the local branch writes.
            dsFile.Name = "ManualOperation.xml"

            ' The whole serialized file travels in the File query value of a PutFile request to
            ' that host and port.
            Dim sUrl As String = uri.Scheme & "://" & sHost & ":" & sPort & "/PutFile?File=" & Functions.SerializeToBase64(dsFile)
            Dim dsResponse As New DataSet
            Try
                ' ReadXml on the address performs the request and parses the reply as a DataSet.
                dsResponse.ReadXml(sUrl)
                ' Only a ResponseStatus of 1 in the first reply row counts as success. Any other
                ' value shows the reply's ObjectData, and the baseline stays as it was.
                If dsResponse.Tables(0).Rows(0)("ResponseStatus") = 1 Then
                    dsManualOperationDataset_Original = dsManualOperationDataset.Copy
                Else
                    MsgBox("Failed to write Scanner Configuration Dataset: " & dsResponse.Tables(0).Rows(0)("ObjectData"), MsgBoxStyle.Exclamation, "Write Failure")
                End If
            Catch ex As Exception
                MsgBox("Failed to write Scannner Configuration Dataset: " & ex.Message, MsgBoxStyle.Exclamation, "Write Failure")
            End Try

            'Delete the temp file
            Try
                ' The temp file is removed whatever the outcome, and a failed delete is ignored.
                File.Delete(sTempFilePath)
            Catch ex As Exception

            End Try
        Else

            Try
                ' Writes the dataset as ManualOperation.xml in the data folder through
                ' Functions.WriteDatasetWithBackup, which also receives the baseline. Any
                ' exception is shown and ends the save before the event and the baseline update.
                Functions.WriteDatasetWithBackup(sDataPath, "ManualOperation.xml", dsManualOperationDataset, dsManualOperationDataset_Original)
            Catch ex As Exception
                MsgBox("Operation Aborted, Error saving Manual Operation Data: " & ex.Message & vbCrLf & vbCrLf & ex.StackTrace)
                Exit Sub
            End Try

            ' => Raise an event to update everyone
            RaiseEvent ManualOperation_Dataset_Accepted(Me, dsManualOperationDataset, sDataPath)

            ' The baseline is copied only after the listeners have run, so the form counts as
            ' saved only once the write and the notification have both completed.
            dsManualOperationDataset_Original = dsManualOperationDataset.Copy

        End If

    End Sub

    ''' <summary>
    ''' In-place editing is cancelled, and the picker is opened instead in replace mode 2, so
    ''' read-tag names change only through a picked tag.
    ''' </summary>
    Private Sub lvReadTags_BeforeLabelEdit(sender As Object, e As LabelEditEventArgs) Handles lvReadTags.BeforeLabelEdit
        _source = 2
        ShowPicker()
        e.CancelEdit = True
    End Sub

    ''' <summary>
    ''' Same as the read-tag handler, using replace mode 3 for write tags.
    ''' </summary>
    Private Sub lvWriteTags_BeforeLabelEdit(sender As Object, e As LabelEditEventArgs) Handles lvWriteTags.BeforeLabelEdit
        _source = 3
        ShowPicker()
        e.CancelEdit = True
    End Sub
End Class
