' Maps a table description (Table, its Fields, DatabaseName, IdentityColumn and cache settings)
' onto SQL Server through Microsoft.Data.SqlClient, covering reads, paged reads, counts, inserts,
' updates, deletes, schema changes and full-table sync. Almost every public call opens its own
' connection through GetOpenConnection and closes it in a Finally block; most failures go to
' RaiseDatabaseError and come back as Nothing, False or -1, while QuickNonQuery,
' ExecuteParameterizedNonQuery and DeleteData rethrow. Each GetData overload first refreshes a
' configured local cache through PerformLocalCache, which itself calls GetData, and checks the
' caller's method name to stop that loop and to skip cache failover. Values travel as parameters
' whose names are built from field names plus suffixes, so the command text and the
' parameter-building helpers must agree on those names.
Imports System.IO

Imports Microsoft.Data.SqlClient
Imports BeltadorGlobal
Imports BeltadorLog
Imports BeltadorLookup


''' <summary>
''' SQL Server override set for FenbeTrobase; the constructor edits the base's sConnectionString,
''' GetOpenConnection opens from ConnectionString, and InsertOutputRow opens from sConnectionString
''' under the base's objSyncLock.
''' </summary>
<Serializable()> _
Public Class BeltadorSQLInterface
    Inherits FenbeTrobase

    ''' <summary>
    ''' Passes the connection string to the base, marks the store type as SQL and adds a
    ''' TrustServerCertificate setting only when the caller gave none.
    ''' </summary>
    Public Sub New(ByVal NewConnectionString As String)
        MyBase.New(NewConnectionString)
        stStorageType = Table.DataStoreType.SQL
        ' Both spellings are checked case-insensitively, so a caller's own setting is left alone;
        ' "Server=s;Database=d" becomes "Server=s;Database=d;TrustServerCertificate=False;".
        If sConnectionString.IndexOf("TrustServerCertificate", StringComparison.OrdinalIgnoreCase) < 0 AndAlso sConnectionString.IndexOf("Trust Server Certificate", StringComparison.OrdinalIgnoreCase) < 0 Then
            sConnectionString = $"{sConnectionString};TrustServerCertificate=False;"
        End If
    End Sub
    ''' <summary>
    ''' Uses the criteria GetData with no ordering, and iCommandType is not used. It returns the row
    ''' when exactly one matches, raises a database error and returns Nothing when several match,
    ''' and returns Nothing when none match.
    ''' </summary>
    Public Overrides Function GetSingleRow(ByVal dtTable As Table, ByVal colCriteria As CriterionCollection, ByVal iCommandType As CommandType) As DataRow
        Dim dt As DataTable = GetData(dtTable, colCriteria, "", ComponentModel.ListSortDirection.Ascending)
        If dt.Rows.Count = 1 Then Return dt.Rows(0)
        If dt.Rows.Count > 1 Then
            RaiseDatabaseError(Me, "Multiple rows found for one recipe.", "GetSingleRow in FenbeTrobse_SQL.vb")
            Return Nothing
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Builds criteria from the row's values through DataGlobals.BuildCriterionCollection and
    ''' returns True when zero or one stored rows match, so a row with no match also counts as
    ''' unique; sMessage is left unchanged.
    ''' </summary>
    Public Overrides Function CanFindUniqueRow(ByVal dr As DataRow, ByVal t As Table, ByRef sMessage As String) As Boolean
        Dim colCriteria As CriterionCollection = DataGlobals.BuildCriterionCollection(dr, t, Nothing)
        Dim myTables As DataTable = GetData(t, colCriteria, "", ComponentModel.ListSortDirection.Ascending)
        Return (myTables.Rows.Count <= 1)
    End Function

    ''' <summary>
    ''' Reads every row of the table, optionally sorted by one column, with cache refresh before the
    ''' query and cache failover after a failure.
    ''' </summary>
    Public Overrides Function GetData(ByVal dtTable As Table, ByVal sOrderField As String, ByVal lSortDirection As ComponentModel.ListSortDirection) As DataTable
        ' The name of the calling method is read from the stack; when it is PerformLocalCache,
        ' both the cache refresh and the failover are skipped, which breaks the
        ' GetData/PerformLocalCache recursion, so renaming PerformLocalCache would reopen that
        ' loop.
        Dim strStackOwner As String = (New StackTrace).GetFrame(1).GetMethod.Name
        Try
            ' A failed cache refresh is only reported and the server query still runs.
            If Not dtTable.CacheTable Is Nothing AndAlso strStackOwner <> "PerformLocalCache" Then PerformLocalCache(dtTable, dtTable.CacheTable)  'Caching Failure shouldn't affect GetData
        Catch eCache As Exception
            RaiseDatabaseError(Me, "Failure caching local data:" & ControlChars.NewLine & eCache.Message, eCache.StackTrace)
        End Try

        Dim dtReturn As DataTable = Nothing
        Dim sMessage As String = ""
        Dim cConnection As SqlConnection = GetOpenConnection(sMessage)
        If Not cConnection Is Nothing Then
            Try
                ' Creates the table first when it is missing and the table's AppendMethod is
                ' InsertCreateNew; TableExists and CreateTable each open a connection of their
                ' own.
                If Not TableExists(dtTable.DatabaseName) AndAlso dtTable.AppendMethod = Table.AppendMethods.InsertCreateNew Then CreateTable(dtTable)
                Dim cmd As SqlCommand = cConnection.CreateCommand()
                cmd.CommandType = CommandType.Text
                cmd.CommandText = ""

                ' A name that already holds brackets and no semicolon is used as written, e.g.
                ' "[dbo].[Orders]"; any other name is wrapped, e.g. Orders becomes [Orders].
                If dtTable.DatabaseName.Contains("[") AndAlso Not dtTable.DatabaseName.Contains(";") Then
                    cmd.CommandText = $"Select {GetCommandFieldList(dtTable, True)} FROM {dtTable.DatabaseName} "
                Else
                    cmd.CommandText = "Select " & GetCommandFieldList(dtTable, True) & " FROM [" & dtTable.DatabaseName & "] "
                End If

                ' The sort column is bracketed and gets ASC only for Ascending, DESC otherwise.
                If sOrderField <> "" Then
                    cmd.CommandText += " ORDER BY [" & sOrderField & If(lSortDirection = ComponentModel.ListSortDirection.Ascending, "] ASC", "] DESC")
                End If

                dtReturn = New DataTable(dtTable.DatabaseName)
                Dim da As SqlDataAdapter = New SqlDataAdapter(cmd)
                da.Fill(dtReturn)
            Catch ex As Exception
                ' After the error is reported the result is forced to Nothing, which is the signal
                ' the failover block below looks for.
                RaiseDatabaseError(Me, ex.Message, ex.StackTrace)
                dtReturn = Nothing
            Finally
                cConnection.Close()
            End Try
        End If

        ' Failover runs only when no table was produced, whether the connection or the query
        ' failed, a cache table exists and the caller is not PerformLocalCache. Only
        ' Silent_Automatic queries the cache's own database; any other failover type returns
        ' Nothing.
        If dtReturn Is Nothing AndAlso Not dtTable.CacheTable Is Nothing AndAlso strStackOwner <> "PerformLocalCache" Then
            Select Case dtTable.FailoverType
                Case Table.TableCacheFailoverType.Silent_Automatic
                    dtReturn = dtTable.CacheTable.Database.GetData(dtTable.CacheTable, sOrderField, lSortDirection)
            End Select
        End If
        Return dtReturn
    End Function
    ''' <summary>
    ''' Same flow as the unfiltered overload, with a WHERE clause built from the criteria.
    ''' </summary>
    Public Overrides Function GetData(ByVal dtTable As Table, ByVal colCriteria As CriterionCollection, ByVal sOrderField As String, ByVal lSortDirection As ComponentModel.ListSortDirection) As DataTable
        Dim strStackOwner As String = (New StackTrace).GetFrame(1).GetMethod.Name
        Try
            If Not dtTable.CacheTable Is Nothing AndAlso strStackOwner <> "PerformLocalCache" Then PerformLocalCache(dtTable, dtTable.CacheTable)  'Caching Failure shouldn't affect GetData
        Catch eCache As Exception
            RaiseDatabaseError(Me, "Failure caching local data:" & ControlChars.NewLine & eCache.Message, eCache.StackTrace)
        End Try

        Dim dtReturn As DataTable = Nothing
        Dim sMessage As String = ""
        Dim cConnection As SqlConnection = GetOpenConnection(sMessage)
        Dim cmd As SqlCommand = Nothing

        If Not cConnection Is Nothing Then
            Try
                If Not TableExists(dtTable.DatabaseName) AndAlso dtTable.AppendMethod = Table.AppendMethods.InsertCreateNew Then CreateTable(dtTable)
                cmd = cConnection.CreateCommand()
                cmd.CommandType = CommandType.Text
                cmd.CommandText = ""

                If dtTable.DatabaseName.Contains("[") AndAlso Not dtTable.DatabaseName.Contains(";") Then
                    cmd.CommandText = $"Select {GetCommandFieldList(dtTable, True)} FROM {dtTable.DatabaseName} "
                Else
                    cmd.CommandText = "Select " & GetCommandFieldList(dtTable, True) & " FROM [" & dtTable.DatabaseName & "] "
                End If
                ' WHERE is added only for a non-empty collection;
                ' AddCriteriaFromCriterionCollection then appends the conditions joined by AND and
                ' adds their parameters to cmd.
                If Not colCriteria Is Nothing AndAlso colCriteria.Count > 0 Then cmd.CommandText += " WHERE "
                AddCriteriaFromCriterionCollection(cmd, colCriteria)
                If sOrderField <> "" Then
                    cmd.CommandText += " ORDER BY [" & sOrderField & If(lSortDirection = ComponentModel.ListSortDirection.Ascending, "] ASC", "] DESC")
                End If
                dtReturn = New DataTable(dtTable.DatabaseName)
                Dim da As SqlDataAdapter = New SqlDataAdapter(cmd)
                da.Fill(dtReturn)
            Catch ex As Exception
                ' The failing command text is written to LastSQLQuery.txt in the current working
                ' directory, replacing its earlier content, before the error is raised.
                IO.File.WriteAllText("LastSQLQuery.txt", cmd.CommandText)
                RaiseDatabaseError(Me, ex.Message, ex.StackTrace)
                ' sMessage is local here and is not passed back to the caller.
                sMessage = ex.Message
                dtReturn = Nothing
            Finally
                cConnection.Close()
            End Try
        End If

        If dtReturn Is Nothing AndAlso Not dtTable.CacheTable Is Nothing AndAlso strStackOwner <> "PerformLocalCache" Then
            Select Case dtTable.FailoverType
                Case Table.TableCacheFailoverType.Silent_Automatic
                    dtReturn = dtTable.CacheTable.Database.GetData(dtTable.CacheTable, colCriteria, sOrderField, lSortDirection)
            End Select
        End If
        Return dtReturn
    End Function
    ''' <summary>
    ''' Returns one page of rows by numbering all rows with ROW_NUMBER in a derived table and
    ''' keeping one range of numbers.
    ''' </summary>
    Public Overrides Function GetData(ByVal dtTable As Table, ByVal iRowsPerPage As Integer, ByVal iPage As Integer, ByVal sOrderField As String, ByVal lSortDirection As ComponentModel.ListSortDirection) As DataTable
        Dim strStackOwner As String = (New StackTrace).GetFrame(1).GetMethod.Name
        Try
            If Not dtTable.CacheTable Is Nothing AndAlso strStackOwner <> "PerformLocalCache" Then PerformLocalCache(dtTable, dtTable.CacheTable)  'Caching Failure shouldn't affect GetData
        Catch eCache As Exception
            RaiseDatabaseError(Me, "Failure caching local data:" & ControlChars.NewLine & eCache.Message, eCache.StackTrace)
        End Try

        Dim dtReturn As DataTable = Nothing
        Dim sCmdText As String = ""
        Dim sMessage As String = ""
        Dim cConnection As SqlConnection = GetOpenConnection(sMessage)
        Dim cmd As SqlCommand
        If Not cConnection Is Nothing Then
            Try
                If Not TableExists(dtTable.DatabaseName) AndAlso dtTable.AppendMethod = Table.AppendMethods.InsertCreateNew Then CreateTable(dtTable)
                ' ROW_NUMBER needs an ORDER BY, so with no sort column the identity column is
                ' used, then the DateField, then the first field.
                If sOrderField = "" Then
                    If dtTable.IdentityColumn <> "" Then
                        sOrderField = dtTable.IdentityColumn

                    ElseIf dtTable.DateField <> "" Then
                        sOrderField = dtTable.DateField
                    Else
                        sOrderField = dtTable.Fields(0).Name
                    End If
                End If
                cmd = cConnection.CreateCommand()
                ' The derived-table alias comes from the table's Name with spaces turned into
                ' underscores plus "_Page" and the page number, e.g. "Order Lines" on page 2 gives
                ' Order_Lines_Page2.
                Dim strTable As String = Replace(dtTable.Name, " ", "_")
                cmd.CommandType = CommandType.Text
                ' RowNum_BeltaDorDerived is added as an extra column, so the returned table has it
                ' after the field list.
                sCmdText = "SELECT * FROM (" & "SELECT " & GetCommandFieldList(dtTable, True) & ", ROW_NUMBER() OVER (ORDER BY [" & sOrderField & If(lSortDirection = ComponentModel.ListSortDirection.Ascending, "] ASC", "] DESC") & ") AS RowNum_BeltaDorDerived "
                sCmdText += $"FROM {If(dtTable.DatabaseName.Contains("[") AndAlso Not dtTable.DatabaseName.Contains(";"), $"{dtTable.DatabaseName}", $"[{dtTable.DatabaseName}]")} "
                ' Pages here are one-based: the range is iRowsPerPage*iPage+1-iRowsPerPage to
                ' iRowsPerPage*(iPage+1)-iRowsPerPage, so 20 rows per page gives 1..20 for page 1
                ' and 21..40 for page 2, while page 0 gives -19..0 and returns no rows.
                sCmdText += ") AS " & strTable & "_Page" & iPage.ToString & " WHERE " & strTable & "_Page" & iPage.ToString & ".RowNum_BeltaDorDerived BETWEEN " & CType(iRowsPerPage * iPage + 1 - iRowsPerPage, String) & " AND " & CType(iRowsPerPage * (iPage + 1) - iRowsPerPage, String)
                cmd.CommandText = sCmdText
                dtReturn = New DataTable(strTable & "_Page" & iPage.ToString)
                Dim da As SqlDataAdapter = New SqlDataAdapter(cmd)
                da.Fill(dtReturn)
            Catch ex As Exception
                ' The full command text is added to the error message to show the query that
                ' failed.
                RaiseDatabaseError(Me, ex.Message & vbNewLine & vbNewLine & sCmdText, ex.StackTrace)
                dtReturn = Nothing
            Finally
                cConnection.Close()
            End Try
        End If

        If dtReturn Is Nothing AndAlso Not dtTable.CacheTable Is Nothing AndAlso strStackOwner <> "PerformLocalCache" Then
            Select Case dtTable.FailoverType
                Case Table.TableCacheFailoverType.Silent_Automatic
                    dtReturn = dtTable.CacheTable.Database.GetData(dtTable.CacheTable, iRowsPerPage, iPage, sOrderField, lSortDirection)
            End Select
        End If
        Return dtReturn
    End Function
    ''' <summary>
    ''' Paged read with criteria; the criteria are applied inside the derived table before rows are
    ''' numbered, so the numbering counts only matching rows.
    ''' </summary>
    Public Overrides Function GetData(ByVal dtTable As Table, ByVal colCriteria As CriterionCollection, ByVal iRowsPerPage As Integer, ByVal iPage As Integer, ByVal sOrderField As String, ByVal lSortDirection As ComponentModel.ListSortDirection) As DataTable
        Dim strStackOwner As String = (New StackTrace).GetFrame(1).GetMethod.Name
        Try
            If Not dtTable.CacheTable Is Nothing AndAlso strStackOwner <> "PerformLocalCache" Then PerformLocalCache(dtTable, dtTable.CacheTable)  'Caching Failure shouldn't affect GetData
        Catch eCache As Exception
            RaiseDatabaseError(Me, "Failure caching local data:" & ControlChars.NewLine & eCache.Message, eCache.StackTrace)
        End Try

        Dim dtReturn As DataTable = Nothing
        Dim sCmdText As String = ""
        Dim sMessage As String = ""
        Dim cConnection As SqlConnection = GetOpenConnection(sMessage)
        Dim cmd As SqlCommand
        If Not cConnection Is Nothing Then
            Try
                If Not TableExists(dtTable.DatabaseName) AndAlso dtTable.AppendMethod = Table.AppendMethods.InsertCreateNew Then CreateTable(dtTable)
                If sOrderField = "" Then
                    If dtTable.IdentityColumn <> "" Then
                        sOrderField = dtTable.IdentityColumn

                    ElseIf dtTable.DateField <> "" Then
                        sOrderField = dtTable.DateField
                    Else
                        sOrderField = dtTable.Fields(0).Name
                    End If
                End If
                cmd = cConnection.CreateCommand()
                Dim strTable As String = Replace(dtTable.Name, " ", "_")
                cmd.CommandType = CommandType.Text
                cmd.CommandText = "SELECT * FROM (" & "SELECT " & GetCommandFieldList(dtTable, True) & ", ROW_NUMBER() OVER (ORDER BY [" & sOrderField & If(lSortDirection = ComponentModel.ListSortDirection.Ascending, "] ASC", "] DESC") & ") AS RowNum_BeltaDorDerived "
                cmd.CommandText += $"FROM {If(dtTable.DatabaseName.Contains("[") AndAlso Not dtTable.DatabaseName.Contains(";"), $"{dtTable.DatabaseName}", $"[{dtTable.DatabaseName}]")} "
                ' WHERE is appended without checking the count, so this overload needs at least
                ' one criterion to form valid SQL; an empty collection fails in the Catch and
                ' leads to failover.
                cmd.CommandText += " WHERE "
                AddCriteriaFromCriterionCollection(cmd, colCriteria)
                ' Unlike the unfiltered overload, pages here are zero-based: the range is
                ' iRowsPerPage*iPage+1 to iRowsPerPage*(iPage+1), so 20 rows per page gives 1..20
                ' for page 0 and 21..40 for page 1. The alias is bracketed here.
                cmd.CommandText += ") AS [" & strTable & "_Page" & iPage.ToString & "] WHERE [" & strTable & "_Page" & iPage.ToString & "].RowNum_BeltaDorDerived BETWEEN " & CType(iRowsPerPage * iPage + 1, String) & " AND " & CType(iRowsPerPage * (iPage + 1), String)
                sCmdText = cmd.CommandText
                ' The result DataTable is named after DatabaseName here, not after the page alias.
                dtReturn = New DataTable(dtTable.DatabaseName)
                Dim da As SqlDataAdapter = New SqlDataAdapter(cmd)
                da.Fill(dtReturn)
            Catch ex As Exception
                RaiseDatabaseError(Me, ex.Message & vbNewLine & vbNewLine & sCmdText, ex.StackTrace)
                dtReturn = Nothing
            Finally
                cConnection.Close()
            End Try
        End If

        If dtReturn Is Nothing AndAlso Not dtTable.CacheTable Is Nothing AndAlso strStackOwner <> "PerformLocalCache" Then
            Select Case dtTable.FailoverType
                Case Table.TableCacheFailoverType.Silent_Automatic
                    dtReturn = dtTable.CacheTable.Database.GetData(dtTable.CacheTable, colCriteria, iRowsPerPage, iPage, sOrderField, lSortDirection)
            End Select
        End If
        Return dtReturn
    End Function

    ''' <summary>
    ''' Opens and at once closes a connection; sMessage is empty on success and holds the exception
    ''' message on failure, and the failure is also raised through GetOpenConnection.
    ''' </summary>
    Public Overrides Function CanConnect(ByRef sMessage As String) As Boolean
        Dim cConnection As SqlConnection = GetOpenConnection(sMessage)
        CanConnect = Not cConnection Is Nothing
        If Not cConnection Is Nothing Then
            cConnection.Close()
        End If
    End Function

    ''' <summary>
    ''' A Nothing drOld means insert; otherwise the row matching drOld is updated to drNew. It
    ''' returns True only when the insert or update completes, and any exception, including the
    ''' DBConcurrencyException thrown when no row matched, is reported and gives False.
    ''' </summary>
    Public Overrides Function SetData(ByVal dtTable As Table, ByVal drOld As DataRow, ByVal drNew As DataRow, Optional ByVal IgnoreSearchColumns As List(Of String) = Nothing) As Boolean
        SetData = False
        Dim bInsert As Boolean = drOld Is Nothing

        Dim sMessage As String = ""
        Dim cConnection As SqlConnection = GetOpenConnection(sMessage)
        Try
            If Not TableExists(dtTable.DatabaseName) AndAlso dtTable.AppendMethod = Table.AppendMethods.InsertCreateNew Then CreateTable(dtTable)
            If bInsert Then
                ' Each path gets a fresh command from the same open connection; CreateCommand
                ' leaves CommandType as Text, and InsertRow chooses the procedure or text path
                ' from the table's CommandType.
                InsertRow(drNew, dtTable, cConnection.CreateCommand())
                SetData = True
            Else
                UpdateRow(drOld, drNew, dtTable, cConnection.CreateCommand(), IgnoreSearchColumns)
                SetData = True
            End If
        Catch ex As Exception
            RaiseDatabaseError(Me, ex.Message, ex.StackTrace)
        Finally
            cConnection.Close()
        End Try
    End Function
    Public Overrides Function SetData(ByVal dtTable As Table, ByVal drNew As DataRow(), Optional ByVal IgnoreSearchColumns As List(Of String) = Nothing) As Boolean
        Throw New NotImplementedException("Batch Data Insert Not Implemented for SQL Yet.")
    End Function

    ''' <summary>
    ''' Inserts the first row of the DataSet's "Table1" table while holding objSyncLock, so calls
    ''' sharing that lock run one at a time. The connection is opened outside the Try, so an Open
    ''' failure propagates to the caller instead of setting sMessage.
    ''' </summary>
    Public Overrides Function InsertOutputRow(ByVal dsInsert As DataSet, ByVal dtTable As Table, ByRef sMessage As String) As Boolean

        Dim cConnection As New SqlConnection
        Dim cInsertCmd As New SqlCommand
        ' Success values are set first and replaced in the Catch when the insert throws.
        sMessage = "Set Data Completed Successfully"
        InsertOutputRow = True

        SyncLock objSyncLock
            cConnection = New SqlConnection()
            cConnection.ConnectionString = sConnectionString
            cConnection.Open()
            Try
                cInsertCmd = New SqlCommand()
                ' The command type comes from the table, which also decides in InsertRow whether
                ' DatabaseName is run as a procedure name or used in an INSERT statement.
                cInsertCmd.CommandType = dtTable.CommandType
                cInsertCmd.Connection = cConnection
                InsertRow(dsInsert.Tables("Table1").Rows(0), dtTable, cInsertCmd)

            Catch ex As Exception
                RaiseDatabaseError(Me, ex.Message, ex.StackTrace)
                sMessage = ex.Message & vbNewLine & ex.StackTrace
                InsertOutputRow = False
            Finally
                cConnection.Close()
            End Try
        End SyncLock
    End Function

    Public Overrides Function RowsInTable(ByVal dtTable As Table) As Long
        Return RowsInTable(dtTable.DatabaseName)
    End Function
    ''' <summary>
    ''' Counts all rows with COUNT(*); it returns -1 when the connection cannot be opened, and
    ''' errors from the query itself are not caught here. The name is always wrapped in brackets.
    ''' </summary>
    Public Overrides Function RowsInTable(ByVal sTableName As String) As Long
        Dim lReturn As Long = -1
        Dim sMessage As String = ""
        Dim cConnection As SqlConnection = GetOpenConnection(sMessage)
        If sMessage = "" Then
            Dim myCommand As SqlCommand = cConnection.CreateCommand()
            myCommand.CommandType = CommandType.Text
            myCommand.CommandText = "SELECT count(*) as [rows] FROM [" & sTableName & "] "
            Dim myDataAdpater As SqlDataAdapter = New SqlDataAdapter(myCommand)
            Dim myData As DataSet = New DataSet
            myDataAdpater.Fill(myData)
            ' COUNT(*) comes back as an Integer and is widened to Long.
            lReturn = CType(myData.Tables(0).Rows(0)("rows"), Long)
            cConnection.Close()
        End If
        Return lReturn
    End Function
    Public Overrides Function RowsInTable(dtTable As Table, colCriteria As CriterionCollection) As Long
        Return RowsInTable(dtTable.DatabaseName, colCriteria)
    End Function
    ''' <summary>
    ''' Counts matching rows; WHERE is always appended, so colCriteria must hold at least one
    ''' criterion.
    ''' </summary>
    Public Overrides Function RowsInTable(sTableName As String, colCriteria As CriterionCollection) As Long
        Dim lReturn As Long = -1
        Dim sMessage As String = ""
        Dim cConnection As SqlConnection = GetOpenConnection(sMessage)
        If sMessage = "" Then
            Dim myCommand As SqlCommand = cConnection.CreateCommand()
            myCommand.CommandType = CommandType.Text
            myCommand.CommandText = "SELECT count(*) as [rows] FROM [" & sTableName & "] WHERE "
            AddCriteriaFromCriterionCollection(myCommand, colCriteria)
            Dim myDataAdpater As SqlDataAdapter = New SqlDataAdapter(myCommand)
            Dim myData As DataSet = New DataSet
            myDataAdpater.Fill(myData)
            lReturn = CType(myData.Tables(0).Rows(0)("rows"), Long)
            cConnection.Close()
        End If
        Return lReturn
    End Function

    Public Overrides Function TableExists(ByVal dtTable As Table) As Boolean
        Return TableExists(dtTable.DatabaseName)
    End Function
    ''' <summary>
    ''' Looks the name up in INFORMATION_SCHEMA.TABLES with parameters and returns False when the
    ''' connection cannot be opened.
    ''' </summary>
    Public Overrides Function TableExists(ByVal sTableName As String) As Boolean
        TableExists = False
        Dim sMessage As String = ""
        Dim cConnection As SqlConnection = GetOpenConnection(sMessage)
        If sMessage = "" Then
            Dim myCommand As SqlCommand = cConnection.CreateCommand()
            myCommand.CommandType = CommandType.Text

            ' Bracketed names are split on dots and stripped of brackets: "[Sales].[dbo].[Orders]"
            ' gives catalog Sales, schema dbo, table Orders, and "[dbo].[Orders]" gives schema
            ' dbo, table Orders. An unbracketed name is compared whole, so dbo.Orders without
            ' brackets is not split.
            If sTableName.Contains("[") Then
                Dim strTableSplit As String() = sTableName.Split(".")
                Dim strTable As String = ""
                Dim strScheme As String = ""
                Dim strDatabase As String = ""
                Select Case strTableSplit.Length
                    Case 1
                        strTable = strTableSplit(0).Replace("[", "").Replace("]", "").Trim()
                    Case 2
                        strScheme = strTableSplit(0).Replace("[", "").Replace("]", "").Trim()
                        strTable = strTableSplit(1).Replace("[", "").Replace("]", "").Trim()
                    Case 3
                        strDatabase = strTableSplit(0).Replace("[", "").Replace("]", "").Trim()
                        strScheme = strTableSplit(1).Replace("[", "").Replace("]", "").Trim()
                        strTable = strTableSplit(2).Replace("[", "").Replace("]", "").Trim()
                    Case Else
                End Select
                ' Schema and catalog filters are added only for the parts that were present, each
                ' with its own parameter.
                myCommand.CommandText = $"SELECT COUNT(*) AS [Exists] FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = @TableName {If(Not String.IsNullOrEmpty(strScheme), " AND TABLE_SCHEMA = @TableSchema ", "")} {If(Not String.IsNullOrEmpty(strDatabase), " AND TABLE_CATALOG = @TableCatalog", "")} "
                myCommand.Parameters.AddWithValue("@TableName", strTable)
                If Not String.IsNullOrEmpty(strScheme) Then myCommand.Parameters.AddWithValue("@TableSchema", strScheme)
                If Not String.IsNullOrEmpty(strDatabase) Then myCommand.Parameters.AddWithValue("@TableCatalog", strDatabase)
            Else
                myCommand.CommandText = "SELECT COUNT(*) AS [Exists] FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = @TableName"
                myCommand.Parameters.AddWithValue("@TableName", sTableName)
            End If
            Dim myDataAdpater As SqlDataAdapter = New SqlDataAdapter(myCommand)
            Dim myData As DataSet = New DataSet
            myDataAdpater.Fill(myData)
            ' Any count above zero means the table exists.
            TableExists = myData.Tables(0).Rows(0)("Exists") > 0
            cConnection.Close()
        End If
        Return TableExists
    End Function

    ''' <summary>
    ''' Returns an open connection and an empty sMessage, or Nothing with the exception message
    ''' after raising the error. Callers test either sMessage or Nothing and must close the
    ''' connection they get.
    ''' </summary>
    Private Function GetOpenConnection(ByRef sMessage As String) As SqlConnection
        sMessage = ""
        Try
            Dim cConnection As SqlConnection = New SqlConnection(ConnectionString)
            cConnection.Open()
            Return cConnection
        Catch ex As Exception
            RaiseDatabaseError(Me, ex.Message, ex.StackTrace)
            sMessage = ex.Message
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Dispatches on the table's CommandType: StoredProcedure runs DatabaseName as a procedure, and
    ''' every other type builds an INSERT statement.
    ''' </summary>
    Private Sub InsertRow(ByVal drInsert As DataRow, ByVal dtTable As Table, ByVal cmd As SqlCommand)
        If dtTable.CommandType = CommandType.StoredProcedure Then
            InsertRow_Procedure(drInsert, dtTable, cmd)
        Else
            InsertRow_Text(drInsert, dtTable, cmd)
        End If
    End Sub
    ''' <summary>
    ''' The procedure is called with one parameter per non-identity field, named "@" plus the field
    ''' name with no suffix.
    ''' </summary>
    Private Sub InsertRow_Procedure(ByVal drInsert As DataRow, ByVal dtTable As Table, ByVal cmd As SqlCommand)
        cmd.CommandText = dtTable.DatabaseName
        AddInputParameters(drInsert, dtTable, cmd, "", False)
        cmd.ExecuteNonQuery()
    End Sub
    Private Sub InsertRow_Text(ByVal drInsert As DataRow, ByVal dtTable As Table, ByVal cmd As SqlCommand)
        cmd.CommandText = ""
        If dtTable.DatabaseName.Contains("[") AndAlso Not dtTable.DatabaseName.Contains(";") Then
            cmd.CommandText = $"INSERT INTO {dtTable.DatabaseName} ({GetCommandFieldList(dtTable, False)}) VALUES ({GetCommandParameterList(dtTable, False)})"
        Else
            cmd.CommandText = "INSERT INTO [" & dtTable.DatabaseName & "] (" & GetCommandFieldList(dtTable, False) & ") " & "VALUES (" & GetCommandParameterList(dtTable, False) & ")"
        End If

        AddInputParameters(drInsert, dtTable, cmd, "", False)
        cmd.ExecuteNonQuery()
    End Sub
    ''' <summary>
    ''' Text tables without an identity match the old row on its values, text tables with one match
    ''' on the identity, and other command types go to the procedure path, which throws
    ''' NotImplementedException.
    ''' </summary>
    Private Sub UpdateRow(ByVal drOld As DataRow, ByVal drNew As DataRow, ByVal dtTable As Table, ByVal cmd As SqlCommand, Optional ByVal IgnoreSearchColumns As List(Of String) = Nothing)
        If dtTable.CommandType = CommandType.Text Then
            If dtTable.IdentityColumn = "" Then
                UpdateRow_Text_WithoutIdentity(drOld, drNew, dtTable, cmd, IgnoreSearchColumns)
            Else
                UpdateRow_Text_WithIdentity(drOld, drNew, dtTable, cmd, IgnoreSearchColumns)
            End If
        Else
            UpdateRow_Procedure(drOld, drNew, dtTable, cmd)
        End If
    End Sub
    Private Sub UpdateRow_Procedure(ByVal drOld As DataRow, ByVal drNew As DataRow, ByVal dtTable As Table, ByVal cmd As SqlCommand)
        Throw New NotImplementedException("Stored procedure calls have not been implemented in '" & Me.GetType.ToString & "'")
    End Sub
    ''' <summary>
    ''' Every field gets an OLD and a NEW parameter, the SET list assigns every field, and the WHERE
    ''' clause matches the old values of every field not in IgnoreSearchColumns.
    ''' </summary>
    Private Sub UpdateRow_Text_WithoutIdentity(ByVal drOld As DataRow, ByVal drNew As DataRow, ByVal dtTable As Table, ByVal cmd As SqlCommand, Optional ByVal IgnoreSearchColumns As List(Of String) = Nothing)
        cmd.CommandType = CommandType.Text
        AddInputParameters(drOld, dtTable, cmd, "OLD", True)
        AddInputParameters(drNew, dtTable, cmd, "NEW", True)
        Dim strSet As String = ""
        Dim strWhere As String = ""
        For I As Integer = 0 To dtTable.Fields.Count - 1
            strSet &= dtTable.Fields(I).Name & " = @" & dtTable.Fields(I).Name & "NEW"
            If IgnoreSearchColumns Is Nothing OrElse Not IgnoreSearchColumns.Contains(dtTable.Fields(I).Name) Then 'Only include ignore in search columns if noignorecolumns property present
                If Not String.IsNullOrEmpty(strWhere) Then strWhere &= " AND "
                ' An old DBNull becomes IS NULL because "= NULL" never matches in SQL. With fields
                ' A and B, old A=1 and old B null, the statement is SET A = @ANEW, B = @BNEW WHERE
                ' A = @AOLD AND B IS NULL.
                If drOld(dtTable.Fields(I).Name) Is DBNull.Value Then
                    strWhere &= dtTable.Fields(I).Name & " IS NULL"
                Else
                    strWhere &= dtTable.Fields(I).Name & " = @" & dtTable.Fields(I).Name & "OLD"
                End If
            End If
            If I <> dtTable.Fields.Count - 1 Then
                strSet &= ", "
            End If
        Next
        ' SELECT @@ROWCOUNT is appended so the Fill returns the number of rows the UPDATE touched
        ' as the first cell of the result.
        cmd.CommandText = "UPDATE " & dtTable.DatabaseName & " SET " & strSet & " WHERE " & strWhere & vbNewLine & "SELECT @@ROWCOUNT"
        Dim ds As DataSet = New DataSet
        Dim da As SqlDataAdapter = New SqlDataAdapter(cmd)
        da.Fill(ds)
        ' Zero rows means no stored row still matched the old values, for example it was changed
        ' or deleted meanwhile, and this is reported as a DBConcurrencyException carrying the
        ' command text.
        If ds.Tables(0).Rows(0)(0) = 0 Then
            Throw New DBConcurrencyException($"No Rows were Updated - {cmd.CommandText}")
        End If
    End Sub
    ''' <summary>
    ''' OLD parameters include the identity and NEW ones exclude it, since the identity is never
    ''' written; the SET list skips the identity column.
    ''' </summary>
    Private Sub UpdateRow_Text_WithIdentity(ByVal drOld As DataRow, ByVal drNew As DataRow, ByVal dtTable As Table, ByVal cmd As SqlCommand, Optional ByVal IgnoreSearchColumns As List(Of String) = Nothing)
        cmd.CommandType = CommandType.Text
        AddInputParameters(drOld, dtTable, cmd, "OLD", True)
        AddInputParameters(drNew, dtTable, cmd, "NEW", False)
        Dim strSet As String = ""
        Dim strWhere As String = ""
        For I As Integer = 0 To dtTable.Fields.Count - 1
            If dtTable.Fields(I).Name = dtTable.IdentityColumn Then Continue For
            strSet &= dtTable.Fields(I).Name & " = @" & dtTable.Fields(I).Name & "NEW"
            ' A comma follows each field except the last, and also the next-to-last when the last
            ' field is the identity, which is skipped. Name, Qty, Id with Id as identity gives
            ' "Name = @NameNEW, Qty = @QtyNEW".
            If I <> dtTable.Fields.Count - 1 Then
                If I <> dtTable.Fields.Count - 2 OrElse dtTable.Fields(dtTable.Fields.Count - 1).Name <> dtTable.IdentityColumn Then strSet &= ", "
            End If
        Next
        Dim WhereClause As String = ""
        ' When the old row has an identity value, the row is found by that value alone, placed
        ' straight into the text, e.g. " WHERE Id=42". Otherwise the WHERE is built from all
        ' non-identity, non-ignored old values, as in the update without identity.
        If Not drOld(dtTable.IdentityColumn) Is Nothing AndAlso Not IsDBNull(drOld(dtTable.IdentityColumn)) Then
            Dim checkvalue As Object = drOld(dtTable.IdentityColumn)
            WhereClause = " WHERE " & dtTable.IdentityColumn & "=" & drOld(dtTable.IdentityColumn)
        Else
            For I As Integer = 0 To dtTable.Fields.Count - 1
                If dtTable.Fields(I).Name <> dtTable.IdentityColumn Then
                    If IgnoreSearchColumns Is Nothing OrElse Not IgnoreSearchColumns.Contains(dtTable.Fields(I).Name) Then 'Only include ignore in search columns if noignorecolumns property present
                        If Not String.IsNullOrEmpty(strWhere) Then strWhere &= " AND "
                        If drOld(dtTable.Fields(I).Name) Is DBNull.Value Then
                            strWhere &= dtTable.Fields(I).Name & " IS NULL"
                        Else
                            strWhere &= dtTable.Fields(I).Name & " = @" & dtTable.Fields(I).Name & "OLD"
                        End If
                    End If
                End If
            Next
            WhereClause = $" WHERE {strWhere}"
        End If
        If strSet.EndsWith(", ") Then strSet.Substring(0, strSet.Length - 2) : strSet &= " "
        cmd.CommandText = "UPDATE " & dtTable.DatabaseName & " SET " & strSet & WhereClause & vbNewLine & "SELECT @@ROWCOUNT"
        Dim ds As DataSet = New DataSet
        Dim da As SqlDataAdapter = New SqlDataAdapter(cmd)
        da.Fill(ds)
        ' As in the update without identity, zero affected rows becomes a DBConcurrencyException,
        ' this time without the command text.
        If ds.Tables(0).Rows(0)(0) = 0 Then
            Throw New DBConcurrencyException("No Rows were Updated")
        End If
    End Sub
    Private Sub AddInputParameters(ByVal drValues As DataRow, ByVal dtTable As Table, ByVal cmd As SqlCommand, ByVal sModifier As String, ByVal bIncludeIdentity As Boolean)
        For I As Integer = 0 To dtTable.Fields.Count - 1
            If dtTable.Fields(I).Name = dtTable.IdentityColumn AndAlso Not bIncludeIdentity Then Continue For
            Dim param As SqlParameter
            If drValues.Table.Columns.Contains(dtTable.Fields(I).Name) Then
                param = New SqlParameter("@" & dtTable.Fields(I).Name & sModifier, drValues(dtTable.Fields(I).Name))
            Else
                param = New SqlParameter("@" & dtTable.Fields(I).Name & sModifier, DBNull.Value)
            End If
            param.Direction = System.Data.ParameterDirection.Input
            param.SqlDbType = GetDBType(dtTable.Fields(I).DataType)
            cmd.Parameters.Add(param)
        Next
    End Sub
    Private Function GetCommandParameterList(ByVal dtTable As Table, ByVal bIncludeIdentity As Boolean) As String
        Return GetFieldList(dtTable, "@", False, bIncludeIdentity)
    End Function
    Private Function GetCommandFieldList(ByVal dtTable As Table, ByVal bIncludeIdentity As Boolean) As String
        Return GetFieldList(dtTable, "", True, bIncludeIdentity)
    End Function
    Private Function GetFieldList(ByVal dtTable As Table, ByVal sPrefix As String, ByVal bBrackets As Boolean, ByVal bIncludeIdentity As Boolean) As String
        Dim sFields As New List(Of String)
        For I As Integer = 0 To dtTable.Fields.Count - 1
            If dtTable.Fields(I).Name <> dtTable.IdentityColumn OrElse bIncludeIdentity Then
                sFields.Add(If(bBrackets, "[" & sPrefix & dtTable.Fields(I).Name & "]", sPrefix & dtTable.Fields(I).Name))
            End If
        Next
        Return String.Join(", ", sFields.ToArray)
    End Function

    ''' <summary>
    ''' Maps a CLR type to the SqlDbType used for parameters; Guid is sent as NVarChar. Any other
    ''' type is reported through the error consumer and falls back to BigInt without throwing.
    ''' </summary>
    Public Shared Function GetDBType(theType As Type) As SqlDbType
        Select Case theType
            Case GetType(String), GetType(System.Guid)
                Return SqlDbType.NVarChar
            Case GetType(System.DateTimeOffset)
                Return SqlDbType.DateTimeOffset
            Case GetType(DateTime)
                Return SqlDbType.DateTime
            Case GetType(Int16)
                Return SqlDbType.SmallInt
            Case GetType(Int32)
                Return SqlDbType.Int
            Case GetType(Byte)
                Return SqlDbType.TinyInt
            Case GetType(Long)
                Return SqlDbType.BigInt
            Case GetType(Single)
                Return SqlDbType.Real
            Case GetType(Double)
                Return SqlDbType.Float
            Case GetType(Decimal)
                Return SqlDbType.Decimal
            Case GetType(Boolean)
                Return SqlDbType.Bit
            Case Else
                AlveZa.Redirect.ErrorConsumer.Consume(New AlveZa.Redirect.DirectedError("invalid type, '" & theType.ToString() & "'", Nothing, Nothing))
                Return SqlDbType.BigInt
        End Select
    End Function
    ''' <summary>
    ''' Appends one condition per criterion to cmd.CommandText, joined by AND, and adds the matching
    ''' parameters. The caller has already placed the WHERE keyword.
    ''' </summary>
    Private Sub AddCriteriaFromCriterionCollection(ByVal cmd As SqlCommand, ByVal colCriteria As CriterionCollection)
        For sd As Integer = 0 To colCriteria.Count - 1
            Try
                ' BETWEEN uses @Field_Min and @Field_Max. DateTime and DateTimeOffset operands are
                ' turned into invariant round-trip ISO 8601 text so the server parses them the
                ' same in every culture, and other operands use ToString.
                If colCriteria(sd).Operator = Criterion.CompareType.Between Then
                    cmd.CommandText += colCriteria(sd).Field.Name & " BETWEEN @" & colCriteria(sd).Field.Name & "_Min AND @" & colCriteria(sd).Field.Name & "_Max"
                    Dim myMinParameter As SqlParameter = New SqlParameter
                    Dim myMaxParameter As SqlParameter = New SqlParameter
                    myMinParameter.ParameterName = "@" & colCriteria(sd).Field.Name & "_Min"
                    myMaxParameter.ParameterName = "@" & colCriteria(sd).Field.Name & "_Max"
                    myMinParameter.SqlDbType = GetDBType(colCriteria(sd).Field.DataType)
                    myMaxParameter.SqlDbType = GetDBType(colCriteria(sd).Field.DataType)

                    Dim oMinOperand As String = "NULL"
                    Dim oMaxOperand As String = "NULL"
                    If TypeOf colCriteria(sd).Operand Is DateTime Then
                        oMinOperand = DirectCast(colCriteria(sd).Operand, DateTime).ToString("o", Global.System.Globalization.CultureInfo.InvariantCulture)
                    ElseIf TypeOf colCriteria(sd).Operand Is DateTimeOffset Then
                        oMinOperand = DirectCast(colCriteria(sd).Operand, DateTimeOffset).ToString("o", Global.System.Globalization.CultureInfo.InvariantCulture)
                    Else
                        oMinOperand = colCriteria(sd).Operand.ToString()
                    End If

                    If TypeOf colCriteria(sd).Operand2 Is DateTime Then
                        oMaxOperand = DirectCast(colCriteria(sd).Operand2, DateTime).ToString("o", Global.System.Globalization.CultureInfo.InvariantCulture)
                    ElseIf TypeOf colCriteria(sd).Operand2 Is DateTimeOffset Then
                        oMaxOperand = DirectCast(colCriteria(sd).Operand2, DateTimeOffset).ToString("o", Global.System.Globalization.CultureInfo.InvariantCulture)
                    Else
                        oMaxOperand = colCriteria(sd).Operand2.ToString()
                    End If

                    myMinParameter.Value = oMinOperand
                    myMaxParameter.Value = oMaxOperand
                    myMinParameter.Direction = ParameterDirection.Input
                    myMaxParameter.Direction = ParameterDirection.Input
                    cmd.Parameters.Add(myMinParameter)
                    cmd.Parameters.Add(myMaxParameter)
                ElseIf colCriteria(sd).Operator = Criterion.CompareType.In Then
                    Dim passedValues As String() = Split(colCriteria(sd).Operand, ",")
                    Dim sCommaSeperatedValues As String = ""
                    For I As Integer = 0 To passedValues.Count - 1
                        Dim myParameter As SqlParameter = New SqlParameter
                        Dim sParamName As String = "@" & colCriteria(sd).Field.Name & "_IN_" & sd.ToString() & "_" & I.ToString()
                        myParameter.ParameterName = sParamName
                        myParameter.Value = passedValues(I)
                        myParameter.Direction = ParameterDirection.Input
                        cmd.Parameters.Add(myParameter)
                        sCommaSeperatedValues &= sParamName
                        If I <> passedValues.Count - 1 Then
                            sCommaSeperatedValues &= ","
                        End If
                    Next
                    cmd.CommandText += " " & colCriteria(sd).Field.Name & " IN (" & sCommaSeperatedValues & ")"
                Else
                    ' The other operators share one parameter named "@" plus the field name with
                    ' no index, so each field can appear in only one such criterion per command.
                    ' LIKE wildcards are joined to the parameter on the server, so % or _ inside
                    ' the operand also act as wildcards.
                    Select Case colCriteria(sd).Operator
                        Case Criterion.CompareType.Equal
                            ' DBNull turns Equal into IS NULL, since "= NULL" never matches; the
                            ' parameter is still added below but the text does not use it.
                            If colCriteria(sd).Operand Is DBNull.Value Then
                                cmd.CommandText += colCriteria(sd).Field.Name & " IS NULL"
                            Else
                                cmd.CommandText += colCriteria(sd).Field.Name & " = @" & colCriteria(sd).Field.Name
                            End If
                        Case Criterion.CompareType.LessThan
                            cmd.CommandText += colCriteria(sd).Field.Name & " < @" & colCriteria(sd).Field.Name
                        Case Criterion.CompareType.GreaterThan
                            cmd.CommandText += colCriteria(sd).Field.Name & " > @" & colCriteria(sd).Field.Name
                        Case Criterion.CompareType.GreaterThanOrEqual
                            cmd.CommandText += colCriteria(sd).Field.Name & " >= @" & colCriteria(sd).Field.Name
                        Case Criterion.CompareType.NotEqual
                            cmd.CommandText += colCriteria(sd).Field.Name & " <> @" & colCriteria(sd).Field.Name
                        Case Criterion.CompareType.StartsWith
                            cmd.CommandText += colCriteria(sd).Field.Name & " LIKE @" & colCriteria(sd).Field.Name & " + '%'"
                        Case Criterion.CompareType.EndsWith
                            cmd.CommandText += colCriteria(sd).Field.Name & " LIKE '%' + @" & colCriteria(sd).Field.Name
                        Case Criterion.CompareType.Contains
                            cmd.CommandText += colCriteria(sd).Field.Name & " LIKE '%' + @" & colCriteria(sd).Field.Name & " + '%'"
                    End Select

                    Dim myParameter As SqlParameter = New SqlParameter
                    myParameter.ParameterName = "@" & colCriteria(sd).Field.Name
                    myParameter.SqlDbType = GetDBType(colCriteria(sd).Field.DataType)
                    myParameter.Value = colCriteria(sd).Operand
                    myParameter.Direction = ParameterDirection.Input
                    cmd.Parameters.Add(myParameter)
                End If
            Catch ex As Exception
                RaiseDatabaseError(Me, ex.Message, ex.StackTrace)
            End Try
            ' AND is placed only between criteria, never after the last.
            If sd <> colCriteria.Count - 1 Then
                cmd.CommandText += " AND "
            End If
        Next
    End Sub

    ''' <summary>
    ''' Builds CREATE TABLE [dbo].&lt;DatabaseName&gt; with one nullable column per field. An Int16,
    ''' Int32 or Int64 identity field becomes IDENTITY (1, 1) NOT NULL, e.g. [Id] [int] IDENTITY (1,
    ''' 1) NOT  NULL. It returns False after reporting any failure, including an unsupported field
    ''' type.
    ''' </summary>
    Public Overrides Function CreateTable(ByVal dtTable As Table) As Boolean
        CreateTable = True
        Dim sMessage As String = ""
        Dim cConnection As SqlConnection = GetOpenConnection(sMessage)
        Try
            ' A connection failure is turned into an exception so it takes the same
            ' report-and-return-False path.
            If sMessage <> "" Then
                Throw New Exception("Failed to open database: '" & sMessage & "'")
            End If
            Dim cmd As SqlCommand = New SqlCommand
            cmd.Connection = cConnection
            Dim sSQL As String = "CREATE TABLE [dbo]." & dtTable.DatabaseName & " ( "
            For I As Integer = 0 To dtTable.Fields.Count - 1
                Select Case dtTable.Fields(I).DataType.ToString
                    Case "System.String"
                        ' Strings and Guids are both stored as varchar(MAX) with a fixed
                        ' case-insensitive collation.
                        sSQL &= "[" & dtTable.Fields(I).Name & "] [varchar] (MAX) COLLATE SQL_Latin1_General_CP1_CI_AS NULL "
                    Case "System.Guid"
                        sSQL &= "[" & dtTable.Fields(I).Name & "] [varchar] (MAX) COLLATE SQL_Latin1_General_CP1_CI_AS NULL "
                    Case "System.Int16"
                        sSQL &= "[" & dtTable.Fields(I).Name & "] [smallint]" & If(dtTable.Fields(I).Name = dtTable.IdentityColumn, " IDENTITY (1, 1) NOT ", " ") & " NULL "
                    Case "System.Int32"
                        sSQL &= "[" & dtTable.Fields(I).Name & "] [int]" & If(dtTable.Fields(I).Name = dtTable.IdentityColumn, " IDENTITY (1, 1) NOT ", " ") & " NULL "
                    Case "System.Int64"
                        sSQL &= "[" & dtTable.Fields(I).Name & "] [bigint]" & If(dtTable.Fields(I).Name = dtTable.IdentityColumn, " IDENTITY (1, 1) NOT ", " ") & " NULL "
                    Case "System.Single"
                        sSQL &= "[" & dtTable.Fields(I).Name & "] [real] NULL "
                    Case "System.Double"
                        sSQL &= "[" & dtTable.Fields(I).Name & "] [float] NULL "
                    Case "System.Decimal"
                        sSQL &= "[" & dtTable.Fields(I).Name & "] [decimal] (19, 9) NULL "
                    Case "System.DateTime"
                        sSQL &= "[" & dtTable.Fields(I).Name & "] [datetime] NULL "
                    Case "System.DateTimeOffset"
                        sSQL &= "[" & dtTable.Fields(I).Name & "] [datetimeoffset] NULL "
                    Case "System.Boolean"
                        sSQL &= "[" & dtTable.Fields(I).Name & "] [bit] NULL "
                    Case "System.Byte"
                        sSQL &= "[" & dtTable.Fields(I).Name & "] [tinyint] NULL "
                    Case Else
                        Throw New NotImplementedException("Unexpected Data Type: '" & dtTable.Fields(I).DataType.ToString & "' creating SQL table.")
                End Select
                ' Fields are separated by commas, and the last one closes the column list and
                ' places the table on the PRIMARY filegroup.
                If I <> dtTable.Fields.Count - 1 Then
                    sSQL &= ","
                Else
                    sSQL &= ") ON [PRIMARY]"
                End If
            Next
            cmd.CommandText = sSQL
            cmd.CommandType = CommandType.Text
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            RaiseDatabaseError(Me, ex.Message, ex.StackTrace)
            CreateTable = False
        Finally
            cConnection.Close()
        End Try
    End Function

    Public Overrides Function DeleteData(ByVal dtTable As Table, ByVal drDelete As DataRow, Optional ByVal IgnoreColumns As List(Of String) = Nothing) As Boolean
        Dim sCMD As String = $"DELETE FROM {dtTable.DatabaseName} WHERE "
        Dim lstParameters As New List(Of SqlParameter)
        For Each oField As Field In dtTable.Fields
            If IgnoreColumns Is Nothing OrElse Not IgnoreColumns.Contains(oField.Name) Then
                If IsDBNull(drDelete(oField.Name)) Then
                    sCMD &= $"{oField.Name} is null AND "
                Else
                    Dim sParamName As String = "@DeleteValue" & lstParameters.Count.ToString()
                    sCMD &= $"{oField.Name} = {sParamName} AND "
                    lstParameters.Add(New SqlParameter(sParamName, drDelete(oField.Name)))
                End If
            End If

        Next
        ' Removes the trailing " AND " (five characters) left by the last condition.
        sCMD = sCMD.Substring(0, sCMD.Length - 5)
        ExecuteParameterizedNonQuery(sCMD, lstParameters)

        Return True
    End Function

    Public Overrides Function DropTable(ByVal dtTable As Table) As Integer
        Throw New NotImplementedException
    End Function

    ''' <summary>
    ''' Runs raw SQL text with no parameters. A connection failure throws right away; an execution
    ''' failure is reported, the connection is closed, and then the exception is thrown again.
    ''' </summary>
    Public Overrides Sub QuickNonQuery(ByVal sQuery As String)
        Dim exError As Exception = Nothing
        Dim sMessage As String = ""
        Dim cConnection As SqlConnection = GetOpenConnection(sMessage)
        If sMessage <> "" Then
            Throw New Exception("Failed to open database: '" & sMessage & "'")
        End If
        Dim cmd As SqlCommand = New SqlCommand
        cmd.Connection = cConnection
        cmd.CommandText = sQuery
        cmd.CommandType = CommandType.Text
        Try
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            RaiseDatabaseError(Me, ex.Message, ex.StackTrace)
            exError = ex
        Finally
            cConnection.Close()
        End Try
        If Not exError Is Nothing Then
            Throw exError
        End If
    End Sub
    ''' <summary>
    ''' Same flow as QuickNonQuery, with the given parameters attached to the command.
    ''' </summary>
    Private Sub ExecuteParameterizedNonQuery(ByVal sQuery As String, ByVal lstParameters As List(Of SqlParameter))
        Dim exError As Exception = Nothing
        Dim sMessage As String = ""
        Dim cConnection As SqlConnection = GetOpenConnection(sMessage)
        If sMessage <> "" Then
            Throw New Exception("Failed to open database: '" & sMessage & "'")
        End If
        Dim cmd As SqlCommand = New SqlCommand
        cmd.Connection = cConnection
        cmd.CommandText = sQuery
        cmd.CommandType = CommandType.Text
        cmd.Parameters.AddRange(lstParameters.ToArray())
        Try
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            RaiseDatabaseError(Me, ex.Message, ex.StackTrace)
            exError = ex
        Finally
            cConnection.Close()
        End Try
        If Not exError Is Nothing Then
            Throw exError
        End If
    End Sub
    ''' <summary>
    ''' Returns an empty DataSet when the connection cannot be opened and Nothing when the query
    ''' fails, so callers can tell the two apart. A failure while closing is wrapped in a new
    ''' exception.
    ''' </summary>
    Public Overrides Function QuickQuery(ByVal sQuery As String) As DataSet
        Dim dsReturn As DataSet = New DataSet
        Dim sMessage As String = ""
        Dim cConnection As SqlConnection = GetOpenConnection(sMessage)
        If sMessage <> "" Then Return dsReturn
        Dim cmd As SqlCommand = New SqlCommand
        Dim da As SqlDataAdapter
        cmd.Connection = cConnection
        cmd.CommandText = sQuery
        cmd.CommandType = CommandType.Text
        da = New SqlDataAdapter(cmd)
        Try
            da.Fill(dsReturn)
            Return dsReturn
        Catch ex As Exception
            RaiseDatabaseError(Me, ex.Message, ex.StackTrace)
            Return Nothing
        Finally
            Try
                cConnection.Close()
            Catch exClose As Exception
                Throw New Exception("Could not close sql connection, make sure a connection to the database can be established. Original message: " & exClose.Message, exClose)
            End Try
        End Try
    End Function

    ''' <summary>
    ''' Sets one column on every row, since there is no WHERE clause. DateTime and String values are
    ''' sent as their ToString text without a set SqlDbType; others get the type from GetDBType of
    ''' the field's type.
    ''' </summary>
    Public Overrides Sub UpdateAllRows(ByVal dtTable As Table, ByVal sFieldName As String, ByVal sValue As Object)
        Dim sSQL As String
        Dim sFieldType As String
        Dim lstParameters As New List(Of SqlParameter)
        sSQL = "UPDATE " & dtTable.DatabaseName & " SET " & sFieldName & " = "
        sFieldType = dtTable.Fields(sFieldName).DataType.ToString
        Select Case sFieldType    'Format up correctly according to data type
            Case "System.DateTime", "System.String"
                sSQL = sSQL & "@UpdateValue"
                lstParameters.Add(New SqlParameter("@UpdateValue", sValue.ToString))
            Case Else
                sSQL = sSQL & "@UpdateValue"
                Dim oParameter As New SqlParameter("@UpdateValue", GetDBType(dtTable.Fields(sFieldName).DataType))
                oParameter.Value = sValue
                lstParameters.Add(oParameter)
        End Select
        ExecuteParameterizedNonQuery(sSQL, lstParameters)
    End Sub
    ''' <summary>
    ''' sValue is either a SqlDbType used as given or a Type mapped through GetDBType, and the
    ''' column is then altered to that type.
    ''' </summary>
    Public Overrides Sub ChangeRowTypes(ByVal myTable As Table, ByVal Name As String, ByVal sValue As Object)
        Dim myType As Object = Nothing
        If TypeOf sValue Is SqlDbType Then
            If DirectCast(sValue, SqlDbType) = SqlDbType.DateTime AndAlso myTable.UseUTC Then
                myType = SqlDbType.DateTimeOffset
            End If
            myType = sValue
        Else
            myType = GetDBType(sValue)
        End If
        ' The enum name serves as the SQL type name; NVarChar or VarChar become e.g.
        ' "NVarChar(MAX)" and Decimal becomes "Decimal(19,9)", the same precision CreateTable
        ' uses.
        Dim sType As String = myType.ToString()
        If myType.Equals(SqlDbType.VarChar) Or myType.Equals(SqlDbType.NVarChar) Then
            sType &= "(MAX)"
        End If
        If myType.Equals(SqlDbType.Decimal) Then
            sType &= "(19,9)"
        End If
        QuickNonQuery($"ALTER TABLE {myTable.DatabaseName} ALTER COLUMN {Name} {sType}")
    End Sub
#Region "I'm tired of doing this comment"
    ''' <summary>
    ''' Updates the listed columns on every row matching the criteria, whose WHERE text comes from
    ''' DataGlobals.BuildWhereClause in SQL style.
    ''' </summary>
    Public Overrides Sub UpdateManyRows(ByVal dtTable As Table, ByVal colCriteria As CriterionCollection, ByVal kv() As KeyValuePair(Of String, String))
        Dim sSQL As String = "UPDATE " & dtTable.DatabaseName & " SET "
        Dim sWhere As String = DataGlobals.BuildWhereClause(colCriteria, Table.DataStoreType.SQL)
        Dim sSet As String = ""
        Dim sTypeName As String
        Dim lstParameters As New List(Of SqlParameter)
        For Each oPair As KeyValuePair(Of String, String) In kv
            ' A value of "++", with spaces ignored, makes the column add one to its stored value
            ' inside the statement instead of writing a value read earlier.
            If Replace(oPair.Value.ToString, " ", "") = "++" Then
                'item = item+1
                'hack to reduce dreaded SQL Concurrency Violations
                sSet &= oPair.Key & "=" & oPair.Key & "+1,"
            Else
                sSet &= oPair.Key & "="
                sTypeName = dtTable.Fields(oPair.Key).DataType.ToString()    'Makes sure string/datetime's are quoted
                ' Both branches send the value as a parameter @SetValueN; DateTime and String
                ' values go untyped, others are typed through GetDBType. Count "++" and Name "x"
                ' give "Count=Count+1,Name=@SetValue0".
                If sTypeName = "System.DateTime" OrElse sTypeName = "System.String" Then
                    Dim sParamName As String = "@SetValue" & lstParameters.Count.ToString()
                    sSet &= sParamName & ","
                    lstParameters.Add(New SqlParameter(sParamName, oPair.Value))
                Else
                    Dim sParamName As String = "@SetValue" & lstParameters.Count.ToString()
                    sSet &= sParamName & ","
                    Dim oParameter As New SqlParameter(sParamName, GetDBType(dtTable.Fields(oPair.Key).DataType))
                    oParameter.Value = oPair.Value
                    lstParameters.Add(oParameter)
                End If
            End If
        Next
        ' Drops the trailing comma left by the last assignment.
        sSet = Mid(sSet, 1, sSet.Length - 1)
        sSQL = sSQL & sSet & " WHERE " & sWhere
        ExecuteParameterizedNonQuery(sSQL, lstParameters)
    End Sub
    ''' <summary>
    ''' Adds a column whose SQL type text comes from GetDBType(F) in the same way as ChangeRowTypes,
    ''' e.g. a String type adds NVarChar(MAX).
    ''' </summary>
    Public Overrides Sub AddField(ByVal myTable As Table, ByVal Name As String, ByVal dtDataType As Integer, ByVal F As Object)
        Dim myType As SqlDbType = GetDBType(F)
        Dim sType As String = myType.ToString()
        If myType.Equals(SqlDbType.VarChar) Or myType.Equals(SqlDbType.NVarChar) Then
            sType &= "(MAX)"
        End If
        If myType.Equals(SqlDbType.Decimal) Then
            sType &= "(19,9)"
        End If
        QuickNonQuery($"ALTER TABLE {myTable.DatabaseName} ADD {Name} {sType}")
    End Sub
    Public Overrides Sub RemoveField(ByVal myTable As Table, ByVal Name As String)
        QuickNonQuery($"ALTER TABLE {myTable.DatabaseName} DROP COLUMN {Name}")
    End Sub
    ''' <summary>
    ''' Finds the table's current primary key in sys.key_constraints, drops it, then adds a new
    ''' primary key over the listed columns. If the add fails after the drop, the table is left
    ''' without a primary key; all failures are reported and not rethrown.
    ''' </summary>
    Public Overrides Sub SetPrimaryKey(ByVal dtTable As Table, ByVal lstFields As List(Of String))
        Try
            Dim oConstraint As DataSet = QuickQuery($"SELECT name FROM sys.key_constraints{vbCrLf}        WHERE [type] = 'PK' AND [parent_object_id] = Object_id('{dtTable.DatabaseName}');")
            If oConstraint.Tables(0).Rows.Count > 0 Then
                Dim sConstaintName As Object = oConstraint.Tables(0).Rows(0)("name")
                If Not sConstaintName Is Nothing Then
                    QuickNonQuery($"ALTER TABLE {dtTable.DatabaseName} DROP CONSTRAINT {sConstaintName}")
                End If
            End If
            QuickNonQuery($"ALTER TABLE {dtTable.DatabaseName} ADD PRIMARY KEY ({String.Join(",", lstFields.ToArray())})")
        Catch ex As Exception
            RaiseDatabaseError(Me, ex.Message, ex.StackTrace)
        End Try
    End Sub
#End Region
    ''' <summary>
    ''' Refreshes the cache only when its database can connect and the parent's CacheType is
    ''' OnDemand_AllRows. All parent rows are read with GetData, which sees this method as its
    ''' caller and so neither refreshes again nor fails over.
    ''' </summary>
    Public Overrides Sub PerformLocalCache(ByVal dtParentTable As Table, ByVal dtCacheTable As Table)
        Dim sMessage As String = ""
        If dtCacheTable.Database.CanConnect(sMessage) Then
            Select Case dtParentTable.CacheType
                Case Table.TableCacheType.OnDemand_AllRows
                    Dim dtData As DataTable = GetData(dtParentTable, "", ComponentModel.ListSortDirection.Ascending)
                    Dim dsCacheData As DataSet = New DataSet
                    Select Case dtCacheTable.StorageType
                        Case Table.DataStoreType.XML
                            Select Case dtCacheTable.SchemaType
                                Case Table.SchemaStyle.Inline
                                    ' For an XML cache with an inline schema, the existing file is
                                    ' read with its schema to get the table structure and its rows
                                    ' are cleared. The file is read from the cache database's
                                    ' ConnectionString and written back to the cache table's
                                    ' ConnectionString.
                                    dsCacheData.ReadXml(dtCacheTable.Database.ConnectionString, XmlReadMode.ReadSchema)
                                    dsCacheData.Tables(dtCacheTable.DatabaseName).Rows.Clear()
                            End Select
                    End Select
                    Dim dr As DataRow
                    For Each dr In dtData.Rows
                        ' ImportRow copies each row with its values and row state into the cache
                        ' table named after the cache's DatabaseName.
                        dsCacheData.Tables(dtCacheTable.DatabaseName).ImportRow(dr)
                    Next
                    Select Case dtCacheTable.StorageType
                        Case Table.DataStoreType.XML
                            Select Case dtCacheTable.SchemaType
                                Case Table.SchemaStyle.Inline
                                    dsCacheData.WriteXml(dtCacheTable.ConnectionString, XmlWriteMode.WriteSchema)
                            End Select
                    End Select
            End Select
        Else
            RaiseDatabaseError(Me, "Could not cache local data: " & sMessage, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Replaces the whole table's contents with the DataSet table of the same DatabaseName in one
    ''' transaction. It deletes every row, then inserts each one, commits only if all inserts
    ''' succeed, and otherwise rolls back, reports and returns False. A connection failure throws
    ''' before the Try.
    ''' </summary>
    Public Overrides Function SyncData(ByVal dtTable As Table, ByVal dsData As DataSet) As Boolean
        SyncData = True

        Dim sMessage As String = ""
        Dim cConnection As SqlConnection = GetOpenConnection(sMessage)
        If sMessage <> "" OrElse cConnection Is Nothing Then
            SyncData = False
            Throw New Exception("Failed to open database: '" & sMessage & "'")
        End If
        Try
            Dim cmd As SqlCommand = New SqlCommand
            Dim trans As SqlTransaction = cConnection.BeginTransaction

            cmd.Connection = cConnection
            cmd.Transaction = trans

            Try
                cmd.CommandText = ""
                If dtTable.DatabaseName.Contains("[") AndAlso Not dtTable.DatabaseName.Contains(";") Then
                    cmd.CommandText = $"DELETE FROM {dtTable.DatabaseName}"
                Else
                    cmd.CommandText = $"DELETE FROM [{dtTable.DatabaseName}];"
                End If
                cmd.ExecuteNonQuery()

                'Individual Inserts
                For Each dr As DataRow In dsData.Tables(dtTable.DatabaseName).Rows
                    ' InsertRow_Text adds a fresh set of parameters with the same names on each
                    ' call, so the previous row's parameters must be cleared first.
                    cmd.Parameters.Clear()
                    ' Inserts always use the text path, and the identity column is left out, so
                    ' identity values are generated again by the server rather than copied from
                    ' the DataSet.
                    InsertRow_Text(dr, dtTable, cmd)
                Next
                trans.Commit()
            Catch ex As Exception
                SyncData = False
                trans.Rollback()
                ' Rethrown so the outer handler reports it and the connection is closed in the
                ' Finally.
                Throw ex
            End Try
        Catch ex As Exception
            RaiseDatabaseError(Me, ex.Message, ex.StackTrace)
            SyncData = False
        Finally
            cConnection.Close()
        End Try
    End Function
End Class
