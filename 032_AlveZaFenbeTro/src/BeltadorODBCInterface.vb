' Implements the base data-store operations over ODBC by building SQL text and running it on a new
' OdbcConnection opened for each call. Reads go through the six-argument GetData, which assembles
' SELECT, an optional WHERE from a CriterionCollection using positional "?" parameters, and ORDER
' BY, then fills a DataTable. CreateTable detects the driver from the open connection and, for the
' DB2 drivers, maps each field's .NET type through two lookup tables to a column type. Column
' names pass through GetEscapedColumn. Methods that reach the database close the connection before
' returning and report failures through RaiseDatabaseError instead of rethrowing.
Imports System.Data.Odbc
Imports System.Text

''' <summary>
''' Beltador Open Database Connectivity (ODBC) interface, used to connect to third party databases.
''' </summary>
Public Class BeltadorODBCInterface
    Inherits FenbeTrobase

#Region "Enumerators"

    ''' <summary>
    ''' Driver families recognised from the ODBC driver file name; Not_Supported is what
    ''' GetSupportedDriverFromConnection reports for a connection that is not open.
    ''' </summary>
    Public Enum Supported_Drivers
        Not_Supported = 0
        IBM_DB2 = 1
    End Enum

#End Region

#Region "Read-only Variables"

    ''' <summary>
    ''' Keys are upper case because the lookup upper-cases cn.Driver first, so "db2cli.dll" and
    ''' "DB2CLI.DLL" both resolve to IBM_DB2.
    ''' </summary>
    Private Shared CONNECTION_DRIVERS As New Dictionary(Of String, Supported_Drivers) From {
        {"DB2CLI.DLL", Supported_Drivers.IBM_DB2},
        {"CWBODBC.DLL", Supported_Drivers.IBM_DB2}
        }

    ''' <summary>
    ''' First step of the DDL type mapping, used only for CREATE TABLE and separate from GetDBType,
    ''' which types query parameters; Decimal maps to OdbcType.Double here, so a Decimal column is
    ''' created as DOUBLE.
    ''' </summary>
    Private Shared SYSTEM_TO_ODBC_TYPES As New Dictionary(Of Type, OdbcType) From {
        {GetType(Long), OdbcType.BigInt},
        {GetType(Integer), OdbcType.Int},
        {GetType(Date), OdbcType.DateTime},
        {GetType(DateTimeOffset), OdbcType.Timestamp},
        {GetType(String), OdbcType.Text},
        {GetType(Guid), OdbcType.UniqueIdentifier},
        {GetType(Single), OdbcType.Real},
        {GetType(Double), OdbcType.Double},
        {GetType(Decimal), OdbcType.Double}
        }

    ''' <summary>
    ''' Second step of the DDL mapping, from OdbcType to DB2 column text; for example String goes
    ''' Text to "CLOB" and Guid goes UniqueIdentifier to "BINARY(16)".
    ''' </summary>
    Private Shared ODBC_TO_IBM_DB2_TYPES As New Dictionary(Of OdbcType, String) From {
        {OdbcType.BigInt, "BIGINT"},
        {OdbcType.Int, "INTEGER"},
        {OdbcType.DateTime, "TIMESTAMP"},
        {OdbcType.Timestamp, "TimestampWithTimeZone"},
        {OdbcType.VarChar, "VARCHAR"},
        {OdbcType.Text, "CLOB"},
        {OdbcType.UniqueIdentifier, "BINARY(16)"},
        {OdbcType.Real, "REAL"},
        {OdbcType.Double, "DOUBLE"}
        }

    Private Shared IBM_DB2_TYPE_FIELD_CONSTRAINT

#End Region

#Region "Subs and Functions"

    ''' <summary>
    ''' Creates new instance of BeltadorODBCInterface class.
    ''' </summary>
    ''' <param name="NewConnectionString">Connection string used to connect to the database.</param>
    ''' <remarks></remarks>
    Public Sub New(NewConnectionString As String)
        ' The base class receives the connection string; the ODBC storage type is set afterwards,
        ' once the base has been built.
        MyBase.New(NewConnectionString)
        stStorageType = Table.DataStoreType.ODBC
    End Sub

    Public Overrides Sub QuickNonQuery(sQuery As String)
        Throw New NotImplementedException()
    End Sub

    Public Overrides Sub UpdateAllRows(dtTable As Table, sFieldName As String, sValue As Object)
        Throw New NotImplementedException()
    End Sub

    Public Overrides Sub UpdateManyRows(dtTable As Table, colCriteria As CriterionCollection, kv() As KeyValuePair(Of String, String))
        Throw New NotImplementedException()
    End Sub

    Public Overrides Sub AddField(dtTable As Table, sFieldName As String, dtDataType As Integer, oDefaultValue As Object)
        Throw New NotImplementedException()
    End Sub

    Public Overrides Sub RemoveField(dtTable As Table, sFieldName As String)
        Throw New NotImplementedException()
    End Sub

    Public Overrides Sub SetPrimaryKey(dtTable As Table, lstFields As List(Of String))
        Throw New NotImplementedException()
    End Sub

    Public Overrides Sub PerformLocalCache(dtParentTable As Table, dtCacheTable As Table)
        Throw New NotImplementedException()
    End Sub

    Public Overrides Sub ChangeRowTypes(dtTable As Table, sFieldName As String, sValue As Object)
        Throw New NotImplementedException()
    End Sub

    Public Overrides Function InsertOutputRow(dsInsert As DataSet, dtTable As Table, ByRef sMessage As String) As Boolean
        Throw New NotImplementedException()
    End Function

    Public Overrides Function GetSingleRow(dtTable As Table, colCriteria As CriterionCollection, iCommandType As CommandType) As DataRow
        Throw New NotImplementedException()
    End Function

    Public Overrides Function CanFindUniqueRow(dr As DataRow, t As Table, ByRef sMessage As String) As Boolean
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Checks to see if able to connect to database.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function CanConnect(ByRef sMessage As String) As Boolean
        ' GetOpenConnection clears sMessage and fills it only on failure, so the caller's message
        ' ends up empty when the connection succeeds.
        Dim cn As OdbcConnection = GetOpenConnection(sMessage)

        ' The result is captured before closing so the test reflects only whether opening
        ' succeeded, not the state after Close.
        Dim bReturn As Boolean = Not cn Is Nothing

        If Not cn Is Nothing Then
            cn.Close()
        End If

        Return bReturn
    End Function

    Public Overrides Function TableExists(dtTable As Table) As Boolean
        Return TableExists(dtTable.DatabaseName)
    End Function

    Public Overrides Function TableExists(sTableName As String) As Boolean
        Dim bReturn As Boolean = True
        Return bReturn
    End Function

    Public Overrides Function CreateTable(dtTable As Table) As Boolean
        Dim bReturn As Boolean = True

        Dim sMessage As String = ""
        ' If opening fails, GetOpenConnection has already raised a database error; the throw below
        ' sends control to Catch, which raises a second one with the wrapped message.
        Dim cn As OdbcConnection = GetOpenConnection(sMessage)

        Try
            ' A non-empty message means cn is Nothing, so this check must come before the command
            ' uses the connection.
            If sMessage <> "" Then
                Throw New Exception("Failed to open database: '" & sMessage & "'")
            End If

            Dim cmd As New OdbcCommand
            With cmd
                .Connection = cn
                ' The script is built on the open connection because driver detection reads
                ' cn.Driver; an unrecognised driver throws NotSupportedException here, which the
                ' Catch turns into a database error and a False result.
                .CommandText = GetCreateTableScript(cn, dtTable)
                .CommandType = CommandType.Text
                .ExecuteNonQuery()
            End With
            Return bReturn
        Catch ex As Exception
            ' Errors are reported through the event path and the method returns False instead of
            ' propagating the exception.
            RaiseDatabaseError(Me, ex.Message, ex.StackTrace)
            bReturn = False
        Finally
            If Not cn Is Nothing Then
                cn.Close()
            End If
        End Try
        Return bReturn
    End Function

    Public Overrides Function RowsInTable(sTableName As String) As Long
        Throw New NotImplementedException()
    End Function

    Public Overrides Function RowsInTable(dtTable As Table) As Long
        Throw New NotImplementedException()
    End Function

    Public Overrides Function RowsInTable(sTableName As String, colCriteria As CriterionCollection) As Long
        Throw New NotImplementedException()
    End Function

    Public Overrides Function RowsInTable(dtTable As Table, colCriteria As CriterionCollection) As Long
        Throw New NotImplementedException()
    End Function

    Public Overrides Function SetData(dtTable As Table, drOld As DataRow, drNew As DataRow, Optional IgnoreSearchColumns As List(Of String) = Nothing) As Boolean
        Throw New NotImplementedException()
    End Function

    Public Overrides Function SetData(dtTable As Table, drNew() As DataRow, Optional IgnoreSearchColumns As List(Of String) = Nothing) As Boolean
        Throw New NotImplementedException()
    End Function

    Public Overrides Function SyncData(dtTable As Table, dsData As DataSet) As Boolean
        Throw New NotImplementedException()
    End Function

    Public Overrides Function DeleteData(dtTable As Table, drDelete As DataRow, Optional IgnoreColumns As List(Of String) = Nothing) As Boolean
        Throw New NotImplementedException()
    End Function

    Public Overrides Function QuickQuery(sQuery As String) As DataSet
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Provided a SQL name return it as is, or in double quotes (embedded quotes doubled) when it mixes upper and lower case.
    ''' </summary>
    ''' <param name="name"></param>
    ''' <returns></returns>
    ''' <remarks>Since the backend has not been wrapped in SQL Server commands we need to escape user data.</remarks>
    Private Function GetEscapedColumn(name As String) As String
        ' Names whose letters are all upper case or all lower case go out bare; anything else is
        ' double-quoted with embedded quotes doubled, for example OrderId becomes "OrderId" and
        ' ORDERS stays ORDERS. Char.IsUpper and Char.IsLower are False for digits and underscores,
        ' so ORDER_ID is quoted too, while an empty name passes both All checks and is returned
        ' unchanged.
        If Not (name.All(Function(c) Char.IsUpper(c)) OrElse name.All(Function(c) Char.IsLower(c))) Then
            Return String.Format("""{0}""", name.Replace("""", """"""))
        Else
            Return name
        End If
    End Function

    ''' <summary>
    ''' Get list of fields for CREATE and INSERT SQL syntax.
    ''' </summary>
    ''' <param name="dtTable">Requested table.</param>
    ''' <param name="bBrackets">Escape each field using {0}.</param>
    ''' <param name="bIncludeIdentity">Set True to Include IDENTITY column.</param>
    ''' <returns>Comma delimited list of fields.</returns>
    ''' <remarks></remarks>
    Private Function GetFieldList(dtTable As Table, bBrackets As Boolean, bIncludeIdentity As Boolean) As String
        Dim lstColumns As New List(Of String)

        For iColumn As Integer = 0 To dtTable.Fields.Count - 1
            ' With bIncludeIdentity False, the field whose name equals IdentityColumn is skipped,
            ' so an insert list would leave that value to the database.
            If bIncludeIdentity OrElse dtTable.Fields(iColumn).Name <> dtTable.IdentityColumn Then
                lstColumns.Add(GetEscapedColumn(dtTable.Fields(iColumn).Name))
            End If
        Next

        Return String.Join(", ", lstColumns.ToArray)
    End Function

    ''' <summary>
    ''' Provided a System.Type provide the ADO.Net equivalent
    ''' </summary>
    ''' <param name="theType"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetDBType(ByVal theType As Type) As OdbcType
        ' : https://docs.microsoft.com/en-us/sql/ado/reference/ado-api/data-type-enums?view=sql-server-ver15

        Select Case theType
            ' String and Guid parameters both bind as NVarChar, and DateTimeOffset is bound as
            ' DateTime, so any offset is not carried in the parameter type.
            Case GetType(String), GetType(Guid)
                Return OdbcType.NVarChar
            Case GetType(DateTimeOffset)
                Return OdbcType.DateTime
            Case GetType(Date)
                Return OdbcType.DateTime
            Case GetType(Short)
                Return OdbcType.SmallInt
            Case GetType(Integer)
                Return OdbcType.Int
            Case GetType(Byte)
                Return OdbcType.TinyInt
            Case GetType(Long)
                Return OdbcType.BigInt
            Case GetType(Single)
                Return OdbcType.Real
            Case GetType(Double)
                ' Double binds as Decimal here, while the DDL tables create Double columns as
                ' DOUBLE.
                Return OdbcType.Decimal
            Case GetType(Decimal)
                Return OdbcType.Decimal
            Case GetType(Boolean)
                Return OdbcType.Bit
            Case Else
                ' An unknown type is reported to Redirect.ErrorConsumer rather than thrown, and
                ' the method still returns the OdbcType whose value is zero.
                Redirect.ErrorConsumer.Consume(New Redirect.DirectedError("invalid type, '" & theType.ToString() & "'", Nothing, Nothing))
                Return CType(0, OdbcType)
        End Select
    End Function

    Private Sub AddCriteriaFromCriterionCollection(cmd As OdbcCommand, colCriteria As CriterionCollection)
        ' Appends one condition per criterion joined by AND. ODBC binds "?" markers by position,
        ' not by ParameterName, so parameters must be added in the same order their markers are
        ' written into CommandText.
        For i As Integer = 0 To colCriteria.Count - 1
            If colCriteria(i).Operator = Criterion.CompareType.Between Then
                cmd.CommandText &= GetEscapedColumn(colCriteria(i).Field.Name) & " BETWEEN " &
                    "? AND ?"
                ' BETWEEN writes two markers, so exactly two parameters are added, minimum first
                ' and maximum second, to match that order.
                Dim ParamMin As New OdbcParameter
                Dim ParamMax As New OdbcParameter
                ParamMin.ParameterName = "@" & colCriteria(i).Field.Name & "_Min"
                ParamMax.ParameterName = "@" & colCriteria(i).Field.Name & "_Max"
                ParamMin.OdbcType = GetDBType(colCriteria(i).Field.DataType)
                ParamMax.OdbcType = GetDBType(colCriteria(i).Field.DataType)

                Dim Value1 As String = "NULL"
                Dim Value2 As String = "NULL"

                ' Date and DateTimeOffset bounds are sent as invariant round-trip ("o") strings;
                ' any other operand is sent through its ToString.
                If TypeOf colCriteria(i).Operand Is Date Then
                    Value1 = CType(colCriteria(i).Operand, Date).ToString("o", System.Globalization.CultureInfo.InvariantCulture)
                ElseIf TypeOf colCriteria(i).Operand Is DateTimeOffset Then
                    Value1 = CType(colCriteria(i).Operand, DateTimeOffset).ToString("o", System.Globalization.CultureInfo.InvariantCulture)
                Else
                    Value1 = colCriteria(i).Operand.ToString
                End If

                If TypeOf colCriteria(i).Operand2 Is Date Then
                    Value2 = CType(colCriteria(i).Operand2, Date).ToString("o", System.Globalization.CultureInfo.InvariantCulture)
                ElseIf TypeOf colCriteria(i).Operand2 Is DateTimeOffset Then
                    Value2 = CType(colCriteria(i).Operand2, DateTimeOffset).ToString("o", System.Globalization.CultureInfo.InvariantCulture)
                Else
                    Value2 = colCriteria(i).Operand2.ToString
                End If

                ParamMin.Value = Value1
                ParamMax.Value = Value2
                ParamMin.Direction = ParameterDirection.Input
                ParamMax.Direction = ParameterDirection.Input
                cmd.Parameters.Add(ParamMin)
                cmd.Parameters.Add(ParamMax)
            ElseIf colCriteria(i).Operator = Criterion.CompareType.In Then
                ' The IN operand is a comma-separated string; each piece becomes its own parameter
                ' and its own "?", so "a,b,c" yields " Field IN (?,?,?)" with three parameters
                ' added in that order.
                Dim Operands() As String = Split(colCriteria(i).Operand, ",")
                Dim NewOperands As String = ""

                For iCriteria As Integer = 0 To Operands.Count - 1
                    Dim newParam As New OdbcParameter
                    ' The criterion index i and item index iCriteria keep names distinct when the
                    ' same field appears in two IN criteria, although binding itself is
                    ' positional.
                    Dim sParamName As String = "@" & colCriteria(i).Field.Name & "_IN_" & i.ToString & "_" & iCriteria.ToString
                    newParam.ParameterName = sParamName
                    newParam.Value = Operands(iCriteria)
                    newParam.Direction = ParameterDirection.Input
                    cmd.Parameters.Add(newParam)

                    NewOperands &= "?"

                    ' The comma is skipped after the last item so the list closes cleanly inside
                    ' the parentheses.
                    If iCriteria <> Operands.Count - 1 Then
                        NewOperands &= ","
                    End If
                Next

                cmd.CommandText &= " " & GetEscapedColumn(colCriteria(i).Field.Name) & " IN (" & NewOperands & ")"
            ElseIf colCriteria(i).Operator = Criterion.CompareType.Equal AndAlso colCriteria(i).Operand Is DBNull.Value Then
                cmd.CommandText &= GetEscapedColumn(colCriteria(i).Field.Name) & " IS NULL"
            Else
                Select Case colCriteria(i).Operator
                    Case Criterion.CompareType.Equal
                        cmd.CommandText &= GetEscapedColumn(colCriteria(i).Field.Name) & " = ?"
                    Case Criterion.CompareType.LessThan
                        cmd.CommandText &= GetEscapedColumn(colCriteria(i).Field.Name) & " < ?"
                    Case Criterion.CompareType.GreaterThan
                        cmd.CommandText &= GetEscapedColumn(colCriteria(i).Field.Name) & " > ?"
                    Case Criterion.CompareType.NotEqual
                        cmd.CommandText &= GetEscapedColumn(colCriteria(i).Field.Name) & " <> ?"
                    Case Criterion.CompareType.StartsWith
                        cmd.CommandText &= GetEscapedColumn(colCriteria(i).Field.Name) & " LIKE ? + '%'"
                    Case Criterion.CompareType.EndsWith
                        cmd.CommandText &= GetEscapedColumn(colCriteria(i).Field.Name) & " LIKE '%' + ?"
                    Case Criterion.CompareType.Contains
                        cmd.CommandText &= GetEscapedColumn(colCriteria(i).Field.Name) & " LIKE '%' + ? + '%'"
                End Select
                Dim theParam As New OdbcParameter
                ' Every other operator writes a single "?" in the Select above and adds one
                ' parameter carrying Operand, typed from the field's .NET type by GetDBType.
                theParam.ParameterName = "@" & GetEscapedColumn(colCriteria(i).Field.Name)
                theParam.OdbcType = GetDBType(colCriteria(i).Field.DataType)
                theParam.Value = colCriteria(i).Operand
                theParam.Direction = ParameterDirection.Input
                cmd.Parameters.Add(theParam)
            End If
            ' AND goes between criteria only, never after the last one.
            If i <> colCriteria.Count - 1 Then
                cmd.CommandText &= " AND "
            End If
        Next
    End Sub

    Private Function GetCommandFieldList(dtTable As Table, bIncludeIdentity As Boolean) As String
        Return GetFieldList(dtTable, True, bIncludeIdentity)
    End Function

    Public Overrides Function GetData(dtTable As Table, sOrderField As String, lSortDirection As ComponentModel.ListSortDirection) As DataTable
        ' These overloads forward to the full GetData with the values shown.
        Return GetData(dtTable, Nothing, 50, 0, sOrderField, lSortDirection)
    End Function

    Public Overrides Function GetData(dtTable As Table, colCriteria As CriterionCollection, sOrderField As String, lSortDirection As ComponentModel.ListSortDirection) As DataTable
        Return GetData(dtTable, colCriteria, 50, 0, sOrderField, lSortDirection)
    End Function

    Public Overrides Function GetData(dtTable As Table, iRowsPerPage As Integer, iPage As Integer, sOrderField As String, lSortDirection As ComponentModel.ListSortDirection) As DataTable
        Return GetData(dtTable, Nothing, iRowsPerPage, iPage, sOrderField, lSortDirection)
    End Function

    Public Overrides Function GetData(dtTable As Table, colCriteria As CriterionCollection, iRowsPerPage As Integer, iPage As Integer, sOrderField As String, lSortDirection As ComponentModel.ListSortDirection) As DataTable
        Dim dtTemp As DataTable = Nothing

        Dim sMessage As String = ""
        Dim cn As OdbcConnection = GetOpenConnection(sMessage)

        If Not cn Is Nothing Then
            Try
                Dim cmd As OdbcCommand = cn.CreateCommand
                cmd.CommandType = CommandType.Text
                ' Identity is included because a read returns every column; the table name is
                ' inserted as given, while column names go through GetEscapedColumn.
                cmd.CommandText = String.Format("SELECT {0} FROM {1} ",
                                                GetCommandFieldList(dtTable, True),
                                                dtTable.DatabaseName)
                ' WHERE is written only for a non-empty collection, so a Nothing or empty
                ' CriterionCollection gives an unfiltered SELECT.
                If Not colCriteria Is Nothing AndAlso colCriteria.Count > 0 Then
                    cmd.CommandText &= "WHERE "
                    AddCriteriaFromCriterionCollection(cmd, colCriteria)
                End If
                ' An empty sOrderField leaves the result unsorted; otherwise any direction other
                ' than Ascending produces DESC.
                If sOrderField <> "" Then
                    cmd.CommandText &= " ORDER BY " & GetEscapedColumn(sOrderField) & If(lSortDirection = ComponentModel.ListSortDirection.Ascending, " ASC", " DESC")
                End If

                ' The DataTable is named after the database table, and the adapter opens no
                ' connection of its own because cn is already open.
                dtTemp = New DataTable(dtTable.DatabaseName)
                Dim adp As New OdbcDataAdapter(cmd)
                adp.Fill(dtTemp)
            Catch ex As Exception
                RaiseDatabaseError(Me, ex.Message, ex.StackTrace)
                dtTemp = Nothing
            Finally
                ' The connection is closed on both success and failure; if opening failed, cn is
                ' Nothing, the Try is skipped and Nothing is returned.
                cn.Close()
            End Try
        End If
        Return dtTemp
    End Function

    Public Overrides Function DropTable(dtTable As Table) As Integer
        Dim bReturn As Boolean = True

        Dim sMessage As String = ""
        ' Follows the same open, check-message and throw pattern as CreateTable, so a connection
        ' failure raises two database errors.
        Dim cn As OdbcConnection = GetOpenConnection(sMessage)
        Try
            If (sMessage <> "") Then
                Throw New Exception("Failed to open database: '" & sMessage & "'")
            End If

            Dim cmd As New OdbcCommand
            With cmd
                .Connection = cn
                ' The table name is concatenated as given, without passing through
                ' GetEscapedColumn.
                .CommandText = "DROP TABLE " & dtTable.DatabaseName
                .CommandType = CommandType.Text
                .ExecuteNonQuery()
            End With
        Catch ex As Exception
            RaiseDatabaseError(Me, ex.Message, ex.StackTrace)
            bReturn = False
        Finally
            If Not cn Is Nothing Then
                cn.Close()
            End If
        End Try

        ' CInt on a Boolean gives -1 for True and 0 for False, so success returns -1 and failure
        ' returns 0.
        Return CInt(bReturn)
    End Function

    ''' <summary>
    ''' Returns open database connection or NULL (if failed to connect).
    ''' </summary>
    ''' <param name="sMessage">Error message.</param>
    ''' <returns></returns>
    ''' <remarks>We do this so we don't bleed open connections after working with the database.</remarks>
    Private Function GetOpenConnection(ByRef sMessage As String) As OdbcConnection
        ' Cleared first so callers can treat an empty message as success.
        sMessage = ""

        Try
            ' A new connection is created and opened for every call and ownership passes to the
            ' caller, which must Close it, as each caller here does.
            Dim objReturnConnection As New OdbcConnection(ConnectionString)
            objReturnConnection.Open()
            Return objReturnConnection
        Catch ex As Exception
            ' On failure the error is raised, its message is copied into sMessage, and Nothing is
            ' returned instead of rethrowing.
            RaiseDatabaseError(Me, ex.Message, ex.StackTrace)
            sMessage = ex.Message
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Get SQL command to CREATE the table.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetCreateTableScript(ByVal cn As OdbcConnection, dtTable As Table)
        Dim SQLClause As String = String.Empty
        ' Detection throws for an open connection whose driver is not in CONNECTION_DRIVERS, and
        ' returns Not_Supported only if cn is not open, in which case SQLClause stays empty.
        Dim RunningDriver = GetSupportedDriverFromConnection(cn)

        Select Case RunningDriver
            Case BeltadorODBCInterface.Supported_Drivers.IBM_DB2
                SQLClause = GetCreateTableScriptForIBMDB2(cn, dtTable)
        End Select

        Return SQLClause
    End Function

    ''' <summary>
    ''' SQL formated string, Once user input has been handled via Odbc.Parameter()
    ''' </summary>
    ''' <param name="dtTable"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetCreateTableScriptForIBMDB2(ByVal cn As OdbcConnection, dtTable As Table) As String
        Dim CreateTableClause As New StringBuilder
        ' Output for a table T with identity ID (Integer) and NAME (String) is "CREATE TABLE T (",
        ' newline, "ID INTEGER GENERATED BY DEFAULT AS IDENTITY(START WITH 1 INCREMENT BY 1) NOT
        ' NULL,", newline, "NAME CLOB );".
        CreateTableClause.Append($"CREATE TABLE {dtTable.DatabaseName} (")

        For i As Integer = 0 To dtTable.Fields.Count - 1
            ' Each column starts on a new line and ends with a comma; the trailing comma after the
            ' last column is removed after the loop.
            CreateTableClause.AppendLine()
            Dim CurrentField As Field = dtTable.Fields(i)
            CreateTableClause.Append($"{GetEscapedColumn(CurrentField.Name)} ")
            ' Throws NotImplementedException for a field type absent from SYSTEM_TO_ODBC_TYPES,
            ' which ends the script build and surfaces as a database error in CreateTable.
            Dim CurrentFieldDefinition = GetDriverTypeFromSystemType(cn, CurrentField.DataType)
            If Not CurrentFieldDefinition Is Nothing Then CreateTableClause.Append($"{CurrentFieldDefinition} ")
            ' The identity clause is added only when the field is the table's IdentityColumn and
            ' its type is Short, Integer or Long; other identity types get a plain column.
            If dtTable.IdentityColumn = CurrentField.Name Then
                Select Case CurrentField.DataType
                    Case GetType(Short), GetType(Integer), GetType(Long)
                        CreateTableClause.Append("GENERATED BY DEFAULT AS IDENTITY(START WITH 1 INCREMENT BY 1) NOT NULL")
                    Case Else
                End Select
            End If
            CreateTableClause.Append(",")
        Next

        ' The last comma is always the one appended after the final column; with no fields there
        ' is none to remove and the result is "CREATE TABLE T ();".
        Dim LastCommaPos As Integer = CreateTableClause.ToString.LastIndexOf(",")
        If LastCommaPos >= 0 Then CreateTableClause.Remove(LastCommaPos, 1)

        CreateTableClause.Append(");")

        Return CreateTableClause.ToString
    End Function

    Private Shared Function GetSupportedDriverFromConnection(ByVal cn As OdbcConnection) As Supported_Drivers
        Dim RunningDriver As Supported_Drivers = Supported_Drivers.Not_Supported
        ' A closed connection returns Not_Supported without reading cn.Driver.
        If cn.State = ConnectionState.Open Then
            'CONNECTION_DRIVERS
            If CONNECTION_DRIVERS.ContainsKey(cn.Driver.ToString.ToUpper) Then
                RunningDriver = CONNECTION_DRIVERS(cn.Driver.ToString.ToUpper)
            Else
                ' An open connection with any driver file not in CONNECTION_DRIVERS throws rather
                ' than returning Not_Supported.
                Throw New NotSupportedException($"ODBC Driver '{cn.Driver}' is currently not supported, if support matches please update driver support map.")
            End If
        End If
        Return RunningDriver
    End Function

    ''' <summary>
    ''' Provided a system type, return the driver's column type.
    ''' </summary>
    ''' <param name="cn"></param>
    ''' <param name="systemType"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function GetDriverTypeFromSystemType(ByVal cn As OdbcConnection, ByVal systemType As Type) As String
        Dim ReturnTypeMap As String = ""
        ' Two lookups are chained: .NET type to OdbcType, then OdbcType to the driver's column
        ' text; for example Decimal gives Double, then "DOUBLE".
        If SYSTEM_TO_ODBC_TYPES.Keys.Contains(systemType) Then
            Dim OdbcConvertType As OdbcType = SYSTEM_TO_ODBC_TYPES(systemType)
            ' Driver detection runs again for each field, so a connection closed between fields
            ' would fall to Case Else and return an empty type.
            Dim RunningDriver = GetSupportedDriverFromConnection(cn)
            Select Case RunningDriver
                Case BeltadorODBCInterface.Supported_Drivers.IBM_DB2
                    ' Every OdbcType produced by SYSTEM_TO_ODBC_TYPES has a DB2 entry, so this
                    ' throw is reached only if the first table gains a type the second lacks.
                    If ODBC_TO_IBM_DB2_TYPES.ContainsKey(OdbcConvertType) Then
                        ReturnTypeMap = ODBC_TO_IBM_DB2_TYPES(OdbcConvertType)
                    Else
                        Throw New NotSupportedException($"ODBC Driver '{cn.Driver}' does not have a type conversion for '{System.Enum.GetName(GetType(OdbcType), OdbcConvertType)}'")
                    End If
                ' For Not_Supported no type text is produced and the empty string is returned.
                Case Else
            End Select
        Else
            ' A type with no entry in the first table, such as Boolean or Short, stops the build
            ' with NotImplementedException.
            Throw New NotImplementedException($"Type: `{systemType.FullName}` has no ODBC Defined Type.")
        End If
        Return ReturnTypeMap
    End Function

#End Region

End Class
