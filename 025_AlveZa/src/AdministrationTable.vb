' A form for editing table definitions kept in dsTableDataset, whose "Table", "Field" and
' "KeyField" tables are linked by Table_Id. Selecting an item in lvTable loads its row (held in
' the item's Tag) into the detail controls and the field list lvFields. Any control change then
' reaches SetDirty, which copies the whole form back into that row. SaveData compares the
' dataset's XML with the snapshot dsTableDataset_Original, writes Table.xml to a remote engine or
' a local path, and then replaces the snapshot. The flags bChangingForm and _changesFromForm must
' be set around every programmatic fill so that SetDirty does not write half-filled controls back.
#Region " Imports "

Imports System.Xml
Imports AlveZa.FenbeTro
Imports AlveZa.BeltadorTag
Imports AlveZa.TorveTro
Imports AlveZa.MeldeNor
Imports AlveZa.BeltadorCommunications
Imports AlveZa.CytaLio
Imports AlveZa.BeltadorParsing
Imports AlveZa.BeltadorLookup
Imports AlveZa.LanvoVo
Imports AlveZa.CalveVel
Imports System.Data.SqlClient
Imports AlveZa.SeldaVex
Imports AlveZa.MelmeRel
Imports AlveZa.BeltadorGlobal
Imports AlveZa.IxvoNix
Imports ZenvaTix

#End Region

Partial Public Class AdministrationTable
    Inherits System.Windows.Forms.Form

#Region " TABLE "

    Private Sub SetTableDetails(ByVal dr As DataRow)
        ' Each assignment below raises a TextChanged, CheckedChanged or SelectedIndexChanged event
        ' that SetDirty handles; this flag makes SetDirty return until the flag is cleared at the
        ' end.
        _changesFromForm = True
        txtConnectionString.Enabled = True
        txtDatabaseName.Enabled = True
        txtDisplay.Enabled = True
        txtName.Enabled = True
        txtSchema.Enabled = True
        cboAppendMethod.Enabled = True
        cboStorageType.Enabled = True
        cboCommandType.Enabled = True
        cboSchema.Enabled = True
        chkShowInOutput.Enabled = True
        txtCodeField.Enabled = True
        txtSerialField.Enabled = True
        txtModelField.Enabled = True
        txtDateField.Enabled = True
        txtTemplateFile.Enabled = True
        cboCacheStyle.Enabled = True
        cboLocalCache.Enabled = True
        cboFailoverType.Enabled = True

        _storageChangedShouldPrompt = True
        ' These columns are assigned without a DBNull test, unlike the optional columns further
        ' down, so the row must hold values in them.
        txtSchema.Text = dr("SchemaLocation")
        txtDatabaseName.Text = dr("DatabaseName")
        txtDisplay.Text = dr("Display")
        txtName.Text = dr("Name")
        txtConnectionString.Text = dr("ConnectionString")
        txtIdentity.Text = dr("IdentityColumn")
        chkShowInOutput.Checked = dr("ShownInOutputView")
        AlveZa.Global.Functions.FillEnumCombo(Me.cboAppendMethod, CType(0, Table.AppendMethods), dr("AppendMethod"))
        AlveZa.Global.Functions.FillEnumCombo(Me.cboStorageType, CType(0, Table.DataStoreType), dr("StorageType"))
        AlveZa.Global.Functions.FillEnumCombo(Me.cboCommandType, CType(0, CommandType), dr("CommandType"))
        ' A missing value is replaced before the fill: -1 for SchemaStyle,
        ' Table.TableCacheType.None for both cache columns, and Nothing for the local cache table.
        AlveZa.Global.Functions.FillEnumCombo(Me.cboSchema, CType(0, Table.SchemaStyle), IIf(dr("SchemaStyle") Is DBNull.Value, -1, dr("SchemaStyle")))
        AlveZa.Global.Functions.FillEnumCombo(Me.cboCacheStyle, CType(0, Table.TableCacheType), IIf(dr("LocalCacheStyle") Is DBNull.Value, Table.TableCacheType.None, dr("LocalCacheStyle")))
        AlveZa.Global.Functions.FillEnumCombo(Me.cboFailoverType, CType(0, Table.TableCacheFailoverType), IIf(dr("LocalCacheFailoverStyle") Is DBNull.Value, Table.TableCacheType.None, dr("LocalCacheFailoverStyle")))
        ' Select with no filter returns every row, so every table definition, this one included,
        ' is offered as a local cache. DataSet table lookup ignores case when only one table
        ' matches, so "TABLE" resolves to the "Table" table.
        AlveZa.Global.Functions.FillObjectCombo(Me.cboLocalCache, dsTableDataset.Tables("TABLE").Select, IIf(dr("LocalCacheTable") Is DBNull.Value, Nothing, dr("LocalCacheTable")))

        ' Optional columns are read only when the dataset has them and the value is not DBNull.
        ' Otherwise the control keeps whatever it showed for the previously selected table.
        If dr.Table.Columns.Contains("DisableProcessing") Then
            If Not IsDBNull(dr("DisableProcessing")) Then
                Me.DisableTableProcessingCheckBox.Checked = dr("DisableProcessing")
            End If
        End If

        If dr.Table.Columns.Contains("AutoLoad") Then
            If Not IsDBNull(dr("AutoLoad")) Then
                Me.AutoLoadCheck.Checked = dr("AutoLoad")
            End If
        End If

        If dr.Table.Columns.Contains("LoadRange") Then
            If Not IsDBNull(dr("LoadRange")) Then
                Me.LoadRangeNumeric.Value = dr("LoadRange")
            End If
        End If

        ' The "NONE" entry, whose value is an empty string, is inserted at the top after the fill,
        ' so index 0 always means no local cache.
        Me.cboLocalCache.Items.Insert(0, New ObjectComboItem("NONE", ""))

        ' Nullable text columns are shown as empty boxes.
        If dr("CodeField") IsNot DBNull.Value Then
            txtCodeField.Text = dr("CodeField")
        Else
            txtCodeField.Text = ""
        End If
        If dr("SerialField") IsNot DBNull.Value Then
            txtSerialField.Text = dr("SerialField")
        Else
            txtSerialField.Text = ""
        End If
        If dr("ModelField") IsNot DBNull.Value Then
            txtModelField.Text = dr("ModelField")
        Else
            txtModelField.Text = ""
        End If
        If dr("DateField") IsNot DBNull.Value Then
            txtDateField.Text = dr("DateField")
        Else
            txtDateField.Text = ""
        End If
        If dr("TemplateFile") IsNot DBNull.Value Then
            txtTemplateFile.Text = dr("TemplateFile")
        Else
            txtTemplateFile.Text = ""
        End If

        If dr.Table.Columns.Contains("UseUTC") Then
            If Not IsDBNull(dr("UseUTC")) Then
                Me.UseUTCCB.Checked = dr("UseUTC")
            End If
        End If


        ' SetFields reads the table id from lvTable.SelectedItems(0), not from dr. It must
        ' therefore run while the selected item is the one whose row was passed in.
        SetFields()

        lvFields.Enabled = True
        _changesFromForm = False
    End Sub

    ''' <summary>
    ''' Writes every control back into the row, so each single edit rewrites all of these columns
    ''' from the current form state.
    ''' </summary>
    Private Sub SetTableRow(ByVal dr As DataRow)
        ' Name is written first. When it breaks a uniqueness constraint, the ConstraintException
        ' leaves the method before any other column changes, and SetDirty then turns the name box
        ' red.
        dr("Name") = txtName.Text
        dr("Display") = txtDisplay.Text
        dr("ConnectionString") = txtConnectionString.Text
        dr("Databasename") = txtDatabaseName.Text
        ' Each combo needs a selected item here, because the cast result is used directly through
        ' .Value.
        dr("AppendMethod") = DirectCast(cboAppendMethod.SelectedItem, ComboItem).Value
        dr("StorageType") = DirectCast(cboStorageType.SelectedItem, ComboItem).Value
        dr("CommandType") = DirectCast(cboCommandType.SelectedItem, ComboItem).Value
        dr("IdentityColumn") = txtIdentity.Text
        dr("SchemaStyle") = DirectCast(cboSchema.SelectedItem, ComboItem).Value
        dr("SchemaLocation") = txtSchema.Text
        dr("ShownInOutputView") = chkShowInOutput.Checked
        dr("CodeField") = txtCodeField.Text
        dr("SerialField") = txtSerialField.Text
        dr("ModelField") = txtModelField.Text
        dr("DateField") = txtDateField.Text
        dr("TemplateFile") = txtTemplateFile.Text

        If dr.Table.Columns.Contains("DisableProcessing") Then

            dr("DisableProcessing") = Me.DisableTableProcessingCheckBox.Checked

            ' A checked box stamps the row with a user value and the current time. An unchecked
            ' box clears the user and writes the fixed date text.
            If Me.DisableTableProcessingCheckBox.Checked Then
                dr("DisableProcessing_User") = "unknown"
                dr("DisableProcessing_Date") = DateTime.Now
            Else
                dr("DisableProcessing_User") = ""
                dr("DisableProcessing_Date") = "1970-01-01T00:00:00"
            End If

        End If

        If dr.Table.Columns.Contains("UseUTC") Then
            dr("UseUTC") = Me.UseUTCCB.Checked
        End If

        If dr.Table.Columns.Contains("AutoLoad") Then
            dr("AutoLoad") = Me.AutoLoadCheck.Checked
        End If

        If dr.Table.Columns.Contains("LoadRange") Then
            dr("LoadRange") = Me.LoadRangeNumeric.Value
        End If

        ' Any failure while writing the local cache table is ignored, so the two cache style
        ' columns below are still written.
        Try
            If dr.Table.Columns.Contains("LocalCacheTable") Then
                If Not Me.cboLocalCache.SelectedItem Is Nothing Then
                    dr("LocalCacheTable") = DirectCast(cboLocalCache.SelectedItem, ObjectComboItem).Value
                End If
            End If
        Catch ex As Exception

        End Try

        dr("LocalCacheStyle") = DirectCast(cboCacheStyle.SelectedItem, ComboItem).Value
        dr("LocalCacheFailoverStyle") = DirectCast(cboFailoverType.SelectedItem, ComboItem).Value

        ' Finds the list item that holds this very row, comparing by reference, and updates its
        ' caption so that a Display edit shows in the list at once.
        For Each itm As ListViewItem In lvTable.Items
            If itm.Tag Is dr Then
                If itm.SubItems(0).Text <> dr("Display") Then
                    itm.SubItems(0).Text = dr("Display")
                End If
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Clears and disables the detail controls when nothing is selected. The combos are disabled
    ''' but keep their items and selections.
    ''' </summary>
    Private Sub DisableTableDetails()
        txtTemplateFile.Text = ""
        txtTemplateFile.Enabled = False
        txtDateField.Text = ""
        txtDateField.Enabled = False
        txtCodeField.Text = ""
        txtCodeField.Enabled = False
        txtSerialField.Text = ""
        txtSerialField.Enabled = False
        txtModelField.Text = ""
        txtModelField.Enabled = False
        chkShowInOutput.Checked = False
        chkShowInOutput.Enabled = False
        txtConnectionString.Text = ""
        txtConnectionString.Enabled = False
        txtSchema.Text = ""
        txtSchema.Enabled = False
        txtDatabaseName.Text = ""
        txtDatabaseName.Enabled = False
        txtDisplay.Text = ""
        txtDisplay.Enabled = False
        txtName.Text = ""
        txtName.Enabled = False
        cboAppendMethod.Enabled = False
        cboStorageType.Enabled = False
        cboCommandType.Enabled = False
        cboSchema.Enabled = False
        cboCacheStyle.Enabled = False
        cboLocalCache.Enabled = False
        cboFailoverType.Enabled = False
        lvFields.Items.Clear()
        lvFields.Enabled = False
    End Sub

    Private Sub lvTable_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvTable.SelectedIndexChanged
        ' Guards SetDirty while details are loaded or cleared. When more than one item is
        ' selected, the details stay as they were.
        bChangingForm = True
        If lvTable.SelectedItems.Count = 1 Then
            SetTableDetails(lvTable.SelectedItems(0).Tag)
        ElseIf lvTable.SelectedItems.Count = 0 Then
            DisableTableDetails()
        End If
        bChangingForm = False
    End Sub

    Private Sub SetFields()
        lvFields.Items.Clear()
        ' Table_Id is concatenated unquoted, so it is treated as a number. Because the list was
        ' just cleared, SetField adds a new item for every row found.
        Dim drFields As DataRow() = dsTableDataset.Tables("Field").Select("Table_Id=" & DirectCast(lvTable.SelectedItems(0).Tag, DataRow)("Table_Id"))
        For lp As Integer = 0 To drFields.Length - 1
            SetField(drFields(lp))
        Next
    End Sub

    ''' <summary>
    ''' Adds or refreshes the lvFields item for one field row. The columns are: 0 display, 1 data
    ''' type, 2 name, 3 key flag ("Yes" when exactly one matching KeyField row exists).
    ''' </summary>
    Private Sub SetField(ByVal dr As DataRow)
        bChangingForm = True
        Dim bExists As Boolean = False
        Dim itmField As ListViewItem = Nothing
        For Each item As ListViewItem In lvFields.Items
            If DirectCast(item.Tag, DataRow) Is dr Then
                bExists = True
                itmField = item
                Exit For
            End If
        Next
        ' For an existing item, column 2 still holds the name shown before this refresh. A
        ' KeyField row under that old name is renamed so the key follows the field. Example:
        ' "Serial" is renamed to "SerialNo"; the KeyField "Serial" becomes "SerialNo", and the
        ' lookup below finds it, showing "Yes".
        If bExists Then
            Dim drs As DataRow() = dsTableDataset.Tables("KeyField").Select("Table_Id=" & DirectCast(lvTable.SelectedItems(0).Tag, DataRow)("Table_Id") & " AND Name='" & itmField.SubItems(2).Text & "'")
            If Not drs Is Nothing AndAlso drs.Length = 1 Then
                ' Records the table by its list text, which is the Display value, not the Name.
                UpdatedTables.Add(lvTable.SelectedItems(0).Text)
                drs(0)("Name") = dr("Name")
            End If
        End If

        ' This lookup uses the field's current name, so it runs after any key rename above.
        Dim drFields As DataRow() = dsTableDataset.Tables("KeyField").Select("Table_Id=" & DirectCast(lvTable.SelectedItems(0).Tag, DataRow)("Table_Id") & " AND Name='" & dr("Name") & "'")

        If Not bExists Then
            itmField = lvFields.Items.Add(dr("Display"))
            itmField.Tag = dr
            itmField.SubItems.Add(dr("DataType"))
            itmField.SubItems.Add(dr("Name"))
            ' The item's checkbox marks the field that is the table's identity column.
            If dr("Name") = DirectCast(lvTable.SelectedItems(0).Tag, DataRow)("IdentityColumn") Then itmField.Checked = True
            itmField.SubItems.Add(If(drFields.Length = 1, "Yes", ""))
        Else
            itmField.SubItems(0).Text = dr("Display")
            itmField.SubItems(1).Text = dr("DataType")
            itmField.SubItems(2).Text = dr("Name")
            ' On refresh, the check state is recomputed so that it follows a changed identity
            ' column or field name.
            itmField.Checked = dr("Name") = DirectCast(lvTable.SelectedItems(0).Tag, DataRow)("IdentityColumn")
            itmField.SubItems(3).Text = If(drFields.Length = 1, "Yes", "")
        End If

        bChangingForm = False
    End Sub

    ''' <summary>
    ''' Rebuilds lvTable from the "Table" rows and reselects by display text. Every item whose text
    ''' equals the previously selected caption is selected again, and the first selected item is
    ''' scrolled into view.
    ''' </summary>
    Private Sub FillTables()
        Dim SelectedTable As String = ""
        If lvTable.SelectedItems.Count > 0 Then SelectedTable = lvTable.SelectedItems(0).SubItems(0).Text
        lvTable.Items.Clear()
        For lp As Integer = 0 To dsTableDataset.Tables("Table").Rows.Count - 1
            Dim item As New ListViewItem(dsTableDataset.Tables("Table").Rows(lp).Item("Display").ToString)
            item.Tag = dsTableDataset.Tables("Table").Rows(lp)
            lvTable.Items.Add(item)
            If item.SubItems(0).Text.Equals(SelectedTable) Then item.Selected = True
        Next
        If lvTable.SelectedItems.Count > 0 Then lvTable.EnsureVisible(lvTable.SelectedIndices(0))
    End Sub

    Private Sub SaveData()
        Dim bAccepted As Boolean = False

        ' Both key adjustments run before the comparison, so any key rows they add or remove count
        ' as changes to be written.
        ValidateIdentityChange()
        SetAllIdentitiesAsKeyFields()

        ' Identical XML means nothing changed since the last accepted save: no write is made and
        ' no event is raised.
        If dsTableDataset.GetXml = dsTableDataset_Original.GetXml Then
            Exit Sub
        End If

        '		-- Write Data File --

        If Not (txtName.BackColor.ToArgb = Color.White.ToArgb OrElse txtName.BackColor.ToArgb = Color.FromName("Window").ToArgb) Then
            ' A name box that is neither white nor the Window colour is the red set by SetDirty
            ' after a duplicate name. The save then stops without a message.
            Exit Sub
        Else
            If Me.sDataPath.ToUpper.StartsWith("HTTP") Then
                Dim uri As New Uri(sDataPath)
                Dim sServerName As String = uri.Host
                Dim sPort As String = uri.Port
                ' The dataset goes through a temporary file into a file object named Table.xml.
                ' That object is Base64-serialized into a "PutFile?File=" request.
                Dim sTempFilename As String = System.IO.Path.GetTempFileName
                Me.dsTableDataset.WriteXml(sTempFilename)
                Dim tableFile As New BeltaDorFile(sTempFilename)
                tableFile.Name = "Table.xml"
                Dim ds As New DataSet
                Try
                    ds.ReadBeltadorEngineXML(sServerName, sPort, "PutFile?File=" & AlveZa.Global.Functions.SerializeToBase64(tableFile), 0)

                    ' The reply is read as a dataset. Only a ResponseStatus of 1 in the first row
                    ' counts as accepted; otherwise its ObjectData text is shown.
                    If ds.Tables(0).Rows(0).Item("ResponseStatus") = 1 Then
                        bAccepted = True
                        ' The snapshot is replaced only on acceptance. After a failure the dataset
                        ' still compares as changed, so FormClosing will prompt again.
                        dsTableDataset_Original = dsTableDataset.Copy
                    Else
                        MsgBox("Failed to write Table Dataset: " & ds.Tables(0).Rows(0).Item("ObjectData"), MsgBoxStyle.Exclamation, "Write Failure")
                    End If
                Catch ex As Exception
                    MsgBox("Failed to write Table Dataset: " & ex.Message, MsgBoxStyle.Exclamation, "Write Failure")
                End Try
                Try
                    ' The temporary file is removed after both success and failure; an error while
                    ' deleting it is ignored.
                    System.IO.File.Delete(sTempFilename)
                Catch ex As Exception
                End Try

            Else
                Try
                    ' The local write is given both the current dataset and the last saved
                    ' snapshot.
                    AlveZa.Global.Functions.WriteDatasetWithBackup(sDataPath, "Table.xml",
                                                                  dsTableDataset, dsTableDataset_Original)
                Catch ex As Exception
                    MsgBox("Operation Aborted, Error saving Table Backup Data: " & ex.Message & vbCrLf & vbCrLf & ex.StackTrace)
                    ' Leaving here skips the snapshot update and the accepted event, so the edits
                    ' remain unsaved.
                    Exit Sub
                End Try
                dsTableDataset_Original = dsTableDataset.Copy
                bAccepted = True

            End If

        End If

        ' Raised once, after a successful remote or local write.
        If bAccepted Then
            RaiseEvent Table_Dataset_Accepted(Me, dsTableDataset, sDataPath)
        End If

    End Sub

    ''' <summary>
    ''' A table whose identity column changed since the last save loses the key field of its old
    ''' identity, so that the key follows the identity.
    ''' </summary>
    Private Sub ValidateIdentityChange()
        ' Tables with no matching original row (new since the last save) and tables whose original
        ' identity was empty are skipped. Example: the identity was "ID" and is now "RecordNo";
        ' the KeyField "ID" of that table is removed, and SetAllIdentitiesAsKeyFields then adds
        ' "RecordNo".
        For Each drTable As DataRow In dsTableDataset.Tables("Table").Rows
            Dim drOld As DataRow() = dsTableDataset_Original.Tables("Table").Select("Table_Id=" & drTable("Table_Id"))
            If drOld.Length = 1 AndAlso drOld(0)("IdentityColumn").ToString <> "" AndAlso drOld(0)("IdentityColumn").ToString <> drTable("IdentityColumn").ToString Then
                ' Apostrophes are doubled so the name stays a single quoted literal in the filter.
                ' Removing rows inside this loop is possible because Select returns a separate
                ' array.
                For Each drKey As DataRow In dsTableDataset.Tables("KeyField").Select("Table_Id=" & drTable("Table_Id") & " AND Name='" & drOld(0)("IdentityColumn").ToString.Replace("'", "''") & "'")
                    dsTableDataset.Tables("KeyField").Rows.Remove(drKey)
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Every table's identity column is also one of its key fields.
    ''' </summary>
    Private Sub SetAllIdentitiesAsKeyFields()
        For Each drTable As DataRow In dsTableDataset.Tables("Table").Rows
            Dim sIdentity As String = drTable("IdentityColumn").ToString
            ' A key row is added only when the identity is not empty and no KeyField with that
            ' name exists, so repeated saves add no duplicates. Example: identity "Id" with no key
            ' row gains one key row named "Id" for that Table_Id.
            If sIdentity <> "" AndAlso dsTableDataset.Tables("KeyField").Select("Table_Id=" & drTable("Table_Id") & " AND Name='" & sIdentity.Replace("'", "''") & "'").Length = 0 Then
                Dim drKey As DataRow = dsTableDataset.Tables("KeyField").NewRow
                drKey("Name") = sIdentity
                drKey("Table_Id") = drTable("Table_Id")
                dsTableDataset.Tables("KeyField").Rows.Add(drKey)
            End If
        Next
    End Sub

    Private Sub cmdSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        SaveData()
    End Sub

    ''' <summary>
    ''' Serves both the menu item and the button, and asks for confirmation first. The Delete key in
    ''' lvTable_KeyUp calls DeleteTable without this question.
    ''' </summary>
    Private Sub mnuDeleteTable_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDeleteTable.Click, cmdDeleteTable.Click
        If lvTable.SelectedItems.Count = 1 Then
            If MsgBox(String.Format("Are you sure you would like to delete `{0}`?", lvTable.SelectedItems(0).Text), MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                DeleteTable(lvTable.SelectedItems(0).Tag)
            End If
        End If
    End Sub

    Private Sub lvTable_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvTable.KeyUp
        If e.KeyCode = Keys.Delete AndAlso lvTable.SelectedItems.Count = 1 Then DeleteTable(lvTable.SelectedItems(0).Tag)
    End Sub

    ''' <summary>
    ''' Removes a table definition, and optionally its stored data first. Only SQL and XML storage
    ''' have a data removal step; for other storage types, just the definition and its list item are
    ''' removed.
    ''' </summary>
    Private Sub DeleteTable(ByVal dr As DataRow)
        Dim sErrMsg As String = ""
        Dim bDeleteData As Boolean = False
        bDeleteData = False
        If MsgBox("Would you like to attempt to remove the data as well?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then bDeleteData = True

        Try
            If bDeleteData Then
                Select Case dr("StorageType")
                    Case Table.DataStoreType.SQL
                        ' A connection string without "localhost", in any case, counts as remote.
                        ' Answering anything but Yes leaves the whole method, so the definition is
                        ' kept too.
                        If DirectCast(dr("ConnectionString"), String).ToLower.Contains("localhost") = False Then
                            If MsgBox("The table to be deleted is located on a remote server.  The table is likely part of a shared network repository.  Deleting remote tables is not recommended unless the exact nature of the resource is well known by the user. Consider renaming the table instead. Would you still like to delete this table?", MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then
                                Exit Sub
                            End If
                        End If

                        Dim Db As New BeltadorSQLInterface(dr("ConnectionString"))
                        ' When no connection can be made, the drop is skipped without a message.
                        ' After a failed drop the message is shown, but the definition is still
                        ' removed below.
                        If Db.CanConnect(sErrMsg) Then
                            'delete table from sql server
                            Try
                                Db.QuickNonQuery(String.Format("DROP TABLE {0}", dr("DatabaseName")))
                            Catch ex As Exception
                                MsgBox("Table was Not deleted From SQL: '" & ex.Message & "'")
                            End Try
                        End If
                    Case Table.DataStoreType.XML
                        ' The token is matched in any letter case; the file name keeps its own.
                        Dim sFile As String = Replace(dr("ConnectionString").ToString, "%%SPECIAL::CONFIGURATIONDATAPATH%%", sDataPath, Compare:=CompareMethod.Text)
                        Dim _
                            sSchemaFile As String = _
                               Replace(dr("SchemaLocation").ToString, "%%SPECIAL::CONFIGURATIONDATAPATH%%",
                                       sDataPath, Compare:=CompareMethod.Text)

                        Dim Db As New BeltadorXMLInterface(sFile, sSchemaFile, dr("SchemaStyle"))
                        If Db.CanConnect(sErrMsg) Then
                            Dim ds As New DataSet
                            If Not sSchemaFile Is Nothing Then ds.ReadXmlSchema(sSchemaFile)
                            ds.ReadXml(sFile)
                            'XML delete
                            ds.Tables(dr("DatabaseName").ToString).Clear()
                            If dr("SchemaStyle") = Table.SchemaStyle.Inline Then
                                ds.WriteXml(sFile, XmlWriteMode.WriteSchema)
                            Else
                                ds.WriteXml(sFile, XmlWriteMode.IgnoreSchema)
                            End If
                            ' When that table was the only one in the file, the file itself is
                            ' deleted. Example: a file holding just this table is removed, while a
                            ' file holding two tables keeps the other table's rows.
                            If ds.Tables.Count = 1 Then
                                System.IO.File.Delete(sFile)
                            End If
                        End If
                End Select

            End If

            ' The list item is found by reference to the row, removed, and then the row itself is
            ' removed from "Table". Any exception in these steps is reported by the Catch below.
            For Each lvi As ListViewItem In lvTable.Items
                If DirectCast(lvi.Tag, DataRow) Is dr Then
                    lvTable.Items.Remove(lvi)
                    Exit For
                End If
            Next

            dsTableDataset.Tables("Table").Rows.Remove(dr)
        Catch ex As Exception
            MsgBox(ex.Message + Environment.NewLine + ex.StackTrace)
        End Try
    End Sub

#End Region

#Region " FIELD "


    ''' <summary>
    ''' The update handler is attached only while the modal dialog is open, so HandleFieldUpdate
    ''' receives changes made in it. It is detached before the dialog is disposed.
    ''' </summary>
    Private Sub EditField(ByVal dr As DataRow)
        Dim frmDet As New DetailField
        frmDet.Field = dr
        AddHandler frmDet.Field_Updated, AddressOf HandleFieldUpdate
        frmDet.ShowDialog()
        RemoveHandler frmDet.Field_Updated, AddressOf HandleFieldUpdate
        frmDet.Dispose()
        Exit Sub
    End Sub

    ''' <summary>
    ''' Deletes one field row. A matching KeyField row is removed first, but only when exactly one
    ''' exists. Then the list item and the "Field" row are removed.
    ''' </summary>
    Private Sub DeleteField(ByVal dr As DataRow)
        For Each lvi As ListViewItem In lvFields.Items
            If DirectCast(lvi.Tag, DataRow) Is dr Then
                Dim drs As DataRow() = dsTableDataset.Tables("KeyField").Select("Name='" & dr("Name") & "' AND Table_Id=" & dr("Table_Id"))
                If Not drs Is Nothing And drs.Length = 1 Then
                    'table has key field
                    dsTableDataset.Tables("KeyField").Rows.Remove(drs(0))
                End If
                lvFields.Items.Remove(lvi)
                dsTableDataset.Tables("Field").Rows.Remove(dr)
                Exit For
            End If
        Next
        Exit Sub
    End Sub
#End Region

#Region " FORM "

    Private Sub AdministrationTable_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Set so that selections made while filling the list do not write back through SetDirty.
        bChangingForm = True
        FillTables()
        bChangingForm = False
    End Sub

    Private Sub AdministrationTable_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' When the dataset differs from the snapshot, Yes saves and cancels the close if the save
        ' did not take, for example when the name is red or a write failed. No closes and discards
        ' the edits; Cancel keeps the form open.
        If dsTableDataset.GetXml <> dsTableDataset_Original.GetXml Then
            Select Case MsgBox("Table information has changed, would you like to save now?", MsgBoxStyle.YesNoCancel, "Save Changes?")
                Case MsgBoxResult.Yes
                    SaveData()
                    If dsTableDataset.GetXml <> dsTableDataset_Original.GetXml Then e.Cancel = True
                Case MsgBoxResult.Cancel
                    e.Cancel = True
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Copies the whole form into the selected table row, unless the form is being filled. A name
    ''' another table has turns the name box red, and SaveData will not write while it is red.
    ''' </summary>
    Private Sub SetDirty(sender As Object, e As EventArgs) Handles cboSchema.SelectedIndexChanged,
        chkShowInOutput.CheckedChanged, txtCodeField.TextChanged, txtDateField.TextChanged, txtModelField.TextChanged,
        txtSchema.TextChanged, txtSerialField.TextChanged, txtTemplateFile.TextChanged, txtName.TextChanged,
        txtDisplay.TextChanged, txtConnectionString.TextChanged, txtDatabaseName.TextChanged,
        cboAppendMethod.SelectedIndexChanged, cboStorageType.SelectedIndexChanged, cboCommandType.SelectedIndexChanged,
        cboCacheStyle.SelectedIndexChanged, cboLocalCache.SelectedIndexChanged, cboFailoverType.SelectedIndexChanged,
        DisableTableProcessingCheckBox.CheckedChanged, AutoLoadCheck.CheckedChanged, UseUTCCB.CheckedChanged,
        LoadRangeNumeric.ValueChanged
        ' Skipped while either flag marks a programmatic fill, and when zero or several tables are
        ' selected.
        If bChangingForm OrElse _changesFromForm Then Exit Sub
        If lvTable.SelectedItems.Count <> 1 Then Exit Sub
        ' The colour is reset before each attempt, so correcting a duplicate name clears the red.
        txtName.BackColor = System.Drawing.SystemColors.Window
        Try
            SetTableRow(lvTable.SelectedItems(0).Tag)
        Catch ex As System.Data.ConstraintException
            txtName.BackColor = System.Drawing.Color.IndianRed
        End Try
    End Sub

#End Region

#Region " TABLE MENU "

    Private Sub RenameTableToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RenameTableToolStripMenuItem.Click
        If lvTable.SelectedItems.Count <> 1 Then Exit Sub
        Dim dr As DataRow = lvTable.SelectedItems(0).Tag
        Dim sName As String = InputBox("Enter the new name of the table.", "Rename Table", dr("Name").ToString)
        ' An empty entry, which InputBox also returns on Cancel, or an unchanged name ends the
        ' rename.
        If sName = "" OrElse sName = dr("Name").ToString Then Exit Sub
        Try
            dr("Name") = sName
        Catch ex As System.Data.ConstraintException
            MsgBox("A table named '" & sName & "' already exists.", MsgBoxStyle.Exclamation, "Rename Table")
            Exit Sub
        End Try
        ' bChangingForm keeps SetDirty from rewriting the row when the name box is updated below.
        UpdatedTables.Add(lvTable.SelectedItems(0).Text)
        bChangingForm = True
        txtName.Text = sName
        bChangingForm = False
    End Sub

    ''' <summary>
    ''' Makes the store's table match the selected definition (Table.ValidateTable), creating it
    ''' when it is missing.
    ''' </summary>
    Private Sub mnuCreateTable_Click(sender As Object, e As EventArgs) Handles mnuCreateTable.Click
        If lvTable.SelectedItems.Count <> 1 Then Exit Sub
        Dim dr As DataRow = lvTable.SelectedItems(0).Tag
        ' The whole dataset and the data path are passed along with the row, and only the True or
        ' False result is reported.
        If Table.ValidateTable(dr, sDataPath, dsTableDataset) Then
            MsgBox("The table '" & dr("Display") & "' is valid.", MsgBoxStyle.Information, "Validate")
        Else
            MsgBox("The table '" & dr("Display") & "' could not be validated.", MsgBoxStyle.Exclamation, "Validate")
        End If
    End Sub

    Private Sub mnuCheckExists_Click(sender As Object, e As EventArgs) Handles mnuCheckExists.Click
        If lvTable.SelectedItems.Count <> 1 Then Exit Sub
        Dim dr As DataRow = lvTable.SelectedItems(0).Tag
        Try
            ' An unsupported storage type makes GetTableDatabase throw, and that exception is
            ' shown by the Catch here.
            If GetTableDatabase(dr).TableExists(dr("DatabaseName").ToString) Then
                MsgBox("The table '" & dr("Display") & "' exists.", MsgBoxStyle.Information, "Check Exists")
            Else
                MsgBox("The table '" & dr("Display") & "' does not exist.", MsgBoxStyle.Exclamation, "Check Exists")
            End If
        Catch ex As Exception
            MsgBox("Could not check the table: " & ex.Message, MsgBoxStyle.Exclamation, "Check Exists")
        End Try
    End Sub

    ''' <summary>
    ''' Removes every row of the selected table from its store; the definition stays.
    ''' </summary>
    Private Sub TruncateRowsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TruncateRowsToolStripMenuItem.Click
        If lvTable.SelectedItems.Count <> 1 Then Exit Sub
        Dim dr As DataRow = lvTable.SelectedItems(0).Tag
        If MsgBox(String.Format("Are you sure you would like to remove all rows of `{0}`?", dr("Display")), MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then Exit Sub
        Try
            Dim Db As FenbeTrobase = GetTableDatabase(dr)
            ' XML rows are fetched through a Table built from the row, its fields and its key
            ' fields, then deleted one at a time. Other stores run a single DELETE FROM on
            ' DatabaseName. Both paths then report the remaining row count.
            If dr("StorageType") = Table.DataStoreType.XML Then
                Dim thisTable As New Table(dr, dsTableDataset.Tables("Field").Select("Table_Id=" & dr("Table_Id")), dsTableDataset.Tables("KeyField").Select("Table_Id=" & dr("Table_Id")))
                For Each drRow As DataRow In Db.GetData(thisTable, "", System.ComponentModel.ListSortDirection.Ascending).Rows
                    Db.DeleteData(thisTable, drRow)
                Next
            Else
                Db.QuickNonQuery(String.Format("DELETE FROM {0}", dr("DatabaseName")))
            End If
            MsgBox(String.Format("Rows left in `{0}`: {1}", dr("Display"), Db.RowsInTable(dr("DatabaseName").ToString)), MsgBoxStyle.Information, "Truncate Rows")
        Catch ex As Exception
            MsgBox("Rows were not removed: " & ex.Message, MsgBoxStyle.Exclamation, "Truncate Rows")
        End Try
    End Sub

    ''' <summary>
    ''' The store of a table row, with the configuration path token resolved.
    ''' </summary>
    Private Function GetTableDatabase(ByVal dr As DataRow) As FenbeTrobase
        ' The configuration path token is replaced in any letter case. XML storage resolves it in
        ' the schema location as well.
        Dim sConnection As String = Replace(dr("ConnectionString").ToString, "%%SPECIAL::CONFIGURATIONDATAPATH%%", sDataPath, Compare:=CompareMethod.Text)
        Select Case CType(dr("StorageType"), Table.DataStoreType)
            Case Table.DataStoreType.SQL
                Return New BeltadorSQLInterface(sConnection)
            Case Table.DataStoreType.XML
                Return New BeltadorXMLInterface(sConnection, Replace(dr("SchemaLocation").ToString, "%%SPECIAL::CONFIGURATIONDATAPATH%%", sDataPath, Compare:=CompareMethod.Text), dr("SchemaStyle")) With {.StorageType = Table.DataStoreType.XML}
            Case Table.DataStoreType.SQLite
                Return New BeltadorSQLiteInterface(sConnection) With {.StorageType = Table.DataStoreType.SQLite}
            Case Table.DataStoreType.MySQL
                Return New FenbeTrobase_MySQL(sConnection)
            Case Table.DataStoreType.ODBC
                Return New BeltadorODBCInterface(sConnection)
            Case Else
                ' Any storage type not listed throws instead of returning Nothing, so callers
                ' always receive a usable object or an exception.
                Throw New NotSupportedException("Unsupported Storage Type")
        End Select
    End Function

    ''' <summary>
    ''' Adds (or resets) the definitions of the calibration record tables that calibration routines
    ''' write to.
    ''' </summary>
    Private Sub CreateCalibrationRoutineToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CreateCalibrationRoutineToolStripMenuItem.Click
        ' Both definitions are added to the dataset, and the list is then rebuilt so that they
        ' appear.
        Table.AddMeterCalibrationRecordDefinitiontoTableDataset(dsTableDataset)
        Table.AddAnalogCalibrationRecordDefinitionToTableDataset(dsTableDataset)
        FillTables()
    End Sub

    ''' <summary>
    ''' Replaces a text in the connection string of every table.
    ''' </summary>
    Private Sub ReplaceAllToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ReplaceAllToolStripMenuItem.Click
        ' The prompt starts with the current connection string. An empty entry or Cancel ends the
        ' command, and an empty replacement removes the text. Example: replacing "SRV1" with
        ' "SRV2" changes "Server=SRV1;Db=A" to "Server=SRV2;Db=A" in every table.
        Dim sReplace As String = InputBox("Enter text to replace in the connection strings of all tables.", "Replace All", txtConnectionString.Text)
        If sReplace = "" Then Exit Sub
        Dim sWith As String = InputBox("Enter replacement text.", "Replace All", sReplace)
        For Each dr As DataRow In dsTableDataset.Tables("Table").Rows
            dr("ConnectionString") = Replace(dr("ConnectionString").ToString, sReplace, sWith)
        Next
        ' The box is refreshed for the selected table so that it shows that table's new connection
        ' string.
        If lvTable.SelectedItems.Count = 1 Then txtConnectionString.Text = DirectCast(lvTable.SelectedItems(0).Tag, DataRow)("ConnectionString")
    End Sub

#End Region

#Region " FIELD MENU "

    ''' <summary>
    ''' Copies the selected fields, with a text of their name and description replaced.
    ''' </summary>
    Private Sub CopyToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CopyToolStripMenuItem.Click
        ' Needs one selected table and at least one selected field. The search text offered by
        ' default is the first selected field's name.
        If lvTable.SelectedItems.Count <> 1 OrElse lvFields.SelectedItems.Count = 0 Then Exit Sub
        Dim FindString As String = InputBox("Edit Field Name to create Replace Search Pattern:", "Select What to Replace", DirectCast(lvFields.SelectedItems(0).Tag, DataRow)("Name"))
        If FindString = "" Then
            MsgBox("No replacement pattern selected, copy aborted.", vbInformation, "Replace String Required")
            Exit Sub
        End If
        Dim ReplaceString As String = InputBox("Change Replacement Source to show New Value", "Replace With...", FindString)
        If FindString = ReplaceString Then
            If MsgBox("Replacement Pattern and Replacement Source are usually different.  Continue Anyway?", MsgBoxStyle.YesNo, "Duplicate Field") = MsgBoxResult.No Then Exit Sub
        End If
        ' The selected rows are captured in a list first, so the items HandleFieldUpdate may add
        ' do not disturb the loop.
        For Each drOld As DataRow In (From lvi As ListViewItem In lvFields.SelectedItems Select DirectCast(lvi.Tag, DataRow)).ToList
            Dim drNew As DataRow = dsTableDataset.Tables("Field").NewRow
            For Each dc As DataColumn In drNew.Table.Columns
                ' Every column except auto-increment ones is copied, so the copy keeps Table_Id
                ' but gets a new id of its own. Example: with "Temp1" replaced by "Temp2",
                ' "Temp1_Max" shown as "Temp1 max" becomes "Temp2_Max" shown as "Temp2 max".
                If Not dc.AutoIncrement Then drNew(dc) = drOld(dc)
            Next
            drNew("Name") = Replace(drOld("Name").ToString, FindString, ReplaceString)
            drNew("Display") = Replace(drOld("Display").ToString, FindString, ReplaceString)
            HandleFieldUpdate(Nothing, drNew)
        Next
        UpdatedTables.Add(lvTable.SelectedItems(0).Text)
    End Sub

    ''' <summary>
    ''' Replaces or erases a text in the description (Display) or the name of every listed field.
    ''' </summary>
    Private Sub mnuReplaceErase_Click(sender As Object, e As EventArgs) Handles DescriptionToolStripMenuItem.Click, NameToolStripMenuItem.Click
        If lvTable.SelectedItems.Count <> 1 Then Exit Sub
        ' The menu item that raised the event selects the column; any sender other than
        ' NameToolStripMenuItem edits Display.
        Dim sColumn As String = If(sender Is NameToolStripMenuItem, "Name", "Display")
        Dim sReplace As String = InputBox("Enter text to remove or replace in field " & sColumn.ToLower & "s.", "Replace")
        If sReplace = "" Then Exit Sub
        Dim sWith As String = InputBox("Enter replacement text, leave blank for removal.")
        Dim drTable As DataRow = lvTable.SelectedItems(0).Tag
        ' Every listed field is changed, not only the selected ones.
        For Each lvi As ListViewItem In lvFields.Items
            Dim dr As DataRow = lvi.Tag
            Dim sOld As String = dr(sColumn).ToString
            ' The result is trimmed, so erasing a prefix leaves no leading space. Example: erasing
            ' "Unit A" from "Unit A Voltage" gives "Voltage".
            dr(sColumn) = Trim(Replace(sOld, sReplace, sWith))
            ' The identity column follows its field's new name.
            If sColumn = "Name" AndAlso drTable("IdentityColumn").ToString = sOld Then drTable("IdentityColumn") = dr("Name")
            ' SetField still sees the old name in column 2, so it renames a matching KeyField row
            ' and redraws the item.
            SetField(dr)
        Next
        UpdatedTables.Add(lvTable.SelectedItems(0).Text)
    End Sub

    ''' <summary>
    ''' Adds the selected fields to the table's primary key, or removes those already in it.
    ''' </summary>
    Private Sub mnuAddToKey_Click(sender As Object, e As EventArgs) Handles mnuAddToKey.Click
        ' Toggles key membership for each selected field. Example: if field A is a key and field B
        ' is not, selecting both and running this removes A's key and adds one for B.
        If lvTable.SelectedItems.Count <> 1 Then Exit Sub
        For Each lvi As ListViewItem In lvFields.SelectedItems
            Dim dr As DataRow = lvi.Tag
            Dim drs As DataRow() = dsTableDataset.Tables("KeyField").Select("Table_Id=" & dr("Table_Id") & " AND Name='" & dr("Name").ToString.Replace("'", "''") & "'")
            If drs.Length > 0 Then
                For Each drKey As DataRow In drs
                    dsTableDataset.Tables("KeyField").Rows.Remove(drKey)
                Next
            Else
                Dim drKey As DataRow = dsTableDataset.Tables("KeyField").NewRow
                drKey("Name") = dr("Name")
                drKey("Table_Id") = dr("Table_Id")
                dsTableDataset.Tables("KeyField").Rows.Add(drKey)
            End If
            ' Redraws the item so the key column shows the new state.
            SetField(dr)
        Next
        UpdatedTables.Add(lvTable.SelectedItems(0).Text)
    End Sub

    ''' <summary>
    ''' Puts the selected field's name into the code, serial, model or date field box.
    ''' </summary>
    Private Sub mnuSetTableField_Click(sender As Object, e As EventArgs) Handles mnuCodeField.Click, mnuSetSerialField.Click, mnuSetModelField.Click, mnuSetDateField.Click
        ' Needs exactly one selected field. Setting a box raises TextChanged, so SetDirty writes
        ' the name into the table row.
        If lvFields.SelectedItems.Count <> 1 Then Exit Sub
        Dim sName As String = DirectCast(lvFields.SelectedItems(0).Tag, DataRow)("Name")
        If sender Is mnuCodeField Then
            txtCodeField.Text = sName
        ElseIf sender Is mnuSetSerialField Then
            txtSerialField.Text = sName
        ElseIf sender Is mnuSetModelField Then
            txtModelField.Text = sName
        Else
            txtDateField.Text = sName
        End If
    End Sub

#End Region

End Class
