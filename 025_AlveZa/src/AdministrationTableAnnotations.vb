''' <summary>
''' Edits annotation definitions kept in a DataSet read from DataPath. A second DataSet of tables
''' and their fields supplies the source table, lookup field, sort field and display-column choices.
''' Selecting a list item loads its row into the editor controls, and Save writes the controls back
''' to that row and then persists the whole DataSet. Switching rows, pressing New and closing the
''' form each compare the controls with the row and offer to save first. A copy of the annotations
''' as last loaded or saved lets saving and closing detect changes by comparing XML.
''' </summary>
Public Class AdministrationTableAnnotations
    ''' <summary>
    ''' A value starting with "HTTP" (in any case) makes SaveData send the file to a remote host;
    ''' any other value is written through the local backup writer.
    ''' </summary>
    Dim sDataPath As String
    Dim dsTableAnnotations As DataSet
    ''' <summary>
    ''' The snapshot that SaveData and closing compare against with GetXml. It is replaced by a
    ''' fresh Copy only after a successful save.
    ''' </summary>
    Dim dsTableAnnotations_Original As DataSet
    Dim dsTable As DataSet
    ''' <summary>
    ''' The row the editor controls currently show, or Nothing after a delete or when the list is
    ''' empty. The change checks and Save act on this row.
    ''' </summary>
    Dim workingRow As DataRow
    Private WithEvents _picker As AdministrationUniversalTagPicker
    Dim _source As Integer = 0

    Property DataPath As String
        Get
            Return sDataPath
        End Get
        Set(ByVal value As String)
            sDataPath = value
            ' Assigning the path reloads both DataSets and rebuilds the list and the source table
            ' choices, so the constructor must set it before the form is used.
            LoadData()
        End Set
    End Property

    Public Sub New(ByVal path As String)
        InitializeComponent()
        DataPath = path
    End Sub

    Private Sub LoadData()
        Try
            ' If this read fails, dsTableAnnotations keeps its earlier value (Nothing on first
            ' load), and RefreshListView then reports its own error.
            dsTableAnnotations = Files.ReadDataSet(Files.TABLEANNOTATIONS, Files.GetSchema(Files.TABLEANNOTATIONS), DataPath)
            dsTableAnnotations_Original = dsTableAnnotations.Copy
        Catch ex As Exception
            MessageBox.Show(String.Format("Error Loading Data. Message: {0}", ex.Message))
        End Try
        Try
            dsTable = Files.ReadDataSet(Files.TABLE, Files.GetSchema(Files.TABLE), DataPath)
        Catch ex As Exception
            MessageBox.Show("Error Loading Table.xml.")
        End Try
        RefreshListView()
        PopulateComboBoxes()
    End Sub

    ''' <summary>
    ''' previousName is the item to reselect after the rebuild. When it is blank, the currently
    ''' selected row's Name is used so the selection survives. With no match the first item is
    ''' selected, and with an empty list the editor controls are cleared.
    ''' </summary>
    Private Sub RefreshListView(Optional previousName As String = "")
        Try
            If lvAnnotations.SelectedItems.Count > 0 AndAlso String.IsNullOrWhiteSpace(previousName) AndAlso Not (lvAnnotations.SelectedItems(0).Tag Is Nothing) Then
                previousName = CType(lvAnnotations.SelectedItems(0).Tag, DataRow)("Name")
            End If
            ' With workingRow cleared, the selection set below loads the new row without comparing
            ' the controls against the row being replaced.
            workingRow = Nothing
            lvAnnotations.Items.Clear()
            If (dsTableAnnotations.Tables.Contains("ANNOTATION")) Then
                For Each row As DataRow In dsTableAnnotations.Tables("ANNOTATION").Rows
                    Dim item As New ListViewItem(row("Name").ToString)
                    item.Tag = row
                    lvAnnotations.Items.Add(item)
                    ' Reselection is an exact, case-sensitive match on Name.
                    If (row("Name").Equals(previousName)) Then
                        item.Selected = True
                    End If
                Next
                If lvAnnotations.SelectedItems.Count = 0 Then
                    If lvAnnotations.Items.Count > 0 Then
                        lvAnnotations.Items(0).Selected = True
                    Else
                        AnnotationNameTB.Text = ""
                        AnnotationDisplayTB.Text = ""
                        SourceDisplayColumnsLV.Items.Clear()
                        SourceLookupFieldCB.Items.Clear()
                        SourceSortFieldCB.Items.Clear()
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("Error Refreshing List View. Message: {0}", ex.Message))
        End Try
    End Sub

    Private Sub PopulateComboBoxes()
        Try
            For Each row As DataRow In dsTable.Tables("Table").Rows
                SourceTableCB.Items.Add(row("Name"))
            Next
        Catch ex As Exception
            MessageBox.Show(String.Format("Error Populating Comboboxes. Message: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' NewBtn_Click also calls this handler directly. Before loading the clicked row, it compares
    ''' every control with workingRow. For example, a row Name of "A" against the text "A2" counts
    ''' as a change, and the user is offered a save.
    ''' </summary>
    Private Sub lvAnnotations_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvAnnotations.SelectedIndexChanged
        Try
            If lvAnnotations.SelectedItems.Count > 0 Then
                If Not workingRow Is Nothing Then
                    With workingRow
                        Dim bChanged As Boolean = False
                        If AnnotationNameTB.Text <> .Item("Name") Then
                            bChanged = True
                        End If
                        If AnnotationDisplayTB.Text <> .Item("Display") Then
                            bChanged = True
                        End If
                        If SourceTableCB.SelectedItem <> .Item("SourceTable") Then
                            bChanged = True
                        End If
                        If SourceLookupFieldCB.SelectedItem <> .Item("SourceLookupField") Then
                            bChanged = True
                        End If
                        If SourceSortFieldCB.SelectedItem <> .Item("SourceSortField") Then
                            bChanged = True
                        End If
                        Dim selected As String = ";"
                        ' The checked columns are joined with ";" (checked Id and Date give
                        ' "Id;Date"), the same format SaveBtn_Click stores, so an unchanged
                        ' selection compares equal.
                        Dim UnionSelected As String = String.Join(selected, (From itm As ListViewItem In SourceDisplayColumnsLV.CheckedItems Select itm.Text).ToArray()).ToString
                        If UnionSelected <> .Item("SourceDisplayColumns") Then
                            bChanged = True
                        End If

                        If bChanged AndAlso MessageBox.Show("Current Row Has Unsaved Changes. Would You Like To Save?", "Unsaved Changes", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                            ' The clicked item's name is captured first because saving rebuilds
                            ' the list around the working row's name.
                            Dim nextName As String = lvAnnotations.SelectedItems(0).Text
                            SaveBtn_Click(Nothing, Nothing)
                            RefreshListView(nextName)
                        End If
                    End With
                End If


                ' The selected item's Tag holds the DataRow that RefreshListView attached to it.
                workingRow = lvAnnotations.SelectedItems(0).Tag
                With workingRow
                    AnnotationNameTB.Text = .Item("Name")
                    AnnotationDisplayTB.Text = .Item("Display")
                End With

                If Not workingRow Is Nothing Then
                    ' Setting SelectedIndex raises SourceTableCB_SelectedIndexChanged, which
                    ' reloads the field lists. If no name matches, the previous selection stays.
                    For intRow As Integer = 0 To SourceTableCB.Items.Count - 1
                        If SourceTableCB.Items(intRow).ToString.Equals(workingRow("SourceTable")) Then
                            SourceTableCB.SelectedIndex = intRow
                        End If
                    Next
                End If

                ' This runs again explicitly because SelectedIndexChanged does not fire when both
                ' rows use the same source table.
                PopulateSelectedItemInfo()
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("Error Changing Row. Message: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' The field lists are rebuilt from the Field rows whose Table_ID belongs to the table chosen
    ''' in SourceTableCB. The working row's stored lookup and sort fields are then reselected and
    ''' its stored display columns checked. If the table name is not found, the lists stay empty.
    ''' </summary>
    Private Sub PopulateSelectedItemInfo()
        If workingRow Is Nothing Then
            SourceDisplayColumnsLV.Items.Clear()
            SourceLookupFieldCB.Items.Clear()
            SourceSortFieldCB.Items.Clear()
            Exit Sub
        End If
        Try
            SourceDisplayColumnsLV.Items.Clear()
            SourceLookupFieldCB.Items.Clear()
            SourceSortFieldCB.Items.Clear()

            ' Single quotes are doubled for the Select filter, so O'Brien becomes Name='O''Brien'.
            Dim rows As DataRow() = dsTable.Tables("Table").Select(String.Format("Name='{0}'", Convert.ToString(SourceTableCB.SelectedItem).Replace("'", "''")))
            If rows.Count = 0 Then
                Exit Sub
            End If
            Dim tableID As Object = rows(0)("Table_ID")
            Dim fields As DataRow() = dsTable.Tables("Field").Select(String.Format("Table_ID={0}", tableID))
            Dim SourceList = {""}
            If Not workingRow Is Nothing Then
                ' Splitting on ";" drops empty entries, so "Id;;Date" yields Id and Date.
                SourceList = workingRow("SourceDisplayColumns").ToString.Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries)
            End If

            For Each r As DataRow In fields
                SourceLookupFieldCB.Items.Add(r("Name"))
                SourceSortFieldCB.Items.Add(r("Name"))
                SourceDisplayColumnsLV.Items.Add(r("Name"))
                If Not workingRow Is Nothing Then
                    If r("Name").Equals(workingRow("SourceLookupField")) Then
                        SourceLookupFieldCB.SelectedIndex = SourceLookupFieldCB.Items.Count - 1
                    End If
                    If SourceList.Contains(r("Name")) Then
                        SourceDisplayColumnsLV.Items(SourceDisplayColumnsLV.Items.Count - 1).Checked = True
                    End If
                    If r("Name").Equals(workingRow("SourceSortField")) Then
                        SourceSortFieldCB.SelectedIndex = SourceSortFieldCB.Items.Count - 1
                    End If
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    Private Sub DeleteBtn_Click(sender As Object, e As EventArgs) Handles DeleteBtn.Click
        Try
            If lvAnnotations.SelectedItems.Count > 0 Then
                ' Delete followed by AcceptChanges removes the row from Rows at once. The change
                ' exists only in memory until SaveData runs.
                CType(lvAnnotations.SelectedItems(0).Tag, DataRow).Delete()
                ' The Tag is cleared so RefreshListView does not read Name from the deleted row.
                lvAnnotations.SelectedItems(0).Tag = Nothing
                dsTableAnnotations.Tables("ANNOTATION").AcceptChanges()
                workingRow = Nothing
                RefreshListView()
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("Error Deleting New Row. Message: {0}", ex.Message))
        End Try
    End Sub

    Private Sub NewBtn_Click(sender As Object, e As EventArgs) Handles NewBtn.Click
        Try
            ' The current row is checked as on a row switch, so its unsaved edits are offered for
            ' saving before the new row replaces it.
            lvAnnotations_SelectedIndexChanged(lvAnnotations, EventArgs.Empty)
            workingRow = dsTableAnnotations.Tables("ANNOTATION").NewRow
            ' Every column starts as a single space, so none holds DBNull when the change checks
            ' compare it as text.
            For Each column As DataColumn In dsTableAnnotations.Tables("ANNOTATION").Columns
                workingRow(column.ColumnName) = " "
            Next
            ' The GUID suffix makes the name unique, so RefreshListView can reselect the new row
            ' by name.
            workingRow("Name") = String.Format("NewAnnotation_{0}", Guid.NewGuid().ToString)
            dsTableAnnotations.Tables("ANNOTATION").Rows.Add(workingRow)
            RefreshListView(workingRow("Name"))
        Catch ex As Exception
            MessageBox.Show(String.Format("Error Creating New Row. Message: {0}", ex.Message))
        End Try
    End Sub

    Private Sub SaveBtn_Click(sender As Object, e As EventArgs) Handles SaveBtn.Click
        Try
            With workingRow
                .SetField("Name", AnnotationNameTB.Text.Trim)
                .SetField("Display", AnnotationDisplayTB.Text.Trim)
                ' A combo with no selection makes this Trim call fail. The error box is then
                ' shown, and the fields above are already written.
                .SetField("SourceTable", SourceTableCB.SelectedItem.Trim)
                .SetField("SourceLookupField", SourceLookupFieldCB.SelectedItem.Trim)
                .SetField("SourceSortField", SourceSortFieldCB.SelectedItem.Trim)
                Dim selected As String = ";"
                Dim UnionSelected As String = String.Join(selected, (From itm As ListViewItem In SourceDisplayColumnsLV.CheckedItems Select itm.Text).ToArray()).ToString
                .SetField("SourceDisplayColumns", UnionSelected.Trim)
                ' These values are fixed. Every save writes the same ones, whatever the controls
                ' show.
                .SetField("AnnotationTable", "BeltadorTableAnnotation")
                .SetField("AnnotationField", "Note")
                .SetField("AnnotationLookupField", "SourceIdentifier")
                .SetField("AnnotationSortField", "RunDate")
                .SetField("AnnotationSourceTableField", "SourceTable")
                .SetField("AnnotationNameField", "TableAnnotationName")
                ' SaveData persists the whole DataSet, not just this row, so earlier deletes and
                ' new rows are written too.
                SaveData()
                RefreshListView(.Item("Name"))
            End With
        Catch ex As Exception
            MessageBox.Show(String.Format("Error Saving Row. Message: {0}", ex.Message))
        End Try
    End Sub

    Private Sub DoneBtn_Click(sender As Object, e As EventArgs) Handles DoneBtn.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The row-level check matches the one done on a row switch. The XML comparison that follows
    ''' also catches deleted or new rows that were never saved. After a successful row save the
    ''' snapshot is already current, so the second prompt does not appear.
    ''' </summary>
    Private Sub Me_Closing(sender As Object, e As EventArgs) Handles Me.Closing
        Dim bChanged As Boolean = False
        If Not workingRow Is Nothing Then
            With workingRow
                If AnnotationNameTB.Text <> .Item("Name") Then
                    bChanged = True
                End If
                If AnnotationDisplayTB.Text <> .Item("Display") Then
                    bChanged = True
                End If
                If SourceTableCB.SelectedItem <> .Item("SourceTable") Then
                    bChanged = True
                End If
                If SourceLookupFieldCB.SelectedItem <> .Item("SourceLookupField") Then
                    bChanged = True
                End If
                If SourceSortFieldCB.SelectedItem <> .Item("SourceSortField") Then
                    bChanged = True
                End If
                Dim selected As String = ";"
                Dim UnionSelected As String = String.Join(selected, (From itm As ListViewItem In SourceDisplayColumnsLV.CheckedItems Select itm.Text).ToArray()).ToString
                If UnionSelected <> .Item("SourceDisplayColumns") Then
                    bChanged = True
                End If

                If bChanged AndAlso MessageBox.Show("Current Row Has Unsaved Changes. Would You Like To Save?", "Unsaved Changes", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                    SaveBtn_Click(Nothing, Nothing)
                End If
            End With
        End If

        ' The null test covers a failed initial load.
        If dsTableAnnotations IsNot Nothing AndAlso dsTableAnnotations.GetXml <> dsTableAnnotations_Original.GetXml Then
            If MessageBox.Show("Current Annotations File Has Not Been Saved. Would You Like To Save?", "Unsaved Changes", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                SaveData()
            End If
        End If
    End Sub

    Private Sub ShowPicker()
        ' An open picker is reused; a new one is created only when none exists or the old one is
        ' disposed or disposing.
        If _picker Is Nothing OrElse _picker.IsDisposed OrElse _picker.Disposing Then
            _picker = New AdministrationUniversalTagPicker
            _picker.DisplayForm(DataPath)
        End If
        _picker.Visible = True
    End Sub

    Private Sub SourceChanged(data As String) Handles _picker.OnSelection
        Select Case _source
            Case Else

        End Select
    End Sub

    ''' <summary>
    ''' Nothing is written when the XML matches the snapshot. For an HTTP path, the DataSet goes to
    ''' a temp file, which is wrapped under the annotations file name, Base64-serialized and sent as
    ''' a PutFile request to the URI's host and port. The snapshot advances only when ResponseStatus
    ''' is 1.
    ''' </summary>
    Private Sub SaveData()
        If dsTableAnnotations.GetXml <> dsTableAnnotations_Original.GetXml Then
            If sDataPath.ToUpper.StartsWith("HTTP") Then

                Dim uri = New Uri(sDataPath)
                Dim host As String = uri.Host
                Dim port As String = uri.Port
                Dim tempfile As String = System.IO.Path.GetTempFileName
                dsTableAnnotations.WriteXml(tempfile)
                Dim annotationsFile As New BeltaDorFile(tempfile)
                annotationsFile.Name = Files.TABLEANNOTATIONS
                Dim responseDS As New DataSet
                Try
                    responseDS.ReadBeltadorEngineXML(host, port, "PutFile?File=" + AlveZa.Global.Functions.SerializeToBase64(annotationsFile))
                    If responseDS.Tables(0).Rows(0)("ResponseStatus") = 1 Then 'good
                        dsTableAnnotations_Original = dsTableAnnotations.Copy
                    Else
                        MsgBox("Failed to write Table Annotations Dataset: " & responseDS.Tables(0).Rows(0)("ObjectData"), MsgBoxStyle.Exclamation, "Write Failure")
                    End If
                Catch ex As Exception
                    MsgBox("Failed to write Table Annotations Dataset: " & ex.Message, MsgBoxStyle.Exclamation, "Write Failure")
                End Try
                Try
                    ' The temp file is removed after both success and failure, and any error from
                    ' the delete is ignored.
                    System.IO.File.Delete(tempfile)
                Catch ex As Exception

                End Try
            Else
                Try
                    ' The writer receives both the current and the original DataSet. On an error
                    ' the snapshot is left unchanged, so the data still counts as unsaved.
                    Global.AlveZa.Global.Functions.WriteDatasetWithBackup(sDataPath, Files.TABLEANNOTATIONS, dsTableAnnotations, dsTableAnnotations_Original)
                Catch ex As Exception
                    MsgBox("Operation Aborted, Error saving Table Annotation Data: " & ex.Message & vbCrLf & vbCrLf & ex.StackTrace)
                    Exit Sub
                End Try
                dsTableAnnotations_Original = dsTableAnnotations.Copy
            End If
        End If
    End Sub

    Private Sub SourceTableCB_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SourceTableCB.SelectedIndexChanged
        ' Changing the source table reloads the field choices for the working row.
        PopulateSelectedItemInfo()
    End Sub

    Private Sub AdministrationTableAnnotations_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        DataservAnalytics.Analytics.Instance.Form(Me.Text)
    End Sub
End Class
