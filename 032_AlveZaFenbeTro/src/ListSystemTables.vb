' Lists the tables configured on one remote host and opens a chosen table in a separate display
' window. DisplayForm must run first: it keeps the host's row and loads the table definitions and
' ID lookups over HTTP into two DataSets. Each DataSet is typed by an inline XSD before loading.
' FillListView turns each table definition into a list entry that carries its DataRow in Tag.
' cmdOpen_Click reads that row back and passes it, with its field rows and the shared lookups, to
' DataServTableDisplay.
Imports BeltadorMessaging
Imports System.IO
Imports System.Xml

Public Class ListSystemTables
    ''' <summary>
    ''' Table definitions from Table.xml. The nested KeyField and Field elements become child tables
    ''' linked to "Table" by a generated Table_Id column.
    ''' </summary>
    Dim dsTable As DataSet
    ''' <summary>
    ''' ID lookup lists from IDlookups.xml, loaded once per form and shared with every table window
    ''' opened from it.
    ''' </summary>
    Dim dsIDLookups As DataSet
    ''' <summary>
    ''' Host row passed to DisplayForm, kept so cmdOpen_Click can pass it on; it must supply a
    ''' "HostName" column.
    ''' </summary>
    Dim drSystem As DataRow
    Public Sub DisplayForm(ByVal dr As DataRow)
        drSystem = dr

        Me.Text = Me.Text & dr("HostName")

        ' Uri.EscapeUriString percent-encodes the placeholder path, so each "%" is sent as "%25".
        ' For example, "%%" becomes "%25%25".
        Dim path As String = "http://" & dr("HostName") & ":19336/" & Uri.EscapeUriString("%%SPECIAL::CONFIGURATIONDATAPATH%%Table.xml")
        dsTable = New DataSet
        ' The schema is loaded before ReadXml so columns get their XSD types and defaults instead
        ' of all being read as strings. Missing elements that have defaults are filled in, such as
        ' LoadRange = 30. The xs:unique constraint on Name makes a file with duplicate table names
        ' fail to load, and that failure goes to the Catch below.
        dsTable.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""TABLES"">    <xs:complexType>      <xs:sequence>        <xs:element maxOccurs=""unbounded"" name=""Table"">          <xs:complexType>            <xs:sequence>              <xs:element name=""Name"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""DatabaseName"" type=""xs:string"" />              <xs:element name=""Display"" type=""xs:string"" />              <xs:element name=""StorageType"" type=""xs:int"" />              <xs:element name=""CommandType"" type=""xs:int"" />              <xs:element name=""IdentityColumn"" type=""xs:string"" />              <xs:element name=""AppendMethod"" type=""xs:int"" />              <xs:element name=""ConnectionString"" type=""xs:string"" />              <xs:element name=""SchemaStyle"" type=""xs:int"" />              <xs:element name=""SchemaLocation"" type=""xs:string"" />              <xs:element name=""ShownInOutputView"" type=""xs:boolean"" />              <xs:element name=""DisableProcessing"" type=""xs:boolean"" default=""false"" />              <xs:element name=""DisableProcessing_User"" type=""xs:string"" default="""" />              <xs:element name=""DisableProcessing_Date"" type=""xs:dateTime"" default=""1970-01-01T00:00:00"" />              <xs:element name=""IsSnifferTable"" type=""xs:boolean"" default=""false"" />              <xs:element name=""AutoLoad"" type=""xs:boolean"" default=""false"" />              <xs:element name=""LoadRange"" type=""xs:int"" default=""30"" />              <xs:element name=""UseUTC"" type=""xs:boolean"" default=""false"" />              <xs:element minOccurs=""0"" name=""TemplateFile"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""CodeField"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""SerialField"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""ModelField"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""DateField"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""LocalCacheTable"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""LocalCacheStyle"" type=""xs:int"" />              <xs:element minOccurs=""0"" name=""LocalCacheFailoverStyle"" type=""xs:int"" />              <xs:element maxOccurs=""unbounded"" name=""KeyField"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""Name"" type=""xs:string"" />                  </xs:sequence>                </xs:complexType>              </xs:element>              <xs:element maxOccurs=""unbounded"" name=""Field"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""Name"" type=""xs:string"" />                    <xs:element name=""Display"" type=""xs:string"" />                    <xs:element name=""DataType"" type=""xs:string"" />                    <xs:element name=""DefaultValue"" type=""xs:string"" default="""" />                  </xs:sequence>                </xs:complexType>              </xs:element>            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType> <xs:unique name=""Constraint2"">" & vbCrLf & "              <xs:selector xpath="".//Table"" />" & vbCrLf & "              <xs:field xpath=""Name"" />" & vbCrLf & "              </xs:unique> </xs:element></xs:schema>"))
        Try
            ' Any read failure, whether network, parse or constraint, is reported and ends
            ' DisplayForm early. The form is then never shown and the lookup file is not read.
            dsTable.ReadXml(path)
        Catch ex As Exception
            Dim MsgD As New MessageDisplay("Could not read", "Error reading '" & path & "': " & ex.Message, Theme.Themes.Caution, ButtonType.Okay, Nothing)
            Return
        End Try

        path = "http://" & dr("HostName") & ":19336/" & Uri.EscapeUriString("%%SPECIAL::CONFIGURATIONDATAPATH%%IDlookups.xml")
        dsIDLookups = New DataSet
        ' In the lookup schema, SOURCE, UNKNOWNSTATE and each ITEM under a LOOKUPLIST become child
        ' tables of LOOKUPLIST. Their defaults make isDefault false and isSubmitable true when
        ' those attributes are missing.
        dsIDLookups.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-16""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""ROOT"">    <xs:complexType>      <xs:sequence>        <xs:element name=""LOOKUPLIST"">          <xs:complexType>            <xs:sequence>              <xs:element name=""UNKNOWNSTATE"">                <xs:complexType>                  <xs:attribute name=""display"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""spanish"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""forecolor"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""backcolor"" type=""xs:int"" use=""required"" />                </xs:complexType>              </xs:element>              <xs:element name=""SOURCE"">                <xs:complexType>                  <xs:attribute name=""path"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""parameter1"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""parameter2"" type=""xs:string"" use=""required"" />                </xs:complexType>              </xs:element>              <xs:element maxOccurs=""unbounded"" name=""ITEM"">                <xs:complexType>                  <xs:attribute name=""value"" type=""xs:decimal"" use=""required"" />                  <xs:attribute name=""display"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""spanish"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""forecolor"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""backcolor"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""isDefault"" type=""xs:boolean"" default=""false"" />                  <xs:attribute name=""isSubmitable"" type=""xs:boolean"" default=""true"" />                </xs:complexType>              </xs:element>            </xs:sequence>            <xs:attribute name=""description"" type=""xs:string"" use=""required"" />          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))
        Try
            dsIDLookups.ReadXml(path)
        Catch ex As Exception
            ' This failure also skips FillListView and Show, so a half-loaded form is never
            ' displayed.
            Dim MsgD As New MessageDisplay("Could not read", "Error reading '" & path & "': " & ex.Message, Theme.Themes.Caution, ButtonType.Okay, Nothing)
            Return
        End Try

        ' The list is filled only after both DataSets loaded, because cmdOpen_Click needs both.
        FillListView()

        Me.Show()
    End Sub
    Private Sub FillListView()
        ' Clearing first means a repeat call replaces the entries instead of duplicating them.
        lvTables.Items.Clear()
        For I As Integer = 0 To dsTable.Tables("Table").Rows.Count - 1
            Dim lvitem As ListViewItem
            lvitem = lvTables.Items.Add(dsTable.Tables("Table").Rows(I)("Name"))
            lvitem.SubItems.Add(dsTable.Tables("Table").Rows(I)("Display"))
            ' The DataRow itself is stored in Tag so the click handler can find its Table_Id
            ' without searching by name.
            lvitem.Tag = dsTable.Tables("Table").Rows(I)
        Next
    End Sub
    Private Sub cmdOpen_Click(sender As System.Object, e As System.EventArgs) Handles cmdOpen.Click
        ' Nothing happens unless exactly one table is selected, whether none or several are.
        If lvTables.SelectedItems.Count <> 1 Then Exit Sub
        Dim dr As DataRow = lvTables.SelectedItems(0).Tag
        ' The filter concatenates the generated integer Table_Id. For example, a row with Table_Id
        ' 3 selects "Table_Id=3", which returns only that table's Field rows. No quoting is needed
        ' for an integer.
        Dim drFields As DataRow() = dsTable.Tables("Field").Select("Table_Id=" & dr("Table_Id"))
        Dim drKeyFields As DataRow() = dsTable.Tables("KeyField").Select("Table_Id=" & dr("Table_Id"))
        Dim tableDisplay As New DataServTableDisplay
        ' The new window joins the same MDI parent as this form, so it appears beside it rather
        ' than as a separate top-level window.
        tableDisplay.MdiParent = Me.MdiParent
        ' Each click opens a new window, even when the same table is already open.
        tableDisplay.Show(drSystem, dr, drFields, drKeyFields, dsIDLookups)
    End Sub
End Class
