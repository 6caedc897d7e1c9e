' Edits the parent/child table relations kept in TableRelation.xml under a data path that is
' either a local folder or an HTTP address. DisplayForm loads the relations through a built-in
' schema, keeps a snapshot copy, fills the list views and shows the form. The table list dataset
' passed in supplies the table and field names and their display text. The add and delete handlers
' change dsRelations only in memory. Saving compares its XML with the snapshot, writes the file
' locally or sends it to the remote PutFile endpoint, then refreshes the snapshot and raises
' TableRelation_Dataset_Accepted; closing with unsaved changes offers to save first.
Imports System.IO
Imports AlveZa.[Global]


Public Class AdministrationTableRelation

    ''' <summary>
    ''' Raised after a save succeeds, with the saved relation dataset and the data path it was
    ''' written under.
    ''' </summary>
    Public Event TableRelation_Dataset_Accepted(ByVal sender As Object, ByVal dsTable As DataSet, ByVal sDataPath As String)

    ''' <summary>
    ''' Working relations: a TableRelation table (ParentTable, ChildTable) and a Field table
    ''' (ParentField, ChildField) linked by the TableRelation_Id column the DataSet creates for the
    ''' nested elements.
    ''' </summary>
    Private dsRelations As DataSet
    ''' <summary>
    ''' Snapshot of dsRelations as last loaded or saved; comparing the two GetXml strings is how
    ''' unsaved edits are detected.
    ''' </summary>
    Private dsRelations_Original As DataSet
    ''' <summary>
    ''' Table list from the caller, read through its "Table" and "Field" tables, which are joined on
    ''' Table_Id and carry Name and Display columns.
    ''' </summary>
    Private dsTables As DataSet

    ' --- Holds original string path for Table Relation Dataset ---
    Private sDataPath As String

    ''' <summary>
    ''' Must be called before the form is used: it sets the path and table list and builds
    ''' dsRelations, which every other handler relies on. sTableName is accepted but not read here.
    ''' </summary>
    Public Sub DisplayForm(ByVal sDataPath As String, ByVal sTableName As String, ByVal dsTableList As DataSet)
        Me.sDataPath = sDataPath

        ' --- Keep track of Table List Dataset. ---
        dsTables = dsTableList

        ' The schema fixes the shape before reading, so an empty or missing file still yields the
        ' TableRelation and Field tables that the lookups and Select calls below expect.
        Dim ioXMLSchema As New StringReader( _
                "<?xml version=""1.0"" encoding=""utf-8""?>" & _
                "<xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">" & _
                "  <xs:element name=""BeltaDorTableRelations"">" & _
                "    <xs:complexType>" & _
                "      <xs:sequence>" & _
                "        <xs:element maxOccurs=""unbounded"" name=""TableRelation"">" & _
                "          <xs:complexType>" & _
                "            <xs:sequence>" & _
                "              <xs:element name=""ParentTable"" type=""xs:string"" />" & _
                "              <xs:element name=""ChildTable"" type=""xs:string"" />" & _
                "              <xs:element name=""Field"">" & _
                "                <xs:complexType>" & _
                "                  <xs:sequence>" & _
                "                    <xs:element name=""ParentField"" type=""xs:string"" />" & _
                "                    <xs:element name=""ChildField"" type=""xs:string"" />" & _
                "                  </xs:sequence>" & _
                "                </xs:complexType>" & _
                "              </xs:element>" & _
                "            </xs:sequence>" & _
                "          </xs:complexType>" & _
                "        </xs:element>" & _
                "      </xs:sequence>" & _
                "    </xs:complexType>" & _
                "  </xs:element>" & _
                "</xs:schema>")

        dsRelations = New DataSet
        dsRelations.ReadXmlSchema(ioXMLSchema)

        Try
            ' The file name is appended directly, so the path must already end in a separator;
            ' "C:\Data\" gives "C:\Data\TableRelation.xml".
            dsRelations.ReadXml(sDataPath & "TableRelation.xml")
        Catch ex As Exception
            ' A remote path cannot be created locally, so a failed remote read closes the window
            ' instead of continuing with an empty list.
            If sDataPath.ToUpper.StartsWith("HTTP") Then
                MsgBox("Failed to load remote Table Relation Data, Window will close.", MsgBoxStyle.Exclamation, "File Load Failed")
                Close()
                Exit Sub
            End If
            ' For a local path, a read failure writes the empty schema-shaped dataset so the file
            ' exists from then on.
            dsRelations.WriteXml(sDataPath & "TableRelation.xml")
        End Try
        ' Taken after the load or first write, so a freshly created empty file counts as
        ' unchanged.
        dsRelations_Original = dsRelations.Copy

        ' --- Fill relations listview. ---
        FillRelations()

        Show()
    End Sub

    ''' <summary>
    ''' Shows one list row per Field row, so a TableRelation holding two field pairs appears twice,
    ''' once per pair. The same table rows are loaded into both the parent and child table lists.
    ''' </summary>
    Private Sub FillRelations()
        lvRelations.Items.Clear()

        For Each drRelation As DataRow In dsRelations.Tables("TableRelation").Rows
            ' Field rows belong to a relation through TableRelation_Id; the Select pulls only this
            ' relation's pairs.
            Dim drFields() As DataRow = dsRelations.Tables("Field").Select("TableRelation_Id=" & drRelation.Item("TableRelation_Id"))
            For x As Integer = 0 To drFields.Count - 1
                AddRelationToListView(drRelation, drFields(x))
            Next
        Next

        ' --- Display tables. ---
        For Each drTable As DataRow In dsTables.Tables("TABLE").Rows
            ' The Tag keeps the table's own row, so later matching uses the stored Name rather
            ' than the display text shown.
            lvChildTable.Items.Add(GetTableDisplayFromName(drTable.Item("Name"))).Tag = drTable
            lvParentTable.Items.Add(GetTableDisplayFromName(drTable.Item("Name"))).Tag = drTable
        Next

    End Sub

    Private Sub AddRelationToListView(ByVal drRelation As DataRow, ByVal drField As DataRow)
        Dim lviNew As ListViewItem = lvRelations.Items.Add(GetTableDisplayFromName(drRelation.Item("ParentTable")))
        lviNew.SubItems.Add(GetTableDisplayFromName(drRelation.Item("ChildTable")))
        lviNew.SubItems.Add(GetFieldDisplayFromName(drRelation.Item("ParentTable"), drField.Item("ParentField")))
        lviNew.SubItems.Add(GetFieldDisplayFromName(drRelation.Item("ChildTable"), drField.Item("ChildField")))
        ' Both rows are kept so selection can show the tables and fields, and deletion can remove
        ' the exact Field row and, when it is the last one, its TableRelation row.
        lviNew.Tag = New DoubleRow(drRelation, drField)
    End Sub

    ''' <summary>
    ''' Falls back to the raw name when no table row has that Name, so relations pointing at unknown
    ''' tables still display.
    ''' </summary>
    Private Function GetTableDisplayFromName(ByVal sTableName As String) As String
        Dim sReturn As String = sTableName

        ' --- Look up Display name for table. ---
        For Each dr As DataRow In dsTables.Tables("Table").Rows
            If dr.Item("Name") = sTableName Then
                sReturn = dr.Item("Display")
                Exit For
            End If
        Next

        Return sReturn
    End Function

    ''' <summary>
    ''' Finds the table row by name, then its field rows by Table_Id, and returns the field's
    ''' Display text. If either lookup fails, the field name itself comes back: for table "Orders"
    ''' with no field "Qty", the result is "Qty".
    ''' </summary>
    Private Function GetFieldDisplayFromName(ByVal sTableName As String, ByVal sFieldName As String) As String
        Dim sReturn As String = sFieldName

        Dim drCurrent() As DataRow

        ' --- Look up Display name for field. ---
        For Each dr As DataRow In dsTables.Tables("Table").Rows
            If dr.Item("Name") = sTableName Then
                drCurrent = dsTables.Tables("Field").Select("Table_Id=" & dr.Item("Table_Id"))
                For x As Integer = 0 To drCurrent.Count - 1
                    If drCurrent(x).Item("Name") = sFieldName Then
                        sReturn = drCurrent(x).Item("Display")
                        ' GoTo leaves both loops at once after a match.
                        GoTo DoneWithLookup
                    End If
                Next
                ' Only the first table row with a matching name is searched; an unmatched field
                ' stops the lookup here with the default name.
                GoTo DoneWithLookup
            End If
        Next
DoneWithLookup:

        Return sReturn
    End Function

    ''' <summary>
    ''' Does nothing when the XML matches the snapshot. Any failure leaves the snapshot untouched,
    ''' so the edits still count as unsaved.
    ''' </summary>
    Private Sub SaveData()
        ' --- Relations. ---
        If dsRelations.GetXml <> dsRelations_Original.GetXml Then

            If sDataPath.ToUpper.StartsWith("HTTP") Then
                ' Only scheme, host and port are taken from the path. The file is sent to the
                ' PutFile endpoint, with the serialized file in the query string.
                Dim uri As New System.Uri(sDataPath)
                Dim sHost As String = uri.Host
                Dim sPort As String = uri.Port
                ' The dataset goes through a temporary file because BeltaDorFile is built from a
                ' file path; Name sets the target file name on the server side.
                Dim sTempFile As String = IO.Path.GetTempFileName()

                dsRelations.WriteXml(sTempFile)

                Dim oBeltaDorFile As New BeltaDorFile(sTempFile)
                oBeltaDorFile.Name = "TableRelation.xml"

                ' The whole serialized file travels as the File query value, and the response is
                ' read as an XML dataset.
                Dim sURL As String = (uri.Scheme & "://" & sHost & ":" & sPort & "/PutFile?File=" & Functions.SerializeToBase64(oBeltaDorFile))
                Dim ds As New DataSet
                Try
                    ds.ReadXml(sURL)
                    ' A ResponseStatus of 1 in the first response row means the server wrote the
                    ' file; otherwise ObjectData carries the message shown.
                    If ds.Tables(0).Rows(0).Item("ResponseStatus") = 1 Then
                        ' --- File written. ---
                        RaiseEvent TableRelation_Dataset_Accepted(Me, dsRelations, sDataPath)
                        ' Refreshed only on success, which is what the closing handler checks to
                        ' decide whether the save worked.
                        dsRelations_Original = dsRelations.Copy
                    Else
                        MsgBox("Failed to write Table Relation Dataset: " & ds.Tables(0).Rows(0).Item("ObjectData"), MsgBoxStyle.Exclamation, "Write Failure")
                    End If
                Catch ex As Exception
                    MsgBox("Failed to write Table Relation Dataset: " & ex.Message, MsgBoxStyle.Exclamation, "Write Failure")
                End Try
                ' The temp file is removed whether or not the upload worked; a failed delete is
                ' ignored.
                Try
                    IO.File.Delete(sTempFile)
                Catch ex As Exception

                End Try
            Else
                Try
                    ' Receives both the new and the previous dataset; on any exception the save
                    ' stops before the snapshot is refreshed.
                    Functions.WriteDatasetWithBackup(sDataPath, "TableRelation.xml", dsRelations, dsRelations_Original)

                Catch ex As Exception
                    MsgBox("Operation Aborted, Error saving Table Relation Backup Data: " & ex.Message & vbCrLf & vbCrLf & ex.StackTrace)
                    Exit Sub
                End Try
                dsRelations_Original = dsRelations.Copy
                ' Raised only after a successful local write; the remote path raises it itself.
                RaiseEvent TableRelation_Dataset_Accepted(Me, dsRelations, sDataPath)
            End If
        End If
    End Sub

    Private Sub AdministrationTableRelation_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Cancel keeps the form open. No closes and drops the edits. Yes saves and then closes
        ' only when the save succeeds.
        If dsRelations.GetXml <> dsRelations_Original.GetXml Then
            Dim Result As MsgBoxResult
            Result = MsgBox("Table Relation information has changed, would you like to save now?", MsgBoxStyle.YesNoCancel, "Save Changes?")
            If Result = MsgBoxResult.Yes Then
                SaveData()
                ' SaveData gives no result, so an unchanged difference from the snapshot is taken
                ' as a failed save and the close is cancelled.
                If dsRelations.GetXml <> dsRelations_Original.GetXml Then e.Cancel = True
            ElseIf Result = MsgBoxResult.Cancel Then
                e.Cancel = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirrors a single selected relation into the four pickers. The tables are selected first
    ''' because selecting a table refills its field list, which the field loops then search.
    ''' </summary>
    Private Sub lvRelations_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvRelations.SelectedIndexChanged
        If lvRelations.SelectedItems.Count = 1 Then
            Dim bChildTable As Boolean = False
            Dim bParentTable As Boolean = False
            Dim bChildField As Boolean = False
            Dim bParentField As Boolean = False

            ' --- Select parent table and field. ---
            For x As Integer = 0 To lvParentTable.Items.Count - 1
                If CType(lvParentTable.Items(x).Tag, DataRow).Item("Name") = CType(lvRelations.SelectedItems(0).Tag, DoubleRow).Table.Item("ParentTable") Then
                    bParentTable = True
                    lvParentTable.Items(x).Selected = True
                    lvParentTable.Items(x).EnsureVisible()
                    Exit For
                End If
            Next

            ' --- Select child table and field. ---
            For x As Integer = 0 To lvChildTable.Items.Count - 1
                If CType(lvChildTable.Items(x).Tag, DataRow).Item("Name") = CType(lvRelations.SelectedItems(0).Tag, DoubleRow).Table.Item("ChildTable") Then
                    bChildTable = True
                    lvChildTable.Items(x).Selected = True
                    lvChildTable.Items(x).EnsureVisible()
                    Exit For
                End If
            Next x

            ' These loops only find a field if the matching table selection above refilled the
            ' field list; otherwise they search whatever list was last shown.
            For x As Integer = 0 To lvChildFields.Items.Count - 1
                If CType(lvChildFields.Items(x).Tag, DataRow).Item("Name") = CType(lvRelations.SelectedItems(0).Tag, DoubleRow).Field.Item("ChildField") Then
                    bChildField = True
                    lvChildFields.Items(x).Selected = True
                    lvChildFields.Items(x).EnsureVisible()
                    Exit For
                End If
            Next x
            For x As Integer = 0 To lvParentFields.Items.Count - 1
                If CType(lvParentFields.Items(x).Tag, DataRow).Item("Name") = CType(lvRelations.SelectedItems(0).Tag, DoubleRow).Field.Item("ParentField") Then
                    bParentField = True
                    lvParentFields.Items(x).Selected = True
                    lvParentFields.Items(x).EnsureVisible()
                    Exit For
                End If
            Next

            ' Any of the four not found, for example a table removed from the table list, produces
            ' the warning, but the relation is kept.
            If Not bParentTable OrElse Not bChildTable OrElse Not bParentField OrElse Not bChildField Then
                MsgBox("This relation contains unknown Tables or Fields.", MsgBoxStyle.Exclamation, "Relation Invalid")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Refills the parent field list from the selected table's Field rows, with each item tagged
    ''' with its field row for cmdAdd and selection matching.
    ''' </summary>
    Private Sub lvParentTable_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvParentTable.SelectedIndexChanged
        If lvParentTable.SelectedItems.Count = 1 Then
            ' --- Populate parent fields. ---
            Dim drTables() As DataRow = dsTables.Tables("Table").Select("Name='" & CType(lvParentTable.SelectedItems(0).Tag, DataRow).Item("Name") & "'")
            ' Reads drTables(0), so it expects the Name to match a row; Select returned that row
            ' from the same table list.
            Dim drFields() As DataRow = dsTables.Tables("Field").Select("Table_Id=" & drTables(0).Item("Table_Id"))

            ' --- Display field list. ---
            lvParentFields.Items.Clear()
            For x As Integer = 0 To drFields.Count - 1
                lvParentFields.Items.Add(GetFieldDisplayFromName(drTables(0).Item("Name"), drFields(x).Item("Name"))).Tag = drFields(x)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same as the parent handler, for the child side.
    ''' </summary>
    Private Sub lvChildTable_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvChildTable.SelectedIndexChanged
        If lvChildTable.SelectedItems.Count = 1 Then
            Dim drTables() As DataRow = dsTables.Tables("Table").Select("Name='" & CType(lvChildTable.SelectedItems(0).Tag, DataRow).Item("Name") & "'")
            Dim drFields() As DataRow = dsTables.Tables("Field").Select("Table_Id=" & drTables(0).Item("Table_Id"))

            ' --- Display field list. ---
            lvChildFields.Items.Clear()
            For x As Integer = 0 To drFields.Count - 1
                lvChildFields.Items.Add(GetFieldDisplayFromName(drTables(0).Item("Name"), drFields(x).Item("Name"))).Tag = drFields(x)
            Next
        End If
    End Sub

    ''' <summary>
    ''' The Delete key, the button and the menu item all remove the selected relations in the same
    ''' way.
    ''' </summary>
    Private Sub lvRelations_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvRelations.KeyUp
        If e.KeyCode = Keys.Delete Then
            If lvRelations.SelectedItems.Count > 0 Then
                DeleteRelations()
            End If
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If lvRelations.SelectedItems.Count > 0 Then
            DeleteRelations()
        End If
    End Sub

    ''' <summary>
    ''' Walks backwards so that removing an item does not shift the indexes still to be visited.
    ''' </summary>
    Private Sub DeleteRelations()
        For x As Integer = lvRelations.Items.Count - 1 To 0 Step -1
            If lvRelations.Items(x).Selected Then
                Dim TableRelation_Id As Integer = CType(lvRelations.Items(x).Tag, DoubleRow).Field.Item("TableRelation_Id")
                dsRelations.Tables("Field").Rows.Remove(CType(lvRelations.Items(x).Tag, DoubleRow).Field)
                ' The TableRelation row is removed only once no Field rows remain for its id;
                ' deleting one of two field pairs keeps the parent/child relation.
                If dsRelations.Tables("Field").Select("TableRelation_Id=" & TableRelation_Id.ToString).Length = 0 Then
                    dsRelations.Tables("TableRelation").Rows.Remove(CType(lvRelations.Items(x).Tag, DoubleRow).Table)
                End If
                lvRelations.Items(x).Remove()
            End If
        Next x
    End Sub

    Private Sub DeleteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteToolStripMenuItem.Click
        If lvRelations.SelectedItems.Count > 0 Then
            DeleteRelations()
        End If
    End Sub

    ''' <summary>
    ''' Requires exactly one selection in each of the four pickers. A new field pair is attached to
    ''' an existing relation for the same parent and child table, or to a new one.
    ''' </summary>
    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
        If lvParentFields.SelectedItems.Count = 1 AndAlso lvChildFields.SelectedItems.Count = 1 AndAlso lvParentTable.SelectedItems.Count = 1 AndAlso lvChildTable.SelectedItems.Count = 1 Then
            ' --- Check if the relation already exists. ---
            Dim drTable As DataRow = Nothing
            Dim drExistingTable() As DataRow = dsRelations.Tables("TableRelation").Select("ParentTable='" & CType(lvParentTable.SelectedItems(0).Tag, DataRow).Item("Name") & "' AND ChildTable='" & CType(lvChildTable.SelectedItems(0).Tag, DataRow).Item("Name") & "'")
            Dim drExistingField() As DataRow = Nothing
            ' When exactly one relation matches the table pair, its field pairs are checked for
            ' duplicates; with none, drExistingField stays Nothing and the pair is treated as new.
            If drExistingTable.Count = 1 Then
                drExistingField = dsRelations.Tables("Field").Select("TableRelation_Id=" & drExistingTable(0).Item("TableRelation_Id") & " AND ParentField='" & CType(lvParentFields.SelectedItems(0).Tag, DataRow).Item("Name") & "' AND ChildField='" & CType(lvChildFields.SelectedItems(0).Tag, DataRow).Item("Name") & "'")
            End If

            ' For example, with Orders→Lines already holding (Id, OrderId), adding (Id, OrderId)
            ' is rejected while (Code, OrderCode) adds a second Field row under the same relation.
            If drExistingField Is Nothing OrElse drExistingField.Length = 0 Then
                Dim iID As Integer = 0
                If drExistingTable Is Nothing OrElse drExistingTable.Length = 0 Then
                    ' --- Add the table relation. ---
                    Dim dr As DataRow
                    dr = dsRelations.Tables("TableRelation").NewRow
                    dr.Item("ParentTable") = CType(lvParentTable.SelectedItems(0).Tag, DataRow).Item("Name")
                    dr.Item("ChildTable") = CType(lvChildTable.SelectedItems(0).Tag, DataRow).Item("Name")
                    dsRelations.Tables("TableRelation").Rows.Add(dr)
                    dsRelations.AcceptChanges()
                    ' The id is read only after the row is added, since that is when the table
                    ' assigns it; the Field row below needs it to link to this relation.
                    iID = dr.Item("TableRelation_Id")
                    drTable = dr
                Else
                    iID = drExistingTable(0).Item("TableRelation_Id")
                    drTable = drExistingTable(0)
                End If

                Dim drField As DataRow
                drField = dsRelations.Tables("Field").NewRow
                drField.Item("TableRelation_Id") = iID
                drField.Item("ChildField") = CType(lvChildFields.SelectedItems(0).Tag, DataRow).Item("Name")
                drField.Item("ParentField") = CType(lvParentFields.SelectedItems(0).Tag, DataRow).Item("Name")
                dsRelations.Tables("Field").Rows.Add(drField)
                dsRelations.AcceptChanges()

                ' Only a list row is appended, not a full refill, so existing list items keep
                ' their tags.
                AddRelationToListView(drTable, drField)
            Else
                MsgBox("This relation already exists.", MsgBoxStyle.Information, "Selections Required")
            End If

        Else
            MsgBox("Please select a Parent Table, Child Table, Parent Field, and Child Field to add a new Relation.", MsgBoxStyle.Information, "Selections Required")
        End If
    End Sub

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        SaveData()
    End Sub

    ''' <summary>
    ''' Pairs a TableRelation row with one of its Field rows, stored in each relations list item's
    ''' Tag.
    ''' </summary>
    Private Class DoubleRow
        Private drTable As DataRow
        Private drField As DataRow

        Public ReadOnly Property Table() As DataRow
            Get
                Return drTable
            End Get
        End Property

        Public ReadOnly Property Field() As DataRow
            Get
                Return drField
            End Get
        End Property

        Public Sub New(ByVal theTableRow As DataRow, ByVal theFieldRow As DataRow)
            drTable = theTableRow
            drField = theFieldRow
        End Sub
    End Class

    ''' <summary>
    ''' Reports the form's caption to the analytics instance each time the form loads.
    ''' </summary>
    Private Sub AdministrationTableRelation_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' --- Report form display to analytics engine. ---
        DataservAnalytics.Analytics.Instance.Form(Me.Text)
    End Sub
End Class
