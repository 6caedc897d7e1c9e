' Reads Oracle tables into DataTables and inserts single rows, with every connection opened per
' call and closed before returning. Each GetData overload builds a SELECT from the table's field
' list, then optionally adds a WHERE clause, ORDER BY, and OFFSET/FETCH paging. Because
' placeholders are bound in the order they appear, parameters must be added in the same order
' their placeholders appear in the command text. Inserts go from InsertOutputRow through InsertRow
' to a text INSERT or a stored procedure call, with parameter names built the same way as the
' placeholder list. Failures are reported through RaiseDatabaseError, and the caller gets Nothing
' or False.
Option Explicit On
Imports AlveZa.Redirect
Imports Oracle.ManagedDataAccess
Imports Oracle.ManagedDataAccess.Client

''' <summary>
''' Oracle back end for FenbeTrobase. It reads tables, whole or by criteria, inserts single rows
''' and runs ad hoc queries, and the other operations throw NotImplementedException.
''' </summary>
<System.Serializable()> Public Class FenbeTrobase_OracleManaged
    Inherits FenbeTrobase

    ''' <summary>
    ''' Passes the connection string to the base class and tags this instance with the Oracle
    ''' managed storage type.
    ''' </summary>
    Public Sub New(NewConnectionString As String)
        MyBase.New(NewConnectionString)
        stStorageType = Table.DataStoreType.OracleManaged
    End Sub

    Public Overrides Sub AddField(dtTable As Table, sFieldName As String, dtDataType As Integer, oDefaultValue As Object)
        Throw New NotImplementedException()
    End Sub

    Public Overrides Sub ChangeRowTypes(dtTable As Table, sFieldName As String, sValue As Object)
        Throw New NotImplementedException()
    End Sub

    Public Overrides Sub QuickNonQuery(sQuery As String)
        Throw New NotImplementedException()
    End Sub

    Public Overrides Sub RemoveField(dtTable As Table, sFieldName As String)
        Throw New NotImplementedException()
    End Sub

    Public Overrides Sub SetPrimaryKey(dtTable As Table, lstFields As List(Of String))
        Throw New NotImplementedException()
    End Sub

    Public Overrides Sub UpdateAllRows(dtTable As Table, sFieldName As String, sValue As Object)
        Throw New NotImplementedException()
    End Sub

    Public Overrides Sub UpdateManyRows(dtTable As Table, colCriteria As CriterionCollection, kv() As KeyValuePair(Of String, String))
        Throw New NotImplementedException()
    End Sub

    ''' <summary>
    ''' Returns True without opening a connection and leaves sMessage as the caller passed it.
    ''' </summary>
    Public Overrides Function CanConnect(ByRef sMessage As String) As Boolean
        Return True
    End Function

    Public Overrides Function CanFindUniqueRow(dr As DataRow, t As Table, ByRef sMessage As String) As Boolean
        Throw New NotImplementedException()
    End Function

    Public Overrides Function CreateTable(dtTable As Table) As Boolean
        Throw New NotImplementedException()
    End Function

    Public Overrides Function DeleteData(dtTable As Table, drDelete As DataRow, Optional IgnoreColumns As System.Collections.Generic.List(Of String) = Nothing) As Boolean
        Throw New NotImplementedException()
    End Function

    Public Overrides Function DropTable(dtTable As Table) As Integer
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Opens a new connection for each call. The caller owns it and must close it. On failure the
    ''' error is raised through RaiseDatabaseError and Nothing is returned, which is why every
    ''' GetData overload checks for Nothing before building its command.
    ''' </summary>
    Public Function GetConnection() As OracleConnection
        Try
            Dim cConnection As New OracleConnection(ConnectionString)
            cConnection.Open()
            Return cConnection
        Catch ex As Exception
            RaiseDatabaseError(Me, ex.Message, ex.StackTrace)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the whole table, optionally sorted. It returns Nothing when the connection cannot be
    ''' opened or the query fails, and otherwise returns a DataTable named after the table's
    ''' DatabaseName.
    ''' </summary>
    Public Overrides Function GetData(dtTable As Table, sOrderField As String, lSortDirection As System.ComponentModel.ListSortDirection) As DataTable
        Dim dtData As DataTable = Nothing
        Dim cConnection As OracleConnection = GetConnection()
        If cConnection IsNot Nothing Then
            Try
                Dim cCommand As OracleCommand = cConnection.CreateCommand
                cCommand.CommandType = CommandType.Text
                ' The identity column is left out of the SELECT list because bIncludeIdentity is
                ' False.
                Dim sFieldList As String = GetCommandFieldList(dtTable, False)
                Dim sTableName As String = dtTable.DatabaseName
                cCommand.CommandText = String.Format("SELECT {0} FROM {1}", sFieldList, sTableName)

                ' sOrderField is appended verbatim. Any direction other than Ascending yields
                ' DESC, so ListSortDirection.Descending gives "ORDER BY Name DESC".
                If sOrderField <> "" Then
                    cCommand.CommandText &= " ORDER BY " & sOrderField & If(lSortDirection = ComponentModel.ListSortDirection.Ascending, " ASC", " DESC")
                End If
                ' When a fixed local folder exists, the final SQL text is written to a file there.
                ' Parameter values are not included.
                If IO.Directory.Exists("c:\rensanor\dse 3.0") Then IO.File.WriteAllText("c:\rensanor\dse 3.0\OraQuery.txt", cCommand.CommandText)
                dtData = New DataTable(dtTable.DatabaseName)
                Dim cAdapter As New OracleDataAdapter(cCommand)
                cAdapter.Fill(dtData)
            Catch ex As Exception
                RaiseDatabaseError(Me, ex.Message, ex.StackTrace)
                ' The same folder receives the failure message and stack trace after the error has
                ' been raised.
                If IO.Directory.Exists("c:\rensanor\dse 3.0") Then IO.File.WriteAllText("c:\rensanor\dse 3.0\OraQueryResult.txt", "Failure: " & ex.Message & vbCrLf & ex.StackTrace)
                dtData = Nothing
            Finally
                ' Runs on both success and failure, so the connection from GetConnection is
                ' released before the result is returned.
                cConnection.Close()
            End Try
        End If
        Return dtData
    End Function

    ''' <summary>
    ''' Same as the unpaged overload, but rows are filtered by colCriteria. The WHERE clause must be
    ''' added before ORDER BY so the SQL keeps the order SELECT ... WHERE ... ORDER BY.
    ''' </summary>
    Public Overrides Function GetData(dtTable As Table, colCriteria As CriterionCollection, sOrderField As String, lSortDirection As System.ComponentModel.ListSortDirection) As DataTable
        Dim dtData As DataTable = Nothing
        Dim cConnection As OracleConnection = GetConnection()
        If cConnection IsNot Nothing Then
            Try
                Dim cCommand As OracleCommand = cConnection.CreateCommand
                cCommand.CommandType = CommandType.Text
                Dim sFieldList As String = GetCommandFieldList(dtTable, False)
                Dim sTableName As String = dtTable.DatabaseName
                cCommand.CommandText = String.Format("SELECT {0} FROM {1}", sFieldList, sTableName)
                ' Appends the WHERE clause and binds its parameters. An empty collection adds
                ' nothing.
                AddCriteriaFromCriterionCollection(cCommand, colCriteria)

                If sOrderField <> "" Then
                    cCommand.CommandText &= " ORDER BY " & sOrderField & If(lSortDirection = ComponentModel.ListSortDirection.Ascending, " ASC", " DESC")
                End If
                If IO.Directory.Exists("c:\rensanor\dse 3.0") Then IO.File.WriteAllText("c:\rensanor\dse 3.0\OraQuery.txt", cCommand.CommandText)
                dtData = New DataTable(dtTable.DatabaseName)
                Dim cAdapter As New OracleDataAdapter(cCommand)
                cAdapter.Fill(dtData)
            Catch ex As Exception
                RaiseDatabaseError(Me, ex.Message, ex.StackTrace)
                If IO.Directory.Exists("c:\rensanor\dse 3.0") Then IO.File.WriteAllText("c:\rensanor\dse 3.0\OraQueryResult.txt", "Failure: " & ex.Message & vbCrLf & ex.StackTrace)
                dtData = Nothing
            Finally
                cConnection.Close()
            End Try
        End If
        Return dtData
    End Function

    ''' <summary>
    ''' Reads one page of the table. Paging depends on a stable order, so callers normally pass
    ''' sOrderField.
    ''' </summary>
    Public Overrides Function GetData(dtTable As Table, iRowsPerPage As Integer, iPage As Integer, sOrderField As String, lSortDirection As System.ComponentModel.ListSortDirection) As DataTable
        Dim dtData As DataTable = Nothing
        Dim cConnection As OracleConnection = GetConnection()
        If cConnection IsNot Nothing Then
            Try
                Dim cCommand As OracleCommand = cConnection.CreateCommand
                cCommand.CommandType = CommandType.Text
                Dim sFieldList As String = GetCommandFieldList(dtTable, False)
                Dim sTableName As String = dtTable.DatabaseName
                cCommand.CommandText = String.Format("SELECT {0} FROM {1}", sFieldList, sTableName)

                If sOrderField <> "" Then
                    cCommand.CommandText &= " ORDER BY " & sOrderField & If(lSortDirection = ComponentModel.ListSortDirection.Ascending, " ASC", " DESC")
                End If
                ' iPage is 1-based: with 25 rows per page, page 2 skips 25 rows and reads rows 26 to 50.
                cCommand.CommandText &= " OFFSET :pOffset ROWS FETCH NEXT :pRows ROWS ONLY"
                ' Page 1 gives an offset of 0, so the first page starts at the first row.
                cCommand.Parameters.Add(New OracleParameter(":pOffset", iRowsPerPage * (iPage - 1)))
                cCommand.Parameters.Add(New OracleParameter(":pRows", iRowsPerPage))
                If IO.Directory.Exists("c:\rensanor\dse 3.0") Then IO.File.WriteAllText("c:\rensanor\dse 3.0\OraQuery.txt", cCommand.CommandText)
                dtData = New DataTable(dtTable.DatabaseName)
                Dim cAdapter As New OracleDataAdapter(cCommand)
                cAdapter.Fill(dtData)
            Catch ex As Exception
                RaiseDatabaseError(Me, ex.Message, ex.StackTrace)
                If IO.Directory.Exists("c:\rensanor\dse 3.0") Then IO.File.WriteAllText("c:\rensanor\dse 3.0\OraQueryResult.txt", "Failure: " & ex.Message & vbCrLf & ex.StackTrace)
                dtData = Nothing
            Finally
                cConnection.Close()
            End Try
        End If
        Return dtData
    End Function

    ''' <summary>
    ''' Combines criteria and paging. The criteria parameters are added first, so the offset and
    ''' row-count parameters follow them in both the text and the parameter collection.
    ''' </summary>
    Public Overrides Function GetData(dtTable As Table, colCriteria As CriterionCollection, iRowsPerPage As Integer, iPage As Integer, sOrderField As String, lSortDirection As System.ComponentModel.ListSortDirection) As DataTable
        Dim dtData As DataTable = Nothing
        Dim cConnection As OracleConnection = GetConnection()
        If cConnection IsNot Nothing Then
            Try
                Dim cCommand As OracleCommand = cConnection.CreateCommand
                cCommand.CommandType = CommandType.Text
                Dim sFieldList As String = GetCommandFieldList(dtTable, False)
                Dim sTableName As String = dtTable.DatabaseName
                cCommand.CommandText = String.Format("SELECT {0} FROM {1}", sFieldList, sTableName)
                ' Criteria parameters are named from the current parameter count. On a fresh
                ' command they start at :c0.
                AddCriteriaFromCriterionCollection(cCommand, colCriteria)

                If sOrderField <> "" Then
                    cCommand.CommandText &= " ORDER BY " & sOrderField & If(lSortDirection = ComponentModel.ListSortDirection.Ascending, " ASC", " DESC")
                End If
                cCommand.CommandText &= " OFFSET :pOffset ROWS FETCH NEXT :pRows ROWS ONLY"
                ' Added after any criteria parameters, which matches OFFSET coming after WHERE in
                ' the text. With two criteria, for example, :pOffset is the third parameter and
                ' :pRows the fourth.
                cCommand.Parameters.Add(New OracleParameter(":pOffset", iRowsPerPage * (iPage - 1)))
                cCommand.Parameters.Add(New OracleParameter(":pRows", iRowsPerPage))
                If IO.Directory.Exists("c:\rensanor\dse 3.0") Then IO.File.WriteAllText("c:\rensanor\dse 3.0\OraQuery.txt", cCommand.CommandText)
                dtData = New DataTable(dtTable.DatabaseName)
                Dim cAdapter As New OracleDataAdapter(cCommand)
                cAdapter.Fill(dtData)
            Catch ex As Exception
                RaiseDatabaseError(Me, ex.Message, ex.StackTrace)
                If IO.Directory.Exists("c:\rensanor\dse 3.0") Then IO.File.WriteAllText("c:\rensanor\dse 3.0\OraQueryResult.txt", "Failure: " & ex.Message & vbCrLf & ex.StackTrace)
                dtData = Nothing
            Finally
                cConnection.Close()
            End Try
        End If
        Return dtData
    End Function

    Public Overrides Function GetSingleRow(dtTable As Table, colCriteria As CriterionCollection, iCommandType As System.Data.CommandType) As System.Data.DataRow
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Chooses the insert style from the table definition. The command's CommandType must already
    ''' match, and InsertOutputRow sets it from the same property.
    ''' </summary>
    Private Sub InsertRow(drInsert As DataRow, dtTable As Table, cmd As OracleCommand)
        If dtTable.CommandType = CommandType.StoredProcedure Then
            InsertRow_Procedure(drInsert, dtTable, cmd)
        Else
            InsertRow_Text(drInsert, dtTable, cmd)
        End If
    End Sub

    ''' <summary>
    ''' Treats the table's DatabaseName as the procedure name and passes every non-identity field as
    ''' an input parameter named after the field.
    ''' </summary>
    Private Sub InsertRow_Procedure(drInsert As DataRow, dtTable As Table, cmd As OracleCommand)


        cmd.CommandText = dtTable.DatabaseName

        ' Parameter names are ":" plus the field name with no suffix.
        AddInputParameters(drInsert, dtTable, cmd, "", False)


        cmd.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Builds an INSERT whose column list and placeholder list come from the same field walk. For
    ''' fields Id, Name and Age with identity Id, the SQL is INSERT INTO T (Name, Age) VALUES
    ''' (:Name, :Age).
    ''' </summary>
    Private Sub InsertRow_Text(drInsert As DataRow, dtTable As Table, cmd As OracleCommand)
        cmd.CommandText = "INSERT INTO " & dtTable.DatabaseName & " (" & GetCommandFieldList(dtTable, False) & ") VALUES (" & GetCommandParameterList(dtTable, False) & ")"
        ' Adds the parameters in the same field order, skipping the identity column in the same
        ' way, so each value lines up with its placeholder.
        AddInputParameters(drInsert, dtTable, cmd, "", False)
        cmd.ExecuteNonQuery()
    End Sub

    Private Function GetCommandParameterList(dtTable As Table, bIncludeIdentity As Boolean) As String
        Return GetFieldList(dtTable, ":", False, bIncludeIdentity)
    End Function

    Private Function GetCommandFieldList(dtTable As Table, bIncludeIdentity As Boolean) As String
        Return GetFieldList(dtTable, "", False, bIncludeIdentity)
    End Function

    ''' <summary>
    ''' Joins field names with ", ", each prefixed by sPrefix. bQuotes wraps each entry in double
    ''' quotes. The identity column is dropped unless bIncludeIdentity is True, and a table with no
    ''' fields gives an empty string.
    ''' </summary>
    Private Function GetFieldList(dtTable As Table, sPrefix As String, bQuotes As Boolean, bIncludeIdentity As Boolean) As String
        Dim fields As New List(Of String)
        For iColumnIndex As Integer = 0 To dtTable.Fields.Count - 1
            ' When IdentityColumn matches none of the field names, no field is skipped.
            If bIncludeIdentity OrElse dtTable.Fields(iColumnIndex).Name <> dtTable.IdentityColumn Then
                If bQuotes Then
                    fields.Add(Chr(34) & sPrefix & dtTable.Fields(iColumnIndex).Name & Chr(34))
                Else
                    fields.Add(sPrefix & dtTable.Fields(iColumnIndex).Name)
                End If

            End If
        Next
        Return String.Join(", ", fields.ToArray)
    End Function

    ''' <summary>
    ''' Adds one input parameter per field, using the same identity rule as GetFieldList so the
    ''' count and order match the placeholders. sModifier is appended to each name.
    ''' </summary>
    Private Sub AddInputParameters(drValues As DataRow, dtTable As Table, cmd As OracleCommand, sModifier As String, bIncludeIdentity As Boolean)
        For iColumnindex As Integer = 0 To dtTable.Fields.Count - 1
            If dtTable.Fields(iColumnindex).Name <> dtTable.IdentityColumn OrElse bIncludeIdentity Then
                Dim pValue As OracleParameter
                ' The DataRow may lack some of the table's fields. Those fields are sent as DBNull
                ' so the placeholder still has a value.
                If drValues.Table.Columns.Contains(dtTable.Fields(iColumnindex).Name) Then
                    pValue = New OracleParameter(":" & dtTable.Fields(iColumnindex).Name & sModifier, drValues(dtTable.Fields(iColumnindex).Name))
                Else
                    pValue = New OracleParameter(":" & dtTable.Fields(iColumnindex).Name & sModifier, DBNull.Value)
                End If

                pValue.Direction = ParameterDirection.Input
                Try
                    ' If the type mapping throws, the error is passed to ErrorConsumer and the
                    ' parameter is still added with the type the provider inferred from the value.
                    pValue.OracleDbType = GetDBType(dtTable.Fields(iColumnindex).DataType)
                Catch ex As Exception
                    ErrorConsumer.Consume(New DirectedError("Error in setting Oracle DB Type", ex))
                End Try

                cmd.Parameters.Add(pValue)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Appends colCriteria as a WHERE clause, joined with AND. Each operand is bound as a
    ''' parameter, named in clause order as ODP.NET binds by position.
    ''' </summary>
    Private Sub AddCriteriaFromCriterionCollection(cmd As OracleCommand, colCriteria As CriterionCollection)
        ' Holds one condition per criterion, later joined with AND.
        Dim lsWhere As New List(Of String)
        For Each crit As Criterion In colCriteria
            ' Naming from the current parameter count keeps names unique when earlier criteria
            ' added one, two or several parameters. For example, after a Between (two parameters)
            ' the next criterion gets :c2.
            Dim sParam As String = ":c" & cmd.Parameters.Count
            Select Case crit.Operator
                Case Criterion.CompareType.Equal
                    ' An Equal against DBNull becomes IS NULL and adds no parameter, because "=
                    ' NULL" never matches in SQL.
                    If crit.Operand Is DBNull.Value Then
                        lsWhere.Add(crit.Field.Name & " IS NULL")
                        Continue For
                    End If
                    lsWhere.Add(crit.Field.Name & " = " & sParam)
                Case Criterion.CompareType.NotEqual
                    lsWhere.Add(crit.Field.Name & " <> " & sParam)
                Case Criterion.CompareType.GreaterThan
                    lsWhere.Add(crit.Field.Name & " > " & sParam)
                Case Criterion.CompareType.GreaterThanOrEqual
                    lsWhere.Add(crit.Field.Name & " >= " & sParam)
                Case Criterion.CompareType.LessThan
                    lsWhere.Add(crit.Field.Name & " < " & sParam)
                Case Criterion.CompareType.Contains
                    ' The wildcards are concatenated in SQL, so the bound value stays plain. Any %
                    ' or _ inside it still act as wildcards.
                    lsWhere.Add(crit.Field.Name & " LIKE '%' || " & sParam & " || '%'")
                Case Criterion.CompareType.StartsWith
                    lsWhere.Add(crit.Field.Name & " LIKE " & sParam & " || '%'")
                Case Criterion.CompareType.EndsWith
                    lsWhere.Add(crit.Field.Name & " LIKE '%' || " & sParam)
                Case Criterion.CompareType.Between
                    ' The upper bound's name is the current count plus one. The lower bound is
                    ' added first, so when the second Add runs the count has reached that number,
                    ' and the names match the text, for example :c0 AND :c1.
                    lsWhere.Add(crit.Field.Name & " BETWEEN " & sParam & " AND :c" & (cmd.Parameters.Count + 1))
                    cmd.Parameters.Add(New OracleParameter(sParam, crit.Operand))
                    cmd.Parameters.Add(New OracleParameter(":c" & cmd.Parameters.Count, crit.Operand2))
                    Continue For
                Case Criterion.CompareType.In
                    Dim lsValues As New List(Of String)
                    ' The operand is split on commas, and each piece is bound as its own string
                    ' parameter. "a,b,c" with no earlier parameters becomes IN (:c0,:c1,:c2).
                    ' Spaces around commas are kept in the values.
                    For Each sValue As String In Split(crit.Operand.ToString, ",")
                        lsValues.Add(":c" & cmd.Parameters.Count)
                        cmd.Parameters.Add(New OracleParameter(lsValues.Last, sValue))
                    Next
                    lsWhere.Add(crit.Field.Name & " IN (" & String.Join(",", lsValues) & ")")
                    Continue For
            End Select
            ' The remaining operators bind exactly one parameter. Operators not listed in the
            ' Select still get a parameter but add no condition.
            cmd.Parameters.Add(New OracleParameter(sParam, crit.Operand))
        Next
        ' With no criteria, or only skipped ones, the command text is left unchanged.
        If lsWhere.Count > 0 Then cmd.CommandText &= " WHERE " & String.Join(" AND ", lsWhere)
    End Sub

    ''' <summary>
    ''' Maps a .NET type to an Oracle parameter type. Guid is sent as text, and Single and Decimal
    ''' both map to Decimal.
    ''' </summary>
    Public Shared Function GetDBType(theType As Type) As Data.SqlDbType

        Select Case theType
            Case GetType(String), GetType(Guid)
                Return OracleDbType.Varchar2
            Case GetType(DateTime)
                Return OracleDbType.Date
            Case GetType(Int16)
                Return OracleDbType.Int16
            Case GetType(Int32)
                Return OracleDbType.Int32
            Case GetType(Byte)
                Return OracleDbType.Byte
            Case GetType(Int64)
                Return OracleDbType.Int64
            Case GetType(Single)
                Return OracleDbType.Decimal
            Case GetType(Double)
                Return OracleDbType.Double
            Case GetType(Decimal)
                Return OracleDbType.Decimal
            Case GetType(Boolean)
                Return OracleDbType.Boolean

            Case Else
                ' Unlisted types are reported to ErrorConsumer instead of throwing, and a fallback
                ' value is returned.
                ErrorConsumer.Consume(New DirectedError("invalid type, '" & theType.ToString() & "'", Nothing, Nothing))
                Return SqlDbType.BigInt
        End Select

    End Function

    ''' <summary>
    ''' Inserts the first row of the DataSet table named "Table1". It returns True with a success
    ''' message, or False with the error text and stack trace in sMessage.
    ''' </summary>
    Public Overrides Function InsertOutputRow(dsInsert As DataSet, dtTable As Table, ByRef sMessage As String) As Boolean
        Dim oConnection As New OracleConnection
        Dim oCommand As New OracleCommand

        sMessage = "Set Data Completed Successfully"
        ' Success is assumed up front and only the Catch block changes it.
        InsertOutputRow = True
        ' Serializes inserts on objSyncLock, so concurrent callers do not insert at the same time.
        SyncLock objSyncLock
            oConnection = New OracleConnection
            oConnection.ConnectionString = sConnectionString

            ' Open runs before the Try, so a connection failure reaches the caller as an exception
            ' rather than a False result.
            oConnection.Open()
            Try
                oCommand = New OracleCommand
                oCommand.CommandType = dtTable.CommandType
                oCommand.Connection = oConnection
                ' Throws if "Table1" or its first row is missing. The Catch turns that into a
                ' False result.
                InsertRow(dsInsert.Tables("Table1").Rows(0), dtTable, oCommand)

            Catch ex As Exception
                RaiseDatabaseError(Me, ex.Message, ex.StackTrace)
                sMessage = ex.Message & vbCrLf & ex.StackTrace
                InsertOutputRow = False
            Finally
                oConnection.Close()
            End Try
        End SyncLock

    End Function

    ''' <summary>
    ''' Runs sQuery as raw text and fills a DataSet, returning Nothing if execution fails. The
    ''' connection is opened before the Try, so an open failure propagates to the caller.
    ''' </summary>
    Public Overrides Function QuickQuery(sQuery As String) As System.Data.DataSet
        Dim dsData As New DataSet
        Dim sScope As String = ""
        Dim oConnection As New OracleConnection
        oConnection.ConnectionString = sConnectionString
        oConnection.Open()

        ' sScope is set to an empty string just above, so this branch is the one that runs.
        If sScope = "" Then
            Dim oCommand As New OracleCommand
            oCommand.Connection = oConnection
            oCommand.CommandText = sQuery
            oCommand.CommandType = CommandType.Text

            Dim oAdapter As New OracleDataAdapter(oCommand)
            Try
                oAdapter.Fill(dsData)
            Catch ex As Exception
                RaiseDatabaseError(Me, ex.Message, ex.StackTrace)
                ' The error is raised first, then the caller receives Nothing instead of a partly
                ' filled DataSet.
                dsData = Nothing
            Finally
                ' A failure while closing is rethrown as a new exception that keeps the original
                ' as its inner exception.
                Try
                    oConnection.Close()
                Catch ex As Exception
                    Throw New Exception("Could not close sql connection, make sure a connection to the database can be established. Original message: " & ex.Message, ex)
                End Try
            End Try
        End If

        Return dsData
    End Function

    Public Overrides Function RowsInTable(dtTable As Table) As Long
        Throw New NotImplementedException()
    End Function

    Public Overrides Function RowsInTable(sTableName As String) As Long
        Throw New NotImplementedException()
    End Function

    Public Overrides Function RowsInTable(dtTable As Table, colCriteria As CriterionCollection) As Long
        Throw New NotImplementedException()
    End Function

    Public Overrides Function RowsInTable(sTableName As String, colCriteria As CriterionCollection) As Long
        Throw New NotImplementedException()
    End Function

    Public Overrides Function SetData(dtTable As Table, drOld As DataRow, drNew As DataRow, Optional IgnoreSearchColumns As System.Collections.Generic.List(Of String) = Nothing) As Boolean
        Throw New NotImplementedException()
    End Function

    Public Overrides Function SetData(dtTable As Table, drNew() As DataRow, Optional IgnoreSearchColumns As List(Of String) = Nothing) As Boolean
        Throw New NotImplementedException("Batch Data Insert Not Implemented for Oracle Yet.")
    End Function

    ''' <summary>
    ''' Reports that the table exists without querying the database.
    ''' </summary>
    Public Overrides Function TableExists(dtTable As Table) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Returns True for any name without querying the database.
    ''' </summary>
    Public Overrides Function TableExists(sTableName As String) As Boolean
        Return True
    End Function


    Public Overrides Sub PerformLocalCache(dtParentTable As Table, dtCacheTable As Table)
        Throw New NotImplementedException()
    End Sub


    Public Overrides Function SyncData(dtTable As Table, dsData As DataSet) As Boolean
        Throw New NotImplementedException()
    End Function

End Class
