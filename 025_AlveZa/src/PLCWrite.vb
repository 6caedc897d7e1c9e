' Shows the PLC write tags of one task in the tag list. The value source of the selected tag
' appears in the source box and is written back to its DataRow when the box loses focus. Paste
' adds a new PLCWriteTag row for the parent task, taking the tag name from the clipboard.
' SetParentRow must run first, because it stores parentData, which Paste uses. It also loads the
' universal tag set from Tag.xml under the configuration path, or writes that file when it is
' missing.
Option Explicit On
Public Class PLCWrite
    Implements ITaskAction

    ''' <summary>
    ''' The task row passed to SetParentRow, used by Paste to reach the dataset and to stamp Task_Id
    ''' on new rows.
    ''' </summary>
    Dim parentData As System.Data.DataRow

    Public Sub SetParentRow(ByVal data As System.Data.DataRow) Implements ITaskAction.SetParentRow
        Me.parentData = data
        Dim rows() As System.Data.DataRow
        ' The filter concatenates the parent's Task_Id, so Task_Id 3 selects rows matching
        ' "Task_Id=3".
        rows = data.Table.DataSet.Tables("PLCWriteTag").Select("Task_Id=" & data.Item("Task_Id"))
        Dim row As System.Data.DataRow
        For Each row In rows
            Me.PutIntoListView(row, "Tag", tag)
        Next

        Dim universaltagds As New DataSet
        ' The schema is read first so the loaded XML gets typed columns: a TAGS root of TAG
        ' elements, each with Name, GroupName, Source, TagType, BitPos and optional Alias and
        ' InitialValue.
        universaltagds.ReadXmlSchema(New IO.StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""TAGS"">    <xs:complexType>      <xs:sequence>        <xs:element name=""TAG"">          <xs:complexType>            <xs:sequence>              <xs:element name=""Name"" type=""xs:string"" />              <xs:element name=""GroupName"" type=""xs:string"" />              <xs:element name=""Source"" type=""xs:string"" />              <xs:element name=""TagType"" type=""xs:int"" />              <xs:element name=""BitPos"" type=""xs:int"" />              <xs:element name=""Alias"" type=""xs:string"" minOccurs=""0"" />              <xs:element name=""InitialValue"" type=""xs:string"" minOccurs=""0"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))
        If (IO.File.Exists([Global].Configuration.ConfigurationDataPath & "Tag.xml")) Then
            universaltagds.ReadXml([Global].Configuration.ConfigurationDataPath & "Tag.xml")
        Else
            ' If the file is absent, the empty schema-shaped dataset is written so that the file
            ' exists on later loads.
            universaltagds.WriteXml([Global].Configuration.ConfigurationDataPath & "Tag.xml")
        End If
    End Sub


    Private Sub PutIntoListView(ByVal data As System.Data.DataRow, ByVal item As String, ByVal list As System.Windows.Forms.ListView)
        Dim lvi As New ListViewItem(data.Item(item).ToString)
        lvi.Tag = data
        list.Items.Add(lvi)
    End Sub
    Public Function GetResultRows() As System.Data.DataRow() Implements ITaskAction.GetResultRows
        Return New DataRow() {}
    End Function
    ''' <summary>
    ''' The last selected tag item; it is not reset when the selection is cleared, so source_Leave
    ''' keeps writing to this item.
    ''' </summary>
    Dim last As ListViewItem
    Private Sub tag_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tag.SelectedIndexChanged

        If (Me.tag.SelectedItems.Count > 0) Then
            Dim lvi As ListViewItem
            lvi = Me.tag.SelectedItems(0)
            last = lvi
            Dim row As DataRow
            row = CType(lvi.Tag, DataRow)
            source.Text = CStr(row("PLCWriteValueSource"))
        End If
    End Sub

    Private Sub PasteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PasteToolStripMenuItem.Click

        ' The row is created before the clipboard check, but it is added to the table only when
        ' the clipboard text is non-empty.
        Dim row As DataRow = parentData.Table.DataSet.Tables("PLCWriteTag").NewRow
        Dim sTagName As String = My.Computer.Clipboard.GetText
        If sTagName <> Nothing And Not sTagName.Equals(String.Empty) Then
            ' A pasted tag starts with an empty value source; the new item is not selected, so
            ' source is not updated.
            row.Item("PLCWriteValueSource") = ""
            row.Item("Tag") = sTagName
            row.Item("Task_Id") = parentData.Item("Task_Id")
            parentData.Table.DataSet.Tables("PLCWriteTag").Rows.Add(row)
            Dim lvi As New ListViewItem(CStr(row.Item("Tag")))
            lvi.Tag = row
            Me.tag.Items.Add(lvi)
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim frm As New AdministrationUniversalTagPicker
        frm.DisplayForm([Global].Configuration.ConfigurationDataPath)
    End Sub
    Private Sub source_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles source.Leave
        If last IsNot Nothing Then
            ' The box text is stored as-is, without trimming, into the last selected tag's row.
            CType(last.Tag, DataRow).Item("PLCWriteValueSource") = source.Text
        End If

    End Sub
End Class
