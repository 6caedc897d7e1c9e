' Holds the bindable state for one monitor view of either a process or a single station. It loads
' each station's configuration files, then on request filters cached run data by date, merges it
' across stations and feeds the result to a Pareto chart and a six-sigma display. The constructor
' stores the stations and builds one Station-type child per station when the type is Process. It
' then offers to switch offline stations to cached data and starts the asynchronous
' InitializeClass, which fills four per-station DataSet dictionaries through GetStationInfo and
' sets the availability flags. GetDataByRange does nothing while NoDataAvailable is still True, so
' it relies on that initialization having finished with data.
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports AlveZa.FenbeTro
Imports AlveZa.Global
Imports WelriVio.BeltadorSPC
Imports AlveZa.FenbeTro.BeltadorSPC
Imports AlveZa.BeltadorSPC
Imports System.Windows
Imports DorsaTia
Imports BeltadorMessaging

''' <summary>
''' Bound by a view through INotifyPropertyChanged; every bindable setter and the internal loading
''' flag go through SetField, so listeners see only real changes.
''' </summary>
Public Class MonitorDisplayObject
    Implements INotifyPropertyChanged

#Region "Events"
    ''' <summary>
    ''' Raised by GetDataByRange with the merged table of all stations' filtered, normalized rows,
    ''' after the merge and before the Pareto and six-sigma displays are updated.
    ''' </summary>
    Public Event NewDataArrived(sender As Object, dt As DataTable)
    ''' <summary>
    ''' Starts as Process, but the constructor always overwrites it. It is set straight into the
    ''' field there, so no PropertyChanged is raised for it during construction.
    ''' </summary>
    Private iDisplayType As MonitorDisplayTypes = MonitorDisplayTypes.Process
    ''' <summary>
    ''' Both display objects start as Nothing and are created on the first GetDataByRange call that
    ''' produces rows; later calls only hand them new source data.
    ''' </summary>
    Private spcParetoChart As SPCParetoDisplay
    Private spcSixSigmaValues As SPCDisplayObject_SingleStation

#End Region

#Region "INotifyPropertyChanged Implementation"
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Raises PropertyChanged with this object as sender; overridable so a subclass can add work
    ''' around each notification.
    ''' </summary>
    Protected Overridable Sub OnPropertyChanged(propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

    ''' <summary>
    ''' Property names are passed explicitly everywhere. The CallerMemberName default would
    ''' otherwise supply the calling member's name, which would be wrong when GetDataByRange sets
    ''' LoadingData.
    ''' </summary>
    Protected Function SetField(Of T)(ByRef field As T, value As T, <Runtime.CompilerServices.CallerMemberName> Optional propertyName As String = Nothing) As Boolean
        ' Uses the type's default equality, so setting a value equal to the current one returns
        ' False and raises no event; reference types compare by their own Equals.
        If EqualityComparer(Of T).Default.Equals(field, value) Then
            Return False
        Else
            ' The field is written before the event is raised, so handlers reading the property
            ' already see the new value.
            field = value
            OnPropertyChanged(propertyName)
            Return True
        End If
    End Function
#End Region

#Region "Public Enumerations"
    ''' <summary>
    ''' Station views cover one station. Process views cover all stations of a process and get one
    ''' Station child per station.
    ''' </summary>
    Public Enum MonitorDisplayTypes
        Station
        Process
        Group
    End Enum
#End Region

#Region "Public Properties: Bindable"
    ''' <summary>
    ''' Only changing the value notifies; the constructor writes the field directly, so a binding
    ''' reads the initial type without an event.
    ''' </summary>
    Public Property DisplayType() As MonitorDisplayTypes
        Get
            Return iDisplayType
        End Get
        Set(ByVal value As MonitorDisplayTypes)
            SetField(iDisplayType, value, "DisplayType")
        End Set
    End Property

    ''' <summary>
    ''' Collapsed whenever the member collection is empty. The constructor fills it only for Process
    ''' views, so a Station view built by the constructor reports Collapsed.
    ''' </summary>
    Public ReadOnly Property MemberStationVisibility() As Visibility
        Get
            If myMemberStations.Count = 0 Then
                Return Visibility.Collapsed
            End If
            Return Visibility.Visible
        End Get
    End Property

    ''' <summary>
    ''' Passed to each child as well, but later changes here are not copied to existing children.
    ''' </summary>
    Public Property TimeFrame() As SPCTimeFrame.SPCTimeFrameTypes
        Get
            Return tfTimeFrame
        End Get
        Set(ByVal value As SPCTimeFrame.SPCTimeFrameTypes)
            SetField(tfTimeFrame, value, "TimeFrame")
        End Set
    End Property

    ''' <summary>
    ''' The same collection instance for the object's lifetime, filled in the constructor; a view
    ''' can bind to it and observe additions.
    ''' </summary>
    Public ReadOnly Property MemberStations() As ObservableCollection(Of MonitorDisplayObject)
        Get
            Return myMemberStations
        End Get
    End Property

    ''' <summary>
    ''' Upper bound, inclusive, of the RunDate filter in GetDataByRange; read at load time, so a
    ''' change takes effect on the next load.
    ''' </summary>
    Public Property StopDate() As DateTime
        Get
            Return dtStopDate
        End Get
        Set(ByVal value As DateTime)
            SetField(dtStopDate, value, "StopDate")
        End Set
    End Property

    ''' <summary>
    ''' Lower bound, inclusive, of the same RunDate filter.
    ''' </summary>
    Public Property StartDate() As DateTime
        Get
            Return dtStartDate
        End Get
        Set(ByVal value As DateTime)
            SetField(dtStartDate, value, "StartDate")
        End Set
    End Property

    ''' <summary>
    ''' Builds the caption on each read from the current station dictionary and display type.
    ''' </summary>
    Public ReadOnly Property Description() As String
        Get
            Dim sDesc As String = ""
            ' A Station view reads the first key of the dictionary, so it needs at least one
            ' station, and it uses the process object's name rather than sProcessName.
            If iDisplayType = MonitorDisplayTypes.Station Then
                sDesc = "Station '" & myStations(myStations.Keys(0)).Display & "', Process - " & pProcess.Name
                Return sDesc
            End If
            ' Process views list every station's display text after the name passed to the
            ' constructor, which defaults to an empty string for children.
            sDesc = "Process: " & sProcessName & ", Stations: "
            For Each station As DataservSystem In myStations.Values
                sDesc = sDesc & station.Display + ", "
            Next
            ' Cuts the last two characters, the trailing ", ". With stations A and B, "Process: P,
            ' Stations: A, B, " becomes "Process: P, Stations: A, B". With no stations it removes
            ' ": ", giving "Process: P, Stations".
            sDesc = Mid(sDesc, 1, sDesc.Length - 2)
            Return sDesc
        End Get
    End Property

    ''' <summary>
    ''' True only between the start and the Finally block of GetDataByRange; read-only because only
    ''' that method changes it, through SetField.
    ''' </summary>
    Public ReadOnly Property LoadingData() As Boolean
        Get
            Return bLoadingData
        End Get
    End Property

    ''' <summary>
    ''' Set by InitializeClass to True when data exists but at least one station failed to load one
    ''' or more of its four files.
    ''' </summary>
    Public Property PartialDataAvailable() As Boolean
        Get
            Return bPartialDataAvailable
        End Get
        Set(ByVal value As Boolean)
            SetField(bPartialDataAvailable, value, "PartialDataAvailable")
        End Set

    End Property
    ''' <summary>
    ''' Starts True and stays True until InitializeClass finds circuit, table and output-mapping
    ''' data. GetDataByRange exits at once while it is True.
    ''' </summary>
    Public Property NoDataAvailable() As Boolean
        Get
            Return bNoDataAvailable
        End Get
        Set(ByVal value As Boolean)
            SetField(bNoDataAvailable, value, "NoDataAvailable")
        End Set
    End Property

    ''' <summary>
    ''' Text a view can show while no data is available; the constructor replaces the default when
    ''' no stations are configured.
    ''' </summary>
    Public Property NoDataAvailableMessage() As String
        Get
            Return sNoDataAvailableMessageString
        End Get
        Set(ByVal value As String)
            SetField(sNoDataAvailableMessageString, value, "NoDataAvailableMessage")
        End Set
    End Property
    ''' <summary>
    ''' Created by GetDataByRange on first data, with the merged table and an optional lookup list,
    ''' then only reloaded with new source data.
    ''' </summary>
    Public Property ParetoChart() As SPCParetoDisplay
        Get
            Return spcParetoChart
        End Get
        Set(ByVal value As SPCParetoDisplay)
            SetField(spcParetoChart, value, "ParetoChart")
        End Set
    End Property

    ''' <summary>
    ''' Created once with the unit skip time given to the constructor and fed each merged table
    ''' after that.
    ''' </summary>
    Public Property SixSigmaValues() As SPCDisplayObject_SingleStation
        Get
            Return spcSixSigmaValues
        End Get
        Set(value As SPCDisplayObject_SingleStation)
            SetField(spcSixSigmaValues, value, "SixSigmaValues")
        End Set
    End Property
#End Region

#Region "Private properties"
    Dim sProcessName As String
    Dim pProcess As DorsaTia.Process
    ''' <summary>
    ''' Keyed by the strings the caller supplies; children key their single station by its GUID. The
    ''' loops below read only the values.
    ''' </summary>
    Private myStations As Dictionary(Of String, DataservSystem)
    ''' <summary>
    ''' Station-type children created by a Process-type constructor, one per station, each with its
    ''' own files, flags and displays.
    ''' </summary>
    Private myMemberStations As New ObservableCollection(Of MonitorDisplayObject)
    ''' <summary>
    ''' Evaluated when each instance is created: the default range runs from 365 days before
    ''' construction to one hour after it.
    ''' </summary>
    Private dtStartDate As DateTime = Now.Subtract(New TimeSpan(365, 0, 0, 0))
    Private dtStopDate As DateTime = Now.Add(New TimeSpan(1, 0, 0))
    ''' <summary>
    ''' These four dictionaries map a station GUID to that station's loaded configuration DataSet,
    ''' one dictionary per file. They are filled by GetStationInfo. IDLOOKUPS is not required for
    ''' data to count as available.
    ''' </summary>
    Private dsCircuit As New Dictionary(Of String, DataSet)
    Private dsOutputMapping As New Dictionary(Of String, DataSet)
    Private dsTable As New Dictionary(Of String, DataSet)
    Private dsIDLookups As New Dictionary(Of String, DataSet)
    ''' <summary>
    ''' True until initialization proves otherwise, which keeps GetDataByRange from running before
    ''' the configuration files are read.
    ''' </summary>
    Private bNoDataAvailable As Boolean = True
    Private bPartialDataAvailable As Boolean = False
    Private bLoadingData As Boolean = False
    Private sNoDataAvailableMessageString As String = "No Data Available"
    ''' <summary>
    ''' Default only; the constructor sets it through the TimeFrame property, which raises
    ''' PropertyChanged when the passed value differs.
    ''' </summary>
    Private tfTimeFrame As SPCTimeFrame.SPCTimeFrameTypes = SPCTimeFrame.SPCTimeFrameTypes.Today
    ''' <summary>
    ''' Not used for filtering here; it is only handed to the six-sigma display when that display is
    ''' created.
    ''' </summary>
    Private iUnitSkipTime As Integer
#End Region

    ''' <summary>
    ''' Order matters here. Fields are set, children are built, the offline prompt runs, and only
    ''' then does loading start, so loading sees any stations the user switched to working offline.
    ''' </summary>
    Public Sub New(theStations As Dictionary(Of String, DataservSystem), pProcess As DorsaTia.Process, tfTimeFrame As SPCTimeFrame.SPCTimeFrameTypes, iUnitSkipTime As Integer, iDisplayType As MonitorDisplayTypes, Optional sProcessName As String = "")
        Me.sProcessName = sProcessName
        Me.pProcess = pProcess
        Me.TimeFrame = tfTimeFrame
        Me.iDisplayType = iDisplayType
        myStations = theStations
        ' An empty dictionary leaves all configuration dictionaries empty, so NoDataAvailable
        ' stays True and this message explains why.
        If myStations.Count = 0 Then
            Me.NoDataAvailableMessage = String.Format("No Stations Configured For Process '{0}'.", sProcessName)
        End If
        Me.iUnitSkipTime = iUnitSkipTime
        ' If process display type, add member stations
        If iDisplayType = MonitorDisplayTypes.Process Then
            ' Children are built before this object's own offline prompt, so each child runs its
            ' own prompt and starts its own loading for its single station first.
            For Each station As DataservSystem In theStations.Values
                ' A fresh one-entry dictionary per station, keyed by GUID, so the child's
                ' Description and loops see just that station.
                Dim singleStationCollection As New Dictionary(Of String, DataservSystem)
                singleStationCollection.Add(station.GUID, station)
                ' Children get the same process, time frame and skip time but no process name, and
                ' are always of Station type, so they never build children of their own.
                Dim memberDisplay As New MonitorDisplayObject(singleStationCollection, pProcess, tfTimeFrame, iUnitSkipTime, MonitorDisplayTypes.Station)
                myMemberStations.Add(memberDisplay)
            Next
        End If


        'check station offlines
        'did user request working offline cached data?
        Dim asStations = myStations.Values.Where(Function(s) Not s.Online AndAlso Not s.WorkingOffline).Select(Function(s) s).ToArray
        ' Display names of the offline stations, joined with commas into the prompt title.
        Dim asSNames = (From s In asStations Select s.Display).ToArray
        ' The prompt appears only for stations that are offline and not already marked working
        ' offline; with none, no dialog is shown.
        If asStations.Count > 0 Then
            Dim myOfflinePrompt As New MessageDisplay(strDesc:="There are stations offline, would you like to set them to 'Working Offline' and use cached data for them?",
                                          strTitle:=String.Format("Offline Stations: '{0}'", String.Join(",", asSNames)),
                                          iTheme:=Theme.Themes.Question, bTypes:=ButtonType.YesNo,
                                          frmParent:=Nothing)
            ' Only a Yes answer marks the stations working offline. With No they keep their state,
            ' and GetStationInfo will try the network address for them.
            If myOfflinePrompt.DialogResult = Forms.DialogResult.Yes Then
                For Each stationOffline In asStations
                    stationOffline.WorkingOffline = True
                Next
            End If
        End If
        ' InitializeClass is an Async Sub, so the constructor returns before the files are loaded;
        ' the availability flags change later through SetField.
        InitializeClass()
    End Sub
    ''' <summary>
    ''' Loads the four configuration files of one station in parallel and stores each in its
    ''' dictionary under the station's GUID. The returned task gives True only if all four were read
    ''' and added.
    ''' </summary>
    Private Function GetStationInfo(myStation As DataservSystem) As Task(Of Boolean)
        Dim sFiles = New String() {"OUTPUTMAPPING.XML", "CIRCUIT.XML", "TABLE.XML", "IDLOOKUPS.XML"}
        Dim sHostDirectory = ""
        ' Working-offline stations read from their cache folder; a trailing backslash is added so
        ' the file names can be appended directly.
        If myStation.WorkingOffline Then
            sHostDirectory = myStation.CachePath
            If Not sHostDirectory.EndsWith("\") Then
                sHostDirectory = sHostDirectory + "\"
            End If
        Else
            ' Online stations read over HTTP from the station's host and listen port, followed by
            ' a fixed path token appended as written.
            sHostDirectory = "http://" + myStation.HostToRead + ":" + myStation.ListenPort + "/%%SPECIAL::CONFIGURATIONDATAPATH%%"
        End If
        ' The work runs on a thread-pool task so the awaiting caller is not blocked while the
        ' files load.
        Return Task.Run(Function()
                            Dim bReturnValue As Boolean = True
                            ' Each index handles one file and one dictionary, so within one call
                            ' no two iterations write to the same dictionary. The same index also
                            ' selects the schema and the target below.
                            Parallel.For(0, sFiles.Length, Sub(index)
                                                               Dim dsTemp As DataSet
                                                               Try
                                                                   dsTemp = New DataSet
                                                                   Select Case index
                                                                       Case 0
                                                                           ' The schema is loaded before the data so columns
                                                                           ' get their declared types and a unique constraint
                                                                           ' on Name. A file with two entries of the same Name
                                                                           ' then makes ReadXml throw, and that file counts as
                                                                           ' failed.
                                                                           dsTemp.ReadXmlSchema(New System.IO.StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""OUTPUTMAPPINGS"">    <xs:complexType>      <xs:sequence>        <xs:element name=""OUTPUTMAPPING"">          <xs:complexType>            <xs:sequence>              <xs:element name=""Name"" type=""xs:string"" />              <xs:element name=""Display"" type=""xs:string"" />              <xs:element name=""Table"" type=""xs:string"" />              <xs:element maxOccurs=""unbounded"" name=""Mapping"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""Source"" type=""xs:string"" />                    <xs:element name=""Destination"" type=""xs:string"" />                  </xs:sequence>                </xs:complexType>              </xs:element>            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType> <xs:unique name=""Constraint2"">" & vbCrLf &
                                                                               "              <xs:selector xpath="".//OUTPUTMAPPING"" />" & vbCrLf &
                                                                               "              <xs:field xpath=""Name"" />" & vbCrLf &
                                                                               "              </xs:unique>  </xs:element></xs:schema>"))
                                                                       Case 1
                                                                           dsTemp.ReadXmlSchema(New System.IO.StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""CIRCUITS"">    <xs:complexType>      <xs:sequence>        <xs:element name=""CIRCUIT"">          <xs:complexType>            <xs:sequence>              <xs:element name=""Name"" type=""xs:string"" />              <xs:element name=""Cycle"" type=""xs:string"" />              <xs:element name=""StartOn"" type=""xs:string"" />              <xs:element name=""FinalDataTrigger"" type=""xs:string"" />              <xs:element name=""FinalDataWriteback"" type=""xs:string"" />              <xs:element name=""StepNumberTag"" type=""xs:string"" />              <xs:element name=""ErrorStepNumberTag"" type=""xs:string"" default="""" />              <xs:element name=""CaptureManualCircuits"" type=""xs:boolean"" default=""false"" />              <xs:element name=""SkipConditional"" type=""xs:string"" minOccurs=""0"" />              <xs:element name=""Recipe"" type=""xs:string"" />              <xs:element name=""SerialScanItem"" minOccurs=""0"" type=""xs:string"" />              <xs:element name=""CircuitIDTag"" type=""xs:string"" default="""" />              <xs:element name=""FailedToWriteHistoryPromptTag"" type=""xs:string"" default="""" />              <xs:element name=""FailedToWriteHistoryPromptValue"" type=""xs:string"" default="""" />              <xs:element name=""FailedToWriteHistoryPromptFunction"" type=""xs:string"" default="""" />              <xs:element maxOccurs=""unbounded"" name=""OUTPUTMAPPING"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""Name"" type=""xs:string"" />                  </xs:sequence>                </xs:complexType>              </xs:element>              <xs:element name=""PRINTLINK"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""name"" type=""xs:string"" />                    <xs:element name=""PRINTCONDITION"">                      <xs:complexType>                        <xs:sequence>                          <xs:element name=""condition"" type=""xs:string"" />                        </xs:sequence>                      </xs:complexType>                    </xs:element>                  </xs:sequence>                </xs:complexType>              </xs:element>              <xs:element name=""FILETEMPLATE"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""name"" type=""xs:string"" />                    <xs:element name=""FILESAVECONDITION"">                      <xs:complexType>                        <xs:sequence>                          <xs:element name=""condition"" type=""xs:string"" />                        </xs:sequence>                      </xs:complexType>                    </xs:element>                  </xs:sequence>                </xs:complexType>              </xs:element>              <xs:element maxOccurs=""unbounded"" name=""SPAWNEDCIRCUIT"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""Name"" type=""xs:string"" />                    <xs:element name=""SpawnStyle"" type=""xs:int"" />                  </xs:sequence>                </xs:complexType>              </xs:element>            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType> <xs:unique name=""Constraint2"">" & vbCrLf &
                                                                               "              <xs:selector xpath="".//CIRCUIT"" />" & vbCrLf &
                                                                               "              <xs:field xpath=""Name"" />" & vbCrLf &
                                                                               "              </xs:unique> </xs:element></xs:schema>"))
                                                                       Case 2
                                                                           dsTemp.ReadXmlSchema(New System.IO.StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""TABLES"">    <xs:complexType>      <xs:sequence>        <xs:element maxOccurs=""unbounded"" name=""Table"">          <xs:complexType>            <xs:sequence>              <xs:element name=""Name"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""DatabaseName"" type=""xs:string"" />              <xs:element name=""Display"" type=""xs:string"" />              <xs:element name=""StorageType"" type=""xs:int"" />              <xs:element name=""CommandType"" type=""xs:int"" />              <xs:element name=""IdentityColumn"" type=""xs:string"" />              <xs:element name=""AppendMethod"" type=""xs:int"" />              <xs:element name=""ConnectionString"" type=""xs:string"" />              <xs:element name=""SchemaStyle"" type=""xs:int"" />              <xs:element name=""SchemaLocation"" type=""xs:string"" />              <xs:element name=""ShownInOutputView"" type=""xs:boolean"" />              <xs:element name=""DisableProcessing"" type=""xs:boolean"" default=""false"" />              <xs:element name=""DisableProcessing_User"" type=""xs:string"" default="""" />              <xs:element name=""DisableProcessing_Date"" type=""xs:dateTime"" default=""1970-01-01T00:00:00"" />              <xs:element name=""IsSnifferTable"" type=""xs:boolean"" default=""false"" />              <xs:element name=""AutoLoad"" type=""xs:boolean"" default=""false"" />              <xs:element name=""LoadRange"" type=""xs:int"" default=""30"" />              <xs:element name=""UseUTC"" type=""xs:boolean"" default=""false"" />              <xs:element minOccurs=""0"" name=""TemplateFile"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""CodeField"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""SerialField"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""ModelField"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""DateField"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""LocalCacheTable"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""LocalCacheStyle"" type=""xs:int"" />              <xs:element minOccurs=""0"" name=""LocalCacheFailoverStyle"" type=""xs:int"" />              <xs:element maxOccurs=""unbounded"" name=""KeyField"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""Name"" type=""xs:string"" />                  </xs:sequence>                </xs:complexType>              </xs:element>              <xs:element maxOccurs=""unbounded"" name=""Field"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""Name"" type=""xs:string"" />                    <xs:element name=""Display"" type=""xs:string"" />                    <xs:element name=""DataType"" type=""xs:string"" />                    <xs:element name=""DefaultValue"" type=""xs:string"" default="""" />                  </xs:sequence>                </xs:complexType>              </xs:element>            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType> <xs:unique name=""Constraint2"">" & vbCrLf &
                                                                               "              <xs:selector xpath="".//Table"" />" & vbCrLf &
                                                                               "              <xs:field xpath=""Name"" />" & vbCrLf &
                                                                               "              </xs:unique> </xs:element></xs:schema>"))
                                                                       Case 3
                                                                           dsTemp.ReadXmlSchema(New System.IO.StringReader("<?xml version=""1.0"" encoding=""utf-16""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""ROOT"">    <xs:complexType>      <xs:sequence>        <xs:element name=""LOOKUPLIST"">          <xs:complexType>            <xs:sequence>              <xs:element name=""UNKNOWNSTATE"">                <xs:complexType>                  <xs:attribute name=""display"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""spanish"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""forecolor"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""backcolor"" type=""xs:int"" use=""required"" />                </xs:complexType>              </xs:element>              <xs:element name=""SOURCE"">                <xs:complexType>                  <xs:attribute name=""path"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""parameter1"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""parameter2"" type=""xs:string"" use=""required"" />                </xs:complexType>              </xs:element>              <xs:element maxOccurs=""unbounded"" name=""ITEM"">                <xs:complexType>                  <xs:attribute name=""value"" type=""xs:decimal"" use=""required"" />                  <xs:attribute name=""display"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""spanish"" type=""xs:string"" use=""required"" />                  <xs:attribute name=""forecolor"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""backcolor"" type=""xs:int"" use=""required"" />                  <xs:attribute name=""isDefault"" type=""xs:boolean"" default=""false"" />                  <xs:attribute name=""isSubmitable"" type=""xs:boolean"" default=""true"" />                </xs:complexType>              </xs:element>            </xs:sequence>            <xs:attribute name=""description"" type=""xs:string"" use=""required"" />          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))
                                                                   End Select
                                                                   ' Reads the file from the base path built above, so
                                                                   ' the path is either a local file or an HTTP
                                                                   ' address, depending on the station's
                                                                   ' working-offline state.
                                                                   dsTemp.ReadXml(sHostDirectory & sFiles(index))
                                                                   Select Case index
                                                                       Case 0
                                                                           ' A copy is stored; Add throws if this GUID is
                                                                           ' already present, and the catch below turns that
                                                                           ' into a failed load.
                                                                           dsOutputMapping.Add(myStation.GUID, dsTemp.Copy)
                                                                       Case 1
                                                                           dsCircuit.Add(myStation.GUID, dsTemp.Copy)
                                                                       Case 2
                                                                           dsTable.Add(myStation.GUID, dsTemp.Copy)
                                                                       Case 3
                                                                           dsIDLookups.Add(myStation.GUID, dsTemp.Copy)
                                                                   End Select
                                                               Catch ex As Exception
                                                                   ' Any failure for any file, whether unreachable,
                                                                   ' malformed or a duplicate key, only clears the
                                                                   ' flag. Iterations only ever write False, so the
                                                                   ' result is True only when all four succeed.
                                                                   bReturnValue = False
                                                               End Try

                                                           End Sub)
                            ' Parallel.For blocks until all four iterations finish, so the flag is
                            ' final here.
                            Return bReturnValue
                        End Function)
    End Function

    ''' <summary>
    ''' Loads stations one after another, each awaiting its own parallel file load, then sets the
    ''' availability flags from what ended up in the dictionaries.
    ''' </summary>
    Private Async Sub InitializeClass()
        Dim bHasOfflineStations As Boolean = False
        ' A station counts as a failure if any one of its four files fails, including the lookup
        ' file alone.
        For Each station As DataservSystem In myStations.Values
            If Not Await GetStationInfo(station) Then
                bHasOfflineStations = True
            End If
        Next
        ' Needs at least one station with circuit, table and output-mapping data, but not
        ' necessarily the same station for all three. For example, with two stations where one
        ' loads fully and the other fails, NoDataAvailable becomes False and PartialDataAvailable
        ' True.
        If dsCircuit.Count > 0 AndAlso dsTable.Count > 0 AndAlso dsOutputMapping.Count > 0 Then
            NoDataAvailable = False
            ' Partial is set only after NoDataAvailable is cleared, so a binding never sees
            ' partial data reported while no data is still flagged.
            PartialDataAvailable = bHasOfflineStations
        Else
            PartialDataAvailable = False
            NoDataAvailable = True
        End If
    End Sub

#Region "Data Load Operations"
    ''' <summary>
    ''' Filters each station's cached run data to the StartDate–StopDate range, normalizes and
    ''' merges it, raises NewDataArrived, then creates or refreshes the Pareto and six-sigma
    ''' displays.
    ''' </summary>
    Async Sub GetDataByRange()
        ' Returns without touching LoadingData while initialization has not yet found data.
        If bNoDataAvailable Then
            Exit Sub
        End If
        ' Raises LoadingData so a view can show progress; the Finally below always clears it,
        ' including after the early Exit Sub paths inside the Try.
        SetField(bLoadingData, True, "LoadingData")
        Try
            Dim myTables As New Dictionary(Of String, DataTable)
            Dim sCodeField As String = ""
            Dim sOutputTable As String = ""
            For Each station As DataservSystem In myStations.Values
                ' Any station without a table list stops the whole load with a message, so
                ' stations already processed in this call produce no output either.
                If station.Tables Is Nothing Then
                    MsgBox("Unable to load Tables!")
                    Exit Sub
                End If
                ' The process maps each station GUID to the output table name used for this
                ' station.
                Dim oMapping = pProcess.ProcessSystems(station.GUID)
                Dim myTable As Table = station.Tables(oMapping.OutputTable)
                ' The table must exist and have its configured date field; otherwise the load
                ' stops with a message naming the table and field.
                If myTable Is Nothing OrElse myTable.Fields(myTable.DateField) Is Nothing Then
                    MsgBox(String.Format("Unable to load data table, invalid field name for {0}.{1}", oMapping.OutputTable, If(myTable IsNot Nothing, myTable.DateField, "")))
                    Exit Sub
                End If
                Dim myFld As Field = myTable.Fields(myTable.DateField)
                ' Cached data held by the station for that output table; only its HasValidData
                ' flag decides whether rows are taken.
                Dim oCachedSystemTable As DataservSystem.CachedSystemDataTable = station.SystemData(oMapping.OutputTable)
                ' Stations without valid cached data add no rows. sOutputTable and sCodeField end up taken
                ' from the last station that had valid data.
                If oCachedSystemTable.HasValidData Then
                    'filter dates 
                    Dim sDateFilter As String = String.Format("Convert(RunDate, 'System.DateTime')>='{0}' AND Convert(RunDate, 'System.DateTime')<='{1}'", dtStartDate.ToString("u"), dtStopDate.ToString("u"))
                    ' Both bounds are written in the universal sortable format and compared after
                    ' converting RunDate, so the table needs a RunDate column.
                    Dim FilteredRows As DataRow() = oCachedSystemTable.DataSet.Tables(0).Select(sDateFilter)
                    ' Clone copies only the schema, so the new DataSet starts empty and receives
                    ' just the selected rows.
                    Dim dsFiltered As DataSet = oCachedSystemTable.DataSet.Clone
                    For Each Row As DataRow In FilteredRows
                        ' ImportRow copies each row with its values into the table named by the
                        ' output table's database name.
                        dsFiltered.Tables(station.Tables(oMapping.OutputTable).DatabaseName).ImportRow(Row)
                    Next
                    'prepare the normalized result datatable for this table
                    Dim normalizedTable As DataTable = AlveZa.FenbeTro.BeltadorSPC.Normalization.GetNormalizedDataTable(station.Tables(oMapping.OutputTable), dsFiltered.Tables(0))
                    ' Keyed by GUID, one normalized table per station that had valid data.
                    myTables.Add(station.GUID, normalizedTable)
                    sOutputTable = oMapping.OutputTable
                    sCodeField = station.Tables(station.Tables(oMapping.OutputTable).Name).CodeField
                End If


            Next
            ' Stays Nothing, and nothing below runs, when no station had valid data; no event is
            ' raised in that case.
            Dim dtOut As DataTable = Nothing
            If myTables IsNot Nothing AndAlso myTables.Count > 0 Then
                Try
                    ' The merged table takes its columns from the first station's normalized
                    ' table, so all stations' normalized tables are expected to share that layout.
                    dtOut = myTables.Values(0).Clone
                Catch ex As Exception
                    Console.WriteLine("?")
                End Try

                ' Appends every station's rows in dictionary order. For example, stations with 3
                ' and 5 filtered rows give a merged table of 8 rows.
                For Each myTable As DataTable In myTables.Values
                    If myTable Is Nothing Then
                        Continue For
                    End If
                    For Each myRow As DataRow In myTable.Rows
                        If myRow Is Nothing Then
                            Continue For
                        End If
                        dtOut.ImportRow(myRow)
                    Next
                Next
                ' Raised before the displays are updated, so handlers see the new table while the
                ' chart still holds the previous data.
                RaiseEvent NewDataArrived(Me, dtOut)
                ' The chart and its lookup list are built only once; later loads reuse the lookup
                ' chosen from the first load's output table and code field.
                If spcParetoChart Is Nothing Then
                    ' The lookup comes from the first station's IDLOOKUPS data. If that file did not
                    ' load, no lookup list is passed. The key is built as, for example, sOutputTable
                    ' "Results" and sCodeField "Code" giving "TABLE::Results::FIELD::Code".
                    Dim lookupTable As AlveZa.LookupList = Nothing
                    Dim dsLookups As DataSet = Nothing
                    ' Uses the first station's GUID; TryGetValue leaves lookupTable as Nothing
                    ' when that station's lookup file did not load.
                    If dsIDLookups.TryGetValue(myStations(myStations.Keys(0)).GUID, dsLookups) Then
                        lookupTable = CompileLookupListCollectionFromDataset(dsLookups, {"TABLE"}).LookupListFor("TABLE::" & sOutputTable & "::FIELD::" & sCodeField)
                    End If
                    ' Assigned through SetField so a view bound to ParetoChart picks up the new
                    ' object.
                    Me.SetField(spcParetoChart, New SPCParetoDisplay("Pareto Chart of Unit Failures", dtOut, lookupTable), "ParetoChart")
                Else
                    ' Later loads only replace the chart's source data; the title and lookup list
                    ' stay as first created.
                    If dtOut IsNot Nothing Then
                        spcParetoChart.SetSourceData(dtOut)
                    End If
                End If
                ' Created lazily with the skip time passed to the constructor, then given the
                ' merged table on this and every later load.
                If spcSixSigmaValues Is Nothing Then
                    SetField(spcSixSigmaValues, New SPCDisplayObject_SingleStation(iUnitSkipTime), "SixSigmaValues")
                End If
                If dtOut IsNot Nothing Then
                    spcSixSigmaValues.SetSourceData(dtOut)
                End If
            End If
        Catch ex As NullReferenceException
            ' Null references are reported with their stack trace; no exception leaves this
            ' method, which matters because an Async Sub has no caller to catch it.
            MsgBox(String.Format("{0}{1}{2}", ex.Message, vbCrLf, ex.StackTrace))
        Catch ex As Exception
            ' Any other failure is reported the same way, and the load ends with the displays as
            ' they were.
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
        Finally
            ' Runs on every exit path, so LoadingData always returns to False and a bound progress
            ' indicator is cleared.
            SetField(bLoadingData, False, "LoadingData")
        End Try
    End Sub
#End Region
End Class
