' Lets an operator find units recorded in a table on a data server reached over HTTP, see every
' label stored for each unit, and then preview, reprint, refresh or edit those labels.
' DisplayDialog first loads the configuration XML (output mappings, tables, table relations and
' print layouts) into four datasets, then fills the table list. Picking a table or running a
' serial search sends a GetData request for records, then a second request per record for its
' printed items. Each record row holds a deserialized printed item in its Tag, or no Tag and red
' colouring when nothing was printed, and the preview, print, layout-update and edit handlers all
' read that Tag. The host and port fields used by every request must be set before LoadData runs.
Imports AlveZa.FenbeTro
Imports AlveZa.Global.Functions
Imports System.IO
Imports TorveTro

Public Class frmReprints

    ''' <summary>
    ''' Holds OUTPUTMAPPING rows; FillTableView reads only their Table column to decide which tables
    ''' to list.
    ''' </summary>
    Private dsOutputMappings As DataSet
    ''' <summary>
    ''' One row per configured table, kept unique by Name. Items in lvOutputTables hold their row
    ''' from here in the Tag, and the Name, DateField, CodeField and SerialField columns are read
    ''' from it.
    ''' </summary>
    Private dsTables As DataSet
    ''' <summary>
    ''' Holds TableRelation rows plus a nested Field table, joined by the TableRelation_Id column
    ''' that ADO.NET adds for the nested element. It is used to find which column of a table links
    ''' to the Circuit table.
    ''' </summary>
    Private dsTableRelations As DataSet
    ''' <summary>
    ''' Layout definitions looked up by name in GetLayoutByName; this has no rows when
    ''' PrintLayout.xml cannot be read.
    ''' </summary>
    Private dsPrintLayouts As DataSet

    ''' <summary>
    ''' Defaults used when DisplayDialog gets no arguments. Every URL in the form is built from
    ''' these two fields, and they are also handed on to the edit form.
    ''' </summary>
    Private sHost As String = "localhost"
    Private sPort As String = "19336"

    ''' <summary>
    ''' Empty strings keep the current field values, so calling DisplayDialog() alone targets
    ''' localhost on the default port. A failure in LoadData closes and disposes the form without
    ''' showing it, while a failure in FillTableView is reported but the dialog still opens,
    ''' possibly with an empty table list.
    ''' </summary>
    Public Sub DisplayDialog(Optional ByVal sHost As String = "", Optional ByVal sPort As String = "")

        'Set values if passed
        If sHost <> "" Then Me.sHost = sHost
        ' The Me. qualifier is needed because the parameters shadow the fields of the same names.
        If sPort <> "" Then Me.sPort = sPort

        Try
            'Load data
            LoadData()
            ' Nested so that a configuration that loads but cannot be listed still leaves the
            ' dialog open for use.
            Try
                'Fill table view
                FillTableView()
            Catch ex As Exception

                'Display error
                Dim msg As New BeltadorMessaging.MessageDisplay(ex.Message, ex.StackTrace, BeltadorMessaging.Theme.Themes.Error, BeltadorMessaging.ButtonType.Okay, Nothing)
            End Try

            'Show dialog
            Me.ShowDialog()
        Catch ex2 As Exception
            ' Reached when LoadData throws, for example when the server cannot be reached or a
            ' file does not match its schema; the message text is fixed rather than taken from the
            ' exception.
            Dim msg As New BeltadorMessaging.MessageDisplay("Failed to load data, closing form.", "Engine Not Responding", BeltadorMessaging.Theme.Themes.Caution, BeltadorMessaging.ButtonType.Okay, Nothing)
            ' After Close and Dispose the instance is finished, so callers should not use it again
            ' on this path.
            Me.Close()
            Me.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Builds the four configuration datasets. Each schema is read before its XML, so columns get
    ''' the declared types, defaults and unique constraints instead of being inferred. The three
    ''' main files must all load or the exception reaches DisplayDialog, whereas the layout file may
    ''' fail.
    ''' </summary>
    Private Sub LoadData()

        'Get host
        Dim sServerPath As String = "http://" & sHost & ":" & sPort & "/%%SPECIAL::CONFIGURATIONDATAPATH%%"

        'Create datasets
        dsOutputMappings = New DataSet
        ' Because of the unique constraint on OUTPUTMAPPING Name, a file that repeats a mapping
        ' name fails to load. A mapping may list any number of Source/Destination pairs, which
        ' ADO.NET puts in their own child table.
        dsOutputMappings.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?>" & _
"<xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">" & _
"  <xs:element name=""OUTPUTMAPPINGS"">" & _
"    <xs:complexType>" & _
"      <xs:sequence>" & _
"        <xs:element name=""OUTPUTMAPPING"">" & _
"          <xs:complexType>" & _
"            <xs:sequence>" & _
"              <xs:element name=""Name"" type=""xs:string"" />" & _
"              <xs:element name=""Display"" type=""xs:string"" />" & _
"              <xs:element name=""Table"" type=""xs:string"" />" & _
"              <xs:element maxOccurs=""unbounded"" name=""Mapping"">" & _
"                <xs:complexType>" & _
"                  <xs:sequence>" & _
"                    <xs:element name=""Source"" type=""xs:string"" />" & _
"                    <xs:element name=""Destination"" type=""xs:string"" />" & _
"                  </xs:sequence>" & _
"                </xs:complexType>" & _
"              </xs:element>" & _
"            </xs:sequence>" & _
"          </xs:complexType>" & _
"        </xs:element>" & _
"      </xs:sequence>" & _
"    </xs:complexType> <xs:unique name=""Constraint2"">" & vbCrLf & _
                "              <xs:selector xpath="".//OUTPUTMAPPING"" />" & vbCrLf & _
                "              <xs:field xpath=""Name"" />" & vbCrLf & _
                "              </xs:unique>  </xs:element></xs:schema>"))

        dsTables = New DataSet
        ' Table rows get typed columns, such as StorageType as Integer and ShownInOutputView as
        ' Boolean, and elements missing from a row take the declared defaults, for example
        ' LoadRange 30. Name is unique here as well.
        dsTables.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?>" & _
"<xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">" & _
"  <xs:element name=""TABLES"">" & _
"    <xs:complexType>" & _
"      <xs:sequence>" & _
"        <xs:element maxOccurs=""unbounded"" name=""Table"">" & _
"          <xs:complexType>" & _
"            <xs:sequence>" & _
"              <xs:element name=""Name"" type=""xs:string"" />" & _
"              <xs:element minOccurs=""0"" name=""DatabaseName"" type=""xs:string"" />" & _
"              <xs:element name=""Display"" type=""xs:string"" />" & _
"              <xs:element name=""StorageType"" type=""xs:int"" />" & _
"              <xs:element name=""CommandType"" type=""xs:int"" />" & _
"              <xs:element name=""IdentityColumn"" type=""xs:string"" />" & _
"              <xs:element name=""AppendMethod"" type=""xs:int"" />" & _
"              <xs:element name=""ConnectionString"" type=""xs:string"" />" & _
"              <xs:element name=""SchemaStyle"" type=""xs:int"" />" & _
"              <xs:element name=""SchemaLocation"" type=""xs:string"" />" & _
"              <xs:element name=""ShownInOutputView"" type=""xs:boolean"" />" & _
"              <xs:element name=""DisableProcessing"" type=""xs:boolean"" default=""false"" />" & _
"              <xs:element name=""DisableProcessing_User"" type=""xs:string"" default="""" />" & _
"              <xs:element name=""DisableProcessing_Date"" type=""xs:dateTime"" default=""1970-01-01T00:00:00"" />" & _
"              <xs:element name=""IsSnifferTable"" type=""xs:boolean"" default=""false"" />" & _
"              <xs:element name=""AutoLoad"" type=""xs:boolean"" default=""false"" />" & _
"              <xs:element name=""LoadRange"" type=""xs:int"" default=""30"" />" & _
"              <xs:element name=""UseUTC"" type=""xs:boolean"" default=""false"" />" & _
"              <xs:element minOccurs=""0"" name=""TemplateFile"" type=""xs:string"" />" & _
"              <xs:element minOccurs=""0"" name=""CodeField"" type=""xs:string"" />" & _
"              <xs:element minOccurs=""0"" name=""SerialField"" type=""xs:string"" />" & _
"              <xs:element minOccurs=""0"" name=""ModelField"" type=""xs:string"" />" & _
"              <xs:element minOccurs=""0"" name=""DateField"" type=""xs:string"" />" & _
"              <xs:element minOccurs=""0"" name=""LocalCacheTable"" type=""xs:string"" />" & _
"              <xs:element minOccurs=""0"" name=""LocalCacheStyle"" type=""xs:int"" />" & _
"              <xs:element minOccurs=""0"" name=""LocalCacheFailoverStyle"" type=""xs:int"" />" & _
"              <xs:element maxOccurs=""unbounded"" name=""KeyField"">" & _
"                <xs:complexType>" & _
"                  <xs:sequence>" & _
"                    <xs:element name=""Name"" type=""xs:string"" />" & _
"                  </xs:sequence>" & _
"                </xs:complexType>" & _
"              </xs:element>" & _
"              <xs:element maxOccurs=""unbounded"" name=""Field"">" & _
"                <xs:complexType>" & _
"                  <xs:sequence>" & _
"                    <xs:element name=""Name"" type=""xs:string"" />" & _
"                    <xs:element name=""Display"" type=""xs:string"" />" & _
"                    <xs:element name=""DataType"" type=""xs:string"" />" & _
"                    <xs:element name=""DefaultValue"" type=""xs:string"" default="""" />" & _
"                  </xs:sequence>" & _
"                </xs:complexType>" & _
"              </xs:element>" & _
"            </xs:sequence>" & _
"          </xs:complexType>" & _
"        </xs:element>" & _
"      </xs:sequence>" & _
"    </xs:complexType> <xs:unique name=""Constraint2"">" & vbCrLf & _
                "              <xs:selector xpath="".//Table"" />" & vbCrLf & _
                "              <xs:field xpath=""Name"" />" & vbCrLf & _
                "              </xs:unique> </xs:element></xs:schema>"))

        dsTableRelations = New DataSet
        ' Field is nested inside TableRelation, so ADO.NET creates a separate Field table linked
        ' by an added TableRelation_Id column; both selection handlers depend on that generated
        ' column name.
        dsTableRelations.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?>" & _
"<xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">" & _
"  <xs:element name=""DataServTableRelations"">" & _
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
"</xs:schema>"))

        'Load data
        dsOutputMappings.ReadXml(sServerPath & "OutputMapping.xml")
        ' The three requests differ only in the file name appended to sServerPath.
        dsTables.ReadXml(sServerPath & "Table.xml")
        dsTableRelations.ReadXml(sServerPath & "TableRelation.xml")

        'Load layouts
        dsPrintLayouts = New DataSet
        ' LAYOUT rows carry the page attributes (name, height, width, dpi, backcolor, and revision
        ' defaulting to 1), with child tables for the TEXT, BARCODE, IMAGE, SHAPE and VARIABLE
        ' elements.
        dsPrintLayouts.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?>" & _
"<xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">" & _
"  <xs:element name=""LAYOUTS"">" & _
"    <xs:complexType>" & _
"      <xs:sequence>" & _
"        <xs:element name=""LAYOUT"">" & _
"          <xs:complexType>" & _
"            <xs:sequence>" & _
"              <xs:element name=""TEXT"">" & _
"                <xs:complexType>" & _
"                  <xs:attribute name=""x"" type=""xs:int"" use=""required"" />" & _
"                  <xs:attribute name=""y"" type=""xs:int"" use=""required"" />" & _
"                  <xs:attribute name=""basetext"" type=""xs:string"" use=""required"" />" & _
"                  <xs:attribute name=""fontsize"" type=""xs:int"" use=""required"" />" & _
"                  <xs:attribute name=""fontfamily"" type=""xs:string"" use=""required"" />" & _
"                  <xs:attribute name=""fontstyle"" type=""xs:int"" use=""required"" />" & _
"                  <xs:attribute name=""forecolor"" type=""xs:int"" use=""required"" />" & _
"                  <xs:attribute name=""backcolor"" type=""xs:int"" use=""required"" />" & _
"                  <xs:attribute name=""rotation"" type=""xs:int"" use=""required"" />" & _
"                  <xs:attribute name=""forcedheight"" type=""xs:int"" />" & _
"                </xs:complexType>" & _
"              </xs:element>" & _
"              <xs:element maxOccurs=""unbounded"" name=""BARCODE"">" & _
"                <xs:complexType>" & _
"                  <xs:attribute name=""x"" type=""xs:int"" use=""required"" />" & _
"                  <xs:attribute name=""y"" type=""xs:int"" use=""required"" />" & _
"                  <xs:attribute name=""basetext"" type=""xs:string"" use=""required"" />" & _
"                  <xs:attribute name=""labeltext"" type=""xs:string"" use=""required"" />" & _
"                  <xs:attribute name=""symbology"" type=""xs:int"" use=""required"" />" & _
"                  <xs:attribute name=""forecolor"" type=""xs:int"" use=""required"" />" & _
"                  <xs:attribute name=""backcolor"" type=""xs:int"" use=""required"" />" & _
"                  <xs:attribute name=""textforecolor"" type=""xs:int"" use=""required"" />" & _
"                  <xs:attribute name=""textbackcolor"" type=""xs:int"" use=""required"" />" & _
"                  <xs:attribute name=""textlocation"" type=""xs:int"" use=""required"" />" & _
"                  <xs:attribute name=""barheight"" type=""xs:int"" use=""required"" />" & _
"                  <xs:attribute name=""unitsize"" type=""xs:int"" use=""required"" />" & _
"                  <xs:attribute name=""fontsize"" type=""xs:int"" use=""required"" />" & _
"                  <xs:attribute name=""fontfamily"" type=""xs:string"" use=""required"" />" & _
"                  <xs:attribute name=""fontstyle"" type=""xs:int"" use=""required"" />" & _
"                  <xs:attribute name=""rotation"" type=""xs:int"" use=""required"" />" & _
"                  <xs:attribute name=""checkdigit"" type=""xs:boolean"" use=""required"" />" & _
"                </xs:complexType>" & _
"              </xs:element>" & _
"              <xs:element maxOccurs=""unbounded"" name=""IMAGE"">" & _
"                <xs:complexType>" & _
"                  <xs:attribute name=""x"" type=""xs:int"" use=""required"" />" & _
"                  <xs:attribute name=""y"" type=""xs:int"" use=""required"" />" & _
"                  <xs:attribute name=""height"" type=""xs:int"" use=""required"" />" & _
"                  <xs:attribute name=""width"" type=""xs:int"" use=""required"" />" & _
"                  <xs:attribute name=""sourcetype"" type=""xs:int"" use=""required"" />" & _
"                  <xs:attribute name=""source"" type=""xs:string"" use=""required"" />" & _
"                  <xs:attribute name=""rotation"" type=""xs:int"" use=""required"" />" & _
"                </xs:complexType>" & _
"              </xs:element>" & _
"              <xs:element maxOccurs=""unbounded"" name=""SHAPE"">" & _
"                <xs:complexType>" & _
"                  <xs:attribute name=""x"" type=""xs:int"" use=""required"" />" & _
"                  <xs:attribute name=""y"" type=""xs:int"" use=""required"" />" & _
"                  <xs:attribute name=""height"" type=""xs:int"" use=""required"" />" & _
"                  <xs:attribute name=""width"" type=""xs:int"" use=""required"" />" & _
"                  <xs:attribute name=""shapetype"" type=""xs:int"" use=""required"" />" & _
"                  <xs:attribute name=""lineweight"" type=""xs:int"" use=""required"" />" & _
"                  <xs:attribute name=""bordercolor"" type=""xs:int"" use=""required"" />" & _
"                  <xs:attribute name=""color"" type=""xs:int"" use=""required"" />" & _
"                </xs:complexType>" & _
"              </xs:element>" & _
"              <xs:element maxOccurs=""unbounded"" name=""VARIABLE"">" & _
"                <xs:complexType>" & _
"                  <xs:attribute name=""name"" type=""xs:string"" use=""required"" />" & _
"                  <xs:attribute name=""sampletext"" type=""xs:string"" use=""required"" />" & _
"                  <xs:attribute name=""type"" type=""xs:string"" default=""Normal"" />" & _
"                </xs:complexType>" & _
"              </xs:element>" & _
"            </xs:sequence>" & _
"            <xs:attribute name=""name"" type=""xs:string"" use=""required"" />" & _
"            <xs:attribute name=""height"" type=""xs:decimal"" use=""required"" />" & _
"            <xs:attribute name=""width"" type=""xs:decimal"" use=""required"" />" & _
"            <xs:attribute name=""dpi"" type=""xs:int"" use=""required"" />" & _
"            <xs:attribute name=""backcolor"" type=""xs:int"" use=""required"" />" & _
"            <xs:attribute name=""revision"" type=""xs:string"" use=""optional"" default=""1"" />" & _
"          </xs:complexType>" & _
"        </xs:element>" & _
"      </xs:sequence>" & _
"    </xs:complexType>" & _
"  </xs:element>" & _
"</xs:schema>"))
        ' A failure to read PrintLayout.xml is caught and ignored, so the form still opens.
        ' dsPrintLayouts then has its tables but no rows, GetLayoutByName returns Nothing, and the
        ' layout update menu does nothing.
        Try
            ' Uses the same base address as sServerPath, with PrintLayout.xml appended.
            dsPrintLayouts.ReadXml("http://" & sHost & ":" & sPort & "/%%SPECIAL::CONFIGURATIONDATAPATH%%PrintLayout.xml")
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Returns a new BeltadorPrintLayout built from the first LAYOUT row whose name matches, or
    ''' Nothing when no row matches.
    ''' </summary>
    Private Function GetLayoutByName(ByVal name As String) As BeltadorPrintLayout
        ' Single quotes are doubled for the filter expression, so a name like Line'A becomes the
        ' filter Name='Line''A' and still matches literally.
        Dim drLayout() As DataRow = dsPrintLayouts.Tables("LAYOUT").Select("Name='" & name.Replace("'", "''") & "'")
        If drLayout.Length = 0 Then Return Nothing
        Return New BeltadorPrintLayout(drLayout(0))
    End Function

    ''' <summary>
    ''' Lists each distinct table named by the output mappings once, showing its Display text and
    ''' tagging the item with its row from dsTables. For example, mappings pointing at T1, T1 and T2
    ''' give two items, T1 then T2, in mapping order.
    ''' </summary>
    Private Sub FillTableView()

        'Fill list view with output tables and selects first item
        Dim addedTables As List(Of String) = New List(Of String)
        For Each dr As DataRow In dsOutputMappings.Tables("OUTPUTMAPPING").Rows

            'Check to see if table is already added
            If Not addedTables.Contains(dr("Table")) Then
                ' The name is recorded before the lookup, so later mappings for the same table are
                ' skipped.
                addedTables.Add(dr("Table"))
                ' The first matching row from Table.xml supplies both the caption and the Tag; the
                ' unique Name constraint allows at most one match.
                Dim drTable() As DataRow = dsTables.Tables("Table").Select("Name='" & dr("Table") & "'")
                lvOutputTables.Items.Add(drTable(0)("Display")).Tag = drTable(0)
            End If
        Next
        ' Selecting the first item raises lvOutputTables_SelectedIndexChanged, which loads that
        ' table's latest records right away. With no mappings there is no item 0, and the
        ' exception is reported by the inner handler in DisplayDialog.
        lvOutputTables.Items(0).Selected = True

    End Sub

    ''' <summary>
    ''' This event fires on deselection as well as selection, so the handler acts only when exactly
    ''' one table is selected; an intermediate event with zero selections during a change of table
    ''' is skipped.
    ''' </summary>
    Private Sub lvOutputTables_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvOutputTables.SelectedIndexChanged
        If lvOutputTables.SelectedItems.Count = 1 Then
            Dim dr As DataRow = lvOutputTables.SelectedItems(0).Tag
            Dim sTableName As String = dr("Name")

            'Get circuit relation
            Dim drRelation() As DataRow = dsTableRelations.Tables("TableRelation").Select("ParentTable='" & sTableName & "' AND ChildTable='Circuit'")
            ' Records load only when exactly one relation from this table to the Circuit table
            ' exists. With none or several, the record list keeps whatever it showed before.
            If drRelation.Length = 1 Then
                ' The Field row belonging to that relation names the column in this table that
                ' links a record to its circuit; AddSerialRow uses its value as Source_ID when
                ' querying printed items.
                Dim sCircuitRelationField As String = dsTableRelations.Tables("Field").Select("TableRelation_Id=" & drRelation(0)("TableRelation_Id"))(0)("ParentField")
                ' DateField, CodeField and SerialField come from the selected table's
                ' configuration row, so each table can name its own columns.
                LoadLast10UnitsFromTable(sTableName, dr("DateField"), dr("CodeField"), sCircuitRelationField, dr("SerialField"))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Follows the same steps as LoadLast10UnitsFromTable but filters on a serial prefix and sends
    ''' no RowsPerPage or PageNumber. For example, searching for AB12 matches serials AB120 and
    ''' AB12-7 but not XAB12.
    ''' </summary>
    Private Sub LoadUnitsFromTableBySerial(ByVal sTableName As String, ByVal sDateField As String, ByVal sCodeField As String,
                                           ByVal sCircuitRelationField As String, ByVal sSerialField As String, ByVal sSerialNumber As String)

        'Clear records listview
        lvRecords.Items.Clear()

        'Load table records
        Dim dsResponse As New DataSet
        Dim dsRecords As DataSet = Nothing
        ' Both loaders and AddSerialRow expect the server's reply envelope in this shape; the
        ' payload they need is the ObjectData column of its first row.
        dsResponse.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?>" & _
"<xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">" & _
"  <xs:element name=""DataServ_Response"">" & _
"    <xs:complexType>" & _
"      <xs:sequence>" & _
"        <xs:element name=""Response"">" & _
"          <xs:complexType>" & _
"            <xs:sequence>" & _
"              <xs:element name=""OriginalRequest"" type=""xs:string"" />" & _
"              <xs:element name=""RequestGUID"" type=""xs:string"" />" & _
"              <xs:element name=""ResponseStatus"" type=""xs:int"" />" & _
"              <xs:element name=""ObjectClass"" type=""xs:string"" nillable=""true"" />" & _
"              <xs:element name=""ObjectVersion"" type=""xs:decimal"" nillable=""true"" />" & _
"              <xs:element name=""ObjectData"" type=""xs:string"" />" & _
"              <xs:element name=""ObjectCompressed"" type=""xs:boolean"" />" & _
"            </xs:sequence>" & _
"          </xs:complexType>" & _
"        </xs:element>" & _
"      </xs:sequence>" & _
"    </xs:complexType>" & _
"  </xs:element>" & _
"</xs:schema>"))

        ' Field objects here only carry a column name and type for the criteria; the column names
        ' come from the table's configuration row.
        Dim dfCode As New Field
        dfCode.Name = sCodeField
        dfCode.DataType = GetType(Long)

        Dim dfSerial As New Field
        dfSerial.Name = sSerialField
        dfSerial.DataType = GetType(String)

        'Build criteria
        Dim cc As CriterionCollection = New CriterionCollection
        ' Both loaders ask only for rows whose code field equals 1; the serial search adds a
        ' second criterion to that.
        cc.Add(New Criterion(dfCode, Criterion.CompareType.Equal, 1, Nothing))
        ' StartsWith is applied to the text typed in txtSerial, and both criteria travel in one
        ' collection.
        cc.Add(New Criterion(dfSerial, Criterion.CompareType.StartsWith, sSerialNumber, Nothing))

        'Load records
        Dim sCriteria As String = SerializeToBase64(cc)
        ' The table, the sort field and the serialized criteria go into the query string exactly
        ' as they are, with rows sorted on the date field in descending order.
        Dim sURL As String = "http://" & sHost & ":" & sPort & "/GetData?Table=" & sTableName & "&SortField=" & sDateField & "&SortDirection=DESC&Criteria=" & sCriteria
        dsResponse.ReadXml(sURL)
        ' The ObjectData string of the first response row is turned back into a DataSet whose
        ' first table holds the matching records.
        dsRecords = DeserializeCompressedObjectFromBase64(dsResponse.Tables(0).Rows(0)("ObjectData"))

        'Load records into listview
        For Each dr As DataRow In dsRecords.Tables(0).Rows
            ' Each record triggers its own PrintedItem request inside AddSerialRow, so a result of
            ' 15 records costs 16 HTTP requests in total.
            AddSerialRow(dr, sSerialField, sDateField, sCircuitRelationField)
        Next

        'Select first row
        If lvRecords.Items.Count > 0 Then
            ' Selecting the first row shows its preview at once through
            ' lvRecords_SelectedIndexChanged; an empty result leaves the preview as it was.
            lvRecords.Items(0).Selected = True
        End If

    End Sub

    ''' <summary>
    ''' Shows the latest records of a table when the table is picked in the list, using the same
    ''' envelope, code criterion and per-record lookup as the serial search.
    ''' </summary>
    Private Sub LoadLast10UnitsFromTable(ByVal sTableName As String, ByVal sDateField As String, ByVal sCodeField As String,
                                         ByVal sCircuitRelationField As String, ByVal sSerialField As String)

        'Clear records listview
        lvRecords.Items.Clear()

        'Load table records
        Dim dsResponse As New DataSet
        Dim dsRecords As DataSet = Nothing
        dsResponse.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?>" & _
"<xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">" & _
"  <xs:element name=""DataServ_Response"">" & _
"    <xs:complexType>" & _
"      <xs:sequence>" & _
"        <xs:element name=""Response"">" & _
"          <xs:complexType>" & _
"            <xs:sequence>" & _
"              <xs:element name=""OriginalRequest"" type=""xs:string"" />" & _
"              <xs:element name=""RequestGUID"" type=""xs:string"" />" & _
"              <xs:element name=""ResponseStatus"" type=""xs:int"" />" & _
"              <xs:element name=""ObjectClass"" type=""xs:string"" nillable=""true"" />" & _
"              <xs:element name=""ObjectVersion"" type=""xs:decimal"" nillable=""true"" />" & _
"              <xs:element name=""ObjectData"" type=""xs:string"" />" & _
"              <xs:element name=""ObjectCompressed"" type=""xs:boolean"" />" & _
"            </xs:sequence>" & _
"          </xs:complexType>" & _
"        </xs:element>" & _
"      </xs:sequence>" & _
"    </xs:complexType>" & _
"  </xs:element>" & _
"</xs:schema>"))

        Dim dfCode As New Field
        dfCode.Name = sCodeField
        dfCode.DataType = GetType(Long)

        'Build criteria
        Dim cc As CriterionCollection = New CriterionCollection
        cc.Add(New Criterion(dfCode, Criterion.CompareType.Equal, 1, Nothing))

        'Load records
        Dim sCriteria As String = SerializeToBase64(cc)
        ' Unlike the serial search, this request asks for page 0 at 15 rows per page, sorted by
        ' date descending, before the per-record printed-item lookups start.
        Dim sURL As String = "http://" & sHost & ":" & sPort & "/GetData?Table=" & sTableName & "&SortField=" & sDateField & "&SortDirection=DESC&RowsPerPage=15&PageNumber=0&Criteria=" & sCriteria
        dsResponse.ReadXml(sURL)
        dsRecords = DeserializeCompressedObjectFromBase64(dsResponse.Tables(0).Rows(0)("ObjectData"))

        'Load records into listview
        For Each dr As DataRow In dsRecords.Tables(0).Rows
            ' A record with three printed items adds three rows, so lvRecords can hold more rows
            ' than the number of records returned.
            AddSerialRow(dr, sSerialField, sDateField, sCircuitRelationField)
        Next

        'Select first row
        If lvRecords.Items.Count > 0 Then
            lvRecords.Items(0).Selected = True
        End If

    End Sub

    ''' <summary>
    ''' Adds one row per printed item found for a record, or a single highlighted row when there are
    ''' none. Items match where Source equals Circuit and Source_ID equals the record's value in the
    ''' circuit relation column, so two records sharing that value show the same labels.
    ''' </summary>
    Private Sub AddSerialRow(ByVal drAddIt As DataRow, ByVal sSerialField As String, ByVal sDateField As String,
                             ByVal sCircuitRelationField As String)

        'Load data - check PrintedItems to see if anything printed for record
        Dim dsResponse As New DataSet
        Dim dsPrinted As DataSet = Nothing
        dsResponse.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?>" & _
"<xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">" & _
"  <xs:element name=""DataServ_Response"">" & _
"    <xs:complexType>" & _
"      <xs:sequence>" & _
"        <xs:element name=""Response"">" & _
"          <xs:complexType>" & _
"            <xs:sequence>" & _
"              <xs:element name=""OriginalRequest"" type=""xs:string"" />" & _
"              <xs:element name=""RequestGUID"" type=""xs:string"" />" & _
"              <xs:element name=""ResponseStatus"" type=""xs:int"" />" & _
"              <xs:element name=""ObjectClass"" type=""xs:string"" nillable=""true"" />" & _
"              <xs:element name=""ObjectVersion"" type=""xs:decimal"" nillable=""true"" />" & _
"              <xs:element name=""ObjectData"" type=""xs:string"" />" & _
"              <xs:element name=""ObjectCompressed"" type=""xs:boolean"" />" & _
"            </xs:sequence>" & _
"          </xs:complexType>" & _
"        </xs:element>" & _
"      </xs:sequence>" & _
"    </xs:complexType>" & _
"  </xs:element>" & _
"</xs:schema>"))

        'Define columns for criteria
        Dim dfSource As New Field
        dfSource.DataType = GetType(String)
        dfSource.Name = "Source"

        Dim dfSourceID As New Field
        dfSourceID.DataType = GetType(Long)
        dfSourceID.Name = "Source_ID"

        ' Any failure for this record, whether in the request, the deserialization or a column
        ' read, is reported here. Rows already added for the record stay, and the caller's loop
        ' moves on to the next record.
        Try
            Dim cc As CriterionCollection = New CriterionCollection
            cc.Add(New Criterion(dfSource, Criterion.CompareType.Equal, "Circuit", Nothing))
            ' drAddIt(sCircuitRelationField) is the value that ties the output record to its
            ' circuit; the column name comes from the relation's ParentField.
            cc.Add(New Criterion(dfSourceID, Criterion.CompareType.Equal, drAddIt(sCircuitRelationField), Nothing))

            'Build criteria
            Dim sCriteria As String = SerializeToBase64(cc)

            'Load data
            Dim sURL As String = "http://" & sHost & ":" & sPort & "/GetData?Table=PrintedItem&Criteria=" & sCriteria
            dsResponse.ReadXml(sURL)
            dsPrinted = DeserializeCompressedObjectFromBase64(dsResponse.Tables(0).Rows(0)("ObjectData"))

            ' The serial is read once and shown on every row the record produces.
            Dim sSerial As String = drAddIt(sSerialField)
            ' An empty result means nothing was printed for this record.
            If dsPrinted.Tables(0).Rows.Count > 0 Then

                'Load items into list
                For Each dr As DataRow In dsPrinted.Tables(0).Rows

                    'Add item to listview
                    Dim lvNew As ListViewItem = lvRecords.Items.Add(sSerial)
                    ' The date subitem uses the value's default ToString, so for DateTime values
                    ' its format follows the current culture.
                    lvNew.SubItems.Add(drAddIt(sDateField).ToString)

                    'Add label
                    Dim di As TorveTro.DatabasePrintedItem = DeserializeCompressedObjectFromBase64(dr("SourceData"))

                    ' The preview, print, update-layout and edit handlers all read this Tag; each
                    ' row holds the printed item deserialized from its own SourceData.
                    lvNew.Tag = di

                Next
            Else

                'Add serial with note
                Dim lvNew As ListViewItem = lvRecords.Items.Add(sSerial)
                lvNew.SubItems.Add(drAddIt(sDateField).ToString)
                ' Rows without a Tag get a red background and yellow text to mark records with no
                ' label; the preview shows Not Available for them and printing is refused.
                lvNew.BackColor = Color.Red
                lvNew.ForeColor = Color.Yellow

            End If
        Catch ex As Exception
            ' The exception text and stack trace are passed to MessageDisplay; no row is added for
            ' the part that failed.
            Dim msg As New BeltadorMessaging.MessageDisplay(ex.Message, ex.StackTrace, BeltadorMessaging.Theme.Themes.Caution, BeltadorMessaging.ButtonType.Okay, Nothing)
        End Try


        ' Lets the form repaint between records, since each record waits on its own HTTP request
        ' on the UI thread.
        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Updates the preview for the chosen row: a Not Available card for rows without a label,
    ''' otherwise the row's layout rendered as an image.
    ''' </summary>
    Private Sub lvRecords_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvRecords.SelectedIndexChanged

        Try
            ' Clearing the name first keeps the previous row's layout name from staying on screen.
            pbLayoutNameLabel.Text = ""
        Catch ex As Exception
        End Try
        ' Deselecting, or selecting several rows, leaves the previous preview image in place.
        If lvRecords.SelectedItems.Count = 1 Then

            'Verify tag is set
            If lvRecords.SelectedItems(0).Tag Is Nothing Then
                ' A white canvas of 500 by 300 pixels carries the centred notice.
                Dim bmpCanvas = New Bitmap(500, 300)
                Dim g = Graphics.FromImage(bmpCanvas)

                'Create background
                g.Clear(Color.White)

                'Draw Centered Text
                Dim f As New Font(Me.Font.FontFamily, 16, FontStyle.Regular)
                Dim bmp As Bitmap = GraphicsGlobal.GetStringBMP(Nothing, "Not Available", f, Color.Black, Color.Red)
                ' With Option Strict off, / yields a Double that is rounded to an Integer; a text
                ' bitmap 201 pixels wide gives (500-201)/2 = 149.5, which rounds to 150.
                Dim x As Integer = (500 - bmp.Width) / 2
                Dim y As Integer = (300 - bmp.Height) / 2
                g.DrawImage(bmp, New Point(x, y))

                'Set image
                pbPrint.Image = bmpCanvas

            Else

                'Convert layout to graphic and display
                Dim pi As DatabasePrintedItem = lvRecords.SelectedItems(0).Tag
                ' Render is called on the layout held in the row's Tag, which the update menu can
                ' replace, so the preview reflects any update made in this session.
                pbPrint.Image = pi.Layout.Render()
                'Update layout name
                Try
                    ' Wrapped so that a failure reading the name only leaves the label blank.
                    pbLayoutNameLabel.Text = pi.Layout.Name
                Catch ex As Exception
                End Try

            End If
        End If

    End Sub

    ''' <summary>
    ''' Reprints the selected label with the link, layout and mapping stored in its printed item;
    ''' nothing happens unless exactly one row is selected.
    ''' </summary>
    Private Sub cmdPrint_Click(sender As Object, e As EventArgs) Handles cmdPrint.Click
        If lvRecords.SelectedItems.Count = 1 Then

            Try
                'Verify tag is set
                If lvRecords.SelectedItems(0).Tag Is Nothing Then
                    ' Rows without a Tag are the red ones added when no printed item was found.
                    Dim msg As New BeltadorMessaging.MessageDisplay("Label Not Available For Selected Record.", "Record did not generate a PrintedItem.", BeltadorMessaging.Theme.Themes.Caution, BeltadorMessaging.ButtonType.Okay, Nothing)
                Else

                    'Send to printer
                    Dim printedItem As DatabasePrintedItem = lvRecords.SelectedItems(0).Tag
                    ' Layout is whatever the Tag holds at click time, so a layout refreshed
                    ' through the update menu is the one that prints.
                    Dim pm As New TorveTro.BeltadorPrintManager(printedItem.Link, printedItem.Layout, printedItem.Mapping)
                    pm.Print()

                End If
            Catch ex2 As Exception
                Dim msg As New BeltadorMessaging.MessageDisplay("Failed to print image:", ex2.Message, BeltadorMessaging.Theme.Themes.Error, BeltadorMessaging.ButtonType.Okay, Nothing)
            End Try
        End If
    End Sub

    Private Sub cmdKeyboard_Click(sender As Object, e As EventArgs) Handles cmdKeyboard.Click
        ' Starts the Windows on-screen keyboard so a serial can be typed without a physical
        ' keyboard.
        System.Diagnostics.Process.Start("osk.exe")
    End Sub

    Private Sub cmdSearch_Click(sender As Object, e As EventArgs) Handles cmdSearch.Click
        ' The text is passed as typed, without trimming.
        SearchUnits(txtSerial.Text)
    End Sub

    ''' <summary>
    ''' Repeats the table and circuit relation lookup of lvOutputTables_SelectedIndexChanged for the
    ''' selected table, then loads the records whose serial starts with sSerialNumber. Nothing
    ''' happens without exactly one selected table and exactly one Circuit relation.
    ''' </summary>
    Private Sub SearchUnits(sSerialNumber As String)
        If lvOutputTables.SelectedItems.Count = 1 Then
            Dim dr As DataRow = lvOutputTables.SelectedItems(0).Tag
            Dim sTableName As String = dr("Name")

            'Get circuit relation
            Dim drRelation() As DataRow = dsTableRelations.Tables("TableRelation").Select("ParentTable='" & sTableName & "' AND ChildTable='Circuit'")
            If drRelation.Length = 1 Then
                Dim sCircuitRelationField As String = dsTableRelations.Tables("Field").Select("TableRelation_Id=" & drRelation(0)("TableRelation_Id"))(0)("ParentField")
                LoadUnitsFromTableBySerial(sTableName, dr("DateField"), dr("CodeField"), sCircuitRelationField, dr("SerialField"), sSerialNumber)
            End If
        End If
    End Sub
    Private Sub mnuCopyToClipboard_Click(sender As Object, e As EventArgs) Handles mnuCopyToClipboard.Click
        Clipboard.SetDataObject(pbPrint.Image)
    End Sub

    Private Sub mnuDashboardPrint_Click(sender As Object, e As EventArgs) Handles mnuDashboardPrint.Click
        Dim frm As New PrintImage
        ' A clone is passed so the PrintImage form works on its own copy rather than on the image
        ' shown in pbPrint.
        frm.DisplayForm(pbPrint.Image.Clone())
    End Sub

    Private Sub mnuOpenInWindows_Click(sender As Object, e As EventArgs) Handles mnuOpenInWindows.Click
        Try
            ' Errors while opening the image are shown to the user rather than raised.
            TorveTro.GraphicsGlobal.OpenImageInWindows(pbPrint.Image)
        Catch ex2 As Exception
            Dim msg As New BeltadorMessaging.MessageDisplay("Failed to display image:", ex2.Message, BeltadorMessaging.Theme.Themes.Error, BeltadorMessaging.ButtonType.Okay, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the selected label's stored layout with the current definition of the same name
    ''' from PrintLayout.xml, keeping the stored variable values. For example, if the stored layout
    ''' has SERIAL=AB1 and LOT=7 and the current one defines SERIAL and DATE, SERIAL becomes AB1,
    ''' LOT is dropped and DATE keeps its current value.
    ''' </summary>
    Private Sub UpdateLayoutToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles UpdateLayoutToolStripMenuItem.Click
        If lvRecords.SelectedItems.Count <> 1 OrElse lvRecords.SelectedItems(0).Tag Is Nothing Then Exit Sub
        Dim pi As DatabasePrintedItem = lvRecords.SelectedItems(0).Tag
        Dim name As String = pi.Layout.Name
        ' This is Nothing when PrintLayout.xml failed to load or no longer has a layout of that
        ' name, and then the row is left unchanged.
        Dim currentlayout As BeltadorPrintLayout = GetLayoutByName(name)
        If currentlayout IsNot Nothing Then
            For Each dpv As BeltadorPrintVariable In pi.Layout.Variables
                ' Only variables that the current layout also defines are carried over.
                If currentlayout.Variables(dpv.Name) IsNot Nothing Then
                    ' A value is written only when it differs, so equal values are left alone.
                    If Not currentlayout.Variables(dpv.Name).Value.Equals(pi.Layout.Variables(dpv.Name).Value) Then
                        currentlayout.Variables(dpv.Name).Value = pi.Layout.Variables(dpv.Name).Value
                    End If
                End If
            Next
            ' The new layout lives only on the printed item in the row's Tag. This form never
            ' sends it back to the server, and reloading the record list discards it.
            pi.Layout = currentlayout
            pbPrint.Image = pi.Layout.Render()
        End If
    End Sub

    ''' <summary>
    ''' Async so the permission check can be awaited without blocking the UI thread. The selection
    ''' is checked only after that check completes, so the edit uses whichever row is selected at
    ''' that point.
    ''' </summary>
    Private Async Sub cmdEdit_Click(sender As Object, e As EventArgs) Handles cmdEdit.Click
        ' Editing needs the CanPrintingReprintEdit permission, checked against this form; when the
        ' permission is denied nothing else happens.
        If Await MeldeNor.LoginScreen.HasPermissions("CanPrintingReprintEdit", Me) Then
            If lvRecords.SelectedItems.Count = 1 AndAlso lvRecords.SelectedItems(0).Tag IsNot Nothing Then
                Dim pi As DatabasePrintedItem = lvRecords.SelectedItems(0).Tag

                'Open label edit form
                Dim editForm As New frmEditPrint()
                ' The edit form gets the stored link, mapping and layout, plus this form's host
                ' and port, so it talks to the same server.
                editForm.DisplayDialog(pi.Link, pi.Mapping, pi.Layout, sHost, sPort)
            End If
        End If

    End Sub
End Class
