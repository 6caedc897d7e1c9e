' Implements the FenbeTrobase data-store operations against an Oracle database through OLE DB. It
' builds SELECT, INSERT and UPDATE text from a Table's field list and binds values as positional
' "?" parameters. Each public operation opens its own connection through GetConnection, runs its
' command, and closes that connection in a Finally block or on its error path. Field lists,
' placeholders and parameter types all walk dtTable.Fields in the same order and skip the identity
' column the same way, so the placeholders in the SQL line up with the parameters added.
' CriterionCollection entries become a WHERE clause of AND-joined conditions, appended before any
' ORDER BY.
Imports System.ComponentModel
Imports System.IO
Imports Microsoft.Data.SqlClient

Imports System.Data
Imports System.Data.Common
Imports System.Data.OleDb
Imports AlveZa.Lookup
Imports AlveZa.Redirect
Imports AlveZa.BeltadorGlobal
Imports Oracle.ManagedDataAccess.Client

''' <summary>
''' Declares no fields of its own, so a serialized instance carries only the state kept by
''' FenbeTrobase.
''' </summary>
<Serializable()> _
Public Class BeltadorOracleInterface
    Inherits FenbeTrobase

    Public Sub New(ByVal NewConnectionString As String)
        MyBase.New(NewConnectionString)
        ' The base constructor stores the connection string. This line then tags the instance as
        ' an Oracle store so shared code can tell which back end it holds.
        stStorageType = Table.DataStoreType.Oracle
    End Sub

    Public Overrides Function GetSingleRow(dtTable As Table, colCriteria As CriterionCollection, iCommandType As CommandType) As DataRow

    End Function

    ''' <summary>
    ''' Inserts only the first row of the DataSet table named "Table1". The command type is copied
    ''' from dtTable so that InsertRow picks the stored-procedure path or the text path. sMessage
    ''' starts as the success text and is replaced with the message and stack trace if anything
    ''' throws, in which case the method returns False.
    ''' </summary>
    Public Overrides Function InsertOutputRow(ByVal dsInsert As DataSet, dtTable As Table, ByRef sMessage As String) As Boolean
        Dim cn As OleDb.OleDbConnection = GetConnection()
        If cn Is Nothing Then
            System.Console.WriteLine("no connection")
        End If
        sMessage = "Set Data Completed Successfully"
        Dim bSuccess As Boolean = True
        ' Among the methods shown, only this one takes objSyncLock, so concurrent callers of
        ' InsertOutputRow run one at a time while the other operations are not serialized with
        ' them.
        SyncLock objSyncLock
            Try
                Dim cmd As OleDb.OleDbCommand = cn.CreateCommand()
                cmd.CommandType = dtTable.CommandType
                ' If dsInsert has no table named "Table1", Tables returns Nothing and the
                ' resulting exception lands in the Catch below, so the caller gets False instead
                ' of an exception.
                InsertRow(dsInsert.Tables("Table1").Rows(0), dtTable, cmd)
            Catch ex As Exception
                RaiseDatabaseError(Me, ex.Message, ex.StackTrace)
                sMessage = ex.Message & vbCrLf & ex.StackTrace
                bSuccess = False
            Finally
                If cn IsNot Nothing Then cn.Close()
            End Try
        End SyncLock
        Return bSuccess
    End Function

#Region "Get"

    ''' <summary>
    ''' Reads every non-identity column of the table, optionally sorted. For example, with fields Id
    ''' (identity), Name and Age, a sort field of "age" and a descending direction, the text is
    ''' "SELECT Name, Age FROM T ORDER BY Age DESC". The method returns Nothing if the connection
    ''' fails or any step throws.
    ''' </summary>
    Public Overrides Function GetData(ByVal dtTable As Table, sOrderField As String, lSortDirection As ListSortDirection) As System.Data.DataTable
        GetData = Nothing

        Dim cn As OleDbConnection = GetConnection()
        If cn Is Nothing Then
            Return Nothing
        End If

        Try
            Dim cmd As OleDbCommand = cn.CreateCommand()
            cmd.CommandType = CommandType.Text
            Dim sFields As String = GetCommandFieldList(dtTable, False)
            Dim sTable As String = dtTable.DatabaseName
            cmd.CommandText = String.Format("SELECT {0} FROM {1}", sFields, sTable)
            If sOrderField <> "" Then
                ' The sort field passes through GetOrderFieldName, so an unknown name throws, is
                ' reported, and makes the method return Nothing.
                cmd.CommandText = cmd.CommandText & " ORDER BY " & GetOrderFieldName(dtTable, sOrderField) & If(lSortDirection = ListSortDirection.Ascending, " ASC", " DESC")
            End If
            ' File.WriteAllText replaces the file's contents on each call, so the log only ever
            ' holds the most recent query.
            WriteQueryLog("c:\rensanor\dse 3.0\OraQuery.txt", cmd.CommandText)
            GetData = New System.Data.DataTable(dtTable.DatabaseName)

            Dim da As New OleDbDataAdapter(cmd)
            da.Fill(GetData)
            WriteQueryLog("c:\rensanor\dse 3.0\OraQueryResult.txt", "Success")
        Catch ex As Exception
            RaiseDatabaseError(Me, ex.Message, ex.StackTrace)
            WriteQueryLog("c:\rensanor\dse 3.0\OraQueryResult.txt", "Failure: " & ex.Message & vbCrLf & ex.StackTrace)
            ' Resets the result so that a table that was only partly filled before the error is
            ' never returned.
            GetData = Nothing
        Finally
            cn.Close()
        End Try
    End Function

    ''' <summary>
    ''' Logging is best effort: I/O and access errors are swallowed, so a log file that can't be
    ''' written does not fail the query. Any other exception type still reaches the caller.
    ''' </summary>
    Private Sub WriteQueryLog(ByVal sPath As String, ByVal sText As String)
        Try
            File.WriteAllText(sPath, sText)
        Catch ex As IOException
        Catch ex As UnauthorizedAccessException
        End Try
    End Sub

    Private Function GetCommandFieldList(ByVal dtTable As Table, ByVal bIncludeIdentity As Boolean) As String
        ' Passes no prefix and no brackets, so the result is a plain comma-separated list such as
        ' "Name, Age".
        Return GetFieldList(dtTable, "", False, bIncludeIdentity)
    End Function

    ''' <summary>
    ''' Trims the requested name and matches it against the declared field names, ignoring case,
    ''' then returns the declared spelling. For example, " age " becomes "Age". A name that matches
    ''' no field throws an ArgumentException instead of reaching the ORDER BY text.
    ''' </summary>
    Private Function GetOrderFieldName(ByVal dtTable As Table, ByVal sOrderField As String) As String
        For Each sName As String In GetFieldList(dtTable)
            If String.Equals(sName, sOrderField.Trim(), StringComparison.OrdinalIgnoreCase) Then
                Return sName
            End If
        Next
        Throw New ArgumentException("Unknown sort field '" & sOrderField & "'", "sOrderField")
    End Function

    ''' <summary>
    ''' Unlike the string overload, this one keeps the identity column, so any declared field may be
    ''' used as the sort field.
    ''' </summary>
    Private Function GetFieldList(ByVal dtTable As Table) As List(Of String)
        Dim lstFields As New List(Of String)
        For i As Integer = 0 To dtTable.Fields.Count - 1
            lstFields.Add(dtTable.Fields(i).Name)
        Next
        Return lstFields
    End Function

    Private Function GetFieldList(ByVal dtTable As Table, ByVal sPrefix As String, ByVal bBrackets As Boolean, ByVal bIncludeIdentity As Boolean) As String
        Dim lstFields As New List(Of String)
        For i As Integer = 0 To dtTable.Fields.Count - 1
            If bIncludeIdentity OrElse dtTable.Fields(i).Name <> dtTable.IdentityColumn Then
                lstFields.Add(If(bBrackets, "[", "") & sPrefix & dtTable.Fields(i).Name & If(bBrackets, "]", ""))
            End If
        Next
        Return String.Join(", ", lstFields.ToArray)
    End Function

    Public Overrides Function TableExists(sTableName As String) As Boolean
        ' Reports True for any name, without querying the database.
        TableExists = True
    End Function


#End Region

#Region "Set"

    ''' <summary>
    ''' A Nothing drOld means insert drNew. Otherwise, rows matching drOld are updated to drNew. The
    ''' connection is closed on every path. Connection failures and exceptions both yield False, and
    ''' exceptions are reported through RaiseDatabaseError first.
    ''' </summary>
    Public Overrides Function SetData(dtTable As Table, drOld As System.Data.DataRow, drNew As System.Data.DataRow, Optional IgnoreSearchColumns As List(Of String) = Nothing) As Boolean
        Dim bDoInsert As Boolean = drOld Is Nothing
        Dim cmd As OleDbCommand
        Dim cn As OleDbConnection = GetConnection()
        If cn Is Nothing Then Return False
        cmd = cn.CreateCommand()
        Try
            If bDoInsert Then
                InsertRow(drNew, dtTable, cmd)
                cn.Close()
                Return True
            Else
                UpdateRow(drOld, drNew, dtTable, cmd, IgnoreSearchColumns)
                cn.Close()
                Return True
            End If
        Catch ex As Exception
            RaiseDatabaseError(Me, ex.Message, ex.StackTrace)
            ' A failure while closing is ignored so that the original error is the one reported
            ' and the method still returns False.
            Try
                cn.Close()
            Catch ex2 As Exception

            End Try
            Return False
        End Try

    End Function

    Public Overrides Function SetData(dtTable As Table, drNew() As System.Data.DataRow, Optional IgnoreSearchColumns As List(Of String) = Nothing) As Boolean
        Throw New NotImplementedException("Batch Data Insert Not Implemented for Oracle Yet.")
    End Function

    ''' <summary>
    ''' Sets every field but the identity column to drNew's values on the rows matching drOld's
    ''' values (IgnoreSearchColumns left out of the match; a null matches IS NULL).
    ''' </summary>
    Private Sub UpdateRow(drOld As DataRow, drNew As DataRow, dtTable As Table, cmd As OleDbCommand, IgnoreSearchColumns As List(Of String))
        ' Parameter order matters because OLE DB binds by position. AddInputParameters first adds
        ' the SET values, then the loop appends the WHERE values, matching the text, where SET
        ' comes before WHERE. For example, with fields Id (identity), Name and Note, and a null
        ' old Note, the text is "UPDATE T SET Name=?, Note=? WHERE Id=? AND Name=? AND Note IS
        ' NULL", bound as newName, newNote, oldId, oldName.
        Dim lsSet As New List(Of String)
        Dim lsWhere As New List(Of String)
        AddInputParameters(drNew, dtTable, cmd, "", False)
        For i As Integer = 0 To dtTable.Fields.Count - 1
            Dim sName As String = dtTable.Fields(i).Name
            If sName <> dtTable.IdentityColumn Then lsSet.Add(sName & "=?")
            ' The Continue comes after the SET entry is added, so an ignored column is still
            ' written and is only left out of the match.
            If IgnoreSearchColumns IsNot Nothing AndAlso IgnoreSearchColumns.Contains(sName) Then Continue For
            ' A null old value becomes IS NULL because "=NULL" matches no row in SQL. No parameter
            ' is added for it, which keeps the later placeholders aligned.
            If drOld(sName) Is DBNull.Value Then
                lsWhere.Add(sName & " IS NULL")
            Else
                lsWhere.Add(sName & "=?")
                cmd.Parameters.Add(New OleDbParameter("?", GetDBType(dtTable.Fields(i).DataType)) With {.Value = drOld(sName)})
            End If
        Next
        cmd.CommandText = "UPDATE " & dtTable.DatabaseName & " SET " & String.Join(", ", lsSet) & " WHERE " & String.Join(" AND ", lsWhere)
        cmd.ExecuteNonQuery()
    End Sub

    Private Sub InsertRow(drInsert As DataRow, dtTable As Table, cmd As System.Data.OleDb.OleDbCommand)
        ' Dispatches on the Table's declared command type, not on the command object's own
        ' CommandType.
        If dtTable.CommandType = CommandType.StoredProcedure Then
            InsertRow_Procedure(drInsert, dtTable, cmd)
        Else
            InsertRow_Text(drInsert, dtTable, cmd)
        End If
    End Sub

    Private Sub InsertRow_Procedure(drInsert As DataRow, dtTable As Table, cmd As OleDbCommand)
        ' For a stored procedure, the table's DatabaseName is used as the procedure name, and the
        ' row's non-identity values are passed positionally in field order.
        cmd.CommandText = dtTable.DatabaseName
        AddInputParameters(drInsert, dtTable, cmd, "", False)
        cmd.ExecuteNonQuery()
    End Sub

    Private Sub InsertRow_Text(drInsert As DataRow, dtTable As Table, cmd As OleDb.OleDbCommand)
        ' With fields Id (identity), Name and Age, this produces "INSERT INTO T (Name, Age) VALUES
        ' (?,?)". The column list, the placeholder count and the parameters added below all skip
        ' the identity column the same way, so they stay in step.
        Dim sFieldList As String = GetCommandFieldList(dtTable, False)
        Dim sParameterList As String = ""
        For i As Integer = 0 To dtTable.Fields.Count - 1
            If dtTable.Fields(i).Name <> dtTable.IdentityColumn Then
                sParameterList &= If(sParameterList = "", "?", ",?")
            End If
        Next
        cmd.CommandText = "INSERT INTO " & dtTable.DatabaseName & " (" & sFieldList & ") VALUES (" & sParameterList & ")"
        AddInputParameters(drInsert, dtTable, cmd, "", False)

        cmd.ExecuteNonQuery()
    End Sub

    Private Function GetCommandParameterList(dtTable As Table, bIncludeIdentity As Boolean) As String
        ' Gives the same list as GetCommandFieldList with each name prefixed by "@", for example
        ' "@Name, @Age".
        Return GetFieldList(dtTable, "@", False, bIncludeIdentity)
    End Function

    ''' <summary>
    ''' Adds one input parameter per field in field order, skipping the identity column unless
    ''' bIncludeIdentity is set. A field missing from the row's columns is bound as DBNull instead
    ''' of being skipped, so the positions stay aligned with the placeholders. Each parameter's
    ''' OleDbType comes from the field's .NET type via GetDBType.
    ''' </summary>
    Private Sub AddInputParameters(ByVal drValues As DataRow, dtTable As Table, cmd As OleDbCommand, sModifier As String, ByVal bIncludeIdentity As Boolean)
        For i As Integer = 0 To dtTable.Fields.Count - 1
            If dtTable.Fields(i).Name <> dtTable.IdentityColumn OrElse bIncludeIdentity Then
                Dim p As OleDbParameter
                If drValues.Table.Columns.Contains(dtTable.Fields(i).Name) Then
                    p = New OleDbParameter("?", drValues(dtTable.Fields(i).Name))
                Else
                    p = New OleDbParameter("?", DBNull.Value)
                End If
                p.Direction = ParameterDirection.Input
                p.OleDbType = GetDBType(dtTable.Fields(i).DataType)
                cmd.Parameters.Add(p)
            End If
        Next
    End Sub

    ''' <summary>
    ''' The filtered read is the same as the unfiltered GetData, with criteria appended before ORDER
    ''' BY, since WHERE must come first in the text. Criteria parameters are added to cmd in the
    ''' same order as their placeholders.
    ''' </summary>
    Public Overrides Function GetData(ByVal dtTable As Table, colCriteria As CriterionCollection, ByVal sOrderField As String, ByVal lSortDirection As ListSortDirection) As System.Data.DataTable
        GetData = Nothing

        Dim cn As OleDbConnection = GetConnection()
        If cn IsNot Nothing Then
            Try
                Dim cmd As OleDbCommand = cn.CreateCommand()
                cmd.CommandType = CommandType.Text
                Dim sFields As String = GetCommandFieldList(dtTable, False)
                Dim sTable As String = dtTable.DatabaseName
                cmd.CommandText = String.Format("SELECT {0} FROM {1}", sFields, sTable)
                AddCriteriaFromCriterionCollection(cmd, colCriteria)
                If Not sOrderField = "" Then
                    cmd.CommandText = cmd.CommandText & " ORDER BY " & GetOrderFieldName(dtTable, sOrderField) & If(lSortDirection = ListSortDirection.Ascending, " ASC", " DESC")
                End If

                ' This write goes to a relative path, which resolves against the current working
                ' directory, and it has no handler of its own. If it fails, control passes to the
                ' Catch and the method returns Nothing.
                File.WriteAllText("LastOracleQuery.txt", cmd.CommandText)
                GetData = New System.Data.DataTable(dtTable.DatabaseName)
                Dim da As New OleDbDataAdapter(cmd)
                da.Fill(GetData)
            Catch ex As Exception
                RaiseDatabaseError(Me, ex.Message, ex.StackTrace)
                GetData = Nothing
            Finally
                cn.Close()
            End Try
        End If
    End Function

    Public Overrides Function GetData(ByVal dtTable As Table, ByVal iRowsPerPage As Integer, ByVal iPage As Integer, ByVal sOrderField As String, ByVal lSortDirection As ListSortDirection) As System.Data.DataTable

    End Function

    Public Overrides Function GetData(ByVal dtTable As Table, ByVal colCriteria As CriterionCollection, ByVal iRowsPerPage As Integer, ByVal iPage As Integer, ByVal sOrderField As String, ByVal lSortDirection As ListSortDirection) As System.Data.DataTable

    End Function

    ''' <summary>
    ''' Maps Oracle-style type names written in upper case to .NET types. For example, "VARCHAR2"
    ''' gives String and "NUMBER" gives Decimal. Any other value is reported to ErrorConsumer as a
    ''' DirectedError, and the method returns Nothing.
    ''' </summary>
    Public Shared Function GetNETType(ByVal theType As Object) As System.Type
        Select Case theType
            Case "VARCHAR", "VARCHAR2"
                Return GetType(String)
            Case "INT32"
                Return GetType(Integer)
            Case "INT64"
                Return GetType(Long)
            Case "DATE"
                Return GetType(System.DateTime)
            Case "SINGLE"
                Return GetType(Single)
            Case "DOUBLE"
                Return GetType(Double)
            Case "NUMBER"
                Return GetType(Decimal)
            Case "BOOLEAN"
                Return GetType(Boolean)
            Case Else
                ErrorConsumer.Consume(New DirectedError("invalid type, '" & theType.ToString & "'", Nothing, Nothing))
                Return Nothing
        End Select
    End Function
    ''' <summary>
    ''' Maps a field's .NET type to the OleDbType used for binding. Guid values are bound as VarChar
    ''' text. An unlisted type is reported to ErrorConsumer, and the method returns OleDbType.Empty.
    ''' </summary>
    Public Shared Function GetDBType(ByVal theType As System.Type) As OleDbType
        Select Case theType
            Case GetType(String), GetType(System.Guid)
                Return OleDbType.VarChar
            Case GetType(System.DateTime)
                Return System.Data.OleDb.OleDbType.DBTimeStamp
            Case GetType(Short)
                Return OleDbType.SmallInt
            Case GetType(Integer)
                Return OleDbType.Integer
            Case GetType(Long)
                Return OleDbType.BigInt
            Case GetType(Single)
                Return OleDbType.Single
            Case GetType(Double)
                Return OleDbType.Double
            Case GetType(Decimal)
                Return OleDbType.Decimal
            Case GetType(Boolean)
                Return OleDbType.Boolean
            Case Else
                ErrorConsumer.Consume(New DirectedError("invalid type, '" & theType.ToString & "'", Nothing, Nothing))
                Return System.Data.OleDb.OleDbType.Empty
        End Select
    End Function

    ''' <summary>
    ''' Appends " WHERE " once, then each criterion, separated by " AND ". For example, Between on
    ''' Age with 18 and 30, followed by StartsWith on Name with "Jo", gives " WHERE Age BETWEEN ?
    ''' AND ? AND Name LIKE ? " with the parameters 18, 30 and "Jo%". colCriteria must not be
    ''' Nothing, because Count is read first.
    ''' </summary>
    Private Sub AddCriteriaFromCriterionCollection(cmd As OleDbCommand, colCriteria As CriterionCollection)
        If colCriteria.Count > 0 Then cmd.CommandText &= " WHERE "
        For icr As Integer = 0 To colCriteria.Count - 1
            ' Each criterion has its own Try, so one bad criterion is reported and the loop moves
            ' on to the rest.
            Try
                If colCriteria(icr).Operator = Criterion.CompareType.Between Then
                    'Structure Between
                    cmd.CommandText &= colCriteria(icr).Field.Name & " BETWEEN ? AND ?"
                    Dim paramMin As New OleDbParameter
                    Dim paramMax As New OleDbParameter
                    ' Both bounds take the OleDbType of the criterion's field, so they are
                    ' compared as that type rather than as text.
                    paramMin.OleDbType = GetDBType(colCriteria(icr).Field.DataType)
                    paramMax.OleDbType = GetDBType(colCriteria(icr).Field.DataType)
                    paramMin.Value = colCriteria(icr).Operand
                    paramMax.Value = colCriteria(icr).Operand2
                    paramMin.Direction = ParameterDirection.Input
                    paramMax.Direction = ParameterDirection.Input
                    cmd.Parameters.Add(paramMin)
                    cmd.Parameters.Add(paramMax)
                ElseIf colCriteria(icr).Operator = Criterion.CompareType.In Then
                    'Structure In
                    Dim arrValues As String() = Split(colCriteria(icr).Operand, ",")
                    Dim sValues As String = ""
                    For i As Integer = 0 To arrValues.Count - 1
                        Dim param As New OleDbParameter
                        param.Value = arrValues(i)
                        param.Direction = ParameterDirection.Input
                        cmd.Parameters.Add(param)
                        sValues &= "?"
                        If i <> arrValues.Count - 1 Then
                            sValues &= ","
                        End If
                    Next
                    cmd.CommandText &= " " & colCriteria(icr).Field.Name & " IN (" & sValues & ")"

                Else
                    'Simple

                    Select Case colCriteria(icr).Operator
                        Case Criterion.CompareType.Equal
                            ' An Equal criterion with a DBNull operand becomes IS NULL, with no
                            ' parameter added. The other simple operators bind Operand.ToString as
                            ' a string value.
                            If colCriteria(icr).Operand Is DBNull.Value Then
                                cmd.CommandText &= colCriteria(icr).Field.Name & " IS NULL"
                            Else
                                cmd.CommandText &= colCriteria(icr).Field.Name & " = ? "
                                cmd.Parameters.Add(New OleDbParameter("?", colCriteria(icr).Operand.ToString))
                            End If
                        Case Criterion.CompareType.LessThan
                            cmd.CommandText &= colCriteria(icr).Field.Name & " < ? "
                            cmd.Parameters.Add(New OleDbParameter("?", colCriteria(icr).Operand.ToString))
                        Case Criterion.CompareType.GreaterThan
                            cmd.CommandText &= colCriteria(icr).Field.Name & " > ? "
                            cmd.Parameters.Add(New OleDbParameter("?", colCriteria(icr).Operand.ToString))
                        Case Criterion.CompareType.NotEqual
                            cmd.CommandText &= colCriteria(icr).Field.Name & " <> ? "
                            cmd.Parameters.Add(New OleDbParameter("?", colCriteria(icr).Operand.ToString))
                        Case Criterion.CompareType.StartsWith
                            cmd.CommandText &= colCriteria(icr).Field.Name & " LIKE ? "
                            ' The % wildcards are added to the bound value, not to the SQL text.
                            ' Any % or _ already in the operand still acts as a wildcard in LIKE.
                            cmd.Parameters.Add(New OleDbParameter("?", colCriteria(icr).Operand.ToString & "%"))
                        Case Criterion.CompareType.EndsWith
                            cmd.CommandText &= colCriteria(icr).Field.Name & " LIKE ? "
                            cmd.Parameters.Add(New OleDbParameter("?", "%" & colCriteria(icr).Operand.ToString))
                        Case Criterion.CompareType.Contains
                            cmd.CommandText &= colCriteria(icr).Field.Name & " LIKE ? "
                            cmd.Parameters.Add(New OleDbParameter("?", "%" & colCriteria(icr).Operand.ToString & "%"))
                        Case Else
                    End Select
                End If
            Catch ex As Exception
                RaiseDatabaseError(Me, ex.Message, ex.StackTrace)
            End Try
            If icr <> colCriteria.Count - 1 Then
                cmd.CommandText &= " AND "
            End If
        Next
    End Sub

    Public Overrides Sub ChangeRowTypes(dtTable As Table, sFieldName As String, sValue As Object)
    End Sub

    ''' <summary>
    ''' Succeeds if a connection can be opened, and closes it at once. sMessage is left unchanged;
    ''' error details go through RaiseDatabaseError inside GetConnection.
    ''' </summary>
    Public Overrides Function CanConnect(ByRef sMessage As String) As Boolean
        Dim cn As OleDbConnection = GetConnection()
        If cn IsNot Nothing Then
            cn.Close()
            cn = Nothing
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Opens a new connection on every call. The caller owns it and must close it. If opening
    ''' fails, the error is reported and Nothing is returned.
    ''' </summary>
    Public Function GetConnection() As OleDbConnection
        Try
            Dim cn As New OleDbConnection(ConnectionString)
            cn.Open()
            Return cn
        Catch ex As Exception
            RaiseDatabaseError(Me, ex.Message, ex.StackTrace)
            Return Nothing
        End Try
    End Function

    Public Overrides Function CanFindUniqueRow(dr As DataRow, t As Table, ByRef sMessage As String) As Boolean

    End Function

    Public Overrides Function TableExists(dtTable As Table) As Boolean
        ' Delegates to the name overload, so the result follows that overload.
        Return TableExists(dtTable.DatabaseName)
    End Function

    Public Overrides Function CreateTable(dtTable As Table) As Boolean

    End Function

#End Region

    Public Overrides Function DeleteData(dtTable As Table, drDelete As DataRow, Optional IgnoreColumns As List(Of String) = Nothing) As Boolean

    End Function

    Public Overrides Function DropTable(dtTable As Table) As Integer
        Throw New NotImplementedException
    End Function

    ''' <summary>
    ''' Runs the given text as-is. Because there is no Catch, command errors reach the caller, while
    ''' the Finally still closes the connection. If no connection can be opened, nothing runs and
    ''' the failure is only reported by GetConnection.
    ''' </summary>
    Public Overrides Sub QuickNonQuery(ByVal sQuery As String)
        Dim cn As OleDbConnection = GetConnection()
        If cn IsNot Nothing Then
            Try
                Dim cmd As New OleDbCommand(sQuery, cn)
                cmd.ExecuteNonQuery()
            Finally
                cn.Close()
            End Try
        End If
    End Sub

    Public Function ParameterizedQuery(query As String, params As String()) As DataTable

        Dim dt As New DataTable
        Dim cn As OleDbConnection = GetConnection()
        Try
            Dim cmd = cn.CreateCommand()
            cmd.CommandText = query
            For i As Integer = 0 To params.Length - 1
                cmd.Parameters.Add(New OleDb.OleDbParameter("@var" & i, params(i)))
            Next
            dt.Load(cmd.ExecuteReader())
            Return dt
        Catch ex As Exception
            RaiseDatabaseError(Me, ex.Message, ex.StackTrace)
        Finally
            If Not cn Is Nothing Then


                cn.Close()
                cn = Nothing
            End If
        End Try

        Return Nothing

    End Function

    ''' <summary>
    ''' Fills a DataSet from arbitrary query text. The method returns Nothing if the connection
    ''' fails or the query throws, and closes the connection either way.
    ''' </summary>
    Public Overrides Function QuickQuery(ByVal sQuery As String) As DataSet
        Dim cn As OleDbConnection = GetConnection()
        Dim sds As New DataSet
        If cn IsNot Nothing Then
            Try
                Dim cmd As New OleDbCommand()
                cmd.CommandType = CommandType.Text
                cmd.CommandText = sQuery
                cmd.Connection = cn
                Dim da As New OleDbDataAdapter(cmd)
                da.Fill(sds)
                Return sds
            Catch ex As Exception
                RaiseDatabaseError(Me, ex.Message, ex.StackTrace)
                Return Nothing
            Finally
                cn.Close()
                cn = Nothing
            End Try
        Else
            Return Nothing
        End If
    End Function

    Public Overrides Sub UpdateAllRows(dtTable As Table, sFieldName As String, sValue As Object)
    End Sub

    Public Overrides Sub UpdateManyRows(dtTable As Table, colCriteria As CriterionCollection, kv() As KeyValuePair(Of String, String))
    End Sub

    Public Overrides Sub AddField(dtTable As Table, sFieldName As String, dtDataType As Integer, oDefaultValue As Object)
    End Sub

    Public Overrides Sub RemoveField(dtTable As Table, sFieldName As String)
    End Sub

    Public Overrides Sub SetPrimaryKey(dtTable As Table, lstFields As List(Of String))
        Throw New NotImplementedException
    End Sub

    Public Overrides Function RowsInTable(ByVal dtTable As Table) As Long
        Return RowsInTable(dtTable.DatabaseName)
    End Function

    Public Overrides Function RowsInTable(ByVal sTableName As String) As Long
        ' Starts at -1. The count comes from the first cell of the first result table, and CLng
        ' converts it to Long whatever numeric type the provider returns. Errors are not caught
        ' here and reach the caller after the connection is closed.
        RowsInTable = -1
        Dim cn As OleDbConnection = GetConnection()
        Try
            Dim cmd As OleDbCommand = cn.CreateCommand
            cmd.CommandType = CommandType.Text
            cmd.CommandText = "SELECT count(*) FROM " & sTableName
            Dim da As New OleDbDataAdapter(cmd)
            Dim ds As New DataSet
            da.Fill(ds)
            RowsInTable = CLng(ds.Tables(0).Rows(0).Item(0))
        Finally
            cn.Close()
        End Try
    End Function

    Public Overrides Function RowsInTable(sTableName As String, colCriteria As CriterionCollection) As Long
        Return 0L
    End Function


    Public Overrides Function RowsInTable(dtTable As Table, colCriteria As CriterionCollection) As Long
        Return 0L
    End Function

    Public Overrides Sub PerformLocalCache(dtParentTable As Table, dtCacheTable As Table)
        Throw New NotImplementedException()
    End Sub

    Public Overrides Function SyncData(dtTable As Table, dsData As DataSet) As Boolean
        Throw New NotImplementedException()
    End Function
End Class
