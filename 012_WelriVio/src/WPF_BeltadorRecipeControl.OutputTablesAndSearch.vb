' Runs the recipe browser's list, search and output-data panel. FillListView loads rows of
' dtRecipe into recipeList and tags each item with its DataRow, and Search and ClearSearch refill
' it through a DataTable filter. Picking a recipe queues GetTablesForCurrentRecipe, which joins
' three configuration XML files fetched from sDSEHost and sDSEPort to find the localhost output
' tables tied to that recipe, and puts their names in cblist. ShowDataMenuItem_Click runs a
' ten-row query per localhost table and caches each DataSet in history by table name. ComboChanged
' then shows the cached result for the name picked in dgCombo.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Threading
Imports System.Xml
Imports LanvoVo
Imports AlveZa
Imports AlveZa.FenbeTro
Imports Microsoft.Xaml.Behaviors
Imports Newtonsoft.Json

Partial Public Class WPF_BeltadorRecipeControl
    Inherits System.Windows.Controls.UserControl

#Region " Output CODE"

    ''' <summary>
    ''' Returns the names of output tables linked to the current recipe through circuits and output
    ''' mappings. It returns an empty list when no position is set, nothing is selected or a
    ''' download fails. As a side effect it sets the shared drCurrent field to the DataRow tagged on
    ''' the item at iCurrentPosition, which FillListView stored there.
    ''' </summary>
    Private Function GetTablesForCurrentRecipe() As List(Of String)
        Dim tablist As New List(Of String)
        If iCurrentPosition >= 0 AndAlso recipeList.SelectedItems.Count > 0 Then
            drCurrent = CType(recipeList.Items(iCurrentPosition), ListBoxItem).Tag
            ' The same host, port and configuration-path prefix is built in GetTableFromName, so
            ' both must change together or they will read different Table.xml files.
            Dim DefaultUri As String = "http://" & sDSEHost & ":" & sDSEPort & "/%%SPECIAL::CONFIGURATIONDATAPATH%%"
            Dim OutputMappingUri As String = DefaultUri & "OutputMapping.xml"
            Dim CircuitUri As String = DefaultUri & "Circuit.xml"
            Dim TableUri As String = DefaultUri & "Table.xml"

            ' Each file has its own root element, CIRCUITS, OUTPUTMAPPINGS or TABLES, so each
            ' needs its own DataSet. The query joins them by name values, not by DataSet
            ' relations.
            Dim dsOutputMappings As New DataSet()
            Dim dsCircuits As New DataSet()
            Dim dsTables As New DataSet()


            Dim ROutputSchemaString As String
            ' Describes OutputMapping.xml: each OUTPUTMAPPING has Name, Display, Table and any
            ' number of Mapping children. The xs:unique on Name becomes a unique constraint, so
            ' repeated mapping names make the load fail into the Catch below. The query only reads
            ' Name and Table.
            ROutputSchemaString = _
                "<?xml version=""1.0"" encoding=""utf-8""?>" & _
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
                "    </xs:complexType> <xs:unique name=""Constraint2"">" & vbCrLf & "              <xs:selector xpath="".//OUTPUTMAPPING"" />" & vbCrLf & "              <xs:field xpath=""Name"" />" & vbCrLf & "              </xs:unique>" & _
                "  </xs:element>" & _
                "</xs:schema>"

            ' dsOutputMappings takes the OutputMapping.xml schema and is read from OutputMappingUri, dsCircuits holds
            ' Circuit.xml and dsTables holds Table.xml. The query below depends on that pairing. Each
            ' schema must be loaded before ReadXml so the nested elements become separate tables
            ' joined by generated columns such as CIRCUIT_Id and Table_Id, which the query filters
            ' on.
            dsOutputMappings.ReadXmlSchema(New StringReader(ROutputSchemaString))

            Dim RCircuitSchemaString As String
            Dim RTableSchemaString As String

            ' Describes Circuit.xml. Each CIRCUIT holds a Recipe string and any number of
            ' OUTPUTMAPPING children that carry only a Name. Those children become a separate
            ' OUTPUTMAPPING table in dsCircuits, linked back by CIRCUIT_Id. It shares its name
            ' with the richer table in dsOutputMappings, so the query must say which DataSet it
            ' means.
            RCircuitSchemaString = _
                  "<?xml version=""1.0"" encoding=""utf-8""?>" & _
                  "<xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">" & _
                  "  <xs:element name=""CIRCUITS"">" & _
                  "    <xs:complexType>" & _
                  "      <xs:sequence>" & _
                  "        <xs:element name=""CIRCUIT"">" & _
                  "          <xs:complexType>" & _
                  "            <xs:sequence>" & _
                  "              <xs:element name=""Name"" type=""xs:string"" />" & _
                  "              <xs:element name=""Cycle"" type=""xs:string"" />" & _
                  "              <xs:element name=""StartOn"" type=""xs:string"" />" & _
                  "              <xs:element name=""FinalDataTrigger"" type=""xs:string"" />" & _
                  "              <xs:element name=""FinalDataWriteback"" type=""xs:string"" />" & _
                  "              <xs:element name=""StepNumberTag"" type=""xs:string"" />" & _
                  "              <xs:element name=""ErrorStepNumberTag"" type=""xs:string"" default="""" />" & _
                  "              <xs:element name=""CaptureManualCircuits"" type=""xs:boolean"" default=""false"" />" & _
                  "              <xs:element name=""SkipConditional"" type=""xs:string"" minOccurs=""0"" />" & _
                  "              <xs:element name=""Recipe"" type=""xs:string"" />" & _
                  "              <xs:element name=""SerialScanItem"" minOccurs=""0"" type=""xs:string"" />" & _
                  "              <xs:element name=""CircuitIDTag"" type=""xs:string"" default="""" />" & _
                  "              <xs:element name=""FailedToWriteHistoryPromptTag"" type=""xs:string"" default="""" />" & _
                  "              <xs:element name=""FailedToWriteHistoryPromptValue"" type=""xs:string"" default="""" />" & _
                  "              <xs:element name=""FailedToWriteHistoryPromptFunction"" type=""xs:string"" default="""" />" & _
                  "              <xs:element maxOccurs=""unbounded"" name=""OUTPUTMAPPING"">" & _
                  "                <xs:complexType>" & _
                  "                  <xs:sequence>" & _
                  "                    <xs:element name=""Name"" type=""xs:string"" />" & _
                  "                  </xs:sequence>" & _
                  "                </xs:complexType>" & _
                  "              </xs:element>" & _
                  "              <xs:element name=""PRINTLINK"">" & _
                  "                <xs:complexType>" & _
                  "                  <xs:sequence>" & _
                  "                    <xs:element name=""name"" type=""xs:string"" />" & _
                  "                    <xs:element name=""PRINTCONDITION"">" & _
                  "                      <xs:complexType>" & _
                  "                        <xs:sequence>" & _
                  "                          <xs:element name=""condition"" type=""xs:string"" />" & _
                  "                        </xs:sequence>" & _
                  "                      </xs:complexType>" & _
                  "                    </xs:element>" & _
                  "                  </xs:sequence>" & _
                  "                </xs:complexType>" & _
                  "              </xs:element>" & _
                  "              <xs:element name=""FILETEMPLATE"">" & _
                  "                <xs:complexType>" & _
                  "                  <xs:sequence>" & _
                  "                    <xs:element name=""name"" type=""xs:string"" />" & _
                  "                    <xs:element name=""FILESAVECONDITION"">" & _
                  "                      <xs:complexType>" & _
                  "                        <xs:sequence>" & _
                  "                          <xs:element name=""condition"" type=""xs:string"" />" & _
                  "                        </xs:sequence>" & _
                  "                      </xs:complexType>" & _
                  "                    </xs:element>" & _
                  "                  </xs:sequence>" & _
                  "                </xs:complexType>" & _
                  "              </xs:element>" & _
                  "              <xs:element maxOccurs=""unbounded"" name=""SPAWNEDCIRCUIT"">" & _
                  "                <xs:complexType>" & _
                  "                  <xs:sequence>" & _
                  "                    <xs:element name=""Name"" type=""xs:string"" />" & _
                  "                    <xs:element name=""SpawnStyle"" type=""xs:int"" />" & _
                  "                  </xs:sequence>" & _
                  "                </xs:complexType>" & _
                  "              </xs:element>" & _
                  "            </xs:sequence>" & _
                  "          </xs:complexType>" & _
                  "        </xs:element>" & _
                  "      </xs:sequence>" & _
                  "    </xs:complexType> <xs:unique name=""Constraint2"">" & vbCrLf & "              <xs:selector xpath="".//CIRCUIT"" />" & vbCrLf & "              <xs:field xpath=""Name"" />" & vbCrLf & "              </xs:unique> </xs:element>" & _
                  "</xs:schema>"


            dsCircuits.ReadXmlSchema(New StringReader(RCircuitSchemaString))

            ' Describes Table.xml, where each Table has repeated KeyField and Field children that
            ' become child tables keyed by Table_Id. GetTableFromName carries an identical copy of
            ' this schema, and the two must stay in step.
            RTableSchemaString = _
               "<?xml version=""1.0"" encoding=""utf-8""?>" & _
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
               "    </xs:complexType> <xs:unique name=""Constraint2"">" & vbCrLf & "              <xs:selector xpath="".//Table"" />" & vbCrLf & "              <xs:field xpath=""Name"" />" & vbCrLf & "              </xs:unique> </xs:element>" & _
               "</xs:schema>"

            dsTables.ReadXmlSchema(New StringReader(RTableSchemaString))

            ' A failed download or parse is shown to the operator and not rethrown. The query
            ' below is then skipped and the result is an empty list.
            Try
                ' ReadXml accepts these strings as URIs and fetches them over HTTP. The three
                ' loads run in order, so a failure in an earlier one skips the later ones.
                dsOutputMappings.ReadXml(OutputMappingUri)
                dsCircuits.ReadXml(CircuitUri)
                dsTables.ReadXml(TableUri)

            Catch ex As Exception
                MsgBox(ex.Message)
                Return tablist
            End Try

            ' Traced example: circuit C1 has Recipe "Line2" and mapping children M1 and M2; M1
            ' names table T1 with a localhost connection string, and M2 names T2 on another
            ' server. For rcpRecipe.Name "Line" the result is ["T1"]. Recipe matching is a
            ' substring test, so "Line" also matches "Line2". The (0) index assumes every mapping
            ' name exists in OutputMapping.xml, and a missing one raises an exception outside the
            ' Try. There is no Distinct, so two mappings pointing at one table list it twice.
            tablist.AddRange((From maps In (From row As DataRow In dsCircuits.Tables("CIRCUIT").Rows
                                            Let id = row("CIRCUIT_Id")
                                            Let recipeName = row("Recipe")
                                            Where recipeName.Contains(rcpRecipe.Name)
                                            From circuitMap In dsCircuits.Tables("OUTPUTMAPPING").Select("CIRCUIT_Id=" & id)
                                            Select dsOutputMappings.Tables("OUTPUTMAPPING").Select("Name='" & circuitMap("Name").ToString().Replace("'", "''") & "'")(0))
                              From table In dsTables.Tables("Table").Select("Name='" & maps("Table") & "'")
                              Where table("ConnectionString").ToString.Contains("localhost")
                              Select table("Name")).Cast(Of String))

        End If
        Return tablist
    End Function
    ''' <summary>
    ''' Builds a SQL Server TOP query over DatabaseName, ordered by DateField descending. For
    ''' DatabaseName "dbo.Results" and DateField "Stamp" it gives "select TOP 10 * from dbo.Results
    ''' ORDER BY Stamp DESC". Both values are optional in the schema and are inserted exactly as
    ''' read.
    ''' </summary>
    Private Function GetSQLForTableName(t As Table) As String
        Return String.Format("select TOP 10 * from {0} ORDER BY {1} DESC", t.DatabaseName, t.DateField)
    End Function
    ''' <summary>
    ''' Downloads and parses Table.xml again on every call. It then builds a Table from the row
    ''' whose Name matches, together with that row's Field and KeyField child rows.
    ''' ShowDataMenuItem_Click calls it once per table name, so n tables mean n downloads.
    ''' </summary>
    Private Function GetTableFromName(name As String) As Table
        Dim dsDS As New DataSet
        Dim DefaultUri As String = "http://" & sDSEHost & ":" & sDSEPort & "/%%SPECIAL::CONFIGURATIONDATAPATH%%"

        Dim DSUri As String = DefaultUri & "Table.xml"
        Dim RTableSchemaString As String
        RTableSchemaString = _
               "<?xml version=""1.0"" encoding=""utf-8""?>" & _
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
               "    </xs:complexType> <xs:unique name=""Constraint2"">" & vbCrLf & "              <xs:selector xpath="".//Table"" />" & vbCrLf & "              <xs:field xpath=""Name"" />" & vbCrLf & "              </xs:unique> </xs:element>" & _
               "</xs:schema>"

        dsDS.ReadXmlSchema(New StringReader(RTableSchemaString))

        Try
            dsDS.ReadXml(DSUri)

        Catch ex As Exception
            ' The error is shown but execution continues. With nothing loaded, the Select below
            ' finds no rows and the (0) index throws to the caller.
            MsgBox(ex.Message)
        End Try

        ' The name must match exactly one existing table. Only the first match is used, though the
        ' unique constraint on Name already rules out a second.
        Dim tableRow As DataRow = dsDS.Tables("Table").Select("Name='" & name & "'")(0)

        ' Field and KeyField rows are found by the generated Table_Id of the matched row, the same
        ' parent-child link that ReadXmlSchema created from the nested elements.
        Return New Table(tableRow, dsDS.Tables("Field").Select("Table_Id=" & tableRow("Table_Id")), dsDS.Tables("KeyField").Select("Table_Id=" & tableRow("Table_Id")))
    End Function
    ''' <summary>
    ''' Reveals the output controls while a recipe is selected, then fills the history cache and
    ''' shows the entry for the current combo choice. Table names are looked up one by one, and only
    ''' localhost tables are queried.
    ''' </summary>
    Private Sub ShowDataMenuItem_Click(sender As Object, e As RoutedEventArgs)
        If recipeList.SelectedItems.Count > 0 Then
            dgCombo.Dispatcher.Invoke(New Action(Sub()
                                                     dgCombo.Visibility = Visibility.Visible
                                                     dgLabel.Visibility = Visibility.Visible
                                                     dgOutput.Visibility = Visibility.Visible
                                                 End Sub))
        End If

        ' Each name comes from GetAllTableNames, not from cblist, so tables of every recipe are
        ' queried here, not just the selected one.
        Dim tables = GetAllTableNames()
        For Each tableName In tables
            Dim t = GetTableFromName(tableName)
            ' This is the same localhost test GetTablesForCurrentRecipe applies, so every name
            ' that can show up in cblist can also get a cache entry here.
            If Not t.ConnectionString.Contains("localhost") Then
                Continue For
            End If
            Dim SQL As String = GetSQLForTableName(t)
            Dim ds As DataSet = New BeltadorSQLInterface(t.ConnectionString).QuickQuery(SQL)

            ' A table is cached only the first time. Later clicks still run the query but throw
            ' the new DataSet away, so shown data stays as it was at the first load.
            If Not history.ContainsKey(tableName) Then
                history.Add(tableName, ds)
            End If

        Next

        ' Refreshes the grid now that history may hold the combo's current table, since no
        ' selection change will fire to do it.
        ComboChanged()

    End Sub
    ''' <summary>
    ''' The text box is cleared through a queued dispatcher call, so FillListView runs first with an
    ''' empty filter. An empty filter makes DataTable.Select return every row.
    ''' </summary>
    Private Sub ClearSearch(sender As Object, e As RoutedEventArgs) Handles cmdClearSearch.Click
        Dispatcher.BeginInvoke(New Action(Sub() txtSearch.Text = ""))

        FillListView("")
    End Sub

    Private Sub Search(sender As Object, e As RoutedEventArgs) Handles cmdSearch.Click

        Dim searchString As String = txtSearch.Text

        ' Here can put in multiple field searches, or full text searches of all fields or whatever we can dream up

        bFormUpdating = True

        ' Builds a DataTable.Select filter. Wildcards and brackets are bracketed so they match
        ' literally, and single quotes are doubled so the text stays inside the literal; for
        ' example, O'Neil becomes LIKE '%O''Neil%' on the lookup field.
        FillListView(rcpRecipe.LookupField & " LIKE '%" & Replace(AlveZa.Global.Functions.EscapeDataTableSelect(txtSearch.Text), "'", "''") & "%'")

        ' The flag is true only while FillListView rebuilds the list, and it is cleared before
        ' UpdatePosition runs.
        bFormUpdating = False

        ' FillListView has already set SelectedIndex to 0 when any row matched. This call then
        ' passes position 1 with the flag True.
        UpdatePosition(1, True)
    End Sub
    ''' <summary>
    ''' Enter is treated as clicking Search. Search reads only txtSearch, so passing Nothing for
    ''' both arguments is enough.
    ''' </summary>
    Private Sub txtSearch_KeyPress(sender As Object, e As KeyEventArgs) Handles txtSearch.KeyDown
        If e.Key = Key.Return Then
            Search(Nothing, Nothing)
        End If
    End Sub
    ''' <summary>
    ''' Finds the clicked item by reference among recipeList.Items and moves to its index. If the
    ''' sender is not one of the items, nothing changes.
    ''' </summary>
    Private Sub SpecificItemSelected(sender As Object, e As Input.MouseButtonEventArgs)

        For c As Integer = 0 To recipeList.Items.Count - 1
            If recipeList.Items(c) Is sender Then
                UpdatePosition(c, False)
                Return
            End If
        Next
    End Sub
    ''' <summary>
    ''' UpdatePosition is called before the combo refresh is queued, because
    ''' GetTablesForCurrentRecipe reads iCurrentPosition. The null checks skip the refresh while the
    ''' output controls are not yet available.
    ''' </summary>
    Private Sub RecipeSelectionChanged(sender As Object, e As RoutedEventArgs) Handles recipeList.SelectionChanged
        UpdatePosition(recipeList.SelectedIndex, False)
        If dgOutput IsNot Nothing AndAlso dgCombo IsNot Nothing AndAlso dgLabel IsNot Nothing Then
            Dispatcher.BeginInvoke(New Action(Sub()
                                                  ' cblist is emptied from the end before the new
                                                  ' names are added, so no names from the previous
                                                  ' recipe remain.
                                                  While cblist.Count > 0
                                                      cblist.RemoveAt(cblist.Count - 1)
                                                  End While
                                                  GetTablesForCurrentRecipe.ForEach(Sub(x As String)
                                                                                        cblist.Add(x)
                                                                                    End Sub)
                                                  ' Picking index 0 raises dgCombo.SelectionChanged,
                                                  ' which runs ComboChanged and shows the cached data
                                                  ' for the first table, if any.
                                                  If dgCombo.Items.Count > 0 Then
                                                      dgCombo.SelectedIndex = 0
                                                  End If

                                              End Sub))


        End If
    End Sub
    Private Sub ComboSelectedChanged(sender As Object, e As RoutedEventArgs) Handles dgCombo.SelectionChanged
        ComboChanged()
    End Sub
    ''' <summary>
    ''' Reads the table name from cblist at the combo's index, so cblist and dgCombo.Items must stay
    ''' in the same order. If history has no entry yet, because Show Data has not run, the grid
    ''' keeps its old content.
    ''' </summary>
    Private Sub ComboChanged()
        If dgCombo.SelectedIndex >= 0 AndAlso dgCombo.SelectedIndex < dgCombo.Items.Count Then
            Dim selectedTableName As String = cblist(dgCombo.SelectedIndex)
            If history.ContainsKey(selectedTableName) Then
                Dim historyResult As DataSet = history(selectedTableName)
                If historyResult IsNot Nothing AndAlso historyResult.Tables.Count > 0 Then
                    ' Only the first DataTable of the cached DataSet is shown, as the grid's
                    ' DataContext.
                    dgOutput.DataContext = historyResult.Tables(0)

                    dgOutput.Dispatcher.Invoke(New Action(Sub() dgOutput.Visibility = Visibility.Visible))

                End If
            End If

        End If
    End Sub
#End Region

    ''' <summary>
    ''' Runs once from loadTimer. The timer is stopped and released before the list loads, so the
    ''' load does not repeat on later ticks.
    ''' </summary>
    Private Sub UpdateZero(sender As Object, e As EventArgs)
        loadTimer.Stop()
        loadTimer = Nothing

        FillListView("")

        If recipeList IsNot Nothing AndAlso recipeList.Items.Count > 0 Then

            ' Position 0 is the first item after FillListView sorts by the lookup field. With no
            ' rows, the no-recipe overlay is shown instead.
            UpdatePosition(0, False)

        Else
            myNoRecipeOverlay.IsAdornerVisible = True

        End If

        If myLoader IsNot Nothing Then
            myLoader.IsAdornerVisible = False
        End If
    End Sub
    ''' <summary>
    ''' sSearch is a DataTable.Select filter expression, as built by Search. An empty string lists
    ''' every row of dtRecipe.
    ''' </summary>
    Private Sub FillListView(Optional ByVal sSearch As String = "")

        recipeList.Items.Clear()

        Dim lbiRecipe As ListBoxItem

        If recipeList IsNot Nothing AndAlso recipeList.Items IsNot Nothing AndAlso recipeList.Items.Count > 0 Then
            recipeList.Items.Clear()

        End If
        ' Rows come back sorted ascending on the lookup field. For example, values "B2", "A7" and
        ' "A10" are listed as "A10", "A7", "B2" when the column is a string, because the sort
        ' compares text.
        For Each entry As DataRow In dtRecipe.Select(sSearch, rcpRecipe.LookupField & " ASC")
            lbiRecipe = New ListBoxItem
            ' The DataRow is kept in Tag, which GetTablesForCurrentRecipe later reads back to set
            ' drCurrent, while Content shows only the lookup value.
            lbiRecipe.Tag = entry
            lbiRecipe.Content = entry.Item(rcpRecipe.LookupField)

            If recipeList IsNot Nothing AndAlso recipeList.Items IsNot Nothing Then
                recipeList.Items.Add(lbiRecipe)
            End If

        Next

        ' Setting SelectedIndex raises recipeList.SelectionChanged, so RecipeSelectionChanged runs
        ' and reloads cblist for the first recipe.
        If recipeList.Items.Count > 0 Then
            recipeList.SelectedIndex = 0
        End If
    End Sub

    Private Sub cmdNext_Click(sender As Object, e As RoutedEventArgs) Handles cmdNext.Click
        ' Passes the next index without a range check, so the value can reach
        ' recipeList.Items.Count.
        UpdatePosition(iCurrentPosition + 1, False)
    End Sub
    Private Sub cmdPrevious_Click(sender As Object, e As RoutedEventArgs) Handles cmdPrevious.Click
        ' Passes the previous index without a range check, so the value can reach -1.
        UpdatePosition(iCurrentPosition - 1, False)
    End Sub

    ''' <summary>
    ''' Checks the lookup value now in the form against dtRecipe, allowing the match to be drRow
    ''' itself. Editing row R with value "A100" gives matches [R] and returns True; if row S also
    ''' holds "A100", the matches are [R, S] and it returns False.
    ''' </summary>
    Private Function IsUnique(drRow As DataRow) As Boolean

        Dim bIsUnique As Boolean = True
        Dim drMatches As DataRow()
        Dim sModelNumber As String = GetFormValueByColumnName(rcpRecipe.LookupField)

        ' The filter uses = rather than LIKE, so * and % are plain characters and only single
        ' quotes need doubling; "O'Neil" becomes = 'O''Neil'.
        drMatches = dtRecipe.Select(rcpRecipe.LookupField & " = '" & Replace(sModelNumber, "'", "''") & "'")

        If drMatches.Length > 0 Then
            For Each drMatch As DataRow In drMatches
                ' Rows are compared by reference, so only the exact row object drRow is excused,
                ' not a copy holding the same values.
                If drMatch IsNot drRow Then
                    bIsUnique = False
                    Exit For
                End If
            Next
        End If

        Return bIsUnique


    End Function


    ''' <summary>
    ''' Returns False for any existing row with this lookup value, with no row excused. For dtRecipe
    ''' holding "A100", "A100" gives False and "A101" gives True.
    ''' </summary>
    Private Function IsUnique(ByVal sModelNumber As String) As Boolean

        Dim bIsUnique As Boolean = True
        Dim drMatches As DataRow()

        drMatches = dtRecipe.Select(rcpRecipe.LookupField & " = '" & Replace(sModelNumber, "'", "''") & "'")

        If drMatches.Length > 0 Then
            bIsUnique = False
        End If

        Return bIsUnique

    End Function


End Class
