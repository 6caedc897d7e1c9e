' Loads four station configuration XML files over HTTP into DataSets that have fixed schemas, and
' offers property-change notification for bindings. The constructor stores the station and output
' table, then starts GetAllData without waiting for it. GetAllData awaits GetStationInfo, which
' reads each file on its own parallel worker. Each worker first loads an inline schema chosen by
' its index, then reads the file from the station's host and port, and stores a copy in one of
' four DataSet fields. A file that fails leaves its field unchanged and clears a shared success
' flag, which GetAllData reports to the trace log.
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Runtime.CompilerServices
Imports AlveZa.SPC.modSPC

Namespace BeltadorSPC
''' <summary>
''' New returns while loading is still running, so callers can see the DataSet fields still set to
''' Nothing; SetField and OnPropertyChanged are the hooks for raising change events to bound views.
''' </summary>
Public Class EvaluationDisplayObject
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Each of these four fields is written by the worker for one index in GetStationInfo: 0 is
    ''' output mappings, 1 circuits, 2 tables and 3 ID lookups. A field stays Nothing if its file
    ''' never loads.
    ''' </summary>
    Private dsOutputMapping As DataSet
    Private dsCircuit As DataSet
    Private dsTable As DataSet
    Private dsIDLookups As DataSet
    Private dtOutput As DataTable
    ''' <summary>
    ''' HostToRead and ListenPort are read from this once, to build the base address shared by every
    ''' configuration file.
    ''' </summary>
    Private dsStation As DorsaTia.DataservSystem

    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' The event is raised on whatever thread calls this. The loading workers never call it, so
    ''' loading itself sends no notification.
    ''' </summary>
    Protected Overridable Sub OnPropertyChanged(propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub
    ''' <summary>
    ''' Assigns and notifies only when the value differs under the type's default equality comparer,
    ''' and returns whether it did. If the caller omits propertyName, CallerMemberName fills in the
    ''' calling member's name.
    ''' </summary>
    Protected Function SetField(Of T)(ByRef field As T, value As T, <CallerMemberName> Optional propertyName As String = Nothing) As Boolean
        ' Equal values, including two Nothing references, return False and raise no event, so
        ' setting the same value again causes no refresh.
        If EqualityComparer(Of T).Default.Equals(field, value) Then Return False
        field = value
        Me.OnPropertyChanged(propertyName)
        Return True
    End Function

    ''' <summary>
    ''' GetStationInfo reads st synchronously to build the address before any worker starts.
    ''' </summary>
    Public Sub New(st As DorsaTia.DataservSystem, dt As DataTable)
        dtOutput = dt
        dsStation = st
        ' GetAllData is an Async Sub and is not awaited, so the four fields fill in later and in
        ' no fixed order.
        Me.GetAllData()
    End Sub
    Private Function GetRecipeData() As Task(Of DataTable)

    End Function
    ''' <summary>
    ''' The returned task completes with True only if all four files loaded.
    ''' </summary>
    Private Function GetStationInfo() As Task(Of Boolean)
        ' The array index selects the file name, and in the Select Case blocks below it also
        ' selects the schema and the target field, so all three must keep the same order.
        Dim xmlNames() As String = New String() {"OUTPUTMAPPING.XML",
                                                 "CIRCUIT.XML",
                                                 "TABLE.XML",
                                                 "IDLOOKUPS.XML"}
        Dim xmlLocation As String = "http://" & dsStation.HostToRead & ":" & dsStation.ListenPort & "/%%SPECIAL::CONFIGURATIONDATAPATH%%"
        ' Parallel.For blocks this pool thread until all four iterations finish, so success is
        ' final by the time it is returned.
        Return Task.Run(Function()
                            Dim success As Boolean = True
                            ' Iterations run at the same time, and each one writes a different
                            ' DataSet field. The shared success variable is only ever set to
                            ' False, so a single failure makes the result False whatever the
                            ' order.
                            Parallel.For(0, xmlNames.Length, Sub(index)
                                                                 Try
                                                                     ' Each iteration gets its own DataSet, so the
                                                                     ' workers share no schema or rows.
                                                                     Dim ds As New DataSet
                                                                     Select Case index
                                                                         Case 0
                                                                             ' The schema is loaded before the data so that it
                                                                             ' fixes the tables, columns and types ReadXml fills.
                                                                             ' It gives OUTPUTMAPPING a Name, Display and Table,
                                                                             ' plus repeating Source/Destination Mapping rows,
                                                                             ' and makes Name unique across OUTPUTMAPPING rows.
                                                                             ds.ReadXmlSchema(New System.IO.StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""OUTPUTMAPPINGS"">    <xs:complexType>      <xs:sequence>        <xs:element name=""OUTPUTMAPPING"">          <xs:complexType>            <xs:sequence>              <xs:element name=""Name"" type=""xs:string"" />              <xs:element name=""Display"" type=""xs:string"" />              <xs:element name=""Table"" type=""xs:string"" />              <xs:element maxOccurs=""unbounded"" name=""Mapping"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""Source"" type=""xs:string"" />                    <xs:element name=""Destination"" type=""xs:string"" />                  </xs:sequence>                </xs:complexType>              </xs:element>            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType> <xs:unique name=""Constraint2"">
              <xs:selector xpath="".//OUTPUTMAPPING"" />
              <xs:field xpath=""Name"" />
              </xs:unique>  </xs:element></xs:schema>"))
                                                                         Case 1
                                                                             ' The circuit schema makes Name unique.
                                                                             ' CaptureManualCircuits defaults to false, and the
                                                                             ' nested OUTPUTMAPPING, PRINTLINK, FILETEMPLATE and
                                                                             ' SPAWNEDCIRCUIT elements become child tables linked
                                                                             ' to CIRCUIT.
                                                                             ds.ReadXmlSchema(New System.IO.StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""CIRCUITS"">    <xs:complexType>      <xs:sequence>        <xs:element name=""CIRCUIT"">          <xs:complexType>            <xs:sequence>              <xs:element name=""Name"" type=""xs:string"" />              <xs:element name=""Cycle"" type=""xs:string"" />              <xs:element name=""StartOn"" type=""xs:string"" />              <xs:element name=""FinalDataTrigger"" type=""xs:string"" />              <xs:element name=""FinalDataWriteback"" type=""xs:string"" />              <xs:element name=""StepNumberTag"" type=""xs:string"" />              <xs:element name=""ErrorStepNumberTag"" type=""xs:string"" default="""" />              <xs:element name=""CaptureManualCircuits"" type=""xs:boolean"" default=""false"" />              <xs:element name=""SkipConditional"" type=""xs:string"" minOccurs=""0"" />              <xs:element name=""Recipe"" type=""xs:string"" />              <xs:element name=""SerialScanItem"" minOccurs=""0"" type=""xs:string"" />              <xs:element name=""CircuitIDTag"" type=""xs:string"" default="""" />              <xs:element name=""FailedToWriteHistoryPromptTag"" type=""xs:string"" default="""" />              <xs:element name=""FailedToWriteHistoryPromptValue"" type=""xs:string"" default="""" />              <xs:element name=""FailedToWriteHistoryPromptFunction"" type=""xs:string"" default="""" />              <xs:element maxOccurs=""unbounded"" name=""OUTPUTMAPPING"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""Name"" type=""xs:string"" />                  </xs:sequence>                </xs:complexType>              </xs:element>              <xs:element name=""PRINTLINK"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""name"" type=""xs:string"" />                    <xs:element name=""PRINTCONDITION"">                      <xs:complexType>                        <xs:sequence>                          <xs:element name=""condition"" type=""xs:string"" />                        </xs:sequence>                      </xs:complexType>                    </xs:element>                  </xs:sequence>                </xs:complexType>              </xs:element>              <xs:element name=""FILETEMPLATE"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""name"" type=""xs:string"" />                    <xs:element name=""FILESAVECONDITION"">                      <xs:complexType>                        <xs:sequence>                          <xs:element name=""condition"" type=""xs:string"" />                        </xs:sequence>                      </xs:complexType>                    </xs:element>                  </xs:sequence>                </xs:complexType>              </xs:element>              <xs:element maxOccurs=""unbounded"" name=""SPAWNEDCIRCUIT"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""Name"" type=""xs:string"" />                    <xs:element name=""SpawnStyle"" type=""xs:int"" />                  </xs:sequence>                </xs:complexType>              </xs:element>            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType> <xs:unique name=""Constraint2"">
              <xs:selector xpath="".//CIRCUIT"" />
              <xs:field xpath=""Name"" />
              </xs:unique> </xs:element></xs:schema>"))
                                                                         Case 2
                                                                             ' The table schema makes Name unique across Table
                                                                             ' rows. Defaults cover missing elements, so a Table
                                                                             ' without LoadRange reads as 30 and one without
                                                                             ' AutoLoad reads as false. KeyField and Field repeat
                                                                             ' as child tables.
                                                                             ds.ReadXmlSchema(New System.IO.StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""TABLES"">    <xs:complexType>      <xs:sequence>        <xs:element maxOccurs=""unbounded"" name=""Table"">          <xs:complexType>            <xs:sequence>              <xs:element name=""Name"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""DatabaseName"" type=""xs:string"" />              <xs:element name=""Display"" type=""xs:string"" />              <xs:element name=""StorageType"" type=""xs:int"" />              <xs:element name=""CommandType"" type=""xs:int"" />              <xs:element name=""IdentityColumn"" type=""xs:string"" />              <xs:element name=""AppendMethod"" type=""xs:int"" />              <xs:element name=""ConnectionString"" type=""xs:string"" />              <xs:element name=""SchemaStyle"" type=""xs:int"" />              <xs:element name=""SchemaLocation"" type=""xs:string"" />              <xs:element name=""ShownInOutputView"" type=""xs:boolean"" />              <xs:element name=""DisableProcessing"" type=""xs:boolean"" default=""false"" />              <xs:element name=""DisableProcessing_User"" type=""xs:string"" default="""" />              <xs:element name=""DisableProcessing_Date"" type=""xs:dateTime"" default=""1970-01-01T00:00:00"" />              <xs:element name=""IsSnifferTable"" type=""xs:boolean"" default=""false"" />              <xs:element name=""AutoLoad"" type=""xs:boolean"" default=""false"" />              <xs:element name=""LoadRange"" type=""xs:int"" default=""30"" />              <xs:element name=""UseUTC"" type=""xs:boolean"" default=""false"" />              <xs:element minOccurs=""0"" name=""TemplateFile"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""CodeField"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""SerialField"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""ModelField"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""DateField"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""LocalCacheTable"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""LocalCacheStyle"" type=""xs:int"" />              <xs:element minOccurs=""0"" name=""LocalCacheFailoverStyle"" type=""xs:int"" />              <xs:element maxOccurs=""unbounded"" name=""KeyField"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""Name"" type=""xs:string"" />                  </xs:sequence>                </xs:complexType>              </xs:element>              <xs:element maxOccurs=""unbounded"" name=""Field"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""Name"" type=""xs:string"" />                    <xs:element name=""Display"" type=""xs:string"" />                    <xs:element name=""DataType"" type=""xs:string"" />                    <xs:element name=""DefaultValue"" type=""xs:string"" default="""" />                  </xs:sequence>                </xs:complexType>              </xs:element>            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType> <xs:unique name=""Constraint2"">
              <xs:selector xpath="".//Table"" />
              <xs:field xpath=""Name"" />
              </xs:unique> </xs:element></xs:schema>"))
                                                                         Case 3
                                                                             ' The lookup schema holds its values in attributes
                                                                             ' rather than elements, and ITEM value is a decimal.
                                                                             ' isDefault defaults to false and isSubmitable to
                                                                             ' true. Unlike the other three schemas, this one
                                                                             ' declares no unique constraint, so repeated ITEM
                                                                             ' values are accepted.
                                                                             ds.ReadXmlSchema(New System.IO.StringReader("<?xml version=""1.0"" encoding=""utf-16""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""ROOT"">    <xs:complexType>      <xs:sequence>        <xs:element name=""LOOKUPLIST"">          <xs:complexType>            <xs:sequence>              <xs:element name=""UNKNOWNSTATE"">                <xs:complexType>                  <xs:attribute name=""display"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""spanish"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""forecolor"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""backcolor"" type=""xs:int"" use=""required"" />                </xs:complexType>              </xs:element>              <xs:element name=""SOURCE"">                <xs:complexType>                  <xs:attribute name=""path"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""parameter1"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""parameter2"" type=""xs:string"" use=""required"" />                </xs:complexType>              </xs:element>              <xs:element maxOccurs=""unbounded"" name=""ITEM"">                <xs:complexType>                  <xs:attribute name=""value"" type=""xs:decimal"" use=""required"" />                  <xs:attribute name=""display"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""spanish"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""forecolor"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""backcolor"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""isDefault"" type=""xs:boolean"" default=""false"" />                  <xs:attribute name=""isSubmitable"" type=""xs:boolean"" default=""true"" />                </xs:complexType>              </xs:element>            </xs:sequence>            <xs:attribute name=""description"" type=""xs:string"" use=""required"" />          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))
                                                                     End Select
                                                                     ' Any download, parse, type or constraint error
                                                                     ' raised here goes to the Catch, so the matching
                                                                     ' field is left as it was.
                                                                     ds.ReadXml(xmlLocation & xmlNames(index))
                                                                     ' Copy builds a new DataSet holding the structure
                                                                     ' and data before it is placed in the shared field.
                                                                     Select Case index
                                                                         Case 0
                                                                             dsOutputMapping = ds.Copy()
                                                                         Case 1
                                                                             dsCircuit = ds.Copy()
                                                                         Case 2
                                                                             dsTable = ds.Copy()
                                                                         Case 3
                                                                             dsIDLookups = ds.Copy()
                                                                     End Select
                                                                 Catch ex As Exception
                                                                     ' The exception is written to the trace log, and the
                                                                     ' flag records that a file failed.
                                                                     Trace.TraceError("Failed to load " & xmlNames(index) & ": " & ex.ToString())
                                                                     ' The flag is never set back to True, so it shows
                                                                     ' only that some file failed, not which one; the
                                                                     ' trace entry above names the file.
                                                                     success = False
                                                                 End Try
                                                             End Sub)

                            Return success
                        End Function)

    End Function
    ''' <summary>
    ''' Callers cannot await this method, so the only sign that loading has finished is the fields
    ''' becoming set. The method reports the result only to the trace log.
    ''' </summary>
    Private Async Sub GetAllData()
        Dim success As Boolean = Await Me.GetStationInfo()
        ' This logs one summary line after the per-file entries. No property-change event is
        ' raised whether loading succeeds or fails.
        If Not success Then
            Trace.TraceError("One or more station configuration files failed to load.")
        End If
    End Sub

End Class

End Namespace
