' A WPF control that reads the engine's configuration XML files and turns them into in-memory
' tables, cycles, relations, samplings and lookup lists. The files come from the offline cache
' folder or from the engine over HTTP. The user picks a table in tvTables and edits filter
' criteria. LoadData then fetches rows on a pool thread and binds them to dgOutput, after adding
' lookup display columns and local-time columns. When row details are on, selecting a row makes
' GetAllChildData query every child relation of the loaded table. It collects graphs, printed
' items, unit reports and file-upload links into a DetailDisplayItem, which is stored in an extra
' column of that row. SetHost must run first, because every other path depends on the collections,
' the criteria dictionary and the layout folder it sets up.
Imports AlveZa.Extensions
Imports System.Collections.Generic
Imports System.Data
Imports System.IO
Imports System.Text
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports System.Xml
Imports AlveZa.Global.Functions
Imports AlveZa
Imports AlveZa.FenbeTro
Imports System.Threading
Imports System.Windows.Threading

Public Class WPF_BeltadorOutputControl

    ''' <summary>
    ''' Default engine address and port. SetHost replaces each one only when it is given a non-empty
    ''' string, so passing "" keeps the current value.
    ''' </summary>
    Private sDSEHost As String = "localhost"
    Private sDSEPort As String = "19336"

    ''' <summary>
    ''' Built by CompileLookupListCollectionFromDataset in SetHost. AddIDLookups and
    ''' AutoGenerateColumn query it with names of the form
    ''' TABLE::&lt;table&gt;::FIELD::&lt;column&gt; to decide which raw columns get a readable
    ''' display column.
    ''' </summary>
    Private myLookups As LookupListCollection = Nothing
    Private myCycles As LanvoVo.CycleCollection = Nothing
    Private myTables As TableCollection = Nothing
    Private myTableRelations As RelationCollection = Nothing
    Private mySamplings As MelmeRel.BeltadorSampleCollection = Nothing
    ''' <summary>
    ''' myCurrentTable follows the selection in tvTables, while myLoadedTable is set only in
    ''' SetGridData to the table whose rows are bound to dgOutput. Layout saving and CurrentTable
    ''' use the loaded one, so a new selection does not change where the shown grid's layout is
    ''' saved.
    ''' </summary>
    Private myCurrentTable As Table = Nothing
    Private myLoadedTable As Table = Nothing
    ''' <summary>
    ''' Criteria per table, keyed by Table.Name. SetUpCriteriaDictionary creates an empty entry for
    ''' every known table, and most readers index this dictionary directly, so a name without an
    ''' entry raises KeyNotFoundException.
    ''' </summary>
    Private myCriteria As New Dictionary(Of String, CriterionCollection)

    ''' <summary>
    ''' Kept on the instance because GetAllChildData later checks it for templates flagged
    ''' AvailableAsUnitReport. It is Nothing when FileTemplate.xml could not be read.
    ''' </summary>
    Private dsFileTemplates As DataSet = Nothing

    ''' <summary>
    ''' Guards _FileUploadConfigs. LoadFileUploadConfigs replaces the contents under this lock, and
    ''' GetFileUploadChildDetails copies a filtered snapshot under it before using the items outside
    ''' the lock.
    ''' </summary>
    Private _FileUploadConfigsLock As New Object
    Private _FileUploadConfigs As New ObjectModel.ObservableCollection(Of AlveZa.Global.Models.FileUploadConfiguration)

    ''' <summary>
    ''' Layout tracking. bIgnoreChanges starts True, so column events raised while a new data set is
    ''' generated are not counted. Test flips it to False once the grid has more than one column,
    ''' and from then on reorders or resizes set bGridDirty, which makes SaveGridOptions prompt.
    ''' </summary>
    Public bGridDirty As Boolean = False
    Public bIgnoreChanges As Boolean = True

    ''' <summary>
    ''' Folder for saved grid and child-table layouts, for example &lt;app
    ''' base&gt;\Files\localhost_19336\SavedLayouts\. It stays "" unless SetHost read all of its
    ''' required configuration files.
    ''' </summary>
    Private sLayoutFilePath As String = ""

    ''' <summary>
    ''' When this is set and WorkingOffline is true, SetHost reads configuration from its CachePath
    ''' instead of over HTTP.
    ''' </summary>
    Private sysOfflineSystem As DorsaTia.DataservSystem

    Public Property OfflineSystem As DorsaTia.DataservSystem
        Get
            Return sysOfflineSystem
        End Get
        Set(value As DorsaTia.DataservSystem)
            sysOfflineSystem = value
        End Set
    End Property

    ''' <summary>
    ''' Returns a new DataSet that holds a copy of the table behind the grid's DataView, or Nothing
    ''' before any data was bound. The copy is needed because a DataTable can belong to only one
    ''' DataSet, and the original already belongs to the data set passed to SetGridData.
    ''' </summary>
    Public ReadOnly Property CurrentDataset As DataSet
        Get
            Dim ds As DataSet = Nothing
            If dgOutput.DataContext IsNot Nothing Then
                ds = New DataSet
                ds.Tables.Add(DirectCast(dgOutput.DataContext, DataView).Table.Copy)
            End If
            Return ds
        End Get
    End Property
    ''' <summary>
    ''' Returns the table whose rows are on screen, not the one just selected in the tree.
    ''' </summary>
    Public ReadOnly Property CurrentTable As Table
        Get
            Return myLoadedTable
        End Get
    End Property

    Public ReadOnly Property IDLookups As LookupListCollection
        Get
            Return myLookups
        End Get
    End Property

    ''' <summary>
    ''' Runs on a pool thread and returns the task. It prepares a DataSet with the engine's response
    ''' envelope schema, then lets ReadBeltadorEngineXML fill it for the given command.
    ''' </summary>
    Private Function GetOutputMetaData(sOutputCommand As String) As Task(Of DataSet)
        Return Task.Run(Function()
                            Dim ds As New DataSet
                            ' Declaring the schema first fixes the column types of the Response
                            ' table, so ResponseStatus reads as an integer and ObjectCompressed as
                            ' a boolean instead of as inferred strings.
                            ds.ReadXmlSchema(New StringReader(
                            "<?xml version=""1.0"" encoding=""utf-8""?>" &
                            "<xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">" &
                            "  <xs:element name=""BeltaDor_Response"">" &
                            "    <xs:complexType>" &
                            "      <xs:sequence>" &
                            "        <xs:element name=""Response"">" &
                            "          <xs:complexType>" &
                            "            <xs:sequence>" &
                            "              <xs:element name=""OriginalRequest"" type=""xs:string"" />" &
                            "              <xs:element name=""RequestGUID"" type=""xs:string"" />" &
                            "              <xs:element name=""ResponseStatus"" type=""xs:int"" />" &
                            "              <xs:element name=""ObjectClass"" type=""xs:string"" nillable=""true"" />" &
                            "              <xs:element name=""ObjectVersion"" type=""xs:decimal"" nillable=""true"" />" &
                            "              <xs:element name=""ObjectData"" type=""xs:string"" />" &
                            "              <xs:element name=""ObjectCompressed"" type=""xs:boolean"" />" &
                            "            </xs:sequence>" &
                            "          </xs:complexType>" &
                            "        </xs:element>" &
                            "      </xs:sequence>" &
                            "    </xs:complexType>" &
                            "  </xs:element>" &
                            "</xs:schema>"))

                            ReadBeltadorEngineXML(ds, sOutputCommand)
                            Return ds
                        End Function)

    End Function
#Region "Loading Data from Files"
    ''' <summary>
    ''' Loads every configuration file from one base path and builds the collections, the criteria
    ''' dictionary, the relation links and the default criteria, in that order. sHostName only
    ''' changes the layout folder name and falls back to the engine host when empty.
    ''' </summary>
    Public Sub SetHost(ByVal sHost As String, ByVal sPort As String, sHostName As String)
        If sHost <> "" Then sDSEHost = sHost
        If sPort <> "" Then sDSEPort = sPort

        Dim basePath As String = ""
        ' Both checks are needed: without an offline system, or with one that is not working
        ' offline, the files are fetched from the engine over HTTP.
        If sysOfflineSystem IsNot Nothing AndAlso sysOfflineSystem.WorkingOffline Then
            basePath = sysOfflineSystem.CachePath & "\"
        Else
            ' The %%SPECIAL::CONFIGURATIONDATAPATH%% token is passed literally inside the URL, so
            ' each file name below is appended directly after it.
            basePath = "http://" + sDSEHost + ":" & sDSEPort & "/%%SPECIAL::CONFIGURATIONDATAPATH%%"
        End If

        Dim sIDLookups As String = basePath & "IDLookups.xml"
        Dim sCycle As String = basePath & "Cycle.xml"
        Dim sCircuit As String = basePath & "Circuit.xml"
        Dim sTable As String = basePath & "Table.xml"
        Dim sStreamSampling As String = basePath & "StreamSampling.xml"
        Dim sTableRelation As String = basePath & "TableRelation.xml"
        Dim sOutputMapping As String = basePath & "OutputMapping.xml"

        Dim sFileTemplate As String = basePath & "FileTemplate.xml"

        ' Cleared when IDLookups, Cycle, Circuit, Table, TableRelation or OutputMapping fails to
        ' read. StreamSampling and FileTemplate failures only leave their data set as Nothing. If
        ' it ends False, no collections are built, the table tree stays empty and the loading
        ' adorner is not hidden here.
        Dim bAllFilesRead As Boolean = True

        Dim dsIDLookups As New DataSet
        ' Loading the schema before the data fixes the column types, such as decimal item values
        ' and integer colours, and the attribute defaults, such as isSubmitable True. It also
        ' turns the nested elements into related tables with generated _Id key columns.
        dsIDLookups.ReadXmlSchema(New StringReader(
            "<?xml version=""1.0"" encoding=""utf-16""?>" &
            "<xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">" &
            "  <xs:element name=""ROOT"">" &
            "    <xs:complexType>" &
            "      <xs:sequence>" &
            "        <xs:element name=""LOOKUPLIST"">" &
            "          <xs:complexType>" &
            "            <xs:sequence>" &
            "              <xs:element name=""UNKNOWNSTATE"">" &
            "                <xs:complexType>" &
            "                  <xs:attribute name=""display"" type=""xs:string"" use=""required"" />" &
            "                  <xs:attribute name=""spanish"" type=""xs:string"" use=""required"" />" &
            "                  <xs:attribute name=""forecolor"" type=""xs:int"" use=""required"" />" &
            "                  <xs:attribute name=""backcolor"" type=""xs:int"" use=""required"" />" &
            "                </xs:complexType>" &
            "              </xs:element>" &
            "              <xs:element name=""SOURCE"">" &
            "                <xs:complexType>" &
            "                  <xs:attribute name=""path"" type=""xs:string"" use=""required"" />" &
            "                  <xs:attribute name=""parameter1"" type=""xs:string"" use=""required"" />" &
            "                  <xs:attribute name=""parameter2"" type=""xs:string"" use=""required"" />" &
            "                </xs:complexType>" &
            "              </xs:element>" &
            "              <xs:element maxOccurs=""unbounded"" name=""ITEM"">" &
            "                <xs:complexType>" &
            "                  <xs:attribute name=""value"" type=""xs:decimal"" use=""required"" />" &
            "                  <xs:attribute name=""display"" type=""xs:string"" use=""required"" />" &
            "                  <xs:attribute name=""spanish"" type=""xs:string"" use=""required"" />" &
            "                  <xs:attribute name=""forecolor"" type=""xs:int"" use=""required"" />" &
            "                  <xs:attribute name=""backcolor"" type=""xs:int"" use=""required"" />" &
            "                  <xs:attribute name=""isDefault"" type=""xs:boolean"" default=""false"" />" &
            "                  <xs:attribute name=""isSubmitable"" type=""xs:boolean"" default=""true"" />" &
            "                </xs:complexType>" &
            "              </xs:element>" &
            "            </xs:sequence>" &
            "            <xs:attribute name=""description"" type=""xs:string"" use=""required"" />" &
            "          </xs:complexType>" &
            "        </xs:element>" &
            "      </xs:sequence>" &
            "    </xs:complexType>" &
            "  </xs:element>" &
            "</xs:schema>"))

        Try
            ' DataSet.ReadXml takes a file path or a URL string, so the same call serves both the
            ' cache folder and the HTTP engine.
            dsIDLookups.ReadXml(sIDLookups)
        Catch ex As Exception
            ' Only this data set and the relations data set are set to Nothing on failure. The
            ' others keep their empty, schema-only tables.
            dsIDLookups = Nothing
            bAllFilesRead = False
        End Try

        Dim dsCycle As New DataSet
        ' The xs:unique on CYCLE/Name becomes a unique constraint on the CYCLE table, so a file
        ' with two cycles of the same name fails the read and ends in the catch below.
        dsCycle.ReadXmlSchema(New StringReader(
            "<?xml version=""1.0"" encoding=""utf-8""?>" &
            "<xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">" &
            "  <xs:element name=""CYCLES"">" &
            "    <xs:complexType>" &
            "      <xs:sequence>" &
            "        <xs:element name=""CYCLE"">" &
            "          <xs:complexType>" &
            "            <xs:sequence>" &
            "              <xs:element name=""Name"" type=""xs:string"" />" &
            "              <xs:element name=""StringModeTag"" type=""xs:string"" />" &
            "              <xs:element name=""NumericModeTag"" type=""xs:string"" />" &
            "              <xs:element name=""BarcodePermissionTag"" type=""xs:string"" />" &
            "              <xs:element name=""StartCycleIdentity"" type=""xs:string"" />" &
            "              <xs:element name=""WATCHDOGRULE"" maxOccurs=""unbounded"" minOccurs=""0"">" &
            "                <xs:complexType>" &
            "                  <xs:sequence>" &
            "                    <xs:element name=""Name"" type=""xs:string"" />" &
            "                    <xs:element name=""Action"" type=""xs:int"" />" &
            "                    <xs:element name=""Prompt"" type=""xs:string"" />" &
            "                  </xs:sequence>" &
            "                </xs:complexType>" &
            "              </xs:element>" &
            "              <xs:element name=""AUTOSTART"">" &
            "                <xs:complexType>" &
            "                  <xs:sequence>" &
            "                    <xs:element name=""Name"" type=""xs:string"" />" &
            "                  </xs:sequence>" &
            "                </xs:complexType>" &
            "              </xs:element>" &
            "             <xs:element name=""BELTADORINFICON"" maxOccurs=""unbounded"" minOccurs=""0"">" &
            "                <xs:complexType>" &
            "                  <xs:sequence>" &
            "                    <xs:element name=""Name"" type=""xs:string"" />" &
            "                  </xs:sequence>" &
            "                </xs:complexType>" &
            "              </xs:element>" &
            "            </xs:sequence>" &
            "          </xs:complexType>" &
            "        </xs:element>" &
            "      </xs:sequence>" &
            "    </xs:complexType> <xs:unique name=""Constraint2"">" & vbCrLf &
            "              <xs:selector xpath="".//CYCLE"" />" & vbCrLf &
            "              <xs:field xpath=""Name"" />" & vbCrLf &
            "              </xs:unique>" &
            "  </xs:element>" &
            "</xs:schema>"))

        Try
            dsCycle.ReadXml(sCycle)
        Catch ex As Exception
            bAllFilesRead = False
        End Try

        Dim dsCircuit As New DataSet
        ' CIRCUIT rows have the same unique Name constraint. LoadCycles later matches them to
        ' cycles by their Cycle column, so a circuit whose Cycle names no cycle is not attached to
        ' any.
        dsCircuit.ReadXmlSchema(New StringReader(
            "<?xml version=""1.0"" encoding=""utf-8""?>" &
            "<xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">" &
            "  <xs:element name=""CIRCUITS"">" &
            "    <xs:complexType>" &
            "      <xs:sequence>" &
            "        <xs:element name=""CIRCUIT"">" &
            "          <xs:complexType>" &
            "            <xs:sequence>" &
            "              <xs:element name=""Name"" type=""xs:string"" />" &
            "              <xs:element name=""Cycle"" type=""xs:string"" />" &
            "              <xs:element name=""StartOn"" type=""xs:string"" />" &
            "              <xs:element name=""FinalDataTrigger"" type=""xs:string"" />" &
            "              <xs:element name=""FinalDataWriteback"" type=""xs:string"" />" &
            "              <xs:element name=""StepNumberTag"" type=""xs:string"" />" &
            "              <xs:element name=""ErrorStepNumberTag"" type=""xs:string"" default="""" />" &
            "              <xs:element name=""CaptureManualCircuits"" type=""xs:boolean"" default=""false"" />" &
            "              <xs:element name=""SkipConditional"" type=""xs:string"" minOccurs=""0"" />" &
            "              <xs:element name=""Recipe"" type=""xs:string"" />" &
            "              <xs:element name=""SerialScanItem"" minOccurs=""0"" type=""xs:string"" />" &
            "              <xs:element name=""CircuitIDTag"" type=""xs:string"" default="""" />" &
            "              <xs:element name=""FailedToWriteHistoryPromptTag"" type=""xs:string"" default="""" />" &
            "              <xs:element name=""FailedToWriteHistoryPromptValue"" type=""xs:string"" default="""" />" &
            "              <xs:element name=""FailedToWriteHistoryPromptFunction"" type=""xs:string"" default="""" />" &
            "              <xs:element maxOccurs=""unbounded"" name=""OUTPUTMAPPING"">" &
            "                <xs:complexType>" &
            "                  <xs:sequence>" &
            "                    <xs:element name=""Name"" type=""xs:string"" />" &
            "                  </xs:sequence>" &
            "                </xs:complexType>" &
            "              </xs:element>" &
            "              <xs:element name=""PRINTLINK"">" &
            "                <xs:complexType>" &
            "                  <xs:sequence>" &
            "                    <xs:element name=""name"" type=""xs:string"" />" &
            "                    <xs:element name=""PRINTCONDITION"">" &
            "                      <xs:complexType>" &
            "                        <xs:sequence>" &
            "                          <xs:element name=""condition"" type=""xs:string"" />" &
            "                        </xs:sequence>" &
            "                      </xs:complexType>" &
            "                    </xs:element>" &
            "                  </xs:sequence>" &
            "                </xs:complexType>" &
            "              </xs:element>" &
            "              <xs:element name=""FILETEMPLATE"">" &
            "                <xs:complexType>" &
            "                  <xs:sequence>" &
            "                    <xs:element name=""name"" type=""xs:string"" />" &
            "                    <xs:element name=""FILESAVECONDITION"">" &
            "                      <xs:complexType>" &
            "                        <xs:sequence>" &
            "                          <xs:element name=""condition"" type=""xs:string"" />" &
            "                        </xs:sequence>" &
            "                      </xs:complexType>" &
            "                    </xs:element>" &
            "                  </xs:sequence>" &
            "                </xs:complexType>" &
            "              </xs:element>" &
            "              <xs:element maxOccurs=""unbounded"" name=""SPAWNEDCIRCUIT"">" &
            "                <xs:complexType>" &
            "                  <xs:sequence>" &
            "                    <xs:element name=""Name"" type=""xs:string"" />" &
            "                    <xs:element name=""SpawnStyle"" type=""xs:int"" />" &
            "                  </xs:sequence>" &
            "                </xs:complexType>" &
            "              </xs:element>" &
            "            </xs:sequence>" &
            "          </xs:complexType>" &
            "        </xs:element>" &
            "      </xs:sequence>" &
            "    </xs:complexType> <xs:unique name=""Constraint2"">" & vbCrLf &
            "              <xs:selector xpath="".//CIRCUIT"" />" & vbCrLf &
            "              <xs:field xpath=""Name"" />" & vbCrLf &
            "              </xs:unique> </xs:element></xs:schema>"))

        Try
            dsCircuit.ReadXml(sCircuit)
        Catch ex As Exception
            bAllFilesRead = False
        End Try

        Dim dsTable As New DataSet
        ' The nested KeyField and Field elements become child tables that carry a generated
        ' Table_Id, which LoadTables uses to gather each table's fields. The defaults, such as
        ' LoadRange 30 and AutoLoad false, are what LoadDefaults sees when the elements are
        ' missing.
        dsTable.ReadXmlSchema(New StringReader(
            "<?xml version=""1.0"" encoding=""utf-8""?>" &
            "<xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">" &
            "  <xs:element name=""TABLES"">" &
            "    <xs:complexType>" &
            "      <xs:sequence>" &
            "        <xs:element maxOccurs=""unbounded"" name=""Table"">" &
            "          <xs:complexType>" &
            "            <xs:sequence>" &
            "              <xs:element name=""Name"" type=""xs:string"" />" &
            "              <xs:element minOccurs=""0"" name=""DatabaseName"" type=""xs:string"" />" &
            "              <xs:element name=""Display"" type=""xs:string"" />" &
            "              <xs:element name=""StorageType"" type=""xs:int"" />" &
            "              <xs:element name=""CommandType"" type=""xs:int"" />" &
            "              <xs:element name=""IdentityColumn"" type=""xs:string"" />" &
            "              <xs:element name=""AppendMethod"" type=""xs:int"" />" &
            "              <xs:element name=""ConnectionString"" type=""xs:string"" />" &
            "              <xs:element name=""SchemaStyle"" type=""xs:int"" />" &
            "              <xs:element name=""SchemaLocation"" type=""xs:string"" />" &
            "              <xs:element name=""ShownInOutputView"" type=""xs:boolean"" />" &
            "              <xs:element name=""DisableProcessing"" type=""xs:boolean"" default=""false"" />" &
            "              <xs:element name=""DisableProcessing_User"" type=""xs:string"" default="""" />" &
            "              <xs:element name=""DisableProcessing_Date"" type=""xs:dateTime"" default=""1970-01-01T00:00:00"" />" &
            "              <xs:element name=""IsSnifferTable"" type=""xs:boolean"" default=""false"" />" &
            "              <xs:element name=""AutoLoad"" type=""xs:boolean"" default=""false"" />" &
            "              <xs:element name=""LoadRange"" type=""xs:int"" default=""30"" />" &
            "              <xs:element name=""UseUTC"" type=""xs:boolean"" default=""false"" />" &
            "              <xs:element minOccurs=""0"" name=""TemplateFile"" type=""xs:string"" />" &
            "              <xs:element minOccurs=""0"" name=""CodeField"" type=""xs:string"" />" &
            "              <xs:element minOccurs=""0"" name=""SerialField"" type=""xs:string"" />" &
            "              <xs:element minOccurs=""0"" name=""ModelField"" type=""xs:string"" />" &
            "              <xs:element minOccurs=""0"" name=""DateField"" type=""xs:string"" />" &
            "              <xs:element minOccurs=""0"" name=""LocalCacheTable"" type=""xs:string"" />" &
            "              <xs:element minOccurs=""0"" name=""LocalCacheStyle"" type=""xs:int"" />" &
            "              <xs:element minOccurs=""0"" name=""LocalCacheFailoverStyle"" type=""xs:int"" />" &
            "              <xs:element maxOccurs=""unbounded"" name=""KeyField"">" &
            "                <xs:complexType>" &
            "                  <xs:sequence>" &
            "                    <xs:element name=""Name"" type=""xs:string"" />" &
            "                  </xs:sequence>" &
            "                </xs:complexType>" &
            "              </xs:element>" &
            "              <xs:element maxOccurs=""unbounded"" name=""Field"">" &
            "                <xs:complexType>" &
            "                  <xs:sequence>" &
            "                    <xs:element name=""Name"" type=""xs:string"" />" &
            "                    <xs:element name=""Display"" type=""xs:string"" />" &
            "                    <xs:element name=""DataType"" type=""xs:string"" />" &
            "                    <xs:element name=""DefaultValue"" type=""xs:string"" default="""" />" &
            "                  </xs:sequence>" &
            "                </xs:complexType>" &
            "              </xs:element>" &
            "            </xs:sequence>" &
            "          </xs:complexType>" &
            "        </xs:element>" &
            "      </xs:sequence>" &
            "    </xs:complexType> <xs:unique name=""Constraint2"">" & vbCrLf &
            "              <xs:selector xpath="".//Table"" />" & vbCrLf &
            "              <xs:field xpath=""Name"" />" & vbCrLf &
            "              </xs:unique> </xs:element></xs:schema>"))

        Try
            dsTable.ReadXml(sTable)
        Catch ex As Exception
            bAllFilesRead = False
        End Try

        Dim dsTableRelations As New DataSet
        ' Each TableRelation names a parent table, a child table and a Field pair linking a parent
        ' column to a child column. GetChildData turns these pairs into equality criteria.
        dsTableRelations.ReadXmlSchema(New StringReader(
            "<?xml version=""1.0"" encoding=""utf-8""?>" &
            "<xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">" &
            "  <xs:element name=""BeltaDorTableRelations"">" &
            "    <xs:complexType>" &
            "      <xs:sequence>" &
            "        <xs:element maxOccurs=""unbounded"" name=""TableRelation"">" &
            "          <xs:complexType>" &
            "            <xs:sequence>" &
            "              <xs:element name=""ParentTable"" type=""xs:string"" />" &
            "              <xs:element name=""ChildTable"" type=""xs:string"" />" &
            "              <xs:element name=""Field"">" &
            "                <xs:complexType>" &
            "                  <xs:sequence>" &
            "                    <xs:element name=""ParentField"" type=""xs:string"" />" &
            "                    <xs:element name=""ChildField"" type=""xs:string"" />" &
            "                  </xs:sequence>" &
            "                </xs:complexType>" &
            "              </xs:element>" &
            "            </xs:sequence>" &
            "          </xs:complexType>" &
            "        </xs:element>" &
            "      </xs:sequence>" &
            "    </xs:complexType>" &
            "  </xs:element>" &
            "</xs:schema>"))

        Try
            dsTableRelations.ReadXml(sTableRelation)
        Catch ex As Exception
            dsTableRelations = Nothing
            bAllFilesRead = False
        End Try

        Dim ds_StreamSamplings As New DataSet
        ' SAMPLING rows own a nested OUTPUTMAPPING, linked by a generated SAMPLING_Id.
        ' LoadStreamSamplings selects them by that id.
        ds_StreamSamplings.ReadXmlSchema(New StringReader(
            "<?xml version=""1.0"" encoding=""utf-8""?>" &
            "<xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">" &
            "  <xs:element name=""STREAMSAMPLINGS"">" &
            "    <xs:complexType>" &
            "      <xs:sequence>" &
            "        <xs:element name=""SAMPLING"">" &
            "          <xs:complexType>" &
            "            <xs:sequence>" &
            "              <xs:element name=""Name"" type=""xs:string"" />" &
            "              <xs:element name=""TriggerTag"" type=""xs:string"" />" &
            "              <xs:element name=""TriggerValue"" type=""xs:string"" />" &
            "              <xs:element name=""IndexingTag"" type=""xs:string"" />" &
            "              <xs:element name=""SampleType"" type=""xs:int"" />" &
            "              <xs:element name=""SampleInterval"" type=""xs:int"" />" &
            "              <xs:element name=""OUTPUTMAPPING"">" &
            "                <xs:complexType>" &
            "                  <xs:sequence>" &
            "                    <xs:element name=""Name"" type=""xs:string"" />" &
            "                  </xs:sequence>" &
            "                </xs:complexType>" &
            "              </xs:element>" &
            "            </xs:sequence>" &
            "          </xs:complexType>" &
            "        </xs:element>" &
            "      </xs:sequence>" &
            "    </xs:complexType>" &
            "  </xs:element>" &
            "</xs:schema>"))

        ' A failure here does not clear bAllFilesRead. LoadStreamSamplings receives Nothing and
        ' leaves mySamplings empty.
        Try
            ds_StreamSamplings.ReadXml(sStreamSampling)
        Catch ex As Exception
            ds_StreamSamplings = Nothing
        End Try


        Dim dsOutputMapping As New DataSet
        ' The output mapping data set is passed to both LoadCycles and LoadStreamSamplings. Its
        ' OUTPUTMAPPING names are unique through Constraint2.
        dsOutputMapping.ReadXmlSchema(New StringReader(
            "<?xml version=""1.0"" encoding=""utf-8""?>" &
            "<xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">" &
            "  <xs:element name=""OUTPUTMAPPINGS"">" &
            "    <xs:complexType>" &
            "      <xs:sequence>" &
            "        <xs:element name=""OUTPUTMAPPING"">" &
            "          <xs:complexType>" &
            "            <xs:sequence>" &
            "              <xs:element name=""Name"" type=""xs:string"" />" &
            "              <xs:element name=""Display"" type=""xs:string"" />" &
            "              <xs:element name=""Table"" type=""xs:string"" />" &
            "              <xs:element maxOccurs=""unbounded"" name=""Mapping"">" &
            "                <xs:complexType>" &
            "                  <xs:sequence>" &
            "                    <xs:element name=""Source"" type=""xs:string"" />" &
            "                    <xs:element name=""Destination"" type=""xs:string"" />" &
            "                  </xs:sequence>" &
            "                </xs:complexType>" &
            "              </xs:element>" &
            "            </xs:sequence>" &
            "          </xs:complexType>" &
            "        </xs:element>" &
            "      </xs:sequence>" &
            "    </xs:complexType> <xs:unique name=""Constraint2"">" & vbCrLf &
            "              <xs:selector xpath="".//OUTPUTMAPPING"" />" & vbCrLf &
            "              <xs:field xpath=""Name"" />" & vbCrLf &
            "              </xs:unique>" &
            "  </xs:element>" &
            "</xs:schema>"))

        Try
            dsOutputMapping.ReadXml(sOutputMapping)
        Catch ex As Exception
            bAllFilesRead = False
        End Try

        ' Assigned to the field rather than a local because the unit-report check in
        ' GetAllChildData reads it long after SetHost returns.
        dsFileTemplates = New DataSet
        dsFileTemplates.ReadXmlSchema(New StringReader(
            "<?xml version=""1.0"" encoding=""utf-8""?>" &
            "            <xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">" &
            "               <xs:element name=""BELTADORFILETEMPLATES"">" &
            "                 <xs:complexType>" &
            "                   <xs:sequence>" &
            "                     <xs:element name=""FileTemplate"">" &
            "                       <xs:complexType>" &
            "                         <xs:sequence>" &
            "                           <xs:element name=""TemplateType"" type=""xs:int"" />" &
            "                           <xs:element name=""TemplateFilePath"" type=""xs:string"" />" &
            "                           <xs:element name=""Description"" type=""xs:string"" />" &
            "                           <xs:element name=""TemplateDestinationPath"" type=""xs:string"" />" &
            "                          <xs:element name=""ReadSchema"" type=""xs:boolean"" />" &
            "                           <xs:element name=""WriteSchema"" type=""xs:boolean"" />" &
            "                           <xs:element minOccurs=""0"" name=""WordOutputFormat"" type=""xs:int"" />" &
            "                           <xs:element minOccurs=""0"" name=""PrinterName"" type=""xs:string"" />" &
            "                           <xs:element minOccurs=""0"" name=""Printed"" type=""xs:boolean"" />" &
            "                           <xs:element minOccurs=""0"" name=""PrintConditional"" type=""xs:string"" />" &
            "                           <xs:element default=""0"" name=""AvailableAsUnitReport"" type=""xs:boolean"" />" &
            "                           <xs:element name=""TemplateMapping"">" &
            "                             <xs:complexType>" &
            "                               <xs:sequence>" &
            "                                 <xs:element name=""Source"" type=""xs:string"" />" &
            "                                 <xs:element name=""DestinationIdentifier"" type=""xs:string"" />" &
            "                                 <xs:element name=""DestinationIndex"" type=""xs:int"" />" &
            "                                 <xs:element name=""Destination"" type=""xs:string"" />" &
            "                                 <xs:element name=""SampleValue"" type=""xs:string"" />" &
            "                                 <xs:element minOccurs=""0"" name=""DecimalPlaces"" type=""xs:int"" />" &
            "                                 <xs:element default=""0"" name=""CanDisable"" type=""xs:boolean"" />" &
            "                                 <xs:element default=""0"" name=""CanUserOverride"" type=""xs:boolean"" />" &
            "                               </xs:sequence>" &
            "                             </xs:complexType>" &
            "                           </xs:element>" &
            "                           <xs:element name=""ChildTableMapping"">" &
            "                             <xs:complexType>" &
            "                               <xs:sequence>" &
            "                                 <xs:element name=""ChildTable"" type=""xs:string"" />" &
            "                                 <xs:element name=""ChildTableLinkField"" type=""xs:string"" />" &
            "                                 <xs:element name=""CircuitIDTag"" type=""xs:string"" />" &
            "                                 <xs:element name=""GraphOptionsFile"" type=""xs:string"" />" &
            "                                 <xs:element name=""OverrideHeight"" type=""xs:int"" />" &
            "                                 <xs:element name=""OverrideWidth"" type=""xs:int"" />" &
            "                                 <xs:element name=""ImageTitle"" type=""xs:string"" />" &
            "                               </xs:sequence>" &
            "                             </xs:complexType>" &
            "                           </xs:element>" &
            "                         </xs:sequence>" &
            "                       </xs:complexType>" &
            "                     </xs:element>" &
            "                   </xs:sequence>" &
            "                 </xs:complexType>" &
            "               </xs:element>" &
            "             </xs:schema>"))


        Try
            dsFileTemplates.ReadXml(sFileTemplate)
        Catch ex As Exception
            dsFileTemplates = Nothing
        End Try

        ' Runs whether or not the other files were read, and reports its own failure in a message
        ' box.
        LoadFileUploadConfigs(basePath)

        If bAllFilesRead Then
            ' LoadTables must come first, because LoadCycles and LoadStreamSamplings receive
            ' myTables and FillTableView enumerates it.
            LoadTables(dsTable)
            LoadCycles(dsCycle, dsCircuit, dsOutputMapping)
            ' The "TABLE" argument goes with lookup names later built as
            ' TABLE::<table>::FIELD::<column> in AddIDLookups and AutoGenerateColumn.
            myLookups = CompileLookupListCollectionFromDataset(dsIDLookups, "TABLE")
            LoadTableRelations(dsTableRelations)
            LoadStreamSamplings(ds_StreamSamplings, dsOutputMapping)
            FillTableView()
            sLayoutFilePath = System.AppDomain.CurrentDomain.BaseDirectory
            sLayoutFilePath = If(sLayoutFilePath.EndsWith("\"), sLayoutFilePath, sLayoutFilePath & "\")
            ' Example: with sHostName "Line3" and port "19336" the folder becomes
            ' <base>\Files\Line3_19336\SavedLayouts\. With an empty sHostName it uses the engine
            ' host instead, for example localhost_19336.
            sLayoutFilePath &= "Files\" & If(sHostName = "", sDSEHost, sHostName) & "_" & sDSEPort & "\SavedLayouts\"
            ' The adorner is a UI element, so hiding it goes through the dispatcher. This lets
            ' SetHost be called from a thread other than the UI thread.
            Me.Dispatcher.Invoke(Sub()
                                     AdornedLoader.IsAdornerVisible = False
                                 End Sub)
        End If
        ' Called outside the If. It returns at once when myTables was never built, so after a
        ' failed read the dictionary stays empty.
        Call SetUpCriteriaDictionary()

        'Setup the parent/child relations
        Try
            ' Each relation gets its tables' display names and is added to the parent's
            ' ChildRelations and the child's ParentRelations. GetAllChildData walks
            ' ChildRelations, and ResetProgressBar counts them.
            For Each tr As Relation In myTableRelations
                tr.ChildTableDisplay = myTables(tr.ChildTable).Display
                tr.ParentTableDisplay = myTables(tr.ParentTable).Display
                myTables(tr.ParentTable).ChildRelations.Add(tr)
                myTables(tr.ChildTable).ParentRelations.Add(tr)
            Next
        Catch ex As NullReferenceException
            MsgBox("You need to update the Table Relations in Admin-Output -> Right Click Tables -> Relations")
        End Try

        ' Runs last because it needs the criteria entries and the wired relations, and may start a
        ' data load straight away.
        LoadDefaults()

    End Sub

    ''' <summary>
    ''' Adds a date-range criterion to every shown table that has a DateField and a positive
    ''' LoadRange, then auto-loads a table if exactly one shown table has AutoLoad set. Each call
    ''' appends new criteria without checking for ones already present.
    ''' </summary>
    Private Sub LoadDefaults()
        If myTables Is Nothing Then Exit Sub
        For Each t As Table In myTables
            If t.ShownInOutputView AndAlso t.LoadRange > 0 AndAlso Not t.DateField = "" Then
                'Add criteria to this table
                Dim myCrit As CriterionCollection = myCriteria(t.Name)
                Dim crField As Field = t.Fields(t.DateField)
                Dim crCompare As Criterion.CompareType = Criterion.CompareType.GreaterThanOrEqual
                ' Example: with LoadRange 30 and the current time 14:05 on the 31st of a month,
                ' the earliest value is the 1st at 00:00:00 and the latest is the 31st at
                ' 23:59:59. Adding a zero TimeSpan to .Date leaves the value at midnight.
                Dim dEarliest As Date = Date.Now.Subtract(TimeSpan.FromDays(t.LoadRange)).Date.Add(New TimeSpan(0, 0, 0))
                ' The round-trip "O" format with the invariant culture gives an ISO 8601 string
                ' that does not depend on the user's regional settings.
                Dim sEarliest As String = dEarliest.ToString("O", Globalization.CultureInfo.InvariantCulture)
                Dim dLatest As Date = Date.Now.Date.Add(New TimeSpan(23, 59, 59))
                Dim sLatest As String = dLatest.ToString("O", Globalization.CultureInfo.InvariantCulture)
                myCrit.Add(New Criterion(crField, crCompare, sEarliest, sLatest))
            End If
        Next
        ' Search for a single table to load on launch
        Dim myAutoLoad As IEnumerable(Of Table) = myTables.Cast(Of Table)().Where(Function(t) t.ShownInOutputView AndAlso t.AutoLoad)
        ' If autoload is true for only one table, load it
        ' This is a convenience for techs
        If myAutoLoad IsNot Nothing AndAlso myAutoLoad.Count = 1 Then
            Dim mAutoLoadTable As Table = myAutoLoad(0)
            myCurrentTable = mAutoLoadTable
            ' Load some data automatically for convenience
            lstCriteria.ItemsSource = myCriteria(myCurrentTable.Name)
            lstCriteria.Items.Refresh()
            ' Calls the button handler directly, and its sender and event arguments are not used.
            ' The data arrives later on a pool thread, so UpdateForm below runs before the rows
            ' are bound.
            LoadData(Nothing, Nothing)
            UpdateForm()
        End If
    End Sub

    ''' <summary>
    ''' Adds only tables marked ShownInOutputView, one dispatcher call per item.
    ''' ApplyDefaultCriteria polls the tree's item count until this has run.
    ''' </summary>
    Private Sub FillTableView()
        For Each t As Table In myTables
            If t.ShownInOutputView Then
                tvTables.Dispatcher.Invoke(Sub()
                                               tvTables.Items.Add(t)
                                           End Sub)

            End If
        Next
    End Sub

    ''' <summary>
    ''' Adds only missing keys, so criteria already collected survive a repeated SetHost. Tables
    ''' read later get their entries here too.
    ''' </summary>
    Private Sub SetUpCriteriaDictionary()
        If myTables Is Nothing Then Exit Sub
        For Each tab As Table In myTables
            If Not myCriteria.ContainsKey(tab.Name) Then
                myCriteria.Add(tab.Name, New CriterionCollection)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Only a Table selection changes myCurrentTable and refreshes the form. The grid keeps its
    ''' data until LoadData is run.
    ''' </summary>
    Private Sub TableSelectionChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Object))
        Dim selectedType As Type = tvTables.SelectedItem.GetType()
        If selectedType Is GetType(Table) Then
            myCurrentTable = tvTables.SelectedItem
            UpdateForm()
        End If
    End Sub
#End Region

#Region "Editing Criteria"

    ''' <summary>
    ''' Removes the selected criterion from the current table's collection by reference.
    ''' Items.Refresh makes the list re-read that collection.
    ''' </summary>
    Private Sub DeleteCriterion(sender As Object, e As RoutedEventArgs)
        If lstCriteria.SelectedItems.Count = 1 Then
            myCriteria(myCurrentTable.Name).Remove(DirectCast(lstCriteria.SelectedItems(0), Criterion))
            lstCriteria.Items.Refresh()
        End If
    End Sub

    Private Sub EditCriterion(sender As Object, e As RoutedEventArgs)
        If lstCriteria.SelectedItems.Count = 1 Then
            ShowCriterionDetail(DirectCast(lstCriteria.SelectedItems(0), Criterion))
        End If
    End Sub

    ''' <summary>
    ''' Nothing tells ShowCriterionDetail to create a new criterion. The tree check keeps the dialog
    ''' from opening with no current table chosen.
    ''' </summary>
    Private Sub AddCriterion(sender As Object, e As RoutedEventArgs)
        If tvTables.SelectedItem Is Nothing Then Exit Sub
        ShowCriterionDetail(Nothing)
    End Sub

    ''' <summary>
    ''' Opens the criterion dialog for the current table, sized from the visual grandparent's
    ''' desired size. It adds the result to the table's collection only when OK was pressed and the
    ''' criterion is not already present, so an edited existing criterion is not added twice.
    ''' </summary>
    Private Sub ShowCriterionDetail(criterion As Criterion)
        Dim myCrit As DetailCriterion = New DetailCriterion
        myCrit.WindowStartupLocation = WindowStartupLocation.CenterScreen
        myCrit.DisplayDialog(myCurrentTable, criterion, myLookups, DirectCast(VisualTreeHelper.GetParent(Me.Parent), FrameworkElement).DesiredSize)
        If myCrit.DialogResult Then
            If Not myCriteria(myCurrentTable.Name).Contains(myCrit.Criterion) Then myCriteria(myCurrentTable.Name).Add(myCrit.Criterion)
            lstCriteria.ItemsSource = myCriteria(myCurrentTable.Name)
            lstCriteria.Items.Refresh()
        End If
    End Sub

#End Region

#Region "Working with Criteria"

    ''' <summary>
    ''' Builds one line per criterion of the named table, each followed by CRLF, so the text ends
    ''' with a line break when any criterion exists and is "" when there is none.
    ''' </summary>
    Public Function GetCriteriaDisplay(TableName As String) As String
        Dim sReadable As New StringBuilder
        For Each c As Criterion In myCriteria(TableName)
            sReadable.Append(c.ReadableText)
            sReadable.Append(vbCrLf)
        Next
        Return sReadable.ToString
    End Function

    ''' <summary>
    ''' Prompts to save any layout changes of the grid still on screen before the bindings move to
    ''' myCurrentTable. SaveGridOptions uses myLoadedTable, so the prompt names the table that was
    ''' displayed.
    ''' </summary>
    Public Sub UpdateForm()
        'Save the current options (if any) and then close the current grid
        SaveGridOptions()
        lstCriteria.ItemsSource = myCriteria(myCurrentTable.Name)

        cboSort.ItemsSource = myCurrentTable.Fields

        If Not String.IsNullOrEmpty(myCurrentTable.DateField) Then
            Me.Dispatcher.Invoke(Sub()
                                     ' Index 1 is the default when no field matches. Example: with
                                     ' fields [ID, Serial, TestDate] and DateField "testdate", the
                                     ' case-insensitive match selects index 2, and the third
                                     ' direction entry is chosen.
                                     Dim iSearchIndex As Integer = 1
                                     For Each crField As Field In cboSort.Items
                                         If crField.Name.Equals(myCurrentTable.DateField, StringComparison.CurrentCultureIgnoreCase) Then iSearchIndex = cboSort.Items.IndexOf(crField)
                                     Next
                                     cboSort.SelectedIndex = iSearchIndex
                                     cboSortDirection.SelectedIndex = 2
                                 End Sub)
        Else
            ' Tables without a DateField sort on the field at index 1 of their field list.
            cboSort.SelectedIndex = 1
        End If

        ' The file template menu is shown only for tables that name a TemplateFile.
        If Not myCurrentTable.TemplateFile = "" Then
            FileTemplateMenu.Visibility = Windows.Visibility.Visible
        Else
            FileTemplateMenu.Visibility = Windows.Visibility.Collapsed
        End If

    End Sub

#End Region

    ''' <summary>
    ''' Finds the grid through MenuItem, ContextMenu and PlacementTarget, and acts only when exactly
    ''' one row is selected. When row details are off, the child data is gathered here on the UI
    ''' thread into a fresh DetailDisplayItem stored on that row.
    ''' </summary>
    Private Sub OpenFileTemplate(sender As Object, e As RoutedEventArgs)
        Dim dgSender As DataGrid = DirectCast(DirectCast(DirectCast(sender, MenuItem).Parent, ContextMenu).PlacementTarget, DataGrid)
        If dgSender.SelectedItems.Count = 1 Then
            Dim row As DataRow = DirectCast(dgSender.SelectedItems(0), DataRowView).Row

            'Get the child data for transmit
            If Not chkDo.IsChecked Then Call GetAllChildData(DirectCast(dgSender.SelectedItems(0), DataRowView), New DetailDisplayItem)

        End If
    End Sub

    ''' <summary>
    ''' Compares the layout generated from the live grid with the one in the layout file, using
    ''' their XML text. When they differ, it writes both to Current.xml and Previous.xml in the
    ''' layout folder before asking. Answering No leaves bGridDirty True, so the question comes back
    ''' on the next table switch.
    ''' </summary>
    Private Sub SaveGridOptions()
        If Not bGridDirty Then Exit Sub

        Dim dsInMemory As DataSet = DataGridOptions.GenerateGridDataset(dgOutput, myLoadedTable.Name, sLayoutFilePath)
        Dim dsCurrentFile As DataSet = DataGridOptions.LoadGridOptionsDataset(dgOutput, myLoadedTable.Name, sLayoutFilePath)

        If dsInMemory.GetXml() <> dsCurrentFile.GetXml() Then
            dsInMemory.WriteXml(sLayoutFilePath & "Current.xml")
            dsCurrentFile.WriteXml(sLayoutFilePath & "Previous.xml")
            Dim vRes As MsgBoxResult = MsgBox("Changes have been made to the layout of the table '" & myLoadedTable.Display & "'.  Would you like to save them?", vbQuestion + vbYesNo, "Layout Changed")
            If vRes = vbYes Then
                DataGridOptions.SaveGridOptions(dgOutput, myLoadedTable.Name, sLayoutFilePath)
                bGridDirty = False
            End If
        End If
    End Sub

#Region "Show Data"

    ''' <summary>
    ''' For each column that has a lookup list, it inserts a string column named
    ''' &lt;column&gt;_IDLookup right after it and fills it with the display text for each row's
    ''' value. AutoGenerateColumn later hides the raw column and shows this one.
    ''' </summary>
    Private Sub AddIDLookups(ByVal ds As DataSet, ByVal tablename As String, databasename As String)
        Dim sLookupName As String = ""
        Dim iColumn As Integer
        Dim dcColumn As DataColumn
        ' Walks the columns from last to first. Each insertion lands right after the current
        ' column and only moves columns already visited. Example: for [A, B] with a lookup on B,
        ' step 1 inserts B_IDLookup at position 2, and step 0 then handles A unchanged.
        For iColumn = ds.Tables(databasename).Columns.Count - 1 To 0 Step -1
            dcColumn = ds.Tables(databasename).Columns(iColumn)
            sLookupName = "TABLE::" & tablename & "::FIELD::" & dcColumn.ColumnName
            If Not myLookups.LookupListFor(sLookupName) Is Nothing Then
                Dim sIDLookupColumnName As String = dcColumn.ColumnName & "_IDLookup"
                Dim dcLookupColumn As DataColumn = ds.Tables(databasename).Columns.Add(sIDLookupColumnName)
                dcLookupColumn.DataType = GetType(String)
                dcLookupColumn.SetOrdinal(dcColumn.Ordinal + 1)
                Dim lkSource As LookupSource = myLookups.LookupSource(sLookupName)


                'Populate the new column with the proper display value
                Dim sCurrentLookupSource As String = ""
                ' Both parameter values are reset for every row, so one row's parameter value
                ' never leaks into the next row's text.
                Dim sCurrentLookupSource2 As String = ""
                For Each dr As DataRow In ds.Tables(databasename).Rows
                    Dim sLookupDisplay As String = ""
                    If dr(dcColumn.ColumnName) Is DBNull.Value Then
                        ' A database null shows as "[NULL]" and is not looked up.
                        sLookupDisplay = "[NULL]"
                    Else
                        Try
                            sLookupDisplay = Me.myLookups.LookupValue(sLookupName, dr(dcColumn.ColumnName)).BaseText

                            ' Only the last "::" segment of the parameter is used, as a column
                            ' name in the same row. Example: "TABLE::Circuit::FIELD::Recipe" reads
                            ' dr("Recipe"), and that value goes into the display text through
                            ' ReplacePercent with index 1.
                            If lkSource.Paramemter1 <> "" Then
                                Dim sParamParts() As String = Split(lkSource.Paramemter1, "::")
                                sCurrentLookupSource = dr(sParamParts(sParamParts.Length - 1))
                                sLookupDisplay = ReplacePercent(sLookupDisplay, sCurrentLookupSource, 1)
                            Else
                                sCurrentLookupSource = ""
                            End If

                            If lkSource.Paramemter2 <> "" Then
                                Dim sParamParts() As String = Split(lkSource.Paramemter2, "::")
                                sCurrentLookupSource2 = dr(sParamParts(sParamParts.Length - 1))
                                sLookupDisplay = ReplacePercent(sLookupDisplay, sCurrentLookupSource2, 2)
                            Else
                                sCurrentLookupSource2 = ""
                            End If

                        Catch ex As Exception
                            ' An exception from the lookup itself or from reading a parameter
                            ' column marks only this row's cell. The other rows still convert.
                            sLookupDisplay = "IDLOOKUP CONVERSION ERROR"
                        End Try

                    End If


                    dr(sIDLookupColumnName) = sLookupDisplay

                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Only for tables flagged UseUTC: adds a DateTimeOffset column &lt;column&gt;_LocalTime after
    ''' each DateTime or DateTimeOffset column. Like AddIDLookups, it walks backwards so the
    ''' inserted columns do not disturb the columns still to visit.
    ''' </summary>
    Private Sub ToLocalTime(ByVal ds As DataSet, myTable As Table)
        If Not myTable.UseUTC Then Exit Sub
        For i As Integer = ds.Tables(myTable.DatabaseName).Columns.Count - 1 To 0 Step -1
            Dim dcColumn As DataColumn = ds.Tables(myTable.DatabaseName).Columns(i)
            'Check for datetime/datetimeoffset
            If dcColumn.DataType Is GetType(DateTime) OrElse dcColumn.DataType Is GetType(DateTimeOffset) Then
                Dim sLocalTimeColumnName As String = dcColumn.ColumnName & "_LocalTime"
                Dim lcLocalTime As New DataColumn(sLocalTimeColumnName)
                lcLocalTime.DataType = GetType(DateTimeOffset)
                ds.Tables(myTable.DatabaseName).Columns.Add(lcLocalTime)
                lcLocalTime.SetOrdinal(dcColumn.Ordinal + 1)

                'Populate the new column with local time
                For Each dr As DataRow In ds.Tables(myTable.DatabaseName).Rows
                    If Not IsDBNull(dr.Item(dcColumn.ColumnName)) Then
                        If dcColumn.DataType Is GetType(DateTime) Then
                            ' The DateTimeOffset built from a DateTime takes its offset from the
                            ' value's Kind. Utc values are shifted to local time, while Local and
                            ' Unspecified values are taken as local already and come out
                            ' unchanged.
                            dr(sLocalTimeColumnName) = New DateTimeOffset(CType(dr(dcColumn.ColumnName), DateTime)).ToLocalTime
                        Else
                            ' A DateTimeOffset column is converted through a late-bound
                            ' ToLocalTime call on the stored object.
                            dr(sLocalTimeColumnName) = dr(dcColumn.ColumnName).ToLocalTime
                        End If
                    Else
                        dr(sLocalTimeColumnName) = DBNull.Value
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Sets column headers from the table's field display names. It hides the identity column,
    ''' StreamSampling_ columns and raw columns that have a lookup, so each lookup field shows only
    ''' as its _IDLookup column under the original field's header.
    ''' </summary>
    Private Sub AutoGenerateColumn(sender As Object, e As DataGridAutoGeneratingColumnEventArgs)
        Dim sPropertyName As String = e.PropertyName
        Dim bMapToLookup As Boolean = False
        'Don't show the identity column 
        If sPropertyName = myCurrentTable.IdentityColumn OrElse sPropertyName.StartsWith("StreamSampling_") Then
            e.Cancel = True
            Exit Sub
        End If

        If sPropertyName.EndsWith("_LocalTime") Then
            Dim sDateTimeColumnName As String = Replace(sPropertyName, "_LocalTime", "")
            If myCurrentTable.Fields(sDateTimeColumnName) IsNot Nothing Then
                ' Example: for "InsertDate_LocalTime" with InsertDate displayed as "Inserted", the
                ' header becomes "Inserted (Local Time)". Columns whose base field is unknown keep
                ' their generated header.
                e.Column.Header = String.Format("{0} (Local Time)", myCurrentTable.Fields(sDateTimeColumnName).Display)
            End If
        Else
            If Not myLookups.LookupListFor("TABLE::" & myCurrentTable.Name & "::FIELD::" & e.PropertyName) Is Nothing Then
                bMapToLookup = True
            End If
            If Not bMapToLookup Then
                ' Replace removes every "_IDLookup" in the name. For "Status_IDLookup" this gives
                ' "Status", whose Display becomes the header, while the lookup test above found no
                ' list for the suffixed name.
                If e.PropertyName.EndsWith("_IDLookup") Then sPropertyName = Replace(sPropertyName, "_IDLookup", "")
                Dim sHeader As String = sPropertyName
                If myCurrentTable.Fields.Item(sPropertyName) IsNot Nothing Then
                    sHeader = myCurrentTable.Fields.Item(sPropertyName).Display
                End If
                e.Column.Header = sHeader
            Else
                e.Cancel = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' GetCount and GetItem are small enough to pass to Dispatcher.Invoke, so worker threads can
    ''' read the grid's selection on the UI thread.
    ''' </summary>
    Private Function GetCount() As Integer
        Return dgOutput.SelectedItems.Count
    End Function

    Private Function GetItem() As DataRowView
        Return DirectCast(dgOutput.SelectedItem, DataRowView)
    End Function

    Private Sub ResetProgressBar()
        MyProgressText.Text = "Loading Details..."
        ' One step per child relation plus three for the three queries in GetSystemStuff. Example:
        ' 4 child relations give a maximum of 7. Only the generic relation branch and
        ' GetSystemStuff advance it, and the end of GetAllChildData fills it anyway.
        MyProgressBar.Maximum = myLoadedTable.ChildRelations.Count + 3
        MyProgressBar.Value = 0
    End Sub

    Private Sub IncrementProgressBar()
        MyProgressBar.Value += 1
    End Sub

    ''' <summary>
    ''' Reordering marks the layout dirty only after the initial column generation has finished.
    ''' </summary>
    Private Sub SetGridDirty() Handles dgOutput.ColumnReordered
        If Not bIgnoreChanges Then bGridDirty = True
    End Sub

    Private Sub DataGridColumnHeaderResized()
        If Not bIgnoreChanges Then bGridDirty = True
    End Sub

    ''' <summary>
    ''' LayoutUpdated fires often. The first time more than one column exists, generated columns are
    ''' in place and later layout changes count as user changes. SetGridData sets bIgnoreChanges
    ''' True again before new data arrives.
    ''' </summary>
    Private Sub Test() Handles dgOutput.LayoutUpdated
        If dgOutput.Columns.Count > 1 Then bIgnoreChanges = False
    End Sub

    ''' <summary>
    ''' Reads the named column of the first row of the first table and deserializes it from base64.
    ''' The result is converted to T on return.
    ''' </summary>
    Public Function TranslateBase64(Of T)(ds As DataSet, index As String) As T
        Return DeserializeFromBase64(ds.Tables(0).Rows(0).Item(index))
    End Function

    ''' <summary>
    ''' Fills myDetailDisplay with everything shown in a row's details and stores it in the row. It
    ''' runs on a pool thread through LoadChildData, or on the UI thread through OpenFileTemplate,
    ''' so every UI change goes through a dispatcher.
    ''' </summary>
    Private Sub GetAllChildData(drv As DataRowView, myDetailDisplay As DetailDisplayItem)
        Try
            Me.Dispatcher.Invoke(New Action(AddressOf ResetProgressBar))
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace)
        End Try

        Dim drParent As DataRow = drv.Row

        ' Each relation has its own Try, so a failing child table shows its error and the
        ' remaining relations are still processed.
        For Each rel As Relation In myLoadedTable.ChildRelations
            Try
                Dim dsChild As DataSet = GetChildData(rel, drParent)
                ' An empty child result is skipped without advancing the progress bar.
                If dsChild.Tables.Count = 0 OrElse dsChild.Tables(0).Rows.Count = 0 Then Continue For

                ' A fixed set of child table names gets special handling. Any other child table
                ' goes to the generic branch, which may render a graph.
                If rel.ChildTable = "Circuit" Then
                    If Not dsChild.Tables(0).Rows(0).Item("InsertDate") Is DBNull.Value Then myDetailDisplay.CircuitInsertDate = dsChild.Tables(0).Rows(0).Item("InsertDate")
                    If Not dsChild.Tables(0).Rows(0).Item("CloseDate") Is DBNull.Value Then myDetailDisplay.CircuitCloseDate = dsChild.Tables(0).Rows(0).Item("CloseDate")
                    ' The circuit's Recipe column holds a base64-serialized recipe. Only the first
                    ' circuit row is used, both here and in GetSystemStuff.
                    Dim myRecipe As LanvoVo.Recipe = Me.TranslateBase64(Of LanvoVo.Recipe)(dsChild, "Recipe")
                    myDetailDisplay.Recipe = myRecipe
                    GetSystemStuff(dsChild.Tables(0).Rows(0), myDetailDisplay)
                    dgOutput.Dispatcher.Invoke(Sub() myDetailDisplay.CompilePrintedImagesFromPrintedItems())

                ElseIf rel.ChildTable = "LeakLocations" Then
                    Dim lstLeakLocations As New List(Of ObjectComboItem)
                    ' Select() with no filter returns every row. Each leak becomes a combo item
                    ' keyed by its LeakLocation text.
                    For Each drLeak As DataRow In dsChild.Tables(0).Select()
                        lstLeakLocations.Add(New ObjectComboItem(CStr(drLeak("LeakLocation")), drLeak("LeakDescription")))
                    Next
                    myDetailDisplay.LeakLocations = lstLeakLocations

                ElseIf rel.ChildTable = "WatchdogResults" Then
                    Dim lstWatchdog As New List(Of DataRow)
                    For Each drWatchdog As DataRow In dsChild.Tables(0).Rows
                        lstWatchdog.Add(drWatchdog)
                    Next
                    myDetailDisplay.WatchdogResults = lstWatchdog

                ElseIf rel.ChildTable = "SnifferTestHistory" OrElse rel.ChildTable = "SnifferResult" Then
                    If dsChild.Tables(0).Rows.Count >= 1 Then
                        myDetailDisplay.SniffLocationResults = dsChild.Tables(0)
                        Me.Dispatcher.Invoke(Sub()
                                                 Using dpd As DispatcherProcessingDisabled = Me.Dispatcher.DisableProcessing()
                                                 End Using
                                             End Sub)
                    Else
                        myDetailDisplay.SniffLocationResults = Nothing
                    End If

                Else
                    MyProgressBar.Dispatcher.Invoke(New Action(AddressOf IncrementProgressBar))
                    ' The child table's layout options come from the local layout folder. When
                    ' none exist, they are fetched from the engine, saved locally and read back,
                    ' so both paths yield the same local format. Any failure in that fetch leaves
                    ' bDoGraph False and no graph is drawn.
                    Dim dsOptions As DataSet = ChildTableOptions.LoadChildTableOptions(rel.ChildTable, sLayoutFilePath)
                    Dim bDoGraph As Boolean = False
                    If dsOptions IsNot Nothing Then
                        If dsOptions.Tables.Contains("GraphOptions") AndAlso dsOptions.Tables("GraphOptions").Rows.Count > 0 Then bDoGraph = True
                    Else
                        'Try to get the child table settings off the engine
                        Dim sOptionsPath As String = "http://" & sDSEHost & ":" & sDSEPort & "/%%SPECIAL::APPPATH%%Files\localhost_19336\SavedLayouts\ChildTableSettings_" & rel.ChildTable & ".xml"
                        Try
                            dsOptions = New DataSet
                            dsOptions.ReadXmlSchema(New StringReader(
                                "<?xml version=""1.0"" encoding=""utf-8""?>" &
                                "<xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">" &
                                "  <xs:element name=""GraphOptionsDataset"">" &
                                "    <xs:complexType>" &
                                "      <xs:sequence>" &
                                "        <xs:element name=""GraphOptions"">" &
                                "          <xs:complexType>" &
                                "            <xs:sequence>" &
                                "              <xs:element name=""Height"" type=""xs:int"" />" &
                                "              <xs:element name=""Width"" type=""xs:int"" />" &
                                "              <xs:element name=""GraphLabel"" type=""xs:string"" />" &
                                "              <xs:element name=""ScalePrecision"" type=""xs:unsignedByte"" />" &
                                "              <xs:element name=""ParentSerialColumn"" type=""xs:string"" default="""" />" &
                                "              <xs:element name=""ParentModelColumn"" type=""xs:string"" default="""" />" &
                                "              <xs:element name=""Series"">" &
                                "                <xs:complexType>" &
                                "                  <xs:sequence>" &
                                "                    <xs:element minOccurs=""0"" name=""SeriesName"" type=""xs:string"" />" &
                                "                    <xs:element name=""AutoScaleX"" type=""xs:boolean"" />" &
                                "                    <xs:element name=""AutoScaleY"" type=""xs:boolean"" />" &
                                "                    <xs:element name=""Color"" type=""xs:int"" />" &
                                "                    <xs:element name=""PointSize"" type=""xs:int"" />" &
                                "                    <xs:element name=""LineSize"" type=""xs:unsignedByte"" />" &
                                "                    <xs:element name=""ConnectPoints"" type=""xs:boolean"" />" &
                                "                    <xs:element name=""YScaleMax"" type=""xs:int"" />" &
                                "                    <xs:element name=""YScaleMin"" type=""xs:int"" />" &
                                "                    <xs:element name=""XScaleMax"" type=""xs:int"" />" &
                                "                    <xs:element name=""XScaleMin"" type=""xs:int"" />" &
                                "                    <xs:element name=""PlotYAxis"" type=""xs:boolean"" />" &
                                "                    <xs:element name=""YAxisAlignment"" type=""xs:unsignedByte"" />" &
                                "                    <xs:element name=""XScaleLogarithmic"" type=""xs:boolean"" />" &
                                "                    <xs:element name=""YScaleLogarithmic"" type=""xs:boolean"" />" &
                                "                    <xs:element name=""FontFamily"" type=""xs:string"" />" &
                                "                    <xs:element name=""FontSize"" type=""xs:unsignedByte"" />" &
                                "                    <xs:element name=""FontStyle"" type=""xs:unsignedByte"" />" &
                                "                    <xs:element name=""XCol"" type=""xs:string"" />" &
                                "                    <xs:element name=""YCol"" type=""xs:string"" />" &
                                "                    <xs:element name=""SortCol"" type=""xs:string"" />" &
                                "                    <xs:element name=""SortDir"" type=""xs:string"" />" &
                                "                    <xs:element minOccurs=""0"" name=""YLabelText"" type=""xs:string"" />" &
                                "                    <xs:element minOccurs=""0"" name=""XLabelText"" type=""xs:string"" />" &
                                "                    <xs:element minOccurs=""0"" name=""DisableYScale"" type=""xs:boolean"" />" &
                                "                    <xs:element minOccurs=""0"" name=""DisableXScale"" type=""xs:boolean"" />" &
                                "                    <xs:element minOccurs=""0"" name=""YScaleLabelPosition"" type=""xs:int"" />" &
                                "                    <xs:element minOccurs=""0"" name=""XScaleLabelPosition"" type=""xs:int"" />" &
                                "                    <xs:element minOccurs=""0"" name=""YLabelPosition"" type=""xs:int"" />" &
                                "                    <xs:element minOccurs=""0"" name=""XLabelPosition"" type=""xs:int"" />" &
                                "                  </xs:sequence>" &
                                "                </xs:complexType>" &
                                "              </xs:element>" &
                                "            </xs:sequence>" &
                                "          </xs:complexType>" &
                                "        </xs:element>" &
                                "      </xs:sequence>" &
                                "    </xs:complexType>" &
                                "  </xs:element>" &
                                "</xs:schema>"))
                            dsOptions.ReadXml(sOptionsPath)
                            ChildTableOptions.SaveChildTableOptions(rel.ChildTable, sLayoutFilePath, dsOptions)
                            dsOptions = ChildTableOptions.LoadChildTableOptions(rel.ChildTable, sLayoutFilePath)
                            If dsOptions IsNot Nothing AndAlso dsOptions.Tables.Contains("GraphOptions") AndAlso dsOptions.Tables("GraphOptions").Rows.Count > 0 Then bDoGraph = True
                        Catch ex As Exception
                        End Try
                    End If

                    If bDoGraph Then
                        Try
                            ' Rows are ordered by the first series' sort column and direction.
                            ' Example: SortCol "Time" with SortDir "ASC" gives the sort expression
                            ' "Time ASC".
                            Dim drGraphRows() As DataRow = dsChild.Tables(0).Select("", dsOptions.Tables("Series").Rows(0).Item("SortCol") & " " & dsOptions.Tables("Series").Rows(0).Item("SortDir"))
                            dgOutput.Dispatcher.Invoke(Sub()
                                                           ' The three lists are appended together so one index
                                                           ' refers to the same graph in Rows, Options and
                                                           ' StreamSampleGraphs. CopyToCells relies on this
                                                           ' when it maps a clicked image back to its data.
                                                           myDetailDisplay.Rows.Add(drGraphRows)
                                                           myDetailDisplay.Options.Add(dsOptions)
                                                           myDetailDisplay.StreamSampleGraphs.Add(CreateGraph(drGraphRows, dsOptions, drParent))
                                                       End Sub)
                        Catch ex As Exception
                            MsgBox(String.Format("Could not create graph for '{0}': {1}", rel.ChildTable, ex.Message))
                        End Try
                    End If
                End If
            Catch ex As Exception
                MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace)
            End Try
        Next

        'Unit reports
        Try
            ' Unit reports are offered only when the table has a SerialField and at least one file
            ' template has AvailableAsUnitReport equal to True. A DBNull there does not match.
            Dim bAnyUnitReport As Boolean = False
            If dsFileTemplates IsNot Nothing AndAlso dsFileTemplates.Tables.Contains("FileTemplate") AndAlso dsFileTemplates.Tables("FileTemplate").Columns.Contains("AvailableAsUnitReport") Then
                If (From temp As DataRow In dsFileTemplates.Tables("FileTemplate").Rows Select temp Where temp("AvailableAsUnitReport").Equals(True)).ToArray.Count > 0 Then bAnyUnitReport = True
            End If

            If Not String.IsNullOrEmpty(CurrentTable.SerialField) AndAlso bAnyUnitReport Then
                myDetailDisplay.UnitReportVisibility = Windows.Visibility.Visible
                Dim urOpener As New Action(Of Object)(AddressOf ViewUnitReport)
                Dim dsDirectory As New DataSet
                ' Lists the engine folder AllFileTemplates\<serial> for the parent row's serial
                ' value.
                ReadBeltadorEngineXML(dsDirectory, sDSEHost, CInt(sDSEPort), String.Format("GET /GetDirectory?PATH=%%SPECIAL::CONFIGURATIONDATAPATH%%AllFileTemplates\{0}", drParent(CurrentTable.SerialField)), 0)
                ' Equals with the string "1" matches only when ResponseStatus holds that string.
                ' The data set gets no schema here before the read.
                If dsDirectory.Tables.Contains("Response") AndAlso dsDirectory.Tables("Response").Rows.Count > 0 AndAlso dsDirectory.Tables("Response").Rows(0).Item("ResponseStatus").Equals("1") Then
                    Dim colFiles As BeltadorFileCollection = DeserializeFromBase64(dsDirectory.Tables("Response").Rows(0).Item("ObjectData"))
                    For Each f As BeltaDorFile In colFiles
                        Dim urmd As New AlveZa.Global.Models.UnitReportMetaData
                        urmd.FileName = f.Name
                        urmd.CreationDate = f.CreationTime
                        urmd.ReportSerial = drParent(CurrentTable.SerialField)
                        urmd.EnginePath = String.Format("%%SPECIAL::CONFIGURATIONDATAPATH%%AllFileTemplates\{0}\{1}", drParent(CurrentTable.SerialField), f.Name)
                        ' Each report carries its own RelayCommand bound to ViewUnitReport, which
                        ' receives the metadata object as its parameter.
                        urmd.ViewCommand = New RelayCommand(urOpener)
                        myDetailDisplay.UnitReports.Add(urmd)
                    Next
                End If
            Else
                myDetailDisplay.UnitReportVisibility = Windows.Visibility.Collapsed
            End If
        Catch ex As Exception
        End Try

        Try
            ' File upload links are gathered in their own Try, so a failure there still lets the
            ' details be stored below.
            GetFileUploadChildDetails(drParent, myDetailDisplay)
        Catch ex As Exception
            MsgBox(String.Format("Issue with File Upload Item Retreival: {0} ", ex.Message))
        End Try

        Try
            dgOutput.Dispatcher.Invoke(Sub()
                                           ' The DetailDisplayItem column is added to the parent
                                           ' DataTable only once. A non-null value marks the row
                                           ' as loaded, which SetRowDetails checks to avoid
                                           ' reloading. PrintImage, CopyToCells and
                                           ' RefreshChildData read it back.
                                           If Not drParent.Table.Columns.Contains("SystemDetailsGeneratedForViewing") Then drParent.Table.Columns.Add("SystemDetailsGeneratedForViewing", GetType(DetailDisplayItem))
                                           drParent("SystemDetailsGeneratedForViewing") = myDetailDisplay
                                       End Sub)
            MyProgressBar.Dispatcher.Invoke(Sub()
                                                MyProgressBar.Value = MyProgressBar.Maximum
                                                MyProgressText.Text = ""
                                            End Sub)
            dgOutput.Dispatcher.Invoke(Sub()
                                           ' Refreshing the grid's items makes the row-details
                                           ' template re-bind to the newly stored item.
                                           dgOutput.Items.Refresh()
                                       End Sub)
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace)
        End Try

        Try
            ' Runs last, after GetSystemStuff has filled the end-of-cycle screen bytes. Failures
            ' are ignored.
            dgOutput.Dispatcher.Invoke(Sub() myDetailDisplay.CompileEndOfCycleScreensToBMS())
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Loads the cycle row and the printed items tied to this circuit and to its cycle, then the
    ''' circuit's end-of-cycle screenshots. The three engine queries match the three extra progress
    ''' steps set in ResetProgressBar.
    ''' </summary>
    Private Sub GetSystemStuff(drCircuit As DataRow, ByRef diDisplayItem As DetailDisplayItem)
        Dim critCycle As New CriterionCollection
        critCycle.Add(New Criterion(myTables("Cycle").Fields("Cycle_ID"), Criterion.CompareType.Equal, drCircuit("Cycle_ID"), Nothing))
        ' The criteria collection is serialized to base64 and URI-escaped before it goes into the
        ' query string, as in every GetData command this control builds.
        Dim sCycleCommand As String = "http://" & sDSEHost & ":" & sDSEPort & "/GetData?Table=Cycle&SortField=&SortDirection=ASC&RowsPerPage=-1&PageNumber=0&Criteria=" & Uri.EscapeDataString(SerializeToBase64(critCycle))

        Dim critCircuitPrinted As New CriterionCollection
        ' Printed items are selected by a Source kind and a Source_ID. Circuit items use "Circuit"
        ' with the circuit's Circuit_ID, and cycle items below use "Cycle" with its Cycle_ID.
        critCircuitPrinted.Add(New Criterion(myTables("PrintedItem").Fields("Source"), Criterion.CompareType.Equal, "Circuit", Nothing))
        critCircuitPrinted.Add(New Criterion(myTables("PrintedItem").Fields("Source_ID"), Criterion.CompareType.Equal, drCircuit("Circuit_ID"), Nothing))
        Dim sCircuitPrintedCommand As String = "http://" & sDSEHost & ":" & sDSEPort & "/GetData?Table=PrintedItem&SortField=&SortDirection=ASC&RowsPerPage=-1&PageNumber=0&Criteria=" & Uri.EscapeDataString(SerializeToBase64(critCircuitPrinted))

        Dim critCyclePrinted As New CriterionCollection
        critCyclePrinted.Add(New Criterion(myTables("PrintedItem").Fields("Source"), Criterion.CompareType.Equal, "Cycle", Nothing))
        critCyclePrinted.Add(New Criterion(myTables("PrintedItem").Fields("Source_ID"), Criterion.CompareType.Equal, drCircuit("Cycle_ID"), Nothing))
        Dim sCyclePrintedCommand As String = "http://" & sDSEHost & ":" & sDSEPort & "/GetData?Table=PrintedItem&SortField=&SortDirection=ASC&RowsPerPage=-1&PageNumber=0&Criteria=" & Uri.EscapeDataString(SerializeToBase64(critCyclePrinted))

        Dim dsCycle As DataSet = GetTableDataFromDataservEngine(sCycleCommand)
        MyProgressBar.Dispatcher.Invoke(New Action(AddressOf IncrementProgressBar))
        Dim dsCircuitPrinted As DataSet = GetTableDataFromDataservEngine(sCircuitPrintedCommand)
        MyProgressBar.Dispatcher.Invoke(New Action(AddressOf IncrementProgressBar))
        Dim dsCyclePrinted As DataSet = GetTableDataFromDataservEngine(sCyclePrintedCommand)
        MyProgressBar.Dispatcher.Invoke(New Action(AddressOf IncrementProgressBar))

        ' Reads row 0 of the cycle result. An empty result throws, which the caller's per-relation
        ' handler reports.
        If Not dsCycle.Tables(0).Rows(0).Item("CloseDate") Is DBNull.Value Then diDisplayItem.CycleCloseDate = dsCycle.Tables(0).Rows(0).Item("CloseDate")
        If Not dsCycle.Tables(0).Rows(0).Item("InsertDate") Is DBNull.Value Then diDisplayItem.CycleInsertDate = dsCycle.Tables(0).Rows(0).Item("InsertDate")
        diDisplayItem.ScanItems = DeserializeFromBase64(CStr(dsCycle.Tables(0).Rows(0).Item("ScanItems")))

        ' Both loops append to PrintedItemsCircuit. PrintImage later finds a printed item by the
        ' index of its image in CircuitPrintedImages.
        For Each drPrinted As DataRow In dsCircuitPrinted.Tables(0).Rows
            diDisplayItem.PrintedItemsCircuit.Add(DeserializeCompressedObjectFromBase64(CStr(drPrinted("SourceData"))))
        Next

        For Each drPrinted As DataRow In dsCyclePrinted.Tables(0).Rows
            diDisplayItem.PrintedItemsCircuit.Add(DeserializeCompressedObjectFromBase64(CStr(drPrinted("SourceData"))))
        Next

        'End of cycle screen captures
        Try
            Dim dsScreens As New DataSet
            ' Lists the engine folder ScreenRequests\<Circuit_ID>. Only names ending in "png",
            ' compared case-sensitively, are kept, and any failure leaves the list as it was.
            ReadBeltadorEngineXML(dsScreens, String.Format("http://{0}:{1}/GetDirectory?PATH=%%SPECIAL::CONFIGURATIONDATAPATH%%ScreenRequests\{2}", sDSEHost, sDSEPort, drCircuit("Circuit_ID")))
            If dsScreens.Tables.Contains("Response") AndAlso dsScreens.Tables("Response").Rows.Count > 0 AndAlso dsScreens.Tables("Response").Rows(0).Item("ResponseStatus").Equals("1") Then
                Dim colFiles As BeltadorFileCollection = DeserializeFromBase64(CStr(dsScreens.Tables("Response").Rows(0).Item("ObjectData")))
                For Each f As BeltaDorFile In colFiles
                    If f.Name.EndsWith("png") Then diDisplayItem.EndofCycleScreenBytes.Add(f.FileBytes)
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Builds one Equal criterion per relation field pair, using the child table's field definition
    ''' and the parent row's value. Example: ParentField Circuit_ID and ChildField Circuit_ID with a
    ''' parent value of 42 select child rows whose Circuit_ID is 42.
    ''' </summary>
    Private Function GetChildData(myRelation As Relation, drParent As DataRow) As DataSet
        Dim crit As New CriterionCollection
        For i As Integer = 0 To myRelation.RelationFields.Count - 1
            Dim crField As Field = myTables(myRelation.ChildTable).Fields(myRelation.RelationFields(i).ChildField)
            Dim oValue As Object = drParent(myRelation.RelationFields(i).ParentField)
            crit.Add(New Criterion(crField, Criterion.CompareType.Equal, oValue, Nothing))
        Next
        Return GetTableDataFromDataservEngine("http://" & sDSEHost & ":" & sDSEPort & "/GetData?Table=" & myRelation.ChildTable & "&SortField=&SortDirection=ASC&RowsPerPage=-1&PageNumber=0&Criteria=" & Uri.EscapeDataString(SerializeToBase64(crit)))
    End Function

    ''' <summary>
    ''' Options with a Series table use the multi-series format: the first table's first row holds
    ''' the graph settings, and Series rows are linked to it by GraphOptions_Id. Otherwise the
    ''' single-row layout goes to CreateGraph_Legacy.
    ''' </summary>
    Private Function CreateGraph(dsGraphRows() As DataRow, dsGraphOptions As DataSet, parentRow As DataRow) As BitmapSource
        Dim bmGraph As BitmapSource
        If dsGraphOptions.Tables.Contains("Series") Then
            Dim drOptions As DataRow = dsGraphOptions.Tables(0).Rows(0)
            Dim myGraph As New TorveTro.BeltadorGraph
            myGraph.EnableLegend = True
            myGraph.Size = New System.Drawing.Size(drOptions("Width"), drOptions("Height"))
            myGraph.ScalePrecision = drOptions("ScalePrecision")
            myGraph.GraphLabel = drOptions("GraphLabel")

            Dim sSerial As String = ""
            Dim sModel As String = ""
            ' The watermark uses the parent row only when the option names a column that exists
            ' there and both values are non-null. Example: serial "A12" with no model gives
            ' "Serial: A12 | Model: ".
            If drOptions.Table.Columns.Contains("ParentSerialColumn") AndAlso Not IsDBNull(drOptions("ParentSerialColumn")) AndAlso parentRow.Table.Columns.Contains(drOptions("ParentSerialColumn")) Then
                If Not IsDBNull(parentRow(drOptions("ParentSerialColumn"))) Then sSerial = parentRow(drOptions("ParentSerialColumn"))
            End If
            If drOptions.Table.Columns.Contains("ParentModelColumn") AndAlso Not IsDBNull(drOptions("ParentModelColumn")) AndAlso parentRow.Table.Columns.Contains(drOptions("ParentModelColumn")) Then
                If Not IsDBNull(parentRow(drOptions("ParentModelColumn"))) Then sModel = parentRow(drOptions("ParentModelColumn"))
            End If
            If Not String.IsNullOrEmpty(sSerial) OrElse Not String.IsNullOrEmpty(sModel) Then
                myGraph.WatermarkText = String.Format("Serial: {0} | Model: {1}", sSerial, sModel)
            End If

            ' Each series is added to the graph before its points are set.
            For Each drSeries As DataRow In dsGraphOptions.Tables("Series").Select("GraphOptions_Id=" & drOptions("GraphOptions_Id"))
                Dim mySeries As New TorveTro.BeltadorGraphSeries
                mySeries.AutoScaleX = drSeries("AutoScaleX")
                mySeries.AutoScaleY = drSeries("AutoScaleY")
                mySeries.Color = System.Drawing.Color.FromArgb(drSeries("Color"))
                mySeries.PointSize = drSeries("PointSize")
                mySeries.LineSize = drSeries("LineSize")
                mySeries.ConnectPoints = drSeries("ConnectPoints")
                mySeries.YScaleLogarithmic = drSeries("YScaleLogarithmic")
                mySeries.XScaleLogarithmic = drSeries("XScaleLogarithmic")
                ' Explicit scale limits are copied only when auto-scaling is off for that axis.
                If Not drSeries("AutoScaleY") Then
                    mySeries.YScaleMax = drSeries("YScaleMax")
                    mySeries.YScaleMin = drSeries("YScaleMin")
                End If
                If Not drSeries("AutoScaleX") Then
                    mySeries.XScaleMax = drSeries("XScaleMax")
                    mySeries.XScaleMin = drSeries("XScaleMin")
                End If
                ' "Time" and "Vacuum" are the default axis labels, replaced below when the
                ' optional label columns hold values. ConnectPoints ends up True whatever the
                ' column held.
                mySeries.XLabelText = "Time"
                mySeries.YLabelText = "Vacuum"
                ' FontStyle is stored as a byte and cast to the System.Drawing.FontStyle flags.
                mySeries.Font = New System.Drawing.Font(drSeries("FontFamily").ToString, CSng(drSeries("FontSize")), CType(drSeries("FontStyle"), System.Drawing.FontStyle))
                mySeries.ConnectPoints = True
                If drSeries.Table.Columns.Contains("YLabelText") AndAlso Not IsDBNull(drSeries("YLabelText")) Then mySeries.YLabelText = drSeries("YLabelText")
                If drSeries.Table.Columns.Contains("XLabelText") AndAlso Not IsDBNull(drSeries("XLabelText")) Then mySeries.XLabelText = drSeries("XLabelText")
                If drSeries.Table.Columns.Contains("DisableYScale") AndAlso Not IsDBNull(drSeries("DisableYScale")) Then mySeries.DisableYScaleLabels = drSeries("DisableYScale")
                If drSeries.Table.Columns.Contains("DisableXScale") AndAlso Not IsDBNull(drSeries("DisableXScale")) Then mySeries.DisableXScaleLabels = drSeries("DisableXScale")
                If drSeries.Table.Columns.Contains("YScaleLabelPosition") AndAlso Not IsDBNull(drSeries("YScaleLabelPosition")) Then mySeries.YScaleLabelPosition = CType(drSeries("YScaleLabelPosition"), TorveTro.BeltadorGraphSeries.LabelPostion)
                If drSeries.Table.Columns.Contains("XScaleLabelPosition") AndAlso Not IsDBNull(drSeries("XScaleLabelPosition")) Then mySeries.XScaleLabelPosition = CType(drSeries("XScaleLabelPosition"), TorveTro.BeltadorGraphSeries.LabelPostion)
                If drSeries.Table.Columns.Contains("YLabelPosition") AndAlso Not IsDBNull(drSeries("YLabelPosition")) Then mySeries.YLabelPosition = CType(drSeries("YLabelPosition"), TorveTro.BeltadorGraphSeries.LabelPostion)
                If drSeries.Table.Columns.Contains("XLabelPosition") AndAlso Not IsDBNull(drSeries("XLabelPosition")) Then mySeries.XLabelPostion = CType(drSeries("XLabelPosition"), TorveTro.BeltadorGraphSeries.LabelPostion)
                If drSeries.Table.Columns.Contains("SeriesName") AndAlso Not IsDBNull(drSeries("SeriesName")) Then mySeries.Name = drSeries("SeriesName")
                myGraph.AddSeries(mySeries)

                Dim lstY As New List(Of Double)
                Dim lstX As New List(Of Double)
                ' Every row supplies a point to every series, read from that series' XCol and
                ' YCol. A null or non-numeric cell throws, and the caller reports it as a failed
                ' graph for that child table.
                For Each drPoint As DataRow In dsGraphRows
                    Dim dX As Double = drPoint(drSeries("XCol"))
                    Dim dY As Double = drPoint(drSeries("YCol"))
                    lstX.Add(dX)
                    lstY.Add(dY)
                Next
                mySeries.SetPoints(lstX, lstY)
            Next
            myGraph.ForcedRedraw()
            ' The graph renders to a System.Drawing bitmap, which is converted to a WPF
            ' BitmapSource for display.
            bmGraph = ConvertBitmapToBitmapSource(myGraph.GetImage(True))
        Else
            bmGraph = CreateGraph_Legacy(dsGraphRows, dsGraphOptions)
        End If
        Return bmGraph
    End Function

    ''' <summary>
    ''' Older options format: a single row holds both graph and series settings, and the graph gets
    ''' exactly one series.
    ''' </summary>
    Private Function CreateGraph_Legacy(dsGraphRows() As DataRow, dsGraphOptions As DataSet) As BitmapSource
        Dim drOptions As DataRow = dsGraphOptions.Tables(0).Rows(0)
        Dim myGraph As New TorveTro.BeltadorGraph
        Dim mySeries As New TorveTro.BeltadorGraphSeries
        With drOptions
            mySeries.AutoScaleX = .Item("AutoScaleX")
            mySeries.AutoScaleY = .Item("AutoScaleY")
            myGraph.ScalePrecision = .Item("ScalePrecision")
            myGraph.GraphLabel = .Item("GraphLabel")
            myGraph.AddSeries(mySeries)
            For Each drPoint As DataRow In dsGraphRows
                Dim dX As Double = drPoint(.Item("XCol"))
                Dim dY As Double = drPoint(.Item("YCol"))
                mySeries.Add(dX, dY)
            Next
            mySeries.Color = System.Drawing.Color.FromArgb(.Item("Color"))
            mySeries.PointSize = .Item("PointSize")
            mySeries.LineSize = .Item("LineSize")
            mySeries.ConnectPoints = .Item("ConnectPoints")
            mySeries.YScaleLogarithmic = .Item("YScaleLogarithmic")
            mySeries.XScaleLogarithmic = .Item("XScaleLogarithmic")
            If Not .Item("AutoScaleY") Then
                mySeries.YScaleMax = .Item("YScaleMax")
                mySeries.YScaleMin = .Item("YScaleMin")
            End If
            If Not .Item("AutoScaleX") Then
                mySeries.XScaleMax = .Item("XScaleMax")
                mySeries.XScaleMin = .Item("XScaleMin")
            End If
            mySeries.XLabelText = "Time"
            mySeries.YLabelText = "Vacuum"
            mySeries.Font = New System.Drawing.Font(.Item("FontFamily").ToString, CSng(.Item("FontSize")), DirectCast(.Item("FontStyle"), System.Drawing.FontStyle))
            mySeries.ConnectPoints = True
            myGraph.Size = New System.Drawing.Size(.Item("Width"), .Item("Height"))
        End With
        Return ConvertBitmapToBitmapSource(myGraph.GetImage(True))
    End Function

    ''' <summary>
    ''' Runs on a pool thread and reads the sort combos through the dispatcher. An empty direction
    ''' tag sends an empty SortField with ASC.
    ''' </summary>
    Private Sub GetDataFromDSE()
        Dim sCommand As String = "http://" & sDSEHost & ":" & sDSEPort & "/GetData?Table=" & myCurrentTable.Name
        Dim sSortDirection As String = ""
        Me.Dispatcher.Invoke(Sub()
                                 sSortDirection = DirectCast(cboSortDirection.SelectedItem, ComboBoxItem).Tag.ToString
                             End Sub)
        If sSortDirection = "" Then
            sCommand &= "&SortField=&SortDirection=ASC"
        Else
            Me.Dispatcher.Invoke(Sub()
                                     sCommand &= "&SortField=" & DirectCast(cboSort.SelectedValue, Field).Name & "&SortDirection=" & sSortDirection
                                 End Sub)
        End If
        ' The Criteria parameter is left out when the table has no criteria.
        If myCriteria(myCurrentTable.Name).Count > 0 Then
            sCommand &= "&Criteria=" & Uri.EscapeDataString(SerializeToBase64(myCriteria(myCurrentTable.Name)))
        End If
        sCommand &= "&RowsPerPage=-1&PageNumber=0"

        Try
            ' Writes the last command to GetDataCommand.txt in the current working directory. A
            ' failed write is ignored.
            File.WriteAllText("GetDataCommand.txt", sCommand)
        Catch ex As Exception
        End Try

        Dim dsData As DataSet = GetTableDataFromDataservEngine(sCommand)
        ' When nothing comes back, the grid keeps its previous data and myLoadedTable is not
        ' changed.
        If dsData IsNot Nothing Then SetGridData(dsData)
    End Sub

    ''' <summary>
    ''' Offline counterpart of GetDataFromDSE. It turns the criteria into a filter for the cached
    ''' table, passes the direction tag as the Select sort expression, and copies the matching rows
    ''' into a new data set.
    ''' </summary>
    Private Sub GeteDataFromCache()
        Dim sSortDirection As String = ""
        Dim sWhere As String = ""
        Me.Dispatcher.Invoke(Sub()
                                 sSortDirection = DirectCast(cboSortDirection.SelectedItem, ComboBoxItem).Tag.ToString
                             End Sub)
        If myCriteria(myCurrentTable.Name).Count > 0 Then
            sWhere = DataGlobals.BuildWhereClause(myCriteria(myCurrentTable.Name), Table.DataStoreType.XML)
        End If

        Dim dsCache As New DataSet
        Dim drRows() As DataRow = sysOfflineSystem.SystemData(myCurrentTable.Name).DataSet.Tables(myCurrentTable.Name).Select(sWhere, sSortDirection)
        ' With no matching rows the new data set gets no table, and SetGridData then looks up a
        ' table that does not exist.
        If drRows.Length > 0 Then
            dsCache.Tables.Add(drRows(0).Table.Clone)
            For Each drRow As DataRow In drRows
                dsCache.Tables(myCurrentTable.Name).ImportRow(drRow)
            Next
        End If
        SetGridData(dsCache)
    End Sub

    ''' <summary>
    ''' Waits for FillTableView, checking once a second with no time limit, so it must not run on
    ''' the UI thread. It then selects the named table, replaces that table's criteria with crit and
    ''' starts a load.
    ''' </summary>
    Public Sub ApplyDefaultCriteria(crit As CriterionCollection, sTable As String)
        Try
            While tvTables.Items.Count = 0
                Thread.Sleep(1000)
            End While
            For i As Integer = 0 To tvTables.Items.Count - 1
                If DirectCast(tvTables.Items(i), Table).Name = sTable Then
                    ' The container is Nothing when the tree has not generated it yet. The table
                    ' is then not selected, but the criteria are still stored, and LoadData loads
                    ' whatever myCurrentTable holds.
                    Dim tviTable As TreeViewItem = TryCast(tvTables.ItemContainerGenerator.ContainerFromItem(tvTables.Items(i)), TreeViewItem)
                    Me.Dispatcher.Invoke(Sub()
                                             If tviTable IsNot Nothing Then tviTable.IsSelected = True
                                         End Sub)
                    If myCriteria.ContainsKey(sTable) Then
                        myCriteria(sTable) = crit
                    Else
                        myCriteria.Add(sTable, crit)
                    End If
                    Me.Dispatcher.Invoke(Sub()
                                             lstCriteria.ItemsSource = myCriteria(sTable)
                                             lstCriteria.Items.Refresh()
                                             LoadData(Nothing, Nothing)
                                         End Sub)
                    Exit For
                End If
            Next
        Catch ex As Exception
            MsgBox(String.Format("Error applying default criteria: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Adds lookup display columns and local-time columns, then binds the table named by
    ''' DatabaseName to the grid. bIgnoreChanges is set first, so the columns generated by the new
    ''' DataContext are not counted as layout edits, and bGridDirty is cleared for the fresh grid.
    ''' </summary>
    Private Sub SetGridData(dsOutputDataFromBeltador As DataSet)
        AddIDLookups(dsOutputDataFromBeltador, myCurrentTable.Name, myCurrentTable.DatabaseName)
        ToLocalTime(dsOutputDataFromBeltador, myCurrentTable)
        bIgnoreChanges = True
        myLoadedTable = myCurrentTable
        Me.Dispatcher.Invoke(Sub()
                                 ' Dispatcher processing is suspended while the DataContext is
                                 ' swapped and is resumed when the Using block ends.
                                 Using dpd As DispatcherProcessingDisabled = Me.Dispatcher.DisableProcessing()
                                     dgOutput.DataContext = dsOutputDataFromBeltador.Tables(myCurrentTable.DatabaseName).DefaultView
                                 End Using
                             End Sub)
        bGridDirty = False
    End Sub

    ''' <summary>
    ''' True when any sampling has an output mapping whose destination table has this name. The loop
    ''' stops at the first match.
    ''' </summary>
    Private Function IsSampling(sTableName As String) As Boolean
        Dim bIsSampling As Boolean = False
        For Each ss As MelmeRel.BeltadorSample In mySamplings
            If ss.OutputMappings.Cast(Of OutputMapping).Any(Function(OM) OM.DestinationTable.Name = sTableName) Then bIsSampling = True
            If bIsSampling Then Exit For
        Next
        Return bIsSampling
    End Function

    ''' <summary>
    ''' Shows the loading adorner and fetches rows on a pool thread. Back on the UI thread it
    ''' applies the saved layout and hides the adorner, then saves the grid layout three seconds
    ''' later. Each lambda reads myCurrentTable when it runs, not when it was queued.
    ''' </summary>
    Private Sub LoadData(sender As Object, e As RoutedEventArgs)
        If myCurrentTable Is Nothing Then Exit Sub

        AdornedLoader.IsAdornerVisible = True

        ThreadPool.QueueUserWorkItem(Sub()
                                         GetDataFromDSE()
                                         Me.Dispatcher.Invoke(Sub()
                                                                  Try
                                                                      ' The data set returned by LoadGridOptionsDataset is
                                                                      ' not used. LoadGridOptions on the next line applies
                                                                      ' the layout.
                                                                      DataGridOptions.LoadGridOptionsDataset(dgOutput, myCurrentTable.Name, sLayoutFilePath)
                                                                      DataGridOptions.LoadGridOptions(dgOutput, myCurrentTable.Name, sLayoutFilePath)
                                                                  Catch ex As Exception
                                                                      MsgBox("Error applying data grid options: " & ex.Message & vbCrLf & ex.StackTrace)
                                                                  End Try
                                                                  AdornedLoader.IsAdornerVisible = False
                                                                  ThreadPool.QueueUserWorkItem(Sub()
                                                                                                   Thread.Sleep(3000)
                                                                                                   Me.Dispatcher.Invoke(Sub()
                                                                                                                            DataGridOptions.SaveGridOptions(dgOutput, myCurrentTable.Name, sLayoutFilePath)
                                                                                                                        End Sub)
                                                                                               End Sub)
                                                              End Sub)
                                     End Sub)
    End Sub

    Private Sub LoadChildData(myDisplayItem As DetailDisplayItem)

        ' Dispatcher.Invoke returns the value of the Func, so a worker thread can check that
        ' exactly one row is selected.
        If dgOutput.Dispatcher.Invoke(New Func(Of Integer)(AddressOf GetCount)) <> 1 Then Exit Sub

        Dim drv As DataRowView = dgOutput.Dispatcher.Invoke(New Func(Of DataRowView)(AddressOf GetItem))
        Call GetAllChildData(drv, myDisplayItem)
    End Sub


    ''' <summary>
    ''' Refreshes the file upload information for the table if the table shows a nested datagrid that has file upload
    ''' </summary>
    Public Sub RefreshChildData()
        Dim dr As DataRow = dgOutput.Dispatcher.Invoke(New Func(Of DataRowView)(AddressOf GetItem)).Row
        Dim dm As DetailDisplayItem = dr.Item("SystemDetailsGeneratedForViewing")
        GetFileUploadChildDetails(dr, dm)
    End Sub

    ''' <summary>
    ''' The relation comes from the DataContext of the TextBlock the context menu opened on. Without
    ''' saved options the user is asked whether to use a graph. With saved options, a first table
    ''' named GraphOptions (in any case) means graph, and anything else opens no dialog.
    ''' </summary>
    Private Sub ConfigureChildTableOptions(sender As Object, e As RoutedEventArgs)
        Dim bDoGraph As Boolean = False

        Dim rel As Relation = DirectCast(DirectCast(DirectCast(DirectCast(sender, MenuItem).Parent, ContextMenu).PlacementTarget, TextBlock).DataContext, Relation)
        Dim sChildTable As String = rel.ChildTable

        Dim myOptions As DataSet = ChildTableOptions.LoadChildTableOptions(sChildTable, sLayoutFilePath)

        If myOptions Is Nothing Then
            If MessageBox.Show("Would you like to view this table as a graph?", "Table Options", MessageBoxButton.YesNo, MessageBoxImage.Question) = MessageBoxResult.Yes Then bDoGraph = True
        Else
            If myOptions.Tables(0).TableName.ToUpper = "GRAPHOPTIONS" Then bDoGraph = True
        End If

        If bDoGraph Then
            Dim GraphSetup As New ChildTableGraphSetup
            GraphSetup.DisplayDialog(myOptions, myTables(sChildTable))

            If GraphSetup.DialogResult Then
                ' Options are saved only when the graph setup dialog returns True.
                ChildTableOptions.SaveChildTableOptions(sChildTable, sLayoutFilePath, GraphSetup.GraphSetup)
            End If
        End If
    End Sub

    Private Sub chkDo_UncheckedChecked(sender As Object, e As RoutedEventArgs) Handles chkDo.Unchecked

        ' Unchecking hides row details. With chkDo checked, details show for the selected row and
        ' SetRowDetails loads them.
        Me.dgOutput.RowDetailsVisibilityMode = DataGridRowDetailsVisibilityMode.Collapsed
    End Sub

    Private Sub chkDo_Checked(sender As Object, e As RoutedEventArgs) Handles chkDo.Checked
        Me.dgOutput.RowDetailsVisibilityMode = DataGridRowDetailsVisibilityMode.VisibleWhenSelected
    End Sub

    ''' <summary>
    ''' Creates a new DetailDisplayItem per selection change. Loading starts only when exactly one
    ''' row is selected and that row has no stored item yet.
    ''' </summary>
    Private Sub SetRowDetails(sender As Object, e As SelectionChangedEventArgs)
        Dim myDisplayItem As New DetailDisplayItem
        If chkDo.IsChecked Then
            Dim bDoUpdate As Boolean = False
            If dgOutput.SelectedItems.Count = 1 Then
                If DirectCast(dgOutput.SelectedItem, DataRowView).Row.Table.Columns.Contains("SystemDetailsGeneratedForViewing") Then
                    'The table has already been generated.  No need to reload right now
                    If DirectCast(dgOutput.SelectedItem, DataRowView).Row.Item("SystemDetailsGeneratedForViewing") Is DBNull.Value Then bDoUpdate = True
                Else
                    bDoUpdate = True
                End If
            End If
            'Start a thread so that the UI is responsive
            If bDoUpdate Then ThreadPool.QueueUserWorkItem(Sub(o As Object) LoadChildData(o), myDisplayItem)
        End If
    End Sub

    ''' <summary>
    ''' Finds which row's circuit printed image was clicked by comparing references across every
    ''' row's stored details. The printed item at the same index in PrintedItemsCircuit is printed,
    ''' and scanning continues after a match.
    ''' </summary>
    Private Sub PrintImage(sender As Object, e As RoutedEventArgs)
        Dim bm As BitmapSource = DirectCast(DirectCast(DirectCast(DirectCast(sender, MenuItem).Parent, ContextMenu).PlacementTarget, Image).DataContext, BitmapSource)
        For Each drv As DataRowView In dgOutput.Items
            Dim dr As DataRow = drv.Row
            If Not dr("SystemDetailsGeneratedForViewing") Is DBNull.Value Then
                Dim myItem As DetailDisplayItem = DirectCast(dr("SystemDetailsGeneratedForViewing"), DetailDisplayItem)
                For io As Integer = 0 To myItem.CircuitPrintedImages.Count - 1
                    If myItem.CircuitPrintedImages(io) Is bm Then
                        'We have found which circuit the image exists in
                        Dim pi As TorveTro.DatabasePrintedItem = myItem.PrintedItemsCircuit(io)
                        Dim PrintMan As New TorveTro.BeltadorPrintManager(pi.Link, pi.Layout, pi.Mapping)
                        Try
                            PrintMan.Print()
                        Catch ex As Exception
                            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
                        End Try
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' The WPF image is converted to a System.Drawing bitmap before being put on the clipboard.
    ''' </summary>
    Private Sub CopyImageToClipboard(sender As Object, e As RoutedEventArgs)
        Dim imgSender As Image = DirectCast(DirectCast(DirectCast(sender, MenuItem).Parent, ContextMenu).PlacementTarget, Image)
        Clipboard.SetDataObject(ConvertBitmapSourceToBitmap(DirectCast(imgSender.DataContext, BitmapSource)))
    End Sub

    ''' <summary>
    ''' Saves the clicked image as a PNG under a new GUID file name in the temp folder and opens it
    ''' with the shell's "edit" verb. The file is not deleted here, and errors are ignored silently.
    ''' </summary>
    Private Sub PreviewImage(sender As Object, e As RoutedEventArgs)
        Try
            Dim imgSender As Image = DirectCast(DirectCast(DirectCast(sender, MenuItem).Parent, ContextMenu).PlacementTarget, Image)
            Dim bm As BitmapSource = DirectCast(imgSender.DataContext, BitmapSource)
            Dim tempPath = Path.Combine(Path.GetTempPath(), $"{Guid.NewGuid().ToString()}.png")
            Using img = New System.Drawing.Bitmap(ConvertBitmapSourceToBitmap(bm))
                img.Save(tempPath)
            End Using

            Dim psi As ProcessStartInfo = New ProcessStartInfo(tempPath)
            psi.Verb = "edit"

            Process.Start(psi)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Puts the data behind the clicked stream-sample graph on the clipboard as comma-separated
    ''' text. The header line lists each series' X and Y column once, in order of first use.
    ''' </summary>
    Private Sub CopyToCells(sender As Object, e As RoutedEventArgs)
        Try
            'Get the source datarows for the displayed data, similar to PrintImage(…).
            Dim dispItem As DetailDisplayItem = DirectCast(dgOutput.SelectedItems(0), DataRowView).Row.Item("SystemDetailsGeneratedForViewing")
            Dim bm As BitmapSource = DirectCast(DirectCast(DirectCast(DirectCast(sender, MenuItem).Parent, ContextMenu).PlacementTarget, Image).DataContext, BitmapSource)
            ' The graph's index in StreamSampleGraphs also selects its rows and options, because
            ' GetAllChildData appends to all three lists together.
            Dim dataSourceIndex As Integer = dispItem.StreamSampleGraphs.IndexOf(bm)
            Dim sourceRows As DataRow() = dispItem.Rows(dataSourceIndex)

            'Determine what data is being displayed inside the image.
            Dim columns As New List(Of String)()
            Dim graphOptionsId As Object = dispItem.Options(dataSourceIndex).Tables("GraphOptions").Rows(0).Item("GraphOptions_Id")
            Dim series As DataRow() = dispItem.Options(dataSourceIndex).Tables("Series").Select(String.Format("GraphOptions_Id = {0}", graphOptionsId))

            For Each drSeries As DataRow In series
                If Not columns.Contains(CStr(drSeries.Item("XCol"))) Then columns.Add(CStr(drSeries.Item("XCol")))
                If Not columns.Contains(CStr(drSeries.Item("YCol"))) Then columns.Add(CStr(drSeries.Item("YCol")))
            Next

            'Build a string for the values to fill the cells with the correct data.
            Dim sb As New StringBuilder
            sb.AppendLine(String.Join(",", columns))
            For Each sourceRow As DataRow In sourceRows
                For Each sColumn As String In columns
                    Try
                        ' A DBNull cell appends an empty string, since DBNull converts to "".
                        ' "[NULL]" is written only when reading the column throws. Every value is
                        ' followed by a comma, so a row for Time and Vacuum reads like "0.5,12,".
                        sb.Append(sourceRow.Item(sColumn))
                    Catch ex As Exception
                        sb.Append("[NULL]")
                    End Try
                    sb.Append(",")
                Next
                sb.AppendLine()
            Next

            'Copy the values to the clipboard and the focused window will likely paste the copied values 
            '  The Paste operation will depend on the program receiving the pasted values, they should attempt to insert 
            '  them in the active cell as Excel, Google Sheets, et. al. do.
            Clipboard.SetText(sb.ToString)
        Catch ex As Exception
            ' Builds an error message object with the exception text. This handler takes no other
            ' action.
            Dim w As New BeltadorMessaging.MessageDisplay("Could not copy cells to clipboard.", ex.Message, BeltadorMessaging.Theme.Themes.Error, BeltadorMessaging.ButtonType.Okay, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a Table for each Table row with its Field and KeyField rows, found through the
    ''' generated Table_Id that links nested elements in the schema.
    ''' </summary>
    Private Sub LoadTables(dsTables As DataSet)
        myTables = New TableCollection
        For i As Integer = 0 To dsTables.Tables("Table").Rows.Count - 1
            Dim drTable As DataRow = dsTables.Tables("Table").Rows(i)
            Dim drFields() As DataRow = dsTables.Tables("Field").Select("Table_Id=" & drTable("Table_Id"))
            Dim drKeyFields() As DataRow = dsTables.Tables("KeyField").Select("Table_Id=" & drTable("Table_Id"))
            myTables.Add(New Table(drTable, drFields, drKeyFields))
        Next
    End Sub

    ''' <summary>
    ''' Gives each cycle the circuits whose Cycle column equals its name. Apostrophes are doubled
    ''' for the filter syntax. Example: a cycle named Line 'A' gives the filter Cycle='Line ''A'''.
    ''' </summary>
    Private Sub LoadCycles(ds As DataSet, dsCircuits As DataSet, dsOutputMappings As DataSet)
        Me.myCycles = New LanvoVo.CycleCollection
        For i As Integer = 0 To ds.Tables("CYCLE").Rows.Count - 1
            Dim drCycle As DataRow = ds.Tables("CYCLE").Rows(i)
            Dim drCircuits() As DataRow = dsCircuits.Tables("CIRCUIT").Select("Cycle='" & drCycle("Name").ToString.Replace("'", "''") & "'")
            myCycles.Add(New LanvoVo.Cycle(drCycle, drCircuits, myTables, dsOutputMappings))
        Next
    End Sub

    ''' <summary>
    ''' A missing relations data set leaves an empty collection.
    ''' </summary>
    Private Sub LoadTableRelations(dsRelations As DataSet)
        myTableRelations = New RelationCollection
        If dsRelations IsNot Nothing Then
            For Each dr As DataRow In dsRelations.Tables("TableRelation").Rows
                myTableRelations.Add(New Relation(dr))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Uses the row index as the SAMPLING_Id when selecting output mappings, which relies on the
    ''' ids being assigned from 0 in row order as the file is read.
    ''' </summary>
    Private Sub LoadStreamSamplings(dsSampling As DataSet, dsOutputMappings As DataSet)
        mySamplings = New MelmeRel.BeltadorSampleCollection
        If dsSampling Is Nothing Then Exit Sub
        For i As Integer = 0 To dsSampling.Tables("SAMPLING").Rows.Count - 1
            Dim drOM() As DataRow = dsSampling.Tables("OUTPUTMAPPING").Select("SAMPLING_Id=" & i.ToString)
            mySamplings.Add(New MelmeRel.BeltadorSample(dsSampling.Tables("SAMPLING").Rows(i), drOM, dsOutputMappings, myTables))
        Next
    End Sub

#End Region

#Region "Unit Report Generation"

    'This event fires when a request to generate an unit report is being fired to an external app (presumably the Data Service)
    Public Event Request_OpenUnitReport(RequestSerial As String)

    ''' <summary>
    ''' Raises the request with the selected row's serial. The serial is "" when the table has no
    ''' SerialField or the row's value is null, and the event is raised in either case.
    ''' </summary>
    Private Sub GenerateUnitReport(sender As Object, e As RoutedEventArgs)
        Dim sRequestSerial As String = ""
        If Not String.IsNullOrEmpty(Me.CurrentTable.SerialField) Then
            Dim dr As DataRow = Me.GetItem.Row
            If dr.Table.Columns.Contains(Me.CurrentTable.SerialField) AndAlso Not IsDBNull(dr.Item(Me.CurrentTable.SerialField)) Then
                sRequestSerial = dr.Item(Me.CurrentTable.SerialField)
            End If
        End If
        RaiseEvent Request_OpenUnitReport(sRequestSerial)
    End Sub

    ''' <summary>
    ''' Opens the Unit documentation that is bound to this item
    ''' </summary>
    ''' <param name="obj"></param>
    Private Sub ViewUnitReport(obj As Object)
        Try
            If Not TypeOf obj Is AlveZa.Global.Models.UnitReportMetaData Then Exit Sub
            Dim md As AlveZa.Global.Models.UnitReportMetaData = obj
            Dim dsDSResponse = New DataSet()
            ReadBeltadorEngineXML(dsDSResponse, sDSEHost, CInt(sDSEPort), $"GET /GetFile?PATH={md.EnginePath}", 0)

            If dsDSResponse.Tables.Contains("Response") AndAlso dsDSResponse.Tables("Response").Rows.Count > 0 AndAlso dsDSResponse.Tables("Response").Rows(0).Item("ResponseStatus").Equals("1") Then
                Dim f As BeltaDorFile = DeserializeFromBase64(dsDSResponse.Tables("Response").Rows(0).Item("ObjectData"))

                Dim sPreviewPath As String = System.AppDomain.CurrentDomain.BaseDirectory
                sPreviewPath = If(sPreviewPath.EndsWith("\"), sPreviewPath, sPreviewPath & "\")
                sPreviewPath &= $"Files\{sDSEHost}_{sDSEPort}\TempPreview\"
                ' GetPreviewFilePath returns Nothing for a name that cannot be placed inside the
                ' preview folder, and then nothing is saved or opened.
                sPreviewPath = GetPreviewFilePath(sPreviewPath, f.Name)

                If sPreviewPath IsNot Nothing Then
                    f.Save(sPreviewPath)
                    If File.Exists(sPreviewPath) Then
                        Process.Start(sPreviewPath)
                    End If
                End If
            End If
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' Keeps only the file-name part of sFileName and resolves it against the full preview folder
    ''' with a trailing separator. It returns Nothing if the result lies outside that folder.
    ''' Example: "sub\report.pdf" becomes &lt;folder&gt;\report.pdf, while ".." resolves to the
    ''' folder's parent, fails the prefix test, and gives Nothing.
    ''' </summary>
    Private Function GetPreviewFilePath(sPreviewFolder As String, sFileName As String) As String
        Dim sName As String = Path.GetFileName(sFileName)
        If String.IsNullOrEmpty(sName) Then Return Nothing
        Dim sFolder As String = Path.GetFullPath(sPreviewFolder)
        If Not sFolder.EndsWith(Path.DirectorySeparatorChar.ToString()) Then sFolder &= Path.DirectorySeparatorChar
        Dim sFull As String = Path.GetFullPath(Path.Combine(sFolder, sName))
        If Not sFull.StartsWith(sFolder, StringComparison.OrdinalIgnoreCase) Then Return Nothing
        Return sFull
    End Function

#End Region

#Region "File Upload Details"

    ''' <summary>
    ''' Raised by OpenFileUploadForm with the row's key value and the configuration's root and
    ''' browse paths.
    ''' </summary>
    Public Event Request_OpenFileUpload(request As AlveZa.Global.Models.FileUploadRequest)

    ''' <summary>
    ''' Loads the current file upload configs off the server
    ''' </summary>
    ''' <param name="scommandprefix">The prefix of the location to the command (and files)</param>
    Private Sub LoadFileUploadConfigs(scommandprefix As String)

        Try
            Dim ds = New DataSet
            ds.ReadXmlSchema(New StringReader(Files.GetSchema(Files.FILEUPLOADCONFIGURATION)))
            ds.ReadXml($"{scommandprefix}{Files.FILEUPLOADCONFIGURATION}")

            SyncLock _FileUploadConfigsLock
                _FileUploadConfigs.Clear()
                For Each dr As DataRow In ds.Tables("FileUploadConfig").Rows
                    _FileUploadConfigs.Add(New AlveZa.Global.Models.FileUploadConfiguration(dr))
                Next
            End SyncLock
        Catch ex As Exception
            MsgBox(String.Format("Failed loading file upload configurations: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Gets the child data if users have to see all the current file uploads on the engine. It excludes information for non-user-initiated uploads or where the upload isn't set.
    ''' </summary>
    ''' <param name="dr">The Parent Datarow</param>
    ''' <param name="myDetailDisplay">The item where the response will be stored in.</param>
    Private Sub GetFileUploadChildDetails(dr As DataRow, ByRef myDetailDisplay As DetailDisplayItem)

        'Holds a SNAPSHOT of the current file upload configs (in an array).
        Dim fucs As AlveZa.Global.Models.FileUploadConfiguration() = Nothing

        'Get a snapshot of the FUC's that associate with this table.
        SyncLock _FileUploadConfigsLock

            'The .ToArray statement runs through and takes a snapshot of our current collection (so this doesn't lock upon enumeration)
            fucs = _FileUploadConfigs.Where(Function(fuc) fuc.HistoryTable = CurrentTable.Name).ToArray
        End SyncLock

        Dim bAnyShow As Boolean = False
        Dim bAnyAllowAppend As Boolean = False

        'Clear the user initiated upload configs
        SyncLock myDetailDisplay.FileUploadUploadConfigsLock
            myDetailDisplay.FileUploadUploadConfigs.Clear()
        End SyncLock

        'Clear the linked file uploads
        SyncLock myDetailDisplay.LinkedFileUploadsLock
            myDetailDisplay.LinkedFileUploads.Clear()
        End SyncLock

        ' The listing below runs only when HistoryKeyStatement names a field of the table and the
        ' row holds a non-null value for it. A user-initiated configuration is offered even when
        ' the listing is skipped.
        For Each fuc In fucs

            'User initiated file uploads
            If fuc.AllowUserInitiated Then

                bAnyAllowAppend = True

                SyncLock myDetailDisplay.FileUploadUploadConfigsLock

                    myDetailDisplay.FileUploadUploadConfigs.Add(fuc)

                End SyncLock
            End If


            'Determine if the field associated to this configuration is a field actually on the table
            If Not (From tf As Field In CurrentTable.Fields Where tf.Name = fuc.HistoryKeyStatement).ToArray.Count > 0 Then Continue For

            If Not dr.Item(fuc.HistoryKeyStatement) Is DBNull.Value Then

                'Get the uploaded files for this row off the engine
                Dim sfOpener As New Action(Of Object)(AddressOf ViewFileUploadFile)
                ' File uploads become visible as soon as a row key exists, even when the engine
                ' folder has no files or the request fails.
                bAnyShow = True

                Dim dsResponse As New DataSet()
                ReadBeltadorEngineXML(dsResponse, sDSEHost, CInt(sDSEPort), $"GET /GetDirectory?PATH={fuc.RootPath}\{dr.Item(fuc.HistoryKeyStatement)}", 0)
                If dsResponse.Tables.Contains("Response") AndAlso dsResponse.Tables("Response").Rows.Count > 0 AndAlso dsResponse.Tables("Response").Rows(0).Item("ResponseStatus").Equals("1") Then

                    Dim colFiles As BeltadorFileCollection = DeserializeFromBase64(dsResponse.Tables("Response").Rows(0).Item("ObjectData"))
                    For Each f As BeltaDorFile In colFiles

                        Dim fupm As New AlveZa.Global.Models.FileUploadFileMetaData()
                        ' EnginePath stores only the folder. ViewFileUploadFile joins it with
                        ' FileName to request the file.
                        fupm.EnginePath = $"{fuc.RootPath}\{dr.Item(fuc.HistoryKeyStatement)}"
                        fupm.FileName = f.Name
                        fupm.ViewCommand = New RelayCommand(sfOpener)
                        SyncLock myDetailDisplay.LinkedFileUploadsLock
                            myDetailDisplay.LinkedFileUploads.Add(fupm)
                        End SyncLock
                    Next

                End If
            End If
        Next
        If bAnyAllowAppend Then
            myDetailDisplay.FileUploadUserInitiatedUploadVisibility = Windows.Visibility.Visible
        Else
            myDetailDisplay.FileUploadUserInitiatedUploadVisibility = Windows.Visibility.Collapsed
        End If

        If bAnyShow Then
            myDetailDisplay.FileUploadVisibility = Windows.Visibility.Visible
        Else
            myDetailDisplay.FileUploadVisibility = Windows.Visibility.Collapsed
        End If
    End Sub

    ''' <summary>
    ''' Gets the file upload file and opens it.
    ''' </summary>
    ''' <param name="obj">The object to be opened.</param>
    Private Sub ViewFileUploadFile(obj As Object)
        If Not TypeOf obj Is AlveZa.Global.Models.FileUploadFileMetaData Then Exit Sub
        Dim fim As AlveZa.Global.Models.FileUploadFileMetaData = obj


        Dim dsResponse As New DataSet()
        Dim f As String = System.IO.Path.Combine(fim.EnginePath, fim.FileName)
        ReadBeltadorEngineXML(dsResponse, sDSEHost, CInt(sDSEPort), $"GET /GetFile?PATH={f}", 0)

        If dsResponse.Tables.Contains("Response") AndAlso dsResponse.Tables("Response").Rows.Count > 0 Then
            If dsResponse.Tables("Response").Rows(0).Item("ResponseStatus").Equals("1") Then

                Dim df As BeltaDorFile = DeserializeFromBase64(dsResponse.Tables("Response").Rows(0).Item("ObjectData"))
                Dim sPreviewPath As String = System.AppDomain.CurrentDomain.BaseDirectory

                sPreviewPath = If(sPreviewPath.EndsWith("\"), sPreviewPath, sPreviewPath & "\")
                sPreviewPath &= $"Files\{sDSEHost}_{sDSEPort}\TempPreview\"
                sPreviewPath = GetPreviewFilePath(sPreviewPath, df.Name)

                If sPreviewPath IsNot Nothing Then
                    df.Save(sPreviewPath)
                    If File.Exists(sPreviewPath) Then
                        Process.Start(sPreviewPath)
                    End If
                End If
            Else
                MsgBox($"Could Not Open File from Engine at: {f}.")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Opens the File Upload Form
    ''' </summary>
    ''' <param name="sender">The button bound to the file upload configuration</param>
    ''' <param name="e">Unused</param>
    Private Sub OpenFileUploadForm(sender As Object, e As RoutedEventArgs)
        Try
            Dim dr As DataRow = Me.GetItem.Row
            Dim fuc As AlveZa.Global.Models.FileUploadConfiguration = DirectCast(DirectCast(sender, Button).DataContext, AlveZa.Global.Models.FileUploadConfiguration)

            Dim serialvalue = dr.Item(fuc.HistoryKeyStatement)

            RaiseEvent Request_OpenFileUpload(New AlveZa.Global.Models.FileUploadRequest(CType(serialvalue, String), fuc.RootPath, fuc.DefaultBrowsePath, ""))
        Catch ex As Exception
            MsgBox("Error In Showing File Upload Form")
        End Try


    End Sub

#End Region

    ''' <summary>
    ''' Toggles the grid's ScrollViewer between item-based and pixel-based scrolling.
    ''' </summary>
    Private Sub Button_Click(sender As Object, e As RoutedEventArgs)
        Dim sv As ScrollViewer = GetDescendantByType(dgOutput, GetType(ScrollViewer))
        sv.CanContentScroll = Not sv.CanContentScroll
    End Sub

    ''' <summary>
    ''' Depth-first search that returns the first visual whose type is exactly searchType.
    ''' Subclasses do not match. ApplyTemplate is called on each framework element first, so its
    ''' template children exist before they are counted.
    ''' </summary>
    Private Function GetDescendantByType(element As Visual, searchType As Type) As Visual
        If element Is Nothing Then Return Nothing
        If element.GetType() Is searchType Then Return element
        Dim foundElement As Visual = Nothing
        If TypeOf element Is FrameworkElement Then
            DirectCast(element, FrameworkElement).ApplyTemplate()
        End If
        For i As Integer = 0 To VisualTreeHelper.GetChildrenCount(element) - 1
            Dim childVisual As Visual = TryCast(VisualTreeHelper.GetChild(element, i), Visual)
            foundElement = GetDescendantByType(childVisual, searchType)
            If foundElement IsNot Nothing Then
                Exit For
            End If
        Next
        Return foundElement
    End Function

    ''' <summary>
    ''' Creates the column reorder window for the grid and this control. Any further behaviour is up
    ''' to its constructor.
    ''' </summary>
    Private Sub Reorder(sender As Object, e As RoutedEventArgs)
        Dim w As New DataGridReorder(dgOutput, Me)
    End Sub

    Public Function GetHost() As String
        Return sDSEHost
    End Function

    Public Function GetPort() As String
        Return sDSEPort
    End Function

    ''' <summary>
    ''' Opens the sniffer results viewer for the selected row's Circuit_ID. With no row selected, -1
    ''' is passed as the circuit id.
    ''' </summary>
    Private Sub SnifferViewClicked(sender As Object, e As RoutedEventArgs)
        Dim row As DataRowView = Me.GetItem
        Dim circuitID = If(row Is Nothing, -1, row.Item("Circuit_ID"))
        Dim resultsViewer As New MeldeNor.SnifferTests.Viewer.ResultsViewer(Me.sDSEHost, Me.sDSEPort, CType(circuitID, Long))
        resultsViewer.Show()
    End Sub

End Class
