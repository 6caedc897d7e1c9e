' Edits leak prompt records, where each prompt is a row of the LEAKPROMPT table, listed by name in
' lvPrompts and edited through text and combo boxes. Setting DataPath loads the prompt, circuit
' and lookup datasets, fills the list and combo boxes, and keeps a copy of the prompt data as a
' baseline. Selecting a row copies it into the fields and makes it workingRow. Save copies the
' fields back and writes the whole dataset only when its XML differs from the baseline, either to
' an HTTP engine or to a local path with a backup. Changing the selection or closing the form asks
' before unsaved edits are dropped.
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Text.RegularExpressions
Imports AlveZa.Controls
Imports AlveZa.Global.Functions
Imports DataservAnalytics

Public Class AdministrationLeakPrompts
    Private sDataPath As String
    Private dsLeakPrompt As DataSet
    ''' <summary>
    ''' Baseline snapshot of the prompt data. SaveData and Me_Closing compare its XML with
    ''' dsLeakPrompt to decide whether anything needs writing. It is replaced only after a
    ''' successful write.
    ''' </summary>
    Private dsLeakPrompt_Original As DataSet
    Private dsCircuit As DataSet
    Private dsIDLookups As DataSet
    ''' <summary>
    ''' The row whose values are shown in the edit fields. It is Nothing while the list is being
    ''' rebuilt or after a delete, so that no unsaved-changes check runs against a stale or deleted
    ''' row.
    ''' </summary>
    Private workingRow As DataRow

    Private WithEvents _picker As AdministrationUniversalTagPicker
    ''' <summary>
    ''' Tells SourceChanged which text box receives the tag chosen in the picker: 0 for the trigger
    ''' tag, 1 for the response tag.
    ''' </summary>
    Private _source As Integer = 0

    Public Property DataPath() As String
        Get
            Return sDataPath
        End Get
        Set(ByVal value As String)
            sDataPath = value
            ' Assigning a path reloads every dataset and resets the baseline, so any unsaved edits
            ' are discarded without a prompt.
            LoadData()
        End Set
    End Property

    Public Sub New(ByVal path As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        DataPath = path
    End Sub

#Region "Events"
    ''' <summary>
    ''' Reads the three datasets from DataPath and then rebuilds the UI. If reading fails, the error
    ''' is shown and the rebuild still runs. Its own Try blocks report the missing data instead of
    ''' crashing.
    ''' </summary>
    Private Sub LoadData()
        Try
            dsLeakPrompt = Files.ReadDataSet(Files.LEAKPROMPT, Files.GetSchema(FILES.LEAKPROMPT), DataPath)
            dsLeakPrompt_Original = dsLeakPrompt.Copy
            dsCircuit = Files.ReadDataSet(Files.CIRCUIT, Files.GetSchema(FILES.CIRCUIT), DataPath)
            dsIDLookups = Files.ReadDataSet(Files.IDLOOKUPS, Files.GetSchema(FILES.IDLOOKUPS), DataPath)
        Catch ex As Exception
            MessageBox.Show(String.Format("Error Loading Data. Message: {0}", ex.Message))
        End Try

        RefreshListView()
        PopulateComboBoxes()
    End Sub
    ''' <summary>
    ''' Rebuilds the list from the table and tries to reselect a prompt by name. With no name given,
    ''' it uses the name of the current selection. If nothing matches, the first item is selected.
    ''' </summary>
    Private Sub RefreshListView(Optional ByVal previousName As String = "")
        Try
            If lvPrompts.SelectedItems.Count > 0 AndAlso String.IsNullOrWhiteSpace(previousName) AndAlso (lvPrompts.SelectedItems(0).Tag IsNot Nothing) Then
                previousName = DirectCast(lvPrompts.SelectedItems(0).Tag, DataRow)("PROMPTNAME")
            End If

            ' Cleared first, because Items.Clear and setting Selected both raise
            ' SelectedIndexChanged. With workingRow at Nothing, that handler loads the row without
            ' asking about unsaved edits.
            workingRow = Nothing
            lvPrompts.Items.Clear()
            For Each dr As DataRow In dsLeakPrompt.Tables("LEAKPROMPT").Rows
                Dim li As New ListViewItem(dr("PROMPTNAME").ToString)
                li.Tag = dr

                lvPrompts.Items.Add(li)

                ' The match is exact and case-sensitive, so a prompt renamed to "pump" in the
                ' fields does not match a previous name of "Pump". In that case the first item is
                ' selected instead.
                If dr("PROMPTNAME").Equals(previousName) Then
                    li.Selected = True
                End If

            Next

            If lvPrompts.SelectedItems.Count = 0 AndAlso lvPrompts.Items.Count > 0 Then
                lvPrompts.Items(0).Selected = True
            ElseIf lvPrompts.Items.Count = 0 Then
                PromptNameTB.Text = ""
                CircuitCB.Text = ""
                TriggerTagTB.Text = ""
                TriggerValueTB.Text = ""
                ResponseTagTB.Text = ""
                ResponseValueTB.Text = ""
                LeakLocationsCB.Text = ""
                LeakDescCB.Text = ""
                ImageTB.Text = ""
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("Error Refreshing List View. Message: {0}", ex.Message))
        End Try
    End Sub
    Private Sub PopulateComboBoxes()
        Try
            CircuitCB.Items.Clear()
            For Each dr As DataRow In dsCircuit.Tables("CIRCUIT").Rows
                CircuitCB.Items.Add(dr("Name"))
            Next
            ' A fixed extra choice is appended after the circuit names from the CIRCUIT table.
            CircuitCB.Items.Add("AllCircuits")

            LeakDescCB.Items.Clear()
            LeakLocationsCB.Items.Clear()
            ' Both leak combo boxes offer the same list of lookup descriptions.
            For Each dr As DataRow In dsIDLookups.Tables("LOOKUPLIST").Rows
                LeakLocationsCB.Items.Add(dr("description"))
                LeakDescCB.Items.Add(dr("description"))
            Next
        Catch ex As Exception
            MessageBox.Show(String.Format("Error Populating Comboboxes. Message: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' If the row being left has edits, the user can save them before the newly clicked row is
    ''' loaded. Answering No drops the edits, because the fields are overwritten below.
    ''' </summary>
    Private Sub lvPrompts_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvPrompts.SelectedIndexChanged
        Try
            If lvPrompts.SelectedItems.Count > 0 Then
                If workingRow IsNot Nothing Then
                    Dim ackSave As Boolean = RowHasEdits(workingRow)
                    If ackSave AndAlso MessageBox.Show("Current Row Has Unsaved Changes. Would You Like To Save?", "Unsaved Changes", MessageBoxButtons.YesNo) = DialogResult.Yes Then
                        ' SaveBtn_Click rebuilds the list, so it is rebuilt again with the clicked
                        ' prompt selected, and the selection read below comes from that list.
                        Dim clickedName As String = DirectCast(lvPrompts.SelectedItems(0).Tag, DataRow)("PROMPTNAME").ToString
                        Call SaveBtn_Click(Nothing, Nothing)
                        RefreshListView(clickedName)
                    End If
                End If
                ' The Tag holds the DataRow itself, so edits saved later change the table row
                ' directly.
                workingRow = lvPrompts.SelectedItems(0).Tag

                With workingRow
                    PromptNameTB.Text = .Item("PROMPTNAME")
                    CircuitCB.Text = .Item("CIRCUIT")
                    ' Tag fields are trimmed for display. This matches RowHasEdits, which compares
                    ' tag fields against trimmed stored values.
                    TriggerTagTB.Text = .Item("TRIGGERTAG").ToString.Trim
                    TriggerValueTB.Text = .Item("TRIGGERVALUE")
                    ResponseTagTB.Text = .Item("RESPONSETAG").ToString.Trim
                    ResponseValueTB.Text = .Item("RESPONSEVALUE")
                    LeakLocationsCB.Text = .Item("LOCATION_LOOKUPLIST")
                    LeakDescCB.Text = .Item("DESCRIPTION_LOOKUPLIST")
                    ImageTB.Text = .Item("Base64Image")
                End With

            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("Error Changing Row. Message: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' The image preview updates only when the text has Base64 form: whole groups of four
    ''' characters, where the last group may end in = or ==. For example, 8 characters ending in "="
    ''' match, while 6 characters or empty text do not, and then the previous image stays shown.
    ''' </summary>
    Private Sub ImageTB_TextChanged(sender As Object, e As EventArgs) Handles ImageTB.TextChanged
        If Regex.IsMatch(ImageTB.Text, "^([A-Za-z0-9+/]{4})*([A-Za-z0-9+/]{4}|[A-Za-z0-9+/]{3}=|[A-Za-z0-9+/]{2}==)$") Then
            Dim oldImage As Image = ImagePanel.BackgroundImage
            Try
                ImagePanel.BackgroundImage = DeserializeFromBase64(ImageTB.Text)
            Catch ex As Exception
                ' If decoding fails, a white bitmap with a red cross the size of the panel is
                ' shown instead.
                Dim img As New Bitmap(ImagePanel.Width, ImagePanel.Height)
                Using g As Graphics = System.Drawing.Graphics.FromImage(img)
                    g.Clear(Color.White)
                    Using p As New Pen(Color.Red, 6)
                        g.DrawLine(p, New Point(0, 0), New Point(ImagePanel.Width, ImagePanel.Height))
                        g.DrawLine(p, New Point(0, ImagePanel.Height), New Point(ImagePanel.Width, 0))
                    End Using
                End Using
                ImagePanel.BackgroundImage = img
            End Try
            ' The replaced image is disposed only after it is off the panel, and never when the
            ' same object is still displayed.
            If oldImage IsNot Nothing AndAlso oldImage IsNot ImagePanel.BackgroundImage Then
                oldImage.Dispose()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The delete takes effect only in memory. It is written by a later Save, or by the save prompt
    ''' on closing, because the dataset XML then differs from the baseline.
    ''' </summary>
    Private Sub DeleteBtn_Click(sender As Object, e As EventArgs) Handles DeleteBtn.Click
        Try
            If lvPrompts.SelectedItems.Count > 0 Then
                DirectCast(lvPrompts.SelectedItems(0).Tag, DataRow).Delete()
                ' The Tag is cleared because RefreshListView reads the selected item's Tag, and
                ' the removed row can no longer be read.
                lvPrompts.SelectedItems(0).Tag = Nothing
                dsLeakPrompt.Tables("LEAKPROMPT").AcceptChanges()

                workingRow = Nothing

                RefreshListView()
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("Error Deleting New Row. Message: {0}", ex.Message))
        End Try
    End Sub
    ''' <summary>
    ''' Every column is first filled with a single space. For that reason, trimmed comparisons in
    ''' RowHasEdits treat those fields as empty, while untrimmed ones compare against the space.
    ''' </summary>
    Private Sub NewBtn_Click(sender As Object, e As EventArgs) Handles NewBtn.Click
        Try
            workingRow = dsLeakPrompt.Tables("LEAKPROMPT").NewRow

            For Each dc As DataColumn In dsLeakPrompt.Tables("LEAKPROMPT").Columns
                workingRow.Item(dc.ColumnName) = " "
            Next dc

            ' A GUID makes the placeholder name unique, so RefreshListView can find and select the
            ' new row by its name.
            workingRow.Item("PROMPTNAME") = String.Format("NewPrompt_{0}", Guid.NewGuid.ToString)

            dsLeakPrompt.Tables("LEAKPROMPT").Rows.Add(workingRow)

            RefreshListView(workingRow.Item("PROMPTNAME"))
        Catch ex As Exception
            MessageBox.Show(String.Format("Error Creating New Row. Message: {0}", ex.Message))
        End Try
    End Sub
    ''' <summary>
    ''' Copies the fields into workingRow, writes the dataset if it changed, and rebuilds the list
    ''' with the row reselected under its possibly new name. With no row being edited, the first
    ''' SetField fails and the error is shown in a message box.
    ''' </summary>
    Private Sub SaveBtn_Click(sender As Object, e As EventArgs) Handles SaveBtn.Click
        Try
            With workingRow
                .SetField(Of String)("PROMPTNAME", PromptNameTB.Text)
                .SetField(Of String)("CIRCUIT", CircuitCB.Text)
                ' Tag and value fields are stored trimmed. The name, circuit, lookup and image
                ' fields are stored as typed.
                .SetField(Of String)("TRIGGERTAG", TriggerTagTB.Text.Trim)
                .SetField(Of String)("TRIGGERVALUE", TriggerValueTB.Text.Trim)
                .SetField(Of String)("RESPONSETAG", ResponseTagTB.Text.Trim)
                .SetField(Of String)("RESPONSEVALUE", ResponseValueTB.Text.Trim)
                .SetField(Of String)("LOCATION_LOOKUPLIST", LeakLocationsCB.Text)
                .SetField(Of String)("DESCRIPTION_LOOKUPLIST", LeakDescCB.Text)
                .SetField(Of String)("Base64Image", ImageTB.Text)

                SaveData()
                RefreshListView(.Item("PROMPTNAME"))
            End With
        Catch ex As Exception
            MessageBox.Show(String.Format("Error Saving Row. Message: {0}", ex.Message))
        End Try
    End Sub

    Private Sub DoneBtn_Click(sender As Object, e As EventArgs) Handles DoneBtn.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' True when any field differs from the row being edited. Every field is compared.
    ''' </summary>
    Private Function RowHasEdits(ByVal dr As DataRow) As Boolean
        Dim ackSave As Boolean = False
        With dr
            ' Name, value and image fields are compared untrimmed. The other fields are compared
            ' against the trimmed stored value, matching how they are shown.
            If PromptNameTB.Text <> .Item("PROMPTNAME") Then
                ackSave = True
            End If
            If CircuitCB.Text <> .Item("CIRCUIT").ToString.Trim Then
                ackSave = True
            End If
            If TriggerTagTB.Text <> .Item("TRIGGERTAG").ToString.Trim Then
                ackSave = True
            End If
            If TriggerValueTB.Text <> .Item("TRIGGERVALUE") Then
                ackSave = True
            End If
            If ResponseTagTB.Text <> .Item("RESPONSETAG").ToString.Trim Then
                ackSave = True
            End If
            If ResponseValueTB.Text <> .Item("RESPONSEVALUE") Then
                ackSave = True
            End If
            If LeakLocationsCB.Text <> .Item("LOCATION_LOOKUPLIST").ToString.Trim Then
                ackSave = True
            End If
            If LeakDescCB.Text <> .Item("DESCRIPTION_LOOKUPLIST").ToString.Trim Then
                ackSave = True
            End If
            If ImageTB.Text <> .Item("Base64Image") Then
                ackSave = True
            End If
        End With
        Return ackSave
    End Function

    ''' <summary>
    ''' Offers two separate saves. The first is for the edits in the fields of the current row. The
    ''' second is for the whole dataset, such as new or deleted rows. If the first save succeeded,
    ''' the XML matches the baseline and the second prompt does not appear.
    ''' </summary>
    Private Sub Me_Closing(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Closing
        Dim ackSave As Boolean = False
        If workingRow IsNot Nothing Then
            ackSave = RowHasEdits(workingRow)
            If ackSave AndAlso MessageBox.Show("Current Row Has Unsaved Changes. Would You Like To Save?", "Unsaved Changes", MessageBoxButtons.YesNo) = DialogResult.Yes Then
                Call SaveBtn_Click(Nothing, Nothing)
            End If
        End If

        If dsLeakPrompt.GetXml <> dsLeakPrompt_Original.GetXml AndAlso MessageBox.Show("Current Leak Prompt File Has Not Been Saved. Would You Like To Save?", "Unsaved Changes", MessageBoxButtons.YesNo) = DialogResult.Yes Then
            Call SaveData()
        End If
    End Sub

    ''' <summary>
    ''' Reuses one picker window while it is alive. DisplayForm is called only when a new instance
    ''' is created.
    ''' </summary>
    Private Sub ShowPicker()
        If (_picker Is Nothing) OrElse (_picker.IsDisposed) OrElse (_picker.Disposing) Then
            _picker = New AdministrationUniversalTagPicker()
            _picker.DisplayForm(DataPath)
        End If
        _picker.Visible = True
    End Sub

    ''' <summary>
    ''' Routes the chosen tag text to the trigger or response box, depending on which select button
    ''' opened the picker.
    ''' </summary>
    Private Sub SourceChanged(ByVal data As String) Handles _picker.OnSelection
        Select Case _source
            Case 0
                TriggerTagTB.Text = data
            Case 1
                ResponseTagTB.Text = data
        End Select
    End Sub

    Private Sub TriggerTagSelectBtn_Click(sender As Object, e As EventArgs) Handles TriggerTagSelectBtn.Click
        _source = 0
        ShowPicker()
    End Sub

    Private Sub ResponseTagSelectBtn_Click(sender As Object, e As EventArgs) Handles ResponseTagSelectBtn.Click
        _source = 1
        ShowPicker()
    End Sub

    Private Sub ImageSelectBtn_Click(sender As Object, e As EventArgs) Handles ImageSelectBtn.Click
        Dim ofd As New OpenFileDialog

        Dim JoinString As String = ";"
        Dim Decoders() As ImageCodecInfo = ImageCodecInfo.GetImageDecoders
        ' Each decoder reports its own semicolon-separated extension patterns, so joining them
        ' with ";" gives one filter entry for all readable image types.
        Dim DecodersJoined As String = String.Join(JoinString, (From ici As ImageCodecInfo In Decoders Select ici.FilenameExtension))

        ofd.Filter = String.Format("Images|{0}|All Files|*.*", DecodersJoined)

        ofd.Multiselect = False

        If ofd.ShowDialog = DialogResult.OK Then
            Try
                ' The image is disposed once it is serialized. Only the Base64 text is kept, and
                ' setting it triggers the preview.
                Using img As Image = Image.FromFile(ofd.FileName)
                    ImageTB.Text = SerializeToBase64(img)
                End Using
            Catch ex As Exception
                MessageBox.Show(String.Format("Error Loading Image. Message: {0}", ex.Message))
            End Try
        End If
    End Sub
#End Region

#Region "Methods"
    ''' <summary>
    ''' Writes only when the XML differs from the baseline. The baseline is updated only on
    ''' confirmed success, so a failed write is still detected as unsaved.
    ''' </summary>
    Private Sub SaveData()
        If dsLeakPrompt.GetXml <> dsLeakPrompt_Original.GetXml Then
            If sDataPath.ToUpper.StartsWith("HTTP") Then
                Dim uri As New Uri(sDataPath)
                Dim host As String = uri.Host
                Dim port As String = uri.Port

                ' The dataset is written to a temporary file, wrapped as a file object named
                ' LEAKPROMPT.XML, and sent Base64-encoded in a PutFile request to the engine at
                ' the path's host and port.
                Dim sTempFile As String = Path.GetTempFileName
                dsLeakPrompt.WriteXml(sTempFile)

                Dim leakPromptFile As New BeltaDorFile(sTempFile)
                leakPromptFile.Name = "LEAKPROMPT.XML"

                Dim ds As New DataSet
                Try
                    ds.ReadBeltadorEngineXML(host, port, "PutFile?File=" & SerializeToBase64(leakPromptFile), 0)
                    ' A ResponseStatus of 1 counts as success. Any other value shows the
                    ' ObjectData column of the response as the error text.
                    If ds.Tables(0).Rows(0).Item("ResponseStatus") = 1 Then
                        dsLeakPrompt_Original = dsLeakPrompt.Copy
                    Else
                        MsgBox("Failed to write ID Lookup Dataset: " & ds.Tables(0).Rows(0).Item("ObjectData"), vbExclamation, "Write Failure")
                    End If
                Catch ex As Exception
                    MsgBox("Failed to write ID Lookup Dataset: " & ex.Message, vbExclamation, "Write Failure")
                End Try

                Try
                    ' The temporary file is removed whatever the outcome, and errors during
                    ' removal are ignored.
                    File.Delete(sTempFile)
                Catch ex As Exception
                End Try
            Else
                Try
                    ' For a non-HTTP path, the helper receives both the current and the baseline
                    ' datasets along with the file name.
                    Global.AlveZa.Global.Functions.WriteDatasetWithBackup(sDataPath, "LEAKPROMPT.XML", dsLeakPrompt, dsLeakPrompt_Original)
                Catch ex As Exception
                    MsgBox("Operation Aborted, Error saving ID Lookup Data: " & ex.Message & vbCrLf & vbCrLf & ex.StackTrace)
                    ' Exiting here keeps the old baseline, so the unsaved changes are still
                    ' detected.
                    Exit Sub
                End Try

                dsLeakPrompt_Original = dsLeakPrompt.Copy
            End If
        End If
    End Sub
#End Region

    Private Sub AdministrationLeakPrompts_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Reports the form caption to the analytics service when the form loads.
        Analytics.Instance.Form(Text)
    End Sub
End Class
