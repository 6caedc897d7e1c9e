' Edits a watchdog configuration dataset made of rules, each with ordered locations, and each
' location with its own parameters, criteria and exceptions, linked by Rule_Id and Location_Id.
' DisplayForm takes the working dataset and the scan-item and table lookups, keeps a snapshot
' copy, fills the rule list and combos, then shows the form. Selection cascades: one selected rule
' fills the location list, one selected location fills the detail controls, parameters and
' criteria, and one selected parameter fills its editors. Every ListViewItem's Tag holds its
' DataRow, so edits go straight into the dataset, and the shared bFormChanging flag stops the
' change handlers from writing back while code is filling controls. Saving compares the dataset's
' XML with the snapshot, writes over HTTP or through a backup-writing helper, raises
' Watchdog_Dataset_Accepted and refreshes the snapshot.
Imports DataservAnalytics

Public Class AdministrationWatchdog
    ''' <summary>
    ''' Set to True while code fills or changes controls, so that ItemChecked, LocationDirty and
    ''' ParameterDirty do not copy half-loaded control values into the rows; each place that sets it
    ''' puts it back to False afterwards.
    ''' </summary>
    Private bFormChanging As Boolean = False

    ''' <summary>
    ''' The dataset handed to DisplayForm, not a copy, so every edit made through the Tag rows
    ''' changes the caller's dataset object at once.
    ''' </summary>
    Private dsWatchdog As DataSet
    ''' <summary>
    ''' Copy taken on display and after each successful save; comparing its GetXml with dsWatchdog's
    ''' is the only test for unsaved changes.
    ''' </summary>
    Private dsWatchdog_Original As DataSet
    ''' <summary>
    ''' A value starting with "HTTP" in any case is treated as an engine URL; anything else is
    ''' passed to WriteDatasetWithBackup together with the file name Watchdog.xml.
    ''' </summary>
    Private sDataPath As String = ""
    ''' <summary>
    ''' Read only by SetScanItemCombo, from its "ScanItem" table with Name and Type columns.
    ''' </summary>
    Private dsScanItems As DataSet
    ''' <summary>
    ''' Its "Table" table supplies the Display text and Name value for each cboTable entry.
    ''' </summary>
    Private dsTables As DataSet

    Private sRuleLabelValue As String = ""
    Private sCriterionLabelValue As String = "'"
    Private sExceptionLableValue As String = ""

    ''' <summary>
    ''' Raised only after a save succeeds, carrying the saved dataset and the path it was written
    ''' to.
    ''' </summary>
    Public Event Watchdog_Dataset_Accepted(e As Object, dsWatchdogDataset As DataSet, sDataPath As String)

    ''' <summary>
    ''' The Object value is put into a String field, so it goes through an implicit string
    ''' conversion. SaveData chooses its route from this value, so it has to be set before saving.
    ''' </summary>
    Public Property DataPath As Object
        Get
            Return sDataPath
        End Get
        Set(value As Object)
            sDataPath = value
        End Set
    End Property

    ''' <summary>
    ''' Offers to save only when the XML differs from the snapshot. The close goes ahead whatever
    ''' the answer or the save result, and the edited rows stay in the caller's dataset object
    ''' either way.
    ''' </summary>
    Private Sub AdministrationWatchdog_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If dsWatchdog.GetXml <> dsWatchdog_Original.GetXml Then
            If MsgBox("There are unsaved Watchdog Configuration changes, save now?", MsgBoxStyle.Information Or MsgBoxStyle.YesNo, "Watchdog Administration") = MsgBoxResult.Yes Then
                SaveData()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Does nothing when the dataset's XML matches the snapshot. The snapshot is refreshed and the
    ''' event raised only on the success paths, so a failed save keeps the changes counted as
    ''' unsaved.
    ''' </summary>
    Private Sub SaveData()
        If dsWatchdog.GetXml <> dsWatchdog_Original.GetXml Then
            If sDataPath.ToUpper.StartsWith("HTTP") Then
                Dim dataUri As New Uri(sDataPath)
                Dim sServer As String = dataUri.Host
                Dim sPort As String = dataUri.Port
                ' The engine receives the dataset as a BeltaDorFile named Watchdog.xml and
                ' serialised to Base64 inside the PutFile query, so it is first written to a
                ' temporary file.
                Dim sFileName As String = System.IO.Path.GetTempFileName
                dsWatchdog.WriteXml(sFileName)
                Dim dsFile As New BeltaDorFile(sFileName)
                dsFile.Name = "Watchdog.xml"
                Dim dsResponse As New DataSet
                Try
                    ' The engine's reply is read into dsResponse. A ResponseStatus of 1 in its
                    ' first row counts as accepted, and any other value shows that row's
                    ' ObjectData as the failure text.
                    dsResponse.ReadBeltadorEngineXML(sServer, sPort, "PutFile?File=" & [Global].Functions.SerializeToBase64(dsFile), 0)
                    If dsResponse.Tables(0).Rows(0)("ResponseStatus") = 1 Then
                        ' The event fires before the snapshot is replaced, so listeners receive
                        ' the new dataset while dsWatchdog_Original still holds the earlier state.
                        RaiseEvent Watchdog_Dataset_Accepted(Me, dsWatchdog, sDataPath)
                        dsWatchdog_Original = dsWatchdog.Copy
                    Else
                        MsgBox("Failed to write Table Dataset: " & dsResponse.Tables(0).Rows(0)("ObjectData"), MsgBoxStyle.Exclamation, "Write Failure")
                    End If
                Catch ex As Exception
                    ' Any exception lands here, including a reply with no table or row, and it
                    ' leaves the snapshot untouched.
                    MsgBox("Failed to write Table Dataset: " & ex.Message, MsgBoxStyle.Exclamation, "Write Failure")
                End Try
                ' The temporary file is removed after both success and failure. A failed delete is
                ' ignored so that it cannot turn a finished save into an error.
                Try
                    System.IO.File.Delete(sFileName)
                Catch ex As Exception
                End Try
            Else
                Try
                    ' Both the current and the original datasets are passed to the helper. If it
                    ' throws, the sub exits before the event and the snapshot refresh.
                    [Global].Functions.WriteDatasetWithBackup(sDataPath, "Watchdog.xml", dsWatchdog, dsWatchdog_Original)
                Catch ex As Exception
                    MsgBox("Operation Aborted, Error saving Watchdog Data: " & ex.Message & vbCrLf & vbCrLf & ex.StackTrace)
                    Exit Sub
                End Try
                RaiseEvent Watchdog_Dataset_Accepted(Me, dsWatchdog, sDataPath)
                dsWatchdog_Original = dsWatchdog.Copy
            End If
        End If
    End Sub

    Private Sub AdministrationWatchdog_Load(sender As Object, e As EventArgs) Handles Me.Load
        Analytics.Instance.Form(Me.Text)
    End Sub

    ''' <summary>
    ''' This is the entry point that assigns the datasets every other member reads, so it must run
    ''' before the form is used. The snapshot is taken before any rows are bound to list items, so
    ''' the first comparison finds no change.
    ''' </summary>
    Public Overloads Sub DisplayForm(dsWatchdog As DataSet, dsScanItems As DataSet, dsTables As DataSet)
        Me.dsWatchdog = dsWatchdog
        dsWatchdog_Original = dsWatchdog.Copy
        Me.dsScanItems = dsScanItems
        Me.dsTables = dsTables
        sDataPath = sDataPath
        LoadRules()
        FillCombos()
        Me.Show()
    End Sub

    ''' <summary>
    ''' Appends one item per RULE row in table order without clearing lvRules first, so it relies on
    ''' running once per display.
    ''' </summary>
    Private Sub LoadRules()
        ' Checking the new items raises ItemChecked where the list already has its handle (Mono).
        bFormChanging = True
        For Each drRule As DataRow In dsWatchdog.Tables("RULE").Rows
            AddRuleToListView(drRule)
        Next
        bFormChanging = False
    End Sub

    Private Sub AddRuleToListView(drRule As DataRow)
        Dim lvItem As ListViewItem = lvRules.Items.Add(drRule.Item("Name"))
        ' An Active value of DBNull shows as unchecked, but the row itself stays DBNull until the
        ' user toggles the box.
        lvItem.Checked = IIf(drRule.Item("Active") Is DBNull.Value, False, drRule.Item("Active"))
        ' The Tag row is read back by lvRules_ItemChecked, lvRules_SelectedIndexChanged,
        ' DeleteRules and mnuAddLocation_Click.
        lvItem.Tag = drRule
    End Sub

    ''' <summary>
    ''' SetDataTypeCombo gets -1, which becomes the string "-1". It matches none of the five type
    ''' values, so the data-type combo starts with nothing selected.
    ''' </summary>
    Private Sub FillCombos()
        SetDataTypeCombo(-1)
        SetScanItemCombo("")
        SetTableCombo("")
    End Sub

    ''' <summary>
    ''' Rebuilds the table list. Each entry's Value is the table Name, which SetLocationDetails
    ''' matches against BeltadorTable and LocationDirty stores there. mnuAddLocation_Click reads
    ''' entry 0 as its default, so dsTables needs at least one row.
    ''' </summary>
    Private Sub SetTableCombo(sTable As String)
        cboTable.Items.Clear()
        cboTable.DisplayMember = "Display"
        cboTable.ValueMember = "Name"
        For Each drTable As DataRow In dsTables.Tables("Table").Rows
            Dim i As Integer = cboTable.Items.Add(New ObjectComboItem(drTable("Display"), drTable("Name")))
            If drTable.Item("Name") = sTable Then
                cboTable.SelectedIndex = i
            End If
        Next
    End Sub

    ''' <summary>
    ''' Offers only scan items whose Type is OUTGOING in any case, with the Name used as both
    ''' display and value. SetParameterDetails does the selecting afterwards.
    ''' </summary>
    Private Sub SetScanItemCombo(sScanItem As String)
        cboParmScanItem.Items.Clear()
        cboParmScanItem.DisplayMember = "Name"
        cboParmScanItem.ValueMember = "Name"
        For Each drScanItem As DataRow In dsScanItems.Tables("ScanItem").Rows
            ' ToString turns a DBNull Type into an empty string, so such rows are left out rather
            ' than throwing.
            If drScanItem("Type").ToString.ToUpper = "OUTGOING" Then
                cboParmScanItem.Items.Add(New ObjectComboItem(drScanItem("Name"), drScanItem("Name")))
            End If
        Next
    End Sub

    ''' <summary>
    ''' The label shown differs from the stored value: choosing "Integer" writes "System.Int32" into
    ''' DataType. If no Value equals sType, the combo keeps SelectedIndex -1 after the Clear.
    ''' </summary>
    Private Sub SetDataTypeCombo(sType As String)
        cboParmDataType.Items.Clear()
        cboParmDataType.DisplayMember = "Display"
        cboParmDataType.ValueMember = "Value"
        cboParmDataType.Items.Add(New ObjectComboItem("String", "System.String"))
        cboParmDataType.Items.Add(New ObjectComboItem("Integer", "System.Int32"))
        cboParmDataType.Items.Add(New ObjectComboItem("Real/Decimal", "System.Double"))
        cboParmDataType.Items.Add(New ObjectComboItem("True/False", "System.Boolean"))
        cboParmDataType.Items.Add(New ObjectComboItem("Date/Time", "System.DateTime"))
        For i As Integer = 0 To cboParmDataType.Items.Count - 1
            ' The first entry whose Value matches is selected.
            If CType(cboParmDataType.Items.Item(i), ObjectComboItem).Value = sType Then
                cboParmDataType.SelectedIndex = i
                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' Finds the item by reference identity between its Tag and the row, so it must be given the
    ''' same DataRow object that was stored. It also needs the TestPosition sub-item that
    ''' LoadLocations adds.
    ''' </summary>
    Private Sub UpdateLocationListViewItem(dr As DataRow)
        For Each lvi As ListViewItem In lvLocations.Items
            If lvi.Tag Is dr Then
                lvi.Text = dr("Display")
                lvi.SubItems(1).Text = dr("TestPosition")
                Exit For
            End If
        Next
    End Sub

    Private Sub UpdateParameterListViewItem(dr As DataRow)
        For Each lvi As ListViewItem In lvParameters.Items
            If lvi.Tag Is dr Then
                lvi.Text = dr("Display")
                lvi.SubItems(1).Text = dr("Name")
                ' Turns the stored Direction number back into the ParameterDirection member name,
                ' for example 1 becomes "Input" and 3 becomes "InputOutput".
                lvi.SubItems(2).Text = System.Enum.GetName(GetType(ParameterDirection), dr("Direction"))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Filters by rule and sorts by TestPosition, for example "Rule_Id=7" with "TestPosition ASC".
    ''' Clear drops the current selection, so callers reselect afterwards.
    ''' </summary>
    Private Sub LoadLocations(iRuleID As Integer)
        Dim drLocations() As DataRow = dsWatchdog.Tables("LOCATION").Select("Rule_Id=" & iRuleID.ToString, "TestPosition ASC")
        lvLocations.Items.Clear()
        For Each dr As DataRow In drLocations
            Dim lvItem As ListViewItem = lvLocations.Items.Add(dr("Name"))
            lvItem.SubItems.Add(dr("TestPosition"))
            lvItem.Tag = dr
        Next
    End Sub

    Private Sub LoadParameters(iLocationID As Integer)
    End Sub

    Private Sub LoadCriteria(iLocationID As Integer)

    End Sub

    Private Sub LoadExceptions(iLocationID As Integer)

    End Sub


#Region " Rules Tab "

    ''' <summary>
    ''' Writes the checkbox state into the row's Active column, except while items are being loaded.
    ''' </summary>
    Private Sub lvRules_ItemChecked(sender As Object, e As ItemCheckedEventArgs) Handles lvRules.ItemChecked
        If Not bFormChanging Then
            CType(e.Item.Tag, DataRow).Item("Active") = e.Item.Checked
        End If
    End Sub

    ''' <summary>
    ''' Exactly one selected rule enables the location list and adds its LOCATION rows in table
    ''' order, not sorted by TestPosition as LoadLocations does. No selection or several selected
    ''' rules clears and disables the list.
    ''' </summary>
    Private Sub lvRules_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvRules.SelectedIndexChanged
        If lvRules.SelectedItems.Count = 1 Then
            lvLocations.Enabled = True
            Dim drLocations() As DataRow = dsWatchdog.Tables("LOCATION").Select("Rule_Id=" & CType(lvRules.SelectedItems(0).Tag, DataRow).Item("Rule_Id"))
            For i As Integer = 0 To drLocations.Length - 1
                With lvLocations.Items.Add(drLocations(i)("Name"))
                    .SubItems.Add(drLocations(i).Item("TestPosition").ToString)
                    .Tag = drLocations(i)
                End With
            Next
        Else
            lvLocations.Items.Clear()
            lvLocations.Enabled = False
        End If
    End Sub

    Private Sub lvRules_MouseUp(sender As Object, e As MouseEventArgs) Handles lvRules.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' Delete is enabled only for a single selection, although DeleteRules removes every
            ' selected rule.
            mnuDeleteRule.Enabled = lvRules.SelectedItems.Count = 1
            mnuRules.Show(lvRules, e.Location)
        End If
    End Sub


#End Region

    Private Sub lvLocations_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvLocations.SelectedIndexChanged
        ' Filling the text boxes and cboTable raises their change events, and the flag stops
        ' LocationDirty from writing those partly filled values back to the row.
        bFormChanging = True
        If lvLocations.SelectedItems.Count = 1 Then
            SetLocationDetails(lvLocations.SelectedItems(0).Tag)
        Else
            DisableLocationDetails()
        End If
        bFormChanging = False
    End Sub

    Private Sub SetLocationDetails(dr As DataRow)
        txtLocationName.Enabled = True
        txtLocationName.Text = dr("Name")
        cboTable.Enabled = True
        ' Resetting to -1 first means a BeltadorTable with no matching entry shows blank instead
        ' of keeping the previous location's table.
        cboTable.SelectedIndex = -1
        For i As Integer = 0 To cboTable.Items.Count - 1
            If CType(cboTable.Items(i), ObjectComboItem).Value = dr("BeltadorTable") Then
                cboTable.SelectedIndex = i
                Exit For
            End If
        Next
        txtFieldList.Enabled = True
        txtFieldList.Text = dr.Item("FieldList")
        txtSortField.Text = dr.Item("SortField")
        txtSortField.Enabled = True
        cboSortDirection.Enabled = True
        ' Any value other than exactly "ASC" shows as the second entry. LocationDirty stores the
        ' chosen entry's text, so the combo's item text is what ends up in SortDirection.
        If dr.Item("SortDirection") = "ASC" Then
            cboSortDirection.SelectedIndex = 0
        Else
            cboSortDirection.SelectedIndex = 1
        End If

        lvParameters.Enabled = True
        ' The filter is built by concatenation, for example Location_Id 12 gives "Location_Id=12";
        ' the criteria query below is built the same way.
        Dim drParameters() As DataRow = dsWatchdog.Tables("PARAMETER").Select("Location_Id=" & dr.Item("Location_Id"))
        lvParameters.Items.Clear()
        For i As Integer = 0 To drParameters.Length - 1
            With lvParameters.Items.Add(drParameters(i).Item("Name").ToString)
                .SubItems.Add(System.Enum.GetName(GetType(ParameterDirection), drParameters(i).Item("Direction")))
                .Tag = drParameters(i)
            End With
        Next

        lvCriteria.Items.Clear()
        lvCriteria.Enabled = True
        Dim drCriterion() As DataRow = dsWatchdog.Tables("CRITERIA").Select("Location_Id=" & dr.Item("Location_Id"))
        For i As Integer = 0 To drCriterion.Length - 1
            With lvCriteria.Items.Add(drCriterion(i).Item("Criterion").ToString)
                .Tag = drCriterion(i)
            End With
        Next

        ' The exceptions list is emptied and left disabled for every location.
        lvExceptions.Items.Clear()
        lvExceptions.Enabled = False


    End Sub

    ''' <summary>
    ''' cboTable is only disabled here and keeps its items and current selection.
    ''' </summary>
    Private Sub DisableLocationDetails()
        txtLocationName.Enabled = False
        txtLocationName.Text = ""
        cboTable.Enabled = False
        txtFieldList.Enabled = False
        txtFieldList.Text = ""
        txtSortField.Text = ""
        txtSortField.Enabled = False
        cboSortDirection.Enabled = False
        lvParameters.Items.Clear()
        lvParameters.Enabled = False
        lvCriteria.Items.Clear()
        lvCriteria.Enabled = False
        lvExceptions.Items.Clear()
        lvExceptions.Enabled = False
    End Sub

    ''' <summary>
    ''' The three combos are disabled but keep whatever they had selected.
    ''' </summary>
    Private Sub DisableParameterDetails()
        txtParameterName.Text = ""
        txtParameterName.Enabled = False
        chkUsedInQuery.Checked = False
        chkUsedInQuery.Enabled = False
        cboParmScanItem.Enabled = False
        cboParmDirection.Enabled = False
        cboParmDataType.Enabled = False
    End Sub

    Private Sub SetParameterDetails(dr As DataRow)
        txtParameterName.Text = dr("Name")
        txtParameterName.Enabled = True
        cboParmScanItem.Enabled = True
        cboParmScanItem.DisplayMember = "Display"
        cboParmScanItem.ValueMember = "Value"
        ' Resetting to -1 first means a ScanItem that is not among the OUTGOING entries shows
        ' blank.
        cboParmScanItem.SelectedIndex = -1
        For i As Integer = 0 To cboParmScanItem.Items.Count - 1
            If CType(cboParmScanItem.Items(i), ObjectComboItem).Value = dr("ScanItem") Then
                cboParmScanItem.SelectedIndex = i
                Exit For
            End If
        Next
        cboParmDirection.Enabled = True
        [Global].Functions.FillEnumCombo(cboParmDirection, New ParameterDirection, dr("Direction"))
        cboParmDataType.Enabled = True
        ' Rebuilds the type list and selects the entry whose Value equals the stored DataType.
        SetDataTypeCombo(dr("DataType"))
        ' A DBNull UsedInQuery is set to True in the row itself. Just selecting such a parameter
        ' therefore changes the dataset, and the change counts as unsaved at close.
        If dr("UsedInQuery") IsNot DBNull.Value Then
            chkUsedInQuery.Checked = dr("UsedInQuery")
        Else
            dr("UsedInQuery") = True
            chkUsedInQuery.Checked = True
        End If

    End Sub


#Region " Parameters Tab "

    Private Sub lvParameters_ItemSelectionChanged(sender As Object, e As ListViewItemSelectionChangedEventArgs) Handles lvParameters.ItemSelectionChanged
    End Sub

    Private Sub lvParameters_MouseUp(sender As Object, e As MouseEventArgs) Handles lvParameters.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Right Then
            mnuDeleteParameter.Enabled = lvParameters.SelectedItems.Count = 1
            mnuParameter.Show(lvParameters, e.Location)
        End If
    End Sub

#End Region
    Private Sub lvParameters_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvParameters.SelectedIndexChanged
        ' The same guard as for locations, so loading the editors does not fire ParameterDirty
        ' writes.
        bFormChanging = True
        If lvParameters.SelectedItems.Count = 1 Then
            SetParameterDetails(lvParameters.SelectedItems(0).Tag)
        Else
            DisableParameterDetails()
        End If
        bFormChanging = False
    End Sub

#Region " Criteria Tab "

    Private Sub lvCriteria_AfterLabelEdit(sender As Object, e As LabelEditEventArgs) Handles lvCriteria.AfterLabelEdit
        ' Label is Nothing when the edit is cancelled, and the row is then left unchanged;
        ' otherwise the new text is stored in Criterion.
        If e.Label Is Nothing Then Exit Sub
        CType(lvCriteria.Items(e.Item).Tag, DataRow)("Criterion") = e.Label
    End Sub

    Private Sub lvCriteria_MouseUp(sender As Object, e As MouseEventArgs) Handles lvCriteria.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Right Then
            mnuDeleteCriterion.Enabled = lvCriteria.SelectedItems.Count = 1
            mnuCriteria.Show(lvCriteria, e.Location)
        End If
    End Sub

    Private Sub lvCriteria_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvCriteria.SelectedIndexChanged

    End Sub


#End Region

#Region " Location Tab "

    ''' <summary>
    ''' Any of the five controls changing rewrites every location field from the controls, not only
    ''' the one that changed. It reads the first selected location, and the detail controls are
    ''' enabled only through SetLocationDetails.
    ''' </summary>
    Private Sub LocationDirty(sender As Object, e As EventArgs) Handles cboSortDirection.SelectedIndexChanged, txtFieldList.TextChanged, cboTable.SelectedIndexChanged, txtLocationName.TextChanged, txtSortField.TextChanged
        If Not bFormChanging Then
            Dim drLocation As DataRow = lvLocations.SelectedItems.Item(0).Tag
            drLocation.Item("Name") = txtLocationName.Text
            ' A combo with no selection leaves the stored value as it was.
            If cboTable.SelectedIndex >= 0 Then
                drLocation.Item("BeltadorTable") = CType(cboTable.SelectedItem, ObjectComboItem).Value
            End If
            drLocation.Item("FieldList") = txtFieldList.Text
            drLocation.Item("SortField") = txtSortField.Text
            If cboSortDirection.SelectedIndex >= 0 Then
                drLocation.Item("SortDirection") = cboSortDirection.SelectedItem.ToString
            End If
            ' Only the name column is refreshed; TestPosition is not touched here.
            lvLocations.SelectedItems.Item(0).SubItems.Item(0).Text = drLocation.Item("Name")
        End If
    End Sub


#End Region

#Region " Parameter Tab "

    ''' <summary>
    ''' Each combo is read in its own Try, so a failed cast or assignment for one field is silently
    ''' skipped and the remaining fields are still written. Direction is cast to ComboItem because
    ''' FillEnumCombo filled that combo.
    ''' </summary>
    Private Sub ParameterDirty(sender As Object, e As EventArgs) Handles cboParmDirection.SelectedIndexChanged, cboParmScanItem.SelectedIndexChanged, cboParmDataType.SelectedIndexChanged, chkUsedInQuery.CheckedChanged, txtParameterName.TextChanged
        If Not bFormChanging Then
            If lvParameters.SelectedItems.Count > 0 Then
                Dim drParameter As DataRow = lvParameters.SelectedItems(0).Tag
                drParameter.Item("Name") = txtParameterName.Text
                Try
                    If cboParmScanItem.SelectedIndex >= 0 Then
                        drParameter.Item("ScanItem") = CType(cboParmScanItem.SelectedItem, ObjectComboItem).Value
                    End If
                Catch ex As Exception
                End Try
                Try
                    If cboParmDirection.SelectedIndex >= 0 Then
                        drParameter.Item("Direction") = CType(cboParmDirection.SelectedItem, ComboItem).Value
                    End If
                Catch ex As Exception
                End Try
                Try
                    If cboParmDataType.SelectedIndex >= 0 Then
                        drParameter.Item("DataType") = CType(cboParmDataType.SelectedItem, ObjectComboItem).Value
                    End If
                Catch ex As Exception

                End Try
                drParameter.Item("UsedInQuery") = chkUsedInQuery.Checked
                lvParameters.SelectedItems(0).SubItems(0).Text = txtParameterName.Text
                ' Refreshes the name and direction columns from the values just written to the
                ' row.
                lvParameters.SelectedItems(0).SubItems(1).Text = System.Enum.GetName(GetType(ParameterDirection), drParameter.Item("Direction"))
            End If
        End If
    End Sub

#End Region

    Private Sub mnuNewRule_Click(sender As Object, e As EventArgs) Handles mnuNewRule.Click
        ' "Rule" and "RULE" reach the same table because DataSet table lookup falls back to a
        ' case-insensitive match when only one table matches.
        Dim drRule As DataRow = dsWatchdog.Tables("Rule").NewRow
        drRule.Item("Name") = InputBox("Enter new Rule Description")
        ' InputBox returns an empty string on Cancel, so cancelling or entering nothing leaves the
        ' new row unattached and adds nothing.
        If drRule.Item("Name") <> "" Then
            bFormChanging = True
            drRule.Item("Active") = True
            dsWatchdog.Tables("RULE").Rows.Add(drRule)
            Dim itemX As ListViewItem = lvRules.Items.Add(drRule.Item("Name"))
            itemX.Checked = True
            itemX.Tag = drRule
            ' Selecting the new item raises SelectedIndexChanged, which fills the location list
            ' for it.
            itemX.Selected = True
            bFormChanging = False
        End If
    End Sub

    Private Sub mnuDeleteRule_Click(sender As Object, e As EventArgs) Handles mnuDeleteRule.Click
        If lvRules.SelectedItems.Count > 0 Then
            DeleteRules()
        End If
    End Sub

    Private Sub DeleteRules()
        ' Walking backward means removing an item does not shift the indexes of items still to be
        ' visited; the delete methods below use the same loop.
        For i As Integer = lvRules.Items.Count - 1 To 0 Step -1
            If lvRules.Items(i).Selected Then
                Dim drRule As DataRow = lvRules.Items(i).Tag
                dsWatchdog.Tables("RULE").Rows.Remove(drRule)
                lvRules.Items(i).Remove()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Needs exactly one selected rule. The new row takes that rule's Rule_Id, and its TestPosition
    ''' is one more than the current count, so with three locations it gets 4.
    ''' </summary>
    Private Sub mnuAddLocation_Click(sender As Object, e As EventArgs) Handles mnuAddLocation.Click
        If lvRules.SelectedItems.Count = 1 Then
            Dim drLocation As DataRow = dsWatchdog.Tables("Location").NewRow
            drLocation.Item("Rule_Id") = CType(lvRules.SelectedItems(0).Tag, DataRow).Item("Rule_Id")
            drLocation.Item("Name") = "Default Location"
            ' Uses the first table entry as the default, which requires cboTable to have at least
            ' one item.
            drLocation.Item("BeltadorTable") = CType(cboTable.Items.Item(0), ObjectComboItem).Value
            drLocation.Item("TestPosition") = lvLocations.Items.Count + 1
            drLocation.Item("FieldList") = "*"
            drLocation.Item("SortField") = ""
            drLocation.Item("SortDirection") = "ASC"
            dsWatchdog.Tables("Location").Rows.Add(drLocation)
            Dim itemX As ListViewItem = lvLocations.Items.Add(drLocation.Item("Name"))
            itemX.SubItems.Add(drLocation.Item("TestPosition"))
            itemX.Tag = drLocation
            ' Selecting the item raises lvLocations_SelectedIndexChanged, which loads its details
            ' into the editors.
            itemX.Selected = True
        Else
            MsgBox("Please select a Rule", MsgBoxStyle.Information, "Rule Configuration")
        End If
    End Sub

    Private Sub mnuDeleteLocation_Click(sender As Object, e As EventArgs) Handles mnuDeleteLocation.Click
        DeleteLocations()
    End Sub

    Private Sub DeleteLocations()
        For i As Integer = lvLocations.Items.Count - 1 To 0 Step -1
            If lvLocations.Items(i).Selected Then
                Dim drLocation As DataRow = lvLocations.Items(i).Tag
                dsWatchdog.Tables("LOCATION").Rows.Remove(drLocation)
                lvLocations.Items(i).Remove()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Swaps the selected location with the one above it by moving the numbers: positions 2 and 3
    ''' become 3 and 2. LoadLocations then re-sorts, and the moved row, now at iOtherIndex, is
    ''' selected again. This assumes neighbouring positions are consecutive.
    ''' </summary>
    Private Sub mnuLocationUp_Click(sender As Object, e As EventArgs) Handles mnuLocationUp.Click
        If lvLocations.SelectedItems.Count = 1 Then
            Dim itemX As ListViewItem = lvLocations.SelectedItems(0)
            If itemX.Index > 0 Then
                Dim iOtherIndex As Integer = itemX.Index - 1
                Dim drCurrent As DataRow = lvLocations.SelectedItems(0).Tag
                Dim drOther As DataRow = lvLocations.Items(iOtherIndex).Tag
                drCurrent.Item("TestPosition") = drCurrent.Item("TestPosition") - 1
                drOther.Item("TestPosition") = drOther.Item("TestPosition") + 1
                ' Relies on a rule being selected, which holds because the location list is
                ' enabled only while exactly one rule is selected.
                LoadLocations(CType(lvRules.SelectedItems(0).Tag, DataRow).Item("Rule_Id"))
                lvLocations.Items(iOtherIndex).Selected = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' The mirror of moving up: selected position 2 with a neighbour at 3 become 3 and 2, and the
    ''' moved row is reselected one place lower.
    ''' </summary>
    Private Sub mnuLocationDown_Click(sender As Object, e As EventArgs) Handles mnuLocationDown.Click
        If lvLocations.SelectedItems.Count = 1 Then
            Dim itemX As ListViewItem = lvLocations.SelectedItems(0)
            If itemX.Index < (lvLocations.Items.Count - 1) Then
                Dim iOtherIndex As Integer = itemX.Index + 1
                Dim drCurrent As DataRow = lvLocations.SelectedItems(0).Tag
                Dim drOther As DataRow = lvLocations.Items(iOtherIndex).Tag
                drOther.Item("TestPosition") = drOther.Item("TestPosition") - 1
                drCurrent.Item("TestPosition") = drCurrent.Item("TestPosition") + 1
                LoadLocations(CType(lvRules.SelectedItems(0).Tag, DataRow).Item("Rule_Id"))
                lvLocations.Items(iOtherIndex).Selected = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets only the selected row's number. Other locations keep theirs, so two rows can share a
    ''' position.
    ''' </summary>
    Private Sub mnuSetPosition_Click(sender As Object, e As EventArgs) Handles mnuSetPosition.Click
        If lvLocations.SelectedItems.Count = 1 Then
            Dim itemX As ListViewItem = lvLocations.SelectedItems(0)
            Dim drCurrent As DataRow = lvLocations.SelectedItems(0).Tag
            Dim sInput As String = InputBox("Enter new Test Postion", "Test Index", "1")
            If IsNumeric(sInput) Then
                ' IsNumeric also accepts decimals, and the conversion to Integer rounds them, so
                ' "2.6" becomes 3.
                Dim iNewLoc As Integer = sInput
                drCurrent.Item("TestPosition") = iNewLoc
                LoadLocations(CType(lvRules.SelectedItems(0).Tag, DataRow).Item("Rule_Id"))
            Else
                MsgBox("Location must be Numeric", MsgBoxStyle.Information, "Please enter a number")
            End If
        End If
    End Sub

    Private Sub mnuDeleteParameter_Click(sender As Object, e As EventArgs) Handles mnuDeleteParameter.Click
        DeleteParameters()

    End Sub
    Private Sub DeleteParameters()
        If lvParameters.SelectedItems.Count > 0 Then
            For i As Integer = lvParameters.Items.Count - 1 To 0 Step -1
                If lvParameters.Items(i).Selected Then
                    Dim drParameter As DataRow = lvParameters.Items(i).Tag
                    dsWatchdog.Tables("PARAMETER").Rows.Remove(drParameter)
                    lvParameters.Items(i).Remove()
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Needs exactly one selected location. The new parameter defaults to Input with an empty
    ''' ScanItem, and selecting it fills its editors, which also defaults UsedInQuery to True.
    ''' </summary>
    Private Sub mnuAddParameter_Click(sender As Object, e As EventArgs) Handles mnuAddParameter.Click
        If lvLocations.SelectedItems.Count = 1 Then
            Dim drParameter As DataRow = dsWatchdog.Tables("PARAMETER").NewRow
            drParameter.Item("Location_Id") = CType(lvLocations.SelectedItems(0).Tag, DataRow).Item("Location_Id")
            drParameter.Item("Name") = "DefaultParameter"
            drParameter.Item("ScanItem") = ""
            drParameter.Item("Direction") = ParameterDirection.Input
            drParameter.Item("DataType") = TypeCode.String
            dsWatchdog.Tables("PARAMETER").Rows.Add(drParameter)
            Dim itemX As ListViewItem = lvParameters.Items.Add(drParameter.Item("Name"))
            itemX.SubItems.Add(System.Enum.GetName(GetType(ParameterDirection), drParameter.Item("Direction")))
            itemX.Tag = drParameter
            itemX.Selected = True
        End If
    End Sub

    ''' <summary>
    ''' Each new criterion starts as "EXISTS" and is changed through label editing in lvCriteria.
    ''' </summary>
    Private Sub mnuNewCriterion_Click(sender As Object, e As EventArgs) Handles mnuNewCriterion.Click
        If lvLocations.SelectedItems.Count = 1 Then
            Dim drCriterion As DataRow = dsWatchdog.Tables("CRITERIA").NewRow
            drCriterion.Item("Location_Id") = CType(lvLocations.SelectedItems(0).Tag, DataRow).Item("Location_Id")
            drCriterion.Item("Criterion") = "EXISTS"
            dsWatchdog.Tables("CRITERIA").Rows.Add(drCriterion)
            With lvCriteria.Items.Add(drCriterion.Item("Criterion"))
                .Tag = drCriterion
            End With
        Else
            MsgBox("Please select a Location", MsgBoxStyle.Information, "Rule Configuration")
        End If
    End Sub

    Private Sub mnuDeleteCriterion_Click(sender As Object, e As EventArgs) Handles mnuDeleteCriterion.Click
        DeleteCriteria()
    End Sub

    ''' <summary>
    ''' Removes the selected CRITERIA rows together with their list items.
    ''' </summary>
    Private Sub DeleteCriteria()
        If lvCriteria.SelectedItems.Count > 0 Then
            For i As Integer = lvCriteria.Items.Count - 1 To 0 Step -1
                If lvCriteria.Items(i).Selected Then
                    Dim drCriteria As DataRow = lvCriteria.Items(i).Tag
                    dsWatchdog.Tables("CRITERIA").Rows.Remove(drCriteria)
                    lvCriteria.Items(i).Remove()
                End If
            Next
        End If
    End Sub

    Private Sub AddNewLocation(dr As DataRow)
    End Sub

    Private Sub AddNewRule(dr As DataRow)
        MsgBox("How we ad rule?")
    End Sub

    Private Sub lvExceptions_ItemSelectionChanged(sender As Object, e As ListViewItemSelectionChangedEventArgs) Handles lvExceptions.ItemSelectionChanged
        If e.IsSelected Then
        End If
    End Sub

    Private Sub lvExceptions_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvExceptions.SelectedIndexChanged

    End Sub

    Private Sub lvExceptions_MouseUp(sender As Object, e As MouseEventArgs) Handles lvExceptions.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Right Then
            mnuDeleteException.Enabled = lvExceptions.SelectedItems.Count = 1
            mnuException.Show(lvExceptions, e.Location)
        End If
    End Sub

    ''' <summary>
    ''' Removes the selected EXCEPTION rows together with their list items, walking backward like
    ''' the other delete methods.
    ''' </summary>
    Private Sub mnuDeleteException_Click(sender As Object, e As EventArgs) Handles mnuDeleteException.Click
        If lvExceptions.SelectedItems.Count > 0 Then
            For i As Integer = lvExceptions.Items.Count - 1 To 0 Step -1
                If lvExceptions.Items(i).Selected Then
                    Dim drException As DataRow = lvExceptions.Items(i).Tag
                    dsWatchdog.Tables("EXCEPTION").Rows.Remove(drException)
                    lvExceptions.Items(i).Remove()
                End If
            Next
        End If
    End Sub

    Private Sub mnuAddException_Click(sender As Object, e As EventArgs) Handles mnuAddException.Click
        MsgBox("Not Supported Yet.")
    End Sub

    ''' <summary>
    ''' Takes the same path as the close prompt without asking, and does nothing when the dataset
    ''' has not changed.
    ''' </summary>
    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        SaveData()
    End Sub
End Class
