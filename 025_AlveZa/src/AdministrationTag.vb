' Edits two DataSets side by side, one of tag groups (table TAGGROUP) and one of tags (table TAG),
' through two ListViews whose items keep their source DataRow in ListViewItem.Tag. Edit, delete
' and refresh all work from that row reference. TagGroupDataset and TaglistDataset must be
' assigned before the form loads, because Load fills both lists from them, and each setter stores
' a deep copy that later serves as the "unsaved changes" baseline. SaveData compares each
' dataset's GetXml with its copy and writes only the changed ones, either to an HTTP server
' through a PutFile request or to a local folder. After a full save it raises
' Taglist_Dataset_Accepted, which this form also handles to rebuild both lists.
Imports System.ComponentModel
Imports System.IO

Partial Public Class AdministrationTag
    ''' <summary>
    ''' Carries both datasets and the data path so listeners can pick up the saved state; SaveData
    ''' raises it only after every changed dataset matches its snapshot again.
    ''' </summary>
    Public Event Taglist_Dataset_Accepted(ByVal sender As Object, ByVal dsTagGroup As DataSet, ByVal dsTaglist As DataSet, ByVal sDataPath As String)


    ''' <summary>
    ''' Handler for this form's own Taglist_Dataset_Accepted, attached in Load. It assigns the
    ''' fields directly rather than through the properties, so the _Original snapshots keep whatever
    ''' they already hold, and then rebuilds both lists.
    ''' </summary>
    Private Sub ProcessEvent(ByVal sender As Object, ByVal dsTagGroup As DataSet, ByVal dsTaglist As DataSet, ByVal sDataPath As String)
        Me.sDataPath = sDataPath
        Me.dsTagGroupDataset = dsTagGroup
        Me.dsTaglistDataset = dsTaglist

        LoadTagGroups()
        LoadTags()
    End Sub

    ''' <summary>
    ''' Lets outside code fire the same event, which also reaches this form's ProcessEvent once Load
    ''' has attached it.
    ''' </summary>
    Public Sub RaiseDatasetAccepted(sender As Object, dsTagGroup As DataSet, dsTaglist As DataSet, sDataPath As String)
        RaiseEvent Taglist_Dataset_Accepted(sender, dsTagGroup, dsTaglist, sDataPath)
    End Sub


    Dim sDataPath As String = "" ' directory on the web server running BELTADOR Engine 3.0

    ''' <summary>
    ''' File names are appended straight onto this value ("PLC.XML", "Tag.xml"), so a local path
    ''' must already end with a directory separator. A value that starts with "HTTP" in any case is
    ''' treated as a server URL by SaveData and EditTag.
    ''' </summary>
    Public Property DataPath() As String
        Get
            Return sDataPath
        End Get
        Set(value As String)
            sDataPath = value
        End Set
    End Property

    Dim dsTagGroupDataset As DataSet
    Dim dsTagGroupDataset_Original As DataSet
    ''' <summary>
    ''' Baseline for change detection: FormClosing and SaveData compare GetXml of the live dataset
    ''' with this snapshot. Assigning Nothing throws at value.Copy.
    ''' </summary>
    Public Property TagGroupDataset() As DataSet
        Get
            Return dsTagGroupDataset
        End Get
        Set(value As DataSet)
            dsTagGroupDataset = value
            ' DataSet.Copy clones both structure and data, so later edits to the live dataset do
            ' not reach the snapshot.
            dsTagGroupDataset_Original = value.Copy
        End Set
    End Property

    Dim dsTaglistDataset As DataSet
    Dim dsTaglistDataset_Original As DataSet
    Public Property TaglistDataset() As DataSet
        Get
            Return dsTaglistDataset
        End Get
        Set(value As DataSet)
            dsTaglistDataset = value
            dsTaglistDataset_Original = value.Copy
        End Set
    End Property

    Private Sub AdministrationTag_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Or evaluates both comparisons. Because GetXml serialises every row, an edit that is
        ' later reverted by hand compares equal again and counts as no change.
        If dsTagGroupDataset.GetXml <> dsTagGroupDataset_Original.GetXml Or dsTaglistDataset.GetXml <> dsTaglistDataset_Original.GetXml Then
            Dim result As MsgBoxResult = MsgBox("Tag information has changed, would you like to save now?", MsgBoxStyle.YesNoCancel, "Save Changes?")
            If result = MsgBoxResult.Yes Then
                SaveData()
                ' SaveData leaves a snapshot unchanged when its write fails, so a dataset that
                ' still differs here means the save did not go through, and closing is cancelled
                ' to keep the edits on screen. Answering No closes without saving.
                If dsTagGroupDataset.GetXml <> dsTagGroupDataset_Original.GetXml Or dsTaglistDataset.GetXml <> dsTaglistDataset_Original.GetXml Then
                    e.Cancel = True
                End If
            ElseIf result = MsgBoxResult.Cancel Then
                e.Cancel = True
            End If
        End If
    End Sub

    Public Sub AdministrationTag_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Reports the form's caption through the shared analytics instance before any data is
        ' shown.
        DataservAnalytics.Analytics.Instance.Form(Me.Text)

        ' These need both dataset fields set beforehand; a Nothing dataset throws here.
        LoadTagGroups()
        LoadTags()

        AddHandler Taglist_Dataset_Accepted, AddressOf ProcessEvent
        ' If the box was unchecked, this fires chkFilter_CheckedChanged and LoadTags runs again,
        ' now with filtering on and no group selected yet.
        chkFilter.Checked = True
    End Sub

    ''' <summary>
    ''' Rebuilds the group list in table order and keeps the selection across the rebuild by name.
    ''' Only the first selected group's text is remembered, so a multi-selection comes back as at
    ''' most one item.
    ''' </summary>
    Public Sub LoadTagGroups()
        Dim sSelectedItem As String = ""
        If lvGroups.SelectedItems.Count >= 1 Then
            sSelectedItem = lvGroups.SelectedItems(0).SubItems(0).Text
        End If

        lvGroups.Items.Clear()
        For i As Integer = 0 To dsTagGroupDataset.Tables("TAGGROUP").Rows.Count - 1
            AddGroupListviewItem(dsTagGroupDataset.Tables("TAGGROUP").Rows(i), sSelectedItem)
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds the tag list and restores the first selected item by its display text "(alias)
    ''' name". When chkFilter is checked, only tags whose GroupName matches a selected group are
    ''' listed, so checking it with no group selected leaves the list empty.
    ''' </summary>
    Public Sub LoadTags()
        Dim sSelectedItem As String = ""
        If lvTags.SelectedItems.Count >= 1 Then
            sSelectedItem = lvTags.SelectedItems(0).SubItems(0).Text
        End If

        lvTags.Items.Clear()
        For i As Integer = 0 To dsTaglistDataset.Tables("TAG").Rows.Count - 1
            If chkFilter.Checked = False OrElse GroupSelected(dsTaglistDataset.Tables("TAG").Rows(i).Item("GroupName").ToString) Then
                AddTagListviewItem(dsTaglistDataset.Tables("TAG").Rows(i), sSelectedItem)
            End If
        Next
    End Sub

    Private Function GroupSelected(ByVal sGroupName As String) As Boolean
        ' A group item's text is its GroupName, so this matches a tag's GroupName against every
        ' selected group, not only the first.
        Return lvGroups.SelectedItems.Cast(Of ListViewItem).Any(Function(itm) itm.SubItems(0).Text = sGroupName)
    End Function


    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        SaveData()
    End Sub


    Private Sub cmdImport_Click(sender As Object, e As EventArgs) Handles cmdImport.Click
        ' The import dialog receives the live datasets. Its result replaces dsTaglistDataset
        ' through ImportFinished without touching the snapshot, so imported tags show up as
        ' unsaved changes.
        Dim frm As New AdministrationTag_Import
        AddHandler frm.TaglistUpdated, AddressOf ImportFinished
        frm.DisplayDialog(dsTagGroupDataset, dsTaglistDataset, sDataPath)
    End Sub

    Private Sub OpenAliasImport(sender As Object, e As EventArgs) Handles AliasImportBtn.Click
        ' Unlike the tag import, this dialog can also return a new tag group dataset, which goes
        ' through TagGroupsUpdated.
        Dim frm As New AdministrationTag_Import_Alias
        AddHandler frm.TaglistUpdated, AddressOf ImportFinished
        AddHandler frm.TagGroupsUpdated, AddressOf TagGroupsUpdated
        frm.DisplayDialog(dsTagGroupDataset, dsTaglistDataset, Me.DataPath)
    End Sub
#Region "Tag Groups"
    Private Sub cmdAddGroup_Click(sender As Object, e As EventArgs) Handles cmdAddGroup.Click
        AddGroup()
    End Sub

    Private Sub AddToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AddToolStripMenuItem.Click
        AddGroup()
    End Sub

    ''' <summary>
    ''' Builds a detached row with default values and does not add it to the table here. UpdateGroup
    ''' adds it only after the detail dialog reports back and no group of the same name exists, so
    ''' adding "DEFAULTGROUP" twice without renaming it gets the duplicate message the second time.
    ''' </summary>
    Private Sub AddGroup()
        Dim drGroup As DataRow = dsTagGroupDataset.Tables("TAGGROUP").NewRow
        drGroup("GroupName") = "DEFAULTGROUP"
        drGroup("GroupSource") = "IDLOOKUP"
        drGroup("Designator") = ""
        drGroup("PollFrequency") = 250

        EditGroup(drGroup)
    End Sub


    Private Sub cmdEditGroup_Click(sender As Object, e As EventArgs) Handles cmdEditGroup.Click
        EditTagGroup()
    End Sub

    Private Sub EditToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EditToolStripMenuItem.Click
        EditTagGroup()
    End Sub

    ''' <summary>
    ''' Works on exactly one selected group; zero selected does nothing and more than one shows a
    ''' message.
    ''' </summary>
    Private Sub EditTagGroup()
        If lvGroups.SelectedItems.Count = 1 Then
            Dim PLCDS As New DataSet
            PLCDS.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""PLCS"">    <xs:complexType>      <xs:sequence>        <xs:element name=""PLC"">          <xs:complexType>            <xs:sequence>              <xs:element name=""PLCName"" type=""xs:string"" />              <xs:element name=""PLCType"" type=""xs:int"" />              <xs:element name=""DriverType"" type=""xs:int"" />              <xs:element name=""IP"" type=""xs:string"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))
            PLCDS.ReadXml(sDataPath & "PLC.XML")
            ' Passes the row that is already in the table, so the dialog edits it in place and
            ' UpdateGroup then finds it by reference in the list.
            EditGroup(lvGroups.SelectedItems(0).Tag)
        ElseIf lvGroups.SelectedItems.Count > 1 Then
            MsgBox("Please select only one Tag to edit at a time.", MsgBoxStyle.Information, "Slow Down")
        End If
    End Sub


    Private Sub cmdDelete_Click(sender As Object, e As EventArgs) Handles cmdDelete.Click
        DeleteGroups()
    End Sub

    Private Sub DeleteToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DeleteToolStripMenuItem.Click
        DeleteGroups()
    End Sub

    ''' <summary>
    ''' Walks the selection backwards because removing an item also removes it from SelectedItems
    ''' and shifts the later indices. For each group it asks separately whether that group's tags go
    ''' too; the group row is removed either way.
    ''' </summary>
    Private Sub DeleteGroups()
        If lvGroups.SelectedItems.Count >= 1 Then
            For i As Integer = lvGroups.SelectedItems.Count - 1 To 0 Step -1
                Dim drGroup As DataRow = lvGroups.SelectedItems(i).Tag
                If MsgBox("Delete existing tags in Tag Group '" & drGroup("GroupName") & "'?", MsgBoxStyle.YesNo, "Remove Orphaned Tags?") = MsgBoxResult.Yes Then
                    DeleteAllTagsInGroup(drGroup("GroupName"))
                End If
                dsTagGroupDataset.Tables("TAGGROUP").Rows.Remove(drGroup)
                lvGroups.SelectedItems(i).Remove()
            Next
        End If
    End Sub

    ''' <summary>
    ''' Works from the tag ListView rather than the table, matching column 1 (GroupName), so only
    ''' tags that are currently listed are removed from the TAG table. Walks backwards for the same
    ''' index-shift reason as DeleteGroups.
    ''' </summary>
    Private Sub DeleteAllTagsInGroup(sGroupName As String)
        For i As Integer = lvTags.Items.Count - 1 To 0 Step -1
            If lvTags.Items(i).SubItems.Item(1).Text = sGroupName Then
                Dim drTag As DataRow = lvTags.Items(i).Tag
                dsTaglistDataset.Tables("Tag").Rows.Remove(drTag)
                lvTags.Items(i).Remove()
            End If
        Next
    End Sub

#End Region
#Region "Tags"
    Private Sub cmdAddTag_Click(sender As Object, e As EventArgs) Handles cmdAddTag.Click
        AddTag()
    End Sub

    Private Sub mnuAddTag_Click(sender As Object, e As EventArgs) Handles mnuAddTag.Click
        AddTag()
    End Sub

    ''' <summary>
    ''' Refuses to add a tag until the IDLookups.xml file exists under the data path, since EditTag
    ''' loads it for the detail dialog.
    ''' </summary>
    Private Sub AddTag()
        If Not IO.File.Exists(sDataPath & "IDLookups.xml") Then
            MsgBox("IDLookups must be set first.")
            Exit Sub
        End If

        ' Unlike a new group, a new tag is added to the TAG table straight away, before the editor
        ' opens, so closing the editor without changes still leaves "DefaultTagName" in the data.
        Dim dr As DataRow = dsTaglistDataset.Tables("TAG").NewRow
        dr("Name") = "DefaultTagName"
        dr("GroupName") = "BELTADORTAGS"
        dr("Source") = ""
        dr("TagType") = AlveZa.Components.Tags.Tag.Tag_Type.Raw
        dr("BitPos") = 0
        ' The Alias column is optional in the TAG schema, so it is filled only when the table
        ' defines it.
        If dsTaglistDataset.Tables("TAG").Columns.Contains("Alias") Then
            dr("Alias") = "N/A"
        End If

        dsTaglistDataset.Tables("TAG").Rows.Add(dr)

        lvTags.SelectedItems.Clear()
        ' Builds the same display text AddTagListviewItem produces, e.g. "(N/A) DefaultTagName",
        ' so the new item is the one that gets selected.
        Dim sPreviousSelected As String = "(" & If(dr("Alias") Is DBNull.Value, "N/A", dr("Alias")) & ") " & dr("Name")
        AddTagListviewItem(dr, sPreviousSelected)

        EditTag(dr)
    End Sub

    Private Sub cmdEditTag_Click(sender As Object, e As EventArgs) Handles cmdEditTag.Click
        ' Editing from the button or the menu needs exactly one selected tag; otherwise nothing
        ' happens.
        If lvTags.SelectedItems.Count = 1 Then
            EditTag(lvTags.SelectedItems(0).Tag)
        End If
    End Sub

    Private Sub mnuEditTag_Click(sender As Object, e As EventArgs) Handles mnuEditTag.Click
        If lvTags.SelectedItems.Count = 1 Then
            EditTag(lvTags.SelectedItems(0).Tag)
        End If
    End Sub

    Private Sub cmdDeleteTag_Click(sender As Object, e As EventArgs) Handles cmdDeleteTag.Click
        DeleteTags()
    End Sub

    Private Sub mnuDeleteTag_Click(sender As Object, e As EventArgs) Handles mnuDeleteTag.Click
        DeleteTags()
    End Sub

    ''' <summary>
    ''' Removes each selected tag's row from the TAG table and its list item, walking backwards so
    ''' removals do not shift the indices still to be visited.
    ''' </summary>
    Private Sub DeleteTags()
        If lvTags.SelectedItems.Count >= 1 Then
            For i As Integer = lvTags.SelectedItems.Count - 1 To 0 Step -1
                Dim drTag As DataRow = lvTags.SelectedItems.Item(i).Tag
                dsTaglistDataset.Tables("TAG").Rows.Remove(drTag)
                lvTags.SelectedItems(i).Remove()
            Next
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Each dataset is saved only if its GetXml differs from its snapshot, and the snapshot is
    ''' replaced only after that write succeeds, so a failed dataset stays "changed" for FormClosing
    ''' and the next save.
    ''' </summary>
    Public Sub SaveData()
        'Dir is determined by path the table was opened from . . .
        Dim bChanged As Boolean = False
        If dsTagGroupDataset.GetXml <> dsTagGroupDataset_Original.GetXml Then
            bChanged = True
            ' URL mode: the dataset is written to a temp file, wrapped in a BeltaDorFile named
            ' after the target file, serialised to Base64 and sent as the File argument of a
            ' PutFile request to the host and port taken from the data path.
            If sDataPath.ToUpper.StartsWith("HTTP") Then
                Dim uri As New Uri(sDataPath)
                Dim sAddress As String = uri.Host
                Dim sPort As String = uri.Port
                Dim sTempPath As String = IO.Path.GetTempFileName()
                dsTagGroupDataset.WriteXml(sTempPath)
                Dim df As New BeltaDorFile(sTempPath)

                df.Name = "TagGroup.xml"

                Dim dsResponse As New DataSet
                Try
                    dsResponse.ReadBeltadorEngineXML(sAddress, sPort, "PutFile?File=" & AlveZa.Global.Functions.SerializeToBase64(df))
                    ' A ResponseStatus of 1 in the first row of the reply counts as success; any
                    ' other value shows that row's ObjectData as the error.
                    If dsResponse.Tables(0).Rows(0).Item("ResponseStatus") = 1 Then
                        'Success
                        dsTagGroupDataset_Original = dsTagGroupDataset.Copy
                    Else
                        MsgBox("Failed to write Tag Group Dataset: " & dsResponse.Tables(0).Rows(0).Item("ObjectData"), MsgBoxStyle.Exclamation, "Write Failure")
                    End If
                Catch ex As Exception
                    MsgBox("Failed to write Tag Group Dataset: " & ex.Message, MsgBoxStyle.Exclamation, "Write Failure")
                End Try

                ' Removing the temp file is best effort; a failure here is ignored and does not
                ' affect the result of the save.
                Try
                    File.Delete(sTempPath)
                Catch ex As Exception

                End Try

            Else
                'Genericize Write Logic with File Rotation and Copying Directly to Eliminate
                'Silent Failures On Large Dataset Writes
                Try
                    ' Receives both the live dataset and the snapshot. If it throws, the whole
                    ' save stops here, so a failed tag group write also skips the tag list.
                    AlveZa.Global.Functions.WriteDatasetWithBackup(sDataPath, "TagGroup.xml", dsTagGroupDataset, dsTagGroupDataset_Original)
                Catch ex As Exception
                    MsgBox("Operation Aborted, Error saving Taggroup Backup Data: " & ex.Message & vbNewLine & vbNewLine & ex.StackTrace)
                    Exit Sub
                End Try
                dsTagGroupDataset_Original = dsTagGroupDataset.Copy
            End If
        End If
        If dsTaglistDataset.GetXml <> dsTaglistDataset_Original.GetXml Then
            bChanged = True
            ' Same upload as the tag group above, except the PutFile URL is built directly from
            ' the data path's scheme, host and port and fetched with DataSet.ReadXml instead of
            ' ReadBeltadorEngineXML.
            If sDataPath.ToUpper.StartsWith("HTTP") Then
                Dim uri As New Uri(sDataPath)
                Dim sAddress As String = uri.Host
                Dim sPort As String = uri.Port
                Dim sTempPath As String = IO.Path.GetTempFileName()
                dsTaglistDataset.WriteXml(sTempPath)
                Dim df As New BeltaDorFile(sTempPath)

                df.Name = "Tag.xml"

                Dim sURL As String = uri.Scheme & "://" & sAddress & ":" & sPort & "/PutFile?File=" & AlveZa.Global.Functions.SerializeToBase64(df)
                Dim dsResponse As New DataSet
                Try
                    dsResponse.ReadXml(sURL)
                    If dsResponse.Tables(0).Rows(0).Item("ResponseStatus") = 1 Then
                        'Success
                        dsTaglistDataset_Original = dsTaglistDataset.Copy
                    Else
                        MsgBox("Failed to write Taglist Dataset: " & dsResponse.Tables(0).Rows(0).Item("ObjectData"), MsgBoxStyle.Exclamation, "Write Failure")
                    End If
                Catch ex As Exception
                    MsgBox("Failed to write Taglist Dataset: " & ex.Message, MsgBoxStyle.Exclamation, "Write Failure")
                End Try

                Try
                    File.Delete(sTempPath)
                Catch ex As Exception

                End Try
            Else
                'Genericize Write Logic with File Rotation and Copying Directly to Eliminate
                'Silent Failures On Large Dataset Writes
                Try
                    AlveZa.Global.Functions.WriteDatasetWithBackup(sDataPath, "Tag.xml", dsTaglistDataset, dsTaglistDataset_Original)
                Catch ex As Exception
                    MsgBox("Operation Aborted, Error saving Tag Backup Data: " & ex.Message & vbNewLine & vbNewLine & ex.StackTrace)
                    Exit Sub
                End Try
                dsTaglistDataset_Original = dsTaglistDataset.Copy
            End If
        End If

        ' Confirms and raises the event only when something was written and both datasets now
        ' match their snapshots. A partial failure therefore shows only its error box, and saving
        ' with nothing changed shows nothing.
        If bChanged AndAlso dsTagGroupDataset.GetXml = dsTagGroupDataset_Original.GetXml AndAlso dsTaglistDataset.GetXml = dsTaglistDataset_Original.GetXml Then
            MsgBox("Tag Information Saved.", MsgBoxStyle.Information, "Success")
            RaiseEvent Taglist_Dataset_Accepted(Me, dsTagGroupDataset, dsTaglistDataset, sDataPath)
        End If
    End Sub

    ''' <summary>
    ''' Loads IDLookups.xml against a fixed schema with a ROOT/LOOKUPLIST layout of UNKNOWNSTATE,
    ''' SOURCE and ITEM elements, then opens the tag editor on the given row. The editor's
    ''' Tag_Updated event goes to UpdateTag.
    ''' </summary>
    Private Sub EditTag(dr As DataRow)
        Dim IDLookups As New DataSet
        IDLookups.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-16""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""ROOT"">    <xs:complexType>      <xs:sequence>        <xs:element name=""LOOKUPLIST"">          <xs:complexType>            <xs:sequence>              <xs:element name=""UNKNOWNSTATE"">                <xs:complexType>                  <xs:attribute name=""display"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""spanish"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""forecolor"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""backcolor"" type=""xs:int"" use=""required"" />                </xs:complexType>              </xs:element>              <xs:element name=""SOURCE"">                <xs:complexType>                  <xs:attribute name=""path"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""parameter1"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""parameter2"" type=""xs:string"" use=""required"" />                </xs:complexType>              </xs:element>              <xs:element maxOccurs=""unbounded"" name=""ITEM"">                <xs:complexType>                  <xs:attribute name=""value"" type=""xs:decimal"" use=""required"" />                  <xs:attribute name=""display"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""spanish"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""forecolor"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""backcolor"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""isDefault"" type=""xs:boolean"" default=""false"" />                  <xs:attribute name=""isSubmitable"" type=""xs:boolean"" default=""true"" />                </xs:complexType>              </xs:element>            </xs:sequence>            <xs:attribute name=""description"" type=""xs:string"" use=""required"" />          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))
        Try
            IDLookups.ReadXml(sDataPath & "IDLookups.xml")
        Catch ex As Exception
            ' When reading fails on a local path, the dataset as it stands (schema only, after a
            ' failed read) is written back as IDLookups.xml. URL paths leave the error swallowed
            ' and the lookups empty.
            If Not sDataPath.ToUpper.StartsWith("HTTP") Then
                IDLookups.WriteXml(sDataPath & "IDLookups.xml")
                IDLookups.WriteXml(sDataPath & "IDLookups.xml")
            End If
        End Try

        Dim frm As New DetailTag
        AddHandler frm.Tag_Updated, AddressOf UpdateTag
        frm.DisplayDialog(dr, dsTagGroupDataset, IDLookups, Me)


    End Sub
    ''' <summary>
    ''' Tag list columns are display text "(alias) name", GroupName, and InitialValue or "N/A". The
    ''' row reference in Tag links the item to its data for edits, deletes and UpdateTag. The item
    ''' is selected when its display text equals previousSelected.
    ''' </summary>
    Private Sub AddTagListviewItem(dr As DataRow, Optional previousSelected As String = "")
        Dim sAlias As String = If(dr("Alias") Is DBNull.Value, "N/A", dr("Alias"))
        Dim itm As ListViewItem = lvTags.Items.Add("(" & sAlias & ") " & dr("Name"))
        itm.SubItems.Add(dr("GroupName"))
        itm.SubItems.Add(If(dr("InitialValue") Is DBNull.Value, "N/A", dr("InitialValue")))
        itm.Tag = dr
        If Not String.IsNullOrEmpty(previousSelected) AndAlso itm.SubItems.Item(0).Text.Equals(previousSelected) Then
            itm.Selected = True
        End If
    End Sub


    ''' <summary>
    ''' Closes the editor that raised the event, then refreshes the one list item whose Tag is this
    ''' exact row. A tag hidden by the group filter has no item, so only its row changes. A changed
    ''' group does not re-filter the list.
    ''' </summary>
    Private Sub UpdateTag(sender As Object, dr As DataRow)
        DirectCast(sender, Form).Close()
        sender = Nothing

        For Each itm As ListViewItem In lvTags.Items
            If itm.Tag Is dr Then
                Dim sAlias As String = If(dr("Alias") Is DBNull.Value, "N/A", dr("Alias"))
                itm.Text = "(" & sAlias & ") " & dr("Name")
                itm.SubItems(1).Text = dr("GroupName")
                itm.SubItems(2).Text = If(dr("InitialValue") Is DBNull.Value, "N/A", dr("InitialValue"))
                Exit For
            End If
        Next
    End Sub


    ''' <summary>
    ''' Loads PLC.XML against a schema for a PLCS/PLC table (PLCName, PLCType, DriverType, IP), so
    ''' the group editor can offer the known PLCs; its TagGroup_Updated event goes to UpdateGroup.
    ''' </summary>
    Private Sub EditGroup(dr As DataRow)
        Dim PLCDS As New DataSet
        PLCDS.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""PLCS"">    <xs:complexType>      <xs:sequence>        <xs:element name=""PLC"">          <xs:complexType>            <xs:sequence>              <xs:element name=""PLCName"" type=""xs:string"" />              <xs:element name=""PLCType"" type=""xs:int"" />              <xs:element name=""DriverType"" type=""xs:int"" />              <xs:element name=""IP"" type=""xs:string"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))
        PLCDS.ReadXml(sDataPath & "PLC.XML")

        Dim frm As New DetailTagGroup
        AddHandler frm.TagGroup_Updated, AddressOf UpdateGroup
        frm.DisplayDialog(dr, PLCDS)

    End Sub
    ''' <summary>
    ''' Group list columns are GroupName, GroupSource, PollFrequency and Designator; selection is
    ''' restored the same way as for tags, by matching the name.
    ''' </summary>
    Private Sub AddGroupListviewItem(dr As DataRow, Optional previousSelected As String = "")
        Dim itm As ListViewItem = lvGroups.Items.Add(dr("GroupName"))
        itm.SubItems.Add(dr("GroupSource"))
        itm.SubItems.Add(dr("PollFrequency"))
        itm.SubItems.Add(dr("Designator"))
        itm.Tag = dr
        If Not String.IsNullOrEmpty(previousSelected) AndAlso itm.SubItems.Item(0).Text.Equals(previousSelected) Then
            itm.Selected = True
        End If
    End Sub
    ''' <summary>
    ''' Called by the group editor, with the dialog as sender, and by TagGroupsUpdated with sender
    ''' Nothing; only a Form sender is closed.
    ''' </summary>
    Private Sub UpdateGroup(sender As Object, dr As DataRow)
        If Not sender Is Nothing AndAlso TypeOf (sender) Is Form Then
            DirectCast(sender, Form).Close()
        End If

        Dim bGroupRenamed As Boolean
        For Each itm As ListViewItem In lvGroups.Items
            ' A row already shown in the list is an edit. The item's text still holds the previous
            ' GroupName, and comparing the two is how a rename is detected.
            If itm.Tag Is dr Then
                Dim sOldGroupName As String = itm.Text
                If Not dr("GroupName").ToString = itm.Text Then
                    'Tag Group Name changed
                    If dsTaglistDataset.Tables("TAG").Select("GroupName='" & sOldGroupName.Replace("'", "''") & "'").Length > 0 Then
                        bGroupRenamed = True
                        If MsgBox("The Group Name of this tag group has changed.  Would you like to update all existing tags with the old Tag Group name of '" & sOldGroupName & "' to reflect the new Tag Group name of '" & dr("GroupName").ToString & "'?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "Tag Group Name Change") = MsgBoxResult.Yes Then
                            'update the tags with this old name to be the new group name
                            For Each itmtag As ListViewItem In lvTags.Items
                                ' Cascading works from the tag ListView, so only tags currently
                                ' listed get the new GroupName; tags hidden by the filter keep the
                                ' old one.
                                Dim drtag As DataRow = itmtag.Tag
                                If drtag("GroupName").ToString = sOldGroupName Then
                                    drtag("GroupName") = dr("GroupName")
                                    itmtag.SubItems(1).Text = dr("GroupName")
                                End If
                            Next
                        End If
                    End If
                End If
                itm.Text = dr("GroupName")
                itm.SubItems(1).Text = dr("GroupSource")
                itm.SubItems(2).Text = dr("PollFrequency")
                itm.SubItems(3).Text = dr("Designator")
                Exit Sub
            End If
        Next

        'Handle Add When Called From the dataset
        If Not bGroupRenamed Then
            ' A row not found in the list is either a new detached row from AddGroup or a row
            ' already in the table (from TagGroupsUpdated). An attached row is matched by its own
            ' name in Select, so it is never added twice and just gets a list item. A detached row
            ' is added only when its name is unused, otherwise it is rejected as a duplicate.
            If dsTagGroupDataset.Tables("TAGGROUP").Select(String.Format("GroupName = '{0}'", dr("GroupName").ToString.Replace("'", "''"))).Length = 0 Then
                dsTagGroupDataset.Tables("TAGGROUP").Rows.Add(dr)
            ElseIf dr.RowState = DataRowState.Detached Then
                MsgBox("A Tag Group named '" & dr("GroupName").ToString & "' already exists.", MsgBoxStyle.Exclamation, "Duplicate Tag Group")
                Exit Sub
            End If
            AddGroupListviewItem(dr)
        End If
    End Sub

    ''' <summary>
    ''' Replaces the tag dataset with the one the import dialog returns and rebuilds the tag list;
    ''' the snapshot is kept, so the import counts as unsaved.
    ''' </summary>
    Private Sub ImportFinished(ByVal sender As Object, ByVal dsTaglist As DataSet)
        dsTaglistDataset = dsTaglist
        LoadTags()

        Exit Sub
    End Sub

    ''' <summary>
    ''' Replaces the group dataset and runs every row through UpdateGroup with no sender. Rows
    ''' already listed are refreshed and rows in the table but not yet listed get an item. An
    ''' exception from one row is swallowed so the remaining rows are still processed.
    ''' </summary>
    Private Sub TagGroupsUpdated(ByVal sender As Object, ByVal dsTagGroups As DataSet)
        dsTagGroupDataset = dsTagGroups

        For Each dr As DataRow In dsTagGroupDataset.Tables("TAGGROUP").Rows
            Try
                UpdateGroup(Nothing, dr)
            Catch ex As Exception

            End Try
        Next

        Exit Sub
    End Sub


    Private Sub lvTags_KeyUp(sender As Object, e As KeyEventArgs) Handles lvTags.KeyUp
        If e.KeyCode = Keys.Delete Then
            DeleteTags()
        ElseIf e.KeyCode = Keys.C AndAlso My.Computer.Keyboard.CtrlKeyDown Then
            FullPathCopyToolStripMenuItem_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub lvGroups_KeyUp(sender As Object, e As KeyEventArgs) Handles lvGroups.KeyUp
        If e.KeyCode = Keys.Delete Then
            DeleteGroups()
        End If
    End Sub

    Private Sub lvGroups_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvGroups.SelectedIndexChanged
        ' Clearing the group selection does not reload, so the tags of the last selected groups
        ' stay visible.
        If lvGroups.SelectedItems.Count > 0 AndAlso chkFilter.Checked Then
            LoadTags()
        End If
    End Sub

    Private Sub chkFilter_CheckedChanged(sender As Object, e As EventArgs) Handles chkFilter.CheckedChanged
        LoadTags()
    End Sub

    Private Sub CreateBitTagsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CreateBitTagsToolStripMenuItem.Click
        If lvTags.SelectedItems.Count = 1 Then
            Dim dr As DataRow = lvTags.SelectedItems(0).Tag
            Dim frmCreateBitTags As New Tools_CreateBitTags
            AddHandler frmCreateBitTags.TagsCreated, AddressOf AddTagsFromToolForm
            frmCreateBitTags.DisplayDialog(dr)
        End If
    End Sub

    ''' <summary>
    ''' Closes and disposes the bit-tag tool before using its rows. Every new row goes into the TAG
    ''' table, but it gets a list item only if the current group filter would show it.
    ''' </summary>
    Private Sub AddTagsFromToolForm(sender As Object, newTags As List(Of DataRow))
        DirectCast(sender, Form).Close()
        DirectCast(sender, Form).Dispose()

        For Each dr As DataRow In newTags
            'Bit dataset was update in its own form, just needs to be added
            dsTaglistDataset.Tables("TAG").Rows.Add(dr)

            If chkFilter.Checked = False OrElse GroupSelected(dr("GroupName").ToString) Then
                AddTagListviewItem(dr)
            End If
        Next
    End Sub

    Private Sub FullPathCopyToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FullPathCopyToolStripMenuItem.Click
        If lvTags.SelectedItems.Count = 1 Then
            Dim dr = DirectCast(lvTags.SelectedItems(0).Tag, DataRow)
            ' Path format is "TAGGROUP::<group>::TAG::<name>", e.g. group Force and tag Motor1
            ' give "TAGGROUP::Force::TAG::Motor1".
            Clipboard.SetText("TAGGROUP::" & dr("GroupName") & "::TAG::" & dr("Name"))
        End If
    End Sub
    ''' <summary>
    ''' Checks the tags of every listed group against the tags read from the PLC named by the first
    ''' selected group's GroupSource. Tags not found, apart from those in BELTADORTAGS, go to a
    ''' removal dialog. Any exception, including having no group selected, ends in a box with the
    ''' stack trace.
    ''' </summary>
    Private Sub ValidateToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ValidateToolStripMenuItem.Click
        Try
            Dim plcDs As DataSet = Files.ReadLocalDataSet(Files.PLC)

            Dim PLCIP As String = ""
            Dim plcName As String = lvGroups.SelectedItems.Item(0).SubItems(1).Text
            ' The PLC name is the text after the last colon of GroupSource, e.g. "PLC::Line1"
            ' gives "Line1"; a source with no colon ends the check silently.
            If Not plcName.Contains(":") Then
                Exit Sub
            End If
            plcName = plcName.Substring(plcName.LastIndexOf(":") + 1)

            For Each row As DataRow In plcDs.Tables("PLC").Rows
                If row.Item("PLCName").Equals(plcName) Then
                    MsgBox(row.Item("IP"))
                    PLCIP = row.Item("IP")
                End If
            Next

            ' No PLC of that name in the PLC dataset, so there is nothing to query.
            If PLCIP = "" Then Exit Sub

            Dim removals As New List(Of String())
            Dim stopwatch As DateTime = DateTime.UtcNow()

            Dim tagList = CytaLio.PLC.GetTagList(PLCIP)


            For Each group In lvGroups.Items
                Dim groupName As String = DirectCast(group, ListViewItem).Text
                Dim lDataRows() As DataRow = dsTaglistDataset.Tables("TAG").Select("GroupName='" & groupName & "'")
                If lDataRows.Length > 0 Then
                    For Each dr As DataRow In lDataRows
                        Dim exists As Boolean = False
                        For Each program As Logix.Program In tagList
                            ' Matching is case-insensitive on the tag name. The loop over programs
                            ' stops at the first program that holds a match.
                            If program.TagItems(True).Any(Function(item) dr("Name").ToString.ToUpper.Equals(item.Name.ToUpper)) Then
                                exists = True
                            End If
                            If exists Then
                                Exit For
                            End If
                        Next

                        If exists = False And Not dr("GroupName").Equals("BELTADORTAGS") Then
                            Dim name = dr("Name")

                            removals.Add({name, groupName})
                            Console.WriteLine(name & " was not located in the PLC")
                        End If
                    Next
                End If
            Next

            Console.WriteLine("Completed in " & (DateTime.UtcNow.Subtract(stopwatch)).TotalMilliseconds)

            ' The removal dialog is shown without blocking and gets the missing {name, group}
            ' pairs, the live TAG table and this form.
            Dim removeDialog As New AdminTagRemoval(removals, dsTaglistDataset.Tables("TAG"))
            removeDialog.Show()
            removeDialog.SetAdminTag(Me)

        Catch ex As Exception
            MsgBox(ex.StackTrace)
        End Try

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim tagCreator As New MultiTagCreator(Me)
        AddHandler tagCreator.TagArrayAccepted, AddressOf AddTagArray
        tagCreator.Show()
    End Sub

    Private Sub AddTagArray(sender As Object, e As TagArraySelectedEventArgs)
        ' Rows are created only when the chosen group exists. The range is inclusive, so base
        ' Motor with 0 to 2 gives Motor[0], Motor[1] and Motor[2]; a start above the stop adds
        ' nothing. The list is reloaded in any case.
        If dsTagGroupDataset.Tables("TAGGROUP").Select("GroupName='" & e.TagGroup & "'").Length > 0 Then
            For i As Integer = e.StartIndex To e.StopIndex
                Dim tagName = e.TagBase & "[" & i.ToString() & "]"

                Dim dr As DataRow = dsTaglistDataset.Tables("TAG").NewRow
                dr("Name") = tagName
                dr("GroupName") = e.TagGroup
                dr("Source") = ""
                dr("TagType") = e.TagType
                dr("BitPos") = 0
                dsTaglistDataset.Tables("TAG").Rows.Add(dr)
            Next
        End If
        LoadTags()
    End Sub

    ''' <summary>
    ''' Changes GroupName only in the selected tags' rows; the list items' group column keeps its
    ''' old text until the list is rebuilt.
    ''' </summary>
    Private Sub MoveSelectedTagsToGroup(ByVal newGroup As String)
        For i As Integer = 0 To lvTags.SelectedItems.Count - 1
            Dim dr As DataRow = lvTags.SelectedItems(i).Tag
            dr("GroupName") = newGroup
        Next
    End Sub

    ''' <summary>
    ''' The submenu is rebuilt from the TAGGROUP table each time the context menu opens, so added,
    ''' renamed and removed groups are always current.
    ''' </summary>
    Private Sub mnuTags_Opening(sender As Object, e As CancelEventArgs) Handles mnuTags.Opening
        With MoveToGroupToolStripMenuItem
            .DropDownItems.Clear()
            For i As Integer = 0 To dsTagGroupDataset.Tables("TAGGROUP").Rows.Count - 1
                .DropDownItems.Add(CStr(dsTagGroupDataset.Tables("TAGGROUP").Rows(i)("GroupName")))
            Next
        End With
    End Sub

    Private Sub MoveToGroupToolStripMenuItem_DropDownItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles MoveToGroupToolStripMenuItem.DropDownItemClicked
        MoveSelectedTagsToGroup(e.ClickedItem.Text)
    End Sub


    Private Sub AddDefaultsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AddDefaultsToolStripMenuItem.Click
        Dim PLCDS As New DataSet
        PLCDS.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""PLCS"">    <xs:complexType>      <xs:sequence>        <xs:element name=""PLC"">          <xs:complexType>            <xs:sequence>              <xs:element name=""PLCName"" type=""xs:string"" />              <xs:element name=""PLCType"" type=""xs:int"" />              <xs:element name=""DriverType"" type=""xs:int"" />              <xs:element name=""IP"" type=""xs:string"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))
        PLCDS.ReadXml(sDataPath & "PLC.XML")

        Dim sDefaultGroups(,) As String
        ' Each pair is GroupName and Designator.
        sDefaultGroups = New String(,) {{"BELTADORTAGS", ""}, {"Simple Function", "F13"}, {"Force", "B3"},
                                        {"Preset", "F9"}, {"Stream", "F10"}, {"Final", "F11"}}

        For i As Integer = 0 To sDefaultGroups.GetUpperBound(0)
            Dim dr As DataRow = dsTagGroupDataset.Tables("TAGGROUP").NewRow
            dr("GroupName") = sDefaultGroups(i, 0)
            ' BELTADORTAGS reads from IDLOOKUP; every other default group is pointed at "PLC::"
            ' plus the name of the first row in PLC.XML, so that file must hold at least one PLC.
            dr("GroupSource") = If(sDefaultGroups(i, 0) = "BELTADORTAGS", "IDLOOKUP", $"PLC::{PLCDS.Tables("PLC").Rows(0)("PLCName")}")
            dr("Designator") = sDefaultGroups(i, 1)
            ' Index 4 is "Stream", the only default group polled every 250; the rest use 1000.
            dr("PollFrequency") = If(i = 4, 250, 1000)
            dsTagGroupDataset.Tables("TAGGROUP").Rows.Add(dr)
        Next

        LoadTagGroups() ' need to at least restart listing the tag groups
        LoadTags() ' need to redisplay the taglist

    End Sub
    Private Sub AliasImportBtn_Click(sender As Object, e As EventArgs) Handles AliasImportBtn.Click

    End Sub

    ''' <summary>
    ''' Only acts when the selected group's GroupSource is shared with at least one other group. In
    ''' that case it adds a PLC entry that copies the first PLC row's type, driver and IP under a
    ''' name made unique with the group name, and writes PLC.XML back.
    ''' </summary>
    Private Sub CreateNewPLCRouteToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CreateNewPLCRouteToolStripMenuItem.Click

        If lvGroups.SelectedItems.Count = 0 Then
            MsgBox("Try selecting a tag group, maybe?")
            Exit Sub
        End If

        ' The list index is used as a TAGGROUP row index, which relies on the list being filled in
        ' table order, as LoadTagGroups does.
        Dim grpIndex = lvGroups.SelectedIndices.Item(0)
        Dim source = dsTagGroupDataset.Tables("TAGGROUP").Rows.Item(grpIndex)("GroupSource")

        Dim sourceExists As Boolean = False
        For idx = 0 To dsTagGroupDataset.Tables("TAGGROUP").Rows.Count - 1
            If Not idx = grpIndex Then
                If dsTagGroupDataset.Tables("TAGGROUP").Rows.Item(idx)("GroupSource") = source Then
                    sourceExists = True
                End If
            End If
        Next

        If sourceExists = False Then
            MsgBox("GroupSource is already unique, halting route creation.")
            Exit Sub
        End If


        Dim PLCDS As New DataSet
        PLCDS.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""PLCS"">    <xs:complexType>      <xs:sequence>        <xs:element name=""PLC"">          <xs:complexType>            <xs:sequence>              <xs:element name=""PLCName"" type=""xs:string"" />              <xs:element name=""PLCType"" type=""xs:int"" />              <xs:element name=""DriverType"" type=""xs:int"" />              <xs:element name=""IP"" type=""xs:string"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))
        PLCDS.ReadXml(sDataPath & "PLC.XML")

        Dim row As DataRow = PLCDS.Tables(0).Select()(0)
        Dim newRow As DataRow = PLCDS.Tables(0).NewRow
        ' The new name joins the first PLC's name and the group name, e.g. "Line1" and "Force"
        ' give "Line1_Force"; the group's own GroupSource is not changed here.
        newRow.Item("PLCName") = $"{row.Item("PLCName")}_{dsTagGroupDataset.Tables("TAGGROUP").Rows.Item(grpIndex)("GroupName")}"
        newRow.Item("PLCType") = row.Item("PLCType")
        newRow.Item("DriverType") = row.Item("DriverType")
        newRow.Item("IP") = row.Item("IP")

        PLCDS.Tables(0).Rows.Add(newRow)
        ' Accepting changes before WriteXml saves the new row as ordinary data.
        PLCDS.AcceptChanges()

        PLCDS.WriteXml(sDataPath & "PLC.XML")


    End Sub


End Class
