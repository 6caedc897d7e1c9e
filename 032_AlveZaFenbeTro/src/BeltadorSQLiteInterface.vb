' Implements the FenbeTrobase storage operations over SQLite, working on the table that a Table
' object describes through its DatabaseName, Fields, IdentityColumn, CommandType and AppendMethod.
' Each implemented operation opens its own short-lived connection through GetOpenConnection and
' reports failures through RaiseDatabaseError. Reads build a SELECT from the Fields and load it
' into a DataTable whose columns CreateResultDataTable types in advance. Writes go through
' SetData, which first creates a missing table when AppendMethod asks for it and then hands rows
' to InsertRow or UpdateRow. GetFieldList and AddInputParameters both walk Fields in the same
' order under the same identity rule, so the generated placeholders and the bound parameters
' always pair up by name.
Imports System.Data.SQLite
Imports System.Xml.Serialization
Imports System.Linq
Imports AlveZa.BeltadorGlobal

Public Class BeltadorSQLiteInterface
	Inherits FenbeTrobase


	''' <summary>
	''' GetOpenConnection later opens every connection from Me.ConnectionString, and the storage
	''' type marks this instance as the SQLite store.
	''' </summary>
	Public Sub New(NewConnectionString As String)
		MyBase.New(NewConnectionString)
		Me.stStorageType = Table.DataStoreType.SQLite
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

	Public Overrides Function InsertOutputRow(ByVal dsInsert As DataSet, ByVal dtTable As Table, ByRef sMessage As String) As Boolean
		Throw New NotImplementedException()
	End Function



	Public Overrides Function GetSingleRow(dtTable As Table, colCriteria As CriterionCollection, ByVal iCommandType As CommandType) As DataRow
		Throw New NotImplementedException()
	End Function

	Public Overrides Function CanFindUniqueRow(dr As DataRow, t As Table, ByRef sMessage As String) As Boolean
		Throw New NotImplementedException()
	End Function

	''' <summary>
	''' Success only means GetOpenConnection returned an open connection. On failure that helper has
	''' already raised the database error and put the exception text in sMessage. The Using block
	''' closes a successful test connection straight away.
	''' </summary>
	Public Overrides Function CanConnect(ByRef sMessage As String) As Boolean
		Dim bSuccess As Boolean = False

		Using conTest As SQLiteConnection = Me.GetOpenConnection(sMessage)
			bSuccess = (conTest IsNot Nothing)
		End Using

		Return bSuccess
	End Function

	''' <summary>
	''' Looks the name up in the connection's "Tables" schema collection and answers True only when
	''' exactly one row matches. A failed connection yields False, not an exception.
	''' </summary>
	Public Overrides Function TableExists(ByVal sTableName As String) As Boolean
		Dim bReturn As Boolean = False

		Dim sMessage As String = ""
		Using conTest As SQLiteConnection = Me.GetOpenConnection(sMessage)
			If conTest IsNot Nothing Then

				Dim dtSchema As System.Data.DataTable = conTest.GetSchema("Tables")
				Dim cmNames As New SQLiteCommand("select name from sqlite_master where name=@name", conTest)
				cmNames.Parameters.AddWithValue("@name", sTableName)
				Dim rdTables As SQLiteDataReader = cmNames.ExecuteReader()
				Dim dtNames As New System.Data.DataTable()
				dtNames.Load(rdTables)

				If conTest IsNot Nothing Then
					Dim drFound() As System.Data.DataRow = dtSchema.Select(String.Format("TABLE_NAME = '{0}'", sTableName))
					If drFound.Count = 1 Then
						bReturn = True
					End If
				End If
			End If
		End Using

		Return bReturn
	End Function

	''' <summary>
	''' Checks by DatabaseName, the same name CreateTable and the queries use.
	''' </summary>
	Public Overrides Function TableExists(ByVal dtTable As Table) As Boolean
		Return Me.TableExists(dtTable.DatabaseName)
	End Function

	''' <summary>
	''' Builds one CREATE TABLE statement from the Fields in order, mapping each .NET type to a
	''' SQLite type. Any error, including a type with no mapping, is reported through
	''' RaiseDatabaseError and makes the result False.
	''' </summary>
	Public Overrides Function CreateTable(ByVal dtTable As Table) As Boolean
		Dim bReturn As Boolean = True
		Dim sMessage As String = ""
		Using conCreate As SQLiteConnection = Me.GetOpenConnection(sMessage)
			Try
				If conCreate IsNot Nothing Then
					If sMessage <> "" Then
						Throw New Exception("Failed to open database: '" & sMessage & "'")
					Else
						Dim cmCreate As New SQLiteCommand(conCreate)
						Dim sSQL As String = String.Format("CREATE TABLE {0} ( ", dtTable.DatabaseName)
						For iCount As Integer = 0 To dtTable.Fields.Count - 1
							Select Case dtTable.Fields(iCount).DataType.ToString()
								Case "System.String", "System.Guid"
									sSQL &= String.Format("{0} TEXT ", dtTable.Fields(iCount).Name)
								Case "System.Int16", "System.Int32", "System.Int64", "System.Byte"
									' Only an integer field that is also the identity column
									' becomes INTEGER PRIMARY KEY, which SQLite uses as the rowid
									' and fills when no value is given. An identity field of any
									' other type gets no key.
									sSQL &= String.Format("{0} INTEGER {1} ", dtTable.Fields(iCount).Name, If(dtTable.Fields(iCount).Name = dtTable.IdentityColumn, "PRIMARY KEY", ""))
								Case "System.Single", "System.Double"
									sSQL &= String.Format("{0} REAL ", dtTable.Fields(iCount).Name)
								' Dates are stored as text, since SQLite has no separate date
								' storage class.
								Case "System.DateTime"
									sSQL &= String.Format("{0} TEXT ", dtTable.Fields(iCount).Name)
								Case "System.Boolean", "System.Decimal"
									sSQL &= String.Format("{0} NUMERIC ", dtTable.Fields(iCount).Name)
								Case Else
									Throw New NotImplementedException("Unexpected Data Type '" & dtTable.Fields(iCount).DataType.ToString() & "' creating SQL table.")
							End Select

							' With fields Id (Int32, identity) and Name (String), the result is
							' "CREATE TABLE T ( Id INTEGER PRIMARY KEY ,Name TEXT );", and the
							' closing bracket follows only the last field.
							If iCount <> dtTable.Fields.Count - 1 Then
								sSQL &= ","
							Else
								sSQL &= ");"
							End If
						Next

						cmCreate.CommandText = sSQL
						cmCreate.CommandType = System.Data.CommandType.Text
						cmCreate.ExecuteNonQuery()

					End If
				End If
			Catch exCreate As Exception
				RaiseDatabaseError(Me, exCreate.Message, exCreate.StackTrace)
				bReturn = False
			End Try
		End Using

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

	''' <summary>
	''' A Nothing drOld marks the row as new, so it is inserted; otherwise drOld supplies the key or
	''' old values that locate the stored row for the update. Errors, including the concurrency
	''' exception from the update methods, are reported and leave the result False.
	''' </summary>
	Public Overrides Function SetData(dtTable As Table, drOld As DataRow, drNew As DataRow, Optional IgnoreSearchColumns As List(Of String) = Nothing) As Boolean
		Dim bSuccess As Boolean = False
		Dim bIsNewRow As Boolean = (drOld Is Nothing)

		'Try to connect to the database
		Dim sMessage As String = ""
		Using conDB As SQLiteConnection = Me.GetOpenConnection(sMessage)
			Try
				'Then Insert the row into the sql database
				If TableExists(dtTable.DatabaseName) = False AndAlso dtTable.AppendMethod = Table.AppendMethods.InsertCreateNew Then
					CreateTable(dtTable)
				End If

				If bIsNewRow = True Then
					Me.InsertRow(drNew, dtTable, conDB.CreateCommand())
					bSuccess = True
				Else
					Me.UpdateRow(drOld, drNew, dtTable, conDB.CreateCommand(), IgnoreSearchColumns)
					bSuccess = True
				End If

			Catch exSave As Exception
				RaiseDatabaseError(Me, exSave.Message, exSave.StackTrace)
			Finally
				conDB.Close()
			End Try
		End Using

		Return bSuccess
	End Function

	''' <summary>
	''' Inserts all rows over one command inside one transaction, and commits only after the last
	''' insert succeeds. An exception skips the commit. An empty array returns False because bReturn
	''' is set only inside the loop.
	''' </summary>
	Public Overrides Function SetData(ByVal dtTable As Table, ByVal drNew() As DataRow, Optional IgnoreSearchColumns As List(Of String) = Nothing) As Boolean
		Dim bReturn As Boolean = False

		Dim sMessage As String = ""
		Using db As SQLiteConnection = Me.GetOpenConnection(sMessage)

			Try
				If TableExists(dtTable.DatabaseName) = False AndAlso dtTable.AppendMethod = Table.AppendMethods.InsertCreateNew Then
					CreateTable(dtTable)
				End If
			Catch ex1 As Exception
				' A failure while checking or creating the table ends the call with False, and
				' nothing is reported.
				Return bReturn
			End Try

			Using cmd As SQLiteCommand = db.CreateCommand()
				Using ts As SQLiteTransaction = db.BeginTransaction
					Try
						For Each drNewRow As DataRow In drNew
							Me.InsertRow(drNewRow, dtTable, cmd)
							bReturn = True
						Next
						ts.Commit()
					Catch exSave As Exception
						RaiseDatabaseError(Me, exSave.Message, exSave.StackTrace)
					Finally
						db.Close()
					End Try
				End Using
			End Using
		End Using

		Return bReturn

	End Function

	Public Overrides Function DeleteData(dtTable As Table, drDelete As DataRow, Optional IgnoreColumns As List(Of String) = Nothing) As Boolean
		Throw New NotImplementedException()
	End Function

	Public Overrides Function QuickQuery(sQuery As String) As DataSet
		Throw New NotImplementedException()
	End Function

	''' <summary>
	''' Returns every row with all Fields, identity included. The result is Nothing when no
	''' connection opens or the query throws.
	''' </summary>
	Public Overrides Function GetData(ByVal dtTable As Table, ByVal sOrderField As String, ByVal lSortDirection As System.ComponentModel.ListSortDirection) As System.Data.DataTable
		Dim dtReturn As System.Data.DataTable = Nothing

		Dim sMessage As String = ""
		Using conDB As SQLiteConnection = Me.GetOpenConnection(sMessage)
			If conDB Is Nothing Then Return Nothing
			Try
				If TableExists(dtTable.DatabaseName) = False AndAlso dtTable.AppendMethod = Table.AppendMethods.InsertCreateNew Then
					CreateTable(dtTable)
				End If

				Dim cmSQL As SQLiteCommand = conDB.CreateCommand()
				cmSQL.CommandType = CommandType.Text
				cmSQL.CommandText = "SELECT " & Me.GetCommandFieldList(dtTable, True) & " FROM [" & dtTable.DatabaseName & "]"

				' An empty sOrderField leaves out ORDER BY, so rows come back in SQLite's own
				' order. The field name goes through QuoteIdentifier, while the direction can only
				' be ASC or DESC.
				If sOrderField <> "" Then
					cmSQL.CommandText &= " ORDER BY " & Me.QuoteIdentifier(sOrderField) & If(lSortDirection = System.ComponentModel.ListSortDirection.Ascending, " ASC", " DESC")
				End If

				' The result table is built before loading so that Load fills columns of the
				' declared Field types rather than types inferred from the reader.
				dtReturn = Me.CreateResultDataTable(dtTable)
				dtReturn.Load(cmSQL.ExecuteReader)

			Catch exSave As Exception
				RaiseDatabaseError(Me, exSave.Message, exSave.StackTrace)
				dtReturn = Nothing
			End Try
		End Using

		Return dtReturn
	End Function

	Public Overrides Function GetData(ByVal dtTable As Table, ByVal colCriteria As CriterionCollection, ByVal sOrderField As String, ByVal lSortDirection As System.ComponentModel.ListSortDirection) As System.Data.DataTable
		Throw New NotImplementedException()
	End Function

	''' <summary>
	''' Runs the same query as the unpaged GetData with a LIMIT added, and iPage counts from zero.
	''' </summary>
	Public Overrides Function GetData(dtTable As Table, iRowsPerPage As Integer, iPage As Integer, sOrderField As String, lSortDirection As ComponentModel.ListSortDirection) As DataTable
		Dim dtReturn As System.Data.DataTable = Nothing

		Dim sMessage As String = ""
		Using conDB As SQLiteConnection = Me.GetOpenConnection(sMessage)
			If conDB Is Nothing Then Return Nothing
			Try
				If TableExists(dtTable.DatabaseName) = False AndAlso dtTable.AppendMethod = Table.AppendMethods.InsertCreateNew Then
					CreateTable(dtTable)
				End If

				Dim cmSQL As SQLiteCommand = conDB.CreateCommand()
				cmSQL.CommandType = CommandType.Text
				cmSQL.CommandText = "SELECT " & Me.GetCommandFieldList(dtTable, True) & " FROM [" & dtTable.DatabaseName & "]"

				If sOrderField <> "" Then
					cmSQL.CommandText &= " ORDER BY " & Me.QuoteIdentifier(sOrderField) & If(lSortDirection = System.ComponentModel.ListSortDirection.Ascending, " ASC", " DESC")
				End If

				' Uses SQLite's "LIMIT offset, count" form, so 20 rows per page with iPage 2 gives
				' LIMIT 40, 20 and skips rows 0 to 39. Without an order field, page boundaries
				' depend on SQLite's row order.
				cmSQL.CommandText &= String.Format(" LIMIT {0}, {1}", iRowsPerPage * iPage, iRowsPerPage)

				dtReturn = Me.CreateResultDataTable(dtTable)
				dtReturn.Load(cmSQL.ExecuteReader)

			Catch exSave As Exception
				RaiseDatabaseError(Me, exSave.Message, exSave.StackTrace)
				dtReturn = Nothing
			End Try
		End Using

		Return dtReturn
	End Function

	Public Overrides Function GetData(dtTable As Table, colCriteria As CriterionCollection, iRowsPerPage As Integer, iPage As Integer, sOrderField As String, lSortDirection As ComponentModel.ListSortDirection) As DataTable
		Throw New NotImplementedException()
	End Function

	''' <summary>
	''' Returns 0 on success and also when no connection could be opened, since that path skips the
	''' command. It returns 1 only when the DROP threw and was reported. IF EXISTS makes dropping a
	''' missing table succeed.
	''' </summary>
	Public Overrides Function DropTable(dtTable As Table) As Integer
		Dim iReturn As Integer = 0
		Dim sMessage As String = ""
		Try
			Using conDrop As SQLiteConnection = Me.GetOpenConnection(sMessage)
				If conDrop IsNot Nothing Then
					Dim cmDrop As SQLiteCommand = conDrop.CreateCommand
					cmDrop.CommandType = CommandType.Text
					cmDrop.CommandText = String.Format("DROP TABLE IF EXISTS [{0}]", dtTable.DatabaseName)
					cmDrop.ExecuteNonQuery()
				End If
			End Using
		Catch exDrop As Exception
			RaiseDatabaseError(Me, exDrop.Message, exDrop.StackTrace)
			iReturn = 1
		End Try
		Return iReturn
	End Function

	''' <summary>
	''' Opens a new connection that the caller owns and must dispose. On failure it raises the
	''' database error, returns Nothing and leaves the exception text in sMessage. sMessage is
	''' cleared first so an old message never survives a success.
	''' </summary>
	Private Function GetOpenConnection(ByRef sMessage As String) As SQLiteConnection
		sMessage = ""
		Dim conDB As SQLiteConnection
		Try
			'Connect to the database
			conDB = New SQLiteConnection(Me.ConnectionString)
			conDB.Open()
		Catch ex As Exception
			RaiseDatabaseError(Me, ex.Message, ex.StackTrace)
			conDB = Nothing
			sMessage = ex.Message
		End Try

		Return conDB
	End Function

	''' <summary>
	''' Wraps a name in double quotes and doubles any quote inside it, so a"b becomes "a""b" and
	''' stays one identifier.
	''' </summary>
	Private Function QuoteIdentifier(ByVal sName As String) As String
		Return """" & sName.Replace("""", """""") & """"
	End Function

	Private Function GetCommandParameterList(dtTable As Table, bIncludeIdentity As Boolean) As String
		Return Me.GetFieldList(dtTable, "@", False, bIncludeIdentity)
	End Function

	Private Function GetCommandFieldList(dtTable As Table, bIncludeIdentity As Boolean) As String
		Return Me.GetFieldList(dtTable, "", True, bIncludeIdentity)
	End Function

	''' <summary>
	''' Walks Fields in order, skipping the identity column unless bIncludeIdentity is set, and
	''' joins the entries with ", ". With brackets, the same fields give "[Id], [Name]".
	''' AddInputParameters follows the same order and rule.
	''' </summary>
	Private Function GetFieldList(dtTable As Table, sPrefix As String, bBrackets As Boolean, bIncludeIdentity As Boolean) As String
		Dim lstColumns As New List(Of String)
		For iCount As Integer = 0 To dtTable.Fields.Count - 1
			If bIncludeIdentity = True OrElse dtTable.Fields(iCount).Name <> dtTable.IdentityColumn Then
				lstColumns.Add(If(bBrackets, "[" & sPrefix & dtTable.Fields(iCount).Name & "]", sPrefix & dtTable.Fields(iCount).Name))
			End If
		Next
		Return String.Join(", ", lstColumns.ToArray)
	End Function


#Region "Set"

	''' <summary>
	''' Tables with an identity use INSERT OR REPLACE, so a row that clashes with a unique
	''' constraint replaces the stored row instead of failing. The identity column is left out
	''' of the plain insert; INSERT OR REPLACE keeps it, so a row keeps its key.
	''' </summary>
	Private Sub InsertRow(ByVal drInsert As System.Data.DataRow, ByVal dtTable As Table, ByVal cmd As SQLiteCommand)

		' Stored-procedure tables take their own path. Text tables choose the plain or replacing
		' insert depending on whether an identity column is named, and an empty or Nothing name
		' counts as none.
		If dtTable.CommandType = System.Data.CommandType.StoredProcedure Then
			Me.InsertRow_Procedure(drInsert, dtTable, cmd)
		ElseIf String.IsNullOrEmpty(dtTable.IdentityColumn) Then
			Me.InsertRow_Text(drInsert, dtTable, cmd)
		Else
			Me.InsertRow_Text_Or_Replace(drInsert, dtTable, cmd)
		End If

	End Sub

	Private Sub InsertRow_Procedure(ByVal drInsert As System.Data.DataRow, ByVal dtTable As Table, ByVal cmd As SQLiteCommand)
		Throw New NotImplementedException("Procedures do not work with SQLite at the moment.")
	End Sub

	Private Sub InsertRow_Text(ByVal drInsert As System.Data.DataRow, ByVal dtTable As Table, ByVal cmd As SQLiteCommand)
		'insert the row into the database
		cmd.CommandText = "INSERT INTO [" & dtTable.DatabaseName & "] (" & Me.GetCommandFieldList(dtTable, False) & ") VALUES (" & Me.GetCommandParameterList(dtTable, False) & ")"
		' The empty modifier and False match the placeholders built just above, so each @Field
		' placeholder has its parameter.
		Me.AddInputParameters(drInsert, dtTable, cmd, "", False)
		cmd.ExecuteNonQuery()
	End Sub

	Private Sub InsertRow_Text_Or_Replace(ByVal drInsert As System.Data.DataRow, ByVal dtTable As Table, ByVal cmd As SQLiteCommand)
		'insert the row into the database
		cmd.CommandText = "INSERT OR REPLACE INTO [" & dtTable.DatabaseName & "] (" & Me.GetCommandFieldList(dtTable, True) & ") VALUES (" & Me.GetCommandParameterList(dtTable, True) & ")"
		' Here the identity is included on both sides, so the identity value from drInsert is
		' bound as @Id alongside the other fields.
		Me.AddInputParameters(drInsert, dtTable, cmd, "", True)
		cmd.ExecuteNonQuery()
	End Sub

	Private Sub UpdateRow(ByVal drOld As System.Data.DataRow, ByVal drNew As System.Data.DataRow, dtTable As Table, ByVal cmd As SQLiteCommand, Optional IgnoreSearchColumns As List(Of String) = Nothing)
		' Text commands find the row by its old key when an identity exists, and otherwise by all
		' its old values. Any other command type goes to the procedure path.
		If dtTable.CommandType = System.Data.CommandType.Text Then
			If dtTable.IdentityColumn = "" Then
				Me.UpdateRow_Text_WithoutIdentity(drOld, drNew, dtTable, cmd, IgnoreSearchColumns)
			Else
				Me.UpdateRow_Text_WithIdentity(drOld, drNew, dtTable, cmd)
			End If
		Else
			Me.UpdateRow_Procedure(drOld, drNew, dtTable, cmd)
		End If
	End Sub

	Private Sub UpdateRow_Procedure(ByVal drOld As System.Data.DataRow, ByVal drNew As System.Data.DataRow, dtTable As Table, ByVal cmd As SQLiteCommand)
		Throw New NotImplementedException("Stored procedure calls have not been implemented in '" & Me.GetType.ToString() & "'")
	End Sub

	''' <summary>
	''' Updates a row based on table not knowing the Identity field
	''' </summary>
	''' <param name="drOld"></param>
	''' <param name="drNew"></param>
	''' <param name="dtTable"></param>
	''' <param name="cmd"></param>
	''' <remarks>
	''' Will use Old VALUES in the Update WHERE Clause to prevent stomping on concurrency
	''' </remarks>
	Private Sub UpdateRow_Text_WithoutIdentity(ByVal drOld As System.Data.DataRow, ByVal drNew As System.Data.DataRow, dtTable As Table, ByVal cmd As SQLiteCommand, Optional IgnoreSearchColumns As List(Of String) = Nothing)
		' Old and new values are both bound, identity included, as @FieldOLD and @FieldNEW, so the
		' SET list and the WHERE clause refer to the same field by different suffixes.
		cmd.CommandType = System.Data.CommandType.Text
		Me.AddInputParameters(drOld, dtTable, cmd, "OLD", True)
		Me.AddInputParameters(drNew, dtTable, cmd, "NEW", True)
		Dim sUpdateFields As String = ""
		Dim sUpdateWHERE As String = ""
		For iCount As Integer = 0 To dtTable.Fields.Count - 1
			sUpdateFields &= dtTable.Fields(iCount).Name & " = @" & dtTable.Fields(iCount).Name & "NEW"
			If IgnoreSearchColumns Is Nothing OrElse IgnoreSearchColumns.Contains(dtTable.Fields(iCount).Name) = False Then
				' A NULL old value is matched with IS NULL because = against NULL is never true in
				' SQL. For example, drOld with Name "Ann" and Age NULL gives WHERE Name = @NameOLD
				' AND Age IS NULL.
				If drOld(dtTable.Fields(iCount).Name) Is DBNull.Value Then
					sUpdateWHERE &= dtTable.Fields(iCount).Name & " IS NULL"
				Else
					sUpdateWHERE &= dtTable.Fields(iCount).Name & " = @" & dtTable.Fields(iCount).Name & "OLD"
				End If
			End If

			If iCount <> dtTable.Fields.Count - 1 Then
				sUpdateFields &= ", "
				sUpdateWHERE &= " AND "
			End If
		Next

		' SELECT changes() runs after the UPDATE in the same command and returns how many rows
		' that UPDATE changed. The reader yields it as the only result row.
		cmd.CommandText = "UPDATE " & dtTable.DatabaseName & " SET " & sUpdateFields & " WHERE " & sUpdateWHERE & ";" & vbCrLf & "SELECT changes()"
		Dim dtResult As New System.Data.DataTable
		dtResult.Load(cmd.ExecuteReader)
		' Zero changed rows means no stored row still held every old value, so the update counts
		' as a concurrency conflict. SetData catches it and returns False.
		If dtResult.Rows(0)(0) = 0 Then
			Throw New System.Data.DBConcurrencyException("No Rows were Updated")
		End If
	End Sub

	''' <summary>
	''' Updates a row based on the IdentityColumn or Primary Key in the table
	''' </summary>
	''' <param name="drOld"></param>
	''' <param name="drNew"></param>
	''' <param name="dtTable"></param>
	''' <param name="cmd"></param>
	''' <remarks>
	''' Honestly the best way to run this.
	''' </remarks>
	Private Sub UpdateRow_Text_WithIdentity(ByVal drOld As System.Data.DataRow, ByVal drNew As System.Data.DataRow, dtTable As Table, ByVal cmd As SQLiteCommand)
		cmd.CommandType = System.Data.CommandType.Text
		' New values are bound without the identity as @FieldNEW. The old identity value is bound
		' separately below, so the row is located by the key it had in drOld.
		Me.AddInputParameters(drNew, dtTable, cmd, "NEW", False)
		Dim sUpdateFields As String = ""
		For iCount As Integer = 0 To dtTable.Fields.Count - 1
			If dtTable.Fields(iCount).Name <> dtTable.IdentityColumn Then
				sUpdateFields &= dtTable.Fields(iCount).Name & " = @" & dtTable.Fields(iCount).Name & "NEW"

				' Adds a comma after a field unless it is the last field, or is second-to-last
				' with the identity last. Fields Name, Age and Id, with identity Id, give "Name =
				' @NameNEW, Age = @AgeNEW".
				If iCount <> dtTable.Fields.Count - 1 AndAlso (iCount <> dtTable.Fields.Count - 2 OrElse dtTable.Fields(dtTable.Fields.Count - 1).Name <> dtTable.IdentityColumn) Then
					sUpdateFields &= ", "
				End If
			End If
		Next

		cmd.CommandText = "UPDATE " & dtTable.DatabaseName & " SET " & sUpdateFields & " WHERE " & dtTable.IdentityColumn & "=@" & dtTable.IdentityColumn & "OLD" & ";" & vbCrLf & "SELECT changes()"
		cmd.Parameters.AddWithValue("@" & dtTable.IdentityColumn & "OLD", drOld(dtTable.IdentityColumn))
		Dim dtResult As New System.Data.DataTable
		dtResult.Load(cmd.ExecuteReader)
		' As in the update without identity, zero changed rows means no row with the old key was
		' found, and this raises DBConcurrencyException.
		If dtResult.Rows(0)(0) = 0 Then
			Throw New System.Data.DBConcurrencyException("No Rows were Updated")
		End If
	End Sub

	''' <summary>
	''' Adds one input parameter per field, named @ plus the field name plus sModifier, and skips
	''' the identity unless bIncludeIdentity is set. A field missing from the DataRow's table is
	''' bound as DBNull.
	''' </summary>
	Private Sub AddInputParameters(ByVal drValues As System.Data.DataRow, ByVal dtTable As Table, ByVal cmd As SQLiteCommand, ByVal sModifier As String, ByVal bIncludeIdentity As Boolean)
		For iCount As Integer = 0 To dtTable.Fields.Count - 1
			If dtTable.Fields(iCount).Name <> dtTable.IdentityColumn OrElse bIncludeIdentity = True Then
				Dim paramField As SQLiteParameter
				If drValues.Table.Columns.Contains(dtTable.Fields(iCount).Name) = True Then
					Dim oValue As Object = drValues(dtTable.Fields(iCount).Name)
					' Guid values are bound in string form, which matches the TEXT column
					' CreateTable gives Guid fields.
					If oValue.GetType() = GetType(Guid) Then
						oValue = oValue.ToString()
					End If
					paramField = New SQLiteParameter("@" & dtTable.Fields(iCount).Name & sModifier, oValue)
				Else
					paramField = New SQLiteParameter("@" & dtTable.Fields(iCount).Name & sModifier, DBNull.Value)
				End If
				paramField.Direction = System.Data.ParameterDirection.Input
				cmd.Parameters.Add(paramField)
			End If
		Next
	End Sub

	''' <summary>
	''' Creates an empty DataTable named after the database table, with one column per Field in
	''' Field order and of its .NET type, for DataTable.Load to fill by column name.
	''' </summary>
	Private Function CreateResultDataTable(ByVal dtTable As Table) As System.Data.DataTable
		Dim dtReturn As New System.Data.DataTable(dtTable.DatabaseName)
		For Each fField As Field In dtTable.Fields
			dtReturn.Columns.Add(fField.Name, fField.DataType)
		Next
		Return dtReturn
	End Function

#End Region


	Public Overrides Function SyncData(dtTable As Table, dsData As DataSet) As Boolean
		Throw New NotImplementedException()
	End Function
End Class
