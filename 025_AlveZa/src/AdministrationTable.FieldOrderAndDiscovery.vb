' Saves the Environment and Recipe datasets, reorders fields and picks the identity field, and
' adds table definitions by hand, from SQL, XML or Oracle discovery windows, or from a tag group.
' Table definitions are rows of the "Table" table in dsTableDataset, and their fields are rows of
' "Field" linked by Table_Id. Each lvTable item carries its Table row in Tag and each lvFields
' item its Field row, so edits made through the lists write straight into the dataset. Discovery
' windows hand back the chosen table through their TableSelected events. sDataPath decides whether
' files go to a remote engine over HTTP or to a local folder.
Imports System.IO
Imports System.Xml
Imports AlveZa.FenbeTro
Imports AlveZa.Global

Partial Public Class AdministrationTable
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Used by SaveData to Save Environment Data
    ''' </summary>
    ''' <param name="dsEnvironment">Dataset being saved.</param>
    ''' <param name="dsEnvironment_Original">Original Environment Dataset</param>
    Private Sub SaveEnvironment(ByVal dsEnvironment As DataSet, dsEnvironment_Original As DataSet)
        ' A data path that starts with "http", in any letter case, sends the file to the remote
        ' engine; any other path is treated as a local folder.
        If sDataPath.ToUpper.StartsWith("HTTP") Then
            Dim tUri As New Uri(sDataPath)
            Dim sServer As String = tUri.Host
            ' Uri.Port is an Integer and is converted to text here for the engine call.
            Dim sPort As String = tUri.Port
            ' The dataset goes through a temporary XML file because BeltaDorFile is built from a
            ' file path; the file is deleted below whether or not the upload worked.
            Dim sTempFile = System.IO.Path.GetTempFileName()
            dsEnvironment.WriteXml(sTempFile)
            Dim dsTagsFile As New BeltaDorFile(sTempFile)
            ' Name sets the file name the engine stores the file under, which is independent of
            ' the random temporary name.
            dsTagsFile.Name = "Environment.xml"
            Dim ds As New DataSet
            Try
                ' The file object is serialized to Base64 and sent as the File argument of a
                ' PutFile request, and the engine's reply is read back into ds.
                ds.ReadBeltadorEngineXML(sServer, sPort, "PutFile?File=" & Functions.SerializeToBase64(dsTagsFile), 0)
                ' The first row of the reply decides the outcome: a ResponseStatus of 1 counts as
                ' success, and any other value shows the reply's ObjectData text to the user.
                Select Case ds.Tables(0).Rows(0).Item("ResponseStatus")
                    Case 1
                        dsEnvironment_Original = dsEnvironment.Copy
                    Case Else
                        MsgBox("Failed to write Environment Dataset: " & ds.Tables(0).Rows(0).Item("ObjectData"), vbExclamation, "Write Failure")
                End Select
            Catch ex As System.Exception
                ' Network or parsing errors land here, as does a reply that has no first table or
                ' row, and they are shown to the user rather than raised.
                MsgBox("Failed to write Environment Dataset: " & ex.Message, MsgBoxStyle.Exclamation, "Write Failure")
            End Try
            Try
                ' A failed delete is ignored, so a locked temporary file never turns into a save
                ' error.
                System.IO.File.Delete(sTempFile)
            Catch ex As Exception

            End Try
        Else
            Try
                ' For a local folder, writing and backing up are left to
                ' Functions.WriteDatasetWithBackup, which receives both the new and the original
                ' dataset.
                Functions.WriteDatasetWithBackup(sDataPath, "Environment.xml", dsEnvironment, dsEnvironment_Original)
            Catch ex As System.Exception
                ' The error is shown with its stack trace and the method then returns normally
                ' without rethrowing.
                MsgBox("Operation Aborted, Error saving Environment Data: " & ex.Message & vbCrLf & vbCrLf & ex.StackTrace)
                Exit Sub
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Used by SaveData to Save Recipe Data
    ''' </summary>
    ''' <param name="dsRecipe">Dataset being saved</param>
    ''' <param name="dsRecipe_Original">Original Recipe Dataset</param>
    Private Sub SaveRecipe(ByVal dsRecipe As DataSet, dsRecipe_Original As DataSet)
        ' Follows SaveEnvironment step for step, using "Recipe.xml" as the stored name and Recipe
        ' in the messages.
        If sDataPath.ToUpper.StartsWith("HTTP") Then
            Dim tUri As New Uri(sDataPath)
            Dim sServer As String = tUri.Host
            Dim sPort As String = tUri.Port
            Dim sTempFile = System.IO.Path.GetTempFileName()
            dsRecipe.WriteXml(sTempFile)
            Dim dsTagsFile As New BeltaDorFile(sTempFile)
            dsTagsFile.Name = "Recipe.xml"
            Dim ds As New DataSet
            Try
                ds.ReadBeltadorEngineXML(sServer, sPort, "PutFile?File=" & Functions.SerializeToBase64(dsTagsFile), 0)
                Select Case ds.Tables(0).Rows(0).Item("ResponseStatus")
                    Case 1
                        dsRecipe_Original = dsRecipe.Copy
                    Case Else
                        MsgBox("Failed to write Recipe Dataset: " & ds.Tables(0).Rows(0).Item("ObjectData"), MsgBoxStyle.Exclamation, "Write Failure")
                End Select
            Catch ex As System.Exception
                MsgBox("Failed to write Recipe Dataset: " & ex.Message, MsgBoxStyle.Exclamation, "Write Failure")
            End Try
            Try
                System.IO.File.Delete(sTempFile)
            Catch ex As Exception

            End Try
        Else
            Try
                Functions.WriteDatasetWithBackup(sDataPath, "Recipe.xml", dsRecipe, dsRecipe_Original)
            Catch ex As System.Exception
                MsgBox("Operation Aborted, Error saving Recipe Data: " & ex.Message & vbCrLf & vbCrLf & ex.StackTrace)
                Exit Sub
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Pressing Delete with at least one field selected removes the selection through
    ''' DeleteSelectedFields.
    ''' </summary>
    Private Sub lvFields_KeyUp(sender As Object, e As KeyEventArgs) Handles lvFields.KeyUp
        If e.KeyCode = Keys.Delete AndAlso lvFields.SelectedItems.Count > 0 Then
            DeleteSelectedFields()
        End If
    End Sub

    ''' <summary>
    '''  Swaps the column order of Fields on the list based on what is selected
    ''' </summary>
    ''' <param name="iCurrentIndex">The current index of the the field</param>
    ''' <param name="iNewIndex">The new index of the field</param>
    ''' <remarks></remarks>
    Private Sub SwapFields(ByVal iCurrentIndex As Integer, ByVal iNewIndex As Integer)
        ' The two DataRows stay tied to their list items and only their contents are exchanged,
        ' column by column. drNew, a detached row of the same table, holds drMove's old values
        ' during the exchange. Every column is exchanged, Table_Id included.
        Dim drNew As DataRow
        Dim drCursor As DataRow = lvFields.Items.Item(iCurrentIndex).Tag
        Dim drMove As DataRow = lvFields.Items.Item(iNewIndex).Tag
        drNew = drCursor.Table.NewRow
        For Each dc As DataColumn In drNew.Table.Columns
            drNew(dc.ColumnName) = drMove(dc.ColumnName)
            drMove(dc.ColumnName) = drCursor(dc.ColumnName)
            drCursor(dc.ColumnName) = drNew(dc.ColumnName)
        Next
        ' The names moved with the rows, so no key field is renamed: the list shows the new names
        ' before SetField looks for a rename.
        lvFields.Items(iCurrentIndex).SubItems(2).Text = drCursor("Name")
        lvFields.Items(iNewIndex).SubItems(2).Text = drMove("Name")
        ' SetField runs for both rows, since both now hold different values.
        SetField(drCursor)
        SetField(drMove)
        ' Moving the selection to the new index lets repeated Up or Down clicks keep moving the
        ' same field.
        lvFields.Items(iCurrentIndex).Selected = False
        lvFields.Items(iNewIndex).Selected = True
    End Sub

    Private Sub mnuFieldUp_Click(sender As Object, e As EventArgs) Handles mnuFieldUp.Click
        ' Up needs exactly one selected field that is not already first; for example, a field at
        ' index 2 is swapped with index 1.
        If lvFields.SelectedItems.Count = 1 AndAlso lvFields.SelectedItems(0).Index > 0 Then
            SwapFields(lvFields.SelectedItems(0).Index, lvFields.SelectedItems(0).Index - 1)
        End If
    End Sub

    Private Sub mnuFieldDown_Click(sender As Object, e As EventArgs) Handles mnuFieldDown.Click
        ' Down works like Up but refuses the last item, the one at index Count - 1.
        If lvFields.SelectedItems.Count = 1 AndAlso lvFields.SelectedItems(0).Index < lvFields.Items.Count - 1 Then
            SwapFields(lvFields.SelectedItems(0).Index, lvFields.SelectedItems(0).Index + 1)
        End If
    End Sub

    Private Sub mnuMoveTop_Click(sender As Object, e As EventArgs) Handles mnuMoveTop.Click
        ' Top swaps rather than shifts: with A, B, C, D and D selected, SwapFields(3, 0) leaves D,
        ' B, C, A.
        If lvFields.SelectedItems.Count = 1 AndAlso lvFields.SelectedItems(0).Index > 0 Then
            SwapFields(lvFields.SelectedItems(0).Index, 0)
        End If
    End Sub

    Private Sub mnuMoveBottom_Click(sender As Object, e As EventArgs) Handles mnuMoveBottom.Click
        ' Bottom is also a swap: with A, B, C, D and A selected, the list becomes D, B, C, A.
        If lvFields.SelectedItems.Count = 1 AndAlso lvFields.SelectedItems(0).Index < lvFields.Items.Count - 1 Then
            SwapFields(lvFields.SelectedItems(0).Index, lvFields.Items.Count - 1)
        End If
    End Sub

    Private Sub lvFields_MouseDown(sender As Object, e As MouseEventArgs) Handles lvFields.MouseDown
        ' A right click opens the field menu at the pointer position inside lvFields.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            mnuField.Show(lvFields, e.X, e.Y)
        End If
    End Sub

    Private Sub lvFields_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles lvFields.ItemCheck
        Try
            ' When more than one item is selected, a check-box click is undone by restoring
            ' CurrentValue, so checks change only one field at a time; any error here is
            ' swallowed.
            If lvFields.SelectedItems.Count > 1 Then
                e.NewValue = e.CurrentValue
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub cmdAddTable_Click(sender As Object, e As EventArgs) Handles cmdAddTable.Click, AddToolStripMenuItem.Click
        AddTable()
    End Sub

    ''' <summary>
    ''' A new table gets defaults: XML storage, an inline schema, visibility in the output view, and
    ''' a connection string under the configuration data path token. The Now.Ticks suffix keeps
    ''' names from separate additions apart.
    ''' </summary>
    Private Sub AddTable()
        Dim drTable As DataRow = dsTableDataset.Tables("Table").NewRow
        drTable("Name") = "NewTable_" & Now.Ticks
        drTable("Display") = "New Table " & Now.Ticks
        drTable("ConnectionString") = "%%SPECIAL::CONFIGURATIONDATAPATH%%NewTable_" & Now.Ticks & ".xml"
        drTable("Databasename") = drTable("Name")
        drTable("AppendMethod") = Table.AppendMethods.InsertCreateNew
        drTable("StorageType") = Table.DataStoreType.XML
        drTable("CommandType") = CommandType.Text
        drTable("IdentityColumn") = ""
        drTable("SchemaStyle") = Table.SchemaStyle.Inline
        drTable("SchemaLocation") = ""
        drTable("ShownInOutputView") = True
        ' UseUTC is set only when the loaded Table schema has that column, so a schema without it
        ' raises no error.
        If drTable.Table.Columns.Contains("UseUTC") Then
            drTable("UseUTC") = True
        End If

        ' The row joins the dataset before its list item is created, and the item's Tag holds the
        ' row so later edits reach it.
        dsTableDataset.Tables("Table").Rows.Add(drTable)
        lvTable.Items.Add(drTable("Display")).Tag = drTable

    End Sub

    Private Sub lblTest_Click(sender As Object, e As EventArgs) Handles lblTest.Click
        If lvTable.SelectedItems.Count = 1 Then
            ' Only SQL storage can be tested, and the test uses the connection string as currently
            ' typed in the text box, not the value stored in the row.
            Dim strg As FenbeTro.Table.DataStoreType = CType(lvTable.SelectedItems(0).Tag, DataRow).Item("StorageType")
            Select Case strg
                Case FenbeTro.Table.DataStoreType.SQL
                    TestSQLConnection(txtConnectionString.Text)
                Case Else
                    MsgBox("Not a valid data-store type for test...", vbOKOnly)
            End Select
        End If
    End Sub

    Private Sub TestSQLConnection(ByVal sConnectionString As String)
        Dim sqlConn As SqlClient.SqlConnection = New SqlClient.SqlConnection
        sqlConn.ConnectionString = sConnectionString
        Try
            ' Success means only that Open returned; the connection is closed at once and nothing
            ' is queried.
            sqlConn.Open()
            sqlConn.Close()
            MsgBox("Connection Successful", MsgBoxStyle.Information, "Success")
        Catch ex As Exception
            MsgBox("Connection Failed: " & ex.Message, MsgBoxStyle.Exclamation, "Failed")
        End Try
    End Sub

    Private Sub mnuTableRelations_Click(sender As Object, e As EventArgs) Handles mnuTableRelations.Click
        If lvTable.SelectedItems.Count = 1 Then
            Dim frmR As New AdministrationTableRelation
            frmR.MdiParent = Me.MdiParent
            ' The relations form receives the data path, the selected item's text (which is the
            ' table's Display value) and the shared dataset.
            frmR.DisplayForm(sDataPath, lvTable.SelectedItems(0).Text, dsTableDataset)
        End If

    End Sub

    Private Sub AnnotationsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AnnotationsToolStripMenuItem.Click
        Dim frmA As New AdministrationTableAnnotations(sDataPath)
        frmA.MdiParent = Me.MdiParent
        frmA.Show()
    End Sub

    Private Sub mnuDiscoverSQL_Click(sender As Object, e As EventArgs) Handles mnuDiscoverSQL.Click
        ' Each click creates a new discovery window and subscribes to its TableSelected event, so
        ' the chosen table arrives in ImportDiscoveredTable_SQL.
        Dim sd As New SQLDiscovery()
        AddHandler sd.TableSelected, AddressOf ImportDiscoveredTable_SQL
        sd.Show()
    End Sub

    Private Sub mnuDiscoverXML_Click(sender As Object, e As EventArgs) Handles mnuDiscoverXML.Click
        ' Works like the SQL discovery, but the chosen table arrives in ImportDiscoveredTable_XML.
        Dim xd As New XMLDiscovery()
        AddHandler xd.TableSelected, AddressOf ImportDiscoveredTable_XML
        xd.Show()
    End Sub

    ''' <summary>
    ''' Receives OracleDiscovery's TableSelected event. dtFields holds one row per column, with the
    ''' name in column 0 and the Oracle type in column 1; that type is mapped to a .NET type name
    ''' through BeltadorOracleInterface.GetNETType.
    ''' </summary>
    Private Sub OracleTableImport(name As String, dtFields As DataTable, sConnectionString As String)
        Try

            Dim drTable As DataRow = dsTableDataset.Tables("Table").NewRow
            drTable("Name") = name
            drTable("DatabaseName") = name
            drTable("Display") = "Your Table is " & name
            drTable("StorageType") = Table.DataStoreType.Oracle
            drTable("IdentityColumn") = ""
            drTable("CommandType") = CommandType.Text
            drTable("AppendMethod") = Table.AppendMethods.InsertOnly
            drTable("ConnectionString") = sConnectionString
            drTable("ShownInOutputView") = False
            drTable("SchemaLocation") = ""
            drTable("SchemaStyle") = Table.SchemaStyle.None

            dsTableDataset.Tables("Table").Rows.Add(drTable)
            ' AcceptChanges commits every pending change in dsTableDataset, not just this row,
            ' before Table_Id is read to link the field rows.
            dsTableDataset.AcceptChanges()
            'add table to the list view
            Dim iID As Integer = drTable("Table_Id")
            'for each field
            For i As Integer = 0 To dtFields.Rows.Count - 1
                Dim drField As DataRow = dsTableDataset.Tables("Field").NewRow
                drField("Name") = dtFields.Rows(i)(0)
                ' Display inserts spaces at the camel-case boundaries of the column name.
                drField("Display") = Functions.AddSpacesToCamelCase(CType(dtFields.Rows(i)(0), String), True, False)
                drField("DataType") = FenbeTro.BeltadorOracleInterface.GetNETType(dtFields.Rows(i)(1))
                drField("Table_Id") = iID
                dsTableDataset.Tables("Field").Rows.Add(drField)
            Next
            Dim lvi As New ListViewItem(drTable("Display").ToString)
            lvi.Tag = drTable
            lvTable.Items.Add(lvi)

        Catch ex As Exception
            ' Any failure is shown with its stack trace, and rows added before it stay in the
            ' dataset.
            MsgBox(ex.Message & Environment.NewLine & ex.StackTrace)
        End Try
    End Sub

    Private Sub mnuDiscoverOracle_Click(sender As Object, e As EventArgs) Handles mnuDiscoverOracle.Click
        Dim sd As New OracleDiscovery()
        AddHandler sd.TableSelected, AddressOf OracleTableImport
        sd.Show()
    End Sub

    Private Sub lblDiscovery_MouseDown(sender As Object, e As MouseEventArgs) Handles lblDiscovery.MouseDown
        ' Any mouse button on the label opens the discovery menu.
        mnuDiscovery.Show(lblDiscovery, e.X, e.Y)
    End Sub

    ''' <summary>
    ''' Receives XMLDiscovery's TableSelected event. When sSchemaString names an external schema
    ''' location, SchemaStyle is None; when it is empty, the schema is expected inline.
    ''' </summary>
    Private Sub ImportDiscoveredTable_XML(ByVal dt As DataTable, sConnectionString As String, sSchemaString As String)

        Dim drTable As DataRow = dsTableDataset.Tables("Table").NewRow
        drTable("Name") = dt.TableName
        drTable("DatabaseName") = dt.TableName
        drTable("Display") = "Your Table is " & dt.TableName
        drTable("StorageType") = Table.DataStoreType.XML
        drTable("IdentityColumn") = ""
        drTable("CommandType") = CommandType.Text
        drTable("AppendMethod") = Table.AppendMethods.InsertOnly
        drTable("ConnectionString") = sConnectionString
        drTable("ShownInOutputView") = False
        drTable("SchemaLocation") = sSchemaString
        If sSchemaString <> "" Then
            drTable("SchemaStyle") = Table.SchemaStyle.None
        Else
            drTable("SchemaStyle") = Table.SchemaStyle.Inline
        End If

        ' The directory is upper-cased and given a trailing separator so it can match the
        ' configuration path regardless of case. For example, "c:\data\tags.xml" becomes
        ' "C:\DATA\".
        Dim sConnDirectory As String = Path.GetDirectoryName(sConnectionString).ToUpper
        If Not sConnDirectory.EndsWith(Path.DirectorySeparatorChar) Then sConnDirectory &= Path.DirectorySeparatorChar
        ' The directories match only if Configuration.ConfigurationDataPath itself ends with a
        ' separator, because only the connection directory is given one above.
        If sConnDirectory = Configuration.ConfigurationDataPath.ToUpper Then
            If (MsgBox("Would you like to replace '" & sConnDirectory & "' with the special path shortcut?", vbYesNo + vbQuestion, "Special Path Detected") = vbYes) Then
                ' On Yes, the folder part is replaced by the configuration path token, the same
                ' one AddTable uses; for example, "c:\data\tags.xml" becomes
                ' "%%SPECIAL::CONFIGURATIONDATAPATH%%tags.xml".
                drTable("ConnectionString") = "%%SPECIAL::CONFIGURATIONDATAPATH%%" & System.IO.Path.GetFileName(sConnectionString)
            End If
        End If

        dsTableDataset.Tables("Table").Rows.Add(drTable)
        dsTableDataset.AcceptChanges()
        'add table to the list view
        Dim iID As Integer = drTable("Table_Id")
        'for each field
        For i As Integer = 0 To dt.Columns.Count - 1
            Dim drField As DataRow = dsTableDataset.Tables("Field").NewRow
            drField("Name") = dt.Columns(i).ColumnName
            drField("Display") = Functions.AddSpacesToCamelCase(dt.Columns(i).ColumnName, True, False)
            ' DataType stores the full .NET type name, such as "System.Int32".
            drField("DataType") = dt.Columns(i).DataType.ToString
            drField("Table_Id") = iID
            dsTableDataset.Tables("Field").Rows.Add(drField)
        Next
        Dim lvi As New ListViewItem(drTable("Display").ToString)
        lvi.Tag = drTable
        lvTable.Items.Add(lvi)
    End Sub

    ''' <summary>
    ''' Receives SQLDiscovery's TableSelected event. Name is the store type's enum name followed by
    ''' the table name, so an SQL table "Orders" gets the Name "SQLOrders" while DatabaseName keeps
    ''' "Orders". The identity column and command type come from the discovery window.
    ''' </summary>
    Private Sub ImportDiscoveredTable_SQL(ByVal dt As DataTable, sIDCol As String, sConnectionString As String, iStoreType As Table.DataStoreType, iCommandType As CommandType)
        Dim drTable As DataRow = dsTableDataset.Tables("Table").NewRow
        drTable("Name") = iStoreType.ToString & dt.TableName
        drTable("DatabaseName") = dt.TableName
        drTable("Display") = "Your Table is " & dt.TableName
        drTable("StorageType") = iStoreType
        drTable("IdentityColumn") = sIDCol
        drTable("CommandType") = iCommandType
        drTable("AppendMethod") = Table.AppendMethods.InsertOnly
        drTable("ConnectionString") = sConnectionString
        drTable("ShownInOutputView") = False
        drTable("SchemaLocation") = ""
        drTable("SchemaStyle") = -1

        dsTableDataset.Tables("Table").Rows.Add(drTable)
        dsTableDataset.AcceptChanges()
        'add table to the list view
        Dim iID As Integer = drTable("Table_Id")
        'for each field
        For i As Integer = 0 To dt.Columns.Count - 1
            Dim drField As DataRow = dsTableDataset.Tables("Field").NewRow
            drField("Name") = dt.Columns(i).ColumnName
            ' Unlike the XML and Oracle imports, Display here uses the two-argument
            ' AddSpacesToCamelCase call.
            drField("Display") = Functions.AddSpacesToCamelCase(dt.Columns(i).ColumnName, True)
            drField("DataType") = dt.Columns(i).DataType.ToString
            drField("Table_Id") = iID
            dsTableDataset.Tables("Field").Rows.Add(drField)
        Next
        Dim lvi As New ListViewItem(drTable("Display").ToString)
        lvi.Tag = drTable
        lvTable.Items.Add(lvi)

    End Sub

    ''' <summary>
    ''' The check boxes in lvFields pick the table's identity column, with at most one field
    ''' checked. bChangingForm blocks the ItemChecked events raised when the loop below unchecks the
    ''' other fields. A table must be selected in lvTable.
    ''' </summary>
    Private Sub lvFields_ItemChecked(sender As Object, e As ItemCheckedEventArgs) Handles lvFields.ItemChecked
        If Not bChangingForm Then
            bChangingForm = True
            txtIdentity.Text = ""
            Dim drRow As DataRow = lvTable.SelectedItems(0).Tag
            ' XML tables keep no identity column, so IdentityColumn is cleared while the clicked
            ' check state is left as it is.
            If drRow.Item("StorageType") = Table.DataStoreType.XML Then
                drRow.Item("IdentityColumn") = ""
                bChangingForm = False
                Exit Sub
            End If
            ' For example, checking "OrderId" writes "OrderId" to the text box and to the row and
            ' then unchecks every other field; unchecking it again clears IdentityColumn.
            If e.Item.Checked Then
                txtIdentity.Text = CType(e.Item.Tag, DataRow).Item("Name")
                drRow.Item("IdentityColumn") = CType(e.Item.Tag, DataRow).Item("Name")
                For Each lvi As ListViewItem In lvFields.Items
                    If Not lvi Is e.Item Then
                        lvi.Checked = False
                    End If
                Next
            Else
                drRow.Item("IdentityColumn") = ""
            End If
            bChangingForm = False
        End If
    End Sub

    Private Sub txtIdentity_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtIdentity.KeyPress
        ' Typed keys are discarded, so txtIdentity changes only through the check boxes.
        e.Handled = True
    End Sub

    Private Sub lblImport_MouseDown(sender As Object, e As MouseEventArgs) Handles lblImport.MouseDown
        ShowTagMenu(sender, e)
    End Sub

    Private Sub DropAfterToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DropAfterToolStripMenuItem.Click
        ' Toggles the flag that ImportTagGroup reads and mirrors it in the menu's check mark.
        _DropAfterUnderscore = Not _DropAfterUnderscore
        DropAfterToolStripMenuItem.Checked = _DropAfterUnderscore
    End Sub

    ''' <summary>
    ''' Show Menu of Available Tag Groups to Import their Tags.
    ''' </summary>
    Private Sub ShowTagMenu(sender As Object, e As MouseEventArgs)
        ' sDataPath is joined without a separator, so it must already end with one.
        Dim xmlPath As String = sDataPath & "TagGroup.xml"

        Dim dsTagGroupsEx As New DataSet()
        ' Loading the schema first fixes the column types and creates the TAGGROUP table even when
        ' the file holds no groups, in which case the loop below runs zero times.
        dsTagGroupsEx.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?>" &
                                                      "<xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">" &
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
                                                      "  </xs:element>" &
                                                      "</xs:schema>"))
        dsTagGroupsEx.ReadXml(xmlPath)
        ' The submenu is rebuilt on every click, and clearing it first stops groups piling up.
        ' Each item's text is the group name that ImportTagGroup filters on.
        mnuTagGroups.DropDownItems.Clear()
        For i As Integer = 0 To dsTagGroupsEx.Tables("TAGGROUP").Rows.Count - 1
            Dim mnu As New ToolStripMenuItem(dsTagGroupsEx.Tables("TAGGROUP").Rows(i).Item("GroupName").ToString)
            AddHandler mnu.Click, AddressOf ImportTagGroup
            mnuTagGroups.DropDownItems.Add(mnu)
        Next
        mnuTaglist.Show(lblImport, e.X, e.Y)
    End Sub

    ''' <summary>
    ''' Adds each tag of the group clicked as a field of the selected table, typed from its tag
    ''' type. A name the table already has is skipped. With "Drop after `_`" on, a field is named
    ''' by the tag name up to its first underscore.
    ''' </summary>
    Private Sub ImportTagGroup(sender As Object, e As EventArgs)
        If lvTable.SelectedItems.Count <> 1 Then Exit Sub
        Dim drTable As DataRow = lvTable.SelectedItems(0).Tag
        ' Tags are read again from the tag file on every import.
        Dim dsTags As DataSet = Files.ReadDataSet(Files.TAG, Files.GetSchema(Files.TAG), sDataPath)
        ' Single quotes are doubled so a group name that contains one still forms a valid filter
        ' literal.
        For Each drTag As DataRow In dsTags.Tables("TAG").Select("GroupName='" & CType(sender, ToolStripMenuItem).Text.Replace("'", "''") & "'")
            Dim sName As String = drTag("Name").ToString
            ' For example, "Pump1_Speed" becomes "Pump1"; a later "Pump1_Temp" also yields "Pump1"
            ' and is skipped by the next check, because the first one has already been added.
            If _DropAfterUnderscore AndAlso sName.Contains("_") Then sName = sName.Substring(0, sName.IndexOf("_"))
            If dsTableDataset.Tables("Field").Select("Table_Id=" & drTable("Table_Id") & " AND Name='" & sName.Replace("'", "''") & "'").Length > 0 Then Continue For
            Dim drField As DataRow = dsTableDataset.Tables("Field").NewRow
            drField("Name") = sName
            drField("Display") = sName
            ' The tag's type is mapped to a .NET type, whose full name is stored as the field's
            ' DataType.
            drField("DataType") = AlveZa.Components.Tags.Tag.GetSystemTypeFromTagType(CType(drTag("TagType"), AlveZa.Components.Tags.Tag.Tag_Type)).ToString
            drField("Table_Id") = drTable("Table_Id")
            dsTableDataset.Tables("Field").Rows.Add(drField)
        Next
        ' SetFields runs once, after every new field row has been added.
        SetFields()
    End Sub

End Class
