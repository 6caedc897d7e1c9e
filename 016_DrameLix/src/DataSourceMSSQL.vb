' Keeps a cached copy of the most recent rows of every table in a SQL Server database and serves
' single or averaged cell values from it. A timer calls RefreashDataSet, which opens a connection
' and lists the tables. For each table it reloads up to 15 rows, newest last, into DatabaseSet
' while holding the DSLock monitor. It then rebuilds the dValues snapshot through GetValue.
' GetValue reads a "TABLE::t::ROW::r::FIELD::c" handle, and GetRange turns the row part into
' indices.
Imports System.Threading
Imports Microsoft.Data.SqlClient
Imports AlveZa.FenbeTro
Imports System.Timers

Public Class DataSourceMSSQL
    Inherits DataSource

    Private sConnectionString As String = ""
    Private bConnected As Boolean = False

    Private DatabaseSet As DataSet
    ''' <summary>
    ''' The string object is used as the monitor for every read or rewrite of DatabaseSet, shared by
    ''' the timer thread and GetValue callers.
    ''' </summary>
    Private DSLock As String = "DSLock"

    ''' <summary>
    ''' Timer interval in milliseconds; 0 keeps SetTimer from starting the timer.
    ''' </summary>
    Private iUpdatePeriod As Integer = 0
    Private WithEvents UpdateTimer As Timers.Timer

    ''' <summary>
    ''' Overwritten for each table in turn, so after a refresh it holds the first-column value of
    ''' the bottom row of the last table processed.
    ''' </summary>
    Private previousID As String = 0

    Public Overrides Sub Close()
        ' Exceptions are swallowed, so calling Close when UpdateTimer is already Nothing does
        ' nothing.
        Try
            UpdateTimer.Stop()
            RemoveHandler UpdateTimer.Elapsed, AddressOf RefreashDataSet
            UpdateTimer.Dispose()
            UpdateTimer = Nothing
        Catch ex As Exception

        End Try
    End Sub

    Public Overrides Sub Restart()
        ' Close detaches the old timer first, so only the new timer's Elapsed handler stays
        ' attached.
        Close()
        UpdateTimer = New Timers.Timer
        AddHandler UpdateTimer.Elapsed, AddressOf RefreashDataSet
        SetTimer()
    End Sub

    Public Overrides ReadOnly Property Connected As Boolean
        Get
            Return bConnected
        End Get
    End Property

    Public Overrides Function DataTableStructure() As DataTable
        Dim dt As DataTable = New DataTable("DataSource")
        dt.Columns.Add("Name")
        dt.Columns.Add("Type")
        dt.Columns.Add("Description")
        dt.Columns.Add("ConnectionString")
        dt.Columns.Add("UpdatePeriod")
        Return dt
    End Function

    Public Overrides Property Enabled As Boolean
        Get
            ' The getter recreates a timer that Close removed; the setter below assumes one
            ' exists.
            If UpdateTimer Is Nothing Then Restart()
            Return UpdateTimer.Enabled
        End Get
        Set(value As Boolean)
            If value Then
                UpdateTimer.Enabled = True
                SetTimer()
            Else
                UpdateTimer.Stop()
                UpdateTimer.Enabled = False
            End If
        End Set
    End Property
    ''' <summary>
    ''' Replaced whole by BuildValuesTable after each refresh; Nothing until the first refresh
    ''' completes.
    ''' </summary>
    Private dValues As Dictionary(Of String, Object)
    Public Overrides Function GetAllValues() As Dictionary(Of String, Object)
        If dValues Is Nothing Then
            Return Nothing
        Else
            Try
                ' Callers get a copy, so changes they make never reach the shared snapshot.
                Return New Dictionary(Of String, Object)(dValues)
            Catch ex As InvalidOperationException
                Return Nothing
            End Try
        End If
    End Function

    Public Overrides Function GetValue(ByVal str As String) As ValidationStruct
        Dim res As ValidationStruct
        'Sets Default
        res = New ValidationStruct()
        ' bConnected only becomes True once RefreashDataSet opens a connection, so calls before
        ' the first tick return the failure marker.
        If Not Connected Then
            res.value = "CouldNotProcessValue"
            res.hash = GetHash()
            Return res
        End If
        ' "TABLE::Orders::ROW::LAST 2::FIELD::Qty" splits into six parts: index 1 is the table, 3
        ' the row handle and 5 the column.
        Dim ptrn As String() = Split(str, "::")
        Dim TableName As String = ptrn(1)
        Dim ValueHandle As String = ptrn(3)
        Dim ColumnName As String = ptrn(5)
        Dim dt As DataTable = Nothing
        'Attempt to gather DataTable
        If Not DatabaseSet.Tables.Contains(TableName) Then
            Monitor.Enter(DSLock)
            DrameLix_Info.getInstance().LogEvent("Could not GetValue for " & str & ", Table: " & TableName & " does not exist currently.", DrameLix_Info.LogLevel.ErrorEvent, False)
            Monitor.Pulse(DSLock)
            Monitor.Exit(DSLock)
            res.value = "CouldNotProcessValue"
            res.hash = GetHash()
            Return res
        End If
        ' The monitor is held from here to the end, so a refresh cannot clear the table's rows
        ' while they are read.
        Monitor.Enter(DSLock)
        dt = DatabaseSet.Tables(TableName.Trim())

        If Not dt.Columns.Contains(ColumnName) Then
            DrameLix_Info.getInstance().LogEvent("Could not GetValue for " & str & ", Table: " & TableName & " does not posses a column: " & ColumnName & ".", DrameLix_Info.LogLevel.ErrorEvent, False)
            Monitor.Pulse(DSLock)
            Monitor.Exit(DSLock)
            res.value = "CouldNotProcessValue"
            res.hash = GetHash()
            Return res
        Else
            Dim range() As Integer = GetRange(ValueHandle, dt)
            Dim tmpLst As New List(Of Data.DataRow)
            ' An empty range, such as any OUTOF handle, leaves the result at 0.
            res.value = 0
            ' With several indices, in-range rows are summed and the sum is divided by
            ' range.Count; for example, rows with 4 and 6 over range {1,2} give 5.
            If range.Count > 1 Then
                Try
                For Each r As Integer In range
                    If r >= 0 AndAlso r < dt.Rows.Count Then
                        tmpLst.Add(dt.Rows(r))
                        res.value += dt.Rows(r).Item(ColumnName)
                    End If
                Next
                res.value /= range.Count
                Catch
                    Monitor.Pulse(DSLock)
                    Monitor.Exit(DSLock)
                    Throw
                End Try
            ElseIf range.Count > 0 AndAlso range(0) >= 0 AndAlso range(0) < dt.Rows.Count Then
                res.value = dt.Rows(range(0)).Item(ColumnName)
            End If
        End If
        ' The lock is released only after the hash is taken, matching every early return, which
        ' also pulses and exits.
        res.hash = GetHash()
        Monitor.Pulse(DSLock)
        Monitor.Exit(DSLock)
        Return res
    End Function
    Public Overrides Sub Load(ByVal dr As Data.DataRow)
        Name = dr.Item("Name")
        Type = dr.Item("Type")
        Description = dr.Item("Description")
        ' ConnectionString is set before UpdatePeriod because the UpdatePeriod setter calls
        ' SetTimer, which starts only if a connection string exists.
        ConnectionString = dr.Item("ConnectionString")
        UpdatePeriod = dr.Item("UpdatePeriod")
    End Sub

    Public Overrides Function Save() As Data.DataTable
        Dim dt As DataTable = DataTableStructure()
        Dim dr As DataRow = dt.NewRow
        dr.SetField("Name", Name)
        dr.SetField("Type", 2)
        dr.SetField("Description", Description)
        dr.SetField("UpdatePeriod", UpdatePeriod)
        dr.SetField("ConnectionString", ConnectionString)
        dt.Rows.Add(dr)
        Return dt
    End Function

    Public Overrides Function GetHash() As String
        ' The string form of the DataSet's hash code; DatabaseSet is created once in New and only
        ' its contents change.
        Return DatabaseSet.GetHashCode
    End Function

    Public Sub New()
        Type = DataSource.SourceType.MSSQL
        DatabaseSet = New DataSet()
        UpdateTimer = New Timers.Timer
        AddHandler UpdateTimer.Elapsed, AddressOf RefreashDataSet
    End Sub

    Private Sub SetTimer()
        If UpdateTimer Is Nothing Then Restart()
        UpdateTimer.Stop()
        ' Interval is in milliseconds; with no connection string or a period of 0 the timer stays
        ' stopped.
        If Not sConnectionString = "" AndAlso Not iUpdatePeriod = 0 Then
            UpdateTimer.Interval = iUpdatePeriod
            UpdateTimer.Start()
        End If
    End Sub
    Public Property UpdatePeriod As Integer
        Get
            Return iUpdatePeriod
        End Get
        Set(ByVal value As Integer)
            iUpdatePeriod = value
            SetTimer()
        End Set
    End Property

    Public Property ConnectionString As String
        Get
            Return sConnectionString
        End Get
        Set(value As String)
            ' Unlike UpdatePeriod, this setter does not call SetTimer, so a new string takes
            ' effect at the next tick or SetTimer call.
            sConnectionString = value
        End Set
    End Property

    Private Sub RefreashDataSet(sender As Object, e As EventArgs)
        ' Stopping here stops ticks from piling up during a slow refresh; the timer is restarted
        ' after a failed open and at the end.
        UpdateTimer.Stop()
        Dim conn As New SqlConnection(sConnectionString)
        Dim dbName As String = ""
        'Gets the database name from the connection string.
        For Each s As String In Split(sConnectionString, ";")
            If s.ToLower.Contains("database") Then
                ' Mid is 1-based and IndexOf 0-based, so "Database = Plant" gives Mid(s, 10) = "=
                ' Plant", and the Replace then strips the "=" to leave "Plant".
                dbName = Mid(s, s.IndexOf("=") + 1).Trim
                dbName = dbName.Replace("=", "").Trim
            End If
        Next

        Try
            conn.Open()
            bConnected = True
        Catch ex As Exception
            bConnected = False
            ' On a failed open, no table is touched and the cached rows stay as they were.
            If UpdateTimer IsNot Nothing Then UpdateTimer.Start()
            Return
        End Try

        Try
            Dim dtSchema As DataTable = conn.GetSchema("Tables")
            For Each r As DataRow In dtSchema.Rows
                Try
                ' The identity column, when found, decides which 15 rows count as most recent.
                Dim IdentityNames As String = SQLUtilities.GetIdentityColumn(dbName, r.Item("TABLE_NAME"), conn)
                Dim cmdstring As String = ""
                If IdentityNames.Equals("[NONE]") Then
                    'If no identity column was found, find the next best indexing column.
                    Dim dateColumn As String = ""
                    ' Without an identity column, the sort column is the first whose name contains
                    ' DATE, else the first non-nullable column ending in ID, else the first
                    ' column.
                    Dim ds As DataTable = conn.GetSchema("Columns", New String() {Nothing, Nothing, r.Item("TABLE_NAME"), Nothing})
                    For Each dr As DataRow In ds.Rows
                        If dr("Column_Name").ToString.ToUpper.Contains("DATE") Then
                            dateColumn = dr("Column_Name")
                            Exit For
                        End If
                    Next
                    If String.IsNullOrEmpty(dateColumn) Then
                        For Each dr As DataRow In ds.Rows
                            If dr("Column_Name").ToString.ToUpper.EndsWith("ID") AndAlso dr("IS_NULLABLE") = "NO" Then
                                dateColumn = dr("Column_Name")
                                Exit For
                            End If
                        Next
                    End If
                    If String.IsNullOrEmpty(dateColumn) AndAlso ds.Rows.Count > 0 Then
                        dateColumn = ds.Rows(0)("Column_Name")
                    End If
                    ' Closing brackets are doubled so table and column names stay valid inside
                    ' bracketed identifiers.
                    cmdstring = "SELECT TOP 15 * FROM [" & r.Item("TABLE_NAME").ToString().Replace("]", "]]") & "] ORDER BY [" & dateColumn.Replace("]", "]]") & "] desc;"
                Else
                    cmdstring = "SELECT TOP 15 * FROM [" & r.Item("TABLE_NAME").ToString().Replace("]", "]]") & "] ORDER BY [" & IdentityNames.Replace("]", "]]") & "] desc;"
                End If
                Dim selectCommand As New SqlCommand(cmdstring, conn)
                Dim dataAdpt As New SqlDataAdapter(selectCommand)
                'Check if there is a table already.
                Monitor.Enter(DSLock)
                ' The schema is read from the server only the first time a table is seen; later
                ' refreshes reuse it.
                If Not DatabaseSet.Tables.Contains(r.Item("TABLE_NAME")) Then
                    Dim dt As New DataTable(r.Item("TABLE_NAME"))
                    dataAdpt.FillSchema(dt, SchemaType.Source)
                    DatabaseSet.Tables.Add(dt)
                End If
                ' Clone copies the columns but no rows, so the fetch fills an empty table of the
                ' same shape.
                Dim fetched As DataTable = DatabaseSet.Tables(r.Item("TABLE_NAME")).Clone
                dataAdpt.Fill(fetched)
                DatabaseSet.Tables(r.Item("TABLE_NAME")).rows.clear
                ' The query sorts newest first, so copying in reverse leaves the newest row at the
                ' bottom, which the LAST handles in GetRange count from.
                For i As Integer = fetched.Rows.Count - 1 To 0 Step -1
                    Dim drow As DataRow = DatabaseSet.Tables(r.Item("TABLE_NAME")).NewRow
                    drow.ItemArray = fetched.Rows(i).ItemArray.Clone
                    DatabaseSet.Tables(r.Item("TABLE_Name")).Rows.Add(drow)
                Next
                Monitor.Pulse(DSLock)
                Monitor.Exit(DSLock)

                'Update Max ID
                Try
                    With DirectCast(DatabaseSet.Tables(r.Item("TABLE_NAME")), DataTable)
                        ' Stays "0" when the table is empty, the cell is DBNull or the read fails.
                        Dim mId As String = 0
                        Try
                            If .Rows.Count > 0 AndAlso Not IsDBNull(.Rows(.Rows.Count - 1).Item(0)) Then
                                mId = .Rows(.Rows.Count - 1).Item(0)
                            End If
                        Catch ex As Exception

                        End Try
                        If Not mId = previousID Then
                            previousID = mId
                        End If
                    End With
                Catch ex As Exception

                End Try
                Catch ex As Exception
                    DrameLix_Info.getInstance().LogEvent("Could not refresh Table: " & r.Item("TABLE_NAME").ToString() & ". " & ex.Message, DrameLix_Info.LogLevel.ErrorEvent, False)
                    ' IsEntered checks only the current thread, so the lock is released only if
                    ' this table's refresh failed while holding it.
                    If Monitor.IsEntered(DSLock) Then
                        Monitor.Pulse(DSLock)
                        Monitor.Exit(DSLock)
                    End If
                End Try
            Next
        Catch ex As Exception
            If Monitor.IsEntered(DSLock) Then
                Monitor.Pulse(DSLock)
                Monitor.Exit(DSLock)
            End If
        End Try

        ' Runs after every table is refreshed but before BuildValuesTable, so GetAllValues still
        ' returns the previous snapshot during it.
        DataSourceManager.getInstance.RunEvaluation()

        conn.Close()
        BuildValuesTable()
        ' The timer restarts only if Close has not removed it during the refresh.
        If UpdateTimer IsNot Nothing Then UpdateTimer.Start()
    End Sub

    'True range starts from 0, e.g. 0-1 = 2 Rows
    'Last x are from the bottom of the table, e.g. LAST 0 = Last item. LAST x = Just x one.
    'LAST x-x Means from the second to last row, to the proceeding non-inclusive changes. This function will handle out of range requests.
    'LAST x OUTOF x indicates a shift. This is ONLY used within the context of NG_SHIFTS. LAST 1 OUTOF 3 indicates the second most recent shift possible with the given presets.
    Private Shared Function GetRange(ByVal str As String, ByVal dt As DataTable) As Integer()
        Dim result As New List(Of Integer)
        ' With 10 rows, "LAST" gives index 9, "LAST 3" gives 6, and "LAST 0-3" clamps lower to 1
        ' and gives 9, 8, 7.
        If str.Contains("LAST") AndAlso Not str.Contains("OUTOF") Then
            Dim rangeText As String = str.Replace("LAST", "").Trim
            If rangeText.Contains("-") Then
                Dim splt As String() = Split(rangeText, "-")
                'The inPut is 1-0 or 1-2-x-x etc.
                Dim lower As Integer
                Dim upper As Integer
                ' Either order of bounds is accepted; CInt throws on text that is not a number.
                If CInt(splt(0)) < CInt(splt(1)) Then
                    lower = splt(0)
                    upper = splt(1)
                Else
                    lower = splt(1)
                    upper = splt(0)
                End If
                If lower <= 0 Then
                    lower = 1
                End If
                ' Upper is capped at Rows.Count - 1, so index Rows.Count - i never drops below 1
                ' and row 0 is never reached.
                If upper > dt.Rows.Count - 1 Then
                    upper = dt.Rows.Count - 1
                End If
                For i As Integer = lower To upper
                    result.Add(dt.Rows.Count - i)
                Next
            Else
                If Not rangeText = "" Then
                    result.Add(dt.Rows.Count - 1 - CInt(rangeText))
                Else
                    result.Add(dt.Rows.Count - 1)
                End If
            End If
        ElseIf str.Contains("LAST") AndAlso str.Contains("OUTOF") Then 'SHIFT
            'Do nothing for now.
            str.Split(New String() {"OUTOF", "LAST"}, StringSplitOptions.RemoveEmptyEntries)
        ElseIf str.Contains("-") Then
            ' Plain ranges use absolute indices: with 10 rows, "3-1" gives 1, 2, 3 and "5-20"
            ' gives 5 to 9.
            Dim splt As String() = Split(str, "-")
            'The inPut is 1-0 or 1-2-x-x etc.
            Dim lower As Integer
            Dim upper As Integer
            If CInt(splt(0)) < CInt(splt(1)) Then
                lower = splt(0)
                upper = splt(1)
            Else
                lower = splt(1)
                upper = splt(0)
            End If
            If lower < 0 Then
                lower = 0
            End If
            If upper > dt.Rows.Count - 1 Then
                upper = dt.Rows.Count - 1
            End If
            For i As Integer = lower To upper
                result.Add(i)
            Next
        ElseIf IsNumeric(str) Then
            'The input is x where x is a number.
            result.Add(str)
        End If
        ' Indices past the table can still come back from the single LAST and numeric forms;
        ' GetValue checks each one against Rows.Count.
        Return result.ToArray
    End Function

    Private Sub BuildValuesTable()
        Dim tmpValues As New Dictionary(Of String, Object)
        For Each dt As DataTable In DatabaseSet.Tables
            Dim c = 4
            ' c is capped at Rows.Count - 1, so an empty table gives c = -1 and adds no keys.
            If 4 > dt.Rows.Count - 1 Then c = dt.Rows.Count - 1
            For roffset As Integer = 0 To c
                For Each dcol As DataColumn In dt.Columns
                    ' Subtraction binds tighter than &, so with 10 rows the handles name rows 9
                    ' down to 5, the newest five.
                    Dim strHandle As String = "TABLE::" & dt.TableName & "::ROW::" & dt.Rows.Count - (roffset + 1) & "::FIELD::" & dcol.ColumnName
                    tmpValues.Add(strHandle, GetValue(strHandle).value)
                Next
            Next
        Next
        ' Building into tmpValues and swapping it in at the end means readers see either the old
        ' snapshot or the complete new one.
        dValues = tmpValues
    End Sub
End Class
