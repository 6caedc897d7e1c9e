' Implements the FenbeTrobase storage operations against MySQL by building SQL text from Table
' metadata (DatabaseName, Fields, IdentityColumn, CommandType) and running it over MySqlConnection
' objects. Most public methods get a connection from GetOpenConnection, run one command or fill a
' DataSet, and close the connection in Finally. Most failures go to RaiseDatabaseError, and the
' method then returns Nothing, False or -1 instead of throwing. Row writes flow from SetData,
' InsertOutputRow or SyncData into InsertRow or UpdateRow and then AddInputParameters, where each
' parameter is named "@" plus the field name plus a suffix ("", "OLD" or "NEW"), so the SQL text
' and the parameter set must use the same suffixes. Free-form queries given to QuickQuery,
' QuickNonQuery and RowsInTable pass through ConvertQueryToMySQL, while GetDBType and
' GetDBColumnTypeText map CLR types to parameter types and to column DDL text.
Option Explicit On

Imports System.Globalization
Imports System.Linq
Imports System.Text
Imports System.Text.RegularExpressions
Imports AlveZa.BeltadorGlobal
Imports MySql.Data.MySqlClient

''' <summary>
''' MySQL provider for FenbeTrobase. Each operation opens its own connection and closes it before
''' returning. Most failures are reported through RaiseDatabaseError instead of being thrown.
''' </summary>
<Serializable>
Public Class FenbeTrobase_MySQL
    Inherits FenbeTrobase

#Region "Initialization"

    ''' <summary>
    ''' Hands the connection string to the base class and then tags this instance with the MySQL
    ''' storage type; the other members read the string back as sConnectionString or
    ''' ConnectionString whenever they open a connection.
    ''' </summary>
    Public Sub New(ByVal NewConnectionString As String)
        MyBase.New(NewConnectionString)

        stStorageType = Table.DataStoreType.MySQL

    End Sub

#End Region

#Region "DB Modication"

    ''' <summary>
    ''' Runs the text as a MySqlScript rather than a MySqlCommand, so one call can carry several
    ''' statements. If the connection cannot be opened, GetOpenConnection has already raised the
    ''' error and left sMessage non-empty, so nothing is executed. A failure during execution is
    ''' reported through RaiseDatabaseError and is not rethrown, so callers cannot tell success from
    ''' failure by the return.
    ''' </summary>
    Public Overrides Sub QuickNonQuery(ByVal sQuery As String)
        Dim sMessage As String = ""
        Dim conn As MySqlConnection = Nothing

        Try

            conn = GetOpenConnection(sMessage)

            If sMessage = "" Then

                'no error

                Dim cmd As New MySqlScript

                cmd.Connection = conn

                ' The query is rewritten to MySQL form first, which also removes CR/LF pairs, so a
                ' multi-statement script depends on its delimiters rather than on line breaks to
                ' separate statements.
                cmd.Query = ConvertQueryToMySQL(sQuery)

                ' A query containing "%%%" uses that sequence as the statement delimiter instead
                ' of ";", which lets statements whose bodies contain semicolons pass through as
                ' one unit. The check runs on the raw query; the conversion step does not touch
                ' "%%%".
                If sQuery.Contains("%%%") Then
                    cmd.Delimiter = "%%%"
                End If

                cmd.Execute()

                If sQuery.Contains("%%%") Then
                    cmd.Delimiter = ";"
                End If

            End If
        Catch ex As Exception
            RaiseDatabaseError(Me, ex.Message, ex.StackTrace)
            conn = Nothing
            sMessage = ex.Message
        Finally
            If conn IsNot Nothing Then
                conn.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Builds an UPDATE with no WHERE clause, so the value lands in every row of the table. The
    ''' field's CLR type picks the quoting: String and DateTime values are escaped and wrapped in
    ''' single quotes, and anything else goes through ToValueLiteral. For example, True on a Boolean
    ''' field gives "UPDATE t SET Active = TRUE", and 5 on an Int32 field gives "= '5'".
    ''' </summary>
    Public Overrides Sub UpdateAllRows(ByVal dtTable As Table, ByVal sFieldName As String, ByVal sValue As Object)
        Dim sQuery As String = "UPDATE " & dtTable.DatabaseName & " SET " & sFieldName & " = "
        Select Case dtTable.Fields(sFieldName).DataType.ToString
            Case "System.DateTime", "System.String"
                sQuery &= "'" & MySqlHelper.EscapeString(sValue.ToString) & "'"
            Case Else
                sQuery &= ToValueLiteral(sValue)
        End Select

        QuickNonQuery(sQuery)
    End Sub

    ''' <summary>
    ''' Updates muliple fields with passed values to all rows that meet criteria
    ''' </summary>
    ''' <param name="kv">The Key of KeyValuePair is FieldName, the value of KeyValuePair is Value</param>
    ''' <remarks></remarks>
    Public Overrides Sub UpdateManyRows(ByVal dtTable As Table, ByVal colCriteria As CriterionCollection, ByVal kv() As KeyValuePair(Of String, String))
        ' Builds one UPDATE that sets several fields on every row that matches colCriteria.
        ' DataGlobals.BuildWhereClause renders the criteria as literal text for MySQL. With kv =
        ' {("Hits","++"), ("Name","Bob")} on a String Name field, the query becomes "UPDATE t SET
        ' Hits=Hits + 1,Name='Bob' WHERE ...". The trailing comma is cut with Mid, so kv needs at
        ' least one pair; with none, Mid gets length -1 and throws an ArgumentException.
        Dim sBaseQuery As String = "UPDATE " & dtTable.DatabaseName & " SET "
        Dim sWhereClause As String = DataGlobals.BuildWhereClause(colCriteria, Table.DataStoreType.MySQL)
        Dim sFieldStatement As String = ""
        For Each pair In kv
            ' Spaces are removed before the comparison, so "++", " ++" and "+ +" all mean
            ' increment by one. Such a value is never quoted or looked up by type.
            If Replace(pair.Value.ToString, " ", "") = "++" Then
                ' increment the field by one.
                sFieldStatement &= pair.Key & "=" & pair.Key & " + 1,"
            Else
                sFieldStatement &= pair.Key & "="
                Select Case dtTable.Fields(pair.Key).DataType.ToString
                    Case "System.DateTime", "System.String"
                        sFieldStatement &= "'" & MySqlHelper.EscapeString(pair.Value) & "',"
                    Case Else
                        sFieldStatement &= ToValueLiteral(pair.Value) & ","
                End Select
            End If
        Next

        'cut off last ','
        sFieldStatement = Mid(sFieldStatement, 1, sFieldStatement.Length - 1)

        Dim sQuery As String = sBaseQuery & sFieldStatement & " WHERE " & sWhereClause

        QuickNonQuery(sQuery)
    End Sub

#Region "Modify Fields"

    Public Overrides Sub AddField(ByVal myTable As Table, ByVal Name As String, ByVal dtDataType As Integer, ByVal F As Object)
        ' F must be a System.Type, because it is cast with CType for GetDBType and its ToString
        ' (for example "System.Int32") is mapped by GetDBColumnTypeText, giving "ALTER TABLE t ADD
        ' Qty INT". An unsupported type makes GetDBColumnTypeText throw NotImplementedException,
        ' which is not caught here and reaches the caller.
        Dim sqldbtype As MySqlDbType = GetDBType(CType(F, System.Type))
        Dim sectiontext As String = GetDBColumnTypeText(F.ToString)

        Dim sQuery As String = String.Format("ALTER TABLE {0} ADD {1} {2}", myTable.DatabaseName, Name, sectiontext)

        QuickNonQuery(sQuery)
    End Sub

    Public Overrides Sub RemoveField(ByVal myTable As Table, ByVal Name As String)
        Dim sQuery As String = String.Format("ALTER TABLE {0} DROP COLUMN {1}", myTable.DatabaseName, Name)
        QuickNonQuery(sQuery)
    End Sub

    ''' <summary>
    ''' Sets the primary keys for the dtTable
    ''' NOTE: currently only allows one primary key
    ''' </summary>
    ''' <param name="lstFields">The primary keys to set in the table. The fields that will become primary keys. </param>
    ''' <remarks></remarks>
    Public Overrides Sub SetPrimaryKey(ByVal dtTable As Table, lstFields As List(Of String))
        ' Only a single-field key is accepted. More than one name throws into the local Catch, and
        ' an empty list fails at lstFields(0); both end up in RaiseDatabaseError rather than
        ' reaching the caller. The current key column is read first, and nothing is changed when
        ' it already equals the requested field. Otherwise any existing key is dropped before the
        ' new statement runs, because MySQL allows one primary key per table.
        Try
            If lstFields.Count > 1 Then
                Throw New Exception(String.Format("MySQL SetPrimaryKey - more than one primary key is not supported at this time. lstFields - {0}", String.Join(",", lstFields)))
            End If
            Dim statePrimaryKey As String = lstFields(0)

            'check existing primary keys
            Dim rowCurrentPrimaryKeySingleField As String = ""
            ' SHOW KEYS returns one row per key column, and only the first row's Column_name is
            ' used. If QuickQuery fails it returns Nothing, and the NullReferenceException that
            ' follows lands in the Catch below.
            Dim dstCurrentProperties As DataSet = QuickQuery(String.Format("SHOW KEYS FROM {0} WHERE Key_name = 'PRIMARY'", dtTable.DatabaseName))
            If dstCurrentProperties.Tables.Count > 0 AndAlso dstCurrentProperties.Tables(0).Rows.Count > 0 Then
                rowCurrentPrimaryKeySingleField = CStr(dstCurrentProperties.Tables(0).Rows(0)("Column_name"))
            End If

            ' The comparison is an ordinary case-sensitive string compare. A field name that
            ' differs from the stored Column_name only in letter case therefore goes through the
            ' drop and re-add path.
            If Not statePrimaryKey = rowCurrentPrimaryKeySingleField Then
                Dim sAddPrimaryKey_Query As String = String.Format("ALTER TABLE {0} MODIFY {1};", dtTable.DatabaseName, statePrimaryKey)
                If Not String.IsNullOrEmpty(rowCurrentPrimaryKeySingleField) Then 'there is at least primary key in the table and it needs to be removed or updated
                    Dim sDropPrimaryKey_Query As String = String.Format("ALTER TABLE {0} MODIFY {1};", dtTable.DatabaseName, rowCurrentPrimaryKeySingleField)
                    QuickNonQuery(sDropPrimaryKey_Query)
                    Dim sDropIndex_Query As String = String.Format("ALTER TABLE {0} DROP PRIMARY KEY;", dtTable.DatabaseName)
                    QuickNonQuery(sDropIndex_Query)
                End If
                QuickNonQuery(sAddPrimaryKey_Query)
            End If
        Catch ex As Exception
            RaiseDatabaseError(Me, ex.Message, ex.StackTrace)
        End Try


    End Sub

#End Region

#End Region

#Region "Caching"

    ''' <summary>
    ''' Copies the parent table into a local cache only when the cache database reports it can
    ''' connect; otherwise the connection message is raised as an error. Only the OnDemand_AllRows
    ''' cache type does any work. For an XML cache with an inline schema, the cache file's schema is
    ''' loaded, its old rows are cleared, every parent row is imported, and the file is rewritten
    ''' with the schema included.
    ''' </summary>
    Public Overrides Sub PerformLocalCache(ByVal dtParentTable As Table, ByVal dtCacheTable As Table)
        Dim sMessage As String = ""
        If dtCacheTable.Database.CanConnect(sMessage) Then

            Select Case dtParentTable.CacheType

                Case Table.TableCacheType.None

                Case Table.TableCacheType.OnDemand_AllRows
                    ' An empty order field means GetData adds no ORDER BY clause, so rows arrive
                    ' in whatever order MySQL returns them.
                    Dim dtData As DataTable = GetData(dtParentTable, "", ComponentModel.ListSortDirection.Ascending)
                    Dim dsCacheData As New DataSet

                    Select Case dtCacheTable.StorageType
                        Case Table.DataStoreType.XML
                            Select Case dtCacheTable.SchemaType
                                Case Table.SchemaStyle.Inline
                                    'get column definitions
                                    dsCacheData.ReadXml(dtCacheTable.Database.ConnectionString, XmlReadMode.ReadSchema)
                                    'clear the xml data though
                                    dsCacheData.Tables.Item(dtCacheTable.DatabaseName).Rows.Clear()
                            End Select
                    End Select

                    For Each dr As DataRow In dtData.Rows
                        ' ImportRow copies each row's values and row state into the cache table,
                        ' whose columns come from the schema read above.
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
            'could not connect the database
            RaiseDatabaseError(Me, "Could not cache local data: " & sMessage, Nothing)
        End If
    End Sub

#End Region

#Region "Change Type of data in a column"

    ''' <summary>
    ''' sValue is either a MySqlDbType or a CLR type. An enum value is written by its name, so
    ''' MySqlDbType.Double gives "ALTER TABLE t MODIFY f Double;". On a table with UseUTC set,
    ''' DateTime is swapped for Timestamp. Any other value goes through GetDBColumnTypeText, so
    ''' GetType(Decimal) gives "MODIFY f  DECIMAL(19,9);", which already carries its precision.
    ''' </summary>
    Public Overrides Sub ChangeRowTypes(ByVal dtTable As Table, ByVal sFieldName As String, ByVal sValue As Object)
        Dim sObjValue As Object = Nothing
        If TypeOf sValue Is MySqlDbType Then
            ' DateTime MySQL type doesn't import properly from MySQL dump. Need to convert it to TimeStamp
            If CType(sValue, MySqlDbType) = MySqlDbType.DateTime AndAlso dtTable.UseUTC Then
                sObjValue = MySqlDbType.Timestamp
            Else
                sObjValue = sValue
            End If
        Else
            sObjValue = GetDBColumnTypeText(sValue.ToString)
        End If

        Dim sQuery As String = String.Format("ALTER TABLE {0} MODIFY {1} {2};", dtTable.DatabaseName, sFieldName, sObjValue.ToString)

        'if setting to Decimal need to specify precision - Decimal(p,s) where p is total number of digits on either side of the decimal place and s is the total number of digits following the decimal point.
        If sObjValue.Equals(MySqlDbType.Decimal) Then
            ' Only the enum path can match here, because a string never equals
            ' MySqlDbType.Decimal. "ALTER TABLE t MODIFY f Decimal;" becomes "ALTER TABLE t MODIFY
            ' f Decimal(19,9);", the same precision that GetDBColumnTypeText uses for new columns.
            sQuery = sQuery.TrimEnd(";"c) & "(19,9);"
        End If

        QuickNonQuery(sQuery)

    End Sub

#End Region

#Region "Add Data"

    ''' <summary>
    ''' Inserts the first row of dsInsert's "Table1" table while holding objSyncLock, so concurrent
    ''' callers that share that lock insert one at a time. sMessage starts as the success text and
    ''' is replaced by the error message plus stack trace on failure. conn.Open sits outside the
    ''' Try, so a failed open propagates to the caller instead of going through RaiseDatabaseError.
    ''' </summary>
    Public Overrides Function InsertOutputRow(ByVal dsInsert As DataSet, ByVal dtTable As Table, ByRef sMessage As String) As Boolean
        Dim bSuccess As Boolean

        Dim conn As New MySqlConnection
        Dim cmd As New MySqlCommand

        sMessage = "Set Data Completed Successfully"

        bSuccess = True

        SyncLock objSyncLock
            conn = New MySqlConnection
            conn.ConnectionString = Me.sConnectionString
            conn.Open()
            Try
                cmd = New MySqlCommand
                cmd.CommandType = dtTable.CommandType
                cmd.Connection = conn

                ' dsInsert must contain a table named "Table1" with at least one row; only row 0
                ' is inserted, and any further rows are ignored.
                InsertRow(dsInsert.Tables("Table1").Rows(0), dtTable, cmd)
            Catch ex As Exception
                RaiseDatabaseError(Me, ex.Message, ex.StackTrace)
                sMessage = ex.Message & vbCrLf & ex.StackTrace
                bSuccess = False
            Finally
                conn.Close()
            End Try
        End SyncLock

        Return bSuccess

    End Function

    Private Sub InsertRow(ByVal drInsert As DataRow, ByVal dtTable As Table, ByVal cmd As MySqlCommand)
        ' The table's CommandType decides the path: StoredProcedure calls a procedure named after
        ' the table, and anything else builds an INSERT statement.
        If dtTable.CommandType = CommandType.StoredProcedure Then
            InsertRow_Procedure(drInsert, dtTable, cmd)
        Else
            InsertRow_Text(drInsert, dtTable, cmd)
        End If
    End Sub

    Private Sub InsertRow_Text(ByVal drInsert As DataRow, ByVal dtTable As Table, ByVal cmd As MySqlCommand)
        ' The column list and the parameter list both walk Fields in the same order and both skip
        ' the identity column, so each column lines up with its parameter. With fields Id
        ' (identity), Name and Qty, this gives "INSERT INTO t (`Name`, `Qty`) VALUES (@Name,
        ' @Qty)". AddInputParameters then binds @Name and @Qty with no suffix, and MySQL assigns
        ' Id itself.
        cmd.CommandText = String.Format("INSERT INTO {0} ({1}) VALUES ({2})",
                                        dtTable.DatabaseName,
                                        GetCommandFieldList(dtTable, False),
                                        GetParameterList(dtTable, False)) 'bIncludeIdentity needs to be false

        'create input parameters
        AddInputParameters(drInsert, dtTable, cmd, "", False)

        cmd.ExecuteNonQuery()
    End Sub

    Private Function GetParameterList(ByVal dtTable As Table, ByVal bIncludeIdentity As Boolean) As String
        Dim lst As New List(Of String)
        For i As Integer = 0 To dtTable.Fields.Count - 1
            If bIncludeIdentity OrElse dtTable.Fields.Item(i).Name <> dtTable.IdentityColumn Then
                lst.Add("@" & dtTable.Fields.Item(i).Name)
            End If
        Next
        Return String.Join(", ", lst.ToArray)
    End Function

    ''' <summary>
    ''' Turns a value into SQL literal text. Nothing, DBNull and the text "NULL" in any letter case
    ''' become NULL. Anything Boolean.TryParse accepts ("true", " False ") becomes TRUE or FALSE.
    ''' Everything else, numbers included, is trimmed, escaped and single-quoted, so 42 becomes
    ''' '42'.
    ''' </summary>
    Private Shared Function ToValueLiteral(ByVal oValue As Object) As String
        If oValue Is Nothing OrElse IsDBNull(oValue) Then Return "NULL"
        Dim sValue As String = oValue.ToString.Trim
        If sValue.Equals("NULL", StringComparison.OrdinalIgnoreCase) Then Return "NULL"
        Dim bValue As Boolean
        If Boolean.TryParse(sValue, bValue) Then Return If(bValue, "TRUE", "FALSE")
        Return "'" & MySqlHelper.EscapeString(sValue) & "'"
    End Function

    ''' <summary>
    ''' Strips surrounding whitespace, backticks and square brackets, doubles any backtick left
    ''' inside, and wraps the result in backticks. "[Name]" becomes `Name`, and a`b becomes `a``b`.
    ''' </summary>
    Private Shared Function QuoteIdentifier(ByVal sName As String) As String
        Dim sBare As String = sName.Trim.Trim("`"c, "["c, "]"c)
        Return "`" & sBare.Replace("`", "``") & "`"
    End Function

    Private Sub InsertRow_Procedure(ByVal drInsert As DataRow, ByVal dtTable As Table, ByVal cmd As MySqlCommand)

        cmd.CommandText = dtTable.DatabaseName

        'create input parameters
        AddInputParameters(drInsert, dtTable, cmd, "", False)

        cmd.ExecuteNonQuery()
    End Sub

#End Region

#Region "Set Data"

    Private Sub UpdateRow(
        ByVal drOld As DataRow,
            drNew As DataRow,
            dtTable As Table,
            cmd As MySqlCommand,
            Optional IgnoreSearchColumns As List(Of String) = Nothing)

        ' Text tables with no identity column match the old row on every field. Text tables with
        ' an identity column match on the identity value when it is present. Any other command
        ' type goes to UpdateRow_Procedure, which throws NotImplementedException.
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



    ''' <summary>
    ''' Any update on a table whose CommandType is not Text ends here with NotImplementedException;
    ''' SetData catches it and returns False.
    ''' </summary>
    Private Sub UpdateRow_Procedure(ByVal drOld As DataRow, ByVal drNew As DataRow, ByVal dtTable As Table, ByVal cmd As MySqlCommand)
        Throw New NotImplementedException("Stored procedure calls have not been implemented in '" & Me.GetType.ToString & "'")
    End Sub

    Private Sub UpdateRow_Text_WithoutIdentity(
            ByVal drOld As DataRow,
            drNew As DataRow, dtTable As Table,
            cmd As MySqlCommand,
            Optional IgnoreSearchColumns As List(Of String) = Nothing)

        'must be text
        cmd.CommandType = CommandType.Text

        'add parameters
        Me.AddInputParameters(drOld, dtTable, cmd, "OLD", True)
        Me.AddInputParameters(drNew, dtTable, cmd, "NEW", True)

        'build the query - can hold off adding the specific values until they are all set up
        Dim sSetFieldStatement As String = ""
        Dim sWhereClauseStatement As String = ""

        Dim iFieldCount As Integer = dtTable.Fields.Count - 1
        For i As Integer = 0 To iFieldCount

            'build the set part of the query - add parameters to this
            sSetFieldStatement &= dtTable.Fields.Item(i).Name & " = @" & dtTable.Fields.Item(i).Name & "NEW"

            ' Ignored columns are still written by SET but left out of the match. This lets a
            ' caller skip columns whose stored value may not compare equal, such as the doubles
            ' mentioned below.
            If IgnoreSearchColumns Is Nothing OrElse Not IgnoreSearchColumns.Contains(dtTable.Fields.Item(i).Name) Then

                ' build the search part of the search string
                ' future work would remove  - potentially add better search on numeric values - 
                ' currently need double precision on doubles otherwise can run into rounding errors

                If drOld.Item(dtTable.Fields.Item(i).Name) Is DBNull.Value Then
                    'use IS
                    sWhereClauseStatement &= dtTable.Fields.Item(i).Name & " IS NULL"
                Else
                    'use =
                    sWhereClauseStatement &= dtTable.Fields.Item(i).Name & " = @" & dtTable.Fields.Item(i).Name & "OLD"
                End If

                'build criteria string

                'add AND if needed
                If i <> dtTable.Fields.Count - 1 Then
                    'not the last one
                    sWhereClauseStatement &= " AND "
                End If

            End If

            'add END if needed
            If i <> dtTable.Fields.Count - 1 Then
                'not the last one
                sSetFieldStatement &= ", "
            End If
        Next

        'finish the query statement
        ' second statement is used to verify the update
        cmd.CommandText = String.Format("UPDATE {0} SET {1} WHERE {2};" & vbCrLf & "SELECT ROW_COUNT();",
                                        dtTable.DatabaseName,
                                        sSetFieldStatement,
                                        sWhereClauseStatement)

        ' there are no row returns for an update call
        'Note an if the select ROW_COUNT(); statement returns a 0 then the row in question has not been updated.
        Dim da As MySqlDataAdapter = New MySqlDataAdapter(cmd)
        Dim ds As New DataSet()
        ' Fill runs both statements, and the first result table holds the single ROW_COUNT()
        ' value. For example, an UPDATE that matched one row yields 1, while a stale drOld yields
        ' 0 and the exception.
        da.Fill(ds)
        'Handle the results - if 0 then didn't update the row
        If ds.Tables(0).Rows(0).Item(0) = 0 Then
            Throw New DBConcurrencyException("No Rows were Updated - " + cmd.CommandText)
        End If

    End Sub

    Private Sub UpdateRow_Text_WithIdentity(
            ByVal drOld As DataRow,
                drNew As DataRow,
                dtTable As Table,
                cmd As MySqlCommand,
                Optional IgnoreSearchColumns As List(Of String) = Nothing)

        'must be text
        cmd.CommandType = CommandType.Text

        'add parameters
        Me.AddInputParameters(drOld, dtTable, cmd, "OLD", True)
        Me.AddInputParameters(drNew, dtTable, cmd, "NEW", False)

        'build the query - can hold off adding the specific values until they are all set up
        Dim sSetFieldStatement As String = ""
        Dim sWhereClauseStatement As String = ""

        Dim iFieldCount As Integer = dtTable.Fields.Count - 1

        'update statement
        For i As Integer = 0 To iFieldCount

            'build the set part of the query - add parameters to this
            If dtTable.Fields.Item(i).Name <> dtTable.IdentityColumn Then
                ' A comma follows each field except the last one, and except the second-to-last
                ' one when the identity is the last field, since nothing would follow it. Any ", "
                ' still left at the end is trimmed after the loop.
                sSetFieldStatement &= dtTable.Fields.Item(i).Name & " = @" & dtTable.Fields.Item(i).Name & "NEW"

                'add comma if needed
                If i <> dtTable.Fields.Count - 1 Then
                    'not the last one
                    If Not ((i = dtTable.Fields.Count - 2) AndAlso
                           (dtTable.Fields.Item(dtTable.Fields.Count - 1).Name = dtTable.IdentityColumn)) Then
                        sSetFieldStatement &= ", "
                    End If
                End If
            End If
        Next ' build update statement 

        ' build where statement
        If Not drOld.Item(dtTable.IdentityColumn) Is Nothing AndAlso Not IsDBNull(drOld.Item(dtTable.IdentityColumn)) Then
            ' The identity value must convert to Integer, or CType throws and the update fails
            ' through SetData's Catch. The WHERE clause puts the value straight into the SQL text
            ' rather than binding @IdOLD, so it reads, for example, " WHERE Id=17".
            Dim iIdentityValue As Integer = CType(drOld.Item(dtTable.IdentityColumn), Integer)
            sWhereClauseStatement = " WHERE " & dtTable.IdentityColumn & "=" & drOld.Item(dtTable.IdentityColumn)
        Else
            ' The fallback match skips the identity column and any ignored column. " AND " is
            ' added only when a term already exists, so ignoring the first or last field leaves no
            ' dangling AND.
            For i As Integer = 0 To iFieldCount
                If dtTable.Fields.Item(i).Name <> dtTable.IdentityColumn Then

                    If IgnoreSearchColumns Is Nothing OrElse Not IgnoreSearchColumns.Contains(dtTable.Fields.Item(i).Name) Then

                        'add AND if needed
                        'take care to make sure that we aren't insterting a null based on the ignored columns
                        If Not String.IsNullOrEmpty(sWhereClauseStatement) Then
                            sWhereClauseStatement &= " AND "
                        End If

                        ' build the search part of the search string
                        ' future work would remove  - potentially add better search on numeric values - 
                        ' currently need double precision on doubles otherwise can run into rounding errors

                        If drOld.Item(dtTable.Fields.Item(i).Name) Is DBNull.Value Then
                            'use IS
                            sWhereClauseStatement &= dtTable.Fields.Item(i).Name & " IS NULL"
                        Else
                            'use =
                            sWhereClauseStatement &=
                                dtTable.Fields.Item(i).Name & " = @" & dtTable.Fields.Item(i).Name & "OLD"
                        End If
                    End If
                End If
            Next
            sWhereClauseStatement = String.Format(" WHERE {0}", sWhereClauseStatement)
        End If

        ' A backstop for the comma rule above: the trailing separator is replaced by a single
        ' space before the SET list is placed into the statement.
        If sSetFieldStatement.EndsWith(", ") Then
            sSetFieldStatement = sSetFieldStatement.Substring(0, sSetFieldStatement.Length - 2) & " "
        End If
        'finish the query statement
        ' second statement is used to verify the update
        cmd.CommandText = String.Format("UPDATE {0} SET {1} {2};" & vbCrLf & "SELECT ROW_COUNT();",
                                        dtTable.DatabaseName,
                                        sSetFieldStatement,
                                        sWhereClauseStatement)
        ' there are no row returns for an update call
        'Note an if the select ROW_COUNT(); statement returns a 0 then the row in question has not been updated.
        Dim da As MySqlDataAdapter = New MySqlDataAdapter(cmd)
        Dim ds As New DataSet()
        da.Fill(ds)
        'Handle the results - if 0 then didn't update the row
        If ds.Tables(0).Rows(0).Item(0) = 0 Then
            Throw New DBConcurrencyException("No Rows were Updated")
        End If

    End Sub

    Private Sub AddInputParameters(
            ByVal drValues As DataRow,
                dtTable As Table,
                cmd As MySqlCommand,
                sModifier As String,
                bIncludeIdentity As Boolean)

        For i As Integer = 0 To dtTable.Fields.Count - 1
            If dtTable.Fields.Item(i).Name <> dtTable.IdentityColumn OrElse bIncludeIdentity Then
                Dim p As MySqlParameter
                If drValues.Table.Columns.Contains(dtTable.Fields.Item(i).Name) Then
                    p = New MySqlParameter("@" & dtTable.Fields.Item(i).Name & sModifier, drValues.Item(dtTable.Fields.Item(i).Name))
                Else
                    p = New MySqlParameter("@" & dtTable.Fields.Item(i).Name & sModifier, DBNull.Value)
                End If
                'MySQL will automatically update timestamps for modified rows - meaning the modified timestamp does not even need to be sent.

                p.Direction = ParameterDirection.Input

                ' The parameter's MySQL type comes from the field's CLR type rather than from the
                ' value. A type that GetDBType does not know is reported and then falls back to
                ' Decimal.
                p.MySqlDbType = GetDBType(dtTable.Fields.Item(i).DataType)

                cmd.Parameters.Add(p)

            End If
        Next
    End Sub

    ''' <summary>
    ''' Joins field names with ", " in Fields order. With bBrackets set, the prefix goes inside the
    ''' brackets, as in [t.Name]. Without it, the prefix stays outside backticks, as in t.`Name`.
    ''' The identity column is left out unless bIncludeIdentity is set.
    ''' </summary>
    Private Function GetFieldList(ByVal dtTable As Table, ByVal sPrefix As String, ByVal bBrackets As Boolean, ByVal bIncludeIdentity As Boolean) As String
        Dim lst As New List(Of String)

        'build field list
        For i As Integer = 0 To dtTable.Fields.Count - 1
            If bIncludeIdentity OrElse dtTable.Fields.Item(i).Name <> dtTable.IdentityColumn Then
                If bBrackets Then
                    lst.Add(String.Format("[{0}{1}]", sPrefix, dtTable.Fields.Item(i).Name))
                Else
                    lst.Add(String.Format("{0}`{1}`", sPrefix, dtTable.Fields.Item(i).Name))
                End If
            End If
        Next

        Dim sFieldList As String

        sFieldList = String.Join(", ", lst.ToArray)

        Return sFieldList

    End Function

    Private Function GetCommandFieldList(ByVal dtTable As Table, ByVal bIncludeIdentity As Boolean) As String
        Return Me.GetFieldList(dtTable, "", False, bIncludeIdentity)
    End Function

    ''' <summary>
    ''' Renders the row's values as literal SQL text in Fields order. String, DateTime and
    ''' DateTimeOffset columns are single-quoted, other types use ToString unquoted, and a column
    ''' missing from the row becomes NULL. The type is read by position from dtTable.ToDataTable
    ''' while the value is read by name, so ToDataTable's column order must match Fields.
    ''' </summary>
    Private Function GetValueList(
            ByVal dtTable As Table,
                drOutputRow As DataRow,
                sPrefix As String,
                bBrackets As Boolean,
                bIncludeIdentity As Boolean) As String
        Dim sbValueList As New StringBuilder

        'build value list
        For i As Integer = 0 To dtTable.Fields.Count - 1
            If bIncludeIdentity OrElse dtTable.Fields.Item(i).Name <> dtTable.IdentityColumn Then
                'add the value we want to enter

                'make sure the source table has that column
                If drOutputRow.Table.Columns.Contains(dtTable.Fields.Item(i).Name) Then

                    ' When the source column really holds a date, the value is written as
                    ' "yyyy-MM-dd HH:mm:ss", which drops fractional seconds and any offset; other
                    ' quoted values are escaped with MySqlHelper.EscapeString.
                    Select Case dtTable.ToDataTable.Columns.Item(i).DataType.ToString
                        Case "System.String", "System.DateTime", "System.DateTimeOffset"
                            sbValueList.Append("'")
                            Dim clrColumnDataType = drOutputRow.Table.Columns.Item(dtTable.Fields.Item(i).Name).DataType
                            If clrColumnDataType Is GetType(DateTime) Or clrColumnDataType Is GetType(DateTimeOffset) Then
                                'MySQL timestamp can not take timezone offset notation.
                                'Convert to string explicitly with ISO notation.
                                Dim dateValue As DateTime = CType(drOutputRow.Item(dtTable.Fields.Item(i).Name), DateTime)

                                'MySQL doesn't support milliseconds in DateTime columns
                                sbValueList.Append(dateValue.ToString("yyyy-MM-dd HH:mm:ss"))
                            Else
                                sbValueList.Append(MySqlHelper.EscapeString(drOutputRow.Item(dtTable.Fields.Item(i).Name).ToString))
                            End If
                            sbValueList.Append("'")

                        Case Else
                            sbValueList.Append(drOutputRow.Item(dtTable.Fields.Item(i).Name).ToString)
                    End Select
                Else
                    sbValueList.Append("NULL")
                End If

                If i < dtTable.Fields.Count - 1 Then
                    sbValueList.Append(", ")
                End If

            End If
        Next

        Return sbValueList.ToString
    End Function

#Region "Get Data"

    ''' <summary>
    ''' Exactly one match returns that row. More than one match is reported as an error and returns
    ''' Nothing, and so does no match, so a caller must check for Nothing. iCommandType is not used.
    ''' If GetData fails it returns Nothing, and dt.Rows then throws a NullReferenceException to the
    ''' caller.
    ''' </summary>
    Public Overrides Function GetSingleRow(
            ByVal dtTable As Table,
                colCriteria As CriterionCollection,
                iCommandType As CommandType) As DataRow

        'raise an error in the event of multiple rows being returned

        Dim dt As DataTable = Me.GetData(dtTable, colCriteria, "", ComponentModel.ListSortDirection.Ascending)

        If dt.Rows.Count = 1 Then
            Return dt.Rows.Item(0)
        ElseIf dt.Rows.Count > 1 Then
            Me.RaiseDatabaseError(Me, "Multiple rows found for one recipe.", "GetSingleRow in FenbeTrobse_SQL.vb")
            Return Nothing
        Else
            Return Nothing
        End If

    End Function

#End Region

#End Region

#Region "Find Data"

    ''' <summary>
    ''' Builds criteria from the row's values with DataGlobals.BuildCriterionCollection and counts
    ''' the matches. Zero matches also counts as unique, so True means "not ambiguous" rather than
    ''' "found". sMessage is not written.
    ''' </summary>
    Public Overrides Function CanFindUniqueRow(
            ByVal dr As DataRow,
                t As Table,
                ByRef sMessage As String) As Boolean

        Dim col As CriterionCollection = DataGlobals.BuildCriterionCollection(dr, t, Nothing)

        Dim dt As DataTable = Me.GetData(t, col, "", ComponentModel.ListSortDirection.Ascending)
        Return dt.Rows.Count <= 1

    End Function

#Region "Info"

    ''' <summary>
    ''' Opens and immediately closes a connection, and reports True when the open succeeded. On
    ''' failure, sMessage receives the exception text from GetOpenConnection, which has already
    ''' raised the database error.
    ''' </summary>
    Public Overrides Function CanConnect(ByRef sMessage As String) As Boolean

        Dim oConn As MySqlConnection = GetOpenConnection(sMessage)

        Dim bReturn As Boolean

        bReturn = Not oConn Is Nothing

        If Not oConn Is Nothing Then
            oConn.Close()
        End If

        Return bReturn

    End Function

    ''' <summary>
    ''' The caller of this function needs to close the connection
    ''' </summary>
    ''' <param name="sMessage"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetOpenConnection(ByRef sMessage As String) As MySqlConnection
        ' Returns an opened connection with sMessage set to "", or Nothing with sMessage holding
        ' the exception text after the error has been raised. Callers test sMessage = "" to choose
        ' between the two results, and on success they own the connection and must close it.
        sMessage = ""
        Dim conn As MySqlConnection
        Try
            conn = New MySqlConnection(Me.ConnectionString)
            conn.Open()
        Catch ex As Exception
            RaiseDatabaseError(Me, ex.Message, ex.StackTrace)
            conn = Nothing
            sMessage = ex.Message
        End Try

        Return conn
    End Function

    ''' <summary>
    ''' For an unqualified name (one with no "."), SHOW TABLE STATUS lists the tables of the
    ''' connection's default database whose Name equals the bound parameter, and any returned row
    ''' means the table exists. Failures are reported and leave the result False, so False can mean
    ''' either a missing table or an error.
    ''' </summary>
    Public Overrides Function TableExists(ByVal sTableName As String) As Boolean
        Dim bReturn As Boolean = False
        Dim sMessage As String = ""
        Dim conn As MySqlConnection

        Try

            conn = GetOpenConnection(sMessage)

            If sMessage = "" Then

                'no error

                Dim cmd As New MySqlCommand

                cmd.CommandType = CommandType.Text

                cmd.Connection = conn

                If Not sTableName.Contains(".") Then
                    'convert to quick query to check sys tables
                    cmd.Parameters.Add(New MySqlParameter("@TableName", sTableName))
                    cmd.CommandText = "SHOW TABLE STATUS WHERE Name = @TableName"
                End If

                Dim da As MySqlDataAdapter = New MySqlDataAdapter(cmd)
                Dim ds As New System.Data.DataSet
                da.Fill(ds)

                bReturn = Not ds Is Nothing AndAlso ds.Tables(0).Rows.Count > 0

                conn.Close()

            End If
        Catch ex As Exception
            RaiseDatabaseError(Me, ex.Message, ex.StackTrace)
            conn = Nothing
            sMessage = ex.Message
        End Try

        Return bReturn

    End Function

    Public Overrides Function TableExists(ByVal dtTable As Table) As Boolean
        Return TableExists(dtTable.DatabaseName)
    End Function

    ''' <summary>
    ''' Builds and runs a CREATE TABLE statement with backtick-quoted names. Every column allows
    ''' NULL except the identity column, which is NOT NULL AUTO_INCREMENT and becomes the primary
    ''' key, as MySQL requires for an auto-increment column. For fields Id (Int32, identity) and
    ''' Name (String), the body is " `Id` INT NOT NULL AUTO_INCREMENT," then " `Name` TEXT CHARACTER
    ''' SET latin1 COLLATE latin1_general_cs NULL," then " PRIMARY KEY (`Id`)" and ");".
    ''' </summary>
    Public Overrides Function CreateTable(ByVal dtTable As Table) As Boolean

        Dim bReturn As Boolean = True
        Dim iFieldCount As Integer
        Dim sMessage As String = ""

        Dim conn As MySqlConnection = GetOpenConnection(sMessage)

        Try

            ' Throwing here routes a connection failure through the same Catch that reports errors
            ' and returns False. conn is Nothing in that case, so Finally skips Close.
            If sMessage <> "" Then
                'error opening MySQL database connection
                Throw New Exception("Failed to open database: '" & sMessage & "'")
            End If

            'no error

            'create the table
            Dim cmd As New MySqlCommand

            cmd.Connection = conn

            Dim sCreateTable As String = String.Format("CREATE Table `{0}`", dtTable.DatabaseName)

            Dim sCreateTableContent As New StringBuilder
            Dim sPrimaryKey As String
            Dim sNotNullAttribute As String
            'begin the Create clause
            sCreateTableContent.AppendLine(String.Format("{0} (", sCreateTable))


            iFieldCount = dtTable.Fields.Count - 1

            For i As Integer = 0 To iFieldCount
                'write SQL syntax
                sCreateTableContent.Append(String.Format(" `{0}`", dtTable.Fields.Item(i).Name))
                sCreateTableContent.Append(GetDBColumnTypeText(dtTable.Fields.Item(i).DataType.ToString))

                sNotNullAttribute = " NULL"
                If dtTable.Fields.Item(i).Name = dtTable.IdentityColumn Then
                    sNotNullAttribute = " NOT NULL AUTO_INCREMENT"
                End If
                sCreateTableContent.Append(sNotNullAttribute)

                If Not i = dtTable.Fields.Count - 1 Then
                    sCreateTableContent.AppendLine(",")
                End If

            Next

            ' The primary key clause starts with its own comma because the field loop adds no
            ' comma after the last column.
            If Not String.IsNullOrEmpty(dtTable.IdentityColumn) Then
                sPrimaryKey = String.Format(",{0} PRIMARY KEY (`{1}`)", vbCrLf, dtTable.IdentityColumn)
                sCreateTableContent.AppendLine(sPrimaryKey)
            End If

            sCreateTableContent.Append(");")
            cmd.CommandText = sCreateTableContent.ToString
            cmd.CommandType = CommandType.Text
            cmd.ExecuteNonQuery()

        Catch ex As Exception
            RaiseDatabaseError(Me, ex.Message, ex.StackTrace)
            bReturn = False
        Finally
            If conn IsNot Nothing Then
                conn.Close()
            End If
        End Try

        Return bReturn
    End Function

    Public Overrides Function RowsInTable(ByVal dtTable As Table) As Long
        Return RowsInTable(dtTable.DatabaseName)
    End Function

    Public Overrides Function RowsInTable(ByVal sTableName As String) As Long
        Return RowsInTable(sTableName, Nothing)
    End Function

    Public Overrides Function RowsInTable(ByVal dtTable As Table, ByVal colCriteria As CriterionCollection) As Long
        Return RowsInTable(dtTable.DatabaseName, colCriteria)
    End Function

    Public Overrides Function RowsInTable(sTableName As String, colCriteria As CriterionCollection) As Long
        Dim iReturn As Long = -1

        Dim sMessage As String = ""

        Dim oDS As DataSet = Nothing
        Dim sQuery As String = String.Format("SELECT COUNT(*) AS 'rows' FROM {0}", sTableName)

        Dim conn As MySqlConnection

        Try
            conn = GetOpenConnection(sMessage)

            If sMessage = "" Then

                'no error

                Dim cmd As New MySqlCommand

                cmd.CommandType = CommandType.Text

                cmd.Connection = conn

                cmd.CommandText = ConvertQueryToMySQL(sQuery)
                If Not colCriteria Is Nothing Then
                    cmd.CommandText &= " WHERE "
                    AddCriteriaFromCriterionCollection(cmd, colCriteria)
                End If

                Dim da As MySqlDataAdapter = New MySqlDataAdapter(cmd)
                oDS = New System.Data.DataSet
                da.Fill(oDS)
            End If
        Catch ex As Exception
            RaiseDatabaseError(Me, ex.Message, ex.StackTrace)
            conn = Nothing
            sMessage = ex.Message
            oDS = Nothing
        Finally
            If conn IsNot Nothing Then
                conn.Close()
            End If
        End Try


        If Not oDS Is Nothing Then
            If Not oDS.Tables Is Nothing AndAlso oDS.Tables.Count > 0 Then
                If Not oDS.Tables(0).Rows Is Nothing AndAlso oDS.Tables(0).Rows.Count > 0 Then
                    ' MySQL returns COUNT(*) as BIGINT, so the value reaching the DataTable is
                    ' already an Int64, and the 'rows' alias is how it is looked up.
                    iReturn = CType(oDS.Tables(0).Rows(0).Item("rows"), Long)
                End If
            End If
        End If

        Return iReturn

    End Function


#End Region

#End Region

    ''' <summary>
    ''' A Nothing drOld means insert drNew; otherwise the row matching drOld is updated to drNew.
    ''' Any failure, including a DBConcurrencyException from a zero-row update, is reported and
    ''' returns False. conn.Open is outside the Try, so an open failure propagates to the caller.
    ''' </summary>
    Public Overrides Function SetData(ByVal dtTable As Table, ByVal drOld As DataRow, drNew As DataRow, Optional IgnoreSearchColumns As List(Of String) = Nothing) As Boolean
        Dim bSuccess As Boolean = False
        Dim bInsert As Boolean = (drOld Is Nothing)

        Dim conn As New MySqlConnection
        Dim cmd As New MySqlCommand

        conn = New MySqlConnection
        conn.ConnectionString = Me.sConnectionString
        conn.Open()

        Try
            cmd = New MySqlCommand
            cmd.CommandType = dtTable.CommandType
            cmd.Connection = conn

            ' The update path gets a fresh command from conn.CreateCommand rather than cmd; the
            ' update helpers set its CommandType and parameters themselves, and the table's
            ' CommandType still picks the update method.
            If bInsert Then
                'new
                InsertRow(drNew, dtTable, cmd)
            Else
                'modify
                UpdateRow(drOld, drNew, dtTable, conn.CreateCommand, IgnoreSearchColumns)
            End If

            bSuccess = True

        Catch ex As Exception
            RaiseDatabaseError(Me, ex.Message, ex.StackTrace)
            Dim sMessage = ex.Message & vbCrLf & ex.StackTrace
            bSuccess = False
        Finally
            conn.Close()
        End Try

        Return bSuccess
    End Function

    Public Overrides Function SetData(
            dtTable As Table,
            drNew As System.Data.DataRow(),
            Optional IgnoreSearchColumns As List(Of String) = Nothing) As Boolean
        ' The array overload always throws NotImplementedException.
        Throw New NotImplementedException
    End Function

    ''' <summary>
    ''' Replaces the whole table's contents inside one transaction: it deletes every row, then
    ''' inserts each row of dsData's table named after dtTable.DatabaseName through InsertRow_Text.
    ''' Any failure rolls back, so the table keeps its earlier rows, and the error is then reported
    ''' with a False result. A connection failure throws before the Try, so it reaches the caller
    ''' rather than RaiseDatabaseError.
    ''' </summary>
    Public Overrides Function SyncData(ByVal dtTable As Table, ByVal dsData As DataSet) As Boolean

        Dim bReturn As Boolean = True
        Dim sMessage As String = ""

        Dim conn As MySqlConnection = GetOpenConnection(sMessage)

        If sMessage <> "" OrElse conn Is Nothing Then
            'error opening MySQL database connection
            bReturn = False
            Throw New Exception("Failed to open database: '" & sMessage & "'")
        End If

        Try

            Dim cmd As New MySqlCommand
            Dim tran As MySqlTransaction = conn.BeginTransaction
            cmd.Connection = conn
            cmd.Transaction = tran

            Try
                cmd.CommandText = ""

                ' A name that already contains "[" and no ";" is used as written. Any other name
                ' is wrapped in backticks and the statement ends with ";".
                If dtTable.DatabaseName.Contains("[") AndAlso Not dtTable.DatabaseName.Contains(";") Then
                    'it already contains the brackets and does not have an injected command
                    cmd.CommandText = String.Format("DELETE FROM {0}", dtTable.DatabaseName)
                Else
                    cmd.CommandText = String.Format("DELETE FROM `{0}`;", dtTable.DatabaseName)
                End If

                'execute non query
                cmd.ExecuteNonQuery()

                For Each row As DataRow In dsData.Tables(dtTable.DatabaseName).Rows
                    ' Each InsertRow_Text call adds a full set of @Field parameters under the same
                    ' names. Clearing the collection first keeps a second row from adding
                    ' duplicate names to the reused command.
                    cmd.Parameters.Clear()
                    InsertRow_Text(row, dtTable, cmd)
                Next

                'commit the transaction
                tran.Commit()

            Catch ex As Exception
                'error!
                bReturn = False

                'rollback the transaction
                tran.Rollback()
                ' Rethrowing after the rollback hands the error to the outer Catch for reporting.
                ' Because it uses Throw ex, the reported stack trace begins at this line.
                Throw ex
            End Try

        Catch ex As Exception
            RaiseDatabaseError(Me, ex.Message, ex.StackTrace)
            bReturn = False
        Finally
            conn.Close()
        End Try

        Return bReturn

    End Function

#Region "Delete Data"

    ''' <summary>
    ''' Deletes rows whose fields match every non-ignored value in drDelete. DBNull becomes "is
    ''' null", and any other value is compared as an escaped, quoted string, with DateTime written
    ''' in the invariant "yyyy-MM-dd HH:mm:ss" form. A row with Id 3 and a null Name gives "DELETE
    ''' FROM t WHERE Id = '3' AND Name is null".
    ''' </summary>
    Public Overrides Function DeleteData(ByVal dtTable As Table, ByVal drDelete As DataRow, Optional ByVal IgnoreColumns As List(Of String) = Nothing) As Boolean
        Dim sSQL As String = String.Format("DELETE FROM {0} WHERE ", dtTable.DatabaseName)
        For Each f As Field In dtTable.Fields
            If IgnoreColumns Is Nothing OrElse Not IgnoreColumns.Contains(f.Name) Then
                If IsDBNull(drDelete(f.Name)) Then
                    sSQL &= String.Format("{0} is null AND ", f.Name)
                Else
                    ' column values are case-insensitive in MySQL; dates go in MySQL's own literal form
                    sSQL &= String.Format("{0} = '{1}' AND ", f.Name, MySqlHelper.EscapeString(If(TypeOf drDelete(f.Name) Is DateTime, CDate(drDelete(f.Name)).ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture), drDelete(f.Name).ToString)))
                End If
            End If
        Next
        ' Removes the five characters of the final " AND " that the loop appends after every term.
        sSQL = sSQL.Substring(0, sSQL.Length - 5)
        QuickNonQuery(sSQL)
        ' Always returns True. QuickNonQuery reports a failed DELETE through RaiseDatabaseError
        ' rather than throwing, so the result does not show whether anything was deleted.
        Return True
    End Function

#End Region

#Region "Quick Query"

    ''' <summary>
    ''' Runs one converted query and returns the DataSet that Fill produced, with one DataTable per
    ''' result set. A failed connection or query is reported and returns Nothing.
    ''' </summary>
    Public Overrides Function QuickQuery(ByVal sQuery As String) As DataSet
        Dim sMessage As String = ""

        Dim conn As MySqlConnection

        Dim dsReturn As DataSet = Nothing

        Try
            conn = GetOpenConnection(sMessage)

            If sMessage = "" Then

                'no error

                Dim cmd As New MySqlCommand

                cmd.CommandType = CommandType.Text

                cmd.Connection = conn

                cmd.CommandText = ConvertQueryToMySQL(sQuery)

                Dim da As MySqlDataAdapter = New MySqlDataAdapter(cmd)
                dsReturn = New System.Data.DataSet
                da.Fill(dsReturn)
            End If
        Catch ex As Exception
            RaiseDatabaseError(Me, ex.Message, ex.StackTrace)
            conn = Nothing
            sMessage = ex.Message
            dsReturn = Nothing
        Finally
            If conn IsNot Nothing Then
                conn.Close()
            End If
        End Try

        Return dsReturn

    End Function

#End Region

#Region "Get DataTable"

    Public Overrides Overloads Function GetData(ByVal dtTable As Table, ByVal sOrderField As String, ByVal lSortDirection As System.ComponentModel.ListSortDirection) As DataTable
        ' Passing -1 for rows per page and page disables LIMIT, and Nothing criteria means no
        ' WHERE clause; the short overloads fill in these values.
        Return GetData(dtTable, Nothing, -1, -1, sOrderField, lSortDirection)
    End Function

    Public Overrides Overloads Function GetData(ByVal dtTable As Table, ByVal colCriteria As CriterionCollection, ByVal sOrderField As String, ByVal lSortDirection As System.ComponentModel.ListSortDirection) As DataTable
        Return GetData(dtTable, colCriteria, -1, -1, sOrderField, lSortDirection)
    End Function

    Public Overrides Overloads Function GetData(
            ByVal dtTable As Table,
                iRowsPerPage As Integer,
                iPage As Integer,
                sOrderField As String,
                lSortDirection As ComponentModel.ListSortDirection) As DataTable
        Return GetData(dtTable, Nothing, iRowsPerPage, iPage, sOrderField, lSortDirection)
    End Function

    ''' <summary>
    ''' Selects every field, including the identity column, from the backtick-quoted table. Criteria
    ''' are appended as bound parameters, then an ORDER BY on the quoted order field, then paging.
    ''' The result DataTable is named after the table, or is Nothing after a reported failure.
    ''' </summary>
    Public Overrides Overloads Function GetData(ByVal dtTable As Table, ByVal colCriteria As CriterionCollection, ByVal iRowsPerPage As Integer, ByVal iPage As Integer, ByVal sOrderField As String, ByVal lSortDirection As System.ComponentModel.ListSortDirection) As DataTable
        Dim sMessage As String = ""

        Dim conn As MySqlConnection

        Dim dtReturn As DataTable = Nothing

        Try
            conn = GetOpenConnection(sMessage)

            If sMessage = "" Then

                'no error

                Dim cmd As New MySqlCommand

                cmd.CommandType = CommandType.Text

                cmd.Connection = conn

                cmd.CommandText = String.Format("SELECT {0} FROM `{1}` ", GetCommandFieldList(dtTable, True), dtTable.DatabaseName)

                If Not colCriteria Is Nothing Then
                    cmd.CommandText &= " WHERE "
                    AddCriteriaFromCriterionCollection(cmd, colCriteria)
                End If

                If Not String.IsNullOrEmpty(sOrderField) Then
                    ' The order field goes through QuoteIdentifier, so "[Name]" and "Name" both
                    ' become `Name`. Any direction other than Ascending sorts DESC.
                    cmd.CommandText &= String.Format(" ORDER BY {0} {1}", QuoteIdentifier(sOrderField), If(lSortDirection = ComponentModel.ListSortDirection.Ascending, "ASC", "DESC"))
                End If

                'paging information
                If iRowsPerPage > 0 Then
                    ' Pages count from zero. With 20 rows per page, page 2 gives "LIMIT 40,20",
                    ' and page 0 omits the offset, giving "LIMIT 20". A rows-per-page value of
                    ' zero or less skips paging entirely.
                    cmd.CommandText = String.Format("{0} LIMIT ", cmd.CommandText)
                    Dim iStartRow As Integer = iPage * iRowsPerPage

                    If iPage > 0 Then cmd.CommandText &= String.Format("{0},", iStartRow)

                    cmd.CommandText &= String.Format("{0} ", iRowsPerPage)

                End If

                dtReturn = New DataTable(dtTable.DatabaseName)
                Dim da As MySqlDataAdapter = New MySqlDataAdapter(cmd)
                Dim ds As New DataSet
                da.Fill(dtReturn)
            End If
        Catch ex As Exception
            RaiseDatabaseError(Me, ex.Message, ex.StackTrace)
            conn = Nothing
            sMessage = ex.Message
            dtReturn = Nothing
        Finally
            If conn IsNot Nothing Then
                conn.Close()
            End If
        End Try

        Return dtReturn

    End Function

    ''' <summary>
    ''' Returns the first table from "SELECT * FROM" the table, or Nothing when QuickQuery fails.
    ''' The query passes through ConvertQueryToMySQL, so a bracketed table name is accepted.
    ''' </summary>
    Public Overrides Function GetCloneData(dtTable As Table) As DataTable
        Dim dtReturn As DataTable = Nothing
        Dim dsQuery As DataSet = Me.QuickQuery(String.Format("SELECT * FROM {0}", dtTable.DatabaseName))
        If Not dsQuery Is Nothing AndAlso dsQuery.Tables.Count > 0 Then
            dtReturn = dsQuery.Tables(0)
        End If
        Return dtReturn
    End Function

    Public Overrides Function DropTable(dtTable As Table) As Integer
        Throw New NotImplementedException
    End Function

#End Region

#Region "Query Core"

    Private Sub AddCriteriaFromCriterionCollection(ByVal cmd As MySqlCommand, ByVal colCriteria As CriterionCollection)
        For i As Integer = 0 To colCriteria.Count - 1
            Try
                'Add criteria
                If colCriteria(i).Operator = Criterion.CompareType.Between Then
                    ' The field name is written into the SQL as is, without quoting, while its
                    ' bounds are bound as parameters.
                    cmd.CommandText &= String.Format("{0} BETWEEN @{1}_Min And @{2}_Max", colCriteria(i).Field.Name, colCriteria(i).Field.Name, colCriteria(i).Field.Name)

                    Dim pMin As New MySqlParameter
                    Dim pMax As New MySqlParameter

                    pMin.ParameterName = String.Format("@{0}_Min", colCriteria(i).Field.Name)
                    pMax.ParameterName = String.Format("@{0}_Max", colCriteria(i).Field.Name)

                    pMin.MySqlDbType = GetDBType(colCriteria(i).Field.DataType)
                    pMax.MySqlDbType = GetDBType(colCriteria(i).Field.DataType)

                    Dim sValue1 As String = "NULL"
                    Dim sValue2 As String = "NULL"

                    If TypeOf colCriteria(i).Operand Is DateTime Then
                        ' Date bounds use the round-trip "o" pattern with the "T" replaced by a
                        ' space. Seven fractional digits remain, plus whatever zone suffix "o"
                        ' writes for the value's Kind or offset. The parameter type still comes
                        ' from the field, so MySQL receives this text for a date-typed parameter.
                        sValue1 = CType(colCriteria(i).Operand, DateTime).ToString("o", CultureInfo.InvariantCulture).Replace("T", " ")
                    ElseIf TypeOf colCriteria(i).Operand Is DateTimeOffset Then
                        sValue1 = CType(colCriteria(i).Operand, DateTimeOffset).ToString("o", CultureInfo.InvariantCulture).Replace("T", " ")
                    Else
                        Dim dateValue As DateTime
                        Dim offsetValue As DateTimeOffset
                        ' Text that parses as a date has every "T" replaced with a space. Other
                        ' text is bound unchanged, which keeps numeric bounds intact.
                        If DateTime.TryParse(colCriteria(i).Operand.ToString(), dateValue) OrElse
                            DateTimeOffset.TryParse(colCriteria(i).Operand.ToString(), offsetValue) Then
                            sValue1 = colCriteria(i).Operand.ToString.Replace("T", " ")
                        Else
                            sValue1 = colCriteria(i).Operand.ToString
                        End If
                    End If

                    If TypeOf colCriteria(i).Operand2 Is DateTime Then
                        sValue2 = CType(colCriteria(i).Operand2, DateTime).ToString("o", CultureInfo.InvariantCulture).Replace("T", " ")
                    ElseIf TypeOf colCriteria(i).Operand2 Is DateTimeOffset Then
                        sValue2 = CType(colCriteria(i).Operand2, DateTimeOffset).ToString("o", CultureInfo.InvariantCulture).Replace("T", " ")
                    Else
                        Dim dateValue2 As DateTime
                        Dim offsetValue2 As DateTimeOffset
                        If DateTime.TryParse(colCriteria(i).Operand2.ToString(), dateValue2) OrElse
                            DateTimeOffset.TryParse(colCriteria(i).Operand2.ToString(), offsetValue2) Then
                            sValue2 = colCriteria(i).Operand2.ToString.Replace("T", " ")
                        Else
                            sValue2 = colCriteria(i).Operand2.ToString
                        End If
                    End If

                    pMin.Value = sValue1
                    pMax.Value = sValue2

                    pMin.Direction = ParameterDirection.Input
                    pMax.Direction = ParameterDirection.Input

                    cmd.Parameters.Add(pMin)
                    cmd.Parameters.Add(pMax)
                ElseIf colCriteria(i).Operator = Criterion.CompareType.In Then
                    ' The In operand must be a String, because DirectCast fails on anything else;
                    ' it is split on commas with no trimming, so "a, b" binds "a" and " b".
                    ' Parameter names include the criterion index, so two In criteria on the same
                    ' field do not collide. For example, "x,y" at index 1 on Code gives " Code IN
                    ' (@Code_IN_1_0,@Code_IN_1_1)".
                    Dim sCriteriaList As String() = Split(DirectCast(colCriteria(i).Operand, String), ",")
                    Dim sBoundVariablesList As String = ""
                    For iBoundVariableIndex As Integer = 0 To sCriteriaList.Count - 1
                        Dim p As New MySqlParameter
                        Dim sBoundVariableName As String = String.Format("@{0}_IN_{1}_{2}", colCriteria(i).Field.Name, i.ToString, iBoundVariableIndex.ToString)

                        p.ParameterName = sBoundVariableName
                        p.Value = sCriteriaList(iBoundVariableIndex)
                        p.Direction = ParameterDirection.Input


                        cmd.Parameters.Add(p)
                        sBoundVariablesList &= sBoundVariableName
                        If iBoundVariableIndex <> sCriteriaList.Count - 1 Then
                            sBoundVariablesList &= ","
                        End If
                    Next
                    cmd.CommandText &= String.Format(" {0} IN ({1})", colCriteria(i).Field.Name, sBoundVariablesList)
                Else
                    'must use Select Case here
                    'wildcards for StartsWith, EndsWith, Contains
                    Select Case colCriteria(i).Operator
                        'Add criteria string
                        Case Criterion.CompareType.Equal
                            ' An Equal criterion whose operand is DBNull is written as IS NULL,
                            ' because "= NULL" never matches in SQL. The @Field parameter is still
                            ' added below but is not referenced by the text.
                            If colCriteria(i).Operand Is DBNull.Value Then
                                cmd.CommandText &= colCriteria(i).Field.Name & " Is NULL"
                            Else
                                ' StartsWith, EndsWith and Contains build their LIKE pattern in
                                ' SQL with CONCAT, so the operand is bound as plain text. Any % or
                                ' _ inside the operand still acts as a wildcard.
                                cmd.CommandText &= colCriteria(i).Field.Name & " = @" & colCriteria(i).Field.Name
                            End If
                        Case Criterion.CompareType.LessThan
                            cmd.CommandText &= colCriteria(i).Field.Name & " < @" & colCriteria(i).Field.Name
                        Case Criterion.CompareType.GreaterThan
                            cmd.CommandText &= colCriteria(i).Field.Name & " > @" & colCriteria(i).Field.Name
                        Case Criterion.CompareType.NotEqual
                            cmd.CommandText &= colCriteria(i).Field.Name & " <> @" & colCriteria(i).Field.Name
                        Case Criterion.CompareType.StartsWith
                            cmd.CommandText &= colCriteria(i).Field.Name & " LIKE CONCAT(@" & colCriteria(i).Field.Name & ", '%')"
                        Case Criterion.CompareType.EndsWith
                            cmd.CommandText &= colCriteria(i).Field.Name & " LIKE CONCAT('%', @" & colCriteria(i).Field.Name & ")"
                        Case Criterion.CompareType.Contains
                            cmd.CommandText &= colCriteria(i).Field.Name & " LIKE CONCAT('%', @" & colCriteria(i).Field.Name & ", '%')"
                    End Select


                    'Add Parameter
                    Dim p As New MySqlParameter

                    'set parameter name to field name
                    p.ParameterName = "@" & colCriteria(i).Field.Name
                    p.MySqlDbType = GetDBType(colCriteria(i).Field.DataType)

                    'set parameter value to the criteria value
                    p.Value = colCriteria(i).Operand

                    p.Direction = ParameterDirection.Input

                    cmd.Parameters.Add(p)
                End If
            Catch ex As Exception
                ' A failure in one criterion is reported and the loop continues, so the " AND "
                ' separator is still appended and the next criterion is added.
                RaiseDatabaseError(Me, ex.Message, ex.StackTrace)
            End Try


            If i <> colCriteria.Count - 1 Then
                cmd.CommandText &= " AND "
            End If

        Next
    End Sub

#End Region

#Region "MySQL Type Conversion"

    ''' <summary>
    ''' Maps a CLR type to the MySqlDbType used for parameters. String maps to Text, Guid to
    ''' VarChar, Boolean and Byte to Byte, DateTimeOffset to Timestamp, and DateTime to DateTime.
    ''' GetDBColumnTypeText is the matching mapping for column definitions.
    ''' </summary>
    Public Shared Function GetDBType(ByVal theType As Type) As MySqlDbType
        Dim returnDbType As MySqlDbType

        Select Case theType

            Case GetType(String)
                Return MySqlDbType.Text

            Case GetType(Guid)
                Return MySqlDbType.VarChar

            Case GetType(DateTimeOffset)
                'timestamp because of UTC conversion
                ' MySqlDbType.Timestamp does not have a time set in dumps created with mysqldump
                returnDbType = MySqlDbType.Timestamp

            Case GetType(DateTime)
                'if the data is pulled from mysqldump it will be set as datetime not datetimeoffset
                returnDbType = MySqlDbType.DateTime

            Case GetType(Short)
                returnDbType = MySqlDbType.Int16

            Case GetType(Integer)
                returnDbType = MySqlDbType.Int32

            Case GetType(Byte)
                returnDbType = MySqlDbType.Byte

            Case GetType(Long)
                returnDbType = MySqlDbType.Int64

            Case GetType(Single)
                returnDbType = MySqlDbType.Float

            Case GetType(Double)
                returnDbType = MySqlDbType.Double

            Case GetType(Decimal)

                returnDbType = MySqlDbType.Decimal

            Case GetType(Boolean)
                returnDbType = MySqlDbType.Byte

            Case Else
                ' An unmapped type is reported through Redirect.ErrorConsumer rather than thrown,
                ' and Decimal is returned so the caller can continue.
                Redirect.ErrorConsumer.Consume(New Redirect.DirectedError("invalid type, '" & theType.ToString & "'", Nothing, Nothing))
                returnDbType = MySqlDbType.Decimal
        End Select

        Return returnDbType

    End Function

#End Region

#Region "MySQL Specific Functions"

    ''' <summary>
    ''' Rewrites SQL Server style text for MySQL. It removes square brackets, every "dbo." and CR/LF
    ''' pairs, moves a "TOP n" into a trailing LIMIT, replaces GETDATE(), and re-escapes single
    ''' quotes inside the quoted arguments of a VALUES list. Any regex exception is swallowed, and
    ''' the query continues with the changes made so far.
    ''' </summary>
    Private Function ConvertQueryToMySQL(query As String) As String
        'remove bracket and schema qualifiers
        Dim strippedQuery As String = query.Replace("[", "").Replace("]", "").Replace("dbo.", "").Replace(vbCrLf, "")

        ' The (?i) forces the expression to be case insensitive.
        ' The (?-i) forces the expression to be case sensitive.
        Dim top As String = " (?i)TOP(?-i) (\d+) "
        If strippedQuery.ToUpper.Contains("TOP") Then
            Dim mTop As Match = Regex.Match(strippedQuery, top)
            If mTop.Success Then
                ' Only the first "TOP n" with spaces on both sides is used for the LIMIT, but
                ' Regex.Replace removes every such match. "SELECT TOP 5 * FROM t" becomes "SELECT
                ' * FROM t LIMIT 5", with the LIMIT appended at the very end.
                strippedQuery = Regex.Replace(strippedQuery, top, " ")
                strippedQuery &= String.Format(" LIMIT {0}", mTop.Groups(1))
            End If
        End If

        If strippedQuery.ToUpper.Contains("GETDATE()") Then
            Dim getDateRegEx As String = "(?i)GETDATE(?-i)\(\)"
            Dim mGetDate As Match = Regex.Match(strippedQuery, getDateRegEx)
            ' Each GETDATE() in any letter case becomes SYSDATE(3), the current time with
            ' millisecond precision.
            strippedQuery = Regex.Replace(strippedQuery, getDateRegEx, " SYSDATE(3) ")
        End If

        'this regex will retrieve the name of a function with it's parameters.
        Dim sRegex As String = "(?i)(?<FunctionName>Values+)" &
                              "\((?>" &
                              "(?(param),)" &
                              "(?<param>" &
                              "(?>(?>" &
                              "[^\(\),""]" &
                              "|(?<p>\()" &
                              "|(?<-p>\))" &
                              "|(?(p)[^\(\)]|(?!))" &
                              "|(?(g)(?:""|[^""]|(?<-g>""))|(?!))" &
                              "|(?<g>"")" &
                              "))*" &
                              "))+\)"

        Try
            ' The pattern finds the first call named Values (any case) with balanced parentheses
            ' and captures each comma-separated argument, honoring nested parentheses and
            ' double-quoted text. An argument wrapped in single quotes has its inner quotes
            ' doubled, so VALUES ('O'Brien', 1) becomes VALUES ('O''Brien', 1). The rebuilt call
            ' then replaces the original text in the query.
            Dim match As Match = Regex.Match(strippedQuery, sRegex)

            If Not match Is Nothing AndAlso match.Success Then

                Dim valuesFunctionCall As String = match.Groups(0).ToString

                For Each value In match.Groups("param").Captures
                    Dim potentialText As String = value.ToString.Trim
                    Dim replacementText As String
                    If potentialText.StartsWith("'") AndAlso
                        potentialText.EndsWith("'") Then
                        'remove flanking single quotes
                        replacementText = potentialText.Substring(1, potentialText.Length - 2)
                        'wrap with new single quotes and escape internal quotes only
                        replacementText = String.Format("'{0}'", replacementText.Replace("'", "''"))
                        ' String.Replace changes every occurrence of the captured argument text
                        ' within the call, so identical arguments are all rewritten together.
                        valuesFunctionCall = String.Format("{0}", valuesFunctionCall.Replace(value.ToString,
                                                                                             replacementText))
                    End If
                Next

                strippedQuery = strippedQuery.Replace(match.Groups(0).ToString, valuesFunctionCall)
            End If
        Catch exRegex As Exception
            ' swallowing error - the query passes through unchanged
        End Try

        Return strippedQuery
    End Function

#End Region

#Region "Private functions"

    ''' <summary>
    ''' Maps a CLR type's full name, such as "System.Int32", to column DDL text that begins with a
    ''' space, so it can follow a column name directly. Strings and Guids use the latin1
    ''' case-sensitive collation. Boolean and Byte both become TINYINT. An unlisted type throws
    ''' NotImplementedException, which CreateTable reports as a False result and AddField passes to
    ''' its caller.
    ''' </summary>
    Private Function GetDBColumnTypeText(ByVal clrdatatype As String) As String
        Dim sectiontext As String = ""

        Select Case clrdatatype
            Case "System.String"
                sectiontext = " TEXT CHARACTER SET latin1 COLLATE latin1_general_cs"
            Case "System.Guid"
                sectiontext = " VARCHAR(50) CHARACTER SET latin1 COLLATE latin1_general_cs"
            Case "System.Int16"
                sectiontext = " SMALLINT"
            Case "System.Int32"
                sectiontext = " INT"
            Case "System.Int64"
                sectiontext = " BIGINT"
            Case "System.Single"
                sectiontext = " FLOAT"
            Case "System.Double"
                sectiontext = " DOUBLE"
            Case "System.Decimal"
                ' DECIMAL(19,9) holds 19 digits in total, 9 of them after the decimal point, which
                ' leaves 10 for the integer part. ChangeRowTypes uses the same precision.
                sectiontext = " DECIMAL(19,9)"
            Case "System.DateTime"
                sectiontext = " DATETIME"
            Case "System.DateTimeOffset"
                sectiontext = " TIMESTAMP" ' explicit timezone
            Case "System.Boolean"
                sectiontext = " TINYINT"
            Case "System.Byte"
                sectiontext = " TINYINT"
            Case Else
                Throw New NotImplementedException(String.Format("Unexpected Data Type: '{0}' creating SQL table.", clrdatatype))
        End Select

        Return sectiontext
    End Function

#End Region

End Class
