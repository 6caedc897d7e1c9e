' SetData builds engine URLs from the host and port and reads the configuration files into
' schema-typed datasets. It then finds the named recipe and its source table, fetches the grid
' layout XAML and the recipe data, and indexes the data rows by the recipe's lookup field in
' ModelRowDic. bLoadGood gates each stage: the recipe stage runs only if every required file
' loaded, and the later stages run only if the data was loaded. After that the template is loaded
' and the one-second loadTimer is started. It starts either at once or, when a key component
' control exists, from SetKeyComponentControl after that control raises DoneLoading.
Imports System.ComponentModel
Imports System.IO
Imports System.Text
Imports System.Windows.Markup.Localizer
Imports System.Windows.Threading
Imports System.Xaml
Imports LanvoVo
Imports AlveZa
Imports AlveZa.FenbeTro
Imports AlveZa.Extensions
Imports AlveZa.Global
Imports DorsaTia
Imports MelmeRel
Partial Public Class WPF_BeltadorRecipeControl
    Inherits System.Windows.Controls.UserControl

    ''' <summary>
    ''' A host or port passed as an empty string keeps the previous value, so a call with only a
    ''' recipe and a user reuses the last engine.
    ''' </summary>
    Public Sub SetData(ByVal sRecipeName As String, ByVal sUserName As String, Optional ByVal sHost As String = "", Optional ByVal sPort As String = "", Optional ByVal fParentForm As System.Windows.Forms.Form = Nothing)
        'Update the host and port if needed
        If sHost <> "" Then sDSEHost = sHost
        If sPort <> "" Then sDSEPort = sPort
        sCurrentUser = sUserName
        ParentForm = fParentForm
        Dim sRootUrl = "http://" & sDSEHost & ":" & sDSEPort & "/%%SPECIAL::CONFIGURATIONDATAPATH%%"
        Dim sIDUrl = sRootUrl & "IDLookups.xml"
        Dim sTableUrl = sRootUrl & "Table.xml"
        Dim sSSUrl = sRootUrl & "StreamSampling.xml"
        Dim sRecipeUrl = sRootUrl & "Recipe.xml"
        Dim sSisterUrl = sRootUrl & "SisterSystem.xml"
        ' This stays True only if Recipe.xml, IDLookups.xml and Table.xml all load;
        ' SisterSystem.xml does not affect it.
        Dim bLoadGood As Boolean = True
        '
        'Load the recipe schema and then the Recipe.xml file
        '
        Dim dsRecipeSchema As New DataSet
        ' The schema is read before the data so that the columns are typed, and the nested
        ' RecipeField elements become their own table, linked by a generated RECIPE_Id column that
        ' is used when the recipe is built.
        dsRecipeSchema.ReadXmlSchema(New System.IO.StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""RECIPES"">    <xs:complexType>      <xs:sequence>        <xs:element name=""RECIPE"">          <xs:complexType>            <xs:sequence>              <xs:element name=""Name"" type=""xs:string"" />              <xs:element name=""Display"" type=""xs:string"" />              <xs:element name=""ShowToUser"" type=""xs:boolean"" />              <xs:element name=""SourceTable"" type=""xs:string"" />              <xs:element name=""KeyComponentMaster"" minOccurs=""0"" type=""xs:string"" />              <xs:element name=""LookupField"" type=""xs:string"" />              <xs:element name=""XAMLFile"" type=""xs:string"" />              <xs:element name=""TriggerField"" type=""xs:string"" />              <xs:element name=""RequiresRevisionLogs"" minOccurs=""0"" type=""xs:boolean"" />              <xs:element name=""RecipeField"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""Source"" type=""xs:string"" />                    <xs:element name=""Destination"" type=""xs:string"" />                    <xs:element name=""Display"" type=""xs:string"" minOccurs=""0"" />                  </xs:sequence>                </xs:complexType>              </xs:element>            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType> <xs:unique name=""Constraint2"">" & vbCrLf & "            <xs:selector xpath="".//RECIPE"" />" & vbCrLf & "            <xs:field xpath=""Name"" />" & vbCrLf & "            </xs:unique>  </xs:element></xs:schema>"))
        Try
            ' A failure is reported and clears bLoadGood, but loading goes on, so every missing
            ' file gets its own message.
            dsRecipeSchema.ReadXml(sRecipeUrl)
        Catch ex As Exception
            bLoadGood = False
            MsgBox("Could Not Load Recipe.xml File. Ex: " & ex.Message)
        End Try
        '
        'Load IDLookups
        '
        Dim dsLookupSchema As New DataSet
        ' This schema gives dsLookupSchema the structure that
        ' CompileLookupListCollectionFromDataset reads later.
        dsLookupSchema.ReadXmlSchema(New System.IO.StringReader("<?xml version=""1.0"" encoding=""utf-16""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""ROOT"">    <xs:complexType>      <xs:sequence>        <xs:element name=""LOOKUPLIST"">          <xs:complexType>            <xs:sequence>              <xs:element name=""UNKNOWNSTATE"">                <xs:complexType>                  <xs:attribute name=""display"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""spanish"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""forecolor"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""backcolor"" type=""xs:int"" use=""required"" />                </xs:complexType>              </xs:element>              <xs:element name=""SOURCE"">                <xs:complexType>                  <xs:attribute name=""path"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""parameter1"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""parameter2"" type=""xs:string"" use=""required"" />                </xs:complexType>              </xs:element>              <xs:element maxOccurs=""unbounded"" name=""ITEM"">                <xs:complexType>                  <xs:attribute name=""value"" type=""xs:decimal"" use=""required"" />                  <xs:attribute name=""display"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""spanish"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""forecolor"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""backcolor"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""isDefault"" type=""xs:boolean"" default=""false"" />                  <xs:attribute name=""isSubmitable"" type=""xs:boolean"" default=""true"" />                </xs:complexType>              </xs:element>            </xs:sequence>            <xs:attribute name=""description"" type=""xs:string"" use=""required"" />          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))
        Try
            dsLookupSchema.ReadXml(sIDUrl)
        Catch ex As Exception
            bLoadGood = False
            MsgBox("Could Not Load IDLookups.xml File. Ex: " & ex.Message)
        End Try
        '
        'Load Table.xml File for Recipe Table
        '
        Dim dsTableSchema As New DataSet
        ' The nested KeyField and Field elements become tables linked by a generated Table_Id
        ' column, which is used when the Table object is built.
        dsTableSchema.ReadXmlSchema(New System.IO.StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""TABLES"">    <xs:complexType>      <xs:sequence>        <xs:element maxOccurs=""unbounded"" name=""Table"">          <xs:complexType>            <xs:sequence>              <xs:element name=""Name"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""DatabaseName"" type=""xs:string"" />              <xs:element name=""Display"" type=""xs:string"" />              <xs:element name=""StorageType"" type=""xs:int"" />              <xs:element name=""CommandType"" type=""xs:int"" />              <xs:element name=""IdentityColumn"" type=""xs:string"" />              <xs:element name=""AppendMethod"" type=""xs:int"" />              <xs:element name=""ConnectionString"" type=""xs:string"" />              <xs:element name=""SchemaStyle"" type=""xs:int"" />              <xs:element name=""SchemaLocation"" type=""xs:string"" />              <xs:element name=""ShownInOutputView"" type=""xs:boolean"" />              <xs:element name=""DisableProcessing"" type=""xs:boolean"" default=""false"" />              <xs:element name=""DisableProcessing_User"" type=""xs:string"" default="""" />              <xs:element name=""DisableProcessing_Date"" type=""xs:dateTime"" default=""1970-01-01T00:00:00"" />              <xs:element name=""IsSnifferTable"" type=""xs:boolean"" default=""false"" />              <xs:element name=""AutoLoad"" type=""xs:boolean"" default=""false"" />              <xs:element name=""LoadRange"" type=""xs:int"" default=""30"" />              <xs:element name=""UseUTC"" type=""xs:boolean"" default=""false"" />              <xs:element minOccurs=""0"" name=""TemplateFile"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""CodeField"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""SerialField"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""ModelField"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""DateField"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""LocalCacheTable"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""LocalCacheStyle"" type=""xs:int"" />              <xs:element minOccurs=""0"" name=""LocalCacheFailoverStyle"" type=""xs:int"" />              <xs:element maxOccurs=""unbounded"" name=""KeyField"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""Name"" type=""xs:string"" />                  </xs:sequence>                </xs:complexType>              </xs:element>              <xs:element maxOccurs=""unbounded"" name=""Field"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""Name"" type=""xs:string"" />                    <xs:element name=""Display"" type=""xs:string"" />                    <xs:element name=""DataType"" type=""xs:string"" />                    <xs:element name=""DefaultValue"" type=""xs:string"" default="""" />                  </xs:sequence>                </xs:complexType>              </xs:element>            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType> <xs:unique name=""Constraint2"">" & vbCrLf & "              <xs:selector xpath="".//Table"" />" & vbCrLf & "              <xs:field xpath=""Name"" />" & vbCrLf & "              </xs:unique> </xs:element></xs:schema>"))
        Try
            dsTableSchema.ReadXml(sTableUrl)
        Catch ex As Exception
            bLoadGood = False
            MsgBox("Could Not Load Table.xml File. Ex: " & ex.Message)
        End Try
        '
        'Load sister system file
        '
        Dim dsSisterSchema As New DataSet
        dsSisterSchema.ReadXmlSchema(New System.IO.StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""SYSTEMS"">    <xs:complexType>      <xs:sequence>        <xs:element name=""SYSTEM"">          <xs:complexType>            <xs:sequence>              <xs:element name=""Display"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""GUID"" type=""xs:string"" />              <xs:element name=""SIQSerial"" type=""xs:string"" />              <xs:element name=""HostName"" type=""xs:string"" />              <xs:element name=""IP"" type=""xs:string"" />              <xs:element name=""ListenPort"" type=""xs:string"" />              <xs:element name=""SystemType"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""Line"" type=""xs:string"" />              <xs:element name=""Generation"" type=""xs:int"" default=""1"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))
        ' Each SYSTEM row becomes a DataservSystem in colSystems. Any error here is swallowed, so
        ' a missing sister file is neither reported nor treated as a failed load.
        Try
            dsSisterSchema.ReadXml(sSisterUrl)
            For Each drSister As DataRow In dsSisterSchema.Tables("SYSTEM").Rows
                colSystems.Add(New DataservSystem(drSister, False))
            Next
        Catch ex As Exception

        End Try

        '
        'Compile the lookup lists and load the recipe
        '
        If bLoadGood Then
            ' The flag is reset so that only a complete pass through the recipe data load sets it
            ' True again. A missing recipe, a missing table or a failed engine response leaves it
            ' False.
            bLoadGood = False
            dlLookups = CompileLookupListCollectionFromDataset(dsLookupSchema, {"TABLE"})
            ' Quotes are doubled for the DataTable.Select expression; O'Neil becomes
            ' Name='O''Neil'.
            Dim drRecipe() As DataRow = dsRecipeSchema.Tables("RECIPE").Select("Name='" & Replace(sRecipeName, "'", "''") & "'")
            ' Exactly one match is required. Zero matches end the load without any message.
            If drRecipe.Length = 1 Then
                ' Only the RecipeField rows whose RECIPE_Id equals this recipe's id are passed to
                ' the Recipe.
                rcpRecipe = New Recipe(drRecipe(0), dsRecipeSchema.Tables("RecipeField").Select("RECIPE_Id=" & drRecipe(0)("RECIPE_Id").ToString))
                Dim sLayoutFile As String = drRecipe(0).Item("XAMLFile")
                ' A relative layout name such as Main.xaml becomes
                ' %%SPECIAL::CONFIGURATIONDATAPATH%%Main.xaml. Names that already start with %% or
                ' are absolute URIs are kept as they are.
                If Not (sLayoutFile.StartsWith("%%") OrElse Uri.IsWellFormedUriString(sLayoutFile, UriKind.Absolute)) Then
                    sLayoutFile = "%%SPECIAL::CONFIGURATIONDATAPATH%%" & sLayoutFile
                End If
                Dim sLayoutUrl As String = "http://" & sDSEHost & ":" & sDSEPort & "/GetFile?PATH=" & sLayoutFile
                '
                'Load the Recipe Table/Setup the Grid
                '
                Dim sRecipeTableName As String = drRecipe(0).Item("SourceTable")
                Dim drRecipeTable() As DataRow = dsTableSchema.Tables("Table").Select("Name='" & Replace(sRecipeTableName, "'", "''") & "'")
                ' As with the recipe, the source table must appear exactly once, or the load ends
                ' without a message.
                If drRecipeTable.Count = 1 Then
                    ' The Table is built from its row together with the Field and KeyField rows
                    ' that share its Table_Id.
                    dsTable = New Table(drRecipeTable(0), dsTableSchema.Tables("Field").Select("Table_Id=" & drRecipeTable(0)("Table_Id").ToString), dsTableSchema.Tables("KeyField").Select("Table_Id=" & drRecipeTable(0)("Table_Id").ToString))
                    Dim dsLayout = New DataSet
                    '
                    'Setup Grid Layout
                    '
                    Try
                        dsLayout.ReadXml(sLayoutUrl)
                        ' The engine answers with a Response row. Only a ResponseStatus of Success
                        ' continues; any other status leaves bLoadGood False without a message.
                        If dsLayout.Tables(0).Rows(0).Item("ResponseStatus") = ResponseStatus.Success Then
                            ' ObjectData holds a Base64 BeltaDorFile, and its bytes are decoded as
                            ' UTF-8 to give the layout XAML text.
                            Dim fXamlFile As BeltaDorFile = DeserializeFromBase64(dsLayout.Tables(0).Rows(0).Item("ObjectData"))
                            Dim oEncoding As New System.Text.UTF8Encoding
                            sGridXAML = oEncoding.GetString(fXamlFile.FileBytes)
                            '
                            'Setup the Data Grid
                            '
                            Dim dsRecipeData As New DataSet
                            Dim sSchemaXML As String = "<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""BeltaDor_Response"">    <xs:complexType>      <xs:sequence>        <xs:element name=""Response"">          <xs:complexType>            <xs:sequence>              <xs:element name=""OriginalRequest"" type=""xs:string"" />              <xs:element name=""RequestGUID"" type=""xs:string"" />              <xs:element name=""ResponseStatus"" type=""xs:int"" />              <xs:element name=""ObjectClass"" type=""xs:string"" nillable=""true"" />              <xs:element name=""ObjectVersion"" type=""xs:decimal"" nillable=""true"" />              <xs:element name=""ObjectData"" type=""xs:string"" />              <xs:element name=""ObjectCompressed"" type=""xs:boolean"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"
                            ' This envelope schema types ResponseStatus as an integer, so it can
                            ' be compared with the ResponseStatus enum.
                            dsRecipeData.ReadXmlSchema(New System.IO.StringReader(sSchemaXML))
                            dsRecipeData.ReadXml("http://" & sDSEHost & ":" & sDSEPort & "/GetData?Table=" & sRecipeTableName)
                            If dsRecipeData.Tables(0).Rows(0).Item("ResponseStatus") = ResponseStatus.Success Then
                                Try
                                    ' The data arrives as a compressed, Base64-encoded DataSet,
                                    ' and its first table becomes the recipe table.
                                    Dim dsData As DataSet = DeserializeCompressedObjectFromBase64(dsRecipeData.Tables(0).Rows(0).Item("ObjectData"))
                                    dtRecipe = dsData.Tables(0)

                                    ' The dictionary is rebuilt on each load, so models from an
                                    ' earlier recipe do not remain.
                                    If ModelRowDic IsNot Nothing Then
                                        ModelRowDic.Clear()
                                        ModelRowDic = Nothing
                                    End If
                                    ModelRowDic = New Dictionary(Of String, DataRow)
                                    For Each drData As DataRow In dtRecipe.Rows
                                        Try
                                            ' Only the first row for each lookup value is kept;
                                            ' with two rows for model A100, the first one is
                                            ' indexed. A row that raises an error while being
                                            ' added is skipped.
                                            If Not ModelRowDic.Keys.Contains(drData(rcpRecipe.LookupField)) Then
                                                ModelRowDic.Add(drData(rcpRecipe.LookupField), drData)
                                            End If

                                        Catch ex As Exception

                                        End Try


                                    Next

                                    ' This is the only place where a successful load is recorded.
                                    bLoadGood = True
                                Catch ex As Exception
                                    MsgBox(ex.Message & vbCrLf & ex.StackTrace)
                                End Try
                            Else 'Load of data failed
                                ' On a failed response, ObjectData is shown as the reason.
                                MsgBox("Failed To Get Recipe Data for Table: " & dsRecipeData.Tables(0).Rows(0).Item("ObjectData"))
                            End If
                        End If
                    Catch ex As Exception
                        ' Any exception while fetching or decoding the layout or the data ends up
                        ' here.
                        MsgBox("Could not load either data Or layout file: " & ex.Message & ex.StackTrace)
                        bLoadGood = False
                    End Try
                End If
            End If
        End If
        '
        'setup key components parts
        '
        If bLoadGood Then
            ' The template is loaded before the key components are wired, and only after the
            ' recipe, table and data have loaded.
            LoadTemplate()
            ' With a key component control, the timer is started from SetKeyComponentControl once
            ' DoneLoading is raised; without one, it is started here.
            If cKeyComponents IsNot Nothing Then
                Dim rcpCol As New RecipeCollection
                rcpCol.Add(rcpRecipe)
                cKeyComponents.Recipes = rcpCol
                AddHandler cKeyComponents.DoneLoading, AddressOf SetKeyComponentControl
                cKeyComponents.SetHost(sDSEHost, sDSEPort)
            End If
            ' After it starts, UpdateZero runs once every second.
            AddHandler loadTimer.Tick, AddressOf UpdateZero
            loadTimer.Interval = New TimeSpan(0, 0, 1)
            If cKeyComponents Is Nothing Then
                loadTimer.Start()
            End If
        End If
        '
        'Get Work order list, if work order control in page
        '
        If bLoadGood AndAlso sGridXAML.IndexOf("idWorkOrderDefinition", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            ' The work order list is fetched only when the layout XAML contains
            ' idWorkOrderDefinition, in any letter case.
            Try
                Dim dsWorkOrders = New DataSet
                dsWorkOrders.ReadBeltadorEngineXML(sDSEHost, Convert.ToInt32(sDSEPort), "GET /WorkOrder?ACTION=LIST", 0)
                If dsWorkOrders.Tables(0).Rows(0).Item("ResponseStatus") = ResponseStatus.Success Then
                    ' ObjectData is a JSON list of ids, and N/A is put first; ["WO1","WO2"]
                    ' becomes ["N/A","WO1","WO2"].
                    lWorkOrderIds = Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of String))(dsWorkOrders.Tables(0).Rows(0).Item("ObjectData"))
                    lWorkOrderIds.Insert(0, "N/A")
                End If
            Catch ex As Exception
                ' A failure here is reported and clears bLoadGood, after the template and timer
                ' have already been set up.
                bLoadGood = False
                MsgBox("Could Not Load Work Order Definitions. Ex: " & ex.Message)
            End Try
        End If

    End Sub
    ''' <summary>
    ''' SetKeyComponentControl runs through Dispatcher.Invoke. It sets the recipe name on the key
    ''' component control first and then starts loadTimer, so UpdateZero does not tick before the
    ''' key components have finished loading.
    ''' </summary>
    Private Sub SetKeyComponentControl(ByVal sender As Object, ByVal e As System.EventArgs)
        Dispatcher.Invoke(Sub()
                              cKeyComponents.RecipeName = rcpRecipe.Name
                              Dispatcher.Invoke(Sub()
                                                    loadTimer.Start()
                                                End Sub)
                          End Sub)
    End Sub
End Class
