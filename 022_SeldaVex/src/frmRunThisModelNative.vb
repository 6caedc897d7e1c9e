' Builds a dialog that starts a model run on a remote engine over HTTP, using the host and port
' given to the constructor. The constructor calls LoadData, which downloads six configuration XML
' files into typed DataSets. LoadData then makes a text box for each outgoing scan item and
' collects every model row from each recipe's source table into Model_Info entries, each tied to
' the cycles whose circuits use that recipe. Selecting a model rebuilds the editable recipe field
' panels. StartCycleButton_Click then layers model, user and template values into cloned recipes
' and serializes them with the scan items. It either sends the start command or, in quick-access
' edit mode, stores the command as a named entry in a quick-access DataSet that is uploaded back
' to the engine and reloaded after every write.
Imports System.IO
Imports System.Net
Imports System.Text
Imports LanvoVo
Imports PriveTra.OptionCodeDesignerForm
Imports MeldeNor.LoginScreen
Imports AlveZa


''' <summary>
''' Holds all state for one dialog session. The configuration DataSets are read only in the
''' constructor, and the controls built from them stay until the form closes. The quick-access
''' fields are the only state reloaded from the engine while the form is open.
''' </summary>
Public Class frmRunThisModelNative
    Inherits Form


    ''' <summary>
    ''' One entry per distinct model display value found across all recipe source tables. Each list
    ''' view item carries its entry in Tag, and both the selection handler and the start handler
    ''' read it back from there.
    ''' </summary>
    Private Class Model_Info
        ''' <summary>
        ''' The row's value in the recipe's lookup column. It is the key LoadData compares against
        ''' when merging rows from several cycles or sources into one entry.
        ''' </summary>
        Public ModelDisplay As String = ""
        ''' <summary>
        ''' The cycle that created the entry. Later cycles for the same model are only appended to
        ''' ReleventCycles.
        ''' </summary>
        Public ReleventCycle As String = ""
        ''' <summary>
        ''' The source table of the recipe that first produced the entry. The selection handler
        ''' shows fields only from recipes reading this table and builds lookup paths from it.
        ''' </summary>
        Public ReleventSourceTable As String = ""
        ''' <summary>
        ''' Every column of the model row as text, with DBNull stored as the string "[NULL]".
        ''' GetPresetValue reads it to prefill panels, and any column here containing ENABLE gets a
        ''' panel of its own.
        ''' </summary>
        Public FieldValues As New Dictionary(Of String, String)
        ''' <summary>
        ''' The same columns holding the raw cell values, DBNull included. They are copied into each
        ''' cloned recipe as the first layer when a cycle starts.
        ''' </summary>
        Public RecipeTableValues As New Dictionary(Of String, Object)
        ''' <summary>
        ''' All cycles whose circuits reference the recipe, added without duplicates. The list view
        ''' joins them with commas, and the cycle combo box lists them.
        ''' </summary>
        Public ReleventCycles As New List(Of String)
    End Class

    ''' <summary>
    ''' Every URL the form builds, including the start command and the quick-access upload, uses
    ''' this host and the port below.
    ''' </summary>
    Private myHost As String = ""
    Private myPort As Integer = 0
    Private ActiveOptions As New List(Of String)
    ''' <summary>
    ''' Keyed by scan item name. It includes the MODEL item, whose box is built but never placed on
    ''' the panel.
    ''' </summary>
    Private ScanFields As New Dictionary(Of String, TextBox)
    ''' <summary>
    ''' Each of the configuration DataSets is filled once in LoadData: first from an inline schema,
    ''' then from the matching file. The handlers later query them with Select filters.
    ''' </summary>
    Private dsScannerConfig As New DataSet
    Private dsRecipe As New DataSet
    Private dsTable As New DataSet
    Private dsCircuit As New DataSet
    Private dsIDLookups As New DataSet
    Private dsEnvironment As New DataSet
    ''' <summary>
    ''' Keyed by recipe field Source, or by column name for the ENABLE panels. The selection handler
    ''' clears and rebuilds it, and StartCycleButton_Click reads user values and ENABLE flags from
    ''' it.
    ''' </summary>
    Private RecipeFieldDisplays As New Dictionary(Of String, RunThisModel_FieldPanel)
    ''' <summary>
    ''' Declared WithEvents so the Handles clause on ModelListView_SelectedIndexChanged attaches
    ''' when LoadData assigns the list. It stays Nothing when no models were found.
    ''' </summary>
    Private WithEvents ModelListView As ListView = Nothing
    ''' <summary>
    ''' Assigned only when no model rows were found, in which case this free text box takes the
    ''' list's place.
    ''' </summary>
    Private ModelTextBox As TextBox = Nothing
    Private myFont As New Font("Arial", 12)
    Private StartCycleName As String

    ''' <summary>
    ''' Recipe templates built from Recipe.xml. StartCycleButton_Click clones one per circuit and
    ''' reapplies the template's own RecipeTableValues as the last layer, so edits must go to the
    ''' clones and not to these objects.
    ''' </summary>
    Private StartRecipeCollection As New RecipeCollection
    ''' <summary>
    ''' Outgoing scan items. Their Value properties are overwritten on every start attempt, just
    ''' before they are serialized.
    ''' </summary>
    Private StartScanItems As New ScanItemCollection
    ''' <summary>
    ''' When True, the Start button saves the built command to quick access instead of sending it.
    ''' </summary>
    Private inQuickAccessEditMode As Boolean = False
    ''' <summary>
    ''' Name of the quick-access entry being edited. The first save sets it and it is kept for the
    ''' life of the form, so later saves overwrite that same entry without prompting again.
    ''' </summary>
    Private workingQuickAccessName As String = String.Empty
    ''' <summary>
    ''' Current quick-access data, replaced by PopulateQuickAccess after each load or upload. Delete
    ''' menu items hold rows of this DataSet in their Tag.
    ''' </summary>
    Private QuickAccessDataset As DataSet

    ''' <summary>
    ''' Only initializes the controls and loads no data. Being private, it cannot be called from
    ''' outside the class.
    ''' </summary>
    Private Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' All configuration is loaded synchronously before the form can be shown, so network delays
    ''' block the caller. The final call starts with edit mode off, which hides the Load, Delete and
    ''' New menu items.
    ''' </summary>
    Public Sub New(sHost As String, iPort As Integer)
        InitializeComponent()
        myHost = sHost
        myPort = iPort

        LoadData()
        ToggleQuickAccessEdit(False)
    End Sub

    ''' <summary>
    ''' Reads the configuration, builds the scan item text boxes and then assembles the model list.
    ''' If any one of the six file reads fails, no controls are built and a single error is shown. A
    ''' failure inside one recipe source only skips that source.
    ''' </summary>
    Private Sub LoadData()

        ' Each file name is appended directly after the configuration path token, with nothing
        ' added between them.
        Dim sDataPath As String = "http://" & myHost & ":" & myPort & "/%%SPECIAL::CONFIGURATIONDATAPATH%%"

        Dim sScannerConfig As String = sDataPath & "ScannerConfig.xml"
        Dim sTable As String = sDataPath & "Table.xml"
        Dim sRecipe As String = sDataPath & "Recipe.xml"
        Dim sOptionCodes As String = sDataPath & "OptionCodes.xml"
        Dim sEnvironment As String = sDataPath & "Environment.xml"
        Dim sCircuit As String = sDataPath & "Circuit.xml"
        Dim sIDLookups As String = sDataPath & "IDLookups.xml"

        ' Starts True and is cleared by any failed file read. The schema loads sit outside the Try
        ' blocks, so a schema error propagates out of the constructor instead.
        Dim bLoadSuccess As Boolean = True

        ' Loading the schema first creates the ScanItem table, the nested Validation table and the
        ' ScanItem_Id link column between them, with typed columns. The Select on Validation below
        ' therefore works even when the file has no Validation entries.
        dsScannerConfig.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""SCANNERCONFIG"">    <xs:complexType>      <xs:sequence>        <xs:element maxOccurs=""unbounded"" name=""ScanItem"">          <xs:complexType>            <xs:sequence>              <xs:element name=""Name"" type=""xs:string"" />              <xs:element name=""Display"" default="""" type=""xs:string"" />              <xs:element name=""Type"" type=""xs:string"" />              <xs:element name=""SubstringType"" minOccurs=""0"" type=""xs:int""/>              <xs:element name=""BranchConditional"" minOccurs=""0"" type=""xs:string""/>              <xs:element name=""Source"" />              <xs:element name=""Start"" type=""xs:string"" />              <xs:element name=""Stop"" />              <xs:element name=""Length"" />              <xs:element name=""ShowManual"" type=""xs:boolean"" />              <xs:element name=""EarlyScan"" type=""xs:boolean"" default=""false"" />              <xs:element minOccurs=""0"" name=""Validation"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""Rule"" type=""xs:string"" />                    <xs:element name=""Action"" type=""xs:int"" />                  </xs:sequence>                </xs:complexType>              </xs:element>            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))
        Try
            ' ReadXml given a URL string fetches the file over HTTP. Any exception only marks the
            ' load as failed.
            dsScannerConfig.ReadXml(sScannerConfig)
        Catch ex As Exception
            bLoadSuccess = False
        End Try

        ' Nests RecipeField under RECIPE, which produces the RECIPE_Id link column used when
        ' building Recipe objects. The unique constraint rejects duplicate recipe names.
        dsRecipe.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""RECIPES"">    <xs:complexType>      <xs:sequence>        <xs:element name=""RECIPE"">          <xs:complexType>            <xs:sequence>              <xs:element name=""Name"" type=""xs:string"" />              <xs:element name=""Display"" type=""xs:string"" />              <xs:element name=""ShowToUser"" type=""xs:boolean"" />              <xs:element name=""SourceTable"" type=""xs:string"" />              <xs:element name=""KeyComponentMaster"" minOccurs=""0"" type=""xs:string"" />              <xs:element name=""LookupField"" type=""xs:string"" />              <xs:element name=""XAMLFile"" type=""xs:string"" />              <xs:element name=""TriggerField"" type=""xs:string"" />              <xs:element name=""RequiresRevisionLogs"" minOccurs=""0"" type=""xs:boolean"" />              <xs:element name=""RecipeField"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""Source"" type=""xs:string"" />                    <xs:element name=""Destination"" type=""xs:string"" />                    <xs:element name=""Display"" type=""xs:string"" minOccurs=""0"" />                  </xs:sequence>                </xs:complexType>              </xs:element>            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType> <xs:unique name=""Constraint2"">" & vbCrLf & "            <xs:selector xpath="".//RECIPE"" />" & vbCrLf & "            <xs:field xpath=""Name"" />" & vbCrLf & "            </xs:unique>  </xs:element></xs:schema>"))
        Try
            dsRecipe.ReadXml(sRecipe)
        Catch ex As Exception
            bLoadSuccess = False
        End Try

        ' LoadData reads Name, ConnectionString and StorageType from this table. The selection
        ' handler reaches the nested Field rows through Table_Id to read each field's DataType.
        dsTable.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""TABLES"">    <xs:complexType>      <xs:sequence>        <xs:element maxOccurs=""unbounded"" name=""Table"">          <xs:complexType>            <xs:sequence>              <xs:element name=""Name"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""DatabaseName"" type=""xs:string"" />              <xs:element name=""Display"" type=""xs:string"" />              <xs:element name=""StorageType"" type=""xs:int"" />              <xs:element name=""CommandType"" type=""xs:int"" />              <xs:element name=""IdentityColumn"" type=""xs:string"" />              <xs:element name=""AppendMethod"" type=""xs:int"" />              <xs:element name=""ConnectionString"" type=""xs:string"" />              <xs:element name=""SchemaStyle"" type=""xs:int"" />              <xs:element name=""SchemaLocation"" type=""xs:string"" />              <xs:element name=""ShownInOutputView"" type=""xs:boolean"" />              <xs:element name=""DisableProcessing"" type=""xs:boolean"" default=""false"" />              <xs:element name=""DisableProcessing_User"" type=""xs:string"" default="""" />              <xs:element name=""DisableProcessing_Date"" type=""xs:dateTime"" default=""1970-01-01T00:00:00"" />              <xs:element name=""IsSnifferTable"" type=""xs:boolean"" default=""false"" />              <xs:element name=""AutoLoad"" type=""xs:boolean"" default=""false"" />              <xs:element name=""LoadRange"" type=""xs:int"" default=""30"" />              <xs:element name=""UseUTC"" type=""xs:boolean"" default=""false"" />              <xs:element minOccurs=""0"" name=""TemplateFile"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""CodeField"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""SerialField"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""ModelField"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""DateField"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""LocalCacheTable"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""LocalCacheStyle"" type=""xs:int"" />              <xs:element minOccurs=""0"" name=""LocalCacheFailoverStyle"" type=""xs:int"" />              <xs:element maxOccurs=""unbounded"" name=""KeyField"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""Name"" type=""xs:string"" />                  </xs:sequence>                </xs:complexType>              </xs:element>              <xs:element maxOccurs=""unbounded"" name=""Field"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""Name"" type=""xs:string"" />                    <xs:element name=""Display"" type=""xs:string"" />                    <xs:element name=""DataType"" type=""xs:string"" />                    <xs:element name=""DefaultValue"" type=""xs:string"" default="""" />                  </xs:sequence>                </xs:complexType>              </xs:element>            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType> <xs:unique name=""Constraint2"">" & vbCrLf & "              <xs:selector xpath="".//Table"" />" & vbCrLf & "              <xs:field xpath=""Name"" />" & vbCrLf & "              </xs:unique> </xs:element></xs:schema>"))
        Try
            dsTable.ReadXml(sTable)
        Catch ex As Exception
            bLoadSuccess = False
        End Try

        ' Of the circuit data, this form reads only Name, Cycle and Recipe.
        dsCircuit.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""CIRCUITS"">    <xs:complexType>      <xs:sequence>        <xs:element name=""CIRCUIT"">          <xs:complexType>            <xs:sequence>              <xs:element name=""Name"" type=""xs:string"" />              <xs:element name=""Cycle"" type=""xs:string"" />              <xs:element name=""StartOn"" type=""xs:string"" />              <xs:element name=""FinalDataTrigger"" type=""xs:string"" />              <xs:element name=""FinalDataWriteback"" type=""xs:string"" />              <xs:element name=""StepNumberTag"" type=""xs:string"" />              <xs:element name=""ErrorStepNumberTag"" type=""xs:string"" default="""" />              <xs:element name=""CaptureManualCircuits"" type=""xs:boolean"" default=""false"" />              <xs:element name=""SkipConditional"" type=""xs:string"" minOccurs=""0"" />              <xs:element name=""Recipe"" type=""xs:string"" />              <xs:element name=""SerialScanItem"" minOccurs=""0"" type=""xs:string"" />              <xs:element name=""CircuitIDTag"" type=""xs:string"" default="""" />              <xs:element name=""FailedToWriteHistoryPromptTag"" type=""xs:string"" default="""" />              <xs:element name=""FailedToWriteHistoryPromptValue"" type=""xs:string"" default="""" />              <xs:element name=""FailedToWriteHistoryPromptFunction"" type=""xs:string"" default="""" />              <xs:element maxOccurs=""unbounded"" name=""OUTPUTMAPPING"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""Name"" type=""xs:string"" />                  </xs:sequence>                </xs:complexType>              </xs:element>              <xs:element name=""PRINTLINK"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""name"" type=""xs:string"" />                    <xs:element name=""PRINTCONDITION"">                      <xs:complexType>                        <xs:sequence>                          <xs:element name=""condition"" type=""xs:string"" />                        </xs:sequence>                      </xs:complexType>                    </xs:element>                  </xs:sequence>                </xs:complexType>              </xs:element>              <xs:element name=""FILETEMPLATE"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""name"" type=""xs:string"" />                    <xs:element name=""FILESAVECONDITION"">                      <xs:complexType>                        <xs:sequence>                          <xs:element name=""condition"" type=""xs:string"" />                        </xs:sequence>                      </xs:complexType>                    </xs:element>                  </xs:sequence>                </xs:complexType>              </xs:element>              <xs:element maxOccurs=""unbounded"" name=""SPAWNEDCIRCUIT"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""Name"" type=""xs:string"" />                    <xs:element name=""SpawnStyle"" type=""xs:int"" />                  </xs:sequence>                </xs:complexType>              </xs:element>            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType> <xs:unique name=""Constraint2"">" & vbCrLf & "              <xs:selector xpath="".//CIRCUIT"" />" & vbCrLf & "              <xs:field xpath=""Name"" />" & vbCrLf & "              </xs:unique> </xs:element></xs:schema>"))
        Try
            dsCircuit.ReadXml(sCircuit)
        Catch ex As Exception
            bLoadSuccess = False
        End Try

        ' Each LOOKUPLIST holds one SOURCE, whose path names the field it applies to, and a list
        ' of ITEM value/display pairs. Both are linked to the list by LOOKUPLIST_Id.
        dsIDLookups.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-16""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""ROOT"">    <xs:complexType>      <xs:sequence>        <xs:element name=""LOOKUPLIST"">          <xs:complexType>            <xs:sequence>              <xs:element name=""UNKNOWNSTATE"">                <xs:complexType>                  <xs:attribute name=""display"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""spanish"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""forecolor"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""backcolor"" type=""xs:int"" use=""required"" />                </xs:complexType>              </xs:element>              <xs:element name=""SOURCE"">                <xs:complexType>                  <xs:attribute name=""path"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""parameter1"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""parameter2"" type=""xs:string"" use=""required"" />                </xs:complexType>              </xs:element>              <xs:element maxOccurs=""unbounded"" name=""ITEM"">                <xs:complexType>                  <xs:attribute name=""value"" type=""xs:decimal"" use=""required"" />                  <xs:attribute name=""display"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""spanish"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""forecolor"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""backcolor"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""isDefault"" type=""xs:boolean"" default=""false"" />                  <xs:attribute name=""isSubmitable"" type=""xs:boolean"" default=""true"" />                </xs:complexType>              </xs:element>            </xs:sequence>            <xs:attribute name=""description"" type=""xs:string"" use=""required"" />          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))
        Try
            dsIDLookups.ReadXml(sIDLookups)
        Catch ex As Exception
            bLoadSuccess = False
        End Try

        ' Environment items are name/value pairs. GetPresetValue reads them for field sources
        ' written as ENV::name.
        dsEnvironment.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" targetNamespace=""http://tempuri.org/DataEngineEnvironment.xsd"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""ENVIRONMENT"">    <xs:complexType>      <xs:sequence>        <xs:element maxOccurs=""unbounded"" name=""ENVIRONMENTITEM"">          <xs:complexType>            <xs:sequence>              <xs:element name=""Name"" type=""xs:string"" />              <xs:element name=""Value"" type=""xs:string"" />              <xs:element name=""Display"" type=""xs:string"" />              <xs:element name=""DataType"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""Location"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""RangeValidationMin"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""RangeValidationMax"" type=""xs:string"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))
        Try
            dsEnvironment.ReadXml(sEnvironment)
        Catch ex As Exception
            bLoadSuccess = False
        End Try

        ' Controls and models are built only when every file loaded.
        If bLoadSuccess Then

            ' Only scan items of type Outgoing get a text box and a place in StartScanItems.
            For Each drScanItem As DataRow In dsScannerConfig.Tables("ScanItem").Select("Type='Outgoing'")

                ' Validation rows are matched to the scan item through the link column the DataSet
                ' created from the nested schema.
                Dim drValidations() As DataRow = drScanItem.Table.DataSet.Tables("Validation").Select("ScanItem_ID=" & drScanItem("ScanItem_ID"))
                StartScanItems.Add(New ScanItem(drScanItem, drValidations))

                Dim lblField As New Label
                Dim tbField As New TextBox
                Dim sFieldName As String = CStr(drScanItem("Name"))

                lblField.Text = sFieldName & ":"

                ' Enter in any scan box moves focus to the next control, through
                ' ScanTB_TextEntered.
                AddHandler tbField.KeyPress, AddressOf ScanTB_TextEntered
                ScanFields.Add(sFieldName, tbField)

                Dim iInitLocY As Integer

                ' Each new label goes 3 pixels below the bottom of the last control on the panel.
                ' For the first field the label sits at Y 3 and the text box at the label's height
                ' plus 3. The next label then starts 3 pixels under that text box.
                If ScanningPanel.Controls.Count = 0 Then
                    iInitLocY = 0
                Else
                    iInitLocY = ScanningPanel.Controls(ScanningPanel.Controls.Count - 1).Location.Y + ScanningPanel.Controls(ScanningPanel.Controls.Count - 1).Height
                End If

                lblField.Font = myFont

                ' The box's Name must equal the scan item name, because StartCycleButton_Click
                ' finds each box by Controls.ContainsKey(scanItem.Name).
                tbField.Name = sFieldName
                tbField.Font = myFont
                ' The box leaves the rightmost 25 pixels of the panel width uncovered.
                tbField.Width = ScanningPanel.Width - 25

                lblField.Location = New Point(0, iInitLocY + 3)
                tbField.Location = New Point(3, iInitLocY + lblField.Height + 3)


                ' The test trims and uppercases the name, so " model " also matches. That item's
                ' label and box are built but never added, and StartCycleButton_Click fills its
                ' value from the chosen model instead.
                If sFieldName.Trim.ToUpper <> "MODEL" Then
                    'Special case. Do not allow a model to be manually entered.
                    ScanningPanel.Controls.Add(lblField)
                    ScanningPanel.Controls.Add(tbField)
                End If

            Next

            ' ScanItem Handling Complete.

            Dim Divider As New Panel
            ' A 3 by 3 panel placed under the last scan field, or at the top if there are none. It
            ' becomes the last control on ScanningPanel.
            Divider.Size = New Size(3, 3)
            Divider.Location = New Point(3, If(ScanningPanel.Controls.Count = 0, 0, ScanningPanel.Controls(ScanningPanel.Controls.Count - 1).Location.Y + ScanningPanel.Controls(ScanningPanel.Controls.Count - 1).Height))
            ScanningPanel.Controls.Add(Divider)

            ' An exception not caught by the per-source Try below ends model loading with one
            ' error. The model panel is then left empty.
            Try

                For Each drRecipeItem As DataRow In dsRecipe.Tables("RECIPE").Rows
                    ' RECIPE_Id is the generated link column; its value builds the filter for the
                    ' recipe's fields.
                    Dim sRecipe_ID As String = drRecipeItem("RECIPE_Id")
                    Dim drRecipeFields() As DataRow = dsRecipe.Tables("RecipeField").Select("RECIPE_Id=" & sRecipe_ID)
                    StartRecipeCollection.Add(New Recipe(drRecipeItem, drRecipeFields))
                Next

                ' One entry per recipe, holding its source table and lookup field. Contains
                ' compares all three items, so the recipe itself takes part in the duplicate test.
                Dim sourceCombos As New List(Of Tuple(Of String, String, Recipe))
                For Each krRecipe As Recipe In StartRecipeCollection
                    Dim item As New Tuple(Of String, String, Recipe)(krRecipe.SourceTable, krRecipe.LookupField, krRecipe)
                    If sourceCombos.Contains(item) = False Then
                        sourceCombos.Add(item)
                    End If
                Next

                ' Collects models from all sources. A row whose lookup value matches an existing
                ' ModelDisplay is merged into that entry instead of adding a new one.
                Dim masterModelsList As New List(Of Model_Info)

                For Each sourceInfo In sourceCombos
                    Try
                        ' With these defaults, a recipe with no source table, or with no single
                        ' matching table row, falls through to the unsupported branch.
                        Dim sSourceConnectionString As String = ""
                        Dim sourceStorage As Integer = 0

                        If sourceInfo.Item1 <> "" Then
                            ' Exactly one matching table definition is required. Zero or several
                            ' matches leave storage at 0.
                            Dim tableRows() As DataRow = dsTable.Tables("Table").Select("Name='" & sourceInfo.Item1 & "'")
                            If tableRows.Count = 1 Then
                                sSourceConnectionString = tableRows(0)("ConnectionString")
                                sourceStorage = CInt(tableRows(0)("StorageType"))
                            End If
                        End If

                        Dim dsData As New DataSet

                        Dim preReleventCycles As New List(Of String)

                        ' Check if this is a SQL or File preserved table
                        If sourceStorage.Equals(1) Then
                            ' Assume this is a SQL Database
                            Dim dsResponse As New DataSet
                            ' Storage type 1: the engine is asked for the table through a GetData
                            ' request, and its reply envelope is read with this response schema.
                            dsResponse.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""BeltaDor_Response"">    <xs:complexType>      <xs:sequence>        <xs:element name=""Response"">          <xs:complexType>            <xs:sequence>              <xs:element name=""OriginalRequest"" type=""xs:string"" />              <xs:element name=""RequestGUID"" type=""xs:string"" />              <xs:element name=""ResponseStatus"" type=""xs:int"" />              <xs:element name=""ObjectClass"" type=""xs:string"" nillable=""true"" />              <xs:element name=""ObjectVersion"" type=""xs:decimal"" nillable=""true"" />              <xs:element name=""ObjectData"" type=""xs:string"" />              <xs:element name=""ObjectCompressed"" type=""xs:boolean"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))
                            dsResponse.ReadXml("http://" & myHost & ":" & myPort & "/GetData?Table=" & sourceInfo.Item1)

                            ' ResponseStatus 1 marks success, and ObjectData then holds the
                            ' DataSet as compressed Base64 text. Any other status leaves dsData
                            ' empty and shows no message.
                            If dsResponse.Tables(0).Rows(0)("ResponseStatus") = 1 Then
                                Try
                                    dsData = DirectCast(AlveZa.Global.Functions.DeserializeCompressedObjectFromBase64(dsResponse.Tables(0).Rows(0)("ObjectData")), DataSet)
                                    bLoadSuccess = True
                                Catch EX As Exception
                                    ' A decode failure is shown with its stack trace. dsData stays
                                    ' empty, so this source adds no models, but its circuits are
                                    ' still checked below.
                                    Dim MD As New BeltadorMessaging.MessageDisplay(EX.Message & vbCrLf & EX.StackTrace, BeltadorMessaging.Theme.Themes.Error, BeltadorMessaging.ButtonType.Okay, Nothing)
                                End Try

                            End If

                        ElseIf sourceStorage.Equals(2) Then
                            ' Assume XML For Now.
                            dsData.ReadXml("http://" & myHost & ":" & myPort & "/" & sSourceConnectionString)
                        Else
                            ' Storage types other than 1 and 2 get a caution message. Processing
                            ' continues with an empty dsData, so the circuit check below still
                            ' runs.
                            Dim MD As New BeltadorMessaging.MessageDisplay("Recipe Table Type is Unsupported.", BeltadorMessaging.Theme.Themes.Caution, BeltadorMessaging.ButtonType.Okay, Nothing)
                        End If

                        ' LIKE with wildcards on both sides matches any circuit whose Recipe text
                        ' contains the recipe name. For example, the name "Paint" matches both
                        ' "RECIPE::Paint" and "RECIPE::Paint2".
                        Dim drCircuits As DataRow() = dsCircuit.Tables("CIRCUIT").Select("Recipe LIKE '*" & sourceInfo.Item3.Name & "*'")
                        If drCircuits.Count < 1 Then
                            ' Caught by the per-source Catch below, which shows the message and
                            ' moves on to the next source.
                            Throw New Exception("One of the Recipes does not have an associated Cycle, we do not know how to start.")
                        End If

                        For Each drCircuit As DataRow In drCircuits
                            ' Collects distinct cycle names in circuit order. Every model from
                            ' this source gets each of them.
                            If preReleventCycles.Contains(CStr(drCircuit("Cycle"))) = False Then
                                preReleventCycles.Add(CStr(drCircuit("Cycle")))
                            End If
                        Next

                        ' Every row of every table in the source data counts as a model. A table
                        ' without the lookup column throws on its first row, which ends this
                        ' source in the Catch below.
                        For Each obj As Object In dsData.Tables
                            For Each drModel As DataRow In obj.Rows
                                For Each cycleitem As String In preReleventCycles
                                    ' Trace with cycles Paint and Bake and a row whose lookup
                                    ' value is "X1". For Paint no entry exists, so one is made
                                    ' with ReleventCycles [Paint]. For Bake the entry is found,
                                    ' Bake is added, and Continue For skips creating another,
                                    ' giving [Paint, Bake]. The match compares ModelDisplay with
                                    ' the raw cell value.
                                    Dim ModelReleventCycles As List(Of Model_Info) = masterModelsList.Where(Function(modelItemTest) modelItemTest.ModelDisplay.Equals(drModel(sourceInfo.Item2))).ToList

                                    If ModelReleventCycles.Count > 0 Then
                                        If ModelReleventCycles(0).ReleventCycles.Contains(cycleitem) = False Then
                                            ModelReleventCycles(0).ReleventCycles.Add(cycleitem)
                                        End If
                                        Continue For
                                    End If

                                    Dim modelInfo As New Model_Info

                                    ' CStr turns the lookup cell into display text; a DBNull
                                    ' lookup value throws here.
                                    modelInfo.ModelDisplay = CStr(drModel(sourceInfo.Item2))
                                    modelInfo.ReleventCycle = cycleitem
                                    modelInfo.ReleventSourceTable = sourceInfo.Item1
                                    modelInfo.ReleventCycles.Add(cycleitem)

                                    ' Every column is stored twice: as text in FieldValues and as
                                    ' the raw value in RecipeTableValues.
                                    For Each column As DataColumn In drModel.Table.Columns
                                        Dim sValue As String = ""
                                        If IsDBNull(drModel(column.ColumnName)) Then
                                            sValue = "[NULL]"
                                        Else
                                            sValue = drModel(column.ColumnName)
                                        End If

                                        If modelInfo.FieldValues.Keys.Contains(column.ColumnName) Then
                                            modelInfo.FieldValues(column.ColumnName) = sValue
                                        Else
                                            modelInfo.FieldValues.Add(column.ColumnName, sValue)
                                        End If

                                        ' Add throws on a duplicate key, and the empty Catch keeps
                                        ' the first value.
                                        Try
                                            modelInfo.RecipeTableValues.Add(column.ColumnName, drModel(column.ColumnName))
                                        Catch ex As Exception

                                        End Try
                                    Next

                                    masterModelsList.Add(modelInfo)
                                Next
                            Next
                        Next

                    Catch ex As Exception
                        Dim MD As New BeltadorMessaging.MessageDisplay(ex.Message, BeltadorMessaging.Theme.Themes.Caution, BeltadorMessaging.ButtonType.Okay, Nothing)
                    End Try

                Next

                ' When no source produced any model, a plain text box is shown instead of the
                ' list.
                If masterModelsList.Count = 0 Then
                    Dim modellbl As New Label
                    Dim modelfield As New TextBox
                    modellbl.Text = "Model :"

                    AddHandler modelfield.KeyPress, AddressOf ScanTB_TextEntered

                    Dim iInitLocY As Integer

                    If ModelPanel.Controls.Count = 0 Then
                        iInitLocY = 0
                    Else
                        ' Uses the same stacking rule as the scan panel: below the bottom of the
                        ' last control.
                        iInitLocY = ModelPanel.Controls(ModelPanel.Controls.Count - 1).Location.Y + ModelPanel.Controls(ModelPanel.Controls.Count - 1).Height
                    End If

                    modellbl.Font = myFont
                    modelfield.Font = myFont
                    modelfield.Width = ScanningPanel.Width - 25

                    modellbl.Location = New Point(0, iInitLocY + 3)
                    modelfield.Location = New Point(3, iInitLocY + modellbl.Height + 3)

                    ModelPanel.Controls.Add(modellbl)
                    ModelPanel.Controls.Add(modelfield)

                    ' Keeping this reference lets StartCycleButton_Click check whether the box was
                    ' filled.
                    ModelTextBox = modelfield

                Else
                    ' A Details view with two columns. Each item's Tag carries its Model_Info for
                    ' both handlers.
                    Dim modelView = New ListView()
                    modelView.View = System.Windows.Forms.View.Details
                    modelView.Columns.Add("Available Models")
                    modelView.Columns.Add("Cycle Type")

                    modelView.Size = New System.Drawing.Size(ModelPanel.Width - 10, ModelPanel.Height - 15)

                    modelView.Location = New System.Drawing.Point(3, 5)

                    ' Example: a ModelPanel 400 wide gives a list 390 wide. (390 - 15) / 2 =
                    ' 187.5, which CInt rounds to the even value 188, and the second column copies
                    ' that width.
                    modelView.Columns(0).Width = CInt(((modelView.Width() - 15) / 2))
                    modelView.Columns(1).Width = modelView.Columns(0).Width

                    modelView.MultiSelect = False

                    For Each modelItem As Model_Info In masterModelsList

                        Dim li As New ListViewItem
                        li.Text = modelItem.ModelDisplay
                        ' Aggregate joins the cycles with commas, so [Paint, Bake] becomes
                        ' "Paint,Bake". Each entry holds at least one cycle, which Aggregate
                        ' without a seed needs.
                        li.SubItems.Add(
                            modelItem.ReleventCycles.Aggregate(
                                Function(current, word) current & "," & word
                            )
                        )

                        li.Tag = modelItem

                        modelView.Items.Add(li)
                    Next

                    ' Keeps the selected row highlighted while focus is on the field panels or the
                    ' Start button.
                    modelView.HideSelection = False
                    modelView.FullRowSelect = True

                    ModelPanel.Controls.Add(modelView)
                    ' Assigning to the WithEvents field is what attaches the SelectedIndexChanged
                    ' handler.
                    ModelListView = modelView

                End If
            Catch ex As Exception
                Dim MD As New BeltadorMessaging.MessageDisplay(ex.Message, BeltadorMessaging.Theme.Themes.Error, BeltadorMessaging.ButtonType.Okay, Nothing)
            End Try


        Else
            ' Shown when any of the six configuration files failed to load; the form then has no
            ' scan fields or models.
            Dim MD As New BeltadorMessaging.MessageDisplay("Failed to retreive system files, please reopen the dialog to attempt a refresh. If you are still having issues check that the station is accessible.", BeltadorMessaging.Theme.Themes.Error, BeltadorMessaging.ButtonType.Okay, Nothing)
        End If

    End Sub

    ''' <summary>
    ''' Turns Enter into a Tab keystroke, so any input ending in a carriage return moves focus to
    ''' the next field. Setting Handled keeps the Enter out of the box.
    ''' </summary>
    Private Sub ScanTB_TextEntered(sender As Object, e As KeyPressEventArgs)
        If e.KeyChar = ControlChars.Cr Then
            SendKeys.Send("{TAB}")
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Validates the inputs, builds one recipe clone per circuit of the chosen cycle, and then
    ''' sends or saves the command. Each failed check shows a message and returns before anything is
    ''' sent.
    ''' </summary>
    Private Sub StartCycleButton_Click(sender As Object, e As EventArgs) Handles StartCycleButton.Click

        ' With a list shown, one row must be selected.
        If Not ModelListView Is Nothing Then
            If ModelListView.SelectedIndices.Count = 0 Then
                Dim messageDisplay = New BeltadorMessaging.MessageDisplay("A Base Model Must Be Selected.", BeltadorMessaging.Theme.Themes.Error, BeltadorMessaging.ButtonType.Okay, Nothing)
                Exit Sub
            End If
        End If

        ' With the free text box shown, it must hold non-blank text.
        If Not ModelTextBox Is Nothing Then
            If String.IsNullOrWhiteSpace(ModelTextBox.Text) Then
                Dim messageDisplay = New BeltadorMessaging.MessageDisplay("Run This Model Must Be Named.", BeltadorMessaging.Theme.Themes.Error, BeltadorMessaging.ButtonType.Okay, Nothing)
                Exit Sub
            End If
        End If

        ' This check comes after the text-box check, so when only the text box exists its text is
        ' checked first and then this message follows.
        If ModelListView Is Nothing Then
            Dim messageDisplay = New BeltadorMessaging.MessageDisplay("A Model Must Be Selected To Start A Cycle.", BeltadorMessaging.Theme.Themes.Error, BeltadorMessaging.ButtonType.Okay, Nothing)
            Exit Sub
        End If

        ' The Tag set in LoadData gives back the selected Model_Info.
        Dim modelInfo As Model_Info = ModelListView.Items(ModelListView.SelectedIndices(0)).Tag
        Dim SelectedCycle As String = ""

        ' Each entry built in LoadData holds at least one cycle, so the cycle comes from the combo
        ' box that the selection handler filled and preselected.
        If modelInfo.ReleventCycles.Count > 0 Then
            SelectedCycle = CycleTypeCB.SelectedItem
        Else
            SelectedCycle = modelInfo.ReleventCycle
        End If

        ' Each non-MODEL item takes the text of its box, which must be non-blank after trimming.
        ' The MODEL item gets "RUNTHISMODEL of " plus the model display, for example "RUNTHISMODEL
        ' of X1".
        For Each scanItem As ScanItem In StartScanItems
            If scanItem.Name.ToUpper.Trim <> "MODEL" Then

                ' Relies on the box Name set in LoadData matching ScanItem.Name.
                If Not ScanningPanel.Controls.ContainsKey(scanItem.Name) Then
                    Dim messageDisplay = New BeltadorMessaging.MessageDisplay("Not enough Scan Fields were created.", BeltadorMessaging.Theme.Themes.Error, BeltadorMessaging.ButtonType.Okay, Nothing)
                    Exit Sub
                End If

                Dim scanBox As TextBox = DirectCast(ScanningPanel.Controls(scanItem.Name), TextBox)
                If scanBox.Text.Trim = "" Then
                    Dim messageDisplay = New BeltadorMessaging.MessageDisplay("All Scan Items Must Be Populated, Please Enter a Value for " & scanItem.Name & "", BeltadorMessaging.Theme.Themes.Error, BeltadorMessaging.ButtonType.Okay, Nothing)
                    Exit Sub
                Else
                    ' The untrimmed text is stored; trimming is only used for the blank check.
                    scanItem.Value = scanBox.Text
                End If

            Else
                scanItem.Value = "RUNTHISMODEL of " & modelInfo.ModelDisplay
            End If

        Next


        'Launch the cycle.

        ' Must find the recipes and update the values.

        If ModelListView.SelectedIndices.Count = 1 Then
            ' Every circuit with exactly this cycle name runs, and each one produces its own
            ' recipe clone.
            Dim circuitRows As DataRow() = dsCircuit.Tables("CIRCUIT").Select("Cycle = '" & SelectedCycle & "'")

            If circuitRows.Count < 1 Then
                Dim messageDisplay = New BeltadorMessaging.MessageDisplay("There are no circuits attached to this cycle, nothing to run.", BeltadorMessaging.Theme.Themes.Error, BeltadorMessaging.ButtonType.Okay, Nothing)
                Exit Sub
            End If

            ' Serialized here because the scan item values were just set above.
            Dim sPickedscanItems As String = AlveZa.Global.Functions.SerializeToBase64(StartScanItems)

            Dim alteredCollection As New RecipeCollection
            Dim msgIncorrectParameters As Boolean = False

            For Each drCircuit As DataRow In circuitRows

                Dim sRecipeCollection As String = CStr(drCircuit("Recipe"))
                ' Removing the prefix gives the template name, so "RECIPE::Paint" becomes "Paint".
                sRecipeCollection = sRecipeCollection.Replace("RECIPE::", "")

                ' Cloned so the layering below leaves the template untouched, since its own values
                ' are reapplied as the last step.
                Dim oRecipe As Recipe = DirectCast(AlveZa.Global.Functions.Clone(StartRecipeCollection.Item(sRecipeCollection)), Recipe)
                ' Stores the circuit name on the clone, which tells clones apart when several
                ' circuits share one recipe.
                oRecipe.RunThisModelCircuit = drCircuit("Name")

                ' Step 1, Add our Recipe Table Values FIRST.

                Try
                    ' Model row values go in first, so any later step overrides a key it shares
                    ' with them.
                    For Each modelParam In modelInfo.RecipeTableValues
                        If oRecipe.RecipeTableValues.Keys.Contains(modelParam.Key) = False Then
                            oRecipe.RecipeTableValues.Add(modelParam.Key, modelParam.Value)
                        Else
                            oRecipe.RecipeTableValues(modelParam.Key) = modelParam.Value
                        End If
                    Next
                Catch ex As Exception
                    ' Non Existent
                End Try

                ' Step 2, Add the User Populated Values Second, these can overwright the table values
                For Each recipeField As RecipeField In oRecipe.RecipeFields
                    ' Takes the value from the field's panel. An empty value sets the flag and
                    ' calls ValidateValue on the panel. The loop continues, so every empty panel
                    ' is marked before the single stop at the end.
                    If RecipeFieldDisplays.Keys.Contains(recipeField.Source) Then
                        Dim recFieldDisp As RunThisModel_FieldPanel = RecipeFieldDisplays(recipeField.Source)
                        recipeField.Value = recFieldDisp.FieldValue
                        If String.IsNullOrEmpty(recipeField.Value) Then
                            msgIncorrectParameters = True
                            recFieldDisp.ValidateValue()
                        End If
                    Else
                        'Possibly User Typed In Code, Check for special characters before serialization

                        If recipeField.Source.Contains("::") AndAlso recipeField.Source.Contains("LITERAL") Then
                            recipeField.Value = recipeField.Source.Replace("LITERAL::", "")
                        End If
                    End If
                    ' Each recipe field's Source also becomes a key in RecipeTableValues holding
                    ' the field's value, overriding step 1.
                    If oRecipe.RecipeTableValues.Keys.Contains(recipeField.Source) = False Then
                        oRecipe.RecipeTableValues.Add(recipeField.Source, recipeField.Value)
                    Else
                        oRecipe.RecipeTableValues(recipeField.Source) = recipeField.Value
                    End If
                Next

                ' Step 3 Now add our User Enabled Checks to Enable Fields.

                For Each recipeDispField In RecipeFieldDisplays
                    ' Keeps only display keys that contain ENABLE in any case and do not start
                    ' with ENV. For example, "PaintEnable" is kept, while "ENV::LineEnable" and
                    ' "Speed" are skipped.
                    If recipeDispField.Key.ToString.ToUpper.StartsWith("ENV") OrElse recipeDispField.Key.ToString.ToUpper.Contains("ENABLE") = False Then
                        Continue For
                    End If

                    ' The key is the panel's FieldInfo.Source, which equals the dictionary key for
                    ' both kinds of panel.
                    If oRecipe.RecipeTableValues.Keys.Contains(recipeDispField.Value.FieldInfo.Source) = False Then
                        oRecipe.RecipeTableValues.Add(recipeDispField.Value.FieldInfo.Source, recipeDispField.Value.FieldValue)
                    Else
                        oRecipe.RecipeTableValues(recipeDispField.Value.FieldInfo.Source) = recipeDispField.Value.FieldValue
                    End If
                Next


                ' Final layer: the template recipe's own RecipeTableValues overwrite all earlier
                ' layers for every key the template holds.
                For Each recParam In StartRecipeCollection.Item(sRecipeCollection).RecipeTableValues
                    If oRecipe.RecipeTableValues.Keys.Contains(recParam.Key) = False Then
                        oRecipe.RecipeTableValues.Add(recParam.Key, recParam.Value)
                    Else
                        oRecipe.RecipeTableValues(recParam.Key) = recParam.Value
                    End If
                Next

                alteredCollection.Add(oRecipe)

            Next

            ' Start the Cycle
            Dim UnionizedRTV As New System.Collections.Concurrent.ConcurrentDictionary(Of String, Object)

            ' Super Cycle Fix:
            '    Instead of being baffled by the current implementation, and the need to verify every assumption of our current work
            '    We are instead going to enumerate all recipetable values as constant, and allow for a quick expansion thereof.

            For Each recipe As Recipe In alteredCollection
                For Each RTV In recipe.RecipeTableValues
                    ' AddOrUpdate's update function receives the existing value and returns it, so
                    ' the first recipe in circuit order keeps its value when a later recipe has
                    ' the same key. Recipes A {Speed=5} then B {Speed=7} give Speed=5.
                    UnionizedRTV.AddOrUpdate(RTV.Key, RTV.Value, Function(key As String, value As Object) value)
                Next
            Next

            ' Every recipe then receives the whole union, so all recipes leave with the same keys
            ' and values. In the example above, both send Speed=5.
            For Each recipe As Recipe In alteredCollection
                For Each RTV In UnionizedRTV
                    If recipe.RecipeTableValues.ContainsKey(RTV.Key) = False Then
                        recipe.RecipeTableValues.Add(RTV.Key, RTV.Value)
                    Else
                        recipe.RecipeTableValues(RTV.Key) = RTV.Value
                    End If
                Next
            Next

            ' Checked only after all recipes are built, so every empty panel has already been
            ' validated when the single message appears.
            If msgIncorrectParameters = True Then
                Dim MessageDisplay As New BeltadorMessaging.MessageDisplay("There are fields with incorrect values, please correct and resubmit StartCycle.", BeltadorMessaging.Theme.Themes.Error, BeltadorMessaging.ButtonType.Okay, Nothing)
                Exit Sub
            End If

            ' The command is a GET path carrying the scan items and recipes as Base64 text and the
            ' cycle name as plain text.
            Dim sSubmit As String = "RunThisModel?ScanItems=" & sPickedscanItems & "&Cycle=" & SelectedCycle & "&Recipes=" & AlveZa.Global.Functions.SerializeToBase64(alteredCollection)
            Dim sFullCommand As String = "http://" & myHost & ":" & myPort & "/" & sSubmit

            ' In edit mode the same command, without host and port, is stored for quick access and
            ' nothing is sent to the engine.
            If inQuickAccessEditMode = True Then
                SaveQuickAccessItem(sSubmit)
                Exit Sub
            End If

            Dim wbRequest As New Net.WebClient
            Dim sAttemptValue As String = ""
            Try
                ' If the request fails, sAttemptValue stays empty. ReadXml below then throws, so a
                ' second message follows this one.
                sAttemptValue = wbRequest.DownloadString(sFullCommand)
            Catch ex As Exception
                Dim messageDisplay = New BeltadorMessaging.MessageDisplay("Command: " & sFullCommand & vbCrLf & ex.Message & ex.StackTrace, BeltadorMessaging.Theme.Themes.Error, BeltadorMessaging.ButtonType.Okay, Nothing)
            End Try

            Dim dsAttemptResponse As New DataSet

            Try
                dsAttemptResponse.ReadXml(New StringReader(sAttemptValue))

                ' Status 1 closes the form. Any other status shows ObjectData as the error text
                ' and leaves the form open for another try.
                If dsAttemptResponse.Tables(0).Rows(0)("ResponseStatus") = 1 Then
                    Me.Close()
                Else
                    Dim messageDisplay = New BeltadorMessaging.MessageDisplay(CStr(dsAttemptResponse.Tables(0).Rows(0)("ObjectData")), BeltadorMessaging.Theme.Themes.Error, BeltadorMessaging.ButtonType.Okay, Nothing)
                End If
            Catch ex As Exception
                Dim messageDisplay = New BeltadorMessaging.MessageDisplay("Failed to write Run This Model Start to the Engine." & ex.Message, BeltadorMessaging.Theme.Themes.Error, BeltadorMessaging.ButtonType.Okay, Nothing)

            End Try

        Else
            Dim messageDisplay = New BeltadorMessaging.MessageDisplay("A Model Must Be Selected To Start A Cycle.", BeltadorMessaging.Theme.Themes.Error, BeltadorMessaging.ButtonType.Okay, Nothing)
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the recipe field panels for the selected model. ListView also raises this event
    ''' when the old item is deselected; with nothing selected that call changes nothing.
    ''' </summary>
    Private Sub ModelListView_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ModelListView.SelectedIndexChanged

        If ModelListView.SelectedIndices.Count = 1 Then
            ' Clearing the panel and the dictionary together keeps them matched one to one.
            RecipeDisplayPanel.Controls.Clear()
            RecipeFieldDisplays.Clear()
            Dim modelInfo As Model_Info = ModelListView.Items(ModelListView.SelectedIndices(0)).Tag

            ' Find models important recipe fields

            For Each krRecipe As Recipe In StartRecipeCollection
                ' Only recipes that read the model's source table contribute fields.
                If krRecipe.SourceTable = modelInfo.ReleventSourceTable Then
                    For Each recipeField As RecipeField In krRecipe.RecipeFields
                        ' A field gets a panel only if its source is not already shown, is not a
                        ' literal, has no %% token, and does not write the recipe's trigger field.
                        ' The first recipe listing a source owns its panel.
                        If RecipeFieldDisplays.ContainsKey(recipeField.Source) = False AndAlso
                            recipeField.Source.ToUpper.Contains("LITERAL::") = False AndAlso
                            recipeField.Source.Contains("%%") = False AndAlso
                            recipeField.Destination <> krRecipe.TriggerField Then

                            Dim fieldInfo As New RecipeFieldInfo
                            fieldInfo.Display = recipeField.Display
                            fieldInfo.Source = recipeField.Source
                            ' The fallback type is the RecipeField class name. It is replaced
                            ' below by the table definition's DataType when one is found.
                            fieldInfo.Type = recipeField.GetType.ToString

                            Try
                                ' Finds the source table's Table_Id, then the Field row with the
                                ' same name. Any error here is ignored and the fallback type is
                                ' kept.
                                Dim tableInfo As DataRow() = dsTable.Tables("Table").Select("Name = '" & krRecipe.SourceTable & "'")
                                If tableInfo.Count >= 1 AndAlso tableInfo(0).Table.Columns.Contains("Table_Id") Then
                                    Dim tableID As String = tableInfo(0)("Table_Id")

                                    tableInfo = dsTable.Tables("Field").Select("Table_Id = " & tableID & " AND Name = '" & fieldInfo.Source & "'")
                                    If tableInfo.Count >= 1 AndAlso tableInfo(0).Table.Columns.Contains("DataType") Then
                                        fieldInfo.Type = tableInfo(0)("DataType")
                                    End If
                                End If
                            Catch ex As Exception

                            End Try

                            fieldInfo.IsCombo = False

                            ' Check if we have a lookup table for this field
                            Dim LookupPath As String
                            ' A source containing "::" is used as its own lookup path. One with
                            ' both parentheses gets a path meant to match no lookup. Otherwise the
                            ' path is built from the table, so table "Models" and source "Color"
                            ' give "TABLE::Models::FIELD::Color".
                            If fieldInfo.Source.Contains("::") Then
                                LookupPath = fieldInfo.Source
                            Else
                                If fieldInfo.Source.Contains("(") AndAlso fieldInfo.Source.Contains(")") Then
                                    LookupPath = "thisisjunkdonotprocess"
                                Else
                                    LookupPath = "TABLE::" & modelInfo.ReleventSourceTable & "::FIELD::" & fieldInfo.Source
                                End If
                            End If

                            ' The field becomes a combo only when exactly one SOURCE row has this
                            ' path. That list's ITEM rows become value-to-display pairs, with the
                            ' value as text.
                            Dim drSources() As DataRow = dsIDLookups.Tables("SOURCE").Select("path='" & LookupPath & "'")

                            If drSources.Count = 1 Then
                                fieldInfo.IsCombo = True
                                Dim lookupListID As String = CStr(drSources(0)("LOOKUPLIST_Id"))

                                Dim drItems() As DataRow = dsIDLookups.Tables("ITEM").Select("LOOKUPLIST_Id='" & lookupListID & "'")

                                For Each drItem As DataRow In drItems
                                    fieldInfo.Lookups.Add(CStr(drItem("value")), drItem("display"))
                                Next

                            End If

                            ' The preset comes from GetPresetValue: the model's column value, an
                            ' environment value, or an empty string.
                            Dim recipeFieldPnl As New RunThisModel_FieldPanel(fieldInfo, GetPresetValue(fieldInfo.Source, modelInfo))
                            recipeFieldPnl.RecipeName = krRecipe.Name

                            recipeFieldPnl.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right

                            Dim iInitLocY As Integer

                            If RecipeDisplayPanel.Controls.Count = 0 Then
                                iInitLocY = 0
                            Else
                                iInitLocY = RecipeDisplayPanel.Controls(RecipeDisplayPanel.Controls.Count - 1).Location.Y + RecipeDisplayPanel.Controls(RecipeDisplayPanel.Controls.Count - 1).Height
                            End If

                            recipeFieldPnl.Location = New Point(0, iInitLocY)
                            ' The panel is sized to the client width of the display panel.
                            recipeFieldPnl.Size = New Size(CInt(IIf(RecipeDisplayPanel.VerticalScroll.Visible, RecipeDisplayPanel.ClientSize.Width, RecipeDisplayPanel.ClientSize.Width)), recipeFieldPnl.Height)

                            RecipeDisplayPanel.Controls.Add(recipeFieldPnl)
                            RecipeFieldDisplays.Add(recipeField.Source, recipeFieldPnl)
                        End If
                    Next
                End If
            Next

            ' Second pass: model columns whose name contains ENABLE in any case, and that got no
            ' panel above, get one typed System.Int32. They use the table-based lookup path and
            ' the model display as RecipeName.
            For Each keyPair In modelInfo.FieldValues
                If keyPair.Key.ToString.ToUpper.Contains("ENABLE") AndAlso RecipeFieldDisplays.ContainsKey(keyPair.Key) = False Then
                    Dim fieldInfo As New RecipeFieldInfo
                    fieldInfo.Source = keyPair.Key
                    fieldInfo.Display = keyPair.Key
                    fieldInfo.Type = "System.Int32"

                    fieldInfo.IsCombo = False

                    Dim LookupPath As String = "TABLE::" & modelInfo.ReleventSourceTable & "::FIELD::" & fieldInfo.Source
                    Dim drSources() As DataRow = dsIDLookups.Tables("SOURCE").Select("path='" & LookupPath & "'")

                    If drSources.Count = 1 Then
                        fieldInfo.IsCombo = True
                        Dim lookupListID As String = CStr(drSources(0)("LOOKUPLIST_Id"))

                        Dim drItems() As DataRow = dsIDLookups.Tables("ITEM").Select("LOOKUPLIST_Id='" & lookupListID & "'")

                        For Each drItem As DataRow In drItems
                            fieldInfo.Lookups.Add(CStr(drItem("value")), drItem("display"))
                        Next

                    End If

                    Dim recipeFieldPnl As New RunThisModel_FieldPanel(fieldInfo, GetPresetValue(fieldInfo.Source, modelInfo))
                    recipeFieldPnl.RecipeName = modelInfo.ModelDisplay

                    Dim iInitLocY As Integer

                    If RecipeDisplayPanel.Controls.Count = 0 Then
                        iInitLocY = 0
                    Else
                        ' Bottom equals Location.Y plus Height, so the stacking matches the first
                        ' pass.
                        iInitLocY = RecipeDisplayPanel.Controls(RecipeDisplayPanel.Controls.Count - 1).Bottom
                    End If

                    recipeFieldPnl.Location = New Point(0, iInitLocY)
                    recipeFieldPnl.Size = New Size(CInt(IIf(RecipeDisplayPanel.VerticalScroll.Visible, RecipeDisplayPanel.ClientSize.Width, RecipeDisplayPanel.ClientSize.Width)), recipeFieldPnl.Height)

                    RecipeDisplayPanel.Controls.Add(recipeFieldPnl)
                    ' Keyed by the column name, which is also the FieldInfo.Source that
                    ' StartCycleButton_Click reads for ENABLE values.
                    RecipeFieldDisplays.Add(keyPair.Key, recipeFieldPnl)
                End If

            Next

            ' Fills the combo with the model's cycles and preselects the first;
            ' StartCycleButton_Click reads its SelectedItem.
            If modelInfo.ReleventCycles.Count > 0 Then
                CycleTypeLabel.Visible = True
                CycleTypeCB.Visible = True
                CycleTypeCB.Items.Clear()
                For Each cycle As String In modelInfo.ReleventCycles
                    CycleTypeCB.Items.Add(cycle)
                Next
                CycleTypeCB.SelectedIndex = 0

            Else
                CycleTypeCB.Visible = False
                CycleTypeLabel.Visible = False
            End If

        End If


    End Sub

    ''' <summary>
    ''' Prefers the model row's column of the same name. Otherwise it tries an ENV:: environment
    ''' item. Any LITERAL:: marker is then removed from whichever value was found.
    ''' </summary>
    Private Function GetPresetValue(field As String, mi As Model_Info) As String

        Dim presetValue As String = ""

        If mi.FieldValues.ContainsKey(field) Then
            presetValue = mi.FieldValues(field)
        Else
            'Env Lookup
            If field.ToUpper.StartsWith("ENV") AndAlso field.Contains("::") Then
                ' For "ENV::LineSpeed", IndexOf("::") is 3, so the name starts at 5 with length 14
                ' - 5, giving "LineSpeed".
                Dim envName As String = field.Substring(field.IndexOf("::") + "::".Length, field.Length - (field.IndexOf("::") + "::".Length))
                Dim envRow As DataRow() = dsEnvironment.Tables("ENVIRONMENTITEM").Select("Name = '" & envName & "'")
                ' Exactly one matching environment item is required; none or several give an empty
                ' preset.
                If envRow.Count <> 1 Then
                    presetValue = ""
                Else
                    presetValue = envRow(0)("Value")
                End If
            End If

        End If

        If presetValue.ToUpper.Contains("LITERAL::") Then
            ' Removes every "LITERAL::" regardless of case, so "literal::5" becomes "5".
            presetValue = System.Text.RegularExpressions.Regex.Replace(presetValue, "LITERAL::", "", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        End If

        Return presetValue
    End Function

    Private Sub CancelButton_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        ' Closes without sending anything or saving quick-access changes.
        Me.Close()
    End Sub

    ''' <summary>
    ''' When called off the UI thread it re-posts itself through BeginInvoke. Load and New stay
    ''' hidden in both modes, and only Delete appears in edit mode. Entering edit mode reloads the
    ''' quick-access entries.
    ''' </summary>
    Private Sub ToggleQuickAccessEdit(toMode As Boolean)
        If InvokeRequired Then
            Me.BeginInvoke(Sub() ToggleQuickAccessEdit(toMode))
        Else
            If toMode = True Then
                inQuickAccessEditMode = True
                LoadToolStripMenuItem.Visible = False
                DeleteToolStripMenuItem.Visible = True
                NewToolStripMenuItem.Visible = False
                PopulateQuickAccess()
                StartCycleButton.Text = "Save to Quick Access"
            Else
                inQuickAccessEditMode = False
                LoadToolStripMenuItem.Visible = False
                DeleteToolStripMenuItem.Visible = False
                NewToolStripMenuItem.Visible = False
                StartCycleButton.Text = "Start Cycle"
            End If
            QuickAccessEditToolStripMenuItem.Checked = inQuickAccessEditMode
        End If
    End Sub

    ''' <summary>
    ''' Replaces the DataSet with a fresh load from the engine and rebuilds the Delete dropdown, one
    ''' item per row with the row in its Tag.
    ''' </summary>
    Private Sub PopulateQuickAccess()
        If QuickAccessDataset IsNot Nothing Then
            QuickAccessDataset.Dispose()
            QuickAccessDataset = Nothing
        End If
        ' Result blocks the calling thread. LoadQuickAccessItems awaits with
        ' ConfigureAwait(False), so its continuation does not need the blocked UI thread and the
        ' wait can finish. That function always returns a DataSet.
        QuickAccessDataset = LoadQuickAccessItems(myHost, myPort).Result


        DeleteToolStripMenuItem.DropDownItems.Clear()


        ' A file that loaded without a QuickAccessItem table produces no menu items.
        If QuickAccessDataset IsNot Nothing AndAlso QuickAccessDataset.Tables("QuickAccessItem") IsNot Nothing Then


            For Each dr As DataRow In QuickAccessDataset.Tables("QuickAccessItem").Rows

                Dim newSubMenuItem As New ToolStripMenuItem(dr("Name").ToString)
                newSubMenuItem.Tag = dr

                AddHandler newSubMenuItem.Click, AddressOf DeleteQuickItem_Click

                If Me.InvokeRequired Then
                    Me.BeginInvoke(Sub() DeleteToolStripMenuItem.DropDownItems.Add(newSubMenuItem))
                Else
                    DeleteToolStripMenuItem.DropDownItems.Add(newSubMenuItem)
                End If

            Next
        End If
    End Sub

    ''' <summary>
    ''' Removes the clicked row from the in-memory table and uploads the whole DataSet; the upload
    ''' then reloads the menu.
    ''' </summary>
    Private Sub DeleteQuickItem_Click(sender As ToolStripMenuItem, e As EventArgs)
        If QuickAccessDataset IsNot Nothing AndAlso QuickAccessDataset.Tables("QuickAccessItem") IsNot Nothing Then
            Dim item As DataRow = DirectCast(sender.Tag, DataRow)
            QuickAccessDataset.Tables("QuickAccessItem").Rows.Remove(item)
            UpdateQuickAccessFile()
        End If
    End Sub

    ''' <summary>
    ''' Asks for a name only on the first save, rejecting empty or existing names. An existing entry
    ''' of that name gets the new command; otherwise a new row with Protected set to True is added.
    ''' The DataSet is then uploaded.
    ''' </summary>
    Private Sub SaveQuickAccessItem(SubmitCommand As String)
        If String.IsNullOrEmpty(workingQuickAccessName) Then

            Dim potentialName As String = InputBox("Please enter a name for the new Quick Access Recipe.", "New Quick Access")

            ' InputBox returns an empty string when cancelled, which lands here.
            If String.IsNullOrEmpty(potentialName) Then
                Dim messageDisplay = New BeltadorMessaging.MessageDisplay("New Quick Access Requires a Name.", BeltadorMessaging.Theme.Themes.Informative, BeltadorMessaging.ButtonType.Okay, Nothing)
                Exit Sub
            ElseIf QuickAccessDataset IsNot Nothing AndAlso
                QuickAccessDataset.Tables.Contains("QuickAccessItem") AndAlso
                QuickAccessDataset.Tables("QuickAccessItem").Select("Name = '" & potentialName.Replace("'", "''") & "'").Count > 0 Then
                Dim messageDisplay = New BeltadorMessaging.MessageDisplay("New Quick Access Requires a Unique Name.", BeltadorMessaging.Theme.Themes.Informative, BeltadorMessaging.ButtonType.Okay, Nothing)
                Exit Sub
            Else
                workingQuickAccessName = potentialName
            End If

        End If

        ' Single quotes are doubled for the Select filter, so the name Line 'A' is matched as
        ' 'Line ''A'''.
        If QuickAccessDataset IsNot Nothing AndAlso QuickAccessDataset.Tables.Contains("QuickAccessItem") AndAlso QuickAccessDataset.Tables("QuickAccessItem").Select("Name = '" & workingQuickAccessName.Replace("'", "''") & "'").Count > 0 Then
            QuickAccessDataset.Tables("QuickAccessItem").Select("Name = '" & workingQuickAccessName.Replace("'", "''") & "'")(0)("SubmitParameter") = SubmitCommand

        Else
            Dim newRow As DataRow = QuickAccessDataset.Tables("QuickAccessItem").NewRow

            newRow("Name") = workingQuickAccessName
            newRow("Protected") = True
            newRow("SubmitParameter") = SubmitCommand
            QuickAccessDataset.Tables("QuickAccessItem").Rows.Add(newRow)
        End If
        UpdateQuickAccessFile()

    End Sub

    ''' <summary>
    ''' Writes the DataSet to a fixed file in the temp folder, wraps it in a BeltaDorFile, and sends
    ''' it as Base64 in a PutFile request. ResponseStatus 1 means success; otherwise ObjectData is
    ''' shown.
    ''' </summary>
    Private Sub UpdateQuickAccessFile()
        Dim sQAFile As String = Path.Combine(Path.GetTempPath, "RunThisModel_QuickAccess.xml")
        QuickAccessDataset.WriteXml(sQAFile)
        Dim beltadorFile As New BeltaDorFile(sQAFile)
        Dim dsResponse As New DataSet
        Try
            dsResponse.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""BeltaDor_Response"">    <xs:complexType>      <xs:sequence>        <xs:element name=""Response"">          <xs:complexType>            <xs:sequence>              <xs:element name=""OriginalRequest"" type=""xs:string"" />              <xs:element name=""RequestGUID"" type=""xs:string"" />              <xs:element name=""ResponseStatus"" type=""xs:int"" />              <xs:element name=""ObjectClass"" type=""xs:string"" nillable=""true"" />              <xs:element name=""ObjectVersion"" type=""xs:decimal"" nillable=""true"" />              <xs:element name=""ObjectData"" type=""xs:string"" />              <xs:element name=""ObjectCompressed"" type=""xs:boolean"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))
            ' Fills dsResponse from the engine's reply to the PutFile command.
            dsResponse.ReadBeltadorEngineXML(myHost, myPort, "PutFile?File=" & AlveZa.Global.Functions.SerializeToBase64(beltadorFile), 0)


            If Not (dsResponse.Tables(0).Rows(0)("ResponseStatus") = 1) Then
                Dim messageDisplay = New BeltadorMessaging.MessageDisplay("Failed to write Quick Access Dataset: " & dsResponse.Tables(0).Rows(0).Item("ObjectData"), BeltadorMessaging.Theme.Themes.Error, BeltadorMessaging.ButtonType.Okay, Nothing)
            End If
        Catch ex As Exception
            Dim messageDisplay = New BeltadorMessaging.MessageDisplay("Failed to write Quick Access Dataset.", BeltadorMessaging.Theme.Themes.Error, BeltadorMessaging.ButtonType.Okay, Nothing)
        End Try

        ' Runs after success or failure alike, so on failure the in-memory edits are replaced by
        ' the engine's copy.
        PopulateQuickAccess()

    End Sub

    ''' <summary>
    ''' Awaits the RunThisModel_QuickAccessEdit permission check and switches mode only when it
    ''' passes.
    ''' </summary>
    Private Async Sub QuickAccessEditToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles QuickAccessEditToolStripMenuItem.Click
        If Await HasPermissions("RunThisModel_QuickAccessEdit", Me) Then
            ToggleQuickAccessEdit(Not inQuickAccessEditMode)
        End If
    End Sub

    ''' <summary>
    ''' Shared, so it needs only a host and port. Reads the quick-access file from the configuration
    ''' path on a pool thread. A read failure, a Response table, or no tables at all give an empty
    ''' DataSet holding a QuickAccessItem table with Name, Protected and SubmitParameter columns.
    ''' </summary>
    Public Shared Async Function LoadQuickAccessItems(Host As String, Port As Integer) As Task(Of DataSet)

        Dim sPath As String = "http://" & Host & ":" & Port & "/%%SPECIAL::CONFIGURATIONDATAPATH%%"
        Dim sQAFile As String = sPath & "RunThisModel_QuickAccess.xml"

        Dim bCheckFiles As Boolean = True
        Dim dsQAFile As New DataSet("RunThisModel_QuickAccess")

        Try
            ' The task is created and then started on the default scheduler, so ReadXml runs off
            ' the calling thread.
            Dim LoadDatasetTask As New Task(Sub() dsQAFile.ReadXml(sQAFile))
            LoadDatasetTask.Start()
            Await LoadDatasetTask.ConfigureAwait(False)

            ' A reply containing a Response table is treated as not holding the quick-access file.
            If dsQAFile.Tables.Contains("Response") Then
                bCheckFiles = False
            End If
        Catch ex As Exception
            bCheckFiles = False
        End Try

        If bCheckFiles = False OrElse dsQAFile.Tables.Count < 1 Then
            If dsQAFile IsNot Nothing Then
                dsQAFile.Dispose()
                dsQAFile = Nothing
            End If
            dsQAFile = New DataSet("RunThisModel_QuickAccess")

            ' These columns match what SaveQuickAccessItem writes into new rows.
            Dim dtTasks As New DataTable("QuickAccessItem")
            With dtTasks
                .Columns.Add("Name", GetType(String))
                .Columns.Add("Protected", GetType(Boolean))
                .Columns.Add("SubmitParameter", GetType(String))
            End With
            dsQAFile.Tables.Add(dtTasks)
        End If
        Return dsQAFile
    End Function

End Class
