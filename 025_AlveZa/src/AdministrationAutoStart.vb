' Edits the auto-start configuration held in the Data DataSet. The left list shows AUTOSTARTSOURCE
' rows. For the selected source, the form shows its evaluation and trigger tags and values, its
' scan-item assignment, and its WRITEBACK and SCANITEMSOURCETAG child rows, which are matched on
' AutoStartSource_Id. Every list item keeps its DataRow in Tag, so adding, removing or editing
' items changes the DataSet directly. Text box values for a source are copied into its row only
' when another source is selected or the form closes. On closing, the DataSet is compared with a
' snapshot taken at load and, if it differs, is either sent to an HTTP endpoint or written to disk
' with a backup.
Imports DataservAnalytics
Public Class AdministrationAutoStart

    ''' <summary>
    ''' Folder or HTTP base address for the configuration files, filled from the global
    ''' configuration path if blank at load. It is concatenated directly with file names, so a
    ''' folder path needs its trailing separator.
    ''' </summary>
    Public DataPath As String
    Public Data As DataSet
    ''' <summary>
    ''' Snapshot taken at load and retaken after a successful save; the close handler compares its
    ''' XML with Data to decide whether anything must be written.
    ''' </summary>
    Private Data_Copy As DataSet
    ''' <summary>
    ''' Subitem currently being edited through TxtEdit, or Nothing when no edit is open; its Tag is
    ''' the DataRow assigned in SetView.
    ''' </summary>
    Dim _selectedLsi As ListViewItem.ListViewSubItem

    Private WithEvents _picker As AdministrationUniversalTagPicker
    ''' <summary>
    ''' Tells SourceChanged where a picked tag goes: 0 is the evaluation tag box and 1 is the
    ''' trigger tag box, while 2 and 3 add child rows.
    ''' </summary>
    Dim _source As Integer = 0

    ''' <summary>
    ''' Source item whose values the detail boxes currently show. SavePreviousLVI writes the boxes
    ''' back into its row, and new child rows take their AutoStartSource_Id from it.
    ''' </summary>
    Dim PreviousLVI As ListViewItem = Nothing

    ''' <summary>
    ''' Scanner item definitions read from ScannerConfig.xml and handed to the scan mapping dialog.
    ''' </summary>
    Private dsScanItems As DataSet

    Private Sub AdministrationAutoStart_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Analytics.Instance.Form(Me.Text)
        Dim dr As DataRow

        ' The snapshot must be taken before any edit so the closing comparison can detect changes.
        Data_Copy = Data.Copy()

        For Each dr In Data.Tables("AUTOSTARTSOURCE").Rows
            Dim lvi As New ListViewItem(dr("Name").ToString)
            lvi.Tag = dr
            NameView.Items.Add(lvi)
        Next

        ScanItemAssignmentCB.Items.Clear()
        ScanItemAssignmentCB.Items.Add("INCOMING")
        ScanItemAssignmentCB.Items.Add("OUTGOING")
        ' Starting at index 0 means SelectedItem is never Nothing when SavePreviousLVI reads it.
        ScanItemAssignmentCB.SelectedIndex = 0

        If String.IsNullOrWhiteSpace(DataPath) Then
            DataPath = [Global].Configuration.ConfigurationDataPath
        End If
        LoadDataPath()

        ' Selecting the first item raises SelectedIndexChanged, which fills the detail panel;
        ' PreviousLVI is still Nothing at that point, so nothing is saved first.
        If NameView.Items.Count > 0 Then
            NameView.Items(0).Selected = True
        End If

    End Sub

    Private Sub NameView_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles NameView.SelectedIndexChanged
        ' The event also fires when the selection is cleared during a change, leaving zero
        ' selected items.
        If NameView.SelectedIndices.Count = 0 Then
            Exit Sub
        End If

        Dim LVI As ListViewItem = NameView.SelectedItems(0)
        If LVI Is PreviousLVI Then
            Exit Sub
        End If
        ' This must run before PreviousLVI is reassigned; otherwise the boxes, which still hold
        ' the old source's values, would be lost or written into the newly selected row.
        SavePreviousLVI()
        PreviousLVI = LVI
        If LVI.Tag Is Nothing Then
            Exit Sub
        End If

        Dim dr As DataRow = LVI.Tag
        Dim dv() As DataRow

        WriteBack.Items.Clear()
        ScanItem.Items.Clear()

        ' The four columns must hold values convertible to String. Rows created in
        ' AddSourceToolStripMenuItem_Click set them to empty strings for this reason.
        SetTexts(New TextBox() {ETag, EVal, TTag, TVal}, New String() {dr("EVALUATIONTAG"), dr("EVALUATIONVALUE"), dr("TRIGGERTAG"), dr("TRIGGERVALUE")})

        ' Any other value, including the empty string a new source gets, leaves the combo on its
        ' previous index, and that value is saved later. For example, after viewing an OUTGOING
        ' source, a new source shows OUTGOING and is saved as OUTGOING.
        Select Case CStr(dr("SCANITEMASSIGNMENT")).ToUpper
            Case "INCOMING"
                ScanItemAssignmentCB.SelectedIndex = 0
            Case "OUTGOING"
                ScanItemAssignmentCB.SelectedIndex = 1
        End Select

        ' The filter expression is built by concatenation, so an id of 5 gives
        ' "AutoStartSource_Id=5".
        dv = Data.Tables("WRITEBACK").Select("AutoStartSource_Id=" & dr("AutoStartSource_Id"))
        SetView(WriteBack, dv)

        dv = Data.Tables("SCANITEMSOURCETAG").Select("AutoStartSource_Id=" & dr("AutoStartSource_Id"))
        SetView(ScanItem, dv)
    End Sub

    ''' <summary>
    ''' Appends one item per row, using the first two columns as text, and tags both the item and
    ''' its second subitem with the row so in-place edits reach it. Nothing is cleared here; callers
    ''' either clear the list first or append on purpose.
    ''' </summary>
    Private Sub SetView(lv As ListView, dr() As DataRow)
        If dr Is Nothing Then
            Exit Sub
        End If

        For Each row As DataRow In dr
            Dim lvi As New ListViewItem(New String() {row(0), row(1)})
            lvi.Tag = row
            lv.Items.Add(lvi)
            lvi.SubItems(1).Tag = row
        Next
        ' The header-size pass runs last, so the final widths are the ones it sets.
        lv.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
        lv.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize)
    End Sub

    ''' <summary>
    ''' Pairs each box with the value at the same index and throws before assigning anything if the
    ''' two arrays differ in length.
    ''' </summary>
    Private Sub SetTexts(box() As TextBox, val() As String)
        If box.Length <> val.Length Then
            Throw New Exception("Both values must be of same length!")
        End If

        For i As Integer = 0 To box.Length - 1
            box(i).Text = val(i)
        Next

    End Sub

    ''' <summary>
    ''' Copies the five detail fields into the row of the previously shown source. It is called when
    ''' the selection changes and when the form closes.
    ''' </summary>
    Private Sub SavePreviousLVI()
        If PreviousLVI Is Nothing Then
            Exit Sub
        End If
        Dim dr As DataRow = PreviousLVI.Tag

        dr("EVALUATIONTAG") = ETag.Text
        dr("EVALUATIONVALUE") = EVal.Text
        dr("TRIGGERTAG") = TTag.Text
        dr("TRIGGERVALUE") = TVal.Text
        dr("SCANITEMASSIGNMENT") = ScanItemAssignmentCB.SelectedItem.ToString
    End Sub

    Private Sub LoadDataPath()
        ' The schema is applied once, so later calls read into the same typed tables.
        If dsScanItems Is Nothing Then

            dsScanItems = New DataSet
            Dim xmlSchema As String = "<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""SCANNERCONFIG"">    <xs:complexType>      <xs:sequence>        <xs:element maxOccurs=""unbounded"" name=""ScanItem"">          <xs:complexType>            <xs:sequence>              <xs:element name=""Name"" type=""xs:string"" />              <xs:element name=""Display"" default="""" type=""xs:string"" />              <xs:element name=""Type"" type=""xs:string"" />              <xs:element name=""SubstringType"" minOccurs=""0"" type=""xs:int""/>              <xs:element name=""BranchConditional"" minOccurs=""0"" type=""xs:string""/>              <xs:element name=""Source"" />              <xs:element name=""Start"" type=""xs:string"" />              <xs:element name=""Stop"" />              <xs:element name=""Length"" />              <xs:element name=""ShowManual"" type=""xs:boolean"" />              <xs:element name=""EarlyScan"" type=""xs:boolean"" default=""false"" />              <xs:element minOccurs=""0"" name=""Validation"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""Rule"" type=""xs:string"" />                    <xs:element name=""Action"" type=""xs:int"" />                  </xs:sequence>                </xs:complexType>              </xs:element>            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"

            dsScanItems.ReadXmlSchema(New System.IO.StringReader(xmlSchema))

        End If
        Try
            ' Any read failure is ignored, so a missing file leaves the scan item tables empty or
            ' as they were.
            dsScanItems.ReadXml(DataPath & "ScannerConfig.xml")
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Commits the trimmed editor text to the subitem and to column 1 of its tagged row, which is
    ''' the column SetView shows second. It runs on Leave, on Enter and on mouse down in either
    ''' list.
    ''' </summary>
    Private Sub HideTextEditor()
        TxtEdit.Visible = False
        Dim value As String = TxtEdit.Text.Trim()


        If _selectedLsi IsNot Nothing Then
            _selectedLsi.Text = value

            Dim tag As Object = _selectedLsi.Tag

            If tag IsNot Nothing Then
                tag.Item(1) = value
            Else
                MsgBox(tag)
            End If
        End If
        ' Clearing the subitem makes a second call, such as Leave following Enter, only hide and
        ' clear the box.
        _selectedLsi = Nothing

        TxtEdit.Text = ""

    End Sub

    Private Sub TxtEdit_Leave(sender As Object, e As EventArgs) Handles TxtEdit.Leave
        HideTextEditor()
    End Sub

    Private Sub TxtEdit_KeyUp(sender As Object, e As KeyEventArgs) Handles TxtEdit.KeyUp
        If e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.Return Then
            HideTextEditor()
        End If
    End Sub
    ''' <summary>
    ''' A click in the list commits any open edit before a new hit test can replace _selectedLsi.
    ''' </summary>
    Private Sub ScanItem_MouseDown(sender As Object, e As MouseEventArgs) Handles ScanItem.MouseDown
        HideTextEditor()
    End Sub

    ''' <summary>
    ''' Places TxtEdit over the double-clicked subitem. The list's Left and Top are added because
    ''' subitem bounds are relative to the list. For a list at Left 200 and a subitem at 150, x
    ''' becomes 352; the height is 5 less than the subitem's.
    ''' </summary>
    Private Sub ScanItem_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ScanItem.MouseDoubleClick
        Dim lvhti As ListViewHitTestInfo = ScanItem.HitTest(e.X, e.Y)
        _selectedLsi = lvhti.SubItem

        If _selectedLsi IsNot Nothing Then
            Dim w As Integer = _selectedLsi.Bounds.Width
            Dim h As Integer = _selectedLsi.Bounds.Height - 5
            Dim x As Integer = ScanItem.Left + lvhti.SubItem.Bounds.Left + 2
            Dim y As Integer = ScanItem.Top + lvhti.SubItem.Bounds.Top

            ' Only the second column can be edited; clicks on the first column close the edit
            ' without opening the box.
            If lvhti.SubItem.Equals(lvhti.Item.SubItems(0)) Then
                _selectedLsi = Nothing
                Exit Sub 'we don't want to edit the first sub item (column)
            End If

            TxtEdit.Location = New Point(x, y)
            TxtEdit.Size = New Size(w, h)
            TxtEdit.Visible = True

            TxtEdit.BringToFront()
            TxtEdit.Text = lvhti.SubItem.Text

            ' Focusing and selecting all lets typing replace the old value at once.
            TxtEdit.Select()
            TxtEdit.SelectAll()
        End If
    End Sub

    ''' <summary>
    ''' Performs the same steps as HideTextEditor on the same shared editor state.
    ''' </summary>
    Private Sub HideTextEditor2()
        TxtEdit.Visible = False
        Dim value As String = TxtEdit.Text.Trim()


        If _selectedLsi IsNot Nothing Then
            _selectedLsi.Text = value

            Dim tag As Object = _selectedLsi.Tag

            If tag IsNot Nothing Then
                tag.Item(1) = value
            Else
                MsgBox(tag)
            End If
        End If
        _selectedLsi = Nothing

        TxtEdit.Text = ""

    End Sub

    ''' <summary>
    ''' This handler and TxtEdit_Leave both run on one Leave; the second call finds _selectedLsi
    ''' cleared and only hides the box.
    ''' </summary>
    Private Sub TxtEdit_Leave2(sender As Object, e As EventArgs) Handles TxtEdit.Leave
        HideTextEditor()
    End Sub

    Private Sub TxtEdit_KeyUp2(sender As Object, e As KeyEventArgs) Handles TxtEdit.KeyUp
        If e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.Return Then
            HideTextEditor()
        End If
    End Sub
    Private Sub WriteBack_MouseDown(sender As Object, e As MouseEventArgs) Handles WriteBack.MouseDown
        HideTextEditor()
    End Sub

    ''' <summary>
    ''' Uses the same positioning and first-column rule as ScanItem_MouseDoubleClick, sharing
    ''' TxtEdit and _selectedLsi.
    ''' </summary>
    Private Sub WriteBack_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles WriteBack.MouseDoubleClick
        Dim lvhti As ListViewHitTestInfo = WriteBack.HitTest(e.X, e.Y)
        _selectedLsi = lvhti.SubItem

        If _selectedLsi IsNot Nothing Then
            Dim w As Integer = _selectedLsi.Bounds.Width
            Dim h As Integer = _selectedLsi.Bounds.Height - 5
            Dim x As Integer = WriteBack.Left + lvhti.SubItem.Bounds.Left + 2
            Dim y As Integer = WriteBack.Top + lvhti.SubItem.Bounds.Top

            If lvhti.SubItem.Equals(lvhti.Item.SubItems(0)) Then
                _selectedLsi = Nothing
                Exit Sub 'we don't want to edit the first sub item (column)
            End If

            TxtEdit.Location = New Point(x, y)
            TxtEdit.Size = New Size(w, h)
            TxtEdit.Visible = True

            TxtEdit.BringToFront()
            TxtEdit.Text = lvhti.SubItem.Text

            TxtEdit.Select()
            TxtEdit.SelectAll()
        End If
    End Sub

    Private Sub AdministrationAutoStart_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Pending detail edits are saved first so that the XML comparison below includes them.
        SavePreviousLVI()

        If Data.GetXml <> Data_Copy.GetXml Then

            ' Only the scheme, host and port of DataPath are used to build the request.
            If DataPath.ToUpper.StartsWith("HTTP") Then
                Dim myURI As Uri = New Uri(DataPath)
                Dim serverName As String = myURI.Host
                Dim serverPort As String = myURI.Port
                Const fileName As String = "AutoStart.xml"

                Dim filePath As String 'path on local drive to circuit's file AFTER writing the file

                ' The DataSet is written to a temporary file so it can be wrapped as a file object
                ' named AutoStart.xml.
                filePath = System.IO.Path.GetTempFileName()
                Me.Data.WriteXml(filePath)

                Dim webFile As New BeltaDorFile(filePath)
                webFile.Name = "AutoStart.xml"

                'open web request and send serialized file object
                Dim url As String = myURI.Scheme & "://" & serverName & ":" & serverPort & "/PutFile?File=" & [Global].Functions.SerializeToBase64(webFile)
                ' The serialized file travels as a Base64 query parameter on a PutFile request,
                ' and the reply is read as an XML DataSet.
                Dim ds As New DataSet
                Try
                    ds.ReadXml(url)
                    ' A ResponseStatus of 1 in the first reply row means success; otherwise
                    ' ObjectData carries the message that is shown.
                    If ds.Tables(0).Rows(0).Item("ResponseStatus") = 1 Then
                        Data_Copy = Data.Copy
                    Else
                        MsgBox("Failed to write Circuit Dataset: " & ds.Tables(0).Rows(0).Item("ObjectData"), MsgBoxStyle.Exclamation, "Write Failure")
                    End If
                Catch ex As Exception
                    MsgBox("Failed to write Circuit Dataset: " & ex.Message, MsgBoxStyle.Exclamation, "Write Failure")
                End Try
                Try
                    ' The temporary file is deleted whether or not the upload succeeded.
                    System.IO.File.Delete(filePath)
                Catch ex As Exception
                    'consume this
                End Try

            Else
                Try
                    ' Both the current data and the load-time snapshot are passed to the helper.
                    ' On failure only a message is shown, and the close still goes ahead.
                    [Global].Functions.WriteDatasetWithBackup(DataPath, "AutoStart.xml", Me.Data, Data_Copy)
                    Data_Copy = Data.Copy
                Catch ex As Exception
                    MsgBox("Operation Aborted, Error saving Autostart Backup Data: " & ex.Message & vbCrLf & vbCrLf & ex.StackTrace)
                End Try
            End If
        End If


    End Sub

    ''' <summary>
    ''' Requires a shown source. A row is added only if the mapping dialog returns OK, and it is
    ''' appended to the list without reloading the rest.
    ''' </summary>
    Private Sub AddWriteBackToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles AddWriteBackToolStripMenuItem.Click
        If PreviousLVI Is Nothing Then
            Exit Sub
        End If


        Dim daswm As New DetailAutoStartWriteMapping
        daswm.Display(DataPath)
        If daswm.result <> DialogResult.OK Then
            Exit Sub
        End If

        Dim dr As DataRow = Data.Tables("WRITEBACK").NewRow

        dr("WRITEBACKTAG") = daswm.resultTarget
        dr("WRITEBACKVALUE") = daswm.resultValue
        ' The parent id comes from the source row stored in PreviousLVI.Tag, read late-bound.
        dr("AUTOSTARTSOURCE_Id") = PreviousLVI.Tag.item("AUTOSTARTSOURCE_Id")

        Data.Tables("WRITEBACK").Rows.Add(dr)

        SetView(WriteBack, New DataRow() {dr})
    End Sub

    Private Sub RemoveWriteBackToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles RemoveWriteBackToolStripMenuItem.Click
        If WriteBack.SelectedItems.Count = 0 Then
            Exit Sub
        End If
        Dim LVI As ListViewItem = WriteBack.SelectedItems(0)

        ' The item's Tag is the row SetView stored, so removing it takes the row out of the table.
        Data.Tables("WRITEBACK").Rows.Remove(LVI.Tag)
        WriteBack.Items.Remove(LVI)
    End Sub

    ''' <summary>
    ''' Works like AddWriteBackToolStripMenuItem_Click, but passes the loaded scanner items to the
    ''' dialog.
    ''' </summary>
    Private Sub AddScanItemToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles AddScanItemToolStripMenuItem.Click
        If PreviousLVI Is Nothing Then
            Exit Sub
        End If

        Dim dass As New DetailAutoStartScanMapping
        dass.Display(dsScanItems, DataPath)
        If dass.result <> DialogResult.OK Then
            Exit Sub
        End If

        Dim dr As DataRow = Data.Tables("SCANITEMSOURCETAG").NewRow

        dr("SCANITEM") = dass.resultScanItem
        dr("SOURCETAG") = dass.resultSource
        dr("AUTOSTARTSOURCE_Id") = PreviousLVI.Tag.item("AUTOSTARTSOURCE_Id")

        Data.Tables("SCANITEMSOURCETAG").Rows.Add(dr)

        SetView(ScanItem, New DataRow() {dr})
    End Sub

    Private Sub RemoveScanItemToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles RemoveScanItemToolStripMenuItem.Click
        If ScanItem.SelectedItems.Count = 0 Then
            Exit Sub
        End If
        Dim LVI As ListViewItem = ScanItem.SelectedItems(0)

        Data.Tables("SCANITEMSOURCETAG").Rows.Remove(LVI.Tag)
        ScanItem.Items.Remove(LVI)
    End Sub
    ''' <summary>
    ''' The new row gets empty strings so SelectedIndexChanged can load it into the boxes.
    ''' Cancelling the InputBox gives an empty name.
    ''' </summary>
    Private Sub AddSourceToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles AddSourceToolStripMenuItem.Click
        Dim dr As DataRow = Data.Tables("AUTOSTARTSOURCE").NewRow()

        dr("Name") = InputBox("Enter Display Name")
        dr("EVALUATIONTAG") = ""
        dr("EVALUATIONVALUE") = ""
        dr("TRIGGERTAG") = ""
        dr("TRIGGERVALUE") = ""
        dr("SCANITEMASSIGNMENT") = ""

        Dim LVI As ListViewItem = NameView.Items.Add(dr("Name"))

        LVI.Tag = dr

        Data.Tables("AUTOSTARTSOURCE").Rows.Add(dr)
        ' Selecting the new item raises SelectedIndexChanged, which saves the previous source and
        ' shows this one.
        LVI.Selected = True
    End Sub

    Private Sub RemoveSourceToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles RemoveSourceToolStripMenuItem.Click
        If NameView.SelectedItems.Count <= 0 Then
            Exit Sub
        End If

        ' Clearing PreviousLVI stops SavePreviousLVI from writing the boxes into the row that is
        ' being removed.
        If NameView.SelectedItems(0) Is PreviousLVI Then
            PreviousLVI = Nothing
        End If

        Data.Tables("AUTOSTARTSOURCE").Rows.Remove(NameView.SelectedItems(0).Tag)
        NameView.Items.Remove(NameView.SelectedItems(0))
    End Sub
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        _source = 0
        ShowPicker()
    End Sub

    ''' <summary>
    ''' The picker is created and loaded only once and then reused, so its DataPath is fixed at the
    ''' first call.
    ''' </summary>
    Private Sub ShowPicker()
        If _picker Is Nothing Then
            _picker = New AdministrationUniversalTagPicker
            _picker.DisplayForm(DataPath)
        End If
        _picker.Visible = True
    End Sub

    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        _source = 1
        ShowPicker()
    End Sub

    ''' <summary>
    ''' Sends the picked tag to the target chosen in _source. Cases 2 and 3 add a child row with "0"
    ''' as a placeholder for the other column.
    ''' </summary>
    Private Sub SourceChanged(selection As String) Handles _picker.OnSelection
        Select Case _source
            Case 0 'e tag
                ETag.Text = selection
            Case 1 't tag
                TTag.Text = selection
            Case 2 't val
                If PreviousLVI Is Nothing Then
                    Exit Sub
                End If

                Dim dr As DataRow = Data.Tables("WRITEBACK").NewRow

                dr("WRITEBACKTAG") = selection
                dr("WRITEBACKVALUE") = "0"
                dr("AUTOSTARTSOURCE_Id") = PreviousLVI.Tag.item("AUTOSTARTSOURCE_Id")

                Data.Tables("WRITEBACK").Rows.Add(dr)
                Dim lvi As New ListViewItem(New String() {selection, "0"})
                WriteBack.Items.Add(lvi)
            Case 3 'scan item
                If PreviousLVI Is Nothing Then
                    Exit Sub
                End If

                Dim dr As DataRow = Data.Tables("SCANITEMSOURCETAG").NewRow

                dr("SCANITEM") = "0"
                dr("SOURCETAG") = selection
                dr("AUTOSTARTSOURCE_Id") = PreviousLVI.Tag.item("AUTOSTARTSOURCE_Id")

                Data.Tables("SCANITEMSOURCETAG").Rows.Add(dr)
                Dim lvi As New ListViewItem(New String() {"0", selection})
                ScanItem.Items.Add(lvi)
        End Select
    End Sub
End Class
