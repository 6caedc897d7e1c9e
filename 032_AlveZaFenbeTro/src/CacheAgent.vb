' Drains a folder-based cache of pending output records into their destination databases. A single
' instance, created on first request, reads the table and manual-operation definitions once and
' derives from them the list of subfolders under OutputCache to scan. ProcessOutputCache walks
' those subfolders under the shared lock and hands each cached XML file to ProcessOutputCacheFile.
' That method makes sure the destination table exists, inserts the record and deletes the file on
' success; otherwise it appends error reports or moves the file into a Failures folder. A
' per-destination failure counter throttles retries against a failing database, and
' AttemptFailureRetry later replays files that ended up in Failures folders.
Imports System.Exception
Imports System.IO
Imports System.Text
Imports System.Timers
Imports System.Xml
Imports System.Data.SqlClient
''' <summary>
''' A class used to house configuration loading through XML
''' </summary>

Public Class CacheAgent
#Region "Shared Functionality"
    'maintain a static instance of the class
    Private Shared myInstance As CacheAgent
    'maintain an static object to be used to syncronize when a new instance is requested
    Private Shared objSyncLock As New Object
    Private Shared AllDataservDatabases As New FenbeTrobaseCollection
    Private DataservEngineParse As Func(Of String, Object)

    ''' <summary>
    ''' Protected, so instances come only from GetInstance or a subclass. The definitions are read
    ''' here once, so edits to Table.xml or ManualOperation.xml are not seen until a new instance is
    ''' built.
    ''' </summary>
    Protected Sub New()
        'load all of the configuration data
        LoadDatabases()
    End Sub
    'Return an instance of the configuration provider
    Public Shared Function GetInstance() As CacheAgent
        ' The null check and creation happen under objSyncLock, so two threads calling at once
        ' cannot both build an instance and load the files twice. ProcessOutputCache takes the
        ' same lock, so a cache pass and first-time creation never overlap.
        SyncLock objSyncLock
            If (myInstance Is Nothing) Then
                myInstance = New CacheAgent()
            End If
            Return myInstance
        End SyncLock
    End Function

    ''' <summary>
    ''' Builds sSubdirectories, the relative folder names under OutputCache that ProcessOutputCache
    ''' scans: one entry per table definition, then one per manual operation prefixed with
    ''' ManualOperations\. A missing or malformed file makes ReadXml throw, and since nothing here
    ''' catches it, the exception escapes the constructor and GetInstance.
    ''' </summary>
    Private Sub LoadDatabases()
        ' Load the Tables
        Dim tableSchema As DataSet = New DataSet
        ' The inline schema shapes the DataSet before the file is read. Each Table element becomes
        ' a row in the DataSet table named Table, with repeated KeyField and Field children as
        ' related tables. Optional elements may be absent, and elements such as DisableProcessing,
        ' LoadRange and UseUTC have defaults. The xs:unique constraint requires each Table Name to
        ' be distinct.
        tableSchema.ReadXmlSchema(New IO.StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""TABLES"">    <xs:complexType>      <xs:sequence>        <xs:element maxOccurs=""unbounded"" name=""Table"">          <xs:complexType>            <xs:sequence>              <xs:element name=""Name"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""DatabaseName"" type=""xs:string"" />              <xs:element name=""Display"" type=""xs:string"" />              <xs:element name=""StorageType"" type=""xs:int"" />              <xs:element name=""CommandType"" type=""xs:int"" />              <xs:element name=""IdentityColumn"" type=""xs:string"" />              <xs:element name=""AppendMethod"" type=""xs:int"" />              <xs:element name=""ConnectionString"" type=""xs:string"" />              <xs:element name=""SchemaStyle"" type=""xs:int"" />              <xs:element name=""SchemaLocation"" type=""xs:string"" />              <xs:element name=""ShownInOutputView"" type=""xs:boolean"" />              <xs:element name=""DisableProcessing"" type=""xs:boolean"" default=""false"" />              <xs:element name=""DisableProcessing_User"" type=""xs:string"" default="""" />              <xs:element name=""DisableProcessing_Date"" type=""xs:dateTime"" default=""1970-01-01T00:00:00"" />              <xs:element name=""IsSnifferTable"" type=""xs:boolean"" default=""false"" />              <xs:element name=""AutoLoad"" type=""xs:boolean"" default=""false"" />              <xs:element name=""LoadRange"" type=""xs:int"" default=""30"" />              <xs:element name=""UseUTC"" type=""xs:boolean"" default=""false"" />              <xs:element minOccurs=""0"" name=""TemplateFile"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""CodeField"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""SerialField"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""ModelField"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""DateField"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""LocalCacheTable"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""LocalCacheStyle"" type=""xs:int"" />              <xs:element minOccurs=""0"" name=""LocalCacheFailoverStyle"" type=""xs:int"" />              <xs:element maxOccurs=""unbounded"" name=""KeyField"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""Name"" type=""xs:string"" />                  </xs:sequence>                </xs:complexType>              </xs:element>              <xs:element maxOccurs=""unbounded"" name=""Field"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""Name"" type=""xs:string"" />                    <xs:element name=""Display"" type=""xs:string"" />                    <xs:element name=""DataType"" type=""xs:string"" />                    <xs:element name=""DefaultValue"" type=""xs:string"" default="""" />                  </xs:sequence>                </xs:complexType>              </xs:element>            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType> <xs:unique name=""Constraint2"">" & vbCrLf &
                            "              <xs:selector xpath="".//Table"" />" & vbCrLf &
                            "              <xs:field xpath=""Name"" />" & vbCrLf &
                            "              </xs:unique> </xs:element></xs:schema>"))
        ' ConfigurationDataPath is concatenated directly with the file name, so it has to end with
        ' a path separator.
        tableSchema.ReadXml(AlveZa.Global.Configuration.ConfigurationDataPath & "Table.xml")

        ' Load the manual operations
        Dim opsXml As New DataSet
        ' Same approach for manual operations: each SEQUENCE holds one OPERATION, whose rows land
        ' in the DataSet table OPERATION, and the xs:unique constraint requires OPERATION names to
        ' be distinct.
        opsXml.ReadXmlSchema(New IO.StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""SEQUENCEOFOPERATIONS"">    <xs:complexType>      <xs:sequence>        <xs:element maxOccurs=""unbounded"" name=""SEQUENCE"">          <xs:complexType>            <xs:sequence>              <xs:element minOccurs=""0"" name=""Name"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""EntryPoint"" type=""xs:string"" />              <xs:element name=""OPERATION"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""Name"" type=""xs:string"" />                    <xs:element name=""Type"" type=""xs:int"" />                    <xs:element name=""Display"" type=""xs:string"" />                    <xs:element name=""TriggerType"" type=""xs:int"" />                    <xs:element name=""Trigger"" type=""xs:string"" />                    <xs:element name=""TriggerValue"" type=""xs:string"" />                    <xs:element name=""SpecificScreen"" type=""xs:string"" default="""" />                    <xs:element minOccurs=""0"" name=""Table"">                      <xs:complexType>                        <xs:sequence>                          <xs:element name=""Name"" type=""xs:string"" />                        </xs:sequence>                      </xs:complexType>                    </xs:element>                    <xs:element minOccurs=""0"" name=""ReadTag"">                      <xs:complexType>                        <xs:sequence>                          <xs:element name=""Name"" type=""xs:string"" />                        </xs:sequence>                      </xs:complexType>                    </xs:element>                    <xs:element minOccurs=""0"" name=""ReadTagGroup"">                      <xs:complexType>                        <xs:sequence>                          <xs:element name=""Name"" type=""xs:string"" />                        </xs:sequence>                      </xs:complexType>                    </xs:element>                    <xs:element minOccurs=""0"" name=""WriteTag"">                      <xs:complexType>                        <xs:sequence>                          <xs:element name=""Name"" type=""xs:string"" />                        </xs:sequence>                      </xs:complexType>                    </xs:element>                    <xs:element name=""WriteTagGroup"">                      <xs:complexType>                        <xs:sequence>                          <xs:element name=""Name"" type=""xs:string"" />                        </xs:sequence>                      </xs:complexType>                    </xs:element>                    <xs:element maxOccurs=""unbounded"" name=""OperationField"">                      <xs:complexType>                        <xs:sequence>                          <xs:element name=""Name"" type=""xs:string"" />                          <xs:element name=""Display"" type=""xs:string"" />                          <xs:element name=""DataType"" type=""xs:string"" />                          <xs:element name=""LookupList"" type=""xs:string"" />                          <xs:element name=""Required"" type=""xs:boolean"" />                          <xs:element name=""Direction"" type=""xs:int"" />                          <xs:element name=""Source"" type=""xs:string"" />                          <xs:element name=""Destination"" type=""xs:string"" />                        </xs:sequence>                      </xs:complexType>                    </xs:element>                    <xs:element minOccurs=""0"" maxOccurs=""unbounded"" name=""SpawnOperation"">                      <xs:complexType>                        <xs:sequence>                          <xs:element name=""Name"" type=""xs:string"" />                          <xs:element name=""TriggerType"" type=""xs:string"" />                          <xs:element name=""Trigger"" type=""xs:string"" />                          <xs:element name=""TriggerValue"" type=""xs:string"" />                        </xs:sequence>                      </xs:complexType>                    </xs:element>                    <xs:element minOccurs=""0"" name=""Prompt"">                      <xs:complexType>                        <xs:sequence>                          <xs:element name=""Display"" type=""xs:string"" />                          <xs:element name=""PromptType"" type=""xs:int"" />                          <xs:element name=""Field"">                            <xs:complexType>                              <xs:sequence>                                <xs:element name=""Name"" type=""xs:string"" />                                <xs:element name=""Display"" type=""xs:string"" />                                <xs:element name=""DataType"" type=""xs:string"" />                                <xs:element name=""Required"" type=""xs:boolean"" />                              </xs:sequence>                            </xs:complexType>                          </xs:element>                        </xs:sequence>                      </xs:complexType>                    </xs:element>                  </xs:sequence>                </xs:complexType>              </xs:element>            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType> <xs:unique name=""Constraint2"">" & vbCrLf &
                            "              <xs:selector xpath="".//OPERATION"" />" & vbCrLf &
                            "              <xs:field xpath=""Name"" />" & vbCrLf &
                            "              </xs:unique>  </xs:element></xs:schema>"))
        opsXml.ReadXml(AlveZa.Global.Configuration.ConfigurationDataPath & "ManualOperation.xml")

        'Load each directory into the collection
        For iLoop = 0 To tableSchema.Tables("Table").Rows.Count - 1
            'add a row to the directory collection
            If sSubdirectories Is Nothing Then
                ' First entry: the array is created with one slot, which the assignment below
                ' fills.
                ReDim sSubdirectories(0)
            Else
                ' Grows the array by one slot while keeping earlier entries. ReDim takes an upper
                ' bound, so passing the current Length adds exactly one element (Length 3 gives
                ' bounds 0 to 3).
                ReDim Preserve sSubdirectories(sSubdirectories.Length)
            End If
            ' Table names are used directly as folder names, so a table named Orders is scanned at
            ' OutputCache\Orders.
            sSubdirectories(sSubdirectories.Length - 1) = tableSchema.Tables("Table").Rows(iLoop).Item("Name")
        Next
        ' Operations are appended after the tables, so their folders are scanned after all table
        ' folders in each pass.
        For iLoop = 0 To opsXml.Tables("OPERATION").Rows.Count - 1
            'add a row to the directory collection
            If sSubdirectories Is Nothing Then
                ReDim sSubdirectories(0)
            Else
                ReDim Preserve sSubdirectories(sSubdirectories.Length)
            End If
            ' Operation folders sit one level deeper; an operation named Weigh is scanned at
            ' OutputCache\ManualOperations\Weigh.
            sSubdirectories(sSubdirectories.Length - 1) = "ManualOperations\" & opsXml.Tables("OPERATION").Rows(iLoop).Item("Name")
        Next

    End Sub

    ''' <summary>
    ''' Replays files that earlier passes moved into Failures folders. Only a Failures folder
    ''' directly under each top-level folder of OutputCache is visited, and each file is tried once
    ''' per call. On success the file is deleted; otherwise it stays where it is. It neither takes
    ''' objSyncLock nor reads or updates FailedAttempts.
    ''' </summary>
    Public Sub AttemptFailureRetry(ByVal myLog As Log, ByVal tables As TableCollection)
        Try
            Dim sOutputRootDirectory As String = AlveZa.Global.Configuration.ConfigurationDataPath & "OutputCache\"
            Dim outputRoot As New DirectoryInfo(sOutputRootDirectory)
            ' GetDirectories throws if OutputCache does not exist. The outer Catch logs that, and
            ' the call ends without retrying anything.
            For Each dir As DirectoryInfo In outputRoot.GetDirectories()

                Dim tableName As String = dir.Name
                ' Folders named after a table with DisableProcessing set are left untouched. A
                ' folder whose name matches no table is still scanned, since only a found table
                ' can be skipped.
                If tables(tableName) IsNot Nothing AndAlso tables(tableName).DisableProcessing Then
                    Continue For
                End If
                ' Find the Failure Directory.
                Dim failureDir = New DirectoryInfo($"{dir.FullName}\Failures\")
                If failureDir.Exists Then
                    myLog.AddLogItem($"Attempting to retry write failure {failureDir.FullName}", LogItem.BeltadorEvents.DataservEngine, LogLevel.Critical)
                    ' Each file gets its own Try, so one unreadable or failing file is logged and
                    ' the loop moves on to the next.
                    For Each file As FileInfo In failureDir.GetFiles()
                        Try
                        Dim dsOutput As New DataSet()
                        ' ReadSchema takes the schema stored inside the cached file, matching
                        ' files saved with XmlWriteMode.WriteSchema as AddErrorReport does, so
                        ' column types come back as written.
                        dsOutput.ReadXml(file.FullName, XmlReadMode.ReadSchema)

                        'Get the table Schema
                        Dim myOutputTable As Table = tables(dsOutput.Tables("DESTINATION").Rows(0).Item("Name"))

                        ' The target database comes from the table looked up by the Name in the
                        ' file's first DESTINATION row; the folder the file sits in plays no part
                        ' in that choice.
                        Dim currentDB = myOutputTable.Database
                        Dim message As String = ""
                        ' When the database cannot be reached, the file is skipped without a log
                        ' entry and stays in Failures for a later call.
                        If currentDB.CanConnect(message) Then
                            'attempt to open the output table
                            'See if the table exists
                            Dim bTableExists As Boolean = myOutputTable.Database.TableExists(myOutputTable.DatabaseName)

                            ' A missing table is created only when the table's AppendMethod is
                            ' InsertCreateNew. For any other method, a missing table leaves the
                            ' file untouched.
                            If bTableExists = False AndAlso myOutputTable.AppendMethod = Table.AppendMethods.InsertCreateNew Then
                                'create the table
                                myLog.AddLogItem("Attempting to create table '" & myOutputTable.DatabaseName & "' related to DataServ Table '" & myOutputTable.Name & "'.", LogItem.BeltadorEvents.TableCreation, LogLevel.Critical)
                                bTableExists = myOutputTable.Database.CreateTable(myOutputTable)
                                If bTableExists Then
                                    myLog.AddLogItem("Table '" & myOutputTable.DatabaseName & "' related to DataServ Table '" & myOutputTable.Name & "' created successfully.", LogItem.BeltadorEvents.TableCreated, LogLevel.Critical)
                                Else
                                    myLog.AddLogItem("Failed to create '" & myOutputTable.DatabaseName & "' related to DataServ Table '" & myOutputTable.Name & "'.", LogItem.BeltadorEvents.TableCreationFailed, LogLevel.Critical)
                                End If
                            End If

                            ' Only a successful insert is logged. A failed insert leaves the file
                            ' in Failures with no entry.
                            If bTableExists Then
                                'add the values to the table
                                If myOutputTable.Database.InsertOutputRow(dsOutput, myOutputTable, "") Then
                                    'log that the insert was successful
                                    myLog.AddLogItem($"{file.Name} success!", LogItem.BeltadorEvents.TableCreation, LogLevel.Critical)
                                    ' Deleting only after a successful insert keeps the record on
                                    ' disk until it has reached the database.
                                    file.Delete()
                                End If
                            End If
                        End If
                        Catch exFile As Exception
                            ' The file stays in Failures, and the loop continues with the next
                            ' file.
                            myLog.AddLogItem($"Failed to retry failure file '{file.FullName}'.", LogItem.BeltadorEvents.DataservEngine, exFile.Message, exFile.StackTrace, LogLevel.Critical)
                        End Try
                    Next
                End If
            Next

        Catch ex As Exception
            ' Only exceptions outside the per-file handler land here, such as a missing
            ' OutputCache folder.
            myLog.AddLogItem("Issue retrying write failures.", LogItem.BeltadorEvents.DataservEngine, ex.Message, ex.StackTrace, LogLevel.Critical)
        End Try
    End Sub

    '/// <summary>
    '/// Looks at the items in the cache and attempt to write them back to the SQL Server.
    '/// </summary>
    '/// <param name="myLog"></param>
    '/// <param name="tables"></param>
    Public Sub ProcessOutputCache(ByVal myLog As Log, ByVal myTables As TableCollection, Parse As Func(Of String, Object), ByRef bStopOnFileError As Boolean, Notify As Func(Of String, String))
        ' Holding objSyncLock for the whole pass keeps two passes from processing the same files
        ' or updating FailedAttempts at the same time. Exit Sub inside SyncLock still releases the
        ' lock.
        SyncLock objSyncLock
            'iterate through the cache extracting the files to write
            Try
                ' Collects the names of disabled tables met during the pass; each name is added
                ' once, no matter how many files target it.
                Dim aDisabledProcessedTables As List(Of String) = New List(Of String)
                'Set the parser
                DataservEngineParse = Parse
                'find the location of the Configuration File to save to
                Dim sXMLFileLocation As String = AlveZa.Global.Configuration.ConfigurationDataPath
                sXMLFileLocation &= "OutputCache\"
                ' There is nothing to scan when neither definition file produced an entry.
                If sSubdirectories Is Nothing Then
                    Exit Sub
                End If
                ' Folders are visited in the order LoadDatabases added them: tables first, then
                ' manual operations.
                For iLoop As Integer = 0 To sSubdirectories.Length - 1
                    If sSubdirectories IsNot Nothing Then
                        If sSubdirectories(iLoop) IsNot Nothing Then
                            ' A listed folder that does not exist yet is skipped, so tables that
                            ' have never cached output cost only this check.
                            If IO.Directory.Exists(sXMLFileLocation & sSubdirectories(iLoop)) Then
                                Dim Files As String() = IO.Directory.GetFiles(sXMLFileLocation & sSubdirectories(iLoop))
                                If Files Is Nothing Then
                                    Exit Sub
                                Else
                                    ' ProcessOutputCacheFile returns an empty string to go on,
                                    ' continue for when the file was skipped for a disabled table,
                                    ' and exit for when the database could not be reached.
                                    ' bStopOnFileError is passed by reference, so the caller sees
                                    ' it set to True when a cached file could not be deleted after
                                    ' its row was inserted.
                                    For iFile As Integer = 0 To Files.Length - 1
                                        'This process goes through the files in a directory while taking the file name (qa) out and moves down to the sSub level 
                                        Dim ShouldExitOut As String = ProcessOutputCacheFile(Files(iFile), myLog, myTables, bStopOnFileError, Notify, aDisabledProcessedTables)
                                        If ShouldExitOut = "continue for" Then
                                            Continue For
                                        ElseIf ShouldExitOut = "exit for" Then
                                            ' Leaves only the file loop. The remaining files of
                                            ' this folder wait for a later pass, while the next
                                            ' folder is still processed.
                                            Exit For
                                        End If
                                        'This processes the message that came from OutputCacheFile
                                    Next
                                End If
                            End If
                        End If
                    End If
                Next

                Dim iCountDisabledTables As Integer = aDisabledProcessedTables.Count

            Catch ex As System.Exception
                ' Any exception escaping the per-file handling ends the whole pass here after
                ' logging; files already handled keep their results.
                myLog.AddLogItem("Issue Processing Cache.", LogItem.BeltadorEvents.Caching, ex.Message, ex.StackTrace, LogLevel.Critical)
            End Try
        End SyncLock
    End Sub
    ''' <summary>
    ''' Handles one cached file and tells the caller how to continue. The record is read with its
    ''' embedded schema and routed by the first DESTINATION row's Name to a Table. It is written
    ''' through that table's Database, with FailedAttempts deciding whether a write is attempted at
    ''' all. A failed insert rewrites the file with an extra error report, a read failure moves it
    ''' to Failures, and an IOException leaves it for the next pass.
    ''' </summary>
    Private Function ProcessOutputCacheFile(cacheFile As String, myLog As Log, myTables As TableCollection, ByRef bStopOnFileError As Boolean, Notify As Func(Of String, String), ByRef disabledProcessedTable As List(Of String)) As String
        ' Stays empty unless a disabled table or an unreachable database asks the caller to skip
        ' or stop.
        Dim sReturnString As String = String.Empty
        Dim dsOutput As New DataSet()
        Try
            Dim sMessage As String = ""
            ' Errors reading the file go to the outer handlers. An IOException, for example from a
            ' file still locked by its writer, is only logged, while anything else, such as
            ' malformed XML, moves the file to Failures.
            dsOutput.ReadXml(cacheFile, XmlReadMode.ReadSchema)
            ' Exceptions inside this block are treated as connection or write failures: they count
            ' against the destination and add an error report to the file instead of moving it.
            Try
                'Get the table Schema
                Dim myOutputTable As Table = myTables(dsOutput.Tables("DESTINATION").Rows(0).Item("Name"))
                ' Any exception raised while checking DisableProcessing is ignored, and processing
                ' carries on with the write.
                Try
                    ' The file of a disabled table is left in the cache, and the table name is
                    ' recorded once in the caller's list.
                    If myOutputTable.DisableProcessing Then
                        If Not disabledProcessedTable.Contains(myOutputTable.Name) Then
                            disabledProcessedTable.Add(myOutputTable.Name)
                        End If
                        sReturnString = "continue for"
                        Return sReturnString
                    End If
                Catch exDisable As Exception
                End Try

                'We're gaining a reference to the datasets information to be used for the write command for it.

                Dim checkKey As String = myOutputTable.DatabaseName
                ' The counter is keyed by the table's DatabaseName, so every file aimed at the
                ' same destination table shares one count. A first sighting starts it at zero.
                If Not FailedAttempts.ContainsKey(checkKey) Then
                    FailedAttempts(checkKey) = 0
                End If

                Dim dbFailedAttempts As Integer = FailedAttempts(checkKey)
                ' Counts 0 to 4 attempt a write. From 5 to 499, each file only bumps the count,
                ' with no connection made and the file left in the cache. At 500, the caller is
                ' notified and the count goes back to zero. For example, after five failed writes
                ' the count is 5; the next 495 files for that table raise it to 500, the file
                ' after that triggers Notify and the reset, and the one following tries the
                ' database again.
                If dbFailedAttempts < 5 Then
                    Dim message As String = ""
                    ' CanConnect fills message on failure; the same variable then carries
                    ' InsertOutputRow's error text below.
                    If myOutputTable.Database.CanConnect(message) Then
                        'attempt to open the output table
                        'See if the table exists
                        Dim bTableExists As Boolean = myOutputTable.Database.TableExists(myOutputTable.DatabaseName)

                        ' Only AppendMethod InsertCreateNew allows creating a missing table, and a
                        ' failed creation counts as one failure for this destination.
                        If bTableExists = False AndAlso myOutputTable.AppendMethod = Table.AppendMethods.InsertCreateNew Then
                            'create the table
                            myLog.AddLogItem("Attempting to create table '" & myOutputTable.DatabaseName & "' related to DataServ Table '" & myOutputTable.Name & "'.", LogItem.BeltadorEvents.TableCreation, LogLevel.Critical)
                            bTableExists = myOutputTable.Database.CreateTable(myOutputTable)
                            If bTableExists Then
                                myLog.AddLogItem("Table '" & myOutputTable.DatabaseName & "' related to DataServ Table '" & myOutputTable.Name & "' created successfully.", LogItem.BeltadorEvents.TableCreated, LogLevel.Critical)
                            Else
                                FailedAttempts(checkKey) = dbFailedAttempts + 1
                                myLog.AddLogItem("Failed to create '" & myOutputTable.DatabaseName & "' related to DataServ Table '" & myOutputTable.Name & "'.", LogItem.BeltadorEvents.TableCreationFailed, LogLevel.Critical)
                            End If
                        End If

                        ' Reached with bTableExists True either because the table was already
                        ' there or because it was just created.
                        If bTableExists Then
                            'add the values to the table
                            Try
                                ' Converts the record's timestamps before the insert when the
                                ' table asks for UTC. A failure is logged, and the insert still
                                ' goes ahead with the values as they are.
                                If myOutputTable.UseUTC Then ConvertOutputRecordToUTC(dsOutput)
                            Catch utcEx As Exception
                                myLog.AddLogItem("Failed to convert to UTC '" & cacheFile & "'", LogItem.BeltadorEvents.Caching, LogLevel.Critical)
                            End Try

                            'insert the row
                            If myOutputTable.Database.InsertOutputRow(dsOutput, myOutputTable, message) Then
                                ' The counter is reset before the delete, then raised again if the
                                ' delete fails, so a stuck file counts as one failure even though
                                ' its row was written.
                                Try
                                    FailedAttempts(checkKey) = 0  'Write was successful reset it.
                                    File.Delete(cacheFile)
                                Catch ex As Exception
                                    FailedAttempts(checkKey) = dbFailedAttempts + 1
                                    myLog.AddLogItem("Failed to delete file '" & cacheFile & "'", LogItem.BeltadorEvents.DataAccess, ex.Message, ex.StackTrace, LogLevel.Critical)
                                    ' Signals the caller through the ByRef flag that a file could
                                    ' not be removed. The file stays in the cache and is read and
                                    ' inserted again on a later pass.
                                    bStopOnFileError = True
                                End Try
                            Else
                                FailedAttempts(checkKey) = dbFailedAttempts + 1
                                myLog.AddLogItem("Failed to insert row into table '" & myOutputTable.DatabaseName & "' related to DataServ Table '" & myOutputTable.Name & "'.  Message was: '" & message & "'", LogItem.BeltadorEvents.OutputWriteFailed, LogLevel.Critical)
                                ' The file is rewritten with one more error report and is moved to
                                ' Failures once it holds more than three.
                                AddErrorReport(dsOutput, cacheFile, message)
                            End If
                        Else
                            ' A table that is missing and was not created counts as one failure;
                            ' the file stays in the cache with no error report added.
                            FailedAttempts(checkKey) = dbFailedAttempts + 1
                            myLog.AddLogItem("Failed to insert row into table '" & myOutputTable.DatabaseName & "' related to DataServ Table '" & myOutputTable.Name & "' because the table does not exist.", LogItem.BeltadorEvents.OutputWriteFailed, LogLevel.Critical)
                        End If
                    Else
                        ' A connection failure also counts once, and the return value makes the
                        ' caller stop scanning the current folder for this pass.
                        FailedAttempts(checkKey) = dbFailedAttempts + 1
                        myLog.AddLogItem("Output processing being skipped for table '" & myOutputTable.Name & "' Cannot connect to database at " & myOutputTable.Database.ConnectionString, LogItem.BeltadorEvents.DatabaseConnectionFailed, LogLevel.Critical)
                        sReturnString = "exit for"
                        Return sReturnString
                    End If
                ElseIf dbFailedAttempts > 4 AndAlso dbFailedAttempts < 500 Then
                    ' While throttled, the file is neither written nor touched; only the counter
                    ' moves.
                    FailedAttempts(checkKey) = FailedAttempts(checkKey) + 1
                ElseIf FailedAttempts(checkKey) >= 500 Then
                    ' Notify receives the destination key, and the counter reset lets the next
                    ' file try a write again.
                    Notify("Critical Error! Failed to write output data over five hundred times! DB: " & checkKey)
                    myLog.AddLogItem("Failed 5 times or more AND passed timeout, resetting write timeout for " & myOutputTable.Name, LogItem.BeltadorEvents.OutputWriteFailed, LogLevel.Critical)
                    FailedAttempts(checkKey) = 0
                End If
            Catch ex As Exception
                ' The key is looked up again from the file because myOutputTable is declared
                ' inside the Try block. If this lookup or any line of this handler throws, the
                ' outer handler treats the file as unreadable and moves it to Failures.
                Dim checkKey As String = CType(myTables(dsOutput.Tables("DESTINATION").Rows(0).Item("Name")), Table).DatabaseName
                FailedAttempts(checkKey) = FailedAttempts(checkKey) + 1
                Dim sErrorMessage As String = "Failed DB Connection: " & ex.Message & " " & ex.StackTrace
                ' Passing False marks the report as written while disconnected, so the file keeps
                ' at most the latest 25 reports and is never moved to Failures by this path.
                AddErrorReport(dsOutput, cacheFile, sErrorMessage, False)
                ' The connection string logged here is taken from the DESTINATION row stored in
                ' the file rather than from the Table definition.
                myLog.AddLogItem("Failed to connect to SQL Database at '" & dsOutput.Tables("DESTINATION").Rows(0).Item("ConnectionString") & "'", LogItem.BeltadorEvents.DatabaseConnectionFailed, ex.Message, ex.StackTrace, LogLevel.Critical)
            End Try
        Catch ioEx As IO.IOException
            ' The file is left in place, so the next pass reads it again.
            myLog.AddLogItem($"IOException on '{cacheFile}'.", LogItem.BeltadorEvents.DataAccess, ioEx.Message, ioEx.StackTrace, LogLevel.Critical)
        Catch ex As Exception
            myLog.AddLogItem("Could not open file '" & cacheFile & "'", LogItem.BeltadorEvents.DataAccess, ex.Message, ex.StackTrace, LogLevel.Critical)
            Try
                ' Unreadable files leave the active cache; AttemptFailureRetry may pick them up
                ' later from Failures.
                MoveFileToFailures(cacheFile)
                myLog.AddLogItem("Failed file moved to Failures.", LogItem.BeltadorEvents.DataservEngine, LogLevel.Critical)
            Catch exFile As Exception
                myLog.AddLogItem("Could not move file.", LogItem.BeltadorEvents.DataAccess, exFile.Message, exFile.StackTrace, LogLevel.Critical)
            End Try
        End Try

        ' An empty string means the caller continues with the next file as usual.
        Return sReturnString
    End Function

    ''' <summary>
    ''' Rewrites DateTimeOffset values in table Table1 in place. ToUniversalTime keeps the instant
    ''' and sets the offset to zero, so 10:00 +02:00 becomes 08:00 +00:00. Only Table1 is touched. A
    ''' DBNull cell makes DirectCast throw, which the caller catches and logs before inserting
    ''' anyway.
    ''' </summary>
    Private Sub ConvertOutputRecordToUTC(dsOutput As DataSet)
        For Each col As DataColumn In dsOutput.Tables("Table1").Columns
            Select Case col.DataType
                Case GetType(DateTime)
                    Console.WriteLine("TODO datetime to utc")
                Case GetType(DateTimeOffset)
                    For Each row As DataRow In dsOutput.Tables("Table1").Rows
                        row(col) = DirectCast(row(col), DateTimeOffset).ToUniversalTime()
                    Next
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Adds an Error Report to the output structure.
    ''' </summary>
    ''' <param name="dsOutput">The entire source to serialize back out to a file.</param>
    ''' <param name="sFilePath">The location the file to save the values to.</param>
    ''' <param name="sErrorMessage">The reason the original test could not be outputted.</param>
    ''' <param name="bConnected">True unless the server is not capable of being connected to from the middle layer.</param>
    Private Sub AddErrorReport(ByVal dsOutput As DataSet, ByVal sFilePath As String, ByVal sErrorMessage As String, Optional bConnected As Boolean = True)
        ' The ERRORREPORT table is created on first use, with a text Message column and a DateTime
        ' ErrorDate. When the file already carries earlier reports, the table is reused, so
        ' reports accumulate across passes.
        If Not dsOutput.Tables.Contains("ERRORREPORT") Then
            dsOutput.Tables.Add("ERRORREPORT")
            dsOutput.Tables("ERRORREPORT").Columns.Add("Message")
            dsOutput.Tables("ERRORREPORT").Columns.Add("ErrorDate").DataType = GetType(DateTime)
        End If
        Dim drError As DataRow = dsOutput.Tables("ERRORREPORT").NewRow
        drError.Item("Message") = sErrorMessage
        drError.Item("ErrorDate") = Now
        dsOutput.Tables("ERRORREPORT").Rows.Add(drError)
        ' Disconnected reports trim the oldest rows so that at most 25 remain; with 26 rows, row 0
        ' is removed once.
        If bConnected = False Then
            While dsOutput.Tables("ERRORREPORT").Rows.Count > 25
                dsOutput.Tables("ERRORREPORT").Rows.RemoveAt(0)
            End While
        End If
        ' The file is overwritten in place with its schema included, so the next read with
        ' XmlReadMode.ReadSchema gets both the record and every report so far.
        dsOutput.WriteXml(sFilePath, XmlWriteMode.WriteSchema)
        ' For example, a file with three connected reports gets a fourth, is saved with four rows
        ' and is then moved to Failures. Disconnected reports never trigger the move.
        If dsOutput.Tables("ERRORREPORT").Rows.Count > 3 Then
            If bConnected Then
                MoveFileToFailures(sFilePath)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Moves a file to the Failures Directory.
    ''' </summary>
    ''' <param name="sFilePath">The location of the file to move.</param>
    Private Sub MoveFileToFailures(ByVal sFilePath As String)
        ' Failures is created next to the file, so a file in OutputCache\Orders goes to
        ' OutputCache\Orders\Failures under the same name.
        Dim fi As FileInfo = New FileInfo(sFilePath)
        Dim sDir As String = fi.DirectoryName
        ' A trailing separator is added so that Failures is appended as a child folder rather than
        ' joined to the folder name.
        If Not sDir.EndsWith("\") Then
            sDir &= "\"
        End If

        If Not Directory.Exists(sDir & "Failures") Then
            Directory.CreateDirectory(sDir & "Failures")
        End If

        ' File.Move throws if a file of that name already exists in Failures, and the exception
        ' reaches the caller.
        File.Move(sFilePath, sDir & "Failures\" & fi.Name)
    End Sub

    'used to house the subdirectories that need to be scanned
    Private sSubdirectories() As String = Nothing
    'Use to track the number of times a DB fails to read or write a value.
    ''' <summary>
    ''' TableName, Number of times failed since last successful read/write.
    ''' </summary>
    Private FailedAttempts As New Generic.Dictionary(Of String, Integer)

#End Region
End Class
