' Edits the table configuration held in dsTableDataset: it loads a selected table's DataRow into
' the detail controls, writes the control values back into that row, lists the table's fields with
' identity and key-field markers, and saves or deletes tables. Each lvTable item carries its table
' DataRow in Tag, and lvFields items carry field rows, so rows are matched by reference rather
' than by text. Selecting one table runs SetTableDetails, which calls SetFields and then SetField
' for each field row. SetFields and SetField both read lvTable.SelectedItems(0), so they need
' exactly one table selected. SaveData compares the dataset's XML with the dsTableDataset_Original
' snapshot and replaces that snapshot after a successful write.
Imports AlveZa.BeltadorData
Imports AlveZa.[Global]
Imports System.IO
Imports System.Xml

Partial Public Class AdministrationTable
    Inherits Form

#Region "table details"

#Region "Setting"

    ''' <summary>
    ''' Enables every detail control and copies the row into them, raising _changesFromForm for the
    ''' whole fill and clearing it at the end. SchemaLocation, DatabaseName, Display, Name,
    ''' ConnectionString, IdentityColumn and ShownInOutputView are cast directly, so these columns
    ''' must not hold DBNull.
    ''' </summary>
    Private Sub SetTableDetails(dr As DataRow)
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
        ' Fill details
        txtSchema.Text = CType(dr("SchemaLocation"), String)
        txtDatabaseName.Text = CType(dr("DatabaseName"), String)
        txtDisplay.Text = CType(dr("Display"), String)
        txtName.Text = CType(dr("Name"), String)
        txtConnectionString.Text = CType(dr("ConnectionString"), String)
        txtIdentity.Text = CType(dr("IdentityColumn"), String)
        chkShowInOutput.Checked = CType(dr("ShownInOutputView"), Boolean)


        FillEnumCombo(cboAppendMethod, New BeltadorData.Table.AppendMethods, CInt(dr("AppendMethod")))
        FillEnumCombo(cboStorageType, New BeltadorData.Table.DataStoreType, CInt(dr("StorageType")))
        Dim enm As New CommandType
        FillEnumCombo(cboCommandType, enm, CInt(dr("CommandType")))
        ' A DBNull SchemaStyle is passed to FillEnumCombo as -1 rather than as a member value.
        FillEnumCombo(cboSchema, New BeltadorData.Table.SchemaStyle, CInt(IIf(dr("SchemaStyle") Is DBNull.Value, -1, dr("SchemaStyle"))))
        ' A DBNull cache style falls back to the numeric value of TableCacheType.None.
        FillEnumCombo(cboCacheStyle, New BeltadorData.Table.TableCacheType, CInt(IIf(dr("LocalCacheStyle") Is DBNull.Value, BeltadorData.Table.TableCacheType.None, dr("LocalCacheStyle"))))
        FillEnumCombo(cboFailoverType, New BeltadorData.Table.TableCacheFailoverType, CInt(IIf(dr("LocalCacheFailoverStyle") Is DBNull.Value, BeltadorData.Table.TableCacheType.None, dr("LocalCacheFailoverStyle"))))
        ' Select with no filter returns every table row, so any configured table can be chosen as
        ' the local cache. The "TABLE" lookup resolves to the "Table" table because
        ' DataTableCollection falls back to a case-insensitive match when only one table matches.
        FillObjectCombo(cboLocalCache, CType(dsTableDataset.Tables("TABLE").Select, Object()), IIf(dr("LocalCacheTable") Is DBNull.Value, Nothing, dr("LocalCacheTable")))

        ' These columns may be missing from the dataset. When a column is absent or null, the
        ' control is not reset, so it keeps the value shown for the previously selected table.
        If dr.Table.Columns.Contains("DisableProcessing") AndAlso Not IsDBNull(dr("DisableProcessing")) Then
            DisableTableProcessingCheckBox.Checked = CBool(dr("DisableProcessing"))
        End If
        If dr.Table.Columns.Contains("AutoLoad") AndAlso Not IsDBNull(dr("AutoLoad")) Then
            AutoLoadCheck.Checked = CBool(dr("AutoLoad"))
        End If
        If dr.Table.Columns.Contains("LoadRange") AndAlso Not IsDBNull(dr("LoadRange")) Then
            ' NumericUpDown.Value throws if the stored number lies outside the control's Minimum
            ' and Maximum.
            LoadRangeNumeric.Value = CDec(dr("LoadRange"))
        End If

        ' The NONE entry is inserted after FillObjectCombo runs, so it always sits at index 0,
        ' above the table rows.
        Dim Noneobj As New ObjectComboItem("NONE", "")
        cboLocalCache.Items.Insert(0, Noneobj)
        ' The optional text columns below map DBNull to an empty string, so a missing value shows
        ' as a blank box.
        If dr("CodeField") IsNot DBNull.Value Then
            txtCodeField.Text = CType(dr("CodeField"), String)
        Else
            txtCodeField.Text = ""
        End If
        If dr("SerialField") IsNot DBNull.Value Then
            txtSerialField.Text = CType(dr("SerialField"), String)
        Else
            txtSerialField.Text = ""
        End If
        If dr("ModelField") IsNot DBNull.Value Then
            txtModelField.Text = CType(dr("ModelField"), String)
        Else
            txtModelField.Text = ""
        End If
        If dr("DateField") IsNot DBNull.Value Then
            txtDateField.Text = CType(dr("DateField"), String)
        Else
            txtDateField.Text = ""
        End If
        If dr("TemplateFile") IsNot DBNull.Value Then
            txtTemplateFile.Text = CType(dr("TemplateFile"), String)
        Else
            txtTemplateFile.Text = ""
        End If
        If dr.Table.Columns.Contains("UseUTC") AndAlso Not IsDBNull(dr("UseUTC")) Then
            UseUTCCB.Checked = CBool(dr("UseUTC"))
        End If
        ' fill in the fields listview

        SetFields()

        lvFields.Enabled = True

        _changesFromForm = False

    End Sub

    ''' <summary>
    ''' Writes the controls back into dr, the reverse of SetTableDetails. Each ComboItem cast
    ''' dereferences SelectedItem, so the append, storage, command, schema, cache style and failover
    ''' combos must each have a selection. Otherwise a NullReferenceException is thrown partway
    ''' through, leaving earlier columns already updated.
    ''' </summary>
    Private Sub SetTableRow(dr As DataRow)

        dr("Name") = txtName.Text
        dr("Display") = txtDisplay.Text
        dr("ConnectionString") = txtConnectionString.Text
        dr("Databasename") = txtDatabaseName.Text
        dr("AppendMethod") = CType(cboAppendMethod.SelectedItem, ComboItem).Value
        dr("StorageType") = CType(cboStorageType.SelectedItem, ComboItem).Value
        dr("CommandType") = CType(cboCommandType.SelectedItem, ComboItem).Value
        dr("IdentityColumn") = txtIdentity.Text
        dr("SchemaStyle") = CType(cboSchema.SelectedItem, ComboItem).Value
        dr("SchemaLocation") = txtSchema.Text
        dr("ShownInOutputView") = chkShowInOutput.Checked
        dr("CodeField") = txtCodeField.Text
        dr("SerialField") = txtSerialField.Text
        dr("ModelField") = txtModelField.Text
        dr("DateField") = txtDateField.Text
        dr("TemplateFile") = txtTemplateFile.Text
        If dr.Table.Columns.Contains("DisableProcessing") Then
            dr("DisableProcessing") = DisableTableProcessingCheckBox.Checked
            ' Checking the box stamps "unknown" as the user and the current local time. Unchecking
            ' resets the user to empty and the date to a fixed epoch string.
            If DisableTableProcessingCheckBox.Checked Then
                dr("DisableProcessing_User") = "unknown"
                dr("DisableProcessing_Date") = DateTime.Now
            Else
                dr("DisableProcessing_User") = ""
                dr("DisableProcessing_Date") = "1970-01-01T00:00:00"
            End If
        End If
        If dr.Table.Columns.Contains("UseUTC") Then
            dr("UseUTC") = UseUTCCB.Checked
        End If
        If dr.Table.Columns.Contains("AutoLoad") Then
            dr("AutoLoad") = AutoLoadCheck.Checked
        End If
        If dr.Table.Columns.Contains("LoadRange") Then
            dr("LoadRange") = LoadRangeNumeric.Value
        End If
        ' A selected item that is not an ObjectComboItem makes the cast fail. The exception is
        ' swallowed, so LocalCacheTable keeps its previous value and the remaining columns are
        ' still written.
        Try
            If dr.Table.Columns.Contains("LocalCacheTable") AndAlso cboLocalCache.SelectedItem IsNot Nothing Then dr("LocalCacheTable") = CType(cboLocalCache.SelectedItem, ObjectComboItem).Value
        Catch ex As Exception
        End Try
        dr("LocalCacheStyle") = CType(cboCacheStyle.SelectedItem, ComboItem).Value
        dr("LocalCacheFailoverStyle") = CType(cboFailoverType.SelectedItem, ComboItem).Value

        ' Finds this row's list item by reference and refreshes its caption, so a changed Display
        ' shows without rebuilding the list through FillTables.
        For Each lvi As ListViewItem In lvTable.Items
            If lvi.Tag Is dr Then
                If lvi.SubItems(0).Text <> dr("Display") Then
                    lvi.SubItems(0).Text = dr("Display")
                End If
                Exit For
            End If
        Next


    End Sub

    ''' <summary>
    ''' Blanks and disables the editors shown when no table is selected. The combos keep their
    ''' items, and txtIdentity and the processing, UTC, auto-load and load-range controls keep their
    ''' values.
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

#End Region


#Region "MouseClicks"

    Private Sub lvTable_SelectedIndexChanged(sender As Object, e As EventArgs)

        ' bChangingForm stays True while the details are loaded or cleared and is reset
        ' afterwards.
        bChangingForm = True
        ' With several items selected, neither branch runs and the panel keeps whatever table was
        ' last loaded.
        If lvTable.SelectedItems.Count = 1 Then
            SetTableDetails(CType(lvTable.SelectedItems(0).Tag, DataRow))


        ElseIf lvTable.SelectedItems.Count = 0 Then
            DisableTableDetails()


        End If
        bChangingForm = False

    End Sub

#End Region

#End Region

#Region "Fields"


    Private Sub SetFields()


        lvFields.Items.Clear()
        ' The filter is built by concatenating the selected table's Table_Id without quotes, so it
        ' works as a numeric comparison. Field rows are listed in the order Select returns them.
        Dim trDR() As DataRow = dsTableDataset.Tables("Field").Select("Table_Id=" & CType(lvTable.SelectedItems(0).Tag, DataRow)("Table_Id"))
        For itm As Integer = 0 To trDR.Length - 1

            SetField(trDR(itm))
        Next

    End Sub

    ''' <summary>
    ''' Adds one field row to lvFields, or updates its existing item. Columns are Display, DataType,
    ''' Name and the key-field flag, and the checkbox marks the identity column.
    ''' </summary>
    Private Sub SetField(dr As DataRow)

        bChangingForm = True
        Dim bExists As Boolean = False
        Dim lvi As ListViewItem = Nothing
        'check to see if it exists
        For Each it As ListViewItem In lvFields.Items
            If CType(it.Tag, DataRow) Is dr Then
                bExists = True
                lvi = it
                Exit For
            End If
        Next
        ' For an existing item, SubItems(2) still holds the field's previous Name. The KeyField
        ' row with that old name is renamed to match, and the table's caption is recorded in
        ' UpdatedTables. For example, if a field's Name changes from Serial to SerialNo, its
        ' KeyField row Name='Serial' becomes SerialNo.
        If bExists Then
            Dim drTableChanged() As DataRow = dsTableDataset.Tables("KeyField").Select("Table_Id=" & CType(lvTable.SelectedItems(0).Tag, DataRow)("Table_Id") & " AND Name='" & lvi.SubItems(2).Text & "'")
            If Not drTableChanged Is Nothing AndAlso drTableChanged.Length = 1 Then

                UpdatedTables.Add(lvTable.SelectedItems(0).Text)
                drTableChanged(0)("Name") = dr("Name")
            End If

        End If
        ' Runs after any rename above, so the key-field lookup uses the current name. "Yes" is
        ' shown only when exactly one KeyField row matches.
        Dim drTableFound() As DataRow = dsTableDataset.Tables("KeyField").Select("Table_Id=" & CType(lvTable.SelectedItems(0).Tag, DataRow)("Table_Id") & " AND Name='" & dr("Name") & "'")
        If bExists = False Then
            lvi = lvFields.Items.Add(dr("Display"))
            lvi.Tag = dr
            lvi.SubItems.Add(dr("DataType"))

            lvi.SubItems.Add(dr("Name"))
            ' A field is checked when its Name equals the table's IdentityColumn. The update
            ' branch below recomputes this, so a changed identity unchecks the old field.
            If dr("Name") = CType(lvTable.SelectedItems(0).Tag, DataRow)("IdentityColumn") Then
                lvi.Checked = True
            End If
            lvi.SubItems.Add(If(drTableFound.Length = 1, "Yes", ""))

        Else
            lvi.SubItems(0).Text = dr("Display")
            lvi.SubItems(1).Text = dr("DataType")
            lvi.SubItems(2).Text = dr("Name")
            lvi.Checked = (dr("Name") =
                CType(lvTable.SelectedItems(0).Tag, DataRow)("IdentityColumn"))
            lvi.SubItems(3).Text = If(drTableFound.Length = 1, "Yes", "")

        End If
        bChangingForm = False
    End Sub

#End Region

#Region "refresh"

    ''' <summary>
    ''' Rebuilds lvTable from the Table rows and restores the selection by matching caption text. If
    ''' several tables share a Display value, every one of them is reselected.
    ''' </summary>
    Private Sub FillTables()
        ' fill tables box
        ' try to determine what was selected to retain the same selection
        ' after filling the box so that we can update the same values.

        ' fill table box with names and also take the time to bind the datarows in 
        ' the tables dataset with each of the listview items.

        Dim lvitxt As String = ""
        If lvTable.SelectedItems.Count > 0 Then lvitxt = lvTable.SelectedItems(0).SubItems(0).Text
        lvTable.Items.Clear()

        For i As Integer = 0 To dsTableDataset.Tables("Table").Rows.Count - 1
            Dim RDCBI As New ListViewItem(CStr(dsTableDataset.Tables("Table").Rows(i).Item("Display").ToString))
            RDCBI.Tag = dsTableDataset.Tables("Table").Rows(i)
            lvTable.Items.Add(RDCBI)
            If RDCBI.SubItems(0).Text.Equals(lvitxt) Then RDCBI.Selected = True
        Next
        ' Scrolls to the first selected item, so a restored selection stays in view.
        If lvTable.SelectedItems.Count > 0 Then lvTable.EnsureVisible(lvTable.SelectedIndices(0))

    End Sub
#End Region

#Region "Save"


    Private Sub SaveData()
        Dim bUpdated As Boolean = False


        ValidateIdentityChange()
        SetAllIdentitiesAsKeyFields()
        ' ValidateIdentityChange and SetAllIdentitiesAsKeyFields run first, so their edits count
        ' toward this comparison. Nothing is written when the XML matches the last saved snapshot.
        If dsTableDataset.GetXml <> dsTableDataset_Original.GetXml Then
            ' Saving only proceeds when txtName has a White or system Window background. Any other
            ' background colour skips the write without a message.
            If (txtName.BackColor.ToArgb = Color.White.ToArgb) OrElse (txtName.BackColor.ToArgb = Color.FromName("Window").ToArgb) Then
                bUpdated = True

                ' StartsWith("HTTP") is checked on the upper-cased path, so both http and https
                ' data paths take the server route.
                If sDataPath.ToUpper.StartsWith("HTTP") Then
                    Dim uriBuildertable As New Uri(sDataPath)
                    Dim serverNameTable As String = uriBuildertable.Host
                    Dim portNumberTable As String = uriBuildertable.Port
                    ' The dataset is written to a temp file and wrapped as Table.xml. It is then
                    ' base64-serialized into the PutFile query sent to the host and port parsed
                    ' from sDataPath.
                    Dim fileNameTable As String = Path.GetTempFileName()
                    dsTableDataset.WriteXml(fileNameTable)
                    Dim dsfile As New BeltaDorFile(fileNameTable)
                    dsfile.Name = "Table.xml"
                    ' Server datapath is a URL
                    Dim dsTransport As New DataSet
                    Try
                        dsTransport.ReadBeltadorEngineXML(serverNameTable, CInt(portNumberTable), "PutFile?File=" & [Global].Functions.SerializeToBase64(dsfile), 0)
                        ' A ResponseStatus of 1 means the server stored the file. The event is
                        ' raised here, and bUpdated is cleared so the final check does not raise
                        ' it a second time. The snapshot is then refreshed.
                        If dsTransport.Tables(0).Rows(0)("ResponseStatus") = 1 Then
                            'it worked.
                            'It was loaded on the server, so in a way it's already accepted, but
                            'we will allow a "cancel" to reverse the server version.
                            RaiseEvent Table_Dataset_Accepted(Me, dsTableDataset, sDataPath)
                            bUpdated = False
                            dsTableDataset_Original = dsTableDataset.Copy
                        Else
                            MsgBox("Failed to write Table Dataset: " & dsTransport.Tables(0).Rows(0)("ObjectData"), MsgBoxStyle.Exclamation, "Write Failure")
                        End If
                    Catch ex As Exception
                        MsgBox("Failed to write Table Dataset: " & ex.Message, MsgBoxStyle.Exclamation, "Write Failure")
                    End Try
                    ' The temp file is removed whatever the outcome of the upload, and a failed
                    ' delete is ignored.
                    Try
                        System.IO.File.Delete(fileNameTable)
                    Catch ex As Exception
                        'oh well...
                    End Try
                Else

                    Try
                        ' If the backup write throws, the method exits before the snapshot is
                        ' replaced and before the event is raised.
                        WriteDatasetWithBackup(sDataPath, "Table.xml", dsTableDataset, dsTableDataset_Original)


                    Catch ex As Exception
                        MsgBox("Operation Aborted, Error saving Table Backup Data: " & ex.Message & vbCrLf & vbCrLf & ex.StackTrace)
                        Exit Sub
                    End Try
                    ' Once the snapshot matches the dataset, the next SaveData writes nothing
                    ' until something changes.
                    dsTableDataset_Original = dsTableDataset.Copy
                End If
            End If
        End If
        If bUpdated Then RaiseEvent Table_Dataset_Accepted(Me, dsTableDataset, sDataPath)

    End Sub


    Private Sub cmdSave_Click(sender As Object, e As EventArgs)

        SaveData()


    End Sub
#End Region

#Region "Handlers"
    Private Sub mnuDeleteTable_Click(sender As Object, e As EventArgs)
        ' delete selected tables from the view
        If lvTable.SelectedItems.Count = 1 AndAlso MsgBox(String.Format("Are you sure you would like to delete `{0}`?", lvTable.SelectedItems(0).Text), MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            DeleteTable(CType(lvTable.SelectedItems(0).Tag, DataRow))
        End If

    End Sub

    Private Sub lvTable_KeyUp(sender As Object, e As KeyEventArgs)
        If e.KeyCode = Keys.Delete AndAlso lvTable.SelectedItems.Count = 1 Then
            DeleteTable(CType(lvTable.SelectedItems(0).Tag, DataRow))
        End If

    End Sub
#End Region

#Region "Table Delete"


    ''' <summary>
    ''' Deleting a table optionally attempts to remove its data from the source
    ''' before removing it from the configuration.
    ''' </summary>
    Private Sub DeleteTable(dr As DataRow)

        Dim sErr As String = ""
        Dim bRemoveData As Boolean = False
        bRemoveData = False
        ' Answering No skips data removal, and only the configuration row is removed.
        If MsgBox("Would you like to attempt to remove the data as well?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then bRemoveData = True
        Try

            If bRemoveData Then
                Select Case dr("StorageType")
                    Case Global.AlveZa.BeltadorData.Table.DataStoreType.SQL
                        ' A connection string that does not contain "localhost" (compared
                        ' case-insensitively) needs a second confirmation. Declining exits before
                        ' anything is removed, including the configuration row.
                        If Not CType(dr("ConnectionString"), String).ToLower.Contains("localhost") Then
                            If MsgBox("The table to be deleted is located on a remote server.  The table is likely part of a shared network repository.  Deleting remote tables is not recommended unless the exact nature of the resource is well known by the user. Consider renaming the table instead. Would you still like to delete this table?", MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then Exit Sub

                        End If
                        Dim dbp As New Global.AlveZa.BeltadorData.BeltadorSQLInterface(CStr(dr("ConnectionString")))
                        ' If the connection fails, the DROP is skipped silently and the
                        ' configuration row is still removed below.
                        If dbp.CanConnect(sErr) Then
                            Try

                                ' DatabaseName is used as the SQL table name. A DROP error is
                                ' reported in its own message box, and deletion of the
                                ' configuration continues.
                                dbp.QuickNonQuery(String.Format("DROP TABLE {0}", dr("DatabaseName")))
                            Catch ex As Exception
                                MsgBox("Table was Not deleted From SQL: '" & ex.Message & "'")
                            End Try
                        End If

                    Case Global.AlveZa.BeltadorData.Table.DataStoreType.XML
                        ' The whole string is upper-cased before the placeholder is replaced, so
                        ' the path outside the inserted sDataPath becomes upper case.
                        Dim cs As String = Replace(dr("ConnectionString").ToString.ToUpper, "%%SPECIAL::CONFIGURATIONDATAPATH%%", sDataPath)
                        Dim sc As String = Replace(dr("SchemaLocation").ToString.ToUpper, "%%SPECIAL::CONFIGURATIONDATAPATH%%", sDataPath)
                        Dim dbp As New Global.AlveZa.BeltadorData.BeltadorXMLInterface(cs, sc, CType(dr("SchemaStyle"), Global.AlveZa.BeltadorData.Table.SchemaStyle))
                        If dbp.CanConnect(sErr) Then
                            ' remove the table.
                            Dim dsData As New DataSet
                            If Not sc Is Nothing Then dsData.ReadXmlSchema(sc)
                            dsData.ReadXml(cs)

                            ' Clears only the rows of the table named by DatabaseName. The file is
                            ' then rewritten with or without an inline schema, following
                            ' SchemaStyle.
                            dsData.Tables(dr("DatabaseName").ToString).Clear()
                            If dr("SchemaStyle") = Global.AlveZa.BeltadorData.Table.SchemaStyle.FullEmbeddedSchema Then
                                dsData.WriteXml(cs, XmlWriteMode.WriteSchema)
                            Else
                                dsData.WriteXml(cs, XmlWriteMode.IgnoreSchema)
                            End If
                            ' When that table was the only one in the file, the file is deleted
                            ' after being rewritten empty.
                            If dsData.Tables.Count = 1 Then
                                File.Delete(cs)
                            End If
                        End If


                End Select
            End If


            ' remove from the listview, then delete the table
            For Each lvi As ListViewItem In lvTable.Items
                ' The list item is matched by reference to dr, the same Tag binding that
                ' FillTables sets up.
                If CType(lvi.Tag, DataRow) Is dr Then

                    lvTable.Items.Remove(lvi)
                    Exit For
                End If
            Next
            ' Rows.Remove drops the row outright instead of marking it Deleted, so the change
            ' shows up in the next SaveData XML comparison.
            dsTableDataset.Tables("Table").Rows.Remove(dr)
        Catch ex As Exception
            ' An exception raised earlier, such as an XML read or write failure, lands here and
            ' leaves both the list item and the configuration row in place.
            MsgBox(ex.Message & System.Environment.NewLine & ex.StackTrace)
        End Try
    End Sub

#End Region


#Region "EditField"
    ''' <summary>
    ''' Shows the field editor modally. HandleFieldUpdate is attached only while the dialog is open
    ''' and is detached before disposal, so the form handler is not left subscribed to a disposed
    ''' dialog.
    ''' </summary>
    Private Sub EditField(dr As DataRow)
        Dim df As New DetailField
        df.Field = dr
        AddHandler df.Field_Updated, AddressOf HandleFieldUpdate
        df.ShowDialog()
        RemoveHandler df.Field_Updated, AddressOf HandleFieldUpdate
        df.Dispose()
    End Sub

    Private Sub DeleteField(dr As DataRow)
        For Each lvi As ListViewItem In lvFields.Items
            If CType(lvi.Tag, DataRow) Is dr Then

                ' Removes the field's KeyField row, matched by Name and Table_Id, before the field
                ' itself, so no key entry is left pointing at a missing field.
                Dim drTableFound() As DataRow = dsTableDataset.Tables("KeyField").Select("Name='" & dr("Name") & "' AND Table_Id=" & dr("Table_Id"))
                If (Not (drTableFound) Is Nothing) And drTableFound.Length = 1 Then
                    dsTableDataset.Tables("KeyField").Rows.Remove(drTableFound(0))
                End If

                lvFields.Items.Remove(lvi)
                dsTableDataset.Tables("Field").Rows.Remove(dr)
                Exit For
            End If
        Next

    End Sub


#End Region

End Class
