' Reads tag values from a PLC whose setup comes from two XML files fetched over HTTP from the host
' in DSEHost and DSEPort. A background thread, started by the constructor and again by Restart,
' waits until host and port are set and downloads both files. Two WebClient completion handlers
' set GotTagList and GotEnvConfig and signal ResponseLock. ProcessFiles then builds the PLC object
' and its tag list, and the PLC's ReadComplete events fill dValues under ValuesLock. GetValue and
' GetAllValues read copies of dValues, and Close sets bKill and pulses every lock until the thread
' ends.
Imports CytaLio
Imports AlveZa.Components.Tags
Imports System.Net
Imports System.IO
Imports System.Threading
Imports System.Text

Public Class DataSourceDSE2_5 : Inherits DataSource

    Private RunThread As Thread
    Private ResponseLock As New Object
    ''' <summary>
    ''' Set by SignalResponse and cleared by the waiting thread, so a completion that arrives before
    ''' Monitor.Wait is not lost; both downloads share this one flag.
    ''' </summary>
    Private ResponseSignaled As Boolean = False
    ''' <summary>
    ''' Checked by ThreadLoop, GetDSEFiles and ProcessFiles at each step; Close sets it before
    ''' waking the thread, and Restart clears it.
    ''' </summary>
    Private bKill As Boolean = False

    Private sDSEHost As String = ""
    Private iDSEPort As Integer = 80

    ''' <summary>
    ''' Waited on by GetDSEFiles while the host is empty or the port is 0; the DSEHost and DSEPort
    ''' setters and Close pulse it.
    ''' </summary>
    Private DSEConnectionLock As New Object
    Private DSEConnection As HttpWebRequest

    Friend WithEvents TagListClient As New WebClient
    Friend WithEvents EnvConfigClient As New WebClient

    Private DSEConnectionTagList As HttpWebRequest
    Private GetTaglistQuerry As String = "/beltador/data/Taglist.xml"
    Private DSETaglist As New DataSet

    Private DSEConnectionEnvConfig As HttpWebRequest
    Private GetEnvConfigQuerry As String = "/beltador/data/DataEngineEnvironment.xml"
    Private DSEEnvConfig As New DataSet

    ''' <summary>
    ''' Set only by the download handlers after the XML parses; a failed or errored download leaves
    ''' them False, so GetDSEFiles requests that file again.
    ''' </summary>
    Private GotTagList As Boolean = False
    Private GotEnvConfig As Boolean = False

    Private dseplc As PLC

    Private bConnected As Boolean = False
    Public Overrides ReadOnly Property Connected As Boolean
        Get
            Return bConnected
        End Get
    End Property

    Private bEnabled As Boolean = True
    Public Overrides Property Enabled As Boolean
        Get
            Return bEnabled
        End Get
        Set(value As Boolean)
            bEnabled = value
        End Set
    End Property

    Private taglistLock As New Object
    ''' <summary>
    ''' Keyed by tag full name; bit tags also read the word stored here under their Source name.
    ''' </summary>
    Protected dValues As New Dictionary(Of String, Object)
    ''' <summary>
    ''' Returns a snapshot copied under ValuesLock, so callers can enumerate it while
    ''' PLCReadComplete keeps writing; each access makes a new copy.
    ''' </summary>
    Public ReadOnly Property PLCValues As Dictionary(Of String, Object)
        Get
            Monitor.Enter(ValuesLock)
            Dim dValuesCopy As New Dictionary(Of String, Object)(dValues)
            Monitor.Pulse(ValuesLock)
            Monitor.Exit(ValuesLock)
            Return dValuesCopy
        End Get
    End Property

    Public Property DSEHost As String
        Get
            Return sDSEHost
        End Get
        Set(value As String)
            ' The new value is stored before the pulse, so the thread woken in GetDSEFiles sees it
            ' when it rechecks host and port.
            sDSEHost = value
            Monitor.Enter(DSEConnectionLock)
            Monitor.Pulse(DSEConnectionLock)
            Monitor.Exit(DSEConnectionLock)
        End Set
    End Property

    Public Property DSEPort As Integer
        Get
            Return iDSEPort
        End Get
        Set(value As Integer)
            iDSEPort = value
            Monitor.Enter(DSEConnectionLock)
            Monitor.Pulse(DSEConnectionLock)
            Monitor.Exit(DSEConnectionLock)
        End Set
    End Property

    Public Sub New()
        MyBase.New
        Type = 1
        ' The thread starts before Load has set host and port, so GetDSEFiles blocks on
        ' DSEConnectionLock until the setters pulse it.
        RunThread = New Thread(AddressOf Me.ThreadLoop)
        RunThread.IsBackground = True
        RunThread.Start()
        AddHandler TagListClient.DownloadDataCompleted, AddressOf TaglistDownloadComplete
        AddHandler EnvConfigClient.DownloadDataCompleted, AddressOf EnvConfigDownloadComplete
    End Sub

#Region " Thread Loop"
    ' This function will handle the threading of this datasource. 
    ' 1. Gets dse files by making an httpprotocol request
    ' 2. Process DSE Files. 
    ' 3. Begins Reading
    '
    Private Sub ThreadLoop()
        'GetPLC Info from DSE
        Try
            ' Any exception from the download phase is logged and ends the thread, and no PLC is
            ' opened.
            Call GetDSEFiles()
        Catch ex As Exception
            DrameLix_Info.getInstance.LogEvent("Exception Occured: " + ex.Message + " : " + ex.StackTrace, DrameLix_Info.LogLevel.Severe, False)
            Return
        End Try

        Try
            Call ProcessFiles()
        Catch ex As Exception
        End Try


        ' Close may have set bKill while the files were being fetched or processed; in that case
        ' the PLC is not opened. If ProcessFiles left dseplc as Nothing, Open throws and the catch
        ' below logs it.
        If Me.bKill = False Then
            'Enable the plc
            Try
                dseplc.Open()
                ' Reading goes on through the PLC's own ReadComplete events after this thread
                ' returns.
                AddHandler dseplc.ReadComplete, AddressOf PLCReadComplete
                dseplc.BeginReading()
                DrameLix_Info.getInstance.LogEvent("Datasource: " + Name + " is PLC Connected to: " + dseplc.IPAddress + "? " & dseplc.IsConnected & " Error? " + dseplc.ErrorMessage, DrameLix_Info.LogLevel.Debug, False)

            Catch ex As Exception
                DrameLix_Info.getInstance.LogEvent("Exception Occured: " + ex.Message + " : " + ex.StackTrace, DrameLix_Info.LogLevel.Severe, False)
            End Try
            DrameLix_Info.getInstance.LogEvent("Datasource: " + Name + " thread should be dead.", DrameLix_Info.LogLevel.Debug, False)
        End If

    End Sub

    ''' <summary>
    ''' bConnected becomes True on the first completed read, and GetValue returns real values only
    ''' after that.
    ''' </summary>
    Private Sub PLCReadComplete(sender As Object, tg As AlveZa.Components.Tags.TagGroup)
        'Remember this was a successfull connection
        Me.bConnected = True

        'Loop through All values and assign them to their own dictionary. 
        For Each t As AlveZa.Components.Tags.Tag In tg.Tags.Values
            Monitor.Enter(ValuesLock)

            'Fix bits
            Try 'To get the value if the value is a bit
                ' A bit tag takes its value from the word stored under t.Source. For example, a
                ' word of 10 with BitPosition 1 gives 10 >> 1 = 5, and 5 And 1 = 1, so True;
                ' BitPosition 2 gives 2 And 1 = 0, so False. If the source word is not in dValues
                ' yet, the exception is swallowed and the tag keeps its previous Value.
                If (t.Type = AlveZa.Components.Tags.Tag.Tag_Type.BitPos) Then
                    Dim shiftedWord = dValues(t.Source) >> t.BitPosition
                    t.Value = CBool(shiftedWord And 1)
                End If
            Catch ex As Exception

            End Try

            ' Inserts the tag on its first read and overwrites it on later reads, so each full
            ' name appears once.
            If dValues.Keys.Contains(t.FullName) Then
                dValues(t.FullName) = t.Value
            Else
                dValues.Add(t.FullName, t.Value)
            End If
            Monitor.Pulse(ValuesLock)
            Monitor.Exit(ValuesLock)

            ' Runs once per tag, after ValuesLock has been released.
            DrameLix.DataSourceManager.getInstance.RunEvaluation()

        Next

    End Sub

    ''' <summary>
    ''' Returns True for an empty dictionary, and False as soon as any value differs from "[NULL]".
    ''' </summary>
    Private Function IsAllNull() As Boolean
        Dim bValue As Boolean = True
        Monitor.Enter(ValuesLock)
        'Set boolean to false when one no longer has the value of '[NULL]'
        For Each el As KeyValuePair(Of String, Object) In dValues
            If el.Value <> "[NULL]" Then
                bValue = False
                Exit For
            End If
        Next
        Monitor.Pulse(ValuesLock)
        Monitor.Exit(ValuesLock)
        Return bValue
    End Function

    Private Sub GetDSEFiles()
        If bKill Then Return

        While True
            ' Loops until host and port are both usable. The condition is checked again inside the
            ' lock so a setter pulse cannot slip in between the check and the Wait; an interrupt
            ' from Close is swallowed.
            If sDSEHost = "" OrElse iDSEPort = 0 Then
                Monitor.Enter(DSEConnectionLock)
                Try
                    If sDSEHost = "" OrElse iDSEPort = 0 Then Monitor.Wait(DSEConnectionLock)
                Catch ex As Exception

                End Try
                Monitor.Exit(DSEConnectionLock)
                If bKill Then Exit While
                Continue While
            End If

            ' Each pass reissues only the files not yet received whose client is idle, then sleeps
            ' until a handler signals. An error response also signals, so a failed file is
            ' requested again on the next pass.
            While (GotEnvConfig = False OrElse GotTagList = False)
                'Check kill?
                If bKill Then Exit Sub
                'make requests
                Try
                    'Don't make the request again, if already requested.
                    If GotTagList = False AndAlso Not TagListClient.IsBusy Then
                        DrameLix_Info.getInstance.LogEvent("DataSource: " + Name + "Sending request for taglist.", DrameLix_Info.LogLevel.Debug, False)
                        TagListClient.DownloadDataAsync(New Uri("http://" + Me.sDSEHost + ":" & iDSEPort & GetTaglistQuerry))
                    End If

                    'Don't Make the request again, if already requested.
                    If GotEnvConfig = False AndAlso Not EnvConfigClient.IsBusy Then
                        DrameLix_Info.getInstance.LogEvent("DataSource: " + Name + "Sending request for environment config.", DrameLix_Info.LogLevel.Debug, False)
                        EnvConfigClient.DownloadDataAsync(New Uri("http://" + Me.sDSEHost + ":" & iDSEPort & GetEnvConfigQuerry))
                    End If

                    'Wait for responses
                    If GotTagList = False OrElse GotEnvConfig = False Then
                        Monitor.Enter(ResponseLock)
                        Try
                            ' If a handler already signalled, the thread skips the wait; the flag
                            ' is then cleared for the next round. Interrupted waits fall through
                            ' so the bKill check below can run.
                            If Not ResponseSignaled Then Monitor.Wait(ResponseLock)
                        Catch ex As System.Threading.ThreadInterruptedException

                        End Try
                        ResponseSignaled = False
                        Monitor.Exit(ResponseLock)
                    End If

                    'Check kill?
                    If bKill Then Exit Sub

                Catch ex As WebException
                    DrameLix_Info.getInstance.LogEvent("DataSource: " + Name + "Unable to get DSE Files, trying again." + vbNewLine + ex.Message + " " + ex.StackTrace, DrameLix_Info.LogLevel.Severe, False)
                End Try
            End While
            DrameLix_Info.getInstance.LogEvent("DataSource: " + Name + " Successfully got all DSE2.5 Files.", DrameLix_Info.LogLevel.Debug, False)
            Exit While
        End While

    End Sub

    ' Marks the response as come and wakes the thread waiting on ResponseLock in GetDSEFiles.
    Private Sub SignalResponse()
        Monitor.Enter(ResponseLock)
        ResponseSignaled = True
        Monitor.Pulse(ResponseLock)
        Monitor.Exit(ResponseLock)
    End Sub

    ''' <summary>
    ''' A cancelled download does nothing, not even a signal; Close covers that case by pulsing
    ''' ResponseLock itself.
    ''' </summary>
    Private Sub TaglistDownloadComplete(sender As Object, e As DownloadDataCompletedEventArgs)
        If e.Cancelled = False Then
            If e.Error IsNot Nothing Then
                'An error occured.
                DrameLix_Info.getInstance.LogEvent("Error Occured when DataSource: " & Name & " tried to download taglist.", DrameLix_Info.LogLevel.ErrorEvent, False)
                SignalResponse()
            Else
                'Process result
                Dim response As Byte() = e.Result
                Try
                    ' GotTagList is set only after ReadXml succeeds, so a parse failure signals
                    ' with the flag still False and the file is fetched again.
                    SyncLock taglistLock
                        Me.DSETaglist.ReadXml(New StreamReader(New MemoryStream(response)))
                        GotTagList = True
                        SignalResponse()
                    End SyncLock
                Catch ex As Exception
                    DrameLix_Info.getInstance.LogEvent("Error Occured when DataSource: " & Name & " tried to read taglist.", DrameLix_Info.LogLevel.ErrorEvent, False)
                    SignalResponse()
                End Try
            End If

        End If
    End Sub

    Private Sub EnvConfigDownloadComplete(sender As Object, e As DownloadDataCompletedEventArgs)
        Try
            If e.Cancelled = False Then
                If e.Error IsNot Nothing Then
                    'Error Occured
                    DrameLix_Info.getInstance.LogEvent("Error Occured when DataSource: " & Name & " tried to download EnvConfig.", DrameLix_Info.LogLevel.ErrorEvent, False)
                    SignalResponse()
                Else
                    'Process Result
                    Dim response As Byte() = e.Result
                    ' A parse failure throws to the outer catch, which signals without setting
                    ' GotEnvConfig, so the file is requested again.
                    Me.DSEEnvConfig.ReadXml(New StreamReader(New MemoryStream(response)))

                    GotEnvConfig = True
                    SignalResponse()
                End If

            End If
        Catch ex As Exception
            DrameLix_Info.getInstance.LogEvent("Error Occured when DataSource: " & Name & " tried to read EnvConfig.", DrameLix_Info.LogLevel.ErrorEvent, False)
            SignalResponse()
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Needs both files. The PLC's type, driver and address come from the first DataEngine.Setup
    ''' row whose Tag column matches; a missing row or table throws, and dseplc is left as Nothing.
    ''' </summary>
    Private Sub ProcessFiles()
        If bKill Then Exit Sub
        Try
            ' Create a empty data table 
            Dim dtRptTable As DataTable
            Dim dsPLCs As New System.Data.DataSet("PLCS")

            'Create Table
            dtRptTable = New DataTable("PLC")
            dtRptTable.Columns.Add("PLCName")
            dtRptTable.Columns.Add("PLCType")
            dtRptTable.Columns.Add("DriverType")
            dtRptTable.Columns.Add("IP")

            Dim newrow As DataRow = dtRptTable.NewRow
            newrow.SetField(Of String)("PLCName", Name + "_PLC")
            Dim sPLCType As String = DSEEnvConfig.Tables("DataEngine.Setup").Select("Tag = 'PlcType'")(0)("Value")
            ' A PlcType value of "-1" is stored as "5"; any other value passes through as read.
            If sPLCType = "-1" Then
                sPLCType = "5"
            End If
            newrow.SetField(Of String)("PLCType", sPLCType)
            newrow.SetField(Of Object)("DriverType", DSEEnvConfig.Tables("DataEngine.Setup").Select("Tag = 'PlcDriver'")(0)("Value"))
            newrow.SetField(Of Object)("IP", DSEEnvConfig.Tables("DataEngine.Setup").Select("Tag = 'PlcAddress'")(0)("Value"))
            dtRptTable.Rows.Add(newrow)

            dsPLCs.Tables.Add(dtRptTable)

            ' The PLC is built from the single row, named after this data source with "_PLC"
            ' appended.
            dseplc = New PLC(newrow)

            Dim tl As TagList = TagUtils.Convert_DSEOldToTaglist(DSETaglist, Name + "_PLC")

            '' Run through all the tags in all the groups and tags in the taglist
            '' log the full name to a file.
            Dim myStringBuilder As StringBuilder = New StringBuilder()
            For Each tg As TagGroup In tl.TagGroups
                For Each t As Tag In tg.Tags.Values
                    myStringBuilder.Append(t.FullName)
                    myStringBuilder.Append(vbNewLine)
                Next
            Next

            ' Writes one full tag name per line to taglist_<Name>.txt in the current working
            ' directory, replacing any earlier file.
            File.WriteAllText("taglist_" + Name + ".txt", myStringBuilder.ToString())

            dseplc.TagList = tl

            DrameLix_Info.getInstance.LogEvent("DataSource: " + Name + "DSE2.5 Files Processed.", DrameLix_Info.LogLevel.Debug, False)
        Catch ex As Exception
            DrameLix_Info.getInstance.LogEvent(ex.Message + vbNewLine + ex.StackTrace, DrameLix_Info.LogLevel.Severe, False)
            dseplc = Nothing
        End Try
    End Sub


#Region "Save/Load"
    ''' <summary>
    ''' Columns are matched by name and any others are ignored. Host and Port go through the
    ''' properties so their setters wake the waiting thread.
    ''' </summary>
    Public Overrides Sub Load(dr As DataRow)
        For Each dc As DataColumn In dr.Table.Columns
            Select Case dc.ColumnName
                Case "Name"
                    Me.Name = dr(dc.ColumnName)
                Case "Description"
                    Me.Description = dr(dc.ColumnName)
                Case "Host"
                    Me.DSEHost = dr(dc.ColumnName)
                Case "Port"
                    Me.DSEPort = dr(dc.ColumnName)
                Case "Type"
                    Me.Type = dr(dc.ColumnName)
            End Select
        Next
    End Sub

    Public Overrides Function Save() As DataTable
        Dim dt As DataTable = DataTableStructure()
        Dim dr As DataRow = dt.NewRow

        dr.SetField(Of String)("Name", Me.Name)
        ' The stored type is always the DSE2_5 value, whatever Me.Type holds.
        dr.SetField(Of Integer)("Type", DataSource.SourceType.DSE2_5)
        dr.SetField(Of String)("Description", Me.Description)
        dr.SetField(Of String)("Host", Me.DSEHost)
        dr.SetField(Of Integer)("Port", Me.DSEPort)

        dt.Rows.Add(dr)

        Return dt
    End Function

    Public Overrides Function DataTableStructure() As DataTable
        Dim newDT As New DataTable("DataSource")
        newDT.Columns.Add("Name")
        newDT.Columns.Add("Type")
        newDT.Columns.Add("Description")
        newDT.Columns.Add("Host")
        newDT.Columns.Add("Port")
        Return newDT
    End Function
#End Region

    Public Overrides Sub Close()
        ' bKill is set first so that every check in the thread loop sees it once the waits below
        ' are released.
        bKill = True
        bConnected = False
        Try
            RemoveHandler dseplc.ReadComplete, AddressOf PLCReadComplete
            dseplc.Close()
            dseplc = Nothing
        Catch ex As Exception

        End Try

        'Kill the taglist client and the EnvConfigClient
        Try
            Me.TagListClient.CancelAsync()
            Me.EnvConfigClient.CancelAsync()
        Catch ex As Exception
            DrameLix_Info.getInstance.LogEvent("DataSource: " + Name + " Failed to abort HTTPWebRequest.", DrameLix_Info.LogLevel.Debug, False)
        End Try

        ' Repeats until the thread ends, because it may be in the host wait, the response wait or
        ' between them. Each pass interrupts the thread, cancels both clients and pulses both
        ' locks.
        While RunThread.IsAlive
            RunThread.Interrupt()
            'make sure taglist request isn't submitted
            Me.TagListClient.CancelAsync()
            'make sure sleeping loop is released
            Monitor.Enter(DSEConnectionLock)
            Monitor.Pulse(DSEConnectionLock)
            Monitor.Exit(DSEConnectionLock)
            RunThread.Interrupt()

            'now EnvConfig
            Me.EnvConfigClient.CancelAsync()

            'make sure sleeping loop is released
            Monitor.Enter(ResponseLock)
            Monitor.Pulse(ResponseLock)
            Monitor.Exit(ResponseLock)
        End While
    End Sub

    ''' <summary>
    ''' Close ends the old thread and sets dseplc to Nothing. The flags and datasets are then reset
    ''' so the new thread downloads and parses both files again; dValues keeps its old entries.
    ''' </summary>
    Public Overrides Sub Restart()
        Close()
        bKill = False
        GotTagList = False
        GotEnvConfig = False
        DSETaglist = New DataSet
        DSEEnvConfig = New DataSet
        RunThread = New Thread(AddressOf Me.ThreadLoop)
        RunThread.IsBackground = True
        RunThread.Start()
    End Sub

    Public Overrides Function GetValue(str As String) As ValidationStruct
        Dim vs As New ValidationStruct
        vs.hash = GetHash()

        ' Until the first PLC read completes, every name returns "CouldNotProcessValue".
        If Not Connected Then
            vs.value = "CouldNotProcessValue"
            Return vs
        End If

        'Assume we have connected to the PLC.
        'Get the values out of the plc.  If it does not exist, send back 
        'our standard 'couldnotprocessvalue

        If PLCValues.Keys.Contains(str) Then
            vs.value = Me.PLCValues(str)
        Else
            vs.value = "CouldNotProcessValue"
        End If

        Return vs

    End Function

    Public Overrides Function GetAllValues() As Dictionary(Of String, Object)
        ' Returns a copy, so changes by the caller do not reach dValues.
        Return Me.PLCValues
    End Function

    Public Overrides Function GetHash() As String
        Return "DataSourceDSE2.5"
    End Function

End Class
