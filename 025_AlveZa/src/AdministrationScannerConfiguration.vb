' Lets an administrator edit a scanner configuration DataSet whose ScanItem rows are listed in
' lvItem and whose Validation rows, linked by ScanItem_Id, are listed in lvValidation for the
' selected item. Each ListViewItem keeps its DataRow in Tag, so the detail controls and the
' floating action combo write straight into the rows. The ScannerDataset setter keeps a copy as a
' baseline, and saving and closing compare the two by their XML to detect unsaved changes.
' SaveData writes either to an HTTP host through a PutFile request or to a local path with a
' backup, then refreshes the baseline and raises Scanner_Dataset_Accepted, which this form also
' handles to refresh its list.
Imports System.IO
Imports AlveZa.Global
Imports DataservAnalytics
Public Partial Class AdministrationScannerConfiguration
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Carries the accepted dataset and the path it was saved to.
    ''' </summary>
    Public Delegate Sub Scanner_Dataset_AcceptedEventHandler(ByVal sender As Object, ByVal dsScannerDataset As DataSet, ByVal sDataPath As String)
    Private sDataPath As String
    Private dsScannerDataset As DataSet
    ''' <summary>
    ''' Baseline snapshot for the GetXml comparisons that decide whether there are unsaved edits; it
    ''' is replaced only after a successful save.
    ''' </summary>
    Private dsScannerDataset_Original As DataSet
    ''' <summary>
    ''' True while SetItemDetails fills the controls, so UpdateForm ignores the change events that
    ''' filling raises; without it a half-filled form would be written back into the row.
    ''' </summary>
    Private bChangingForm As Boolean = False

    ''' <summary>
    ''' The single combo floated over the action column of the selected validation entry; Nothing
    ''' when none is shown.
    ''' </summary>
    Private cboAction As ComboBox = Nothing
    Private stopToolTip As ToolTip = Nothing

    Public Property DataPath As String
        Get
            Return sDataPath
        End Get
        Set(ByVal value As String)
            sDataPath = value
        End Set
    End Property

    Public Property ScannerDataset As DataSet
        Get
            Return dsScannerDataset
        End Get
        Set(ByVal value As DataSet)
            dsScannerDataset = value
            ' The value must not be Nothing, since Copy is called on it, and it must be set before
            ' Load, which reads its ScanItem table.
            dsScannerDataset_Original = dsScannerDataset.Copy()
        End Set
    End Property

    Public Event Scanner_Dataset_Accepted As Scanner_Dataset_AcceptedEventHandler
    ''' <summary>
    ''' Lets outside code raise the accepted event; because Load subscribes ProcessEvent, this form
    ''' refreshes its own list as well.
    ''' </summary>
    Public Sub RaiseDatasetEvent(ByVal sender As Object, ByVal dsScannerDataset As DataSet, ByVal sDataPath As String)
        RaiseEvent Scanner_Dataset_Accepted(sender, dsScannerDataset, sDataPath)
    End Sub

    ''' <summary>
    ''' Adopts the given dataset and path, then updates or appends a list entry for each ScanItem
    ''' row; entries whose rows are not in the new dataset are not removed here.
    ''' </summary>
    Private Sub ProcessEvent(ByVal sender As Object, ByVal dsScannerDataset As DataSet, ByVal sDataPath As String)
        Me.dsScannerDataset = dsScannerDataset
        Me.sDataPath = sDataPath
        For Each drScan In dsScannerDataset.Tables("ScanItem").Rows
            Me.SetItemRow(drScan)
        Next
    End Sub

    Private Sub AdministrationScannerConfiguration_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The full XML of every table is compared, so any difference in any row counts as unsaved.
        If dsScannerDataset.GetXml <> dsScannerDataset_Original.GetXml Then
            Dim lvtResult = MsgBox("Scanner configuration information has changed, would you like to save now?", MsgBoxStyle.YesNoCancel, "Save Changes?")
            Select Case lvtResult
                Case MsgBoxResult.Yes
                    SaveData()
                    ' SaveData replaces the baseline only on success, so XML that still differs
                    ' means the save failed and the form stays open.
                    If dsScannerDataset.GetXml <> dsScannerDataset_Original.GetXml Then e.Cancel = True
                Case MsgBoxResult.Cancel
                    e.Cancel = True
            End Select
        End If
    End Sub


    Private Sub AdministrationScannerConfiguration_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Reports the form title to Analytics before the list is filled.
        Analytics.Instance.Form(Me.Text)
        For Each drScan In dsScannerDataset.Tables("ScanItem").Rows
            Me.SetItemRow(drScan)
        Next
        ' Subscribed after the initial fill, so the event refreshes the list from then on.
        AddHandler Scanner_Dataset_Accepted, AddressOf ProcessEvent
    End Sub

    Private Sub NumbersOnly(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtLength.KeyPress
        ' Setting Handled suppresses the key; digits and control keys such as Backspace pass
        ' through.
        e.Handled = Not Char.IsNumber(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar)
    End Sub

    ''' <summary>
    ''' Finds the list entry whose Tag is this very row (reference identity) and updates it, or
    ''' appends a new one, so repeated calls for one row keep a single entry.
    ''' </summary>
    Private Sub SetItemRow(ByVal dr As DataRow)
        Dim lvi As ListViewItem = Nothing
        For Each l As ListViewItem In Me.lvItem.Items
            If CType(l.Tag, DataRow) Is dr Then
                lvi = l
                Exit For
            End If
        Next
        If lvi Is Nothing Then
            ' Columns are Name, Display, Type; UpdateForm writes back using the same sub-item
            ' indices.
            lvi = lvItem.Items.Add(dr.Item("Name"))
            lvi.SubItems.Add(dr.Item("Display"))
            lvi.SubItems.Add(dr.Item("Type"))
            lvi.Tag = dr
        Else
            lvi.SubItems(0).Text = dr.Item("Name")
            lvi.SubItems(1).Text = dr.Item("Display")
            lvi.SubItems(2).Text = dr.Item("Type")
        End If
    End Sub

    Private Sub lvItem_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvItem.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then
            mnuItem.Show(Me.lvItem, e.X, e.Y)
        End If
    End Sub

    Private Sub lvValidation_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvValidation.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then
            mnuValidation.Show(Me.lvValidation, e.X, e.Y)
        End If
    End Sub

    Private Sub lvItem_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvItem.SelectedIndexChanged
        ' The flag covers both branches, since either one changes controls that UpdateForm listens
        ' to.
        bChangingForm = True
        If lvItem.SelectedItems.Count = 1 Then
            Me.SetItemDetails()
        Else
            Me.DisableItemDetails()
        End If
        bChangingForm = False
    End Sub

    Private Sub SetItemDetails()
        ' Removes the action combo left over from the previously shown validation list.
        Me.KillTheCombo()
        Me.lvValidation.Enabled = True
        Me.txtName.Enabled = True
        Me.txtLength.Enabled = True
        Me.txtStart.Enabled = True
        Me.txtStop.Enabled = True
        Me.cboShowManual.Enabled = True
        Me.cboSource.Enabled = True
        Me.cboType.Enabled = True
        Me.cboSubstringType.Enabled = True
        Me.txtBranchCondition.Enabled = True
        Me.txtDisplay.Enabled = True

        Dim dr As DataRow = lvItem.SelectedItems(0).Tag
        Dim iScanID As Integer
        iScanID = dr.Item("ScanItem_Id")

        txtName.Text = dr.Item("Name")
        txtDisplay.Text = dr.Item("Display")
        txtLength.Text = dr.Item("Length")
        txtStart.Text = dr.Item("Start")
        txtStop.Text = dr.Item("Stop")
        ' A null EarlyScan is written back as False so the checkbox assignment does not fail on
        ' DBNull; this edits the dataset, so the XML comparison may then report a change.
        If dr.Item("EarlyScan") Is DBNull.Value Then
            dr.Item("EarlyScan") = False
        End If
        CheckBox1.Checked = dr.Item("EarlyScan")

        ' Rules belong to the item when their ScanItem_Id matches; the list is cleared by
        ' DisableItemDetails, not here.
        For Each drVal As DataRow In dsScannerDataset.Tables("Validation").Rows
            If drVal.Item("ScanItem_Id") = iScanID Then Me.SetValidationRow(drVal)
        Next

        ' Matches the row's Type against the combo entries; if none match, the previous selection
        ' stays.
        For i As Integer = 0 To cboType.Items.Count - 1
            If cboType.Items(i) = dr.Item("Type") Then
                cboType.SelectedIndex = i
                Exit For
            End If
        Next

        For i As Integer = 0 To cboShowManual.Items.Count - 1
            If CBool(cboShowManual.Items(i)) = dr.Item("ShowManual") Then
                cboShowManual.SelectedIndex = i
                Exit For
            End If
        Next

        ' cboSource is rebuilt each time: a blank entry, then the name of every Incoming or
        ' Conditional_Incoming item (case-insensitive), then the fixed OPID, Branch Item and
        ' Concatenation entries. For example, with incoming items A and B and Source "OPID", the
        ' entries are "", A, B, OPID, and index 3 is selected; an unmatched Source leaves the
        ' blank entry selected.
        cboSource.Items.Clear()
        cboSource.Items.Add("")
        cboSource.SelectedIndex = 0
        For i As Integer = 0 To dsScannerDataset.Tables("ScanItem").Rows.Count - 1
            If dsScannerDataset.Tables("ScanItem").Rows(i).Item("Type").ToString.ToUpper = "INCOMING" OrElse _
                dsScannerDataset.Tables("ScanItem").Rows(i).Item("Type").ToString.ToUpper = "CONDITIONAL_INCOMING" Then
                ' The selected item itself is listed when it is incoming, so it can name itself as
                ' its source.
                Dim iIndx As Integer = cboSource.Items.Add(dsScannerDataset.Tables("ScanItem").Rows(i).Item("Name"))
                If dsScannerDataset.Tables("ScanItem").Rows(i).Item("Name") = dr.Item("Source") Then
                    cboSource.SelectedIndex = iIndx
                End If
            End If
        Next

        Dim iSource As Integer

        iSource = cboSource.Items.Add("OPID")
        If dr.Item("Source") = "OPID" Then
            cboSource.SelectedIndex = iSource
        End If
        iSource = cboSource.Items.Add("Branch Item")
        If dr.Item("Source") = "Branch Item" Then
            cboSource.SelectedIndex = iSource
        End If
        iSource = cboSource.Items.Add("Concatenation")
        If dr.Item("Source") = "Concatenation" Then
            cboSource.SelectedIndex = iSource
        End If

        cboSubstringType.Items.Clear()

        ' A null SubstringType defaults to Fixed for Outgoing items and Delimeted for all others,
        ' and is stored in the row.
        If dr.Item("SubstringType") Is DBNull.Value Then
            dr.Item("SubstringType") = If(dr.Item("Type").ToString.ToUpper = "OUTGOING", ScanItem.ScanItemSubstringTypes.Fixed, ScanItem.ScanItemSubstringTypes.Delimeted)
        End If
        If dr.Item("BranchConditional") Is DBNull.Value Then
            txtBranchCondition.Text = ""
        Else
            txtBranchCondition.Text = dr.Item("BranchConditional")
        End If

        ' ChangeSubstringType reads cboSubstringType.SelectedItem, so this combo needs a selection
        ' before the next call.
        Functions.FillEnumCombo(cboSubstringType, New ScanItem.ScanItemSubstringTypes, dr.Item("SubstringType"))

        ChangeSubstringType()
    End Sub

    ''' <summary>
    ''' Same find-or-append pattern as SetItemRow; the columns are Rule, then Action.
    ''' </summary>
    Private Sub SetValidationRow(ByVal dr As DataRow)
        Dim lvi As ListViewItem = Nothing
        For Each l As ListViewItem In Me.lvValidation.Items
            If l.Tag Is dr Then
                lvi = l
                Exit For
            End If
        Next
        If lvi Is Nothing Then
            lvi = lvValidation.Items.Add(dr.Item("Rule"))
            ' Action is stored as an enum value; the cast shows its name.
            lvi.SubItems.Add(CType(dr.Item("Action"), ScanItemValidation.ValidationAction).ToString)
            lvi.Tag = dr
        Else
            lvi.SubItems(0).Text = dr.Item("Rule")
            lvi.SubItems(1).Text = CType(dr.Item("Action"), ScanItemValidation.ValidationAction).ToString
        End If
    End Sub


    ''' <summary>
    ''' Clears the text fields and disables the detail controls; the combos keep their last entries
    ''' and are only disabled.
    ''' </summary>
    Private Sub DisableItemDetails()

        Me.KillTheCombo()
        Me.lvValidation.Items.Clear()
        Me.lvValidation.Enabled = False

        txtName.Text = ""
        txtName.Enabled = False

        Me.txtBranchCondition.Text = ""
        Me.txtBranchCondition.Enabled = False

        txtLength.Text = ""
        txtLength.Enabled = False

        txtStart.Text = ""
        txtStart.Enabled = False

        txtStop.Text = ""
        txtStop.Enabled = False

        cboShowManual.Enabled = False

        cboSource.Enabled = False

        cboType.Enabled = False

        cboSubstringType.Enabled = False

    End Sub


    ''' <summary>
    ''' Any change in any detail control rewrites every field of the selected row from the controls,
    ''' not just the changed one.
    ''' </summary>
    Private Sub UpdateForm(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtName.TextChanged, txtStart.TextChanged, txtStop.TextChanged, _
        txtLength.TextChanged, cboSource.SelectedIndexChanged, cboSubstringType.SelectedIndexChanged, txtBranchCondition.TextChanged, _
        cboType.SelectedIndexChanged, cboShowManual.SelectedIndexChanged, txtDisplay.TextChanged, CheckBox1.CheckedChanged
        If Not bChangingForm AndAlso lvItem.SelectedItems.Count = 1 Then
            Dim dr As DataRow = lvItem.SelectedItems(0).Tag
            dr.Item("Name") = txtName.Text
            lvItem.SelectedItems(0).SubItems(0).Text = txtName.Text
            ' cboType, cboSource, cboShowManual and cboSubstringType each need a selected entry
            ' here, or the conversions fail.
            dr.Item("Type") = cboType.SelectedItem.ToString
            lvItem.SelectedItems(0).SubItems(1).Text = txtDisplay.Text
            lvItem.SelectedItems(0).SubItems(2).Text = dr.Item("Type")
            dr.Item("Source") = cboSource.SelectedItem.ToString
            dr.Item("Start") = txtStart.Text
            dr.Item("Stop") = txtStop.Text
            dr.Item("Length") = txtLength.Text
            ' ShowManual stores the Boolean conversion of the selected entry, the same conversion
            ' SetItemDetails uses to find it.
            dr.Item("ShowManual") = CBool(cboShowManual.SelectedItem)
            dr.Item("SubstringType") = CType(cboSubstringType.SelectedItem, ComboItem).Value
            dr.Item("BranchConditional") = txtBranchCondition.Text
            dr.Item("Display") = txtDisplay.Text
            dr.Item("EarlyScan") = CheckBox1.Checked


            ' Relabels the fields in case the substring type just changed.
            Me.ChangeSubstringType()

        End If
    End Sub

    ''' <summary>
    ''' Relabels the Start, Stop and Length fields for the selected substring type and enables only
    ''' those the type uses; LinkLabel1 is shown only for Delimeted and Fixed. Any other value
    ''' leaves the form as it is.
    ''' </summary>
    Private Sub ChangeSubstringType()
        Select Case CType(cboSubstringType.SelectedItem, ComboItem).Value
            Case ScanItem.ScanItemSubstringTypes.Delimeted, ScanItem.ScanItemSubstringTypes.Fixed
                Me.Label8.Text = "Start Index"
                Me.Label5.Text = "Stop Index"
                Me.Label7.Text = "Length"

                Me.txtStart.Enabled = True
                Me.txtStop.Enabled = True
                Me.txtLength.Enabled = True
                Me.LinkLabel1.Visible = True
            Case ScanItem.ScanItemSubstringTypes.DelimeterIndex
                Me.Label8.Text = "Delimeter"
                Me.Label5.Text = "Split Index"
                Me.Label7.Text = ""

                Me.txtStart.Enabled = True
                Me.txtStop.Enabled = True
                Me.txtLength.Enabled = False
                Me.LinkLabel1.Visible = False
            Case ScanItem.ScanItemSubstringTypes.Identifier
                Me.Label8.Text = "Identifier"
                Me.Label5.Text = ""
                Me.Label7.Text = ""

                Me.txtStart.Enabled = True
                Me.txtStop.Enabled = False
                Me.txtLength.Enabled = False
                Me.LinkLabel1.Visible = False
            Case ScanItem.ScanItemSubstringTypes.ConditionalConcatenation
                Me.Label8.Text = "Delimeter"
                Me.Label5.Text = "Split Index"
                Me.Label7.Text = ""

                Me.txtStart.Enabled = True
                Me.txtStop.Enabled = True
                Me.txtLength.Enabled = False
                Me.LinkLabel1.Visible = False
            Case ScanItem.ScanItemSubstringTypes.Regex
                Me.Label8.Text = "Pattern"
                Me.Label5.Text = "Match Index"
                Me.Label7.Text = ""

                Me.txtStart.Enabled = True
                Me.txtStop.Enabled = True
                Me.txtLength.Enabled = False
                Me.LinkLabel1.Visible = False
        End Select
    End Sub

    Private Sub lvValidation_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.LabelEditEventArgs) Handles lvValidation.AfterLabelEdit
        ' e.Label is Nothing when the edit is cancelled or the text is left unchanged; in that
        ' case the row is not touched. An empty rule is rejected: the cancelled edit keeps the
        ' item's text, which is not committed before this event.
        If String.IsNullOrEmpty(e.Label) Then
            e.CancelEdit = True
        Else
            ' e.Item is the index of the edited entry; its Tag holds the Validation row.
            Dim dr As DataRow = lvValidation.Items(e.Item).Tag
            dr.Item("Rule") = e.Label
        End If
    End Sub

    ''' <summary>
    ''' Builds a fresh combo on each selection, first dropping the old one, and places it as a child
    ''' of lvValidation over sub-item 1, raised 3 pixels.
    ''' </summary>
    Private Sub AddTheCombo()
        Me.KillTheCombo()
        cboAction = New ComboBox
        cboAction.DropDownStyle = ComboBoxStyle.DropDownList
        Call Functions.FillEnumCombo(cboAction, New ScanItemValidation.ValidationAction, CType(lvValidation.SelectedItems(0).Tag, DataRow).Item("Action"))
        Me.lvValidation.Controls.Add(cboAction)
        ' Attached after filling, so a selection made while filling does not reach
        ' SetCurrentAction.
        AddHandler cboAction.SelectedIndexChanged, AddressOf SetCurrentAction
        Dim oLoc As Point = Me.lvValidation.SelectedItems(0).SubItems(1).Bounds.Location
        oLoc.Y = oLoc.Y - 3
        cboAction.Location = oLoc
        cboAction.Size = Me.lvValidation.SelectedItems(0).SubItems(1).Bounds.Size
        cboAction.BringToFront()
    End Sub

    Private Sub SetCurrentAction(ByVal sender As Object, ByVal e As EventArgs)
        Dim cbo As ComboBox = DirectCast(sender, ComboBox)
        ' Writes the chosen enum value into the row, then refreshes the column text from the row.
        CType(lvValidation.SelectedItems(0).Tag, DataRow).Item("Action") = CType(cbo.SelectedItem, ComboItem).Value
        lvValidation.SelectedItems(0).SubItems(1).Text = CType(CType(lvValidation.SelectedItems(0).Tag, DataRow).Item("Action"), ScanItemValidation.ValidationAction).ToString
    End Sub

    ''' <summary>
    ''' Takes the combo out of the list and disposes of it.
    ''' </summary>
    Private Sub KillTheCombo()
        Try
            ' Remove runs before the Nothing check.
            Me.lvValidation.Controls.Remove(cboAction)
            If cboAction IsNot Nothing Then
                ' Detached before Dispose, so disposing cannot trigger a write through
                ' SetCurrentAction.
                RemoveHandler cboAction.SelectedIndexChanged, AddressOf SetCurrentAction
                cboAction.Dispose()
                cboAction = Nothing
            End If
        Catch ex As Exception
            'whatever... just catching invalid objects when there's no combo
        End Try
    End Sub

    ''' <summary>
    ''' With several entries selected, the current combo is left in place.
    ''' </summary>
    Private Sub lvValidation_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvValidation.SelectedIndexChanged
        'Add that SpecialComboBox
        If lvValidation.SelectedItems.Count = 0 Then
            Me.KillTheCombo()
        ElseIf lvValidation.SelectedItems.Count = 1 Then
            Me.AddTheCombo()
        End If
    End Sub

    Private Sub lvItem_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvItem.KeyUp
        If e.KeyCode = Keys.Delete Then
            Me.DeleteItems()
        End If
    End Sub

    Private Sub mnuDeleteItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDeleteItem.Click
        Me.DeleteItems()
    End Sub

    Private Sub DeleteItems()
        If lvItem.SelectedItems.Count > 0 Then
            ' Loops from the end because each removal shifts the indices of later entries; each
            ' row is removed from its table through the entry's Tag.
            For i As Integer = lvItem.Items.Count - 1 To 0 Step -1
                If lvItem.Items(i).Selected Then
                    Me.dsScannerDataset.Tables("ScanItem").Rows.Remove(lvItem.Items(i).Tag)
                    Me.lvItem.Items(i).Remove()
                End If
            Next
        End If
    End Sub

    Private Sub mnuDeleteRule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDeleteRule.Click
        Me.DeleteValidations()
    End Sub

    Private Sub lvValidation_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvValidation.KeyUp
        If e.KeyCode = Keys.Delete Then
            Me.DeleteValidations()
        End If
    End Sub

    Private Sub DeleteValidations()
        If lvValidation.SelectedItems.Count > 0 Then
            For i As Integer = lvValidation.Items.Count - 1 To 0 Step -1
                If lvValidation.Items(i).Selected Then
                    ' Same backward loop as DeleteItems, on the Validation table.
                    Me.dsScannerDataset.Tables("Validation").Rows.Remove(lvValidation.Items(i).Tag)
                    Me.lvValidation.Items(i).Remove()
                End If
            Next
        End If
    End Sub

    Private Sub mnuNewItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNewItem.Click
        Dim dr As DataRow = Me.dsScannerDataset.Tables("ScanItem").NewRow
        ' Ticks give a unique default, e.g. ScanItem_638000000000000000 shown as "Scan Item
        ' 638000000000000000"; the two calls to Now may give different tick values.
        dr.Item("Name") = "ScanItem_" & Now.Ticks
        dr.Item("Display") = "Scan Item " & Now.Ticks
        dr.Item("Type") = "Incoming"
        dr.Item("Source") = ""
        dr.Item("Start") = ""
        dr.Item("Stop") = ""
        dr.Item("Length") = ""
        dr.Item("ShowManual") = False
        dr.Item("EarlyScan") = False
        dsScannerDataset.Tables("ScanItem").Rows.Add(dr)
        ' AcceptChanges marks the new row unchanged, but the XML comparison still sees it as
        ' unsaved.
        dsScannerDataset.AcceptChanges()
        Me.SetItemRow(dr)
    End Sub

    Private Sub mnuNewRule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNewRule.Click
        Dim dr As DataRow = Me.dsScannerDataset.Tables("Validation").NewRow
        dr.Item("Rule") = "Length:>:0"
        dr.Item("Action") = ScanItemValidation.ValidationAction.Discard
        ' Needs a selected item; its ScanItem_Id links the new rule, which defaults to Length:>:0
        ' with Discard.
        dr.Item("ScanItem_Id") = CType(Me.lvItem.SelectedItems(0).Tag, DataRow).Item("ScanItem_Id")
        dsScannerDataset.Tables("Validation").Rows.Add(dr)
        Me.SetValidationRow(dr)
    End Sub

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        SaveData()
    End Sub

    Private Sub SaveData()
        ' Set before the write. A failed remote write clears it, and a failed local write exits
        ' early, so neither raises the event.
        Dim bDatasetHasChanged As Boolean = False
        ' Nothing is written and no event is raised when the XML matches the baseline.
        If dsScannerDataset.GetXml <> Me.dsScannerDataset_Original.GetXml Then
            bDatasetHasChanged = True

            ' Any path starting with HTTP, in any case, goes to the remote branch; all others are
            ' written locally.
            If sDataPath.ToUpper.StartsWith("HTTP") Then

                ' Only the scheme, host and port of the path are used; any path part is replaced
                ' by PutFile.
                Dim oUri As New Uri(sDataPath)
                Dim sHostAddress As String = oUri.Host
                Dim sPort As String = oUri.Port

                ' The XML goes to a temp file, which is wrapped as ScannerConfig.xml, serialized
                ' to Base64 and sent as the File query parameter.
                Dim sTempFile As String = System.IO.Path.GetTempFileName
                dsScannerDataset.WriteXml(sTempFile)

                Dim dsf As New BeltaDorFile(sTempFile)

                dsf.Name = "ScannerConfig.xml"


                Dim sRequest As String = oUri.Scheme & "://" & sHostAddress & ":" & sPort & "/" & "PutFile" & "?File=" & Functions.SerializeToBase64(dsf)

                Dim dsResponse As New DataSet
                Try
                    ' ReadXml issues the request and parses the reply; ResponseStatus 1 means
                    ' success, otherwise ObjectData holds the message shown.
                    dsResponse.ReadXml(sRequest)
                    If dsResponse.Tables(0).Rows(0).Item("ResponseStatus") = 1 Then
                        dsScannerDataset_Original = dsScannerDataset.Copy
                    Else
                        MsgBox("Failed to write Scanner Configuration Dataset: " & dsResponse.Tables(0).Rows(0).Item("ObjectData"), MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "Write Failure")
                        bDatasetHasChanged = False
                    End If
                Catch ex As Exception
                    MsgBox("Failed to write Scannner Configuration Dataset: " & ex.Message, MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "Write Failure")
                    bDatasetHasChanged = False
                End Try

                Try
                    ' Temp file cleanup errors are ignored, since the write outcome has already
                    ' been decided.
                    File.Delete(sTempFile)
                Catch ex As Exception

                End Try
            Else

                Try
                    ' The baseline is passed along with the current data to the backup write.
                    Functions.WriteDatasetWithBackup(Me.sDataPath, "ScannerConfig.xml", Me.dsScannerDataset, Me.dsScannerDataset_Original)
                Catch ex As Exception
                    MsgBox("Operation Aborted, Error saving Scnner Configuration Backup Data: " & ex.Message & vbCrLf & vbCrLf & ex.StackTrace)
                    Exit Sub
                End Try
                ' Reached only when the local write did not throw.
                dsScannerDataset_Original = dsScannerDataset.Copy

            End If

        End If
        ' Raised only after a successful remote or local write.
        If bDatasetHasChanged Then
            RaiseEvent Scanner_Dataset_Accepted(Me, dsScannerDataset, sDataPath)
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Calls Files.WriteScannerConfig; no form state is passed.
        Files.WriteScannerConfig()
    End Sub

    Private Sub FunctionListToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FunctionListToolStripMenuItem.Click
        ' Help text for rule syntax; the new-rule default Length:>:0 follows the LENGTH form
        ' listed here.
        MsgBox("* LENGTH (>,<,>=,<=,=,<>,IN [CSV]) [0-9]" & Environment.NewLine & "* ISNUMERIC" & _
               Environment.NewLine & "* STARTSWITH (NUMERIC,ALPHA,[CSV])" & _
               Environment.NewLine & "* ENDSWITH (NUMERIC,ALPHA,[CSV])" & _
               Environment.NewLine & "* SUBSTRING ([START,END,NUMERIC/ALPHA/[CSV]])" & _
               Environment.NewLine & "* REGEX", MsgBoxStyle.Information, "Validation Rule Functions")
    End Sub

    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' The empty first entry puts a line break after the heading when joined.
        Dim substringFunctions() As String = {"", _
                                              "FIRSTINDEXEXCLUDING(string)", _
                                              "FIRSTINDEXINCLUDING(string)", _
                                              "SECONDINDEXEXCLUDING(string)", _
                                              "SECONDINDEXINCLUDING(string)", _
                                              "LASTINDEXEXCLUDING(string)", _
                                              "LASTINDEXINCLUDING(string)"}
        MessageBox.Show("SubString Functions:" & String.Join(Environment.NewLine, substringFunctions))
    End Sub

    Private Sub txtStop_Enter(sender As Object, e As EventArgs) Handles txtStop.Enter
        Dim substringType As Integer = CType(cboSubstringType.SelectedItem, ComboItem).Value
        ' The tip is shown for two seconds, only for Fixed and Delimeted types, and one ToolTip is
        ' reused across entries.
        If substringType = ScanItem.ScanItemSubstringTypes.Fixed OrElse substringType = ScanItem.ScanItemSubstringTypes.Delimeted Then
            ' The form's components container disposes of the tip with the form.
            If stopToolTip Is Nothing Then stopToolTip = New ToolTip(components)
            stopToolTip.Show("TIP: Use 'END' to capture the rest of the string.", txtStop, 2000)
        End If
    End Sub

    Private Sub OpenInValidatorToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OpenInValidatorToolStripMenuItem.Click
        Try
            ' Stays Nothing without a selection; CStr then passes Nothing to SetScan.
            Dim selectedScan As Object = Nothing

            If lvItem.SelectedItems.Count > 0 Then
                Dim lviSelected As ListViewItem = lvItem.SelectedItems(0)

                If lviSelected.Selected Then

                    selectedScan = CType(lviSelected.Tag, DataRow).Item("Name")
                End If
            End If

            Dim validatorTool As New Tools_ScanValidator
            validatorTool.SetScan(CStr(selectedScan))
            validatorTool.Show()


        Catch ex As Exception
            ' Failures are written to the console and shown to the user.
            Console.WriteLine(ex)
            MsgBox("Failed to open validator: " & ex.Message, MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "Validator")
        End Try
    End Sub

End Class
