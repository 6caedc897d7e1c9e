' Polls a remote engine over HTTP on a timer and caches each tag's latest value under its full
' name, for the rule evaluation thread to read. Setting Enabled creates the timer if needed and
' starts it. Each tick stops the timer, downloads and decodes the tag list, and writes values into
' dValues under ValuesLock. It then restarts the timer only if the source is still enabled and
' still owns that timer instance. Close tears the timer down, and Restart is Close followed by
' Enabled = True, which is why the constructor begins polling straight away. Load and Save map the
' host, port and descriptive fields to a single "DataSource" row.
Imports System.Collections.Generic
Imports System.Data
Imports System.Threading

Public Class DataSourceDSE3
    Inherits DataSource

    ''' <summary>
    ''' Raised on a thread-pool thread every iReadTimerInterval milliseconds while running;
    ''' ReadTaglist stops it for the length of each read, so ticks never overlap.
    ''' </summary>
    Private WithEvents ReadTimer As System.Timers.Timer
    Private iReadTimerInterval As Integer = 250
    ''' <summary>
    ''' Keeps the Enabled setter from calling Start twice; it is cleared whenever Enabled is set to
    ''' False.
    ''' </summary>
    Private bReadTimerRunning As Boolean = False

    Private sDSEHost As String = ""
    Private iDSEPort As Integer = 19336

    Private bConnected As Boolean = False
    Private bEnabled As Boolean = True

    ''' <summary>
    ''' Tag full name to last read value; read and written only under ValuesLock.
    ''' </summary>
    Protected dValues As New Dictionary(Of String, Object)

    Sub New()
        ' Restart runs Close first, which disposes any timer the Enabled setter created, then
        ' enables again with a fresh, running timer.
        Type = SourceType.DSE3

        Restart()
    End Sub

    Private Sub ReadTaglist() Handles ReadTimer.Elapsed
        ' Captured locally because Close may dispose ReadTimer and set it to Nothing while this
        ' read is in progress.
        Dim tmr As System.Timers.Timer = ReadTimer
        If tmr Is Nothing Then Return
        tmr.Stop()

        Using dsEngineData As New DataSet
            ' The inline schema fixes the shape of the response, so the read below yields a table
            ' whose first row carries the ObjectData string.
            dsEngineData.ReadXmlSchema(New System.IO.StringReader("<?xml version=""1.0"" encoding=""utf-8""?>" & _
                        "<xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">" & _
                        "  <xs:element name=""BeltaDor_Response"">" & _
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

            Try
                ' The request is built from the current host and port on every tick, so changes
                ' made by Load take effect on the next read.
                dsEngineData.ReadXml("http://" & sDSEHost & ":" & iDSEPort & "/READ?TAGSCOPE=TAGLIST")

                ' ObjectData is a base64 payload decoded into a TagList. A missing row, a bad
                ' payload or a wrong type throws into the Catch, which marks the source
                ' disconnected.
                Dim TagList As AlveZa.Components.Tags.TagList = DirectCast(AlveZa.Global.Functions.DeserializeFromBase64(CStr(dsEngineData.Tables(0).Rows(0)("ObjectData"))), AlveZa.Components.Tags.TagList)

                For Each TagGroup As AlveZa.Components.Tags.TagGroup In TagList.TagGroups
                    For Each Tag As AlveZa.Components.Tags.Tag In TagGroup.Tags.Values
                        SyncLock ValuesLock
                            ' Insert-or-update, keyed by full name; values that are not in the new
                            ' list stay in the cache from earlier reads.
                            If dValues.Keys.Contains(Tag.FullName) Then
                                dValues(Tag.FullName) = Tag.Value
                            Else
                                dValues.Add(Tag.FullName, Tag.Value)
                            End If


                            Monitor.Pulse(ValuesLock)
                        End SyncLock

                        DataSourceManager.getInstance.RunEvaluation()

                    Next

                Next

                bConnected = True
            Catch ex As Exception
                bConnected = False
            End Try
        End Using

        SyncLock ValuesLock
            ' The identity check stops a disposed or replaced timer from being restarted after
            ' Close or Restart ran during the read.
            If bEnabled AndAlso tmr Is ReadTimer Then
                tmr.Start()
            End If
        End SyncLock
    End Sub

#Region "DataSource Overrides"
    ''' <summary>
    ''' Holding ValuesLock lets this wait for a tick that is currently restarting its timer. The
    ''' Enabled setter stops the timer before it is disposed.
    ''' </summary>
    Public Overrides Sub Close()
        SyncLock ValuesLock
            Enabled = False
            ReadTimer.Dispose()
            ReadTimer = Nothing
            dValues.Clear()
        End SyncLock
    End Sub

    Public Overrides Function DataTableStructure() As DataTable
        Dim dt As New DataTable("DataSource")
        dt.Columns.Add("Name")
        dt.Columns.Add("Type")
        dt.Columns.Add("Description")
        dt.Columns.Add("Host")
        dt.Columns.Add("Port")

        Return dt
    End Function

    Public Overrides Function GetAllValues() As Dictionary(Of String, Object)
        SyncLock ValuesLock
            ' Returns a shallow copy, so callers can iterate without the lock while the timer
            ' keeps updating dValues.
            Dim ret As New Dictionary(Of String, Object)(dValues)
            Monitor.Pulse(ValuesLock)
            Return ret
        End SyncLock
    End Function

    Public Overrides Function GetHash() As String
        Return "DataSourceDSE3.0"
    End Function

    ''' <summary>
    ''' Gives the string "CouldNotProcessValue" when the last read failed or the name is absent.
    ''' Lookup uses the dictionary's default comparer, so it is case-sensitive.
    ''' </summary>
    Public Overrides Function GetValue(ByVal str As String) As ValidationStruct
        Dim resp As New ValidationStruct
        resp.hash = GetHash()

        If Not Connected Then
            resp.value = "CouldNotProcessValue"
        Else
            Dim hValues = GetAllValues()

            If hValues.Keys.Contains(str) Then
                resp.value = hValues(str)
            Else
                resp.value = "CouldNotProcessValue"
            End If
        End If

        Return resp
    End Function

    ''' <summary>
    ''' Unknown columns are ignored. A DBNull or non-numeric cell makes the conversion throw, which
    ''' LoadSources catches and logs for that row.
    ''' </summary>
    Public Overrides Sub Load(ByVal dr As System.Data.DataRow)
        For Each dc As DataColumn In dr.Table.Columns
            With dc
                Select Case dc.ColumnName
                    Case "Name"
                        Name = CStr(dr(dc.ColumnName))

                    Case "Description"
                        Description = CStr(dr(dc.ColumnName))

                    Case "Host"
                        DSEHost = CStr(dr(dc.ColumnName))

                    Case "Port"
                        DSEPort = CInt(dr(dc.ColumnName))
                    Case "Type"
                        Type = CType(CInt(dr(dc.ColumnName)), SourceType)
                End Select
            End With
        Next
    End Sub

    Public Overrides Sub Restart()
        Close()

        Enabled = True
    End Sub

    Public Overrides Function Save() As System.Data.DataTable
        Dim dt As DataTable = DataTableStructure()
        Dim dr As DataRow = dt.NewRow

        dr.SetField(Of String)("Name", Name)
        ' Always writes DSE3, whatever the Type property currently holds.
        dr.SetField(Of Integer)("Type", SourceType.DSE3)
        dr.SetField(Of String)("Description", Description)

        dr.SetField(Of String)("Host", DSEHost)
        dr.SetField(Of Integer)("Port", DSEPort)

        dt.Rows.Add(dr)

        Return dt
    End Function
#End Region

#Region "Public Properties"
    Public Overrides Property Enabled() As Boolean
        Get
            Return bEnabled
        End Get
        Set(ByVal value As Boolean)
            bEnabled = value

            ' Created lazily, because Close leaves ReadTimer as Nothing.
            If ReadTimer Is Nothing Then
                ReadTimer = New System.Timers.Timer(iReadTimerInterval)
            End If

            If bEnabled Then
                If Not bReadTimerRunning Then
                    bReadTimerRunning = True
                    ReadTimer.Start()
                End If
            Else
                bReadTimerRunning = False
                ReadTimer.Stop()
            End If
        End Set
    End Property


    Public Property DSEHost() As String
        Get
            Return sDSEHost
        End Get
        Set(ByVal value As String)
            sDSEHost = value
        End Set
    End Property

    Public Property DSEPort() As Integer
        Get
            Return iDSEPort
        End Get
        Set(ByVal value As Integer)
            iDSEPort = value
        End Set
    End Property
#End Region

#Region "Overridden Properties"
    Public Overrides ReadOnly Property Connected() As Boolean
        Get
            Return bConnected
        End Get
    End Property

#End Region
End Class
