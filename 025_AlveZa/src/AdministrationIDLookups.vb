''' <summary>
''' Edits a dataset of ID lookup lists. Each LOOKUPLIST row owns SOURCE, ITEM and UNKNOWNSTATE rows,
''' all linked by LOOKUPLIST_Id. The list views and the unknown-state text box show the rows of the
''' one selected list, and each ListViewItem keeps its DataRow in Tag, so edits write straight into
''' the dataset. Setting IDLookupDataset also takes a Copy as a snapshot, and the GetXml text of the
''' live dataset is compared with the snapshot's to decide whether saving or the close prompt is
''' needed. SaveData uploads to an engine server for an HTTP data path and writes a file otherwise;
''' a local save raises IDLookup_Dataset_Accepted, which this form itself handles to rebuild its
''' lists. Colour, text, source and range dialogs report back through events whose handlers update
''' the tagged rows and close the dialog, and IDLookupDataset must be set before Load reads its
''' LOOKUPLIST table.
''' </summary>
Public Class AdministrationIDLookups

#Region "Declarations"

    ''' <summary>
    ''' Live dataset shown by the views. Every ListViewItem.Tag points at one of its rows, so
    ''' replacing it, as ProcessEvent does, means the lists must be rebuilt before any tagged row is
    ''' used again.
    ''' </summary>
    Private dsIDLookups As DataSet
    ''' <summary>
    ''' Snapshot taken when the dataset is assigned and after each successful save. Its GetXml text
    ''' is the baseline for change detection in SaveData and FormClosing; no code here compares row
    ''' states.
    ''' </summary>
    Private dsIDLookups_Original As DataSet
    ''' <summary>
    ''' Prefix to which file names such as Tag.xml, Table.xml and Environment.xml are appended by
    ''' plain concatenation, so a local folder needs its trailing separator. A value starting with
    ''' HTTP, in any case, sends SaveData down the upload branch.
    ''' </summary>
    Private sDataPath As String
    Private bChangingForm As Boolean = False
    ''' <summary>
    ''' Text of the value column captured in BeforeLabelEdit, put back by lvItem_AfterLabelEdit when
    ''' the new value is rejected.
    ''' </summary>
    Private sLastItemValue As String = ""

    ''' <summary>
    ''' Shared by every instance of the form. ValidateInserts skips all of its checks while this is
    ''' Nothing.
    ''' </summary>
    Public Shared BeltadorTagList As AlveZa.Components.Tags.TagList

#End Region

#Region "Properties"


    ''' <summary>
    ''' Assigning through this property runs CheckFunctionality, so the engine version is looked up
    ''' on each assignment. ProcessEvent writes sDataPath directly and skips that check.
    ''' </summary>
    Public Property DataPath() As String
        Get
            Return sDataPath
        End Get
        Set(ByVal value As String)
            sDataPath = value
            CheckFunctionality()
        End Set
    End Property

    ''' <summary>
    ''' The setter calls Copy on the new value, so the value must not be Nothing, and the form
    ''' starts in the unchanged state.
    ''' </summary>
    Public Property IDLookupDataset() As DataSet
        Get
            Return dsIDLookups
        End Get
        Set(ByVal value As DataSet)
            dsIDLookups = value
            dsIDLookups_Original = dsIDLookups.Copy()
        End Set
    End Property

#End Region

#Region "Events"

    ''' <summary>
    ''' Raised by a successful local save with the saved dataset and path. Load subscribes
    ''' ProcessEvent to it, so each raise also refreshes this form.
    ''' </summary>
    Public Event IDLookup_Dataset_Accepted(sender As Object, dsIDLookups As DataSet, sDataPath As String)

    ''' <summary>
    ''' Lets outside code push a dataset to every subscriber, this form's ProcessEvent included,
    ''' without saving. The snapshot stays as it was, so pushed data that differs from it counts as
    ''' unsaved when the form closes.
    ''' </summary>
    Public Sub RaiseDatasetEvent(ByVal sender As Object, ByVal dsCircuitDataset As DataSet, ByVal sDataPath As String)
        RaiseEvent IDLookup_Dataset_Accepted(sender, dsCircuitDataset, sDataPath)
    End Sub

    ''' <summary>
    ''' Takes the supplied dataset and path, rebuilds the list view from LOOKUPLIST, and reselects
    ''' any list whose description matches the previously selected one, ignoring case.
    ''' </summary>
    Private Sub ProcessEvent(ByVal sender As Object, dsIDLookups As DataSet, sDataPath As String)
        Me.dsIDLookups = dsIDLookups
        Me.sDataPath = sDataPath

        'reset listview
        Dim listname As String = ""
        ' The description is captured instead of the row, because the incoming dataset may hold
        ' different row objects, and matching by Tag reference could then find nothing.
        If (lvList.SelectedItems.Count > 0) Then
            listname = lvList.SelectedItems(0).SubItems(0).Text
        End If
        ' All three views are cleared first, so SetListRow adds fresh items instead of finding
        ' stale ones. The source and item views stay empty until reselection below raises
        ' SelectedIndexChanged.
        lvList.Items.Clear()
        lvSource.Items.Clear()
        lvItem.Items.Clear()
        For i = 0 To dsIDLookups.Tables("LOOKUPLIST").Rows.Count - 1
            SetListRow(dsIDLookups.Tables("LOOKUPLIST").Rows(i))
        Next
        If (Not String.IsNullOrWhiteSpace(listname)) Then
            ' When several lists share the description, each match gets selected. Once more than
            ' one is selected, lvList_SelectedIndexChanged clears and disables the detail editors.
            For Each lvi As ListViewItem In lvList.Items
                If (lvi.SubItems(0).Text.Equals(listname, StringComparison.CurrentCultureIgnoreCase)) Then
                    lvi.Selected = True
                End If
            Next
        End If
    End Sub

#End Region

#Region "Load and Save"

    Private Sub AdministrationIDLookups_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Identical XML text means nothing to save, and the form closes without asking. Otherwise:
        ' Yes saves, No closes and drops the edits, Cancel keeps the form open.
        If dsIDLookups.GetXml <> dsIDLookups_Original.GetXml Then
            Select Case MsgBox("Lookup information has changed, would you like to save now?", MsgBoxStyle.YesNoCancel, "Save Changes?")
                Case MsgBoxResult.Yes
                    SaveData()
                    ' SaveData replaces the snapshot only on success. A remaining mismatch means
                    ' the write failed or the server refused it, so closing is cancelled to keep
                    ' the edits.
                    If dsIDLookups.GetXml <> dsIDLookups_Original.GetXml Then e.Cancel = True
                Case MsgBoxResult.No
                Case MsgBoxResult.Cancel
                    e.Cancel = True
            End Select
        End If
    End Sub

    Private Sub AdministrationIDLookups_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' Passes the form caption to the analytics singleton before any data is read.
        DataservAnalytics.Analytics.Instance.Form(Me.Text)
        'load list, source, item, and unknown state
        For i = 0 To dsIDLookups.Tables("LOOKUPLIST").Rows.Count - 1
            SetListRow(dsIDLookups.Tables("LOOKUPLIST").Rows(i))
        Next
        ' Installs the success and warning image list on lvItem, which later calls reuse by index.
        ValidateInserts()
        ' Attaching the handler here means a RaiseDatasetEvent call made before Load reaches no
        ' handler in this form.
        AddHandler Me.IDLookup_Dataset_Accepted, New IDLookup_Dataset_AcceptedEventHandler(AddressOf ProcessEvent)
    End Sub

#End Region

#Region "List"

    ''' <summary>
    ''' Updates the list item whose Tag is this exact DataRow, compared by reference, or appends a
    ''' new one. Calling it twice with the same row never duplicates an item, but an equal row from
    ''' another dataset gets its own item.
    ''' </summary>
    Private Sub SetListRow(ByVal dr As DataRow)
        Dim lvi As ListViewItem = Nothing
        For Each item As ListViewItem In lvList.Items
            If CType(item.Tag, DataRow) Is dr Then
                lvi = item
                Exit For
            End If
        Next
        If (lvi Is Nothing) Then
            lvi = lvList.Items.Add(dr("description"))
            lvi.Tag = dr
        Else
            lvi.SubItems(0).Text = CType(dr("description"), String)
        End If
    End Sub

    Private Sub lvList_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles lvList.SelectedIndexChanged
        ' Only a single selected list loads its details. Zero or several selections clear and
        ' disable the source, item and unknown-state editors, so no edit can land on an ambiguous
        ' list.
        If lvList.SelectedItems.Count = 1 Then
            SetListDetails(lvList.SelectedItems(0).Tag)
        Else
            lvSource.Items.Clear()
            lvSource.Enabled = False

            lvItem.Items.Clear()
            lvItem.Enabled = False

            txtUnknown.Enabled = False
            txtUnknown.Text = ""
            cmdUnknownColors.Enabled = False
        End If
        ' Runs in both branches so the item icons match the items and first source now shown.
        ValidateInserts()
    End Sub

    ''' <summary>
    ''' Refills the source and item views and the unknown-state box from rows sharing the list's
    ''' LOOKUPLIST_Id. Items come back sorted ascending by Value; sources keep table order.
    ''' </summary>
    Private Sub SetListDetails(ByVal dr As DataRow)
        'set footer lists
        lvSource.Items.Clear()
        lvItem.Items.Clear()
        lvSource.Enabled = True
        lvItem.Enabled = True
        txtUnknown.Enabled = True
        cmdUnknownColors.Enabled = True

        ' The id is concatenated into each Select filter, so list 7 produces the filter
        ' LOOKUPLIST_Id=7.
        Dim listid As Integer = dr("LOOKUPLIST_Id")
        Dim srcs() As DataRow = dsIDLookups.Tables("SOURCE").Select("LOOKUPLIST_Id=" & listid.ToString)
        ' The Value ASC sort is why items appear in value order after any call that reloads the
        ' details, such as AddRange.
        Dim itms() As DataRow = dsIDLookups.Tables("ITEM").Select("LOOKUPLIST_Id=" & listid.ToString, "Value ASC")
        Dim unks() As DataRow = dsIDLookups.Tables("UNKNOWNSTATE").Select("LOOKUPLIST_Id=" & listid.ToString)

        'add to the list
        For i = 0 To srcs.Count - 1
            SetSourceRow(srcs(i))
        Next
        For i = 0 To itms.Count - 1
            SetItemRow(itms(i))
        Next

        ' Requires at least one UNKNOWNSTATE row for the list, since unks(0) throws when there is
        ' none; mnuNewList_Click and cmdImport_Click create it. Setting Text also raises
        ' txtUnknown_TextChanged, which writes the same text back to the row.
        txtUnknown.Text = unks(0)("display")
        ' Colours are stored as signed ARGB integers from ToArgb and restored with FromArgb.
        txtUnknown.ForeColor = Color.FromArgb(unks(0)("forecolor"))
        txtUnknown.BackColor = Color.FromArgb(unks(0)("backcolor"))
        ' Keeping the row in Tag lets SetTextFromDialog and SetColorFromDialog tell the
        ' unknown-state target from an item target by reference.
        txtUnknown.Tag = unks(0)
    End Sub

    ''' <summary>
    ''' Creates a list together with its UNKNOWNSTATE row, keeping the one-unknown-state-per-list
    ''' rule that SetListDetails and txtUnknown_TextChanged rely on.
    ''' </summary>
    Private Sub mnuNewList_Click(sender As System.Object, e As System.EventArgs) Handles mnuNewList.Click
        Dim dr As DataRow = dsIDLookups.Tables("LOOKUPLIST").NewRow
        dr("description") = InputBox("Enter List Description", "New List", "Default List Name")
        ' InputBox returns an empty string on Cancel as well as for empty input. Either way the
        ' default name is used, so the list is created regardless.
        If dr("description") = "" Then dr("description") = "Default List Name"
        dsIDLookups.Tables("LOOKUPLIST").Rows.Add(dr)
        ' AcceptChanges marks the rows unchanged. Pending work is therefore found only by
        ' comparing XML with the snapshot, never by row state.
        dsIDLookups.AcceptChanges()

        Dim drunknown As DataRow = dsIDLookups.Tables("UNKNOWNSTATE").NewRow
        drunknown("display") = "Default Unknown State"
        drunknown("spanish") = "Estado Desconocido"
        drunknown("forecolor") = Color.Black.ToArgb
        drunknown("backcolor") = Color.FromKnownColor(KnownColor.Control).ToArgb
        ' Links the unknown state to the new list through the id already present on dr. Nothing in
        ' this method assigns that id itself.
        drunknown("LOOKUPLIST_Id") = dr("LOOKUPLIST_Id")
        dsIDLookups.Tables("UNKNOWNSTATE").Rows.Add(drunknown)
        dsIDLookups.AcceptChanges()

        ' The new list is appended but not selected, so the detail views keep showing the previous
        ' selection.
        SetListRow(dr)
        cmdSave.Enabled = True
    End Sub

    Private Sub mnuDeleteList_Click(sender As System.Object, e As System.EventArgs) Handles mnuDeleteList.Click
        DeleteList()
    End Sub

    Private Sub lvList_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles lvList.KeyUp
        If e.KeyCode = Keys.Delete Then
            DeleteList()
        End If
    End Sub

    Private Sub DeleteList()
        ' Only a single selected list is removed, matching the selection rule of the detail views.
        If lvList.SelectedItems.Count = 1 Then
            ' Removes only the LOOKUPLIST row taken from the item's Tag. This code leaves the
            ' list's SOURCE, ITEM and UNKNOWNSTATE rows in their tables.
            dsIDLookups.Tables("LOOKUPLIST").Rows.Remove(lvList.SelectedItems(0).Tag)
            ' Removing the selected item changes the selection, which clears and disables the
            ' detail editors through lvList_SelectedIndexChanged.
            lvList.Items.Remove(lvList.SelectedItems(0))
            cmdSave.Enabled = True
        End If
    End Sub

    Private Sub lvList_MouseDown(sender As Object, e As MouseEventArgs) Handles lvList.MouseDown
        ' The menu opens at the pointer whether or not an item is under it, so each menu handler
        ' checks the selection itself.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            mnuLists.Show(lvList, e.X, e.Y)
        End If
    End Sub

#End Region

#Region "Items"

    Private Sub lvItem_BeforeLabelEdit(sender As Object, e As LabelEditEventArgs) Handles lvItem.BeforeLabelEdit
        ' e.Item indexes lvItem.Items; the value column is sub-item 0.
        sLastItemValue = lvItem.Items(e.Item).SubItems(0).Text
    End Sub

    ''' <summary>
    ''' Accepts an inline edit of the value column only as an integer with no duplicate in the same
    ''' list. Otherwise it shows a message and puts the old text back, and an accepted value is
    ''' written to the row.
    ''' </summary>
    Private Sub lvItem_AfterLabelEdit(sender As Object, e As LabelEditEventArgs) Handles lvItem.AfterLabelEdit
        ' A Nothing label means the edit was cancelled, so nothing changes.
        If e Is Nothing Or e.Label Is Nothing Then
            Exit Sub
        End If
        Dim value As String = e.Label

        'check to make sure doesn't exists 
        Dim existing() As DataRow = New DataRow() {}
        Dim parsedValue As Integer
        If Int32.TryParse(value, parsedValue) Then
            ' Editing an item of list 3 to 12 runs the filter LOOKUPLIST_Id=3 AND value=12. The
            ' list id comes from the edited item's own row.
            existing = dsIDLookups.Tables("ITEM").Select("LOOKUPLIST_Id=" & CType(lvItem.Items(e.Item).Tag, DataRow)("LOOKUPLIST_Id").ToString & " AND value=" & parsedValue.ToString)
        End If
        ' The duplicate check only looks at items of the same list, and only runs on a value that
        ' parses as an integer.
        If existing.Length <> 0 Then
            MsgBox("Duplicate values are not permitted, value '" & value & "' is already in this list with a display of '" & existing(0)("Display").ToString & "'.", MsgBoxStyle.Exclamation, "Please Reconsider")
            lvItem.Items(e.Item).SubItems(0).Text = sLastItemValue
        ElseIf Not IsNumeric(value) OrElse value.Contains(".") Then
            MsgBox("Value must be an Integer", MsgBoxStyle.OkOnly, "Invalid Data")
            lvItem.Items(e.Item).SubItems(0).Text = sLastItemValue
        Else
            ' Stores the parsed integer in the tagged ITEM row and enables saving.
            CType(lvItem.Items(e.Item).Tag, DataRow)("value") = Int32.Parse(value)
            cmdSave.Enabled = True
        End If
    End Sub

    Private Sub mnuEditItemColors_Click(sender As System.Object, e As System.EventArgs) Handles mnuEditItemColors.Click
        EditItemColors()
    End Sub

    ''' <summary>
    ''' Opens the colour picker seeded with the first selected item's colours. SetColorFromDialog
    ''' later applies the result to every item still selected, not only the first.
    ''' </summary>
    Private Sub EditItemColors()
        If (lvItem.SelectedItems.Count > 0) Then
            Dim ctrl As New Tools_ColorPicker()
            AddHandler ctrl.ColorsChosen, AddressOf SetColorFromDialog
            ' The item's row is passed as the target and comes back in ColorsChosen. The item
            ' branch of SetColorFromDialog uses the selection instead.
            ctrl.DisplayDialog(DataPath, New LookupColor("Temp", lvItem.SelectedItems(0).ForeColor, lvItem.SelectedItems(0).BackColor), lvItem.SelectedItems(0).Tag)
        End If
    End Sub

    Private Sub mnuEditItemText_Click(sender As System.Object, e As System.EventArgs) Handles mnuEditItemText.Click
        'get selected row dr
        If (lvItem.SelectedItems.Count = 1) Then

            'generate datasets
            Dim dsTags As New DataSet
            ' Reading the schema before the data fixes TAG column names and types, such as TagType
            ' and BitPos as integers, with Alias and InitialValue optional.
            dsTags.ReadXmlSchema(New System.IO.StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""TAGS"">    <xs:complexType>      <xs:sequence>        <xs:element name=""TAG"">          <xs:complexType>            <xs:sequence>              <xs:element name=""Name"" type=""xs:string"" />              <xs:element name=""GroupName"" type=""xs:string"" />              <xs:element name=""Source"" type=""xs:string"" />              <xs:element name=""TagType"" type=""xs:int"" />              <xs:element name=""BitPos"" type=""xs:int"" />              <xs:element name=""Alias"" type=""xs:string"" minOccurs=""0"" />              <xs:element name=""InitialValue"" type=""xs:string"" minOccurs=""0"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))
            ' The file name is appended directly to the data path, so the path must end with its
            ' separator.
            dsTags.ReadXml(sDataPath & "Tag.xml")

            Dim ctrl As New Tools_InsertBuilder()
            AddHandler ctrl.TextAccepted, AddressOf SetTextFromDialog
            ctrl.DisplayForm(dsTags, lvItem.SelectedItems(0).SubItems(1).Text, CType(lvItem.SelectedItems(0).Tag, DataRow))

        End If
    End Sub

    ''' <summary>
    ''' Writes the accepted text to the unknown state when the target is the row in txtUnknown.Tag.
    ''' Otherwise it writes to the first item view entry tagged with that row, updating both the
    ''' display cell and the display column. A Nothing sender comes from the inline editor, which
    ''' has no dialog to close.
    ''' </summary>
    Private Sub SetTextFromDialog(sender As [Object], newText As String, target As DataRow)
        If target Is CType(txtUnknown.Tag, DataRow) Then
            txtUnknown.Text = newText
            ' The text box change above already fires txtUnknown_TextChanged. This line also
            ' writes the row directly, so the row is updated even without a selected list.
            CType(txtUnknown.Tag, DataRow)("display") = newText
        Else
            For Each lvi As ListViewItem In lvItem.Items
                If CType(lvi.Tag, DataRow) Is target Then
                    lvi.SubItems(1).Text = newText
                    CType(lvi.Tag, DataRow)("display") = newText
                    Exit For
                End If
            Next
        End If

        If (sender IsNot Nothing) Then
            DirectCast(sender, Form).Close()
        End If
        cmdSave.Enabled = True
    End Sub

    ''' <summary>
    ''' Applies the chosen colours to the unknown state when the target is its row. Otherwise it
    ''' ignores the target and colours every currently selected item. Colours go to both the view
    ''' and the rows.
    ''' </summary>
    Private Sub SetColorFromDialog(sender As [Object], [Foreground] As Color, Background As Color, target As DataRow)
        If target Is CType(txtUnknown.Tag, DataRow) Then
            txtUnknown.ForeColor = [Foreground]
            txtUnknown.BackColor = Background
            ' Stored as ARGB integers so SetListDetails and SetItemRow can restore them with
            ' FromArgb.
            CType(txtUnknown.Tag, DataRow)("forecolor") = [Foreground].ToArgb
            CType(txtUnknown.Tag, DataRow)("backcolor") = Background.ToArgb
        Else
            For Each lvi As ListViewItem In lvItem.SelectedItems
                lvi.ForeColor = [Foreground]
                lvi.BackColor = Background
                CType(lvi.Tag, DataRow)("forecolor") = [Foreground].ToArgb
                CType(lvi.Tag, DataRow)("backcolor") = Background.ToArgb
            Next
        End If

        ' The sender must be the picker form, because the cast throws for anything else.
        DirectCast(sender, Form).Close()
        sender = Nothing
        cmdSave.Enabled = True
    End Sub

    Private Sub mnuEditItemDefault_Click(sender As System.Object, e As System.EventArgs) Handles mnuEditItemDefault.Click
        ' The default flag is set from exactly one selected item.
        If (lvItem.SelectedItems.Count = 1) Then
            SetItemAsDefault(lvItem.SelectedItems(0))
        End If
    End Sub

    Private Sub mnuEditItemSubmitable_Click(sender As System.Object, e As System.EventArgs) Handles mnuEditItemSubmitable.Click
        ToggleItemSubmitable()
    End Sub

#Region "Modifications"
    ''' <summary>
    ''' Makes the given item the only default among the shown items: it gets isDefault True and
    ''' every other item False, and sub-item 2 mirrors the value. For a table without an isDefault
    ''' column, sub-item 2 shows False. Errors on one item are caught so the rest are still
    ''' processed.
    ''' </summary>
    Private Sub SetItemAsDefault(lvi As ListViewItem)
        For i = 0 To lvItem.Items.Count - 1
            Try
                Dim listItem As ListViewItem = lvItem.Items(i)
                Dim dr As DataRow = CType(listItem.Tag, DataRow)
                If (dr.Table.Columns.Contains("isDefault")) Then
                    ' Compared by ListViewItem identity, so only the passed item is marked even if
                    ' another has the same text.
                    If (listItem.Equals(lvi)) Then
                        dr("isDefault") = True
                    Else
                        dr("isDefault") = False
                    End If

                    listItem.SubItems(2).Text = dr("isDefault").ToString
                Else
                    ' Assigning the Boolean False to Text stores the string False.
                    listItem.SubItems(2).Text = False
                End If
            Catch ex As Exception

            End Try
        Next
        ' Enabled even when no row changed, for example when the table lacks the column.
        cmdSave.Enabled = True
    End Sub

    ''' <summary>
    ''' Flips isSubmitable on each selected item independently and mirrors it in sub-item 3. A
    ''' DBNull flag counts as False, so it becomes True.
    ''' </summary>
    Private Sub ToggleItemSubmitable()
        For i = 0 To lvItem.SelectedItems.Count - 1
            Try
                Dim listItem As ListViewItem = lvItem.SelectedItems(i)
                Dim dr As DataRow = CType(listItem.Tag, DataRow)
                If (dr.Table.Columns.Contains("isSubmitable")) Then
                    ' IIf returns Object and Not is applied late-bound, so the stored value must
                    ' convert to Boolean. Any failure is caught per item.
                    dr("isSubmitable") = Not IIf(dr("isSubmitable") Is DBNull.Value,
                                                 False,
                                                 dr("isSubmitable"))

                    listItem.SubItems(3).Text = dr("isSubmitable").ToString
                Else
                    listItem.SubItems(3).Text = False
                End If
            Catch ex As Exception

            End Try
        Next

        cmdSave.Enabled = True
    End Sub
#End Region

#Region "New"

    Private Sub mnuNewItemLowest_Click(sender As System.Object, e As System.EventArgs) Handles mnuNewItemLowest.Click
        ' Mode 1 takes the smallest unused value counting up from 0.
        NewItem(1)
    End Sub

    Private Sub mnuNewItemHighest_Click(sender As System.Object, e As System.EventArgs) Handles mnuNewItemHighest.Click
        ' Mode 2 takes one above the largest value shown.
        NewItem(2)
    End Sub

    Private Sub mnuNewItemSpecific_Click(sender As System.Object, e As System.EventArgs) Handles mnuNewItemSpecific.Click
        ' Mode 3 suggests one above the largest value but accepts any typed value that is not
        ' already shown.
        NewItem(3)
    End Sub

    ''' <summary>
    ''' Builds an ITEM row for the selected list, picks its value by mode, asks for display text,
    ''' and adds it with default colours and a spanish text of an asterisk followed by the display.
    ''' A list must be selected, because SelectedItems(0) is read unconditionally.
    ''' </summary>
    Private Sub NewItem(mode As Integer)
        Dim dr As DataRow = dsIDLookups.Tables("ITEM").NewRow
        dr("LOOKUPLIST_Id") = CType(lvList.SelectedItems(0).Tag, DataRow)("LOOKUPLIST_Id")

        'get int value
        Dim nValue As Decimal
        Select Case mode
            Case 1 'lowest
                nValue = 0
                Dim conflict As Boolean = False
                ' Rescans every item for each candidate and compares the value cell's text. With
                ' values 0, 1 and 3 shown, it tests 0, then 1, then 2, and stops at 2.
                Do
                    For Each lvi As ListViewItem In lvItem.Items
                        If lvi.SubItems(0).Text = nValue.ToString Then
                            conflict = True
                            Exit For
                        End If
                    Next
                    If conflict Then
                        nValue += 1
                        conflict = False
                    Else
                        Exit Do
                    End If
                Loop

            Case 2 'highest
                ' Any item text that Decimal.Parse rejects throws out of this method. With values
                ' 4 and 9 the result is 10; with only -5 and -2, or with no items, it is 1.
                For Each lvi As ListViewItem In lvItem.Items
                    If Decimal.Parse(lvi.SubItems(0).Text) > nValue Then
                        nValue = Decimal.Parse(lvi.SubItems(0).Text)
                    End If
                Next
                nValue += 1

            Case 3 'specific
                For Each lvi As ListViewItem In lvItem.Items
                    If Decimal.Parse(lvi.SubItems(0).Text) > nValue Then
                        nValue = Decimal.Parse(lvi.SubItems(0).Text)
                    End If
                Next
                nValue += 1

                Try
                    ' An empty string from Cancel, or non-numeric text, makes Decimal.Parse throw.
                    ' The catch then shows a message and abandons the unadded row.
                    nValue = Decimal.Parse(InputBox("Enter new value.", "New Lookup Item", nValue.ToString))
                    For Each lvi As ListViewItem In lvItem.Items
                        If lvi.SubItems(0).Text = nValue.ToString Then
                            MsgBox("Value '" & nValue.ToString & "' already exists.", MsgBoxStyle.OkOnly, "Invalid Data")
                            Exit Sub
                        End If
                    Next
                Catch ex As Exception
                    MsgBox("Value must be an Integer", MsgBoxStyle.OkOnly, "Invalid Data")
                    Exit Sub
                End Try
        End Select

        'get the default display
        Dim strDisplay As String = "Default Value " & Now().Ticks
        strDisplay = InputBox("Enter Base Value", "Text to dispaly for value '" & nValue & "'", strDisplay)
        ' Blank text, Cancel included, abandons the row. It was never added to the table, so
        ' nothing has to be undone.
        If strDisplay = "" Then
            MsgBox("Value cannot be blank.", MsgBoxStyle.Exclamation, "Invalid Entry")
            Exit Sub
        End If

        ' The Decimal is converted to the value column's type when assigned.
        dr("value") = nValue
        dr("display") = strDisplay
        dr("spanish") = "*" & strDisplay
        dr("forecolor") = Color.Black.ToArgb
        dr("backcolor") = Color.FromKnownColor(KnownColor.Control).ToArgb
        ' The row is added and accepted before SetItemRow, so the new view item tags a row that is
        ' already in the table.
        dsIDLookups.Tables("ITEM").Rows.Add(dr)
        dsIDLookups.AcceptChanges()
        ' No view item tags the new row yet, so SetItemRow appends one with the row's colours.
        SetItemRow(dr)
        cmdSave.Enabled = True
    End Sub
#End Region

#Region "Range"

    Private Sub mnuEnterRange_Click(sender As System.Object, e As System.EventArgs) Handles mnuEnterRange.Click
        ' The dialog is modal. AddRange runs from its MessageAdded event and closes it.
        Dim ctrl As New DetailIDLookupAddRange()
        AddHandler ctrl.MessageAdded, AddressOf AddRange
        ctrl.ShowDialog()
    End Sub

    ''' <summary>
    ''' Parses one number,text entry per line. A new number becomes an ITEM row of the selected
    ''' list, and an existing number asks whether to replace its display. A line that fails is
    ''' reported and skipped, and the details are then reloaded so new rows appear in value order.
    ''' </summary>
    Private Sub AddRange(sender As [Object], sMessages As String)
        CType(sender, DetailIDLookupAddRange).Close()
        Dim lookupId As Integer = CType(lvList.SelectedItems(0).Tag, DataRow)("LOOKUPLIST_Id")


        ' Splits on vbNewLine, the CR LF pair, so lines separated by LF alone stay joined into one
        ' entry.
        Dim lines As String() = Split(sMessages, vbNewLine)
        For i = 0 To lines.Length - 1
            Try
                Dim comma As Integer = lines(i).IndexOf(",")
                ' comma > 0 skips blank lines, lines without a comma, and lines that start with
                ' one.
                If (comma > 0) Then

                    ' Mid is 1-based. For "12,Motor fault" the comma index is 2, so Mid(line, 1,
                    ' 2) gives 12 and Mid(line, 4, 12) gives "Motor fault"; a space after the
                    ' comma would stay at the start of the text.
                    Dim messageNumber As Decimal = Decimal.Parse(Mid(lines(i), 1, comma))
                    Dim messageText As String = Mid(lines(i), comma + 2, lines(i).Length - comma)

                    ' The Decimal goes into the filter through ToString, so 12 makes value = 12
                    ' for the selected list.
                    Dim existing As DataRow() = dsIDLookups.Tables("ITEM").Select("LOOKUPLIST_Id = " & lookupId.ToString & " AND value = " & messageNumber.ToString)
                    If (existing.Length = 0) Then
                        'save changes
                        Dim dr As DataRow = dsIDLookups.Tables("ITEM").NewRow
                        dr("LOOKUPLIST_Id") = lookupId
                        dr("value") = messageNumber
                        dr("display") = messageText
                        dr("spanish") = "*" & messageText
                        dr("forecolor") = Color.Black.ToArgb
                        dr("backcolor") = Color.FromKnownColor(KnownColor.Control).ToArgb
                        dsIDLookups.Tables("ITEM").Rows.Add(dr)
                        dsIDLookups.AcceptChanges()
                        cmdSave.Enabled = True
                    Else
                        ' Answering No keeps the existing display and leaves this line with no
                        ' effect.
                        If MsgBox("A lookup item of value " & messageNumber & " already exists with display '" & existing(0)("display") & "'.  Would you like to replace it with the display '" & messageText & "'?", MsgBoxStyle.YesNo, "Duplicate Message Number '" + messageNumber.ToString + "'") = MsgBoxResult.Yes Then
                            existing(0)("display") = messageText
                            cmdSave.Enabled = True
                        End If

                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("Failure adding row: '{0}' because '{1}'", lines(i), ex.Message))
            End Try
        Next

        'Refresh list detail
        SetListDetails(lvList.SelectedItems(0).Tag)
    End Sub

#End Region

#Region "Delete"

    Private Sub mnuDeleteItem_Click(sender As System.Object, e As System.EventArgs) Handles mnuDeleteItem.Click
        DeleteItems()
    End Sub

    Private Sub lvItem_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles lvItem.KeyUp
        If e.KeyCode = Keys.Delete Then
            DeleteItems()
        End If
    End Sub

    Private Sub DeleteItems()
        ' Does nothing when no item is selected.
        If Me.lvItem.SelectedItems.Count > 0 Then
            ' Walks from last to first so each removal does not shift the indexes still to be
            ' visited.
            For i = Me.lvItem.Items.Count - 1 To 0 Step -1
                If Me.lvItem.Items(i).Selected Then
                    'remove from dataset and listview
                    dsIDLookups.Tables("ITEM").Rows.Remove(lvItem.Items(i).Tag)
                    lvItem.Items.Remove(lvItem.Items(i))
                    cmdSave.Enabled = True
                End If
            Next
        End If
    End Sub

    Private Sub lvItem_MouseDown(sender As Object, e As MouseEventArgs) Handles lvItem.MouseDown
        ' lvItem.MouseDown also runs HideTextEditorOnItemMouseDown, so an open inline edit is
        ' committed as the menu opens.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            mnuItems.Show(lvItem, e.X, e.Y)
        End If
    End Sub

#End Region

#End Region

#Region "Source"

    ''' <summary>
    ''' Refreshes the view item tagged with this exact row, or appends one. The item shows value,
    ''' display, and, when the table has the columns, isDefault and isSubmitable; a null default
    ''' shows False and a null submitable shows True. Colours are applied only when appending.
    ''' </summary>
    Private Sub SetItemRow(ByVal dr As DataRow)
        'find row to edit
        For i = 0 To lvItem.Items.Count - 1
            ' Rows are matched by reference, as in SetListRow and SetSourceRow.
            If CType(lvItem.Items(i).Tag, DataRow) Is dr Then
                lvItem.Items(i).SubItems(0).Text = dr("value")
                lvItem.Items(i).SubItems(1).Text = dr("display")
                ' Errors while filling the flag cells are swallowed, so value and display still
                ' show.
                Try
                    If (dr.Table.Columns.Contains("isDefault")) Then
                        If (Not IsDBNull(dr("isDefault"))) Then
                            lvItem.Items(i).SubItems(2).Text = dr("isDefault")
                        Else
                            lvItem.Items(i).SubItems(2).Text = False
                        End If
                    End If

                    If (dr.Table.Columns.Contains("isSubmitable")) Then
                        If (Not IsDBNull(dr("isSubmitable"))) Then
                            lvItem.Items(i).SubItems(3).Text = dr("isSubmitable")
                        Else
                            lvItem.Items(i).SubItems(3).Text = True
                        End If
                    End If
                Catch ex As Exception
                End Try

                ' Leaving here skips the append below, and the existing item keeps the colours it
                ' already had.
                Exit Sub
            End If
        Next

        ' Sub-item order is value, display, default, submitable. SetItemAsDefault,
        ' ToggleItemSubmitable, ValidateInserts and the inline editor rely on these indexes.
        Dim lvi As ListViewItem = lvItem.Items.Add(dr("value"))
        lvi.SubItems.Add(dr("display"))

        Try
            If (dr.Table.Columns.Contains("isDefault")) Then
                If (Not IsDBNull(dr("isDefault"))) Then
                    lvi.SubItems.Add(dr("isDefault"))
                Else
                    lvi.SubItems.Add(False)
                End If
            End If

            If (dr.Table.Columns.Contains("isSubmitable")) Then
                If (Not IsDBNull(dr("isSubmitable"))) Then
                    lvi.SubItems.Add(dr("isSubmitable"))
                Else
                    lvi.SubItems.Add(True)
                End If
            End If
        Catch ex As Exception
        End Try

        ' The row is tagged after the cells are filled, whether or not the flag block threw.
        lvi.Tag = dr
        lvi.ForeColor = Color.FromArgb(dr("forecolor"))
        lvi.BackColor = Color.FromArgb(dr("backcolor"))
    End Sub

    ''' <summary>
    ''' Refreshes the source item tagged with this row, or appends one. Before appending a new
    ''' source, it checks Tag.xml, remote or local, for a TAG row whose Source equals the path. When
    ''' none exists and the path does not start with TABLE, it adds one to group BELTADORTAGS and
    ''' writes the file back.
    ''' </summary>
    Private Sub SetSourceRow(ByVal dr As DataRow, Optional ByVal newSource As Boolean = False)

        'find row to edit
        For i = 0 To lvSource.Items.Count - 1
            If CType(lvSource.Items(i).Tag, DataRow) Is dr Then
                lvSource.Items(i).Text = dr("path")
                lvSource.Items(i).SubItems(1).Text = dr("parameter1")
                lvSource.Items(i).SubItems(2).Text = dr("parameter2")
                Exit Sub
            End If
        Next

        Dim sourceHasTag As Boolean = False

        'ensure tag is in Tag.xml before adding the source
        If newSource AndAlso dr IsNot Nothing Then
            Dim source As String = DirectCast(dr("path"), String)
            ' The last colon-separated part, spaces removed, becomes the default tag name. For
            ' example, a path of A:B: 17 gives DSE17.
            Dim sourceParts As String() = source.Split(":"c)
            Dim sourceNumber As String = sourceParts(sourceParts.Length - 1).Replace(" ", "")
            Dim dsTags As Object = Nothing
            ' An HTTP data path reads Tag.xml through Files.ReadDataSet with the same inline
            ' schema; any other path reads the local copy.
            If (DataPath.StartsWith("HTTP", StringComparison.CurrentCultureIgnoreCase)) Then
                dsTags = Files.ReadDataSet(Files.TAG, "<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""TAGS"">    <xs:complexType>      <xs:sequence>        <xs:element name=""TAG"">          <xs:complexType>            <xs:sequence>              <xs:element name=""Name"" type=""xs:string"" />              <xs:element name=""GroupName"" type=""xs:string"" />              <xs:element name=""Source"" type=""xs:string"" />              <xs:element name=""TagType"" type=""xs:int"" />              <xs:element name=""BitPos"" type=""xs:int"" />              <xs:element name=""Alias"" type=""xs:string"" minOccurs=""0"" />              <xs:element name=""InitialValue"" type=""xs:string"" minOccurs=""0"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>", Me.sDataPath)
            Else
                dsTags = Files.ReadLocalDataSet(Files.TAG)
            End If

            ' If the source is already saved in the tag.xml for Beltador tags we are okay
            For Each row As DataRow In dsTags.Tables("TAG").Rows
                ' Object.Equals on the two strings, so the match is exact and case-sensitive.
                If (row("Source").Equals(source)) Then
                    sourceHasTag = True
                End If
            Next
            ' A source starting with TABLE, in any case, never gets a tag row.
            If (source.StartsWith("TABLE", StringComparison.CurrentCultureIgnoreCase)) Then
                sourceHasTag = True
            End If

            Dim name As String = String.Format("DSE{0}", sourceNumber)
            ' BeltadorTagList must be assigned before a new source is accepted. Unlike
            ' ValidateInserts, nothing here checks it for Nothing.
            Dim tag As Components.Tags.Tag = BeltadorTagList.Tag(CType(dr("path"), String))
            ' A non-empty alias other than N/A replaces the number. An alias of Pump1 gives
            ' DSE_Pump1.
            If (tag IsNot Nothing AndAlso Not String.IsNullOrEmpty(tag.Alias) AndAlso Not tag.Alias.Equals("N/A", StringComparison.CurrentCultureIgnoreCase)) Then
                name = String.Format("DSE_{0}", tag.Alias)
            End If

            If (Not sourceHasTag) Then
                Dim tagrow As DataRow = dsTags.Tables("TAG").NewRow
                tagrow("Name") = name
                tagrow("GroupName") = "BELTADORTAGS"
                tagrow("Source") = dr("path")
                tagrow("TagType") = 8
                tagrow("BitPos") = 0
                dsTags.Tables("TAG").Rows.Add(tagrow)
                Try
                    ' A failed write only shows a message. The source is still added to the view,
                    ' and SourceChanged has already added it to the dataset.
                    Files.WriteDataSet(Files.TAG, DataPath, dsTags)
                Catch ex As Exception
                    MessageBox.Show(String.Format("Failed to Update File.{0}{1}", vbCrLf, ex.Message))
                End Try
            End If
        End If

        ' Columns are path, parameter1 and parameter2. ValidateInserts reads the parameters of the
        ' first source from sub-items 1 and 2.
        Dim source_item As ListViewItem = lvSource.Items.Add(dr("path"))

        source_item.SubItems.Add(dr("parameter1"))
        source_item.SubItems.Add(dr("parameter2"))
        source_item.Tag = dr
    End Sub

    ''' <summary>
    ''' Imports an XML file that has LIST and ITEM tables. Each LIST matches an existing lookup list
    ''' by description, or creates it with an unknown state when missing. Every ITEM with that
    ''' LIST_Id is appended, with colours from its type code through GetColor.
    ''' </summary>
    Private Sub cmdImport_Click(sender As System.Object, e As System.EventArgs) Handles cmdImport.Click
        'show file picker dialog
        Dim ofd As OpenFileDialog = New OpenFileDialog()
        Dim filepath As String = ""
        ofd.Title = "Open File Dialog"
        ofd.InitialDirectory = "C:\"
        ofd.Filter = "XML files (*.xml)|*.xml|XML files (*.xml)|*.xml"
        ' Index 2 selects the second of the two identical XML filter entries.
        ofd.FilterIndex = 2
        ofd.RestoreDirectory = True
        If ofd.ShowDialog() = System.Windows.Forms.DialogResult.OK Then filepath = ofd.FileName
        ' Cancelling the dialog leaves filepath empty and ends the import before anything is read.
        If filepath = "" Then Exit Sub

        'load dataset
        Dim ds As New DataSet
        ds.ReadXml(filepath)

        For Each drList As DataRow In ds.Tables("LIST").Select
            Dim listid As String = drList("LIST_Id")

            'add lookuplist row
            'If DSE 3.0 list already exists, update it.
            Dim lookupliststring As String
            Dim drs() As DataRow =
                dsIDLookups.Tables("LOOKUPLIST").Select(String.Format("description='{0}'",
                                                                      drList("description").ToString.Replace("'", "''")))
            Dim drlookup As DataRow

            ' Only the first match is reused when several lists share the description.
            If drs.Count = 0 Then
                drlookup = dsIDLookups.Tables("LOOKUPLIST").NewRow
                drlookup("description") = drList("description").ToString
                dsIDLookups.Tables("LOOKUPLIST").Rows.Add(drlookup)
                dsIDLookups.AcceptChanges()
            Else
                drlookup = drs(0)
            End If
            ' Read after the row has been added and accepted, then used as text in the filters and
            ' assignments below.
            lookupliststring = drlookup("LOOKUPLIST_Id")

            'add unknownstate
            If dsIDLookups.Tables("UNKNOWNSTATE").Select("LOOKUPLIST_Id=" & lookupliststring).Length = 0 Then
                Dim drunknown As DataRow = dsIDLookups.Tables("UNKNOWNSTATE").NewRow
                drunknown("display") = "Default Unknown State"
                drunknown("spanish") = "Estado Desconocido"
                drunknown("forecolor") = Color.Black.ToArgb
                drunknown("backcolor") = Color.FromKnownColor(KnownColor.Control).ToArgb
                drunknown("LOOKUPLIST_Id") = lookupliststring
                dsIDLookups.Tables("UNKNOWNSTATE").Rows.Add(drunknown)
                dsIDLookups.AcceptChanges()
            End If

            'loop items and add items
            For Each dr As DataRow In ds.Tables("ITEM").Select("LIST_Id = '" & listid.Replace("'", "''") & "'")
                Dim drItem As DataRow = dsIDLookups.Tables("ITEM").NewRow
                drItem("value") = dr("value")
                drItem("display") = dr("display")
                drItem("spanish") = dr("spanish")
                ' The foreground and background come from the same type code, so one call picks
                ' each half of a colour pair.
                drItem("forecolor") = GetColor(dr("type"), True)
                drItem("backcolor") = GetColor(dr("type"), False)
                drItem("LOOKUPLIST_Id") = lookupliststring
                dsIDLookups.Tables("ITEM").Rows.Add(drItem)
                dsIDLookups.AcceptChanges()
                cmdSave.Enabled = True
            Next

            'refresh
            SetListRow(drlookup)
        Next

    End Sub

    Private Sub cmdSave_Click(sender As System.Object, e As System.EventArgs) Handles cmdSave.Click
        ' The same routine that FormClosing uses on Yes.
        SaveData()
    End Sub

    ''' <summary>
    ''' Does nothing when the XML matches the snapshot. An HTTP path sends the dataset to the engine
    ''' server. Any other path writes IDLookups.xml with a backup.
    ''' </summary>
    Private Sub SaveData()
        If dsIDLookups.GetXml <> dsIDLookups_Original.GetXml Then
            ' The prefix test is case-insensitive because of ToUpper.
            If sDataPath.ToUpper.StartsWith("HTTP") Then
                'Upload to server
                Dim oUri As New Uri(sDataPath)
                ' Only the host and port of the data path address the engine; the rest of the URL
                ' is not used here.
                Dim remote_name As String = oUri.Host
                Dim remote_port As String = oUri.Port
                ' The dataset is written to a temporary file because BeltaDorFile is built from a
                ' file path. The file is deleted afterwards whether or not the upload succeeded.
                Dim remote_temp_file_path = IO.Path.GetTempFileName
                dsIDLookups.WriteXml(remote_temp_file_path)

                'write remotely
                Dim df As New BeltaDorFile(remote_temp_file_path)
                df.Name = "IDLookups.xml"

                Dim dsRespose As New DataSet()
                Try
                    ' The file object is serialized to Base64 and sent in the PutFile query. The
                    ' reply's first row carries ResponseStatus, where 1 means success, and
                    ' ObjectData holds the error text otherwise.
                    dsRespose.ReadBeltadorEngineXML(remote_name, remote_port, "PutFile?File=" & AlveZa.Global.Functions.SerializeToBase64(df), 0)
                    If dsRespose.Tables(0).Rows(0)("ResponseStatus") = 1 Then
                        ' Only a confirmed upload updates the snapshot. Unlike the local branch,
                        ' this branch raises no event and leaves cmdSave enabled.
                        dsIDLookups_Original = dsIDLookups.Copy
                    Else
                        MsgBox("Failed to write ID Lookup Dataset: " & dsRespose.Tables(0).Rows(0)("ObjectData"),
                               MsgBoxStyle.Exclamation,
                               "Write Failure")
                    End If
                Catch ex As Exception
                    MsgBox("Failed to write ID Lookup Dataset: " & ex.Message,
                           MsgBoxStyle.Exclamation,
                           "Write Failure")
                End Try
                Try
                    ' Deletion errors are ignored, so a left-over temporary file never blocks the
                    ' save result.
                    IO.File.Delete(remote_temp_file_path)
                Catch ex As Exception
                End Try
            Else
                Try
                    ' Both the current dataset and the snapshot go to the helper, which handles
                    ' the file write and its backup.
                    AlveZa.Global.Functions.WriteDatasetWithBackup(sDataPath,
                                                            Files.IDLOOKUPS,
                                                            dsIDLookups,
                                                            dsIDLookups_Original)
                Catch ex As Exception
                    MsgBox("Operation Aborted, Error saving ID Lookup Data: " &
                           ex.Message & vbNewLine & vbNewLine &
                           ex.StackTrace)
                    ' Leaving here keeps the old snapshot, so FormClosing still sees unsaved
                    ' changes and keeps the form open.
                    Exit Sub
                End Try

                'write locally
                RaiseEvent IDLookup_Dataset_Accepted(Me, dsIDLookups, sDataPath)
                ' The snapshot is taken after the event handlers run, so any change they make
                ' counts as saved.
                dsIDLookups_Original = dsIDLookups.Copy
                cmdSave.Enabled = False
            End If
        End If
    End Sub

    Private Sub lvSource_MouseDown(sender As Object, e As MouseEventArgs) Handles lvSource.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then
            mnuSources.Show(lvSource, e.X, e.Y)
        End If
    End Sub

    Private Sub mnuDeleteSource_Click(sender As System.Object, e As System.EventArgs) Handles mnuDeleteSource.Click
        DeleteSources()
    End Sub

    Private Sub lvSource_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles lvSource.KeyUp
        If e.KeyCode = Keys.Delete Then
            DeleteSources()
        End If
    End Sub

    Private Sub DeleteSources()
        ' Does nothing when no source is selected.
        If Me.lvSource.SelectedItems.Count > 0 Then
            ' Walks backwards for the same reason as DeleteItems, removing each selected SOURCE
            ' row with its view entry.
            For i = Me.lvSource.Items.Count - 1 To 0 Step -1
                If Me.lvSource.Items(i).Selected Then
                    'remove from dataset and listview
                    dsIDLookups.Tables("SOURCE").Rows.Remove(lvSource.Items(i).Tag)
                    lvSource.Items.Remove(lvSource.Items(i))
                    cmdSave.Enabled = True
                End If
            Next
        End If
    End Sub

#Region "Spawn Source Editor Dialog"
    ''' <summary>
    ''' Opens the extended tag picker for a source row, creating one for the selected list if none
    ''' is passed. It first loads Tag.xml, Table.xml and Environment.xml from the data path with
    ''' inline schemas. The edited row comes back through SourceChanged with the picker's new-source
    ''' flag.
    ''' </summary>
    Private Sub EditSource(ByVal dr As DataRow, Optional ByVal newSource As Boolean = False)
        'if no row is sent in, create a new one and use that
        If dr Is Nothing Then
            dr = dsIDLookups.Tables("SOURCE").NewRow
            dr("LOOKUPLIST_Id") = CType(lvList.SelectedItems(0).Tag, DataRow)("LOOKUPLIST_Id")
        End If

        'Create the control 
        Dim cont As AlveZa.Tools_ExtendedTagPicker = New AlveZa.Tools_ExtendedTagPicker(newSource)
        cont.DataPath = Me.DataPath
        ' SourceChanged adds the row to SOURCE only if no view item already tags it, so editing an
        ' existing source updates it in place.
        AddHandler cont.SourceTagsAccepted, AddressOf Me.SourceChanged

        Dim dsTags As New DataSet
        dsTags.ReadXmlSchema(New System.IO.StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""TAGS"">    <xs:complexType>      <xs:sequence>        <xs:element name=""TAG"">          <xs:complexType>            <xs:sequence>              <xs:element name=""Name"" type=""xs:string"" />              <xs:element name=""GroupName"" type=""xs:string"" />              <xs:element name=""Source"" type=""xs:string"" />              <xs:element name=""TagType"" type=""xs:int"" />              <xs:element name=""BitPos"" type=""xs:int"" />              <xs:element name=""Alias"" type=""xs:string"" minOccurs=""0"" />              <xs:element name=""InitialValue"" type=""xs:string"" minOccurs=""0"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))
        dsTags.ReadXml(sDataPath & "Tag.xml")
        Dim drTagList() As DataRow = dsTags.Tables("TAG").Select


        Dim dsTables As New DataSet
        ' The schema makes Table Name unique, so a Table.xml with repeated names fails to load.
        dsTables.ReadXmlSchema(New System.IO.StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""TABLES"">    <xs:complexType>      <xs:sequence>        <xs:element maxOccurs=""unbounded"" name=""Table"">          <xs:complexType>            <xs:sequence>              <xs:element name=""Name"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""DatabaseName"" type=""xs:string"" />              <xs:element name=""Display"" type=""xs:string"" />              <xs:element name=""StorageType"" type=""xs:int"" />              <xs:element name=""CommandType"" type=""xs:int"" />              <xs:element name=""IdentityColumn"" type=""xs:string"" />              <xs:element name=""AppendMethod"" type=""xs:int"" />              <xs:element name=""ConnectionString"" type=""xs:string"" />              <xs:element name=""SchemaStyle"" type=""xs:int"" />              <xs:element name=""SchemaLocation"" type=""xs:string"" />              <xs:element name=""ShownInOutputView"" type=""xs:boolean"" />              <xs:element name=""DisableProcessing"" type=""xs:boolean"" default=""false"" />              <xs:element name=""DisableProcessing_User"" type=""xs:string"" default="""" />              <xs:element name=""DisableProcessing_Date"" type=""xs:dateTime"" default=""1970-01-01T00:00:00"" />              <xs:element name=""IsSnifferTable"" type=""xs:boolean"" default=""false"" />              <xs:element name=""AutoLoad"" type=""xs:boolean"" default=""false"" />              <xs:element name=""LoadRange"" type=""xs:int"" default=""30"" />              <xs:element name=""UseUTC"" type=""xs:boolean"" default=""false"" />              <xs:element minOccurs=""0"" name=""TemplateFile"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""CodeField"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""SerialField"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""ModelField"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""DateField"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""LocalCacheTable"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""LocalCacheStyle"" type=""xs:int"" />              <xs:element minOccurs=""0"" name=""LocalCacheFailoverStyle"" type=""xs:int"" />              <xs:element maxOccurs=""unbounded"" name=""KeyField"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""Name"" type=""xs:string"" />                  </xs:sequence>                </xs:complexType>              </xs:element>              <xs:element maxOccurs=""unbounded"" name=""Field"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""Name"" type=""xs:string"" />                    <xs:element name=""Display"" type=""xs:string"" />                    <xs:element name=""DataType"" type=""xs:string"" />                    <xs:element name=""DefaultValue"" type=""xs:string"" default="""" />                  </xs:sequence>                </xs:complexType>              </xs:element>            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType> <xs:unique name=""Constraint2"">" & vbCrLf & "              <xs:selector xpath="".//Table"" />" & vbCrLf & "              <xs:field xpath=""Name"" />" & vbCrLf & "              </xs:unique> </xs:element></xs:schema>"))
        dsTables.ReadXml(sDataPath & "Table.xml")

        Dim dsEnvironment As New DataSet
        dsEnvironment.ReadXmlSchema(New System.IO.StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" targetNamespace=""http://tempuri.org/DataEngineEnvironment.xsd"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""ENVIRONMENT"">    <xs:complexType>      <xs:sequence>        <xs:element maxOccurs=""unbounded"" name=""ENVIRONMENTITEM"">          <xs:complexType>            <xs:sequence>              <xs:element name=""Name"" type=""xs:string"" />              <xs:element name=""Value"" type=""xs:string"" />              <xs:element name=""Display"" type=""xs:string"" />              <xs:element name=""DataType"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""Location"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""RangeValidationMin"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""RangeValidationMax"" type=""xs:string"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))
        Try
            ' For an HTTP path a failed read ends the edit with a message. For a local path a
            ' default environment is built and written to the configuration data path, not to
            ' sDataPath.
            dsEnvironment.ReadXml(sDataPath & "Environment.xml")
        Catch ex As Exception
            If sDataPath.ToUpper.StartsWith("HTTP") Then
                MsgBox("Failed to load remote Environment, Edit will abort.", MsgBoxStyle.Exclamation, "Environment Load Failure")
                Exit Sub
            Else
                dsEnvironment = CalveVelItem.GetDefaultEnvironment()
                dsEnvironment.WriteXml(AlveZa.Global.Configuration.ConfigurationDataPath & "Environment.xml")
            End If
        End Try

        'put it on the screen
        cont.InitDialog(dr)
    End Sub

    ''' <summary>
    ''' Adds the returned row to SOURCE unless a view item already tags it, then refreshes the view
    ''' through SetSourceRow. For new sources, SetSourceRow also makes sure Tag.xml has a matching
    ''' tag, and the picker is closed afterwards.
    ''' </summary>
    Private Sub SourceChanged(sender As [Object], dr As DataRow, Optional newSource As Boolean = False)
        Dim sourceExists As DataRow = Nothing

        For i = 0 To lvSource.Items.Count - 1
            If dr Is CType(lvSource.Items(i).Tag, DataRow) Then
                sourceExists = dr
                Exit For
            End If
        Next

        If (sourceExists Is Nothing) Then
            ' Rows.Add throws for a row that already belongs to a table, and the reference check
            ' above skips it for sources already shown.
            dsIDLookups.Tables("SOURCE").Rows.Add(dr)
        End If

        SetSourceRow(dr, newSource)

        ' The sender must be the picker form.
        DirectCast(sender, Form).Close()
        cmdSave.Enabled = True
    End Sub

    Private Sub mnuEditSource_Click(sender As System.Object, e As System.EventArgs) Handles mnuEditSource.Click
        ' Editing needs exactly one selected source.
        If lvSource.SelectedItems.Count = 1 Then
            Dim dr = CType(lvSource.SelectedItems(0).Tag, DataRow)
            'spawn a source dialog to edit this
            EditSource(dr)
        End If
    End Sub


    Private Sub mnuNewSource_Click(sender As System.Object, e As System.EventArgs) Handles mnuNewSource.Click
        ' A new source needs exactly one selected list to take its LOOKUPLIST_Id from.
        If lvList.SelectedItems.Count = 1 Then
            'create a source and spawn edit dialog
            Dim dr = dsIDLookups.Tables("SOURCE").NewRow
            dr("LOOKUPLIST_Id") = CType(lvList.SelectedItems(0).Tag, DataRow)("LOOKUPLIST_Id")
            ' Empty path and parameters give the picker a blank row. The True flag makes
            ' SetSourceRow register a tag once the row is accepted.
            dr("path") = ""
            dr("parameter1") = ""
            dr("parameter2") = ""
            EditSource(dr, True)
        End If
    End Sub
#End Region

#End Region

#Region "Unknown State"

    ''' <summary>
    ''' Uses the same picker and handler as items. The unknown-state row passed as the target is
    ''' what SetColorFromDialog recognises by reference.
    ''' </summary>
    Private Sub cmdUnknownColors_Click(sender As System.Object, e As System.EventArgs) Handles cmdUnknownColors.Click
        Dim ctrl As New Tools_ColorPicker()
        AddHandler ctrl.ColorsChosen, AddressOf SetColorFromDialog
        ctrl.DisplayDialog(DataPath, New LookupColor("Temp", txtUnknown.ForeColor, txtUnknown.BackColor), txtUnknown.Tag)
    End Sub

#End Region

#Region "Outdated, from old DSE engine"
    ''' <summary>
    ''' Maps an import type code to an ARGB colour. Codes 0 and 3 give black on the Control colour,
    ''' 1 gives white on blue, and 2 gives yellow on dark red. Any other code leaves colorArgb as
    ''' Nothing, which is what gets returned and stored.
    ''' </summary>
    Private Function GetColor(ByVal type As Integer, ByVal Foreground As Boolean) As Object
        Dim colorArgb As Object

        Select Case type
            Case 0 'normal
                If Foreground Then
                    colorArgb = Color.Black.ToArgb
                Else
                    colorArgb = Color.FromKnownColor(KnownColor.Control).ToArgb
                End If

            Case 1 'green
                If Foreground Then
                    colorArgb = Color.White.ToArgb
                Else
                    colorArgb = Color.Blue.ToArgb
                End If
            Case 2 'red
                If Foreground Then
                    colorArgb = Color.Yellow.ToArgb
                Else
                    colorArgb = Color.DarkRed.ToArgb
                End If
            Case 3
                If Foreground Then
                    colorArgb = Color.Black.ToArgb
                Else
                    colorArgb = Color.FromKnownColor(KnownColor.Control).ToArgb
                End If
        End Select

        Return colorArgb
    End Function

#End Region

#Region "Quick, inline-edit for table of style views"

    ''' <summary>
    ''' Sub-item under the inline editor. It is Nothing when no edit is in progress.
    ''' </summary>
    Private _selectedLsi As ListViewItem.ListViewSubItem

    ''' <summary>
    ''' Commits the inline edit only when a sub-item is being edited and the trimmed text is
    ''' non-empty. The text goes through SetTextFromDialog with a Nothing sender, so no dialog is
    ''' closed, and blank text is discarded. The editor is hidden and cleared in every case.
    ''' </summary>
    Private Sub HideTextEditor()
        TxtEdit.Visible = False

        Dim clean As String = TxtEdit.Text.Trim()
        If _selectedLsi IsNot Nothing AndAlso Not clean.Equals(String.Empty) Then
            ' Trimming only decides whether to commit; the untrimmed text is what gets stored.
            _selectedLsi.Text = TxtEdit.Text
            Try
                Dim dr As DataRow = CType(TxtEdit.Tag, DataRow)
                ' TxtEdit.Tag holds the item's row, set when the edit began.
                SetTextFromDialog(Nothing, TxtEdit.Text(), dr)
            Catch
                MsgBox("Could not update selected row display text.")
            End Try
        End If
        ' Clearing the state means the second of two calls, for example Enter followed by Leave,
        ' finds nothing to commit.
        _selectedLsi = Nothing
        TxtEdit.Text = ""
    End Sub

    Private Sub TxtEdit_Leave(sender As Object, e As EventArgs) Handles TxtEdit.Leave
        HideTextEditor()
    End Sub

    Private Sub TxtEdit_KeyUp(sender As Object, e As KeyEventArgs) Handles TxtEdit.KeyUp
        ' Enter commits the edit without waiting for focus to leave the box.
        If (e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.Return) Then
            HideTextEditor()
        End If
    End Sub

    ''' <summary>
    ''' Any mouse press on the item view commits an open inline edit first.
    ''' </summary>
    Private Sub HideTextEditorOnItemMouseDown(sender As Object, e As MouseEventArgs) Handles lvItem.MouseDown
        HideTextEditor()
    End Sub

    ''' <summary>
    ''' A double-click over the display cell places TxtEdit over that cell and fills it with the
    ''' cell text. Other cells are ignored.
    ''' </summary>
    Private Sub lvItem_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles lvItem.MouseDoubleClick
        Dim h As ListViewHitTestInfo = lvItem.HitTest(e.X, e.Y)
        _selectedLsi = h.SubItem

        If (_selectedLsi IsNot Nothing) Then
            Dim w As Integer = _selectedLsi.Bounds.Width
            Dim ht As Integer = _selectedLsi.Bounds.Height - 5

            ' Sub-item bounds are relative to lvItem, so adding lvItem.Left and Top converts them
            ' to the parent's coordinates. The box is shifted 2 pixels right and made 5 pixels
            ' shorter than the cell.
            Dim x As Integer = 2 + lvItem.Left + h.SubItem.Bounds.Left
            Dim y As Integer = lvItem.Top + h.SubItem.Bounds.Top

            ' Only the display column can be edited inline.
            If Not h.SubItem.Equals(h.Item.SubItems(1)) Then
                Console.WriteLine("HIT 0")
                _selectedLsi = Nothing
                Exit Sub
            End If

            TxtEdit.Location = New Point(x, y)
            TxtEdit.Size = New Size(w, ht)
            TxtEdit.Visible = True
            ' BringToFront keeps the box above the list view it overlaps.
            TxtEdit.BringToFront()

            TxtEdit.Text = h.SubItem.Text
            TxtEdit.Select()
            TxtEdit.SelectAll()
            ' The item's row travels in Tag so HideTextEditor can pass it to SetTextFromDialog.
            TxtEdit.Tag = h.Item.Tag
        End If
    End Sub

#End Region

    Private Sub txtUnknown_TextChanged(sender As Object, e As EventArgs) Handles txtUnknown.TextChanged
        ' Writes every change of the text into the selected list's UNKNOWNSTATE row, including
        ' changes made by code in SetListDetails and SetTextFromDialog. Nothing is written while
        ' no list is selected.
        If (lvList.SelectedItems.Count > 0) Then
            Dim listid As Integer = lvList.SelectedItems(0).Tag("LOOKUPLIST_Id")
            ' Takes the first unknown-state row of the list, which must exist.
            dsIDLookups.Tables("UNKNOWNSTATE").Select("LOOKUPLIST_Id=" & listid.ToString)(0)("Display") = txtUnknown.Text()
        End If
    End Sub

    ''' <summary>
    ''' Marks each item with image 0 for success or 1 for a warning, with the reasons in the
    ''' tooltip. Nothing happens while BeltadorTagList is Nothing.
    ''' </summary>
    Private Sub ValidateInserts()
        If BeltadorTagList IsNot Nothing Then ' Ensure we can check
            ' A fresh image list with success at index 0 and warning at index 1 is built on each
            ' call. The old one is disposed only after the view has switched away from it.
            Dim icons As New ImageList
            icons.Images.Add(My.Resources.success)
            icons.Images.Add(My.Resources.warn_icon)
            Dim oldIcons As ImageList = lvItem.SmallImageList
            lvItem.SmallImageList = icons
            If oldIcons IsNot Nothing Then oldIcons.Dispose()

            For Each row As ListViewItem In lvItem.Items
                Dim attention As String = row.SubItems(1).Text
                Dim errors As String = ""

                ' %1 and %2 are checked against parameter1 and parameter2 of the first source in
                ' the view only.
                Dim first_insert As Boolean = attention.Contains("%1")
                Dim second_insert As Boolean = attention.Contains("%2")

                If (first_insert) Then
                    If (lvSource.Items.Count > 0) Then
                        ' Nothing from the tag lookup counts as an error.
                        If BeltadorTagList.Tag(lvSource.Items(0).SubItems(1).Text) Is Nothing Then
                            errors = errors + "Error in parameter 1 source tag"
                        End If
                    Else
                        errors = errors + "Error, parameter one's source does not exist."
                    End If

                End If
                If (second_insert) Then
                    If (lvSource.Items.Count > 0) Then
                        If BeltadorTagList.Tag(lvSource.Items(0).SubItems(2).Text) Is Nothing Then
                            errors = errors + "Error in parameter 2 source tag"
                        End If
                    Else
                        errors = errors + "Error, parameter two's source does not exist."
                    End If
                End If

                Dim i As Integer = 0
                ' Every segment between % markers that contains :: is looked up as a tag. For
                ' "Temp %Area::T1% high" only the middle segment, Area::T1, is checked.
                Dim tokens As String() = attention.Split("%"c)
                For Each token As String In tokens
                    i += 1
                    If token.Contains("::") Then
                        If BeltadorTagList.Tag(token) Is Nothing Then
                            errors = errors + "Error in insert tag"
                        End If
                    End If
                Next

                ' Messages are joined without separators and shown as the tooltip.
                If (Not String.IsNullOrEmpty(errors)) Then
                    ' Index 1 also marks the row for blinking in Timer1_Tick.
                    row.ImageIndex = 1
                    row.ToolTipText = errors
                Else
                    row.ImageIndex = 0
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Hides two columns and the default and submitable menu entries for engine 3.0 builds up to
    ''' 583. Build 3.0.583 hides them; 3.0.584 and 3.1.0 do not. The returned string must be in a
    ''' form the Version constructor accepts, or it throws.
    ''' </summary>
    Private Sub CheckFunctionality()
        Dim engineVersion As Version = New Version(AlveZa.Global.Functions.GetEngineAssemblyVersionByDataPath(Me.DataPath))
        If (engineVersion.Major = 3 AndAlso engineVersion.Minor = 0 AndAlso engineVersion.Build <= 583) Then
            HideFlagColumns()
        End If
    End Sub

    Private Sub HideFlagColumns()
        ' A width of zero hides the columns without removing them, so sub-item indexes used
        ' elsewhere stay the same.
        Me.ColumnHeader7.Width = 0
        Me.ColumnHeader8.Width = 0
        Me.mnuEditItemDefault.Visible = False
        Me.mnuEditItemSubmitable.Visible = False
        Me.ToolStripSeparator3.Visible = False
    End Sub

    ''' <summary>
    ''' Blink phase shared by all ticks. It is declared as Object, so the If below tests it
    ''' late-bound.
    ''' </summary>
    Private off As Object = True
    ''' <summary>
    ''' Blinks items with a warning icon. One tick shows fixed colours and an error notice in the
    ''' display cell; the next restores colours, value and display from the tagged row. The phase
    ''' flips after every tick.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick

        For Each row As ListViewItem In lvItem.Items
            If (row.ImageIndex >= 1) Then
                If (off) Then
                    row.ForeColor = Drawing.Color.BlanchedAlmond
                    row.BackColor = Drawing.Color.Black
                    row.SubItems(1).Text = "Error! Hover icon for more details!"
                Else
                    ' The Tag is read late-bound, so each row must still carry its ITEM DataRow.
                    row.ForeColor = Drawing.Color.FromArgb(row.Tag("forecolor"))
                    row.BackColor = Drawing.Color.FromArgb(row.Tag("backcolor"))
                    row.SubItems(0).Text = row.Tag("value")
                    row.SubItems(1).Text = row.Tag("display")
                End If
            End If
        Next

        off = Not off
    End Sub
End Class
